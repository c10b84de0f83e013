Imports System.Drawing.Imaging
Imports System.Reflection
Imports System.Xml.XPath

''' <summary>
''' Maps and the map view: a calibrated image map, pan and zoom, coordinate systems, the
''' elevation grid of the relief and the 3D view, a missing or damaged map file. The data is made
''' here in a temporary folder. The map view is 200 x 100 pixels in the British National Grid (800).
''' </summary>
Public Class MapTests
    Implements IDisposable

    ' Each test leaves the shared map view as it found it.
    Private ReadOnly View As New SavedView

    Public Sub Dispose() Implements IDisposable.Dispose
        View.Dispose()
        For Each d As String In Folders
            Try
                Directory.Delete(d, True)
            Catch ex As IOException
            End Try
        Next
        Folders.Clear()
    End Sub

    ''' <summary>The program behind its gate with its main window shown (the map view's picture and menus).</summary>
    Friend Shared Function Started() As Zennoza.cPublic
        Dim P = BehindTheGate.Start()
        Dim f As Form = P.GetMainForm()
        If Not f.Visible Then f.Show()
        Application.DoEvents()
        Return P
    End Function

    Private Shared ReadOnly Folders As New List(Of String)

    Private Shared Function NewFolder() As String
        Dim d As String = Path.Combine(Path.GetTempPath(), "h16maps_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(d)
        Folders.Add(d)
        Return d
    End Function

    ''' <summary>A 40 x 20 pixel image, red on its left half and blue on its right.</summary>
    Private Shared Function MakeImage(ByVal Folder As String) As String
        Dim f As String = Path.Combine(Folder, "usermap.png")
        Using b As New Bitmap(40, 20)
            Using g As Graphics = Graphics.FromImage(b)
                g.Clear(Color.Red)
                g.FillRectangle(Brushes.Blue, 20, 0, 20, 20)
            End Using
            b.Save(f, ImageFormat.Png)
        End Using
        Return f
    End Function

    Friend Shared Sub SetView(ByVal P As Zennoza.cPublic, ByVal Xc As Double, ByVal Yc As Double, ByVal Zoom As Double, Optional ByVal CrdSysId As Integer = 800)
        With P.MapScreen
            .CrdSysId = CrdSysId
            .Xpix = 200
            .Ypix = 100
            .Xc = Xc
            .Yc = Yc
            .ZoomFactor = Zoom
            P.GetZoomMinMax(CrdSysId, .ZoomMin, .ZoomMax)
            .ZoomStep = P.GetZoomStep(CrdSysId, Zoom)
        End With
        P.CalculateMapScreenCoordinates()
    End Sub

    ''' <summary>
    ''' The image calibrated at 50 m a pixel (pixel (0, 0) is E 400000 N 301000, pixel (40, 20) E 402000
    ''' N 300000) and opened as a user map in a view centred on it at 25 m a pixel.
    ''' </summary>
    Private Shared Function OpenUserMap(ByVal P As Zennoza.cPublic) As Zennoza.cUserMap
        Dim Img As String = MakeImage(NewFolder())
        Assert.True(P.SaveCalibrationFile(Path.ChangeExtension(Img, ".qct"), 800, 800, 0, 0, "400000", "301000", 40, 20, "402000", "300000", False))
        SetView(P, 401000, 300500, 25)
        Assert.True(P.LoadUserMapQCT(Img, True))
        Return CType(P.UserMaps(P.UserMaps.Count - 1), Zennoza.cUserMap)
    End Function

    <Fact>
    Public Sub CalibratedImageMapOpensAtItsPlaceAndScale()
        Dim P = Started()
        Dim M As Zennoza.cUserMap = OpenUserMap(P)
        Try
            Assert.Equal(401000, M.LocalXc, 0)
            Assert.Equal(300500, M.LocalYc, 0)
            ' 2,000 x 1,000 m at 25 m a pixel: 80 x 40 pixels about the view's centre (100, 50).
            Dim B As Bitmap = P.Img.Maps
            Assert.Equal(Color.Red.ToArgb, B.GetPixel(65, 35).ToArgb)
            Assert.Equal(Color.Blue.ToArgb, B.GetPixel(135, 65).ToArgb)
            ' Nothing of it beyond its edges.
            For Each Outside As Point In New Point() {New Point(55, 50), New Point(145, 50), New Point(100, 25), New Point(100, 75)}
                Assert.NotEqual(Color.Red.ToArgb, B.GetPixel(Outside.X, Outside.Y).ToArgb)
                Assert.NotEqual(Color.Blue.ToArgb, B.GetPixel(Outside.X, Outside.Y).ToArgb)
            Next
        Finally
            P.UserMaps.Remove(M)
            M.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub UserMapsReopenAfterARestartAndADamagedListIsSkipped()
        Dim P = Started()
        Dim M As Zennoza.cUserMap = OpenUserMap(P)
        Dim List As String = P.ApplicationDataFolder() & "\UserMaps.dat"
        Try
            ' On closing the program writes its user maps (SaveUserMaps), on starting reads them (OpenUserMaps).
            P.SaveUserMaps()
            P.UnloadUserMaps()
            P.OpenUserMaps()
            Assert.Equal(1, P.UserMaps.Count)
            M = CType(P.UserMaps(0), Zennoza.cUserMap)
            Assert.Equal(401000, M.LocalXc, 0)
            Assert.Equal(300500, M.LocalYc, 0)
            ' A list cut short after its count.
            Using w As New BinaryWriter(File.Create(List))
                w.Write("QUOUSERMAPS35")
                w.Write(1)
                w.Write("cut")
            End Using
            P.OpenUserMaps()
            Assert.Equal(0, P.UserMaps.Count)
        Finally
            P.UnloadUserMaps()
            If File.Exists(List) Then File.Delete(List)
        End Try
    End Sub

    <Fact>
    Public Sub BrightnessDarkensTheMapView()
        Dim P = Started()
        Dim M As Zennoza.cUserMap = OpenUserMap(P)
        Dim Keep As Integer = P.MapScreen.MapBrightness
        Try
            P.MapScreen.MapBrightness = -128
            P.RedrawScreen(True, False, False, False, False)
            Dim C As Color = P.Img.Maps.GetPixel(65, 35)
            Assert.InRange(CInt(C.R), 120, 135)
            Assert.Equal(0, CInt(C.B))
        Finally
            P.MapScreen.MapBrightness = Keep
            P.UserMaps.Remove(M)
            M.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub HalfOpaqueUserMapLeavesItsTransparentPartClear()
        Dim P = Started()
        Dim Img As String = Path.Combine(NewFolder(), "usermap.png")
        ' Red on the left half, transparent on the right.
        Using b As New Bitmap(40, 20), g As Graphics = Graphics.FromImage(b)
            g.FillRectangle(Brushes.Red, 0, 0, 20, 20)
            b.Save(Img, ImageFormat.Png)
        End Using
        Assert.True(P.SaveCalibrationFile(Path.ChangeExtension(Img, ".qct"), 800, 800, 0, 0, "400000", "301000", 40, 20, "402000", "300000", False))
        SetView(P, 401000, 300500, 25)
        Assert.True(P.LoadUserMapQCT(Img, True))
        Dim M = CType(P.UserMaps(P.UserMaps.Count - 1), Zennoza.cUserMap)
        Try
            M.Opacity = 50
            P.RedrawScreen(True, False, False, False, False)
            Dim B As Bitmap = P.Img.Maps
            Assert.NotEqual(B.GetPixel(145, 50).ToArgb, B.GetPixel(65, 35).ToArgb)
            Assert.Equal(B.GetPixel(145, 50).ToArgb, B.GetPixel(135, 65).ToArgb)
        Finally
            P.UserMaps.Remove(M)
            M.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub TiledMapOpensAndClosesFromTheMapsMenu()
        Dim P = Started()
        ' A map's description as its package holds it (cMap.ReadQPFile). No tile is fetched: a map that
        ' is neither activated nor subscribed is not drawn; its tile host points at this machine.
        Dim Doc As New XPathDocument(New StringReader("<Map><Version>QUO</Version><Name" & P.Settings.Language & ">h16 tiles</Name" & P.Settings.Language & ">" &
            "<Key>h16osm</Key><CrdSysId>100</CrdSysId><HeaderFile>h16osm</HeaderFile><DataFolder>@127.0.0.1:9/</DataFolder>" &
            "<SuppCrdSysId>100</SuppCrdSysId><SuppCrdSysId>800</SuppCrdSysId></Map>"))
        Dim Nav As XPathNavigator = Doc.CreateNavigator()
        Nav.MoveToFirstChild()
        Dim M As New Zennoza.cMapOSM
        M.ReadQPFile("", NewFolder(), Doc, Nav)
        ' The start builds the Maps menu from the maps read.
        Dim CreateMapsMenu As MethodInfo = GetType(Zennoza.frmMain).GetMethod("CreateMapsMenu", BindingFlags.NonPublic Or BindingFlags.Instance)
        CreateMapsMenu.Invoke(P.frmMain, Nothing)
        Dim Item As Crownwood.DotNetMagic.Menus.MenuCommand = P.frmMain.GetMapMenuCommand("h16osm")
        Assert.Equal("h16 tiles", Item.Text)
        SetView(P, 401000, 300500, 25)
        Dim Lon, Lat As Double
        P.WorldConverter.MathConvert(800, 100, 401000, 300500, Lon, Lat)
        Try
            Item.OnClick(EventArgs.Empty)
            Assert.True(Item.Checked)
            Assert.True(P.IsMapLoaded("h16osm"))
            ' The view moves to the map's system and stays over the same place.
            Assert.Equal(100, P.MapScreen.CrdSysId)
            Assert.Equal(Lon, P.MapScreen.Xc, 9)
            Assert.Equal(Lat, P.MapScreen.Yc, 9)
            Assert.Equal(M.ZoomFactor, P.MapScreen.ZoomFactor)
            Item.OnClick(EventArgs.Empty)
            Assert.False(Item.Checked)
            Assert.False(P.IsMapLoaded("h16osm"))
        Finally
            If P.IsMapLoaded("h16osm") Then P.UnloadMap("h16osm", True, False)
            P.Maps.Remove(M)
            CreateMapsMenu.Invoke(P.frmMain, Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub MapViewPansAndZoomsAboutTheCursor()
        Dim P = Started()
        SetView(P, 401000, 300500, 25)
        P.SetZoomButtonsStatus(True, True)
        ' CoordSys.xml: from 10 to 100 m a pixel the zoom steps by 10.
        P.ZoomIn(-1, -1)
        Assert.Equal(15, P.MapScreen.ZoomFactor, 6)
        Assert.Equal(401000 - 100 * 15, P.MapScreen.X1, 6)
        ' A grid in metres (CoordSys.xml's unit) gives the map scale straight from the zoom.
        Dim MX, MY As Double
        Assert.Equal(15, P.CalculateMetersPerPixel(15, 800, P.MapScreen.X1, P.MapScreen.Y1, P.MapScreen.X2, P.MapScreen.Y2, 200, 100, MX, MY), 9)
        P.MoveMap(2)
        Assert.Equal(401000 + 100 * 15, P.MapScreen.Xc, 6)
        ' Zooming at a pixel keeps the point under it.
        Dim X0, Y0, X1, Y1 As Double
        P.MapScreenPixToXY(150, 20, X0, Y0)
        P.SetZoomButtonsStatus(True, True)
        P.ZoomIn(150, 20)
        Assert.Equal(5, P.MapScreen.ZoomFactor, 6)
        P.MapScreenPixToXY(150, 20, X1, Y1)
        Assert.Equal(X0, X1, 6)
        Assert.Equal(Y0, Y1, 6)
    End Sub

    <Fact>
    Public Sub CustomZoomShowsTheDraggedAreaAtTheNearestStep()
        Dim P = Started()
        SetView(P, 401000, 300500, 25)
        ' A 100 x 50 pixel box from (100, 0): 2,500 x 1,250 m, 12.5 m a pixel on the 200 x 100 view,
        ' which CoordSys.xml's steps of 10 m (from 10 to 100 m a pixel) take to 10.
        P.DrawCustomZoom(3, 100, 0, 200, 50)
        Assert.Equal(10, P.MapScreen.ZoomFactor, 6)
        Assert.Equal(401000 + 50 * 25, P.MapScreen.Xc, 6)
        Assert.Equal(300500 + 25 * 25, P.MapScreen.Yc, 6)
        ' A tie goes to the smaller step; outside every range the factor stays.
        Assert.Equal(20, P.GetCustomZoomFactor(800, 25), 6)
        Assert.Equal(7000, P.GetCustomZoomFactor(800, 7000), 6)
    End Sub

    <Fact>
    Public Sub CustomZoomToTheTopOfAStepRangeKeepsThatFactor()
        Dim P = Started()
        SetView(P, 401000, 300500, 2)
        ' The same box at 2 m a pixel gives 1 m, the top of CoordSys.xml's steps of 0.1 m.
        P.DrawCustomZoom(3, 100, 0, 200, 50)
        Assert.Equal(1, P.MapScreen.ZoomFactor, 6)
    End Sub

    <Fact>
    Public Sub PointReadsTheSameInTwoCoordinateSystems()
        Dim P = Started()
        Dim E, N, Lon, Lat As Double
        ' On the central meridian of UTM zone 33 at 45 degrees north.
        Assert.True(P.WorldConverter.MathConvert(100, 200, 15.0, 45.0, E, N))
        Assert.Equal(500000, E, 1)
        Assert.InRange(N, 4982950.0, 4982951.0)
        ' British National Grid and back.
        Assert.True(P.WorldConverter.MathConvert(100, 800, -1.5, 52.5, E, N))
        Assert.InRange(E, 420000.0, 450000.0)
        Assert.InRange(N, 280000.0, 300000.0)
        Assert.True(P.WorldConverter.MathConvert(800, 100, E, N, Lon, Lat))
        Assert.Equal(-1.5, Lon, 6)
        Assert.Equal(52.5, Lat, 6)
        ' As the status bar shows it: signed degrees to 8 places.
        Dim Tx As String = "", Ty As String = ""
        Assert.True(P.WorldConverter.DisplayConvert(800, 100, E, N, Tx, Ty))
        Assert.StartsWith("-1.5", Tx.Replace(",", "."))
        Assert.Equal(Math.Round(Lat, 8), Double.Parse(Ty.Replace(",", "."), Globalization.CultureInfo.InvariantCulture))
    End Sub

    <Fact>
    Public Sub DegreesMinutesAndSecondsReadWithSpacesAndCarryWhenRounded()
        Dim P = Started()
        Dim Lon, Lat As Double
        ' Typed with a space after each mark.
        Assert.True(P.WorldConverter.MathConvert(101, 100, "E15" & ChrW(176) & " 25' 13.15""", "N46" & ChrW(176) & " 33' 17""", Lon, Lat))
        Assert.Equal(15 + (25 + 13.15 / 60) / 60, Lon, 9)
        Assert.Equal(46 + (33 + 17 / 60) / 60, Lat, 9)
        ' Seconds that round to 60.00 carry into the minutes, and those into the degrees.
        Dim Tx As String = "", Ty As String = ""
        Assert.True(P.WorldConverter.DisplayConvert(100, 101, 15.999999, 46.5, Tx, Ty))
        Assert.Equal("E16" & ChrW(176) & "00'0.00""", Tx.Replace(",", "."))
    End Sub

    <Fact>
    Public Sub DegreesAndMinutesWithASpaceAfterTheSignAreRangeChecked()
        Dim P = Started()
        Dim Err As String = ""
        ' Degrees and decimal minutes (102) as typed: the degree sign becomes a space.
        Assert.True(P.ValidateCoordinates(102, "15" & ChrW(176) & " 30'", "46" & ChrW(176) & " 15'", "X", "Y", Err))
        Assert.False(P.ValidateCoordinates(102, "200" & ChrW(176) & " 30'", "46" & ChrW(176) & " 15'", "X", "Y", Err))
        Assert.False(P.ValidateCoordinates(102, "15" & ChrW(176) & " 30'", "95" & ChrW(176) & " 15'", "X", "Y", Err))
    End Sub

    <Fact>
    Public Sub DegreesAndMinutesWithASpaceAfterTheSignKeepTheMinutes()
        Dim P = Started()
        Dim Lon, Lat As Double
        Assert.True(P.WorldConverter.MathConvert(102, 100, "E 015" & ChrW(176) & " 30'", "N 46" & ChrW(176) & " 15'", Lon, Lat))
        Assert.Equal(15.5, Lon, 6)
        Assert.Equal(46.25, Lat, 6)
    End Sub

    <Fact>
    Public Sub TerrainCategoryReadsTheLimitOfItsEquidistance()
        Started()
        Dim Limits As Type = GetType(Zennoza.cPublic).Assembly.GetType("RedLine.DmtLimits")
        Limits.GetMethod("Initialize").Invoke(Nothing, Nothing)
        ' Category 15 (row 1) at equidistance 50, the heading row's last column: that row's last value.
        Assert.Equal(15.0F, Limits.GetMethod("Dmt_Category").Invoke(Nothing, New Object() {50.0F, 15, False, False, False, False}))
    End Sub

    <Fact>
    Public Sub DisplayCoordinateSystemsMenuNamesTheSystems()
        Dim P = Started()
        Dim Copy As String = P.ApplicationDataFolder() & "\CoordSys.xml"
        ' The application data copy is made from the embedded CoordSys.xml when it is missing.
        If File.Exists(Copy) Then File.Delete(Copy)
        P.frmMain.CreateDisplayCrdSysMenu(False)
        Dim Names As New Dictionary(Of String, String)
        For Each mc As Crownwood.DotNetMagic.Menus.MenuCommand In P.frmMain.mnuDispCrdSys.MenuCommands
            If mc.Description <> "" Then Names(mc.Description) = mc.Text
        Next
        Assert.Equal("WGS84 degrees", Names("100"))
        Assert.Equal("UTM WGS84", Names("200"))
        Dim X As String = "", Y As String = ""
        Assert.Equal("British National Grid", P.GetCoordSysName("/CoordSys/Names/Sys800." & P.Settings.Language, X, Y))
        Assert.Equal("Easting (m)", X)
    End Sub

    ''' <summary>A 3 x 3 grid of heights in metres, nodes 100 m apart at E 400000..400200, N 300100..300300.</summary>
    Friend Shared Function MakeDmt(ByVal Folder As String) As Zennoza.cQuoDmt
        Dim D As New Zennoza.cQuoDmt
        D.Name = "h16" : D.Key = "h16" : D.FileName = "h16.dmt" : D.DataFolder = Folder
        D.CrdSysId = 800 : D.X1 = 400000 : D.Y1 = 300000 : D.X2 = 400300 : D.Y2 = 300300
        D.Rows = 3 : D.Cols = 3 : D.Resolution = 100 : D.AltType = "short"
        ' Rows from the top (N 300300) down, columns from the west.
        Using w As New BinaryWriter(File.Create(Path.Combine(Folder, D.FileName)))
            For Each h As Short In New Short() {300, 310, 320, 200, 210, 220, 100, 110, 120}
                w.Write(h)
            Next
        End Using
        Return D
    End Function

    <Fact>
    Public Sub ElevationGridReadsAndThe3DViewStarts()
        Dim P = Started()
        SetView(P, 400150, 300150, 5)
        Dim D = MakeDmt(NewFolder())
        Assert.True(D.Load())
        Try
            Assert.Equal(110, D.GiveMeAlt(800, 400100, 300100), 6)
            ' Half way between the four nodes of (400100, 300100)..(400200, 300200).
            Assert.Equal(165, D.GiveMeAlt(800, 400150, 300150), 6)
            Assert.Equal(P.DefaultEmptyValue, D.GiveMeAlt(800, 400350, 300150))
            ' Loaded, but neither activated nor subscribed: the program gives no height from it.
            D.Subscription = P.ReadSubVal("h16")
            P.LoadedDmts.Add(D)
            Assert.Equal(P.DefaultEmptyValue, P.GetAltitude(800, 400150, 300150, True))
            ' The 3D view opens on the 3D engine of 002 and, with no model it may use there, says so.
            Dim F As New Zennoza.frm3DView
            Try
                Assert.True(F.Init3D())
                F.Show()
                Application.DoEvents()
                Assert.True(F.Visible)
                Dim Told As Integer = BehindTheGate.MessageBoxTexts.Count
                F.Create3DView(400150, 300150, False)
                Assert.Equal(Told + 1, BehindTheGate.MessageBoxTexts.Count)
            Finally
                F.Close()
            End Try
        Finally
            P.LoadedDmts.Remove(D)
            D.Unload()
        End Try
    End Sub

    <Fact>
    Public Sub ElevationEastOfTheLastColumnTakesNoHeightFromTheNextRow()
        Started()
        Dim D = MakeDmt(NewFolder())
        Assert.True(D.Load())
        Try
            ' Between the last column's nodes (400200, 300200) 220 m and (400200, 300300) 320 m.
            Assert.Equal(270, D.GiveMeAlt(800, 400250, 300250), 6)
        Finally
            D.Unload()
        End Try
    End Sub

    <Fact>
    Public Sub MissingOrDamagedMapFileIsRefused()
        Dim P = Started()
        Dim Folder As String = NewFolder()
        Dim Img As String = MakeImage(Folder)
        Dim Count As Integer = P.UserMaps.Count
        ' No calibration file beside the image.
        Assert.False(P.LoadUserMapQCT(Img, False))
        ' A damaged calibration file.
        File.WriteAllText(Path.ChangeExtension(Img, ".qct"), "<QuoCalibrationInfo><MapProjection")
        Assert.False(P.LoadUserMapQCT(Img, False))
        ' A damaged image beside a good calibration file.
        Assert.True(P.SaveCalibrationFile(Path.ChangeExtension(Img, ".qct"), 800, 800, 0, 0, "400000", "301000", 40, 20, "402000", "300000", False))
        File.WriteAllBytes(Img, New Byte() {1, 2, 3})
        Assert.False(P.LoadUserMapQCT(Img, False))
        Assert.Equal(Count, P.UserMaps.Count)
        ' A missing elevation grid.
        Dim D As New Zennoza.cQuoDmt
        D.DataFolder = Folder : D.FileName = "none.dmt" : D.AltType = "short"
        Assert.False(D.Load())
        Assert.Equal(P.DefaultEmptyValue, D.GiveMeAlt(800, 0, 0))
    End Sub

    ''' <summary>Stands for the property grid's drop-down: it shows the editor's form and lets the test act on it.</summary>
    Private Class DropDown
        Implements System.Windows.Forms.Design.IWindowsFormsEditorService, IServiceProvider

        Public Act As Action(Of Control)
        Public Closed As Boolean

        Public Sub DropDownControl(ByVal c As Control) Implements System.Windows.Forms.Design.IWindowsFormsEditorService.DropDownControl
            Using Holder As New Form With {.ShowInTaskbar = False}
                Holder.Controls.Add(c)
                Holder.Show()
                c.Visible = True
                Act(c)
                Holder.Controls.Remove(c)
            End Using
        End Sub

        Public Sub CloseDropDown() Implements System.Windows.Forms.Design.IWindowsFormsEditorService.CloseDropDown
            Closed = True
        End Sub

        Public Function ShowDialog(ByVal dialog As Form) As DialogResult Implements System.Windows.Forms.Design.IWindowsFormsEditorService.ShowDialog
            Return DialogResult.Cancel
        End Function

        Public Function GetService(ByVal serviceType As Type) As Object Implements IServiceProvider.GetService
            If serviceType Is GetType(System.Windows.Forms.Design.IWindowsFormsEditorService) Then Return Me
            Return Nothing
        End Function
    End Class

    Private Shared Function Find(Of T As Control)(ByVal Parent As Control, ByVal Name As String) As T
        Return CType(Parent.Controls.Find(Name, True)(0), T)
    End Function

    Friend Shared Sub Raise(ByVal Target As Object, ByVal OnEvent As String, ByVal e As EventArgs)
        Target.GetType.GetMethod(OnEvent, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, New Type() {e.GetType}, Nothing).Invoke(Target, New Object() {e})
    End Sub

    <Fact>
    Public Sub MiniMapOfALoadedMapMovesTheViewWhereItIsClicked()
        Dim P = Started()
        Dim Folder As String = NewFolder()
        File.WriteAllBytes(Path.Combine(Folder, "h16.mxm"), New Byte() {})
        File.WriteAllBytes(Path.Combine(Folder, "h16.mxt"), New Byte() {})
        Dim Logo As String
        Using b As New Bitmap(40, 20), ms As New MemoryStream
            b.Save(ms, ImageFormat.Png)
            Logo = Convert.ToBase64String(ms.ToArray)
        End Using
        ' A raster map's description with its overview image (Logo) and the extent that the image covers.
        Dim Doc As New XPathDocument(New StringReader("<Map><Name" & P.Settings.Language & ">h16 raster</Name" & P.Settings.Language & ">" &
            "<Key>h16mini</Key><CrdSysId>800</CrdSysId><FileName>h16.mxm</FileName><DataPath>" & Folder & Path.DirectorySeparatorChar & "</DataPath>" &
            "<GridSysId>800</GridSysId><Logo>" & Logo & "</Logo><BorderPointMinX>400000</BorderPointMinX><BorderPointMinY>300000</BorderPointMinY>" &
            "<BorderPointMaxX>402000</BorderPointMaxX><BorderPointMaxY>301000</BorderPointMaxY></Map>"))
        Dim Nav As XPathNavigator = Doc.CreateNavigator()
        Nav.MoveToFirstChild()
        Dim M As New Zennoza.cMxRasterMap_v2
        M.ReadQPFile("", Folder, Doc, Nav)
        Dim CreateMapsMenu As MethodInfo = GetType(Zennoza.frmMain).GetMethod("CreateMapsMenu", BindingFlags.NonPublic Or BindingFlags.Instance)
        CreateMapsMenu.Invoke(P.frmMain, Nothing)
        Dim Item As Crownwood.DotNetMagic.Menus.MenuCommand = P.frmMain.GetMapMenuCommand("h16mini")
        Dim Explorer As Zennoza.frmExplorer = P.frmMain.fExplorer
        Dim ExplorerCommand = P.FindMenuCommand(P.frmMain.GetMainMenu(), "Shows or hides explorer tool window")
        If ExplorerCommand.Checked Then ExplorerCommand.OnClick(EventArgs.Empty)
        SetView(P, 401000, 300500, 25)
        Try
            ' A map opened from the Maps menu shows the explorer and, with no mini map chosen, its own.
            Item.OnClick(EventArgs.Empty)
            Assert.True(P.IsMapLoaded("h16mini"))
            Assert.True(Explorer.Visible)
            Assert.Equal("h16mini", P.Settings.MiniMapKey)
            Dim MiniMaps = CType(GetType(Zennoza.frmExplorer).GetProperty("cmdMiniMaps1", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Explorer), Crownwood.DotNetMagic.Menus.MenuCommand)
            Dim Listed As Crownwood.DotNetMagic.Menus.MenuCommand = MiniMaps.MenuCommands.Cast(Of Crownwood.DotNetMagic.Menus.MenuCommand).Single
            Assert.Equal("h16mini", Listed.Description)
            Assert.True(Listed.Checked)
            ' A click on the mini map centres the view on the point under it.
            Find(Of Crownwood.DotNetMagic2005.Controls.TabPage)(Explorer, "tabMiniMaps").Selected = True
            Application.DoEvents()
            Dim Pic As PictureBox = Find(Of PictureBox)(Explorer, "picMiniMap")
            Dim W As Integer = Pic.ClientSize.Width, H As Integer = Pic.ClientSize.Height
            Raise(Pic, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, W \ 4, H \ 4, 0))
            Assert.Equal(400000 + 2000.0 * (W \ 4) / W, P.MapScreen.Xc, 6)
            Assert.Equal(301000 - 1000.0 * (H \ 4) / H, P.MapScreen.Yc, 6)
        Finally
            If P.IsMapLoaded("h16mini") Then P.UnloadMap("h16mini", True, False)
            P.Maps.Remove(M)
            CreateMapsMenu.Invoke(P.frmMain, Nothing)
            Explorer.PopulateMiniMapsMenu()
        End Try
    End Sub

    <Fact>
    Public Sub MxRasterMapListsTheTileFilesItDraws()
        Started()
        Dim Folder As String = NewFolder() & Path.DirectorySeparatorChar
        ' One tile, h16.dat, in the index (h16.mxm) and no parts (h16.mxt).
        Using w As New BinaryWriter(File.Create(Folder & "h16.mxm"))
            w.Write(Text.Encoding.ASCII.GetBytes("h16.dat".PadRight(128, ChrW(0))))
            w.Write(400000.0) : w.Write(300000.0) : w.Write(402000.0) : w.Write(301000.0) : w.Write(0) : w.Write(0)
        End Using
        File.WriteAllBytes(Folder & "h16.mxt", New Byte() {})
        Dim Doc As New XPathDocument(New StringReader("<Map><Key>h16paths</Key><FileName>h16.mxm</FileName><DataPath>" & Folder & "</DataPath></Map>"))
        Dim Nav As XPathNavigator = Doc.CreateNavigator()
        Nav.MoveToFirstChild()
        Dim M As New Zennoza.cMxRasterMap_v2
        M.ReadQPFile("", Folder, Doc, Nav)
        Assert.True(M.Load())
        Assert.Equal(Folder & "h16.dat", M.GetMapTileQmsPath(0))
        Assert.Equal(New String() {Folder & "h16.dat"}, M.GetMapQmsPaths.Cast(Of String))
        M.Unload()
    End Sub

    <Fact>
    Public Sub GpsIconChosenInItsPickerIsSetOnThePoint()
        Started()
        Dim Pt As New Zennoza.cPoint
        Dim pd As ComponentModel.PropertyDescriptor = ComponentModel.TypeDescriptor.GetProperties(Pt)("PointImage")
        Dim Editor = CType(pd.GetEditor(GetType(Drawing.Design.UITypeEditor)), Drawing.Design.UITypeEditor)
        ' The picker lists the built-in icons of QResources; a double click on one takes it and closes the picker.
        Dim Service As New DropDown With {.Act = Sub(c)
                                                     Dim List = Find(Of ListView)(c, "lstvIconsInternal")
                                                     Dim Flag As ListViewItem = List.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "flag")
                                                     Flag.Selected = True
                                                     Raise(List, "OnDoubleClick", EventArgs.Empty)
                                                 End Sub}
        pd.SetValue(Pt, Editor.EditValue(Service, pd.GetValue(Pt)))
        Assert.True(Service.Closed)
        Assert.NotNull(Pt.PointImage)
        Assert.Equal("flag", Pt.PointImage.Tag)
        ' The point keeps the icon as PNG bytes (what a project file stores).
        Using ms As New MemoryStream(Pt.PointImageBytes), Img As Image = Image.FromStream(ms)
            Assert.Equal(ImageFormat.Png.Guid, Img.RawFormat.Guid)
            Assert.Equal(Pt.PointImage.Size, Img.Size)
        End Using
    End Sub

    <Fact>
    Public Sub GoogleMapsWindowOpensFromTheWindowMenuAndItsMapMovesTheView()
        Dim P = Started()
        Dim Mc As Crownwood.DotNetMagic.Menus.MenuCommand = P.FindMenuCommand(P.frmMain.GetMainMenu(), "Shows or hides the Google Earth tool")
        Dim F As Zennoza.frmGoogleMaps = P.frmMain.fGoogleMaps
        Dim Browser = Find(Of Microsoft.Web.WebView2.WinForms.WebView2)(F, "WebBrowser1")
        Dim SyncZoom As Boolean = P.Settings.GoogleMapsSyncZoom
        If Mc.Checked Then Mc.OnClick(EventArgs.Empty)
        SetView(P, 401000, 300500, 25)
        Try
            ' The window opens on its local page; the map is not active until a page from the web has come.
            Mc.OnClick(EventArgs.Empty)
            Application.DoEvents()
            Assert.True(F.Visible)
            Assert.Equal("file:///Map.html", Browser.Source.OriginalString)
            Assert.False(P.GoogleMapsActive)
            Assert.False(P.ExecuteGoogleMapsScripts(New ArrayList From {"maps.setZoom(3);"}))
            Browser.Source = New Uri("http://127.0.0.1/")
            Application.DoEvents()
            Assert.True(P.GoogleMapsActive)
            Assert.True(P.ExecuteGoogleMapsScripts(New ArrayList From {"maps.setZoom(3);"}))
            ' The map reports its new bounds, ((south, west), (north, east)): the view follows.
            P.Settings.GoogleMapsSyncZoom = True
            Call New Zennoza.frmGoogleMaps.ScriptInterface().zoomChangedEvent("((52.49, -1.51), (52.51, -1.49))")
            Dim X1, Y1, X2, Y2 As Double
            P.WorldConverter.MathConvert(100, 800, -1.51, 52.49, X1, Y1)
            P.WorldConverter.MathConvert(100, 800, -1.49, 52.51, X2, Y2)
            Assert.Equal((X1 + X2) / 2, P.MapScreen.Xc, 6)
            Assert.Equal((Y1 + Y2) / 2, P.MapScreen.Yc, 6)
            Assert.Equal((X2 - X1) / 200, P.MapScreen.ZoomFactor, 6)
        Finally
            P.Settings.GoogleMapsSyncZoom = SyncZoom
            If Mc.Checked Then Mc.OnClick(EventArgs.Empty)
            P.GoogleMapsActive = False
        End Try
    End Sub

    <Fact>
    Public Sub SegmentScriptsWriteTheirCoordinatesInTheirOrderWithADecimalPoint()
        Started()
        Dim S As New Zennoza.cSegment
        S.Points.Add(New Zennoza.cPoint(15.5, 46.25, 0, False))
        ' The earth viewer's script (KML) takes longitude first.
        Assert.Contains("<coordinates>15.5,46.25,", String.Join(vbLf, S.PrepareGEScript().Cast(Of String)()))
        Dim Culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' A decimal comma, as the regional settings of many users give it.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Dim Script As String = String.Join(vbLf, S.GetGoogleMapsScripts().Cast(Of String)())
            Assert.Contains("{lat: 46.25, lon: 15.5}", Script)
            Assert.Contains("LatLng(46.25, 15.5)", Script)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Culture
        End Try
    End Sub

    <Fact>
    Public Sub DistanceUnitChosenInTheUnitsMenuShowsOnThePoints()
        Dim P = Started()
        ' The unit tables' names are hidden: two distance units as the table would give them.
        Dim Metrics() As Zennoza.cPublic.sMetricConversion = P.Metrics, Keep As Integer = P.Settings.DisplayDistanceId
        P.Metrics = {Nothing, New Zennoza.cPublic.sMetricConversion With {.Id = 1, .Name = "m", .DisplayName = "metres", .Factor = 1, .Unit = "m", .DecPlaces = 0},
                     New Zennoza.cPublic.sMetricConversion With {.Id = 2, .Name = "km", .DisplayName = "kilometres", .Factor = 0.001, .Unit = "km", .DecPlaces = 1}}
        P.Settings.DisplayDistanceId = 1
        Dim Pt As New Zennoza.cPoint With {.Distance = 1500}
        Dim W As New Zennoza.cWpts : W.Points.Add(Pt)
        Dim L As New Zennoza.cLayer : L.MapObjects.Add(W)
        Dim G As New Zennoza.cGroup : G.Name = "h16" : G.Layers.Add(L)
        P.Groups.Add(G)
        Try
            Assert.Equal("1500m", Pt.DisplayDistance)
            P.frmMain.CreateDisplayMenus()
            Dim Units = P.frmMain.mnuDisplayDistance.MenuCommands.Cast(Of Crownwood.DotNetMagic.Menus.MenuCommand).ToList
            Assert.Equal({"metres", "kilometres"}, Units.Select(Function(u) u.Text))
            Assert.True(Units(0).Checked)
            Units(1).OnClick(EventArgs.Empty)
            Assert.Equal(2, P.Settings.DisplayDistanceId)
            Assert.False(Units(0).Checked)
            Assert.Equal("1.5km", Pt.DisplayDistance.Replace(",", "."))
        Finally
            P.Groups.Remove(G)
            P.Metrics = Metrics
            P.Settings.DisplayDistanceId = Keep
            P.frmMain.CreateDisplayMenus()
        End Try
    End Sub

End Class
