Public Class frmBrightness
    ''' <summary>
    ''' Written only on Scroll, within -200 to 200.
    ''' </summary>
    Public BarValue As Integer      'value of the TrackBar to be set - external variable
    Public wfes As System.Windows.Forms.Design.IWindowsFormsEditorService

    ''' <summary>
    ''' Built as a non-top-level form so the editor service can host it.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.TopLevel = False
    End Sub

    Private Sub frmBrightness_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lbD.Text = GetLanguageValue(142, "", "", "", "", "", "", "")
        lbN.Text = GetLanguageValue(143, "", "", "", "", "", "", "")
        lbB.Text = GetLanguageValue(144, "", "", "", "", "", "", "")
    End Sub

    Private Sub frmBrightness_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        wfes.CloseDropDown()
    End Sub

    Private Sub trkBright_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles trkBright.Scroll
        BarValue = trkBright.Value      'set the value
        ttMain.SetToolTip(trkBright, trkBright.Value)   'show the value in the tooltip form
    End Sub

    Private Sub trkBright_MouseUp(sender As Object, e As MouseEventArgs) Handles trkBright.MouseUp
        ' Releasing the mouse ends the choice; wfes must be set before showing, or this throws.
        wfes.CloseDropDown()
    End Sub
End Class
