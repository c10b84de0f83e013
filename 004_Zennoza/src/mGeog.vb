Option Strict Off
Option Explicit On

''' <summary>Names and values that frmMain.ProcessKeyborad passes on for the map's keys.</summary>
Public NotInheritable Class mGeog
    ''' <summary>The Name of the explorer's project tree (the edit control whose node F2 renames).</summary>
    Public Const tvText As String = "treeProject"
    ''' <summary>The system message sent when custom zoom is switched off (value: CustomZoom).</summary>
    Public Const Custom_Zooms As String = "CustomZoom"
    ''' <summary>The directions of cPublic.MoveMap.</summary>
    Public Enum MoveMapDirection
        mdLeft = 1
        mdRight = 2
        mdUp = 3
        mdDown = 4
    End Enum
End Class
