Option Explicit On

Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Data.SQLite
Imports Crownwood.DotNetMagic.Common
Imports Crownwood.DotNetMagic.Controls
Imports Crownwood.DotNetMagic.Menus
Imports DevComponents.DotNetBar
Imports System.Runtime.InteropServices
Imports VeldaRix

Partial Public Class frmMain
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Runs the whole startup sequence once the main form is first shown. The form stays hidden
  ''' behind the splash form until loading is done, and each stage refreshes the splash so it
  ''' repaints while this handler holds the UI thread.
  ''' </summary>
  Private Sub FormMain_Shown(ByVal sender As Object, _
                             ByVal e As System.EventArgs) Handles Me.Shown
    If goPublic.DebugMode Then goPublic.WriteDebugLog("frmMain.Shown: Enter...")
    Me.mainBar.Visible = goPublic.Settings.ViewToolbar
    Me.sbarMain.Visible = goPublic.Settings.ViewStatusBar
    ' update some user interface items
    Me.SetFormLayout(Nothing, Nothing)
    If goPublic.DebugMode Then goPublic.WriteDebugLog("frmMain.Shown: Progress...")
    ' The form becomes visible again only in the LoadingApplication branch further down.
    Me.Visible = False
    SplashForm.Show()
    If goPublic.DebugMode Then goPublic.WriteDebugLog("frmMain.Shown: Splash form shown...")
    SplashForm.lbInfo.Text = _
      "Welcome to Quo…" ' not translated
    SplashForm.lbInfo.Refresh()
    ' load GIS templates
    goPublic.Script.PrepareGisTemplates()
    SplashForm.Refresh()
    SplashForm.Refresh()
    If goPublic.DebugMode Then goPublic.WriteDebugLog("frmMain.Shown: Splash GISTemplates set...")
    ' set main form text and icon (they may have been changed by script)
    Me.Text = CStr(goPublic.Script.ApplicationTitle)
    Me.Icon = CType(goPublic.Script.ApplicationIcon, Icon)
    ' prepare screens
    PrepareScreens()
    SplashForm.Refresh()
    If goPublic.DebugMode Then goPublic.WriteDebugLog("frmMain.Shown: Splash prepare screens...")
    SplashForm.lbInfo.Text = "Installing Quo…" ' not translated
    SplashForm.lbInfo.Refresh()
    SplashForm.Refresh()
#If SIMULATOR <> 1 Then
    ' [activation] check for activation file
    If Not Quo.Script.Admin() Then
      ' An empty value skips verification. Only a non-empty value that fails VerifyKeys disables
      ' the UI and ends the process.
      Dim actDate As String = Quo.ReadActVal("TDEkftg45")
      If actDate <> "" Then
        If Quo.Script.VerifyKeys(actDate) = False Then
          ' The controls are disabled before the message box so nothing behind the dialog takes
          ' input. End then stops the process without running the normal close events.
          Me.picMap.Enabled = False
          Me.mainBar.Enabled = False
          Me.mnuMain.Enabled = False
          Me.sbarMain.Enabled = False
          MessageBox.Show("This application is not active. Please use 'Help' to get information...", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
          End
        End If
      End If
    End If
#End If
    ' set menu which contains realtime maps
    RealTimeMapsMenu = New ArrayList
    CreateStatusBarRightClickMenu()
    ' create popup menu for mnuMinimap
    CreateMinimapMenu()
    ' create the popup menu for the list of projects
    CreateProjectListMenu()
    ' create popup menu for mnuMaps
    CreateMapsMenu()
    ' create popup menu for mnuGPS
    CreateGpsMenu()
    ' create popup menu for mnuSearchCoordinates
    CreateSearchCoordinatesMenu()
    ' create popup menu for the Project Tree
    CreateProjectMenu()
    ' create popup menu for the Object Tree
    CreateObjectMenu()
    ' create popup menu for the hyperlinks of objects
    CreateTreeViewHyperlinksMenu()
    ' create the popup menu for the mnuEditHyperlink menu
    CreateObjectDetailsHyperlinksMenu()
    ' create right-click menu for map edit
    CreateRightClickEditMenu()
    ' create gps edit popup menu
    CreateGpsEditPopupMenu()
    ' create popup menus for display menu
    CreateDisplayMenus()
    SplashForm.Refresh()
    If goPublic.DebugMode Then goPublic.WriteDebugLog("frmMain.Shown: Splash popups created...")
    ' set selections
    goPublic.SelectionProject = New ArrayList
    goPublic.SelectionProject.Clear()
    goPublic.SelectionPoints = New ArrayList
    goPublic.SelectionPoints.Clear()
    ' set font
    goPublic.FontRegular = New Font(fExplorer.treeMaps.Font.Name, fExplorer.treeMaps.Font.Size, FontStyle.Regular, fExplorer.treeMaps.Font.Unit)
    goPublic.FontBold = New Font(fExplorer.treeMaps.Font.Name, fExplorer.treeMaps.Font.Size, FontStyle.Bold, fExplorer.treeMaps.Font.Unit)
    ' prepare global progress control
    goPublic.Progress = New ProgressBar
    goPublic.Progress.Dock = DockStyle.Fill
    sbarProgress.Controls.Add(goPublic.Progress)
    pnlMapScale.Dock = DockStyle.Fill
    sbarMapScale.Controls.Add(pnlMapScale)
    ' init magnifier images
    picMagnifierBitmap = New Bitmap(picMagnifier.ClientSize.Width, picMagnifier.ClientSize.Height, Imaging.PixelFormat.Format32bppPArgb)
    ' init in-picture images
    picInPictureBitmap = New Bitmap(picInPicture.ClientSize.Width, picInPicture.ClientSize.Height, Imaging.PixelFormat.Format32bppPArgb)
    ' Set map screens background color
    picMap.BackColor = goPublic.MapScreen.MapBackgroundColor
    ' disable undo and redo commands
    goPublic.Edit.EnableUndoRedo(False, False)
    ' disable edit functions in menu
    goPublic.Edit.EnableEdit(False, False, False, False)
    ' create map popup menu
    goPublic.MapPopupMenu = New PopupMenu()
    goPublic.MapPopupMenu.Style = Crownwood.DotNetMagic.Common.VisualStyle.IDE2005
    ' set mouse cursor
    SetMapScreenMouseCursor()
    ' prepare move action lists
    goPublic.MoveActionMapObjects = New ArrayList()
    goPublic.MoveActionMapObjects.Clear()
    goPublic.DetectableMapObjects = New ArrayList()
    goPublic.DetectableMapObjects.Clear()
    ' load recent files
    goPublic.LoadRecentFiles()
    ' prepare import/export file types
    goPublic.PrepareImportExportFileTypes()
    ' prepare language values
    goPublic.NoneValue = goPublic.GetLanguageValue(459, "", "", "", "", "", "", "") ' None
    ' intialize main menu
    cMainMenu.Initialize()
    ' intialize side menu
    cSideMenu.Initialize()
    ' set custom map symbols
    goPublic.QResources.PrepareCustomIcons(goPublic.Settings.DataFolder & "Custom_Icons.bmp")
    ' Init GeoMag 70 XP WMM backend
    goPublic.InitGeoMag70()
    ' set mouse over help for bars
    btnWpts.Tag = "btnWpts"
    btnRoute.Tag = "btnRoute"
    btnTrack.Tag = "btnTrack"
    btnArea.Tag = "btnArea"
    btnMoveLeft.Tag = "btnMoveLeft"
    btnMoveRight.Tag = "btnMoveRight"
    btnMoveUp.Tag = "btnMoveUp"
    btnMoveDown.Tag = "btnMoveDown"
    ' set toolbar button attributes
    btnGoogleEarth.Visible = goPublic.Script.GoogleEarthSupported()
    btnGoogleEarth.Enabled = goPublic.Script.GoogleEarthSupported()
    btnEShop.Visible = goPublic.Script.eShopSupported()
    btnEShop.Enabled = goPublic.Script.eShopSupported()
    btnTileShop.Visible = True
    btnTileShop.Enabled = True
    btnMyQuo.Visible = goPublic.Script.MyQuoOnlineSupported()
    btnMyQuo.Enabled = goPublic.Script.MyQuoOnlineSupported()
    SetStatusBarShortcuts()
    SplashForm.Refresh()
    If goPublic.DebugMode Then goPublic.WriteDebugLog("frmMain.Shown: Splash before loading project...")
    SplashForm.lbInfo.Text = goPublic.GetLanguageValue(299, "", "", "", "", "", "", "") ' Loading map…
    SplashForm.lbInfo.Refresh()
    ' load loaded maps
    goPublic.MapScreen.LoadLoadedMaps()
    ' load mini map
    fExplorer.LoadMiniMap(goPublic.Settings.MiniMapKey)
    fExplorer.CheckMiniMapMenu(goPublic.Settings.MiniMapKey, True)
    ' create display coordinates sys menu
    CreateDisplayCrdSysMenu(False)
    SplashForm.Refresh()
    If goPublic.DebugMode Then goPublic.WriteDebugLog("frmMain.Shown: Splash before loading startup project...")
    ' open startup map or last map
    Dim startupProject As String = goPublic.GetStartupProjectFile()
    If startupProject <> "" Then
      ' open selected startup project
      SplashForm.lbInfo.Text = goPublic.GetLanguageValue(256, Path.GetFileName(startupProject), "", "", "", "", "", "") ' Opening "name"…
      SplashForm.lbInfo.Refresh()
      goPublic.OpenProject(startupProject, False, False)
    ElseIf goPublic.Settings.OpenLastProjectAtStartup And File.Exists(goPublic.Settings.LastProjectAtStartup) Then
      ' open last maps
      SplashForm.lbInfo.Text = goPublic.GetLanguageValue(256, Path.GetFileName(goPublic.Settings.LastProjectAtStartup), "", "", "", "", "", "") ' Opening "name"…
      SplashForm.lbInfo.Refresh()
      goPublic.OpenProject(goPublic.Settings.LastProjectAtStartup, False, False)
    Else
      SplashForm.lbInfo.Text = goPublic.GetLanguageValue(308, "", "", "", "", "", "", "") ' Preparing new map…
      SplashForm.lbInfo.Refresh()
      goPublic.PrepareNew(False, False)
    End If
    SplashForm.Refresh()
    ' done
    SplashForm.lbInfo.Text = goPublic.GetLanguageValue(320, "", "", "", "", "", "", "") ' Quo is ready…
    SplashForm.lbInfo.Refresh()
    SplashForm.Refresh()
    ' This runs after the project is opened or prepared, so the loading steps are not left in the
    ' edit history.
    goPublic.Edit.ClearHistory()
    SplashForm.Refresh()
    ' load dockable child forms
    If goPublic.DebugMode Then goPublic.WriteDebugLog("frmMain.Shown: Splash before loading static child forms...")
    LoadStaticChildForms()
    ' enable/disable project tree checkboxes
    If goPublic.Settings.ProjectTreeCheckboxes Then
      fExplorer.treeProject.CheckStates = Crownwood.DotNetMagic2005.Controls.CheckStates.TwoStateCheck
    Else
      fExplorer.treeProject.CheckStates = Crownwood.DotNetMagic2005.Controls.CheckStates.None
    End If
    If goPublic.Settings.GoogleEarthStartAtStartup Then
      ' run Google Earth instance
      Task.Run(AddressOf RunGoogleEarth4).Wait()
    End If
    SplashForm.Refresh()
    If goPublic.DebugMode Then goPublic.WriteDebugLog("frmMain.Shown: Splash before loading translations...")
    ' load translations
    LoadLocalizations()
    If goPublic.DebugMode Then goPublic.WriteDebugLog("frmMain.Shown: Splash before removing splash form...")
    ' Only the first pass through startup removes the splash and shows the form. SplashForm is set
    ' to Nothing here, while the code above uses it without a check.
    If goPublic.LoadingApplication = True Then
      goPublic.LoadingApplication = False
      ' The window state is recorded before the first full redraw.
      goPublic.MapScreen.FormState = _
        Me.WindowState
      SplashForm.lbInfo.Text = goPublic.GetLanguageValue(165, "", "", "", "", "", "", "")
      SplashForm.lbInfo.Refresh()
      goPublic.RedrawScreen(True, True, True, True, True)
      ' remove loading screen
      SplashForm.Close()
      SplashForm.Dispose()
      SplashForm = Nothing
      Me.Visible = True
      picMap.Focus()
    End If
    If goPublic.DebugMode Then goPublic.WriteDebugLog("frmMain.Shown: Splash before detecting the automatic activation file...")
    ' check for automatic activation file
    Quo.AutomaticActivationActive = False
    If ReadAutoActFile("", "", "") Then
      Quo.AutomaticActivationActive = True
      AutomaticUpdatesTimer.Enabled = True
    End If
    ' check if a data update is present on the CD
    If goPublic.DebugMode Then goPublic.WriteDebugLog("frmMain.Shown: Splash before installing data from CD...")
#If Not SIMULATOR Then
    ' update activation data only if the virtual account is not used
    If Not Quo.AutomaticActivationActive Then
      ' A startup script takes priority. The disc check runs only when there is none, the
      ' application was not restarted and the setting is on.
      StartupScriptFile = Quo.GetStartupScriptFile()
      If Not Quo.ApplicationRestarted And Quo.Settings.CheckForQuoDvdOnStart Then
        If StartupScriptFile = "" Then
          StartupScriptFile = Quo.CheckForQuoDVD()
        End If
      End If
      If StartupScriptFile <> "" Then
        ' update found
        Me.Cursor = Cursors.WaitCursor
        ' display info
        Quo.SetInfoText(Quo.GetLanguageValue(857, "", "", "", "", "", "", ""), False)
        ' The install is not started here. The timer starts it after this handler returns, and the
        ' wait cursor stays until then.
        InstallFromDvdTimer.Enabled = True
      End If
    End If
#End If
    If goPublic.DebugMode Then
      goPublic.WriteDebugLog("frmMain.Shown: Splash process complete...")
      goPublic.WriteDebugLog("frmMain.Shown: Splash before showing welcome screen...")
    End If
    ' The welcome screen is skipped while an install is pending or automatic activation is active.
    If Not Quo.AutomaticActivationActive And _
       StartupScriptFile = "" And _
       Quo.Script.Admin() = True And _
       Quo.Settings.ShowWelcomeScreenAtStartup Then
      ' display welcome screen
      Dim localMapsMenuCommand As Crownwood.DotNetMagic.Menus.MenuCommand = _
          goPublic.FindMenuCommand(mnuMain, "mnuHelpWelcome")
      ' The same click handler is called twice with different menu commands, so what it shows
      ' depends on the sender. The flag is set before each call.
      WelcomeScreenCreated = True
      mnuHelpWelcome_Click(localMapsMenuCommand, Nothing)
      goPublic.Script.ShowHomeScreen()
      localMapsMenuCommand = goPublic.FindMenuCommand(mnuMain, "mnuHelpWhatsNew")
      WelcomeScreenCreated = True
      mnuHelpWelcome_Click(localMapsMenuCommand, Nothing)
    End If
  End Sub
End Class
