Partial Public Class frmQuickDistance
    Implements IMapExplorer
    Implements IEditor

    ''' <summary>
    ''' Passes each mouse message from the map to the form's own MapMessage, casting MouseInfo to
    ''' DravaRex.MouseInfo, so any other object type fails the cast here.
    ''' </summary>
    Private Sub IMapExplorer_MapMessage(ByVal MouseAction As Integer, ByVal MouseButton As MouseButtons, ByVal MouseInfo As Object, ByVal g As System.Drawing.Graphics) Implements IMapExplorer.MapMessage
        MapMessage(MouseAction, MouseButton, CType(MouseInfo, DravaRex.MouseInfo), g)
    End Sub

    ''' <summary>
    ''' The map reads the form's drawing state through this, taken from the form's IsDrawingActive.
    ''' </summary>
    Private Function IMapExplorer_IsDrawingActive() As Boolean Implements IMapExplorer.IsDrawingActive
        Return IsDrawingActive()
    End Function

    ''' <summary>
    ''' Of the two IEditor members, only this one does work; it hands over to the form's
    ''' PrepareEdit.
    ''' </summary>
    Private Sub IEditor_PrepareEdit() Implements IEditor.PrepareEdit
        PrepareEdit()
    End Sub

    ''' <summary>
    ''' PrepareEdit leaves every edit command disabled in this window, so none reaches it.
    ''' </summary>
    Private Sub IEditor_DoEditAction(ByVal a As String) Implements IEditor.DoEditAction
    End Sub

End Class
