' Members of cScript that 004's preferences, live GPS, account (MyQuo) and GPX exchange windows read, under
' the names they read them by; each hands on to the member that holds the value.
Partial Public Class cScript

    ''' <summary>Preferences: the Quo 1.x maps group shows only where the 1.x maps can be used.</summary>
    Public Function IsDVD() As Boolean
        Return ShowUseMapsBrasator1x()
    End Function

    ''' <summary>The account window's name (frmMyQuo's title and texts 1392, 1393, 1401).</summary>
    Public Function MyQuo() As String
        Return GetMyProductName()
    End Function

    Public Function ReadMe() As String
        Return GetMyProductName()
    End Function

    ''' <summary>The first part of message box captions.</summary>
    Public Function GetLogo() As String
        Return Title()
    End Function

    Public Function [Error]() As String
        Return Title()
    End Function

    ''' <summary>The account's sign-in name and password for the GPX exchange (frmExplorer).</summary>
    Public Function Path() As String
        Return GetActEmail()
    End Function

    Public Function User() As String
        Return GetActPassword()
    End Function

    ''' <summary>The log entries' second field, as Version.</summary>
    Public Function DeviceId() As String
        Return Build()
    End Function

End Class
