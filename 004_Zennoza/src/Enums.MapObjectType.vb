Partial Public Class Enums

    ''' <summary>
    ''' The map object types by the names of their preset files (cMapObject.LoadDefaultProperties,
    ''' SaveDefaultProperties, ...): a route's is "Route", a track's "Track".
    ''' </summary>
    Public Class MapObjectType
        Public Const Wpts As String = "Wpts"
    End Class

End Class
