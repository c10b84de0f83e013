' Holds application-wide shared state as one object: helper service instances, mode flags,
' interface images, map and project lists, and folder redirection settings that other code reads
' and writes directly. The constructor fills in what must exist before use: the culture's decimal
' separator, button images, several empty lists, the tile buffers and a random generator.
' CheckNetworkMode reads an XML init file and expands placeholders in six configured folders. Only
' when all six pass IsNetworkLocal does it switch on network, administrator and redirect mode.
' CheckAdministratorMode takes the administrator data folder from the first line of a plain text
' file instead. Both methods first move an init file into the application folder when no copy
' exists there yet.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Math
Imports DravaRex
Imports QuoScript.QuoScript
Imports PixTwixLib

Partial Public Class cPublic
    Public Zip As New cZip
    Public Security As New cSecurity
    Public WorldConverter As New cWorldConversion

    Public Settings As New cSettings
    Public MapScreen As New cMapScreen
    Public Edit As New cEdit

    Public Quo1x As New cQuo1x

    Public QResources As QResources.cQResources = Nothing

    Public DebugMode As Boolean = False
    Public InstallMode As Boolean = False

    Public LoadingApplication As Boolean = False
    Public UnloadingApplication As Boolean = False
    Public RedrawingScreen As Boolean = False

    Public DragMapActive As Boolean = False

    Public CustomZoom As Boolean = False

    Public StartupArguments As ArrayList = Nothing

    Public FontRegular As Font = Nothing
    Public FontBold As Font = Nothing

    Public ActiveForm As Object = Nothing

    Public DrawingMap As Boolean = False
    Public DrawingActive As Boolean = False
    Public ActiveMapObject As cMapObject = Nothing

    Public MapPopupMenu As Crownwood.DotNetMagic.Menus.PopupMenu
    Public MapPopupMenuIsShown As Boolean = False

    Public MapObjectsOnMouse As ArrayList = Nothing

    Public MovingMapObjects As Boolean = False
    Public MoveActionMapObjects As ArrayList = Nothing

    Public DetectableMapObjects As ArrayList = Nothing

    Public SyncMouseToColorActive As Boolean = False
    Public PickColorFromMap As Boolean = False

    'Project
    Public ProjectSaved As Boolean = False
    Public ProjectDefault As Boolean = False
    Public ProjectFile As String = ""

    Public SelectionProject As ArrayList = Nothing
    Public SelectionPoints As ArrayList = Nothing

    Public DecimalSeparator As String = ""
    Public UniqueCounter As Integer = 0

    Public MenuProjectObjects As ArrayList = Nothing

    Public RecentFiles As ArrayList = Nothing
    Public RecentFilesMax As Integer = 10

    Public NoneValue As String = ""

    Public ImageOK As Image = Nothing
    Public ImageCancel As Image = Nothing
    Public ImageClose As Image = Nothing

    Public ImagePlay As Image = Nothing
    Public ImageStop As Image = Nothing

    Public DefaultEmptyValue As Integer = -9999
    Public ApplicatonLocked As Boolean = False

    Public PrintActive As Boolean = False
    Public AdvancedPrintActive As Boolean = False
    Public AdvancedPrintForm As frmAdvancedPrint = Nothing
    Public MobileActive As Boolean = False
    Public Progress As ProgressBar = Nothing

    Public XLangNav As System.Xml.XPath.XPathNavigator = Nothing

    Public CalibrationToolActive As Boolean = False
    Public CalibrationToolForm As frmCalibrationTool = Nothing

    Public MapObjectTools As cMapObjectTools = Nothing

    Public ImagePropertyTag As String = Nothing
    Public ImageBytes() As Byte = Nothing
    Public SuppressAfterCheckEvent As Boolean = False

    Public ContentBitmap As Bitmap = Nothing

    Public PTwix As PixTwix = Nothing

    Public ApplicationRestarting As Boolean = False
    Public MapObjectProperties As Byte() = Nothing

    Public ApplicationRestarted As Boolean = False
    Public SetSmoothPanEnabled As Boolean = False

    Public NetworkMode As Boolean = False
    Public AdministratorMode As Boolean = False
    Public AdministratorAppDataFolder As String = Nothing
    Public NetworkActivationMode As Boolean = False
    Public NetworkActivationFile As String = Nothing
    Public NetworkActivationStatus As String = Nothing
    Public RedirectEnabled As Boolean = False
    Public RedirectMapsFolder As String = Nothing
    Public RedirectDataFolder As String = Nothing
    Public RedirectPluginsFolder As String = Nothing
    Public RedirectTempDownloadFolder As String = Nothing
    Public RedirectAppDataFolder As String = Nothing
    Public RedirectTempFolder As String = Nothing

    Public CommonFunctionsEnabled As Boolean = False
    Public GlobalVariables As ArrayList = Nothing
    Public MapToolTipText As String = Nothing

    Public ProjectBackupFiles As ArrayList = Nothing

    Public GeoMag70 As geomag70dll.geomag70 = Nothing

    Public TileBufferQMS As ArrayList = Nothing
    Public TileBufferOSM As ArrayList = Nothing
    Public TileBufferOSAPI As ArrayList = Nothing
    Public TileBufferOSOS As ArrayList = Nothing
    Public GoogleMapsActive As Boolean = False

    Public AutomaticActivationActive As Boolean = False
    ''' <summary>
    ''' Private, and Nothing until the constructor creates it, so one generator serves the whole
    ''' instance.
    ''' </summary>
    Private mRandom As Random = Nothing
    Public Script As Object = Nothing

    Public ImportFilter As String = ""
    Public ExportFilter As String = ""

    Public ImportFileTypes As ArrayList = Nothing
    Public ExportFileTypes As ArrayList = Nothing
    Public GpsDeviceTypes As ArrayList = Nothing

    Public SuppressGoogleMapsSyncPosition As Boolean = False
    Public SuppressGoogleMapsSyncZoom As Boolean = False
    Public SuppressGoogleMapsDrawCross As Boolean = False

    Public MouseInfo As MouseInfo

    ' A repeat of sCoordSys and sMetricConversion in cPublic.MainPopupMenuAndStructures.vb, which every caller uses: left out of the build.
#If False Then
    Structure sCoordSys
        Dim X As DemLibrary.clsPrgStart.CoordinateSystem  'DemLib coordinate systems
        Dim Xwc As WorldConversion.eWCoordSys 'World conversion coordinate sytems
        Dim Y As eCoordSystem
    End Structure
#End If
    Public Coord As sCoordSys
#If False Then
    Structure sMetricConversion
        Dim MetricSystem As String
        Dim DisplayName As String
    End Structure
#End If
    ''' <summary>
    ''' These three arrays have no initializer and the constructor does not fill them, so they stay
    ''' Nothing until assigned.
    ''' </summary>
    Public Metrics() As sMetricConversion
    Public CSpeed() As sMetricConversion
    Public CArea() As sMetricConversion

    ''' <summary>
    ''' These lists are created along with the instance, unlike fields such as SelectionProject or
    ''' RecentFiles, which the constructor leaves Nothing.
    ''' </summary>
    Public Plugins As New ArrayList
    Public Maps As New ArrayList
    Public LoadedMaps As New ArrayList
    Public UserMaps As New ArrayList
    Public Dmts As New ArrayList
    Public LoadedDmts As New ArrayList

    Public SearchDbs As New ArrayList
    Public Databases As New ArrayList

    Public Img As sImages
    Public Groups As New ArrayList
    Public AppGroups As New ArrayList

    Public DrawnByZoom As Boolean = False

    Public MobileDocument As cMobileDocument = Nothing
    Private frmObjectsListBar As frmMobileToolbar = Nothing

    Public PrintDocument As cPrintDocument = Nothing

    ''' <summary>
    ''' A class-level Dim is Private in Visual Basic, so only this class sees the current print view
    ''' page.
    ''' </summary>
    Dim PrintViewPage As Integer = 0

    Private frmPrintToolbar As frmPrintToolbar = Nothing

    Public Sub New()

        UniqueCounter = 0
        ' Taken from the current culture at construction, for example "," under many European
        ' cultures and "." under en-US; later culture changes are not picked up.
        DecimalSeparator = System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator

        Dim Lic As New SerialNET.License
        Lic.LicenseKey = "YOUR-SERIALNET-LICENSE-KEY"
        ' PTwix is created and unlocked here, before any other member can use it.
        PTwix = New PixTwixLib.PixTwix
        PTwix.Unlock("YOUR-PIXTWIX-UNLOCK-CODE")

        ' Each image is read from an embedded resource named by a JxKVIyDd1s result; the True
        ' argument asks for the image's embedded colour management to be applied.
        ImageOK = Image.FromStream(GetEmbeddedResource(JxKVIyDd1s("a60ad4d3d3e9cefc")), True)
        ImageCancel = Image.FromStream(GetEmbeddedResource(JxKVIyDd1s("c50a9cb0a1c593ec")), True)
        ImageClose = Image.FromStream(GetEmbeddedResource(JxKVIyDd1s("25f506d959c7e956")), True)

        ImagePlay = Image.FromStream(GetEmbeddedResource(JxKVIyDd1s("0fc8d1ae11c32289")), True)
        ImageStop = Image.FromStream(GetEmbeddedResource(JxKVIyDd1s("2a20154f63dbec42")), True)

        MapObjectsOnMouse = New ArrayList

        QResources = New QResources.cQResources

        ' The restart flags start False, while smooth pan and common functions start switched on.
        ApplicationRestarting = False
        ApplicationRestarted = False
        SetSmoothPanEnabled = True

        CommonFunctionsEnabled = True

        GlobalVariables = New ArrayList
        ProjectBackupFiles = New ArrayList

        TileBufferQMS = New ArrayList
        TileBufferOSM = New ArrayList
        TileBufferOSOS = New ArrayList
        TileBufferOSAPI = New ArrayList

        GoogleMapsActive = False
        AutomaticActivationActive = False

        mRandom = New Random
    End Sub
    ''' <summary>
    ''' Returns the final NetworkMode value. The redirect and administrator fields it sets are left
    ''' for other code to read.
    ''' </summary>
    Public Function CheckNetworkMode() As Boolean

        ' Every flag and folder is cleared first, so a call with no init file, or with any folder
        ' failing the local test, returns False with all redirect folders empty.
        NetworkMode = False
        AdministratorMode = False
        AdministratorAppDataFolder = ""

        NetworkActivationMode = False
        NetworkActivationFile = ""
        NetworkActivationStatus = ""

        RedirectEnabled = False
        RedirectMapsFolder = ""
        RedirectDataFolder = ""
        RedirectPluginsFolder = ""
        RedirectTempDownloadFolder = ""
        RedirectAppDataFolder = ""
        RedirectTempFolder = ""

        Dim InitFilePath As String = JxKVIyDd1s("71c09a658c60db6c") & JxKVIyDd1s("a43cbbbc9281fd76")
        Dim InitFile As String = ApplicationFolder() & JxKVIyDd1s("b36bb56c46a5d5f7")

        ' And evaluates both File.Exists checks. The copy runs only when the source exists and the
        ' target is missing, so an existing target is never overwritten, and the source is then
        ' deleted.
        If File.Exists(InitFilePath) And Not File.Exists(InitFile) Then

                File.Copy(InitFilePath, InitFile)
                File.Delete(InitFilePath)

        End If

        If File.Exists(InitFile) Then


            ' The whole file is loaded here; malformed XML throws, and with no Try in this method
            ' the exception reaches the caller.
            Dim Ini As New System.Xml.XPath.XPathDocument(InitFile)
            Dim Nav As System.Xml.XPath.XPathNavigator = Ini.CreateNavigator()

            ' Each raw value has its placeholders expanded; an empty or missing value comes back
            ' as the fallback string from ExpandFolderVariables.
            Dim sLicenseFolder As String = ExpandFolderVariables(ReadValueFromXml(Nav, JxKVIyDd1s("db876abe8521c8d9")))
            Dim sMapsFolder As String = ExpandFolderVariables(ReadValueFromXml(Nav, JxKVIyDd1s("2ca9dbca0756a7c5")))
            Dim sDataFolder As String = ExpandFolderVariables(ReadValueFromXml(Nav, JxKVIyDd1s("ea4e31b037538654")))
            Dim sPluginsFolder As String = ExpandFolderVariables(ReadValueFromXml(Nav, JxKVIyDd1s("3a8b56735ee485a7")))
            Dim sTempFolder As String = ExpandFolderVariables(ReadValueFromXml(Nav, JxKVIyDd1s("cdf6203e0334b04a")))
            Dim sAppDataFolder As String = ExpandFolderVariables(ReadValueFromXml(Nav, JxKVIyDd1s("ed29cc22c0a785a7")))

            ' NetworkMode starts True and any one failing folder clears it, so five passing
            ' folders and one failing one still leave it False.
            NetworkMode = True
            If Not IsNetworkLocal(sLicenseFolder) Then NetworkMode = False
            If Not IsNetworkLocal(sMapsFolder) Then NetworkMode = False
            If Not IsNetworkLocal(sDataFolder) Then NetworkMode = False
            If Not IsNetworkLocal(sPluginsFolder) Then NetworkMode = False
            If Not IsNetworkLocal(sTempFolder) Then NetworkMode = False
            If Not IsNetworkLocal(sAppDataFolder) Then NetworkMode = False

            If NetworkMode Then

                ' The administrator data folder comes from a fixed string, not from the init file.
                AdministratorMode = True
                AdministratorAppDataFolder = JxKVIyDd1s("b715cdadee1237bd")

                ' Outside install mode, activation mode turns on only if the activation file
                ' already exists under the license folder.
                If Not InstallMode Then

                    ' TrimEnd removes every trailing backslash, so a folder ending in one or
                    ' several backslashes is joined the same way.
                    NetworkActivationFile = sLicenseFolder.TrimEnd(New Char() {"\"c}) & JxKVIyDd1s("bf398b6803ebed6c")

                    If File.Exists(NetworkActivationFile) Then NetworkActivationMode = True

                End If

                RedirectEnabled = True
                ' The same trimming applies to each redirect folder, for example "D:\Maps\" is
                ' stored as "D:\Maps".
                RedirectMapsFolder = sMapsFolder.TrimEnd(New Char() {"\"c})
                RedirectDataFolder = sDataFolder.TrimEnd(New Char() {"\"c})
                RedirectPluginsFolder = sPluginsFolder.TrimEnd(New Char() {"\"c})
                RedirectTempDownloadFolder = sTempFolder.TrimEnd(New Char() {"\"c})
                RedirectAppDataFolder = sAppDataFolder.TrimEnd(New Char() {"\"c})

                RedirectTempFolder = JxKVIyDd1s("14c7bf034818c1eb")

                ' The shortcut is created only while installing, and only after redirect mode has
                ' been set up.
                If InstallMode Then

                    CreateShortcut()

                End If

            End If

        End If



        Return NetworkMode

    End Function
    ''' <summary>
    ''' Expands placeholder tokens in a configured folder value and never returns an empty string.
    ''' </summary>
    Private Function ExpandFolderVariables(ByVal Folder As String) As String

        ' In Visual Basic, Nothing compares equal to "", so this turns a missing value into an
        ' empty string before Replace is called.
        If Folder = Nothing Then Folder = ""

        ' The six replacements run in order, so text inserted by an earlier Replace can be matched
        ' again by a later token.
        Folder = Folder.Replace(JxKVIyDd1s("3f7e1c92d04ab586"), ApplicationFolder())
        Folder = Folder.Replace(JxKVIyDd1s("8b21e6f0c57d3a49"), DocumentsFolderRoot())
        Folder = Folder.Replace(JxKVIyDd1s("e4096d2b71fa8c30"), CommonApplicationDataFolder())
        Folder = Folder.Replace(JxKVIyDd1s("5ac83f17b6e290d4"), ApplicationDataFolderRoot())
        Folder = Folder.Replace(JxKVIyDd1s("c91d4a08e3b7f625"), GetComputerName())
        Folder = Folder.Replace(JxKVIyDd1s("17f6b9c24ad03e8e"), GetUserName())

        ' An empty result is replaced by a fixed fallback string, so callers always get a
        ' non-empty value to test.
        If Folder <> "" Then
            Return Folder
        Else
            Return JxKVIyDd1s("d2e85a3c9f1047b1")
        End If

    End Function
    ''' <summary>
    ''' Returns False only for two exact strings. Every other value returns True, and under the
    ''' default binary comparison a difference in letter case counts as a different string.
    ''' </summary>
    Private Function IsNetworkLocal(ByVal Folder As String) As Boolean

        If Folder = JxKVIyDd1s("d8570f84ba2dafef") Then Return False
        If Folder = JxKVIyDd1s("d36b7b4b5e0da0c8") Then Return False

        Return True

    End Function
    ''' <summary>
    ''' Does nothing unless IsUserAdministrator returns True. Errors inside are swallowed, so a
    ''' failed shortcut never stops the caller.
    ''' </summary>
    Private Sub CreateShortcut()

        If Not IsUserAdministrator() Then Exit Sub

        Try

            ' The shell object is late-bound through CreateObject, which Option Strict Off
            ' permits; its members are resolved only at run time.
            Dim WshShell As Object = CreateObject(JxKVIyDd1s("aad8342738eed00a"))
            Dim StartMenu As String = WshShell.SpecialFolders(JxKVIyDd1s("a1c5b6c18dcc503c")) + JxKVIyDd1s("885b3930128ea235") & JxKVIyDd1s("9042cfdc08f6d714") & JxKVIyDd1s("72dd5a64e1da0773")

            ' An existing shortcut file is left as it is, so repeated installs do not overwrite
            ' it.
            If Not System.IO.File.Exists(StartMenu) Then

                Dim Shortcut As Object = WshShell.CreateShortcut(StartMenu)

                Shortcut.TargetPath = WshShell.ExpandEnvironmentStrings(ApplicationFolder() & JxKVIyDd1s("70b1e5759b6fc09f"))
                Shortcut.IconLocation = WshShell.ExpandEnvironmentStrings(ApplicationFolder() & JxKVIyDd1s("9240c907cd2c1f0a"))

                Shortcut.WindowStyle = 4
                Shortcut.WorkingDirectory = ApplicationFolder() & JxKVIyDd1s("6b3fd0e18a2c95d7")
                Shortcut.Description = JxKVIyDd1s("f05c27a9d4e8b163")
                Shortcut.Save()

            End If

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Takes the administrator folder from the first line of an init file. The mode is on only if
    ''' that folder exists or can be created.
    ''' </summary>
    Public Sub CheckAdministratorMode()

        AdministratorMode = False
        AdministratorAppDataFolder = ""

        Try

            Dim InitFilePath As String = JxKVIyDd1s("777df4d86a60b7b1") & JxKVIyDd1s("087034f733469c37")
            Dim InitFile As String = ApplicationFolder() & JxKVIyDd1s("cce6e746e45865e7")

            ' Same move-if-missing step as in CheckNetworkMode: copy into the application folder,
            ' then delete the source, only when no copy is there yet.
            If System.IO.File.Exists(InitFilePath) And Not System.IO.File.Exists(InitFile) Then

                System.IO.File.Copy(InitFilePath, InitFile)
                System.IO.File.Delete(InitFilePath)

            End If

            If System.IO.File.Exists(InitFile) Then

                Dim sr As New StreamReader(InitFile)

                ' ReadLine returns Nothing on an empty file, and Nothing <> "" is False, so an
                ' empty file leaves the mode off.
                AdministratorAppDataFolder = sr.ReadLine

                sr.Close()
                sr.Dispose()

                If AdministratorAppDataFolder <> "" Then

                    ' A placeholder in the line is replaced by the computer name, so one shared
                    ' file can yield a separate folder per machine.
                    AdministratorAppDataFolder = AdministratorAppDataFolder.Replace(JxKVIyDd1s("e25d67de12026cb7"), GetComputerName())

                    ' A failed create is logged here and does not leave the method; the existence
                    ' check below then decides the mode.
                    Try

                        If Not System.IO.Directory.Exists(AdministratorAppDataFolder) Then

                            System.IO.Directory.CreateDirectory(AdministratorAppDataFolder)

                        End If

                    Catch ex As Exception
                        LogError(Script.FunctionName, Script.ScriptName, JxKVIyDd1s("c506bc7c820ceee1"), JxKVIyDd1s("ff19f5747c72a96a"), JxKVIyDd1s("9e4a16c3b70df258"), ex.Message, "", False)
                    End Try

                    ' The mode depends on the folder existing now, whether it was already there or
                    ' was just created.
                    If System.IO.Directory.Exists(AdministratorAppDataFolder) Then

                        AdministratorMode = True

                    End If

                End If

            End If

        Catch ex As Exception

            ' Any other failure is logged, and the mode and folder are reset to their cleared
            ' state.
            LogError(Script.FunctionName, Script.ScriptName, JxKVIyDd1s("224135e13a5177ed"), JxKVIyDd1s("4b57bed33adfbf49"), JxKVIyDd1s("2c7d95e0a1f3b84a"), ex.Message, "", False)
            AdministratorMode = False
            AdministratorAppDataFolder = ""

        End Try

    End Sub
End Class
