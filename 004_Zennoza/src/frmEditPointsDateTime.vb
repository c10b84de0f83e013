''' <summary>
''' Dialog that shows localized prompt and button text, keeps the prompt label sized to the space
''' before the hours input and OK button, and reports OK or Cancel through DialogResult.
''' </summary>
Public Class frmEditPointsDateTime

    Private Sub frmHoursAdd_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.lbInfo.Text = GetLanguageValue(1732, "", "", "", "", "", "", "")
        Me.btnOK.Text = GetLanguageValue(384, "", "", "", "", "", "", "") 'ok
        Me.btnCancel.Text = GetLanguageValue(374, "", "", "", "", "", "", "") 'cancel

        PrepareFixedSizeFormAutoScroll(Me)

        ' Runs the resize logic once at load so the label fits before any user resize.
        Me.Resize_frmHoursAdd(sender, e)

    End Sub

    Private Sub Dialog_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown

        ' Escape reuses the Cancel handler, so both paths give the same result.
        If e.KeyCode = Keys.Escape Then Me.btnCancel_Click(sender, e)

    End Sub

    Private Sub Resize_frmHoursAdd(sender As Object, e As EventArgs) Handles MyBase.Resize
        ' Leaves an 8-pixel gap; Math.Abs keeps the size non-negative if the controls overlap.
        Me.lbInfo.Width = Math.Abs(Me.numHours.Left - Me.lbInfo.Left - 8)
        Me.lbInfo.Height = Math.Abs(Me.btnOK.Top - Me.lbInfo.Top - 8)
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' On a form shown with ShowDialog, setting DialogResult closes it.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click

        Me.DialogResult = Windows.Forms.DialogResult.Cancel

    End Sub

End Class
