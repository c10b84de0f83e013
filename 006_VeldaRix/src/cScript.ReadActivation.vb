Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Xml.XPath
Imports System.Xml
Partial Public Class cScript
    ''' <summary>
    ''' CheckDiskID reaches the exchange service through this property.
    ''' </summary>
    Private ReadOnly Property QuoExchange As com.braririo.exchange.QuoExchangeService
        Get
            Return gh6BJOMrBl
        End Get
    End Property
    ''' <summary>
    ''' ReadActivation sets this to False at its start and leaves it True only when one of the
    ''' device checks passes.
    ''' </summary>
    Private ValidSession As Boolean

#Region "Activation"
    Private ActEmail As String
    Private ActPassword As String
    Private ActIsManual As Boolean
    Private ActXMLNav As XPathNavigator
    ''' <summary>
    ''' Starts False. The first ReadActivation that parses a license synchronises the disk IDs, sets
    ''' this flag and reads the license again, so that re-read happens once.
    ''' </summary>
    Private ActSynchronised As Boolean
    Private _actActivatedDevice As String
    Private ActTotalActivations As Integer
    Private _activatedDevices As List(Of ActivatedDevice)
    ''' <summary>
    ''' Reads the license file into DMA, decrypts it into License and parses it as XML. It then
    ''' collects the activated devices and decides ValidSession from the device ID checks. Each
    ''' failed step logs an entry and leaves ValidSession False.
    ''' </summary>
    Private Sub ReadActivation()
        ValidSession = False
        Dim licenseFilePath As String = QuoApplication.AppDataFolder + "\BRARIRIO\QuoExchange\" + CleanName() + ".dmax"
        ' When the file is missing, CheckQuo1xActivation must succeed; if it does, the same path
        ' is then read as usual.
        If Not File.Exists(licenseFilePath) Then
            If Not CheckQuo1xActivation() Then
                ValidSession = False
                Return
            End If
        End If
        Dim DMA As New MemoryStream
        If QuoApplication.Licensing.ReadLicenseFile(licenseFilePath, "<LICENSE_FILE_KEY>", DMA) = False Then
            Dim ActErrMessage As String = ""
            If QuoApplication.Licensing.LastActivation IsNot Nothing Then
                ActErrMessage = QuoApplication.Licensing.ActivationResult.ActivationErrMessage
            End If
            QuoApplication.LogAction(Name(), Build(), "Error", "ReadActivation", "1", "Demo Not Activated", ActErrMessage, False)
            ValidSession = False
            Return
        Else
            Dim License As New MemoryStream
            ' A decryption failure needs no Return, because everything after it lies in the Else
            ' branch.
            If QuoApplication.Security.DecryptLicense(DMA, "<LICENSE_DATA_KEY>", License) = False Then
                Dim LicErrMessage As String = ""
                If QuoApplication.Activation.ActivationResult IsNot Nothing Then
                    LicErrMessage = QuoApplication.Security.ActivationResult.ErrorMessage
                End If
                QuoApplication.LogAction(Name(), Build(), "Warning", "ReadActivation", "2", "License Not Activated", LicErrMessage, False)
                ValidSession = False
            Else
                Dim ActXMLDoc As XPathDocument
                Try
                    ' DTDs are prohibited here, so a license that contains one throws and ends in
                    ' the catch.
                    ActXMLDoc = New XPathDocument(XmlReader.Create(License, New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Prohibit, .XmlResolver = Nothing}))
                Catch ex As Exception
                    QuoApplication.LogAction(Name(), Build(), "Exception", "ReadActivation", "Could not load license data into XPathDocument - ", ex.Message, "", False)
                    ValidSession = False
                    Return
                End Try
                Try
                    ActXMLNav = ActXMLDoc.CreateNavigator
                Catch ex As Exception
                    QuoApplication.LogAction(Name(), Build(), "Error", "ReadActivation", "Could not create navigator for license - ", ex.Message, "", False)

                    ValidSession = False
                    Return
                End Try
                Dim CheckId_ActiveDevice As Boolean = False
                ActEmail = ReadActVal("Credentials/Username")
                ActPassword = ReadActVal("Credentials/Password")
                Dim DeviceId As String = GetComputerId()
                _activatedDevices = New List(Of ActivatedDevice)()
                ' A device lacking DeviceID, DeviceName or Type makes SelectSingleNode return
                ' Nothing and .Value throw. That device is logged and skipped, and the rest are
                ' still read. Timestamp is the time of reading, not a value taken from the XML.
                For Each dev As System.Xml.XPath.XPathNavigator In ActXMLNav.Select("ActivatedDevices/ActivatedDevice")
                    Try
                        Dim device As New ActivatedDevice
                        device.DeviceID = dev.SelectSingleNode("DeviceID").Value
                        device.DeviceName = dev.SelectSingleNode("DeviceName").Value
                        device.Type = dev.SelectSingleNode("Type").Value
                        device.Timestamp = Date.Now
                        _activatedDevices.Add(device)
                        'Get name of current device from xml data
                        If device.DeviceID = DeviceId Then
                            ' If several devices match, the last one's name is kept; if none
                            ' matches, the earlier value stays.
                            _actActivatedDevice = device.DeviceName
                        End If
                    Catch ex As Exception
                        QuoApplication.LogAction(Name(), Build(), "Warning", "ActivatedDevices", "3", "Error reading out activated device - ", ex.Message, False)
                    End Try
                Next
                ' On the first pass the recursive call re-reads and re-parses the file after
                ' synchronising. The Return stops this outer call, so only the inner call sets
                ' ValidSession.
                If ActSynchronised = False Then
                    SynchroniseDiskIDs()
                    ActSynchronised = True
                    ReadActivation()
                    Return
                Else
                    ' The device is accepted if any one of three checks passes: it is listed among
                    ' the activated devices, or it matches ComputerId2, or it matches ComputerId3.
                    If IsDeviceActivated(DeviceId) Then CheckId_ActiveDevice = True
                    Dim ComputerId2 As String = ReadActVal("ComputerDetails/ComputerId2")
                    Dim ComputerId3 As String = ReadActVal("ComputerDetails/ComputerId3")

                    If CheckComputerIds(DeviceId, ComputerId2) Then CheckId_ActiveDevice = True
                    If CheckComputerIds(DeviceId, ComputerId3) Then CheckId_ActiveDevice = True

                    ValidSession = CheckId_ActiveDevice
                    ActIsManual = (ReadActVal("ActivationDetails/ActivationType") = "Manual")
                    Try
                        ActTotalActivations = Convert.ToInt32(ReadActVal("LicenseDetails/TotalActivations"))
                    Catch ex As Exception
                        ' A missing or non-numeric total makes Convert.ToInt32 throw, and the
                        ' count falls back to 5.
                        ActTotalActivations = 5
                    End Try
                End If
            End If
        End If
    End Sub
    Public Function GetActEmail() As String
        Return ActEmail
    End Function
    Public Function GetActPassword() As String
        Return ActPassword
    End Function
    Public Function GetActIsManual() As Boolean
        Return ActIsManual
    End Function
    ''' <summary>
    ''' Posts a checkemailactive action with a two-second timeout. Only a reply that parses as false
    ''' gives False; being offline, any exception or an unparsable reply all give True.
    ''' </summary>
    Public Function CheckAccountActive(Email As String) As Boolean
        If (CheckForInternetConnection()) Then

            Try
                Dim httpWebRequestSh As HttpWebRequest = DirectCast(WebRequest.Create(My.MySettings.Default.QuoScript_AccountService), HttpWebRequest)
                httpWebRequestSh.Method = "POST"
                httpWebRequestSh.ContentType = "application/x-www-form-urlencoded"
                httpWebRequestSh.Accept = "application/json"
                httpWebRequestSh.Timeout = 2000
                ' convert the strings to be posted to byte type
                Dim data As String = String.Format("action=checkemailactive&licensename={0}", Email)
                Dim arr As Byte() = Encoding.ASCII.GetBytes(data)

                ' define the content length of the strings to be posted
                httpWebRequestSh.ContentLength = arr.Length
                ' Get the post stream
                Dim requestStream As Stream = httpWebRequestSh.GetRequestStream()
                ' write the prepared post byte data to the stream
                requestStream.Write(arr, 0, arr.Length)
                requestStream.Close()
                Dim webResponse As HttpWebResponse = DirectCast(httpWebRequestSh.GetResponse(), HttpWebResponse)
                ' read the web service 
                Using streamReader = New StreamReader(webResponse.GetResponseStream())
                    ' Convert.ToBoolean accepts "True" or "False" in any letter case. A reply such
                    ' as "0" throws, which is caught below and returns True.
                    Return Convert.ToBoolean(streamReader.ReadToEnd())
                End Using
            Catch generatedExceptionName As Exception
                Return True
            End Try
        End If
        Return True
    End Function
    ''' <summary>
    ''' Returns the list built by the last ReadActivation that reached the device list, or Nothing
    ''' if none has.
    ''' </summary>
    Public Function GetActDevices() As List(Of cScript.ActivatedDevice)
        Return _activatedDevices
    End Function
    Public Function GetActTotalActivations() As Integer
        Return ActTotalActivations
    End Function
    ''' <summary>
    ''' Asks the exchange service with the stored email and password, but returns True when offline
    ''' or when the call throws.
    ''' </summary>
    Private Function CheckDiskID(DiskID As String) As Boolean
        If CheckForInternetConnection() Then
            Try
                Return QuoExchange.CheckDiskID(ActEmail, ActPassword, DiskID)
            Catch ex As Exception
                Return True
            End Try
        End If
        Return True
    End Function
#End Region


End Class
