' Runs the action chosen from an area's right-click menu, picking it by the Description of the
' menu item passed in as sender. Some cases act on the whole area: they activate it, delete it,
' reveal it in the explorer, find it on the map, save or load its properties, or open its content
' or note. Other cases act on the point at mo_PointOnPositionIndex, which must already index a
' point in Points when the menu is used: they insert a midpoint, delete the point, select its grid
' row, copy or change its coordinate, or open its content or URL. Every case that edits points
' follows the same order. It sets a wait cursor and info text, changes Points, calls AfterEdit,
' refreshes the explorer content if this area is first in the selection, redraws, records history,
' then clears the info text and cursor.
Imports Microsoft.Web.WebView2.Core

Partial Public Class cArea
    Inherits cMapObject

#Region "Handle events"

    ''' <summary>
    ''' Dispatches on the Description of the clicked menu item, read late-bound, which
    ''' RightClickMouseUp sets to one of the F constants. Items with no matching case do nothing.
    ''' </summary>
    Public Overrides Sub OnRightClickMenuClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' lon and lat only serve as output arguments of CalculateLonLatFromDistBearing in the
        ' midpoint case; no other case reads them.
        Dim lon As Double, lat As Double
        ' sender is typed System.Object, so Description is resolved by late binding at run time,
        ' and a sender lacking that member throws instead of failing to compile.
        Select Case sender.Description
            ' The current active object is deactivated before ActiveMapObject is pointed at this
            ' area, so the two are never both left active; the drawing flag is set before Activate
            ' runs.
            Case F.TXT2882
                goPublic.MapObjectTools.DeactiveActiveMapObject(True, False)
                goPublic.ActiveMapObject = Me
                goPublic.DrawingActive = HasActiveDrawing
                Activate()
                goPublic.RedrawScreen(False, True, True, False, True)
            Case F.TXT733
                ' Deletion happens only after a Yes answer; No leaves the project, tree and
                ' history untouched.
                If MessageBox.Show(goPublic.GetLanguageValue(754, Name, "", "", "", "", "", ""), goPublic.Script.ProgramName + goPublic.GetLanguageValue(755, "", "", "", "", "", "", ""), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                    frmMain.Cursor = Cursors.WaitCursor
                    goPublic.SetInfoText(goPublic.GetLanguageValue(465, "", "", "", "", "", "", ""), False)
                    ' The area's place in the project comes from its explorer node key, which
                    ' yields the group, the layer within it and the index within that layer's
                    ' MapObjects.
                    Dim eObjectInfo As frmExplorer.sObjectInfo = frmMain.fExplorer.GetProjectObjectInfo(ProjectNode.Key)
                    Dim eGroup As cGroup = CType(goPublic.Groups(eObjectInfo.GroupIndex), cGroup)
                    Dim eLayer As cLayer = CType(eGroup.Layers(eObjectInfo.LayerIndex), cLayer)
                    ' Removing by index takes the area out of its layer; the tree is then rebuilt
                    ' so its node disappears, and the project is marked unsaved and non-default
                    ' before the undo history is recorded.
                    eLayer.MapObjects.RemoveAt(eObjectInfo.MapObjectIndex)
                    frmMain.fExplorer.PopulateProject("", True)
                    goPublic.RedrawScreen(False, True, True, False, True)
                    goPublic.ProjectSaved = False
                    goPublic.ProjectDefault = False
                    goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(466, "", "", "", "", "", "", ""))
                    goPublic.SetInfoText("", True)
                    frmMain.Cursor = Cursors.Default
                End If
            Case F.TXT2758
                frmMain.Cursor = Cursors.WaitCursor
                ' A hidden explorer is shown through the same main-menu command the user would
                ' click, and the command's checked state is copied to the settings. If that
                ' command is not found, the explorer stays hidden but the node is still selected.
                If Not frmMain.fExplorer.Visible Then
                    Dim eMenuCommand As Crownwood.DotNetMagic.Menus.MenuCommand = goPublic.FindMenuCommand(frmMain.mnuMain, F.MenuExplorer)
                    If eMenuCommand IsNot Nothing Then
                        frmMain.ChildFormShowHide(eMenuCommand, frmMain.fExplorer, False)
                        goPublic.Settings.FormExplorerVisible = eMenuCommand.Checked
                    End If
                End If
                ' SelectSameLevel is off only while this area's node is being selected, then
                ' switched back on.
                frmMain.fExplorer.treeProject.SelectSameLevel = False
                frmMain.fExplorer.treeProject.SelectedNode = Me.ProjectNode
                frmMain.fExplorer.treeProject.EnsureDisplayed(Me.ProjectNode)
                frmMain.fExplorer.treeProject.SelectSameLevel = True
                If Not frmMain.fExplorer.tabProject.Selected Then
                    frmMain.fExplorer.tabProject.Selected = True
                End If
                frmMain.Cursor = Cursors.Default
            Case F.TXT1251
                FindOnMap()
            Case F.TXT1327
                ' Saving and loading both use memory slot 0, so a load returns what the last save
                ' in this menu stored.
                SavePropertiesToMemory(0)
            Case F.TXT1178
                LoadPropertiesFromMemory(0, False)
            Case F.TXT1157
                SaveDefaultProperties("")
            Case F.TXT560
                goPublic.ManageContent(Me, Name, Content)
            Case F.TXT1250
                goPublic.EditPointsDateTime(Name, Points)
            Case F.MenuShowInGoogleMaps
                ' Show in Google maps
                goPublic.SetMouseCursor(Cursors.WaitCursor)
                goPublic.SetInfoText(goPublic.GetLanguageValue(1411, "", "", "", "", "", "", ""), False)
                ShowInGoogleMaps()
                goPublic.SetInfoText("", True)
                goPublic.SetMouseCursor(Cursors.Default)

            Case F.TXT565
                goPublic.OpenUrl(mo_Note)
            ' Both commands insert a point halfway between two neighbours. TXT299 pairs the
            ' clicked point with the one before it, and TXT1349 pairs it with the one after. With
            ' more than two points the ring wraps around: for 5 points, TXT299 on index 0 gives
            ' neighbours 4 and 0 and inserts at 5, and TXT1349 on index 4 does the same. TXT299 on
            ' index 2 gives neighbours 1 and 2 and inserts at 2, which pushes the clicked point to
            ' index 3.
            Case F.TXT299, F.TXT1349
                frmMain.Cursor = Cursors.WaitCursor
                goPublic.SetInfoText(goPublic.GetLanguageValue(298, "", "", "", "", "", "", ""), False)
                'add point between selected point and next point
                Dim ePoint1Index As Integer = -1
                Dim ePoint2Index As Integer = -1
                Dim eInsertIndex As Integer = -1
                If sender.Description = F.TXT299 Then
                    If Points.Count > 2 Then
                        Select Case mo_PointOnPositionIndex
                            Case 0
                                ePoint1Index = Points.Count - 1
                                ePoint2Index = 0
                                eInsertIndex = Points.Count
                            Case Else
                                ePoint1Index = mo_PointOnPositionIndex - 1
                                ePoint2Index = mo_PointOnPositionIndex
                                eInsertIndex = mo_PointOnPositionIndex
                        End Select
                    Else
                        ePoint1Index = mo_PointOnPositionIndex - 1
                        ePoint2Index = mo_PointOnPositionIndex
                        eInsertIndex = mo_PointOnPositionIndex
                    End If
                Else
                    ' With two or fewer points there is no wrap-around, and the neighbours are
                    ' always the clicked index and the one next to it.
                    If Points.Count > 2 Then
                        Select Case mo_PointOnPositionIndex
                            Case Points.Count - 1
                                ePoint1Index = Points.Count - 1
                                ePoint2Index = 0
                                eInsertIndex = Points.Count
                            Case Else
                                ePoint1Index = mo_PointOnPositionIndex
                                ePoint2Index = mo_PointOnPositionIndex + 1
                                eInsertIndex = mo_PointOnPositionIndex + 1
                        End Select
                    Else
                        ePoint1Index = mo_PointOnPositionIndex
                        ePoint2Index = mo_PointOnPositionIndex + 1
                        eInsertIndex = mo_PointOnPositionIndex + 1
                    End If
                End If
                Dim eP1 As cPoint = CType(Points.Item(ePoint1Index), cPoint)
                Dim eP2 As cPoint = CType(Points.Item(ePoint2Index), cPoint)
                'calculate middle
                Dim eDist As Double = goPublic.CalculateDistanceWgs(eP1.Longitude, eP1.Latitude, eP2.Longitude, eP2.Latitude)
                Dim eBear As Double = goPublic.CalculateBearingWgs(eP1.Longitude, eP1.Latitude, eP2.Longitude, eP2.Latitude, True)
                eDist = eDist / 2
                goPublic.CalculateLonLatFromDistBearing(eP1.Longitude, eP1.Latitude, eBear, eDist, lon, lat)
                ' The altitude is looked up at the new position rather than taken from the
                ' neighbours.
                Dim eAlt As Double = goPublic.GetAltitude(100, lon, lat, False)
                Dim eMiddlePoint As New cPoint(lon, lat, eAlt, False)
                ' The name joins the two neighbours' names with TXT1350 between them.
                eMiddlePoint.Name = eP1.Name & F.TXT1350 & eP2.Name
                Points.Insert(eInsertIndex, eMiddlePoint)
                ' AfterEdit must run on the changed Points before the explorer refresh and redraw
                ' read them.
                AfterEdit(False)
                ' The explorer content is rebuilt only when this area is the first selected
                ' object, and the new point's index is passed so it can be shown.
                If goPublic.SelectionProject.Count > 0 Then
                    If goPublic.SelectionProject(0) Is Me Then
                        frmMain.fExplorer.PopulateContent(eInsertIndex, True)
                    End If
                End If
                goPublic.RedrawScreen(False, True, True, False, True)
                goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(338, "", "", "", "", "", "", ""))
                goPublic.SetInfoText("", True)
                frmMain.Cursor = Cursors.Default
            Case F.TXT2608
                frmMain.Cursor = Cursors.WaitCursor
                goPublic.SetInfoText(goPublic.GetLanguageValue(297, "", "", "", "", "", "", ""), False)
                ' The clicked point is removed. Because no point remains at that position,
                ' PopulateContent receives -1 instead of an index.
                Points.RemoveAt(mo_PointOnPositionIndex)
                AfterEdit(False)
                If goPublic.SelectionProject.Count > 0 Then
                    If goPublic.SelectionProject(0) Is Me Then
                        frmMain.fExplorer.PopulateContent(-1, True)
                    End If
                End If
                goPublic.RedrawScreen(False, True, True, False, True)
                goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(339, "", "", "", "", "", "", ""))
                goPublic.SetInfoText("", True)
                frmMain.Cursor = Cursors.Default
            Case F.MenuShowPointInExplorer
                frmMain.Cursor = Cursors.WaitCursor
                If Not frmMain.fExplorer.Visible Then
                    Dim eMenuCommand As Crownwood.DotNetMagic.Menus.MenuCommand = goPublic.FindMenuCommand(frmMain.mnuMain, F.MenuExplorer)
                    If eMenuCommand IsNot Nothing Then
                        frmMain.ChildFormShowHide(eMenuCommand, frmMain.fExplorer, False)
                        goPublic.Settings.FormExplorerVisible = eMenuCommand.Checked
                    End If
                End If
                frmMain.fExplorer.treeProject.SelectSameLevel = False
                frmMain.fExplorer.treeProject.SelectedNode = Me.ProjectNode
                frmMain.fExplorer.treeProject.EnsureDisplayed(Me.ProjectNode)
                frmMain.fExplorer.treeProject.SelectSameLevel = True
                If Not frmMain.fExplorer.tabProject.Selected Then
                    frmMain.fExplorer.tabProject.Selected = True
                End If
                ' The grid row is selected only if the index lies within the grid's rows;
                ' otherwise only the area node is revealed.
                If mo_PointOnPositionIndex > -1 And
                                    mo_PointOnPositionIndex < frmMain.fExplorer.DataGridPoints.Rows.Count Then
                    ' Layout is suspended while the grid scrolls and selects, then resumed and
                    ' refreshed so the change appears at once.
                    frmMain.fExplorer.DataGridPoints.SuspendLayout()
                    frmMain.fExplorer.DataGridPoints.ClearSelection()
                    ' The row is scrolled to the top of the visible area before it is selected.
                    frmMain.fExplorer.DataGridPoints.FirstDisplayedScrollingRowIndex = mo_PointOnPositionIndex
                    frmMain.fExplorer.DataGridPoints.Rows(mo_PointOnPositionIndex).Selected = True
                    frmMain.fExplorer.DataGridPoints.ResumeLayout()
                    frmMain.fExplorer.DataGridPoints.Refresh()
                End If
                frmMain.Cursor = Cursors.Default

            Case F.TXT1304
                Dim eP As cPoint = CType(Points.Item(mo_PointOnPositionIndex), cPoint)
                ' The display coordinates are copied, not Longitude and Latitude.
                goPublic.CopyCoordinateToClipboard(eP.DisplayX, eP.DisplayY)
            Case F.TXT1227
                Dim eP As cPoint = CType(Points.Item(mo_PointOnPositionIndex), cPoint)
                ' The dialog opens with the point's current coordinates. Only OK writes them back
                ' and runs the edit sequence, while Dispose runs after either outcome.
                Dim eChangeCoordinate As frmChangeCoordinate = New frmChangeCoordinate()
                eChangeCoordinate.Longitude = eP.Longitude
                eChangeCoordinate.Latitude = eP.Latitude
                If eChangeCoordinate.ShowDialog(goPublic.GetMainForm()) = DialogResult.OK Then
                    frmMain.Cursor = Cursors.WaitCursor
                    goPublic.SetInfoText(goPublic.GetLanguageValue(386, "", "", "", "", "", "", ""), False)
                    eP.Update(eChangeCoordinate.Longitude, eChangeCoordinate.Latitude, False, False)
                    AfterEdit(False)
                    If goPublic.SelectionProject.Count > 0 Then
                        If goPublic.SelectionProject(0) Is Me Then
                            frmMain.fExplorer.PopulateContent(mo_PointOnPositionIndex, True)
                        End If
                    End If
                    goPublic.RedrawScreen(False, True, True, False, True)
                    goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(385, "", "", "", "", "", "", ""))
                    goPublic.SetInfoText("", True)
                    frmMain.Cursor = Cursors.Default
                End If
                eChangeCoordinate.Dispose()
            Case F.MenuPointContent
                ' The point's own content is managed here, unlike TXT560, which manages the area's
                ' content.
                Dim ePoint As cPoint = CType(Points.Item(mo_PointOnPositionIndex), cPoint)
                goPublic.ManageContent(ePoint, ePoint.Name, ePoint.Content)
            Case F.TXT557
                Dim eP As cPoint = CType(Points.Item(mo_PointOnPositionIndex), cPoint)
                ' The point's map view is wrapped in the same cursor and info-text handling as the
                ' area-level case.
                Call goPublic.SetMouseCursor(Cursors.WaitCursor)
                Call goPublic.SetInfoText(goPublic.GetLanguageValue(1411, "", "", "", "", "", "", ""), False)
                Call eP.ShowInGoogleMaps()
                Call goPublic.SetInfoText("", True)
                Call goPublic.SetMouseCursor(Cursors.Default)

            Case F.TXT2876
                Dim eP As cPoint = CType(Points.Item(mo_PointOnPositionIndex), cPoint)
                ' The point's Url is opened, while TXT565 opens the area's mo_Note.
                goPublic.OpenUrl(eP.Url)
        End Select
    End Sub

#End Region


    ''' <summary>
    ''' The right-click commands that OnRightClickMenuClick dispatches on; each value is the
    ''' Description that RightClickMouseUp gives the command. TXT1350 stands between the two
    ''' point names of an inserted point.
    ''' </summary>
    Private NotInheritable Class F
        ''' <summary>
        ''' Select Case compares these values with Description as strings, so two commands with
        ''' equal values would always run the earlier case.
        ''' </summary>
        Public Const TXT2882 As String = "ScaleObject"
        Public Const TXT733 As String = "RotateObject"
        Public Const TXT1251 As String = "RotateObjectPoint"
        Public Const TXT1327 As String = "AreaProperties"
        Public Const TXT1178 As String = "AreaPropertiesAdjustSize"
        Public Const TXT1157 As String = "ZoomToObject"
        Public Const TXT560 As String = "GeographicPropertiesCentroid"
        Public Const TXT1250 As String = "ObjectCorrectAKAFunctions"
        Public Const TXT565 As String = "ObjectMapNoteSubmenu"
        ''' <summary>
        ''' TXT299 and TXT1349 share one case and are told apart inside it by comparing Description
        ''' again.
        ''' </summary>
        Public Const TXT299 As String = "RemovePointFromObjectDialog"
        Public Const TXT1349 As String = "CopyPointToObjectDialog"
        Public Const TXT1350 As String = "TXT1350"
        Public Const TXT2608 As String = "PointAddBefore"
        Public Const TXT1304 As String = "PointAddPhoto"
        Public Const TXT1227 As String = "ConvertTo"
        Public Const TXT557 As String = "TXT557"
        Public Const TXT2876 As String = "PointMapNoteSubmenu"
        Public Const TXT2758 As String = "ShiftObjectDialog"
        Public Const MenuShowInGoogleMaps As String = "ObjectScriptFunctionsMenu"
        ''' <summary>
        ''' This value matches the case that selects the clicked point's row in the explorer grid.
        ''' </summary>
        Public Const MenuShowPointInExplorer As String = "PointAddAfter"
        Public Const MenuPointContent As String = "ElevationProfile"
        ' The Description of frmMain's View menu command that shows the explorer.
        Public Const MenuExplorer As String = "Explorer"
    End Class

End Class
