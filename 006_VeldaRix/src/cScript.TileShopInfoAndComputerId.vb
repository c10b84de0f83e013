' Reads tile shop price data for a map from a web service and builds a computer id from WMI
' hardware properties. GetTileShopInfo drives the host's cursor, status and progress bar around
' the web call, parses the reply into its ByRef outputs and shows an error box when the data is
' unusable. GetComputerId joins four GetHardwareData results in a fixed order. IsWmiConnected is a
' separate check of the WMI connection.
Imports System.Management
Imports VeldaRix.com.braririo.exchange

Partial Public Class cScript

    ''' <summary>
    ''' Returns True only when the service reports ret = 1, the data is non-empty and splits into at
    ''' least four fields, the values are not all zero, and Max is not below Min. The ByRef outputs
    ''' may be partly assigned even when it returns False.
    ''' </summary>
    Private Function GetTileShopInfo(ByVal MapKey As String, ByRef Price As Single, ByRef Min As Integer, ByRef Max As Integer, ByRef Unit As String) As Boolean

        'hardcoded wait cursor!
        MainModule.Instance.Host.SetCursor(Cursors.WaitCursor)

        MainModule.Instance.Host.SetStatus(MainModule.Instance.Host.LangText(1083))

        ' The progress range matches the attempt count. The bar moves only after a failed attempt,
        ' because a successful call exits the loop first.
        MainModule.Instance.Host.SetProgress(0, BEBBD2Zewm, 0)

        ' If the web service cannot be created, the code jumps to out. The cursor and status are
        ' still restored, but no error box is shown.
        Dim success = CreateWebService(False)

        If Not success Then GoTo out

        Dim sData As String = ""
        success = False
        Dim ret As Integer = 0
        Dim msg As String = ""

        ' The call is tried up to BEBBD2Zewm times and stops at the first one that does not throw.
        ' If every attempt throws, ret keeps 0 and the check below fails.
        For i = 1 To BEBBD2Zewm
            Try
                sData = gh6BJOMrBl.GetMapTilesData(MapKey, CStr(MainModule.Instance.Host.Settings.UserKey), ret, msg)
                success = True
                Exit For

            Catch ex As Exception
                MainModule.Instance.Host.Log(Name(), Build(), "", "", "Web-connection error in [JCDCTile]", ex.Message, i.ToString(), False)
                success = False
            End Try

            MainModule.Instance.Host.ProgressBar.Value = i
        Next

        If ret <> 1 Then

            MainModule.Instance.Host.Log(Name(), Build(), "", "", "Web-service error", msg, sData, False)

            success = False

        End If

        If sData = "" Then

            MainModule.Instance.Host.Log(Name(), Build(), "", "", "Web-service: no data", "", "", False)

            success = False

        End If

        If sData <> "" And success And ret = 1 Then

            Dim sParts As String() = Nothing

            Try

                ' Split breaks the data on every ";". The fields are read by position below, so
                ' their order matters.
                sParts = Split(sData, ";", -1, CompareMethod.Binary)

            Catch ex As Exception

                MainModule.Instance.Host.Log(Name(), Build(), "", "", "Web-service: error in splitting data-string", ex.Message, sData, False)

                success = False

                GoTo out

            End Try

            ' Val reads the leading number after thousand separators are removed. For example,
            ' "1,250.5" with a "," separator gives 1250.5. A reply with fewer than four fields
            ' throws here and is caught.
            Try

                'Format=Price;MinInv;MaxInv;Unit
                Price = Val(sParts(0).Replace(CStr(MainModule.Instance.Host.ThousandSeparator), ""))
                Min = Val(sParts(1).Replace(CStr(MainModule.Instance.Host.ThousandSeparator), ""))
                Max = Val(sParts(2).Replace(CStr(MainModule.Instance.Host.ThousandSeparator), ""))
                Unit = sParts(3)

            Catch ex As Exception

                MainModule.Instance.Host.Log(Name(), Build(), "", "", "Web-service: can not convert values", ex.Message, sData, False)

                success = False

                GoTo out

            End Try

            ' A reply whose three numbers are all zero is treated as no price information.
            If Price = 0 And Min = 0 And Max = 0 Then

                MainModule.Instance.Host.Log(Name(), Build(), "", "", "Web-service: All values are zero", "", "", False)

                success = False

            End If

            ' A Max of 0 skips this check, so Min is compared only against a positive Max.
            If Max > 0 And Max < Min Then

                MainModule.Instance.Host.Log(Name(), Build(), "", "", "Web-service: Price Info Inventory max < inventory min", "", "", False)

                success = False

            End If

        End If

        ' The GoTo jumps from the parsing catches bypass this message box, so those failures are
        ' only logged.
        If Not success Then

            MessageBox.Show(CStr(MainModule.Instance.Host.LangText(1084)), CStr(Name() + MainModule.Instance.Host.LangText(1085)), MessageBoxButtons.OK, MessageBoxIcon.Error)

        End If

' Every path ends here, so the progress bar, status and wait cursor are always reset.
out:

        MainModule.Instance.Host.SetProgress(0, 0, 0, True)
        MainModule.Instance.Host.SetStatus("", True)

        'hardcoded default cursor!
        MainModule.Instance.Host.SetCursor(Cursors.Default)

        GetTileShopInfo = success

    End Function

    ''' <summary>
    ''' ErrorMessage is written only when the scope is not connected or Connect throws. On success
    ''' the caller's value is left unchanged.
    ''' </summary>
    Private Function IsWmiConnected(ByRef ErrorMessage As String) As Boolean

        Dim success As Boolean

        Try

            Dim scope As New ManagementScope("")
            scope.Connect()

            If scope.IsConnected = False Then

                'WMI is not connected
                ErrorMessage = ""

            End If

            success = scope.IsConnected

        Catch ex As Exception

            ErrorMessage = ex.Message
            success = False

        End Try

        Return success

    End Function

    ''' <summary>
    ''' The four values are joined in a fixed order, so any change to that order or to the classes
    ''' changes the id. GetHardwareData catches its own errors and returns a fallback value, so this
    ''' sequence does not stop early. A non-empty CheckString result replaces the joined string.
    ''' </summary>
    Function GetComputerId() As String
        Dim wmis As String = ""
        Dim res As String = ""

        res = GetHardwareData("Win32_BIOS", "Version")

        wmis = wmis & res & ""

        res = GetHardwareData("Win32_BaseBoard", "SerialNumber")

        wmis = wmis & res & ""

        res = GetHardwareData("Win32_DiskDrive", "SerialNumber")

        wmis = wmis & res & ""

        res = GetHardwareData("Win32_Processor", "ProcessorId")

        wmis = wmis & res

        Dim val = CheckString(wmis)

        If val <> "" And val <> "" Then

            'set wmis as used value
            wmis = val

        End If

        Return wmis

    End Function

    ''' <summary>
    ''' Returns the trimmed value of the first instance whose property is not blank. If no instance
    ''' qualifies, it returns the initial fallback; any exception returns a second fixed value.
    ''' </summary>
    Private Function GetHardwareData(ByVal hType As String, ByVal hValue As String) As String

        Dim res As String = "978157307"

        Dim searcher As ManagementObjectSearcher

        Try

            searcher = New ManagementObjectSearcher("select * From " + hType)

        Catch ex As Exception

            MainModule.Instance.Host.Log(Name(), Build(), "", "GetHardwareData()", "Web-connection error in [JCDCTile]", ex.Message, "", False)
            Return "100000000"

        End Try

        Try

            For Each BiosInfo As ManagementObject In searcher.Get()

                If BiosInfo(hValue) IsNot Nothing Then

                    If Trim(BiosInfo(hValue).ToString()) <> "" Then

                        res = Trim(BiosInfo(hValue).ToString())

                        'Replace dublicate un-wanted string - late transform for data changes effect
                        res = Replace(res, "", "")
                        res = Replace(res, "", "")

                        'Render empty string as unsuccessfull retrieve
                        If Trim(Replace(res, "", "")) = "" Then

                            res = "978157307"

                        Else

                            ' Only the first instance with a usable value counts; for example,
                            ' with several disk drives the later serials are ignored.
                            Return res

                        End If

                    End If

                End If

            Next

            Return res

        Catch ex As Exception

            MainModule.Instance.Host.Log(Name(), Build(), "", "GetHardwareData()", "Web-service error", ex.Message, "", False)
            Return "100000000"

        End Try

    End Function

End Class
