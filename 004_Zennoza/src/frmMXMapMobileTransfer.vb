' Lets the user choose which raster maps, and which tiles of them, go to one mobile device,
' showing them in two trees: maps not on the device and maps on it. On load, the form fills the
' left tree, pulls the device's current sync file from the exchange service, unpacks it and moves
' every node whose key appears there into the right tree. The Add and Remove buttons move selected
' roots or tiles between the trees through shared helpers that match top-level nodes by key. Sync
' serializes the right tree into a gzip-compressed list and pushes it back for the device.
Imports System.IO
Imports System.IO.Compression
Imports VeldaRix

Public Class frmMXMapMobileTransfer

    ''' <summary>
    ''' Exchange service client, created once per form in the constructor and used by both the pull
    ''' on load and the push on sync.
    ''' </summary>
    Private mSyncService As com.braririo.exchange.QuoExchangeService
    ''' <summary>
    ''' Device identifier sent with every pull and push call.
    ''' </summary>
    Private mDeviceId As String = ""
    Private mDeviceName As String = ""

    Public Sub New(ByVal device_id As String, ByVal device_name As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        mDeviceId = device_id
        mDeviceName = device_name
        mSyncService = New com.braririo.exchange.QuoExchangeService

    End Sub
    ''' <summary>
    ''' Builds the left tree from the loaded maps, then reads the device file and moves the entries
    ''' it already lists into the right tree.
    ''' </summary>
    Private Sub frmMXMapMobileTransfer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim i As Int32
        Dim l As cMap

        For i = 0 To goPublic.LoadedMaps.Count - 1
            l = goPublic.LoadedMaps.Item(i)
            ' Only these two map classes are listed; every other loaded map is skipped.
            If l.GetType Is GetType(cMxRasterMap_v2) Or l.GetType Is GetType(cQuoMap) Then

                Dim n As New Crownwood.DotNetMagic2005.Controls.Node(l.Name)
                n.CheckStates = Crownwood.DotNetMagic2005.Controls.NodeCheckStates.None
                n.Tooltip = l.Note
                n.Key = l.Key
                n.Tag = "map"
                n.Checked = l.Visible
                ' Inactive maps are coloured blue when their subscription exists and is valid, and
                ' red when it is invalid or missing, with the reason added to the tooltip on a new
                ' line.
                If Not l.Activated Then
                    If l.Subscription.Exists Then
                        If l.Subscription.IsValid Then
                            n.ForeColor = Color.Blue
                        Else
                            n.ForeColor = Color.Red
                        End If
                        n.Tooltip &= " " & Chr(10) & l.Subscription.ToString
                    Else
                        n.ForeColor = Color.Red
                        n.Tooltip &= " " & Chr(10) & goPublic.GetLanguageValue(1160, "", "", "", "", "", "", "")
                    End If
                End If

                TreeMapsNotOnDevice.Nodes.Add(n)
                ' The map adds its own tile child nodes under this root, so later code can tell
                ' tiled maps (with children) from plain ones.
                l.PopulateMapTiles(n)
                n.Expanded = False
            End If


        Next
        Dim l2_dev As Object = ""
        Dim l3 As Byte() = Nothing
        Dim ret_boolean As Boolean = False

        ' If the pull throws, the exception is swallowed and ret_boolean stays False, so both
        ' trees keep their initial state.
        Try
            Dim l1_dev As String = goPublic.Script.UserName
            ret_boolean = mSyncService.PullSyncFile(l1_dev, goPublic.Script.Password, Me.mDeviceId, l2_dev, l3)
        Catch ex As Exception
        End Try

        ' Collects the keys the device already holds: whole map keys from "mobrep" entries and
        ' tile keys from the other entries.
        Dim lStrezeniSkeleton As New List(Of String)
        If ret_boolean Then
            Dim lMemoryStream As New MemoryStream
            Dim gzipStream As New GZipStream(New MemoryStream(l3), CompressionMode.Decompress)
            Dim bytesWritten As Integer = 0
            Dim bytesNum As Integer = 0
            Dim bufferLen As Integer = 4096
            Dim buffer(bufferLen - 1) As Byte
            ' Gunzips the downloaded bytes into memory in 4096-byte chunks until Read returns
            ' zero, then rewinds so the reader starts at the count.
            Do
                bytesNum = gzipStream.Read(buffer, 0, bufferLen)
                If bytesNum > 0 Then
                    lMemoryStream.Write(buffer, 0, bytesNum)
                End If
            Loop While bytesNum > 0

            lMemoryStream.Seek(0, SeekOrigin.Begin)

            Dim vBinaryReader As New BinaryReader(lMemoryStream)
            ' The payload is an Int32 entry count followed by entries of three strings each; only
            ' the first string of each entry is used.
            Dim noOfFileHeads As Object = vBinaryReader.ReadInt32
            For i = 0 To noOfFileHeads - 1 Step 1
                Dim NotSeenFile As String = vBinaryReader.ReadString

                ' If a "mobrep" entry has no "[", PropsArray(1) throws, and the empty Catch drops
                ' that entry.
                If NotSeenFile.StartsWith("mobrep") Then
                    ' For example "mobrep[abc" splits into "mobrep" and "abc", so "abc" is
                    ' recorded as a map key.
                    Dim PropsArray As String() = NotSeenFile.Split("[")
                    Try
                        lStrezeniSkeleton.Add(PropsArray(1))
                    Catch ex As Exception

                    End Try

                ElseIf NotSeenFile <> "geocode" Then
                    lStrezeniSkeleton.Add(NotSeenFile)
                End If

                ' These two strings are read only to advance the reader to the next entry.
                Dim noOfTileFiles_Dev_ = vBinaryReader.ReadString
                Dim lastTileFile_Dev_ = vBinaryReader.ReadString
            Next
        End If

        '----------------

        Dim MovingFromOnDeviceList As New List(Of Crownwood.DotNetMagic2005.Controls.Node)
        Dim AddMapToOnDeviceList As New List(Of Crownwood.DotNetMagic2005.Controls.Node)
        Dim RegionsOnDeviceList As New List(Of Crownwood.DotNetMagic2005.Controls.Node)
        ' Maps with no tile children are matched on their own key; tiled maps are matched tile by
        ' tile, and each matching tile is copied into the right tree.
        For Each nm As Crownwood.DotNetMagic2005.Controls.Node In TreeMapsNotOnDevice.Nodes
            Dim l_topm As cMap = goPublic.FindMap(nm.Key)
            ' Nodes whose map can no longer be found are left in place.
            If l_topm Is Nothing Then Continue For
            If nm.Nodes.Count = 0 Then
                For Each strSkelet As String In lStrezeniSkeleton
                    If nm.Key = strSkelet Then
                        AddMapToOnDeviceList.Add(nm)
                    End If
                Next
            Else
                For Each lnodd As Crownwood.DotNetMagic2005.Controls.Node In nm.Nodes
                    For Each strSkelet As String In lStrezeniSkeleton
                        If lnodd.Key = strSkelet Then
                            moveAddChildToDestination(lnodd, TreeMapsNotOnDevice, TreeMapsOnDevice)
                            MovingFromOnDeviceList.Add(lnodd)
                            RegionsOnDeviceList.Add(nm)
                        End If
                    Next
                Next
            End If
        Next
        ' Removals are done after the loops because changing nm.Nodes while it is being enumerated
        ' would break the For Each. The two lists are filled in step, so index i pairs a tile with
        ' its parent; a parent emptied of tiles is removed from the left tree.
        For i = 0 To MovingFromOnDeviceList.Count - 1
            RegionsOnDeviceList(i).Nodes.Remove(MovingFromOnDeviceList(i))
            If RegionsOnDeviceList(i).Nodes.Count = 0 Then
                TreeMapsNotOnDevice.Nodes.Remove(RegionsOnDeviceList(i))
            End If
        Next
        ' Whole maps are moved only after the loop over TreeMapsNotOnDevice.Nodes has finished,
        ' for the same enumeration reason.
        For Each mapom As Crownwood.DotNetMagic2005.Controls.Node In AddMapToOnDeviceList
            MoveNodeToDestination(mapom, TreeMapsNotOnDevice, TreeMapsOnDevice)
        Next
        TreeMapsNotOnDevice.Refresh()
        TreeMapsOnDevice.Refresh()

    End Sub
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        MoveNodesToDestination(TreeMapsNotOnDevice, TreeMapsOnDevice)
    End Sub
    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        MoveNodesToDestination(TreeMapsOnDevice, TreeMapsNotOnDevice)
    End Sub
    ''' <summary>
    ''' Roots move through MoveNodeToDestination and tiles through moveChildToDestination, so a lone
    ''' tile arrives under a root with its map's key.
    ''' </summary>
    Private Sub MoveNodesToDestination(ByVal Source As Crownwood.DotNetMagic2005.Controls.TreeControl, ByVal Dest As Crownwood.DotNetMagic2005.Controls.TreeControl)
        For Each n As Crownwood.DotNetMagic2005.Controls.Node In Source.SelectedNodes
            Dim p As Crownwood.DotNetMagic2005.Controls.Node = n.Parent
            If p Is Nothing Then
                MoveNodeToDestination(n, Source, Dest)
            Else
                moveChildToDestination(n, Source, Dest)
            End If
        Next
        Source.Refresh()
        Dest.Refresh()
    End Sub

    ''' <summary>
    ''' If Dest already has a root with this key, the children are copied into it and the source
    ''' root is dropped; otherwise the whole root moves, children included.
    ''' </summary>
    Private Sub MoveNodeToDestination(ByVal n As Crownwood.DotNetMagic2005.Controls.Node, ByVal Source As Crownwood.DotNetMagic2005.Controls.TreeControl, ByVal Dest As Crownwood.DotNetMagic2005.Controls.TreeControl)
        If IsNodeInDestination(n.Key, Dest) Then
            For Each cn As Crownwood.DotNetMagic2005.Controls.Node In n.Nodes
                moveAddChildToDestination(cn, Source, Dest)
            Next
            Source.Nodes.Remove(n)
        Else
            Source.Nodes.Remove(n)
            Dest.Nodes.Add(n)
        End If
    End Sub
    ''' <summary>
    ''' Moves the real tile node under the root with the same key in Dest, removing the source
    ''' parent once it has no tiles left.
    ''' </summary>
    Private Sub moveChildToDestination(ByVal n As Crownwood.DotNetMagic2005.Controls.Node, ByVal Source As Crownwood.DotNetMagic2005.Controls.TreeControl, ByVal Dest As Crownwood.DotNetMagic2005.Controls.TreeControl)
        Dim p As Crownwood.DotNetMagic2005.Controls.Node = n.Parent
        If IsNodeInDestination(p.Key, Dest) Then
            Dim NodeInDest As Crownwood.DotNetMagic2005.Controls.Node = GetNodeInDestination(p.Key, Dest)
            p.Nodes.Remove(n)
            If p.Nodes.Count = 0 Then
                Source.Nodes.Remove(p)
            End If
            NodeInDest.Nodes.Add(n)
        Else
            ' With no matching root yet, an empty copy of the parent is added and the call
            ' repeats; the second pass finds that copy, so it recurses only once.
            Dim cloned_node As Crownwood.DotNetMagic2005.Controls.Node = Me.getCloneNode(p, False)
            Dest.Nodes.Add(cloned_node)
            moveChildToDestination(n, Source, Dest)
        End If
    End Sub
    ''' <summary>
    ''' Unlike moveChildToDestination, this adds a childless copy of the tile and leaves the source
    ''' tree unchanged, so callers remove source nodes themselves.
    ''' </summary>
    Private Sub moveAddChildToDestination(ByVal child As Crownwood.DotNetMagic2005.Controls.Node, ByVal Source As Crownwood.DotNetMagic2005.Controls.TreeControl, ByVal Dest As Crownwood.DotNetMagic2005.Controls.TreeControl)
        Dim parent_node As Crownwood.DotNetMagic2005.Controls.Node = child.Parent
        If IsNodeInDestination(parent_node.Key, Dest) Then
            Dim NodeInDest As Crownwood.DotNetMagic2005.Controls.Node = GetNodeInDestination(parent_node.Key, Dest)
            Dim cloned_child As Object = getCloneNode(child, False)
            NodeInDest.Nodes.Add(cloned_child)

        Else
            Dim cloned_node As Crownwood.DotNetMagic2005.Controls.Node = Me.getCloneNode(parent_node, False)
            Dest.Nodes.Add(cloned_node)
            moveAddChildToDestination(child, Source, Dest)
        End If
    End Sub
    ''' <summary>
    ''' The key is set again on the copy so that key lookups find the copy; with keepChildren False
    ''' the copy is an empty root or leaf.
    ''' </summary>
    Private Function getCloneNode(ByVal sourceNode As Crownwood.DotNetMagic2005.Controls.Node, ByVal keepChildren As Boolean) As Crownwood.DotNetMagic2005.Controls.Node
        Dim m_Clone As Crownwood.DotNetMagic2005.Controls.Node = CType(sourceNode.Clone(), Crownwood.DotNetMagic2005.Controls.Node)
        m_Clone.Key = sourceNode.Key
        If Not keepChildren Then
            m_Clone.Nodes.Clear()
        End If
        Return m_Clone
    End Function


    ''' <summary>
    ''' Searches only top-level nodes, so tile keys are never found here, only map keys.
    ''' </summary>
    Private Function IsNodeInDestination(ByVal NodeKey As String, ByVal TvControl As Crownwood.DotNetMagic2005.Controls.TreeControl) As Boolean
        Dim result As Boolean = False
        For Each n0 As Crownwood.DotNetMagic2005.Controls.Node In TvControl.Nodes
            If NodeKey = n0.Key Then
                result = True
                Exit For
            End If
        Next
        Return result
    End Function
    Private Function GetNodeInDestination(ByVal NodeKey As String, ByVal TvControl As Crownwood.DotNetMagic2005.Controls.TreeControl) As Crownwood.DotNetMagic2005.Controls.Node
        For Each n0 As Crownwood.DotNetMagic2005.Controls.Node In TvControl.Nodes
            If NodeKey = n0.Key Then
                Return n0
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Writes the right tree as an Int32 count followed by string pairs, compresses it and pushes
    ''' it; any failure shows an error and is logged.
    ''' </summary>
    Private Sub btnSync_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSync.Click

        If MessageBox.Show("Sinhroniziram mape na napravi?", Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.No Then
            Return
        End If

        Me.Cursor = Cursors.WaitCursor

        Try

            Using mbs As New MemoryStream
                Using bw As New BinaryWriter(mbs)
                    Using ms As New MemoryStream
                        Using cs As New GZipStream(ms, CompressionMode.Compress)

                            ' Placeholder for the entry count, written again at offset 0 once the
                            ' pairs have been counted.
                            bw.Write(0)
                            Dim iter As Int32 = 0

                            For Each n1 As Crownwood.DotNetMagic2005.Controls.Node In TreeMapsOnDevice.Nodes
                                Dim l As cMap = goPublic.FindMap(n1.Key)
                                Dim strList As ArrayList = l.GetMapHeaderFiles
                                ' Each header file becomes a ("geocode", file name) pair and is
                                ' counted as one entry.
                                For Each f_h As String In strList
                                    bw.Write("geocode")
                                    bw.Write(Path.GetFileName(f_h))
                                    iter = iter + 1
                                Next
                                ' A map with no tile children is sent whole as "mobrep[" plus its
                                ' key with each path's file name, which the load code splits back
                                ' on "[".
                                If n1.Nodes.Count = 0 Then
                                    Dim qmsList As ArrayList = l.GetMapQmsPaths
                                    For Each q_h As String In qmsList
                                        bw.Write("mobrep[" + n1.Key)
                                        bw.Write(Path.GetFileName(q_h))
                                        iter = iter + 1
                                    Next
                                Else
                                    For Each n2 As Crownwood.DotNetMagic2005.Controls.Node In n1.Nodes
                                        ' Tile keys have a "|" separator, and the part after it is
                                        ' parsed as an integer; for example "abc|3" asks the map
                                        ' for the key of tile 3.
                                        Dim str As String() = n2.Key.ToString.Split("|")
                                        bw.Write(n2.Key)
                                        bw.Write(l.GetMapTileKey(Convert.ToInt32(str(1))))
                                        iter = iter + 1
                                    Next
                                End If
                            Next

                            bw.BaseStream.Seek(0, SeekOrigin.Begin)
                            bw.Write(iter)

                            ' The whole uncompressed buffer goes through the gzip stream, which is
                            ' closed before ms.ToArray so the compressed bytes are complete.
                            cs.Write(mbs.ToArray, 0, mbs.Length)
                            cs.Close()

                            Dim b1 As Byte() = ms.ToArray
                            Dim l4_dev As String = ""
                            ' On a False result, the service's message in l4_dev is raised as an
                            ' exception so that the Catch shows the error and logs it.
                            If Not mSyncService.PushSyncFile(goPublic.Script.UserName, goPublic.Script.Password, Me.mDeviceId, b1, l4_dev) Then
                                Throw New Exception(l4_dev)
                            End If

                            MessageBox.Show("Sinhronizacija uspela.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)

                        End Using
                    End Using
                End Using
            End Using

        Catch ex As Exception
            'Logging
            MessageBox.Show("Napaka pri sinhronizaciji.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            goPublic.LogError(goPublic.Script.UserId, goPublic.Script.ComputerId, "frmMXMapMobileTransfer", "btnSync_Click", 10, ex.Message, "", False)
        End Try

        ' Reached after both success and failure, so the wait cursor is always reset.
        Me.Cursor = Cursors.Default

    End Sub
End Class
