' Runs the bundled GPSBabel command-line program with arguments from the caller, captures its
' standard output as text, and turns that text into a GPX 1.1 object. Each stage sits in its own
' guarded block. If a stage fails, the error is logged, Result stays Nothing and control jumps to
' the Finish label, which restores the UI when ShowGUI is set. Standard error is read in the
' background while standard output is read in full. After that the process is killed if it is
' still running and its streams are closed. Any error text, or empty output, makes the function
' return Nothing.
Imports Microsoft.VisualBasic.FileIO.FileSystem

Imports System.Data.SqlClient
Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.Web.HttpUtility
Imports System.Text
Imports System.Text.RegularExpressions

Imports System.IO
Imports System.Threading
Imports System.Net.IPAddress
Imports System.Net.NetworkInformation

Imports System.Net.Mail


Imports System.Xml.Serialization
Imports GpsShapeNET._200

Imports System.Security.Cryptography

Imports PixTwixLib

Imports System.Text.Encoding
Imports System.Web.Script.Serialization

Imports Engine3D
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging
Imports VeldaRix

Partial Public Class cPublic


#Region "QuoForm"
#Region "GPSBabel"
    ''' <summary>
    ''' Returns the parsed GPX, or Nothing on any failure. Args goes to gpsbabel.exe unchanged, so
    ''' only what the program writes to standard output is parsed.
    ''' </summary>
    Public Function GpsBabelGpsDeviceToGpx(ByVal Args As String, Optional ByVal ShowGUI As Boolean = True) As DravaRex.gpx11.gpxType
        '
        ' Use GpsBabel to read a GPS connected to the device and convert the result to a GPX
        ' It is speedier to download to a GPX file then convert, but it's difficult to know when
        ' the disk has been updated with successful download.
        If ShowGUI = True Then
            ' ShowGUI gates every UI action in the function, and Progress.Value goes up one step
            ' per stage until it reaches 10.
            frmMain.Cursor = Cursors.WaitCursor
            SetProgressBar(0, 10)
            SetInfoText(GetLanguageValue(580))
        End If
        '
        Dim Result As DravaRex.gpx11.gpxType = Nothing

        ' The process is declared outside the Try blocks because the stream, kill and cleanup
        ' stages all use it.
        Dim ConvertProcess As New Process
        '
        ' See: http://www.codeproject.com/Articles/14403/Communicating-with-Console-Applications
        '
        Try
            ' The executable path is fixed relative to the application folder. If Start throws,
            ' for example because the file is not there, the catch ends the function with Nothing.
            ConvertProcess.StartInfo.FileName = ApplicationFolder() & "\BABEL\gpsbabel.exe"
            ConvertProcess.StartInfo.Arguments = Args
            ConvertProcess.StartInfo.UseShellExecute = False
            ConvertProcess.StartInfo.CreateNoWindow = True
            ConvertProcess.StartInfo.RedirectStandardInput = True       ' Needed to avoid timeout
            ConvertProcess.StartInfo.RedirectStandardOutput = True      ' Needed to receive output
            ConvertProcess.StartInfo.RedirectStandardError = True       ' Needed to receive error
            ConvertProcess.Start()
        Catch ex As Exception
            ' The GoTo skips every remaining stage and goes straight to the UI reset under Finish.
            LogError(Script.Name, Script.GetType.Name, "GPSBabelGpsDeviceToGpx", "", "", ex.Message, , ShowGUI)
            Result = Nothing
            GoTo Finish
        End Try
        '
        If ShowGUI = True Then Progress.Value = 1
        '
        ' Get the streams
        '
        Dim StreamIn As StreamWriter    'PROBLEM: If this is not done, GPSBabel will timout waiting for a return prompt for input
        Dim StreamOut As StreamReader
        Dim StreamError As StreamReader
        Try
            StreamIn = ConvertProcess.StandardInput
            ' With AutoFlush set, anything written to standard input reaches the process at once.
            StreamIn.AutoFlush = True
            StreamOut = ConvertProcess.StandardOutput
            StreamError = ConvertProcess.StandardError
        Catch ex As Exception
            LogError(Script.Name, Script.GetType.Name, "GPSBabelGpsDeviceToGpx", "", "", ex.Message, , ShowGUI)
            Result = Nothing
            GoTo Finish
        End Try
        '
        If ShowGUI = True Then Progress.Value = 2
        '
        Dim Output As String = ""
        Dim ErrorReader As Task(Of String) = Nothing
        Try
            '
            ErrorReader = StreamError.ReadToEndAsync()
            ' Standard error is drained on a background task while standard output is read here.
            ' ReadToEnd returns only when the process closes its output, so by then the program
            ' has normally finished.
            Output = Trim(StreamOut.ReadToEnd)
            '
        Catch ex As Exception
            LogError(Script.Name, Script.GetType.Name, "GPSBabelGpsDeviceToGpx", "", "", ex.Message, , ShowGUI)
            Result = Nothing
            GoTo Finish
        End Try
        '
        If ShowGUI = True Then Progress.Value = 3
        '
        Dim [Error] As String = ""
        Try
            ' Reading Result blocks until the background task has read the whole error stream.
            [Error] = Trim(ErrorReader.Result)
        Catch ex As Exception
            LogError(Script.Name, Script.GetType.Name, "GPSBabelGpsDeviceToGpx", "", "", ex.Message, , ShowGUI)
            Result = Nothing
            GoTo Finish
        End Try
        '
        If ShowGUI = True Then Progress.Value = 4
        '
        Try
            ' Kill is only needed if the process is still running after both streams have ended.
            If ConvertProcess.HasExited = False Then
                ConvertProcess.Kill()
            End If
        Catch ex As Exception
            LogError(Script.Name, Script.GetType.Name, "GPSBabelGpsDeviceToGpx", "", "", ex.Message)
        End Try
        '
        If ShowGUI = True Then Progress.Value = 5
        '
        Try
            ' Failures during cleanup are logged without stopping the function, because Output and
            ' Error have already been captured.
            StreamIn.Close()
            StreamOut.Close()
            StreamError.Close()
            ConvertProcess.Close()
            ConvertProcess.Dispose()
        Catch ex As Exception
            LogError(Script.Name, Script.GetType.Name, "GPSBabelGpsDeviceToGpx", "", "", ex.Message)
        End Try
        '
        If ShowGUI = True Then Progress.Value = 6
        '
        If [Error] <> "" Then
            ' Any error text makes the download fail, even when some output also arrived. The
            ' trimmed error text is passed into the message shown to the user.
            If ShowGUI = True Then MessageBox.Show(GetLanguageValue(428, [Error]), Script.Name + GetLanguageValue(422), MessageBoxButtons.OK, MessageBoxIcon.Error)
            LogError(Script.Name, Script.GetType.Name, "GPSBabelGpsDeviceToGpx", "", "", [Error])
            Result = Nothing
            GoTo Finish
        End If
        '
        If ShowGUI = True Then Progress.Value = 7
        '
        If Output = "" Then
            ' Empty trimmed output means nothing was received. The user gets a warning and an
            ' entry with an empty message is logged.
            If ShowGUI = True Then MessageBox.Show(GetLanguageValue(581), Script.Name + GetLanguageValue(422), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            LogError(Script.Name, Script.GetType.Name, "GPSBabelGpsDeviceToGpx", "", "", "")
            Result = Nothing
            GoTo Finish
        End If
        '
        If ShowGUI = True Then Progress.Value = 8
        '
        ' The output may contain an undocumented "#PCDATA" marker which is not part of the actual content
        ' and would break the deserialization, so it is removed from the Output.
        '
        ' See http://gpx.groups.yahoo.com/group/topografix/message/1830
        Output = Replace(Output, "#PCDATA", "", , , CompareMethod.Text)
        '
        Dim Memory As MemoryStream = Nothing
        '
        Try
            ' The text is encoded as UTF-8 so that non-ASCII characters are kept.
            Dim text As New UTF8Encoding(False)
            ' UTF8Encoding(False) writes no byte order mark, so the stream holds only the bytes of
            ' the XML text.
            Dim bytes As Byte() = text.GetBytes(Output)
            Memory = New MemoryStream(bytes)
        Catch ex As Exception
            LogError(Script.Name, Script.GetType.Name, "GPSBabelGpsDeviceToGpx", "", "", ex.Message, , ShowGUI)
            Result = Nothing
            GoTo Finish
        End Try
        '
        If ShowGUI = True Then Progress.Value = 9
        '
        Try
            Dim Serializer As New XmlSerializer(GetType(DravaRex.gpx11.gpxType))
            ' The XML is mapped onto the gpx11 gpxType class. Malformed XML, or XML that does not
            ' match the class, throws and is logged.
            Result = CType(Serializer.Deserialize(Memory), DravaRex.gpx11.gpxType)
        Catch ex As Exception
            LogError(Script.Name, Script.GetType.Name, "GPSBabelGpsDeviceToGpx", "", "", ex.Message, , ShowGUI)
            Result = Nothing
            GoTo Finish
        End Try
        Memory.Close()
        '
        If ShowGUI = True Then Progress.Value = 10
        '
Finish:
        If ShowGUI = True Then
            ' Both the success path and every failure reach this point, so the progress bar, the
            ' info text and the cursor are always restored when ShowGUI is set.
            SetProgressBar(0, 0, , True)
            SetInfoText("", True)
            frmMain.Cursor = Cursors.Default
        End If
        '
        Return Result
    End Function
#End Region
#End Region
End Class
