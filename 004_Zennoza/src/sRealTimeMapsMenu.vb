''' <summary>
''' One entry of frmMain.RealTimeMapsMenu: a key of the maps menu (a menu level or a map) and its
''' menu command. A value type, so each Add to the list keeps its own copy.
''' </summary>
Public Structure sRealTimeMapsMenu
    Public Key As String
    Public mc As Crownwood.DotNetMagic.Menus.MenuCommand
End Structure
