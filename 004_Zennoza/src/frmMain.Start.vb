Imports Crownwood.DotNetMagic.Menus

Partial Public Class frmMain

    ''' <summary>
    ''' The menus and timers that frmMain declares and its code fills, starts and reads, but that the
    ''' designer never creates: each is created where the code expects it.
    ''' </summary>
    Private Sub InitializeDeclaredParts()
        ' The View menu of the bar is the one m_InitViewMenu fills (CreateDatabasesMenu adds the
        ' databases to it afterwards).
        mnuView = ViewMenu
        ' The plug-ins' commands (m_InitAvailablePlugins fills the menu, or hides it when there are
        ' none) sit in the Tools menu, beside the tools.
        mnuPlugins = New MenuCommand("Plug-ins")
        ToolsMenu.MenuCommands.Add(mnuPlugins)
        ' The maps by their menu paths (CreateMapsMenu), a menu of the bar after File, Edit and View.
        mnuMaps = New MenuCommand("Maps")
        mnuMain.MenuCommands.Insert(3, mnuMaps)
        ' The recently opened projects (cPublic.CreateRecentFilesMenu), before Exit in the File menu
        ' (CreateProjectMenu).
        mnuLastRecentFile = New MenuCommand("Recent files")
        ' The My-Quo button of the toolbar.
        btnMyQuo = btnMyBrasator
        ' One-shot timers: the startup script or the DVD installer (tmrExecuteScriptFile_Tick), the
        ' automatic activation (tmrAutomaticActivation_Tick), and the redraw after the wheel zoomed
        ' (StopButtonActionMain, tmrSendXYMessage_Tick).
        tmrRunScriptFile = New Timer(components) With {.Interval = 500}
        tmrAutoActivation = New Timer(components) With {.Interval = 500}
        tmrRedrawScreen = New Timer(components) With {.Interval = 500}
    End Sub

    ''' <summary>The toolbar's shop buttons open the script's shops.</summary>
    Private Sub btnEShop_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEShop.Click
        goPublic.Script.RunEShop()
    End Sub

    Private Sub btnTileShop_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnTileShop.Click
        goPublic.Script.RunTileShop()
    End Sub

    ''' <summary>The toolbar's My-Quo button runs the Help menu's My-Quo command (AboutToolsMenuClick).</summary>
    Private Sub btnMyQuo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnMyQuo.Click
        ExecuteMenuCommand(goPublic.FindMenuCommand(AboutToolsMenu, "Select MyQuo"), e)
    End Sub

    Private mShownRaised As Boolean

    ''' <summary>
    ''' Shown comes once, the first time the form is shown, as on Windows: Mono raises it again when
    ''' FormMain_Shown makes the form visible after hiding it behind the splash.
    ''' </summary>
    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        If mShownRaised Then Exit Sub
        mShownRaised = True
        MyBase.OnShown(e)
    End Sub

End Class
