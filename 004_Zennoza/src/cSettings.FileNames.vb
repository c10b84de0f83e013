Partial Public Class cSettings

    ''' <summary>
    ''' The settings files in the application data folder: the preferences (Load, Save), each
    ''' window's position (form name + WINFILE) and each window's extra lists (form name +
    ''' WINSETTINGSEXFILE).
    ''' </summary>
    Public Const APPSETTINGSFILE As String = "\Settings.xml"
    Public Const WINFILE As String = ".window.xml"
    Public Const WINSETTINGSEXFILE As String = ".windowex.dat"

End Class
