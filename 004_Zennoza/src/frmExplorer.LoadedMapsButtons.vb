' Drives the Loaded Maps page of the explorer form: its toolbar buttons, its property grid and the
' user maps list. Most map handlers read the first selected node of treeMaps and branch on its
' Tag. Map nodes are acted on directly, while tile nodes either resolve to their parent map or get
' a warning. Each handler that changes MapScreen zoom, the order of LoadedMaps or Settings then
' rebuilds the affected tree or menus and calls RedrawScreen. PopulateUserMaps rebuilds the user
' maps list from UserMaps and restores a selection by index.
Imports System.Math

Partial Public Class frmExplorer
  Inherits System.Windows.Forms.Form

#Region "Loaded Maps Page"

  ''' <summary>
  ''' Resets the map screen to the selected map's own zoom factor. The zoom step is derived from the
  ''' map's coordinate system and that factor, and screen coordinates are recalculated before the
  ''' redraw.
  ''' </summary>
  Private Sub btnLMapsOriginalZoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLMapsOriginalZoom.Click
    If treeMaps.SelectedNodes.Count < 1 Then
      MessageBox.Show(GetLanguageValue(91, "", "", "", "", "", "", ""), goPublic.Script.ThisModule + GetLanguageValue(97, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Warning)
    Else
      Dim tNode As Crownwood.DotNetMagic2005.Controls.Node = treeMaps.SelectedNodes(0)
      ' Tag is compared with the two node-type constants, so a node carrying any other tag falls
      ' through and nothing happens.
      Select Case tNode.Tag
        Case CategoryNode
          Me.Cursor = Cursors.WaitCursor
          Dim ThisMap As cMap = FindMap(tNode.Key)
          MapScreen.ZoomFactor = ThisMap.ZoomFactor
          MapScreen.ZoomStep = GetZoomStep(ThisMap.CrdSysId, ThisMap.ZoomFactor)
          CalculateMapScreenCoordinates()
          RedrawScreen(True, True, True, True, True)
          ' Both zoom buttons on the main form are re-enabled without any condition, whatever
          ' state earlier zooming left them in.
          frmMain.btnZoomIn.Enabled = True
          frmMain.btnZoomOut.Enabled = True
          frmMain.SendSystemMessage("", "", Nothing)
          Me.Cursor = Cursors.Default
        Case ManagedMapsNode
          Me.Cursor = Cursors.WaitCursor
          ' A tile node is looked up through its parent's key, which finds the map that owns it;
          ' the remaining steps repeat the map case.
          Dim tParent As Crownwood.DotNetMagic2005.Controls.Node = tNode.Parent
          Dim ThisMap As cMap = FindMap(tParent.Key)
          MapScreen.ZoomFactor = ThisMap.ZoomFactor
          MapScreen.ZoomStep = GetZoomStep(ThisMap.CrdSysId, ThisMap.ZoomFactor)
          CalculateMapScreenCoordinates()
          RedrawScreen(True, True, True, True, True)
          frmMain.btnZoomIn.Enabled = True
          frmMain.btnZoomOut.Enabled = True
          frmMain.SendSystemMessage("", "", Nothing)
          Me.Cursor = Cursors.Default
      End Select
    End If
  End Sub

  ''' <summary>
  ''' Unloading is allowed only when the first selected node is a map. The confirmation defaults to
  ''' No (Button2).
  ''' </summary>
  Private Sub btnLMapsUnload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLMapsUnload.Click
    If treeMaps.SelectedNodes.Count < 1 Then
      MessageBox.Show(GetLanguageValue(91, "", "", "", "", "", "", ""), goPublic.Script.ThisModule + GetLanguageValue(93, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Warning)
    Else
      Dim tNode As Crownwood.DotNetMagic2005.Controls.Node = treeMaps.SelectedNodes(0)
      Select Case tNode.Tag
        Case CategoryNode
          Dim Result As DialogResult = MessageBox.Show(GetLanguageValue(94, "", "", "", "", "", "", ""), goPublic.Script.ThisModule + GetLanguageValue(93, "", "", "", "", "", "", ""), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
          If Result = DialogResult.Yes Then
            Me.Cursor = Cursors.WaitCursor
            Dim iErrors As Integer = 0
            ' Every selected node's key is passed to UnloadMap, not just the first one. A negative
            ' return counts as a failure, and failures are reported in a single message after the
            ' loop.
            For iIndex As Integer = 0 To treeMaps.SelectedNodes.Count - 1
              tNode = treeMaps.SelectedNodes(iIndex)
              If UnloadMap(tNode.Key, False, False) < 0 Then iErrors += 1
            Next
            ' The coordinate-system menu, the tree and the mini maps menu are rebuilt before the
            ' redraw, after all unloads have finished.
            frmMain.CreateDisplayCrdSysMenu(False)
            PopulateLoadedMaps("", True)
            PopulateMiniMapsMenu()
            RedrawScreen(True, True, True, True, True)
            If iErrors > 0 Then MessageBox.Show(GetLanguageValue(95, "", "", "", "", "", "", ""), goPublic.Script.ThisModule + GetLanguageValue(93, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Cursor = Cursors.Default
          End If
        Case ManagedMapsNode
          MessageBox.Show(GetLanguageValue(91, "", "", "", "", "", "", ""), goPublic.Script.ThisModule + GetLanguageValue(93, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Warning)
      End Select
    End If
  End Sub

  ''' <summary>
  ''' One handler serves both buttons, and sender.Name (late-bound) picks the direction. The node's
  ''' Index is used directly as a LoadedMaps index, so tree order must match list order. For
  ''' example, Up on index 2 swaps LoadedMaps(2) with LoadedMaps(1).
  ''' </summary>
  Private Sub btnLMapsMove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLMapsMoveUp.Click, btnLMapsMoveDown.Click
    If treeMaps.SelectedNodes.Count < 1 Then
      MessageBox.Show(GetLanguageValue(91, "", "", "", "", "", "", ""), goPublic.Script.ThisModule + GetLanguageValue(92, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Warning)
    Else
      Dim tNode As Crownwood.DotNetMagic2005.Controls.Node = treeMaps.SelectedNodes(0)
      Select Case tNode.Tag
        Case CategoryNode
          Me.Cursor = Cursors.WaitCursor
          Dim iFrom As Integer = -1
          Dim iTo As Integer = -1
          Dim FromMap As cMap = Nothing
          Dim ToMap As cMap = Nothing
          Select Case sender.Name
            Case "btnLMapsMoveUp"
              iFrom = tNode.Index
              iTo = tNode.Index - 1
              FromMap = LoadedMaps(iFrom)
              ToMap = LoadedMaps(iTo)
              LoadedMaps(iFrom) = ToMap
              LoadedMaps(iTo) = FromMap
            Case "btnLMapsMoveDown"
              iFrom = tNode.Index
              iTo = tNode.Index + 1
              FromMap = LoadedMaps(iFrom)
              ToMap = LoadedMaps(iTo)
              LoadedMaps(iFrom) = ToMap
              LoadedMaps(iTo) = FromMap
          End Select
          ' FromMap is the map that was moved, and its key is passed here, whereas unloading
          ' passes an empty string.
          PopulateLoadedMaps(FromMap.Key, False)
          PopulateMiniMapsMenu()
          RedrawScreen(True, True, True, True, True)
          Me.Cursor = Cursors.Default
        Case ManagedMapsNode
          MessageBox.Show(GetLanguageValue(91, "", "", "", "", "", "", ""), goPublic.Script.ThisModule + GetLanguageValue(92, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Warning)
      End Select
    End If
  End Sub

  Private Sub btnLMapsProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLMapsProperties.Click
    ' When the panel is about to collapse, focus is first moved to tabLoadedMaps.
    If btnLMapsProperties.Checked Then tabLoadedMaps.Focus()
    btnLMapsProperties.Checked = Not btnLMapsProperties.Checked
    ' The panel is shown exactly while the button is checked.
    scLMapsMain.Panel2Collapsed = Not btnLMapsProperties.Checked
  End Sub

  ''' <summary>
  ''' Process.Start hands the legend path to the shell, which opens it with its associated
  ''' application. On failure the error is logged and a message is shown. The cursor is reset in
  ''' both outcomes.
  ''' </summary>
  Private Sub btnLMapsMapLegend_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLMapsMapLegend.Click
    If treeMaps.SelectedNodes.Count < 1 Then
      MessageBox.Show(GetLanguageValue(91, "", "", "", "", "", "", ""), goPublic.Script.ThisModule + GetLanguageValue(1280, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Warning)
    Else
      Dim tNode As Crownwood.DotNetMagic2005.Controls.Node = treeMaps.SelectedNodes(0)
      Select Case tNode.Tag
        Case CategoryNode
          Me.Cursor = Cursors.WaitCursor
          Dim ThisMap As cMap = FindMap(tNode.Key)
          Try
            Process.Start(ThisMap.MapLegendPath)
          Catch exc As Exception
            LogError(goPublic.Script.ThisModule, goPublic.Script.ThisFunction, "Starting", "", "", exc.Message, ThisMap.MapLegendPath, False)
            MessageBox.Show(GetLanguageValue(1281, "", "", "", "", "", "", ""), goPublic.Script.ThisModule + GetLanguageValue(1280, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Error)
          End Try
          Me.Cursor = Cursors.Default
        Case ManagedMapsNode
          MessageBox.Show(GetLanguageValue(91, "", "", "", "", "", "", ""), goPublic.Script.ThisModule + GetLanguageValue(1280, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Warning)
      End Select
    End If
  End Sub

  Private Sub btnLMapsUMaps_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLMapsUMaps.Click
    btnLMapsUMaps.Checked = Not btnLMapsUMaps.Checked
    ' The user maps panel is shown exactly while the button is checked.
    scLMapsUMaps.Panel2Collapsed = Not btnLMapsUMaps.Checked
  End Sub

  Private Sub lstUserMaps_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstUserMaps.DoubleClick
    ' Double-clicking a user map runs the same EditUserMap routine, passing on the original sender
    ' and arguments.
    EditUserMap(sender, e)
  End Sub

  Private Sub btnLMapsDrawMapsTilesAreas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLMapsDrawMapsTilesAreas.Click
    btnLMapsDrawMapsTilesAreas.Checked = Not btnLMapsDrawMapsTilesAreas.Checked
    ' The toggle is stored in Settings so the drawing code can read it, and only the first and
    ' last redraw flags are set.
    Settings.DrawMapsTilesAreas = btnLMapsDrawMapsTilesAreas.Checked
    RedrawScreen(True, False, False, False, True)
  End Sub

  Private Sub propMaps_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles propMaps.PropertyValueChanged
    ' Changes are routed by the localized category text. InStr > 1 requires that text to occur
    ' after the first character, so a category that begins with it (InStr = 1) does not match.
    ' User map changes rebuild the list and keep the current index, display categories redraw, and
    ' any other change triggers a redraw only for DrawMapsTilesAreas.
    If InStr(e.ChangedItem.PropertyDescriptor.Category, GetLanguageValue(146, "", "", "", "", "", "", ""), CompareMethod.Text) > 1 Then
      ' User Maps
      PopulateUserMaps(lstUserMaps.SelectedIndex)
      Exit Sub
    ElseIf InStr(e.ChangedItem.PropertyDescriptor.Category, GetLanguageValue(151, "", "", "", "", "", "", ""), CompareMethod.Text) > 1 Then
      ' Display
      RedrawScreen(True, False, False, False, True)
      Exit Sub
    ElseIf InStr(e.ChangedItem.PropertyDescriptor.Category, GetLanguageValue(1439, "", "", "", "", "", "", ""), CompareMethod.Text) > 1 Then
      RedrawScreen(True, False, False, False, True)
      Exit Sub
    Else
      Select Case e.ChangedItem.PropertyDescriptor.Name
        Case "DrawMapsTilesAreas"
          RedrawScreen(True, False, False, False, True)
      End Select
    End If
  End Sub

#Region "User Maps"

  ''' <summary>
  ''' Rebuilds the user maps list from UserMaps. SelectedIndex is kept only if it lies within range;
  ''' otherwise lIndex stays -1 and nothing is selected. For example, 5 with three maps gives -1.
  ''' SelectUserMap then runs whether or not anything is selected.
  ''' </summary>
  Public Sub PopulateUserMaps(ByVal SelectedIndex As Integer)
    Me.Cursor = Cursors.WaitCursor
    SetInfoText(GetLanguageValue(1121, "", "", "", "", "", "", ""), False)
    SetProgressBar(0, UserMaps.Count - 1, 0, False)

    lstUserMaps.Items.Clear()
    ' The grid is cleared together with the list, so it cannot keep showing an object from the old
    ' list.
    propMaps.SelectedObject = Nothing

    Dim lIndex As Integer = -1
    Dim oMap As cUserMap = Nothing
    For iIndex As Integer = 0 To UserMaps.Count - 1
      oMap = UserMaps(iIndex)
      lstUserMaps.Items.Add(oMap)
      If SelectedIndex = iIndex Then lIndex = iIndex
    Next
    If lstUserMaps.Items.Count > 0 Then lstUserMaps.SelectedIndex = lIndex
    SelectUserMap()
    ' The info text and progress bar are reset once the list is complete.
    SetInfoText("", True)
    SetProgressBar(0, 0, 0, True)
    Me.Cursor = Cursors.Default
  End Sub

#End Region
#End Region


  ' The Tags of the maps tree's nodes: a map node's (GetType(cMap).Name) and a tile node's, as
  ' PopulateLoadedMaps and frmExplorer.FileContentLoadedMaps set and read them.
  Private Const CategoryNode As String = "cMap"
  Private Const ManagedMapsNode As String = "cMapTile"
End Class
