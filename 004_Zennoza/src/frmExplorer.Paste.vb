' Pastes the objects held in the project clipboard into the open project tree. The clipboard must
' hold three entries: a kind marker that must equal IsProject, a path marker naming the target
' level, and an ArrayList of source objects. The list is cloned by type, then inserted just after
' the selected group, layer, map object, segment or point row. The project or points view is then
' rebuilt. Every exit passes through ResetInfo, which clears the status text and restores the wait
' cursor set at the start.
Imports System.Web.Services
Imports DotNetMagic
Imports FlexCell
Imports GpsShapeNET
Imports GpsToolsNET
Imports Zennoza.GlobalsMod
Imports Zennoza.QuoNativeWrapper
Imports Zennoza.QuoNativeWrapper.ViewMat4
Imports SerialNET
Imports System.Drawing.Imaging
Imports System.Web.UI
Imports System.Windows.Forms.ComponentModel.Com2Interop
Imports GeoMag70
Imports Engine3D
Imports PixTwixLib
Imports QResources.ResourcesCommon
Imports Zennoza.QuoNativeWrapper.TriangleFace

Partial Public Class frmExplorer
	Inherits System.Windows.Forms.Form

	Private Sub PasteMapObjectIntoProject()
		Cursor = Cursors.WaitCursor
		goPublic.SetInfoText(goPublic.GetLanguageValue(307, "", "", "", "", "", "", ""), False)
		' Fewer than three entries means the marker, path or object list is absent, so it gets the
		' same warning as a wrong kind marker.
		If goPublic.Edit.ProjectClipboard.Count < 3 Then
			MessageBox.Show(goPublic.GetLanguageValue(284, "", "", "", "", "", "", ""), goPublic.Script.ApplicationName + goPublic.GetLanguageValue(285, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Warning)
			GoTo ResetInfo
		End If
		Dim xObjectType As String = CStr(goPublic.Edit.ProjectClipboard(0))
		If xObjectType <> goPublic.Script.IsProject Then
			MessageBox.Show(goPublic.GetLanguageValue(284, "", "", "", "", "", "", ""), goPublic.Script.ApplicationName + goPublic.GetLanguageValue(285, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Warning)
			GoTo ResetInfo
		End If
		Dim xDestinationProjectPath As String = CStr(goPublic.Edit.ProjectClipboard(1))
		Dim xSourceObjects As ArrayList = CType(goPublic.Edit.ProjectClipboard(2), ArrayList)
		' A null or empty object list ends the paste silently, with no message.
		If xSourceObjects Is Nothing Then GoTo ResetInfo
		If xSourceObjects.Count < 1 Then GoTo ResetInfo
		' Only the first element's runtime type picks the clone routine, so a mixed list is cloned
		' as a whole by that one routine; the inserted list is the clone result, not the clipboard
		' list.
		Select Case xSourceObjects(0).GetType.Name
			Case "cGroup"
				xSourceObjects = goPublic.CloneGroups(xSourceObjects)
			Case "cLayer"
				xSourceObjects = goPublic.CloneLayers(xSourceObjects)
			Case "cPoint"
				xSourceObjects = goPublic.ClonePoints(xSourceObjects)
			Case Else
				xSourceObjects = goPublic.CloneMapObjects(xSourceObjects)
		End Select
		Dim xDestinationInfo As New sObjectInfo
		' The path marker from clipboard index 1 picks the level; any value other than the group,
		' layer or map object marker falls to Case Else, which handles map objects and segments.
		Select Case xDestinationProjectPath
			Case goPublic.Script.IsProjectGroup
				If goPublic.SelectionProject.Count > 0 Then
					xDestinationInfo = GetProjectObjectInfo(CStr(goPublic.SelectionProject(0).ProjectNode.Key))
				Else
					' With no selection the index is set to the last group so the increment below
					' appends; with 4 groups it becomes 3, then 4.
					xDestinationInfo.GroupIndex = goPublic.Groups.Count - 1
				End If
				' Insertion goes after the selected group, never before it.
				xDestinationInfo.GroupIndex += 1
				goPublic.Groups.InsertRange(xDestinationInfo.GroupIndex, xSourceObjects)
				' Key of the first pasted group, passed to PopulateProject to rebuild the tree at
				' that node.
				Dim xNewProjectPath As String = goPublic.Script.IsProjectGroup + xDestinationInfo.GroupIndex.ToString + ")"
				PopulateProject(xNewProjectPath, False)
				RefreshProjectView(Nothing, Nothing)
			Case goPublic.Script.IsProjectLayer
				If goPublic.SelectionProject.Count > 0 Then
					xDestinationInfo = GetProjectObjectInfo(CStr(goPublic.SelectionProject(0).ProjectNode.Key))
				Else
					MessageBox.Show(goPublic.GetLanguageValue(286, "", "", "", "", "", "", ""), goPublic.Script.ApplicationName + goPublic.GetLanguageValue(285, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Warning)
					GoTo ResetInfo
				End If
				' Layers need a selection; they go into the selected node's group, right after its
				' LayerIndex.
				Dim xGroup As cGroup = CType(goPublic.Groups(xDestinationInfo.GroupIndex), cGroup)
				xDestinationInfo.LayerIndex += 1
				xGroup.Layers.InsertRange(xDestinationInfo.LayerIndex, xSourceObjects)
				Dim xNewProjectPath As String = goPublic.Script.IsProjectGroup + xDestinationInfo.GroupIndex.ToString + goPublic.Script.IsProjectLayer + xDestinationInfo.LayerIndex.ToString + ")"
				PopulateProject(xNewProjectPath, False)
				RefreshProjectView(Nothing, Nothing)
			Case goPublic.Script.IsProjectMapObject
				If goPublic.SelectionProject.Count > 0 Then
					xDestinationInfo = GetProjectObjectInfo(CStr(goPublic.SelectionProject(0).ProjectNode.Key))
					If xDestinationInfo.MapObjectIndex < 0 Then
						MessageBox.Show(goPublic.GetLanguageValue(288, "", "", "", "", "", "", ""), goPublic.Script.ApplicationName + goPublic.GetLanguageValue(285, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Warning)
						GoTo ResetInfo
					End If
				Else
					MessageBox.Show(goPublic.GetLanguageValue(288, "", "", "", "", "", "", ""), goPublic.Script.ApplicationName + goPublic.GetLanguageValue(285, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Warning)
					GoTo ResetInfo
				End If
				Dim xGroup As cGroup = CType(goPublic.Groups(xDestinationInfo.GroupIndex), cGroup)
				Dim xLayer As cLayer = CType(xGroup.Layers(xDestinationInfo.LayerIndex), cLayer)
				Dim xMapObject As cMapObject = CType(xLayer.MapObjects(xDestinationInfo.MapObjectIndex), cMapObject)
				' A map object that owns segments takes points only into a chosen segment;
				' SegmentIndex -1 means the object itself is selected.
				If xMapObject.HasSegments And xDestinationInfo.SegmentIndex = -1 Then
					MessageBox.Show(goPublic.GetLanguageValue(560, "", "", "", "", "", "", ""), goPublic.Script.ApplicationName + goPublic.GetLanguageValue(285, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Warning)
					GoTo ResetInfo
				End If
				If xDestinationInfo.SegmentIndex <> -1 Then
					xMapObject = CType(xMapObject.Segments(xDestinationInfo.SegmentIndex), cMapObject)
				End If
				Dim xIndex As Integer = -1
				' The grid row index is used directly as the position in Points; with row 2
				' selected the points start at index 3, and with no row selected they are
				' appended.
				If DataGridPoints.SelectedRows.Count > 0 Then
					xIndex = DataGridPoints.SelectedRows(0).Index
				Else
					xIndex = xMapObject.Points.Count - 1
				End If
				xIndex += 1
				xMapObject.Points.InsertRange(xIndex, xSourceObjects)
				' AfterEdit runs before the redraw, and a profile is redrawn only when the object
				' has one, ProfileIndex being -1 otherwise.
				xMapObject.AfterEdit(False)
				If xMapObject.ProfileIndex <> -1 Then goPublic.RedrawProfile(xMapObject.ProfileIndex, True)
				' The content view is rebuilt from the first inserted point index.
				PopulateContent(xIndex, False)
				RefreshPointsView(Nothing, Nothing)
			Case Else
				If goPublic.SelectionProject.Count > 0 Then
					xDestinationInfo = GetProjectObjectInfo(CStr(goPublic.SelectionProject(0).ProjectNode.Key))
					' Map objects need a selection at layer level or deeper.
					If xDestinationInfo.LayerIndex < 0 Then
						MessageBox.Show(goPublic.GetLanguageValue(287, "", "", "", "", "", "", ""), goPublic.Script.ApplicationName + goPublic.GetLanguageValue(285, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Warning)
						GoTo ResetInfo
					End If
				Else
					MessageBox.Show(goPublic.GetLanguageValue(287, "", "", "", "", "", "", ""), goPublic.Script.ApplicationName + goPublic.GetLanguageValue(285, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Warning)
					GoTo ResetInfo
				End If
				Dim xGroup As cGroup = CType(goPublic.Groups(xDestinationInfo.GroupIndex), cGroup)
				Dim xLayer As cLayer = CType(xGroup.Layers(xDestinationInfo.LayerIndex), cLayer)
				Dim xFirstMapObject As cMapObject = CType(xSourceObjects(0), cMapObject)
				' Only the first object's IsSegment flag decides whether the whole list is pasted
				' as segments.
				If xFirstMapObject.IsSegment Then
					' Segments need a selected map object that itself has segments, else warning
					' 558.
					If xDestinationInfo.MapObjectIndex = -1 Then
						MessageBox.Show(goPublic.GetLanguageValue(558, "", "", "", "", "", "", ""), goPublic.Script.ApplicationName + goPublic.GetLanguageValue(285, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Warning)
						GoTo ResetInfo
					End If
					Dim xParentMapObject As cMapObject = CType(xLayer.MapObjects(xDestinationInfo.MapObjectIndex), cMapObject)
					If Not xParentMapObject.HasSegments Then
						MessageBox.Show(goPublic.GetLanguageValue(558, "", "", "", "", "", "", ""), goPublic.Script.ApplicationName + goPublic.GetLanguageValue(285, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Warning)
						GoTo ResetInfo
					End If
					' With the map object itself selected, SegmentIndex -1 becomes 0 and the
					' segments go first; otherwise they follow the selected segment.
					xDestinationInfo.SegmentIndex += 1
					xParentMapObject.Segments.InsertRange(xDestinationInfo.SegmentIndex, xSourceObjects)
					' Unlike the group and layer keys, this key starts with the pasted object's
					' type name.
					Dim xNewProjectPath As String = xSourceObjects(0).GetType.Name + goPublic.Script.IsProjectGroup + xDestinationInfo.GroupIndex.ToString + goPublic.Script.IsProjectLayer + xDestinationInfo.LayerIndex.ToString + goPublic.Script.IsProjectMapObject + xDestinationInfo.MapObjectIndex.ToString + goPublic.Script.IsProjectSegment + xDestinationInfo.SegmentIndex.ToString
					PopulateProject(xNewProjectPath, False)
					RefreshProjectView(Nothing, Nothing)
				Else
					' With only a layer selected, MapObjectIndex -1 becomes 0, so the objects go
					' at the top of the layer.
					xDestinationInfo.MapObjectIndex += 1
					xLayer.MapObjects.InsertRange(xDestinationInfo.MapObjectIndex, xSourceObjects)
					Dim xNewProjectPath As String = xSourceObjects(0).GetType.Name + goPublic.Script.IsProjectGroup + xDestinationInfo.GroupIndex.ToString + goPublic.Script.IsProjectLayer + xDestinationInfo.LayerIndex.ToString + goPublic.Script.IsProjectMapObject + xDestinationInfo.MapObjectIndex.ToString + ")"
					PopulateProject(xNewProjectPath, False)
					RefreshProjectView(Nothing, Nothing)
				End If
		End Select
		' Reached only after a successful insert; every GoTo skips the redraw, the unsaved and
		' non-default flags, and the history entry.
		goPublic.RedrawScreen(False, True, True, False, True)
		goPublic.ProjectSaved = False
		goPublic.ProjectDefault = False
		goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(334, "", "", "", "", "", "", ""))
' Shared exit for both success and every rejected paste.
ResetInfo:
		goPublic.SetInfoText("", True)
		Cursor = Cursors.Default
	End Sub 'pastemapobjectintoproject

End Class
