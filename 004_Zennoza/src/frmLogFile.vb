''' <summary>
''' Shows the program's error log (log.txt in the application data folder, as cPublic.LogError
''' writes it), newest entries last.
''' </summary>
Public Class frmLogFile

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>The log file this window shows.</summary>
    Public Shared Function LogFilePath() As String
        Return goPublic.ApplicationDataFolder & "\log.txt"
    End Function

    Private Sub frmLogFile_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        btnClose.Text = goPublic.GetLanguageValue(215, "", "", "", "", "", "", "")
        Dim Path As String = LogFilePath()
        Me.Text = IO.Path.GetFileName(Path)
        If IO.File.Exists(Path) Then
            ' Shared read, because LogError may append to the file at the same time.
            Using r As New IO.StreamReader(New IO.FileStream(Path, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite))
                txtLog.Text = r.ReadToEnd
            End Using
        Else
            txtLog.Text = ""
        End If
        txtLog.SelectionStart = txtLog.TextLength
        txtLog.ScrollToCaret()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class
