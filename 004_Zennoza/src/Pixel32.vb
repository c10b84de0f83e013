''' <summary>
''' One 32-bit pixel of a DIBitmap32, its bytes in memory order (blue, green, red, alpha). Hue,
''' saturation and brightness are those of System.Drawing.Color: hue 0..360, the others 0..1.
''' </summary>
<System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)>
Public Structure Pixel32
    Public Blue As Byte
    Public Green As Byte
    Public Red As Byte
    Public Alpha As Byte

    Public Sub New(ByVal Argb As Integer)
        Blue = CByte(Argb And &HFF)
        Green = CByte((Argb >> 8) And &HFF)
        Red = CByte((Argb >> 16) And &HFF)
        Alpha = CByte((Argb >> 24) And &HFF)
    End Sub

    Public Function ToColor() As Color
        Return Color.FromArgb(Alpha, Red, Green, Blue)
    End Function

    Public Function GetHue() As Single
        Return ToColor.GetHue
    End Function

    Public Function GetSaturation() As Single
        Return ToColor.GetSaturation
    End Function

    Public Function GetBrightness() As Single
        Return ToColor.GetBrightness
    End Function
End Structure
