Imports System.Globalization
Imports DravaRex

''' <summary>
''' GPX files written by hand (two waypoints, a route of three points, a track of two segments) read
''' into the gpx11 and gpx10 types through XmlSerializer, as 004 and cWrapper do, and written back.
''' </summary>
Public Class GpxTests

    ''' <summary>
    ''' Data files are looked up in a data folder next to the test assembly, so they have to be
    ''' copied to the build output.
    ''' </summary>
    Private Shared Function DataFile(Name As String) As String
        Return Path.Combine(Path.GetDirectoryName(GetType(GpxTests).Assembly.Location), "data", Name)
    End Function

    ''' <summary>
    ''' Builds one comparable string per point, for example "wpt|Bridge|46.5547|15.6459|275.5|-".
    ''' The invariant culture keeps the decimal point a dot on every machine. The Specified flags,
    ''' not the values, decide whether elevation or time is shown or given as "-". Times are
    ''' converted to UTC and written in the "s" pattern, which has no zone suffix.
    ''' </summary>
    Private Shared Function Line(Kind As String, Name As String, Lat As Decimal, Lon As Decimal, Ele As Decimal, EleSet As Boolean, Time As Date, TimeSet As Boolean) As String
        Dim inv As CultureInfo = CultureInfo.InvariantCulture
        Return String.Join("|", Kind, Name, Lat.ToString(inv), Lon.ToString(inv),
                           If(EleSet, Ele.ToString(inv), "-"),
                           If(TimeSet, Time.ToUniversalTime.ToString("s", inv), "-"))
    End Function

    ' One line per point, in file order: waypoints, route points, then track points by segment.
    Private Shared Function Points(g As gpx11.gpxType) As List(Of String)
        Dim l As New List(Of String)
        For Each w In g.wpt
            l.Add(Line("wpt", w.name, w.lat, w.lon, w.ele, w.eleSpecified, w.time, w.timeSpecified))
        Next
        For Each r In g.rte
            For Each p In r.rtept
                l.Add(Line("rte " & r.name, p.name, p.lat, p.lon, p.ele, p.eleSpecified, p.time, p.timeSpecified))
            Next
        Next
        For Each t In g.trk
            ' The segment is walked by index so that its number goes into the kind, as in "trk
            ' Ride 1" for the second segment. A point without a name leaves an empty field, as in
            ' "trk Ride 0||...".
            For s As Integer = 0 To t.trkseg.Length - 1
                For Each p In t.trkseg(s).trkpt
                    l.Add(Line("trk " & t.name & " " & s, p.name, p.lat, p.lon, p.ele, p.eleSpecified, p.time, p.timeSpecified))
                Next
            Next
        Next
        Return l
    End Function

    ''' <summary>
    ''' This walks the gpx10 types in the same order and writes the same line format as the gpx11
    ''' overload, so the two tests' expected strings are built alike.
    ''' </summary>
    Private Shared Function Points(g As gpx10.gpxType) As List(Of String)
        Dim l As New List(Of String)
        For Each w In g.wpt
            l.Add(Line("wpt", w.name, w.lat, w.lon, w.ele, w.eleSpecified, w.time, w.timeSpecified))
        Next
        For Each r In g.rte
            For Each p In r.rtept
                l.Add(Line("rte " & r.name, p.name, p.lat, p.lon, p.ele, p.eleSpecified, p.time, p.timeSpecified))
            Next
        Next
        For Each t In g.trk
            For s As Integer = 0 To t.trkseg.Length - 1
                For Each p In t.trkseg(s).trkpt
                    l.Add(Line("trk " & t.name & " " & s, p.name, p.lat, p.lon, p.ele, p.eleSpecified, p.time, p.timeSpecified))
                Next
            Next
        Next
        Return l
    End Function

    <Fact>
    Public Sub Gpx11FileReadsAndWritesBackTheSamePoints()
        Dim w As New cWrapper(Nothing)
        Dim err As Exception = Nothing
        Dim g As gpx11.gpxType = w.OpenGpx(DataFile("hand11.gpx"), err)
        Assert.Null(err)
        Dim before As List(Of String) = Points(g)
        ' The ten lines are two waypoints at 0–1, three route points at 2–4 and five track points
        ' at 5–9. Index 6 is the second point of segment 0, and index 9 lies in segment 1 and has
        ' neither elevation nor time.
        Assert.Equal(10, before.Count)
        Assert.Equal("wpt|Bridge|46.5547|15.6459|275.5|-", before(0))
        Assert.Equal("trk Ride 0||46.51|15.61|272.25|2024-05-01T08:11:00", before(6))
        Assert.Equal("trk Ride 1||46.54|15.64|-|-", before(9))
        Assert.Equal("Flag", g.wpt(0).sym)
        Assert.Equal("Drava walk", g.metadata.name)

        ' 004's export leaves a spare empty slot at the end of each array; it must not be written.
        ReDim Preserve g.wpt(g.wpt.Length)
        Dim tmp As String = Path.GetTempFileName()
        Try
            ' Before the file is read back, it is checked at the XML level: the root must be in
            ' the GPX 1.1 namespace and carry version "1.1".
            Assert.True(w.SaveGpx(g, tmp, err))
            Dim root As XElement = XDocument.Load(tmp).Root
            Assert.Equal("{http://www.topografix.com/GPX/1/1}gpx", root.Name.ToString)
            Assert.Equal("1.1", root.Attribute("version").Value)

            Dim back As gpx11.gpxType = w.OpenGpx(tmp, err)
            ' The whole lists must be equal, in order. An extra point written for the spare array
            ' slot would make this fail.
            Assert.Equal(before, Points(back))
            ' The track's drawing extension (004 keeps its display settings there) comes back too.
            Dim ext As Xml.XmlElement = back.trk(0).extensions.Any(0)
            ' extensions.Any holds the elements that no property maps. The first one must come
            ' back as the drawing element, with linewidth still the text "3".
            Assert.Equal("drawing", ext.LocalName)
            Assert.Equal("3", ext.GetAttribute("linewidth"))
        Finally
            File.Delete(tmp)
        End Try
    End Sub

    <Fact>
    Public Sub Gpx10FileReadsAndWritesBackTheSamePoints()
        ' The 1.0 file is read with an XmlSerializer built here instead of through OpenGpx,
        ' because OpenGpx rejects it, as OpenGpxGivesNothingAndTheErrorForAGpx10File shows.
        Dim ser As New XmlSerializer(GetType(gpx10.gpxType))
        Dim g As gpx10.gpxType
        Using fs As New FileStream(DataFile("hand10.gpx"), FileMode.Open, FileAccess.Read)
            g = DirectCast(ser.Deserialize(fs), gpx10.gpxType)
        End Using
        Dim before As List(Of String) = Points(g)
        Assert.Equal(10, before.Count)
        ' In this file index 3 is the second route point, which has no name, elevation or time.
        ' Index 5 is the first track point.
        Assert.Equal("rte Along the river||46.558|15.65|-|-", before(3))
        Assert.Equal("trk Ride 0||46.5|15.6|270|2024-05-01T08:10:00", before(5))
        Assert.Equal("1.0", g.version)

        Dim ms As New MemoryStream
        ser.Serialize(ms, g)
        ' The stream is rewound after writing, so that Deserialize reads the document from its
        ' start.
        ms.Position = 0
        Dim back As gpx10.gpxType = DirectCast(ser.Deserialize(ms), gpx10.gpxType)
        Assert.Equal(before, Points(back))
        ' An element that no property maps (speed) is kept.
        Assert.Equal("speed", back.trk(0).trkseg(0).trkpt(0).Any(0).LocalName)
    End Sub

    <Fact>
    Public Sub OpenGpxGivesNothingAndTheErrorForAGpx10File()
        Dim err As Exception = Nothing
        Assert.Null(New cWrapper(Nothing).OpenGpx(DataFile("hand10.gpx"), err))
        ' XmlSerializer raises InvalidOperationException for a document it cannot read into the
        ' target type. OpenGpx hands that exception back through err instead of throwing.
        Assert.IsType(Of InvalidOperationException)(err)
    End Sub

    <Fact>
    Public Sub AFileThatOpenGpxCannotReadIsLetGo()
        ' A temporary copy is used so that the exclusive open below is tested on a file that no
        ' other test opens.
        Dim tmp As String = Path.GetTempFileName()
        Try
            File.Copy(DataFile("hand10.gpx"), tmp, True)
            Dim err As Exception = Nothing
            ' Opening the file afterwards with FileShare.None fails while any handle to it is
            ' still open, so a stream left open by OpenGpx would make this test fail.
            Assert.Null(New cWrapper(Nothing).OpenGpx(tmp, err))
            ' Nothing holds the file any more: it opens for writing with no sharing.
            Using fs As New FileStream(tmp, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            End Using
        Finally
            ' The temporary file is deleted in Finally, so it is removed even when an assertion
            ' fails.
            File.Delete(tmp)
        End Try
    End Sub

End Class
