Imports System.Globalization
Imports System.Xml.Linq
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri
Imports NetTopologySuite.IO.Esri.Dbf.Fields
Imports NetTopologySuite.IO.Esri.Shapefiles.Writers
Imports QuareRo.cLayers
Imports Zennoza

''' <summary>
''' Files written here are imported as File > Import imports them (cPublic.ImportFromFile
''' with the import type that the chosen filter gives), exported as File > Export writes them, and
''' imported again. The types list itself comes from a file whose name is a hidden string, so its
''' filters stay empty: the types are handed over by code, as the list would give them.
''' </summary>
Public Class ImportExportTests
    Implements IDisposable

    Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

    ''' <summary>The program behind its gate, with its main window shown (and left open).</summary>
    Private Shared Function Started() As cPublic
        Dim Pub As cPublic = BehindTheGate.Start()
        Dim f As Form = Pub.GetMainForm()
        If Not f.Visible Then f.Show()
        Application.DoEvents()
        Return Pub
    End Function

    ' Each test leaves the project as it found it (saved, without its imports), so that closing the
    ' main window at the end asks nothing.
    Private ReadOnly GroupsBefore As Integer = P.Groups.Count, MapsBefore As Integer = P.UserMaps.Count
    Private ReadOnly SavedBefore As Boolean = P.ProjectSaved

    Public Sub Dispose() Implements IDisposable.Dispose
        If P.Groups.Count > GroupsBefore Then P.Groups.RemoveRange(GroupsBefore, P.Groups.Count - GroupsBefore)
        If P.UserMaps.Count > MapsBefore Then P.UserMaps.RemoveRange(MapsBefore, P.UserMaps.Count - MapsBefore)
        P.SelectionProject.Clear()
        P.ProjectSaved = SavedBefore
        P.frmMain.fExplorer.PopulateProject("", False)
    End Sub

    ''' <summary>How many entries of the program's error log (log.txt in its data folder) name Where.</summary>
    Private Shared Function Logged(Where As String) As Integer
        Dim Log As String = P.ApplicationDataFolder & "\log.txt"
        If Not File.Exists(Log) Then Return 0
        Return File.ReadAllLines(Log).Count(Function(l) l.Contains(Where))
    End Function

    Private Shared Function IE(Code As String) As cPublic.sImportExport
        Return New cPublic.sImportExport With {.Code = Code}
    End Function

    Private Shared Function TempFile(Ext As String) As String
        Dim d As String = Path.Combine(Path.GetTempPath, "h15ie", Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(d)
        Return Path.Combine(d, "in" & Ext)
    End Function

    ''' <summary>One line per point of the group, in order: the point's name, note, latitude, longitude.</summary>
    Private Shared Function Points(G As cGroup) As List(Of String)
        Dim l As New List(Of String)
        For Each Layer As cLayer In G.Layers
            For Each mo As cMapObject In Layer.MapObjects
                Dim pts As New ArrayList
                If TypeOf mo Is cTrack Then
                    For Each s As cMapObject In CType(mo, cTrack).Segments : pts.AddRange(s.Points) : Next
                Else
                    pts.AddRange(mo.Points)
                End If
                For Each pt As cPoint In pts
                    l.Add(String.Join("|", pt.Name, pt.Note, pt.Latitude.ToString("0.00000", Inv), pt.Longitude.ToString("0.00000", Inv)))
                Next
            Next
        Next
        Return l
    End Function

    Private Shared Function LastGroup() As cGroup
        Return CType(P.Groups(P.Groups.Count - 1), cGroup)
    End Function

    ''' <summary>
    ''' Shows a dialog as the program shows it (ShowDialog) and acts on it once it is up; message
    ''' boxes that come up meanwhile are closed and their count is returned.
    ''' </summary>
    Private Shared Function WhileShown(Of T As Form)(Show As Action, Act As Action(Of T)) As Integer
        Dim done As Boolean = False, Failed As Exception = Nothing
        Dim boxes As Integer = BoxesWhile(Show, Sub(f)
                                                    If TypeOf f Is T AndAlso f.Visible AndAlso Not done Then
                                                        done = True
                                                        ' Posted, not run in the tick: a box it brings up then gets the timer's ticks.
                                                        ' A failure closes the dialog (rather than leave it waiting) and is thrown after it.
                                                        f.BeginInvoke(Sub()
                                                                          Try
                                                                              Act(CType(f, T))
                                                                          Catch ex As Exception
                                                                              Failed = ex
                                                                              f.Close()
                                                                          End Try
                                                                      End Sub)
                                                    End If
                                                End Sub)
        If Failed IsNot Nothing Then Throw New Exception("While the dialog was shown", Failed)
        Assert.True(done)
        Return boxes
    End Function

    ''' <summary>Message boxes closed so far, and what to do with other open forms meanwhile (one timer, on while a dialog runs).</summary>
    Private Shared ReadOnly Boxes As New List(Of Form)
    Private Shared OnForm As Action(Of Form)
    Private Shared BoxTimer As Timer
    Private Shared ReadOnly P As cPublic = Started()

    ''' <summary>Runs Show; message boxes that it brings up are closed and counted, other open forms go to Other.</summary>
    Private Shared Function BoxesWhile(Show As Action, Optional Other As Action(Of Form) = Nothing) As Integer
        If BoxTimer Is Nothing Then
            BoxTimer = New Timer With {.Interval = 50}
            AddHandler BoxTimer.Tick, Sub()
                                          For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                                              If f.GetType.Name = "MessageBoxForm" Then
                                                  ' Once only: a second Close of a box still closing ends the next dialog at once.
                                                  If Not Boxes.Contains(f) Then Boxes.Add(f) : f.Close()
                                              ElseIf OnForm IsNot Nothing Then
                                                  OnForm(f)
                                              End If
                                          Next
                                      End Sub
        End If
        Dim Before As Integer = Boxes.Count
        OnForm = Other
        BoxTimer.Start()
        Try
            Show()
            ' Under Mono a box can come back from Show before it is closed: let the timer see it.
            For i As Integer = 1 To 10
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            Next
        Finally
            BoxTimer.Stop()
            OnForm = Nothing
        End Try
        Return Boxes.Count - Before
    End Function

    Private Shared Function Find(Of T As Control)(Parent As Control, Name As String) As T
        Return CType(Parent.Controls.Find(Name, True)(0), T)
    End Function

    ''' <summary>Picks the coordinate system by id in a form's list (cListItem's ItemData holds the id).</summary>
    Private Shared Sub PickCrdSys(Combo As ComboBox, Id As Integer)
        For i As Integer = 0 To Combo.Items.Count - 1
            If Val(CType(Combo.Items(i), cListItem).ItemData) = Id Then Combo.SelectedIndex = i : Return
        Next
        Throw New Xunit.Sdk.XunitException("coordinate system " & Id & " not offered")
    End Sub

    Private Const Gpx11 As String = "<?xml version=""1.0"" encoding=""utf-8""?>" &
        "<gpx version=""1.1"" creator=""t"" xmlns=""http://www.topografix.com/GPX/1/1"">" &
        "<wpt lat=""46.5547"" lon=""15.6459""><ele>275</ele><name>Bridge</name><desc>Old bridge</desc></wpt>" &
        "<wpt lat=""46.5601"" lon=""15.6502""><name>Tower</name></wpt>" &
        "<rte><name>Walk</name><rtept lat=""46.55"" lon=""15.64""><name>A</name></rtept><rtept lat=""46.56"" lon=""15.66""><name>B</name></rtept></rte>" &
        "</gpx>"

    ''' <summary>Imports a file, exports the group as GPX 1.1 (File > Export's GPX type) and imports that again.</summary>
    Private Shared Function GpxRoundTrip(G As cGroup) As List(Of String)
        Dim tmp As String = Path.GetTempFileName, out As String = TempFile(".gpx")
        Assert.True(P.ConvertProjectObjectsToGpxFile(New ArrayList From {G}, tmp, False, False))
        Assert.True(P.GpsBabelConvertFromGpx(tmp, out, IE("GPX"), False))
        File.Delete(tmp)
        Assert.Equal("{http://www.topografix.com/GPX/1/1}gpx", XDocument.Load(out).Root.Name.ToString)
        Assert.True(P.ImportFromFile(out, IE("gpx")))
        Return Points(LastGroup)
    End Function

    <Fact>
    Public Sub Gpx11FileImportsExportsAndImportsAgain()
        Dim f As String = TempFile(".gpx")
        File.WriteAllText(f, Gpx11)
        Assert.True(P.ImportFromFile(f, IE("gpx")))
        Dim G As cGroup = LastGroup()
        Assert.Equal("in.gpx", G.Name)
        Dim before As List(Of String) = Points(G)
        Assert.Equal(4, before.Count)
        Assert.Contains("Bridge|Old bridge|46.55470|15.64590", before)
        Assert.Contains("B||46.56000|15.66000", before)
        Assert.Equal(before, GpxRoundTrip(G))
    End Sub

    <Fact>
    Public Sub Gpx10FileImportsThroughTheGpx10Types()
        Dim f As String = TempFile(".gpx")
        File.WriteAllText(f, Gpx11.Replace("GPX/1/1", "GPX/1/0").Replace("version=""1.1""", "version=""1.0"""))
        Assert.True(P.ImportFromFile(f, IE("gpx")))
        Dim before As List(Of String) = Points(LastGroup)
        Assert.Equal(4, before.Count)
        Assert.Contains("Bridge|Old bridge|46.55470|15.64590", before)
        Assert.Equal(before, GpxRoundTrip(LastGroup))
    End Sub

    <Fact>
    Public Sub AFileThatIsNoGpxImportsNothing()
        Dim f As String = TempFile(".gpx")
        File.WriteAllText(f, "<kml/>")
        Dim n As Integer = P.Groups.Count
        Assert.False(P.ImportFromFile(f, IE("gpx")))
        Assert.Equal(n, P.Groups.Count)
    End Sub

    <Fact>
    Public Sub RouteAndTrackGoToGpxAndBackWithAllTheirPoints()
        ' As a device import hands them on: converted to GPX and back in memory, with no file between.
        Dim R As New cRoute With {.Name = "Walk"}
        Dim S As New cSegment
        For Each ll As Double() In {New Double() {15.64, 46.55}, New Double() {15.66, 46.56}}
            R.Points.Add(New cPoint(ll(0), ll(1), 0, False))
            S.Points.Add(New cPoint(ll(0), ll(1), 0, False))
        Next
        Dim T As New cTrack With {.Name = "Ride"}
        T.Segments.Add(S)
        Dim n As Integer = Logged("ConvertFromGpx")
        Dim R2 As New cRoute, T2 As New cTrack
        Assert.True(R2.ConvertFromGpx(R.ConvertToGpx()))
        Assert.Equal(2, R2.Points.Count)
        Assert.True(T2.ConvertFromGpx(T.ConvertToGpx()))
        Assert.Equal(2, CType(Assert.Single(T2.Segments), cSegment).Points.Count)
        Assert.Equal(n, Logged("ConvertFromGpx"))
    End Sub

    <Fact>
    Public Sub TrackExportsAsDelimitedTextWithItsNameInAColumnOfItsOwn()
        Dim S As New cSegment With {.Name = "Leg"}
        S.Points.Add(New cPoint(15.64, 46.55, 0, False))
        Dim T As New cTrack With {.Name = "Ride"}
        T.Segments.Add(S)
        Dim out As String = TempFile(".txt")
        Using w As New StreamWriter(out)
            T.ExportDelimitedText(w, ";", "Trips", "Layer", "")
        End Using
        Assert.StartsWith("Trips;Layer;Ride;Leg;;", File.ReadAllLines(out)(0))
    End Sub

    ''' <summary>Runs frmImportTextDelimited as ImportFromFile shows it: semicolons, the given columns, WGS 84.</summary>
    Private Shared Function ImportText(FileName As String, Header As Boolean, Name As Integer, Note As Integer, X As Integer, Y As Integer) As Integer
        ' The unit tables' file names are hidden: the form lists the height and speed units from 1 on.
        Dim Metrics() As cPublic.sMetricConversion = P.Metrics, CSpeed() As cPublic.sMetricConversion = P.CSpeed
        If P.Metrics Is Nothing OrElse P.Metrics.Length < 2 Then P.Metrics = {Nothing, New cPublic.sMetricConversion With {.Id = 1, .Name = "m", .Factor = 1, .Unit = "m"}}
        If P.CSpeed Is Nothing OrElse P.CSpeed.Length < 2 Then P.CSpeed = {Nothing, New cPublic.sMetricConversion With {.Id = 1, .Name = "km/h", .Factor = 1, .Unit = "km/h"}}
        Try
            ' The form leaves out of its list the coordinate-system menu's item whose text is
            ' language text 1692 (the separator, "-").
            Return WithLanguage("<en1692>-</en1692>", Function() ImportTextNow(FileName, Header, Name, Note, X, Y))
        Finally
            P.Metrics = Metrics
            P.CSpeed = CSpeed
        End Try
    End Function

    ''' <summary>
    ''' Runs Act with a language file holding the given texts: the language file's name is hidden, and
    ''' some forms take their markers from it.
    ''' </summary>
    Private Shared Function WithLanguage(Of R)(Texts As String, Act As Func(Of R)) As R
        Dim Lang As String = P.Settings.Language, Nav As Xml.XPath.XPathNavigator = P.XLangNav
        P.Settings.Language = "*/en"
        P.XLangNav = New Xml.XPath.XPathDocument(New StringReader("<lang>" & Texts & "</lang>")).CreateNavigator
        Try
            Return Act()
        Finally
            P.Settings.Language = Lang
            P.XLangNav = Nav
        End Try
    End Function

    Private Shared Function ImportTextNow(FileName As String, Header As Boolean, Name As Integer, Note As Integer, X As Integer, Y As Integer) As Integer
        Return WhileShown(Of frmImportTextDelimited)(
            Sub() Assert.True(P.ImportFromFile(FileName, IE("convcsv"))),
            Sub(frm)
                Find(Of RadioButton)(frm, "rbD2").Checked = True
                Find(Of CheckBox)(frm, "chkHeader").Checked = Header
                Find(Of Button)(frm, "btnApplyOptions").PerformClick()
                PickCrdSys(Find(Of ComboBox)(frm, "cmbCrdSys"), 100)
                Find(Of ComboBox)(frm, "cmbName").SelectedIndex = Name
                Find(Of ComboBox)(frm, "cmbNote").SelectedIndex = Note
                Find(Of ComboBox)(frm, "cmbX").SelectedIndex = X
                Find(Of ComboBox)(frm, "cmbY").SelectedIndex = Y
                Find(Of Button)(frm, "btnFinish").PerformClick()
            End Sub)
    End Function

    <Fact>
    Public Sub DelimitedTextImportsExportsAndImportsAgain()
        Dim f As String = TempFile(".txt")
        File.WriteAllLines(f, {"Name;Note;Lon;Lat", "Bridge;Old bridge;15.6459;46.5547", "Tower;;15.6502;46.5601"})
        Dim n As Integer = P.Groups.Count
        Assert.Equal(0, ImportText(f, True, 1, 2, 3, 4))
        Assert.Equal(n + 1, P.Groups.Count)
        Dim before As List(Of String) = Points(LastGroup)
        Assert.Equal({"Bridge|Old bridge|46.55470|15.64590", "Tower||46.56010|15.65020"}, before.ToArray)

        ' File > Export, delimited text: group;layer;object;note;name;note;url;lon;lat;...
        Dim out As String = TempFile(".txt")
        WhileShown(Of frmExportTextDelimited)(
            Sub()
                Dim frm As New frmExportTextDelimited
                frm.Init(New ArrayList From {LastGroup()}, out)
                frm.ShowDialog()
                frm.Dispose()
            End Sub,
            Sub(frm)
                Find(Of RadioButton)(frm, "rbD2").Checked = True
                Find(Of CheckBox)(frm, "chkHeader").Checked = False
                Find(Of Button)(frm, "btnFinish").PerformClick()
            End Sub)
        Assert.StartsWith("in.txt;", File.ReadAllLines(out)(0))
        Assert.Equal(0, ImportText(out, False, 5, 6, 8, 9))
        Assert.Equal(before, Points(LastGroup))
    End Sub

    <Fact>
    Public Sub DelimitedTextWithABadLineAndAMissingColumnImportsTheRest()
        Dim f As String = TempFile(".txt")
        File.WriteAllLines(f, {"Name;Note;Lon;Lat", "Bridge;;15.6459;46.5547", "Bad;;east;46.5", "Short;no coordinates", "Tower;;15.6502;46.5601"})
        Dim n As Integer = Logged("frmImportDelimitedText.FinishImport")
        ImportText(f, True, 1, 2, 3, 4)
        Assert.Equal(n + 1, Logged("frmImportDelimitedText.FinishImport"))
        ' The row without coordinates is logged and left out (a message tells of it); a number
        ' that does not read (east) is taken as 0, as Val reads it.
        Assert.Equal({"Bridge||46.55470|15.64590", "Bad||46.50000|0.00000", "Tower||46.56010|15.65020"}, Points(LastGroup).ToArray)
    End Sub

    <Fact>
    Public Sub DelimitedTextWithoutAGroupingColumnImportsOneObject()
        Dim f As String = TempFile(".txt")
        File.WriteAllLines(f, {"Name;Note;Lon;Lat", "Bridge;;15.6459;46.5547", "Tower;;15.6502;46.5601"})
        Assert.Equal(0, ImportText(f, True, 1, 2, 3, 4))
        ' No grouping column: every row goes into the one object, which keeps its default name.
        Dim Objects = CType(LastGroup.Layers(0), cLayer).MapObjects
        Assert.Equal(1, Objects.Count)
        Dim Wpts As cWpts = CType(Objects(0), cWpts)
        Assert.Equal(2, Wpts.Points.Count)
        Assert.NotEqual("False", Wpts.Name)
    End Sub

    ''' <summary>Runs frmImportShape as ImportFromFile shows it, WGS 84, names and notes from the given columns.</summary>
    Private Shared Sub ImportShape(FileName As String, Name As Integer, Note As Integer)
        Assert.Equal(0, WhileShown(Of frmImportShape)(
            Sub() Assert.True(P.ImportFromFile(FileName, IE("shp"))),
            Sub(frm)
                PickCrdSys(Find(Of ComboBox)(frm, "cmbCrdSys"), 100)
                Find(Of ComboBox)(frm, "cmbName").SelectedIndex = Name
                Find(Of ComboBox)(frm, "cmbNote").SelectedIndex = Note
                Find(Of Button)(frm, "btnFinish").PerformClick()
            End Sub))
    End Sub

    <Fact>
    Public Sub ShapefileImportsWithItsAttributesExportsAndImportsAgain()
        Dim f As String = TempFile(".shp")
        Dim Fields() As DbfField = {New DbfCharacterField("NAME", 20), New DbfCharacterField("NOTE", 20)}
        Using w = Shapefile.OpenWrite(f, New ShapefileWriterOptions(ShapeType.PointZM, Fields))
            Dim Add = Sub(Name As String, Note As String, C As CoordinateZ)
                          w.Geometry = New NetTopologySuite.Geometries.Point(C)
                          w.Fields(0).Value = Name
                          w.Fields(1).Value = Note
                          w.Write()
                      End Sub
            Add("Bridge", "Old bridge", New CoordinateZ(15.6459, 46.5547, 275))
            Add("Tower", "", New CoordinateZ(15.6502, 46.5601, 280))
        End Using
        ImportShape(f, 1, 2)
        Dim before As List(Of String) = Points(LastGroup)
        Assert.Equal({"Bridge|Old bridge|46.55470|15.64590", "Tower||46.56010|15.65020"}, before.ToArray)

        ' File > Export, shapefile in WGS 84: the points' geometry and heights; the program writes
        ' no attributes, so the points come back under their default names.
        Dim out As String = TempFile(".shp")
        Assert.True(P.ExportToShapeFile(New ArrayList From {LastGroup()}, out, False, 100))
        ImportShape(out, 0, 0)
        Dim back As List(Of String) = Points(LastGroup)
        Assert.Equal(before.Select(Function(s) s.Substring(s.IndexOf("|4"))), back.Select(Function(s) s.Substring(s.IndexOf("|4"))))
        Assert.Equal(275, CType(CType(LastGroup.Layers(0), cLayer).MapObjects(0), cMapObject).Points(0).Altitude, 3)
    End Sub

    <Fact>
    Public Sub ShapefileLineOfTwoPartsImportsAsTwoRoutesOfTheirOwnPoints()
        Dim f As String = TempFile(".shp")
        Using w = Shapefile.OpenWrite(f, New ShapefileWriterOptions(ShapeType.PolyLine, New DbfCharacterField("NAME", 20)))
            Dim Part = Function(Lon As Double) New LineString({New Coordinate(Lon, 46.5), New Coordinate(Lon, 46.6)})
            w.Geometry = New MultiLineString({Part(15.1), Part(15.2)})
            w.Fields(0).Value = "River"
            w.Write()
        End Using
        ImportShape(f, 0, 0)
        Assert.Equal({"15.10000", "15.10000", "15.20000", "15.20000"}, Points(LastGroup).Select(Function(s) s.Substring(s.LastIndexOf("|") + 1)))
    End Sub

    ' ----- The older layer files (cQuo1x), written from 005's records in the order cQuo1x reads them -----

    Private Shared Sub WritePen(w As BinaryWriter, p As sDrawPen)
        w.Write(p.Color) : w.Write(p.DashStyle) : w.Write(p.EndCap) : w.Write(p.Height) : w.Write(p.StartCap) : w.Write(p.Width)
    End Sub

    Private Shared Sub WriteAtrs(w As BinaryWriter, l As ArrayList)
        w.Write(If(l Is Nothing, 0, l.Count))
        If l Is Nothing Then Return
        For Each a As sEntAttrib In l
            w.Write(a.Id) : w.Write(If(a.Name, "")) : w.Write(If(a.Tag, "")) : w.Write(CInt(a.Type)) : w.Write(CStr(a.Data))
        Next
    End Sub

    Private Shared Sub WriteEnt(w As BinaryWriter, e As sEntities)
        w.Write(e.eId) : w.Write(If(e.eName, "")) : w.Write(If(e.eTag, "")) : w.Write(If(e.eNote, "")) : w.Write(If(e.eClickAction, "")) : w.Write(If(e.eDrawType, ""))
        w.Write(e.eVisible) : w.Write(e.eLabelVisible) : w.Write(e.eDynaSizeEnabled) : w.Write(e.eDelEntIfPtsLess) : w.Write(e.dAngle)
        w.Write(e.dBrush.Color1) : w.Write(e.dBrush.Color2) : w.Write(e.dBrush.Style)
        w.Write(e.dBrushEx.Color1) : w.Write(e.dBrushEx.Color2) : w.Write(e.dBrushEx.Style) : w.Write(e.dDynaSizeMeters)
        w.Write(-1) : WritePen(w, e.dPen) : WritePen(w, e.dPenEx) : WritePen(w, e.dPenEx2) : w.Write(CInt(e.dPosition))
        w.Write(If(e.dText.DrawFont.Name, "")) : w.Write(e.dText.DrawFont.Size) : w.Write(e.dText.DrawFont.Style) : w.Write(If(e.dText.DrawText, ""))
        w.Write(e.lBackBrush.Color1) : w.Write(e.lBackBrush.Color2) : w.Write(e.lDrawAtrIndex) : w.Write(e.lDrawLabelId)
        w.Write(If(e.lFont.Name, "")) : w.Write(e.lFont.Size) : w.Write(e.lFont.Style) : w.Write(e.lFrontBrush.Color1) : w.Write(e.lFrontBrush.Color2)
        WritePen(w, e.lPen) : w.Write(CInt(e.lPosition))
        w.Write(e.pWgsRect.X1) : w.Write(e.pWgsRect.Y1) : w.Write(e.pWgsRect.X2) : w.Write(e.pWgsRect.Y2)
        w.Write(e.eAllowMapEdit) : w.Write(e.lLabelInCentroid) : w.Write(e.eClickable) : w.Write(e.eEditable)
        w.Write(e.eSaveable) : w.Write(e.eExportable) : w.Write(e.ePrintable)
        w.Write(e.pWgsCentroid.X) : w.Write(e.pWgsCentroid.Y) : w.Write(e.pWgsCentroid.Z)
        w.Write(If(e.eStyle, "")) : w.Write(If(e.eParam1, "")) : w.Write(If(e.eParam2, ""))
        WriteAtrs(w, e.eAtr)
        w.Write(e.pWgsPts.Count)
        For Each pt As sEntPoint In e.pWgsPts
            w.Write(pt.X) : w.Write(pt.Y) : w.Write(pt.Z) : WriteAtrs(w, pt.pAtr)
        Next
    End Sub

    Private Shared Sub WriteLayer(w As BinaryWriter, l As sLayer)
        w.Write(l.Id) : w.Write(If(l.Name, "")) : w.Write(If(l.Tag, "")) : w.Write(If(l.Note, "")) : w.Write(If(l.PlugKey, "")) : w.Write(-1)
        w.Write(l.Clickable) : w.Write(l.Editable) : w.Write(l.Visible) : w.Write(l.LabelVisible) : w.Write(l.IsProject)
        w.Write(l.VisibleRange.Enabled) : w.Write(l.VisibleRange.MinMetersPerPixel) : w.Write(l.VisibleRange.MaxMetersPerPixel)
        w.Write(l.TransparentColor) : w.Write(l.pCanBeNormalWithoutPlug) : w.Write(l.pCanBeSaveable) : w.Write(l.pCanBeExportable)
        w.Write(l.pChangeClickable) : w.Write(l.pChangeEditable) : w.Write(l.pChangeName) : w.Write(l.pChangeNote)
        w.Write(If(l.pLayerActivationAction, "")) : w.Write(If(l.pLayerActivationKey, "")) : w.Write(If(l.pPlugNotExistAction, ""))
        w.Write(l.pChangeVisible) : w.Write(l.pChangeVisibleRange) : w.Write(l.pChangeLabelVisible) : w.Write(l.pCanBePrintable)
        w.Write(If(l.Param1, "")) : w.Write(If(l.Param2, "")) : w.Write(l.EntCoordSysId)
        w.Write(l.Ent.Count)
        For Each e As sEntities In l.Ent : WriteEnt(w, e) : Next
    End Sub

    Private Shared Function EntPt(X As Double, Y As Double, Note As String) As sEntPoint
        Dim a As New ArrayList
        If Note <> "" Then a.Add(New sEntAttrib With {.Id = 1, .Name = "n", .Tag = "NOTE", .Type = AtribType.aString, .Data = Note})
        Return New sEntPoint With {.X = X, .Y = Y, .Z = 275, .pAtr = a}
    End Function

    <Fact>
    Public Sub OldLayerFileImportsWithItsPointsAndExportsAsGpx()
        Dim font As New sDrawFont With {.Name = "Arial", .Size = 8}
        Dim wpts As New sEntities With {.eName = "Bridge", .eDrawType = KEY_POINT_WPTS, .eVisible = True, .lFont = font,
            .eAtr = New ArrayList, .pWgsPts = New ArrayList From {EntPt(15.6459, 46.5547, "Old bridge")}}
        Dim route As New sEntities With {.eName = "Walk", .eDrawType = KEY_POINT_ROUTE, .eVisible = True, .lFont = font,
            .eAtr = New ArrayList, .pWgsPts = New ArrayList From {EntPt(15.64, 46.55, "start"), EntPt(15.66, 46.56, "")}}
        Dim l As New sLayer With {.Name = "Drava", .Note = "by the river", .Visible = True, .Ent = New ArrayList From {wpts, route}}

        Dim ms As New MemoryStream, w As New BinaryWriter(ms)
        w.Write("p") : w.Write("1.0") : w.Write("") : w.Write("")
        w.Write(1) : w.Write(2) : WriteLayer(w, l)
        w.Flush()
        Dim f As String = TempFile(".qpf")
        Assert.True(P.Zip.CompressFromStreamToFile(ms, f, "project"))

        ' ImportFromQuo1x once the file is chosen.
        Dim G As cGroup = P.Quo1x.ConvertToProject(f)
        Assert.NotNull(G)
        P.Groups.Add(G)
        Assert.Equal("Drava", CType(G.Layers(0), cLayer).Name)
        Dim before As List(Of String) = Points(G)
        Assert.Equal("Bridge|Old bridge|46.55470|15.64590", before(0))
        Assert.Equal(3, before.Count)
        Assert.EndsWith("|start|46.55000|15.64000", before(1))
        ' The export writes routes before waypoints.
        Assert.Equal(before.OrderBy(Function(x) x), GpxRoundTrip(G).OrderBy(Function(x) x))
    End Sub

    <Fact>
    Public Sub AnOldLayerFileCutShortImportsNothing()
        Dim ms As New MemoryStream, w As New BinaryWriter(ms)
        w.Write("p") : w.Write("1.0") : w.Write("") : w.Write("") : w.Write(1) : w.Write(1) : w.Write(0) : w.Write("Drava")
        w.Flush()
        Dim f As String = TempFile(".qpf")
        Assert.True(P.Zip.CompressFromStreamToFile(ms, f, "project"))
        ' The short read is logged, a message tells of it, and no group comes back.
        Dim n As Integer = Logged("OpenQuo1xProject")
        BoxesWhile(Sub() Assert.Null(P.Quo1x.ConvertToProject(f)))
        Assert.Equal(n + 1, Logged("OpenQuo1xProject"))
    End Sub

    ' ----- A map image with its world file, the calibration tool, the GPS device -----

    ''' <summary>The corners (x1, y1 ... x4, y4) that a user map keeps, read from its saved record.</summary>
    Private Shared Function Corners(Map As cUserMap) As String
        Dim ms As New MemoryStream, w As New BinaryWriter(ms)
        Map.Save(w)
        ms.Position = 0
        Dim r As New BinaryReader(ms)
        r.ReadString() : r.ReadString() : r.ReadBoolean() : r.ReadString()
        Return String.Join(" ", Enumerable.Range(0, 8).Select(Function(i) r.ReadDouble().ToString("0.000", Inv)))
    End Function

    Private Shared Function ImageFile() As String
        Dim f As String = TempFile(".png")
        Using b As New Bitmap(20, 10)
            b.Save(f, Imaging.ImageFormat.Png)
        End Using
        Return f
    End Function

    <Fact>
    Public Sub MapImageImportsWithTheCornersOfItsWorldFile()
        Dim f As String = ImageFile()
        ' Cell size, rotations, negative cell height, then the upper left corner.
        File.WriteAllLines(Path.ChangeExtension(f, ".map"), {"0.01", "0", "0", "-0.01", "15.6", "46.6"})
        Dim n As Integer = P.UserMaps.Count
        ' ImportMapImage once the image is chosen (no .qct of it yet).
        Dim frm As New frmImportMapImage With {.MapImageFile = f, .MapImage = Image.FromFile(f)}
        WhileShown(Of frmImportMapImage)(
            Sub() frm.ShowDialog(P.GetMainForm),
            Sub(x)
                Assert.Equal({"15.6", "46.5", "15.8", "46.6"}, {"txtX1", "txtY1", "txtX2", "txtY2"}.Select(Function(t) Find(Of TextBox)(x, t).Text).ToArray)
                PickCrdSys(Find(Of ComboBox)(x, "cmbCrdSys"), 100)
                Find(Of Button)(x, "btnOK").PerformClick()
            End Sub)
        frm.MapImage.Dispose()
        frm.Dispose()
        Assert.Equal(n + 1, P.UserMaps.Count)
        Dim Map As cUserMap = CType(P.UserMaps(n), cUserMap)
        Assert.Equal("in.png", Map.Name)
        Assert.Equal("15.600 46.600 15.800 46.600 15.800 46.500 15.600 46.500", Corners(Map))
    End Sub

    <Fact>
    Public Sub CalibrationToolPlacesAnImageFromTwoPoints()
        Dim f As String = ImageFile()
        Dim n As Integer = P.UserMaps.Count
        ' As the explorer's button opens it, with the image as its Open button loads it.
        Dim frm As New frmCalibrationTool
        frm.Show(P.GetMainForm)
        frm.Map = New Bitmap(f)
        frm.MapFile = f
        PickCrdSys(Find(Of ComboBox)(frm, "cmbMapProjection"), 100)
        ' Points typed in degrees and minutes (101): CalibrateUserMap reads decimal degrees (100)
        ' through a hidden string, which then drops their decimal point.
        PickCrdSys(Find(Of ComboBox)(frm, "cmbInputCrdSys"), 101)
        Dim Num = Function(Name As String) Find(Of NumericUpDown)(frm, Name)
        Num("numPts1X").Maximum = 20 : Num("numPts2X").Maximum = 20 : Num("numPts1Y").Maximum = 10 : Num("numPts2Y").Maximum = 10
        Num("numPts1X").Value = 0 : Num("numPts1Y").Value = 0 : Num("numPts2X").Value = 20 : Num("numPts2Y").Value = 10
        Find(Of TextBox)(frm, "txtPts1X").Text = "15 36" : Find(Of TextBox)(frm, "txtPts1Y").Text = "46 36"
        Find(Of TextBox)(frm, "txtPts2X").Text = "15 48" : Find(Of TextBox)(frm, "txtPts2Y").Text = "46 30"
        Find(Of Button)(frm, "btnOK").PerformClick()
        Assert.Equal(n + 1, P.UserMaps.Count)
        Assert.Equal("15.600 46.600 15.800 46.600 15.800 46.500 15.600 46.500", Corners(CType(P.UserMaps(n), cUserMap)))
    End Sub

    ''' <summary>File > Import: the kind chosen, on Next, reaches its importer (the device dialog, which names its ports with text 464, or the file dialog titled with text 396).</summary>
    <Fact>
    Public Sub ImportKindChosenReachesItsImporter()
        Dim Menu = CType(P.GetMainForm.Controls.Find("mnuMain", True)(0), Crownwood.DotNetMagic.Menus.MenuControl)
        Dim Reached = Function(Choice As String) As String
                          Dim Seen As New List(Of Form), Shown As String = Nothing
                          WithLanguage("<en396>Import file</en396><en464>COM</en464>", Function() BoxesWhile(Sub() P.FindMenuCommand(Menu, "str22220").OnClick(EventArgs.Empty),
                              Sub(f)
                                  If Not f.Modal OrElse Not f.Visible OrElse Seen.Contains(f) Then Return
                                  Seen.Add(f)
                                  If TypeOf f Is frmImport Then
                                      Find(Of RadioButton)(f, Choice).Checked = True
                                      Find(Of Button)(f, "btnNext").PerformClick()
                                  Else
                                      Shown = f.GetType.Name & " " & f.Text
                                      f.Close()
                                  End If
                              End Sub))
                          Return Shown
                      End Function
        Assert.StartsWith("frmGpsImportExport ", Reached("rbGps"))
        Assert.Equal("DialogForm Import file", Reached("rbFile"))
    End Sub

    <Fact>
    Public Sub GpsDeviceDialogListsThePortsAndOffersNoDeviceWithoutTheTypesList()
        Dim n As Integer = P.Groups.Count
        ' The device types come from the import/export types list, whose file name is hidden. The
        ' ports are named with language text 464 before their number.
        WithLanguage("<en464>COM</en464>", Function() WhileShown(Of frmGpsImportExport)(
            Sub() P.ImportFromGps(),
            Sub(frm)
                Assert.Equal(SerialNET.Port.List.Length, Find(Of ComboBox)(frm, "cmbPort").Items.Count)
                Assert.Equal(0, Find(Of ComboBox)(frm, "cmbGpsDevice").Items.Count)
                Assert.False(Find(Of Button)(frm, "btnFinish").Enabled)
                Find(Of Button)(frm, "btnCancel").PerformClick()
            End Sub))
        Assert.Equal(n, P.Groups.Count)
    End Sub

    ' ----- A GPS log of the mobile device, the device's folder, export options, batch conversion -----

    ''' <summary>A line of the device's GPS log: ticks, longitude, latitude, altitude, speed, bearing, fix, satellites.</summary>
    Private Shared Function LogLine(Lon As String, Lat As String, Sats As String) As String
        Return String.Join(";", "", "", "", "", "", New DateTime(2026, 5, 1, 10, 0, 0).Ticks.ToString(Inv), Lon, Lat, "", "", "275", "", "4.5", "90", "3D", "0", "0", Sats)
    End Function

    <Fact>
    Public Sub GpsLogImportsAsATrackWithASegmentPerSatelliteCountAndSkipsAShortLine()
        Dim f As String = TempFile(".pl")
        File.WriteAllLines(f, {LogLine("15.6459", "46.5547", "7"), "1;2;3", LogLine("15.6502", "46.5601", "7"), LogLine("15.65", "46.56", "8")})
        Assert.True(P.ImportFromFile(f, IE("qmxt")))
        Assert.Equal("in.pl", LastGroup.Name)
        Dim Track As cTrack = Assert.IsType(Of cTrack)(Assert.Single(CType(LastGroup.Layers(0), cLayer).MapObjects))
        Assert.Equal(2, Track.Segments.Count)
        Dim pts As List(Of String) = Points(LastGroup)
        Assert.Equal(3, pts.Count)
        Assert.EndsWith("|Fix: 3D|46.55470|15.64590", pts(0))
        Dim First As cPoint = CType(CType(Track.Segments(0), cSegment).Points(0), cPoint)
        Assert.Equal(New DateTime(2026, 5, 1, 10, 0, 0), First.DateTime)
        Assert.Equal(4.5, First.Speed, 3)
    End Sub

    <Fact>
    Public Sub DeviceDialogListsTheLogsAndFilesAndWantsOneTicked()
        Dim Root As String = Path.GetDirectoryName(TempFile(""))
        Directory.CreateDirectory(Path.Combine(Root, "layers", "gps_logs"))
        Directory.CreateDirectory(Path.Combine(Root, "files"))
        For Each n As String In {"layers/gps_logs/b.pl", "layers/gps_logs/a.pl", "layers/gps_logs/a.txt", "files/walk.pf"}
            File.WriteAllText(Path.Combine(Root, n), "")
        Next
        ' As ImportFromBrasatorMobileXTDevice shows it once the device's folder is found.
        Dim dlg As New frmImportFromQmxt
        Assert.True(dlg.Init(Root))
        Dim Result As DialogResult, Stayed As Boolean = False, Answered As Integer = BehindTheGate.MessageBoxTexts.Count
        Dim boxes As Integer = WhileShown(Of frmImportFromQmxt)(
            Sub() Result = dlg.ShowDialog(P.GetMainForm),
            Sub(frm)
                Dim Logs As CheckedListBox = Find(Of CheckedListBox)(frm, "lstGpsLogs")
                Assert.Equal({"a.pl", "b.pl"}, Logs.Items.Cast(Of String).ToArray)
                Assert.Equal({"walk.pf"}, Find(Of CheckedListBox)(frm, "lstGpxFiles").Items.Cast(Of String).ToArray)
                ' Nothing ticked: a message, and the dialog stays.
                Find(Of Button)(frm, "btnFinish").PerformClick()
                Stayed = frm.Visible
                Logs.SetItemChecked(1, True)
                Find(Of Button)(frm, "btnFinish").PerformClick()
            End Sub)
        ' Its box may be answered by either timer.
        Assert.True(Stayed AndAlso boxes + BehindTheGate.MessageBoxTexts.Count - Answered >= 1)
        Assert.Equal(DialogResult.OK, Result)
        Assert.Equal("b.pl", Find(Of CheckedListBox)(dlg, "lstGpsLogs").CheckedItems(0))
        dlg.Dispose()
    End Sub

    <Fact>
    Public Sub ShapefileExportWritesInTheCoordinateSystemPickedInItsDialog()
        Dim pt As New cPoint(15.6459, 46.5547)
        Dim out As String = TempFile(".shp")
        ' ExportToFile's shapefile type hands no system (-1): frmExportShape asks for it.
        WhileShown(Of frmExportShape)(
            Sub() Assert.True(P.ExportToShapeFile(New ArrayList From {pt}, out, True, -1)),
            Sub(frm)
                PickCrdSys(Find(Of ComboBox)(frm, "cmbCrdSys"), 200)
                Find(Of Button)(frm, "btnFinish").PerformClick()
            End Sub)
        Dim E, N As Double
        Assert.True(P.WorldConverter.MathConvert(100, 200, 15.6459, 46.5547, E, N))
        Dim At As Coordinate = Assert.Single(Shapefile.ReadAllGeometries(out)).Coordinate
        Assert.Equal(E, At.X, 3)
        Assert.Equal(N, At.Y, 3)

        ' Cancelled, nothing is written.
        Dim Cancelled As String = TempFile(".shp")
        WhileShown(Of frmExportShape)(
            Sub() Assert.False(P.ExportToShapeFile(New ArrayList From {pt}, Cancelled, True, -1)),
            Sub(frm) Find(Of Button)(frm, "btnCancel").PerformClick())
        Assert.False(File.Exists(Cancelled))
    End Sub

    <Fact>
    Public Sub DelimitedTextExportWithAnEmptyOtherSeparatorWaitsForOne()
        Dim pt As New cPoint(15.6459, 46.5547) With {.Name = "Bridge"}
        Dim out As String = TempFile(".txt")
        Dim WrittenAtFirst As Boolean = True, Answered As Integer = BehindTheGate.MessageBoxTexts.Count
        Dim boxes As Integer = WhileShown(Of frmExportTextDelimited)(
            Sub()
                Dim frm As New frmExportTextDelimited
                frm.Init(New ArrayList From {pt}, out)
                frm.ShowDialog()
                frm.Dispose()
            End Sub,
            Sub(frm)
                Find(Of RadioButton)(frm, "rbD5").Checked = True
                Find(Of CheckBox)(frm, "chkHeader").Checked = False
                Find(Of Button)(frm, "btnFinish").PerformClick()
                WrittenAtFirst = File.Exists(out)
                Find(Of TextBox)(frm, "txtOther").Text = "|"
                Find(Of Button)(frm, "btnFinish").PerformClick()
            End Sub)
        Assert.True(boxes + BehindTheGate.MessageBoxTexts.Count - Answered >= 1)
        Assert.False(WrittenAtFirst)
        Assert.StartsWith("Bridge|||15.6459|46.5547|", File.ReadAllLines(out)(0).Replace(",", "."))
    End Sub

    <Fact>
    Public Sub BatchConverterWithoutTheTypesListOffersNoTypeAndConvertsNothing()
        Dim InDir As String = Path.GetDirectoryName(TempFile("")), OutDir As String = Path.GetDirectoryName(TempFile(""))
        File.WriteAllText(Path.Combine(InDir, "walk.gpx"), Gpx11)
        Dim Bar = CType(P.GetMainForm.Controls.Find("mnuMain", False)(0), Crownwood.DotNetMagic.Menus.MenuControl)
        Dim Types As Integer = -1, Answered As Integer = BehindTheGate.MessageBoxTexts.Count
        ' File > Batch conversion. The types come from the import types list, whose file name is hidden.
        Dim boxes As Integer = WhileShown(Of frmBatchConverter)(
            Sub() P.FindMenuCommand(Bar, "str55814").OnClick(EventArgs.Empty),
            Sub(frm)
                Types = Find(Of ComboBox)(frm, "cmbInputFileType").Items.Count
                Find(Of TextBox)(frm, "txtInputFolder").Text = InDir
                Find(Of TextBox)(frm, "txtOutputFolder").Text = OutDir
                Find(Of Button)(frm, "btnConvert").PerformClick()
                Find(Of Button)(frm, "btnClose").PerformClick()
            End Sub)
        Assert.Equal(0, Types)
        ' Its box (no type chosen) may be answered by either timer.
        Assert.True(boxes + BehindTheGate.MessageBoxTexts.Count - Answered >= 1)
        Assert.Empty(Directory.GetFiles(OutDir))
    End Sub

End Class
