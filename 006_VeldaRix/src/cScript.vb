' Supplies the host with this script's identity, version numbers, branding, per-user defaults and
' feature switches, and resets its exchange state on start-up. Initialize stores the host object
' in Globals, releases any existing exchange and voucher service objects, and restores the
' exchange timeouts and login flag. It then runs InitializeETSESettings and, depending on the
' host's ReadNetworkActivation flag, reads either network activation or local activation plus
' subscription. Most other members return constants or choose a value by the host's scriptid.
' Distributor and DefaultMaps read a per-user .dstrb file, and DefaultCountryCode and
' DefaultLanguage read a current-user registry key built from CompanyName and CleanName.
Imports Microsoft.Win32

Partial Public Class cScript

    ''' <summary>
    ''' Wraps the backing field gh6BJOMrBl, which Initialize disposes and clears.
    ''' </summary>
    Private Property mExchangeKidWS As com.braririo.exchange.QuoExchangeService
        Get
            Return gh6BJOMrBl
        End Get
        Set(value As com.braririo.exchange.QuoExchangeService)
            gh6BJOMrBl = value
        End Set
    End Property
    ''' <summary>
    ''' Wraps the backing field jccByZ06Ct, which Initialize disposes and clears alongside the
    ''' exchange service.
    ''' </summary>
    Private Property mVoucherService As com.braririo.exchange.vaucher.Service
        Get
            Return jccByZ06Ct
        End Get
        Set(value As com.braririo.exchange.vaucher.Service)
            jccByZ06Ct = value
        End Set
    End Property

    ''' <summary>
    ''' Initialize restores these two values on every call, so changes made elsewhere do not survive
    ''' a re-initialization.
    ''' </summary>
    Private mExchangeTimeout As Integer = 5
    Private mExchangeWebServerTimeout As Integer = 30000

    ''' <summary>
    ''' Initialize clears this, so a re-initialized script always starts logged out of the exchange.
    ''' </summary>
    Private mIsExchangeLoggedIn As Boolean = False

    Public ActErrorDescription As String = ""

    Private IsFistTimeStartup As Boolean = False
    Private ActText As String = ""
    Private ActLicCode As String = ""
    Private IsAct As Boolean = False
    Private ActXpathNav As Xml.XPath.XPathNavigator = Nothing

    Private IsTrialActivation As Boolean = False
    Private cMachineID_Latest As String = ""

    Private ActType As Integer = 5
    Private ActivatedDevice_List As List(Of ActivatedDevice) = New List(Of ActivatedDevice)
    Private ActivatedDevice_List_Latest As List(Of ActivatedDevice) = New List(Of ActivatedDevice)

    Private IsSubscriptionFound As Boolean = False
    Private SubText As String = ""
    Private SubType As String = ""

    Private TDateLimit As Date = #1/1/2127#

    Private SubXpathNav As Xml.XPath.XPathNavigator = Nothing

    Dim ActivationThread As Threading.Thread = Nothing

    Dim threadcount As Integer = 0
    Dim threadcount60 As Integer = 0

    ''' <summary>
    ''' Wraps mfrmTileShopTileSelector; Initialize sets it to Nothing so no selector form carries
    ''' over between initializations.
    ''' </summary>
    Private Property ETSE_TileShopTileSelector As frmTileShopTileSelector
        Get
            Return mfrmTileShopTileSelector
        End Get
        Set(value As frmTileShopTileSelector)
            mfrmTileShopTileSelector = value
        End Set
    End Property

    ''' <summary>
    ''' Returns False after reporting through HandleError when InitializeETSESettings fails, and
    ''' True otherwise, even though the activation reads that follow report nothing back here.
    ''' </summary>
    Public Function Initialize(ByVal PublicClass As Object) As Boolean

        Globals.PublicClass = PublicClass

#Region " ExchangeKid SETTINGS "

        ' Each release sits in its own Try with an empty Catch, so an exception from one Dispose
        ' is swallowed and does not stop the remaining reset steps.
        Try
            If Not mExchangeKidWS Is Nothing Then mExchangeKidWS.Dispose()
            mExchangeKidWS = Nothing
        Catch ex As Exception
        End Try

        Try
            If Not mVoucherService Is Nothing Then mVoucherService.Dispose()
            mVoucherService = Nothing
        Catch ex As Exception
        End Try

        Try
            If Not mExchangeKidWS Is Nothing Then mExchangeKidWS.Dispose()
            mExchangeKidWS = Nothing
        Catch ex As Exception
        End Try

        mExchangeTimeout = 5
        mExchangeWebServerTimeout = 30000
        mIsExchangeLoggedIn = False

        ETSE_TileShopTileSelector = Nothing

#End Region

        Dim cMsg As String = ""

        ' On failure, HandleError reports whatever text cMsg holds after the call to
        ' InitializeETSESettings.
        If InitializeETSESettings(cMsg) = False Then

            PublicClass.HandleError(Name, Build, "", "", "ETSEInitialization", cMsg, "", True)

            Return False

        Else
            ' The network path replaces both local reads; ShowActivation and ShowEShop test the
            ' same flag to hide their features.
            If PublicClass.ReadNetworkActivation = True Then
                ReadNetworkActivation()
            Else
                ReadActivation()
                ReadSubscription()
            End If

            Return True

        End If

    End Function

    Public Function Name() As String
        Return "ETSE"
    End Function

    Public Function CleanName() As String
        Return "ETSE"
    End Function

    Public Function WorkingName() As String
        Return "ETSE"
    End Function

    Public Function QBrowserName() As String
        Return "Shopping"
    End Function

    Public Function Build() As String
        Return "2.6.8"
    End Function

    Public Function BuildInt() As Integer
        ' Strips the dots and parses what remains with Val: "2.6.8" becomes "268" and then 268.
        Return Val(Build.Replace(".", ""))
    End Function

    Public Function ProjectBuild() As String
        Return "268.71824"
    End Function

    Public Function ProjectBuildInt() As Integer
        ' "268.71824" becomes "26871824", which parses to 26871824 and still fits in an Integer.
        Return Val(ProjectBuild.Replace(".", ""))
    End Function

    Public Function CompanyName() As String
        Return "Dorrezo"
    End Function

    Public Function CompanyUrl() As String

        ' Only scriptid "4" yields a non-empty value; every other id, known or not, gets an empty
        ' string.
        Select Case PublicClass.LongProjectValue.scriptid

            Case "1"
                Return ""
            Case "2"
                Return ""
            Case "4"
                Return "www.region-three.example"

            Case Else
                Return ""

        End Select

    End Function

    ''' <summary>
    ''' Reads only the first line of &lt;UserAppPath&gt;\ETSE.dstrb, trimmed. It returns an empty
    ''' string if the file is missing, the line is blank, or reading fails; a failure is reported
    ''' along with the file path.
    ''' </summary>
    Public Function Distributor() As String

        Dim DistributorFile As String = ""

        Try

            DistributorFile = PublicClass.UserAppPath & "\" & CleanName() & ".dstrb"

            If IO.File.Exists(DistributorFile) Then

                Dim DistributorTextStream As New IO.StreamReader(DistributorFile)
                Dim tDistributor As String

                ' On an empty file ReadLine returns Nothing, so Trim throws and the Catch below
                ' reports the error.
                tDistributor = DistributorTextStream.ReadLine.Trim
                DistributorTextStream.Close()
                DistributorTextStream.Dispose()
                DistributorTextStream = Nothing

                If tDistributor <> "" Then
                    Return tDistributor
                End If

            End If

        Catch ex As Exception
            PublicClass.HandleError(Name, Build, "", "ETSEGetDistributor", "ETSEInitialization", ex.Message, DistributorFile, False)
        End Try

        Return ""

    End Function

    Public Function UniqueKey() As String
        Return ""
    End Function

    Public Function CopyrightText() As String
        Return "Copyright © Example Software"
    End Function

    Public Function SupportEmail() As String

        Select Case PublicClass.LongProjectValue.scriptid

            Case "1"
                Return "support@mapsoftware.example"
            Case "2"
                Return "support@mapsoftware.example"
            Case "4"
                Return "support@mapsoftware.example"

            Case Else
                Return "support@mapsoftware.example"

        End Select

    End Function

    Public Function MainIcon() As Drawing.Icon

        Try
            Return New Drawing.Icon(Globals.GetResourceStream("QuoScript.QuoPlayer.ico"))
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    Public Function SplashImage() As Drawing.Bitmap

        Try
            Dim SplImg As New Drawing.Bitmap(Globals.GetResourceStream("QuoScript.QuoPlayer.png"))
            SplImg.MakeTransparent(Drawing.Color.FromArgb(255, 0, 255, 0))
            Return SplImg
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Takes the second line of the same .dstrb file that Distributor reads as a comma-separated
    ''' list, so "Spain,France" gives a two-item ArrayList. Items are not trimmed, so "Spain,
    ''' France" keeps a leading space on the second item.
    ''' </summary>
    Public Function DefaultMaps() As ArrayList

        Dim IniDefaultMapsFile As String = ""

        Try

            IniDefaultMapsFile = PublicClass.UserAppPath & "\" & CleanName() & ".dstrb"

            If IO.File.Exists(IniDefaultMapsFile) Then

                Dim IniTextStream As New IO.StreamReader(IniDefaultMapsFile)
                Dim tMapsLine As String

                ' The first read skips the distributor line; the second is the map list.
                tMapsLine = IniTextStream.ReadLine().Trim
                tMapsLine = IniTextStream.ReadLine().Trim
                IniTextStream.Close()
                IniTextStream.Dispose()
                IniTextStream = Nothing

                If tMapsLine <> "" Then

                    Dim tMaps() As String = Split(tMapsLine, ",")

                    If tMaps IsNot Nothing Then Return (New ArrayList(tMaps))

                End If

            End If

        Catch ex As Exception
            PublicClass.HandleError(Name, Build, "", "ReadDefaultMaps", "ETSEInitialization", ex.Message, IniDefaultMapsFile, False)
        End Try

        ' Fallback when the file is absent, its second line is blank, or reading failed; an
        ' unrecognised scriptid gives an empty list.
        Dim tMapedStarting As New ArrayList

        Select Case PublicClass.LongProjectValue.scriptid

            Case "1"
                tMapedStarting.Add("Portugal")
                tMapedStarting.Add("Spain")
            Case "2"

                tMapedStarting.Add("UnitedKingdom")
                tMapedStarting.Add("Ireland")

            Case "4"
                tMapedStarting.Add("Greece")

        End Select

        Return tMapedStarting

    End Function

    ''' <summary>
    ''' Opens HKCU\Software\&lt;CompanyName&gt;\&lt;CleanName&gt; read-only and accepts only "1",
    ''' "2" or "4" from its scriptid value. A missing key, any other value, or a read error falls
    ''' through to GetCountryCodeFromOS.
    ''' </summary>
    Public Function DefaultCountryCode() As String

        Try

            Dim RegKey As RegistryKey = Nothing

            RegKey = Registry.CurrentUser.OpenSubKey("Software\" & CompanyName() & "\" & CleanName(), False)

            If RegKey IsNot Nothing Then

                Dim RegCountryCode As String = CStr(RegKey.GetValue("scriptid"))

                Select Case RegCountryCode

                    Case "1", "2", "4"
                        Return RegCountryCode

                End Select

            End If

        Catch ex As Exception

            PublicClass.HandleError(Name, Build, "", "ETSEGetCountryCodeFromRegistry", "ETSEInitialization", ex.Message, "", False)

        End Try

        Return GetCountryCodeFromOS()


    End Function

    ''' <summary>
    ''' Reads the Language value from the same registry key as DefaultCountryCode; only "en" or "2"
    ''' are passed through, and everything else, including errors, yields "en".
    ''' </summary>
    Public Function DefaultLanguage() As String

        Try

            Dim RegKey As RegistryKey = Nothing

            RegKey = Registry.CurrentUser.OpenSubKey("Software\" & CompanyName() & "\" & CleanName(), False)

            If RegKey IsNot Nothing Then

                Dim RegLanguageCode As String = CStr(RegKey.GetValue("Language"))

                Select Case RegLanguageCode

                    Case "en", "2"
                        Return RegLanguageCode

                End Select

            End If

        Catch ex As Exception

            PublicClass.HandleError(Name, Build, "", "ETSEGetLanguageCodeFromRegistry", "ETSEInitialization", ex.Message, "", False)

        End Try

        Return "en"


    End Function

    ''' <summary>
    ''' Always the inverse of the host's ReadNetworkActivation flag.
    ''' </summary>
    Public Function ShowActivation() As Boolean

        If PublicClass.ReadNetworkActivation = True Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Declared without a return type, so this and the next two functions return Object holding a
    ''' Boolean.
    ''' </summary>
    Public Function ShowESearch()

        Return False

    End Function

    Public Function ShowQBrowser()

        Return True

    End Function

    Public Function ShowGoogleEarth()

        Return True

    End Function

    Public Function ShowEShop() As Boolean

        If PublicClass.ReadNetworkActivation = True Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Always False, whatever the activation mode, unlike ShowEShop.
    ''' </summary>
    Public Function ShowTileShop() As Boolean

        Return False

    End Function

End Class
