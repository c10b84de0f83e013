' Describes one database attribute: its type, display colour, search and null flags, a list of
' values, and a pending value with its SQL operator. It can be copied through ICloneable.
Imports System.Drawing

Public Class cDbAttribute
    Implements ICloneable
    Public Id As Integer
    Public Name As String
    Public VarType As String
    Public DisplayColor As Color
    Public UseSearch As Boolean
    Public AllowNull As Boolean
    Public Values As ArrayList
    Public NewValue As String
    Public SqlOperator As String

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim attr As New cDbAttribute
        attr.Id = Id
        attr.Name = Name
        attr.VarType = VarType
        attr.DisplayColor = DisplayColor
        attr.UseSearch = UseSearch
        attr.AllowNull = AllowNull
        ' ArrayList.Clone is shallow, so the copy gets its own list, but the elements are shared
        ' with the original. A Nothing list stays Nothing.
        If Not Values Is Nothing Then attr.Values = Values.Clone
        attr.NewValue = NewValue
        attr.SqlOperator = SqlOperator
        Return attr
    End Function
End Class
