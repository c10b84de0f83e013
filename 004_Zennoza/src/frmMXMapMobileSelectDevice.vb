' Lets the user pick one of the devices registered to the script's account. On load, the form asks
' the exchange web service for the devices that match the stored email and password, and lists
' them by name. Choosing an item copies its id and name into the public selected_device fields and
' enables OK. The caller reads those fields after the dialog closes with DialogResult.OK. Any
' exception during loading closes the form.
Imports Zennoza.com.braririo.exchange
Imports VeldaRix
Public Class frmMXMapMobileSelectDevice

    ''' <summary>
    ''' ToString returns the device name, and that is the text the list box displays.
    ''' </summary>
    Private Class cDevice    ' device class do listu
        Public device_id As String
        Public device_name As String
        Public Sub New(ByVal a As VeldaRix.com.braririo.exchange.Activation)
            MyBase.New()
            Me.device_id = a.device_id
            Me.device_name = a.device_name
        End Sub
        Public Sub New(ByVal iID As String, ByVal iName As String)
            MyBase.New()
            Me.device_id = iID
            Me.device_name = iName
        End Sub
        Public Overrides Function ToString() As String
            Return Me.device_name
        End Function
    End Class

    ''' <summary>
    ''' Filled in parallel with the list box, but the selection is read from the selected item
    ''' itself, not from this list.
    ''' </summary>
    Private _deviceList As New List(Of cDevice)

    ''' <summary>
    ''' Both fields stay empty until an item is selected, so a caller should check DialogResult
    ''' before using them.
    ''' </summary>
    Public selected_device_id As String = ""
    Public selected_device_name As String = ""

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub lstBoxDevices_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBoxDevices.SelectedIndexChanged
        ' SelectedIndexChanged also fires when the selection is cleared, so OK is enabled only
        ' when a real item is selected.
        If Not lstBoxDevices.SelectedItem Is Nothing Then
            SyncDeviceList()
            Me.btnOK.Enabled = True
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub frmMXMapMobileSelectDevice_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim oQuo As New com.braririo.exchange.QuoExchangeService
            Dim deviceCount As Integer = 0
            Dim s As String = ""
            ' The account credentials come from the script settings. A failed call, or a Nothing
            ' array in the loop below, goes to the Catch.
            Dim deviceList As VeldaRix.com.braririo.exchange.Activation() = oQuo.GetDevicesForUser(CStr(goPublic.Script.Email), CStr(goPublic.Script.Password), deviceCount, s)
            For Each a As VeldaRix.com.braririo.exchange.Activation In deviceList
                Dim dev As New cDevice(a)
                _deviceList.Add(dev)    ' device list pro mapovani device id na device name
                lstBoxDevices.Items.Add(dev)
            Next
        Catch ex As Exception
            ' Closing inside Load leaves DialogResult at its default, so the caller does not see
            ' OK.
            Me.Close()
        End Try
    End Sub

    Private Sub SyncDeviceList()

        If Not lstBoxDevices.SelectedItem Is Nothing Then
            ' Every list item is a cDevice, so the cast holds.
            Dim selectedItem As cDevice = CType(lstBoxDevices.SelectedItem, cDevice)
            selected_device_id = selectedItem.device_id
            selected_device_name = selectedItem.device_name
        End If
    End Sub

End Class
