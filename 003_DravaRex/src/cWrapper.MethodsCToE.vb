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
        ' When the plugin's check is False the plugin is never asked, and SummaryInfo and ErrEx
        ' keep whatever the caller passed in.
        If _pluginInstance.CheckClientNetFxReporting = False Then Return False
        Return _pluginInstance.CCGGetProfileData(RouteData, ProfileImagePath, SummaryInfo, ErrEx)
    End Function

    Public Sub CenterMap(CrdSysId As Integer, Xc As Double, Yc As Double, DrawSelectionCross As Boolean)
        _pluginInstance.CenterMap(CrdSysId, Xc, Yc, DrawSelectionCross)
    End Sub

    Public Sub ClearGlobalVariables()
        _pluginInstance.ClearGlobalVariables()
    End Sub

    Public Sub ClearMemory(Source As String)
        _pluginInstance.ClearMemory(Source)
    End Sub

    Public Sub ClearProfile()
        _pluginInstance.ClearProfile()
    End Sub

    Public Sub ClearRealTimeGraphics()
        _pluginInstance.ClearRealTimeGraphics()

    End Sub

    Public Function ConvertAreaValue(iSquareMeters As Double, mOutputId As Integer) As Double
        Return _pluginInstance.ConvertAreaValue(iSquareMeters, mOutputId)
    End Function

    Public Function ConvertAreaValueToString(iSquareMeters As Double, mOutputId As Integer) As String
        Return _pluginInstance.ConvertAreaValueToString(iSquareMeters, mOutputId)
    End Function

    Public Function ConvertBearingToString(iVal As Double) As String
        Return _pluginInstance.ConvertBearingToString(iVal)
    End Function

    ''' <summary>
    ''' No return type is declared, so this returns Object holding whatever the plugin returns.
    ''' </summary>
    Public Function ConvertCoordinate(InType As Integer, OutType As Integer, InX As Object, InY As Object, ByRef OutX As Double, ByRef OutY As Double)
        Return _pluginInstance.WorldConverter.MathConvert(InType, OutType, InX, InY, OutX, OutY)
    End Function

    Public Function ConvertCoordinateToString(InType As Integer, OutType As Integer, InX As Object, InY As Object, ByRef OutX As String, ByRef OutY As String)
        Return _pluginInstance.WorldConverter.DisplayConvert(InType, OutType, InX, InY, OutX, OutY)
    End Function

    Public Function ConvertDistance(iMeters As Double, mOutputId As Integer) As Double
        Return _pluginInstance.ConvertDistance(iMeters, mOutputId)
    End Function

    Public Function ConvertDistanceToString(iMeters As Double, mOutputId As Integer) As String
        Return _pluginInstance.ConvertDistanceToString(iMeters, mOutputId)
    End Function

    Public Function ConvertFileSizeToString(Size As Long) As String
        Return _pluginInstance.ConvertFileSizeToString(Size)
    End Function

    Public Function ConvertSpeed(iMetersPerSecond As Double, sOutputId As Integer) As Double
        Return _pluginInstance.ConvertSpeed(iMetersPerSecond, sOutputId)
    End Function

    Public Function ConvertSpeedToString(iMetersPerSecond As Double, sOutputId As Integer) As String
        Return _pluginInstance.ConvertSpeedToString(iMetersPerSecond, sOutputId)
    End Function

    Public Function ConvertTimeToDisplay(iSeconds As Double) As String
        Return _pluginInstance.ConvertTimeToDisplay(iSeconds)
    End Function

    ''' <summary>
    ''' Map Y grows upward and screen Y downward, so Y is measured down from Y2 while X is measured
    ''' right from X1.
    ''' </summary>
    Public Function CoordinateToPixels(ByVal X As Double, ByVal Y As Double,
                                       ByVal ZoomFactor As Double, ByVal X1 As Double,
                                       ByVal Y2 As Double, ByVal ZoomCorrectionY As Double) As PointF

        Dim rslt As New Drawing.PointF
        ' With X = 150, X1 = 100 and ZoomFactor = 2, X lands at pixel 25.
        rslt.X = CSng((X - X1) / ZoomFactor)
        ' Dividing by ZoomFactor / ZoomCorrectionY scales by ZoomCorrectionY / ZoomFactor; with Y2
        ' = 100, Y = 80, ZoomFactor = 2 and ZoomCorrectionY = 1, Y lands at pixel 10.
        rslt.Y = CSng((Y2 - Y) / (ZoomFactor / ZoomCorrectionY))
        Return rslt
    End Function

    Public Function CopyMouseDownCoordinateToClipboard() As Boolean
        Return _pluginInstance.CopyMouseDownCoordinateToClipboard()
    End Function

    Public Sub DisableEdit()
        _pluginInstance.Edit.EnableEdit(False, False, False, False)
    End Sub

    Public Sub Dispose()

    End Sub

    Public Function DocumentsFolder() As String


        Return _pluginInstance.DocumentsFolder
    End Function

    Public Sub DrawCross(CrdSysId As Integer, Xc As Double, Yc As Double)
        _pluginInstance.DrawCross(CrdSysId, Xc, Yc)
    End Sub

    Public Sub ExitApplication()
        _pluginInstance.ExitApplication()
    End Sub
#End Region


End Class
