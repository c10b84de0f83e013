''' <summary>
''' Shows a fixed "Syncing data to device" message with trailing dots that animate while the window
''' is open. The timer is started in the constructor and fires every 500 ms, and each tick rebuilds
''' the label from the fixed text plus the current dots. The timer is stopped and disposed when the
''' form is disposed.
''' </summary>
Public Class frmMXMapMobileTransferInProgress
    Private originalText1 As String = "Syncing data to device"
    Private originalText2 As String = ""
    WithEvents dot_timer As New Timer

    Public Sub New()
        ApplyFont_Quo(Me)
        ' This call is required by the designer.
        InitializeComponent()

        Me.dot_timer.Interval = 500
        Me.dot_timer.Start()
    End Sub

    Private Sub frmMXMapMobileTransferInProgress_Load(sender As Object, e As System.EventArgs) Handles Me.Load

    End Sub

    Private Sub frmMXMapMobileTransferInProgress_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        ' Stopping the timer here keeps Tick from writing to lblSync after the form's controls are
        ' gone.
        Me.dot_timer.Stop()
        Me.dot_timer.Dispose()
    End Sub


    Private Sub dot_timer_Tick(sender As Object, e As EventArgs) Handles dot_timer.Tick
        ' This cycles "" to "." to ".." and back to "", so the label shows zero, one, then two
        ' dots and repeats every three ticks (1.5 s).
        If originalText2 = "" Or originalText2 = "." Then
            originalText2 += "."
        Else
            originalText2 = ""
        End If

        Me.lblSync.Text = originalText1 + originalText2
    End Sub


    ''' <summary>The window takes the program's regular font (cPublic.FontRegular) where one is set.</summary>
    Private Sub ApplyFont_Quo(ByVal f As Form)
        If goPublic.FontRegular IsNot Nothing Then f.Font = goPublic.FontRegular
    End Sub
End Class
