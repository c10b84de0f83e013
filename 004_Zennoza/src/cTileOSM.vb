''' <summary>
''' Describes one map tile by its URL, file name, zoom and two coordinate pairs, optionally holds
''' its loaded bitmap, and writes the descriptive fields as one semicolon-separated line.
''' </summary>
Public Class cTileOSM
    Public Url As String = Nothing
    Public FileName As String = Nothing
    Public Zoom As Integer = 0
    Public X1 As Double = 0
    Public Y1 As Double = 0
    Public X2 As Double = 0
    Public Y2 As Double = 0
    Public TileImage As Bitmap = Nothing
    Public Sub New(ByVal iUrl As String, ByVal iFileName As String, ByVal iZoom As Integer, ByVal iX1 As Double, ByVal iY1 As Double, ByVal iX2 As Double, ByVal iY2 As Double)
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
        ' Clearing the reference lets Dispose run again without touching a disposed bitmap.
        TileImage = Nothing
    End Sub
    Public Function ToDelimitedString() As String
        ' Each coordinate's goPublic.DecimalSeparator becomes a dot, so with "," as separator 12,5
        ' is written 12.5; the bitmap is left out.
        Return Url & ";" & FileName & ";" & Zoom.ToString & ";" & X1.ToString.Replace(goPublic.DecimalSeparator, ".") & ";" & Y1.ToString.Replace(goPublic.DecimalSeparator, ".") & ";" & X2.ToString.Replace(goPublic.DecimalSeparator, ".") & ";" & Y2.ToString.Replace(goPublic.DecimalSeparator, ".")
    End Function
End Class
