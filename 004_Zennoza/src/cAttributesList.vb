''' <summary>
''' A named list of attributes; cAttributesComparer sorts such lists by Name, ignoring case.
''' </summary>
Public Class cAttributesList
    Inherits ArrayList
    Public Name As String = ""
End Class
