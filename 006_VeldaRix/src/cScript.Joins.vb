Imports System.IO
Imports System.Xml.XPath

' Members of cScript that its own files and 004 call and that stood nowhere: the installer-script
' constants, the settings check, the subscription and network-activation helpers, and the names
' under which 004 reads the script (each hands on to the member that does the work).
Partial Public Class cScript

#Region " Installer script "

    ''' <summary>The version string an installer script file starts with (RunScriptFile).</summary>
    Public Const SCRIPT_REV_2_0 As String = "2.0"

    ''' <summary>//Script/Type: fetch every item, or copy components from this machine.</summary>
    Public Const TYPE_COPY_DOWNLOAD As String = "CopyDownload"
    Public Const TYPE_INSTALL_COMPONENTS As String = "InstallComponents"

    ''' <summary>//ItemN/Action.</summary>
    Public Const FILE_COPY As String = "Copy"
    Public Const FILE_DELETE As String = "Delete"
    Public Const FILE_NONE As String = "None"
    Public Const ACTION_RUN_FILE As String = "Run"

    ''' <summary>Destination placeholder of the mobile program's folder.</summary>
    Public Const INSTALLDIR_QUOMOBILEXT As String = "{quomobilext}"

    ''' <summary>Extension of the activation file (ReadActivation, ImportActFile).</summary>
    Private Const Extension As String = ".dmax"

    Private Function ParseSourceVariables(ByVal ScriptFile As String, ByVal Source As String) As String
        Return ExpandFolder(ExpandCurrentFolder(ScriptFile, Source))
    End Function

    Private Function ParseDestinationVariables(ByVal Destination As String) As String
        Return ExpandFolder(Destination.Replace(INSTALLDIR_QUOMOBILEXT, CStr(Host.GetQuoMobileXTPath())))
    End Function

    ''' <summary>
    ''' A mobile device on an ActiveSync (RAPI) connection: there is none to be had here.
    ''' </summary>
    Private Function RAPI_CheckForActiveConnection() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Opens an installer script file (004: Script.OpenFile).
    ''' </summary>
    Public Sub OpenFile(ByVal Path As String)
        RunScriptFile(Path)
    End Sub

#End Region

#Region " Settings "

    ''' <summary>
    ''' The exchange service's address is a setting (My.MySettings); without a usable one no
    ''' activation or subscription is read.
    ''' </summary>
    Private Function InitializeETSESettings(ByRef cMsg As String) As Boolean
        Dim uService As Uri = Nothing
        If Not Uri.TryCreate(My.MySettings.Default.QuoScript_com_braririo_exchange_QuoExchangeService, UriKind.Absolute, uService) Then
            cMsg = "Invalid exchange service address: " & My.MySettings.Default.QuoScript_com_braririo_exchange_QuoExchangeService
            Return False
        End If
        cMsg = ""
        Return True
    End Function

#End Region

#Region " Subscription "

    Private Function IsValidSubFile(ByVal Source As String) As Boolean
        If Not File.Exists(Source) Then Return False
        Return IsValidSubscription(File.ReadAllBytes(Source))
    End Function

    ''' <summary>
    ''' Subscription data is valid when it decodes as ReadSubscription decodes the saved file and
    ''' lists this computer among its SubscriptionInfo/Types/Type entries.
    ''' </summary>
    Private Function IsValidSubscription(ByVal Data As Byte()) As Boolean
        If Data Is Nothing OrElse Data.Length = 0 Then Return False
        Dim sTemp As String = IO.Path.GetTempFileName()
        Try
            File.WriteAllBytes(sTemp, Data)
            Dim ms As New MemoryStream
            If Globals.Host.Files.decomp(sTemp, "SUBFILE_KEY", ms) = False Then Return False
            Dim mso As New MemoryStream
            If Globals.Host.Compression.decompress(ms, "SUBDATA_KEY", mso) = False Then Return False
            Dim xNav As XPathNavigator = New XPathDocument(mso).CreateNavigator()
            Dim sComputerId As String = GetComputerId()
            For Each xType As XPathNavigator In xNav.Select("SubscriptionInfo/Types/Type")
                Dim xValue As XPathNavigator = xType.SelectSingleNode("./Value")
                If xValue IsNot Nothing AndAlso xValue.Value = sComputerId Then Return True
            Next
            Return False
        Catch ex As Exception
            Globals.Host.Log(Name, Build(), "cScript", "MSG_SUBSDATA", LogType.Warning, ex.Message, "", False)
            Return False
        Finally
            Try
                File.Delete(sTemp)
            Catch
            End Try
        End Try
    End Function

#End Region

#Region " Network activation "

    ''' <summary>
    ''' Hands a request file (CreateNetActReqFile) to the network activation server, which answers
    ''' beside it in a file of the same name ending .reply; "" while no answer has come.
    ''' </summary>
    Private Function SendMC(ByVal Request As String) As String
        If Request = "" Then Return ""
        Return FixServerResponse(GetServerScriptReply(IO.Path.ChangeExtension(Request.Replace("'", Chr(34)), ".reply")))
    End Function

    Private Function ReplaceReasonMessage(ByVal Reason As String) As String
        Select Case Reason
            Case "NoInternetConnection", ""
                Return "The network activation server could not be reached."
            Case Else
                Return Reason
        End Select
    End Function

    ''' <summary>004: Script.NetworkLogoff.</summary>
    Public Sub NetworkLogoff()
        CloseNetworkActivation()
    End Sub

#End Region

#Region " Licence checks "

    ''' <summary>
    ''' True only for a copy with a valid activation on this computer (or a network activation).
    ''' </summary>
    Public Function Admin() As Boolean
        Return mActivated
    End Function

    ''' <summary>
    ''' The activation date from the activation file must be a date that has come and lies before
    ''' the date limit, on an activated copy.
    ''' </summary>
    Public Function VerifyKeys(ByVal ActDate As String) As Boolean
        If Not mActivated OrElse Not IsDate(ActDate) Then Return False
        Dim dAct As Date = CDate(ActDate)
        Return dAct <= Date.Now AndAlso dAct < TDateLimit
    End Function

    ''' <summary>
    ''' True when the copy has no licence in force: not activated, or its subscription has run out.
    ''' </summary>
    Public Function LicenseCheckForRentalEnd() As Boolean
        If Not mActivated Then Return True
        Return m_bSubscribed AndAlso m_dtSubExpiration <= Date.Now
    End Function

    ''' <summary>Subscriptions are read per map, database and search (004: CheckSubscription).</summary>
    Public ReadOnly Property ParamsVersion As Integer
        Get
            Return 1
        End Get
    End Property

#End Region

#Region " Names 004 reads the script under "

    Public Function GetImage() As Drawing.Bitmap
        Return SplashImage()
    End Function

    Public Function ApplicationIcon() As Drawing.Icon
        Return MainIcon()
    End Function

    Public Function ApplicationTitle() As String
        Return Name()
    End Function

    Public Function GetBuildNr() As String
        Return Build()
    End Function

    Public Function GetName() As String
        Return Name()
    End Function

    Public Function DefaultLanguageCode() As String
        Return DefaultLanguage()
    End Function

    Public Sub ShowAbout()
        ShowAboutBox()
    End Sub

    Public Sub ShowHomeScreen()
        ShowWelcomeScreen()
    End Sub

    Public Sub ShowSpecialOffers()
        ShowSpecialOffersScreen()
    End Sub

    Public Sub ShowLicense()
        CheckForUpdates()
    End Sub

    Public Function License() As Boolean
        Return ShowCheckForUpdates()
    End Function

    Public Function CheckForUpdatesEnabled() As Boolean
        Return ShowCheckForUpdates()
    End Function

    Public Function CheckForUpdatesVisible() As Boolean
        Return ShowCheckForUpdates()
    End Function

    Public Function AllowControlPanel() As Boolean
        Return ShowOpenInstallerFile()
    End Function

    Public Function AssociationEnabled() As Boolean
        Return ShowOpenInstallerFile()
    End Function

    Public Function AssociationVisible() As Boolean
        Return ShowOpenInstallerFile()
    End Function

    Public Function eShopSupported() As Boolean
        Return ShowEShop()
    End Function

    Public Function EShopEnabled() As Boolean
        Return ShowEShop()
    End Function

    Public Function EShopVisible() As Boolean
        Return ShowEShop()
    End Function

    Public Function ActivationEnabled() As Boolean
        Return ShowActivation()
    End Function

    Public Function ActivationVisible() As Boolean
        Return ShowActivation()
    End Function

    Public Function GoogleEarthSupported() As Boolean
        Return ShowGoogleEarth()
    End Function

    Public Function GoogleEarthEnabled() As Boolean
        Return ShowGoogleEarth()
    End Function

    Public Function MyQuoOnlineSupported() As Boolean
        Return ShowMyBrasator()
    End Function

    Public Function MyQuoEnabled() As Boolean
        Return ShowMyBrasator()
    End Function

    Public Function EMail() As String
        Return GetActEmail()
    End Function

    Public Function Password() As String
        Return GetActPassword()
    End Function

    Public Function UserName() As String
        Return GetActEmail()
    End Function

    ' frmDeactivation
    Public Function DiskID() As String
        Return GetComputerId()
    End Function

    Public Function NumberLicensedUsers() As Integer
        Return GetActTotalActivations()
    End Function

    Public Function ActivatedDevices() As List(Of ActivatedDevice)
        Return GetActDevices()
    End Function

    Public Function DeactivateDevice(ByVal DeviceName As String, ByVal DeviceID As String) As Boolean
        Return Deactivate(DeviceName, DeviceID)
    End Function

    Public Function LastErrorProcedure() As String
        Return Name()
    End Function

    Public Function LastError() As String
        Return Build()
    End Function

    ''' <summary>004's map right-click menu asks for the script's own commands: this script brings none.</summary>
    Public Function IsThereAPopup() As Boolean
        Return False
    End Function

    Public Function GetPopups() As ArrayList
        Return Nothing
    End Function

#End Region

End Class

''' <summary>The kind of entry written to the host's log.</summary>
Friend NotInheritable Class LogType
    Public Const Warning As String = "Warning"
    Public Const APIerror As String = "APIerror"
    Public Const Exception As String = "Exception"
End Class

Friend NotInheritable Class Logs
    Friend NotInheritable Class LogStrings
        Public Const DeviceActivatedCallFailedText As String = "This device is not among the activated devices of the licence."
        Public Const IncompatibleFileText As String = "The file is not an activation file for this computer."
    End Class
End Class
