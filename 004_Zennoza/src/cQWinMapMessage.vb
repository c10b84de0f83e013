''' <summary>
''' The mouse actions on the map that frmMain.SendMapMessage hands to the tool windows; their
''' MapMessage handles 1 (button down), 2 (mouse move, drawing on the real-time layer) and 3
''' (button up).
''' </summary>
Public Enum cQWinMapMessage
    QWinMapMouseDown = 1
    QWinMapMouseMove = 2
    QWinMapMouseUp = 3
End Enum
