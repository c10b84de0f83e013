Imports Crownwood.DotNetMagic.Menus

Partial Public Class frmMain

#Region "Main menu parts"

    ' The designer fills mnuMain with FileMenu, EditMenu, ViewMenu, ToolsMenu, WindowMenu,
    ' GPSMenu, HelpMenu and menuOptions; the menu builders reach them under these names.

    ''' <summary>The File menu (rebuildMenuFile fills it).</summary>
    Private ReadOnly Property MenuFileBar() As MenuCommand
        Get
            Return FileMenu
        End Get
    End Property

    ''' <summary>
    ''' The Edit menu of the menu bar (rebuildMenuEdit fills it). Taken from the bar, because the
    ''' EditMenu field is later given the right-click edit menu (CreateRightClickEditMenu).
    ''' </summary>
    Private ReadOnly Property MenuEditBar() As MenuCommand
        Get
            Return mnuMain.MenuCommands(1)
        End Get
    End Property

    ''' <summary>The Window menu with the tool windows (m_InitWindowsMenu fills it).</summary>
    Private ReadOnly Property mnuExplorer() As MenuCommand
        Get
            Return WindowMenu
        End Get
    End Property

    ''' <summary>The options menu (m_InitOptionsMenu fills it).</summary>
    Private ReadOnly Property mnuOptions() As MenuCommand
        Get
            Return menuOptions
        End Get
    End Property

    ''' <summary>The Help menu (InitAboutToolsMenu fills it).</summary>
    Private ReadOnly Property AboutToolsMenu() As MenuCommand
        Get
            Return HelpMenu
        End Get
    End Property

    ''' <summary>The Tools menu, which also takes the plug-ins' commands.</summary>
    Private ReadOnly Property CustomToolsMenu() As MenuCommand
        Get
            Return ToolsMenu
        End Get
    End Property

    ''' <summary>The View menu.</summary>
    Private ReadOnly Property mnuMainView() As MenuCommand
        Get
            Return ViewMenu
        End Get
    End Property

    ''' <summary>
    ''' The menu that holds the tool windows' show/hide commands, which callers look up by their
    ''' Description.
    ''' </summary>
    Public Function GetMainMenu() As MenuCommand
        Return mnuExplorer
    End Function

    Public Function GetMainMenuMain() As MenuCommand
        Return mnuExplorer
    End Function

    ''' <summary>The Edit menu, where cEdit enables and disables the edit commands.</summary>
    Public Function MainMenu() As MenuCommand
        Return MenuEditBar
    End Function

    ''' <summary>The options menu, which opens the quick distance tool.</summary>
    Public Function GetQuickToolsmenu() As MenuCommand
        Return mnuOptions
    End Function

    ' More names of the same menus and parts, as other classes call them.

    ''' <summary>The Window menu (the tool windows' show/hide commands).</summary>
    Public Function MainMenuCommands() As MenuCommand
        Return mnuExplorer
    End Function

    Public Function GetWindowsMenu() As MenuCommand
        Return mnuExplorer
    End Function

    Public Function GetDockWindowsMenu() As MenuCommand
        Return mnuExplorer
    End Function

    Public ReadOnly Property CommandBarManager() As MenuCommand
        Get
            Return mnuExplorer
        End Get
    End Property

    ''' <summary>The options menu, which opens the quick distance, profile and 3D view tools.</summary>
    Public ReadOnly Property MainMenu1() As MenuCommand
        Get
            Return mnuOptions
        End Get
    End Property

    Public ReadOnly Property View3DMenuCommandName() As MenuCommand
        Get
            Return mnuOptions
        End Get
    End Property

    Public ReadOnly Property QuoQuickExtrasCommand() As MenuCommand
        Get
            Return mnuOptions
        End Get
    End Property

    ''' <summary>The menu bar.</summary>
    Public ReadOnly Property Mnu() As MenuControl
        Get
            Return mnuMain
        End Get
    End Property

    ''' <summary>The maps menu (CreateMapsMenu fills it).</summary>
    Public ReadOnly Property SubMenuCmdCollection() As MenuCommand
        Get
            Return mnuMaps
        End Get
    End Property

    Public ReadOnly Property cmbMap() As MenuCommand
        Get
            Return mnuMaps
        End Get
    End Property

    ''' <summary>The databases menu (CreateDatabasesMenu fills it).</summary>
    Private ReadOnly Property mnuViewDatabase() As MenuCommand
        Get
            Return mnuDatabases
        End Get
    End Property

    Public Function GetDatabaseMenu() As MenuCommand
        Return mnuDatabases
    End Function

    ''' <summary>The map's tooltip.</summary>
    Public Function MapToolTip() As ToolTip
        Return ToolTipMain
    End Function

    ''' <summary>The timer of the delayed redraw.</summary>
    Public ReadOnly Property tmrRedraw() As Timer
        Get
            Return tmrRedrawScreen
        End Get
    End Property

    ''' <summary>Runs a menu command as if it were clicked; Nothing or a disabled one does nothing.</summary>
    Public Sub ExecuteMenuCommand(ByVal Command As MenuCommand, ByVal e As EventArgs)
        If Command Is Nothing Then Exit Sub
        If Not Command.Enabled Then Exit Sub
        Command.OnClick(e)
    End Sub

    ''' <summary>
    ''' The Window menu's commands (m_InitWindowsMenu) are told apart by their Description; they
    ''' are carried out by mnuWindowMenu_DropDown, which reads the command from the item's Tag.
    ''' </summary>
    Public Sub OnExplorerWindowClick(ByVal sender As Object, ByVal e As EventArgs)
        If sender Is Nothing Then Exit Sub
        Select Case CStr(sender.Description)
            Case "Shows or hides explorer tool window" : sender.Tag = eFormTypes.ExplorerForm
            Case "Shows or hides search form" : sender.Tag = eFormTypes.SearchForm
            Case "Shows or hides the Google Earth tool" : sender.Tag = eFormTypes.GoogleMapsForm
            Case "Makes the next tool window closable" : sender.Tag = eFormTypes.MainForm
            Case "Closes the focused tool window" : sender.Tag = eFormTypes.ToolForm
            Case "" : sender.Tag = eFormTypes.ImageForm
            Case "Set the focused tool window transparent" : sender.Tag = eFormTypes.QBrowserForm
            Case Else : Exit Sub
        End Select
        mnuWindowMenu_DropDown(sender, e)
    End Sub

#End Region

#Region "Startup"

    ''' <summary>The map screen follows the window's size (as on every resize).</summary>
    Public Sub SetFormLayout(ByVal sender As Object, ByVal e As EventArgs)
        frmMain_Resize(sender, e)
    End Sub

    ''' <summary>Menu bar, toolbar, status bar and map screen as the settings say.</summary>
    Private Sub PrepareScreens()
        goPublic.PrepareUserInterface(True, goPublic.Settings.ViewToolbar, goPublic.Settings.ViewStatusBar, True)
    End Sub

    ''' <summary>The window's texts in the current language.</summary>
    Private Sub LoadLocalizations()
        Translate()
    End Sub

    ' The popup builders of the startup. The map's, the project tree's and the points' right-click
    ' menus are made on each right click (cPublic.CreateMainRightClickMenu,
    ' CreateMapObjectsRightClickMenu), the status bar's by CreateDisplayMenus and
    ' CreateDisplayCrdSysMenu; the builders below do the rest.

    ''' <summary>The project commands: the File menu, with the recent projects before Exit.</summary>
    Private Sub CreateProjectMenu()
        rebuildMenuFile()
        MenuFileBar.MenuCommands.Insert(MenuFileBar.MenuCommands.Count - 2, mnuLastRecentFile)
    End Sub

    ''' <summary>The commands on the selected objects: the Edit menu.</summary>
    Private Sub CreateObjectMenu()
        rebuildMenuEdit()
    End Sub

    ''' <summary>The mini-map's menus in the explorer: the maps that have one, and its options.</summary>
    Private Sub CreateMinimapMenu()
        fExplorer.PrepareMiniMapMenus()
    End Sub

    ''' <summary>The list of recently opened projects.</summary>
    Private Sub CreateProjectListMenu()
        goPublic.CreateRecentFilesMenu()
    End Sub

    ''' <summary>Made by CreateDisplayMenus and CreateDisplayCrdSysMenu, which the startup calls.</summary>
    Private Sub CreateStatusBarRightClickMenu()
    End Sub

    ''' <summary>This window has no GPS popup of its own: GPS work is done in frmLiveGps.</summary>
    Private Sub CreateGpsMenu()
    End Sub

    ''' <summary>This window has no coordinate search popup: frmJumpToCoordinate does that.</summary>
    Private Sub CreateSearchCoordinatesMenu()
    End Sub

    ''' <summary>This window has no hyperlink menus for the project tree.</summary>
    Private Sub CreateTreeViewHyperlinksMenu()
    End Sub

    ''' <summary>This window has no hyperlink menus for object details.</summary>
    Private Sub CreateObjectDetailsHyperlinksMenu()
    End Sub

    ''' <summary>GPS points are edited through the project tree's right-click menu.</summary>
    Private Sub CreateGpsEditPopupMenu()
    End Sub

#End Region

#Region "Map messages"

    ''' <summary>
    ''' Hands a mouse action on the map (cQWinMapMessage) to every owned window that asks for map
    ''' messages (ReceiveMapMessages), with the current MouseInfo and the real-time layer's graphics
    ''' (Nothing where there is none). A window without these members, or one whose handler fails,
    ''' is skipped, so the others still get the message.
    ''' </summary>
    Public Sub SendMapMessage(ByVal MouseAction As Integer, ByVal MouseButton As MouseButtons, ByVal g As Graphics)
        For Each ChildForm As Object In Me.OwnedForms
            Dim Receive As Boolean = False
            Try
                Receive = ChildForm.ReceiveMapMessages
            Catch ex As Exception
                'Form does not have "ReceiveMapMessages"
            End Try
            If Receive Then
                Try
                    ChildForm.MapMessage(MouseAction, MouseButton, goPublic.MouseInfo, g)
                Catch ex As Exception
                    goPublic.LogError("Zennoza", "", "frmMain", "SendMapMessage", ChildForm.GetType.Name, ex.Message, MouseAction.ToString, False)
                End Try
            End If
        Next
    End Sub

#End Region

End Class
