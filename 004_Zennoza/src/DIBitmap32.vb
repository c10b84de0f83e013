Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

''' <summary>
''' A 32-bit copy of a bitmap's pixels in memory, for reading many pixels fast (the snap-to-colour
''' search and the colour picker read the map image through it). The copy is taken when it is
''' created; later changes to the bitmap are not seen.
''' </summary>
Public Class DIBitmap32
    Implements IDisposable

    Private mWidth As Integer = 0
    Private mHeight As Integer = 0
    Private mPixels() As Integer = Nothing

    Public Sub New(ByVal Source As Bitmap)
        mWidth = Source.Width
        mHeight = Source.Height
        ReDim mPixels(mWidth * mHeight - 1)
        Dim Data As BitmapData = Source.LockBits(New Rectangle(0, 0, mWidth, mHeight), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
        Try
            ' Row by row, because Stride may be wider than Width * 4.
            For y As Integer = 0 To mHeight - 1
                Marshal.Copy(IntPtr.Add(Data.Scan0, y * Data.Stride), mPixels, y * mWidth, mWidth)
            Next
        Finally
            Source.UnlockBits(Data)
        End Try
    End Sub

    Public ReadOnly Property Width() As Integer
        Get
            Return mWidth
        End Get
    End Property

    Public ReadOnly Property Height() As Integer
        Get
            Return mHeight
        End Get
    End Property

    ''' <summary>
    ''' The pixel at x, y (0, 0 is the top left). Outside the bitmap it is a transparent black
    ''' pixel.
    ''' </summary>
    Default Public ReadOnly Property Pixel(ByVal x As Integer, ByVal y As Integer) As Pixel32
        Get
            If mPixels Is Nothing Or x < 0 Or y < 0 Or x >= mWidth Or y >= mHeight Then Return New Pixel32
            Return New Pixel32(mPixels(y * mWidth + x))
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        mPixels = Nothing
    End Sub

End Class
