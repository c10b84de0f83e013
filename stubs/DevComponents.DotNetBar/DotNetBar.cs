// Stand-in for DevComponents.DotNetBar (Bar, BaseItem, ButtonItem, LabelItem, ControlContainerItem
// and their enums), the toolbars of an outside UI control library that 004_Zennoza uses (frmMain,
// frmExplorer, frmAdvancedPrint, frmGoogleMaps). A Bar is a ToolStrip; each item shows as a
// ToolStrip item (a ButtonItem with SubItems as a split button whose menu holds them) and a
// ButtonItem raises Click when its item is clicked.
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    public enum eButtonStyle
    {
        Default = 0,
        ImageAndText = 1
    }

    public enum eImagePosition
    {
        Left = 0,
        Top = 1
    }

    public enum eMenuVisibility
    {
        VisibleIfRecentlyUsed = 0,
        VisibleAlways = 1
    }

    /// <summary>The colours a bar is painted with.</summary>
    public class ColorScheme
    {
        public Color BarBackground { get; set; }
        public Color BarBackground2 { get; set; }
        public int BarBackgroundGradientAngle { get; set; }
        public Color BarCaptionInactiveBackground { get; set; }
    }

    /// <summary>One entry of a Bar or of a ButtonItem's menu.</summary>
    public abstract class BaseItem : Component
    {
        private bool visible = true;
        private bool enabled = true;
        private bool beginGroup;
        private string text = "";
        private string tooltip = "";
        private ToolStripItem view;
        private readonly SubItemsCollection subItems;

        /// <summary>Raised when the item must be shown by another kind of ToolStrip item.</summary>
        internal event EventHandler ViewChanged;

        protected BaseItem()
        {
            subItems = new SubItemsCollection();
            subItems.Changed += (s, e) => OnSubItemsChanged();
        }

        public string Name { get; set; }
        public object Tag { get; set; }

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

        public bool Visible
        {
            get { return visible; }
            set { visible = value; UpdateView(); ViewChanged?.Invoke(this, EventArgs.Empty); }
        }

        public bool Enabled
        {
            get { return enabled; }
            set { enabled = value; UpdateView(); }
        }

        /// <summary>A separator stands before an item that begins a group.</summary>
        public bool BeginGroup
        {
            get { return beginGroup; }
            set { beginGroup = value; ViewChanged?.Invoke(this, EventArgs.Empty); }
        }

        public SubItemsCollection SubItems
        {
            get { return subItems; }
        }

        /// <summary>The ToolStrip item that shows this item (menu: whether it stands in a drop-down menu).</summary>
        internal ToolStripItem GetView(bool menu)
        {
            if (view == null || IsMenuView(view) != menu)
            {
                view = CreateView(menu);
                UpdateView();
            }
            return view;
        }

        private static bool IsMenuView(ToolStripItem item)
        {
            return item is ToolStripMenuItem;
        }

        protected abstract ToolStripItem CreateView(bool menu);

        protected virtual void Update(ToolStripItem item)
        {
            item.Text = text;
            item.ToolTipText = tooltip;
            item.Enabled = enabled;
            item.Available = visible;
        }

        protected void UpdateView()
        {
            if (view != null) Update(view);
        }

        /// <summary>Drops the shown item so that the next GetView makes it anew.</summary>
        protected void ResetView()
        {
            view = null;
            ViewChanged?.Invoke(this, EventArgs.Empty);
        }

        protected virtual void OnSubItemsChanged()
        {
            ResetView();
        }

        /// <summary>Fills a drop-down with the SubItems, a separator before each that begins a group.</summary>
        internal void FillDropDown(ToolStripDropDownItem dropDown)
        {
            dropDown.DropDownItems.Clear();
            foreach (BaseItem sub in subItems)
            {
                if (sub.BeginGroup && dropDown.DropDownItems.Count > 0) dropDown.DropDownItems.Add(new ToolStripSeparator());
                dropDown.DropDownItems.Add(sub.GetView(true));
            }
        }
    }

    /// <summary>The items of a Bar or the sub-items of an item, in their order.</summary>
    public class SubItemsCollection : CollectionBase
    {
        internal event EventHandler Changed;

        public BaseItem this[int index]
        {
            get { return (BaseItem)List[index]; }
        }

        public int Add(BaseItem item)
        {
            return List.Add(item);
        }

        public void AddRange(BaseItem[] items)
        {
            foreach (var item in items) InnerList.Add(item);
            OnChanged();
        }

        protected override void OnInsertComplete(int index, object value) { OnChanged(); }
        protected override void OnRemoveComplete(int index, object value) { OnChanged(); }
        protected override void OnClearComplete() { OnChanged(); }

        private void OnChanged()
        {
            Changed?.Invoke(this, EventArgs.Empty);
        }
    }

    /// <summary>A button of a Bar; with SubItems it opens a menu of them from its arrow.</summary>
    public class ButtonItem : BaseItem
    {
        private Image image;
        private bool isChecked;
        private eButtonStyle buttonStyle = eButtonStyle.Default;
        private eImagePosition imagePosition = eImagePosition.Left;

        public event EventHandler Click;

        public Image Image
        {
            get { return image; }
            set { image = value; UpdateView(); }
        }

        public bool Checked
        {
            get { return isChecked; }
            set { isChecked = value; UpdateView(); }
        }

        public eButtonStyle ButtonStyle
        {
            get { return buttonStyle; }
            set { buttonStyle = value; UpdateView(); }
        }

        public eImagePosition ImagePosition
        {
            get { return imagePosition; }
            set { imagePosition = value; UpdateView(); }
        }

        protected virtual void OnClick(EventArgs e)
        {
            Click?.Invoke(this, e);
        }

        protected override ToolStripItem CreateView(bool menu)
        {
            if (menu)
            {
                var menuItem = new ToolStripMenuItem();
                menuItem.Click += (s, e) => { if (SubItems.Count == 0) OnClick(EventArgs.Empty); };
                FillDropDown(menuItem);
                return menuItem;
            }
            if (SubItems.Count > 0)
            {
                var split = new ToolStripSplitButton();
                split.ButtonClick += (s, e) => OnClick(EventArgs.Empty);
                FillDropDown(split);
                return split;
            }
            var button = new ToolStripButton();
            button.Click += (s, e) => OnClick(EventArgs.Empty);
            return button;
        }

        protected override void Update(ToolStripItem item)
        {
            base.Update(item);
            item.Image = image;
            bool showText = Text.Length > 0 && (buttonStyle == eButtonStyle.ImageAndText || image == null || item is ToolStripMenuItem);
            item.DisplayStyle = showText && image != null ? ToolStripItemDisplayStyle.ImageAndText
                : image != null ? ToolStripItemDisplayStyle.Image : ToolStripItemDisplayStyle.Text;
            item.TextImageRelation = imagePosition == eImagePosition.Top && !(item is ToolStripMenuItem)
                ? TextImageRelation.ImageAboveText : TextImageRelation.ImageBeforeText;
            if (item is ToolStripButton button) button.Checked = isChecked;
            else if (item is ToolStripMenuItem menuItem) menuItem.Checked = isChecked;
        }
    }

    /// <summary>A text label of a Bar.</summary>
    public class LabelItem : BaseItem
    {
        protected override ToolStripItem CreateView(bool menu)
        {
            return new ToolStripLabel();
        }
    }

    /// <summary>An item of a Bar that shows a control (e.g. a check box).</summary>
    public class ControlContainerItem : BaseItem
    {
        private Control control;

        public Control Control
        {
            get { return control; }
            set { control = value; ResetView(); }
        }

        public bool AllowItemResize { get; set; }
        public eMenuVisibility MenuVisibility { get; set; }

        protected override ToolStripItem CreateView(bool menu)
        {
            if (control == null) return new ToolStripLabel();
            var host = new ToolStripControlHost(control);
            // A dropped host is not finalized: Mono's would dispose the form's control from the finalizer.
            GC.SuppressFinalize(host);
            host.AutoSize = AllowItemResize;
            if (!AllowItemResize) host.Size = control.Size;
            return host;
        }

        protected override void Update(ToolStripItem item)
        {
            item.Enabled = Enabled;
            item.Available = Visible;
            item.ToolTipText = Tooltip;
        }
    }

    /// <summary>A toolbar of BaseItems.</summary>
    public class Bar : ToolStrip, ISupportInitialize
    {
        private readonly SubItemsCollection items = new SubItemsCollection();
        private readonly ColorScheme colorScheme = new ColorScheme();
        private bool initializing;
        private bool rebuildPending;

        public Bar()
        {
            GripStyle = ToolStripGripStyle.Hidden;
            items.Changed += (s, e) => ItemsChanged();
        }

        public new SubItemsCollection Items
        {
            get { return items; }
        }

        /// <summary>
        /// The colours are stored here but never used for painting, so the bar keeps the
        /// ToolStrip's own colours. DotNetBar paints its bar with the colour scheme.
        /// </summary>
        public ColorScheme ColorScheme
        {
            get { return colorScheme; }
        }

        /// <summary>
        /// These options are stored here and change nothing. In DotNetBar they govern docking,
        /// undocking, auto-hiding, customizing and the bar's rounded corners.
        /// </summary>
        public bool CanAutoHide { get; set; }
        public bool CanCustomize { get; set; }
        public bool CanDockBottom { get; set; }
        public bool CanDockLeft { get; set; }
        public bool CanDockRight { get; set; }
        public bool CanDockTab { get; set; }
        public bool CanReorderTabs { get; set; }
        public bool CanUndock { get; set; }
        public bool DisplayMoreItemsOnMenu { get; set; }
        public bool RoundCorners { get; set; }
        public bool SaveLayoutChanges { get; set; }

        public int PaddingLeft
        {
            get { return Padding.Left; }
            set { Padding = new Padding(value, Padding.Top, Padding.Right, Padding.Bottom); }
        }

        public int PaddingTop
        {
            get { return Padding.Top; }
            set { Padding = new Padding(Padding.Left, value, Padding.Right, Padding.Bottom); }
        }

        public int PaddingRight
        {
            get { return Padding.Right; }
            set { Padding = new Padding(Padding.Left, Padding.Top, value, Padding.Bottom); }
        }

        public int PaddingBottom
        {
            get { return Padding.Bottom; }
            set { Padding = new Padding(Padding.Left, Padding.Top, Padding.Right, value); }
        }

        public void BeginInit()
        {
            initializing = true;
        }

        public void EndInit()
        {
            initializing = false;
            if (rebuildPending) Rebuild();
        }

        private void ItemsChanged()
        {
            foreach (BaseItem item in items)
            {
                item.ViewChanged -= ItemViewChanged;
                item.ViewChanged += ItemViewChanged;
            }
            Rebuild();
        }

        private void ItemViewChanged(object sender, EventArgs e)
        {
            Rebuild();
        }

        /// <summary>Shows the items in order, a separator before each that begins a group.</summary>
        private void Rebuild()
        {
            if (initializing)
            {
                rebuildPending = true;
                return;
            }
            rebuildPending = false;
            SuspendLayout();
            base.Items.Clear();
            foreach (BaseItem item in items)
            {
                if (item.BeginGroup && base.Items.Count > 0)
                {
                    var separator = new ToolStripSeparator();
                    separator.Available = item.Visible;
                    base.Items.Add(separator);
                }
                base.Items.Add(item.GetView(false));
            }
            ResumeLayout();
        }
    }
}
