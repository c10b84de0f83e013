Partial Class frmExplorer
    Inherits System.Windows.Forms.Form

    Friend WithEvents tabExplorer As Crownwood.DotNetMagic2005.Controls.TabControl

    Friend WithEvents tabLoadedMaps As Crownwood.DotNetMagic2005.Controls.TabPage
    Friend WithEvents tabProject As Crownwood.DotNetMagic2005.Controls.TabPage
    Friend WithEvents tabToolbox As Crownwood.DotNetMagic2005.Controls.TabPage
    Friend WithEvents propMaps As System.Windows.Forms.PropertyGrid
    Friend WithEvents treeMaps As Crownwood.DotNetMagic2005.Controls.TreeControl
    Friend WithEvents tabMiniMaps As Crownwood.DotNetMagic2005.Controls.TabPage
    Friend WithEvents picMiniMap As System.Windows.Forms.PictureBox
    Friend WithEvents mnuMiniMaps As Crownwood.DotNetMagic.Menus.MenuControl
    Friend WithEvents cmdMiniMapsNewScreen As Crownwood.DotNetMagic.Menus.MenuCommand
    Friend WithEvents cmdMiniMapsNewProject As Crownwood.DotNetMagic.Menus.MenuCommand
    Friend WithEvents tipMiniMaps As System.Windows.Forms.ToolTip
    Friend WithEvents propMapScreen As System.Windows.Forms.PropertyGrid
    Friend WithEvents treeProject As Crownwood.DotNetMagic2005.Controls.TreeControl
    Friend WithEvents propProject As System.Windows.Forms.PropertyGrid
    Friend WithEvents scProjectObjects As System.Windows.Forms.SplitContainer
    Friend WithEvents scProjectMain As System.Windows.Forms.SplitContainer
    Friend WithEvents scLMapsMain As System.Windows.Forms.SplitContainer
    Friend WithEvents DataGridPoints As System.Windows.Forms.DataGridView
    Friend WithEvents tabHistory As Crownwood.DotNetMagic2005.Controls.TabPage
    Friend WithEvents lstHistory As System.Windows.Forms.ListBox
    Friend WithEvents scLMapsUMaps As System.Windows.Forms.SplitContainer
    Friend WithEvents lstUserMaps As System.Windows.Forms.ListBox
    Friend WithEvents lstFileContent As System.Windows.Forms.ListBox
    Friend WithEvents lbFileContent As System.Windows.Forms.Label
    Friend WithEvents barProject As DevComponents.DotNetBar.Bar
    Friend WithEvents btnProjectNewGroup As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnProjectNewLayer As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnProjectSearch As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnProjectMoveUp As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnProjectMoveDown As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnProjectTreeView As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnProjectContent As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnProjectFileContent As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnProjectProperties As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents barLoadedMaps As DevComponents.DotNetBar.Bar
    Friend WithEvents barHistory As DevComponents.DotNetBar.Bar
    Friend WithEvents btnUndo As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnRedo As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnClear As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnHistoryOnOff As DevComponents.DotNetBar.ButtonItem

End Class
