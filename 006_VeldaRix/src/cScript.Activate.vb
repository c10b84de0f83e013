' Activates this script's license against a remote exchange service and stores the result on disk.
' First it checks Data and whether an update is pending, then calls the service's Activate up to a
' configured number of times. It validates the returned bytes, writes them to a file, and reloads
' that file through ReadActivation. The outcome is judged by ValidSession, after which
' ActivateQuoMobileXT and GetSubscription run in that order. When not in silent mode, UI state set
' on a shared object at the start is restored at the end.
Partial Public Class cScript
    ''' <summary>
    ''' Service proxy used by the retry loop; if it is still Nothing there, each attempt throws, is
    ''' caught and is logged as a failed attempt.
    ''' </summary>
    Private gh6BJOMrBl As com.braririo.exchange.QuoExchangeService
    ''' <summary>
    ''' Serves both as the number of activation attempts and as an argument to the progress call
    ''' before the loop; zero or less means the loop never runs.
    ''' </summary>
    Private ReadOnly Property BEBBD2Zewm As Int32
        Get
            Return mExchangeTimeout
        End Get
    End Property
    ''' <summary>
    ''' Read right after ReadActivation, so it reflects whether the freshly written activation file
    ''' was accepted.
    ''' </summary>
    Private ReadOnly Property sbKBYjfgMP As Boolean
        Get
            Return ValidSession
        End Get
    End Property
    ''' <summary>
    ''' Returns True only if the server reports error number 1, the bytes pass CheckActivation and
    ''' reload into a valid session, and the later XT and subscription steps (where they run) also
    ''' succeed.
    ''' </summary>
    Public Function Activate(ByVal Email As String, ByVal Password As String, ByVal DeviceName As String, ByVal Key As String, ByVal Data As String, Optional ByVal bSilentMode As Boolean = False) As Boolean

        ' Data must equal one fixed looked-up string; this and the update check return before any
        ' UI state is changed, so nothing needs restoring.
        If Not (Data = kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy((-616157277) Xor (-616159827))) Then
            Return False
        End If

        ' Any non-empty update result blocks activation.
        If Not (CheckForUpdateVersion() = "") Then
            MessageBox.Show(kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy((Not 2107439617) Xor (-2107435154)))
            Return False
        End If

        If Not (bSilentMode) Then
            ' The wait cursor set here is reset to Cursors.Default in the cleanup block at the
            ' end.
            CallByName(cRaOXpBmE8yQXJFo4sT.sD4BvBBETnLx0A1Hm3O.t9CBbhvfp5, kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy((Not 2107439617) Xor (-2107440110)), CallType.Method, Cursors.WaitCursor)
            CallByName(cRaOXpBmE8yQXJFo4sT.sD4BvBBETnLx0A1Hm3O.t9CBbhvfp5, kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy((-270217230) Xor (-270220690)), CallType.Method, CallByName(cRaOXpBmE8yQXJFo4sT.sD4BvBBETnLx0A1Hm3O.t9CBbhvfp5, kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy(1628750722 Xor 1628750222), CallType.Get, 1049))
            ' The arguments 0, the attempt count and 0 pair with the per-attempt assignment of i
            ' inside the loop.
            CallByName(cRaOXpBmE8yQXJFo4sT.sD4BvBBETnLx0A1Hm3O.t9CBbhvfp5, kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy(1939587822 Xor 1939591672), CallType.Method, 0, BEBBD2Zewm, 0)
        End If

        Dim ActivationSuccess As Boolean = False

        Dim bWebSuccess As Boolean = False
        Dim iErrorNumber As Int32 = 0
        Dim strErrorMessage As String = ""
        ' Default message id for the error box; replaced by 1157, 1158 or 1159 only when the
        ' server message matches one of three known strings.
        Dim iMessageId As Int32 = 1142

        ' If the service cannot be created, every step below is skipped and False is returned
        ' after the UI cleanup.
        If CreateWebService(bSilentMode) Then

            ' The computer id is sent in the MAC address argument of the service call.
            Dim sMacAddress As String = GetComputerId()
            Dim ActivateResults As Byte() = Nothing
            Dim i As Int32

            '/// Attempt to activate
            For i = 1 To BEBBD2Zewm
                Try
                    ' Reset on each attempt so that if every attempt throws, iErrorNumber is left
                    ' at 0 and the failure branch below runs.
                    iErrorNumber = 0
                    strErrorMessage = ""
                    ' The error number and message are read after the loop, where 1 is treated as
                    ' success and anything else as a rejection.
                    ActivateResults = gh6BJOMrBl.Activate(Email, Password, DeviceName, sMacAddress, Distributor(), "", Key, CStr(CallByName(CallByName(cRaOXpBmE8yQXJFo4sT.sD4BvBBETnLx0A1Hm3O.t9CBbhvfp5, kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy((-841857362) Xor (-841858028)), CallType.Get), kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy(922078312 Xor 922078886), CallType.Get)), iErrorNumber, strErrorMessage)
                    bWebSuccess = True
                    ' Leaves on the first call that returns without throwing, even if the server
                    ' rejected the request, so a rejection is never retried.
                    Exit For
                Catch ex As Exception
                    ' Logs the exception message with the attempt number before the next try.
                    CallByName(cRaOXpBmE8yQXJFo4sT.sD4BvBBETnLx0A1Hm3O.t9CBbhvfp5, kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy(337008836 Xor 337008212), CallType.Method, Name(), Build(), kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy(1276933522 Xor 1276934966), kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy((Not 678932022) Xor (-678935809)), kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy((Not (-606713422)) Xor 606713987), ex.Message, i.ToString, False)
                    bWebSuccess = False
                End Try
                ' Exit For skips this line, so it runs only after a failed attempt; for example,
                ' with three allowed attempts where the second succeeds, it is set once, to 1.
                CallByName(CallByName(cRaOXpBmE8yQXJFo4sT.sD4BvBBETnLx0A1Hm3O.t9CBbhvfp5, kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy((-34120042) Xor (-34124324)), CallType.Get), kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy((-270217230) Xor (-270213972)), CallType.Let, i)
            Next

            '/// Web Service failed
            If Not (iErrorNumber = 1) Then
                ' Runs for any error number other than 1, including 0 when every attempt threw.
                CallByName(cRaOXpBmE8yQXJFo4sT.sD4BvBBETnLx0A1Hm3O.t9CBbhvfp5, kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy(1102244115 Xor 1102243715), CallType.Method, Name(), Build(), kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy((-1017485109) Xor (-1017485713)), kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy(72375881 Xor 72371583), kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy((-1495832425) Xor (-1495827461)), strErrorMessage, "", False)

                ' Exact string comparisons; any other message keeps the current id, 1142.
                If (strErrorMessage = kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy((-34120042) Xor (-34124318))) Then
                    iMessageId = 1157
                ElseIf (strErrorMessage = kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy(((-1106762902) >> 4) Xor (-69168746))) Then
                    iMessageId = 1158
                ElseIf (strErrorMessage = kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy((-841857362) Xor (-841853626))) Then
                    iMessageId = 1159
                End If

                bWebSuccess = False
            End If

            ' Checked apart from the error number, so a null result is logged even when the error
            ' branch above has already logged.
            If (ActivateResults Is Nothing) Then
                '/// Failed to download
                CallByName(cRaOXpBmE8yQXJFo4sT.sD4BvBBETnLx0A1Hm3O.t9CBbhvfp5, kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy((-775798414) Xor (-775794718)), CallType.Method, Name(), Build(), kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy(1541378356 Xor 1541382032), kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy(72375881 Xor 72371583), kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy((-1171617091) Xor (-1171611991)), kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy((Not (-784332254)) Xor 784327105), "", False)
                bWebSuccess = False
            End If

            ' Both conditions are needed: a call that returned without error but with an error
            ' number other than 1 is still a failure.
            If (bWebSuccess And (iErrorNumber = 1)) Then
                ' Validation happens before anything touches disk, so a rejected payload leaves
                ' any existing activation file alone.
                If CheckActivation(ActivateResults) = True Then

                    '/// Blowout all old activations
                    Dim strFileName As String = CallByName(cRaOXpBmE8yQXJFo4sT.sD4BvBBETnLx0A1Hm3O.t9CBbhvfp5, kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy((Not 1719942350) Xor (-1719937167)), CallType.Get) + kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy((-1171259002) Xor (-1171255722)) + CleanName() + kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy(820619340 Xor 927933880 Xor 128352290)
                    Try
                        ' Delete failures are ignored; if the file stays locked, the write below
                        ' throws and that failure is logged instead.
                        If (IO.File.Exists(strFileName)) Then
                            IO.File.Delete(strFileName)
                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        IO.File.WriteAllBytes(strFileName, ActivateResults)
                        ' Reloads from the file just written, so the session check tests what was
                        ' persisted rather than the bytes in memory.
                        ReadActivation()
                        If True = sbKBYjfgMP Then
                            bWebSuccess = True
                            ActivationSuccess = True
                        Else
                            CallByName(cRaOXpBmE8yQXJFo4sT.sD4BvBBETnLx0A1Hm3O.t9CBbhvfp5, kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy((-2076775621) Xor (-2076777045)), CallType.Method, Name(), Build(), kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy((420311558 - (-1140682762)) Xor 1560997044), kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy((665775410 >> 5) Xor 20800607), kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy((-616157277) Xor (-616154163)), strErrorMessage, "", False)
                            bWebSuccess = False
                            ActivationSuccess = False
                        End If
                    Catch ex As Exception
                        CallByName(cRaOXpBmE8yQXJFo4sT.sD4BvBBETnLx0A1Hm3O.t9CBbhvfp5, kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy((1840891698 << 6) Xor 1852949008), CallType.Method, Name(), Build(), kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy((-786733820) Xor (-786732128)), kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy((-1239678294) Xor (-1239674468)), kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy(((-674197693) << 2) Xor 1598171514), ex.Message, "", False)
                        bWebSuccess = False
                        ActivationSuccess = False
                    End Try
                Else
                    CallByName(cRaOXpBmE8yQXJFo4sT.sD4BvBBETnLx0A1Hm3O.t9CBbhvfp5, kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy((-1239678294) Xor (-1239675846)), CallType.Method, Name(), Build(), kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy((-270217230) Xor (-270220970)), kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy((-1355733098) Xor (-1355729760)), kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy(((-579193072) << 3) Xor (-338580226)), kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy(2075174614 Xor 2075177552), strErrorMessage, False)
                    bWebSuccess = False
                    ActivationSuccess = False
                End If
            End If

            '/// Now try under XT
            If (bWebSuccess) Then
                ' Only reached when the activation file reloaded into a valid session.
                Dim strNewLicense As String = CStr(CallByName(cRaOXpBmE8yQXJFo4sT.sD4BvBBETnLx0A1Hm3O.t9CBbhvfp5, kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy((-700219694) Xor (-700224900)), CallType.Get))


                ' With an empty license the XT step is skipped and ActivationSuccess stays True,
                ' so GetSubscription still runs.
                If Not (strNewLicense = "") Then
                    ' This result overwrites the earlier success; False here skips the
                    ' subscription step.
                    ActivationSuccess = ActivateQuoMobileXT(Email, Password, Key, Data, strNewLicense, bSilentMode)
                End If
                If (ActivationSuccess) Then
                    ActivationSuccess = GetSubscription(Email, Password, Key, Data, bSilentMode)
                End If

            Else
                If Not (bSilentMode) Then
                    ' Body text is looked up by iMessageId; the caption is Name() followed by the
                    ' text for id 1143.
                    MessageBox.Show(CStr(CallByName(cRaOXpBmE8yQXJFo4sT.sD4BvBBETnLx0A1Hm3O.t9CBbhvfp5, kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy((-616157277) Xor (-616157777)), CallType.Get, iMessageId)), CStr(Name() + CallByName(cRaOXpBmE8yQXJFo4sT.sD4BvBBETnLx0A1Hm3O.t9CBbhvfp5, kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy(1136257354 Xor 1136257862), CallType.Get, 1143)), MessageBoxButtons.OK, MessageBoxIcon.Hand)
                End If
            End If
        End If


        ' Runs on every path that got past the two early returns, restoring the UI state changed
        ' at the start.
        If Not (bSilentMode) Then
            CallByName(cRaOXpBmE8yQXJFo4sT.sD4BvBBETnLx0A1Hm3O.t9CBbhvfp5, kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy(1740954009 Xor 1740950159), CallType.Method, 0, 0, 0, True)
            CallByName(cRaOXpBmE8yQXJFo4sT.sD4BvBBETnLx0A1Hm3O.t9CBbhvfp5, kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy(417628533 Xor 417631465), CallType.Method, "", True)
            CallByName(cRaOXpBmE8yQXJFo4sT.sD4BvBBETnLx0A1Hm3O.t9CBbhvfp5, kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy((-636227469) Xor (-636227169)), CallType.Method, Cursors.Default)
        End If

        ' False on any failed step; each failure has already been logged, and a message was shown
        ' for service failures unless silent.
        Return ActivationSuccess

    End Function
End Class
