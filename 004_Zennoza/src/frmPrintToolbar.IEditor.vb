Partial Public Class frmPrintToolbar
    Implements IEditor

    Private Sub IEditor_PrepareEdit() Implements IEditor.PrepareEdit
        PrepareEdit()
    End Sub

    ''' <summary>
    ''' PrepareEdit leaves every edit command disabled in this window, so none reaches it.
    ''' </summary>
    Private Sub IEditor_DoEditAction(ByVal a As String) Implements IEditor.DoEditAction
    End Sub

End Class
