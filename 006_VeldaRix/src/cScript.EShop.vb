' Sends the user to a web shop by asking the exchange web service for a URL and opening it.
' RunEShop requests the plain shop URL, while RunEShopEx first passes a product string to
' AddToCart and opens the URL it returns. Both methods follow the same order: set the wait cursor
' and status text, set up the wait display, create the service, retry the call, check the result,
' open the URL or show an error box, then reset the status and cursor.
Partial Public Class cScript
    Private ReadOnly Property oExchangeService As com.braririo.exchange.QuoExchangeService
        Get
            Return gh6BJOMrBl
        End Get
    End Property
    ''' <summary>
    ''' Both methods use this value as the retry limit, taken from mExchangeTimeout.
    ''' </summary>
    Private ReadOnly Property nRetryCount As Integer
        Get
            Return mExchangeTimeout
        End Get
    End Property

    Public Sub RunEShop()

        cHost.SetCursor(Cursors.WaitCursor)

        cHost.Show(cHost.i18n(1044))

        cHost.WaitOptions(0, nRetryCount, 0)

        Dim sResult As String = ""
        Dim bDone As Boolean = False
        ' Nothing converts to 0 for an Integer. A run counts as failed unless the service sets
        ' this to 1, as when every attempt throws.
        Dim nErrorCode As Integer = Nothing
        Dim sErrorText As String = ""

        If CreateWebService(False) Then

            ' The first call that doesn't throw ends the loop. If nRetryCount is 0 or less, no
            ' call is made and the failure path runs.
            For i = 1 To nRetryCount
                Try
                    sResult = oExchangeService.EShopURL(cHost.Session.SessionId, nErrorCode, sErrorText)
                    bDone = True
                    Exit For
                Catch ex As Exception
                    cHost.QuoLogError(Name(), Build(), "Error qws wait", "EShopURL", "", ex.Message, i.ToString, False)
                    bDone = False
                End Try
                ' Reached only after a failed attempt, because a successful call has already left
                ' the loop.
                cHost.Wait.Attempt = i
            Next

            If nErrorCode <> 1 Then
                cHost.QuoLogError(Name(), Build(), "Error qws wait", "EShopURL", "", sErrorText, sResult, False)
                bDone = False
            End If

            If sResult = "" Then
                cHost.QuoLogError(Name(), Build(), "Error qws wait", "EShopURL", "", "", "", False)
                bDone = False
            End If

            ' A failure flagged by either check above stops the URL from opening, even if an
            ' earlier attempt succeeded.
            If sResult <> "" And bDone = True And nErrorCode = 1 Then
                Try
                    cHost.OpenUrl(sResult)
                    bDone = True
                Catch ex As Exception
                    cHost.QuoLogError(Name(), Build(), "Error qws wait", "EShopURL", "", ex.Message, sResult, False)
                    bDone = False
                End Try
            End If

            ' The error box appears only once the service has been created; if CreateWebService
            ' returns False, nothing is shown.
            If bDone = False Then
                MessageBox.Show(CStr(cHost.i18n(1042)), CStr(Name() + cHost.i18n(1043)), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        End If

        ' Runs whatever the outcome, clearing the wait display and status text.
        cHost.WaitOptions(0, 0, 0, True)
        cHost.Show("", True)

        cHost.SetCursor(Cursors.Default)

    End Sub

    ''' <summary>
    ''' Unlike RunEShop, this reports success to the caller. It returns True only if the service
    ''' returned error code 1 and a non-empty URL, and that URL opened.
    ''' </summary>
    Public Function RunEShopEx(ProductArray As String) As Boolean

        cHost.SetCursor(Cursors.WaitCursor)

        cHost.Show(cHost.i18n(1044))

        cHost.WaitOptions(0, nRetryCount, 0)

        Dim sResult As String = ""
        Dim bDone As Boolean = False
        Dim nErrorCode As Integer = Nothing
        Dim sErrorText As String = ""

        If CreateWebService(False) Then

            For i = 1 To nRetryCount
                Try
                    sResult = oExchangeService.AddToCart(ProductArray, cHost.Session.SessionId, nErrorCode, sErrorText)
                    bDone = True
                    Exit For
                Catch ex As Exception
                    cHost.QuoLogError(Name(), Build(), "Error qws wait", "AddToCart", "", ex.Message, i.ToString, False)
                    bDone = False
                End Try
                cHost.Wait.Attempt = i
            Next

            If nErrorCode <> 1 Then
                cHost.QuoLogError(Name(), Build(), "Error qws wait", "AddToCart", "", sErrorText, sResult, False)
                bDone = False
            End If

            If sResult = "" Then
                cHost.QuoLogError(Name(), Build(), "Error qws wait", "AddToCart", "", "", "", False)
                bDone = False
            End If

            If sResult <> "" And bDone = True And nErrorCode = 1 Then
                Try
                    cHost.OpenUrl(sResult)
                    bDone = True
                Catch ex As Exception
                    cHost.QuoLogError(Name(), Build(), "Error qws wait", "AddToCart", "", ex.Message, sResult, False)
                    bDone = False
                End Try
            End If

            If bDone = False Then
                MessageBox.Show(CStr(cHost.i18n(1042)), CStr(Name() + cHost.i18n(1043)), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        End If

        cHost.WaitOptions(0, 0, 0, True)
        cHost.Show("", True)

        cHost.SetCursor(Cursors.Default)

        ' Stays False without any message box when CreateWebService fails.
        Return bDone

    End Function

End Class
