Imports System.Drawing.Imaging
Imports System.Reflection
Imports System.Xml.XPath

''' <summary>
''' Raster maps of the Mx format, cMxRasterMap, opened from the Maps menu on files made
''' here in the layout its own readers read: the header (.mxm) and the tiles file (.mxt), each LZMA
''' packed and then encrypted by the program's own cSecurity with the map's EncPass, and a tile's
''' data file of encrypted images. The view is 200 x 100 pixels.
''' </summary>
Public Class RasterMapTests
    Implements IDisposable

    Private ReadOnly View As New SavedView
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "h16mx_" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar

    Public Sub New()
        QuoMapTests.SetView(MapTests.Started())
        Directory.CreateDirectory(Folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        View.Dispose()
        Directory.Delete(Folder, True)
    End Sub

    ''' <summary>Data in the .lzma layout that cZip.LZMA.UnZip reads: properties, size, LZMA stream.</summary>
    Private Shared Function Lzma(ByVal Data() As Byte) As Byte()
        Using Packed As New MemoryStream
            Using s As New SharpCompress.Compressors.LZMA.LzmaStream(New SharpCompress.Compressors.LZMA.LzmaEncoderProperties(True, 1 << 23), False, Packed)
                s.Write(Data, 0, Data.Length)
            End Using
            Return New Byte() {&H5D, 0, 0, &H80, 0}.Concat(BitConverter.GetBytes(CLng(Data.Length))).Concat(Packed.ToArray).ToArray
        End Using
    End Function

    ''' <summary>Data encrypted by the program's own cSecurity.</summary>
    Private Shared Function Encrypted(ByVal P As Zennoza.cPublic, ByVal Data() As Byte) As Byte()
        Dim ms As New MemoryStream
        Assert.True(P.Security.EncryptStreamToMemory(New MemoryStream(Data), "h16enc", ms))
        Return ms.ToArray
    End Function

    Private Shared Function Png(ByVal c As Color) As Byte()
        Using b As New Bitmap(10, 10), g As Graphics = Graphics.FromImage(b), ms As New MemoryStream
            g.Clear(c)
            b.Save(ms, ImageFormat.Png)
            Return ms.ToArray
        End Using
    End Function

    ''' <summary>
    ''' A map h16mx of one tile over E 400000..402000, N 300000..301000 (British National Grid) in two
    ''' subtiles, red west of E 401000 and blue east of it, kept in the tile's data file h16t.dat.
    ''' </summary>
    Private Sub MakeMap(ByVal P As Zennoza.cPublic)
        Using ms As New MemoryStream, w As New BinaryWriter(ms)
            w.Write("MX") : w.Write(1.0F) : w.Write("raster") : w.Write("h16 copyright") : w.Write("")
            w.Write(800) : w.Write(1) : w.Write(800)
            For Each v As Double In {0, 0, 1, 1, 0, 0, 1, 1}
                w.Write(v)
            Next
            w.Write(CByte(0)) : w.Write(0.0F) : w.Write(0.0F) : w.Write(0) : w.Write(0)
            File.WriteAllBytes(Folder & "h16mx.mxm", Encrypted(P, Lzma(ms.ToArray)))
        End Using
        Dim Red() As Byte = Encrypted(P, Png(Color.Red)), Blue() As Byte = Encrypted(P, Png(Color.Blue))
        File.WriteAllBytes(Folder & "h16t.dat", Red.Concat(Blue).ToArray)
        Dim Sub1 As String = "<SubTile Tile=""w"" Left=""400000"" Bottom=""300000"" Right=""401000"" Top=""301000"" StreamPosition=""0"" StreamLength=""" & Red.Length & """/>"
        Dim Sub2 As String = "<SubTile Tile=""e"" Left=""401000"" Bottom=""300000"" Right=""402000"" Top=""301000"" StreamPosition=""" & Red.Length & """ StreamLength=""" & Blue.Length & """/>"
        Dim Xml As String = "<Tiles><Tile Tile=""h16t"" GroupID=""h16t.dat"" Left=""400000"" Bottom=""300000"" Right=""402000"" Top=""301000"" MetersPerPixelX=""100"" MetersPerPixelY=""100"" RotationX=""0"" RotationY=""0"">" &
            Sub1 & Sub2 & "</Tile></Tiles>"
        File.WriteAllBytes(Folder & "h16mx.mxt", Encrypted(P, Lzma(Text.Encoding.UTF8.GetBytes(Xml))))
    End Sub

    ''' <summary>Reads the map's description as the program reads a map package, then builds the Maps menu.</summary>
    Private Function Describe(ByVal P As Zennoza.cPublic, ByVal Map As Zennoza.cMap, ByVal Key As String) As Crownwood.DotNetMagic.Menus.MenuCommand
        Dim L As String = P.Settings.Language
        Dim Doc As New XPathDocument(New StringReader("<Map><Version>QUO</Version><MapType>MxRaster</MapType><CrdSysId>800</CrdSysId><Name" & L & ">" & Key & "</Name" & L & "><Key>" & Key & "</Key>" &
            "<HeaderFile>h16mx.mxm</HeaderFile><DataFolder>" & Folder & "</DataFolder><EncPass>h16enc</EncPass><ZoomMinQP>10</ZoomMinQP><ZoomMaxQP>40</ZoomMaxQP><SuppCrdSysId>800</SuppCrdSysId></Map>"))
        Dim Nav As XPathNavigator = Doc.CreateNavigator()
        Nav.MoveToFirstChild()
        Map.ReadQPFile("", "", Doc, Nav)
        CreateMapsMenu(P)
        Return P.frmMain.GetMapMenuCommand(Key)
    End Function

    Private Shared Sub CreateMapsMenu(ByVal P As Zennoza.cPublic)
        GetType(Zennoza.frmMain).GetMethod("CreateMapsMenu", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(P.frmMain, Nothing)
    End Sub

    Private Shared Sub Close(ByVal P As Zennoza.cPublic, ByVal Map As Zennoza.cMap)
        If P.IsMapLoaded(Map.Key) Then P.UnloadMap(Map.Key, True, False)
        P.Maps.Remove(Map)
        CreateMapsMenu(P)
    End Sub

    <Fact>
    Public Sub MxRasterMapOpensFromTheMapsMenuAtItsPlaceAndScale()
        Dim P = BehindTheGate.Start()
        MakeMap(P)
        Dim M As New Zennoza.cMxRasterMap
        Dim Item = Describe(P, M, "h16mx")
        P.Settings.DrawMapsTilesAreas = True
        Try
            Item.OnClick(EventArgs.Empty)
            Assert.True(Item.Checked)
            ' The view takes the map's system, the centre of its tiles and the middle of its zoom range.
            Assert.Equal(800, P.MapScreen.CrdSysId)
            Assert.Equal(401000, P.MapScreen.Xc, 6)
            Assert.Equal(300500, P.MapScreen.Yc, 6)
            Assert.Equal(25, P.MapScreen.ZoomFactor, 6)
            ' 2,000 x 1,000 m at 25 m a pixel: the tile's outline spans x 60..140, y 30..70.
            Dim Area As Func(Of Integer, Integer, Boolean) = Function(x, y) P.Img.Maps.GetPixel(x, y).R = 255 AndAlso P.Img.Maps.GetPixel(x, y).G < 200
            Assert.True(Area(65, 35))
            Assert.True(Area(135, 65))
            Assert.False(Area(55, 50))
            Assert.False(Area(100, 25))
            ' The tile is not activated; drawn behind that check, its subtiles stand west and east of E 401000.
            Dim Tile = CType(GetType(Zennoza.cMxRasterMap).GetField("mTiles", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(M), List(Of Zennoza.cMxRasterMap.cMxRasterMapTile)).Single
            Assert.False(Tile.IsActivated)
            Using B As New Bitmap(200, 100), g As Graphics = Graphics.FromImage(B)
                g.Clear(Color.White)
                With P.MapScreen
                    Tile.Update(.X1, .Y1, .X2, .Y2, .ZoomFactor, .ZoomFactor, "h16enc", Folder)
                    Tile.Draw("", .X1, .Y1, .X2, .Y2, .ZoomFactor, .ZoomFactor, New ImageAttributes, g)
                End With
                Assert.Equal(Color.Red.ToArgb, B.GetPixel(80, 50).ToArgb)
                Assert.Equal(Color.Blue.ToArgb, B.GetPixel(120, 50).ToArgb)
                Assert.Equal(Color.White.ToArgb, B.GetPixel(50, 50).ToArgb)
                Assert.Equal(Color.White.ToArgb, B.GetPixel(100, 20).ToArgb)
            End Using
            Item.OnClick(EventArgs.Empty)
            Assert.False(Item.Checked)
            Assert.False(P.IsMapLoaded("h16mx"))
        Finally
            Close(P, M)
        End Try
    End Sub

    <Fact>
    Public Sub MissingOrDamagedMxRasterFileIsRefused()
        Dim P = BehindTheGate.Start()
        Dim M As New Zennoza.cMxRasterMap
        Dim Item = Describe(P, M, "h16mxbad")
        Dim Log As String = P.ApplicationDataFolder & "\log.txt"
        Try
            ' No header file; then a good header beside a tiles file encrypted under another password.
            For i As Integer = 1 To 2
                If i = 2 Then
                    MakeMap(P)
                    Dim ms As New MemoryStream
                    P.Security.EncryptStreamToMemory(New MemoryStream(File.ReadAllBytes(Folder & "h16mx.mxt")), "other", ms)
                    File.WriteAllBytes(Folder & "h16mx.mxt", ms.ToArray)
                End If
                Dim Logged As Integer = File.ReadAllLines(Log).Length
                Item.OnClick(EventArgs.Empty)
                Assert.False(Item.Checked)
                Assert.False(P.IsMapLoaded("h16mxbad"))
                Assert.Equal(100, P.MapScreen.CrdSysId)
                Assert.True(File.ReadAllLines(Log).Length > Logged)
            Next
        Finally
            Close(P, M)
        End Try
    End Sub

    ''' <summary>
    ''' MapTypes.NestedMxt (an Mx vector map: header, styles, tiles file, tiles of drawn primitives)
    ''' reads its header (system 700, zoom 5 to 15 m a pixel over its description's) and then takes the
    ''' names of its styles and tiles files from the header's name with extensions that are hidden
    ''' strings (empty here): it stops there and holds no tiles. Without its header file it is refused.
    ''' </summary>
    <Fact>
    Public Sub NestedMxtReadsItsHeaderAndStopsAtItsHiddenFileNames()
        Dim P = BehindTheGate.Start()
        Using ms As New MemoryStream, w As New BinaryWriter(ms)
            w.Write("MX") : w.Write(1.0F) : w.Write("vector") : w.Write("h16 copyright") : w.Write("")
            w.Write(700) : w.Write(0)
            For Each v As Double In {0, 0, 1, 1, 0, 0, 1, 1, 5, 15}
                If v = 5 Then w.Write(CByte(0))
                w.Write(v)
            Next
            w.Write(0) : w.Write(0)
            File.WriteAllBytes(Folder & "h16mx.mxm", Encrypted(P, Lzma(ms.ToArray)))
        End Using
        Dim M = CType(Activator.CreateInstance(GetType(Zennoza.cMap).Assembly.GetType("MapTypes.NestedMxt")), Zennoza.cMap)
        Describe(P, M, "h16nested")
        Try
            Assert.Throws(Of ArgumentException)(Function() M.Load())
            Assert.Equal(700, M.CrdSysId)
            Assert.Equal(10, M.ZoomFactor, 6)
            Assert.False(M.MapHasTiles)
            ' Freeing the Mx maps' file handles (before an installer runs) passes over it.
            P.FreeMxMapHandles()
            File.Delete(Folder & "h16mx.mxm")
            Assert.False(M.Load())
        Finally
            Close(P, M)
        End Try
    End Sub

End Class
