' Builds and handles three menus of the main form: the Maps menu, the Databases entries of the
' View menu, and the display coordinate system menu. Each menu item stores a map key, a database
' key or a numeric coordinate system id in its Description. The click handlers read that value
' back from the late-bound sender to load or unload a map, open or close a database window, or
' switch the display coordinate system. ClickDisplayCrdSys2 only scans the items currently in
' mnuDispCrdSys, so CreateDisplayCrdSysMenu must build that menu before an id can be selected.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Data.SQLite
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Windows
Imports System.Web.Script.Serialization
Imports Microsoft.Web.WebView2
Imports Microsoft.Web.WebView2.Core
Imports SevenZip
Imports Engine3D
Imports System.Media

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the Maps menu from goPublic.Maps. Each map's MenuStruct is a path of submenu
    ''' levels, walked from the top of mnuMaps. A level whose key GetMapMenuCommand already returns
    ''' is reused, so maps that share a path end up under the same submenu. The map itself becomes
    ''' the leaf at the end of its path.
    ''' </summary>
    Private Sub CreateMapsMenu()  'Maps menu

        Try
            Dim m As cMap = Nothing
            Dim sMapMenu As New cMap.sMapMenu

            Dim mc As Crownwood.DotNetMagic.Menus.MenuCommand = Nothing
            Dim mcSub As Crownwood.DotNetMagic.Menus.MenuCommand = Nothing
            Dim mcItem As Crownwood.DotNetMagic.Menus.MenuCommand = Nothing

            Dim sTabMapMenu As New sRealTimeMapsMenu

            'clear previously created map menu items
            mnuMaps.MenuCommands.Clear()

            For i As Integer = 0 To goPublic.Maps.Count - 1

                m = goPublic.Maps(i)

                ' Every map starts its path again at the root of the Maps menu.
                mc = mnuMaps

                For j As Integer = 0 To m.MenuStruct.Count - 1
                    sMapMenu = m.MenuStruct.Item(j)
                    mcSub = GetMapMenuCommand(sMapMenu.Key)

                    mcItem = New Crownwood.DotNetMagic.Menus.MenuCommand
                    mcItem.Text = sMapMenu.Name
                    mcItem.Description = sMapMenu.Key

                    ' Only a level with no existing submenu is added and recorded in
                    ' RealTimeMapsMenu under its key; a level found by GetMapMenuCommand is
                    ' descended into without being recorded again.
                    If mcSub Is Nothing Then
                        mc = mc.MenuCommands.Add(mcItem)

                        'For Real Time Maps
                        sTabMapMenu.Key = sMapMenu.Key
                        sTabMapMenu.mc = mc
                        RealTimeMapsMenu.Add(sTabMapMenu)
                    Else
                        mc = mcSub
                    End If

                Next j

                ' The leaf stores the map key in Description, which ClickMapItem reads to decide
                ' which map to load or unload; it is also recorded in RealTimeMapsMenu.
                mc = mc.MenuCommands.Add(New Crownwood.DotNetMagic.Menus.MenuCommand(m.Name, AddressOf Me.ClickMapItem))
                mc.Description = m.Key

                'For Real Time Maps
                sTabMapMenu.Key = m.Key
                sTabMapMenu.mc = mc
                RealTimeMapsMenu.Add(sTabMapMenu)

            Next i

        Catch ex As Exception

            goPublic.LogError(goPublic.Script.ErrorMessage, goPublic.Script.ErrorSource, "frmMain", "CreateMapsMenu", "Maps menu", ex.Message, "", True)

        End Try

    End Sub

    ''' <summary>
    ''' Toggles one map: an unchecked item loads it and a checked one unloads it. The check mark
    ''' changes only when LoadMap or UnloadMap returns 1, so a failed attempt leaves the item as it
    ''' was.
    ''' </summary>
    Private Sub ClickMapItem(ByVal s As Object, ByVal e As System.EventArgs)

        Me.Cursor = Cursors.WaitCursor

        Dim mapKey As String
        ' The sender is late bound, so Description and Checked are resolved at run time on the
        ' clicked menu command.
        mapKey = s.Description

        If s.Checked = False Then

            goPublic.SetInfoText(goPublic.GetLanguageValue(166, "", "", "", "", "", "", ""), False)

            ' LoadMap returns 1 on success, 0 when the map was not loaded and -1 when an error
            ' message is shown; 0 is passed over silently.
            Dim ErrCode As Integer = goPublic.LoadMap(mapKey, True, False, False, False)

            Select Case ErrCode
                Case 1 'Map Loaded Successfully

                    If goPublic.CommonFunctionsEnabled = True Then
                        goPublic.ShowExplorerForm()
                    End If

                    ' The Loaded Maps tab is selected and refilled with the new map key, and the
                    ' minimap menu is rebuilt.
                    fExplorer.tabLoadedMaps.Selected = True
                    fExplorer.PopulateLoadedMaps(mapKey, True)
                    fExplorer.PopulateMiniMapsMenu()

                    'Load MiniMap
                    If goPublic.Settings.MiniMapKey = MiniMapKey_Auto Then
                        ' A minimap is loaded automatically only when the setting is the automatic
                        ' key and this map has a minimap of its own.
                        Dim m As cMap = goPublic.FindMap(mapKey)

                        If m.HasMiniMap = True Then
                            fExplorer.LoadMiniMap(mapKey)
                            fExplorer.CheckMiniMapMenu(mapKey, False)
                        End If
                    End If

                    goPublic.RedrawScreen(True, True, True, True, True)

                    s.Checked = True

                Case 0 'Map Not Loaded

                Case -1 'Input Map does not exist?
                    MessageBox.Show(goPublic.GetLanguageValue(103, "", "", "", "", "", "", ""), goPublic.Script.ErrorMessage + goPublic.GetLanguageValue(101, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Error)

            End Select

            ' The status text set before loading is cleared whatever the result code was.
            goPublic.SetInfoText("", True)

        Else

            goPublic.SetInfoText(goPublic.GetLanguageValue(167, "", "", "", "", "", "", ""), False)

            Dim ErrCode As Integer = goPublic.UnloadMap(mapKey, True, False)

            Select Case ErrCode
                Case 1
                    fExplorer.PopulateLoadedMaps("", True)
                    fExplorer.PopulateMiniMapsMenu()

                    goPublic.RedrawScreen(True, True, True, True, True)

                    s.Checked = False

                ' Return codes other than 1 and -1 leave the item checked and show no message.
                Case -1 'Could not unload
                    MessageBox.Show(goPublic.GetLanguageValue(104, "", "", "", "", "", "", ""), goPublic.Script.ErrorMessage + goPublic.GetLanguageValue(105, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Error)

            End Select

            goPublic.SetInfoText("", True)

        End If

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Ensures the Databases entry is in the View menu, then refills mnuViewDatabase with one item
    ''' per entry in goPublic.Databases. Each key goes into Description, for the lookup in
    ''' ClickDbItem, and into Tag, which is given to the window opened for it.
    ''' </summary>
    Private Sub CreateDatabasesMenu()  'Databases menu

        Dim dbMenuItem As Crownwood.DotNetMagic.Menus.MenuCommand = Nothing

        ' The Databases menu sits in the View menu, which m_InitViewMenu rebuilds before this runs.
        If mnuDatabases Is Nothing Then mnuDatabases = New Crownwood.DotNetMagic.Menus.MenuCommand("&Databases")
        ' The Contains check stops repeated calls from adding the Databases entry to the View menu
        ' a second time.
        If Not CType(mnuMainView.MenuCommands, IList).Contains(mnuDatabases) Then mnuMainView.MenuCommands.Add(mnuDatabases)

        'clear previously created Databases menu
        mnuViewDatabase.MenuCommands.Clear()

        Dim db As cDatabase = Nothing

        For i As Integer = 0 To goPublic.Databases.Count - 1
            db = CType(goPublic.Databases.Item(i), cDatabase)
            dbMenuItem = New Crownwood.DotNetMagic.Menus.MenuCommand(db.Name, AddressOf Me.ClickDbItem)
            dbMenuItem.Description = db.Key
            dbMenuItem.Tag = db.Key
            mnuViewDatabase.MenuCommands.Add(dbMenuItem)
        Next i

        ' With no databases the submenu is hidden and disabled rather than shown empty.
        If mnuViewDatabase.MenuCommands.Count > 0 Then
            mnuViewDatabase.Enabled = True
            mnuViewDatabase.Visible = True
        Else
            mnuViewDatabase.Enabled = False
            mnuViewDatabase.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Opens or closes the window for one database according to the item's check state. The window
    ''' class depends on the database's DbType, and any other type does nothing.
    ''' </summary>
    Private Sub ClickDbItem(ByVal s As Object, ByVal e As System.EventArgs)

        Me.Cursor = Cursors.WaitCursor

        Dim db As cDatabase = goPublic.GetDatabaseFromKey(s.Description)
        Select Case db.DbType
            Case MySettings.Database_Project

                Dim fgDB As frmDatabase = Nothing

                ' An unchecked item opens a new window whose Tag is the database key; if
                ' initialization fails, the window is disposed without being shown.
                If s.Checked = False Then

                    fgDB = New frmDatabase
                    fgDB.Tag = s.Tag
                    If fgDB.InitDatabase = True Then
                        fgDB.Show(Me)
                    Else
                        fgDB.Dispose()
                    End If

                Else

                    ' A checked item closes the open window that GetLoadedForm finds for the same
                    ' Tag, if there is one.
                    fgDB = GetLoadedForm(s.Tag)
                    If fgDB IsNot Nothing Then
                        fgDB.Close()
                    End If

                End If

            Case MySettings.Database_Database

                Dim fgDB As frmDatabaseProject = Nothing

                If s.Checked = False Then

                    fgDB = New frmDatabaseProject
                    fgDB.Tag = s.Tag
                    If fgDB.InitDatabaseProject = True Then
                        fgDB.Show(Me)
                    Else
                        fgDB.Dispose()
                    End If

                Else

                    fgDB = GetLoadedForm(s.Tag)
                    If fgDB IsNot Nothing Then
                        fgDB.Close()
                    End If

                End If

        End Select

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Rebuilds the display coordinate system menu, selects the current display id and mirrors the
    ''' items into the status bar menu. The order is three geographic entries with ids 100 to 102, a
    ''' WGS84 caption with no click handler, projection 200, then the projections the first loaded
    ''' map supports, under a header.
    ''' </summary>
    Public Sub CreateDisplayCrdSysMenu(ByVal RedrawScr As Boolean)

        Dim mc As Crownwood.DotNetMagic.Menus.MenuCommand = Nothing

        'Display coordinate system
        Dim CrdSysx As String
        Dim CrdSys As String
        Dim Ref1 As String = ""
        Dim Ref2 As String = ""

        'Clear existing
        mnuDispCrdSys.Style = Crownwood.DotNetMagic.Common.VisualStyle.IDE2005
        mnuDispCrdSys.MenuCommands.Clear()

        'Add references crd system (Geo-Ellipsoides)
        For i As Integer = 100 To 102
            ' Each name comes from GetCoordSysName with a key of prefix, id and language setting.
            ' Description holds the id as text, for example "101", which ClickDisplayCrdSys
            ' converts back to a number.
            CrdSysx = i.ToString

            CrdSys = goPublic.GetCoordSysName(SysCmd_Geo + CrdSysx + "." + goPublic.Settings.Language, Ref1, Ref2)
            mc = mnuDispCrdSys.MenuCommands.Add(New Crownwood.DotNetMagic.Menus.MenuCommand(CrdSys, AddressOf Me.ClickDisplayCrdSys))
            mc.Description = i.ToString

        Next i

        'Add default crd system (Wgs84)
        mc = mnuDispCrdSys.MenuCommands.Add(New Crownwood.DotNetMagic.Menus.MenuCommand(SysCmd_Wgs84))
        ' The caption above has no handler and no Description; the selectable entry is the one
        ' with id 200 added here.
        CrdSysx = CStr(200)
        CrdSys = goPublic.GetCoordSysName(SysCmd_Proj + CrdSysx + "." + goPublic.Settings.Language, Ref1, Ref2)
        mc = mnuDispCrdSys.MenuCommands.Add(New Crownwood.DotNetMagic.Menus.MenuCommand(CrdSys, AddressOf Me.ClickDisplayCrdSys))
        mc.Description = CrdSysx

        ' Only goPublic.LoadedMaps(0) contributes map coordinate systems; other loaded maps are
        ' not consulted.
        If goPublic.LoadedMaps.Count > 0 Then

            ' True means the map header is still pending. It is cleared when the header is added,
            ' so the header appears once, before the first map id not already in the menu. If
            ' every id is a duplicate, no header is added.
            Dim AddedHeader As Boolean = True

            Dim m As cMap = goPublic.LoadedMaps(0)

            'Add coord sys of the maps
            For i As Integer = 0 To m.SuppCrdSysId.Count - 1

                CrdSysx = m.SuppCrdSysId.Item(i).ToString

                Dim FoundCrd As Boolean = False

                'Coordinate system already added?
                For k As Integer = 0 To mnuDispCrdSys.MenuCommands.Count - 1
                    ' An id already present, for example 200 when the map also lists it, is
                    ' skipped so the menu holds no duplicate ids.
                    If mnuDispCrdSys.MenuCommands(k).Description = CrdSysx Then
                        FoundCrd = True
                        Exit For
                    End If
                Next k

                If FoundCrd = False Then

                    'Add Header
                    If AddedHeader = True Then
                        AddedHeader = False
                        mc = mnuDispCrdSys.MenuCommands.Add(New Crownwood.DotNetMagic.Menus.MenuCommand(MySettings.MenuHeader_MapCrdSys))
                    End If

                    CrdSys = goPublic.GetCoordSysName(SysCmd_Proj + CrdSysx + "." + goPublic.Settings.Language, Ref1, Ref2)
                    mc = mnuDispCrdSys.MenuCommands.Add(New Crownwood.DotNetMagic.Menus.MenuCommand(CrdSys, AddressOf Me.ClickDisplayCrdSys))
                    mc.Description = CrdSysx
                    ' A hidden entry is still in the collection, so ClickDisplayCrdSys2 can still
                    ' match its id.
                    mc.Visible = goPublic.GetCoordSysUse(CrdSysx, CoordSys_Visible)
                End If

            Next i

        End If

        ' If the saved display id is not in the rebuilt menu, for example an id from a map that is
        ' no longer loaded, the display falls back to id 100, the first geographic entry.
        If ClickDisplayCrdSys2(goPublic.MapScreen.DisplayCrdSysId, RedrawScr) = False Then
            'Selected coordinate system not found
            goPublic.MapScreen.DisplayCrdSysId = 100

            ClickDisplayCrdSys2(goPublic.MapScreen.DisplayCrdSysId, RedrawScr)

        End If

        'Update with new menus which correspond to maps
        mc = goPublic.FindMenuCommand(mnuStatusDispCrdSys, MySettings.MenuCommand_DisplayCoordSystem)
        ' The same MenuCommand objects are added to the status bar submenu, so both menus share
        ' one set of items and their check marks.
        mc.MenuCommands.Clear()

        For i As Integer = 0 To mnuDispCrdSys.MenuCommands.Count - 1
            'add new menu commands
            mc.MenuCommands.Add(mnuDispCrdSys.MenuCommands.Item(i))
        Next i


    End Sub

    ''' <summary>
    ''' Handler for a coordinate system item; clicking the item that is already checked does
    ''' nothing.
    ''' </summary>
    Private Sub ClickDisplayCrdSys(ByVal s As Object, ByVal e As System.EventArgs)
        If s.Checked = True Then Exit Sub

        'Uncheck all menu items
        For i As Integer = 0 To mnuDispCrdSys.MenuCommands.Count - 1
            ' ClickDisplayCrdSys2 sets a check but never clears one, so all items are unchecked
            ' first to leave a single checked item.
            mnuDispCrdSys.MenuCommands(i).Checked = False
        Next i

        ' Val reads the numeric id from the item's Description, so "200" gives 200.
        goPublic.MapScreen.DisplayCrdSysId = CInt(Val(s.Description))

        If ClickDisplayCrdSys2(goPublic.MapScreen.DisplayCrdSysId, True) = False Then
            'Selected coordinate system not found
            goPublic.MapScreen.DisplayCrdSysId = 100
            ClickDisplayCrdSys2(goPublic.MapScreen.DisplayCrdSysId, True)

        End If

    End Sub

    ''' <summary>
    ''' Finds the first item whose Description has the numeric value CrdSysId and checks it. It
    ''' shows that system's two references as tooltips on the X and Y status bar panels and tells
    ''' goPublic the display system changed, passing RedrawScr on. It returns False when no item
    ''' matches, without changing the display, and callers then fall back to 100.
    ''' </summary>
    Private Function ClickDisplayCrdSys2(ByVal CrdSysId As Integer, ByVal RedrawScr As Boolean) As Boolean  'Display Coordinate System

        Me.Cursor = Cursors.WaitCursor
        goPublic.SetInfoText(goPublic.GetLanguageValue(269, "", "", "", "", "", "", ""), False)

        Dim ClickDisplayCrdSys2Ret As Boolean

        ClickDisplayCrdSys2Ret = False

        Dim Ref1 As String = ""
        Dim Ref2 As String = ""

        For i As Integer = 0 To mnuDispCrdSys.MenuCommands.Count - 1

            If Val(mnuDispCrdSys.MenuCommands(i).Description) = CrdSysId Then
                mnuDispCrdSys.MenuCommands(i).Checked = True

                goPublic.GetCoordSysName(SysCmd_Proj + mnuDispCrdSys.MenuCommands(i).Description + "." + goPublic.Settings.Language, Ref1, Ref2)

                ToolTipX.SetToolTip(sbarX, Ref1)
                ToolTipX.SetToolTip(sbarY, Ref2)

                goPublic.DisplayCrdSysChanged(RedrawScr)
                ClickDisplayCrdSys2Ret = True
                Exit For

            End If

        Next i

        goPublic.SetInfoText("", True)
        Me.Cursor = Cursors.Default

        Return ClickDisplayCrdSys2Ret

    End Function

End Class
