''' <summary>
''' Pairs a display name with an arbitrary payload; ToString returns the name, so list controls show
''' the name.
''' </summary>
Public Class cListItem
    Public Name As String
    Public ItemData As Object

    Public Sub New(ByVal iName As String, ByVal iItemData As Object)
        Name = iName
        ItemData = iItemData
    End Sub

    Public Overrides Function ToString() As String
        Return Name
    End Function

End Class
