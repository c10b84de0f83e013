Imports VeldaRix.MyTools

Partial Public Class frmAbout
    ''' <summary>
    ''' Left as Nothing until a caller assigns it; Load dereferences it directly.
    ''' </summary>
    Public Script As cScript = Nothing

    Private Sub frmAbout_Load(ByVal s As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Host.SetCursor(Cursors.WaitCursor)
        Me.Text = Host.LangString(359, , , , , , "About VeldaRix", "")
        Me.btnClose.Text = Host.LangString(231)
        Me.lbBuild.Text = "Build " & Script.Build()
        If Host.DebugMode = True Then Me.lbBuild.Text &= " (Debug)"
        Me.lbCopyright.Text = Script.CopyrightText()
        Me.lbUrl.Text = Script.CompanyUrl()

        Me.txtInfo.Text = Me.txtInfo.Text + Script.Name() + vbCrLf + Script.Build() + _
                           IIf(Host.DebugMode = True, " Debug Version", "") + vbCrLf + _
                           Host.ProductName + vbCrLf + vbCrLf

        Try
            ' The resource name is built from the current language code, so each language reads
            ' its own text; any exception from the lookup or read goes to the Catch below.
            Dim stream As System.IO.Stream = MtAsm("txt" + Host.Language.Code + "png")
            Dim reader As New System.IO.StreamReader(stream, System.Text.Encoding.Default)
            Me.txtInfo.Text &= reader.ReadToEnd()
            reader.Close()
            reader.Dispose()
        Catch objException As Exception
            ' On failure the message is appended after the product lines added above.
            Me.txtInfo.Text &= objException.Message
        End Try

        Host.Repaint(Me)

        ' Run once after the text is filled so the info box gets its height before first display.
        Call frmAbout_Resize(s, e)
        Host.SetCursor(Cursors.Default)

    End Sub

    Private Sub frmAbout_KeyDown(ByVal s As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Sends Escape down the same close path as the button.
        If e.KeyCode = Windows.Forms.Keys.Escape Then Call btnClose_Click(s, e)
    End Sub

    Private Sub frmAbout_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Stretches the info box to end 8 pixels above the link label; for example, a label at 300
        ' and a box at 100 give 192, and Abs keeps the height positive if the label sits higher.
        Me.txtInfo.Height = Math.Abs(Me.lbUrl.Top - Me.txtInfo.Top - 8)
    End Sub

    Private Sub lbUrl_Click(ByVal s As System.Object, ByVal e As System.EventArgs) Handles lbUrl.Click
        Try
            ' The label text is passed to Process.Start as it is; any failure to open it is
            ' ignored.
            System.Diagnostics.Process.Start(Me.lbUrl.Text)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnClose_Click(ByVal s As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Close()
    End Sub

End Class
