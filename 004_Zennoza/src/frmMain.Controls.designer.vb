Partial Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code"

	Friend WithEvents mnuMap As Crownwood.DotNetMagic.Menus.MenuCommand
	Friend WithEvents mnuOpen As Crownwood.DotNetMagic.Menus.MenuCommand
	Friend WithEvents mnuAddWaypoint As Crownwood.DotNetMagic.Menus.MenuCommand
	Friend WithEvents mnuAddEstimate As Crownwood.DotNetMagic.Menus.MenuCommand
	Friend WithEvents mnuAddMeasure As Crownwood.DotNetMagic.Menus.MenuCommand
	Friend WithEvents mnuAddArea As Crownwood.DotNetMagic.Menus.MenuCommand
	Friend WithEvents mnuReverseTrack As Crownwood.DotNetMagic.Menus.MenuCommand
	Friend WithEvents mnuLastRecentFile As Crownwood.DotNetMagic.Menus.MenuCommand
	Friend WithEvents g_ToolTip As ToolTip
    Friend WithEvents imlToolbar As ImageList
    Friend WithEvents mnuImport As Crownwood.DotNetMagic.Menus.MenuCommand

#End Region
End Class
