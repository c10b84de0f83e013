' Fetches subscription data from a remote exchange web service and activates a portable device
' through the same service, then shows an error dialog on failure unless silent mode is set. Both
' routines share one flow: they compare the Data argument to a fixed value, call CreateWebService,
' and get a serial (the first line of a file, or the device id). They then call the service up to
' iMaxRetry times and require a return code of 1 and a non-Nothing byte array. On success they
' either write those bytes to a file or replace a file on the device from the cache folder. A
' global module exposes AppData and a lookup for embedded resources.
Imports VeldaRix
Imports System.IO
Imports System.Web.Services.Protocols
Imports Microsoft.Win32
Imports System.IO.Ports
Imports QuoMtp
Imports System.Reflection
Imports QuoScript.cEvent
Imports AppGlobals

Partial Public Class cScript

    ''' <summary>
    ''' Both routines read this only after CreateWebService has returned True.
    ''' </summary>
    Private ReadOnly Property WebService As VeldaRix.com.braririo.exchange.QuoExchangeService
        Get
            Return gh6BJOMrBl
        End Get
    End Property
    ''' <summary>
    ''' Serves as the upper bound of each retry loop; a value of 0 or less means no call is made, so
    ''' iReturnValue stays 0 and the routine fails.
    ''' </summary>
    Private ReadOnly Property iMaxRetry As Integer
        Get
            Return mExchangeTimeout
        End Get
    End Property

    Public Structure ActivatedDevice
        Public DeviceID As String
        Public DeviceName As String
        Public Type As String
        Public Timestamp As DateTime
    End Structure
    Public Structure sScriptData
        Public Source As String
        Public Name As String
        Public Destination As String
        Public Action As String
        Public Install As Boolean
    End Structure

    Private Function GetSubscriptionQuoMobileXT(ByVal Email As String, ByVal Password As String, ByVal Key As String, ByVal Data As String, ByVal QmxtPath As String, Optional ByVal bSilentMode As Boolean = False) As Boolean

        ' Any other Data value returns False before the web service is created or any file is
        ' read.
        If Data <> EMsK4HxZIOzuProKH1F8("8;;<848`<85", 84) Then Return False
        Dim bStatus As Boolean = False
        Dim bContinue As Boolean = False
        Dim iRetryCount As Integer = 0
        Dim iReturnValue As Integer = 0
        Dim sReturnValue As String = ""
        Dim sDialogTitle As Integer = 1142

        ' Exit Function here returns the default False without showing a dialog.
        If Not (CreateWebService(bSilentMode)) Then Exit Function

        Dim sSerial As String = ""

        Try

            Dim sPath As String = QmxtPath & EMsK4HxZIOzuProKH1F8("9<5=<>A9", 108)
            Dim sr As New StreamReader(sPath)

            ' Only the first line is used as the serial. At end of file ReadLine gives Nothing,
            ' which VB treats as equal to "", so an empty file goes to the empty-serial branch
            ' below.
            sSerial = sr.ReadLine

            sr.Close()
            sr.Dispose()
            sr = Nothing

        Catch ex As Exception

            ' Logs the exception message together with QmxtPath so the failing location is
            ' recorded, then returns False.
            AppData.UpdateLogger(Name, Build, EMsK4HxZIOzuProKH1F8("=640", 32), EMsK4HxZIOzuProKH1F8(8110413801631221135, 56), EMsK4HxZIOzuProKH1F8("3", 193), ex.Message, QmxtPath, False)
            Exit Function

        End Try

        If sSerial = "" Then

            AppData.UpdateLogger(Name, Build, EMsK4HxZIOzuProKH1F8("9;380", 204), EMsK4HxZIOzuProKH1F8("887<9<", 248), EMsK4HxZIOzuProKH1F8("42;3", 11), EMsK4HxZIOzuProKH1F8("11110101111110", 231), QmxtPath, False)
            Exit Function

        End If

        Dim sBytes As Byte() = Nothing

        ' A call that does not throw reaches Exit For. A thrown call is logged with its attempt
        ' number and retried. Example: with a bound of 3, two failures followed by a success leave
        ' bContinue True after attempt 3.
        For i As Integer = 1 To iMaxRetry

            Try

                ' The ByRef outputs are reset before each attempt so values from a failed attempt
                ' cannot carry over.
                iReturnValue = 0
                sReturnValue = ""

                sBytes = WebService.GetSubscriptionDataXT(Email, Password, Distributor(), sSerial, CStr(AppData.Application.Version), "", iReturnValue, sReturnValue)

                bContinue = True

            Catch errObj As Exception

                AppData.UpdateLogger(Name, Build, EMsK4HxZIOzuProKH1F8("85=>9<", 185), EMsK4HxZIOzuProKH1F8(5554143111018411032, 224), EMsK4HxZIOzuProKH1F8("427<759<", 66), errObj.Message, (i).ToString, False)

                bContinue = False

                Continue For


            End Try

            Exit For

        Next

        ' This check and the Nothing check below run independently, so a single failure can write
        ' two log entries; either one clears bContinue.
        If iReturnValue <> 1 Then

            AppData.UpdateLogger(Name, Build, EMsK4HxZIOzuProKH1F8("9;>;35", 252), EMsK4HxZIOzuProKH1F8(6266145611191110, 189), EMsK4HxZIOzuProKH1F8("111911151147469", 34), sReturnValue, "", False)
            bContinue = False

        End If

        If sBytes Is Nothing Then

            AppData.UpdateLogger(Name, Build, EMsK4HxZIOzuProKH1F8("545;37", 204), EMsK4HxZIOzuProKH1F8(8410010005174710, 245), EMsK4HxZIOzuProKH1F8("173;462", 169), EMsK4HxZIOzuProKH1F8("1546474844439;1617", 12), "", False)
            bContinue = False

        End If

        If (bContinue) Then

            If iReturnValue = 1 Then

                ' The output path is QmxtPath joined to a fixed file name. A failed delete is
                ' ignored because FileMode.Create truncates any existing file anyway.
                Dim sPath As String = QmxtPath & EMsK4HxZIOzuProKH1F8("b1072dd", 67)

                Try

                    If File.Exists(sPath) Then File.Delete(sPath)

                Catch ex As Exception

                    '/* Do nothing.
                End Try

                Try

                    ' FileShare.Read lets other readers open the file while it is being written.
                    Dim sr As New FileStream(sPath, FileMode.Create, FileAccess.Write, FileShare.Read)
                    Dim br As New BinaryWriter(sr)

                    br.Write(sBytes)
                    br.Flush()
                    br.Close()

                    sr.Close()
                    sr.Dispose()

                    bContinue = True
                    ' bStatus becomes True only here, after the bytes have been written.
                    bStatus = True

                Catch ex As Exception
                    AppData.UpdateLogger(Name, Build, EMsK4HxZIOzuProKH1F8(":5331;7;;2", 169), EMsK4HxZIOzuProKH1F8(1293303102891, 153), EMsK4HxZIOzuProKH1F8("4285>0%", 17), ex.Message, "", False)

                    bContinue = False
                    bStatus = False

                End Try


            End If

        End If

        If Not (bContinue) Then

            ' sDialogTitle is the text id for the message body; the caption is Name followed by
            ' text 1744.
            If Not (bSilentMode) Then MessageBox.Show(AppData.GetText(sDialogTitle), Name + AppData.GetText(1744), MessageBoxButtons.OK, MessageBoxIcon.Error)

        End If

        Return bStatus

    End Function
    Private Function ActivateMXMapMobile(ByVal Email As String, ByVal Password As String, ByVal Key As String, ByVal Data As String, ByVal Device As QuoMtp.PortableDevice, Optional ByVal bSilentMode As Boolean = False) As Boolean

        If Data <> EMsK4HxZIOzuProKH1F8("797:<3;700;", 97) Then Return False
        Dim bStatus As Boolean = False
        Dim bContinue As Boolean = False
        Dim iRetryCount As Integer = 0
        Dim iReturnValue As Integer = 0
        Dim sReturnValue As String = ""
        Dim sDialogTitle As Integer = 1142

        If Not (CreateWebService(bSilentMode)) Then Exit Function

        ' The device id acts as the serial. If it is empty, the routine returns False with no log
        ' entry and no dialog.
        Dim sSerial As String = Device.DeviceId

        If sSerial = "" Then Exit Function
        Dim sBytes As Byte() = Nothing

        For i As Integer = 1 To iMaxRetry

            Try

                iReturnValue = 0
                sReturnValue = ""

                ' The returned bytes are only checked for Nothing below; the content uploaded to
                ' the device comes from the cache path built further down.
                sBytes = WebService.LoginXT(Email, Password, Distributor(), sSerial, CStr(AppData.Application.Version), "", iReturnValue, sReturnValue)

                bContinue = True

            Catch errObj As Exception

                AppData.UpdateLogger(Name, Build, EMsK4HxZIOzuProKH1F8("4246;898;7", 133), EMsK4HxZIOzuProKH1F8(8810814512391317, 24), EMsK4HxZIOzuProKH1F8("010>3;260<", 58), errObj.Message, (i).ToString, False)
                bContinue = False

                Continue For


            End Try

            Exit For

        Next

        If iReturnValue <> 1 Then

            AppData.UpdateLogger(Name, Build, EMsK4HxZIOzuProKH1F8("4440>>", 170), EMsK4HxZIOzuProKH1F8("10:>", 215), EMsK4HxZIOzuProKH1F8("67;361<7", 61), sReturnValue, "", False)

            ' Two known server messages switch the dialog text to ids 1600 or 1601; any other
            ' message keeps 1142.
            Select Case sReturnValue

                Case EMsK4HxZIOzuProKH1F8("74971:", 171)
                    sDialogTitle = 1600

                Case EMsK4HxZIOzuProKH1F8("6690;0", 163)
                    sDialogTitle = 1601

            End Select

            bContinue = False

        End If

        If sBytes Is Nothing Then

            AppData.UpdateLogger(Name, Build, EMsK4HxZIOzuProKH1F8("4203>5", 188), EMsK4HxZIOzuProKH1F8("49254328", 36), EMsK4HxZIOzuProKH1F8("15=20=3442?5=5?0ก", 120), EMsK4HxZIOzuProKH1F8("644/10-23458", 61), "", False)
            bContinue = False

        End If

        If (bContinue) Then

            Try

                Dim mxmapFolder As QuoMtp.PortableDeviceFolder = Device.GetMXMapFolder

                ' The local source is the cache folder, a fixed segment, CleanName(), and a fixed
                ' suffix joined together.
                Dim sPath As String = AppData.GetCacheFolder + EMsK4HxZIOzuProKH1F8("9.%5", 102) + CleanName() + EMsK4HxZIOzuProKH1F8("?`m:", 184)

                ' Every file in the folder whose name equals CleanName() is deleted before the
                ' upload, so the device is left with just the new copy.
                For Each objFile As QuoMtp.PortableDeviceObject In mxmapFolder.Files
                    If TypeOf (objFile) Is QuoMtp.PortableDeviceFile And objFile.Name = CleanName() Then
                        Dim phoneFile As QuoMtp.PortableDeviceFile = CType(objFile, QuoMtp.PortableDeviceFile)
                        Device.DeleteFile(phoneFile, mxmapFolder.Id)
                    End If
                Next

                Device.UploadFile(sPath, mxmapFolder.Id)

                bStatus = True

            Catch ex As Exception

                AppData.UpdateLogger(Name, Build, EMsK4HxZIOzuProKH1F8("914;041<:2", 243), EMsK4HxZIOzuProKH1F8("0=2;143262;0=1>2", 87), EMsK4HxZIOzuProKH1F8(";242523", 55), ex.Message, "", False)
                bContinue = False
                bStatus = False

            End Try

        End If

        If Not (bContinue) Then

            ' Same dialog as the subscription routine, but the caption uses text 1143.
            If Not (bSilentMode) Then MessageBox.Show(AppData.GetText(sDialogTitle), Name + AppData.GetText(1143), MessageBoxButtons.OK, MessageBoxIcon.Error)

        End If
        Return bStatus

    End Function


End Class

Namespace Global.AppGlobals
Module modGlobals
    ''' <summary>
    ''' The value is typed Object, so members such as UpdateLogger and GetText are bound late and
    ''' resolved only at run time.
    ''' </summary>
    Public ReadOnly Property AppData As Object
        Get
            Return Global.VeldaRix.Globals.PublicClass
        End Get
    End Property

    Public Function GetResourceStream(ByVal ResourceName As String) As Stream

        Try

            Dim n As String = Assembly.GetExecutingAssembly.GetName.Name.ToString()
            ' The manifest name is the assembly name, a fixed separator, then ResourceName. Any
            ' exception yields Nothing, so callers must check for Nothing before reading.
            Return Assembly.GetExecutingAssembly.GetManifestResourceStream(n & EMsK4HxZIOzuProKH1F8("10230:09:426;1", 72) & ResourceName)

        Catch ex As Exception

            Return Nothing

        End Try

    End Function


End Module
End Namespace
