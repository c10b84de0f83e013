''' <summary>
''' Shows a dialog with looked-up captions, loads an offers page from two combined settings, and
''' saves the check box state to SHOW_SPECIAL_OFFERS.
''' </summary>
Public Class frmSpecialOffers
    Private Sub frmSpecialOffers_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Me.Text = CStr(modGlobals.objMain.LSxV4VH2(1092))
        Me.chkShowOnExit.Text = CStr(modGlobals.objMain.LSxV4VH2(1094))
        Me.btnClose.Text = CStr(modGlobals.objMain.LSxV4VH2(231))
        ' Setting Checked to true here raises CheckedChanged, which writes the same value straight
        ' back to the settings.
        Me.chkShowOnExit.Checked = CBool(modGlobals.objMain.Settings.SHOW_SPECIAL_OFFERS)
        modGlobals.objMain.UpVa4VYVamMe1V9FdH8(Me)
        Me.WebBrowser1.Navigate(My.MySettings.Default.QuoScript_SpecialOffers + modGlobals.objMain.Settings.SpecialOffers)
    End Sub

    Private Sub frmSpecialOffers_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Escape reuses the close handler; KeyEventArgs derives from EventArgs, so it can be
        ' passed along.
        If e.KeyCode = Keys.Escape Then btnClose_Click(sender, e)
    End Sub

    Private Sub chkShowOnExit_CheckedChanged(sender As Object, e As System.EventArgs) Handles chkShowOnExit.CheckedChanged
        modGlobals.objMain._Settings.SHOW_SPECIAL_OFFERS = Me.chkShowOnExit.Checked
    End Sub

    Private Sub btnClose_Click(sender As Object, e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class
