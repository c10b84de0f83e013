''' <summary>
''' Adds a map point at a given distance and bearing from a starting point, which the caller must
''' place in the form's Tag as a cPoint before Add is clicked. On load, the captions are set from
''' language entries. Add checks both inputs and computes the new longitude, latitude and altitude.
''' When drawing is active, it passes the point to the active map object. It then centers or redraws
''' the map. Each added point replaces the Tag, so repeated clicks chain leg after leg.
''' </summary>
Public Class frmUserPointDistBearing

    Private Sub frmUserPointDistBearing_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = goPublic.GetLanguageValue(228, "", "", "", "", "", "", "")
        btnAdd.Text = goPublic.GetLanguageValue(230, "", "", "", "", "", "", "")
        btnClose.Text = goPublic.GetLanguageValue(231, "", "", "", "", "", "", "")
        lbDist.Text = goPublic.GetLanguageValue(241, "", "", "", "", "", "", "")
        lbBearing.Text = goPublic.GetLanguageValue(242, "", "", "", "", "", "", "")
        chkCenterMap.Text = goPublic.GetLanguageValue(233, "", "", "", "", "", "", "")
        goPublic.PrepareFixedSizeFormAutoScroll(Me)
    End Sub

    Private Sub frmUserPointDistBearing_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Me.Cursor = Cursors.WaitCursor
        Dim ptOld As cPoint = Me.Tag
        ' A comma is taken as the decimal mark like a period, and Val reads only the leading
        ' number, so "12,5" gives 12.5 and text like "abc" gives 0, which the check below rejects.
        Dim dist As Double = Val(txtDistance.Text.Replace(",", "."))
        ' Only a strictly positive distance passes; zero, negative or unreadable input shows a
        ' warning and resets the cursor before exiting.
        If dist < 0 Or dist = 0 Then
            MessageBox.Show(goPublic.GetLanguageValue(243, "", "", "", "", "", "", ""), Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        Dim bearing As Double = Val(txtBearing.Text.Replace(",", "."))
        ' 0 through 360 inclusive are accepted, so 0 and 360 both pass while 361 or -1 are
        ' rejected.
        If bearing < 0 Or bearing > 360 Then
            MessageBox.Show(goPublic.GetLanguageValue(244, "", "", "", "", "", "", ""), Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        Dim lon, lat As Double
        goPublic.CalculateLonLatFromDistBearing(ptOld.Longitude, ptOld.Latitude, bearing, dist, lon, lat)
        Dim alt As Double = goPublic.GetAltitude(100, lon, lat, False, "")
        Dim ptnew As New cPoint(lon, lat, alt, False)

        If goPublic.DrawingActive And goPublic.ActiveMapObject IsNot Nothing Then
            ' The point is treated as a mouse-down on the active map object, and the value it
            ' returns goes to UpdateActiveContent.
            Dim l As Integer = goPublic.ActiveMapObject.ActiveMouseDown(ptnew, False, True)
            goPublic.UpdateActiveContent(l)
        End If
        ' The next Add is measured from this new point rather than the original one.
        Me.Tag = ptnew
        If Me.chkCenterMap.Checked Then
            goPublic.CenterMap(100, lon, lat, True)
        Else
            frmMain.picMap.Refresh()
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class
