''' <summary>
''' A dialog for editing a point held in the public Longitude and Latitude fields, in any metric
''' coordinate system listed in the main form's display-coordinate-system menu. On load it fills the
''' combo box from that menu and preselects the system the map screen currently displays. Each
''' change of selection relabels the two inputs, shows format examples and puts the stored point,
''' converted from system id 100, into the text boxes. OK validates the typed text, converts it back
''' into id 100 and stores it in Longitude and Latitude. The caller sets those fields before showing
''' the dialog and reads them after an OK result.
''' </summary>
Public Class frmChangeCoordinate

    Public Longitude, Latitude As Double
    ''' <summary>
    ''' Holds the result until the form closes, so closing by Escape or the title bar leaves Cancel.
    ''' </summary>
    Dim DialogAns As Windows.Forms.DialogResult = Windows.Forms.DialogResult.Cancel

    Private Sub frmChange_Coordinate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Text = goPublic.GetLanguageValue(383)
        btnOK.Text = goPublic.GetLanguageValue(384)
        btnCancel.Text = goPublic.GetLanguageValue(374)
        lbCrdSys.Text = goPublic.GetLanguageValue(232)

        ' y counts only the items actually added, so n is a combo box index rather than a menu
        ' index. With menu items A, "-", B, where B is current, B gets index 1. If nothing
        ' matches, n stays 0.
        Dim n, y As Integer
        y = 0
        n = 0
        cmbCrdSys.Items.Clear()

        Dim i As Integer
        For i = 0 To frmMain.mnuDispCrdSys.MenuCommands.Count - 1
            If frmMain.mnuDispCrdSys.MenuCommands.Item(i).Text <> "-" Then
                If goPublic.GetCoordSysUse(frmMain.mnuDispCrdSys.MenuCommands.Item(i).Description, clsUnits.MeasurementSystem.METRIC) Then
                    cmbCrdSys.Items.Add(New cListItem(frmMain.mnuDispCrdSys.MenuCommands.Item(i).Text, frmMain.mnuDispCrdSys.MenuCommands.Item(i).Description))
                    If (frmMain.mnuDispCrdSys.MenuCommands.Item(i).Description = goPublic.MapScreen.DisplayCrdSysId.ToString) Then
                        n = y
                    End If
                    y += 1
                End If
            End If
        Next

        ' Setting SelectedIndex raises SelectedIndexChanged, which fills the labels and text boxes
        ' for the first time.
        cmbCrdSys.SelectedIndex = n
        DialogAns = Windows.Forms.DialogResult.Cancel

        Call goPublic.PrepareFixedSizeFormAutoScroll(Me)

    End Sub

    Private Sub frmChangeCoordinate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If

    End Sub

    Private Sub frmChangeCoordinate_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Me.DialogResult = DialogAns
    End Sub


    Private Sub cmbCrdSys_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbCrdSys.SelectedIndexChanged
        Dim ItemData As Integer

        ' The system id is the menu item's Description read with Val, so a non-numeric description
        ' gives 0.
        ItemData = Val(DirectCast(cmbCrdSys.SelectedItem, cListItem).ItemData)

        Dim crdname, crdelement As String
        crdname = ""
        crdelement = ""
        Call goPublic.GetCoordSysName(goPublic.CoordSysNameKey(ItemData), crdname, crdelement)
        lbX.Text = crdname
        lbY.Text = crdelement

        ' An empty name from GetCoordSysName disables the matching text box.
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

        Dim exampleX, exampleY, exampleX2, exampleY2 As String
        exampleX = ""
        exampleY = ""
        exampleX2 = ""
        exampleY2 = ""
        Call goPublic.GetCoordSysExample(ItemData, exampleX, exampleY, exampleX2, exampleY2)
        lbFormatX.Text = exampleX
        lbFormatY.Text = exampleY

        ' txtX.Text and txtY.Text are passed as the targets for the stored point, converted from
        ' id 100 into the selected system.
        goPublic.WorldConverter.DisplayConvert(100, ItemData, Longitude, Latitude, txtX.Text, txtY.Text)

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Cursor = Cursors.WaitCursor
        Dim ItemData As Integer
        ItemData = Val(DirectCast(cmbCrdSys.SelectedItem, cListItem).ItemData)

        Dim x, y As String
        x = Trim(txtX.Text)
        y = Trim(txtY.Text)

        Dim returnValue As String = ""
        ' On failure, returnValue holds the warning text. The dialog stays open and Longitude and
        ' Latitude are unchanged.
        If goPublic.ValidateCoordinates(ItemData, x, y, lbX.Text, lbY.Text, returnValue) Then
            ' Converts only after validation passes, from the selected system back to id 100.
            goPublic.WorldConverter.MathConvert(ItemData, 100, x, y, Longitude, Latitude)
            DialogAns = Windows.Forms.DialogResult.OK
            Me.Cursor = Cursors.Default
            Me.Close()
        Else
            MessageBox.Show(returnValue, goPublic.Script.Title + goPublic.GetLanguageValue(1090, Me.Text), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
        ' Restores the cursor on the failure path. The success path already reset it before Close.
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        DialogAns = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub


    ''' <summary>The use of a coordinate system that the list above asks for (GetCoordSysUse's element name).</summary>
    Private NotInheritable Class clsUnits
        Public NotInheritable Class MeasurementSystem
            Public Const METRIC As String = "metric"
        End Class
    End Class
End Class
