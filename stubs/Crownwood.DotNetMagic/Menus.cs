// Stand-in for Crownwood.DotNetMagic.Menus (MenuCommand, PopupMenu, MenuControl), the menus of an
// outside UI control library that 004_Zennoza uses. A MenuControl is a MenuStrip, a PopupMenu shows
// a ContextMenuStrip, and every MenuCommand raises Click when its shown item is clicked.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Crownwood.DotNetMagic.Common;

namespace Crownwood.DotNetMagic.Menus
{
    /// <summary>How a menu shows itself when it opens.</summary>
    public enum Animation
    {
        System = 0
    }

    /// <summary>Handler of MenuControl.Selected.</summary>
    public delegate void CommandHandler(MenuCommand item);

    /// <summary>One menu entry; a Text of Nothing or "-" makes a separator.</summary>
    public class MenuCommand : Component
    {
        private string text;
        private string description = "";
        private bool isChecked;
        private bool enabled = true;
        private bool visible = true;
        private Image image;
        private readonly Shortcut shortcut = Shortcut.None;
        private readonly MenuCommandCollection commands;
        // The ToolStrip items that currently show this command (a menu bar entry, popup entries).
        private readonly List<ToolStripItem> views = new List<ToolStripItem>();

        public event EventHandler Click;

        public MenuCommand() : this("") { }

        public MenuCommand(string text)
        {
            this.text = text;
            commands = new MenuCommandCollection();
            commands.Changed += (s, e) => RebuildChildren();
        }

        public MenuCommand(string text, EventHandler clickHandler) : this(text)
        {
            if (clickHandler != null) Click += clickHandler;
        }

        public MenuCommand(string text, Shortcut shortcut, EventHandler clickHandler) : this(text, clickHandler)
        {
            this.shortcut = shortcut;
        }

        public string Text
        {
            get { return text; }
            set { text = value; UpdateViews(); }
        }

        public string Description
        {
            get { return description; }
            set { description = value ?? ""; UpdateViews(); }
        }

        public bool Checked
        {
            get { return isChecked; }
            set { isChecked = value; UpdateViews(); }
        }

        public bool Enabled
        {
            get { return enabled; }
            set { enabled = value; UpdateViews(); }
        }

        public bool Visible
        {
            get { return visible; }
            set { visible = value; UpdateViews(); }
        }

        public Image Image
        {
            get { return image; }
            set { image = value; UpdateViews(); }
        }

        public object Tag { get; set; }

        public MenuCommandCollection MenuCommands
        {
            get { return commands; }
        }

        internal bool IsSeparator
        {
            get { return text == null || text == "-"; }
        }

        /// <summary>Raises Click as a click on the shown item does.</summary>
        public virtual void OnClick(EventArgs e)
        {
            Click?.Invoke(this, e);
        }

        /// <summary>Makes a ToolStrip item that shows this command and its sub-commands.</summary>
        internal ToolStripItem CreateView(bool topLevel)
        {
            ToolStripItem view;
            if (IsSeparator && !topLevel)
            {
                view = new ToolStripSeparator();
            }
            else
            {
                var item = new ToolStripMenuItem();
                item.Click += (s, e) =>
                {
                    if (commands.Count == 0) OnClick(EventArgs.Empty);
                };
                view = item;
            }
            view.Tag = this;
            view.MouseEnter += (s, e) => FindMenuControl((ToolStripItem)s)?.OnSelected(this);
            views.Add(view);
            UpdateView(view);
            FillChildren(view);
            return view;
        }

        /// <summary>Forgets a shown item that its menu drops, with the items of its sub-commands.</summary>
        internal void DetachView(ToolStripItem view)
        {
            views.Remove(view);
            if (view is ToolStripMenuItem item) DetachChildren(item);
        }

        private static MenuControl FindMenuControl(ToolStripItem view)
        {
            ToolStrip owner = view.Owner;
            while (owner is ToolStripDropDown dropDown && dropDown.OwnerItem != null) owner = dropDown.OwnerItem.Owner;
            return owner as MenuControl;
        }

        private static void DetachChildren(ToolStripMenuItem item)
        {
            foreach (ToolStripItem child in item.DropDownItems) (child.Tag as MenuCommand)?.DetachView(child);
        }

        private void UpdateViews()
        {
            foreach (var view in views) UpdateView(view);
        }

        private void UpdateView(ToolStripItem view)
        {
            view.Available = visible;
            if (!(view is ToolStripMenuItem item)) return;
            item.Text = text ?? "";
            item.Enabled = enabled;
            item.Checked = isChecked;
            item.Image = image;
            item.ToolTipText = description;
            item.ShortcutKeys = shortcut == Shortcut.None ? Keys.None : (Keys)shortcut;
        }

        private void RebuildChildren()
        {
            foreach (var view in views) FillChildren(view);
        }

        private void FillChildren(ToolStripItem view)
        {
            if (!(view is ToolStripMenuItem item)) return;
            DetachChildren(item);
            item.DropDownItems.Clear();
            foreach (MenuCommand child in commands) item.DropDownItems.Add(child.CreateView(false));
        }
    }

    /// <summary>The ordered sub-commands of a command, a popup menu or a menu bar.</summary>
    public class MenuCommandCollection : CollectionBase
    {
        internal event EventHandler Changed;

        public MenuCommand this[int index]
        {
            get { return (MenuCommand)List[index]; }
        }

        public MenuCommand Add(MenuCommand command)
        {
            List.Add(command);
            return command;
        }

        public void AddRange(MenuCommand[] commands)
        {
            foreach (var command in commands) InnerList.Add(command);
            OnChanged();
        }

        public void Insert(int index, MenuCommand command)
        {
            List.Insert(index, command);
        }

        protected override void OnInsertComplete(int index, object value) { OnChanged(); }
        protected override void OnRemoveComplete(int index, object value) { OnChanged(); }
        protected override void OnClearComplete() { OnChanged(); }
        protected override void OnSetComplete(int index, object oldValue, object newValue) { OnChanged(); }

        private void OnChanged()
        {
            Changed?.Invoke(this, EventArgs.Empty);
        }
    }

    /// <summary>A context menu of commands shown at a screen point.</summary>
    public class PopupMenu : Component
    {
        private readonly MenuCommandCollection commands = new MenuCommandCollection();
        private ContextMenuStrip strip;

        public VisualStyle Style { get; set; }

        public MenuCommandCollection MenuCommands
        {
            get { return commands; }
        }

        /// <summary>Shows the commands at the screen point; a chosen command raises its Click.</summary>
        public MenuCommand TrackPopup(Point screenPos)
        {
            Dismiss();
            strip = new ContextMenuStrip();
            foreach (MenuCommand command in commands) strip.Items.Add(command.CreateView(false));
            var shown = strip;
            shown.Closed += (s, e) => shown.BeginInvoke((MethodInvoker)(() => Release(shown)));
            shown.Show(screenPos);
            // This stub shows the menu without waiting and always returns null, so callers learn
            // the chosen command only through its Click event. DotNetMagic's TrackPopup waits
            // until the menu closes and returns the MenuCommand that was chosen, or null when none
            // was.
            return null;
        }

        /// <summary>Closes the menu if it is shown.</summary>
        public void Dismiss()
        {
            if (strip != null && strip.Visible) strip.Close();
        }

        private void Release(ContextMenuStrip shown)
        {
            foreach (ToolStripItem item in shown.Items) (item.Tag as MenuCommand)?.DetachView(item);
            if (strip == shown) strip = null;
            shown.Dispose();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) Dismiss();
            base.Dispose(disposing);
        }
    }

    /// <summary>A menu bar whose top-level entries are MenuCommands.</summary>
    public class MenuControl : MenuStrip
    {
        private readonly MenuCommandCollection commands = new MenuCommandCollection();

        /// <summary>Raised when the mouse or keyboard moves onto a command.</summary>
        public event CommandHandler Selected;

        public MenuControl()
        {
            commands.Changed += (s, e) => Rebuild();
        }

        public MenuCommandCollection MenuCommands
        {
            get { return commands; }
        }

        /// <summary>
        /// These settings, and Style below, are only stored here and change nothing the MenuStrip
        /// draws or does. In DotNetMagic, Style sets the drawn look of the menu bar.
        /// </summary>
        public bool AllowLayered { get; set; }
        public Animation AnimateStyle { get; set; }
        public int AnimateTime { get; set; }
        public bool IDE2005GradBack { get; set; }
        public bool IgnoreF10 { get; set; }
        public Color HighlightTextColor { get; set; }
        public VisualStyle Style { get; set; }

        public bool MultiLine
        {
            get { return LayoutStyle == ToolStripLayoutStyle.Flow; }
            set { LayoutStyle = value ? ToolStripLayoutStyle.Flow : ToolStripLayoutStyle.HorizontalStackWithOverflow; }
        }

        /// <summary>The stand-in lays its commands out horizontally only.</summary>
        public LayoutDirection Direction { get; set; }

        internal void OnSelected(MenuCommand command)
        {
            Selected?.Invoke(command);
        }

        private void Rebuild()
        {
            SuspendLayout();
            foreach (ToolStripItem item in Items) (item.Tag as MenuCommand)?.DetachView(item);
            Items.Clear();
            foreach (MenuCommand command in commands) Items.Add(command.CreateView(true));
            ResumeLayout();
        }
    }
}
