' Encodes an Image as JPEG at a chosen quality, writing either to a file path or to an open
' stream. Both public routines check the quality, wrap it in one encoder parameter, and get the
' JPEG codec from GetEncoderInfo before calling Image.Save.
Imports Zennoza
Imports System.Drawing.Imaging
Imports System.IO

Namespace Global.ImageTools
Module modJpegSaver

    Public Sub SaveJpegToFile(path As String, image As Image, quality As Long)
        ' Quality outside 0 to 100 is rejected before any encoding starts. Both 0 and 100 are
        ' accepted.
        If quality < 0 Or quality > 100 Then Throw New ArgumentOutOfRangeException("")
        ' Quality is kept as a Long, so this uses the Long overload of EncoderParameter, which is
        ' the value type the JPEG encoder reads for quality.
        Dim qualityParam As New EncoderParameter(Encoder.Quality, quality)
        Dim codec As ImageCodecInfo = GetEncoderInfo("image/jpeg")
        Dim encoderParams As New EncoderParameters(1)
        encoderParams.Param(0) = qualityParam
        image.Save(path, codec, encoderParams)
    End Sub

    Public Sub SaveJpegToStream(stream As Stream, image As Image, quality As Long)
        If quality < 0 Or quality > 100 Then Throw New ArgumentOutOfRangeException("")
        Dim qualityParam As New EncoderParameter(Encoder.Quality, quality)
        Dim codec As ImageCodecInfo = GetEncoderInfo("image/jpeg")
        Dim encoderParams As New EncoderParameters(1)
        encoderParams.Param(0) = qualityParam
        image.Save(stream, codec, encoderParams)
    End Sub

    ''' <summary>
    ''' Scans the installed GDI+ encoders in order and returns the first whose MimeType equals the
    ''' argument, or Nothing if none matches.
    ''' </summary>
    Private Function GetEncoderInfo(mimeType As String) As ImageCodecInfo
        Dim codecs As ImageCodecInfo() = ImageCodecInfo.GetImageEncoders()
        For i As Integer = 0 To codecs.Length - 1
            If codecs(i).MimeType = mimeType Then Return codecs(i)
        Next
        Return Nothing
    End Function

End Module
End Namespace
