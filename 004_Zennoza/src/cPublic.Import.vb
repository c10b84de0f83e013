Imports System.IO
Imports System.Xml.Serialization
Imports DravaRex

Partial Public Class cPublic

    ''' <summary>
    ''' Reads a GPX 1.0 file through DravaRex's gpx10 types and hands it on in the gpx11 form that
    ''' the import takes: the file's name and description, waypoints, routes and tracks with each
    ''' point's position, height, time, name, comment, description and symbol. Returns Nothing,
    ''' after logging, when the file is no GPX 1.0 either.
    ''' </summary>
    Private Function ReadGpx10File(ByVal InputFile As String) As gpx11.gpxType
        Dim Gpx10 As gpx10.gpxType
        Try
            Using FS As New FileStream(InputFile, FileMode.Open, FileAccess.Read)
                Gpx10 = CType(New XmlSerializer(GetType(gpx10.gpxType)).Deserialize(FS), gpx10.gpxType)
            End Using
        Catch ex As Exception
            LogError(Script.ProgramName, Script.FileName, "cPublic", "ReadGpx10File", "", ex.Message, InputFile, False)
            Return Nothing
        End Try

        Dim Gpx As New gpx11.gpxType
        Gpx.metadata = New gpx11.metadataType
        Gpx.metadata.name = Gpx10.name
        Gpx.metadata.desc = Gpx10.desc
        If Gpx10.wpt IsNot Nothing Then Gpx.wpt = Array.ConvertAll(Of gpx10.gpxWpt, gpx11.wptType)(Gpx10.wpt, AddressOf Gpx10Point)
        If Gpx10.rte IsNot Nothing Then
            Gpx.rte = Array.ConvertAll(Gpx10.rte, Function(r) New gpx11.rteType With {
                .name = r.name, .cmt = r.cmt, .desc = r.desc,
                .rtept = If(r.rtept Is Nothing, Nothing, Array.ConvertAll(Of gpx10.gpxRteRtept, gpx11.wptType)(r.rtept, AddressOf Gpx10Point))})
        End If
        If Gpx10.trk IsNot Nothing Then
            Gpx.trk = Array.ConvertAll(Gpx10.trk, Function(t) New gpx11.trkType With {
                .name = t.name, .cmt = t.cmt, .desc = t.desc,
                .trkseg = If(t.trkseg Is Nothing, Nothing, Array.ConvertAll(t.trkseg, Function(s) New gpx11.trksegType With {
                    .trkpt = If(s.trkpt Is Nothing, Nothing, Array.ConvertAll(Of gpx10.gpxTrkTrksegTrkpt, gpx11.wptType)(s.trkpt, AddressOf Gpx10Point))}))})
        End If
        Return Gpx
    End Function

    ''' <summary>One GPX 1.0 waypoint, route point or track point (their fields share names) as a gpx11 point.</summary>
    Private Shared Function Gpx10Point(ByVal P As Object) As gpx11.wptType
        Return New gpx11.wptType With {
            .lat = P.lat, .lon = P.lon, .ele = P.ele, .eleSpecified = P.eleSpecified,
            .time = P.time, .timeSpecified = P.timeSpecified,
            .name = P.name, .cmt = P.cmt, .desc = P.desc, .sym = P.sym}
    End Function

End Class
