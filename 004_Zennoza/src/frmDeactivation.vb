' Lists the devices activated under this license, shows how many license seats remain, and lets
' the user deactivate a selected device. On load, the form reads the disk ID and activated devices
' from script and wraps each device in a DeviceListItem. It marks the device matching this machine
' as current, and adds an inactive placeholder when this machine is not in the list. The
' deactivate button is enabled only for active entries. Deactivation asks for confirmation, calls
' script, and restarts the application when the removed device was this machine.
Imports VeldaRix

Public Class frmDeactivation

    ''' <summary>
    ''' Holds one device for the list box; ToString supplies the displayed text, adding status flags
    ''' as suffixes after the name.
    ''' </summary>
    Private Class DeviceListItem
        Public DeviceName As String
        Public DeviceID As String
        Public Timestamp As DateTime
        Public Active, Current As Boolean

        ''' <summary>
        ''' Devices taken from the activated list are always Active; Current is true when the device
        ''' ID equals this machine's disk ID.
        ''' </summary>
        Public Sub New(ByVal d As cScript.ActivatedDevice)
            DeviceName = d.DeviceName
            DeviceID = d.DeviceID
            Timestamp = d.Timestamp
            Active = True
            Current = (script.DiskID = DeviceID)
        End Sub

        Public Sub New(ByVal name As String, ID As String, stamp As DateTime, isActive As Boolean, isCurrent As Boolean)
            DeviceName = name
            DeviceID = ID
            Timestamp = stamp
            Me.Active = isActive
            Me.Current = isCurrent
        End Sub

        ''' <summary>
        ''' Example: a current, deactivated item named "PC" displays as "PC (current)
        ''' (deactivated)".
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim cString As String = ""
            If Current Then cString = cString & " (current)"
            If Not Active Then cString = cString & " (deactivated)"
            Return DeviceName & cString

        End Function
    End Class

    Private mThisDiskID As String

    Private Sub frmDeactivation_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try
            mThisDiskID = script.DiskID
            Dim devices As New List(Of DeviceListItem)
            ' Without a disk ID the form closes before any list is built.
            If mThisDiskID Is Nothing Or mThisDiskID = "" Then
                MessageBox.Show("No Disk ID. You cannot deactivate devices.")
                Me.Close()
            Else
                Dim totalLicenses As Integer = script.NumberLicensedUsers

                Dim itemList As List(Of cScript.ActivatedDevice) = script.ActivatedDevices
                ' Each activated device takes one seat: with 5 licenses and 3 devices the label
                ' reads "Remaining Licenses: 2 of 5".
                Dim nRemaining As Integer = totalLicenses

                If itemList IsNot Nothing Then
                    For Each i In itemList
                        devices.Add(New DeviceListItem(i))
                        nRemaining = nRemaining - 1
                    Next
                End If
                lblRemaining.Text = "Remaining Licenses: " & nRemaining.ToString & " of " & totalLicenses.ToString
                Dim thisID As String = script.DiskID
                Dim thisActivated = False
                ' thisActivated records whether this machine already holds a seat.
                For Each d In devices
                    If d.DeviceID = thisID Then
                        d.Current = True
                        thisActivated = True
                    End If
                Next
                If Not thisActivated Then
                    ' Add this device name....
                    Dim tmpDevice As New DeviceListItem("This Device", thisID, Date.Now, False, True)
                    devices.Add(tmpDevice)
                End If

                For Each d In devices
                    lstDiskIDs.Items.Add(d)
                Next
            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Sub btnDeactivate_Click(sender As Object, e As EventArgs) Handles btnDeactivate.Click

        ' The selection handler enables this button only while an active item is selected.
        Dim d As DeviceListItem = CType(lstDiskIDs.SelectedItem, DeviceListItem)
        Dim deviceName As String = d.DeviceName
        Dim result As Boolean = MessageBox.Show("Really deactivate " + deviceName, "Confirm", MessageBoxButtons.OKCancel) = Windows.Forms.DialogResult.OK

        If result Then
            Dim ok = script.DeactivateDevice(d.DeviceName, d.DeviceID)

            If ok = True Then
                MessageBox.Show(deviceName & " has been deactivated. If entitlement has expired, restart Quo.", "Deactivation", MessageBoxButtons.OK)
                Me.Close()
                ' A restart follows only when the removed device is this machine.
                If d.Current Then
                    MessageBox.Show("Quo will restart now.", "Deactivation", MessageBoxButtons.OK)
                    QuoControllers.Restart()
                End If
            Else
                ' On failure, the form stays open and script's last error is logged together with
                ' the device ID.
                QuoControllers.LogError(script.LastErrorProcedure, script.LastError, "", "", 10, "Could not deactivate device. " & d.DeviceID.ToString, "", False)
            End If
        End If
    End Sub

    Private Sub lstDiskIDs_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstDiskIDs.SelectedIndexChanged
        Dim x As DeviceListItem = CType(lstDiskIDs.SelectedItem, DeviceListItem)
        ' SelectedItem is Nothing when the selection is cleared.
        If x Is Nothing Then
            btnDeactivate.Enabled = False
        Else
            If x.Active Then
                btnDeactivate.Enabled = True
            Else
                btnDeactivate.Enabled = False
            End If

        End If
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
