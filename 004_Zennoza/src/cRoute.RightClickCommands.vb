' Handles every command picked from a route's right-click menu, dispatching on the enum value
' stored in the clicked item's Tag. Route-level commands act on the whole point list, and
' point-level commands use mo_PointOnPositionIndex, the route point the menu was opened on.
' Commands that change points share one sequence: wait cursor and info text, the edit, AfterEdit,
' a refresh of the explorer content when this route is the first selected project object, a screen
' redraw, a profile redraw when the route is in a profile, then a history record. The nested enum
' and constant class supply the values the handler compares against.
Imports System.Drawing.Drawing2D
Imports Microsoft.Web.WebView2.Core


Partial Public Class cRoute
    Inherits cMapObject

#Region "Events"

    ''' <summary>
    ''' Every branch relies on state set when the menu was built: mo_PointOnPositionIndex for the
    ''' point commands and mo_InsertPointCoordinate for inserting at the clicked position, so the
    ''' handler must run only after that menu setup.
    ''' </summary>
    Public Overrides Sub OnRightClickMenuClick(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Tag is read late-bound and compared against RightClickCommandEnum, so each menu item
        ' must carry one of those values; an unmatched Tag falls through with no action.
        Select Case sender.Tag

            Case RightClickCommandEnum.ActivateMapObject

                ' The current active object is deactivated first, so at most one map object is
                ' active when this route takes over.
                goPublic.MapObjectTools.DeactiveActiveMapObject(True, False)
                goPublic.ActiveMapObject = Me
                ' DrawingActive is copied from this route before Activate runs, so the global
                ' drawing state matches the route being activated.
                goPublic.DrawingActive = HasActiveDrawing
                Me.Activate()

            Case RightClickCommandEnum.ReversePoints

                frmMain.Cursor = Cursors.WaitCursor
                goPublic.SetInfoText(goPublic.GetLanguageValue(295, "", "", "", "", "", "", ""), False)

                ' The list is reversed in place; AfterEdit then runs so values derived from point
                ' order are rebuilt before anything is redrawn.
                Me.Points.Reverse()
                Me.AfterEdit(False)

                ' The explorer's content grid is refilled only when this route is the first
                ' selected project object; -1 passes no point to highlight.
                If goPublic.SelectionProject.Count > 0 Then
                    If goPublic.SelectionProject(0) Is Me Then frmMain.fExplorer.PopulateContent(-1, True)
                End If
                goPublic.RedrawScreen(False, True, True, False, True)
                ' A mo_ProfileIndex of -1 means the route is not in a profile, so there is nothing
                ' to redraw there.
                If mo_ProfileIndex <> -1 Then goPublic.RedrawProfile(mo_ProfileIndex, True)

                ' History is recorded after the change and the redraws, so the snapshot holds the
                ' reversed order.
                goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(341, "", "", "", "", "", "", ""))
                goPublic.SetInfoText("", True)
                frmMain.Cursor = Cursors.Default

            Case RightClickCommandEnum.SimplifyRoute

                Me.Simplify()

            Case RightClickCommandEnum.DeleteRoute

                Dim g As DialogResult = MessageBox.Show(goPublic.GetLanguageValue(754, Me.Name, "", "", "", "", "", ""), goPublic.Script.ProgramName + goPublic.GetLanguageValue(755, "", "", "", "", "", "", ""), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

                ' Any answer other than Yes leaves the route untouched and skips the wait cursor
                ' and history entry.
                If g <> DialogResult.Yes Then Exit Sub

                frmMain.Cursor = Cursors.WaitCursor
                goPublic.SetInfoText(goPublic.GetLanguageValue(296, "", "", "", "", "", "", ""), False)

                ' Group, layer and object positions are looked up from the route's project tree
                ' key, and no stored index is used, so removal hits this route's current slot in
                ' its layer.
                Dim lObjectInfo As frmExplorer.sObjectInfo = frmMain.fExplorer.GetProjectObjectInfo(ProjectNode.Key)

                Dim lGroup As cGroup = goPublic.Groups(lObjectInfo.GroupIndex)
                Dim lLayer As cLayer = lGroup.Layers(lObjectInfo.LayerIndex)

                ' The route leaves its layer here; the tree is rebuilt and the screen redrawn
                ' afterwards so neither still shows it.
                lLayer.MapObjects.RemoveAt(lObjectInfo.MapObjectIndex)

                frmMain.fExplorer.PopulateProject("", True)
                goPublic.RedrawScreen(False, True, True, False, True)

                ' Profile removal comes after the layer removal, so the route is gone from the
                ' project and from any profile.
                goPublic.RemoveFromProfile(Me, False)

                ' Both flags are cleared so the project counts as changed and no longer default.
                goPublic.ProjectSaved = False
                goPublic.ProjectDefault = False

                goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(342, "", "", "", "", "", "", ""))
                goPublic.SetInfoText("", True)
                frmMain.Cursor = Cursors.Default

            Case RightClickCommandEnum.SplitRoute

                ' The route is split at the point the menu was opened on.
                Me.Split(mo_PointOnPositionIndex)

            Case RightClickCommandEnum.GotoProjectNode

                frmMain.Cursor = Cursors.WaitCursor

                ' A hidden explorer is shown through its View menu command, and the setting takes
                ' that command's checked state so the saved visibility follows the menu.
                If frmMain.fExplorer.Visible = False Then
                    Dim lMenuCommand As Crownwood.DotNetMagic.Menus.MenuCommand = goPublic.FindMenuCommand(frmMain.mnuView.MenuCommands, cLicenceHandler.RibControlNames.frmExplorer)
                    If lMenuCommand IsNot Nothing Then
                        frmMain.ChildFormShowHide(lMenuCommand, frmMain.fExplorer, False)
                        goPublic.Settings.FormExplorerVisible = lMenuCommand.Checked
                    End If
                End If

                ' SelectSameLevel is switched off only while this route's node is selected from
                ' code, then set back on.
                frmMain.fExplorer.treeProject.SelectSameLevel = False
                frmMain.fExplorer.treeProject.SelectedNode = ProjectNode
                frmMain.fExplorer.treeProject.EnsureDisplayed(ProjectNode)
                frmMain.fExplorer.treeProject.SelectSameLevel = True

                ' The Project tab is brought forward so the selected node can be seen.
                If frmMain.fExplorer.tabProject.Selected = False Then frmMain.fExplorer.tabProject.Selected = True

                frmMain.Cursor = Cursors.Default

            Case RightClickCommandEnum.InsertPointHere

                ' Passes the map position stored when the menu was built.
                Me.InsertPointHere(mo_InsertPointCoordinate, False)

            Case RightClickCommandEnum.FindOnMap

                Me.FindOnMap()

            Case RightClickCommandEnum.SavePropertiesToMemory

                Me.SavePropertiesToMemory("Route")

            Case RightClickCommandEnum.LoadPropertiesFromMemory

                Me.LoadPropertiesFromMemory("Route", False)

            Case RightClickCommandEnum.SaveDefaultProperties

                Me.SaveDefaultProperties("Route")

            Case RightClickCommandEnum.ManageContent

                goPublic.ManageContent(Me, Me.Name, Me.Content)

            Case RightClickCommandEnum.CreateRouteCard

                goPublic.CreateRouteCard(Me)

            Case RightClickCommandEnum.ShowSummary

                goPublic.ShowSummary(Me)

            Case RightClickCommandEnum.AddToProfile

                ' The index returned by AddToProfile is kept; the edit branches test it against -1
                ' to decide whether to redraw the profile.
                mo_ProfileIndex = goPublic.AddToProfile(Me)

            Case RightClickCommandEnum.RemoveFromProfile

                goPublic.RemoveFromProfile(Me, True)

            Case RightClickCommandEnum.EditPointsDateTime

                goPublic.EditPointsDateTime(Me.Name, Me.Points)

            Case RightClickCommandEnum.ShowInGoogleMaps

                goPublic.SetMouseCursor(Cursors.WaitCursor)
                goPublic.SetInfoText(goPublic.GetLanguageValue(1411, "", "", "", "", "", "", ""), False)
                Me.ShowInGoogleMaps()
                goPublic.SetInfoText("", True)
                goPublic.SetMouseCursor(Cursors.Default)

            Case RightClickCommandEnum.OpenUrl

                goPublic.OpenUrl(mo_Note)

            Case RightClickCommandEnum.InsertPointLeft, RightClickCommandEnum.InsertPointRight

                frmMain.Cursor = Cursors.WaitCursor
                goPublic.SetInfoText(goPublic.GetLanguageValue(298, "", "", "", "", "", "", ""), False)

                ' The new point always goes between two neighbours. Example with
                ' mo_PointOnPositionIndex = 3: Left uses points 2 and 3 and inserts at 3; Right
                ' uses points 3 and 4 and inserts at 4. Either way the new point lands between the
                ' pair.
                Dim lIndexP1 As Integer = -1
                Dim lIndexP2 As Integer = -1
                Dim lIndexNew As Integer = -1

                If sender.Tag = RightClickCommandEnum.InsertPointLeft Then
                    lIndexP1 = mo_PointOnPositionIndex - 1
                    lIndexP2 = mo_PointOnPositionIndex
                    lIndexNew = mo_PointOnPositionIndex
                Else
                    lIndexP1 = mo_PointOnPositionIndex
                    lIndexP2 = mo_PointOnPositionIndex + 1
                    lIndexNew = mo_PointOnPositionIndex + 1
                End If

                Dim lPoint1 As cPoint = CType(Points(lIndexP1), cPoint)
                Dim lPoint2 As cPoint = CType(Points(lIndexP2), cPoint)

                ' Distance and bearing run from point 1 to point 2 on the WGS ellipsoid; halving
                ' the distance and projecting from point 1 on that bearing gives the midpoint.
                ' Example: points 10 km apart give a new point 5 km from point 1 toward point 2.
                Dim lDistance As Double = goPublic.CalculateDistanceWgs(lPoint1.Longitude, lPoint1.Latitude, lPoint2.Longitude, lPoint2.Latitude)
                Dim lBearing As Double = goPublic.CalculateBearingWgs(lPoint1.Longitude, lPoint1.Latitude, lPoint2.Longitude, lPoint2.Latitude, True)

                lDistance = lDistance / 2

                Dim lLon As Double
                Dim lLat As Double
                goPublic.CalculateLonLatFromDistBearing(lPoint1.Longitude, lPoint1.Latitude, lBearing, lDistance, lLon, lLat)
                ' Altitude comes from GetAltitude at the computed position and is not interpolated
                ' from the two neighbours.
                Dim lNewPoint As New cPoint(lLon, lLat, goPublic.GetAltitude(100, lLon, lLat, False, ""), False)

                ' The name joins both neighbours' names, e.g. "A" and "B" give "A - B".
                lNewPoint.Name = lPoint1.Name + " - " + lPoint2.Name

                ' Insert shifts the points at lIndexNew and after up by one, so the old point 3
                ' becomes 4 in the Left example.
                Me.Points.Insert(lIndexNew, lNewPoint)
                Me.AfterEdit(False)

                If goPublic.SelectionProject.Count > 0 Then
                    ' The new point's index is passed here, where the reverse and delete branches
                    ' pass -1.
                    If goPublic.SelectionProject(0) Is Me Then frmMain.fExplorer.PopulateContent(lIndexNew, True)
                End If
                goPublic.RedrawScreen(False, True, True, False, True)
                If mo_ProfileIndex <> -1 Then goPublic.RedrawProfile(mo_ProfileIndex, True)

                goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(338, "", "", "", "", "", "", ""))
                goPublic.SetInfoText("", True)
                frmMain.Cursor = Cursors.Default

            Case RightClickCommandEnum.DeletePointHere

                frmMain.Cursor = Cursors.WaitCursor
                goPublic.SetInfoText(goPublic.GetLanguageValue(297, "", "", "", "", "", "", ""), False)

                'remove route point
                Me.Points.RemoveAt(mo_PointOnPositionIndex)
                Me.AfterEdit(False)

                If goPublic.SelectionProject.Count > 0 Then
                    If goPublic.SelectionProject(0) Is Me Then frmMain.fExplorer.PopulateContent(-1, True)
                End If
                goPublic.RedrawScreen(False, True, True, False, True)
                If mo_ProfileIndex <> -1 Then goPublic.RedrawProfile(mo_ProfileIndex, True)

                goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(339, "", "", "", "", "", "", ""))
                goPublic.SetInfoText("", True)
                frmMain.Cursor = Cursors.Default

            Case RightClickCommandEnum.GotoProjectNodePoint

                frmMain.Cursor = Cursors.WaitCursor

                If frmMain.fExplorer.Visible = False Then
                    Dim lMenuCommand As Crownwood.DotNetMagic.Menus.MenuCommand = goPublic.FindMenuCommand(frmMain.mnuView.MenuCommands, cLicenceHandler.RibControlNames.frmExplorer)
                    If lMenuCommand IsNot Nothing Then
                        frmMain.ChildFormShowHide(lMenuCommand, frmMain.fExplorer, False)
                        goPublic.Settings.FormExplorerVisible = lMenuCommand.Checked
                    End If
                End If

                frmMain.fExplorer.treeProject.SelectSameLevel = False
                frmMain.fExplorer.treeProject.SelectedNode = ProjectNode
                frmMain.fExplorer.treeProject.EnsureDisplayed(ProjectNode)
                frmMain.fExplorer.treeProject.SelectSameLevel = True

                If frmMain.fExplorer.tabProject.Selected = False Then frmMain.fExplorer.tabProject.Selected = True

                ' The grid row is used only when the index lies inside the grid's row count;
                ' otherwise the node is still selected but no row is.
                If mo_PointOnPositionIndex > -1 And mo_PointOnPositionIndex < frmMain.fExplorer.DataGridPoints.Rows.Count Then
                    ' Layout is suspended while the selection is cleared, the grid scrolled and
                    ' the row selected, then resumed and refreshed once.
                    frmMain.fExplorer.DataGridPoints.SuspendLayout()
                    frmMain.fExplorer.DataGridPoints.ClearSelection()
                    frmMain.fExplorer.DataGridPoints.FirstDisplayedScrollingRowIndex = mo_PointOnPositionIndex
                    frmMain.fExplorer.DataGridPoints.Rows(mo_PointOnPositionIndex).Selected = True
                    frmMain.fExplorer.DataGridPoints.ResumeLayout()
                    frmMain.fExplorer.DataGridPoints.Refresh()
                End If

                frmMain.Cursor = Cursors.Default

            Case RightClickCommandEnum.CopyPointCoordinateToClipboard

                ' The point's display coordinates are copied, not its stored longitude and
                ' latitude.
                Dim lCurrentPoint As cPoint = Points(mo_PointOnPositionIndex)
                goPublic.CopyCoordinateToClipboard(lCurrentPoint.DisplayX, lCurrentPoint.DisplayY)

            Case RightClickCommandEnum.EditPointHere

                ' The dialog is filled with the point's current longitude and latitude; the point
                ' changes and history is recorded only when the dialog returns OK.
                Dim lCurrentPoint As cPoint = Points(mo_PointOnPositionIndex)
                Dim lForm As New frmChangeCoordinate
                lForm.Longitude = lCurrentPoint.Longitude
                lForm.Latitude = lCurrentPoint.Latitude
                If lForm.ShowDialog(goPublic.GetMainForm) = Windows.Forms.DialogResult.OK Then
                    frmMain.Cursor = Cursors.WaitCursor
                    goPublic.SetInfoText(goPublic.GetLanguageValue(386, "", "", "", "", "", "", ""), False)
                    ' The point object is updated in place, so the route's list keeps the same
                    ' instance at the same index.
                    lCurrentPoint.Update(lForm.Longitude, lForm.Latitude, False, False)
                    Me.AfterEdit(False)
                    If goPublic.SelectionProject.Count > 0 Then
                        If goPublic.SelectionProject(0) Is Me Then frmMain.fExplorer.PopulateContent(mo_PointOnPositionIndex, True)
                    End If
                    goPublic.RedrawScreen(False, True, True, False, True)
                    If mo_ProfileIndex <> -1 Then goPublic.RedrawProfile(mo_ProfileIndex, True)
                    goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(385, "", "", "", "", "", "", ""))
                    goPublic.SetInfoText("", True)
                    frmMain.Cursor = Cursors.Default
                End If
                ' The dialog is disposed whether it was confirmed or cancelled.
                lForm.Dispose()

            Case RightClickCommandEnum.ManagePointContent

                Dim lCurrentPoint As cPoint = Points(mo_PointOnPositionIndex)

                ' Content is managed for the single point, using the point's own name and content
                ' in place of the route's.
                goPublic.ManageContent(lCurrentPoint, lCurrentPoint.Name, lCurrentPoint.Content)

            Case RightClickCommandEnum.ShowPointInGoogleMaps

                Dim lCurrentPoint As cPoint = Points(mo_PointOnPositionIndex)

                goPublic.SetMouseCursor(Cursors.WaitCursor)
                goPublic.SetInfoText(goPublic.GetLanguageValue(1411, "", "", "", "", "", "", ""), False)
                ' The point's own method is called rather than the route's, so only this point is
                ' shown.
                lCurrentPoint.ShowInGoogleMaps()
                goPublic.SetInfoText("", True)
                goPublic.SetMouseCursor(Cursors.Default)

            Case RightClickCommandEnum.OpenUrlPoint

                Dim lCurrentPoint As cPoint = Points(mo_PointOnPositionIndex)

                ' The point's Url is opened, where the route-level OpenUrl command uses the
                ' route's note.
                goPublic.OpenUrl(lCurrentPoint.Url)

        End Select

    End Sub

#End Region


    ''' <summary>The map position where the route's menu was opened off its points (its insert-point command).</summary>
    Private mo_InsertPointCoordinate As cPoint

    ''' <summary>The commands of the route's right-click menu, carried in each command's Tag.</summary>
    Public Enum RightClickCommandEnum
        ''' <summary>
        ''' Values are compared with each menu item's Tag, so a menu item must carry the member that
        ''' matches its command.
        ''' </summary>
        ActivateMapObject
        ReversePoints
        SimplifyRoute
        DeleteRoute
        SplitRoute
        FindOnMap
        GotoProjectNode
        GotoProjectNodePoint
        ShowSummary
        CreateRouteCard
        AddToProfile
        RemoveFromProfile
        SavePropertiesToMemory
        LoadPropertiesFromMemory
        SaveDefaultProperties
        ManageContent
        ManagePointContent
        EditPointsDateTime
        ShowInGoogleMaps
        ShowPointInGoogleMaps
        OpenUrl
        OpenUrlPoint
        InsertPointLeft
        InsertPointRight
        InsertPointHere
        EditPointHere
        DeletePointHere
        CopyPointCoordinateToClipboard
    End Enum

    ''' <summary>Names of frmMain's commands that show a window.</summary>
    Private NotInheritable Class cLicenceHandler
        ''' <summary>
        ''' The constant is passed to FindMenuCommand as the name of the explorer's View menu
        ''' command.
        ''' </summary>
        Public NotInheritable Class RibControlNames
            ' The Description of frmMain's View menu command that shows the explorer.
            Public Const frmExplorer As String = "Explorer"
        End Class
    End Class
End Class
