''' <summary>
''' The mouse action that picMap_MouseUp hands to the tool windows, under its name there; the same
''' value as cQWinMapMessage.QWinMapMouseUp.
''' </summary>
Public Enum SystemMessageType
    MouseUp = cQWinMapMessage.QWinMapMouseUp
End Enum
