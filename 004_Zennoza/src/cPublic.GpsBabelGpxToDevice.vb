' Runs the bundled gpsbabel.exe with caller-supplied arguments, and separately turns a parsed GPX
' 1.1 document into a cGroup of map objects. Both functions can drive the shared progress bar,
' info text and wait cursor, and reset them on the way out. The process function uses GoTo labels.
' A failed start jumps straight to Cleanup. A failure after start goes to KillAndClose, so the
' process and its streams are still released before Cleanup. Success means the process was started
' and read without error and wrote nothing to standard error.
Option Explicit On

Imports DravaRex.Conversion
Imports System.Xml
Imports System.Drawing.Drawing2D
Imports System.Globalization.CultureInfo
Imports DravaRex
Imports DravaRex.Projection
Imports System.IO


Partial Public Class cPublic

#Region "Global Controls"
#End Region

    Public Function GpsBabelGpxToGpsDevice(Args As String, Optional ShowGUI As Boolean = True) As Boolean

        If ShowGUI Then
            frmMain.Cursor = Cursors.WaitCursor
            ' The range 0 to 7 matches the seven Progress.Value steps set below.
            SetProgressBar(0, 7, 0, False)
            SetInfoText(GetLanguageValue(582), False)
        End If


        Dim b1 = False

        Dim p As New Process

        Dim mystreamw As StreamWriter
        Dim mystreamr, myerrorsr As StreamReader
        Dim text As String
        Dim errortext As String
        Dim errortask As Task(Of String) = Nothing
        ' Set only for failures after the process started, so that cleanup still runs but the
        ' standard error check is skipped and False is returned.
        Dim failed As Boolean = False

        Try
            p.StartInfo.FileName = ApplicationFolder() & "pgm\gpsbabel.exe"
            p.StartInfo.Arguments = Args
            p.StartInfo.UseShellExecute = False
            p.StartInfo.CreateNoWindow = True
            p.StartInfo.RedirectStandardInput = True
            p.StartInfo.RedirectStandardOutput = True
            p.StartInfo.RedirectStandardError = True
            p.Start()
        Catch ex As Exception
            LogError(CStr(Script.Name), CStr(Script.Version), "GpsBabelGpxToGpsDevice", "Parameters", "Start", ex.Message, "", True)
            b1 = False
            ' Nothing was started, so killing and closing are skipped.
            GoTo Cleanup
        End Try

        If ShowGUI Then Progress.Value = 1

        Try
            mystreamw = p.StandardInput()
            mystreamw.AutoFlush = True
            mystreamr = p.StandardOutput()
            myerrorsr = p.StandardError()
            ' Reading standard error asynchronously before standard output is read to the end
            ' keeps both pipes draining, so the child cannot stall on a full error buffer while
            ' this code waits on output.
            errortask = myerrorsr.ReadToEndAsync()
        Catch ex As Exception
            LogError(CStr(Script.Name), CStr(Script.Version), "GpsBabelGpxToGpsDevice", "Parameters", "Streams", ex.Message, "", True)
            b1 = False
            failed = True
            GoTo KillAndClose
        End Try

        If ShowGUI Then Progress.Value = 2

        text = ""
        Try
            ' Standard error is read in the background while standard output is read to the end.
            text = Trim(mystreamr.ReadToEnd)
        Catch ex As Exception
            LogError(CStr(Script.Name), CStr(Script.Version), "GpsBabelGpxToGpsDevice", "Parameters", "StandardOutput", ex.Message, "", True)
            b1 = False
            failed = True
            GoTo KillAndClose
        End Try

        If ShowGUI Then Progress.Value = 3

        errortext = ""
        Try
            ' Result blocks until the error stream ends; a fault in the read task surfaces here as
            ' an exception.
            errortext = Trim(errortask.Result)
        Catch ex As Exception
            LogError(CStr(Script.Name), CStr(Script.Version), "GpsBabelGpxToGpsDevice", "Parameters", "StandardError", ex.Message, "", True)
            b1 = False
            failed = True
            GoTo KillAndClose
        End Try

        If ShowGUI Then Progress.Value = 4

KillAndClose:
        Try
            ' After both streams end the process has usually exited; Kill matters mainly when a
            ' stream step failed part way.
            If Not p.HasExited Then p.Kill()
        Catch ex As Exception
            LogError(CStr(Script.Name), CStr(Script.Version), "GpsBabelGpxToGpsDevice", "Parameters", "Kill", ex.Message, "", False)
        End Try

        If ShowGUI Then Progress.Value = 5

        Try
            ' The streams are unassigned if the stream step failed, hence the Nothing checks.
            If mystreamw IsNot Nothing Then mystreamw.Close()
            If mystreamr IsNot Nothing Then mystreamr.Close()
            If myerrorsr IsNot Nothing Then myerrorsr.Close()
            p.Close()
            p.Dispose()
        Catch ex As Exception
            LogError(CStr(Script.Name), CStr(Script.Version), "GpsBabelGpxToGpsDevice", "Parameters", "Close", ex.Message, "", False)
        End Try

        If ShowGUI Then Progress.Value = 6
        If failed Then GoTo Cleanup

        ' Any text on standard error, even a warning, counts as failure, and the message box
        ' appears even when ShowGUI is False.
        If errortext <> "" Then
            MessageBox.Show(GetLanguageValue(583, errortext), CStr(Script.Name + GetLanguageValue(436)), MessageBoxButtons.OK, MessageBoxIcon.Error)

            LogError(CStr(Script.Name), CStr(Script.Version), "GpsBabelGpxToGpsDevice", "Parameters", "GpsBabel", errortext, "", False)
            b1 = False
        Else
            If ShowGUI Then Progress.Value = 7
            b1 = True
        End If

Cleanup:
        If ShowGUI Then
            SetProgressBar(0, 0, 0, True)
            SetInfoText("", True)
            frmMain.Cursor = Cursors.Default
        End If

        Return b1
    End Function


    ''' <summary>
    ''' Builds a group named after the file with exactly one layer that receives every converted
    ''' route, waypoint set, track and area. Items whose conversion returns False are left out. The
    ''' group is returned even if the document held nothing, in which case its layer is empty.
    ''' </summary>
    Public Function ConvertGpxToProjectObjects(Gpx As DravaRex.gpx11.gpxType, FileName As String, ShowGUI As Boolean) As cGroup

        If ShowGUI Then
            frmMain.Cursor = Cursors.WaitCursor
            SetInfoText(GetLanguageValue(432), False)
        End If

        Dim grp As New cGroup
        grp.Name = FileName

        Dim GpxName As String = ""
        Dim GpxNote As String = ""

        If Gpx.metadata IsNot Nothing Then
            GpxName = CheckString(Gpx.metadata.name)
            GpxNote = CheckString(Gpx.metadata.desc)
        End If

        Dim lyr As New cLayer
        lyr.Name = GpxName
        If lyr.Name = "" Then
            ' For a new group with no layers yet, this gives language text 158 followed by "_1".
            lyr.Name = GetLanguageValue(158) & "_" & (grp.Layers.Count + 1).ToString
        End If

        lyr.Note = GpxNote
        grp.Layers.Add(lyr)

        Dim routes, wpts, tracks, ext As Integer
        If Gpx.rte IsNot Nothing Then routes = Gpx.rte.Length Else routes = 0
        If Gpx.wpt IsNot Nothing Then wpts = Gpx.wpt.Length Else wpts = 0
        If Gpx.trk IsNot Nothing Then tracks = Gpx.trk.Length Else tracks = 0
        ' The Else belongs to the inner If; when extensions is Nothing, ext keeps its default of
        ' 0.
        If Gpx.extensions IsNot Nothing Then If Gpx.extensions.Any IsNot Nothing Then ext = Gpx.extensions.Any.Length Else ext = 0

        ' For example, 2 routes, 3 tracks, 10 waypoints and 0 extensions give a maximum of 15. The
        ' route, track and extension loops each add one per item, but the waypoints are handed
        ' over in a single call.
        If ShowGUI Then SetProgressBar(0, routes + tracks + wpts + ext, 0, False)

        If Gpx.rte IsNot Nothing Then
            Dim gpxrte As DravaRex.gpx11.rteType = Nothing

            For i = 0 To Gpx.rte.Length - 1 : gpxrte = Gpx.rte(i)
                Dim r As New cRoute
                If r.ConvertFromGpx(gpxrte) = True Then lyr.MapObjects.Add(r)
                If ShowGUI Then Progress.Value += 1
            Next
        End If

        If Gpx.wpt IsNot Nothing Then
            Dim waypoints As New cWpts
            ' All waypoints are held in one cWpts object instead of one object per point.
            If waypoints.ConvertFromGpx(Gpx.wpt, ShowGUI) = True Then lyr.MapObjects.Add(waypoints)
        End If

        If Gpx.trk IsNot Nothing Then
            Dim gpxtrk As DravaRex.gpx11.trkType = Nothing

            For i = 0 To Gpx.trk.Length - 1 : gpxtrk = Gpx.trk(i)
                Dim t As New cTrack
                If t.ConvertFromGpx(gpxtrk) = True Then lyr.MapObjects.Add(t)
                If ShowGUI Then Progress.Value += 1
            Next
        End If

        If Gpx.extensions IsNot Nothing Then
            If Gpx.extensions.Any IsNot Nothing Then

                For Each xmlElement As XmlElement In Gpx.extensions.Any
                    ' Only elements named quo_area become areas; other extension elements are
                    ' skipped but still advance the progress bar.
                    If xmlElement.Name = "quo_area" Then
                        Dim polygon As New cArea
                        If polygon.FromXml(xmlElement) = True Then lyr.MapObjects.Add(polygon)
                    End If
                    If ShowGUI Then Progress.Value += 1
                Next

            End If
        End If

        If ShowGUI Then
            SetProgressBar(0, 0, 0, True)
            SetInfoText("", True)
            frmMain.Cursor = Cursors.Default
        End If

        Return grp

    End Function


End Class
