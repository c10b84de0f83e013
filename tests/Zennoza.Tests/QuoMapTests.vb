Imports System.Reflection
Imports System.Xml.XPath

''' <summary>
''' Tiled maps of the program's own format, cQuoMap and cQuoMultiMap, opened from the Maps
''' menu on files made here: the header (cQuoMap's own WriteMapFile zips and encrypts it with the
''' passwords of the map's description), the tiles info file and the tiles. A map neither activated
''' nor subscribed draws no tile; the outlines of its tiles (Settings.DrawMapsTilesAreas) show where
''' and how large it stands. The view is 200 x 100 pixels.
''' </summary>
Public Class QuoMapTests
    Implements IDisposable

    Private ReadOnly View As New SavedView
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "h16quo_" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar

    Public Sub New()
        MapTests.Started()
        Directory.CreateDirectory(Folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        View.Dispose()
        Directory.Delete(Folder, True)
    End Sub

    ''' <summary>A value of one of cQuoMap's private structures with the fields given (name, value, ...).</summary>
    Private Shared Function NewStructure(ByVal Name As String, ParamArray Fields() As Object) As Object
        Dim t As Type = GetType(Zennoza.cQuoMap).GetNestedType(Name, BindingFlags.NonPublic)
        ' Held as ValueType: an Object variable would hand SetValue a copy of the boxed value.
        Dim o As ValueType = CType(Activator.CreateInstance(t), ValueType)
        For i As Integer = 0 To Fields.Length - 1 Step 2
            t.GetField(CStr(Fields(i))).SetValue(o, Fields(i + 1))
        Next
        Return o
    End Function

    ''' <summary>
    ''' A map of Cols x 1 tiles of 100 x 100 pixels over E X1..X2, N Y1..Y2 (British National Grid),
    ''' drawn from zoom Z1 to Z2: header Name.qp, tiles info Name.qt (zipped), tiles Name_i.qms. The
    ''' tile index holds offset + 28, length + 7 and file name in fields of 10 characters; the one
    ''' byte of the shared image header gives way to the tile's first byte.
    ''' </summary>
    Private Sub MakeMap(ByVal P As Zennoza.cPublic, ByVal Name As String, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double,
                        ByVal Cols As Integer, ByVal Z1 As Single, ByVal Z2 As Single, Optional ByVal MiniMap() As Byte = Nothing)
        Dim Index As String = "", Info As String = "<QuoArray name=""" & Name & """ code=""800"" Cols=""" & Cols & """ Rows=""1"">", W As Double = (X2 - X1) / Cols
        For i As Integer = 0 To Cols - 1
            Using b As New Bitmap(100, 100), ms As New MemoryStream
                b.Save(ms, Imaging.ImageFormat.Png)
                File.WriteAllBytes(Folder & Name & "_" & i & ".qms", ms.ToArray)
                Index &= "28".PadRight(10) & (ms.Length + 7).ToString.PadRight(10) & (Name & "_" & i).PadRight(10)
            End Using
            Info &= String.Format(Globalization.CultureInfo.InvariantCulture, "<map name=""{0}_{1}"" file=""{0}_{1}.qms"" x=""{2}"" y=""{3}"" xmin=""{4}"" ymin=""{5}"" xmax=""{6}"" ymax=""{7}""/>",
                                  Name, i, X1 + W * (i + 0.5), (Y1 + Y2) / 2, X1 + W * i, Y1, X1 + W * (i + 1), Y2)
        Next
        Dim Extent As Object = NewStructure("msRectangle", "Xmin", X1, "Ymin", Y1, "Xmax", X2, "Ymax", Y2)
        Dim Header As Object = NewStructure("mMap", "mSource", "h16", "Drive", "", "Dir", "", "mBMapPoints", New Integer() {}, "mQuoArray", Extent, "mGrayArray", Extent,
            "mNodes", NewStructure("sAttributes", "XStep", 100, "YStep", 100, "Xnum", Cols, "Ynum", 1), "mBytesPerPixel", 3, "qmMinZoom", Z1, "qmMaxZoom", Z2,
            "qTiles", Text.Encoding.ASCII.GetBytes(Index), "ImageLength", 30, "ImageHeader", New Byte() {0}, "qmMiniMap", If(MiniMap, New Byte() {}), "qmCopyright", New Byte() {})
        Dim WriteMapFile As MethodInfo = GetType(Zennoza.cQuoMap).GetMethod("WriteMapFile", BindingFlags.NonPublic Or BindingFlags.Instance)
        Assert.True(CBool(WriteMapFile.Invoke(New Zennoza.cQuoMap, New Object() {Header, Folder & Name & ".qp", "h16enc", "h16zip"})))
        Using ms As New MemoryStream(Text.Encoding.UTF8.GetBytes(Info & "</QuoArray>"))
            Assert.True(P.Zip.CompressFromStreamToFile(ms, Folder & Name & ".qt", ""))
        End Using
    End Sub

    ''' <summary>The parts of a map's description (cMap.ReadQPFile) that name its files.</summary>
    Private Function Files(ByVal P As Zennoza.cPublic, ByVal Key As String, ByVal Name As String) As String
        Return "<Name" & P.Settings.Language & ">" & Name & "</Name" & P.Settings.Language & "><Key>" & Key & "</Key>" &
            "<HeaderFile>" & Name & ".qp</HeaderFile><DataFolder>" & Folder & "</DataFolder><ZipPass>h16zip</ZipPass><EncPass>h16enc</EncPass>"
    End Function

    ''' <summary>A multi map's description: its key, the key of its default child, other settings and its children.</summary>
    Private Function Multi(ByVal P As Zennoza.cPublic, ByVal Key As String, ByVal DefaultKey As String, ByVal More As String, ParamArray Children() As String) As String
        Return "<Map><Version>QUO</Version><MapType>MapMultiLayer</MapType><CrdSysId>800</CrdSysId><Name" & P.Settings.Language & ">" & Key & "</Name" & P.Settings.Language & ">" &
            "<Key>" & Key & "</Key><DefaultChildMapKey>" & DefaultKey & "</DefaultChildMapKey>" & More & String.Concat(Children.Select(Function(c) "<QuoMap>" & c & "</QuoMap>")) & "</Map>"
    End Function

    ''' <summary>Reads the map's description as the program reads a map package, then builds the Maps menu.</summary>
    Private Shared Function Describe(ByVal P As Zennoza.cPublic, ByVal Map As Zennoza.cMap, ByVal Xml As String) As Crownwood.DotNetMagic.Menus.MenuCommand
        Dim Doc As New XPathDocument(New StringReader(Xml))
        Dim Nav As XPathNavigator = Doc.CreateNavigator()
        Nav.MoveToFirstChild()
        Map.ReadQPFile("", "", Doc, Nav)
        CreateMapsMenu(P)
        Return P.frmMain.GetMapMenuCommand(Map.Key)
    End Function

    Private Shared Sub CreateMapsMenu(ByVal P As Zennoza.cPublic)
        GetType(Zennoza.frmMain).GetMethod("CreateMapsMenu", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(P.frmMain, Nothing)
    End Sub

    ''' <summary>A 200 x 100 pixel view in latitude/longitude, away from the maps.</summary>
    Friend Shared Sub SetView(ByVal P As Zennoza.cPublic)
        MapTests.SetView(P, -3, 54, 0.001, 100)
    End Sub

    Private Shared Sub Close(ByVal P As Zennoza.cPublic, ByVal Map As Zennoza.cMap)
        If P.IsMapLoaded(Map.Key) Then P.UnloadMap(Map.Key, True, False)
        P.Maps.Remove(Map)
        CreateMapsMenu(P)
    End Sub

    ''' <summary>True where the view shows a tile's outline fill (red at 100/255 over white).</summary>
    Private Shared Function TileArea(ByVal P As Zennoza.cPublic, ByVal X As Integer, ByVal Y As Integer) As Boolean
        Dim c As Color = P.Img.Maps.GetPixel(X, Y)
        Return c.R = 255 AndAlso c.G < 200 AndAlso c.G = c.B
    End Function

    ''' <summary>A click on the map's item that opens nothing: the program says so and the view stays.</summary>
    Private Shared Sub Refused(ByVal P As Zennoza.cPublic, ByVal Item As Crownwood.DotNetMagic.Menus.MenuCommand)
        Dim Told As Integer = BehindTheGate.MessageBoxTexts.Count
        Item.OnClick(EventArgs.Empty)
        Assert.Equal(Told + 1, BehindTheGate.MessageBoxTexts.Count)
        Assert.False(Item.Checked)
        Assert.False(P.IsMapLoaded(Item.Description))
        Assert.Equal(100, P.MapScreen.CrdSysId)
    End Sub

    <Fact>
    Public Sub QuoMapOpensFromTheMapsMenuAtItsPlaceAndScale()
        Dim P = BehindTheGate.Start()
        ' Two tiles over E 400000..402000, N 300000..301000, drawn from 10 to 40 m a pixel.
        MakeMap(P, "h16q", 400000, 300000, 402000, 301000, 2, 10, 40)
        Dim M As New Zennoza.cQuoMap
        Dim Item = Describe(P, M, "<Map><Version>QUO</Version><MapType>Standard</MapType><CrdSysId>800</CrdSysId>" & Files(P, "h16quo", "h16q") & "<SuppCrdSysId>800</SuppCrdSysId></Map>")
        SetView(P)
        P.Settings.DrawMapsTilesAreas = True
        Try
            Item.OnClick(EventArgs.Empty)
            Assert.True(Item.Checked)
            ' The view moves to the map's system, centre and zoom (the middle of its range: 25 m a pixel).
            Assert.Equal(800, P.MapScreen.CrdSysId)
            Assert.Equal(401000, P.MapScreen.Xc, 6)
            Assert.Equal(300500, P.MapScreen.Yc, 6)
            Assert.Equal(25, P.MapScreen.ZoomFactor, 6)
            Assert.Equal(2, M.MapTilesCount)
            ' 2,000 x 1,000 m at 25 m a pixel: two tiles of 40 x 40 pixels about the centre (100, 50).
            Assert.True(TileArea(P, 70, 50))
            Assert.True(TileArea(P, 130, 50))
            Assert.False(TileArea(P, 55, 50))
            Assert.False(TileArea(P, 145, 50))
            Assert.False(TileArea(P, 100, 25))
            Assert.False(TileArea(P, 100, 75))
            Item.OnClick(EventArgs.Empty)
            Assert.False(Item.Checked)
            Assert.False(P.IsMapLoaded("h16quo"))
        Finally
            Close(P, M)
        End Try
    End Sub

    <Fact>
    Public Sub QuoMultiMapOpensOnItsDefaultChildAndShowsAllChildren()
        Dim P = BehindTheGate.Start()
        ' A detailed child (2 tiles, 10 to 40 m a pixel) and an overview child beside it (1 tile,
        ' 40 to 160 m a pixel), the overview being the default.
        MakeMap(P, "h16d", 400000, 300000, 402000, 301000, 2, 10, 40)
        MakeMap(P, "h16o", 402000, 300000, 406000, 302000, 1, 40, 160)
        Dim M As New Zennoza.cQuoMultiMap
        Dim Item = Describe(P, M, Multi(P, "h16multi", "h16over", "", Files(P, "h16detail", "h16d"), Files(P, "h16over", "h16o")))
        SetView(P)
        P.Settings.DrawMapsTilesAreas = True
        Try
            Item.OnClick(EventArgs.Empty)
            Assert.True(Item.Checked)
            ' The view takes the default child's centre and zoom (100 m a pixel): E 394000..414000, N 296000..306000.
            Assert.Equal(404000, P.MapScreen.Xc, 6)
            Assert.Equal(301000, P.MapScreen.Yc, 6)
            Assert.Equal(100, P.MapScreen.ZoomFactor, 6)
            ' The overview's tile at x 80..120, y 40..60; the detailed child's two tiles at x 60..70 and 70..80, y 50..60.
            Assert.True(TileArea(P, 100, 50))
            Assert.True(TileArea(P, 65, 55))
            Assert.True(TileArea(P, 75, 55))
            Assert.False(TileArea(P, 65, 45))
            Assert.False(TileArea(P, 125, 50))
            Item.OnClick(EventArgs.Empty)
            Assert.False(P.IsMapLoaded("h16multi"))
        Finally
            Close(P, M)
        End Try
    End Sub

    <Fact>
    Public Sub QuoMultiMapMarksItsChildrenOnItsMiniMap()
        Dim P = BehindTheGate.Start()
        ' The default child's mini map: 100 x 50 white pixels over its extent, E 400000..404000, N 300000..302000.
        Dim Png() As Byte
        Using b As New Bitmap(100, 50), g As Graphics = Graphics.FromImage(b), ms As New MemoryStream
            g.Clear(Color.White)
            b.Save(ms, Imaging.ImageFormat.Png)
            Png = ms.ToArray
        End Using
        MakeMap(P, "h16d", 400000, 300000, 402000, 301000, 2, 10, 40)
        MakeMap(P, "h16o", 400000, 300000, 404000, 302000, 1, 40, 160, Png)
        Dim M As New Zennoza.cQuoMultiMap
        Dim Item = Describe(P, M, Multi(P, "h16marked", "h16over", "<MarkChildMapsOnMiniMap>true</MarkChildMapsOnMiniMap>", Files(P, "h16detail", "h16d"), Files(P, "h16over", "h16o")))
        SetView(P)
        Dim Explorer As Zennoza.frmExplorer = P.frmMain.fExplorer, MiniMapKey As String = P.Settings.MiniMapKey
        Try
            Item.OnClick(EventArgs.Empty)
            Assert.True(M.HasMiniMap)
            Explorer.LoadMiniMap("h16marked")
            Dim Data = GetType(Zennoza.frmExplorer).GetField("mMiniMap", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Explorer)
            Dim Mini As Bitmap = CType(Data.GetType.GetField("bmp").GetValue(Data), Bitmap)
            ' Each child's extent is laid over the image in translucent red: the overview's over all
            ' of it, the detailed child's (x 0..50, y 25..50) once more.
            Dim Once As Color = Mini.GetPixel(75, 12), Twice As Color = Mini.GetPixel(25, 37)
            Assert.Equal(255, CInt(Once.R))
            Assert.InRange(CInt(Once.G), 150, 220)
            Assert.InRange(CInt(Twice.G), 100, CInt(Once.G) - 30)
            Assert.Equal(Once, Mini.GetPixel(75, 37))
        Finally
            Close(P, M)
            P.Settings.MiniMapKey = MiniMapKey
            Explorer.PopulateMiniMapsMenu()
        End Try
    End Sub

    <Fact>
    Public Sub QuoMultiMapWithoutItsDefaultChildIsRefused()
        Dim P = BehindTheGate.Start()
        MakeMap(P, "h16d", 400000, 300000, 402000, 301000, 2, 10, 40)
        Dim M As New Zennoza.cQuoMultiMap
        Dim Item = Describe(P, M, Multi(P, "h16nodefault", "h16none", "", Files(P, "h16detail", "h16d")))
        SetView(P)
        Dim Log As String = P.ApplicationDataFolder & "\log.txt"
        Try
            Dim Logged As Integer = File.ReadAllLines(Log).Length
            Refused(P, Item)
            ' The refusal is written to the log with the key that was not found.
            Assert.Contains(File.ReadAllLines(Log).Skip(Logged), Function(l) l.EndsWith(vbTab & "h16none"))
        Finally
            Close(P, M)
        End Try
    End Sub

    <Fact>
    Public Sub MissingOrDamagedQuoMapFileIsRefused()
        Dim P = BehindTheGate.Start()
        Dim M As New Zennoza.cQuoMap
        Dim Item = Describe(P, M, "<Map><Version>QUO</Version><CrdSysId>800</CrdSysId>" & Files(P, "h16bad", "h16b") & "</Map>")
        SetView(P)
        Try
            ' No header file; a header cut short; a good header beside a damaged tiles info file.
            Refused(P, Item)
            MakeMap(P, "h16b", 400000, 300000, 402000, 301000, 2, 10, 40)
            Dim b() As Byte = File.ReadAllBytes(Folder & "h16b.qp")
            File.WriteAllBytes(Folder & "h16b.qp", b.Take(b.Length \ 2).ToArray)
            Refused(P, Item)
            MakeMap(P, "h16b", 400000, 300000, 402000, 301000, 2, 10, 40)
            File.WriteAllText(Folder & "h16b.qt", "<QuoArray")
            Refused(P, Item)
        Finally
            Close(P, M)
        End Try
    End Sub

End Class
