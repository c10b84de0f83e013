''' <summary>
''' Windows form whose constructor only builds its designer controls; its Load handler does nothing.
''' </summary>
Public Class frmSplash

    Sub New()
        InitializeComponent()
    End Sub

    Private Sub frmSplash_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
