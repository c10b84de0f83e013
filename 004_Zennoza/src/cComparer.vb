''' <summary>
''' Sorts a list of the program's objects (loaded maps, child maps) by one of their members, named
''' by a string: a property, a field or a function without arguments, e.g. "Name" or "ZoomFactor".
''' An object that has no member of that name is compared as itself (its IComparable order; maps
''' sort by their menu path). SortOrder.Descending reverses the order.
''' </summary>
Public Class cComparer
    Implements IComparer

    Private mMemberName As String = ""
    Private mSortOrder As SortOrder = SortOrder.Ascending

    Public Sub New(ByVal MemberName As String, ByVal Order As SortOrder)
        mMemberName = MemberName
        mSortOrder = Order
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim Result As Integer = Comparer.Default.Compare(GetValue(x), GetValue(y))
        If mSortOrder = SortOrder.Descending Then Result = -Result
        Return Result
    End Function

    ''' <summary>
    ''' The value the object is sorted by: the named member's value, or the object itself when it
    ''' has no such member.
    ''' </summary>
    Private Function GetValue(ByVal o As Object) As Object
        If o Is Nothing Then Return Nothing
        Dim Flags As Reflection.BindingFlags = Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase
        Dim t As Type = o.GetType
        Dim p As Reflection.PropertyInfo = t.GetProperty(mMemberName, Flags, Nothing, Nothing, Type.EmptyTypes, Nothing)
        If p IsNot Nothing Then Return p.GetValue(o, Nothing)
        Dim f As Reflection.FieldInfo = t.GetField(mMemberName, Flags)
        If f IsNot Nothing Then Return f.GetValue(o)
        Dim m As Reflection.MethodInfo = t.GetMethod(mMemberName, Flags, Nothing, Type.EmptyTypes, Nothing)
        If m IsNot Nothing Then Return m.Invoke(o, Nothing)
        Return o
    End Function

End Class
