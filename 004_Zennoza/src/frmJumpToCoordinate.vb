''' <summary>
''' Lets the user enter a coordinate pair in any coordinate system enabled for use, then recenters
''' the map on it. On load the combo is filled from the main form's display-coordinate-system menu,
''' skipping separators and unused systems, and the system currently shown on the map is
''' preselected. Changing the selection relabels the X and Y inputs, disables an input whose label
''' comes back empty, and fills both boxes with an example. OK validates the text, converts it to
''' KoordinatniIndexi.SIRAD_Gauss_Kruger and centers the map before closing; a failed check shows
''' the error and keeps the form open.
''' </summary>
Public Class frmJumpToCoordinate

    Private Sub frmJumpToCoordinate_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Text = goPublic.GetLanguageValue(571)
        Me.btnOK.Text = goPublic.GetLanguageValue(384)
        Me.btnCancel.Text = goPublic.GetLanguageValue(374)
        Me.lbCrdSys.Text = goPublic.GetLanguageValue(232)

        'build combo with coordinate systems
        Dim i As Integer
        Dim j As Integer
        i = 0
        j = 0
        cmbCrdSys.Items.Clear()
        ' Each menu item's Description holds a coordinate system id; i counts only the items
        ' actually added, so it matches the combo index.
        For scnt = 0 To Zennoza.frmMain.mnuDispCrdSys.MenuCommands.Count - 1
            If frmMain.mnuDispCrdSys.MenuCommands(scnt).Text <> "-" Then
                If goPublic.GetCoordSysUse(frmMain.mnuDispCrdSys.MenuCommands(scnt).Description, False) = True Then
                    cmbCrdSys.Items.Add(New cListItem(frmMain.mnuDispCrdSys.MenuCommands(scnt).Text, frmMain.mnuDispCrdSys.MenuCommands(scnt).Description))

                    ' Example: if the third added item matches the map's system, j becomes 2; with
                    ' no match j stays 0 and the first item is selected.
                    If frmMain.mnuDispCrdSys.MenuCommands(scnt).Description = goPublic.MapScreen.DisplayCrdSysId.ToString Then
                        j = i
                    End If
                    i = i + 1
                End If
            End If
        Next scnt
        ' Setting the index raises SelectedIndexChanged, which fills the labels and example
        ' values.
        cmbCrdSys.SelectedIndex = j
        'make sure full scalling reduction is displayed
        goPublic.PrepareFixedSizeFormAutoScroll(Me)
    End Sub

    Private Sub frmJumpToPoint_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub cmbCrdSys_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbCrdSys.SelectedIndexChanged
        'present coordinate format and fill example
        Dim i As Integer
        Dim xplanation As String
        Dim yplanation As String
        ' Val turns the id string from ItemData into the numeric system index used by the lookups.
        i = Val(CType(cmbCrdSys.SelectedItem, cListItem).ItemData)
        xplanation = ""
        yplanation = ""
        Call goPublic.GetCoordSysName(goPublic.CoordSysNameKey(i), xplanation, yplanation)
        lbX.Text = xplanation
        lbY.Text = yplanation

        If lbX.Text <> "" Then
            txtX.Enabled = True
        Else
            txtX.Enabled = False
        End If

        If lbY.Text <> "" Then
            txtY.Enabled = True
        Else
            txtY.Enabled = False
        End If

        Dim fxpl As String
        Dim fypl As String
        Dim fx As String
        Dim fy As String
        fxpl = ""
        fypl = ""
        fx = ""
        fy = ""
        ' This overwrites anything already typed with the example values.
        Call goPublic.GetCoordSysExample(i, fxpl, fypl, fx, fy)

        lbFormatX.Text = fxpl
        lbFormatY.Text = fypl
        txtX.Text = fx
        txtY.Text = fy
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        'check input
        Me.Cursor = Cursors.WaitCursor
        Dim i As Integer
        i = Val(CType(cmbCrdSys.SelectedItem, cListItem).ItemData)
        Dim x As String
        Dim y As String
        x = Trim(txtX.Text)
        y = Trim(txtY.Text)
        Dim se_err As String
        se_err = ""
        ' se_err receives the message shown in the warning when validation fails.
        If goPublic.ValidateCoordinates(i, x, y, lbX.Text, lbY.Text, se_err) = True Then
            Dim c As Double
            Dim n As Double
            goPublic.WorldConverter.MathConvert(i, goPublic.KoordinatniIndexi.SIRAD_Gauss_Kruger, x, y, c, n)
            goPublic.CenterMap(goPublic.KoordinatniIndexi.SIRAD_Gauss_Kruger, c, n, True)
            Me.Cursor = Cursors.Default
            Me.Close()
        Else
            MessageBox.Show(se_err, goPublic.Script.Title + goPublic.GetLanguageValue(1090, Me.Text), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
        ' Also restores the cursor on the failure path, where the form stays open.
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
