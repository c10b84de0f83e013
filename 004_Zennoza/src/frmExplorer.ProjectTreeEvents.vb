' Handles the explorer's project tree and its buttons: it keeps each object's Expanded flag in
' step with the tree, centers the map on double-click, opens the context menu on right-click,
' checks and carries out drag-and-drop, and creates groups, layers and searches. Tree nodes lead
' back to project objects through their Key, using GetProjectObject and GetProjectObjectInfo. The
' dragged items are always goPublic.SelectionProject, not the node under the mouse. Drag-over
' picks the allowed effect, and drop clones the selection, merges it into the target and rebuilds
' the tree and map. Edits clear ProjectSaved and ProjectDefault.
#Region " Option Statements "

Option Strict Off
Option Explicit On

#End Region

#Region " Imports Statements "

Imports System.Data.SQLite
Imports VeldaRix
Imports DravaRex
Imports DotNetMagic = Crownwood.DotNetMagic.Common
Imports DotNetMagicControls = Crownwood.DotNetMagic2005.Controls
Imports DotNetMagicForms = Crownwood.DotNetMagic.Forms
Imports DotNetMagicMenus = Crownwood.DotNetMagic.Menus

#End Region

Partial Class frmExplorer
    Inherits System.Windows.Forms.Form

#Region " REGION Events "

    ''' <summary>
    ''' Stores the collapsed state on the object behind the node, set late-bound because o is an
    ''' Object, so the tree state is kept with the project. A node without an object is skipped, but
    ''' the project is still marked changed.
    ''' </summary>
    Private Sub treeProject_AfterCollapse(ByVal sender As Crownwood.DotNetMagic2005.Controls.TreeControl, ByVal e As Crownwood.DotNetMagic2005.Controls.NodeEventArgs) Handles treeProject.AfterCollapse
        With Me

            ' Get the project object
            Dim o As Object = GetProjectObject(e.Node.Key)

            ' Set the expanded property
            If Not o Is Nothing Then o.Expanded = False

            ' Set the project saved flag
            goPublic.ProjectSaved = False

            ' Set the project default name flag
            goPublic.ProjectDefault = False

        End With
    End Sub

    ''' <summary>
    ''' Mirror of the collapse handler, storing Expanded = True on the node's object.
    ''' </summary>
    Private Sub treeProject_AfterExpand(ByVal sender As Crownwood.DotNetMagic2005.Controls.TreeControl, ByVal e As Crownwood.DotNetMagic2005.Controls.NodeEventArgs) Handles treeProject.AfterExpand
        With Me

            ' Get the project object
            Dim o As Object = GetProjectObject(e.Node.Key)

            ' Set the expanded property
            If Not o Is Nothing Then o.Expanded = True

            ' Set the project saved flag
            goPublic.ProjectSaved = False

            ' Set the project default name flag
            goPublic.ProjectDefault = False

        End With
    End Sub

    Private Sub treeProject_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles treeProject.DoubleClick
        With Me

            ' A double-click with nothing selected does nothing.
            If treeProject.SelectedNode Is Nothing Then Exit Sub

            ' Make sure we have a valid project object
            Dim o As Object = GetProjectObject(treeProject.SelectedNode.Key)
            If o Is Nothing Then Exit Sub

            Dim P As cPoint = Nothing

            ' Groups and layers are skipped, and every other type is then taken to be a
            ' cMapObject.
            Select Case o.GetType.Name
                Case "cGroup", "cLayer" : Exit Sub
            End Select

            Dim MpO As cMapObject = o

            ' The map centers on the object's first point; an object with no points leaves P as
            ' Nothing and the map does not move.
            If MpO.Points.Count > 0 Then P = MpO.Points(0)
            If Not P Is Nothing Then goPublic.CenterMap(100, P.Longitude, P.Latitude, True)

        End With
    End Sub

    Private Sub treeProject_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles treeProject.MouseUp
        With Me

            ' Only the right button opens the menu, and it is built for the whole current
            ' selection.
            If e.Button = System.Windows.Forms.MouseButtons.Right Then

                goPublic.CreateMapObjectsRightClickMenu(goPublic.SelectionProject, False, sender, e)

            End If

        End With
    End Sub

    ''' <summary>
    ''' Sets the drag effect for the node under the pointer: None blocks the drop, otherwise Move or
    ''' Copy, which the drop handler then reads.
    ''' </summary>
    Private Sub treeProject_NodeDragOver(ByVal sender As Crownwood.DotNetMagic2005.Controls.TreeControl, ByVal Node As Crownwood.DotNetMagic2005.Controls.Node, ByVal e As System.Windows.Forms.DragEventArgs) Handles treeProject.NodeDragOver
        With Me

            If Node Is Nothing Then
                e.Effect = DragDropEffects.None
                Exit Sub
            End If

            ' With nothing selected there is nothing to drag.
            If goPublic.SelectionProject.Count < 1 Then
                e.Effect = DragDropEffects.None
                Exit Sub
            End If

            ' Get the parent project node
            Dim GpO As cGroup = Nothing
            Dim LyO As cLayer = Nothing
            Dim MpO As cMapObject = Nothing

            Dim SourceNode As DotNetMagicControls.Node = Nothing

            ' Only the first selected item decides the source node, and its type decides which
            ' ProjectNode property to read.
            Select Case goPublic.SelectionProject(0).GetType.Name
                Case "cGroup"
                    GpO = goPublic.SelectionProject(0)
                    SourceNode = GpO.ProjectNode
                Case "cLayer"
                    LyO = goPublic.SelectionProject(0)
                    SourceNode = LyO.ProjectNode
                Case Else
                    MpO = goPublic.SelectionProject(0)
                    SourceNode = MpO.ProjectNode
            End Select


            Dim OK As Boolean = True
            ' Dropping a node onto itself is refused.
            If SourceNode Is Node Then
                OK = False
            Else
                Dim SourceInfo As sObjectInfo = GetProjectObjectInfo(SourceNode.Key)
                Dim TargetInfo As sObjectInfo = GetProjectObjectInfo(Node.Key)


                ' Both drop levels must be zero or more, and the source level must equal the
                ' target level or be exactly one above it. A source at 3 onto a target at 2
                ' passes; 3 onto 1 fails (gap 2), and 2 onto 3 fails (source lower).
                If SourceInfo.DropLevel < 0 Then OK = False
                If TargetInfo.DropLevel < 0 Then OK = False
                If SourceInfo.DropLevel < TargetInfo.DropLevel Then OK = False
                If System.Math.Abs(SourceInfo.DropLevel - TargetInfo.DropLevel) > 1 Then OK = False

                ' Refuses a target that matches the source on every index its level compares. For
                ' example, a source with GroupIndex 0 onto a level 1 target with GroupIndex 0 is
                ' refused, and with GroupIndex 1 it is allowed.
                Select Case TargetInfo.DropLevel
                    Case 1
                        If SourceInfo.GroupIndex = TargetInfo.GroupIndex Then OK = False
                    Case 2
                        If SourceInfo.GroupIndex = TargetInfo.GroupIndex And
                            SourceInfo.LayerIndex = TargetInfo.LayerIndex Then OK = False
                    Case 3
                        If SourceInfo.GroupIndex = TargetInfo.GroupIndex And
                            SourceInfo.LayerIndex = TargetInfo.LayerIndex And
                            SourceInfo.MapObjectIndex = TargetInfo.MapObjectIndex Then OK = False
                End Select
            End If

            If OK = False Then
                e.Effect = DragDropEffects.None
                Exit Sub
            End If

            ' KeyState 5 is the left button (1) plus Shift (4), which means Move. Any other mix,
            ' such as Ctrl or a different button, gives Copy.
            Select Case e.KeyState
                Case 5 ' SHIFT Key
                    e.Effect = DragDropEffects.Move
                Case Else
                    e.Effect = DragDropEffects.Copy
            End Select


        End With
    End Sub

    ''' <summary>
    ''' Merges clones of the selection into the object behind the target node. With a Move effect it
    ''' also calls EditCommandClear. There is no early exit, so the cursor and info text are always
    ''' reset at the end.
    ''' </summary>
    Private Sub treeProject_NodeDragDrop(ByVal sender As Crownwood.DotNetMagic2005.Controls.TreeControl, ByVal Node As Crownwood.DotNetMagic2005.Controls.Node, ByVal e As System.Windows.Forms.DragEventArgs) Handles treeProject.NodeDragDrop
        With Me

            Me.Cursor = Cursors.WaitCursor
            goPublic.SetInfoText(goPublic.GetLanguageValue(632, "", "", "", "", "", "", ""), False)
            ' Any active map object is deactivated before the project structure changes.
            goPublic.MapObjectTools.DeactiveActiveMapObject(False, False)

            If Node Is Nothing Then
                e.Effect = DragDropEffects.None

            ElseIf goPublic.SelectionProject Is Nothing Then
                e.Effect = DragDropEffects.None

            ElseIf goPublic.SelectionProject.Count < 1 Then
                e.Effect = DragDropEffects.None

            Else

                ' Get the project object
                Dim D As Object = GetProjectObject(Node.Key)
                If D Is Nothing Then
                    e.Effect = DragDropEffects.None
                Else

                    ' Copy to clipboard
                    Dim Clon As ArrayList = Nothing
                    ' The first item's type chooses the clone routine for the whole selection.
                    ' Cloning comes before EditCommandClear runs for a Move, so the pasted copies
                    ' stay valid.
                    Select Case goPublic.SelectionProject(0).GetType.Name
                        Case "cGroup" : Clon = goPublic.CloneGroups(goPublic.SelectionProject)
                        Case "cLayer" : Clon = goPublic.CloneLayers(goPublic.SelectionProject)
                        Case "cPoint" : Clon = goPublic.ClonePoints(goPublic.SelectionProject)
                        Case Else : Clon = goPublic.CloneMapObjects(goPublic.SelectionProject)
                    End Select

                    ' Delete clipboard
                    If e.Effect = DragDropEffects.Move Then EditCommandClear(False, False, True)

                    ' Paste clipboard

                    Dim GpO As cGroup = Nothing
                    Dim LyO As cLayer = Nothing
                    Dim MpO As cMapObject = Nothing

                    ' The target's type decides how the clones are merged: into a group's layers,
                    ' a layer's map objects, or a map object's segments or points.
                    Select Case D.GetType.Name
                        Case "cGroup"

                            GpO = D

                            ' A dropped group adds its layers to the target, not the group itself.
                            ' With GpO fixes the target once, so .Layers still means the target
                            ' while the loop reuses GpO.
                            Select Case Clon(0).GetType.Name
                                Case "cGroup"
                                    With GpO
                                        For Each GpO In Clon
                                            .Layers.AddRange(GpO.Layers)
                                        Next
                                    End With
                                Case Else
                                    ' Cloned layers are added to the target group directly.
                                    GpO.Layers.AddRange(Clon)
                            End Select

                        Case "cLayer"

                            LyO = D

                            ' Same merge one level down: a dropped layer adds its map objects, and
                            ' map objects are added directly.
                            Select Case Clon(0).GetType.Name
                                Case "cLayer"
                                    With LyO
                                        For Each LyO In Clon
                                            .MapObjects.AddRange(LyO.MapObjects)
                                        Next
                                    End With
                                Case Else
                                    LyO.MapObjects.AddRange(Clon)
                            End Select

                        Case Else

                            MpO = D

                            ' A target with segments takes each clone's segments. A clone without
                            ' segments is wrapped in a new cSegment named from NameEx and holding
                            ' its points.
                            If MpO.HasSegments Then
                                For Each iMpO As cMapObject In Clon
                                    If iMpO.HasSegments Then
                                        MpO.Segments.AddRange(iMpO.Segments)
                                    Else
                                        ' Convert a point or a line to a segment
                                        Dim n As New cSegment
                                        n.Name = iMpO.NameEx
                                        n.Points.AddRange(iMpO.Points)
                                        n.AfterEdit(False)
                                        MpO.Segments.Add(n)
                                    End If
                                Next
                            Else
                                ' A target without segments takes every point in order, flattening
                                ' any segments. AfterEdit runs once after all points are added.
                                For Each iMpO As cMapObject In Clon
                                    If iMpO.HasSegments Then
                                        ' Convert a crosspoint, band, pie to a line
                                        For Each Seg As cMapObject In iMpO.Segments
                                            MpO.Points.AddRange(Seg.Points)
                                        Next
                                    Else
                                        MpO.Points.AddRange(iMpO.Points)
                                    End If
                                Next
                                MpO.AfterEdit(False)
                            End If

                    End Select

                    ' Refresh project & map
                    PopulateProject(Node.Key, False)
                    ' The selection handler runs again with Nothing arguments to refresh the views
                    ' that depend on the new tree.
                    treeProject_AfterSelect(Nothing, Nothing)
                    goPublic.RedrawScreen(False, True, True, False, True)

                    ' Set the project saved flag
                    goPublic.ProjectSaved = False

                    ' Set the project default name flag
                    goPublic.ProjectDefault = False

                    ' Record event into history
                    goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(633, "", "", "", "", "", "", ""))

                End If

            End If

        End With

        goPublic.SetInfoText("", True)
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' The new group is made with index zero, and the returned group is not used here.
    ''' </summary>
    Private Sub btnProjectNewGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProjectNewGroup.Click
        With Me

            Dim MapObjectIndex As Integer = 0
            Dim GpO As cGroup = goPublic.MapObjectTools.CreateGroup(MapObjectIndex, 0)

        End With
    End Sub

    Private Sub btnProjectNewLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProjectNewLayer.Click
        With Me

            ' Get the project object information
            Dim NI As sObjectInfo = Nothing
            ' With only one group the layer goes there and no selection is needed. Otherwise the
            ' selected node's info gives the group index.
            If goPublic.Groups.Count = 1 Then
                NI.GroupIndex = 0
            Else

                If treeProject.SelectedNode Is Nothing Then

                    MessageBox.Show(goPublic.GetLanguageValue(182, "", "", "", "", "", "", ""), goPublic.Script.ProgramName + goPublic.GetLanguageValue(183, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub

                Else

                    NI = GetProjectObjectInfo(treeProject.SelectedNode.Key)

                End If

            End If

            ' Make sure the layer is allowed in this position
            Dim GpO As cGroup = goPublic.Groups(NI.GroupIndex)

            If GpO.Copyright > 0 Then
                MessageBox.Show(goPublic.GetLanguageValue(300, "", "", "", "", "", "", ""), goPublic.Script.ProgramName + goPublic.GetLanguageValue(183, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            ' MapObjectIndex starts at zero, the Integer default.
            Dim MapObjectIndex As Integer
            Dim LyO As cLayer = goPublic.MapObjectTools.CreateLayer(NI.GroupIndex, MapObjectIndex, 0)

        End With
    End Sub

    Private Sub btnProjectSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProjectSearch.Click
        With Me

            Dim i As New frmProjectSearch

            ' The dialog opens only when PrepareSearch returns True, and the form is disposed
            ' either way, as ShowDialog does not dispose it.
            If i.PrepareSearch Then i.ShowDialog(goPublic.GetMainForm)

            i.Dispose()

        End With
    End Sub

#End Region

End Class
