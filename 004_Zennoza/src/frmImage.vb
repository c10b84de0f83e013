' Implements an image picker form that is embedded rather than shown on its own, and is closed
' through a Windows Forms editor service. The caller sets ImageProperty and wfes before the form
' loads, then reads ImageProperty back afterwards. Browse reads the chosen file's bytes into
' goPublic.ImageBytes and turns them into an image with goPublic.ByteArrayToImageEx. It also
' records the file name in goPublic.ImagePropertyTag. Clear and any failed load reset these same
' shared values to Nothing.
Imports DravaRex.Common
Imports System.IO

Public Class frmImage
    Public ImageProperty As Image = Nothing
    Public wfes As System.Windows.Forms.Design.IWindowsFormsEditorService

    Public Sub New()
        InitializeComponent()
        ' A form that is not top-level can sit inside another control, such as the editor
        ' service's drop-down.
        Me.TopLevel = False
    End Sub

    Private Sub frmImage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        btnBrowse.Text = goPublic.GetLanguageValue(663, "", "", "", "", "", "", "")
        btnClear.Text = goPublic.GetLanguageValue(1331, "", "", "", "", "", "", "")
        btnClose.Text = goPublic.GetLanguageValue(215, "", "", "", "", "", "", "")
        ' Clear is only enabled when the caller supplied an image to show.
        If (ImageProperty IsNot Nothing) Then
            lbImage.Image = ImageProperty
            btnClear.Enabled = True
        Else
            btnClear.Enabled = False
        End If
    End Sub

    Private Sub frmImage_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' wfes must be set before the form closes, otherwise this call throws; closing the
        ' drop-down hands control back to whoever opened it.
        wfes.CloseDropDown()
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim dlg As New OpenFileDialog

        dlg.Title = goPublic.GetLanguageValue(664, "", "", "", "", "", "", "")
        dlg.Filter = goPublic.GetLanguageValue(665, "", "", "", "", "", "", "")
        dlg.FilterIndex = 1
        dlg.InitialDirectory = goPublic.Settings.LastFolderBrowseImage
        ' The dialog is asked to restore the current directory only when the saved folder no
        ' longer exists.
        dlg.RestoreDirectory = Not Directory.Exists(goPublic.Settings.LastFolderBrowseImage)

        If (dlg.ShowDialog(Me) = DialogResult.OK) Then
            goPublic.Settings.LastFolderBrowseImage = Path.GetDirectoryName(dlg.FileName)
            Me.Cursor = Cursors.WaitCursor
            ' The shared values are cleared first, so a failed read cannot leave bytes from an
            ' earlier pick.
            goPublic.ImagePropertyTag = Nothing
            goPublic.ImageBytes = Nothing
            Dim fs As FileStream = Nothing
            Try
                fs = New FileStream(dlg.FileName, FileMode.Open, FileAccess.Read)
                ' The array is sized to the file length, so a 1024-byte file gives indices 0 to
                ' 1023; a length beyond Int32 overflows in CInt and is handled by the Catch.
                ReDim goPublic.ImageBytes(CInt(fs.Length) - 1)
                fs.Read(goPublic.ImageBytes, 0, goPublic.ImageBytes.Length)
                fs.Close()
                fs.Dispose()
                fs = Nothing
            Catch ex As Exception
                goPublic.LogError(goPublic.Script.MSG, goPublic.Script.GetModuleAndProcAndLine, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.FullName, "(Browse)", "", ex.Message, dlg.FileName, False)
                MessageBox.Show(goPublic.GetLanguageValue(666, "", "", "", "", "", "", ""), goPublic.Script.MSG + goPublic.GetLanguageValue(1332, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Error)
                goPublic.ImagePropertyTag = Nothing
                goPublic.ImageBytes = Nothing
                If (fs IsNot Nothing) Then fs.Dispose()
                ' Jumping to Finish skips decoding but still disposes the dialog and restores the
                ' cursor.
                GoTo Finish
            End Try
            ImageProperty = goPublic.ByteArrayToImageEx(goPublic.ImageBytes)
            ' Nothing means the bytes could not be turned into an image, so the shared values are
            ' cleared.
            If (ImageProperty Is Nothing) Then
                MessageBox.Show(goPublic.GetLanguageValue(666, "", "", "", "", "", "", ""), goPublic.Script.MSG + goPublic.GetLanguageValue(1332, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Error)
                goPublic.ImagePropertyTag = Nothing
                goPublic.ImageBytes = Nothing
            Else
                goPublic.ImagePropertyTag = Path.GetFileName(dlg.FileName)
                lbImage.Image = ImageProperty
                btnClear.Enabled = True
            End If
        End If
Finish:
        dlg.Dispose()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        If (ImageProperty IsNot Nothing) Then
            ' The image is disposed before the reference is dropped, so its resources are released
            ' immediately.
            ImageProperty.Dispose()
            ImageProperty = Nothing
            goPublic.ImagePropertyTag = Nothing
            goPublic.ImageBytes = Nothing
            lbImage.Image = Nothing
            btnClear.Enabled = False
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
