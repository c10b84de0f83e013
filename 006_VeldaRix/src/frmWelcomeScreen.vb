Public Class frmWelcomeScreen
    ''' <summary>
    ''' Supplies the name used in the title of every message box raised while navigating, so it must
    ''' be set before the page can trigger a link.
    ''' </summary>
    Public Script As cScript = Nothing
    ''' <summary>
    ''' Filled only when an install link is followed, holding the temp path of the downloaded
    ''' script; it is ready to use once the dialog result is OK.
    ''' </summary>
    Public InstallerScriptFile As String = Nothing

    Private Sub frmWelcomeScreen_Load(sender As Object, e As EventArgs) Handles Me.Load
        Text = Host.Text(1412)
        chkShowAtStartup.Text = Host.Text(1414)
        btnClose.Text = Host.Text(231)
        ' Assigning Checked here also raises CheckedChanged, which writes the same value straight
        ' back to the setting.
        chkShowAtStartup.Checked = Host.Settings.ShowingWelcomeScreen

        'Scriptpfad erzeugen und laden
        Call Host.CallItem(Me)
        ' The page path is a plain string concatenation, so no separator is inserted between the
        ' two parts.
        WebBrowser1.Navigate(PathTempApp + Host.Settings.SCRIPT_WELCOME_SCREEN_PAGE)
    End Sub

    Private Sub frmWelcomeScreen_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If (e.KeyCode = Keys.Escape) Then
            btnClose_Click(sender, e)
        End If
    End Sub

    Private Sub chkShowAtStartup_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowAtStartup.CheckedChanged
        Host.Settings.ShowingWelcomeScreen = chkShowAtStartup.Checked
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Close()
    End Sub

    Private Sub WebBrowser1_Navigating(sender As Object, e As WebBrowserNavigatingEventArgs) Handles WebBrowser1.Navigating
        ' Each keyword is tested separately as a case-insensitive substring of the whole URL, so a
        ' URL containing two keywords shows two message boxes.
        If InStr(1, e.Url.AbsoluteUri, "edit_script", CompareMethod.Text) > 0 Then
            e.Cancel = True
            MessageBox.Show(Host.Text(1102), Script.Name() + Host.Text(1087), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Host.Shell.SendKey(Chr(27))
            ' On a form shown with ShowDialog, setting DialogResult closes it, and Ignore tells
            ' the caller nothing was installed.
            Me.DialogResult = Windows.Forms.DialogResult.Ignore
        End If

        If InStr(1, e.Url.AbsoluteUri, "run_script", CompareMethod.Text) > 0 Then
            e.Cancel = True
            MessageBox.Show(Host.Text(1103), Script.Name() + Host.Text(1087), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Host.Shell.SendKey(Chr(27))
            Me.DialogResult = Windows.Forms.DialogResult.Ignore
        End If

        If InStr(1, e.Url.AbsoluteUri, "open_about", CompareMethod.Text) > 0 Then
            e.Cancel = True
            MessageBox.Show(Host.Text(1104), Script.Name() + Host.Text(1087), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Host.Shell.SendKey(Chr(27))
            Me.DialogResult = Windows.Forms.DialogResult.Ignore
        End If

        If InStr(1, e.Url.AbsoluteUri, "open_settings", CompareMethod.Text) > 0 Then
            e.Cancel = True
            MessageBox.Show(Host.Text(1105), Script.Name() + Host.Text(1087), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Host.Shell.SendKey(Chr(27))
            Me.DialogResult = Windows.Forms.DialogResult.Ignore
        End If

        If InStr(1, e.Url.AbsoluteUri.ToUpper(), "SCRIPT_INSTALL@", CompareMethod.Text) > 0 Then
            e.Cancel = True

            Dim sScriptFileURL As String = System.Text.RegularExpressions.Regex.Replace(e.Url.AbsoluteUri, "SCRIPT_INSTALL@", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            InstallerScriptFile = Host.TempPath + System.IO.Path.GetFileName(sScriptFileURL)

            ' A failed delete is swallowed, so the download below either overwrites the file or
            ' reports its own error.
            Try
                If IO.File.Exists(InstallerScriptFile) Then
                    IO.File.Delete(InstallerScriptFile)
                End If
            Catch ex As Exception
            End Try

            Dim hFileDl As WebFileDownloader = New WebFileDownloader()
            Dim sError As String = ""
            ' On failure the error and URL are shown and the dialog stays open with its result
            ' unchanged.
            If (hFileDl.DownloadFileEx(sScriptFileURL, InstallerScriptFile, sError) = False) Then
                Host.MsgBoxEx(Script.Name(), Script.Build(), vbCrLf, vbCrLf, vbCrLf, sError, sScriptFileURL, True)
                Return
            End If

            ' OK both closes a modal dialog and tells the caller that InstallerScriptFile now
            ' exists.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub WebBrowser1_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
    End Sub

End Class
