' Gives plug-in code one entry point into the host application by forwarding most calls unchanged
' to the shared _host object and its MapScreen and Script members. Only a few methods do their own
' work: OpenGpx reads a GPX file, PixelsToCoordinate converts screen pixels to map coordinates,
' and RedrawScreen adjusts one flag before forwarding. ProcessKeyboard and ProcessWindowMessage
' call the main form through a variable typed Object, so they depend on Option Strict Off.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Bitmap
Imports System.Xml.Serialization
Imports System.IO


Partial Public Class cWrapper

    Public Sub LogError(ByVal ApplicationName As String, ByVal ApplicationBuild As String, ByVal ClassName As String, ByVal ProcedureName As String, ByVal ErrorNumber As String, ByVal ErrorMessage As String, ByVal ExtraDescription As String, ByVal Verbose As Boolean)
        _host.LogError(ApplicationName, ApplicationBuild, ClassName, ProcedureName, ErrorNumber, ErrorMessage, ExtraDescription, Verbose)
    End Sub

    Public Sub MapScreenPixToXY(ByVal pX As Single, ByVal pY As Single, ByRef lX As Double, ByRef lY As Double)
        _host.MapScreenPixToXY(pX, pY, lX, lY)
    End Sub

    Public Sub MapScreenXYToPix(ByVal lX As Double, ByVal lY As Double, ByRef pX As Single, ByRef pY As Single)
        _host.MapScreenXYToPix(lX, lY, pX, pY)
    End Sub

    Public Sub MoveMap(ByVal Direction As Integer)
        _host.MoveMap(Direction)
    End Sub


    ''' <summary>
    ''' Returns the deserialized GPX document, or Nothing on any failure with the exception placed
    ''' in ErrEx; ErrEx is not cleared on success, so callers should test the return value rather
    ''' than ErrEx.
    ''' </summary>
    Public Function OpenGpx(ByVal Path As String, ByRef ErrEx As Exception) As gpx11.gpxType
        Dim bResult As gpx11.gpxType = Nothing
        Dim fs As FileStream = Nothing

        Try

            fs = New FileStream(Path, FileMode.Open, FileAccess.Read)

            Dim ser As New XmlSerializer(GetType(gpx11.gpxType))
            bResult = DirectCast(ser.Deserialize(fs), gpx11.gpxType)

            fs.Close()
            fs.Dispose()
            fs = Nothing

        Catch ex As Exception

            ErrEx = ex
            bResult = Nothing

        Finally

            ' Only runs when an exception occurred after the stream was opened, because the
            ' success path already disposed the stream and set fs to Nothing.
            If fs IsNot Nothing Then fs.Dispose()

        End Try

        Return bResult
    End Function


    Public Sub OpenInstallerFile()
        _host.OpenInstallerFile()
    End Sub

    Public Sub OpenInstallerFile(ByVal Path As String)
        _host.OpenInstallerFile(Path)
    End Sub
    Public Sub OpenUrl(ByVal Url As String)
        _host.OpenUrl(Url)
    End Sub

    ''' <summary>
    ''' Screen Y grows downward while map Y grows upward, so Y is subtracted from the top edge Y2;
    ''' e.g. X=10, Y=10, ZoomFactor=2, X1=100, Y2=500, ZoomCorrectionY=0.5 gives X=120 and
    ''' Y=500-40=460. A ZoomCorrectionY of zero makes the Double division give infinity instead of
    ''' raising an error.
    ''' </summary>
    Public Function PixelsToCoordinate(ByVal X As Single, ByVal Y As Single, ByVal ZoomFactor As Double, ByVal X1 As Double, ByVal Y2 As Double, ByVal ZoomCorrectionY As Double) As cSimplePoint
        Dim p As New cSimplePoint
        p.X = X1 + (X * ZoomFactor)
        p.Y = Y2 - (Y * (ZoomFactor / ZoomCorrectionY))
        Return p
    End Function


    Public Sub PrepareFixedSizeFormAutoScroll(ByVal f As System.Windows.Forms.Form)
        _host.PrepareFixedSizeFormAutoScroll(f)
    End Sub

    Public Sub PreparePrintEx(ByVal Name As String, ByVal SimplePoints As ArrayList)
        _host.PreparePrintEx(Name, SimplePoints)
    End Sub

    Public Sub PrepareUserInterface(ByVal bMenuEnabled As Boolean, ByVal bToolbarEnabled As Boolean, ByVal bStatusBarEnabled As Boolean, ByVal bCommonKeyboardShortcutsEnabled As Boolean)
        _host.PrepareUserInterface(bMenuEnabled, bToolbarEnabled, bStatusBarEnabled, bCommonKeyboardShortcutsEnabled)
    End Sub

    Public Function PreviousMapViewEnabled() As Boolean
        Return _host.MapScreen.PreviousMapView
    End Function


    Public Sub PrintViewArea()
        _host.PrintViewArea()
    End Sub

    Public Sub ProcessKeyboard(ByVal f As System.Windows.Forms.Form, ByRef msg As System.Windows.Forms.Message, ByVal KeyData As System.Windows.Forms.Keys)
        ' The call below is bound by name at run time, so a main form without a matching member
        ' throws only when this line runs.
        Dim oMainForm As Object = GetMainForm()

        oMainForm.ProcessKeyborad(f, msg, KeyData)
    End Sub

    Public Sub ProcessWindowMessage(ByVal f As System.Windows.Forms.Form, ByRef m As System.Windows.Forms.Message)
        Dim oMainForm As Object = GetMainForm()
        oMainForm.ProcessWindowMessage(f, m)
    End Sub
    Public Function RedrawScreen(ByVal bDrawMaps As Boolean, ByVal bDrawLayers1 As Boolean, ByVal bDrawLayers2 As Boolean, ByVal bDrawPlugins As Boolean, ByVal bShowGUI As Boolean) As Boolean
        ' Layer-1 redraw is forced on while the host's cache cleaning is running, even if the
        ' caller did not ask for it.
        If (bDrawLayers1 = False) Then
            bDrawLayers1 = _host.IsCleanCacheRunning
        End If
        Return _host.RedrawScreen(bDrawMaps, bDrawLayers1, bDrawLayers2, bDrawPlugins, bShowGUI)
    End Function

    Public Sub RefreshWindows()
        _host.RefreshWindows()
    End Sub


    Public Function RemoveFromLoadedForms(ByVal FormTag As String) As Boolean
        Return _host.RemoveFromLoadedForms(FormTag)
    End Function

    Public Sub RemoveFromProfile(ByVal MapObject As Object, ByVal Verbose As Boolean)
        _host.RemoveFromProfile(MapObject, Verbose)
    End Sub

    Public Sub RemoveGlobalVariable(ByVal Key As String)
        _host.RemoveGlobalVariable(Key)
    End Sub


    Public Function Run3DViewTool() As Boolean
        Return _host.Run3DViewTool
    End Function


    Public Function RunQuickDistanceTool() As Boolean
        Return _host.RunQuickDistanceTool
    End Function

    Public Sub RunActivation()
        ' Activation is routed through the host's Script object rather than the host itself.
        _host.Script.RunActivation()
    End Sub

End Class
