Public Class frmMyQuoPasswordPrompt
    Public Sub New()
        ' Calls the form designer's InitializeComponent method.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Closing a modal dialog returns DialogResult.Cancel; OK needs no handler.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
