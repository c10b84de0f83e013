Imports System.Drawing.Drawing2D
Imports Microsoft.Web.WebView2.Core


Partial Public Class cRoute
    Inherits cMapObject

#Region "Events"

    Public Overrides Sub OnRightClickMenuClick(ByVal sender As Object, ByVal e As System.EventArgs)

        ' sender is read late-bound, and its Tag must hold a RightClickCommandEnum value. A tag
        ' matching no case does nothing.
        Select Case sender.Tag

            Case RightClickCommandEnum.ActivateMapObject

                ' The current active object is deactivated before this route takes its place.
                g_Map.MapObjectTools.DeactiveActiveMapObject(True, False)
                g_Map.ActiveMapObject = Me
                g_Map.DrawingActive = HasActiveDrawing
                Me.Activate()

            Case RightClickCommandEnum.ReversePoints

                frmMain.Cursor = Cursors.WaitCursor
                g_Map.SetInfoText(g_Map.GetLanguageValue(295, "", "", "", "", "", "", ""), False)

                Me.Points.Reverse()
                Me.AfterEdit(False)

                ' The Count check guards the access to item 0. The content view is refreshed only
                ' when this route is the first selected project item.
                If g_Map.SelectionProject.Count > 0 Then
                    If g_Map.SelectionProject(0) Is Me Then frmMain.fExplorer.PopulateContent(-1, True)
                End If
                g_Map.RedrawScreen(False, True, True, False, True)
                ' mo_ProfileIndex is -1 when the route is not in the profile. It is set from the
                ' return value of AddToProfile.
                If mo_ProfileIndex <> -1 Then g_Map.RedrawProfile(mo_ProfileIndex, True)

                ' History is recorded only after the edit, refresh and redraw are complete.
                g_Map.Edit.RecordHistory(g_Map.GetLanguageValue(341, "", "", "", "", "", "", ""))
                g_Map.SetInfoText("", True)
                frmMain.Cursor = Cursors.Default

            Case RightClickCommandEnum.SimplifyRoute

                Me.Simplify()

            Case RightClickCommandEnum.DeleteRoute

                Dim g As DialogResult = MessageBox.Show(g_Map.GetLanguageValue(754, Me.Name, "", "", "", "", "", ""), g_Map.Script.ProgramName + g_Map.GetLanguageValue(755, "", "", "", "", "", "", ""), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

                ' Nothing has changed before this point, so any answer other than Yes leaves the
                ' route untouched.
                If g <> DialogResult.Yes Then Exit Sub

                frmMain.Cursor = Cursors.WaitCursor
                g_Map.SetInfoText(g_Map.GetLanguageValue(296, "", "", "", "", "", "", ""), False)

                ' The route is located through its project node key, and the returned group, layer
                ' and object indexes are used directly. They must still match the current
                ' collections when RemoveAt runs.
                Dim lObjectInfo As frmExplorer.sObjectInfo = frmMain.fExplorer.GetProjectObjectInfo(ProjectNode.Key)

                Dim lGroup As cGroup = g_Map.Groups(lObjectInfo.GroupIndex)
                Dim lLayer As cLayer = lGroup.Layers(lObjectInfo.LayerIndex)

                lLayer.MapObjects.RemoveAt(lObjectInfo.MapObjectIndex)

                ' The route is removed from its layer before the project tree is rebuilt, so the
                ' tree no longer lists it.
                frmMain.fExplorer.PopulateProject("", True)
                g_Map.RedrawScreen(False, True, True, False, True)

                ' The route is taken out of the profile after it has left its layer and the
                ' screen.
                g_Map.RemoveFromProfile(Me, False)

                ' A deletion marks the project as unsaved and no longer default.
                g_Map.ProjectSaved = False
                g_Map.ProjectDefault = False

                g_Map.Edit.RecordHistory(g_Map.GetLanguageValue(342, "", "", "", "", "", "", ""))
                g_Map.SetInfoText("", True)
                frmMain.Cursor = Cursors.Default

            Case RightClickCommandEnum.SplitRoute

                ' Splits at the point index recorded for the right-click position.
                Me.Split(mo_PointOnPositionIndex)

            Case RightClickCommandEnum.GotoProjectNode

                frmMain.Cursor = Cursors.WaitCursor

                If frmMain.fExplorer.Visible = False Then
                    Dim lMenuCommand As Crownwood.DotNetMagic.Menus.MenuCommand = g_Map.FindMenuCommand(frmMain.mnuView.MenuCommands, cLicenceHandler.RibControlNames.frmExplorer)
                    If lMenuCommand IsNot Nothing Then
                        frmMain.ChildFormShowHide(lMenuCommand, frmMain.fExplorer, False)
                        g_Map.Settings.FormExplorerVisible = lMenuCommand.Checked
                    End If
                End If

                ' SelectSameLevel is switched off only while the node is selected in code, then
                ' restored for normal user selection.
                frmMain.fExplorer.treeProject.SelectSameLevel = False
                frmMain.fExplorer.treeProject.SelectedNode = ProjectNode
                frmMain.fExplorer.treeProject.EnsureDisplayed(ProjectNode)
                frmMain.fExplorer.treeProject.SelectSameLevel = True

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

                g_Map.ManageContent(Me, Me.Name, Me.Content)

            Case RightClickCommandEnum.CreateRouteCard

                g_Map.CreateRouteCard(Me)

            Case RightClickCommandEnum.ShowSummary

                g_Map.ShowSummary(Me)

            Case RightClickCommandEnum.AddToProfile

                mo_ProfileIndex = g_Map.AddToProfile(Me)

            Case RightClickCommandEnum.RemoveFromProfile

                g_Map.RemoveFromProfile(Me, True)

            Case RightClickCommandEnum.EditPointsDateTime

                g_Map.EditPointsDateTime(Me.Name, Me.Points)

            Case RightClickCommandEnum.ShowInGoogleMaps

                g_Map.SetMouseCursor(Cursors.WaitCursor)
                g_Map.SetInfoText(g_Map.GetLanguageValue(1411, "", "", "", "", "", "", ""), False)
                Me.ShowInGoogleMaps()
                g_Map.SetInfoText("", True)
                g_Map.SetMouseCursor(Cursors.Default)

            Case RightClickCommandEnum.OpenUrl

                ' The route's note is passed as the URL to open.
                g_Map.OpenUrl(mo_Note)

            Case RightClickCommandEnum.InsertPointLeft, RightClickCommandEnum.InsertPointRight

                frmMain.Cursor = Cursors.WaitCursor
                g_Map.SetInfoText(g_Map.GetLanguageValue(298, "", "", "", "", "", "", ""), False)

                Dim lIndexP1 As Integer = -1
                Dim lIndexP2 As Integer = -1
                Dim lIndexNew As Integer = -1

                ' For example, with mo_PointOnPositionIndex = 3, Left takes neighbours 2 and 3 and
                ' inserts at 3, so the old point 3 becomes 4. Right takes neighbours 3 and 4 and
                ' inserts at 4. Left needs an index of at least 1, and Right needs index + 1 below
                ' Points.Count.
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

                Dim lDistance As Double = g_Map.CalculateDistanceWgs(lPoint1.Longitude, lPoint1.Latitude, lPoint2.Longitude, lPoint2.Latitude)
                Dim lBearing As Double = g_Map.CalculateBearingWgs(lPoint1.Longitude, lPoint1.Latitude, lPoint2.Longitude, lPoint2.Latitude, True)

                ' The new point lies halfway along the bearing from lPoint1. For example, points
                ' 10 km apart give a point 5 km from lPoint1 in the direction of lPoint2.
                lDistance = lDistance / 2

                Dim lLon As Double
                Dim lLat As Double
                g_Map.CalculateLonLatFromDistBearing(lPoint1.Longitude, lPoint1.Latitude, lBearing, lDistance, lLon, lLat)
                Dim lNewPoint As New cPoint(lLon, lLat, g_Map.GetAltitude(100, lLon, lLat, False, ""), False)

                ' Names the point after both neighbours, e.g. "A - B".
                lNewPoint.Name = lPoint1.Name + " - " + lPoint2.Name

                Me.Points.Insert(lIndexNew, lNewPoint)
                Me.AfterEdit(False)

                If g_Map.SelectionProject.Count > 0 Then
                    ' Passes the inserted index rather than -1, so the content view is rebuilt
                    ' around the new point.
                    If g_Map.SelectionProject(0) Is Me Then frmMain.fExplorer.PopulateContent(lIndexNew, True)
                End If
                g_Map.RedrawScreen(False, True, True, False, True)
                If mo_ProfileIndex <> -1 Then g_Map.RedrawProfile(mo_ProfileIndex, True)

                g_Map.Edit.RecordHistory(g_Map.GetLanguageValue(338, "", "", "", "", "", "", ""))
                g_Map.SetInfoText("", True)
                frmMain.Cursor = Cursors.Default

            Case RightClickCommandEnum.DeletePointHere

                frmMain.Cursor = Cursors.WaitCursor
                g_Map.SetInfoText(g_Map.GetLanguageValue(297, "", "", "", "", "", "", ""), False)

                'remove route point
                Me.Points.RemoveAt(mo_PointOnPositionIndex)
                Me.AfterEdit(False)

                If g_Map.SelectionProject.Count > 0 Then
                    If g_Map.SelectionProject(0) Is Me Then frmMain.fExplorer.PopulateContent(-1, True)
                End If
                g_Map.RedrawScreen(False, True, True, False, True)
                If mo_ProfileIndex <> -1 Then g_Map.RedrawProfile(mo_ProfileIndex, True)

                g_Map.Edit.RecordHistory(g_Map.GetLanguageValue(339, "", "", "", "", "", "", ""))
                g_Map.SetInfoText("", True)
                frmMain.Cursor = Cursors.Default

            Case RightClickCommandEnum.GotoProjectNodePoint

                frmMain.Cursor = Cursors.WaitCursor

                If frmMain.fExplorer.Visible = False Then
                    Dim lMenuCommand As Crownwood.DotNetMagic.Menus.MenuCommand = g_Map.FindMenuCommand(frmMain.mnuView.MenuCommands, cLicenceHandler.RibControlNames.frmExplorer)
                    If lMenuCommand IsNot Nothing Then
                        frmMain.ChildFormShowHide(lMenuCommand, frmMain.fExplorer, False)
                        g_Map.Settings.FormExplorerVisible = lMenuCommand.Checked
                    End If
                End If

                frmMain.fExplorer.treeProject.SelectSameLevel = False
                frmMain.fExplorer.treeProject.SelectedNode = ProjectNode
                frmMain.fExplorer.treeProject.EnsureDisplayed(ProjectNode)
                frmMain.fExplorer.treeProject.SelectSameLevel = True

                If frmMain.fExplorer.tabProject.Selected = False Then frmMain.fExplorer.tabProject.Selected = True

                ' Bounded by the grid's row count, not by Points.Count, because the row is indexed
                ' directly below.
                If mo_PointOnPositionIndex > -1 And mo_PointOnPositionIndex < frmMain.fExplorer.DataGridPoints.Rows.Count Then
                    frmMain.fExplorer.DataGridPoints.SuspendLayout()
                    frmMain.fExplorer.DataGridPoints.ClearSelection()
                    ' Scrolls the row into view before selecting it. Layout is suspended so the
                    ' grid redraws once.
                    frmMain.fExplorer.DataGridPoints.FirstDisplayedScrollingRowIndex = mo_PointOnPositionIndex
                    frmMain.fExplorer.DataGridPoints.Rows(mo_PointOnPositionIndex).Selected = True
                    frmMain.fExplorer.DataGridPoints.ResumeLayout()
                    frmMain.fExplorer.DataGridPoints.Refresh()
                End If

                frmMain.Cursor = Cursors.Default

            Case RightClickCommandEnum.CopyPointCoordinateToClipboard

                ' The point commands from here on require mo_PointOnPositionIndex to be a valid
                ' index into Points.
                Dim lCurrentPoint As cPoint = Points(mo_PointOnPositionIndex)
                g_Map.CopyCoordinateToClipboard(lCurrentPoint.DisplayX, lCurrentPoint.DisplayY)

            Case RightClickCommandEnum.EditPointHere

                Dim lCurrentPoint As cPoint = Points(mo_PointOnPositionIndex)
                Dim lForm As New frmChangeCoordinate
                lForm.Longitude = lCurrentPoint.Longitude
                lForm.Latitude = lCurrentPoint.Latitude
                ' Only OK writes the new coordinates. The form is disposed on both outcomes.
                If lForm.ShowDialog(g_Map.GetMainForm) = Windows.Forms.DialogResult.OK Then
                    frmMain.Cursor = Cursors.WaitCursor
                    g_Map.SetInfoText(g_Map.GetLanguageValue(386, "", "", "", "", "", "", ""), False)
                    lCurrentPoint.Update(lForm.Longitude, lForm.Latitude, False, False)
                    Me.AfterEdit(False)
                    If g_Map.SelectionProject.Count > 0 Then
                        If g_Map.SelectionProject(0) Is Me Then frmMain.fExplorer.PopulateContent(mo_PointOnPositionIndex, True)
                    End If
                    g_Map.RedrawScreen(False, True, True, False, True)
                    If mo_ProfileIndex <> -1 Then g_Map.RedrawProfile(mo_ProfileIndex, True)
                    g_Map.Edit.RecordHistory(g_Map.GetLanguageValue(385, "", "", "", "", "", "", ""))
                    g_Map.SetInfoText("", True)
                    frmMain.Cursor = Cursors.Default
                End If
                lForm.Dispose()

            Case RightClickCommandEnum.ManagePointContent

                Dim lCurrentPoint As cPoint = Points(mo_PointOnPositionIndex)

                g_Map.ManageContent(lCurrentPoint, lCurrentPoint.Name, lCurrentPoint.Content)

            Case RightClickCommandEnum.ShowPointInGoogleMaps

                Dim lCurrentPoint As cPoint = Points(mo_PointOnPositionIndex)

                g_Map.SetMouseCursor(Cursors.WaitCursor)
                g_Map.SetInfoText(g_Map.GetLanguageValue(1411, "", "", "", "", "", "", ""), False)
                lCurrentPoint.ShowInGoogleMaps()
                g_Map.SetInfoText("", True)
                g_Map.SetMouseCursor(Cursors.Default)

            Case RightClickCommandEnum.OpenUrlPoint

                Dim lCurrentPoint As cPoint = Points(mo_PointOnPositionIndex)

                g_Map.OpenUrl(lCurrentPoint.Url)

        End Select

    End Sub

#End Region


    ''' <summary>The map position where the route's menu was opened off its points (its insert-point command).</summary>
    Private mo_InsertPointCoordinate As cPoint

    ''' <summary>The commands of the route's right-click menu, carried in each command's Tag.</summary>
    Public Enum RightClickCommandEnum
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
        Public NotInheritable Class RibControlNames
            ' The Description of frmMain's View menu command that shows the explorer.
            Public Const frmExplorer As String = "Explorer"
        End Class
    End Class
End Class
