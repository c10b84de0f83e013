' Sets up the geomag70 component from a coefficient file and uses it to compute magnetic
' declination for a date and position. It also simplifies point paths with Douglas-Peucker
' reduction, forwards plugin requests to frmMain, and rebuilds the Maps list from map info files
' in two folders. InitGeoMag70 must run before CalculateMagneticNorth can return anything but 0,
' because a failed or missing setup leaves GeoMag70 as Nothing. ReadMaps clears Maps first, so
' each call reloads it entirely from disk.
Imports System.IO

Partial Public Class cPublic

#Region "GeoMag"

    'Initialisiert das Programm geomag70
    Public Sub InitGeoMag70()

        ' The data folder copy is checked first, so it takes precedence over the copy in the
        ' application folder.
        Dim GeoMagkoeffizienten As String = Settings.DataFolder + StringDecoder.Decode(1466953537 Xor 1466919617)

        ' If not in the settings folder then get it from the local application folder
        If File.Exists(GeoMagkoeffizienten) = False Then
            GeoMagkoeffizienten = ApplicationFolder() + StringDecoder.Decode(1466953537 Xor 1466919645)
        End If

        ' When neither location has the file, the error is logged and GeoMag70 stays Nothing,
        ' which makes CalculateMagneticNorth return 0 instead of calling an uninitialised
        ' component.
        If File.Exists(GeoMagkoeffizienten) = False Then
            LogError(Script.CurrentContext, Script.CurrentInstruction, StringDecoder.Decode(1427584748 Xor 1427593354), StringDecoder.Decode(592765766 Xor 592733830), StringDecoder.Decode(374762524 >> 5 Xor 11710566), StringDecoder.Decode(-1613261981 Xor -1613293889), GeoMagkoeffizienten, False)
            GeoMag70 = Nothing
        Else

            Try

                ' Creation and init share one Try, so a throwing init also resets GeoMag70 to
                ' Nothing, the same state as a missing file.
                GeoMag70 = New geomag70dll.geomag70
                GeoMag70.init(GeoMagkoeffizienten)

            Catch ex As Exception

                LogError(Script.CurrentContext, Script.CurrentInstruction, StringDecoder.Decode(1747482806 << 1 Xor -800022774), StringDecoder.Decode(-1750102645 Xor -1750136757), StringDecoder.Decode(1652973735 Xor 1652980573), ex.Message, GeoMagkoeffizienten, False)
                GeoMag70 = Nothing

            End Try

        End If
    End Sub

    'Nach der Initialisierung der DLL geomag70 die Deklination ermitteln
    Public Function CalculateMagneticNorth(ByVal d As Date, ByVal lon As Double, ByVal lat As Double, ByVal alt As Double) As Double

        ' The Catch below also returns 0, so a result of 0 can come from no setup, a failed
        ' calculation or a real zero declination.
        If GeoMag70 Is Nothing Then
            Return 0
        End If

        ' Month and day come from Integer.ToString without padding, so 5 March gives "5" and "3"
        ' between the decoded separators.
        Dim Dat As String = d.Year.ToString + StringDecoder.Decode(-1785398705 Xor -1785399417) + d.Month.ToString + StringDecoder.Decode(862776760 Xor 862773360) + d.Day.ToString
        ' The culture's DecimalSeparator is replaced by a decoded string, so the number text is
        ' the same whatever culture the program runs under.
        Dim lo As String = lon.ToString.Replace(DecimalSeparator, StringDecoder.Decode(-730638514 Xor -730637350))
        Dim la As String = lat.ToString.Replace(DecimalSeparator, StringDecoder.Decode(1522144122 Xor 1522147310))
        Dim al As String = alt.ToString.Replace(DecimalSeparator, StringDecoder.Decode(-1750102645 Xor -1750105825))
        Try
            ' The altitude text gets a decoded prefix, and latitude is passed before longitude,
            ' the reverse of this function's parameter order.
            GeoMag70.calculate(Dat, StringDecoder.Decode(-654695260 Xor -654662996), StringDecoder.Decode(1121694424 Xor 1121661534) + al, la, lo)
            ' Degrees plus minutes as a fraction of a degree: ddeg 2 and dmin 30 give 2.5.
            Return GeoMag70.ddeg + (GeoMag70.dmin / 60)
        Catch ex As Exception

            ' The logged detail joins date, longitude, latitude and altitude so the failing input
            ' can be reproduced.
            LogError(Script.CurrentContext, Script.CurrentInstruction, StringDecoder.Decode(1941811202 Xor 1941823076), StringDecoder.Decode(-91827021 Xor -91860291), StringDecoder.Decode(-1891951026 >> 2 Xor -472988523), ex.Message, Dat & StringDecoder.Decode(1221313950 Xor 1221314838) & lo & StringDecoder.Decode(-1785398705 Xor -1785399609) & la & StringDecoder.Decode(1352105165 Xor 1352101957) & al, False)
            Return 0
        End Try
    End Function

#End Region

    Public Function SimplifyPath(SimplePoints As ArrayList, ToleranceMeters As Double) As ArrayList

        ' Abspeichern, Weg vereinfachen und rückspeichern
        Dim pl As New ArrayList()
        ' Each element must be a DravaRex.cSimplePoint, otherwise the For Each cast throws. The
        ' input list itself is not changed.
        For Each p As DravaRex.cSimplePoint In SimplePoints
            pl.Add(New cPoint(p.X, p.Y, p.Z, True))
        Next

        ' Points farther apart than ToleranceMeters from the simplified line are kept; the result
        ' is a new list.
        Dim rd As ArrayList = MapObjectTools.DouglasPeuckerReduction(pl, ToleranceMeters)
        Dim l As New ArrayList

        For Each p As cPoint In rd
            ' The reduced points are turned back into cSimplePoint objects from LocalX, LocalY and
            ' Altitude.
            l.Add(New DravaRex.cSimplePoint(p.LocalX, p.LocalY, p.Altitude))
        Next

        Return l
    End Function

#Region "Plugins"
    ' ************************************************************************************************
    ' Plugins
    ' ************************************************************************************************

    Public Function LoadPlugin(ByVal Key As String) As Boolean
        ' These plugin members hold no state of their own and only pass the key on to frmMain.
        Return frmMain.LoadPlugin(Key)
    End Function

    Public Function LoadPluginWithFocus(ByVal Key As String) As Boolean
        Return frmMain.LoadPluginWithFocus(Key)
    End Function

    Public Function UnloadPlugin(ByVal Key As String)
        frmMain.UnloadPlugin(Key)
    End Function

    Public Function IsPluginLoaded(ByVal Key As String) As Boolean
        Return frmMain.IsPluginLoaded(Key)
    End Function

    Public Function SendSystemMessageToPlugin(ByVal Key As String, ByVal MsgType As String, Optional ValueString As String = "", Optional ValueObject As Object = Nothing) As Boolean
        ' True is returned whatever happens, because the frmMain call gives back no result here.
        frmMain.SendSystemMessageToPlugin(Key, MsgType, ValueString, ValueObject)
        Return True
    End Function

#End Region

#Region "Maps"

    Public Function ReadMaps() As Boolean

        Maps.Clear()

        Dim myFiles() As String = Nothing

        Dim Counter As Integer = 0

        ' Quo 1x Maps
        If Settings.UseQuo1xMaps = True Then

            ' A missing Quo1x folder is handed to PrepareQuo1xMaps; if that fails, only the maps
            ' folder is read.
            If System.IO.Directory.Exists(Settings.Quo1xMapsFolder) = False Then
                If PrepareQuo1xMaps() = False Then
                    GoTo ReadGeoPDF
                End If
            End If

            If System.IO.Directory.Exists(Settings.Quo1xMapsFolder) Then

                Try
                    ' This first listing only checks for matching files. A failed listing leaves
                    ' myFiles Nothing, which is treated like an empty folder and triggers
                    ' PrepareQuo1xMaps.
                    myFiles = System.IO.Directory.GetFiles(Settings.Quo1xMapsFolder, StringDecoder.Decode((Not 1030269934) Xor -1030274937), IO.SearchOption.TopDirectoryOnly)
                Catch ex As Exception
                    LogError(Script.CurrentContext, Script.CurrentInstruction, StringDecoder.Decode(-654695260 Xor -654685502), StringDecoder.Decode(-629001093 Xor -628968891), StringDecoder.Decode(838990043 Xor 838990813), ex.Message, Settings.Quo1xMapsFolder, True)
                End Try

                If myFiles Is Nothing Then

                    If PrepareQuo1xMaps() = False Then
                        GoTo ReadGeoPDF
                    End If

                Else
                    If myFiles.Length < 1 Then
                        If PrepareQuo1xMaps() = False Then
                            GoTo ReadGeoPDF
                        End If
                    End If
                End If

                Try
                    ' The folder is listed again so files created by PrepareQuo1xMaps are
                    ' included.
                    myFiles = System.IO.Directory.GetFiles(Settings.Quo1xMapsFolder, StringDecoder.Decode(968615138 + -1644950738 Xor -676338554), IO.SearchOption.TopDirectoryOnly)
                Catch ex As Exception
                    LogError(Script.CurrentContext, Script.CurrentInstruction, StringDecoder.Decode(1315246930 Xor 1315274036), StringDecoder.Decode(-1006058402 Xor -1006091680), StringDecoder.Decode(663366492 Xor 663367846), ex.Message, Settings.Quo1xMapsFolder, True)
                End Try

                If myFiles IsNot Nothing Then
                    For i As Integer = 0 To myFiles.Length - 1
                        ' Counter adds one for each info file that ReadMapPluginInfoFile rejects,
                        ' across both folders.
                        If Not ReadMapPluginInfoFile(myFiles(i), Settings.Quo1xMapsFolder) Then Counter += 1
                    Next
                End If
            End If
        End If

' The maps folder is read in every case, whether Quo1x maps were used, prepared or skipped.
ReadGeoPDF:

        If System.IO.Directory.Exists(Settings.MapsFolder) Then

            ' Reset so that a failed listing here does not reuse the Quo1x file list.
            myFiles = Nothing
            Try
                myFiles = System.IO.Directory.GetFiles(Settings.MapsFolder, StringDecoder.Decode(185616065 Xor 185619031), IO.SearchOption.TopDirectoryOnly)
            Catch ex As Exception
                LogError(Script.CurrentContext, Script.CurrentInstruction, StringDecoder.Decode(1652973735 Xor 1652952769), StringDecoder.Decode(-(1136814687) Xor -1136847969), StringDecoder.Decode(-878226227 Xor -878229297), ex.Message, Settings.MapsFolder, True)
            End Try

            If myFiles IsNot Nothing Then

                For i As Integer = 0 To myFiles.Length - 1
                    If Not ReadMapPluginInfoFile(myFiles(i), Settings.MapsFolder) Then Counter += 1
                Next
            End If
        End If

        ' One message box covers all rejected files, shown only after both folders are done.
        If Counter > 0 Then
            MessageBox.Show(GetLanguageValue(5), Script.CurrentContext + GetLanguageValue(6), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        Try
            ' A sort failure is only logged; Maps stays unsorted and the return value is not
            ' affected.
            Maps.Sort()
        Catch ex As Exception
            LogError(Script.CurrentContext, Script.CurrentInstruction, StringDecoder.Decode(1953994855 << 4 Xor 1199171606), StringDecoder.Decode(1652973735 Xor 1653008025), StringDecoder.Decode(-527642676 - 750678424 Xor -1278328258), ex.Message, "", False)
        End Try

        ' True only when every info file in both folders was accepted.
        If Counter > 0 Then Return False Else Return True
    End Function

#End Region

End Class
