Option Strict Off
Option Explicit On

''' <summary>
''' The message types that frmMain.SendSystemMessage passes to the open windows and that their
''' SystemMessage handlers (frmAdvancedPrint, frmQuickDistance) select on.
''' </summary>
Public NotInheritable Class SystemMessages
    ''' <summary>Sent by cPublic when the map changes (cPublic.MainPopupMenuAndStructures).</summary>
    Public Const MapChanged As String = "Map changed."
    Public Const ProjectClosing As String = "ProjectClosing"
    Public Const SystemLanguageChanged As String = "LanguageChanged"
    Public Const SystemAppGroupAccepted As String = "AppGroupAccepted"
    Public Const SystemAppGroupRejected As String = "AppGroupRejected"
End Class
