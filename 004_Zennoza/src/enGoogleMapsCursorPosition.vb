''' <summary>
''' Where the mouse is as frmGoogleMaps sees it: over its Google map, or not (Invalid).
''' </summary>
Public Enum enGoogleMapsCursorPosition
    Invalid = 0
    GoogleMap = 1
End Enum
