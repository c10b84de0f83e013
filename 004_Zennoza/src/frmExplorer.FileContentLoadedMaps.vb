' Keeps the explorer's points grid, file-content list and loaded-maps tree in step with the shared
' selection state held on goPublic. A grid selection change rebuilds goPublic.SelectionPoints,
' shows those points in the property grid, fills the file-content list from the first point and
' draws a cross at it. PopulateFileContent leaves the object on lbFileContent.Tag, so a later
' click on the label can pass it to ManageContent. PopulateLoadedMaps rebuilds the maps tree from
' goPublic.LoadedMaps while goPublic.SuppressAfterCheckEvent is set, so setting each node's
' Checked does not write visibility back through treeMaps_AfterCheck. DisableMapButtons is rerun
' after every rebuild and selection change, and DisplayLicensesOnMap lays license images along the
' bottom of frmMain.picMap.
Imports System.Math
Imports Zennoza.ProjectDataModel
Imports System.Collections.Generic
Imports DevComponents
Imports DevComponents.DotNetBar.Controls
Imports Zennoza.Script

Partial Public Class frmExplorer
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When True, DataGridPoints_SelectionChanged returns before touching the shared selection, so
    ''' code that changes the grid's rows or selection can set it to avoid a rebuild of
    ''' SelectionPoints.
    ''' </summary>
    Dim mSuppressPointsSelection As Boolean

    ''' <summary>
    ''' Rebuilds SelectionPoints from the selected grid rows, then updates the property grid, the
    ''' file-content list, the edit target and the map cross; the progress bar runs from 0 to the
    ''' selected row count minus one.
    ''' </summary>
    Private Sub DataGridPoints_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGridPoints.SelectionChanged
        If mSuppressPointsSelection Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        goPublic.SetInfoText(goPublic.GetLanguageValue(90, "", "", "", "", "", "", ""), False)
        goPublic.SetProgressBar(0, DataGridPoints.SelectedRows.Count - 1, 0, False)
        ' The loop body normally runs once and leaves through Exit Do; Continue Do after Escape
        ' restarts it, and the restarted pass finds no selected rows, so Escape leaves
        ' SelectionPoints empty.
        Do
            Dim lStartKey As Short = GetAsyncKeyState(Keys.Escape)
            Dim [cObj] As cPoint
            ' Points from the previous selection lose their Selected flag before the list is
            ' cleared, so no point keeps the flag once it drops out of the selection.
            For Each [cObj] In goPublic.SelectionPoints
                [cObj].Selected = False
            Next
            goPublic.SelectionPoints.Clear()

            Me.propProject.SelectedObjects = Nothing

            'Reset file content controls
            ResetFileContent()
            ' Row indices are used directly as indices into the first selected project object's
            ' Points, so grid row order must match Points order.
            If goPublic.SelectionProject.Count > 0 Then
                Dim lSelectedRows As New ArrayList

                'Build arraylist of selected rows
                If DataGridPoints.SelectedRows.Count > 0 Then
                    For cCount As Integer = 0 To DataGridPoints.SelectedRows.Count - 1
                        lSelectedRows.Add(DataGridPoints.SelectedRows(cCount).Index)
                    Next
                End If

                'Sort selected rows, otherwise we get strange results
                lSelectedRows.Sort()

                'Add selected points to SelectionPoints list
                Dim lPointIndex As Integer = 0
                ' After sorting, SelectionPoints follows grid order, so SelectionPoints(0), which
                ' fills the file content and receives the cross, is the lowest selected row; for
                ' example, rows 7 and 3 give points 3 then 7. Only tracks and routes are matched
                ' here; any other selected type leaves SelectionPoints empty.
                Select Case goPublic.SelectionProject(0).GetType.Name
                    Case GetType(cTrack).Name, GetType(cRoute).Name
                        Dim cMapObject As cMapObject = goPublic.SelectionProject(0)
                        Dim cPoint As cPoint = Nothing
                        For cCount As Integer = 0 To lSelectedRows.Count - 1
                            lPointIndex = lSelectedRows(cCount)
                            cPoint = cMapObject.Points(lPointIndex)
                            cPoint.Selected = True
                            goPublic.SelectionPoints.Add(cPoint)
                            ' Escape is polled once per point, so a long selection can be stopped
                            ' partway through.
                            If GetAsyncKeyState(Keys.Escape) < 0 Then
                                DataGridPoints.ClearSelection()
                                Continue Do
                            End If
                            goPublic.Progress.Value = cCount
                        Next
                End Select
            End If
            Exit Do
        Loop
        ' Every selected point goes to the property grid, and an empty array is passed when none
        ' are selected.
        Me.propProject.SelectedObjects = goPublic.SelectionPoints.ToArray
        If goPublic.SelectionPoints.Count > 0 Then PopulateFileContent(goPublic.SelectionPoints.Item(0))
        ' The edit target is set before PrepareEdit runs, so the edit state is prepared for the
        ' points grid.
        goPublic.Edit.EditControl = DataGridPoints
        PrepareEdit()
        If goPublic.SelectionPoints.Count > 0 Then
            Dim cPoint As cPoint = goPublic.SelectionPoints.Item(0)
            goPublic.DrawCross(100, cPoint.Longitude, cPoint.Latitude)
        End If
        goPublic.SetInfoText("", True)
        goPublic.SetProgressBar(0, 0, 0, True)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub DataGridPoints_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridPoints.MouseUp
        If e.Button = MouseButtons.Right Then
            goPublic.CreateMapObjectsRightClickMenu(goPublic.SelectionPoints, False, sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Clearing Tag makes lbFileContent_Click do nothing until PopulateFileContent stores a new
    ''' object.
    ''' </summary>
    Private Sub ResetFileContent()
        lbFileContent.Cursor = Cursors.Default
        lbFileContent.Tag = Nothing
        lstFileContent.Items.Clear()
    End Sub

    Public Sub PopulateFileContent(ByVal ProjectObject As Object)
        ResetFileContent()

        Dim lRegisteredContent As ArrayList = Nothing

        'Populate file content controls
        Select Case ProjectObject.GetType.Name
            ' Tracks and routes match this empty case, so lRegisteredContent stays Nothing and the
            ' method returns right after the reset, leaving the label inactive.
            Case GetType(cTrack).Name, GetType(cRoute).Name
            Case GetType(cPoint).Name
                Dim cPoint As cPoint = ProjectObject
                lRegisteredContent = cPoint.Content
            ' Any other object must be a cMapObject, or this assignment throws an
            ' InvalidCastException.
            Case Else
                Dim cMapObject As cMapObject = ProjectObject
                lRegisteredContent = cMapObject.Content
        End Select

        If lRegisteredContent Is Nothing Then Exit Sub

        ' BeginUpdate and EndUpdate hold off repainting while the items are added, so the list
        ' redraws only once.
        lstFileContent.BeginUpdate()
        For Each cContent As cContent In lRegisteredContent
            lstFileContent.Items.Add(cContent)
        Next
        lstFileContent.EndUpdate()

        ' The hand cursor and the stored object mark the label as clickable; both are set even
        ' when the content list is empty, but never when it is Nothing.
        lbFileContent.Cursor = Cursors.Hand
        lbFileContent.Tag = ProjectObject

    End Sub

    Private Sub lbFileContent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbFileContent.Click
        If lbFileContent.Tag Is Nothing Then Exit Sub
        Dim ProjectObject As Object = lbFileContent.Tag

        ' FilePath and RegisteredContent are late-bound on an Object, so the stored object must
        ' expose both members at run time.
        goPublic.ManageContent(ProjectObject, ProjectObject.FilePath, ProjectObject.RegisteredContent)
    End Sub

    Private Sub lstFileContent_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstFileContent.DoubleClick
        Dim cContent As cContent = lstFileContent.SelectedItem
        If cContent Is Nothing Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        goPublic.SetInfoText(goPublic.GetLanguageValue(871, "", "", "", "", "", "", ""), False)
        ' When Show returns False, an error box appears whose caption joins the script's
        ' CurrentEndLine with a language text.
        If cContent.Show() = False Then
            MessageBox.Show(goPublic.GetLanguageValue(872, "", "", "", "", "", "", ""), _
                            goPublic.Script.CurrentEndLine + goPublic.GetLanguageValue(873, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        goPublic.SetInfoText("", True)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Clears and refills treeMaps with one node per loaded map in LoadedMaps order, reselects the
    ''' node whose key equals SelectedMapKey, refreshes the buttons and license images, and can then
    ''' notify plugins.
    ''' </summary>
    Sub PopulateLoadedMaps(ByVal SelectedMapKey As String, ByVal bSendSysMsgToPlugins As Boolean)
        Me.Cursor = Cursors.WaitCursor
        goPublic.SetInfoText(goPublic.GetLanguageValue(161, "", "", "", "", "", "", ""), False)
        goPublic.SetProgressBar(0, goPublic.LoadedMaps.Count() - 1, 0, False)

        ' The flag stays set until the tree is complete, so the Checked assignments below do not
        ' reach treeMaps_AfterCheck and change map visibility or redraw the screen.
        goPublic.SuppressAfterCheckEvent = True

        Me.propMaps.SelectedObject = Nothing
        Dim cNode As Crownwood.DotNetMagic2005.Controls.Node = Nothing
        Dim sNode As Crownwood.DotNetMagic2005.Controls.Node = Nothing
        Dim cMap As cMap = Nothing

        Me.treeMaps.Nodes.Clear()
        For mCount As Integer = 0 To goPublic.LoadedMaps.Count - 1
            cMap = goPublic.LoadedMaps.Item(mCount)
            cNode = New Crownwood.DotNetMagic2005.Controls.Node(cMap.Name)
            cNode.CheckStates = Crownwood.DotNetMagic2005.Controls.NodeCheckStates.Tristate
            cNode.Tooltip = cMap.Note
            cNode.Key = cMap.Key

            ' The type name stored in Tag is what DisableMapButtons and
            ' treeMaps_AfterSelectionChanged compare to tell map nodes apart from "cMapTile"
            ' nodes.
            cNode.Tag = GetType(cMap).Name

            cNode.Checked = cMap.Visible
            ' Only maps that are not activated get colored: blue with a valid subscription, red
            ' with an invalid one or with none. Activated maps keep the default color.
            If cMap.Activated = False Then
                If cMap.Subscription.Exists Then
                    If cMap.Subscription.IsValid() = True Then
                        cNode.ForeColor = Color.Blue
                    Else
                        cNode.ForeColor = Color.Red
                    End If
                    cNode.Tooltip &= " - " & cMap.Subscription.ToString()
                Else
                    cNode.ForeColor = Color.Red
                    cNode.Tooltip &= " (" & goPublic.GetLanguageValue(1160, "", "", "", "", "", "", "")
                End If
            End If
            Me.treeMaps.Nodes.Add(cNode)
            ' The map fills its own child nodes after its node has been added to the tree, and the
            ' node is then collapsed.
            Call cMap.PopulateMapTiles(cNode)
            cNode.Expanded = False
            ' If several maps share the key, the last one wins.
            If cMap.Key = SelectedMapKey Then
                sNode = cNode
            End If
            goPublic.Progress.Value = mCount
        Next

        If Not sNode Is Nothing Then
            Me.treeMaps.SelectedNode = sNode
        End If

        ' Runs after SelectedNode is set, so the button states match the restored selection.
        DisableMapButtons()

        DisplayLicensesOnMap()

        ' The flag is cleared before plugins are told, so check changes made after this point
        ' update map visibility again.
        goPublic.SuppressAfterCheckEvent = False

        If bSendSysMsgToPlugins Then
            frmMain.SendSystemMessage("MapsLoaded", "", Nothing)
        End If

        goPublic.SetInfoText("", True)
        goPublic.SetProgressBar(0, 0, 0, True)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Sets button states from the tree: Open is always enabled and Save needs at least one node.
    ''' Only the first selected node's Tag picks the branch, even with a mixed selection.
    ''' </summary>
    Private Sub DisableMapButtons()
        If Me.treeMaps.Nodes.Count < 1 Then
            btnLMapsOpen.Enabled = True
            btnLMapsSave.Enabled = False
        Else
            btnLMapsOpen.Enabled = True
            btnLMapsSave.Enabled = True
        End If

        If Me.treeMaps.SelectedNodes.Count < 1 Then
            btnLMapsTransferMaps.Enabled = False
            btnLMapsMoveUp.Enabled = False
            btnLMapsMoveDown.Enabled = False
            btnLMapsUnload.Enabled = False
            btnLMapsCenterMap.Enabled = False
            btnLMapsOriginalZoom.Enabled = False
            btnLMapsMapLegend.Enabled = False
        Else
            btnLMapsTransferMaps.Enabled = True
            Dim lNode As Crownwood.DotNetMagic2005.Controls.Node = Me.treeMaps.SelectedNodes().Item(0)
            Select Case lNode.Tag
                Case GetType(cMap).Name
                    btnLMapsMoveUp.Enabled = False
                    btnLMapsMoveDown.Enabled = False
                    ' Move buttons need more than one map and exactly one selected node. With
                    ' three maps, index 0 enables only Down, index 2 only Up, and index 1 both.
                    If goPublic.LoadedMaps.Count > 1 And Me.treeMaps.SelectedNodes.Count = 1 Then
                        Select Case lNode.Index
                            Case 0
                                btnLMapsMoveDown.Enabled = True
                            Case goPublic.LoadedMaps.Count - 1
                                btnLMapsMoveUp.Enabled = True
                            Case Else
                                btnLMapsMoveUp.Enabled = True
                                btnLMapsMoveDown.Enabled = True
                        End Select
                    End If
                    btnLMapsCenterMap.Enabled = False
                    btnLMapsOriginalZoom.Enabled = False
                    If Me.treeMaps.SelectedNodes.Count = 1 Then
                        btnLMapsCenterMap.Enabled = True
                        btnLMapsOriginalZoom.Enabled = True
                    End If
                    btnLMapsUnload.Enabled = True
                    btnLMapsMapLegend.Enabled = False
                    If Me.treeMaps.SelectedNodes.Count = 1 Then
                        Dim cMap As cMap = goPublic.FindMap(lNode.Key)
                        If cMap.MapLegendPath <> "" Then
                            btnLMapsMapLegend.Enabled = True
                        End If
                    End If

                ' A tile node cannot be moved, unloaded or asked for a legend; Center and Original
                ' Zoom need exactly one selected node.
                Case "cMapTile"
                    btnLMapsMoveUp.Enabled = False
                    btnLMapsMoveDown.Enabled = False
                    btnLMapsUnload.Enabled = False
                    btnLMapsMapLegend.Enabled = False
                    If Me.treeMaps.SelectedNodes.Count = 1 Then
                        btnLMapsCenterMap.Enabled = True
                        btnLMapsOriginalZoom.Enabled = True
                    Else
                        btnLMapsCenterMap.Enabled = False
                        btnLMapsOriginalZoom.Enabled = False
                    End If
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Removes every child control of frmMain.picMap, then adds one PictureBox per distinct
    ''' LicenseKey among the maps that qualify, filling each row from the left and stacking rows
    ''' upward from the bottom edge.
    ''' </summary>
    Sub DisplayLicensesOnMap()
        frmMain.picMap.Controls.Clear()
        Dim Licenses As New ArrayList
        For Each newMap As cMap In goPublic.LoadedMaps
            If newMap.LicenseKey <> "" And newMap.LicenseAlwaysOnMap And newMap.IncludesLicenseFile And Not newMap.LicenseImage Is Nothing Then
                ' found stays True only while no map already kept has the same LicenseKey, so the
                ' first map with each key is the one shown.
                Dim found As Boolean = True
                For Each existingMap As cMap In Licenses
                    'Only add one license for each map file
                    If existingMap.LicenseKey = newMap.LicenseKey Then
                        found = False
                        Exit For
                    End If
                Next
                If found = True Then
                    Licenses.Add(newMap)
                End If
            End If
        Next

        ' Note: use negative DefaultEmptyValue to prevent left and top properties to be stored in user.config
        '       this makes user.config file smaller and prevent relocation of license texts after application reopening
        Dim lLeftLocation As Single = goPublic.DefaultEmptyValue
        ' Both coordinates start at DefaultEmptyValue to mark that no image is placed yet; the
        ' first image goes to left 0 and top = picMap height minus image height minus 4.
        Dim lTopLocation As Single = goPublic.DefaultEmptyValue

        For Each Map As cMap In Licenses
            If lLeftLocation = goPublic.DefaultEmptyValue And lTopLocation = goPublic.DefaultEmptyValue Then
                lLeftLocation = 0
                lTopLocation = frmMain.picMap.Height - Map.LicenseImage.Height - 4
            End If
            ' An image that would pass the right edge starts a new row above, raised by that
            ' image's height. With picMap 500 by 300 and images 200 by 40, they go to (0,256),
            ' (200,256), then (0,216) because 400 + 200 > 500.
            If lLeftLocation + Map.LicenseImage.Width > frmMain.picMap.Width Then
                lLeftLocation = 0
                lTopLocation -= Map.LicenseImage.Height
            End If

            Dim PictureBox As New PictureBox
            PictureBox.Left = lLeftLocation
            PictureBox.Top = lTopLocation
            PictureBox.Width = Map.LicenseImage.Width
            PictureBox.Height = Map.LicenseImage.Height
            PictureBox.Image = Map.LicenseImage
            PictureBox.BorderStyle = Windows.Forms.BorderStyle.None
            PictureBox.SizeMode = Windows.Forms.PictureBoxSizeMode.Normal

            frmMain.picMap.Controls.Add(PictureBox)
            lLeftLocation += PictureBox.Width
        Next
    End Sub

    Private Sub treeMaps_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles treeMaps.Click
    End Sub

    ''' <summary>
    ''' Copies a node's check state to the map's Visible property and redraws; nodes whose key finds
    ''' no map are ignored, as are checks made while the suppress flag is set.
    ''' </summary>
    Private Sub treeMaps_AfterCheck(ByVal sender As Crownwood.DotNetMagic2005.Controls.TreeControl, ByVal e As Crownwood.DotNetMagic2005.Controls.NodeEventArgs) Handles treeMaps.AfterCheck

        If goPublic.SuppressAfterCheckEvent = True Then Exit Sub

        Dim cMap As cMap = goPublic.FindMap(e.Node.Key)
        If Not cMap Is Nothing Then
            cMap.Visible() = e.Node.Checked
            Me.propMaps.Refresh()
            goPublic.RedrawScreen(True, False, False, False, True)
        End If

    End Sub

    ''' <summary>
    ''' With no selection it clears the property grid; otherwise the first selected node's Tag
    ''' decides whether maps go to the property grid or a tile's center is marked.
    ''' </summary>
    Private Sub treeMaps_AfterSelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles treeMaps.AfterSelectionChanged

        If Me.treeMaps.SelectedNodes.Count < 1 Then
            DisableMapButtons()
            Me.propMaps.SelectedObject = Nothing
        Else

            Me.Cursor = Cursors.WaitCursor
            goPublic.SetInfoText(goPublic.GetLanguageValue(162, "", "", "", "", "", "", ""), False)
            goPublic.SetProgressBar(0, Me.treeMaps.SelectedNodes.Count - 1, 0, False)

            Dim cNode As Crownwood.DotNetMagic2005.Controls.Node = Me.treeMaps.SelectedNodes.Item(0)
            Select Case cNode.Tag
                Case GetType(cMap).Name
                    Dim lMaps() As Object
                    ' The array holds one slot per selected node and assumes every selected node
                    ' is a map, because only the first node's Tag was checked.
                    ReDim lMaps(Me.treeMaps.SelectedNodes.Count - 1)
                    For mCount As Integer = 0 To Me.treeMaps.SelectedNodes.Count - 1
                        cNode = Me.treeMaps.SelectedNodes.Item(mCount)
                        Dim lCMap As cMap = goPublic.FindMap(cNode.Key)
                        lMaps(mCount) = lCMap
                        goPublic.Progress.Value = mCount
                    Next

                    Me.propMaps.SelectedObjects = lMaps
                    DisableMapButtons()

                Case "cMapTile"
                    DisableMapButtons()
                    Me.propMaps.SelectedObject = Nothing
                    Dim cNodeMap As Crownwood.DotNetMagic2005.Controls.Node = cNode.Parent
                    Dim cTileMap As cMap = goPublic.FindMap(cNodeMap.Key)
                    ' The tile key is split on ":" into a tile name and a number; for example,
                    ' "x:12" gives "x" and 12. The map comes from the parent node's key.
                    Dim lMapTile() As String = Split(cNode.Key, ":", -1, CompareMethod.Text)
                    cTileMap.DrawCrossInMapTileCenter(lMapTile(0), Val(lMapTile(1)))
            End Select
            goPublic.SetInfoText("", True)
            goPublic.SetProgressBar(0, 0, 0, True)
            Me.Cursor = Cursors.Default
        End If
    End Sub

End Class
