Public Class frmUserPointDistBearing

    Private Sub frmUserPointDistBearing_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = outils.GetLanguageValue(228, "", "", "", "", "", "", "")
        btnAdd.Text = outils.GetLanguageValue(230, "", "", "", "", "", "", "")
        btnClose.Text = outils.GetLanguageValue(231, "", "", "", "", "", "", "")
        lbDist.Text = outils.GetLanguageValue(241, "", "", "", "", "", "", "")
        lbBearing.Text = outils.GetLanguageValue(242, "", "", "", "", "", "", "")
        chkCenterMap.Text = outils.GetLanguageValue(233, "", "", "", "", "", "", "")
        outils.PrepareFixedSizeFormAutoScroll(Me)
    End Sub

    Private Sub frmUserPointDistBearing_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Me.Cursor = Cursors.WaitCursor
        ' The caller must store the start cPoint in Tag before OK is clicked.
        Dim ptOld As cPoint = Me.Tag
        ' Val reads only the leading number and always uses a period as the decimal mark, so
        ' "12,5" gives 12 and text like "abc" gives 0, which the check below rejects.
        Dim dist As Double = Val(txtDistance.Text)
        If dist < 0 Or dist = 0 Then
            MessageBox.Show(outils.GetLanguageValue(243, "", "", "", "", "", "", ""), Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        Dim bearing As Double = Val(txtBearing.Text)
        ' Both 0 and 360 are accepted.
        If bearing < 0 Or bearing > 360 Then
            MessageBox.Show(outils.GetLanguageValue(244, "", "", "", "", "", "", ""), Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        Dim lon, lat As Double
        outils.CalculateLonLatFromDistBearing(ptOld.Longitude, ptOld.Latitude, bearing, dist, lon, lat)
        Dim alt As Double = outils.GetAltitude(100, lon, lat, False, "")
        Dim ptnew As New cPoint(lon, lat, alt, False)

        ' Without an active drawing, the point is not added and the map is only moved or
        ' repainted.
        If outils.DrawingActive And outils.ActiveMapObject IsNot Nothing Then
            Dim l As Integer = outils.ActiveMapObject.ActiveMouseDown(ptnew, False, True)
            outils.UpdateActiveContent(l)
        End If
        ' The new point becomes the start for the next OK, so repeated clicks chain legs from the
        ' last computed point rather than the original one.
        Me.Tag = ptnew
        If Me.chkCenterMap.Checked Then
            outils.CenterMap(100, lon, lat, True)
        Else
            frmMain.picMap.Refresh()
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class
