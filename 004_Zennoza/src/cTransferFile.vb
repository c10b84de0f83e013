''' <summary>
''' One map file to be copied to the mobile device: the source path, and the destination in the map
''' set's folder under the device's map path, with the same file name. EncPass is the password of
''' an encrypted map file ("" when it is not encrypted).
''' </summary>
Public Class cTransferFile

    Public Src As String = ""
    Public Dst As String = ""
    Public EncPass As String = ""

    ''' <summary>
    ''' E.g. Src "C:\maps\alps\t1.qms", DstRoot "E:\QuoMobile\Maps", Folder "alps" gives Dst
    ''' "E:\QuoMobile\Maps\alps\t1.qms".
    ''' </summary>
    Public Sub New(ByVal Src As String, ByVal DstRoot As String, ByVal Folder As String, ByVal EncPass As String)
        Me.Src = Src
        Me.Dst = IO.Path.Combine(IO.Path.Combine(DstRoot, Folder), IO.Path.GetFileName(Src))
        Me.EncPass = EncPass
    End Sub

End Class
