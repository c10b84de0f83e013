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
    If Quo.DebugMode Then Quo.WriteDebugLog("frmMain.Shown: Enter...")
    Me.mainBar.Visible = Quo.Settings.ViewToolbar
    Me.sbarMain.Visible = Quo.Settings.ViewStatusBar
    ' update some user interface items
    Me.SetFormLayout(Nothing, Nothing)
    If Quo.DebugMode Then Quo.WriteDebugLog("frmMain.Shown: Progress...")
    ' The form becomes visible again only in the LoadingApplication branch further down.
    Me.Visible = False
    SplashForm.Show()
    If Quo.DebugMode Then Quo.WriteDebugLog("frmMain.Shown: Splash form shown...")
    SplashForm.lbInfo.Text = _
      "Welcome to Quo…" ' not translated
    SplashForm.lbInfo.Refresh()
    ' load GIS templates
    Quo.Script.PrepareGisTemplates()
    SplashForm.Refresh()
    SplashForm.Refresh()
    If Quo.DebugMode Then Quo.WriteDebugLog("frmMain.Shown: Splash GISTemplates set...")
    ' set main form text and icon (they may have been changed by script)
    Me.Text = CStr(Quo.Script.ApplicationTitle)
    Me.Icon = CType(Quo.Script.ApplicationIcon, Icon)
    ' prepare screens
    PrepareScreens()
    SplashForm.Refresh()
    If Quo.DebugMode Then Quo.WriteDebugLog("frmMain.Shown: Splash prepare screens...")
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
    If Quo.DebugMode Then Quo.WriteDebugLog("frmMain.Shown: Splash popups created...")
    ' set selections
    Quo.SelectionProject = New ArrayList
    Quo.SelectionProject.Clear()
    Quo.SelectionPoints = New ArrayList
    Quo.SelectionPoints.Clear()
    ' set font
    Quo.FontRegular = New Font(fExplorer.treeMaps.Font.Name, fExplorer.treeMaps.Font.Size, FontStyle.Regular, fExplorer.treeMaps.Font.Unit)
    Quo.FontBold = New Font(fExplorer.treeMaps.Font.Name, fExplorer.treeMaps.Font.Size, FontStyle.Bold, fExplorer.treeMaps.Font.Unit)
    ' prepare global progress control
    Quo.Progress = New ProgressBar
    Quo.Progress.Dock = DockStyle.Fill
    sbarProgress.Controls.Add(Quo.Progress)
    pnlMapScale.Dock = DockStyle.Fill
    sbarMapScale.Controls.Add(pnlMapScale)
    ' init magnifier images
    picMagnifierBitmap = New Bitmap(picMagnifier.ClientSize.Width, picMagnifier.ClientSize.Height, Imaging.PixelFormat.Format32bppPArgb)
    ' init in-picture images
    picInPictureBitmap = New Bitmap(picInPicture.ClientSize.Width, picInPicture.ClientSize.Height, Imaging.PixelFormat.Format32bppPArgb)
    ' Set map screens background color
    picMap.BackColor = Quo.MapScreen.MapBackgroundColor
    ' disable undo and redo commands
    Quo.Edit.EnableUndoRedo(False, False)
    ' disable edit functions in menu
    Quo.Edit.EnableEdit(False, False, False, False)
    ' create map popup menu
    Quo.MapPopupMenu = New PopupMenu()
    Quo.MapPopupMenu.Style = Crownwood.DotNetMagic.Common.VisualStyle.IDE2005
    ' set mouse cursor
    SetMapScreenMouseCursor()
    ' prepare move action lists
    Quo.MoveActionMapObjects = New ArrayList()
    Quo.MoveActionMapObjects.Clear()
    Quo.DetectableMapObjects = New ArrayList()
    Quo.DetectableMapObjects.Clear()
    ' load recent files
    Quo.LoadRecentFiles()
    ' prepare import/export file types
    Quo.PrepareImportExportFileTypes()
    ' prepare language values
    Quo.NoneValue = Quo.GetLanguageValue(459, "", "", "", "", "", "", "") ' None
    ' intialize main menu
    cMainMenu.Initialize()
    ' intialize side menu
    cSideMenu.Initialize()
    ' set custom map symbols
    Quo.QResources.PrepareCustomIcons(Quo.Settings.DataFolder & "Custom_Icons.bmp")
    ' Init GeoMag 70 XP WMM backend
    Quo.InitGeoMag70()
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
    btnGoogleEarth.Visible = Quo.Script.GoogleEarthSupported()
    btnGoogleEarth.Enabled = Quo.Script.GoogleEarthSupported()
    btnEShop.Visible = Quo.Script.eShopSupported()
    btnEShop.Enabled = Quo.Script.eShopSupported()
    btnTileShop.Visible = True
    btnTileShop.Enabled = True
    btnMyQuo.Visible = Quo.Script.MyQuoOnlineSupported()
    btnMyQuo.Enabled = Quo.Script.MyQuoOnlineSupported()
    SetStatusBarShortcuts()
    SplashForm.Refresh()
    If Quo.DebugMode Then Quo.WriteDebugLog("frmMain.Shown: Splash before loading project...")
    SplashForm.lbInfo.Text = Quo.GetLanguageValue(299, "", "", "", "", "", "", "") ' Loading map…
    SplashForm.lbInfo.Refresh()
    ' load loaded maps
    Quo.MapScreen.LoadLoadedMaps()
    ' load mini map
    fExplorer.LoadMiniMap(Quo.Settings.MiniMapKey)
    fExplorer.CheckMiniMapMenu(Quo.Settings.MiniMapKey, True)
    ' create display coordinates sys menu
    CreateDisplayCrdSysMenu(False)
    SplashForm.Refresh()
    If Quo.DebugMode Then Quo.WriteDebugLog("frmMain.Shown: Splash before loading startup project...")
    ' open startup map or last map
    Dim startupProject As String = Quo.GetStartupProjectFile()
    If startupProject <> "" Then
      ' open selected startup project
      SplashForm.lbInfo.Text = Quo.GetLanguageValue(256, Path.GetFileName(startupProject), "", "", "", "", "", "") ' Opening "name"…
      SplashForm.lbInfo.Refresh()
      Quo.OpenProject(startupProject, False, False)
    ElseIf Quo.Settings.OpenLastProjectAtStartup And File.Exists(Quo.Settings.LastProjectAtStartup) Then
      ' open last maps
      SplashForm.lbInfo.Text = Quo.GetLanguageValue(256, Path.GetFileName(Quo.Settings.LastProjectAtStartup), "", "", "", "", "", "") ' Opening "name"…
      SplashForm.lbInfo.Refresh()
      Quo.OpenProject(Quo.Settings.LastProjectAtStartup, False, False)
    Else
      SplashForm.lbInfo.Text = Quo.GetLanguageValue(308, "", "", "", "", "", "", "") ' Preparing new map…
      SplashForm.lbInfo.Refresh()
      Quo.PrepareNew(False, False)
    End If
    SplashForm.Refresh()
    ' done
    SplashForm.lbInfo.Text = Quo.GetLanguageValue(320, "", "", "", "", "", "", "") ' Quo is ready…
    SplashForm.lbInfo.Refresh()
    SplashForm.Refresh()
    ' This runs after the project is opened or prepared, so the loading steps are not left in the
    ' edit history.
    Quo.Edit.ClearHistory()
    SplashForm.Refresh()
    ' load dockable child forms
    If Quo.DebugMode Then Quo.WriteDebugLog("frmMain.Shown: Splash before loading static child forms...")
    LoadStaticChildForms()
    ' enable/disable project tree checkboxes
    If Quo.Settings.ProjectTreeCheckboxes Then
      fExplorer.treeProject.CheckStates = Crownwood.DotNetMagic2005.Controls.CheckStates.TwoStateCheck
    Else
      fExplorer.treeProject.CheckStates = Crownwood.DotNetMagic2005.Controls.CheckStates.None
    End If
    If Quo.Settings.GoogleEarthStartAtStartup Then
      ' run Google Earth instance
      Task.Run(AddressOf RunGoogleEarth4).Wait()
    End If
    SplashForm.Refresh()
    If Quo.DebugMode Then Quo.WriteDebugLog("frmMain.Shown: Splash before loading translations...")
    ' load translations
    LoadLocalizations()
    If Quo.DebugMode Then Quo.WriteDebugLog("frmMain.Shown: Splash before removing splash form...")
    ' Only the first pass through startup removes the splash and shows the form. SplashForm is set
    ' to Nothing here, while the code above uses it without a check.
    If Quo.LoadingApplication = True Then
      Quo.LoadingApplication = False
      ' The window state is recorded before the first full redraw.
      Quo.MapScreen.FormState = _
        Me.WindowState
      SplashForm.lbInfo.Text = Quo.GetLanguageValue(165, "", "", "", "", "", "", "")
      SplashForm.lbInfo.Refresh()
      Quo.RedrawScreen(True, True, True, True, True)
      ' remove loading screen
      SplashForm.Close()
      SplashForm.Dispose()
      SplashForm = Nothing
      Me.Visible = True
      picMap.Focus()
    End If
    If Quo.DebugMode Then Quo.WriteDebugLog("frmMain.Shown: Splash before detecting the automatic activation file...")
    ' check for automatic activation file
    Quo.AutomaticActivationActive = False
    If ReadAutoActFile("", "", "") Then
      Quo.AutomaticActivationActive = True
      AutomaticUpdatesTimer.Enabled = True
    End If
    ' check if a data update is present on the CD
    If Quo.DebugMode Then Quo.WriteDebugLog("frmMain.Shown: Splash before installing data from CD...")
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
    If Quo.DebugMode Then
      Quo.WriteDebugLog("frmMain.Shown: Splash process complete...")
      Quo.WriteDebugLog("frmMain.Shown: Splash before showing welcome screen...")
    End If
    ' The welcome screen is skipped while an install is pending or automatic activation is active.
    If Not Quo.AutomaticActivationActive And _
       StartupScriptFile = "" And _
       Quo.Script.Admin() = True And _
       Quo.Settings.ShowWelcomeScreenAtStartup Then
      ' display welcome screen
      Dim localMapsMenuCommand As Crownwood.DotNetMagic.Menus.MenuCommand = _
          Quo.FindMenuCommand(mnuMain, "mnuHelpWelcome")
      ' The same click handler is called twice with different menu commands, so what it shows
      ' depends on the sender. The flag is set before each call.
      WelcomeScreenCreated = True
      mnuHelpWelcome_Click(localMapsMenuCommand, Nothing)
      Quo.Script.ShowHomeScreen()
      localMapsMenuCommand = Quo.FindMenuCommand(mnuMain, "mnuHelpWhatsNew")
      WelcomeScreenCreated = True
      mnuHelpWelcome_Click(localMapsMenuCommand, Nothing)
    End If
  End Sub
End Class
