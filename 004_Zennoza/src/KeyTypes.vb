''' <summary>Key values with a meaning of their own: None is the mini-map key when no mini-map is chosen.</summary>
Public Class KeyTypes
    Public Const None As String = "None"
End Class
