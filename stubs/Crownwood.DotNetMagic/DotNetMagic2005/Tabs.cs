// Stand-in for Crownwood.DotNetMagic2005.Common.VisualStyle and Crownwood.DotNetMagic2005.Controls
// TabControl/TabPage, the tab controls of an outside UI control library that 004_Zennoza uses
// (frmMain, frmExplorer, frmSearch, frmPreferences, frmRouteCard), built on the
// System.Windows.Forms tab control like Crownwood.DotNetMagic.Controls.TabControl.
using Crownwood.DotNetMagic.Controls;

namespace Crownwood.DotNetMagic2005.Common
{
    /// <summary>Drawing style of a control; numbers as in Crownwood.DotNetMagic.Common.VisualStyle.</summary>
    public enum VisualStyle
    {
        IDE2005 = 0,
        Office2003 = 1,
        Office2007 = 2,
        Office2007Blue = 3
    }
}

namespace Crownwood.DotNetMagic2005.Controls
{
    using Crownwood.DotNetMagic2005.Common;

    /// <summary>Shade of the IDE2005 look.</summary>
    public enum IDE2005Style
    {
        StandardDark = 1
    }

    public delegate void SelectTabHandler(TabControl sender, TabPage oldPage, TabPage newPage);

    /// <summary>A tab control of TabPages; SelectionChanged reports the page left and the page shown.</summary>
    public class TabControl : TabControlBase<TabPage>
    {
        public VisualStyle Style { get; set; }
        public IDE2005Style IDE2005Style { get; set; }

        public event SelectTabHandler SelectionChanged;

        protected override void OnSelectionChanged(TabPage oldPage, TabPage newPage)
        {
            SelectionChanged?.Invoke(this, oldPage, newPage);
        }
    }

    /// <summary>One page of a TabControl; Title is its tab text.</summary>
    public class TabPage : TabPageBase
    {
    }
}
