Option Strict Off
Option Explicit On

Imports Crownwood.DotNetMagic.Menus

' Names under which frmMain's files reach the form's own members, and the few members they call that
' the form did not have.
Partial Public Class frmMain

#Region "Menus"

    ''' <summary>The Window menu, where ChildClosing unchecks a closed tool window's command.</summary>
    Private ReadOnly Property mnuItemMain_Window() As MenuCommand
        Get
            Return mnuExplorer
        End Get
    End Property

    ''' <summary>The options menu opens the tools (quick distance, 3D view, ...) that Run...Tool starts.</summary>
    Private Function ToolsBarMenu() As MenuCommand
        Return mnuOptions
    End Function

    Private ReadOnly Property PluginsMenu() As MenuCommand
        Get
            Return mnuPlugins
        End Get
    End Property

    ''' <summary>The plug-ins menu, whose commands SetPluginMenuCheckedState checks by text.</summary>
    Private ReadOnly Property dpv() As MenuCommand
        Get
            Return mnuPlugins
        End Get
    End Property

    ' A tool, plug-in or sales command is run as a click on it (its own handler does the work).
    Private Sub cmdCheckedBarItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        ExecuteMenuCommand(sender, e)
    End Sub

    Private Sub OnPluginsMenuClick(ByVal sender As Object, ByVal e As EventArgs)
        ExecuteMenuCommand(sender, e)
    End Sub

    Private Sub OnToolsMenuClick(ByVal sender As Object, ByVal e As EventArgs)
        ExecuteMenuCommand(sender, e)
    End Sub

    Private Sub SalesToolsMenuItemClick(ByVal sender As Object, ByVal e As EventArgs)
        ExecuteMenuCommand(sender, e)
    End Sub

    ''' <summary>The Description keys of the loaded forms menu and of the map commands of the child menus.</summary>
    Private NotInheritable Class eMainPopupMenuCommandClick
        ''' <summary>A loaded map's command: cPublic.OnMainPopupMenuClick sets the map named in Tag.</summary>
        Public Const BeginMapping As String = "SetMapByName"
        ''' <summary>The marker after which PrepareLoadedFormsMenu lists the loaded forms.</summary>
        Public Const LoadedFormsBegin As String = "LoadedForms"
        Public Const CloseAllForms As String = "CloseAllForms"
    End Class

    Private NotInheritable Class cCommandname
        Public Const LoadedForms As String = eMainPopupMenuCommandClick.LoadedFormsBegin
        Public Const LoadedFormsEND As String = "LoadedFormsEND"
    End Class

    Private mLoadedFormsMenu As MenuCommand

    ''' <summary>
    ''' The loaded forms menu: its markers (LoadedForms, LoadedFormsEND) enclose one command per loaded
    ''' form, which PrepareLoadedFormsMenu puts there; the close-all command after them shows once a
    ''' form is loaded.
    ''' </summary>
    Private Function LoadedFormsMenu() As MenuCommand
        If mLoadedFormsMenu Is Nothing Then
            mLoadedFormsMenu = New MenuCommand("")
            Dim mc As New MenuCommand("-")
            mc.Description = cCommandname.LoadedForms
            mLoadedFormsMenu.MenuCommands.Add(mc)
            mc = New MenuCommand("-")
            mc.Description = cCommandname.LoadedFormsEND
            mLoadedFormsMenu.MenuCommands.Add(mc)
            mc = New MenuCommand(GetLanguageValue(32, "", "", "", "", "", "", ""), AddressOf OnCloseAllFormsClick)
            mc.Description = eMainPopupMenuCommandClick.CloseAllForms
            mc.Visible = False
            mLoadedFormsMenu.MenuCommands.Add(mc)
        End If
        Return mLoadedFormsMenu
    End Function

    Private Sub OnCloseAllFormsClick(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In LoadedForms.ToArray()
            f.Close()
        Next
    End Sub

    ''' <summary>The main menu's and the popup menus' builders, which the startup runs.</summary>
    Private NotInheritable Class cMenuBuilder
        Private ReadOnly mBuild As Action
        Public Sub New(ByVal Build As Action)
            mBuild = Build
        End Sub
        Public Sub Initialize()
            mBuild()
        End Sub
    End Class

    Private ReadOnly Property cMainMenu() As cMenuBuilder
        Get
            Return New cMenuBuilder(Sub()
                                        m_InitViewMenu()
                                        m_InitOptionsMenu()
                                        m_InitAvailablePlugins()
                                        m_InitWindowsMenu()
                                        InitAboutToolsMenu()
                                        CreateDatabasesMenu()
                                    End Sub)
        End Get
    End Property

    Private ReadOnly Property cSideMenu() As cMenuBuilder
        Get
            Return New cMenuBuilder(Sub()
                                        CreateExportMenu()
                                        CreatePrintMenu()
                                    End Sub)
        End Get
    End Property

    ''' <summary>Constants of the databases menu, the display menus and the coordinate system names.</summary>
    Private NotInheritable Class MySettings
        ''' <summary>cDatabase.DbType (the "type" of a database file): a project database or a database.</summary>
        Public Const Database_Project As String = "project"
        Public Const Database_Database As String = "database"
        ''' <summary>The separator before the map's coordinate systems in the display menu.</summary>
        Public Const MenuHeader_MapCrdSys As String = "-"
        ''' <summary>The display menu's command that takes the coordinate systems.</summary>
        Public Const MenuCommand_DisplayCoordSystem As String = "mnudispcrdsys"
    End Class

    ''' <summary>The display menu (DisplayMenu), which also holds the coordinate systems' command.</summary>
    Private ReadOnly Property mnuStatusDispCrdSys() As MenuCommand
        Get
            Return DisplayMenu
        End Get
    End Property

    ' GetCoordSysName's keys of the coordinate system names (geographic and projected), and
    ' GetCoordSysUse's element for a system shown in the menus; WGS84 is the separator before 200.
    Private Const SysCmd_Geo As String = "/CoordSys/Names/Sys"
    Private Const SysCmd_Proj As String = "/CoordSys/Names/Sys"
    Private Const SysCmd_Wgs84 As String = "-"
    Private Const CoordSys_Visible As String = "visible"

    ''' <summary>Mini map key "None" (no mini map chosen): a newly loaded map shows its own.</summary>
    Private ReadOnly Property MiniMapKey_Auto() As String
        Get
            Return KeyTypes.None
        End Get
    End Property

#End Region

#Region "Status bar, tooltips, timers"

    ' The map's and the status bar's tooltips are the one ToolTipMain.
    Private ReadOnly Property ToolTip1() As ToolTip
        Get
            Return ToolTipMain
        End Get
    End Property

    Private ReadOnly Property ToolTipX() As ToolTip
        Get
            Return ToolTipMain
        End Get
    End Property

    Private ReadOnly Property sbarXY() As ToolTip
        Get
            Return ToolTipMain
        End Get
    End Property

    ' The print commands' captions (Translate); the print commands are in the File menu and the
    ' right-click menus, so these buttons are on no bar.
    Private ReadOnly btnPrintSub As New DevComponents.DotNetBar.ButtonItem
    Private ReadOnly btnAdvancedPrintSub As New DevComponents.DotNetBar.ButtonItem
    Private ReadOnly btnPageSetup As New DevComponents.DotNetBar.ButtonItem
    Private ReadOnly btnPrintPreview As New DevComponents.DotNetBar.ButtonItem
    Private ReadOnly btnPrintAllPages As New DevComponents.DotNetBar.ButtonItem
    Private ReadOnly btnSmallPrintArea As New DevComponents.DotNetBar.ButtonItem
    Private ReadOnly lblPrintAsMap As New DevComponents.DotNetBar.LabelItem
    Private ReadOnly btnPrintAsMap As New DevComponents.DotNetBar.ButtonItem
    Private ReadOnly btnPrintFromAToB As New DevComponents.DotNetBar.ButtonItem

    ' The timers under the names the handlers use: the startup script / DVD install, the automatic
    ' activation, and the delayed full redraw after a wheel zoom (while it runs, only the maps are drawn).
    Private ReadOnly Property tmrExecuteScriptFile() As Timer
        Get
            Return tmrRunScriptFile
        End Get
    End Property

    Private ReadOnly Property InstallFromDvdTimer() As Timer
        Get
            Return tmrRunScriptFile
        End Get
    End Property

    Private ReadOnly Property tmrAutomaticActivation() As Timer
        Get
            Return tmrAutoActivation
        End Get
    End Property

    Private ReadOnly Property AutomaticUpdatesTimer() As Timer
        Get
            Return tmrAutoActivation
        End Get
    End Property

    Private ReadOnly Property StopButtonActionMain() As Timer
        Get
            Return tmrRedraw
        End Get
    End Property

    ''' <summary>
    ''' The delayed redraw that the wheel restarts (StopButtonActionMain): its tick redraws the map
    ''' once and sends the cursor message (tmrSendXYMessage_Tick).
    ''' </summary>
    Private ReadOnly Property tmrSendXYMessage() As Timer
        Get
            Return tmrRedrawScreen
        End Get
    End Property

    ''' <summary>Keeps the map moving at an edge; nothing starts it.</summary>
    Private ReadOnly tmrMapMoveContinue As New Timer

    ''' <summary>The script that tmrExecuteScriptFile runs (the startup script or the DVD's installer).</summary>
    Private Property StartupScriptFile() As String
        Get
            Return m_StartupScriptFile
        End Get
        Set(ByVal value As String)
            m_StartupScriptFile = value
        End Set
    End Property

#End Region

#Region "Map"

    ' The magnifier's and the in-picture's images: drawn under one name, painted under another.
    Private Property picMagnifierBitmap() As Bitmap
        Get
            Return m_MagnifierBitmap
        End Get
        Set(ByVal value As Bitmap)
            m_MagnifierBitmap = value
            bmIn = value
        End Set
    End Property

    Private Property picInPictureBitmap() As Bitmap
        Get
            Return m_InPictureBitmap
        End Get
        Set(ByVal value As Bitmap)
            m_InPictureBitmap = value
            bmOut = value
        End Set
    End Property

    Private Sub UpdateMagnifier(ByVal sender As Object, ByVal e As MouseEventArgs)
        DrawMagnifier(sender, e)
    End Sub

    Private Sub UpdateInPicture(ByVal sender As Object, ByVal e As MouseEventArgs, ByVal MapX As Double, ByVal MapY As Double)
        DrawInPicture(sender, e, MapX, MapY)
    End Sub

    ' A press and a move on the map arm and do the map drag.
    Private Sub QDrawDown(ByVal e As MouseEventArgs)
        StartDragMap(e)
    End Sub

    Private Sub QDrawMove(ByVal e As MouseEventArgs)
        DoDragMap(e)
    End Sub

    ''' <summary>A press in an edge band moves the map that way (and is used up).</summary>
    Private Function CheckPopup() As Boolean
        Return MoveMapAtEdge()
    End Function

    ''' <summary>In an edge band the cursor shows the direction (and the move is used up).</summary>
    Private Function CheckPopupMouseMove(ByVal e As MouseEventArgs) As Boolean
        Return CheckMapEdgeCursor(e)
    End Function

    ''' <summary>
    ''' A script runs to its end before input is handled again, and none is recorded, so a mouse-up never
    ''' comes while one runs.
    ''' </summary>
    Private Function CheckIfScriptIsRunningOrRecording(ByVal e As MouseEventArgs) As Boolean
        Return False
    End Function

    ''' <summary>The mouse action of cPublic.DragMap and DrawCustomZoom: 3 is the release.</summary>
    Private Enum MapInitial
        All = 3
    End Enum

    ''' <summary>The language names of the history entries.</summary>
    Private NotInheritable Class DisplayTextType
        Public Const History_MovingObjects As String = "History_MovingObjects"
    End Class

    ''' <summary>cPublic.PrepareSave's kinds: 1 save, 2 save as.</summary>
    Private Enum ProjectSaveAsType
        Save = 1
        SaveAsNew = 2
    End Enum

#End Region

#Region "Startup"

    ''' <summary>Opens the Google Earth view at startup (on the form's thread, once the startup is done).</summary>
    Private Sub RunGoogleEarth4()
        BeginInvoke(New MethodInvoker(AddressOf goPublic.ShowGoogleEarthForm))
    End Sub

    ''' <summary>Files of the startup.</summary>
    Private NotInheritable Class QuoPath
        ''' <summary>The automatic activation file (ReadAutoActFile): e-mail, password and code, one a line.</summary>
        Public Shared ReadOnly Property AutoActPath() As String
            Get
                Return goPublic.ApplicationDataFolder() & "\AutoActivation.txt"
            End Get
        End Property
    End Class

    Private WelcomeScreenCreated As Boolean

    ''' <summary>The Help menu's welcome and what's-new commands show the home screen.</summary>
    Private Sub mnuHelpWelcome_Click(ByVal sender As Object, ByVal e As EventArgs)
        If sender Is Nothing Then Exit Sub
        goPublic.Script.ShowHomeScreen()
    End Sub

    Private Function xlatC(ByVal ID As Integer) As String
        Return GetLanguageValue(ID, "", "", "", "", "", "", "")
    End Function

#End Region

End Class
