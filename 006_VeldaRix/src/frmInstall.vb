Imports System.IO

''' <summary>
''' Shows the entries of a script in a checkable list and runs the chosen install on a background
''' thread. All window changes are marshalled back with Invoke, and the result reaches the caller
''' through DialogResult when the form closes.
''' </summary>
Public Class frmInstall

#Region "Declarations"
    ''' <summary>
    ''' Used only in the window title, where just the file name part is shown.
    ''' </summary>
    Public ScriptFile As String = ""
    ''' <summary>
    ''' Decides both the progress-bar layout on load and which worker thread the Install button
    ''' starts.
    ''' </summary>
    Public ScriptType As String = ""
    ''' <summary>
    ''' Holds cScript.sScriptData entries; entry x matches list row x because FillListView adds rows
    ''' in this order, and every row update relies on that index match.
    ''' </summary>
    Public ScriptData As New ArrayList
    ''' <summary>
    ''' Filled by Download with successfully written entries whose Action is ACTION_RUN_FILE; they
    ''' are started only after every entry has been processed.
    ''' </summary>
    Public ProcessData As New ArrayList
    ''' <summary>
    ''' When True, Install refuses to start unless Host.Password is non-empty.
    ''' </summary>
    Public IncludesQuoMobileXTFiles As Boolean = False

    ''' <summary>
    ''' Copied into DialogResult on FormClosed; it stays Cancel unless Download finishes with zero
    ''' errors.
    ''' </summary>
    Private _Result As DialogResult = Windows.Forms.DialogResult.Cancel
    ''' <summary>
    ''' True from the Install click until the worker finishes; while set, Cancel only raises a
    ''' request and check changes are ignored.
    ''' </summary>
    Private _bInstallRunning As Boolean = False
    ''' <summary>
    ''' Set on the window's thread by Cancel and read by Download after each entry, so the current
    ''' entry always finishes before the user is asked.
    ''' </summary>
    Private _bCancelRequest As Boolean = False
    ''' <summary>
    ''' Guards ItemChecked while FillListView sets Checked on new rows, so loading does not write
    ''' back into ScriptData or toggle the button.
    ''' </summary>
    Private _bNewListView As Boolean = False

    Private WithEvents Downloader As WebFileDownloader
    ''' <summary>
    ''' Both threads are built once with the form, and a Thread object can be started only once; the
    ''' Install button is disabled before either is started.
    ''' </summary>
    Private dlThreadDownload As New System.Threading.Thread(AddressOf Me.Download)
    Private dlThreadCopy As New System.Threading.Thread(AddressOf Me.Copy)

#End Region

#Region "Form Functions"
    Private Sub SetTexts()
        Me.Text = Host.GetText(1055, Host.Info.Name) + " (" + Path.GetFileName(ScriptFile) + ")"
        lbInfo.Text = Host.GetText(1057)
        colFile.Text = Host.GetText(1066)
        colStatus.Text = Host.GetText(1067)
        btnInstall.Text = Host.GetText(1053)
        btnCancel.Text = Host.GetText(374)
        chkOverwrite.Text = Host.GetText(1169)
    End Sub
#End Region
#Region "Form Events"
    ''' <summary>
    ''' Resets the run state on every load so a fresh dialog starts as not running, with Cancel as
    ''' its result.
    ''' </summary>
    Private Sub frmInstall_Load(sender As Object, e As EventArgs) Handles Me.Load
        SetTexts()
        FillListView()

        Select Case ScriptType
            Case cScript.TYPE_COPY_DOWNLOAD
                ProgressOne.Visible = True
            ' With no per-file bar for this type, the overall bar is widened to the list width to
            ' fill the gap.
            Case cScript.TYPE_INSTALL_COMPONENTS
                ProgressOne.Visible = False
                ProgressAll.Width = lstResult.Width
        End Select
        _bInstallRunning = False
        _bCancelRequest = False
        _Result = Windows.Forms.DialogResult.Cancel
        Host.Disconnect(Me)
        Host.LogEvent("", True)
        Host.SetMouseCursor(Cursors.Default)
    End Sub

    ''' <summary>
    ''' Escape goes through the Cancel handler, so it also only raises a request while an install is
    ''' running.
    ''' </summary>
    Private Sub frmInstall_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            btnCancel_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' The worker closes the form itself when it ends or is cancelled, so whatever _Result holds at
    ''' that moment becomes the dialog's result.
    ''' </summary>
    Private Sub frmInstall_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Me.DialogResult = _Result
    End Sub
    Private Sub btnInstall_Click(sender As Object, e As EventArgs) Handles btnInstall.Click
        ' A non-administrator is asked whether to go on; any answer but Yes closes the form with
        ' Cancel through btnCancel_Click.
        If IsAdministrator() = False Then
            Dim R As DialogResult = MessageBox.Show(Host.GetText(1290),
                                                    Host.Info.Name + Host.GetText(1060), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If R <> Windows.Forms.DialogResult.Yes Then
                _bInstallRunning = False
                btnCancel_Click(sender, e)
                Exit Sub
            End If
        End If

        If IncludesQuoMobileXTFiles = True Then
            Dim sPassword As String = Host.Password
            If sPassword = "" Then
                MessageBox.Show(Host.GetText(596), Host.Info.Name + Host.GetText(1060), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Host.LogMessage(Host.Info.Name, Host.Info.Version, "frmInstall", "btnInstall_Click", "Error", "No password defined", "", False)
                Exit Sub
            End If
        End If

        ' The button is disabled and the flags are set before the thread starts, so a second click
        ' cannot start the same Thread object again.
        btnInstall.Enabled = False
        _bInstallRunning = True
        _bCancelRequest = False
        Host.SetText(Host.GetText(1054))

        Select Case ScriptType
            Case cScript.TYPE_COPY_DOWNLOAD
                dlThreadDownload.Start()
            Case cScript.TYPE_INSTALL_COMPONENTS
                dlThreadCopy.Start()
        End Select

    End Sub

    ''' <summary>
    ''' While running, the form is not closed here; Download picks up the request after its current
    ''' entry and asks the user.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        If _bInstallRunning = True Then
            'User wants to close, but the process is still running, ask for confirmation
            lbInfo.Text = Host.GetText(1062)
            lbInfo.Refresh()
            _bCancelRequest = True
        Else
            _Result = Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If
    End Sub

    Private Sub btnCancel_MouseEnter(sender As Object, e As EventArgs) Handles btnCancel.MouseEnter
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Puts the wait cursor back after the pointer leaves Cancel, which shows a normal cursor while
    ''' hovered.
    ''' </summary>
    Private Sub btnCancel_MouseLeave(sender As Object, e As EventArgs) Handles btnCancel.MouseLeave
        If (_bInstallRunning = True) Then Me.Cursor = Cursors.WaitCursor
    End Sub

    Private Sub lstResult_ColumnWidthChanging(sender As Object, e As ColumnWidthChangingEventArgs) Handles lstResult.ColumnWidthChanging
        'Prevent column width changes
        e.Cancel = True
    End Sub

    Private Sub lstResult_ItemChecked(sender As Object, e As ItemCheckedEventArgs) Handles lstResult.ItemChecked
        If _bNewListView = True Then
            Exit Sub
        End If
        If _bInstallRunning = True Then Exit Sub

        ' The entry is read, changed and stored back at the same index, so ScriptData keeps the
        ' new Install value.
        Me.Cursor = Cursors.WaitCursor
        Dim i As cScript.sScriptData = ScriptData.Item(e.Item.Index)
        i.Install = e.Item.Checked
        ScriptData.Item(e.Item.Index) = i

        'Enable/Disable Install button
        Dim bCheckedItemExists As Boolean = False
        ' The first checked entry ends the scan; e.g. unchecking the only checked row leaves none,
        ' which disables Install.
        For x As Integer = 0 To ScriptData.Count - 1
            i = ScriptData.Item(x)
            If i.Install = True Then
                bCheckedItemExists = True
                Exit For
            End If
        Next
        btnInstall.Enabled = bCheckedItemExists
        Me.Cursor = Cursors.Default
    End Sub

#End Region

#Region " Form Functions"
    ''' <summary>
    ''' Runs on dlThreadDownload, so every control access goes through Invoke or through helpers
    ''' that marshal themselves.
    ''' </summary>
    Public Sub Download()
        Invoke(New MethodInvoker(
            Sub()
                Me.Cursor = Cursors.WaitCursor
                Me.ControlBox = False

                ProgressAll.Minimum = 0
                ' The bar counts entries, not bytes, and advances for checked and unchecked
                ' entries alike; with 4 entries it reads 3 after index 2.
                ProgressAll.Maximum = ScriptData.Count
                ProgressAll.Value = 0
            End Sub))

        Dim Result As DialogResult = Windows.Forms.DialogResult.None
        Dim i As New cScript.sScriptData
        Dim iErrorCount As Integer = 0
        For x As Integer = 0 To ScriptData.Count - 1
            i = ScriptData.Item(x)

            ' Each row is first marked as running, then overwritten with its outcome.
            lstResult_UpdateItemStatus(x, Host.GetText(1054), False)
            If i.Install = True Then

                Invoke(New MethodInvoker(Sub() lbInfo.Text = Host.GetText(1056, i.Name)))
                Invoke(New MethodInvoker(AddressOf lbInfo.Refresh))

                ' False here means the user declined to overwrite an existing file; the row then
                ' gets the same status text as an unchecked entry and is not counted as an error.
                If CheckFileExists(i.Destination) = True Then
                    Dim bCheckDestination As Boolean = CheckDestinationFolder(i.Destination)
                    If bCheckDestination = False Then
                        iErrorCount += 1
                        lstResult_UpdateItemStatus(x, Host.GetText(1069), True)
                    Else
' A new downloader is made for every attempt; assigning the WithEvents field moves the progress
' handlers to the new instance.
RetryDownload:
                        Me.Downloader = New WebFileDownloader
                        Dim bAdded As Boolean = Me.Downloader.DownloadFileWithProgress(i.Source, i.Destination)
                        If bAdded = True Then
                            ' The creation time is set to the moment the download finished.
                            Dim bSetFileProp As Boolean = SetFileProperties(i.Destination, Now())
                            If bSetFileProp = True Then
                                lstResult_UpdateItemStatus(x, Host.GetText(1068), False)
                                'Add the status object to be used in install later
                                If i.Action = cScript.ACTION_RUN_FILE Then
                                    ProcessData.Add(i)
                                End If
                            Else
                                iErrorCount += 1
                                lstResult_UpdateItemStatus(x, Host.GetText(1069), True)
                            End If
                        Else
                            ' On a failed download the user is asked; Yes jumps back to
                            ' RetryDownload, so the loop repeats until a download succeeds or the
                            ' user says No.
                            Result = Invoke(New Func(Of DialogResult)(Function() MessageBox.Show(Host.GetText(1059, i.Name),
                                                     Host.Info.Name + Host.GetText(1060), MessageBoxButtons.YesNo, MessageBoxIcon.Question)))
                            If Result = Windows.Forms.DialogResult.Yes Then
                                GoTo RetryDownload
                            Else
                                iErrorCount += 1
                                lstResult_UpdateItemStatus(x, Host.GetText(1069), True)
                            End If
                        End If
                    End If
                Else
                    lstResult_UpdateItemStatus(x, Host.GetText(1070), False)
                End If
            Else
                lstResult_UpdateItemStatus(x, Host.GetText(1070), False)
            End If

            ' The flag is cleared before asking, so answering No continues the install and a later
            ' Cancel asks again; Yes closes at once and skips the queued programs.
            If _bCancelRequest = True Then
                _bCancelRequest = False
                Result = Invoke(New Func(Of DialogResult)(Function() MessageBox.Show(Host.GetText(1061),
                                         Host.Info.Name + Host.GetText(1060), MessageBoxButtons.YesNo, MessageBoxIcon.Question)))
                If Result = Windows.Forms.DialogResult.Yes Then
                    _Result = Windows.Forms.DialogResult.Cancel
                    Invoke(New MethodInvoker(AddressOf Close))
                    Exit Sub
                End If
            End If

            Invoke(New MethodInvoker(Sub() ProgressAll.Value = x + 1))
            Invoke(New MethodInvoker(AddressOf ProgressAll.Refresh))

        Next
        'Execute the programs (ex: xps)
        For x As Integer = 0 To ProcessData.Count - 1
            i = ProcessData.Item(x)
            Invoke(New MethodInvoker(Sub() MessageBox.Show("Start " + i.Name, "Run """ + i.Name,
                            MessageBoxButtons.OK)))
            Dim p As Process = Process.Start(i.Destination)
            ' Process.Start can return Nothing when no new process is started, so the wait is
            ' skipped then.
            If p IsNot Nothing Then p.WaitForExit()
        Next

        _bInstallRunning = False
        _bCancelRequest = False

        Invoke(New MethodInvoker(
            Sub()
                btnCancel.Enabled = False
                lbInfo.Text = Host.GetText(1071)
                Me.Cursor = Cursors.Default
            End Sub))
        ' Any single failed entry makes the result Cancel with a warning; only a run with zero
        ' errors returns OK.
        If iErrorCount < 1 Then
            _Result = Windows.Forms.DialogResult.OK
            Invoke(New MethodInvoker(Sub() MessageBox.Show(Host.GetText(1063),
                            Host.Info.Name + Host.GetText(1060), MessageBoxButtons.OK, MessageBoxIcon.Information)))
        Else
            _Result = Windows.Forms.DialogResult.Cancel
            Invoke(New MethodInvoker(Sub() MessageBox.Show(Host.GetText(1064),
                            Host.Info.Name + Host.GetText(1060), MessageBoxButtons.OK, MessageBoxIcon.Warning)))
        End If

        Invoke(New MethodInvoker(AddressOf Close))
    End Sub
    ''' <summary>
    ''' The per-file bar is reset to zero and sized to the reported length before any progress
    ''' arrives.
    ''' </summary>
    Private Sub Downloader_FileDownloadSizeObtained(ByVal e As Long) Handles Downloader.FileDownloadSizeObtained
        ' The downloader reports from the install's thread (Download); the bar is set on the window's thread.
        If InvokeRequired Then Invoke(New Action(Of Long)(AddressOf Downloader_FileDownloadSizeObtained), e) : Exit Sub
        'set up your progressbar here. 
        ProgressOne.Minimum = 0
        ProgressOne.Maximum = Convert.ToInt64(e)
        ProgressOne.Value = 0
    End Sub
    ''' <summary>
    ''' The value is the number of bytes downloaded so far; DoEvents lets the window repaint between
    ''' updates.
    ''' </summary>
    Private Sub Downloader_AmountDownloadedChanged(ByVal e As Long) Handles Downloader.AmountDownloadedChanged
        If InvokeRequired Then Invoke(New Action(Of Long)(AddressOf Downloader_AmountDownloadedChanged), e) : Exit Sub
        ProgressOne.Value = Convert.ToInt32(e)
        Application.DoEvents()
    End Sub
    Private Sub Downloader_FileDownloadComplete() Handles Downloader.FileDownloadComplete
        If InvokeRequired Then Invoke(New MethodInvoker(AddressOf Downloader_FileDownloadComplete)) : Exit Sub
        ' Fills the bar on completion, in case the last progress report fell short of Maximum.
        ProgressOne.Value = ProgressOne.Maximum
    End Sub
    ''' <summary>
    ''' Only logs the error.
    ''' </summary>
    Private Sub Downloader_FileDownloadFailed(ByVal ex As System.Exception) Handles Downloader.FileDownloadFailed
        Host.LogMessage(Host.Info.Name, Host.Info.Version, "frmInstall", "Downloader_FileDownloadFailed", "Error", ex.Message, "", False)
    End Sub
    ''' <summary>
    ''' Clears read-only first, then sets the creation time; each step logs its own failure and does
    ''' not stop the other, and True is returned on every path.
    ''' </summary>
    Private Function SetFileProperties(ByVal Path As String, ByVal CreationDate As Date) As Boolean
        Try
            Dim attributes As System.IO.FileAttributes =
           System.IO.File.GetAttributes(Path)
            If (attributes And System.IO.FileAttributes.ReadOnly) =
                System.IO.FileAttributes.ReadOnly Then
                System.IO.File.SetAttributes(Path, System.IO.FileAttributes.Normal)
            End If
        Catch ex As Exception
            Host.LogMessage(Host.Info.Name, Host.Info.Version, "frmInstall", "SetFileProperties", "Error", ex.Message, Path, False)
        End Try
        Try
            Dim t As New System.IO.FileInfo(Path)
            t.CreationTime = CreationDate
        Catch ex As Exception
            Host.LogMessage(Host.Info.Name, Host.Info.Version, "frmInstall", "SetFileProperties", "Warning", ex.Message, Path, False)
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Clears only the read-only flag; a failure is logged at Info level.
    ''' </summary>
    Private Function SetFileProperties(ByVal Path As String) As Boolean
        Try
            Dim attributes As System.IO.FileAttributes =
           System.IO.File.GetAttributes(Path)
            If (attributes And System.IO.FileAttributes.ReadOnly) =
                System.IO.FileAttributes.ReadOnly Then
                System.IO.File.SetAttributes(Path, System.IO.FileAttributes.Normal)
            End If
        Catch ex As Exception
            Host.LogMessage(Host.Info.Name, Host.Info.Version, "frmInstall", "SetFileProperties", "Info", ex.Message, Path, False)
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Returns True when the destination may be written: when the file is missing, when Overwrite
    ''' is checked, or when the user answers Yes. An existing file has read-only cleared before the
    ''' question, even if the user then declines.
    ''' </summary>
    Private Function CheckFileExists(ByVal e As String) As Boolean
        ' Download and Copy call this from the install's thread; the question is asked on the window's thread.
        If InvokeRequired Then Return Invoke(New Func(Of String, Boolean)(AddressOf CheckFileExists), e)
        'File doesn't exist, so it can be downloaded
        If System.IO.File.Exists(e) = False Then Return True

        'File exists, set attributes
        SetFileProperties(e)

        'File exists, ask user for confirmation
        If chkOverwrite.Checked = True Then Return True
        Dim R As DialogResult = MessageBox.Show(Host.GetText(1065, e),
                                                Host.Info.Name + Host.GetText(1060), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If R = Windows.Forms.DialogResult.Yes Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Creates the whole missing folder chain; any exception, such as a destination with no
    ''' directory part, is logged and returns False, which Download counts as an error.
    ''' </summary>
    Private Function CheckDestinationFolder(ByVal Destination As String) As Boolean
        Try
            Dim S As String = System.IO.Path.GetDirectoryName(Destination)
            If System.IO.Directory.Exists(S) = False Then
                'Creates all directories and subdirectories in the specified path unless they already exist
                System.IO.Directory.CreateDirectory(S)
            End If
            Return True
        Catch ex As Exception
            Host.LogMessage(Host.Info.Name, Host.Info.Version, "frmInstall", "CheckDestinationFolder", "Error", ex.Message, Destination, False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' e is the row index; the first call adds the status column, and later calls replace its text.
    ''' </summary>
    Private Sub lstResult_UpdateItemStatus(ByVal e As Integer, ByVal txt As String, Optional ByVal UseErrorColor As Boolean = False)
        ' Download and Copy call this from the install's thread; the list is changed on the window's thread.
        If InvokeRequired Then Invoke(New Action(Of Integer, String, Boolean)(AddressOf lstResult_UpdateItemStatus), e, txt, UseErrorColor) : Exit Sub
        With lstResult.Items(e)
            If .SubItems.Count < 2 Then
                .SubItems.Add(txt)
            Else
                .SubItems(1).Text = txt
            End If
            ' Red is never reset, so a row stays red once an error has been shown on it.
            If UseErrorColor = True Then .ForeColor = Color.Red
            .EnsureVisible()
            .Selected = True
        End With
        lstResult.Refresh()
    End Sub
    ''' <summary>
    ''' Rebuilds the rows in ScriptData order so row indexes match data indexes, with _bNewListView
    ''' suppressing ItemChecked meanwhile.
    ''' </summary>
    Private Sub FillListView()
        _bNewListView = True
        lstResult.Items.Clear()

        Dim i As New cScript.sScriptData
        Dim l As ListViewItem = Nothing
        For x As Integer = 0 To ScriptData.Count - 1
            i = ScriptData.Item(x)
            l = lstResult.Items.Add(i.Name)
            l.Checked = i.Install
        Next
        _bNewListView = False
    End Sub
    ''' <summary>
    ''' An unauthenticated user or any exception counts as not administrator, which makes Install
    ''' ask before going on.
    ''' </summary>
    Private Function IsAdministrator() As Boolean
        Try
            If My.User.IsAuthenticated Then
                If My.User.IsInRole("Administrators") Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            Host.LogMessage(Host.Info.Name, Host.Info.Version, "frmInstall", "IsAdministrator", "Error", ex.Message, "", False)
            Return False
        End Try
    End Function
#End Region

End Class
