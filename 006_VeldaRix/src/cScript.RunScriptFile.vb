' Reads a script file laid out as a version string, an Int32 byte count and that many payload
' bytes, then runs the payload through Host.Decompress and Host.TempStream and parses the result
' as XML. From the XML it builds a list of sScriptData items, keeping each one according to its
' action and whether its destination file exists, and shows that list in a modal frmInstall
' dialog. The shared flag bScriptIsRunning makes a second call return at once while a run is
' underway. Each handled failure after the flag is set jumps to Quit, which clears the flag and
' restores the status text and cursor.
Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Imports System.IO
Imports System.Management
Imports System.Text
Imports System.Web
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.XPath

Partial Public Class cScript

    ''' <summary>
    ''' Set just before the work starts and cleared at Quit, so a call made while it is True leaves
    ''' the cursor and status untouched.
    ''' </summary>
    Private bScriptIsRunning As Boolean
    Sub RunScriptFile(ByVal ScriptFile As String)

        If bScriptIsRunning = True Then Exit Sub
        Host.SetCursor(Cursors.WaitCursor)
        Host.UpdateStatus(Host.GetString(1050))
        bScriptIsRunning = True

        Dim fsFile As FileStream = Nothing
        Dim binReader As BinaryReader = Nothing
        Dim lLength As Int32
        Dim bData As Byte()

        Try
        fsFile = New FileStream(ScriptFile, FileMode.Open, FileAccess.Read)
        binReader = New BinaryReader(fsFile)

        Dim sScriptVersion As String

        ' check the version of the script file
        sScriptVersion = binReader.ReadString()

        ' Only an exact match with SCRIPT_REV_2_0 is accepted, and the rest of the file is not
        ' read otherwise.
        If Not sScriptVersion = SCRIPT_REV_2_0 Then
            Host.WriteToDebugLog(Name(), Build(), "cScript", "RunScriptFile(ByVal ScriptFile As String)", "ReadString", "Invalid script schema", sScriptVersion, False)
            MessageBox.Show(CStr(Host.GetString(1051)), CStr(Name() + Host.GetString(1052)), MessageBoxButtons.OK, MessageBoxIcon.Error)
            binReader.Close()
            fsFile.Close()
            GoTo Quit
        End If

        lLength = binReader.ReadInt32()
        ' The length must be non-negative and fit in the bytes left after the header; with a
        ' 1000-byte file and Position 12, at most 988 is allowed, so ReadBytes below gets the full
        ' payload.
        If lLength < 0 OrElse lLength > fsFile.Length - fsFile.Position Then
            Host.WriteToDebugLog(Name(), Build(), "cScript", "RunScriptFile(ByVal ScriptFile As String)", "ReadInt32", "Invalid script length", lLength.ToString, False)
            MessageBox.Show(CStr(Host.GetString(1051)), CStr(Name() + Host.GetString(1052)), MessageBoxButtons.OK, MessageBoxIcon.Error)
            binReader.Close()
            fsFile.Close()
            GoTo Quit
        End If
        bData = binReader.ReadBytes(lLength)
        binReader.Close()
        fsFile.Close()
        fsFile.Dispose()
        Catch ex As Exception
            If binReader IsNot Nothing Then binReader.Close()
            If fsFile IsNot Nothing Then fsFile.Close()
            Host.WriteToDebugLog(Name(), Build(), "cScript", "RunScriptFile(ByVal ScriptFile As String)", "FileStream", ex.Message, "", False)
            MessageBox.Show(CStr(Host.GetString(1051)), CStr(Name() + Host.GetString(1052)), MessageBoxButtons.OK, MessageBoxIcon.Error)
            GoTo Quit
        End Try

        Dim msCompressed As MemoryStream

        msCompressed = New MemoryStream
        ' msCompressed receives the output of DecompressGzip and is then the input for
        ' ReadDataFromTempStream.
        If Host.Decompress.DecompressGzip(bData, "Script", msCompressed) = False Then
            Host.WriteToDebugLog(Name(), Build(), "cScript", "RunScriptFile(ByVal ScriptFile As String)", "DecompressGzip", Host.Decompress.LastError.Message, "", False)
            MessageBox.Show(CStr(Host.GetString(1051)), CStr(Name() + Host.GetString(1052)), MessageBoxButtons.OK, MessageBoxIcon.Error)
            GoTo Quit
        End If

        Dim msDecompressed As MemoryStream
        msDecompressed = New MemoryStream
        ' The output written into msDecompressed is what gets parsed as XML below.
        If Host.TempStream.ReadDataFromTempStream(msCompressed, "TEMP", msDecompressed) = False Then
            Host.WriteToDebugLog(Name(), Build(), "cScript", "RunScriptFile(ByVal ScriptFile As String)", "ReadDataFromTempStream", Host.TempStream.LastError.Message, "", False)
            MessageBox.Show(CStr(Host.GetString(1051)), CStr(Name() + Host.GetString(1052)), MessageBoxButtons.OK, MessageBoxIcon.Error)
            GoTo Quit
        End If

        ' load the decompressed data into an xml reader
        Dim xpDoc As XPathDocument = Nothing
        Try
            ' DTDs are prohibited and no resolver is set, so a document with a DOCTYPE throws here
            ' and is reported by the Catch instead of being processed.
            xpDoc = New XPathDocument(XmlReader.Create(msDecompressed, New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Prohibit, .XmlResolver = Nothing}))
        Catch ex As Exception
            Host.WriteToDebugLog(Name(), Build(), "cScript", "RunScriptFile(ByVal ScriptFile As String)", "XPathDocument", ex.Message, "", False)
            MessageBox.Show(CStr(Host.GetString(1051)), CStr(Name() + Host.GetString(1052)), MessageBoxButtons.OK, MessageBoxIcon.Error)
            GoTo Quit
        End Try

        Dim xnav As XPathNavigator = Nothing
        Try
            xnav = xpDoc.CreateNavigator()
        Catch nex As Exception
            Host.WriteToDebugLog(Name(), Build(), "cScript", "RunScriptFile(ByVal ScriptFile As String)", "CreateNavigator", nex.Message, "", False)
            MessageBox.Show(CStr(Host.GetString(1051)), CStr(Name() + Host.GetString(1052)), MessageBoxButtons.OK, MessageBoxIcon.Error)
            GoTo Quit
        End Try

        Dim aScriptData As ArrayList = New ArrayList
        Dim sScriptType As String
        Dim lScriptItems As Integer
        Dim bIncludesQuoMobileXTFiles As Boolean = False
        sScriptType = GetXmlValue(xnav, "//Script/Type")
        ' Val reads leading digits, so "3" or "3abc" gives 3, while missing or non-numeric text
        ' gives 0 and the loop body never runs.
        lScriptItems = CType(Val(GetXmlValue(xnav, "//Script/Items")), Integer)
        For i As Integer = 0 To lScriptItems - 1
            Dim sts As New sScriptData
            With sts
                ' Items are found by element names Item0, Item1 and so on, up to the declared
                ' count.
                .Source = GetXmlValue(xnav, "//Item" + i.ToString + "/Source")
                .Name = GetXmlValue(xnav, "//Item" + i.ToString + "/Name")
                .Destination = GetXmlValue(xnav, "//Item" + i.ToString + "/Destination")
                .Action = GetXmlValue(xnav, "//Item" + i.ToString + "/Action")
                .Install = True
                ' Tested on the raw destination, before ParseDestinationVariables replaces any
                ' variables in it.
                If .Destination.IndexOf(INSTALLDIR_QUOMOBILEXT) > -1 Then bIncludesQuoMobileXTFiles = True

                ' The script file path is passed along so source variables can be resolved against
                ' it.
                .Source = ParseSourceVariables(ScriptFile, .Source)
                .Destination = ParseDestinationVariables(.Destination)
                ' Delete and copy items are kept only when the destination exists, FILE_NONE items
                ' only when it does not, and any other action is always kept.
                Select Case .Action
                    Case FILE_DELETE, FILE_COPY
                        If File.Exists(.Destination) Then aScriptData.Add(sts)
                    Case FILE_NONE
                        If Not File.Exists(.Destination) Then aScriptData.Add(sts)
                    Case Else
                        aScriptData.Add(sts)
                End Select
            End With
        Next

        ' Clears the loading status before the dialog opens.
        Host.ResetStatus()

        Dim dlgResult As DialogResult = DialogResult.Cancel
        Dim fI As New frmInstall
        fI.ScriptFile = ScriptFile
        fI.ScriptType = sScriptType
        fI.ScriptData = aScriptData
        fI.IncludesQuoMobileXTFiles = bIncludesQuoMobileXTFiles

        ' Blocks until the dialog closes; the form is disposed right after, and the result is
        ' passed to Host before being acted on.
        dlgResult = fI.ShowDialog(Host.MainForm)
        fI.Dispose()
        Host.OnInstallResult(dlgResult)

        Select Case dlgResult
            Case DialogResult.OK
                ' The database fetch runs only after an OK result and only when this connection
                ' check returns True.
                If RAPI_CheckForActiveConnection() Then
                    Host.btnGetDatabase_Click()
                End If
            Case DialogResult.Cancel
                'Do Nothing
            Case Else
                'Do Nothing
        End Select
' Common exit for success and for handled failures alike, so the flag cannot stay set after any of
' them.
Quit:
        bScriptIsRunning = False
        Host.UpdateStatus("", True)
        Host.SetCursor(Cursors.Default)

    End Sub

End Class
