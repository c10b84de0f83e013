' Manages the explorer form's project panel. It reorders and expands or collapses the group →
' layer → map object → segment hierarchy held in goPublic, toggles the panel's panes, and reacts
' to property grid edits. It also fills the points grid for the selected map object. Each model
' edit marks the project as unsaved and not default, then records a localized undo history entry.
' While PopulateContent rebinds the points grid, miUpdateExplorer is True, so the grid's event
' handlers skip their work. Column layout is read from and written to the cGridSettings field.
Partial Public Class frmExplorer
    Inherits System.Windows.Forms.Form
#Region "Classes"
    ''' <summary>
    ''' Column layout store: DataGridPointsSetDisplayIndex reads each column's display index,
    ''' visibility and width from it, and the column reorder and resize handlers write the whole
    ''' grid's layout back to it.
    ''' </summary>
    Private cGridSettings As cGridSettings
#End Region 'Class
#Region "Variables"
    ''' <summary>
    ''' True only between the start and end of PopulateContent. The double-click and column-change
    ''' handlers return at once while it is set, so layout changes made by code during a rebind are
    ''' not saved as user preferences.
    ''' </summary>
    Private miUpdateExplorer As Boolean
#End Region 'Variables
#Region "Project Explorer Panel"
    ''' <summary>
    ''' Serves both move buttons. ObjectType from the selected node's info decides which list is
    ''' reordered: groups, layers, or otherwise map objects (SegmentIndex -1) or segments. The item
    ''' is swapped with its neighbour, and the tree is rebuilt with the moved item's new path.
    ''' </summary>
    Private Sub btnProjectMoveUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnProjectMoveUp.Click, btnProjectMoveDown.Click
        ' A tree node must be selected; otherwise a localized warning is shown and nothing
        ' changes, before the wait cursor is set.
        If treeProject.SelectedNodes.Count < 1 Then
            MessageBox.Show(goPublic.GetLanguageValue(1197, "", "", "", "", "", "", ""), CStr(CallByName(goPublic.Script, StringDecoder.Decode(1069552775 Xor 876777661 Xor 193103508), CallType.Get) + goPublic.GetLanguageValue(92, "", "", "", "", "", "", "")), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        Cursor = Cursors.WaitCursor

        Dim lMoveIndex As Integer = -1
        Dim lDestinationIndex As Integer = -1
        Dim sPath As String = ""

        Dim oNode As Crownwood.DotNetMagic2005.Controls.Node = treeProject.SelectedNodes(0)
        ' The node key is resolved into group, layer, map object and segment indexes, which locate
        ' the item in goPublic's nested collections.
        Dim oObjectInfo As sObjectInfo = GetProjectObjectInfo(oNode.Key)

        Select Case oObjectInfo.ObjectType
            Case StringDecoder.Decode(1427584748 Xor 1427600846)
                Dim oGroup1 As cGroup
                Dim oGroup2 As cGroup
                ' Reads a property of the clicked button by name through CallByName. One of the
                ' two values moves the item one place earlier (index − 1), the other one place
                ' later (index + 1). Example: group 2 moving earlier gives move 2, destination 1.
                Select Case CallByName(sender, StringDecoder.Decode(1352400992 Xor 1352413660), CallType.Get)
                    Case StringDecoder.Decode(1324017469 - 2146305935 Xor -822339266)
                        lMoveIndex = oObjectInfo.GroupIndex
                        lDestinationIndex = oObjectInfo.GroupIndex - 1
                    Case StringDecoder.Decode(270284106 Xor 270332906)
                        lMoveIndex = oObjectInfo.GroupIndex
                        lDestinationIndex = oObjectInfo.GroupIndex + 1
                End Select

                ' Both items are read before either slot is written, so neither is lost. Example:
                ' A at 2 and B at 1 become B at 2 and A at 1.
                oGroup1 = goPublic.Groups.Item(lMoveIndex)
                oGroup2 = goPublic.Groups.Item(lDestinationIndex)

                goPublic.Groups.Item(lMoveIndex) = oGroup2
                goPublic.Groups.Item(lDestinationIndex) = oGroup1

                ' The path keeps every index from the original info except the group position,
                ' which becomes the destination. PopulateProject can then locate the moved group
                ' at its new place.
                sPath = oObjectInfo.ObjectType & StringDecoder.Decode(1770562019 Xor 1770564971) & lDestinationIndex.ToString & StringDecoder.Decode(136078176 << 1 Xor 272157256) & oObjectInfo.LayerIndex.ToString & StringDecoder.Decode(-2080093026 Xor -2080096234) & oObjectInfo.MapObjectIndex.ToString & StringDecoder.Decode(-914698992 Xor -914701928) & oObjectInfo.SegmentIndex.ToString
            Case StringDecoder.Decode(-2132169803 Xor -2132154233)
                ' Layers are swapped within their own group only; the group index is unchanged.
                Dim oGroup As cGroup = goPublic.Groups.Item(oObjectInfo.GroupIndex)
                Dim oLayer1 As cLayer
                Dim oLayer2 As cLayer
                Select Case CallByName(sender, StringDecoder.Decode(737970249 Xor 737982965), CallType.Get)
                    Case StringDecoder.Decode(1747482806 << 1 Xor -800049156)
                        lMoveIndex = oObjectInfo.LayerIndex
                        lDestinationIndex = oObjectInfo.LayerIndex - 1
                    Case StringDecoder.Decode(-1750102645 Xor -1750119637)
                        lMoveIndex = oObjectInfo.LayerIndex
                        lDestinationIndex = oObjectInfo.LayerIndex + 1
                End Select

                oLayer1 = oGroup.Layers.Item(lMoveIndex)
                oLayer2 = oGroup.Layers.Item(lDestinationIndex)

                oGroup.Layers.Item(lMoveIndex) = oLayer2
                oGroup.Layers.Item(lDestinationIndex) = oLayer1

                ' Only the layer position in the path takes the destination index.
                sPath = oObjectInfo.ObjectType & StringDecoder.Decode(-1026805938 Xor -1026808890) & oObjectInfo.GroupIndex.ToString & StringDecoder.Decode(747371572 Xor 747368636) & lDestinationIndex.ToString & StringDecoder.Decode(592765766 Xor 592768974) & oObjectInfo.MapObjectIndex.ToString & StringDecoder.Decode(862776760 Xor 862773552) & oObjectInfo.SegmentIndex.ToString
            Case Else
                Dim oGroup As cGroup = goPublic.Groups.Item(oObjectInfo.GroupIndex)
                Dim oLayer As cLayer = oGroup.Layers.Item(oObjectInfo.LayerIndex)
                ' SegmentIndex -1 means the selected node is a map object itself rather than one
                ' of its segments.
                If oObjectInfo.SegmentIndex = -1 Then
                    Dim oMapObject1 As cMapObject
                    Dim oMapObject2 As cMapObject
                    Select Case CallByName(sender, StringDecoder.Decode(-324537837 Xor -324549713), CallType.Get)
                        Case StringDecoder.Decode(573981914 Xor 573997642)
                            lMoveIndex = oObjectInfo.MapObjectIndex
                            lDestinationIndex = oObjectInfo.MapObjectIndex - 1
                        Case StringDecoder.Decode(-438667283 Xor -438652595)
                            lMoveIndex = oObjectInfo.MapObjectIndex
                            lDestinationIndex = oObjectInfo.MapObjectIndex + 1
                    End Select

                    oMapObject1 = oLayer.MapObjects.Item(lMoveIndex)
                    oMapObject2 = oLayer.MapObjects.Item(lDestinationIndex)

                    oLayer.MapObjects.Item(lMoveIndex) = oMapObject2
                    oLayer.MapObjects.Item(lDestinationIndex) = oMapObject1

                    ' The map object position in the path becomes the destination index; the
                    ' segment index stays -1.
                    sPath = oObjectInfo.ObjectType & StringDecoder.Decode(1138681142 << 5 Xor 2078059080) & oObjectInfo.GroupIndex.ToString & StringDecoder.Decode(-345507370 + 849727032 Xor 504218758) & oObjectInfo.LayerIndex.ToString & StringDecoder.Decode(137536735 Xor 137537623) & lDestinationIndex.ToString & StringDecoder.Decode(-217324549 Xor -217321613) & oObjectInfo.SegmentIndex.ToString
                Else
                    ' Segments are swapped inside their owning map object's Segments list. They
                    ' are held as Object, so no type is assumed for the swap.
                    Dim oMapObject As cMapObject = oLayer.MapObjects.Item(oObjectInfo.MapObjectIndex)
                    Dim oSegment1 As Object
                    Dim oSegment2 As Object
                    Select Case CallByName(sender, StringDecoder.Decode(-1882264493 Xor -1882268177), CallType.Get)
                        Case StringDecoder.Decode(-625217120 Xor -625264848)
                            lMoveIndex = oObjectInfo.SegmentIndex
                            lDestinationIndex = oObjectInfo.SegmentIndex - 1
                        Case StringDecoder.Decode(1239119690 Xor 1239134698)
                            lMoveIndex = oObjectInfo.SegmentIndex
                            lDestinationIndex = oObjectInfo.SegmentIndex + 1
                    End Select

                    oSegment1 = oMapObject.Segments.Item(lMoveIndex)
                    oSegment2 = oMapObject.Segments.Item(lDestinationIndex)

                    oMapObject.Segments.Item(lMoveIndex) = oSegment2
                    oMapObject.Segments.Item(lDestinationIndex) = oSegment1

                    ' The last path position, the segment index, takes the destination index.
                    sPath = oObjectInfo.ObjectType & StringDecoder.Decode(1021690252 Xor 1021693188) & oObjectInfo.GroupIndex.ToString & StringDecoder.Decode(-1995421077 Xor -1995421981) & oObjectInfo.LayerIndex.ToString & StringDecoder.Decode(-1050126046 >> 6 Xor -16405012) & oObjectInfo.MapObjectIndex.ToString & StringDecoder.Decode(573981914 Xor 573982802) & lDestinationIndex.ToString
                End If
        End Select

        ' The tree is rebuilt before the redraw and history steps, using the path built above.
        PopulateProject(sPath, True)

        ' After the redraw, the project is flagged unsaved and non-default and the move is
        ' recorded as one history step. The cursor returns to default only at the end.
        goPublic.RedrawScreen(False, True, True, False, True)
        goPublic.ProjectSaved = False
        goPublic.ProjectDefault = False

        goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(1198, "", "", "", "", "", "", ""))
        Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Sets Expanded to True at all four levels, on both the model object and its tree node. A node
    ''' is touched only when it is not Nothing, and segments are visited only when HasSegments is
    ''' True. The change counts as a project edit and is recorded in history.
    ''' </summary>
    Private Sub btnProjectExpand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProjectExpand.Click

        Cursor.Current = Cursors.WaitCursor
        goPublic.SetInfoText(goPublic.GetLanguageValue(1588, "", "", "", "", "", "", ""), False)
        Dim bExpand As Boolean = True
        Dim oGroup As cGroup
        Dim oLayer As cLayer
        Dim oMapObject As cMapObject
        For Each oGroup In goPublic.Groups
            oGroup.Expanded = bExpand
            If Not oGroup.ProjectNode Is Nothing Then
                oGroup.ProjectNode.Expanded = bExpand
            End If
            For Each oLayer In oGroup.Layers
                oLayer.Expanded = bExpand
                If Not oLayer.ProjectNode Is Nothing Then
                    oLayer.ProjectNode.Expanded = bExpand
                End If
                For Each oMapObject In oLayer.MapObjects
                    oMapObject.Expanded = bExpand
                    If Not oMapObject.ProjectNode Is Nothing Then
                        oMapObject.ProjectNode.Expanded = bExpand
                    End If

                    If oMapObject.HasSegments Then
                        For Each oSeg As cMapObject In oMapObject.Segments
                            oSeg.Expanded = bExpand
                            If Not oSeg.ProjectNode Is Nothing Then
                                oSeg.ProjectNode.Expanded = bExpand
                            End If
                        Next
                    End If
                Next
            Next
        Next
        goPublic.ProjectSaved = False
        goPublic.ProjectDefault = False
        goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(1589, "", "", "", "", "", "", ""))
        ' Clears the status text that was set at the start.
        goPublic.SetInfoText("", True)
        Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' Mirror of btnProjectExpand_Click with bExpand False. A change to one loop has to be repeated
    ''' in the other.
    ''' </summary>
    Private Sub btnProjectCollapse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProjectCollapse.Click

        Cursor.Current = Cursors.WaitCursor
        goPublic.SetInfoText(goPublic.GetLanguageValue(1590, "", "", "", "", "", "", ""), False)
        Dim bExpand As Boolean = False
        Dim oGroup As cGroup
        Dim oLayer As cLayer
        Dim oMapObject As cMapObject
        For Each oGroup In goPublic.Groups
            oGroup.Expanded = bExpand
            If Not oGroup.ProjectNode Is Nothing Then
                oGroup.ProjectNode.Expanded = bExpand
            End If
            For Each oLayer In oGroup.Layers
                oLayer.Expanded = bExpand
                If Not oLayer.ProjectNode Is Nothing Then
                    oLayer.ProjectNode.Expanded = bExpand
                End If
                For Each oMapObject In oLayer.MapObjects
                    oMapObject.Expanded = bExpand
                    If Not oMapObject.ProjectNode Is Nothing Then
                        oMapObject.ProjectNode.Expanded = bExpand
                    End If

                    If oMapObject.HasSegments Then
                        For Each oSeg As cMapObject In oMapObject.Segments
                            oSeg.Expanded = bExpand
                            If Not oSeg.ProjectNode Is Nothing Then
                                oSeg.ProjectNode.Expanded = bExpand
                            End If
                        Next
                    End If
                Next
            Next
        Next
        goPublic.ProjectSaved = False
        goPublic.ProjectDefault = False
        goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(1591, "", "", "", "", "", "", ""))
        goPublic.SetInfoText("", True)
        Cursor.Current = Cursors.Default
    End Sub
    Private Sub btnShowProjectInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnShowProjectInfo.Click
        goPublic.ShowProjectInfo()
    End Sub
    ''' <summary>
    ''' Toggles the tree pane, then re-reads the content pane's state. SplitContainer does not keep
    ''' both panels collapsed, so collapsing one may have expanded the other. Example: tree hidden
    ''' and content shown; clicking content collapses panel 2, panel 1 reopens, and this button
    ''' becomes checked again.
    ''' </summary>
    Private Sub btnProjectTreeView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnProjectTreeView.Click
        btnProjectTreeView.Checked = Not btnProjectTreeView.Checked
        scProjectObjects.Panel1Collapsed = Not btnProjectTreeView.Checked
        btnProjectContent.Checked = Not scProjectObjects.Panel2Collapsed
    End Sub
    ''' <summary>
    ''' Same pattern for the content pane, syncing the tree button from Panel1Collapsed afterwards.
    ''' </summary>
    Private Sub btnProjectContent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnProjectContent.Click
        btnProjectContent.Checked = Not btnProjectContent.Checked
        scProjectObjects.Panel2Collapsed = Not btnProjectContent.Checked
        btnProjectTreeView.Checked = Not scProjectObjects.Panel1Collapsed
    End Sub
    ''' <summary>
    ''' The file content label and list are shown or hidden together, following the button state.
    ''' </summary>
    Private Sub btnProjectFileContent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnProjectFileContent.Click
        btnProjectFileContent.Checked = Not btnProjectFileContent.Checked
        lbFileContent.Visible = btnProjectFileContent.Checked
        lstFileContent.Visible = btnProjectFileContent.Checked
    End Sub
    Private Sub btnProjectProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProjectProperties.Click
        ' When the properties pane is about to be hidden, focus moves to tabProject first, so
        ' focus does not stay inside the collapsed panel.
        If btnProjectProperties.Checked = True Then tabProject.Focus()
        btnProjectProperties.Checked = Not btnProjectProperties.Checked
        scProjectMain.Panel2Collapsed = Not btnProjectProperties.Checked
    End Sub

#End Region 'Project Explorer Panel
#Region "PropertyGrid"
    Private Sub propProject_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles propProject.PropertyValueChanged

        ' InStr returns a 1-based position, so only a match after the first character skips the
        ' redraw. A category that starts with the localized text (InStr = 1), or does not contain
        ' it (0), still triggers the redraw and content refresh.
        If InStr(e.ChangedItem.PropertyDescriptor.Category, goPublic.GetLanguageValue(824, "", "", "", "", "", "", ""), CompareMethod.Text) > 1 Then
            'do nothing
        Else
            goPublic.RedrawScreen(False, True, True, False, True)
            RefreshContent()
        End If
        ' Every property change, whether or not it was redrawn, marks the project unsaved and
        ' records history using the property's display name.
        goPublic.ProjectSaved = False
        goPublic.ProjectDefault = False
        goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(335, e.ChangedItem.PropertyDescriptor.DisplayName, "", "", "", "", "", ""))
    End Sub
#End Region 'PropertyGrid
#Region "Project Content Panel"
    ''' <summary>Populate panels in tabProject</summary> 
    Public Sub PopulateContent(ByVal PointIndex As Integer, ByVal bRefreshPropertyGrid As Boolean)

        ' Set first, so grid events raised by the rebind and column layout changes below are
        ' ignored until the end of this method.
        miUpdateExplorer = True

        DataGridPoints.SuspendLayout()
        ' The grid is cleared first, so it stays empty when nothing suitable is selected or the
        ' object has no points.
        ' Its rows still belong to the old object while it is rebound, so SelectionChanged waits
        ' until the selection is cleared below.
        mSuppressPointsSelection = True
        DataGridPoints.DataSource = Nothing

        ' Only the first selected project object is considered, and only when its runtime type
        ' name matches one of two names. It is then treated as a cMapObject, and its Points list
        ' becomes the data source.
        If goPublic.SelectionProject.Count > 0 Then
            Select Case goPublic.SelectionProject(0).GetType.Name
                Case StringDecoder.Decode(1776671108 - 466463215 Xor 1310223543), StringDecoder.Decode(-1665364219 - -513011631 Xor -1152369274)
                    Dim oMapObject As cMapObject = goPublic.SelectionProject(0)
                    If oMapObject.Points.Count > 0 Then
                        DataGridPoints.DataSource = oMapObject.Points
                    End If
            End Select
        End If

        ' Layout is applied after binding, so it covers the columns present for the new source.
        DataGridPointsSetDisplayIndex()

        '--- remove selection from all points 
        DataGridPoints.ClearSelection()
        mSuppressPointsSelection = False
        Dim oPoint As cPoint = Nothing
        ' Every point previously selected is marked unselected and the shared SelectionPoints list
        ' is emptied. At most the single row chosen below stays selected in the grid.
        For i = 0 To goPublic.SelectionPoints.Count - 1
            oPoint = goPublic.SelectionPoints(i)
            oPoint.Selected = False
        Next
        goPublic.SelectionPoints.Clear()

        '--- apply selection to DataGridPoints
        If PointIndex > -1 And PointIndex < DataGridPoints.Rows.Count Then
            DataGridPoints.FirstDisplayedScrollingRowIndex = PointIndex
            DataGridPoints.Rows(PointIndex).Selected = True
        End If

        DataGridPoints.ResumeLayout()
        DataGridPoints.Refresh()

        ' Cleared before the optional property grid refresh, so user-driven grid events are
        ' handled again from here on.
        miUpdateExplorer = False
        ' --- important to refresh property grid, if property grid has focus
        If bRefreshPropertyGrid Then frmMain.fExplorer.propProject.Refresh()

    End Sub
    ''' <summary>
    ''' Refreshes the grid, then renames the two coordinate columns after the axis names of the
    ''' map's display coordinate system in the current language. It refreshes the property grid
    ''' last.
    ''' </summary>
    Public Sub RefreshContent()
        DataGridPoints.SuspendLayout()
        DataGridPoints.Refresh()
        Dim sX As String = ""
        Dim sY As String = ""
        ' The lookup key joins a prefix, DisplayCrdSysId, a separator and the language setting. sX
        ' and sY are filled by reference.
        goPublic.GetCoordSysName(StringDecoder.Decode(-1995102117 Xor -1995111529) & goPublic.MapScreen.DisplayCrdSysId.ToString & StringDecoder.Decode(-1665364219 - -513011631 Xor -1152355684) & goPublic.Settings.Language, sX, sY)
        Dim dCol As DataGridViewColumn = Nothing
        For i = 0 To DataGridPoints.Columns.Count - 1
            dCol = DataGridPoints.Columns(i)
            Select Case dCol.Name
                Case StringDecoder.Decode(-1671361813 Xor -1005922720 Xor 1483414097) : dCol.HeaderText = sX
                Case StringDecoder.Decode(-214686288 << 4 Xor 860003822) : dCol.HeaderText = sY
            End Select
        Next
        DataGridPoints.ResumeLayout()

        propProject.Refresh()
    End Sub
    ''' <summary>
    ''' Columns whose first seven name characters match the prefix take their stored display index,
    ''' visibility and width. A column whose settings are not found (GetColumnValues returns False)
    ''' keeps its current values. Every other column is hidden.
    ''' </summary>
    Private Sub DataGridPointsSetDisplayIndex()

        Dim lDisplayIndex As Integer = -1
        Dim bVisible As Boolean = False
        Dim lWidth As Integer = -1

        Dim dCol As DataGridViewColumn = Nothing
        For i = 0 To DataGridPoints.Columns.Count - 1
            dCol = DataGridPoints.Columns(i)
            ' Mid returns the whole name when it is shorter than seven characters, so short names
            ' can only match an equally short prefix.
            If Mid(dCol.Name, 1, 7) = StringDecoder.Decode(270284106 Xor 270332488) Then
                If cGridSettings.GetColumnValues(dCol.Name, lDisplayIndex, bVisible, lWidth) Then
                    dCol.DisplayIndex = lDisplayIndex
                    dCol.Visible = bVisible
                    dCol.Width = lWidth
                End If
            Else
                dCol.Visible = False
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Double-clicking a point row centres the map on that point's LocalX/LocalY in the map
    ''' screen's CrdSysId. The row index is used directly as the index into the selected map
    ''' object's Points list.
    ''' </summary>
    Private Sub DataGridPoints_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridPoints.CellDoubleClick

        If miUpdateExplorer Then Exit Sub
        If goPublic.SelectionProject.Count < 1 Then Exit Sub

        ' RowIndex -1 is the column header row, which has no point.
        If e.RowIndex < 0 Then Exit Sub

        Cursor = System.Windows.Forms.Cursors.WaitCursor
        Dim oMapObject As cMapObject = goPublic.SelectionProject(0)
        Dim oPoint As cPoint = oMapObject.Points(e.RowIndex)
        goPublic.CenterMap(goPublic.MapScreen.CrdSysId, oPoint.LocalX, oPoint.LocalY, True)
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' User reorders of columns save the grid's whole layout. The flag check keeps the assignments
    ''' made in DataGridPointsSetDisplayIndex from saving.
    ''' </summary>
    Private Sub DataGridPoints_ColumnDisplayIndexChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles DataGridPoints.ColumnDisplayIndexChanged
        If miUpdateExplorer Then Exit Sub
        cGridSettings.SaveDataGridSettings(DataGridPoints)
    End Sub
    ''' <summary>
    ''' Same rule for width changes: saved only when made outside PopulateContent.
    ''' </summary>
    Private Sub DataGridPoints_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles DataGridPoints.ColumnWidthChanged
        If miUpdateExplorer Then Exit Sub
        cGridSettings.SaveDataGridSettings(DataGridPoints)
    End Sub
#End Region 'Project Content Panel
End Class
