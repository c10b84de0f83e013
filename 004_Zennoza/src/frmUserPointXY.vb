''' <summary>
''' Dialog for entering one point by typed X/Y values in a chosen coordinate system and applying it
''' to the main map. On load it fills the combo box from the main form's coordinate-system menu and
''' selects the entry matching the map's display system. Changing the selection sets the axis labels
''' and enables only the text boxes that have a label. Add validates the text, converts it, builds a
''' point with altitude, hands it to the active map object while drawing, then centers or refreshes
''' the map.
''' </summary>
Public Class frmUserPointXY

#Region " Variables "

#End Region

#Region " Form Handling "
    Private Sub frmUserPointXY_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Text = goPublic.GetLanguageValue(228)

        btnAdd.Text = goPublic.GetLanguageValue(230)
        btnClose.Text = goPublic.GetLanguageValue(231)
        lbCrdSys.Text = goPublic.GetLanguageValue(232)
        chkCenterMap.Text = goPublic.GetLanguageValue(233)

        ' Coordinate Systems
        Dim chk As Integer = 0
        ' chk counts only entries actually added, skipping separators and unused systems, so
        ' chkActive is a combo index; e.g. if menu item 2 is a separator, menu item 3 sits at
        ' combo index 2.
        Dim chkActive As Integer = 0
        cmbCrdSys.Items.Clear()
        For i As Integer = 0 To frmMain.mnuDispCrdSys.MenuCommands.Count - 1
            If frmMain.mnuDispCrdSys.MenuCommands.Item(i).Text <> "-" Then
                If goPublic.GetCoordSysUse(frmMain.mnuDispCrdSys.MenuCommands.Item(i).Description, "ID") Then
                    cmbCrdSys.Items.Add(New cListItem(frmMain.mnuDispCrdSys.MenuCommands.Item(i).Text, frmMain.mnuDispCrdSys.MenuCommands.Item(i).Description))
                    If frmMain.mnuDispCrdSys.MenuCommands.Item(i).Description = goPublic.MapScreen.DisplayCrdSysId.ToString Then chkActive = chk
                    chk += 1
                End If
            End If
        Next

        ' If no entry matches the display system, chkActive stays 0 and the first entry is chosen;
        ' setting the index raises SelectedIndexChanged, which fills the axis labels.
        cmbCrdSys.SelectedIndex = chkActive

        ' PrepareFixedSizeFormAutoScroll
        goPublic.PrepareFixedSizeFormAutoScroll(Me)
    End Sub
    Private Sub frmUserPointXY_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub
    Private Sub cmbCrdSys_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmbCrdSys.SelectedIndexChanged
        ' ItemData holds the menu item's Description, the system ID as text; Val turns it into a
        ' number.
        Dim crdSysId As Integer = Val(DirectCast(cmbCrdSys.SelectedItem, cListItem).ItemData)
        Dim labelX As String = ""
        Dim labelY As String = ""
        goPublic.GetCoordSysName(goPublic.CoordSysNameKey(crdSysId), labelX, labelY)
        lbX.Text = labelX
        lbY.Text = labelY

        ' An empty label means the system has no such axis, so its text box is disabled.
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
    End Sub
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Me.Cursor = Cursors.WaitCursor
        Dim CrdSys As Integer = Val(DirectCast(cmbCrdSys.SelectedItem, cListItem).ItemData)
        Dim xText As String = Trim(txtX.Text)
        Dim yText As String = Trim(txtY.Text)
        Dim errMsg As String = ""

        ' On failure errMsg carries the text shown in the warning below.
        If goPublic.ValidateCoordinates(CrdSys, xText, yText, lbX.Text, lbY.Text, errMsg) Then
            Dim dtmY As Double
            Dim dtmX As Double
            ' Results come back Y first, matching the argument order of cPoint.
            goPublic.WorldConverter.MathConvert(CrdSys, 100, xText, yText, dtmY, dtmX)

            Dim pnt = New cPoint(dtmY, dtmX, goPublic.GetAltitude(100, dtmY, dtmX, False), False)
            If goPublic.DrawingActive And goPublic.ActiveMapObject IsNot Nothing Then
                ' The returned update type tells UpdateActiveContent what to refresh.
                Dim intUpdType = goPublic.ActiveMapObject.ActiveMouseDown(pnt, False, True)
                goPublic.UpdateActiveContent(intUpdType)
            End If

            If chkCenterMap.Checked Then
                goPublic.CenterMap(100, dtmY, dtmX, True)
            Else
                ' Without centering, the map is refreshed so the new content appears.
                frmMain.picMap.Refresh()
            End If
        Else
            MessageBox.Show(errMsg, goPublic.Script.Title + goPublic.GetLanguageValue(1090, Me.Text), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
#End Region

End Class
