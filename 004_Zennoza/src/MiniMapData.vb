''' <summary>
''' The mini-map shown in the explorer: its image and the extent that the image covers, in the
''' coordinate system CrdSysId of the map it comes from (cMap.GetNavigator fills XMin, YMin, XMax,
''' YMax). A value type, so the explorer's field is usable before a mini-map is loaded.
''' </summary>
Public Structure MiniMapData
    Public bmp As Bitmap
    Public CrdSysId As Integer
    Public XMin As Double
    Public YMin As Double
    Public XMax As Double
    Public YMax As Double
End Structure
