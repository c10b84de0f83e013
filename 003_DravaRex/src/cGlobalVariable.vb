''' <summary>
''' Pairs a string key with an object value, both set by the constructor; Dispose clears both.
''' </summary>
Public Class cGlobalVariable
    Public Key As String = Nothing
    Public Value As Object = Nothing
    Sub New(iKey As String, iValue As Object)
        Key = iKey
        Value = iValue
    End Sub
    Public Sub Dispose()
        Key = Nothing
        Value = Nothing
    End Sub
End Class
