' Partial class cPublic handles map-view navigation: zooming to a loaded map's scale, panning by
' button, drag or centering, and zooming about a pixel. It also converts between screen pixels and
' map coordinates, keeps a keyed store of global variables, and lists OSM tiles as strings. All
' view methods share the MapScreen state. They change its center (Xc, Yc) or ZoomFactor, call
' CalculateMapScreenCoordinates to rebuild the visible extent X1..Y2, and then redraw. The pixel
' conversions read that extent, so any change to center or zoom must be followed by a
' recalculation before converting.
Imports System.Math
Imports DravaRex
Imports System.Web.Script.Serialization

Partial Public Class cPublic

#Region " Map handling "
    ''' <summary>
    ''' Applies the found map's ZoomFactor to the screen, keeps the current center, and picks the
    ''' matching zoom step. It returns False and logs when no map has the key.
    ''' </summary>
    Public Function ZoomToLoadedMap(ByVal Key As String) As Boolean
        Dim m As cMap = FindMap(Key)
        If m Is Nothing Then
            LogError(Script.Name, Script.Id, "cPublic", "ZoomToMap", "", "Map is not loaded.", Key, False)
            Return False
        End If

        SetMouseCursor(Cursors.WaitCursor)

        MapScreen.ZoomFactor = m.ZoomFactor
        MapScreen.ZoomStep = GetZoomStep(m.CrdSysId, m.ZoomFactor)
        CalculateMapScreenCoordinates()
        RedrawScreen(True, True, True, True, True)

        ' ZoomIn and ZoomOut return at once while their button is disabled, so both buttons are
        ' turned back on after a new scale is applied.
        frmMain.btnZoomIn.Enabled = True
        frmMain.btnZoomOut.Enabled = True

        SetMouseCursor(Cursors.Default)
        frmMain.SendSystemMessage("ScaleChangedByMap", "", Nothing)
        Return True
    End Function

    ''' <summary>
    ''' Returns one delimited string per tile covering the rectangle at ZoomId. It returns Nothing
    ''' when the key is not found or GetTiles throws.
    ''' </summary>
    Public Function GetOSMTiles(ByVal MapKey As String, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal ZoomId As Integer) As ArrayList
        Dim m As cMapOSM = FindLoadedMap(MapKey)
        If m Is Nothing Then
            LogError(Script.Name, Script.Id, "cPublic", "GetOSMTiles", "", "Map is not loaded.", MapKey, False)
            Return Nothing
        End If

        Dim Tiles As ArrayList = Nothing
        Try
            Tiles = m.GetTiles(X1, Y1, X2, Y2, ZoomId)
        Catch ex As Exception
            LogError(Script.Name, Script.Id, "cPublic", "GetOSMTiles", "", ex.Message, MapKey, False)
            Return Nothing
        End Try

        Dim Tl As New ArrayList
        For Each t As cTileOSM In Tiles
            Tl.Add(t.ToDelimitedString)
        Next
        ' Only the strings leave this method, so the tile list is cleared once it has been
        ' converted.
        Tiles.Clear()
        Tiles = Nothing

        Return Tl
    End Function

    Public Sub RedrawLicensesOnMap()
        If frmMain.fExplorer Is Nothing Then Exit Sub
        frmMain.fExplorer.DisplayLicensesOnMap()
    End Sub

    ''' <summary>
    ''' Only cMxRasterMap and NestedMxt maps hold resources that are released here; every other map
    ''' type is skipped.
    ''' </summary>
    Public Sub FreeMxMapHandles()
        For Each ms As cMap In Maps
            If TypeOf ms Is cMxRasterMap Then
                Dim m As cMxRasterMap = ms
                m.FreeHandles()
            ElseIf TypeOf ms Is MapTypes.NestedMxt Then
                Dim m As MapTypes.NestedMxt = ms
                m.CloseTileFiles()
            End If
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Each variable is disposed before the list is emptied.
    ''' </summary>
    Public Sub ClearGlobalVariables()
        For Each gv As cGlobalVariable In GlobalVariables
            gv.Dispose()
        Next
        GlobalVariables.Clear()
    End Sub

#Region "Global variables"
    ''' <summary>
    ''' Overwrites the first entry whose key matches, otherwise appends a new one. When keys are set
    ''' only through this method, each key appears at most once.
    ''' </summary>
    Public Sub SetGlobalVariable(ByVal Key As String, ByVal Value As Object)
        For Each gv As cGlobalVariable In GlobalVariables
            If gv.Key = Key Then
                gv.Value = Value
                Exit Sub
            End If
        Next
        GlobalVariables.Add(New cGlobalVariable(Key, Value))
    End Sub

    ''' <summary>
    ''' Returns Nothing for an unknown key, so a missing key cannot be told apart from one stored
    ''' with Nothing.
    ''' </summary>
    Public Function GetGlobalVariable(ByVal Key As String) As Object
        For Each gv As cGlobalVariable In GlobalVariables
            If gv.Key = Key Then Return gv.Value
        Next
        Return Nothing
    End Function

    Public Sub RemoveGlobalVariable(ByVal Key As String)
        For Each gv As cGlobalVariable In GlobalVariables
            If gv.Key = Key Then
                ' Removing during For Each invalidates the enumerator, so the loop must exit
                ' straight after the Remove.
                GlobalVariables.Remove(gv)
                Exit Sub
            End If
        Next
    End Sub
#End Region

#Region "Screen Coordinates Functions"
    ''' <summary>
    ''' ZoomFactor is map units per pixel. For example, Xc=1000, Xpix=800 and ZoomFactor=2 give
    ''' X1=200 and X2=1800. The Y half-span is divided by ZoomCorrectionY.
    ''' </summary>
    Public Sub CalculateMapScreenCoordinates()
        ' The correction is refreshed first because the Y extent below divides by it.
        CalculateZoomCorrectionY(MapScreen.CrdSysId, MapScreen.ZoomFactor, MapScreen.Xc, MapScreen.Yc, MapScreen.Xpix, MapScreen.Ypix)
        Try
            MapScreen.X1 = MapScreen.Xc - MapScreen.Xpix / 2.0F * MapScreen.ZoomFactor
            MapScreen.Y1 = MapScreen.Yc - MapScreen.Ypix / 2.0F * (MapScreen.ZoomFactor / MapScreen.ZoomCorrectionY)
            MapScreen.X2 = MapScreen.Xc + MapScreen.Xpix / 2.0F * MapScreen.ZoomFactor
            MapScreen.Y2 = MapScreen.Yc + MapScreen.Ypix / 2.0F * (MapScreen.ZoomFactor / MapScreen.ZoomCorrectionY)
        Catch ex As Exception
            LogError(Script.Name, Script.Id, "cPublic", "CalculateMapScreenCoords", "", ex.Message, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Outside WGS84 the correction is 1. In WGS84 it measures an equal coordinate span (smaller
    ''' pixel side × ZoomFactor) east-west and north-south through the center and stores DY/DX. For
    ''' example, DX=50 and DY=100 give 2, so a pixel covers ZoomFactor/2 in Y.
    ''' </summary>
    Public Sub CalculateZoomCorrectionY(ByVal CrdSysId As Integer, ByVal ZoomFactor As Double, ByVal Xc As Double, ByVal Yc As Double, ByVal Xpix As Double, ByVal Ypix As Double)
        If CrdSysId <> KoordinatniIndexi.WGS84 Then
            MapScreen.ZoomCorrectionY = 1.0#
            Exit Sub
        End If

        Dim m As Integer = Xpix
        If Ypix < Xpix Then m = Ypix

        Dim d As Double = m * ZoomFactor
        Dim X1 As Double = Xc - d
        Dim X2 As Double = Xc + d
        Dim Y1 As Double = Yc - d
        Dim Y2 As Double = Yc + d

        Dim DX As Double = CalculateDistanceWgs(X1, Yc, X2, Yc)
        Dim DY As Double = CalculateDistanceWgs(Xc, Y1, Xc, Y2)
        ' When DX is zero, the previous correction is kept.
        If DX <> 0.0# Then MapScreen.ZoomCorrectionY = DY / DX
    End Sub

    Public Sub ResetZoomCorrectionY()
        CalculateZoomCorrectionY(MapScreen.CrdSysId, MapScreen.ZoomFactor, MapScreen.Xc, MapScreen.Yc, MapScreen.Xpix, MapScreen.Ypix)
    End Sub

    ''' <summary>
    ''' Y is measured down from Y2 because pixel rows grow downward. For example, X1=200,
    ''' ZoomFactor=2 and pX=100 give lX=400.
    ''' </summary>
    Public Sub MapScreenPixToXY(ByVal pX As Single, _
                                ByVal pY As Single, _
                                ByRef lX As Double, _
                                ByRef lY As Double)
        Try
            lX = MapScreen.X1 + pX * MapScreen.ZoomFactor
            lY = MapScreen.Y2 - pY * (MapScreen.ZoomFactor / MapScreen.ZoomCorrectionY)
        Catch ex As Exception
            LogError(Script.Name, Script.Id, "cPublic", "MapScreenPixToXY", "", ex.Message, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Exact inverse of MapScreenPixToXY: (400-200)/2 gives pX=100 again.
    ''' </summary>
    Public Sub MapScreenXYToPix(ByVal lX As Double, _
                                ByVal lY As Double, _
                                ByRef pX As Single, _
                                ByRef pY As Single)
        Try
            pX = (lX - MapScreen.X1) / MapScreen.ZoomFactor
            pY = (MapScreen.Y2 - lY) / (MapScreen.ZoomFactor / MapScreen.ZoomCorrectionY)
        Catch ex As Exception
            LogError(Script.Name, Script.Id, "cPublic", "MapScreenXYToPix", "", ex.Message, "", False)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' The input point is converted into the screen's coordinate system before it becomes the
    ''' center. The cross is drawn after the redraw.
    ''' </summary>
    Public Sub CenterMap(ByVal CrdSysId As Integer, ByVal Xc As Double, ByVal Yc As Double, ByVal DrawSelectionCross As Boolean)
        frmMain.Cursor = Cursors.WaitCursor
        MapScreen.SetPreviousMapView()

        WorldConverter.MathConvert(CrdSysId, MapScreen.CrdSysId, Xc, Yc, MapScreen.Xc, MapScreen.Yc)
        CalculateMapScreenCoordinates()
        RedrawScreen(True, True, True, True, True)
        SetGoogleMapsView(True, False, False)

        If DrawSelectionCross Then DrawCross(CrdSysId, Xc, Yc)

        frmMain.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Draws full-width and full-height red lines through the point on the RealTime layer. The
    ''' Clear wipes anything else on that layer.
    ''' </summary>
    Public Sub DrawCross(ByVal CrdSysId As Integer, ByVal Xc As Double, ByVal Yc As Double)
        Dim lX As Double, lY As Double
        WorldConverter.MathConvert(CrdSysId, MapScreen.CrdSysId, Xc, Yc, lX, lY)
        Dim pX As Single, pY As Single
        MapScreenXYToPix(lX, lY, pX, pY)

        Dim g As Graphics = Graphics.FromImage(Img.RealTime)
        g.Clear(Color.Transparent)
        g.SmoothingMode = Settings.RealTimeSmoothing
        g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit

        Dim p As New Pen(Color.Red, 1.0F)
        g.DrawLine(p, pX, 0.0F, pX, MapScreen.Ypix)
        g.DrawLine(p, 0.0F, pY, MapScreen.Xpix, pY)
        p.Dispose()
        g.Dispose()

        frmMain.picMap.Refresh()
    End Sub

    ''' <summary>
    ''' Moves the center by half the visible span: 1 left, 2 right, 3 up, 4 down. For example,
    ''' X1=200 and Xc=1000 give Xc=200 for case 1. Any other value leaves the center alone but still
    ''' redraws.
    ''' </summary>
    Public Sub MoveMap(ByVal mVal As Integer)
        frmMain.Cursor = Cursors.WaitCursor
        MapScreen.SetPreviousMapView()

        Try
            Select Case mVal
                Case 1 : MapScreen.Xc -= (MapScreen.Xc - MapScreen.X1)
                Case 2 : MapScreen.Xc += (MapScreen.X2 - MapScreen.Xc)
                Case 3 : MapScreen.Yc += (MapScreen.Y2 - MapScreen.Yc)
                Case 4 : MapScreen.Yc -= (MapScreen.Yc - MapScreen.Y1)
            End Select
        Catch ex As Exception
            LogError(Script.Name, Script.Id, "cPublic", "MoveMap", "", ex.Message, "", False)
        End Try

        CalculateMapScreenCoordinates()
        RedrawScreen(True, True, True, True, True)
        SetGoogleMapsView(True, False, False)

        frmMain.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' MouseAction 1 (press) does nothing, 2 runs during the move and 3 on release. Dragging 10 px
    ''' right at ZoomFactor 2 moves Xc 20 units left. Dragging down increases Yc.
    ''' </summary>
    Public Sub DragMap(ByVal MouseAction As Integer, ByRef sX As Integer, ByRef sY As Integer, ByVal eX As Integer, ByVal eY As Integer)
        Select Case MouseAction
            Case 1
            Case 2
                If MapScreen.SmoothPan Then
                    MapScreen.Xc += (sX - eX) * MapScreen.ZoomFactor
                    MapScreen.Yc += (eY - sY) * (MapScreen.ZoomFactor / MapScreen.ZoomCorrectionY)
                    CalculateMapScreenCoordinates()
                    RedrawScreen(True, False, False, False, False)
                    ' The start point is passed ByRef and reset here, so the next move event adds
                    ' only its own delta.
                    sX = eX
                    sY = eY
                Else
                    ' Without smooth panning, the composed image is only drawn offset while
                    ' dragging. The real shift is applied once on release, from the original start
                    ' point.
                    Dim g As Graphics = frmMain.picMap.CreateGraphics
                    g.DrawImage(Img.All, eX - sX, eY - sY)
                    g.Dispose()
                End If
                SetGoogleMapsView(True, False, False)
            Case 3
                If Not MapScreen.SmoothPan Then
                    MapScreen.Xc += (sX - eX) * MapScreen.ZoomFactor
                    MapScreen.Yc += (eY - sY) * MapScreen.ZoomFactor / MapScreen.ZoomCorrectionY
                    CalculateMapScreenCoordinates()
                End If
                RedrawScreen(True, True, True, True, True)
        End Select
    End Sub

    ''' <summary>
    ''' The map point under the cursor is kept fixed: its coordinates are taken before zooming, and
    ''' the center is shifted afterwards so the same pixel maps back to them. Passing (-1,-1) zooms
    ''' about the center.
    ''' </summary>
    Public Function ZoomIn(ByVal lpX As Integer, ByVal lpY As Integer, Optional ByVal WheelStep As Integer = 0, Optional ByVal bRedrawMapOnly As Boolean = False) As Boolean
        If Not frmMain.btnZoomIn.Enabled Then Return False
        ' bRedrawMapOnly skips saving the previous view and skips the three middle redraw layers.
        If Not bRedrawMapOnly Then MapScreen.SetPreviousMapView()

        Dim mX As Double, mY As Double
        MapScreenPixToXY(lpX, lpY, mX, mY)

        ' The loop applies WheelStep-1 steps, and the final step is subtracted at the shared code
        ' below. The clamp keeps that last subtraction at or above ZoomMin. For example,
        ' ZoomFactor 10, steps of 2 and WheelStep 3 give d=6 here and 4 after the final step.
        If WheelStep > 1 Then
            Dim d As Double = MapScreen.ZoomFactor
            Dim zDelta As Double = MapScreen.ZoomStep
            For i As Integer = 1 To WheelStep - 1
                zDelta = GetZoomStep(MapScreen.CrdSysId, d)
                d = d - zDelta
            Next
            If d - zDelta <= MapScreen.ZoomMin Then d = MapScreen.ZoomMin + zDelta
            MapScreen.ZoomFactor = d
            MapScreen.ZoomStep = zDelta
        Else
            MapScreen.ZoomStep = GetZoomStep(MapScreen.CrdSysId, MapScreen.ZoomFactor)
        End If

        If lpX = -1 And lpY = -1 Then
            MapScreen.ZoomFactor = MapScreen.ZoomFactor - MapScreen.ZoomStep
            CalculateMapScreenCoordinates()
        Else
            MapScreen.ZoomFactor -= MapScreen.ZoomStep
            CalculateMapScreenCoordinates()
            Dim mxnew As Double, mynew As Double
            MapScreenPixToXY(lpX, lpY, mxnew, mynew)
            MapScreen.Xc = MapScreen.Xc + mX - mxnew
            MapScreen.Yc = MapScreen.Yc + mY - mynew
            CalculateMapScreenCoordinates()
        End If

        RedrawScreen(True, Not bRedrawMapOnly, Not bRedrawMapOnly, Not bRedrawMapOnly, True)
        SetGoogleMapsView(False, True, False)

        ' Returns False when one more step would drop below ZoomMin, which tells the caller that
        ' zooming in further is not possible.
        Dim nZoomStep As Double = GetZoomStep(MapScreen.CrdSysId, MapScreen.ZoomFactor)
        If MapScreen.ZoomFactor - nZoomStep < MapScreen.ZoomMin Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Mirror of ZoomIn. Steps are added, the clamp is against ZoomMax, and a single step is looked
    ''' up at the factor one step further out.
    ''' </summary>
    Public Function ZoomOut(ByVal lpX As Integer, ByVal lpY As Integer, Optional ByVal WheelStep As Integer = 0, Optional ByVal bRedrawMapOnly As Boolean = False) As Boolean
        If Not frmMain.btnZoomOut.Enabled Then Return False
        If Not bRedrawMapOnly Then MapScreen.SetPreviousMapView()

        Dim mX As Double, mY As Double
        MapScreenPixToXY(lpX, lpY, mX, mY)

        If WheelStep > 1 Then
            Dim d As Double = MapScreen.ZoomFactor
            Dim zDelta As Double = MapScreen.ZoomStep
            For i As Integer = 1 To WheelStep - 1
                zDelta = GetZoomStep(MapScreen.CrdSysId, d)
                d = d + zDelta
            Next
            If d + zDelta >= MapScreen.ZoomMax Then d = MapScreen.ZoomMax - zDelta
            MapScreen.ZoomFactor = d
            MapScreen.ZoomStep = zDelta
        Else
            MapScreen.ZoomStep = GetZoomStep(MapScreen.CrdSysId, MapScreen.ZoomFactor + MapScreen.ZoomStep)
        End If

        If lpX = -1 And lpY = -1 Then
            MapScreen.ZoomFactor = MapScreen.ZoomFactor + MapScreen.ZoomStep
            CalculateMapScreenCoordinates()
        Else
            MapScreen.ZoomFactor += MapScreen.ZoomStep
            CalculateMapScreenCoordinates()
            Dim mxnew As Double, mynew As Double
            MapScreenPixToXY(lpX, lpY, mxnew, mynew)
            MapScreen.Xc = MapScreen.Xc + mX - mxnew
            MapScreen.Yc = MapScreen.Yc + mY - mynew
            CalculateMapScreenCoordinates()
        End If

        RedrawScreen(True, Not bRedrawMapOnly, Not bRedrawMapOnly, Not bRedrawMapOnly, True)
        SetGoogleMapsView(False, True, False)

        ' Returns False when the next step out would exceed ZoomMax.
        Dim nZoomStep As Double = GetZoomStep(MapScreen.CrdSysId, MapScreen.ZoomFactor + MapScreen.ZoomStep)
        If MapScreen.ZoomFactor + nZoomStep > MapScreen.ZoomMax Then
            Return False
        Else
            Return True
        End If
    End Function

End Class
