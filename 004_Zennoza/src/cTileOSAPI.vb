''' <summary>
''' Holds one tile's URL, filename, zoom level, two X/Y coordinate pairs and an optional bitmap, all
''' set by the constructor except the bitmap, which Dispose releases.
''' </summary>
Public Class cTileOSAPI
    Public Url As String 'URL to go to.
    Public FileName As String 'Cache filename to be generated.
    Public Zoom As Integer = 0
    Public X1 As Double = 0.0
    Public Y1 As Double = 0.0
    Public X2 As Double = 0.0
    Public Y2 As Double = 0.0
    Public TileImage As System.Drawing.Bitmap = Nothing
    Public Sub New(ByVal iUrl As String, ByVal iFileName As String, ByVal iZoom As Integer, ByVal iX1 As Double, ByVal iY1 As Double, ByVal iX2 As Double, ByVal iY2 As Double)
        MyBase.new()
        Url = iUrl
        FileName = iFileName
        Zoom = iZoom
        X1 = iX1
        Y1 = iY1
        X2 = iX2
        Y2 = iY2
    End Sub
    ''' <summary>
    ''' Dispose can run repeatedly: the bitmap is disposed only when present, then cleared, so a
    ''' later call does nothing.
    ''' </summary>
    Public Sub Dispose()
        If Not TileImage Is Nothing Then TileImage.Dispose()
        TileImage = Nothing
    End Sub
End Class
