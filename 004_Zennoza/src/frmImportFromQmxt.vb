' Lists the .pl files from a folder's layers\gps_logs subfolder and the .pf files from its files
' subfolder in two checked lists, so the user can tick which ones to import. Init must be called
' with the folder path before the form is shown. The form closes with OK only when at least one
' item in either list is checked, and with Cancel on the cancel button or Escape. Resize stretches
' each list down to the control below it.
Imports System.IO
Imports QuoScript.Types

Public Class frmImportFromQmxt

    ''' <summary>
    ''' Returns False after logging as soon as either folder can't be read, and by then the GPS log
    ''' list may already be filled. The full paths share one prefix, so sorting them also sorts by
    ''' file name.
    ''' </summary>
    Public Function Init(ByVal QmxtPath As String) As Boolean
        Dim pl As New List(Of String)

        Try
            pl.AddRange(Directory.GetFiles(QmxtPath & "\layers\gps_logs", "*.pl"))
            pl.Sort()
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.ThisName, goPublic.Script.ThisMethod, "", "", "", ex.Message, QmxtPath, True)
            Return False
        End Try

        lstGpsLogs.BeginUpdate()
        lstGpsLogs.Items.Clear()
        For Each s In pl
            lstGpsLogs.Items.Add(Path.GetFileName(s))
        Next
        lstGpsLogs.EndUpdate()

        Dim pf As New List(Of String)

        Try
            pf.AddRange(Directory.GetFiles(QmxtPath & "\files", "*.pf"))
            pf.Sort()
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.ThisName, goPublic.Script.ThisMethod, "", "", "", ex.Message, QmxtPath, True)
            Return False
        End Try

        lstGpxFiles.BeginUpdate()
        lstGpxFiles.Items.Clear()
        For Each s In pf
            lstGpxFiles.Items.Add(Path.GetFileName(s))
        Next
        lstGpxFiles.EndUpdate()

        Return True

    End Function


    Private Sub Localize()
        Me.Text = goPublic.GetLanguageValue(1613, "", "", "", "", "", "", "")
        lbGpsLogs.Text = goPublic.GetLanguageValue(1596, "", "", "", "", "", "", "")
        lbGpxFiles.Text = goPublic.GetLanguageValue(1597, "", "", "", "", "", "", "")
        btnFinish.Text = goPublic.GetLanguageValue(400, "", "", "", "", "", "", "")
        btnCancel.Text = goPublic.GetLanguageValue(374, "", "", "", "", "", "", "")
    End Sub

    Private Sub frmImportFromQmxt_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Localize()
        goPublic.PrepareFixedSizeFormAutoScroll(Me)
        ' Runs the resize logic once so the list heights are set before any resize by the user.
        frmImportFromQmxt_Resize(sender, e)
    End Sub

    Private Sub frmImportFromQmxt_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Escape does the same as the cancel button.
        If e.KeyCode = Keys.Escape Then
            btnCancel_Click(sender, e)
        End If
    End Sub

    Private Sub frmImportFromQmxt_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Each list ends 8 pixels above the control below it. A label at 200 and a list at 40 give
        ' a height of 152.
        lstGpsLogs.Height = Math.Abs(lbGpxFiles.Top - lstGpsLogs.Top - 8)
        lstGpxFiles.Height = Math.Abs(btnFinish.Top - lstGpxFiles.Top - 8)
    End Sub

    Private Sub btnFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFinish.Click
        ' Without DialogResult the dialog stays open after the warning. Setting it closes a form
        ' shown modally.
        If (lstGpsLogs.CheckedItems.Count < 1 And lstGpxFiles.CheckedItems.Count < 1) Then
            MessageBox.Show(goPublic.GetLanguageValue(1598, "", "", "", "", "", "", ""), goPublic.Script.ThisName + goPublic.GetLanguageValue(422, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

End Class
