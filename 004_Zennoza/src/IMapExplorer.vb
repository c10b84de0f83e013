''' <summary>
''' A window of the program that takes the map's mouse messages: frmMain.SendMapMessage hands each
''' mouse action on the map to the owned forms that set ReceiveMapMessages, and asks them whether
''' they are drawing.
''' </summary>
Public Interface IMapExplorer

    ''' <summary>
    ''' MouseAction is one of cQWinMapMessage (1 mouse down, 2 mouse move, 3 mouse up); MouseInfo is
    ''' the map's DravaRex.MouseInfo at that moment; g draws on the real-time layer (Nothing on mouse
    ''' down).
    ''' </summary>
    Sub MapMessage(ByVal MouseAction As Integer, ByVal MouseButton As MouseButtons, ByVal MouseInfo As Object, ByVal g As System.Drawing.Graphics)

    Function IsDrawingActive() As Boolean

End Interface
