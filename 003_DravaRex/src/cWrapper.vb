' Wraps the host object passed to the constructor and exposes typed members over it. Each call is
' forwarded to the host through late binding on an Object field. Member names and arguments are
' therefore resolved only at run time, so a host without a member fails when that member is
' called. Most members pass arguments and results straight through. ApplicationMode and the CCG
' methods add their own checks before the host call.
Partial Public Class cWrapper
    Dim _host As Object = Nothing

    ''' <summary>
    ''' The host is stored as given, and every later member reads it, so passing Nothing makes each
    ''' forwarded call fail at run time.
    ''' </summary>
    Sub New(BrasatorPublicClass As Object)
        _host = BrasatorPublicClass
    End Sub

    Public ReadOnly Property ApplicationMode As Integer
        Get
            ' The async flag is tested first, so a host reporting both flags true yields 2, not 1.
            ' With neither flag set the result is 0.
            If _host.ApplicationModeAsyncThreadOnly = True Then Return 2
            If _host.ApplicationModeSyncThreadOnly = True Then Return 1
            Return 0
        End Get
    End Property

    Public Function AddToLoadedForms(f As System.Windows.Forms.Form) As Integer
        Return _host.AddToLoadedForms(f)
    End Function

    ''' <summary>
    ''' This forwards to the host's AddToProfileEx. With no As clause the result is typed Object.
    ''' </summary>
    Public Function AddToProfileEx(Name As String, FillColor As System.Drawing.Color, FillTransparency As Integer, SimplePoints As ArrayList)
        Return _host.AddToProfileEx(Name, FillColor, FillTransparency, SimplePoints)
    End Function

    Public Function ApplicationDataFolder() As String
        Return _host.ApplicationDataFolder()
    End Function

    Public Function ApplicationFolder() As String
        Return _host.ApplicationFolder
    End Function

    Public Function ByteArrayToImage(baImage As Byte()) As System.Drawing.Image
        Return _host.ByteArrayToImage(baImage)
    End Function

    ''' <summary>
    ''' Negative defaults to True, so callers who omit it get the host's result for True.
    ''' </summary>
    Public Function CalculateBearingWgs(Xs As Double, Ys As Double, Xe As Double, Ye As Double, Optional Negative As Boolean = True) As Double
        Return _host.CalculateBearingWgs(Xs, Ys, Xe, Ye, Negative)
    End Function

    Public Function CalculateDistanceWgs(Xs As Double, Ys As Double, Xe As Double, Ye As Double) As Double
        Return _host.CalculateDistanceWgs(Xs, Ys, Xe, Ye)
    End Function

    ''' <summary>
    ''' Results come back only through Xe and Ye; nothing is returned.
    ''' </summary>
    Public Sub CalculateLonLatFromDistBearing(Xs As Double, Ys As Double, Bearing As Double, Dist As Double, ByRef Xe As Double, ByRef Ye As Double)
        _host.CalculateLonLatFromDistBearing(Xs, Ys, Bearing, Dist, Xe, Ye)
    End Sub

    Public Function CalculateMagneticNorth(d As Date, lon As Double, lat As Double, alt As Double) As Double
        Return _host.CalculateMagneticNorth(d, lon, lat, alt)
    End Function

    ''' <summary>
    ''' Besides the returned value, MetersPerPixelX and MetersPerPixelY are filled by reference by
    ''' the host call.
    ''' </summary>
    Public Function CalculateMetersPerPixel(ZoomFactor As Double, CrdSysId As Integer, X1 As Double, Y1 As Double, X2 As Double, Y2 As Double, Xpix As Integer, Ypix As Integer, ByRef MetersPerPixelX As Double, ByRef MetersPerPixelY As Double) As Double
        Return _host.CalculateMetersPerPixel(ZoomFactor, CrdSysId, X1, Y1, X2, Y2, Xpix, Ypix, MetersPerPixelX, MetersPerPixelY)
    End Function

    Public Function CCGGenerateFiles(OutputPath As String, RideId As Integer, Title As String, Publisher As String, RouteData As String, WaypointsData As String, ByRef ErrEx As Exception) As Boolean
        ' When the host reports its engine unavailable, False is returned without calling the host
        ' and ErrEx keeps the caller's value, so this case looks the same as a host failure by
        ' return value alone.
        If _host.CCGEngineOk = False Then Return False
        Return _host.CCGGenerateFiles(OutputPath, RideId, Title, Publisher, RouteData, WaypointsData, ErrEx)
    End Function

    Public Function CCGGetMap(OutputPath As String, MapKey As String, RouteData As String, WaypointsData As String, PageWidthMeters As Double, PageHeightMeters As Double, ByRef Result As ArrayList, ByRef ErrEx As Exception, Optional bDrawShadedRelief As Boolean = True) As Boolean
        ' This uses the same engine guard as CCGGenerateFiles, and on that early exit Result and
        ' ErrEx are left as passed in.
        If _host.CCGEngineOk = False Then Return False
        Return _host.CCGGetMap(OutputPath, MapKey, RouteData, WaypointsData, PageWidthMeters, PageHeightMeters, Result, ErrEx, bDrawShadedRelief)
    End Function


End Class
