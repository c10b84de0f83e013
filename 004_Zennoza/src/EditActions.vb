''' <summary>The undo and redo commands of cEdit.Action, as the explorer's history buttons send them.</summary>
Public Class EditActions
    Public Const Undo As String = Enums.EditTypes.Undo
    Public Const Redo As String = Enums.EditTypes.Redo
End Class
