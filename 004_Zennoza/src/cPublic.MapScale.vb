' Converts between a map view's coordinate extent, its pixel size and an on-screen map scale, and
' reads the per-coordinate-system zoom and view-altitude tables these calculations rely on.
' CalculateMetersPerPixel measures ground meters per pixel, either straight from metric
' coordinates or through WGS84 points and CalculateDistanceWgs. CalculateMapScale turns that into
' a scale shown in the main form, and SetMapScale inverts it into a new zoom factor. ReadCoordSys
' fills Coord.Sys from CoordSys.xml, which GetViewAltitude then interpolates, while
' ResetTileBuffers empties the tile caches.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Xml.XPath

Partial Public Class cPublic



    ''' <summary>
    ''' Returns the mean of the horizontal and vertical meters per pixel, and passes each axis back
    ''' through the ByRef arguments. For a non-metric system the width is measured along the middle
    ''' row of the extent and the height along the middle column, so a single pair of corners does
    ''' not skew the result. A conversion error logs the exception and returns -1, and the ByRef
    ''' values may then be only partly set.
    ''' </summary>
    Public Function CalculateMetersPerPixel(ByVal ZoomFactor As Double, ByVal CrdSysId As Integer, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal Xpix As Integer, ByVal Ypix As Integer, ByRef MetersPerPixelX As Double, ByRef MetersPerPixelY As Double) As Double

        Dim MpP As Double
        Dim xMean As Double, yMean As Double
        Dim Xwgs1 As Double, Ywgs1 As Double, Xwgs2 As Double, Ywgs2 As Double

        ' Metric extents are divided directly. For example, X1=1000, X2=3000 and Xpix=1000 give 2
        ' m per pixel. The result is signed, so it is positive only when X2>X1 and Y2>Y1.
        If GetCoordSysUnit(CoordSysUnitKey(CrdSysId)) = "M" Then
            MetersPerPixelX = (X2 - X1) / Xpix
            MetersPerPixelY = (Y2 - Y1) / Ypix
            MpP = (MetersPerPixelX + MetersPerPixelY) / 2
        Else
            Try
                xMean = (X1 + X2) / 2
                yMean = (Y1 + Y2) / 2
                ' Both ends of the width are taken at the mean Y, so the distance runs across the
                ' centre of the view.
                WorldConverter.MathConvert(CrdSysId, KoordinatniIndexi.WGS84, X1, yMean, Xwgs1, Ywgs1)
                WorldConverter.MathConvert(CrdSysId, KoordinatniIndexi.WGS84, X2, yMean, Xwgs2, Ywgs2)
                MetersPerPixelX = CalculateDistanceWgs(Xwgs1, Ywgs1, Xwgs2, Ywgs2) / Xpix
                ' Both ends of the height are taken at the mean X.
                WorldConverter.MathConvert(CrdSysId, KoordinatniIndexi.WGS84, xMean, Y1, Xwgs1, Ywgs1)
                WorldConverter.MathConvert(CrdSysId, KoordinatniIndexi.WGS84, xMean, Y2, Xwgs2, Ywgs2)
                MetersPerPixelY = CalculateDistanceWgs(Xwgs1, Ywgs1, Xwgs2, Ywgs2) / Ypix
                MpP = (MetersPerPixelX + MetersPerPixelY) / 2
            Catch ex As Exception
                LogError(Script.cModuleName, Script.cProcName, "", "", "", ex.Message, "", False)
                MpP = -1
            End Try
        End If

        Return MpP

    End Function

    ''' <summary>
    ''' Divides ground meters per pixel by the physical meters one screen pixel covers. For example,
    ''' a 400 mm monitor over 1600 working-area pixels gives 0.00025 m, and 2 m per pixel then gives
    ''' a scale of 8000.
    ''' </summary>
    Public Sub CalculateMapScale(ByVal MetersPerPixelX As Double)

        Dim MetersPerMPixel As Double, MapScale As Double

        ' A width under 1 mm counts as unconfigured, so no physical scale can be derived and the
        ' scale panel is hidden.
        If Settings.MonitorWidthInMillimeters < 1 Then
            frmMain.sbarMapScale.Text = "<?>"
            frmMain.pnlMapScale.Visible = False
        Else
            MetersPerMPixel = Settings.MonitorWidthInMillimeters / 1000 / Screen.PrimaryScreen.WorkingArea.Width
            MapScale = Math.Round(MetersPerPixelX / MetersPerMPixel, 0)
            ' Keeps the value inside the control's Minimum..Maximum. A -1 failure value from
            ' CalculateMetersPerPixel becomes a negative scale and takes the hidden branch.
            If MapScale > 0.0# And MapScale >= CDbl(frmMain.numMapScale.Minimum) And MapScale <= CDbl(frmMain.numMapScale.Maximum) Then
                frmMain.numMapScale.Value = CDec(MapScale)
                frmMain.numMapScale.Refresh()
                frmMain.pnlMapScale.Visible = True
            Else
                frmMain.sbarMapScale.Text = "<?>"
                frmMain.pnlMapScale.Visible = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Value is the requested scale number. It is turned into target ground meters per pixel, and
    ''' the zoom factor is scaled by the ratio of target to current meters per pixel. For example,
    ''' zoom 10, current 2 m/px, 0.00025 m screen pixels and Value 16000 give a target of 4 m/px and
    ''' a new zoom of 20.
    ''' </summary>
    Public Sub SetMapScale(ByVal Value As Integer)

        Dim MetersPerMPixel As Double, NewZoomFactor As Double, NewMapScale As Double
        Dim MpP As Double, MpPX As Double = -1, MpPY As Double = -1

        If Settings.MonitorWidthInMillimeters < 1 Then
            MessageBox.Show(GetLanguageValue(726, "", "", "", "", "", "", ""), Script.cModuleName + GetLanguageValue(728, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        MpP = CalculateMetersPerPixel(MapScreen.ZoomFactor, MapScreen.CrdSysId, MapScreen.X1, MapScreen.Y1, MapScreen.X2, MapScreen.Y2, MapScreen.Xpix, MapScreen.Ypix, MpPX, MpPY)
        MetersPerMPixel = Settings.MonitorWidthInMillimeters / 1000 / Screen.PrimaryScreen.WorkingArea.Width
        NewMapScale = MetersPerMPixel * Value
        NewZoomFactor = MapScreen.ZoomFactor / MpP * NewMapScale

        ' A zoom outside the current limits only warns, leaving the view untouched.
        If NewZoomFactor < MapScreen.ZoomMin Or NewZoomFactor > MapScreen.ZoomMax Then
            MessageBox.Show(GetLanguageValue(727, "", "", "", "", "", "", ""), Script.cModuleName + GetLanguageValue(728, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' The old view is saved before ZoomFactor changes. Screen coordinates are then recomputed
        ' from the new zoom before the redraw uses them.
        MapScreen.SetPreviousMapView()
        MapScreen.ZoomFactor = NewZoomFactor
        CalculateMapScreenCoordinates()
        RedrawScreen(True, True, True, True, True)

        ' Zoom-in lowers the factor, so it is disabled at ZoomMin, and zoom-out is disabled at
        ' ZoomMax.
        If MapScreen.ZoomFactor <= MapScreen.ZoomMin Then
            frmMain.btnZoomIn.Enabled = False
        Else
            frmMain.btnZoomIn.Enabled = True
        End If
        If MapScreen.ZoomFactor >= MapScreen.ZoomMax Then
            frmMain.btnZoomOut.Enabled = False
        Else
            frmMain.btnZoomOut.Enabled = True
        End If
        frmMain.SendSystemMessage("ZoomAltitude", "", Nothing)

    End Sub

    ''' <summary>
    ''' Builds one cCrdSysInfo per display-menu entry enabled for "DispMenu" use, skipping the
    ''' "UTM-WGS84" entry. Each menu item's Description holds the numeric system id, and
    ''' GetCoordSysName fills the axis names through its ByRef arguments.
    ''' </summary>
    Public Function GetAvailableCoordinateSystems() As ArrayList

        Dim RetVal As New ArrayList
        Dim CrdSys As DravaRex.cCrdSysInfo
        Dim i As Integer

        For i = 0 To frmMain.mnuDispCrdSys.MenuCommands.Count - 1 Step 1
            If frmMain.mnuDispCrdSys.MenuCommands(i).Text = "UTM-WGS84" Then Continue For
            If GetCoordSysUse(CInt(frmMain.mnuDispCrdSys.MenuCommands(i).Description), "DispMenu") = True Then
                CrdSys = New DravaRex.cCrdSysInfo
                CrdSys.Id = CStr(Val(frmMain.mnuDispCrdSys.MenuCommands(i).Description))
                CrdSys.Name = frmMain.mnuDispCrdSys.MenuCommands(i).Text
                GetCoordSysName(CoordSysNameKey(CrdSys.Id), CrdSys.NameX, CrdSys.NameY)
                RetVal.Add(CrdSys)
            End If
        Next

        Return RetVal

    End Function

    ''' <summary>
    ''' Each buffer is disposed and cleared in its own Try, so a failure in one does not stop the
    ''' others from being emptied. If a Dispose throws partway through, that buffer's Clear is
    ''' skipped and the remaining tiles stay in it.
    ''' </summary>
    Public Sub ResetTileBuffers()

        Dim Tile As cQuoMap.sTileQMS
        Dim OsmTile As cTileOSM
        Dim FeatureTile As cTileOSOS

        Try
            ' This buffer is walked by index and each item is cast, and only the item's inner Tile
            ' is disposed.
            For i As Integer = 0 To TileBufferQMS.Count - 1 Step 1
                Tile = CType(TileBufferQMS.Item(i), cQuoMap.sTileQMS)
                If Tile.Tile IsNot Nothing Then Tile.Tile.Dispose()
            Next
            TileBufferQMS.Clear()
        Catch ex As Exception
            LogError(Script.cModuleName, Script.cProcName, "", "", "", ex.Message, "", False)
        End Try

        Try
            For Each OsmTile In TileBufferOSM
                If OsmTile IsNot Nothing Then OsmTile.Dispose()
            Next
            TileBufferOSM.Clear()
        Catch ex As Exception
            LogError(Script.cModuleName, Script.cProcName, "", "", "", ex.Message, "", False)
        End Try

        Try
            For Each FeatureTile In TileBufferOSOS
                If FeatureTile IsNot Nothing Then FeatureTile.Dispose()
            Next
            TileBufferOSOS.Clear()
        Catch ex As Exception
            LogError(Script.cModuleName, Script.cProcName, "", "", "", ex.Message, "", False)
        End Try

        Try
            For Each ApiTile As cTileOSAPI In TileBufferOSAPI
                If ApiTile IsNot Nothing Then ApiTile.Dispose()
            Next
            TileBufferOSAPI.Clear()
        Catch ex As Exception
            LogError(Script.cModuleName, Script.cProcName, "", "", "", ex.Message, "", False)
        End Try

        ClearMemory("cPublic.ResetTileBuffers")

    End Sub

    ''' <summary>
    ''' Interpolates a view altitude linearly between the two table rows whose Zoom values bracket
    ''' the current zoom. For example, rows (Zoom 10, Value 1000) and (Zoom 20, Value 3000) at zoom
    ''' 15 give a factor of 0.5 and 2000. It returns 0 when no system matches or the zoom lies
    ''' outside the table, and -1 on an exception.
    ''' </summary>
    Public Function GetViewAltitude() As Double

        Dim CrdSysIndex As Integer
        Dim Level As Integer
        Dim VALower As sViewAltitudeData
        Dim VAUpper As sViewAltitudeData
        Dim VAFactor As Double
        Dim VAValue As Double

        Try
            For CrdSysIndex = 1 To UBound(Coord.Sys)
                If Coord.Sys(CrdSysIndex).Id = MapScreen.CrdSysId Then
                    ' Rows must be in ascending Zoom order. Slot 0 is unused, because ReadCoordSys
                    ' fills from index 1. When the zoom equals a row's Zoom exactly, the first
                    ' interval containing it wins.
                    For Level = 1 To UBound(Coord.Sys(CrdSysIndex).ViewAltitude) - 1
                        VALower = Coord.Sys(CrdSysIndex).ViewAltitude(Level)
                        VAUpper = Coord.Sys(CrdSysIndex).ViewAltitude(Level + 1)
                        If MapScreen.ZoomFactor >= VALower.Zoom And MapScreen.ZoomFactor <= VAUpper.Zoom Then
                            VAFactor = (MapScreen.ZoomFactor - VALower.Zoom) / (VAUpper.Zoom - VALower.Zoom)
                            VAValue = VALower.Value + (VAUpper.Value - VALower.Value) * VAFactor
                            GetViewAltitude = VAValue
                            Exit Function
                        End If
                    Next
                End If
            Next
            GetViewAltitude = 0
        Catch ex As Exception
            LogError(Script.cModuleName, Script.cProcName, "", "", "", ex.Message, MapScreen.CrdSysId.ToString & "-" & MapScreen.ZoomFactor.ToString, False)
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' Ensures the user copy of CoordSys.xml exists, then rebuilds Coord.Sys from it. Every array
    ''' is redimensioned to the node count and filled from index 1, so slot 0 stays empty. Missing
    ''' attributes read as 0 through Val.
    ''' </summary>
    Public Sub ReadCoordSys()

        Dim MyApplicationData As String
        Dim CrdSysI As Integer, ZoomRangeI As Integer, ViewAltitudeI As Integer
        Dim MyXPathDocument As XPathDocument = Nothing
        Dim MyXPathNavigator As XPathNavigator = Nothing
        Dim XPathSelector As String
        Dim MyXPathNodeIterator1 As XPathNodeIterator = Nothing, MyXPathNodeIterator2 As XPathNodeIterator = Nothing, MyXPathNodeIterator3 As XPathNodeIterator = Nothing

        Try
            MyApplicationData = ApplicationDataFolder() & "\CoordSys.xml"
            CreateApplicationData(MyApplicationData, "CoordSys.xml")
            MyXPathDocument = New XPathDocument(MyApplicationData)
            MyXPathNavigator = MyXPathDocument.CreateNavigator

            XPathSelector = "/CoordSys/General/Sys"
            MyXPathNodeIterator1 = MyXPathNavigator.[Select](XPathSelector)

            ReDim Coord.Sys(MyXPathNodeIterator1.Count)
            For CrdSysI = 1 To MyXPathNodeIterator1.Count
                MyXPathNodeIterator1.MoveNext()
                Coord.Sys(CrdSysI).Id = CInt(Val(MyXPathNodeIterator1.Current.GetAttribute("Id", String.Empty)))
                Coord.Sys(CrdSysI).ZoomMin = Val(MyXPathNodeIterator1.Current.GetAttribute("ZoomMin", String.Empty))
                Coord.Sys(CrdSysI).ZoomMax = Val(MyXPathNodeIterator1.Current.GetAttribute("ZoomMax", String.Empty))

                ' Child tables are selected from elements named Sys1, Sys2 and so on, by position,
                ' not from the Sys node just read. The file must therefore list these elements in
                ' the same order as its Sys entries.
                XPathSelector = "/CoordSys/General/Sys" & CrdSysI.ToString & "/ZoomRange"
                MyXPathNodeIterator2 = MyXPathNavigator.[Select](XPathSelector)

                ReDim Coord.Sys(CrdSysI).ZoomRange(MyXPathNodeIterator2.Count)
                For ZoomRangeI = 1 To MyXPathNodeIterator2.Count
                    MyXPathNodeIterator2.MoveNext()
                    Coord.Sys(CrdSysI).ZoomRange(ZoomRangeI).Min = Val(MyXPathNodeIterator2.Current.GetAttribute("Min", String.Empty))
                    Coord.Sys(CrdSysI).ZoomRange(ZoomRangeI).Max = Val(MyXPathNodeIterator2.Current.GetAttribute("Max", String.Empty))
                    Coord.Sys(CrdSysI).ZoomRange(ZoomRangeI).Factor = Val(MyXPathNodeIterator2.Current.GetAttribute("Factor", String.Empty))
                Next

                XPathSelector = "/CoordSys/General/Sys" & CrdSysI.ToString & "/ViewAltitude"
                MyXPathNodeIterator3 = MyXPathNavigator.[Select](XPathSelector)

                ReDim Coord.Sys(CrdSysI).ViewAltitude(MyXPathNodeIterator3.Count)
                For ViewAltitudeI = 1 To MyXPathNodeIterator3.Count
                    MyXPathNodeIterator3.MoveNext()
                    Coord.Sys(CrdSysI).ViewAltitude(ViewAltitudeI).Zoom = Val(MyXPathNodeIterator3.Current.GetAttribute("Zoom", String.Empty))
                    Coord.Sys(CrdSysI).ViewAltitude(ViewAltitudeI).Value = Val(MyXPathNodeIterator3.Current.GetAttribute("Value", String.Empty))
                Next
            Next
        Catch ex As Exception
            LogError(Script.cModuleName, Script.cProcName, "", "", "", ex.Message, "", True)
        End Try

    End Sub

    ''' <summary>
    ''' Great-circle distance in meters on a sphere with a fixed radius, using the spherical law of
    ''' cosines. X is longitude and Y is latitude, both in degrees. For example, two equator points
    ''' 1 degree apart give about 111.2 km.
    ''' </summary>
    Public Function CalculateDistanceWgs(ByVal Xs As Double, ByVal Ys As Double, ByVal Xe As Double, ByVal Ye As Double) As Double

        Dim EquatorialRadius As Double = 6370998.685023
        Dim DistanceRadius As Double
        Dim XFrom As Double, YFrom As Double, XTo As Double, YTo As Double

        XFrom = Xs * (Math.PI / 180)
        YFrom = Ys * (Math.PI / 180)
        XTo = Xe * (Math.PI / 180)
        YTo = Ye * (Math.PI / 180)

        ' For identical or nearly identical points, rounding can push the Acos argument just past
        ' 1 and produce NaN. That NaN, like any non-finite result, is turned into 0 below.
        DistanceRadius = EquatorialRadius * Acos(Sin(YFrom) * Sin(YTo) + Cos(YFrom) * Cos(YTo) * Cos(XTo - XFrom))
        If Double.IsInfinity(DistanceRadius) Then DistanceRadius = 0
        If Double.IsNaN(DistanceRadius) Then DistanceRadius = 0
        If Double.IsNegativeInfinity(DistanceRadius) Then DistanceRadius = 0
        If Double.IsPositiveInfinity(DistanceRadius) Then DistanceRadius = 0

        Return DistanceRadius

    End Function

    ''' <summary>
    ''' Initial great-circle bearing in degrees clockwise from north, such as 90 from (0,0) to
    ''' (1,0). IEEERemainder keeps the angle in -180..180, and Negative=False shifts negative angles
    ''' into 0..360.
    ''' </summary>
    Public Function CalculateBearingWgs(ByVal Xs As Double, ByVal Ys As Double, ByVal Xe As Double, ByVal Ye As Double, Optional ByVal Negative As Boolean = True) As Double

        Dim XFrom As Double, YFrom As Double, XTo As Double, YTo As Double
        Dim Bearing As Double
        Dim BearingNegative As Double

        XFrom = Xs * (Math.PI / 180)
        YFrom = Ys * (Math.PI / 180)
        XTo = Xe * (Math.PI / 180)
        YTo = Ye * (Math.PI / 180)

        BearingNegative = Atan2(Sin(XTo - XFrom) * Cos(YTo), Cos(YFrom) * Sin(YTo) - Sin(YFrom) * Cos(YTo) * Cos(XTo - XFrom))
        Bearing = IEEERemainder(BearingNegative, 2 * Math.PI) * 180 / Math.PI
        If Negative = False Then
            If Bearing < 0 Then Bearing += 360
        End If
        If Double.IsInfinity(Bearing) Then Bearing = 0
        If Double.IsNaN(Bearing) Then Bearing = 0
        If Double.IsNegativeInfinity(Bearing) Then Bearing = 0
        If Double.IsPositiveInfinity(Bearing) Then Bearing = 0

        Return Bearing

    End Function


End Class
