' Builds and drives the main window's interface from shared state held on frmMain, MapScreen,
' Progress and Settings. It assembles the map's right-click popup menu, keeps the status bar text,
' progress bar, map tooltip and zoom buttons in step with the application, shows tool windows and
' dialogs, and fits oversized forms to the screen. Every actionable popup item is routed to
' OnMainPopupMenuClick. The handler tells items apart by their Description and reads click data
' from their Tag. Toggling the menu, toolbar or status bar also recalculates the map screen size
' and redraws the map.
Option Explicit On
Imports Brejc.Geometry
Imports Microsoft.Win32
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Windows
Imports System.Data.SqlClient
Imports System.Collections
Imports System.Xml.Serialization
Imports Microsoft.Web.WebView2
Imports Zennoza.DML

Partial Public Class cPublic

    'Variables to draw custom zoom rectangle

    'Calibration tool

    Public Sub CreateMainRightClickMenu(sender As Object, e As MouseEventArgs)
        'This function creates main graphical interface popupmenu

        frmMain.Cursor = Cursors.WaitCursor
        ' The wait text shows during menu building because SetInfoText refreshes the status bar at
        ' once; SetInfoText("", True) near the end restores the ready text.
        SetInfoText(GetLanguageValue(387, "", "", "", "", "", "", ""), False)        'Please wait...
        ' MapPopupMenu is reused on every right-click, so it must be emptied first or items from
        ' the previous popup would pile up.
        MapPopupMenu.MenuCommands.Clear()

        Dim mnu As Crownwood.DotNetMagic.Menus.MenuCommand = Nothing
        Dim mnusub As Crownwood.DotNetMagic.Menus.MenuCommand = Nothing

        mnu = frmMain.mnuPublicMapGoTo()
        mnu.Image = frmMain.Icons.Images(IconCoordinateGridGoToNoExt)
        MapPopupMenu.MenuCommands.Add(mnu)

        mnu = New Crownwood.DotNetMagic.Menus.MenuCommand(GetLanguageValue(530, "", "", "", "", "", "", "")) 'GoTo...
        mnu.Image = frmMain.Icons.Images(IconMapObjectGoToNoExt)
        ' Add returns the command it added, and mnusub keeps it as the parent under which the map
        ' object entries are nested.
        mnusub = MapPopupMenu.MenuCommands.Add(mnu)
        'Now add mapobjects
        For Each mo As cMapObjectInfo In MapObjectTools.MapObjectsInfo
            ' Segments are left out; for each other map object the Description holds its Type
            ' instead of an action keyword as other items use.
            If Not mo.IsSegment Then
                mnu = New Crownwood.DotNetMagic.Menus.MenuCommand(mo.Name, AddressOf OnMainPopupMenuClick)
                mnu.Description = mo.Type
                mnusub.MenuCommands.Add(mnu)
            End If
        Next


        ' A MenuCommand with empty text acts as a separator line, as the later comment on the
        ' script block also marks.
        mnu = New Crownwood.DotNetMagic.Menus.MenuCommand("")
        MapPopupMenu.MenuCommands.Add(mnu)

        'Now add loaded maps coordinate systems.
        mnu = New Crownwood.DotNetMagic.Menus.MenuCommand(GetLanguageValue(1383, "", "", "", "", "", "", "")) '"Map Coordinate Systems"
        MapPopupMenu.MenuCommands.Add(mnu)

        ' Each loaded map becomes a child item; Description "SetMapByName" names the action and
        ' Tag carries Map.Key so the click handler knows which map was picked.
        For Each Map As cMap In LoadedMaps
            mnusub = New Crownwood.DotNetMagic.Menus.MenuCommand(Map.Name, AddressOf OnMainPopupMenuClick)
            mnusub.Description = "SetMapByName"
            mnusub.Tag = Map.Key
            mnu.MenuCommands.Add(mnusub)
        Next Map

        ' With no loaded maps the parent item is disabled so an empty submenu cannot be opened.
        If mnu.MenuCommands.Count > 0 Then
            mnu.Enabled = True
        Else
            mnu.Enabled = False
        End If

        mnu = New Crownwood.DotNetMagic.Menus.MenuCommand("")
        MapPopupMenu.MenuCommands.Add(mnu)

        mnu = New Crownwood.DotNetMagic.Menus.MenuCommand(
            GetLanguageValue(457, "", "", "", "", "", "", ""), AddressOf OnMainPopupMenuClick)         'Previous view
        mnu.Description = "PreviousMapView"
        ' Enabled follows MapScreen.PreviousMapView, so the item is greyed out when that flag is
        ' False.
        mnu.Enabled = MapScreen.PreviousMapView
        MapPopupMenu.MenuCommands.Add(mnu)

        mnu = New Crownwood.DotNetMagic.Menus.MenuCommand("")
        MapPopupMenu.MenuCommands.Add(mnu)

        mnu = New Crownwood.DotNetMagic.Menus.MenuCommand(
            GetLanguageValue(880, "", "", "", "", "", "", ""), AddressOf OnMainPopupMenuClick)        'Print view area (as File menu's Ctrl+Shift+P)
        mnu.Description = "PrintViewArea"
        MapPopupMenu.MenuCommands.Add(mnu)

        mnu = New Crownwood.DotNetMagic.Menus.MenuCommand(
            GetLanguageValue(572, "", "", "", "", "", "", ""), AddressOf OnMainPopupMenuClick)              'Sync mouse location to map
        mnu.Description = "MouseToScreen"
        MapPopupMenu.MenuCommands.Add(mnu)

        mnu = New Crownwood.DotNetMagic.Menus.MenuCommand(
            GetLanguageValue(1273, "", "", "", "", "", "", ""), AddressOf OnMainPopupMenuClick)      'Copy coordinates to clipboard
        mnu.Description = "CoordinateToClipboard"
        ' The mouse event args travel in Tag so the handler can use the clicked pixel position;
        ' the calibration and Google Earth items do the same.
        mnu.Tag = e
        MapPopupMenu.MenuCommands.Add(mnu)

        'Calibration tool 
        If CalibrationToolActive Then
            mnu = New Crownwood.DotNetMagic.Menus.MenuCommand(
                GetLanguageValue(1272, "", "", "", "", "", "", ""), AddressOf OnMainPopupMenuClick)   'Calibration point from here
            mnu.Description = "CalCoordinateFromPoint"
            mnu.Tag = e
            MapPopupMenu.MenuCommands.Add(mnu)
        End If

        'Check if the script has a popup function and if yes
        If Script.IsThereAPopup = True Then
            mnu = New Crownwood.DotNetMagic.Menus.MenuCommand(
                        GetLanguageValue(1410, "", "", "", "", "", "", ""), AddressOf OnMainPopupMenuClick)   'View area in Google Earth
            mnu.Description = "ViewAreaToGoogleEarth"
            mnu.Tag = e
            MapPopupMenu.MenuCommands.Add(mnu)
        End If

        ' Each script popup string is split on Script.SplitChar: part 0 is the caption, part 1
        ' goes into Tag beside the mouse event args. Every entry therefore needs at least one
        ' SplitChar. All these items share Description "DistanceToClipboard".
        Dim popups As ArrayList = Script.GetPopups
        If popups IsNot Nothing Then
            mnu = New Crownwood.DotNetMagic.Menus.MenuCommand("") 'separator
            MapPopupMenu.MenuCommands.Add(mnu)
            mnu = New Crownwood.DotNetMagic.Menus.MenuCommand(GetLanguageValue(1387, "", "", "", "", "", "", "")) 'script
            MapPopupMenu.MenuCommands.Add(mnu)
            For Each Item As String In popups
                Dim splt As String() = Split(Item, Script.SplitChar)
                mnusub = New Crownwood.DotNetMagic.Menus.MenuCommand(splt(0), AddressOf OnMainPopupMenuClick)
                mnusub.Description = "DistanceToClipboard"

                Dim commandparams As New ArrayList()
                commandparams.Add(e)
                commandparams.Add(splt(1))
                mnusub.Tag = commandparams

                mnu.MenuCommands.Add(mnusub)
            Next
        End If

        mnu = New Crownwood.DotNetMagic.Menus.MenuCommand("")
        MapPopupMenu.MenuCommands.Add(mnu)

        ' Properties is added without a click handler.
        mnu = New Crownwood.DotNetMagic.Menus.MenuCommand(
            GetLanguageValue(215, "", "", "", "", "", "", ""))         'Properties
        MapPopupMenu.MenuCommands.Add(mnu)

        SetInfoText("", True)

        frmMain.Cursor = Cursors.Default

        ' sender is untyped, so PointToScreen is late-bound and sender must be a control. e's
        ' coordinates are relative to that control and are turned into screen coordinates for the
        ' popup position.
        MapPopupMenu.TrackPopup(sender.PointToScreen(New Point(e.X, e.Y)))
        MapPopupMenuIsShown = True
    End Sub

    ''' <summary>
    ''' Cursor.Current changes the pointer at once, while frmMain.Cursor keeps it for the form
    ''' afterwards.
    ''' </summary>
    Public Sub SetMouseCursor(MouseCursor As Cursor)
        'This function sets cursor

        Cursor.Current = MouseCursor
        frmMain.Cursor = MouseCursor
    End Sub

    Public Sub SetPluginMenuCheckedState(Key As String, Value As Boolean)

        frmMain.SetPluginMenuCheckedState(Key, Value)

    End Sub

    ''' <summary>
    ''' Minimum and Maximum are clamped to at least 0, Maximum is raised to Minimum when smaller,
    ''' and Value is clamped into the range. For example, (5, 3, 10) gives min 5, max 5 and value 5.
    ''' Reset ignores the arguments and zeroes all three.
    ''' </summary>
    Public Sub SetProgressBar(Minimum As Integer, Maximum As Integer, Optional Value As Integer = 0, Optional Reset As Boolean = False)

        If Reset = False Then
            Dim min As Integer = Minimum
            Dim max As Integer = Maximum
            Dim val As Integer = Value
            If min < 0 Then min = 0
            If max < 0 Then max = 0
            If min > max Then max = min
            If val < min Then val = min
            If val > max Then val = max
            Progress.Minimum = min
            Progress.Maximum = max
            ' Value is assigned last so it is checked against the new range, not the old one.
            Progress.Value = val
        Else
            Progress.Minimum = 0
            Progress.Maximum = 0
            Progress.Value = 0
        End If

    End Sub

    ''' <summary>
    ''' Value is clamped to the bar's current range. With a range of 0–100, 150 becomes 100 and -5
    ''' becomes 0.
    ''' </summary>
    Public Sub SetProgressBar(Value As Integer)

        If Value < Progress.Minimum Then Value = Progress.Minimum
        If Value > Progress.Maximum Then Value = Progress.Maximum
        Progress.Value = Value

    End Sub

    ''' <summary>
    ''' With Reset True, Text is ignored and language entry 60 is shown instead. The Refresh call
    ''' repaints at once, so the text appears even while the UI thread stays busy.
    ''' </summary>
    Public Sub SetInfoText(ByVal Text As String, Optional Reset As Boolean = False)
        'This function sets information text written in statusbar
        If Reset = False Then
            frmMain.sbarInfo.Text = Text
        Else
            frmMain.sbarInfo.Text = GetLanguageValue(60, "", "", "", "", "", "", "") 'Status ready...
        End If
        frmMain.sbarInfo.Refresh()
    End Sub

    Public Sub SetMapTooltip(Value As String)

        'This function shows a tooltip in the map if it is enabled
        If Value = "" Then
            frmMain.MapToolTip().SetToolTip(frmMain.picMap, Value)
        Else
            If MapScreen.SyncMouseToColor = False Then frmMain.MapToolTip().SetToolTip(frmMain.picMap, Value)
        End If

    End Sub

    ''' <summary>
    ''' Owned child forms are repainted first, then the main form.
    ''' </summary>
    Public Sub RefreshWindows()
        'This function refresh child windows

        For n As Integer = 0 To frmMain.OwnedForms.Length - 1
            frmMain.OwnedForms(n).Refresh()
        Next
        frmMain.Refresh()
    End Sub

    Public Sub ShowExplorerForm()
        'This function shows explorer form

        If frmMain.fExplorer.Visible = False Then
            Dim bMC As Crownwood.DotNetMagic.Menus.MenuCommand = FindMenuCommand(
                frmMain.MainMenuCommands(), "Shows or hides explorer tool window")
            If bMC Is Nothing = False Then
                frmMain.ChildFormShowHide(bMC, frmMain.fExplorer, False)
                Settings.FormExplorerVisible = bMC.Checked
            End If
        Else
            frmMain.fExplorer.Focus()
        End If
    End Sub

    Public Sub ShowSearchForm()
        'This function shows search form

        If frmMain.fSearch.Visible = False Then
            Dim bMC As Crownwood.DotNetMagic.Menus.MenuCommand = FindMenuCommand(
                frmMain.MainMenuCommands(), "FormSearchShowHide")
            If bMC Is Nothing = False Then
                frmMain.ChildFormShowHide(bMC, frmMain.fSearch, False)
                Settings.FormSearchVisible = bMC.Checked
            End If
        Else
            frmMain.fSearch.Focus()
        End If
        ' Putting focus on the name box is best effort; any exception is swallowed.
        Try
            frmMain.fSearch.txtSearchName.Focus()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Both results come back through the ByRef parameters.
    ''' </summary>
    Public Sub GetZoomButtonsStatus(ByRef bZoomInEnabled As Boolean, ByRef bZoomOutEnabled As Boolean)
        'This function returns zoom buttons enabled state
        bZoomInEnabled = frmMain.btnZoomIn.Enabled
        bZoomOutEnabled = frmMain.btnZoomOut.Enabled
    End Sub

    Public Sub SetZoomButtonsStatus(ByVal bZoomInEnabled As Boolean, ByVal bZoomOutEnabled As Boolean)
        'This function sets zoom buttons enabled state
        frmMain.btnZoomIn.Enabled = bZoomInEnabled
        frmMain.btnZoomOut.Enabled = bZoomOutEnabled

    End Sub

    Public Sub PrepareCustomZoom()
        'This function should be used if custom zoom should be started

        frmMain.btnCustomZoom.Checked = CustomZoom
        frmMain.SetMapScreenMouseCursor()
    End Sub

    Public Sub PrepareUserInterface(ByVal bMenuEnabled As Boolean, ByVal bToolbarEnabled As Boolean, ByVal bStatusBarEnabled As Boolean, ByVal bCommonFunctionsEnabled As Boolean)
        'This function modifies menu and toolbar interface

        frmMain.mnuMain.Enabled = bMenuEnabled
        frmMain.mnuMain.Visible = bMenuEnabled
        frmMain.mainBar.Enabled = bToolbarEnabled
        frmMain.mainBar.Visible = bToolbarEnabled
        frmMain.sbarMain.Enabled = bStatusBarEnabled
        frmMain.sbarMain.Visible = bStatusBarEnabled
        CommonFunctionsEnabled = bCommonFunctionsEnabled


        ' Hiding bars changes picMap's client area, so the map pixel size is taken again, kept at
        ' least 1, and screen coordinates are recalculated. The full redraw is skipped while the
        ' application is loading or unloading.
        If frmMain.WindowState <> FormWindowState.Minimized Then
            MapScreen.Xpix = frmMain.picMap.ClientSize.Width
            MapScreen.Ypix = frmMain.picMap.ClientSize.Height
            If MapScreen.Xpix < 1 Then MapScreen.Xpix = 1
            If MapScreen.Ypix < 1 Then MapScreen.Ypix = 1
            CalculateMapScreenCoordinates()
            If LoadingApplication = False And UnloadingApplication = False Then
                RedrawScreen(True, True, True, True, True)
                RedrawLicensesOnMap()
            End If
        End If

    End Sub

    Public Sub PrepareFixedSizeFormAutoScroll(f As System.Windows.Forms.Form)
        'This functionwill autoscroll the form f in case its size is larger than current screen size

        'First calculate the area in order to adust the popup window size if it wouldn't
        'fit on the screen
        Dim ScreenWidth As Integer = 1000000
        Dim ScreenHeight As Integer = 1000000

        Try
            For Each Screen As Screen In System.Windows.Forms.Screen.AllScreens
                If Screen.WorkingArea.Width < ScreenWidth Then ScreenWidth = Screen.WorkingArea.Width
                If Screen.WorkingArea.Height < ScreenHeight Then ScreenHeight = Screen.WorkingArea.Height
            Next
        Catch ex As Exception
            LogError(Script.GetClassName, Script.GetSubroutineName, "ERROR!", "", "", ex.Message, "", False)
            'This can fail when a remote desktop connection is used so we'll just ignore
            'any weird area information. At least we'll be able to open the form then
            Exit Sub
        End Try

        If ScreenWidth = 1000000 Or ScreenHeight = 1000000 Then
            'unable to get screen size
            Exit Sub
        End If

        'Adjust with width of border and caption
        ScreenWidth -= 20
        ScreenHeight -= 20

        Try
            If f.Width > ScreenWidth Then
                f.Left = 10
                f.Width = ScreenWidth
                f.AutoScroll = True
            End If
            If f.Height > ScreenHeight Then
                f.Top = 10
                f.Height = ScreenHeight
                f.AutoScroll = True
            End If
        Catch ex As Exception
            LogError(Script.GetClassName, Script.GetSubroutineName, "ERROR!", "", "", ex.Message, "", False)
            Exit Sub
        End Try

        Try
            ' Only a form shrunk above has AutoScroll set here, so only it gets the scroll size
            ' and margins.
            If f.AutoScroll = True Then
                f.AutoScrollMinSize = f.ClientSize 'set window autoscroll minimum threshold to full size
                f.AutoScrollMargin = New System.Drawing.Size(20, 20) 'add margin borders
            End If
        Catch ex As Exception
            LogError(Script.GetClassName, Script.GetSubroutineName, "ERROR!", "", "", ex.Message, "", False)
        End Try

    End Sub

    Public Sub ShowJumpToCoordinateForm()
        'This function shows Jump To Coordinate form
        Dim fJumpToCoordinate As New frmJumpToCoordinate
        ' The dialog is modal and owned by the main form. ShowDialog does not dispose the form
        ' when it closes, so Dispose follows.
        fJumpToCoordinate.ShowDialog(GetMainForm())
        fJumpToCoordinate.Dispose()
        fJumpToCoordinate = Nothing
    End Sub

    Public Sub OpenUrl(Url As String)
        'This function opens Url in default external internet browser
        Try
            ' Process.Start hands the URL to the shell, which opens it with the default handler.
            ' Any failure is logged together with the URL instead of being thrown.
            Process.Start(Url)
        Catch ex As Exception
            LogError(Script.GetClassName, Script.GetSubroutineName, "ERROR!", "", "", ex.Message, Url, True)
        End Try
    End Sub



    ' Keys of the right-click menu's images in frmMain.Icons.
    Private Const IconCoordinateGridGoToNoExt As String = "CoordinateGridGoTo"
    Private Const IconMapObjectGoToNoExt As String = "MapObjectGoTo"
End Class
