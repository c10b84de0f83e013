// Stand-in for Crownwood.DotNetMagic.Controls.ToolControl and its commands (ButtonCommand,
// SeparatorCommand, CommandBase), the toolbars of an outside UI control library that 004_Zennoza
// uses. A ToolControl is a ToolStrip; each command shows as a ToolStrip item and a ButtonCommand
// raises Click (and PushedChanged for a push button) when its item is clicked.
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Crownwood.DotNetMagic.Common;

namespace Crownwood.DotNetMagic.Controls.Command
{
    /// <summary>What the buttons of a toolbar show.</summary>
    public enum ImageAndText
    {
        ImageOnly = 0,
        Image = 1
    }

    /// <summary>One entry of a toolbar.</summary>
    public abstract class CommandBase : Component
    {
        private bool visible = true;
        private ToolStripItem view;

        public object Tag { get; set; }

        public bool Visible
        {
            get { return visible; }
            set { visible = value; if (view != null) view.Available = value; }
        }

        /// <summary>The ToolStrip item that shows this command.</summary>
        internal ToolStripItem View
        {
            get
            {
                if (view == null)
                {
                    view = CreateView();
                    view.Available = visible;
                    Update(view);
                }
                return view;
            }
        }

        protected abstract ToolStripItem CreateView();

        protected virtual void Update(ToolStripItem item) { }

        protected void UpdateView()
        {
            if (view != null) Update(view);
        }
    }

    /// <summary>A line between two groups of buttons.</summary>
    public class SeparatorCommand : CommandBase
    {
        protected override ToolStripItem CreateView()
        {
            return new ToolStripSeparator();
        }
    }

    /// <summary>A toolbar button; with ButtonStyle PushButton it toggles Pushed on each click.</summary>
    public class ButtonCommand : CommandBase
    {
        private string text = "";
        private string tooltip = "";
        private Image image;
        private bool enabled = true;
        private bool pushed;
        private ButtonStyle buttonStyle = ButtonStyle.Button;

        public event EventHandler Click;
        public event EventHandler PushedChanged;

        public string Text
        {
            get { return text; }
            set { text = value ?? ""; UpdateView(); }
        }

        public string Tooltip
        {
            get { return tooltip; }
            set { tooltip = value ?? ""; UpdateView(); }
        }

        public Image Image
        {
            get { return image; }
            set { image = value; UpdateView(); }
        }

        public bool Enabled
        {
            get { return enabled; }
            set { enabled = value; UpdateView(); }
        }

        public ButtonStyle ButtonStyle
        {
            get { return buttonStyle; }
            set { buttonStyle = value; UpdateView(); }
        }

        public bool Pushed
        {
            get { return pushed; }
            set
            {
                if (pushed == value) return;
                pushed = value;
                UpdateView();
                OnPushedChanged(EventArgs.Empty);
            }
        }

        internal ToolControl Toolbar { get; set; }

        protected virtual void OnClick(EventArgs e)
        {
            Click?.Invoke(this, e);
        }

        protected virtual void OnPushedChanged(EventArgs e)
        {
            PushedChanged?.Invoke(this, e);
        }

        protected override ToolStripItem CreateView()
        {
            var button = new ToolStripButton();
            button.Click += (s, e) =>
            {
                if (buttonStyle == ButtonStyle.PushButton) Pushed = !pushed;
                OnClick(EventArgs.Empty);
            };
            return button;
        }

        protected override void Update(ToolStripItem item)
        {
            var button = (ToolStripButton)item;
            button.Text = text;
            button.ToolTipText = tooltip;
            button.Image = image;
            button.Enabled = enabled;
            button.Checked = pushed;
            Toolbar?.ApplyLayout(button);
        }
    }

    /// <summary>The commands of a toolbar in their order.</summary>
    public class CommandBaseCollection : CollectionBase
    {
        internal event EventHandler Changed;

        public CommandBase this[int index]
        {
            get { return (CommandBase)List[index]; }
        }

        public void AddRange(CommandBase[] commands)
        {
            foreach (var command in commands) InnerList.Add(command);
            Changed?.Invoke(this, EventArgs.Empty);
        }

        protected override void OnInsertComplete(int index, object value) { Changed?.Invoke(this, EventArgs.Empty); }
        protected override void OnRemoveComplete(int index, object value) { Changed?.Invoke(this, EventArgs.Empty); }
        protected override void OnClearComplete() { Changed?.Invoke(this, EventArgs.Empty); }
    }
}

namespace Crownwood.DotNetMagic.Controls
{
    using Crownwood.DotNetMagic.Controls.Command;

    /// <summary>A toolbar of ButtonCommands and SeparatorCommands.</summary>
    public class ToolControl : ToolStrip, ISupportInitialize
    {
        private readonly CommandBaseCollection commands = new CommandBaseCollection();
        private ImageAndText imageAndText = Command.ImageAndText.Image;
        private TextEdge textEdge = TextEdge.Bottom;
        private bool initializing;
        private bool loaded;

        /// <summary>Raised once, when the toolbar is first created on screen.</summary>
        public event EventHandler Load;

        public ToolControl()
        {
            GripStyle = ToolStripGripStyle.Hidden;
            commands.Changed += (s, e) => Rebuild();
        }

        public CommandBaseCollection Commands
        {
            get { return commands; }
        }

        /// <summary>
        /// Style is stored here but never read, so the toolbar always keeps the plain ToolStrip
        /// look. In DotNetMagic, the visual style sets how the toolbar is painted.
        /// </summary>
        public VisualStyle Style { get; set; }
        public bool OnlyHorizontalText { get; set; }

        public ImageAndText ImageAndText
        {
            get { return imageAndText; }
            set { imageAndText = value; Rebuild(); }
        }

        public TextEdge TextEdge
        {
            get { return textEdge; }
            set { textEdge = value; Rebuild(); }
        }

        public void BeginInit()
        {
            initializing = true;
        }

        public void EndInit()
        {
            initializing = false;
            Rebuild();
        }

        internal void ApplyLayout(ToolStripButton button)
        {
            bool hasText = button.Text.Length > 0 && imageAndText != Command.ImageAndText.ImageOnly;
            bool hasImage = button.Image != null;
            button.DisplayStyle = hasText && hasImage ? ToolStripItemDisplayStyle.ImageAndText
                : hasImage ? ToolStripItemDisplayStyle.Image : ToolStripItemDisplayStyle.Text;
            button.TextImageRelation = textEdge == TextEdge.Bottom ? TextImageRelation.ImageAboveText : TextImageRelation.ImageBeforeText;
        }

        protected override void OnCreateControl()
        {
            base.OnCreateControl();
            if (loaded) return;
            loaded = true;
            Load?.Invoke(this, EventArgs.Empty);
        }

        private void Rebuild()
        {
            if (initializing) return;
            SuspendLayout();
            Items.Clear();
            foreach (CommandBase command in commands)
            {
                if (command is ButtonCommand button) button.Toolbar = this;
                ToolStripItem view = command.View;
                if (view is ToolStripButton toolButton) ApplyLayout(toolButton);
                Items.Add(view);
            }
            ResumeLayout();
        }
    }
}
