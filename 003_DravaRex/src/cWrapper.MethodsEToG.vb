' Exposes host features to callers by passing each call and its arguments to _host and returning
' its result unchanged. The exceptions are the map screen bound readers, which read
' _host.MapScreen directly, and GetDrawingGraphics, which builds a new Graphics over the host's
' drawing image. No state is kept here besides the shared _host reference.
Imports System.Net
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Windows.Forms


Partial Public Class cWrapper

    Public Function ExportToFileEx(ByVal Gpx As DravaRex.gpx11.gpxType) As Integer
        'new in Version 2.5.6
        Return _host.ExportToFileEx(Gpx)
    End Function

    Public Function ExportToGpsEx(ByVal Gpx As DravaRex.gpx11.gpxType) As Integer
        Return _host.ExportToGpsEx(Gpx)
    End Function

    ''' <summary>
    ''' DmtInfo is taken ByRef and handed on to the host, so any text the host writes into it can
    ''' reach the caller; callers that omit it get the empty default.
    ''' </summary>
    Public Function GetAltitude(ByVal CrdSysId As Integer, ByVal X As Double, ByVal Y As Double, ByVal bOnlySameCrdSysId As Boolean, Optional ByRef DmtInfo As String = "") As Double
        Return _host.GetAltitude(CrdSysId, X, Y, bOnlySameCrdSysId, DmtInfo)
    End Function

    Public Function GetAvailableCoordinateSystems() As System.Collections.ArrayList
        Return _host.GetAvailableCoordinateSystems()
    End Function

    ''' <summary>
    ''' The Graphics draws into the host's drawing layer, which is painted over the map, and is not
    ''' disposed here, so the caller owns it and must Dispose it. It is returned As Object, so
    ''' callers must cast.
    ''' </summary>
    Public Function GetDrawingGraphics() As Object
        Dim gr As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(_host.Img.Drawing)
        ' Smoothing follows the host's current drawing setting at the time of each call, while
        ' text always uses grid-fitted antialiasing.
        gr.SmoothingMode = _host.Settings.DrawingSmoothing
        gr.TextRenderingHint = TextRenderingHint.AntiAliasGridFit
        Return gr
    End Function

    Public Function GetEngineVersion() As String
        Return _host.GetEngineVersion()
    End Function

    Public Function GetGlobalVariable(ByVal Key As String) As Object
        'new in Version 2.5.6
        Return _host.GetGlobalVariable(Key)
    End Function

    Public Function GetGoogleEarthForm() As System.Windows.Forms.Form
        Return _host.GetGoogleEarthForm()
    End Function

    Public Function GetLanguageValue(ByVal ID As Integer, Optional ByVal Text1 As String = "", Optional ByVal Text2 As String = "", Optional ByVal Text3 As String = "", Optional ByVal Text4 As String = "", Optional ByVal Text5 As String = "", Optional ByVal FindText As String = "", Optional ByVal ReplaceText As String = "") As String
        Return _host.GetLanguageValue(ID, Text1, Text2, Text3, Text4, Text5, FindText, ReplaceText)
    End Function

    Public Function GetLoadedMaps() As System.Collections.ArrayList
        Return _host.GetLoadedMaps()
    End Function

    Public Function GetLoadedMaps(ByVal MapType As String) As System.Collections.ArrayList
        Return _host.GetLoadedMaps(MapType)
    End Function

    Public Function GetMainForm() As System.Windows.Forms.Form
        Return _host.GetMainForm()
    End Function

    Public Function GetMapPicBox() As System.Windows.Forms.PictureBox
        Return _host.GetMapPicBox()
    End Function

    ''' <summary>
    ''' Returns the corners exactly as the map screen holds them, in the map's own coordinate
    ''' system, with no conversion.
    ''' </summary>
    Public Sub GetMapScreenBounds(ByRef X1 As Double, ByRef Y1 As Double, ByRef X2 As Double, ByRef Y2 As Double)
        'new in Version 2.5.6
        X1 = _host.MapScreen.X1
        Y1 = _host.MapScreen.Y1
        X2 = _host.MapScreen.X2
        Y2 = _host.MapScreen.Y2
    End Sub

    ''' <summary>
    ''' A rectangle in one coordinate system can be rotated or skewed in another, so all four screen
    ''' corners are converted rather than just two.
    ''' </summary>
    Public Sub GetMapScreenBounds(ByVal OutCrdSysId As Integer, ByRef X1 As Double, ByRef Y1 As Double, ByRef X2 As Double, ByRef Y2 As Double)
        Dim xx1, xx2, xx3, xx4, yy1, yy2, yy3, yy4, xLeftUp, yLeftUp, xRightBottom, yRightBottom As Double
        xLeftUp = _host.MapScreen.X1
        yLeftUp = _host.MapScreen.Y1
        xRightBottom = _host.MapScreen.X2
        yRightBottom = _host.MapScreen.Y2
        ' The corners are taken in the order upper-left, upper-right, lower-right, lower-left,
        ' giving xx1..xx4 and yy1..yy4.
        ConvertCoordinate(CoordinateSystemId, OutCrdSysId, xLeftUp, yLeftUp, xx1, yy1)
        ConvertCoordinate(CoordinateSystemId, OutCrdSysId, xRightBottom, yLeftUp, xx2, yy2)
        ConvertCoordinate(CoordinateSystemId, OutCrdSysId, xRightBottom, yRightBottom, xx3, yy3)
        ConvertCoordinate(CoordinateSystemId, OutCrdSysId, xLeftUp, yRightBottom, xx4, yy4)
        ' X1 is the smaller x of the two left corners. For example, with xx1 = 10.2 and xx4 =
        ' 10.0, X1 becomes 10.0. On a tie xx4 is used, which has the same value.
        If xx1 >= xx4 Then
            X1 = xx4
        Else
            X1 = xx1
        End If
        ' X2 is the larger x of the two right corners (upper-right and lower-right).
        If xx2 <= xx3 Then
            X2 = xx3
        Else
            X2 = xx2
        End If

        ' Y1 is the smaller y of the two upper corners, and Y2 below is the larger y of the two
        ' lower corners.
        If yy1 >= yy2 Then
            Y1 = yy2
        Else
            Y1 = yy1
        End If
        If yy3 <= yy4 Then
            Y2 = yy4
        Else
            Y2 = yy3
        End If
    End Sub

    ''' <summary>
    ''' The map key, rectangle and zoom id are passed to the host unchanged.
    ''' </summary>
    Public Function GetOSMTiles(ByVal MapKey As String, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal ZoomId As Integer) As System.Collections.ArrayList
        ' The late-bound result is converted to ArrayList only on return and throws there if the
        ' host returns another type.
        Return _host.GetOSMTiles(MapKey, X1, Y1, X2, Y2, ZoomId)
    End Function

    Public Sub GetPreviousMapView()
        ' Acts on the host's map screen object directly rather than going through a host method.
        _host.MapScreen.GetPreviousMapView()
    End Sub

    Public Function GetProxy() As System.Net.WebProxy
        Return _host.GetProxy()
    End Function

    Public Function GetQuoMobileXTPath() As String
        ' Attention QuoAX: the executing QuoAXWrapper.dll is in the QuoMobile specific InstallPath\QuoAX directory.
        Return _host.GetQuoMobileXTPath
    End Function

    Public Function GetQuoMobileXTRootPath() As String
        ' Unlike GetQuoMobileXTPath, no note applies here; the host's value is returned as is.
        Return _host.GetQuoMobileXTRootPath
    End Function

End Class
