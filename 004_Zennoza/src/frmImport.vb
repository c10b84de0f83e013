' A dialog in which the user picks an import source (file, GPS, quo1x, map image or SRTM). Next
' returns the choice as a short key in the form's Tag and also saves it to
' Settings.LastImportType, so the next opening preselects it. The outcome is kept in mDialogResult
' and copied to DialogResult only when the form closes. Escape, Cancel or closing the window
' therefore all report Cancel unless Next was pressed.
Option Explicit On

Public Class frmImport
    Private mDialogResult As DialogResult = Windows.Forms.DialogResult.Cancel

    Private Sub SetLanguageText()
        Me.Text = goPublic.GetLanguageValue(372, "", "", "", "", "", "", "")
        btnNext.Text = goPublic.GetLanguageValue(373, "", "", "", "", "", "", "")
        btnCancel.Text = goPublic.GetLanguageValue(374, "", "", "", "", "", "", "")
        rbFile.Text = goPublic.GetLanguageValue(376, "", "", "", "", "", "", "")
        rbGps.Text = goPublic.GetLanguageValue(377, "", "", "", "", "", "", "")
        rbQuo1x.Text = goPublic.GetLanguageValue(378, "", "", "", "", "", "", "")
        lbFileInfo.Text = goPublic.GetLanguageValue(437, "", "", "", "", "", "", "")
        lbGpsInfo.Text = goPublic.GetLanguageValue(438, "", "", "", "", "", "", "")
        lbQuo1xInfo.Text = goPublic.GetLanguageValue(439, "", "", "", "", "", "", "")
        rbMapImage.Text = goPublic.GetLanguageValue(1106, "", "", "", "", "", "", "")
        lbMapImageInfo.Text = goPublic.GetLanguageValue(1107, "", "", "", "", "", "", "")
        rbSrtm.Text = goPublic.GetLanguageValue(1615, "", "", "", "", "", "", "")
        lbSrtmInfo.Text = goPublic.GetLanguageValue(1616, "", "", "", "", "", "", "")
    End Sub
    Private Sub Form_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        SetLanguageText()
        ' The quo1x option exists only when a simulated joystick is configured.
        rbQuo1x.Enabled = goPublic.Script.SimulatedJoystick
        rbQuo1x.Visible = goPublic.Script.SimulatedJoystick
        lbQuo1xInfo.Enabled = goPublic.Script.SimulatedJoystick
        lbQuo1xInfo.Visible = goPublic.Script.SimulatedJoystick

        ' change layout if no sim/joy
        If goPublic.Script.SimulatedJoystick = False Then
            ' Each row below the hidden quo1x row moves up one slot. SRTM takes the map image
            ' position before map image moves, because that position would be lost otherwise.
            rbSrtm.Location = rbMapImage.Location
            lbSrtmInfo.Location = lbMapImageInfo.Location
            rbMapImage.Location = rbQuo1x.Location
            lbMapImageInfo.Location = lbQuo1xInfo.Location
        End If


        Select Case goPublic.Settings.LastImportType
            Case "gps" : rbGps.Checked = True
            ' A remembered quo1x choice falls back to file when that option is hidden.
            Case "quo1x" : If rbQuo1x.Enabled And rbQuo1x.Visible Then rbQuo1x.Checked = True Else rbFile.Checked = True
            Case "mapImage" : rbMapImage.Checked = True
            Case "srtm" : rbSrtm.Checked = True
            Case Else : rbFile.Checked = True
        End Select
        ' Reset here so a reused form instance starts as Cancel again.
        mDialogResult = Windows.Forms.DialogResult.Cancel
        goPublic.PrepareFixedSizeFormAutoScroll(Me)
    End Sub
    Private Sub Form_Closed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' Applies whichever result the buttons recorded, whatever way the form was closed.
        DialogResult = mDialogResult
    End Sub
    Private Sub Form_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then Close()
    End Sub
    Private Sub btnNext_Click(sender As Object, e As System.EventArgs) Handles btnNext.Click
        ' Load always checks one radio button, so Tag gets exactly one of these keys.
        If rbFile.Checked Then Me.Tag = "file"
        If rbGps.Checked Then Me.Tag = "gps"
        If rbQuo1x.Checked Then Me.Tag = "quo1x"
        If rbMapImage.Checked Then Me.Tag = "mapImage"
        If rbSrtm.Checked Then Me.Tag = "srtm"
        goPublic.Settings.LastImportType = CStr(Me.Tag)
        mDialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub btnCancel_Click(sender As Object, e As System.EventArgs) Handles btnCancel.Click
        mDialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
