' Exposes host-application operations through this part of the wrapper class, mostly by forwarding
' each call unchanged to _host and returning its result. A few members do their own work. The
' screen image is returned as a clone. A symbol image is looked up from custom icon bytes first,
' with a built-in icon as fallback. The version is read from the executing assembly. ByRef
' parameters pass the host's outputs straight back to the caller.
Imports System.IO
Imports DravaRex.gpx11

Partial Public Class cWrapper

    Public Function GetScreenImage() As Image
        If (_host.Img.All Is Nothing) = False Then
            ' Cloning gives the caller its own Image, so disposing or drawing on it leaves the
            ' host's image untouched.
            Return _host.Img.All.Clone()
        Else
            Return Nothing
        End If
    End Function

    Public Function GetSelectedRoute() As String

        Return _host.GetSelectedRoute()

    End Function

    Public Function GetSymbolImage(Sym As String) As Image

        Dim res As Image = Nothing
        Dim b() As Byte

        b = _host.QResources.GetCustomIconBytesFromSymbolName(Sym)

        ' Custom icon bytes take priority; when none exist, or the conversion yields Nothing, res
        ' stays Nothing and the built-in lookup below runs.
        If b Is Nothing = False Then

            res = _host.ByteArrayToImageEx(b)

        End If

        If res Is Nothing Then

            ' The fallback icon is fetched at the configured default GPS icon size.
            res = _host.QResources.GetInternalIconFromSymbolName(_host.Settings.DefaultGpsIconSize, Sym)

        End If

        ' Tag keeps the symbol name on the image; the result is still Nothing when neither source
        ' knows the symbol.
        If res IsNot Nothing Then res.Tag = Sym

        Return res

    End Function

    Public Function GetWrapperVersion() As String

        Try
            Return System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString
        Catch err As Exception
            ' On failure the exception message is returned in place of a version string.
            Return err.Message
        End Try

    End Function

    Public Sub GetZoomButtonsStatus(ByRef bZoomInEnabled As Boolean, ByRef bZoomOutEnabled As Boolean)

        _host.GetZoomButtonsStatus(bZoomInEnabled, bZoomOutEnabled)

    End Sub

    Public Function GetZoomCorrectionY() As Double

        Return _host.MapScreen.ZoomCorrectionY

    End Function

    Public Function GetZoomFactor() As Double

        Return _host.MapScreen.ZoomFactor

    End Function

    Public Sub HideGoogleEarthForm()

        _host.HideGoogleEarthForm()

    End Sub

    ''' <summary>
    ''' Gpx is passed by reference, so the host may replace the caller's object.
    ''' </summary>
    Public Function ImportFromGpsEx(ByRef Gpx As gpxType) As Integer

        Return _host.ImportFromGpsEx(Gpx)

    End Function

    Public Function ImportQT2ToProject(Path As String) As Boolean

        Return _host.ImportQT2ToProject(Path)

    End Function

    Public Function IsPluginLoaded(Key As String) As Integer

        Return _host.IsPluginLoaded(Key)

    End Function

    Public Function LFTOGenerateFiles(OutputPath As String, WalkId As Integer, WalkName As String, WalkSource As String, RouteData As String, WaypointsData As String, ByRef ErrEx As Exception) As Boolean

        ' ErrEx is passed by reference so the host can return an exception alongside the Boolean
        ' result.
        Return _host.LFTOGenerateFiles(OutputPath, WalkId, WalkName, WalkSource, RouteData, WaypointsData, ErrEx)

    End Function

    Public Function LFTOGetMap(MapKey As String, RouteData As String, WaypointsData As String, MapImagePath As String, ProfileImagePath As String, ByRef ErrEx As Exception) As Boolean

        Return _host.LFTOGetMap(MapKey, RouteData, WaypointsData, MapImagePath, ProfileImagePath, ErrEx)


    End Function

    Public Function LoadFormSettings(f As Form, ByRef Left As Integer, ByRef Top As Integer, ByRef Width As Integer, ByRef Height As Integer) As Boolean

        Return _host.Settings.LoadFormSettings(f, Left, Top, Width, Height)

    End Function

    Public Function LoadPlugin(Key As String) As Boolean

        Return _host.LoadPlugin(Key)

    End Function

    Public Function LoadPluginWithFocus(Key As String) As Boolean

        Return _host.LoadPluginWithFocus(Key)

    End Function

End Class
