''' <summary>
''' One command that a child window (a plug-in form) offers for the map's right-click menu through
''' its GetMenuCmds: the text shown, the id sent back to its DoMenuCmd, an image and the check mark.
''' </summary>
Public Class cMenuCmdInfo
    Public Id As String = ""
    Public Name As String = ""
    Public Img As Image = Nothing
    Public Checked As Boolean = False
End Class
