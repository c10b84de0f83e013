' Converts a GPS data file into a deserialized GPX 1.1 object. GPX input is read directly with
' XmlSerializer, with ReadGpx10File as a fallback. Any other format goes through the bundled
' gpsbabel executable, and its standard output is captured and deserialized. When ShowGUI is set,
' the main form's cursor, progress bar and info text are updated, and every exit path meets at the
' ErrorInConversion label, which resets them. A failure at any stage logs the error and returns
' Nothing.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.IO
Imports System.Web
Imports DravaRex
Imports Microsoft.Win32
Imports System.Text
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Runtime.InteropServices
Imports System.Web.Script.Serialization

Partial Public Class cPublic


    ''' <summary>
    ''' Callers must check the result for Nothing. With ShowGUI False, no cursor, progress or
    ''' message box changes happen here, though some LogError calls still receive ShowGUI as their
    ''' last argument.
    ''' </summary>
    Public Function GpsBabelConvertToGpx(InputFile As String, IEType As sImportExport, Optional ShowGUI As Boolean = True) As gpx11.gpxType
        If ShowGUI Then
            frmMain.Cursor = Cursors.WaitCursor
            SetProgressBar(0, 10, 0, False)
            SetInfoText(GetLanguageValue(431, "", "", "", "", "", "", ""), False)
        End If
        Dim GpxX As gpx11.gpxType = Nothing
        Dim Format As String = ""
        ' Code "gps" becomes the gpsbabel input format "kili". Code "gpx" skips gpsbabel entirely.
        ' Any other code is passed unchanged as the -i format name.
        Select Case IEType.Code
            Case FileFormat.GPS
                Format = "kili"
            Case FileFormat.GPX
                Dim FS As FileStream = Nothing
                Try
                    FS = New FileStream(InputFile, FileMode.Open, FileAccess.Read)
                    Dim Serializer As XmlSerializer
                    Serializer = New XmlSerializer(GetType(gpx11.gpxType))
                    GpxX = CType(Serializer.Deserialize(FS), gpx11.gpxType)
                Catch ex As Exception
                    LogError(Script.ProgramName, Script.FileName, "frmMainQuo/GpxRead", "ERROR BABEL A GPX FILE: ", "", ex.Message, "", False)
                    Format = ""
                End Try
                ' The empty Catch also absorbs the exception raised when FS is still Nothing
                ' because opening the file failed.
                Try
                    FS.Close()
                    FS.Dispose()
                Catch ex As Exception
                End Try
                ' XmlSerializer for the 1.1 type throws on a document it cannot map, leaving GpxX
                ' Nothing, so only then is the 1.0 reader tried.
                If GpxX Is Nothing Then GpxX = ReadGpx10File(InputFile)     ' a GPX 1.0 file
                ' Jumping straight to the cleanup label means a GPX file never reaches gpsbabel,
                ' and the result is whatever the direct read or the 1.0 fallback produced.
                GoTo ErrorInConversion
            Case Else
                Format = IEType.Code
        End Select
        ' The -r flag is always present, and the other flags are appended in the order of the
        ' IEType switches.
        Dim Impostazioni As String = "-r"
        If IEType.WptR Then
            Impostazioni &= " -w" 'waypoint unici
        End If
        If IEType.TrkR Then
            Impostazioni &= " -t" 'trasforma i percorsi in tracce
        End If
        If IEType.RteR Then
            Impostazioni &= " -R" 'tieni solo i percorsi
        End If
        ' For example, with WptR and TrkR set, Format "kili" and file a.gps, the arguments are: -r
        ' -w -t -i kili -o gpx -f "a.gps" -F -. The quotes keep paths with spaces intact, and "-F
        ' -" sends the result to standard output.
        Dim Command As String = Impostazioni & " -i " & Format & " -o gpx -f " + """" + InputFile + """" + " -F -"
        Dim myProc As New Process()
        Try
            ' If gpsbabel.exe is missing from the BABEL subfolder, Start throws; the Catch below
            ' logs it and returns Nothing.
            myProc.StartInfo.FileName = ApplicationFolder() & "\BABEL\gpsbabel.exe"
            myProc.StartInfo.Arguments = Command
            ' Shell execution must be off for the standard streams to be redirected.
            myProc.StartInfo.UseShellExecute = False
            myProc.StartInfo.CreateNoWindow = True
            myProc.StartInfo.RedirectStandardInput = True
            myProc.StartInfo.RedirectStandardOutput = True
            myProc.StartInfo.RedirectStandardError = True
            myProc.Start()
        Catch ex As Exception
            LogError(Script.ProgramName, Script.FileName, "frmMainQuo/GpxRead", "ERROR BABEL A GPX FILE: ", "", ex.Message, "", ShowGUI)
            GpxX = Nothing
            GoTo ErrorInConversion
        End Try
        ' Progress values 1 to 10 mark each stage reached. After a failure the bar stays at the
        ' last value until the reset at ErrorInConversion.
        If ShowGUI Then Progress.Value = 1

        ' ** Re-direct the output
        Dim myWriter As StreamWriter
        Dim myOutput As StreamReader
        Dim myError As StreamReader
        Dim ErrorReader As Task(Of String) = Nothing
        Try
            myWriter = myProc.StandardInput
            myWriter.AutoFlush = True
            myOutput = myProc.StandardOutput
            myError = myProc.StandardError
            ' Standard error is read asynchronously before standard output is read synchronously,
            ' so a full error pipe cannot stall the converter while this thread waits on output.
            ErrorReader = myError.ReadToEndAsync()
        Catch ex As Exception
            LogError(Script.ProgramName, Script.FileName, "frmMainQuo/GpxRead", "ERROR BABEL A GPX FILE: ", "", ex.Message, "", ShowGUI)
            GpxX = Nothing
            GoTo ErrorInConversion
        End Try

        If ShowGUI Then Progress.Value = 2

        Dim GpxText As String = ""
        Try
            ' ReadToEnd blocks until the converter closes its output stream. Standard error is
            ' read in the background meanwhile.
            GpxText = Trim(myOutput.ReadToEnd())
        Catch ex As Exception
            LogError(Script.ProgramName, Script.FileName, "frmMainQuo/GpxRead", "ERROR BABEL A GPX FILE: ", "", ex.Message, "", ShowGUI)
            GpxX = Nothing
            GoTo ErrorInConversion
        End Try

        If ShowGUI Then Progress.Value = 3

        Dim Errori As String = ""
        Try
            ' Result blocks until the background read of standard error finishes, which follows
            ' the converter closing that stream.
            Errori = Trim(ErrorReader.Result)
        Catch ex As Exception
            LogError(Script.ProgramName, Script.FileName, "frmMainQuo/GpxRead", "ERROR BABEL A GPX FILE: ", "", ex.Message, "", ShowGUI)
            GpxX = Nothing
            GoTo ErrorInConversion
        End Try

        If ShowGUI Then Progress.Value = 4

        Try
            ' Both streams have ended by now, so normally the process has exited. Kill only
            ' handles one that is still running, and its failure is logged without a message box.
            If Not myProc.HasExited Then
                myProc.Kill()
            End If
        Catch ex As Exception
            LogError(Script.ProgramName, Script.FileName, "frmMainQuo/GpxRead", "ERROR BABEL A GPX FILE: ", "", ex.Message, "", False)
        End Try

        If ShowGUI Then Progress.Value = 5
        Try
            myWriter.Close()
            myOutput.Close()
            myError.Close()
            myProc.Close()
            myProc.Dispose()
        Catch ex As Exception
            LogError(Script.ProgramName, Script.FileName, "frmMainQuo/GpxRead", "ERROR BABEL A GPX FILE: ", "", ex.Message, "", False)
        End Try

        If ShowGUI Then Progress.Value = 6

        ' Any text on standard error, warnings included, discards the output even when GpxText is
        ' not empty.
        If Errori <> "" Then
            If ShowGUI Then MessageBox.Show(GetLanguageValue(428, Errori, "", "", "", "", "", ""), Script.ProgramName + GetLanguageValue(422, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Error)
            LogError(Script.ProgramName, Script.FileName, "frmMainQuo/GpxRead", "ERROR BABEL A GPX FILE: ", "", Errori, "", False)
            GpxX = Nothing
        Else
            If ShowGUI Then Progress.Value = 7
            ' No errors and no output is reported as a separate message (429).
            If GpxText = "" Then
                If ShowGUI Then MessageBox.Show(GetLanguageValue(429, "", "", "", "", "", "", ""), Script.ProgramName + GetLanguageValue(422, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Error)
                LogError(Script.ProgramName, Script.FileName, "frmMainQuo/GpxRead", "ERROR BABEL A GPX FILE: ", "", "NO CONVERSION ERROR", "", False)
                GpxX = Nothing
            Else
                If ShowGUI Then Progress.Value = 8
                ''fornisco il decoder UTF-8 per scrivere i byte string to byte array
                ''cancello la intestazione perchè viene riscritta in maniera differente tra differenti versioni di gps-babel
                GpxText = Replace(GpxText, "<?xml version=""1.0"" encoding=""UTF-8"" standalone=""no"" ?>", "", 1, -1, CompareMethod.Text)
                Dim ByteArray As MemoryStream = Nothing
                Try
                    ' The encoder emits no byte order mark, so the stream holds only the encoded
                    ' text. With the declaration removed, XmlSerializer reads it using its UTF-8
                    ' default.
                    Dim Enc As System.Text.UTF8Encoding = New System.Text.UTF8Encoding(False)
                    Dim ByteSource() As Byte = Enc.GetBytes(GpxText)
                    ByteArray = New MemoryStream(ByteSource)
                Catch ex As Exception
                    LogError(Script.ProgramName, Script.FileName, "frmMainQuo/GpxRead", "ERROR BABEL A GPX FILE: ", "", ex.Message, "", ShowGUI)
                    GpxX = Nothing
                    GoTo ErrorInConversion
                End Try
                If ShowGUI Then Progress.Value = 9
                ''SOLUZIONE PIU OTTIMALE DOVE GLI OGGETTI CI SONO TUTTI
                Try
                    Dim Serializer As XmlSerializer
                    Serializer = New XmlSerializer(GetType(gpx11.gpxType))
                    ' Deserializing the in-memory bytes avoids writing a temporary file.
                    GpxX = CType(Serializer.Deserialize(ByteArray), gpx11.gpxType)
                Catch ex As Exception
                    LogError(Script.ProgramName, Script.FileName, "frmMainQuo/GpxRead", "ERROR BABEL A GPX FILE: ", "", ex.Message, "", ShowGUI)
                    GpxX = Nothing
                    GoTo ErrorInConversion
                End Try
                ByteArray.Close()
                If ShowGUI Then Progress.Value = 10
            End If
        End If
' Every path, successful or not, passes through here, and GpxX holds either the parsed object or
' Nothing.
ErrorInConversion:
        If ShowGUI Then
            ' This undoes the GUI changes made at the start of the method.
            SetProgressBar(0, 0, 0, True)
            SetInfoText("", True)
            frmMain.Cursor = Cursors.Default
        End If
        Return GpxX
    End Function



    ''' <summary>Codes of the import/export types (sImportExport.Code) that GpsBabelConvertToGpx treats apart.</summary>
    Private NotInheritable Class FileFormat
        ''' <summary>
        ''' These codes are matched against sImportExport.Code in the Select Case of
        ''' GpsBabelConvertToGpx. A code not listed here is used directly as the gpsbabel input
        ''' format.
        ''' </summary>
        Public Const GPS As String = "gps"
        Public Const GPX As String = "gpx"
    End Class
End Class
