''' <summary>
''' What the host tells plug-ins about one loaded map (GetLoadedMaps): its name, key and whether
''' it is shown.
''' </summary>
Public Class cMapInfo
    Public Name As String = Nothing
    Public Key As String = Nothing
    Public Visible As Boolean = False
    Sub New(iName As String, iKey As String, iVisible As Boolean)
        Name = iName
        Key = iKey
        Visible = iVisible
    End Sub
End Class
