Imports Zennoza

''' <summary>
''' The shared map view's system, place, scale and size, and whether the maps' tile outlines are drawn, as a test
''' found them; Dispose puts them back. A size of 0 (the main window not yet shown) goes back as 1 pixel, as
''' frmMain_Resize keeps it: a redraw of a 0-pixel view fails with a message box.
''' </summary>
Friend Class SavedView
    Implements IDisposable
    Private ReadOnly CrdSysId As Integer
    Private ReadOnly Saved() As Double
    Private ReadOnly TilesAreas As Boolean

    Public Sub New()
        Dim P = BehindTheGate.Start()
        TilesAreas = P.Settings.DrawMapsTilesAreas
        With P.MapScreen
            CrdSysId = .CrdSysId
            Saved = New Double() {.Xc, .Yc, .ZoomFactor, .Xpix, .Ypix, .ZoomMin, .ZoomMax, .ZoomStep}
        End With
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dim P = BehindTheGate.Start()
        With P.MapScreen
            .CrdSysId = CrdSysId
            .Xc = Saved(0) : .Yc = Saved(1) : .ZoomFactor = Saved(2) : .Xpix = CSng(Math.Max(1, Saved(3))) : .Ypix = CSng(Math.Max(1, Saved(4)))
            .ZoomMin = Saved(5) : .ZoomMax = Saved(6) : .ZoomStep = Saved(7)
        End With
        P.CalculateMapScreenCoordinates()
        P.Settings.DrawMapsTilesAreas = TilesAreas
    End Sub
End Class

''' <summary>A map that covers what it is asked to draw in one colour (PrintTests, ToolsTests).</summary>
Friend Class PlainMap
    Inherits cMap
    Public Colour As Color = Color.Olive
    Public Overrides Function DrawMap(Source As String, ZoomFactor As Double, X1 As Double, Y1 As Double, X2 As Double, Y2 As Double, Xpix As Integer, Ypix As Integer, g As Graphics, Optional OverrideForceZoom As Boolean = False, Optional UseTileBuffer As Boolean = True, Optional IgnoreEscapeKey As Boolean = False, Optional ByRef DrawnTilesCount As Integer = 0) As Boolean
        Using b As New SolidBrush(Colour)
            g.FillRectangle(b, 0, 0, Xpix, Ypix)
        End Using
        Return True
    End Function
    Public Overrides Sub LoadTilesInfoFile() : End Sub
    Public Overrides Sub PopulateMapTiles(MapNode As Crownwood.DotNetMagic2005.Controls.Node) : End Sub
    Public Overrides Sub DrawCrossInMapTileCenter(MapKey As String, mtIndx As Integer) : End Sub
    Public Overrides Sub CenterMapTile(MapKey As String, mtIndx As Integer) : End Sub
    Public Overrides Function Load() As Boolean
        Return True
    End Function
    Public Overrides Function Unload() As Boolean
        Return True
    End Function
    Public Overrides Function GetCopyright(ByRef MapSource As String, ByRef cImage As Image) As Boolean
        Return False
    End Function
    Public Overrides Function GetNavigator(ByRef X1 As Double, ByRef Y1 As Double, ByRef X2 As Double, ByRef Y2 As Double) As Image
        Return Nothing
    End Function
    Public Overrides Sub DrawMapTilesAreas(g As Graphics) : End Sub
    Public Overrides Sub DrawMapTilesLabels(g As Graphics) : End Sub
    Public Overrides Function GetMapTileQmsPath(TileIndex As Integer) As String
        Return ""
    End Function
    Public Overrides Function GetMapQmsPaths() As ArrayList
        Return New ArrayList
    End Function
    Public Overrides ReadOnly Property Xc As Double = 0
    Public Overrides ReadOnly Property Yc As Double = 0
    Public Overrides ReadOnly Property ZoomFactor As Double = 1
    Public Overrides Property Visible As Boolean = True
    Public Overrides Property ForceZoomIn As Boolean
    Public Overrides Property ForceZoomOut As Boolean
    Public Overrides Property Opacity As Integer = 100
    Public Overrides Property UseInPicture As Boolean
    Public Overrides ReadOnly Property MapHasTiles As Boolean = False
    Public Overrides Property DrawTiles As Boolean
    Public Overrides Property DrawLabels As Boolean
    Public Overrides Property OfflineMode As Boolean
End Class
