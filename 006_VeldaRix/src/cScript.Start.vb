' Members of cScript that 004 reads while it starts and opens its main window, under the names it
' reads them by; each is written from its callers or hands on to the member that does the work.
Partial Public Class cScript

    ''' <summary>
    ''' The program's folder under the user's application data (004: cPublic.ApplicationDataFolder
    ''' appends it), named as the registry key is: CompanyName\CleanName.
    ''' </summary>
    Public Function ApplicationDataFolder() As String
        Return CompanyName() & "\" & CleanName()
    End Function

    ''' <summary>
    ''' 004 calls this before it builds its screens. The project ships no GIS templates and no code
    ''' reads any, so there is nothing to prepare.
    ''' </summary>
    Public Sub PrepareGisTemplates()
    End Sub

    ''' <summary>The Help command (004's tools menu) opens the script's help (ShowHelp).</summary>
    Public Function HelpAvailable() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' The script keeps no exception log, offers no plug-in list and writes no log of its own, so
    ''' 004's tools menu leaves those commands out.
    ''' </summary>
    Public Function TraceDebugExecutable() As Boolean
        Return False
    End Function

    Public Function PlugInsEnabled() As Boolean
        Return False
    End Function

    Public Function LogEnabled() As Boolean
        Return False
    End Function

    ''' <summary>The caption of 004's error boxes and the name its error log entries start with.</summary>
    Public Function ErrorMessage() As String
        Return Name()
    End Function

    ''' <summary>004's Window menu offers the Google Earth tool when the script allows it.</summary>
    Public Function getServerBool() As Boolean
        Return ShowGoogleEarth()
    End Function

    ''' <summary>The product name in the My-Quo button's text and tooltip (004: frmMain.Translate).</summary>
    Public Function GetMyProductName() As String
        Return ProductName()
    End Function

    ''' <summary>004 places and shows its Google Maps window when the script allows the tool.</summary>
    Public Function Settings() As Boolean
        Return ShowGoogleEarth()
    End Function

End Class
