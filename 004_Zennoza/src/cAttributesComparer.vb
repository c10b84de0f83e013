' Orders attribute lists by their Name using a case-insensitive comparer, for both generic and
' non-generic sorting APIs. The non-generic entry point casts its arguments and passes them to the
' typed one.
Imports System.Collections.Generic

Class cAttributesComparer
    Implements IComparer(Of cAttributesList), System.Collections.IComparer

    ' Case insensitive comparer.
    Dim listComparer As New cCaseInsensitiveComparer()

    ''' <summary>
    ''' CType throws InvalidCastException when either argument is not a cAttributesList.
    ''' </summary>
    Private Function IComparer_Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim fiX As cAttributesList = CType(x, cAttributesList)
        Dim fiY As cAttributesList = CType(y, cAttributesList)

        Return Compare(fiX, fiY)
    End Function

    Public Function Compare(x As cAttributesList, y As cAttributesList) As Integer Implements IComparer(Of cAttributesList).Compare
        Return listComparer.Compare(x.Name, y.Name)
    End Function
End Class
