' Holds one tile's source URL, local file name, zoom level, bounding corner coordinates and an
' optional loaded bitmap. Dispose frees that bitmap and clears the reference, so repeated calls do
' no harm.
Imports System.Web

Public Class cTileOSOS
    Public Url As String = Nothing
    Public FileName As String = Nothing
    Public Zoom As Integer = 0
    Public X1 As Double = 0
    Public Y1 As Double = 0
    Public X2 As Double = 0
    Public Y2 As Double = 0
    Public TileImage As Bitmap = Nothing

    Public Sub New(ByVal iUrl As String,
            ByVal iFileName As String,
            ByVal iZoom As Integer,
            ByVal iX1 As Double, ByVal iY1 As Double,
            ByVal iX2 As Double, ByVal iY2 As Double)
        Url = iUrl
        FileName = iFileName
        Zoom = iZoom
        X1 = iX1
        Y1 = iY1
        X2 = iX2
        Y2 = iY2
    End Sub

    Public Sub Dispose()
        If TileImage IsNot Nothing Then
            TileImage.Dispose()
        End If
        TileImage = Nothing
    End Sub
End Class
