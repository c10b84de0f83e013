' Handlers for the explorer's maps tab, which centre the view on a loaded map or tile, load or
' save a scenario of loaded maps, and copy the files of selected maps and tiles to the path from
' GetQuoMobileXTPath. Map and tile nodes are told apart by their Tag against the constants in e. A
' tile node's parent is its map node, whose Key finds the cMap through goPublic.FindMap, and the
' tile's index comes from the tile node's own Key. The open and save dialogs share
' goPublic.Settings.LastFolderLoadedMapsScenario, so each starts in the folder last used by
' either. The transfer builds a list of cTransferFile items, checks their total size against the
' free space on the target drive, and only then hands the list to frmTransferMapsProgress.
Imports System.IO
Imports Crownwood.DotNetMagic.Docking
Imports Crownwood.DotNetMagic.Controls
Imports Crownwood.DotNetMagic.Common
Imports Zennoza.Script

Partial Public Class frmExplorer
    Inherits System.Windows.Forms.Form
#Region "TAB MAPS"
    Private Sub treeMaps_DoubleClick(ByVal sender As Object, ByVal args As System.EventArgs) Handles treeMaps.DoubleClick
        ' Only the first selected node is used, and with no selection a double-click does nothing.
        If Me.treeMaps.SelectedNodes.Count < 1 Then Exit Sub
        Dim nodeCrd As Crownwood.DotNetMagic2005.Controls.Node = Me.treeMaps.SelectedNodes.Item(0)
        ' Only tile nodes react here; a double-clicked map node is ignored, unlike the centre
        ' button, which also handles map nodes.
        Select Case nodeCrd.Tag
            Case e.ImageLoadedMapTile
                Me.Cursor = Cursors.WaitCursor
                Dim nodeMap As Crownwood.DotNetMagic2005.Controls.Node = nodeCrd.Parent
                Dim oMap As cMap = goPublic.FindMap(nodeMap.Key)
                ' The key must contain the separator so that parts(1) exists; for example "abc:3"
                ' gives CenterMapTile("abc", 3), and Val turns a non-numeric second part into 0.
                Dim parts() As String = Split(nodeCrd.Key, e.NODESEPARATOR, -1, CompareMethod.Text)
                oMap.CenterMapTile(parts(0), CInt(Val(parts(1))))
                Me.Cursor = Cursors.Default
        End Select
    End Sub
    Private Sub treeMaps_NodeDrag(ByVal sender As Crownwood.DotNetMagic2005.Controls.TreeControl, ByVal args As Crownwood.DotNetMagic2005.Controls.StartDragEventArgs) Handles treeMaps.NodeDrag
        ' Every drag start is cancelled, so nodes can never be dragged out of or within the tree.
        args.Cancel = True
    End Sub

    Private Sub btnLMapsOpen_Click(ByVal sender As Object, ByVal args As System.EventArgs) Handles btnLMapsOpen.Click
        Dim dlg As New OpenFileDialog
        dlg.Title = goPublic.GetLanguageValue(1282, "", "", "", "", "", "", "")
        ' The same filter entry, 1284, is used by the save dialog, so both offer the same file
        ' types.
        dlg.Filter = goPublic.GetLanguageValue(1284, "", "", "", "", "", "", "")
        dlg.InitialDirectory = goPublic.Settings.LastFolderLoadedMapsScenario
        ' RestoreDirectory is turned on only when the remembered folder no longer exists.
        dlg.RestoreDirectory = Not IO.Directory.Exists(goPublic.Settings.LastFolderLoadedMapsScenario)
        If dlg.ShowDialog = DialogResult.OK Then
            ' The folder is remembered as soon as a file is chosen, so it is updated even if the
            ' load then fails.
            goPublic.Settings.LastFolderLoadedMapsScenario = System.IO.Path.GetDirectoryName(dlg.FileName)
            goPublic.RefreshWindows()
            goPublic.SetMouseCursor(Cursors.WaitCursor)
            goPublic.SetInfoText(goPublic.GetLanguageValue(1288, "", "", "", "", "", "", ""), False)

            ' After a successful load the coordinate-system menu, loaded-maps tree, mini-maps menu
            ' and user maps are rebuilt before one full redraw; a failed load only shows an error
            ' box.
            If goPublic.MapScreen.OpenLoadedMapsScenario(dlg.FileName) Then
                frmMain.CreateDisplayCrdSysMenu(False)
                PopulateLoadedMaps("", True)
                PopulateMiniMapsMenu()
                PopulateUserMaps(-1)
                goPublic.RedrawScreen(True, True, True, True, True)
            Else
                MessageBox.Show(goPublic.GetLanguageValue(1285, "", "", "", "", "", "", ""), goPublic.Script.LabelQuo + goPublic.GetLanguageValue(1287, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            ' The info text and cursor are reset on both outcomes of the load.
            goPublic.SetInfoText("", True)
            goPublic.SetMouseCursor(Cursors.Default)
        End If
        ' The dialog is disposed whether or not the user confirmed it.
        dlg.Dispose()
    End Sub

    Private Sub btnLMapsSave_Click(ByVal sender As Object, ByVal args As System.EventArgs) Handles btnLMapsSave.Click
        Dim dlg As New SaveFileDialog
        dlg.Title = goPublic.GetLanguageValue(1283, "", "", "", "", "", "", "")
        dlg.Filter = goPublic.GetLanguageValue(1284, "", "", "", "", "", "", "")
        dlg.OverwritePrompt = True
        dlg.InitialDirectory = goPublic.Settings.LastFolderLoadedMapsScenario
        dlg.RestoreDirectory = Not IO.Directory.Exists(goPublic.Settings.LastFolderLoadedMapsScenario)
        If dlg.ShowDialog = DialogResult.OK Then
            ' Writes the same setting as the open dialog, so the next open starts in the folder
            ' just saved to.
            goPublic.Settings.LastFolderLoadedMapsScenario = System.IO.Path.GetDirectoryName(dlg.FileName)
            goPublic.RefreshWindows()
            goPublic.SetMouseCursor(Cursors.WaitCursor)
            goPublic.SetInfoText(goPublic.GetLanguageValue(1289, "", "", "", "", "", "", ""), False)

            ' Only a failed save is reported; nothing is refreshed after the save.
            If goPublic.MapScreen.SaveLoadedMapsScenario(dlg.FileName) = False Then
                MessageBox.Show(goPublic.GetLanguageValue(1286, "", "", "", "", "", "", ""), goPublic.Script.LabelQuo + goPublic.GetLanguageValue(1287, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            goPublic.SetInfoText("", True)
            goPublic.SetMouseCursor(Cursors.Default)
        End If
        dlg.Dispose()
    End Sub


    Private Sub btnLMapsTransferMaps_Click(sender As Object, args As EventArgs) Handles btnLMapsTransferMaps.Click
        ' An empty path shows an error box and writes a log entry, and nothing is collected or
        ' copied.
        Dim QmxtPath As String = goPublic.GetQuoMobileXTPath
        If QmxtPath = "" Then
            MessageBox.Show(goPublic.GetLanguageValue(596, "", "", "", "", "", "", ""), goPublic.Script.LabelQuo + goPublic.GetLanguageValue(1604, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Error)
            goPublic.LogError(goPublic.Script.LabelQuo, goPublic.Script.LogFilename, "frmExplorer", "btnLMapsTransferMaps_Click", "GetQuoMobileXTPath", "QuoMobile XT path not found", "", False)
        Else
            If Me.treeMaps.SelectedNodes.Count < 1 Then
                MessageBox.Show(goPublic.GetLanguageValue(1605, "", "", "", "", "", "", ""), goPublic.Script.LabelQuo + goPublic.GetLanguageValue(1604, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                Me.Cursor = Cursors.WaitCursor
                goPublic.SetInfoText(goPublic.GetLanguageValue(1607, "", "", "", "", "", "", ""), False)
                Dim alFiles As New ArrayList
                ' All selected nodes are visited, so map nodes and tile nodes can be mixed in one
                ' transfer.
                For Each nodeMap As Crownwood.DotNetMagic2005.Controls.Node In Me.treeMaps.SelectedNodes
                    Select Case nodeMap.Tag
                        Case e.ImageLoadedQmsMap
                            Dim oMap As cMap = goPublic.FindMap(nodeMap.Key)
                            ' Maps lacking either QmxtMapSetId or QmxtMapSetFolder contribute no
                            ' files and give no message of their own.
                            If oMap.QmxtMapSetId <> "" And oMap.QmxtMapSetFolder <> "" Then
                                Dim alMapQmsPaths As ArrayList = oMap.GetMapQmsPaths
                                For Each strFullPath As String In alMapQmsPaths
                                    ' Every QMS file of the map goes into the map set's folder
                                    ' under the target path.
                                    alFiles.Add(New cTransferFile(strFullPath, QmxtPath, oMap.QmxtMapSetFolder, ""))
                                Next
                            End If
                        Case e.ImageLoadedMapTile
                            Dim nodeQmsMap As Crownwood.DotNetMagic2005.Controls.Node = nodeMap.Parent
                            Dim oMap As cMap = goPublic.FindMap(nodeQmsMap.Key)
                            If oMap.QmxtMapSetId <> "" And oMap.QmxtMapSetFolder <> "" Then
                                Dim parts() As String = Split(nodeMap.Key, e.NODESEPARATOR, -1, CompareMethod.Text)
                                ' The tile index is read from the key as in the double-click
                                ' handler, and a tile whose path comes back empty is skipped.
                                Dim strFullPath As String = oMap.GetMapTileQmsPath(CInt(Val(parts(1))))
                                If Not strFullPath = "" Then alFiles.Add(New cTransferFile(strFullPath, QmxtPath, oMap.QmxtMapSetFolder, ""))
                            End If
                    End Select
                Next

                'Make sure there is enough space to copy everything over
                Dim lTotalSize As Long = 0
                ' The total is the sum of each source file's length; for example files of 4 MB and
                ' 6 MB give 10 MB.
                Dim oFi As System.IO.FileInfo = Nothing
                If alFiles.Count > 0 Then
                    For Each tf As cTransferFile In alFiles
                        oFi = New System.IO.FileInfo(tf.Src)
                        lTotalSize += oFi.Length
                    Next
                End If
                ' Progress text and cursor are reset before any message box, so none appears with
                ' the wait cursor still showing.
                goPublic.SetInfoText("", False)
                Me.Cursor = Cursors.Default
                ' An empty list, meaning no selected node yielded a file, gets message 1606 rather
                ' than an empty transfer.
                If alFiles.Count < 1 Then
                    MessageBox.Show(goPublic.GetLanguageValue(1606, "", "", "", "", "", "", ""), goPublic.Script.LabelQuo + goPublic.GetLanguageValue(1604, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    'Check if there is enough space on the disk
                    Dim Root As String = System.IO.Path.GetPathRoot(QmxtPath)
                    ' The free space is read for the drive holding the target path; if 10 MB is
                    ' needed and 8 MB is free, message 1609 is shown and nothing is copied.
                    Dim di As New IO.DriveInfo(Root)
                    If lTotalSize > di.AvailableFreeSpace Then
                        MessageBox.Show(goPublic.GetLanguageValue(1609, "", "", "", "", "", "", ""), goPublic.Script.LabelQuo + goPublic.GetLanguageValue(1604, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Else
                        ' The progress dialog is given the target path and file list, shown
                        ' modally with the main form as owner, and disposed once it closes.
                        Dim dlg As New frmTransferMapsProgress
                        dlg.QmxtPath = QmxtPath
                        dlg.TransferFiles = alFiles
                        dlg.ShowDialog(goPublic.GetMainForm)
                        dlg.Dispose()
                        dlg = Nothing
                    End If

                End If
            End If
        End If
    End Sub

    Private Sub btnLMapsCenterMap_Click(ByVal sender As Object, ByVal args As System.EventArgs) Handles btnLMapsCenterMap.Click
        ' With nothing selected, message 91 with caption 96 is shown before anything else.
        If Me.treeMaps.SelectedNodes.Count < 1 Then
            MessageBox.Show(goPublic.GetLanguageValue(91, "", "", "", "", "", "", ""), goPublic.Script.LabelQuo + goPublic.GetLanguageValue(96, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        Dim nodeCrd As Crownwood.DotNetMagic2005.Controls.Node = Me.treeMaps.SelectedNodes.Item(0)
        Select Case nodeCrd.Tag
            ' A map node centres on its Xc and Yc in its own coordinate system, as set by
            ' oMap.CrdSysId.
            Case e.ImageLoadedQmsMap
                Me.Cursor = Cursors.WaitCursor
                Dim oMap As cMap = goPublic.FindMap(nodeCrd.Key)
                ' Centering happens only when both centre coordinates differ from
                ' goPublic.DefaultEmptyValue. Otherwise the click does nothing.
                If Not (oMap.Xc = goPublic.DefaultEmptyValue) And Not (oMap.Yc = goPublic.DefaultEmptyValue) Then
                    goPublic.CenterMap(oMap.CrdSysId, oMap.Xc, oMap.Yc, True)
                End If
                Me.Cursor = Cursors.Default
            ' A tile node is handled exactly as in treeMaps_DoubleClick, through its parent map
            ' and the index in its key.
            Case e.ImageLoadedMapTile
                Me.Cursor = Cursors.WaitCursor
                Dim nodeMap As Crownwood.DotNetMagic2005.Controls.Node = nodeCrd.Parent
                Dim oMap As cMap = goPublic.FindMap(nodeMap.Key)
                Dim parts() As String = Split(nodeCrd.Key, e.NODESEPARATOR, -1, CompareMethod.Text)
                oMap.CenterMapTile(parts(0), CInt(Val(parts(1))))
                Me.Cursor = Cursors.Default
        End Select
    End Sub
#End Region

    ''' <summary>
    ''' The Tags of the maps tree's nodes (a map node's is GetType(cMap).Name, a tile node's
    ''' "cMapTile", as frmExplorer.FileContentLoadedMaps reads them) and the separator of a tile node's key before the
    ''' tile's index (":", as frmExplorer.FileContentLoadedMaps splits it).
    ''' </summary>
    Private NotInheritable Class e
        Public Const ImageLoadedQmsMap As String = "cMap"
        Public Const ImageLoadedMapTile As String = "cMapTile"
        Public Const NODESEPARATOR As String = ":"
    End Class
End Class
