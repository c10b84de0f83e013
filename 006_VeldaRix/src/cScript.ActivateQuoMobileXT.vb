Imports QuoScript.BcomInterface
Imports System.IO
Imports System.Security.Cryptography
Imports System.Globalization
Imports QuoScript.Environment
Partial Public Class cScript

    ''' <summary>
    ''' Makes a value printable for logging by replacing each character code 0–32 and 126–255 with a
    ''' marker such as "&lt;9&gt;" for a tab or "&lt;32&gt;" for a space. The markers and their
    ''' digits fall in 33–125, so later passes never re-escape them. After that, "&amp;#" is
    ''' shortened to "#" and every "..\" is removed.
    ''' </summary>
    Private Function CheckString(ByVal Value As String) As String

        Try

            '---------------------------------------------------------------------------------------------------------------------------------------------------------
            'System Injection Patterns
            '---------------------------------------------------------------------------------------------------------------------------------------------------------
            For intLoop As Integer = 0 To 32
                Value = Replace(Value, Chr(intLoop), "<" & intLoop.ToString & ">")
            Next
            For intLoop As Integer = 126 To 255
                Value = Replace(Value, Chr(intLoop), "<" & intLoop.ToString & ">")
            Next
            Value = Replace(Value, "&#", "#")
            Value = Replace(Value, "..\", "")
            Return Value

        Catch ex As Exception

            ' Failures are logged quietly, with no message box.
            g_Main.Log(Name, Build, "SYSTEM", "COMPREHENSIONS", "VALUE_WEAK_OBJECT", ex.Message, "", False)
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Maps the operating system's region to one of three language codes. Only DE and FR keep their
    ''' own code. US, GB and any other region, for example CH, fall back to "EN", as does an
    ''' exception.
    ''' </summary>
    Private Function GetCountryCodeFromOS() As String
        Try
            Dim strCountryCode As String = RegionInfo.CurrentRegion.TwoLetterISORegionName

            Select Case strCountryCode
                Case "US" : Return "EN"
                Case "GB" : Return "EN"
                Case "DE" : Return "DE"
                Case "FR" : Return "FR"
                Case Else : Return "EN"
            End Select


        Catch ex As Exception
            g_Main.Log(Name, Build, "SYSTEM", "COMPREHENSIONS", "VALUE_WEAK_OBJECT", ex.Message, "", False)
            Return "EN"
        End Try

    End Function

    ''' <summary>
    ''' Returns True only when the executable bytes from the web service have been written to disk.
    ''' Every earlier exit or failure leaves WasActivated False.
    ''' </summary>
    Private Function ActivateQuoMobileXT(ByVal Email As String, _
                                      ByVal Password As String, _
                                      ByVal Key As String, _
                                      ByVal Data As String, _
                                      ByVal QmxtPath As String, _
                                      Optional ByVal bSilentMode As Boolean = False) As Boolean

        ' Any Data value other than "ACTIVATION" ends the call at once, with no logging and no
        ' message.
        If Data <> "ACTIVATION" Then Return False

        Dim WasActivated As Boolean = False
        Dim WasLoaded As Boolean = False
        Dim RetryCount As Integer = 0
        Dim LoginOption As Integer = 0
        Dim L_Isp As String = ""

        ' Used as an index into g_Main.Languages for the failure message. It keeps this default
        ' unless the web service status changes it below.
        Dim L_ErrorNum As Integer = 1142

        ' If the web service cannot be created, nothing else runs and the method returns False.
        If Not CreateWebService(bSilentMode) Then

        Else
            '--------------------------------------------------------------------------------------------------------------------------
            'Seriennummer aus SerialNumber.txt File holen
            '--------------------------------------------------------------------------------------------------------------------------
            Dim DiskSerialNumber As String = ""

            ' Only the first line of SerialNumber.txt in QmxtPath is used. A missing or unreadable
            ' file is logged, with a visible message unless silent, and ends the method.
            Try
                Dim strFileSerialNumber As String = QmxtPath & "\SerialNumber.txt"
                Dim sre As StreamReader = New StreamReader(strFileSerialNumber)
                DiskSerialNumber = sre.ReadLine()
                sre.Close()
                sre.Dispose()
                sre = Nothing
            Catch ex As Exception
                g_Main.Log(Name, Build, "SYSTEM", "COMPREHENSIONS", "FROM_FILE", ex.Message, QmxtPath, Not bSilentMode)
                Return WasActivated
            End Try

            ' An empty file makes ReadLine return Nothing, which VB treats as equal to "". In that
            ' case it is logged and the method returns False without the failure message box
            ' below.
            If DiskSerialNumber = "" Then
                g_Main.Log(Name, Build, "SYSTEM", "COMPREHENSIONS", "NO_FROM_FILE", "", QmxtPath, Not bSilentMode)
            Else

                Dim Ziperg As Byte() = Nothing

                ' Retries the login up to BEBBD2Zewm times and stops after the first attempt that
                ' throws no exception. If that count is below 1, no call is made and Ziperg stays
                ' Nothing.
                For r As Integer = 1 To BEBBD2Zewm

                    Try
                        ' Resets the status values before each attempt, so a failed attempt leaves
                        ' no stale status behind.
                        LoginOption = 0
                        L_Isp = ""
                        Ziperg = gh6BJOMrBl.LoginXT(Email, Password, Distributor, DiskSerialNumber, CStr(g_Main.Settings.CountryCode), "", LoginOption, L_Isp)
                        WasLoaded = True
                    Catch ex As Exception
                        g_Main.Log(Name, Build, "SYSTEM", "EXCEPTION", "LOGINXT", ex.Message, r.ToString, False)
                        WasLoaded = False
                    End Try

                    If WasLoaded Then Exit For

                Next r

                ' Any LoginOption other than 1 is a failure even if the call returned. L_Isp then
                ' selects the message: "EMAIL_OK" gives 1600, "TEL_REJECT" gives 1601, and
                ' anything else keeps 1142.
                If LoginOption <> 1 Then
                    g_Main.Log(Name, Build, "SYSTEM", "COMPREHENSIONS", "INFO_FROM_WEBSERVICE", L_Isp, "", False)

                    If L_Isp = "EMAIL_OK" Then
                        L_ErrorNum = 1600

                    ElseIf L_Isp = "TEL_REJECT" Then
                        L_ErrorNum = 1601

                    End If
                    WasLoaded = False

                End If

                ' A missing payload also counts as failure, even with LoginOption 1.
                If Ziperg Is Nothing Then
                    g_Main.Log(Name, Build, "SYSTEM", "COMPREHENSIONS", "NO_FROM_WEBSERVICE", "", "", False)
                    WasLoaded = False
                End If

                If WasLoaded And LoginOption = 1 Then

                    Dim P As String = QmxtPath & "\qmobilext.exe"

                    ' Errors while deleting the old copy are ignored. FileMode.Create below
                    ' truncates an existing file in any case.
                    Try
                        '--------------------------------------------------------------------------------------------------------------------------
                        ' Kopie von alter qmxt löschen
                        '--------------------------------------------------------------------------------------------------------------------------
                        If System.IO.File.Exists(P) Then
                            System.IO.File.Delete(P)
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        ' Writes the downloaded bytes unchanged as qmobilext.exe. FileShare.Read
                        ' lets other readers open the file while it is written.
                        Dim fsnew As New FileStream(P, FileMode.Create, FileAccess.Write, FileShare.Read)
                        Dim dataWriter As New BinaryWriter(fsnew)
                        dataWriter.Write(Ziperg)
                        dataWriter.Flush()
                        dataWriter.Close()
                        fsnew.Close()
                        fsnew.Dispose()
                        WasLoaded = True
                        WasActivated = True
                    Catch ex As Exception
                        g_Main.Log(Name, Build, "SYSTEM", "LOGINXT", "NO_CREATE_NEW_EXE", ex.Message, "", False)
                        WasLoaded = False
                        WasActivated = False
                    End Try

                End If


                ' Covers every failure after the serial number was read. It shows
                ' Languages(L_ErrorNum) with the title Name plus Languages(1143), unless silent
                ' mode is on.
                If Not WasLoaded Then

                    If Not bSilentMode Then
                        System.Windows.Forms.MessageBox.Show(g_Main.Languages(L_ErrorNum), Name + g_Main.Languages(1143), Windows.Forms.MessageBoxButtons.OK, _
                                                             Windows.Forms.MessageBoxIcon.Error)
                    End If
                End If

            End If

        End If

        Return WasActivated

    End Function


End Class
