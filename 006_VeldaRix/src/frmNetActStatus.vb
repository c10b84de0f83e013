' Enables strict typing and declares a class whose Load-event handler does nothing.
Option Strict On
Option Explicit On
Public Class frmNetActStatus

    Private Sub frmNetActStatus_Load(ByVal e As Object, ByVal g As EventArgs) Handles MyBase.Load
    End Sub

End Class
