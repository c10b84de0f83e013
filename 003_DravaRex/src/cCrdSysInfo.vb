''' <summary>
''' Holds an id and three names. New stores 0 into the String Id, where it becomes the text "0".
''' Dispose clears all four fields, and ToString returns Name.
''' </summary>
Public Class cCrdSysInfo
    Public Id As String = Nothing
    Public Name As String = Nothing
    Public NameX As String = Nothing
    Public NameY As String = Nothing
    Sub New()
        Id = 0
        Name = ""
        NameX = ""
        NameY = ""
    End Sub
    Public Sub Dispose()
        Id = Nothing
        Name = Nothing
        NameX = Nothing
        NameY = Nothing
    End Sub
    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class
