''' <summary>
''' A dialog that edits the live GPS settings held in the public LGS field, which the caller must
''' set before showing the form. LoadForm fills each control from LGS while frmloading is set, so
''' the change handlers skip writing back. After loading, every change handler copies its control's
''' value straight into LGS. OK and Cancel only choose the DialogResult reported on close, so LGS
''' already holds the user's edits either way.
''' </summary>
Public Class frmLiveGpsSettings
    Public LGS As frmLiveGps.sLiveGpsSettings = Nothing

    ''' <summary>
    ''' Starts as Cancel, so closing the form any way other than the OK button reports Cancel.
    ''' </summary>
    Dim wasOK As DialogResult = Windows.Forms.DialogResult.Cancel
    ''' <summary>
    ''' True only inside LoadForm, so the CheckedChanged, ValueChanged and SelectedIndexChanged
    ''' events raised by filling the controls do not write back into LGS.
    ''' </summary>
    Dim frmloading As Boolean = False

    Private Sub LoadLanguage()
        Me.Text = goPublic.GetLanguageValue(617)
        btnOK.Text = goPublic.GetLanguageValue(384)
        btnCancel.Text = goPublic.GetLanguageValue(374)
        lbPortCap.Text = goPublic.GetLanguageValue(576)
        lbBaudRateCap.Text = goPublic.GetLanguageValue(619)
        chkGarminUsb.Text = goPublic.GetLanguageValue(630)
        rbTimeInterval.Text = goPublic.GetLanguageValue(620)
        rbDistanceInterval.Text = goPublic.GetLanguageValue(621)
        chkLocalDate.Text = goPublic.GetLanguageValue(622)
        rbCenterMap1.Text = goPublic.GetLanguageValue(623)
        rbCenterMap2.Text = goPublic.GetLanguageValue(624)
        rbCenterMap3.Text = goPublic.GetLanguageValue(625)
        gbComm.Text = goPublic.GetLanguageValue(626)
        gbData.Text = goPublic.GetLanguageValue(627)
        gbMap.Text = goPublic.GetLanguageValue(628)
    End Sub

    Private Sub LoadPorts()
        ' Each byte is a port number, e.g. 3 is listed as "COM3" with ItemData 3.
        Dim resp() As Byte = SerialNET.Port.List
        Dim i As Integer
        cmbPort.Items.Clear()

        ' Index 0 is a language-text entry with ItemData 0. It is selected when the saved port is
        ' not among the listed ones.
        cmbPort.Items.Add(New cListItem(goPublic.GetLanguageValue(618), 0))
        i = 0

        For k As Integer = 0 To resp.Length - 1
            ' Add returns the new item's index, which is used to select the entry matching the
            ' saved port.
            i = cmbPort.Items.Add(New cListItem("COM" & resp(k).ToString, resp(k)))
            If resp(k) = LGS.SerialPort Then cmbPort.SelectedIndex = i
        Next

        If cmbPort.SelectedIndex < 0 Then cmbPort.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Store the selected Serial port.
    ''' </summary>
    Private Sub SerialPortChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbPort.SelectedIndexChanged
        If frmloading Then Return
        If cmbPort.SelectedIndex < 0 Then Return
        ' Val then CShort turns ItemData back into the port number. The first entry stores 0.
        LGS.SerialPort = CShort(Val(CType(cmbPort.Items(cmbPort.SelectedIndex), cListItem).ItemData))
    End Sub

    Private Sub chkGarminUsb_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGarminUsb.CheckedChanged
        LGS.GarminUsb = chkGarminUsb.Checked
        ' This handler has no frmloading guard, so the assignment in LoadForm also disables the
        ' port and baud lists when Garmin USB is saved as on.
        cmbPort.Enabled = Not chkGarminUsb.Checked
        cmbBaudRate.Enabled = Not chkGarminUsb.Checked
    End Sub

    Private Sub LoadBaudRates()
        cmbBaudRate.Items.Clear()
        cmbBaudRate.Items.Add(New cListItem(goPublic.GetLanguageValue(618), 0))
        cmbBaudRate.Items.Add(New cListItem("1200", 1200))
        cmbBaudRate.Items.Add(New cListItem("2400", 2400))
        cmbBaudRate.Items.Add(New cListItem("4800", 4800))
        cmbBaudRate.Items.Add(New cListItem("9600", 9600))
        cmbBaudRate.Items.Add(New cListItem("19200", 19200))
        cmbBaudRate.Items.Add(New cListItem("38400", 38400))
        cmbBaudRate.Items.Add(New cListItem("57600", 57600))
        cmbBaudRate.Items.Add(New cListItem("115200", 115200))

        ' Selects the entry whose ItemData equals the saved rate, e.g. 4800 gives index 3. An
        ' unlisted rate leaves nothing selected until the fallback below.
        For i As Integer = 0 To cmbBaudRate.Items.Count - 1
            If Val(CType(cmbBaudRate.Items(i), cListItem).ItemData) = LGS.PortBaudRate Then
                cmbBaudRate.SelectedIndex = i : Exit For
            End If
        Next
        If cmbBaudRate.SelectedIndex < 0 Then cmbBaudRate.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Store the selected baud rate.
    ''' </summary>
    Private Sub SerialBaudChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbBaudRate.SelectedIndexChanged
        If frmloading Then Return
        If cmbBaudRate.SelectedIndex < 0 Then Return
        LGS.PortBaudRate = CInt(Val(CType(cmbBaudRate.Items(cmbBaudRate.SelectedIndex), cListItem).ItemData))
    End Sub

    Private Sub LoadForm(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The lists are filled before any selection or flag is set, and all of it happens while
        ' write-back is suppressed.
        frmloading = True

        LoadLanguage()

        LoadPorts()
        LoadBaudRates()

        chkGarminUsb.Checked = LGS.GarminUsb

        rbTimeInterval.Checked = LGS.TimeInterval
        rbDistanceInterval.Checked = LGS.DistanceInterval

        ' NumericUpDown throws if the saved value lies outside the control's Minimum and Maximum.
        numTime.Value = LGS.IntervalSeconds
        numDistance.Value = LGS.IntervalMeters

        ' Enabled state is set here because TimeDateIntervalChanged returns early during loading.
        numTime.Enabled = rbTimeInterval.Checked
        numDistance.Enabled = rbDistanceInterval.Checked

        chkLocalDate.Checked = LGS.LocalDate

        ' Any value other than 1 to 3 shows option 1, but LGS keeps the value until the user picks
        ' another option.
        Select Case LGS.CenterMapType
            Case 1
                rbCenterMap1.Checked = True
            Case 2
                rbCenterMap2.Checked = True
            Case 3
                rbCenterMap3.Checked = True
            Case Else
                rbCenterMap1.Checked = True
        End Select

        ' Cleared before the layout call, so later control changes are stored.
        frmloading = False

        goPublic.PrepareFixedSizeFormAutoScroll(Me)
    End Sub

    Private Sub CloseForm(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Reports the button's choice as the form's result once the form has closed.
        Me.DialogResult = wasOK
    End Sub

    Private Sub TimeDateIntervalChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbTimeInterval.CheckedChanged, rbDistanceInterval.CheckedChanged
        If frmloading Then Return

        ' The event fires for both the button being cleared and the one being set. Reading both
        ' each time keeps LGS matching what is shown.
        LGS.TimeInterval = rbTimeInterval.Checked
        LGS.DistanceInterval = rbDistanceInterval.Checked

        numTime.Enabled = rbTimeInterval.Checked
        numDistance.Enabled = rbDistanceInterval.Checked
    End Sub

    Private Sub NumTimeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numTime.ValueChanged
        If frmloading Then Return
        ' CInt rounds the Decimal value to a whole number.
        LGS.IntervalSeconds = CInt(numTime.Value)
    End Sub

    Private Sub NumDistanceChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numDistance.ValueChanged
        If frmloading Then Return
        LGS.IntervalMeters = CInt(numDistance.Value)
    End Sub

    Private Sub chkUTC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLocalDate.CheckedChanged
        If frmloading Then Return
        LGS.LocalDate = chkLocalDate.Checked
    End Sub

    Private Sub CenterMapSettingChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbCenterMap1.CheckedChanged, rbCenterMap2.CheckedChanged, rbCenterMap3.CheckedChanged
        If frmloading Then Return
        ' Also fires for the button losing its check. Only the currently checked button decides
        ' the stored value.
        If rbCenterMap1.Checked Then LGS.CenterMapType = 1
        If rbCenterMap2.Checked Then LGS.CenterMapType = 2
        If rbCenterMap3.Checked Then LGS.CenterMapType = 3
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' LGS is already updated, so this only marks the result as OK.
        wasOK = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        wasOK = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
