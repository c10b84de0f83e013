Imports OpenNETCF.IO
Imports System.Drawing
Imports System.Data.SQLite
Imports System.Xml
Imports System.Math
Imports System.Text.RegularExpressions
Imports Microsoft.Win32
Imports System.Xml.Serialization
Imports System.IO
Imports DravaRex

Partial Public Class cPublic


#Region "Export to GPX file"
    ' Convert list of project objects to GPX file
    ' project objects can be cGroup, cLayer, cRoute, cTracks, cSegment, cWpts (points of interest), cPoint, cArea, cCircle, cImage, cNote
    Public Function ConvertProjectObjectsToGpxFile(ByVal ProjectObjects As ArrayList, ByVal GpxFile As String, ByVal ShowGUI As Boolean, Optional ByVal Verbose As Boolean = True) As Boolean
        ' show progress bar and export is running
        If ShowGUI Then
            frmMain.Cursor = Cursors.WaitCursor
            SetInfoText(GetLanguageValue(433), False)
        End If
        Dim Success As Boolean = False

        ' objects
        Dim Group As cGroup = Nothing
        Dim Layer As cLayer = Nothing
        Dim MapObject As cMapObject = Nothing
        Dim Route As cRoute = Nothing
        Dim Wpts As cWpts = Nothing
        Dim Track As cTrack = Nothing
        Dim Segment As cSegment = Nothing
        Dim Area As cArea = Nothing
        Dim Point As cPoint = Nothing

        ' lists of objects to be exported
        Dim Routes As New ArrayList
        Dim Tracks As New ArrayList
        Dim Wpts2 As New ArrayList
        Dim Segments As New ArrayList
        Dim Areas As New ArrayList

        ' number of map objects that cannot be exported
        Dim nCount As Integer = 0
        For i As Integer = 0 To ProjectObjects.Count - 1

            ' check each element and process it according to its type
            Select Case ProjectObjects(i).GetType.Name
                Case "cGroup"

                    ' cast to cGroup
                    Group = ProjectObjects(i)

                    ' make sure that group is not copyright and prepare its elements
                    If Group.Copyright < 1 Then Group.PrepareForGpx(Routes, Tracks, Wpts2, Areas, nCount)

                Case "cLayer"

                    ' cast to cLayer
                    Layer = ProjectObjects(i)

                    ' make sure that layer is not copyright and prepare its elements
                    If Layer.Copyright < 1 Then Layer.PrepareForGpx(Routes, Tracks, Wpts2, Areas, nCount)

                Case "cRoute"
                    ' prepare route

                    ' cast to cRoute
                    Route = ProjectObjects(i)

                    ' make sure that route is not copyright nor ghost and add it to collection
                    If Route.Copyright < 1 And Route.IsGhost = False Then Routes.Add(Route)

                Case "cWpts"

                    ' cast to cWpts
                    Wpts = ProjectObjects(i)

                    ' make sure that points are not copyright nor ghost and add them to collection
                    If Wpts.Copyright < 1 And Wpts.IsGhost = False Then
                        Wpts2.AddRange(Wpts.Points)
                    End If

                Case "cTrack"

                    ' cast it to track
                    Track = ProjectObjects(i)

                    ' make sure that item is not copyright nor ghost before adding it to collection
                    If Track.Copyright < 1 And Track.IsGhost = False Then Tracks.Add(Track)

                Case "cSegment"

                    ' cast it to segment
                    Segment = ProjectObjects(i)

                    ' make sure that item is not copyright nor ghost then add it to collection
                    If Segment.Copyright < 1 And Segment.IsGhost = False Then Segments.Add(Segment)

                Case "cArea"

                    ' cast it to area
                    Area = ProjectObjects(i)

                    ' make sure that item is not copyright nor ghost then add it to collection
                    If Area.Copyright < 1 And Area.IsGhost = False Then Areas.Add(Area)

                Case "cPoint"

                    ' cast to cPoint
                    Point = ProjectObjects(i)
                    Wpts2.Add(Point)

                Case Else

                    ' cast to cMapObject
                    MapObject = ProjectObjects(i)

                    ' check it object is not ghost and add object to counter
                    If Not MapObject.IsGhost Then nCount += 1

            End Select
        Next

        ' if there are objects that cannot be exported
        If nCount > 0 And Verbose = True Then
            Dim Result As System.Windows.Forms.DialogResult = MessageBox.Show(GetLanguageValue(584), CStr(Script.AppName + GetLanguageValue(436)), System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button1)
            If Result = System.Windows.Forms.DialogResult.Yes = False Then
                Success = False
                GoTo ExportEnds
            End If
        End If

        ' set progress bar
        If ShowGUI Then SetProgressBar(0, Routes.Count + Tracks.Count + Wpts2.Count + Segments.Count + Areas.Count, 0, False)


        ' create new instance of gpx11.gpxType
        Dim gpx As New gpx11.gpxType

        ' declare a route, a track, a segment and a point
        Dim Rte As gpx11.rteType = Nothing
        Dim Track2 As gpx11.trkType = Nothing
        Dim Segment2 As gpx11.trksegType = Nothing
        Dim wpt As gpx11.wptType = Nothing

        ' prepare creator and version of file
        gpx.creator = CStr(Script.AppName)
        gpx.version = "1.1"

        ' prepare extras - create instance
        gpx.metadata = New gpx11.metadataType
        gpx.metadata.desc = GetLanguageValue(443, CStr(Script.GetLocalCopyOfGpx_gpx))
        gpx.metadata.time = Date.Now
        gpx.metadata.timeSpecified = True

        ' prepare extras - add link
        gpx.metadata.link = New gpx11.linkType(1) {}

        Dim LinkType As New gpx11.linkType
        LinkType.text = CStr(Script.AppFirstLetter)
        LinkType.href = CStr(Script.Link)
        gpx.metadata.link(0) = LinkType

        ' prepare error count collection
        Dim ErrCount As Integer = 0

        ' prepare arrays of routes, tracks and points
        ReDim gpx.rte(Routes.Count)
        ReDim gpx.trk(Tracks.Count)
        ReDim gpx.wpt(Wpts2.Count)

        ' convert routes one by one
        For X As Integer = 0 To Routes.Count - 1

            ' get route number X
            Route = Routes(X)

            Rte = Route.ConvertToGpx

            ' check if route was created and add it to collection
            If Rte IsNot Nothing Then
                gpx.rte(X) = Rte
            Else
                ErrCount += 1
            End If
            If ShowGUI Then
                Progress.Value += 1
            End If
        Next

        ' convert points one by one
        For X As Integer = 0 To Wpts2.Count - 1

            ' get point number X
            Point = Wpts2(X)
            wpt = Point.ConvertToGpx

            ' check if point was created and add it to collection
            If wpt IsNot Nothing Then
                gpx.wpt(X) = wpt
            Else
                ErrCount += 1
            End If
            If ShowGUI Then
                Progress.Value += 1
            End If
        Next

        ' convert tracks one by one
        For X As Integer = 0 To Tracks.Count - 1

            ' get track number X
            Track = Tracks(X)

            Track2 = Track.ConvertToGpx

            ' check if track was created and add it to collection
            If Track2 IsNot Nothing Then
                gpx.trk(X) = Track2
            Else
                ErrCount += 1
            End If
            If ShowGUI Then
                Progress.Value += 1
            End If
        Next

        ' declare new track for segments
        If Segments.Count > 0 Then
            Dim Track3 As New gpx11.trkType

            ' set name for group of segments
            Track3.name = GetLanguageValue(561)

            ' redim track type
            ReDim Track3.trkseg(Segments.Count)

            ' convert segments one by one
            For X As Integer = 0 To Segments.Count - 1

                ' get segment number X
                Segment = Segments(X)

                Segment2 = Segment.ConvertToGpx

                ' check if segment was created and add it to collection
                If Segment2 IsNot Nothing Then
                    Track3.trkseg(X) = Segment2
                Else
                    ErrCount += 1
                End If
                If ShowGUI Then
                    Progress.Value += 1
                End If
            Next

            ' add segments in the free slot after the tracks
            gpx.trk(Tracks.Count) = Track3
        End If

        ' check if there are areas to export
        If Areas.Count > 0 Then

            ' save areas
            gpx.extensions = New gpx11.extensionsType
            ReDim gpx.extensions.Any(Areas.Count - 1)

            ' convert areas one by one
            For X As Integer = 0 To Areas.Count - 1

                ' get area number X
                Area = Areas(X)

                ' convert to XML element
                gpx.extensions.Any(X) = Area.ToXml()
                If ShowGUI Then
                    Progress.Value += 1
                End If
            Next

        End If

        ' check if any object could not be converted
        If ErrCount > 0 And Verbose = True Then
            Dim Result As DialogResult = MessageBox.Show(GetLanguageValue(435), CStr(Script.AppName + GetLanguageValue(436)), System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button1)
            If Result = Windows.Forms.DialogResult.Yes = False Then
                Success = False
                GoTo ExportEnds
            End If
        End If

        'serialize gpx
        Try

            ' serialize xml
            Using saveFile As New FileStream(GpxFile, FileMode.Create, FileAccess.Write, FileShare.Read)
                Dim s As New XmlSerializer(GetType(gpx11.gpxType))
                s.Serialize(saveFile, gpx)
                saveFile.Flush()
                saveFile.Close()
            End Using

            ' success
            Success = True

        Catch ex As Exception

            ' log error
            LogError(CStr(Script.UnableToSaveWaypoints), CStr(Script.CannotSaveWaypoints), "Zennoza", "cPublic", "397", ex.Message, "", Verbose)
            Success = False

        End Try

        ' end exporting
ExportEnds:

        ' hide progress bar and enable buttons export
        If ShowGUI Then
            ' hide progress bar
            SetProgressBar(0, 0, 0, True)
            SetInfoText("", True)
            frmMain.Cursor = Cursors.Default
        End If

        ' return value
        Return Success
    End Function
#End Region

End Class
