' Handles the right-click menu for a segment, choosing the action by the Description string of the
' clicked menu item. Point-level actions read mo_PointOnPositionIndex, which is not assigned here,
' as the index in Points of the point under the click. Most edits run the same sequence: wait
' cursor and status text, change Points, AfterEdit, refresh the explorer content if this segment
' is the first selected object, redraw the map, redraw the profile when the segment is in one,
' record a localized undo entry, then clear the status and cursor. Deleting the whole segment
' finds its owning track through the explorer's group, layer and object indexes.
Imports Crownwood.DotNetMagic.Menus

Partial Public Class cSegment
    Inherits cMapObject

    ' Inherits cMapObject
    '  Points (cPoint)

    Public Overrides Sub OnRightClickMenuClick(sender As Object, e As System.EventArgs)

        ' sender is typed as Object, so .Description here and .Tag below are late-bound. This needs
        ' Option Strict Off, and a sender without these members fails at run time.
        Select Case sender.Description

            Case "Activate" ' Geselecteerd onderdeel activeren
                ' Any currently active map object is deactivated first, so this segment becomes
                ' the only active one before the global references are pointed at it.
                goPublic.MapObjectTools.DeactiveActiveMapObject(True, False)
                goPublic.ActiveMapObject = Me
                goPublic.DrawingActive = HasActiveDrawing
                Me.Activate()

            Case "ReversePoints" ' Draairichting omkeren
                frmMain.Cursor = Cursors.WaitCursor
                goPublic.SetInfoText(goPublic.GetLanguageValue(543, "", "", "", "", "", "", ""), False)
                ' Reverses the point order in place. The explorer then gets -1 rather than a point
                ' index, unlike the insert and coordinate cases, which pass the index of the
                ' affected point.
                Points.Reverse()
                AfterEdit(False)
                ' The check is nested so that Item(0) is only read when the selection holds at
                ' least one object.
                If goPublic.SelectionProject.Count > 0 Then
                  If goPublic.SelectionProject.Item(0) Is Me Then frmMain.fExplorer.PopulateContent(-1, True)
                End If
                goPublic.RedrawScreen(False, True, True, False, True)
                goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(544, "", "", "", "", "", "", ""))
                goPublic.SetInfoText("", True)
                frmMain.Cursor = Cursors.Default

            Case "Simplify"
                Simplify()

            Case "Delete" ' Onderdeel verwijderen 

                ' The segment Name is passed into the localized question text. Any answer other
                ' than Yes leaves the segment untouched.
                Dim DialogResult As System.Windows.Forms.DialogResult = MessageBox.Show(goPublic.GetLanguageValue(754, Name, "", "", "", "", "", ""), CStr(goPublic.Script.Title + goPublic.GetLanguageValue(755, "", "", "", "", "", "", "")), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                If DialogResult <> System.Windows.Forms.DialogResult.Yes Then Exit Sub

                frmMain.Cursor = Cursors.WaitCursor
                goPublic.SetInfoText(goPublic.GetLanguageValue(545, "", "", "", "", "", "", ""), False)
                ' The segment's explorer node key is turned into group, layer, map object and
                ' segment indexes. The map object at that position is assigned to a cTrack, so it
                ' must be one, and the segment is removed from that track's Segments by index.
                Dim Info As frmExplorer.sObjectInfo = frmMain.fExplorer.GetProjectObjectInfo(ProjectNode.Key)
                Dim oGroup As cGroup = goPublic.Groups.Item(Info.GroupIndex)
                Dim oLayer As cLayer = oGroup.Layers.Item(Info.LayerIndex)
                Dim oTrack As cTrack = oLayer.MapObjects.Item(Info.MapObjectIndex)
                oTrack.Segments.RemoveAt(Info.SegmentIndex)
                ' The project tree is rebuilt in full because the node for this segment no longer
                ' exists.
                frmMain.fExplorer.PopulateProject("", True)
                goPublic.RedrawScreen(False, True, True, False, True)
                ' Marks the project as having unsaved changes and no longer in its default state.
                goPublic.ProjectSaved = False
                goPublic.ProjectDefault = False
                goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(546, "", "", "", "", "", "", ""))
                goPublic.SetInfoText("", True)
                frmMain.Cursor = Cursors.Default

            Case "Split"
                Split(mo_PointOnPositionIndex)

            Case "ShowInExplorer" ' Onderdeel zoeken in de Projectverkenner
                frmMain.Cursor = Cursors.WaitCursor
                If Not frmMain.fExplorer.Visible Then
                    ' When the explorer is hidden, it is shown through its menu command so that
                    ' the command's check mark and the saved visibility setting stay in step with
                    ' the window.
                    Dim oCommand As MenuCommand = goPublic.FindMenuCommand(frmMain.CommandBarManager, "ExtraVenster_Explorer")
                    If Not oCommand Is Nothing Then
                        frmMain.ChildFormShowHide(oCommand, frmMain.fExplorer, False)
                        goPublic.Settings.FormExplorerVisible = oCommand.Checked
                    End If
                End If
                ' SelectSameLevel is switched off only while this node is selected
                ' programmatically, then switched back on.
                frmMain.fExplorer.treeProject.SelectSameLevel = False
                frmMain.fExplorer.treeProject.SelectedNode = ProjectNode
                frmMain.fExplorer.treeProject.EnsureDisplayed(ProjectNode)
                frmMain.fExplorer.treeProject.SelectSameLevel = True
                If Not frmMain.fExplorer.tabProject.Selected Then frmMain.fExplorer.tabProject.Selected() = True
                frmMain.Cursor = Cursors.Default

            Case "InsertPoint"
                ' sender.Tag must be a cPoint, or the CType fails.
                InsertPointHere(CType(sender.Tag, cPoint), False)

            Case "FindOnMap"
                FindOnMap()

            Case "StoreProperties" ' Eigenschappen bewaren
                SavePropertiesToMemory("Segment")

            Case "RestoreProperties" ' Eigenschappen terughalen
                LoadPropertiesFromMemory("Segment", False)

            Case "DefaultProperties" ' Standaard eigenschappen bewaren
                SaveDefaultProperties("Segment")

            Case "Content"
                goPublic.ManageContent(Me, Name, Content)

            Case "RouteCard"
                goPublic.CreateRouteCard(Me)

            Case "Summary"
                goPublic.ShowSummary(Me)

            Case "AddToProfile"
                ' The returned index is kept so that later point edits can redraw this segment's
                ' profile. A value of -1 means the segment is not in a profile.
                mo_ProfileIndex = goPublic.AddToProfile(Me)

            Case "RemoveFromProfile"
                goPublic.RemoveFromProfile(Me, True)

            Case "EditPointsDateTime"
                goPublic.EditPointsDateTime(Name, Points)

            Case "ShowInGoogleMaps"
                goPublic.SetMouseCursor(Cursors.WaitCursor)
                goPublic.SetInfoText(goPublic.GetLanguageValue(1411, "", "", "", "", "", "", ""), False)
                ShowInGoogleMaps()
                goPublic.SetInfoText("", True)
                goPublic.SetMouseCursor(Cursors.Default)

            Case "OpenUrl"
                ' mo_Note is opened as a URL.
                goPublic.OpenUrl(mo_Note)

            Case "OpenUrlOnPoint", "OpenUrlOnPosition"
                ' Both menu items insert a new point halfway between two neighbouring points. They
                ' differ only in which pair is used and where the point goes.
                frmMain.Cursor = Cursors.WaitCursor
                goPublic.SetInfoText(goPublic.GetLanguageValue(298, "", "", "", "", "", "", ""), False)
                    Dim Index1 As Integer = -1
                    Dim Index2 As Integer = -1
                    Dim Index3 As Integer = -1
                ' For example, with mo_PointOnPositionIndex = 5, OpenUrlOnPoint takes points 4 and
                ' 5 and inserts at 5, so the new point lands just before the clicked point.
                ' OpenUrlOnPosition takes points 5 and 6 and inserts at 6. Both indexes must
                ' exist: index 0 is not usable for the first item, and the last point is not
                ' usable for the second.
                If sender.Description = "OpenUrlOnPoint" Then
                    Index1 = mo_PointOnPositionIndex - 1
                    Index2 = mo_PointOnPositionIndex
                    Index3 = mo_PointOnPositionIndex
                Else ' Nieuw punt invoegen nav positie
                    Index1 = mo_PointOnPositionIndex
                    Index2 = mo_PointOnPositionIndex + 1
                    Index3 = mo_PointOnPositionIndex + 1
                End If

                    Dim pOld1 As cPoint = Points.Item(Index1)
                    Dim pOld2 As cPoint = Points.Item(Index2)
                    ' The bearing runs from pOld1 towards pOld2. Projecting from pOld1 along that
                    ' bearing for half the distance gives the midpoint on the path. For two points
                    ' 1000 apart, the new point lies 500 from pOld1.
                    Dim dDistance As Double = goPublic.CalculateDistanceWgs(pOld1.Longitude, pOld1.Latitude, pOld2.Longitude, pOld2.Latitude)
                    Dim dBearing As Double = goPublic.CalculateBearingWgs(pOld1.Longitude, pOld1.Latitude, pOld2.Longitude, pOld2.Latitude, True)
                    dDistance = dDistance / 2
                    Dim newLongitude As Double
                    Dim newLatitude As Double
                    goPublic.CalculateLonLatFromDistBearing(pOld1.Longitude, pOld1.Latitude, dBearing, dDistance, newLongitude, newLatitude)
                ' The altitude is looked up at the new position rather than averaged from the two
                ' neighbours.
                Dim newAltitude As Double = goPublic.GetAltitude(100, newLongitude, newLatitude, False, "")
                    Dim p As New cPoint(newLongitude, newLatitude, newAltitude, False)
                    ' The name joins both neighbour names, so points "A" and "B" give "A/B".
                    p.Name = pOld1.Name & "/" & pOld2.Name
                    Points.Insert(Index3, p)

                AfterEdit(False)
                If goPublic.SelectionProject.Count > 0 Then
                  ' Index3 is the new point's index, so the explorer content is refreshed with
                  ' that point as the target.
                  If goPublic.SelectionProject.Item(0) Is Me Then frmMain.fExplorer.PopulateContent(Index3, True)
                End If
                goPublic.RedrawScreen(False, True, True, False, True)
                ' The profile is only redrawn when AddToProfile has stored an index for this
                ' segment.
                If mo_ProfileIndex <> -1 Then goPublic.RedrawProfile(mo_ProfileIndex, True)
                goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(338, "", "", "", "", "", "", ""))
                goPublic.SetInfoText("", True)
                frmMain.Cursor = Cursors.Default

            Case "DeletePoint"
                frmMain.Cursor = Cursors.WaitCursor
                goPublic.SetInfoText(goPublic.GetLanguageValue(297, "", "", "", "", "", "", ""), False)
                ' The index is not checked here. It must refer to an existing point, and the
                ' points after it shift down by one.
                Me.Points.RemoveAt(mo_PointOnPositionIndex)
                AfterEdit(False)
                If goPublic.SelectionProject.Count > 0 Then
                  If goPublic.SelectionProject.Item(0) Is Me Then frmMain.fExplorer.PopulateContent(-1, True)
                End If
                goPublic.RedrawScreen(False, True, True, False, True)
                If mo_ProfileIndex <> -1 Then goPublic.RedrawProfile(mo_ProfileIndex, True)
                goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(339, "", "", "", "", "", "", ""))
                goPublic.SetInfoText("", True)
                frmMain.Cursor = Cursors.Default

            Case "ShowPointInExplorer" ' Punt zoeken in de Projectverkenner
                frmMain.Cursor = Cursors.WaitCursor
                If Not frmMain.fExplorer.Visible Then
                    Dim oCommand As MenuCommand = goPublic.FindMenuCommand(frmMain.CommandBarManager, "ExtraVenster_Explorer")
                    If Not oCommand Is Nothing Then
                        frmMain.ChildFormShowHide(oCommand, frmMain.fExplorer, False)
                        goPublic.Settings.FormExplorerVisible = oCommand.Checked
                    End If
                End If
                frmMain.fExplorer.treeProject.SelectSameLevel = False
                frmMain.fExplorer.treeProject.SelectedNode = ProjectNode
                frmMain.fExplorer.treeProject.EnsureDisplayed(ProjectNode)
                frmMain.fExplorer.treeProject.SelectSameLevel = True
                If Not frmMain.fExplorer.tabProject.Selected Then frmMain.fExplorer.tabProject.Selected() = True
                ' The index is checked against the grid's row count before scrolling and
                ' selecting. The grid rows are taken to be in the same order as Points. Both
                ' operands of And are safe to evaluate, so the lack of short-circuiting does no
                ' harm.
                If mo_PointOnPositionIndex > -1 And (mo_PointOnPositionIndex < frmMain.fExplorer.DataGridPoints.Rows.Count) Then
                    ' Layout is suspended while the selection is cleared and moved, then resumed
                    ' and the grid is refreshed once.
                    frmMain.fExplorer.DataGridPoints.SuspendLayout()
                  frmMain.fExplorer.DataGridPoints.ClearSelection()
                  frmMain.fExplorer.DataGridPoints.FirstDisplayedScrollingRowIndex = mo_PointOnPositionIndex
                  frmMain.fExplorer.DataGridPoints.Rows.Item(mo_PointOnPositionIndex).Selected = True
                    frmMain.fExplorer.DataGridPoints.ResumeLayout()
                    frmMain.fExplorer.DataGridPoints.Refresh()
                End If
                frmMain.Cursor = Cursors.Default

            Case "CopyCoordinateToClipboard"
                Dim p As cPoint = CType(Points.Item(mo_PointOnPositionIndex), cPoint)
                ' The point's display coordinates are copied, not its raw Longitude and Latitude.
                goPublic.CopyCoordinateToClipboard(p.DisplayX, p.DisplayY)

            Case "ChangeCoordinate"
                Dim p As cPoint = CType(Points.Item(mo_PointOnPositionIndex), cPoint)
                Dim ChangeCoord As New frmChangeCoordinate
                ' The dialog starts with the point's current coordinates. The point is changed
                ' only when the user confirms with OK.
                ChangeCoord.Longitude = p.Longitude
                ChangeCoord.Latitude = p.Latitude
                If ChangeCoord.ShowDialog(goPublic.GetMainForm()) = Windows.Forms.DialogResult.OK Then
                  frmMain.Cursor = Cursors.WaitCursor
                  goPublic.SetInfoText(goPublic.GetLanguageValue(386, "", "", "", "", "", "", ""), False)
                  ' The existing point object is updated in place, so its position in Points and
                  ' its index stay the same.
                  p.Update(ChangeCoord.Longitude, ChangeCoord.Latitude, False, False)
                  AfterEdit(False)
                  If goPublic.SelectionProject.Count > 0 Then
                    If goPublic.SelectionProject.Item(0) Is Me Then frmMain.fExplorer.PopulateContent(mo_PointOnPositionIndex, True)
                  End If
                  goPublic.RedrawScreen(False, True, True, False, True)
                  If mo_ProfileIndex <> -1 Then goPublic.RedrawProfile(mo_ProfileIndex, True)
                  goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(385, "", "", "", "", "", "", ""))
                  goPublic.SetInfoText("", True)
                  frmMain.Cursor = Cursors.Default
                End If
                ' The dialog is disposed whatever the result, because a form shown with ShowDialog
                ' is not disposed when it closes.
                ChangeCoord.Dispose()

            Case "EditPointContent"
                Dim p As cPoint = CType(Points.Item(mo_PointOnPositionIndex), cPoint)
                ' The point's own name and content are edited, not the segment's.
                goPublic.ManageContent(p, p.Name, p.Content)

            Case "ShowPointInGoogleMaps"
                Dim p As cPoint = CType(Points.Item(mo_PointOnPositionIndex), cPoint)
                goPublic.SetMouseCursor(Cursors.WaitCursor)
                goPublic.SetInfoText(goPublic.GetLanguageValue(1411, "", "", "", "", "", "", ""), False)
                p.ShowInGoogleMaps()
                goPublic.SetInfoText("", True)
                goPublic.SetMouseCursor(Cursors.Default)

            Case "OpenPointUrl"
                Dim p As cPoint = CType(Points.Item(mo_PointOnPositionIndex), cPoint)
                ' Opens the clicked point's Url, as opposed to the segment-level OpenUrl case,
                ' which uses mo_Note.
                goPublic.OpenUrl(p.Url)

        End Select

    End Sub

End Class
