''' <summary>
''' Named values of the program, reached as Enums.X.Y.
''' </summary>
Partial Public Class Enums

    ''' <summary>
    ''' The edit commands that cEdit.Action carries out or hands to the window holding the edit
    ''' control (frmMain's toolbar sends "undo" and "redo").
    ''' </summary>
    Public Class EditTypes
        Public Const Undo As String = "undo"
        Public Const Redo As String = "redo"
        Public Const Cut As String = "cut"
        Public Const Copy As String = "copy"
        Public Const Paste As String = "paste"
        Public Const Delete As String = "delete"
    End Class

End Class
