' Stand-ins for the hidden-string decoders that cScript.Activate, .ScreensAndWebServices and
' .MobileSubscription call. They decode nothing: every call returns an empty string, whatever its
' arguments. No hidden text is recovered here. What rests on them (and so does not run as written):
' the host member names passed to CallByName in cScript.Activate (Activate) and
' cScript.ScreensAndWebServices (GetSearchForRoutesPages, HasWelcomeScreen, ShowWelcomeScreen,
' HasSpecialOffersScreen, ShowSpecialOffersScreen, CreateWebService, CreateWebServiceVaucher), the
' texts compared and logged there and in cScript.MobileSubscription, the file names built in
' cScript.Activate and .MobileSubscription, and the separator in modGlobals.GetResourceStream.

Friend NotInheritable Class kshuQKiEuh0UGgl9XSX

    Friend NotInheritable Class hOdQ9IiAT89ciHGZMKg

        ''' <summary>
        ''' Decodes nothing: always "".
        ''' </summary>
        Friend Shared Function mQe0fAI6Wy(ByVal Index As Integer) As String
            Return ""
        End Function

    End Class

End Class

Friend Module HiddenStrings

    ''' <summary>
    ''' Decodes nothing: always "".
    ''' </summary>
    Friend Function EMsK4HxZIOzuProKH1F8(ByVal Data As Object, ByVal Key As Integer) As String
        Return ""
    End Function

End Module
