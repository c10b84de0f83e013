Imports System.Runtime.InteropServices
Imports System.Xml.XPath

Partial Public Class cScript

    Private ReadOnly Property ExchangeService As com.braririo.exchange.QuoExchangeService
        Get
            Return gh6BJOMrBl
        End Get
    End Property
    Private ReadOnly Property WebLoop As Integer
        Get
            Return mExchangeTimeout
        End Get
    End Property

#Region "Update Check"

    ''' <summary>
    ''' Check the Web Service for new updates
    ''' </summary>
    Public Sub CheckForUpdates()
        CheckFree.Cursor(Cursors.WaitCursor)
        CheckFree.Status(CheckFree.Message(1045))
        CheckFree.ProgressReset(0, Me.WebLoop, 0)

        If Me.CreateWebService(False) Then
            Dim SoftwareUri As String = ""

            Dim Success As Boolean = False

            Dim ErrorNo As Integer = 0
            Dim ErrorDesc As String = ""
            Dim i As Integer

            ' If WebLoop is zero or less, no attempt is made, ErrorNo stays 0 and the check is
            ' reported as failed.
            For i = 1 To Me.WebLoop


                Try
                    ' Reset before every attempt so an error code or description left by an
                    ' earlier attempt is not taken as this attempt's result.
                    ErrorNo = 0
                    ErrorDesc = ""
                    ' The build number is sent with its dots removed, so a build of "1.2.3" is
                    ' sent as 123.
                    SoftwareUri = Me.ExchangeService.CheckForUpdates(Val(Me.Build.Replace(".", "")), CStr(CheckFree.Product.Name), ErrorNo, ErrorDesc)
                    Success = True

                    Exit For

                Catch ex As Exception
                    REM Error reporting shoud report even if the entire process has succeeded.
                    REM in case of errors in the more important report retrieval process.
                    REM All reporting should be done if possible.
                    CheckFree.ReportError(Me.Name, Me.Build, "CheckForUpdates()", "Web Service", "Web Service", ex.Message, i.ToString, False)
                    Success = False
                End Try

                ' A successful attempt exits before this line, so the bar stays at the count of
                ' failed attempts.
                CheckFree.Progress.Value = i

            Next
            REM If there was a problem then report it, except under certain error circumstances
            If ErrorNo <> 1 Then
                ' Only an ErrorNo of 1 counts as a good answer. If every attempt threw, ErrorNo is
                ' still 0 and this reports again with an empty description.
                CheckFree.ReportError(Me.Name, Me.Build, "CheckForUpdates()", "Web Service", "Web Service", ErrorDesc, SoftwareUri, False)
                Success = False
            End If


            REM User feedback
            If SoftwareUri = "" And Success = True And ErrorNo = 1 Then
                ' An empty address together with ErrorNo 1 means there is no newer version.
                MessageBox.Show(CStr(CheckFree.Message(1048)), CStr(Me.Name + CheckFree.Message(1047)), MessageBoxButtons.OK, MessageBoxIcon.Information)


            ElseIf SoftwareUri <> "" And Success = True And ErrorNo = 1 Then
                Dim dialogResult As System.Windows.Forms.DialogResult = MessageBox.Show(CStr(CheckFree.Message(1402, CheckFree.Update.Description)), CStr(Me.Name + CheckFree.Message(1047)), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                ' Choosing No leaves Success True, so no error message is shown.
                If dialogResult = System.Windows.Forms.DialogResult.Yes Then
                    Try
                        REM Finally update the user and open the web page.
                        Dim DownloadUri As Uri = Nothing
                        ' Only absolute http or https addresses are opened. Anything else throws
                        ' and ends up in the failure message.
                        If Not (Uri.TryCreate(SoftwareUri, UriKind.Absolute, DownloadUri) AndAlso (DownloadUri.Scheme = Uri.UriSchemeHttp OrElse DownloadUri.Scheme = Uri.UriSchemeHttps)) Then
                            Throw New UriFormatException()
                        End If
                        System.Diagnostics.Process.Start(DownloadUri.AbsoluteUri)

                        Success = True

                    Catch ex As Exception
                        REM User Error Reporting
                        CheckFree.ReportError(Me.Name, Me.Build, "CheckForUpdates()", "Web Service", "Web Service", ex.Message, SoftwareUri, False)
                        Success = False

                    End Try
                End If


            End If
            REM User Error Reporting
            If Success = False Then
                MessageBox.Show(CStr(CheckFree.Message(1046)), CStr(Me.Name + CheckFree.Message(1047)), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If

        REM Reset Cursors.
        CheckFree.ProgressReset(0, 0, 0, True)
        CheckFree.Status("", True)
        CheckFree.Cursor(Cursors.Default)
    End Sub

    ''' <summary>
    ''' Check the Web Service for updates and return result
    ''' </summary>
    Public Function CheckForUpdateVersion() As String
        CheckFree.Cursor(Cursors.WaitCursor)
        ' Returns an empty string here, the same value as when there is no update.
        If Not Me.CreateWebService(False) Then
            CheckFree.Cursor(Cursors.Default)
            Return ""
        End If
        Dim SoftwareUri As String = ""

        Dim Success As Boolean = False

        Dim ErrorNo As Integer = 0
        Dim ErrorDesc As String = ""
        Dim i As Integer

        For i = 1 To Me.WebLoop
            Try
                ErrorNo = 0
                ErrorDesc = ""
                ' Same call and build number encoding as in CheckForUpdates.
                SoftwareUri = Me.ExchangeService.CheckForUpdates(Val(Me.Build.Replace(".", "")), CStr(CheckFree.Product.Name), ErrorNo, ErrorDesc)
                Success = True
                Exit For

            Catch ex As Exception
                REM Error reporting shoud report even if the entire process has succeeded.
                REM in case of errors in the more important report retrieval process.
                REM All reporting should be done if possible.
                CheckFree.ReportError(Me.Name, Me.Build, "CheckForUpdates()", "Web Service", "Web Service", ex.Message, i.ToString, False)
                Success = False
            End Try
        Next

        REM If there was a problem then report it, except under certain error circumstances
        If ErrorNo <> 1 Then
            CheckFree.ReportError(Me.Name, Me.Build, "CheckForUpdates()", "Web Service", "Web Service", ErrorDesc, SoftwareUri, False)
            Success = False
        End If

        CheckFree.Cursor(Cursors.Default)
        If Success And ErrorNo = 1 Then
            Return SoftwareUri
        Else
            Return SoftwareUri
        End If
    End Function

#End Region

End Class
