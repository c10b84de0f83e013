Imports System.Drawing.Imaging
Imports System.Reflection
Imports System.Xml.XPath

''' <summary>
''' The tiled maps of the British National Grid: cMapOSAPI and cMapOSOS, opened from the Maps menu on
''' a definition made here. Their tile host is the map definition's DataFolder: it points at a stand-in on this
''' machine. The map view is 200 x 100 pixels.
''' </summary>
Public Class TileMapTests
    Implements IDisposable

    ' Each test leaves the shared map view and the download folder as it found them.
    Private ReadOnly View As New SavedView
    Private ReadOnly SavedDownloads As String
    Private ReadOnly Downloads As String = Path.Combine(Path.GetTempPath(), "h16tiles_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Dim P = BehindTheGate.Start()
        SavedDownloads = P.Settings.TempDownloadFolder
        Directory.CreateDirectory(Downloads)
        P.Settings.TempDownloadFolder = Downloads
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        View.Dispose()
        Dim P = BehindTheGate.Start()
        P.Settings.TempDownloadFolder = SavedDownloads
        Try
            Directory.Delete(Downloads, True)
        Catch ex As IOException
        End Try
    End Sub

    ''' <summary>The map read from its definition (cMap.ReadQPFile), as the program reads a map package's Map.xml.</summary>
    Private Shared Sub ReadDefinition(ByVal P As Zennoza.cPublic, ByVal M As Zennoza.cMap, ByVal Key As String, ByVal Fields As String, Optional ByVal CrdSysId As Integer = 800)
        Dim L As String = P.Settings.Language
        Dim Doc As New XPathDocument(New StringReader("<Map><Version>QUO</Version><Name" & L & ">" & Key & "</Name" & L & "><Key>" & Key & "</Key>" &
            "<CrdSysId>" & CrdSysId & "</CrdSysId><SuppCrdSysId>" & CrdSysId & "</SuppCrdSysId>" & Fields & "</Map>"))
        Dim Nav As XPathNavigator = Doc.CreateNavigator()
        Nav.MoveToFirstChild()
        M.ReadQPFile("", Path.GetTempPath(), Doc, Nav)
    End Sub

    Private Shared Sub CreateMapsMenu(ByVal P As Zennoza.cPublic)
        GetType(Zennoza.frmMain).GetMethod("CreateMapsMenu", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(P.frmMain, Nothing)
    End Sub

    ''' <summary>The map view drawn as RedrawScreen draws a loaded map that is activated or subscribed.</summary>
    Private Shared Function DrawView(ByVal P As Zennoza.cPublic, ByVal M As Zennoza.cMap, ByRef Drawn As Integer) As Bitmap
        Dim B As New Bitmap(200, 100, PixelFormat.Format32bppPArgb)
        Using g As Graphics = Graphics.FromImage(B)
            g.Clear(Color.White)
            With P.MapScreen
                Assert.True(M.DrawMap("", .ZoomFactor, .X1, .Y1, .X2, .Y2, CInt(.Xpix), CInt(.Ypix), g, False, True, False, Drawn))
            End With
        End Using
        Return B
    End Function

    ' The tile that covers E 220377 to 449753, N 917504 to 1146880 at the coarsest level (896 units a pixel), at
    ' column 2, row 1 of the grid; its neighbours in this view reach outside the grid's area (E 0 to 700000, N 0 to
    ' 1300000) and are never asked for. A view of 200 x 100 pixels at 1000 m a pixel shows it from pixel (50, 50).
    ' At the coarsest level a DataFolder of one address serves: GetTilesInArea takes the texts of finer levels from
    ' a list in DataFolder itself.
    Private Const TileFID As String = "FID-220377-917504-449753-1146880-256-256"
    Private Const TileFile As String = "0-220377-917504-449753-1146880.png"

    <Fact>
    Public Sub OSAPIMapOpensFromTheMapsMenuAndDrawsTheStandInsTiles()
        Dim P = MapTests.Started()
        Using Server As New TileServer
            Dim M As New Zennoza.cMapOSAPI
            ReadDefinition(P, M, "h16osapi", "<DataFolder>" & Server.Url & ".z./.x./.y./</DataFolder>")
            CreateMapsMenu(P)
            Dim Item = P.frmMain.GetMapMenuCommand("h16osapi")
            MapTests.SetView(P, 270377, 1146880, 1200, 800)
            Try
                ' In the map's own system the view keeps its centre and takes the map's zoom level.
                Item.OnClick(EventArgs.Empty)
                Assert.True(Item.Checked)
                Assert.Equal(800, P.MapScreen.CrdSysId)
                Assert.Equal(270377, P.MapScreen.Xc)
                Assert.Equal(1146880, P.MapScreen.Yc)
                Assert.Equal(1000, P.MapScreen.ZoomFactor)
                Dim Drawn As Integer
                Dim B As Bitmap = DrawView(P, M, Drawn)
                Assert.Equal({"/0/2/1/" & TileFID}, Server.Asked)
                Assert.Equal(1, Drawn)
                Assert.True(File.Exists(Path.Combine(Downloads, "OSAPI", TileFile)))
                ' 229,376 m wide: its left half (red) to pixel 164, its right half (blue) beyond.
                For Each Blank As Point In {New Point(49, 75), New Point(100, 49)}
                    Assert.Equal(Color.White.ToArgb, B.GetPixel(Blank.X, Blank.Y).ToArgb)
                Next
                Assert.Equal(Color.Red.ToArgb, B.GetPixel(51, 51).ToArgb)
                Assert.Equal(Color.Red.ToArgb, B.GetPixel(163, 75).ToArgb)
                Assert.Equal(Color.Blue.ToArgb, B.GetPixel(166, 75).ToArgb)
                Item.OnClick(EventArgs.Empty)
                Assert.False(P.IsMapLoaded("h16osapi"))
                Assert.Equal(0, P.TileBufferOSAPI.Count)
            Finally
                If P.IsMapLoaded("h16osapi") Then P.UnloadMap("h16osapi", True, False)
                P.Maps.Remove(M)
                CreateMapsMenu(P)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub OSMMapOpensFromTheMapsMenuAndDrawsTheStandInsTilesWhereTheyBelong()
        Dim P = MapTests.Started()
        Using Server As New TileServer
            Dim M As New Zennoza.cMapOSM
            ' The tile host is "a", "b" or "c" followed by DataFolder: here the user name of an address on this machine.
            ReadDefinition(P, M, "h16osm2", "<HeaderFile>h16osm2</HeaderFile><DataFolder>@" & Server.Url.Substring(7) & "</DataFolder>", 100)
            CreateMapsMenu(P)
            Dim Item = P.frmMain.GetMapMenuCommand("h16osm2")
            ' At zoom level 5 (0.04392 degrees a pixel) a tile is 11.25 degrees wide: longitude 0, where column 16
            ' begins, falls at pixel 50; latitude 52.4 lies within row 10 (N 49.02 to 55.78).
            MapTests.SetView(P, 2.196, 52.4, 0.04392, 100)
            Try
                Item.OnClick(EventArgs.Empty)
                Assert.True(P.IsMapLoaded("h16osm2"))
                Dim Drawn As Integer
                Dim B As Bitmap = DrawView(P, M, Drawn)
                Assert.Equal({"/5/15/10.png", "/5/16/10.png"}, Server.Asked)
                Assert.Equal(2, Drawn)
                Assert.True(File.Exists(Path.Combine(Downloads, "OSM", "h16osm2_5_16_10.png")))
                ' Column 15's right half (blue) to pixel 50, column 16's left half (red) to pixel 178, then its blue.
                For Each Y As Integer In {0, 50, 99}
                    Assert.Equal(Color.Blue.ToArgb, B.GetPixel(48, Y).ToArgb)
                    Assert.Equal(Color.Red.ToArgb, B.GetPixel(52, Y).ToArgb)
                    Assert.Equal(Color.Red.ToArgb, B.GetPixel(176, Y).ToArgb)
                    Assert.Equal(Color.Blue.ToArgb, B.GetPixel(180, Y).ToArgb)
                Next
            Finally
                If P.IsMapLoaded("h16osm2") Then P.UnloadMap("h16osm2", True, False)
                P.ResetTileBuffers()
                P.Maps.Remove(M)
                CreateMapsMenu(P)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub OSOSMapOpensFromTheMapsMenuAtItsCentreAndItsTileListStopsAtItsEmptyLevelLists()
        Dim P = MapTests.Started()
        Using Server As New TileServer
            Dim M As New Zennoza.cMapOSOS
            ReadDefinition(P, M, "h16osos", "<DataFolder>" & Server.Url & "{ZOOM}/{SERVER}</DataFolder>")
            CreateMapsMenu(P)
            Dim Item = P.frmMain.GetMapMenuCommand("h16osos")
            MapTests.SetView(P, -1.5, 52.5, 0.0005, 100)
            Try
                ' From another system the view moves to the map's centre, at the zoom band of its old zoom.
                Item.OnClick(EventArgs.Empty)
                Assert.True(Item.Checked)
                Assert.Equal(800, P.MapScreen.CrdSysId)
                Assert.Equal(350000, P.MapScreen.Xc)
                Assert.Equal(650000, P.MapScreen.Yc)
                Assert.Equal(1, P.MapScreen.ZoomFactor)
                ' CreateTileList's lists per level (tile sizes, folders, servers, extensions) stand empty in the
                ' code: no tile is listed or asked for.
                Assert.Throws(Of IndexOutOfRangeException)(Sub() DrawView(P, M, 0))
                Assert.Empty(Server.Asked)
                Item.OnClick(EventArgs.Empty)
                Assert.False(P.IsMapLoaded("h16osos"))
            Finally
                If P.IsMapLoaded("h16osos") Then P.UnloadMap("h16osos", True, False)
                P.Maps.Remove(M)
                CreateMapsMenu(P)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub OSAPITilesComeFromTheBufferThenTheDiskForNinetyDaysThenTheServerUnlessOffline()
        Dim P = MapTests.Started()
        Using Server As New TileServer
            Dim M As New Zennoza.cMapOSAPI
            ReadDefinition(P, M, "h16osapi2", "<DataFolder>" & Server.Url & "</DataFolder>")
            MapTests.SetView(P, 270377, 1146880, 1000, 800)
            Dim Cached As String = Path.Combine(Downloads, "OSAPI", TileFile)
            Assert.True(M.Load())
            Try
                Dim Drawn As Integer
                M.OfflineMode = True
                DrawView(P, M, Drawn)
                Assert.Equal(0, Drawn)
                M.OfflineMode = False
                DrawView(P, M, Drawn)
                Assert.Equal(1, Drawn)
                ' Offline, the tile comes from the buffer, and once the buffer is emptied, from the disk.
                M.OfflineMode = True
                DrawView(P, M, Drawn)
                P.ResetTileBuffers()
                DrawView(P, M, Drawn)
                Assert.Equal(3, Drawn)
                ' A tile kept longer than 90 days counts as missing.
                P.ResetTileBuffers()
                File.SetLastWriteTime(Cached, Date.Now.AddDays(-91))
                DrawView(P, M, Drawn)
                Assert.Equal(3, Drawn)
                ' A damaged tile on the disk is asked for again.
                M.OfflineMode = False
                File.WriteAllBytes(Cached, New Byte() {1, 2, 3})
                DrawView(P, M, Drawn)
                Assert.Equal(4, Drawn)
                Assert.Equal({"/" & TileFID, "/" & TileFID}, Server.Asked)
            Finally
                M.Unload()
                P.ResetTileBuffers()
                P.Maps.Remove(M)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub OSAPIMapWhoseTileFolderCannotBeMadeIsNotOpened()
        Dim P = MapTests.Started()
        Dim M As New Zennoza.cMapOSAPI
        ReadDefinition(P, M, "h16osapi3", "<DataFolder>http://127.0.0.1:9/</DataFolder>")
        CreateMapsMenu(P)
        Dim Item = P.frmMain.GetMapMenuCommand("h16osapi3")
        ' The download folder is a file.
        P.Settings.TempDownloadFolder = Path.Combine(Downloads, "file")
        File.WriteAllText(P.Settings.TempDownloadFolder, "")
        MapTests.SetView(P, 270377, 1146880, 1000, 800)
        Dim Told As Integer = BehindTheGate.MessageBoxTexts.Count
        Try
            Item.OnClick(EventArgs.Empty)
            Assert.False(Item.Checked)
            Assert.False(P.IsMapLoaded("h16osapi3"))
            Assert.Equal(Told + 1, BehindTheGate.MessageBoxTexts.Count)
        Finally
            If P.IsMapLoaded("h16osapi3") Then P.UnloadMap("h16osapi3", True, False)
            P.Maps.Remove(M)
            CreateMapsMenu(P)
        End Try
    End Sub

    ''' <summary>
    ''' Stand-in tile server on this machine: each tile it is asked for is a 256 x 256 PNG, red on its left half and
    ''' blue on its right. It keeps the paths that it was asked for.
    ''' </summary>
    Private NotInheritable Class TileServer
        Implements IDisposable

        Public ReadOnly Url As String
        Public ReadOnly Asked As New List(Of String)
        Private ReadOnly Listener As New Net.HttpListener
        Private ReadOnly Tile As Byte()

        Public Sub New()
            ' A port whose number holds neither 256 nor 896: cMapOSAPI puts its level's texts in their place.
            Do
                Dim Free As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
                Free.Start()
                Url = "http://127.0.0.1:" & CType(Free.LocalEndpoint, Net.IPEndPoint).Port & "/"
                Free.Stop()
            Loop While Url.Contains("256") OrElse Url.Contains("896")
            Using b As New Bitmap(256, 256), ms As New MemoryStream
                Using g As Graphics = Graphics.FromImage(b)
                    g.Clear(Color.Red)
                    g.FillRectangle(Brushes.Blue, 128, 0, 128, 256)
                End Using
                b.Save(ms, ImageFormat.Png)
                Tile = ms.ToArray
            End Using
            Listener.Prefixes.Add(Url)
            Listener.Start()
            Call New Threading.Thread(AddressOf Serve) With {.IsBackground = True}.Start()
        End Sub

        Private Sub Serve()
            Try
                Do
                    Dim c As Net.HttpListenerContext = Listener.GetContext()
                    SyncLock Asked
                        Asked.Add(c.Request.RawUrl)
                    End SyncLock
                    c.Response.ContentType = "image/png"
                    c.Response.ContentLength64 = Tile.Length
                    c.Response.OutputStream.Write(Tile, 0, Tile.Length)
                    c.Response.Close()
                Loop
            Catch ex As Exception
                ' Closed: the test is over.
            End Try
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Listener.Close()
        End Sub
    End Class

End Class
