// Stand-in for Crownwood.DotNetMagic.Controls.TabControl and TabPage, the tab controls of an outside
// UI control library that 004_Zennoza uses (frmProfile). Built on the System.Windows.Forms tab
// control: a TabPage's Title is its tab text, Selected selects it, and SelectionChanged reports the
// page left and the page shown. TabControlBase also serves Crownwood.DotNetMagic2005.Controls.
using System;
using System.Drawing;
using System.Windows.Forms;
using Crownwood.DotNetMagic.Common;

namespace Crownwood.DotNetMagic.Controls
{
    /// <summary>The tab control behind both tab control stand-ins.</summary>
    public abstract class TabControlBase<TPage> : System.Windows.Forms.TabControl where TPage : System.Windows.Forms.TabPage
    {
        private int pendingIndex = -1;
        private TPage lastPage;
        private TabPageCollection<TPage> pages;

        /// <summary>The pages, typed as this control's TabPage.</summary>
        public new TabPageCollection<TPage> TabPages
        {
            get { return pages ?? (pages = new TabPageCollection<TPage>(base.TabPages)); }
        }

        public bool OfficeDockSides { get; set; }
        public bool ShowDropSelect { get; set; }
        public bool TextTips { get; set; }
        public bool AllowDragReorder { get; set; }
        public bool RecordFocus { get; set; }

        public bool PositionTop
        {
            get { return Alignment == TabAlignment.Top; }
            set { Alignment = value ? TabAlignment.Top : TabAlignment.Bottom; }
        }

        /// <summary>An index set before its page is added is kept until the page comes.</summary>
        public new int SelectedIndex
        {
            get { return base.SelectedIndex; }
            set
            {
                if (value >= TabCount) { pendingIndex = value; return; }
                pendingIndex = -1;
                base.SelectedIndex = value;
            }
        }

        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            ShowToolTips = true;
            if (pendingIndex >= 0 && pendingIndex < TabCount)
            {
                int index = pendingIndex;
                pendingIndex = -1;
                base.SelectedIndex = index;
            }
            if (lastPage == null) lastPage = base.SelectedTab as TPage;
        }

        protected override void OnSelectedIndexChanged(EventArgs e)
        {
            base.OnSelectedIndexChanged(e);
            var oldPage = lastPage;
            lastPage = base.SelectedTab as TPage;
            if (oldPage != lastPage) OnSelectionChanged(oldPage, lastPage);
        }

        protected abstract void OnSelectionChanged(TPage oldPage, TPage newPage);
    }

    /// <summary>The pages of a tab control.</summary>
    public class TabPageCollection<TPage> : System.Collections.IEnumerable where TPage : System.Windows.Forms.TabPage
    {
        private readonly System.Windows.Forms.TabControl.TabPageCollection inner;

        internal TabPageCollection(System.Windows.Forms.TabControl.TabPageCollection inner)
        {
            this.inner = inner;
        }

        public int Count
        {
            get { return inner.Count; }
        }

        public TPage this[int index]
        {
            get { return (TPage)inner[index]; }
        }

        public void AddRange(TPage[] pages)
        {
            inner.AddRange(pages);
        }

        public void Remove(TPage page)
        {
            inner.Remove(page);
        }

        public System.Collections.IEnumerator GetEnumerator()
        {
            return inner.GetEnumerator();
        }
    }

    /// <summary>The page behind both tab page stand-ins: Title is the tab text.</summary>
    public class TabPageBase : System.Windows.Forms.TabPage
    {
        private bool selectRequested;

        public string Title
        {
            get { return Text; }
            set { Text = value; }
        }

        public Color InactiveBackColor { get; set; }
        public Color InactiveTextBackColor { get; set; }
        public Color InactiveTextColor { get; set; }
        public Color SelectBackColor { get; set; }
        public Color SelectTextBackColor { get; set; }
        public Color SelectTextColor { get; set; }

        public string ToolTip
        {
            get { return ToolTipText; }
            set { ToolTipText = value; }
        }

        /// <summary>True when this is the page shown; setting True shows it.</summary>
        public bool Selected
        {
            get { return Parent is System.Windows.Forms.TabControl tabs ? tabs.SelectedTab == this : selectRequested; }
            set
            {
                selectRequested = value;
                if (value && Parent is System.Windows.Forms.TabControl tabs) tabs.SelectedTab = this;
            }
        }

        protected override void OnParentChanged(EventArgs e)
        {
            base.OnParentChanged(e);
            if (selectRequested && Parent is System.Windows.Forms.TabControl tabs) tabs.SelectedTab = this;
        }
    }

    public delegate void SelectTabHandler(TabControl sender, TabPage oldPage, TabPage newPage);

    /// <summary>A tab control of TabPages.</summary>
    public class TabControl : TabControlBase<TabPage>
    {
        public VisualStyle Style { get; set; }

        public event SelectTabHandler SelectionChanged;

        protected override void OnSelectionChanged(TabPage oldPage, TabPage newPage)
        {
            SelectionChanged?.Invoke(this, oldPage, newPage);
        }
    }

    /// <summary>One page of a TabControl.</summary>
    public class TabPage : TabPageBase
    {
    }
}
