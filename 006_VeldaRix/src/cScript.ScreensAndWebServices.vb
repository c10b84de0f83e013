' Shows modal forms and builds web service clients for cScript, relying on late-bound calls on
' cRaOXpBmE8yQXJFo4sT.sD4BvBBETnLx0A1Hm3O.t9CBbhvfp5 whose member names are strings returned by
' mQe0fAI6Wy for computed integer keys. The Has… checks invert flags read from that object. The
' Show… routines switch its cursor around a dialog owned by a window it supplies. The two Create…
' functions each build one client once, attach any proxy that object returns, and report failure
' by a late-bound call rather than throwing.
Imports VeldaRix.com.braririo
Imports System.Threading

Partial Public Class cScript

    ''' <summary>
    ''' Cached client, Nothing until CreateWebServiceVaucher constructs it.
    ''' </summary>
    Private jccByZ06Ct As com.braririo.exchange.vaucher.Service
    ''' <summary>
    ''' Read from mExchangeWebServerTimeout on every access.
    ''' </summary>
    Private ReadOnly Property RfuBwgBKBn As Integer
        Get
            Return mExchangeWebServerTimeout
        End Get
    End Property

    ''' <summary>
    ''' Only the first case yields a one-element list. The other two listed values have empty
    ''' bodies, so they fall to Return Nothing just like any unmatched value, and callers must
    ''' handle Nothing.
    ''' </summary>
    Public Function GetSearchForRoutesPages() As ArrayList
        Select Case CallByName(CallByName(cRaOXpBmE8yQXJFo4sT.sD4BvBBETnLx0A1Hm3O.t9CBbhvfp5, kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy((Not 1765144728) Xor -1765145123), CallType.Get), kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy((-926891555 << 2) Xor 587400634), CallType.Get)
            Case kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy(-728478767 Xor -728480539)
                Return New ArrayList(New String() {kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy(1830579447 Xor 1830581259)})
            Case kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy(820619340 Xor 927933880 Xor 128352924)
            Case kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy(411967693 Xor 411971517)
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' True whenever the late-bound flag is not True, so a False flag means the screen should be
    ''' shown.
    ''' </summary>
    Public Function HasWelcomeScreen() As Boolean
        If CallByName(cRaOXpBmE8yQXJFo4sT.sD4BvBBETnLx0A1Hm3O.t9CBbhvfp5, kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy(-720266062 Xor -720270076), CallType.Get) = True Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Sub ShowWelcomeScreen()
        ' Sets the wait cursor before the modal dialog blocks. The matching call after Dispose
        ' restores the default cursor.
        CallByName(cRaOXpBmE8yQXJFo4sT.sD4BvBBETnLx0A1Hm3O.t9CBbhvfp5, kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy(1360463872 Xor 1360464364), CallType.Method, System.Windows.Forms.Cursors.WaitCursor)
        Dim oWelcomeScreen As New frmWelcomeScreen()
        oWelcomeScreen.Script = Me
        If oWelcomeScreen.ShowDialog(CType(CallByName(cRaOXpBmE8yQXJFo4sT.sD4BvBBETnLx0A1Hm3O.t9CBbhvfp5, kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy(235939573 Xor 235943057), CallType.Get), System.Windows.Forms.IWin32Window)) = System.Windows.Forms.DialogResult.OK Then
            ' An OK with an empty path runs nothing. RunScriptFile runs while the form still
            ' exists, before Dispose.
            If oWelcomeScreen.InstallerScriptFile <> "" Then
                RunScriptFile(oWelcomeScreen.InstallerScriptFile)
            End If
        End If
        oWelcomeScreen.Dispose()
        oWelcomeScreen = Nothing
        CallByName(cRaOXpBmE8yQXJFo4sT.sD4BvBBETnLx0A1Hm3O.t9CBbhvfp5, kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy(-714209204 Xor -714208864), CallType.Method, System.Windows.Forms.Cursors.Default)
    End Sub

    Public Function HasSpecialOffersScreen() As Boolean
        ' Same inverted test as HasWelcomeScreen, on a different flag.
        If CallByName(cRaOXpBmE8yQXJFo4sT.sD4BvBBETnLx0A1Hm3O.t9CBbhvfp5, kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy(1764313723 Xor 1764318157), CallType.Get) = True Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Sub ShowSpecialOffersScreen()
        CallByName(cRaOXpBmE8yQXJFo4sT.sD4BvBBETnLx0A1Hm3O.t9CBbhvfp5, kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy(235939573 Xor 235939609), CallType.Method, System.Windows.Forms.Cursors.WaitCursor)
        Dim oSpecialOffers As New frmSpecialOffers()
        ' The dialog result is ignored, and the form is disposed however it closed.
        oSpecialOffers.ShowDialog(CType(CallByName(cRaOXpBmE8yQXJFo4sT.sD4BvBBETnLx0A1Hm3O.t9CBbhvfp5, kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy((1410543247 << 1) Xor -1473884294), CallType.Get), System.Windows.Forms.IWin32Window))
        oSpecialOffers.Dispose()
        oSpecialOffers = Nothing
        CallByName(cRaOXpBmE8yQXJFo4sT.sD4BvBBETnLx0A1Hm3O.t9CBbhvfp5, kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy(-932189978 Xor 437591436 Xor -763693946), CallType.Method, System.Windows.Forms.Cursors.Default)
    End Sub

    Private Function CreateWebService(Optional ByVal bSilentMode As Boolean = False) As Boolean

        ' Reuses an existing client, so construction and proxy lookup happen only once.
        If gh6BJOMrBl IsNot Nothing Then
            Return True
        End If

        Try
            gh6BJOMrBl = New VeldaRix.com.braririo.exchange.QuoExchangeService()

            ' A Nothing result leaves the client's own proxy setting unchanged.
            Dim iwpMyWebProxy As System.Net.WebProxy = CType(CallByName(cRaOXpBmE8yQXJFo4sT.sD4BvBBETnLx0A1Hm3O.t9CBbhvfp5, kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy((-1980854581) Xor -1980853041), CallType.Get), System.Net.WebProxy)
            If iwpMyWebProxy IsNot Nothing Then
                gh6BJOMrBl.Proxy = iwpMyWebProxy
            End If

            Return True
        Catch e As Exception
            ' Reports through a late-bound method with this script's Name and Build, three fixed
            ' strings and the exception message. The last argument is Not bSilentMode, so silent
            ' callers pass False.
            CallByName(cRaOXpBmE8yQXJFo4sT.sD4BvBBETnLx0A1Hm3O.t9CBbhvfp5, kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy(-1591907039 Xor -1591909455), CallType.Method, Me.Name(), Me.Build(), kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy((878273909 << 5) Xor -1960009724), kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy(235939573 Xor 235945197), kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy((-1993396525 >> 6) Xor -31149451), e.Message, "", Not bSilentMode)
            Return False
        End Try
    End Function

    Private Function CreateWebServiceVaucher() As Boolean
        If jccByZ06Ct IsNot Nothing Then
            Return True
        End If

        Try
            jccByZ06Ct = New VeldaRix.com.braririo.exchange.vaucher.Service()
            ' Unlike CreateWebService, this client gets an explicit timeout from RfuBwgBKBn.
            jccByZ06Ct.Timeout = RfuBwgBKBn

            Dim iwpMyWebProxy As System.Net.WebProxy = CType(CallByName(cRaOXpBmE8yQXJFo4sT.sD4BvBBETnLx0A1Hm3O.t9CBbhvfp5, kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy((-409301503 + -1670230701) Xor -2079538864), CallType.Get), System.Net.WebProxy)
            If iwpMyWebProxy IsNot Nothing Then
                jccByZ06Ct.Proxy = iwpMyWebProxy
            End If

            Return True
        Catch e As Exception
            ' Same report as CreateWebService, but the last argument is always True because this
            ' function has no silent-mode parameter.
            CallByName(cRaOXpBmE8yQXJFo4sT.sD4BvBBETnLx0A1Hm3O.t9CBbhvfp5, kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy(417628533 Xor 417632229), CallType.Method, Me.Name(), Me.Build(), kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy(-977260573 Xor -977264313), kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy(1835305628 Xor 1835307168), kshuQKiEuh0UGgl9XSX.hOdQ9IiAT89ciHGZMKg.mQe0fAI6Wy((Not 678932022) Xor -678928633), e.Message, "", True)
            Return False
        End Try
    End Function
End Class 'cScript
