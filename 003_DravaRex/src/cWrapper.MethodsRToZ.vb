Imports System.Drawing
Imports System.Windows.Forms
Imports DravaRex.gpx11
Imports System.IO
Imports System.Xml.Serialization

Partial Public Class cWrapper

#Region "HostFunctions"
    ''' <summary>
    ''' Path and Args go to the host unchanged; when Args is left out, the host receives an empty
    ''' string, not Nothing.
    ''' </summary>
    Public Function RunFile(ByVal Path As String, Optional ByVal Args As String = "") As Boolean

        Return _host.RunFile(Path, Args)

    End Function

    ''' <summary>
    ''' This is the counterpart of LoadFormSettings: both go through _host.Settings and take the
    ''' same Form.
    ''' </summary>
    Public Function SaveFormSettings(ByVal f As Form) As Boolean

        Return _host.Settings.SaveFormSettings(f)

    End Function

    ''' <summary>
    ''' This mirrors OpenGpx, since both use an XmlSerializer for the same gpxType, so a file
    ''' written here is in the form OpenGpx deserializes. It returns True only when serializing,
    ''' flushing and closing all finish without an exception.
    ''' </summary>
    Public Function SaveGpx(Gpx As gpxType, Path As String, ByRef ErrEx As Exception) As Boolean

        Dim valid As Boolean = False
        Dim fs As FileStream = Nothing

        Try

            ' FileMode.Create overwrites an existing file, and FileShare.None keeps others from
            ' opening it while it is written.
            fs = New FileStream(Path, FileMode.Create, FileAccess.Write, FileShare.None)
            Dim s As New XmlSerializer(GetType(gpxType))
            s.Serialize(fs, Gpx)
            ' Flush and Close come before valid is set, so an exception while writing the last
            ' buffered bytes still makes the method return False.
            fs.Flush()
            fs.Close()
            fs.Dispose()
            ' Clearing fs tells the Finally block that the stream is already disposed, so the
            ' Finally block disposes it only when an exception left it open.
            fs = Nothing

            valid = True

        Catch ex As Exception

            ' ErrEx is set only on failure and keeps its old value when the save succeeds.
            ErrEx = ex
            valid = False

        Finally

            ' On failure this releases the handle, and with it the FileShare.None lock, although
            ' the file may already have been truncated or partly written.
            If fs IsNot Nothing Then fs.Dispose()

        End Try

        Return valid

    End Function

    Public Function SendSystemMessageToPlugin(ByVal Key As String,
                                              ByVal MsgType As String,
                                              Optional ByVal ValueString As String = "",
                                              Optional ByVal ValueObject As Object = Nothing
        ) As Boolean

        ' When the caller leaves out ValueString and ValueObject, they reach the host as an empty
        ' string and Nothing.
        Return _host.SendSystemMessageToPlugin(Key, MsgType, ValueString, ValueObject)

    End Function

    Public Sub SetGlobalVariable(ByVal Key As String, ByVal Value As Object)

        _host.SetGlobalVariable(Key, Value)

    End Sub

    Public Sub SetInfoText(ByVal Text As String, Optional ByVal Reset As Boolean = False)

        _host.SetInfoText(Text, Reset)

    End Sub

    Public Sub SetMouseCursor(ByVal MouseCursor As Cursor)

        _host.SetMouseCursor(MouseCursor)

    End Sub

    Public Sub SetPluginMenuCheckedState(ByVal Key As String, Value As Boolean)

        _host.SetPluginMenuCheckedState(Key, Value)

    End Sub

    Public Sub SetProgressBar(ByVal Minimum As Integer, ByVal Maximum As Integer, ByVal Value As Integer, Optional Reset As Boolean = False)

        _host.SetProgressBar(Minimum, Maximum, Value, Reset)

    End Sub

    Public Sub SetProgressBar(ByVal Value As Integer)

        ' This overload passes only Value; unlike the four-argument overload, it sends no minimum,
        ' maximum or reset flag.
        _host.SetProgressBar(Value)

    End Sub

    Public Sub ShowExplorerForm()

        _host.ShowExplorerForm()

    End Sub

    Public Sub ShowJumpToCoordinateForm()

        _host.ShowJumpToCoordinateForm()

    End Sub

    Public Sub ShowMapsPopupMenu(ByVal p As Point)

        _host.ShowMapsPopupMenu(p)

    End Sub

    Public Sub ShowGoogleEarthForm()

        _host.ShowGoogleEarthForm()

    End Sub

    Public Sub ShowInGoogleEarth(Script As ArrayList)

        _host.ShowInGoogleEarth(Script)

    End Sub

    Public Sub ShowSearchForm()

        _host.ShowSearchForm()

    End Sub

    Public Function SimplifyPath(ByVal SimplePoints As ArrayList, ByVal ToleranceMeters As Double) As ArrayList

        ' SimplePoints and the returned ArrayList carry cSimplePoint items. The tolerance is given
        ' in meters, while the points' X and Y are in the map's local coordinate system.
        Return _host.SimplifyPath(SimplePoints, ToleranceMeters)

    End Function

    Public Function TemporaryFolder() As String

        Return _host.TemporaryFolder()

    End Function

    Public Function UncompressToFolderEx(ByVal ZipPath As String, ByVal UnzipPath As String, ByRef ErrEx As Exception) As Boolean

        ' This follows the same pattern as SaveGpx: the Boolean reports success, and ErrEx is
        ' ByRef so the host can hand an exception back.
        Return _host.UncompressToFolderEx(ZipPath, UnzipPath, ErrEx)

    End Function

    Public Function UnloadPlugin(ByVal Key As String) As Boolean

        Return _host.UnloadPlugin(Key)

    End Function

    ''' <summary>
    ''' CrdSysId, iX, iY and ErrMsg are ByRef, so the host's values come back to the caller.
    ''' </summary>
    Public Function ValidateCoordinates(ByRef CrdSysId As Integer,
                                        ByRef iX As String,
                                        ByRef iY As String,
                                        ByVal LonText As String,
                                        ByVal LatText As String,
                                        ByRef ErrMsg As String
                                        ) As Boolean

        Return _host.ValidateCoordinates(CrdSysId, iX, iY, LonText, LatText, ErrMsg)

    End Function

    Public Sub ViewLogFile()

        _host.ViewLogFile()

    End Sub

    Public Sub WriteDebugLog(ByVal Value As String)

        _host.WriteDebugLog(Value)

    End Sub

    Public Function ZoomIn() As Boolean

        ' The host result is kept in a local so that it both sets the button flag and becomes the
        ' return value.
        Dim result As Boolean = _host.ZoomIn(-1, -1)
        ' The zoom-in result sets the first flag and the second is always True; ZoomOut does the
        ' reverse.
        _host.SetZoomButtonsStatus(result, True)
        Return result

    End Function

    Public Function ZoomOut() As Boolean

        Dim result As Boolean = _host.ZoomOut(-1, -1)
        ' The zoom-out result sets the second flag and the first is always True.
        _host.SetZoomButtonsStatus(True, result)
        Return result

    End Function

    Public Function ZoomToLoadedMap(ByVal Key As String) As Boolean

        Return _host.ZoomToLoadedMap(Key)

    End Function

#End Region

End Class
