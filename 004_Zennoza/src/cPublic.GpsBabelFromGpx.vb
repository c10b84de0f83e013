' Converts a GPX file into another format by running the bundled gpsbabel.exe, or copies it
' unchanged when the plain GPX code is chosen. The export type's code picks the output format, and
' its waypoint, track and route flags pick what is written. The process runs hidden with
' redirected streams: stderr is read in the background while stdout is read to the end, then
' everything is closed. Any stderr text counts as failure. Every path ends at Finish, which resets
' the cursor, progress bar and info text when ShowGUI is set.
Option Explicit On

Partial Public Class cPublic


    ''' <summary>
    ''' Returns True only when the file was copied or gpsbabel wrote nothing to stderr. ShowGUI
    ''' False suppresses the cursor and progress updates, but a gpsbabel error message box is still
    ''' shown.
    ''' </summary>
    Public Function GpsBabelConvertFromGpx(ByVal GpxFile As String, ByVal DestinationFile As String, ByVal IEType As sImportExport, Optional ByVal ShowGUI As Boolean = True) As Boolean


        If ShowGUI = True Then
            frmMain.Cursor = Cursors.WaitCursor
            ' The range 0 to 7 matches the Progress.Value steps set below, one per stage.
            SetProgressBar(0, 7, 0, False)
            SetInfoText(GetLanguageValue(434), False)
        End If

        ' indicate that function failed to convert
        GpsBabelConvertFromGpx = False

        Dim sformat As String = ""

        ' GPX_XG selects gpsbabel's garmin_gpx writer with an extra option. GPX needs no
        ' conversion. Any other code is passed to gpsbabel verbatim as the output format.
        Select Case IEType.Code
            Case "GPX_XG"
                ' gpx for garmin (runkeeper - do zpravy uzivateli zmizelo jmeno programu phone_gps
                sformat = "gpx -x garmin_gpx,humminbirdexten=1"

            Case "GPX"
                Try
                    ' The True argument overwrites an existing destination file.
                    System.IO.File.Copy(GpxFile, DestinationFile, True)
                    GpsBabelConvertFromGpx = True
                Catch ex As Exception
                    LogError(Script.ProgramName, Script.ProgramVersion, ModuleName, "GpsBabelConvertFromGpx", "Gpsbabel", ex.Message, "", True)
                    GpsBabelConvertFromGpx = False
                End Try
                ' Skips the process entirely; Finish still restores the GUI.
                GoTo Finish

            Case Else
                sformat = IEType.Code
        End Select

        ' sestav commandline for gpsbabel
        Dim CommandLine As String = ""

        ' For example, WptW and TrkW set with code "kml" give: -w -t -i gpx -f "a.gpx" -o kml -F
        ' "b.kml". The leading space is harmless.
        If IEType.WptW = True Then CommandLine &= " -w"
        If IEType.TrkW = True Then CommandLine &= " -t"
        If IEType.RteW = True Then CommandLine &= " -r"

        CommandLine &= " -i gpx -f """ & GpxFile & """ -o " & sformat & " -F """ & DestinationFile & """"

        Dim Proces As New Process
        Try
            Proces.StartInfo.FileName = ApplicationFolder() & ApplicationDataPath & "gpsbabel.exe"
            Proces.StartInfo.Arguments = CommandLine
            ' Shell execute must be off for stream redirection to work; CreateNoWindow hides the
            ' console.
            Proces.StartInfo.UseShellExecute = False
            Proces.StartInfo.CreateNoWindow = True
            Proces.StartInfo.RedirectStandardInput = True
            Proces.StartInfo.RedirectStandardOutput = True
            Proces.StartInfo.RedirectStandardError = True
            Proces.Start()
        Catch ex As Exception
            LogError(Script.ProgramName, Script.ProgramVersion, ModuleName, "GpsBabelConvertFromGpx", "Gpsbabel", ex.Message, "", True)
            GpsBabelConvertFromGpx = False
            GoTo Finish
        End Try
        If ShowGUI = True Then Progress.Value = 1

        Dim SI As System.IO.StreamWriter
        Dim SO As System.IO.StreamReader
        Dim SE As System.IO.StreamReader
        Dim ErrTask As Task(Of String) = Nothing
        Try
            SI = Proces.StandardInput
            SI.AutoFlush = True
            SO = Proces.StandardOutput
            SE = Proces.StandardError
            ' Stderr is drained asynchronously before blocking on stdout. Otherwise gpsbabel could
            ' stall on a full stderr pipe while this code waits for stdout to end.
            ErrTask = SE.ReadToEndAsync()
        Catch ex As Exception
            LogError(Script.ProgramName, Script.ProgramVersion, ModuleName, "GpsBabelConvertFromGpx", "Gpsbabel", ex.Message, "", True)
            GpsBabelConvertFromGpx = False
            GoTo Finish
        End Try
        If ShowGUI = True Then Progress.Value = 2

        Dim output As String = ""
        Try
            ' ReadToEnd returns only once gpsbabel closes its stdout, normally when it exits.
            output = Trim(SO.ReadToEnd())
        Catch ex As Exception
            LogError(Script.ProgramName, Script.ProgramVersion, ModuleName, "GpsBabelConvertFromGpx", "Gpsbabel", ex.Message, "", True)
            GpsBabelConvertFromGpx = False
            GoTo Finish
        End Try
        If ShowGUI = True Then Progress.Value = 3

        Dim output_error As String = ""
        Try
            ' Result blocks until the background stderr read finishes.
            output_error = Trim(ErrTask.Result)

        Catch ex As Exception
            LogError(Script.ProgramName, Script.ProgramVersion, ModuleName, "GpsBabelConvertFromGpx", "Gpsbabel", ex.Message, "", True)
            GpsBabelConvertFromGpx = False
            GoTo Finish
        End Try
        If ShowGUI = True Then Progress.Value = 4

        Try
            ' Kills the process only if it is still running. A failure here is logged and does not
            ' change the result.
            If Proces.HasExited = False Then Proces.Kill()
        Catch ex As Exception
            LogError(Script.ProgramName, Script.ProgramVersion, ModuleName, "GpsBabelConvertFromGpx", "Gpsbabel", ex.Message, "", False)
        End Try

        If ShowGUI = True Then Progress.Value = 5

        Try
            ' Readers and writer are closed before the process is released. Errors are only
            ' logged.
            SI.Close()
            SO.Close()
            SE.Close()
            Proces.Close()
            Proces.Dispose()
        Catch ex As Exception
            LogError(Script.ProgramName, Script.ProgramVersion, ModuleName, "GpsBabelConvertFromGpx", "Gpsbabel", ex.Message, "", False)
        End Try

        If ShowGUI = True Then Progress.Value = 6

        ' Any stderr text is treated as a conversion error and shown to the user inside the
        ' language string.
        If output_error <> "" Then
            MessageBox.Show(GetLanguageValue(583, output_error), Script.ProgramName + GetLanguageValue(436), MessageBoxButtons.OK, MessageBoxIcon.Error)
            LogError(Script.ProgramName, Script.ProgramVersion, ModuleName, "GpsBabelConvertFromGpx", "Gpsbabel", output_error, "", False)
            GpsBabelConvertFromGpx = False

        Else
            If ShowGUI = True Then Progress.Value = 7

            ' indicate that function successfully converted
            GpsBabelConvertFromGpx = True
        End If

Finish:
        ' Reached by success and failure alike, so the GUI reset happens once on every path.
        If ShowGUI = True Then

            SetProgressBar(0, 0, 0, True)
            SetInfoText("", True)
            frmMain.Cursor = Cursors.Default
        End If


    End Function



    ' The class name that the log entries above carry, and the folder under the program's folder
    ' that holds gpsbabel.exe (as in cPublic.GpsBabelToGpx).
    Private Const ModuleName As String = "cPublic"
    Private Const ApplicationDataPath As String = "\BABEL\"
End Class
