' Forwards map, unit-conversion and application calls from cWrapper to the _host object, which
' holds the state these methods read or change. Only the profile-data call is gated by a host
' check first, and only the pixel conversion is computed here rather than delegated. Coordinate
' conversions go through _host.WorldConverter and return either numbers or display strings.
Imports DravaRex.CCWrapper
Imports System.Runtime.InteropServices.Marshal
Imports System.Drawing.Printing
Imports System.Drawing
Imports DravaRex.uGlobal

Partial Public Class cWrapper
#Region "Private-Variables"

#End Region

#Region "Public-Methods"

    Public Function CCGGetProfileData(RouteData As String, ProfileImagePath As String, ByRef SummaryInfo As String, ByRef ErrEx As Exception) As Boolean
        ' When the host's reporting check fails, this returns False without calling the host, so
        ' SummaryInfo and ErrEx keep whatever values the caller passed in.
        If _host.CheckClientNetFxReporting = False Then Return False
        Return _host.CCGGetProfileData(RouteData, ProfileImagePath, SummaryInfo, ErrEx)
    End Function

    Public Sub CenterMap(CrdSysId As Integer, Xc As Double, Yc As Double, DrawSelectionCross As Boolean)
        _host.CenterMap(CrdSysId, Xc, Yc, DrawSelectionCross)
    End Sub

    Public Sub ClearGlobalVariables()
        _host.ClearGlobalVariables()
    End Sub

    Public Sub ClearMemory(Source As String)
        _host.ClearMemory(Source)
    End Sub

    Public Sub ClearProfile()
        _host.ClearProfile()
    End Sub

    Public Sub ClearRealTimeGraphics()
        _host.ClearRealTimeGraphics()

    End Sub

    Public Function ConvertAreaValue(iSquareMeters As Double, mOutputId As Integer) As Double
        Return _host.ConvertAreaValue(iSquareMeters, mOutputId)
    End Function

    Public Function ConvertAreaValueToString(iSquareMeters As Double, mOutputId As Integer) As String
        Return _host.ConvertAreaValueToString(iSquareMeters, mOutputId)
    End Function

    Public Function ConvertBearingToString(iVal As Double) As String
        Return _host.ConvertBearingToString(iVal)
    End Function

    Public Function ConvertCoordinate(InType As Integer, OutType As Integer, InX As Object, InY As Object, ByRef OutX As Double, ByRef OutY As Double)
        ' MathConvert writes the numeric result into OutX and OutY, and its own return value is
        ' passed back unchanged.
        Return _host.WorldConverter.MathConvert(InType, OutType, InX, InY, OutX, OutY)
    End Function

    Public Function ConvertCoordinateToString(InType As Integer, OutType As Integer, InX As Object, InY As Object, ByRef OutX As String, ByRef OutY As String)
        ' Same as ConvertCoordinate, but DisplayConvert writes formatted strings into OutX and
        ' OutY.
        Return _host.WorldConverter.DisplayConvert(InType, OutType, InX, InY, OutX, OutY)
    End Function

    Public Function ConvertDistance(iMeters As Double, mOutputId As Integer) As Double
        Return _host.ConvertDistance(iMeters, mOutputId)
    End Function

    Public Function ConvertDistanceToString(iMeters As Double, mOutputId As Integer) As String
        Return _host.ConvertDistanceToString(iMeters, mOutputId)
    End Function

    Public Function ConvertFileSizeToString(Size As Long) As String
        Return _host.ConvertFileSizeToString(Size)
    End Function

    Public Function ConvertSpeed(iMetersPerSecond As Double, sOutputId As Integer) As Double
        Return _host.ConvertSpeed(iMetersPerSecond, sOutputId)
    End Function

    Public Function ConvertSpeedToString(iMetersPerSecond As Double, sOutputId As Integer) As String
        Return _host.ConvertSpeedToString(iMetersPerSecond, sOutputId)
    End Function

    Public Function ConvertTimeToDisplay(iSeconds As Double) As String
        Return _host.ConvertTimeToDisplay(iSeconds)
    End Function

    ''' <summary>
    ''' Converts map coordinates to pixels using X1 as the left edge, Y2 as the top edge and
    ''' ZoomFactor as map units per pixel. For example, X=150, X1=100, ZoomFactor=2 gives 25, and
    ''' Y=80, Y2=100, ZoomCorrectionY=1 gives 10. A zero ZoomFactor produces infinite or NaN values
    ''' rather than an exception, because the division is done in Double.
    ''' </summary>
    Public Function CoordinateToPixels(ByVal X As Double, ByVal Y As Double,
                                       ByVal ZoomFactor As Double, ByVal X1 As Double,
                                       ByVal Y2 As Double, ByVal ZoomCorrectionY As Double) As PointF

        Dim rslt As New Drawing.PointF
        rslt.X = CSng((X - X1) / ZoomFactor)
        ' Subtracting Y from Y2 flips the direction, so a larger map Y gives a smaller pixel Y.
        ' Dividing ZoomFactor by ZoomCorrectionY scales the vertical axis separately from the
        ' horizontal one.
        rslt.Y = CSng((Y2 - Y) / (ZoomFactor / ZoomCorrectionY))
        Return rslt
    End Function

    Public Function CopyMouseDownCoordinateToClipboard() As Boolean
        Return _host.CopyMouseDownCoordinateToClipboard()
    End Function

    Public Sub DisableEdit()
        ' Passes False for each of EnableEdit's four arguments.
        _host.Edit.EnableEdit(False, False, False, False)
    End Sub

    Public Sub Dispose()

    End Sub

    Public Function DocumentsFolder() As String


        Return _host.DocumentsFolder
    End Function

    Public Sub DrawCross(CrdSysId As Integer, Xc As Double, Yc As Double)
        _host.DrawCross(CrdSysId, Xc, Yc)
    End Sub

    Public Sub ExitApplication()
        _host.ExitApplication()
    End Sub
#End Region


End Class
