' Lets the user pick a GPS device type and serial port and choose which of waypoints, routes and
' tracks to transfer, then turns that choice into an argument string in GpsBabelCode for the
' caller. On Load it sets translated captions, fills the device list filtered by read or write
' capability according to IEType, fills the port list, and restores the last choices from an XML
' file in the application data folder. Changing the device enables or disables the port combo and
' the three check boxes, and any check box change enables Finish only while some enabled box is
' checked. Finish builds the string and sets Result to OK, and every close saves the settings and
' copies Result into DialogResult.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms

Public Class frmGpsImportExport
    ' export import settings
    Public TempGpxFile As String
    ''' <summary>
    ''' Compared in every Select Case on IEType: one branch uses the devices' read flags (RteR,
    ''' TrkR, WptR) and the other their write flags. Load reads it, so it must be set before the
    ''' form is shown.
    ''' </summary>
    Public IEType As String = goPublic.GetLanguageValue(-1)
    ''' <summary>
    ''' Output for the caller: emptied on Load and on Cancel, and filled only by btnFinish_Click.
    ''' </summary>
    Public GpsBabelCode As String = ""
    ''' <summary>
    ''' Copied into DialogResult when the form closes. Only Finish sets OK, so closing from the
    ''' title bar leaves Cancel.
    ''' </summary>
    Dim Result As DialogResult = DialogResult.Cancel
#Region "Public GpsSettings structure"
    <System.Serializable()> _
    Public Structure sGpsSettings
        Dim DeviceName As String
        ''' <summary>
        ''' Holds the bare port number with the language prefix removed. It is -1 when defaults are
        ''' applied.
        ''' </summary>
        Dim ComPort As Int16
        Dim Waypoints As Boolean
        Dim Routes As Boolean
        Dim Tracks As Boolean
    End Structure
    Public GS As sGpsSettings
#End Region
#Region "Language translation"
    ''' <summary>
    ''' Both Select Case branches compare against the same language value, so only the first match
    ''' sets the caption.
    ''' </summary>
    Private Sub LoadLanguage()
        ' texts      
        Select Case IEType
            Case goPublic.GetLanguageValue(-1)
                Me.Text = goPublic.GetLanguageValue(573, "", "", "", "", "", "", "")
            Case goPublic.GetLanguageValue(-1)
                Me.Text = goPublic.GetLanguageValue(574, "", "", "", "", "", "", "")
        End Select
        btnFinish.Text = goPublic.GetLanguageValue(400, "", "", "", "", "", "", "")
        btnCancel.Text = goPublic.GetLanguageValue(374, "", "", "", "", "", "", "")
        lbGpsDeviceCap.Text = goPublic.GetLanguageValue(575, "", "", "", "", "", "", "")
        lbPortCap.Text = goPublic.GetLanguageValue(576, "", "", "", "", "", "", "")
        chkWpts.Text = goPublic.GetLanguageValue(577, "", "", "", "", "", "", "")
        chkRoutes.Text = goPublic.GetLanguageValue(578, "", "", "", "", "", "", "")
        chkTracks.Text = goPublic.GetLanguageValue(579, "", "", "", "", "", "", "")
    End Sub
#End Region
#Region "Start-up load methods"
    ''' <summary>
    ''' Adds a device only if it can read (in the import branch) or write (in the export branch) at
    ''' least one of routes, tracks or waypoints.
    ''' </summary>
    Private Sub FillGpsDeviceList()
        Dim GpsDevice As cPublic.sImportExport
        GpsDevice = Nothing
        ' fill the gps device types
        cmbGpsDevice.Items.Clear()
        For Idx As Integer = 0 To goPublic.GpsDeviceTypes.Count - 1
            GpsDevice = CType(goPublic.GpsDeviceTypes(Idx), cPublic.sImportExport)
            Select Case IEType
                Case goPublic.GetLanguageValue(-1)
                    ' import only
                    If GpsDevice.RteR Or GpsDevice.TrkR Or GpsDevice.WptR Then
                        cmbGpsDevice.Items.Add(GpsDevice.Name)
                    End If
                Case goPublic.GetLanguageValue(-1)
                    ' export only
                    If GpsDevice.RteW Or GpsDevice.TrkW Or GpsDevice.WptW Then
                        cmbGpsDevice.Items.Add(GpsDevice.Name)
                    End If
            End Select
        Next
        ' Setting SelectedIndex to 0 raises cmbGpsDevice_SelectedIndexChanged, which applies the
        ' port and check box enabling. An empty list leaves Finish disabled instead.
        If cmbGpsDevice.Items.Count > 0 Then
            cmbGpsDevice.SelectedIndex = 0
        Else
            btnFinish.Enabled = False
        End If
    End Sub
    Private Sub fillGpsDevicePorts()
        ' Each entry is the text of language value 464 followed by the port number. That prefix is
        ' stripped again with Replace when the number is read back in LoadSettings, SaveSettings
        ' and btnFinish_Click.
        Dim Ports As Byte() = SerialNET.Port.List
        cmbPort.Items.Clear()
        For idx As Integer = 0 To Ports.Length - 1
            cmbPort.Items.Add(goPublic.GetLanguageValue(464) & Ports(idx).ToString)
        Next
        If cmbPort.Items.Count > 0 Then
            cmbPort.SelectedIndex = 0
        End If
    End Sub
    ''' <summary>
    ''' Must run after both combos are filled, because it selects the saved device and port by
    ''' searching their items. When nothing matches, the first items chosen by the fill methods stay
    ''' selected.
    ''' </summary>
    Private Sub LoadSettings()
        Dim Path As String = goPublic.ApplicationDataFolder & "\gpsdata.dat"
        If IO.File.Exists(Path) Then
            Dim fs As IO.FileStream = Nothing
            ' create file stream and set file path
            Try
                ' create file stream for opening xml from path
                fs = New IO.FileStream(Path, IO.FileMode.Open, IO.FileAccess.Read)
                ' create new xml deserializer and set object type
                Dim xmlDS As New Xml.Serialization.XmlSerializer(GetType(sGpsSettings))
                ' open xml file using deserializer and find the object through casting
                GS = CType(xmlDS.Deserialize(fs), sGpsSettings)
            Catch ex As Exception
                goPublic.LogError(goPublic.Script.CodeSource, goPublic.Script.Method, goPublic.GetLanguageValue(576), goPublic.GetLanguageValue(72), goPublic.GetLanguageValue(-1), ex.Message, "", False)
                If fs IsNot Nothing Then fs.Dispose()
                ' A failed read jumps to the same defaults used when the file is missing, so a
                ' partly deserialized GS is overwritten.
                GoTo SetDefaults
            End Try
            ' Close and Dispose errors are swallowed here so a stream problem cannot stop the form
            ' from loading.
            Try
                fs.Close()
                fs.Dispose()
            Catch ex As Exception
            End Try
        Else
' An empty name and port -1 are the defaults used here; the searches below then keep the first
' list items unless an item happens to match them.
SetDefaults:
            GS.DeviceName = ""
            GS.ComPort = -1
            GS.Waypoints = True
            GS.Routes = True
            GS.Tracks = True
        End If
        ' find the last used device and port
        ' gps device
        For Idx As Integer = 0 To cmbGpsDevice.Items.Count - 1
            ' With Option Strict Off this compares the Object item to the string by late binding.
            If cmbGpsDevice.Items(Idx) = GS.DeviceName Then
                cmbGpsDevice.SelectedIndex = Idx
                Exit For
            End If
        Next
        ' com port
        For Idx As Integer = 0 To cmbPort.Items.Count - 1
            ' Val reads the leading number after the prefix is removed. For example, an item made
            ' from port 3 becomes "3", which gives 3 and is compared with GS.ComPort.
            If Val(cmbPort.Items(Idx).ToString.Replace(goPublic.GetLanguageValue(464), "").Trim) = GS.ComPort Then
                cmbPort.SelectedIndex = Idx
                Exit For
            End If
        Next
        ' waypont|route|track filter
        chkWpts.Checked = GS.Waypoints
        chkRoutes.Checked = GS.Routes
        chkTracks.Checked = GS.Tracks
        '
    End Sub
    ''' <summary>
    ''' Runs on every close, including Cancel, so the current selections are always kept. The old
    ''' file is deleted first and then written fresh.
    ''' </summary>
    Private Sub SaveSettings()
        GS.DeviceName = cmbGpsDevice.Text
        ' With no ports, cmbPort.Text is empty and Val returns 0. Option Strict Off lets the
        ' Double narrow into Int16.
        GS.ComPort = Val(cmbPort.Text.Replace(goPublic.GetLanguageValue(464), "").Trim)
        GS.Waypoints = chkWpts.Checked
        GS.Routes = chkRoutes.Checked
        GS.Tracks = chkTracks.Checked
        Dim Path As String = goPublic.ApplicationDataFolder & "\gpsdata.dat"
        Try
            If IO.File.Exists(Path) Then
                IO.File.Delete(Path)
            End If
        Catch ex As Exception
        End Try
        Dim fs As IO.FileStream = Nothing
        ' create file stream and set file path
        Try
            ' create file stream for writing xml to path
            fs = New IO.FileStream(Path, IO.FileMode.Create, IO.FileAccess.Write)
            ' create new xml serializer and set object type
            Dim xmlSR As New Xml.Serialization.XmlSerializer(GetType(sGpsSettings))
            ' write xml file using serializer
            xmlSR.Serialize(fs, GS)
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.CodeSource, goPublic.Script.Method, goPublic.GetLanguageValue(576), goPublic.GetLanguageValue(73), goPublic.GetLanguageValue(-1), ex.Message, "", False)
        End Try
        ' If the FileStream constructor failed, fs is Nothing, and the NullReferenceException from
        ' Close is absorbed by this empty Catch.
        Try
            fs.Close()
            fs.Dispose()
        Catch ex As Exception
        End Try
    End Sub
#End Region
#Region "General"
    ''' <summary>
    ''' The order matters: captions first, then both lists, then LoadSettings, which needs the
    ''' filled lists to find the saved device and port.
    ''' </summary>
    Private Sub frmGpsImportExport_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        '
        LoadLanguage()
        '
        FillGpsDeviceList()
        fillGpsDevicePorts()
        '
        LoadSettings()
        '
        Result = DialogResult.Cancel
        GpsBabelCode = ""
        '
        goPublic.PrepareFixedSizeFormAutoScroll(Me)
    End Sub
    ''' <summary>
    ''' Sets DialogResult from Result, so the caller sees OK only after btnFinish_Click.
    ''' </summary>
    Private Sub frmGpsImportExport_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        '
        SaveSettings()
        '
        Me.DialogResult = Result
    End Sub
#End Region
#Region "Change gps type selection"
    ''' <summary>
    ''' Looks up the device in GpsDeviceTypes by the combo's SelectedIndex.
    ''' </summary>
    Private Sub cmbGpsDevice_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbGpsDevice.SelectedIndexChanged
        Dim GpsDevice As cPublic.sImportExport
        GpsDevice = CType(goPublic.GpsDeviceTypes(cmbGpsDevice.SelectedIndex), cPublic.sImportExport)

        ' display/hide serial port selection
        Select Case GpsDevice.FileType
            ' A device whose FileType matches this value gets no serial port. btnFinish_Click then
            ' uses the lowercased FileType in place of a port number.
            Case goPublic.GetLanguageValue(-1)
                Me.cmbPort.Enabled = False
            Case Else
                Me.cmbPort.Enabled = True
        End Select
        ' invoke chkbox to enable correct routes|tracks|waypoints options
        Select Case IEType
            Case goPublic.GetLanguageValue(-1)
                chkRoutes.Enabled = GpsDevice.RteR
                chkTracks.Enabled = GpsDevice.TrkR
                chkWpts.Enabled = GpsDevice.WptR
                ' button text preference
                If GpsDevice.Code = goPublic.GetLanguageValue(-1) Then
                    btnFinish.Text = goPublic.GetLanguageValue(373, "", "", "", "", "", "", "")
                Else
                    btnFinish.Text = goPublic.GetLanguageValue(400, "", "", "", "", "", "", "")
                End If
            Case goPublic.GetLanguageValue(-1)
                chkRoutes.Enabled = GpsDevice.RteW
                chkTracks.Enabled = GpsDevice.TrkW
                chkWpts.Enabled = GpsDevice.WptW
        End Select
        '
        Select Case GpsDevice.Flags
            ' For matching Flags, all three kinds are forced on and locked. Changing Enabled does
            ' not raise CheckedChanged, so Finish keeps the state computed while the boxes were
            ' still enabled.
            Case goPublic.GetLanguageValue(-1)
                chkRoutes.Checked = True
                chkTracks.Checked = True
                chkWpts.Checked = True
                chkRoutes.Enabled = False
                chkTracks.Enabled = False
                chkWpts.Enabled = False
        End Select
    End Sub
    ''' <summary>
    ''' Shared by all three boxes. A kind counts only if its box is both enabled and checked. For
    ''' example, if waypoints is checked but disabled and routes and tracks are unchecked, Finish is
    ''' disabled.
    ''' </summary>
    Private Sub chkWpts_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkWpts.CheckedChanged, chkRoutes.CheckedChanged, chkTracks.CheckedChanged
        Dim WptR As Boolean = True
        Dim RteR As Boolean = True
        Dim TrkR As Boolean = True
        If Not chkWpts.Enabled Or Not chkWpts.Checked Then WptR = False
        If Not chkRoutes.Enabled Or Not chkRoutes.Checked Then RteR = False
        If Not chkTracks.Enabled Or Not chkTracks.Checked Then TrkR = False
        If Not WptR And Not RteR And Not TrkR Then
            btnFinish.Enabled = False
        Else
            btnFinish.Enabled = True
        End If
    End Sub
#End Region
#Region "Win buttons"
    Private Sub btnFinish_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFinish.Click
        Dim GpsDevice As cPublic.sImportExport
        ' The device is looked up by the same SelectedIndex as in the selection handler.
        GpsDevice = CType(goPublic.GpsDeviceTypes(cmbGpsDevice.SelectedIndex), cPublic.sImportExport)
        ' convert current setting to gpsbabel settings
        Dim GpsDeviceCodeHub As String = GpsDevice.Code
        Dim GpsDevicePort As String = ""
        ' Uses the lowercased FileType when the port combo is disabled. Otherwise it uses the
        ' selected port item with its language prefix removed.
        If Me.cmbPort.Enabled = False Then
            GpsDevicePort = GpsDevice.FileType.ToLower
        Else
            GpsDevicePort = Replace(cmbPort.Items(cmbPort.SelectedIndex), goPublic.GetLanguageValue(464), "")
        End If
        '
        GpsBabelCode = ""
        ' Devices whose Code matches one of these three values get their Code returned as-is,
        ' without any option letters.
        Select Case GpsDevice.Code
            Case goPublic.GetLanguageValue(-1)
                ' create gpx file - loading tracks
                ' dont need to load gpx file - we already have it saved in quo convert it to gpx and import gps
                GpsBabelCode = GpsDevice.Code
            Case goPublic.GetLanguageValue(-1)
                ' generate geocaches
                ' export        
                GpsBabelCode = GpsDevice.Code
            Case goPublic.GetLanguageValue(-1)
                ' load progress bar to show map tiles loading
                GpsBabelCode = GpsDevice.Code
            Case Else
                Select Case IEType
                    Case goPublic.GetLanguageValue(-1)
                        'import
                        GpsBabelCode = "-w" ' waypoint verbose
                        If chkWpts.Enabled And chkWpts.Checked = True Then
                            GpsBabelCode = GpsBabelCode & "w" ' waypoints import
                        End If
                        If chkRoutes.Enabled And chkRoutes.Checked = True Then
                            GpsBabelCode = GpsBabelCode & "r" 'route import
                        End If
                        If chkTracks.Enabled And chkTracks.Checked = True Then
                            GpsBabelCode = GpsBabelCode & "t" 'track import
                        End If
                        ' The input part is " -i ", then the device Code and the port text, each
                        ' joined with the language separators.
                        GpsBabelCode = GpsBabelCode & " -i " 'label for input file type
                        GpsBabelCode = GpsBabelCode & GpsDevice.Code & goPublic.GetLanguageValue(-1)
                        GpsBabelCode = GpsBabelCode & goPublic.GetLanguageValue(-1)
                        GpsBabelCode = GpsBabelCode & GpsDevicePort.ToLower & goPublic.GetLanguageValue(-1)
                        GpsBabelCode = GpsBabelCode & goPublic.GetLanguageValue(-1)
                    Case goPublic.GetLanguageValue(-1)
                        'export
                        GpsBabelCode = "-w" ' waypoint verbose
                        If chkWpts.Enabled And chkWpts.Checked = True Then
                            GpsBabelCode = GpsBabelCode & "w" ' waypoints export
                        End If
                        If chkRoutes.Enabled And chkRoutes.Checked = True Then
                            GpsBabelCode = GpsBabelCode & "r" 'route export
                        End If
                        If chkTracks.Enabled And chkTracks.Checked = True Then
                            GpsBabelCode = GpsBabelCode & "t" 'track export
                        End If
                        '
                        GpsBabelCode = GpsBabelCode & goPublic.GetLanguageValue(-1)
                        ' The export part adds the separators, TempGpxFile, the device Code and
                        ' the port text in that order.
                        GpsBabelCode = GpsBabelCode & goPublic.GetLanguageValue(-1) & TempGpxFile & goPublic.GetLanguageValue(-1) 'file path in double quotes
                        GpsBabelCode = GpsBabelCode & goPublic.GetLanguageValue(-1) & GpsDevice.Code & goPublic.GetLanguageValue(-1)
                        GpsBabelCode = GpsBabelCode & goPublic.GetLanguageValue(-1) & GpsDevicePort.ToLower & goPublic.GetLanguageValue(-1) 'must be in double quotes
                End Select
        End Select
        '
        Result = DialogResult.OK
        Me.Close()
    End Sub
    ''' <summary>
    ''' Clears GpsBabelCode so the caller gets an empty string. The settings are still saved by
    ''' FormClosed.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        '
        Result = DialogResult.Cancel
        GpsBabelCode = ""
        '
        Me.Close()
    End Sub
#End Region
    '
End Class
