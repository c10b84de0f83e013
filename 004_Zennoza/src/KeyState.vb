Option Strict Off
Option Explicit On

''' <summary>
''' GetAsyncKeyState without user32 (the Declare of QuoModules.modPublic): a negative result means the key
''' is down. Mouse buttons are read from Control.MouseButtons, Shift, Ctrl and Alt from Control.ModifierKeys;
''' any other key is down from its key-down message to its key-up message, as this application's message
''' loop sees them (a message filter, added on the first call).
''' </summary>
Public Module modKeyState

    Private ReadOnly KeysDown As New HashSet(Of Keys)
    Private Filter As KeyMessageFilter

    Public Function GetAsyncKeyState(ByVal vKey As Keys) As Short
        Dim Down As Boolean
        Select Case vKey
            Case Keys.LButton : Down = (Control.MouseButtons And MouseButtons.Left) <> 0
            Case Keys.RButton : Down = (Control.MouseButtons And MouseButtons.Right) <> 0
            Case Keys.MButton : Down = (Control.MouseButtons And MouseButtons.Middle) <> 0
            Case Keys.ShiftKey, Keys.LShiftKey, Keys.RShiftKey : Down = (Control.ModifierKeys And Keys.Shift) <> 0
            Case Keys.ControlKey, Keys.LControlKey, Keys.RControlKey : Down = (Control.ModifierKeys And Keys.Control) <> 0
            Case Keys.Menu, Keys.LMenu, Keys.RMenu : Down = (Control.ModifierKeys And Keys.Alt) <> 0
            Case Else
                If Filter Is Nothing Then
                    Filter = New KeyMessageFilter
                    Application.AddMessageFilter(Filter)
                End If
                SyncLock KeysDown
                    Down = KeysDown.Contains(vKey And Keys.KeyCode)
                End SyncLock
        End Select
        Return If(Down, Short.MinValue, 0S)
    End Function

    Private Class KeyMessageFilter
        Implements IMessageFilter

        Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
            Select Case m.Msg
                Case &H100, &H104 'WM_KEYDOWN, WM_SYSKEYDOWN
                    SyncLock KeysDown
                        KeysDown.Add(CType(m.WParam.ToInt32, Keys) And Keys.KeyCode)
                    End SyncLock
                Case &H101, &H105 'WM_KEYUP, WM_SYSKEYUP
                    SyncLock KeysDown
                        KeysDown.Remove(CType(m.WParam.ToInt32, Keys) And Keys.KeyCode)
                    End SyncLock
            End Select
            Return False
        End Function
    End Class

End Module
