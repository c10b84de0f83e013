' Rebuilds the map view's off-screen bitmaps and paints the result. Each Boolean argument picks
' which of the four base buffers (map imagery, static layers, animated layers, plugin markers) is
' redrawn, while the drawing and real-time overlays are always recreated empty. Unless a map drag
' is in progress, the four buffers are then stacked into Img.All. All drawing is driven by the
' shared MapScreen viewport and stored in the shared Img buffers, and RedrawingScreen stays True
' while the work runs. Most setup failures jump to the Catch1 label, which reports the error and
' returns False.
Option Strict Off
Option Explicit On
Imports System.Collections.Concurrent
Imports DotNetMagic2005
Imports System.Globalization.CultureInfo
Imports System.Runtime.InteropServices

Partial Public Class cPublic

    ''' <summary>
    ''' Buffers whose flag is False are not touched, but their previous contents are still
    ''' composited into Img.All. So a caller can redraw only the animated layers by passing just
    ''' bDrawLayers2. Returns True after the view is refreshed, or False when a failure reaches
    ''' Catch1.
    ''' </summary>
    Function RedrawScreen(ByVal bDrawMaps As Boolean, _
                          ByVal bDrawLayers1 As Boolean, _
                          ByVal bDrawLayers2 As Boolean, _
                          ByVal bDrawPlugins As Boolean, _
                          ByVal bShowGUI As Boolean) As Boolean

        ' Both exits, the normal return and Catch1, set the flag back to False, so other code can
        ' tell when a redraw is in progress.
        RedrawingScreen = True

        ' The wait cursor and status text are shown only when the caller asks for GUI feedback;
        ' both exits restore them under the same condition.
        If bShowGUI Then
            frmMain.Cursor = Cursors.WaitCursor
            SetInfoText(GetLanguageValue(165)) ' status: redrawing screen
        End If

        Dim n As Short = GetAsyncKeyState(Keys.Escape)

        'calculate meters per pixel
        Dim MetersPerPixelX As Double = -1
        Dim MetersPerPixelY As Double = -1

        Dim MetersPerPixel As Double = _
            CalculateMetersPerPixel(MapScreen.ZoomFactor, MapScreen.CrdSysId, _
                                    MapScreen.X1, MapScreen.Y1, MapScreen.X2, MapScreen.Y2, CInt(MapScreen.Xpix), CInt(MapScreen.Ypix), MetersPerPixelX, MetersPerPixelY)

        ' The map scale is updated only when the returned meters-per-pixel is above -1; otherwise
        ' the previous scale is kept.
        If MetersPerPixel > -1 Then
            'calculate map scale
            CalculateMapScale(MetersPerPixel)
        End If

        Dim i As Int32
        Dim l As Int32
        Dim g As cGroup = Nothing
        Dim m As cMap = Nothing

        'Draw maps ----------------------------------
        If bDrawMaps Then

            Try
                ' The old bitmap is disposed before a new one is made, so the buffer always
                ' matches the current MapScreen pixel size.
                Img.Maps.Dispose()
                'renew maps image
                Img.Maps = _
                    New Bitmap(CInt(MapScreen.Xpix), CInt(MapScreen.Ypix), Imaging.PixelFormat.Format32bppPArgb)

            Catch ex As Exception
                LogError(Script.ExProc, Script.ExCls, "cPublic", "RedrawScreen", "f(110)", ex.Message)
                GoTo Catch1
            End Try


            Dim gm As Graphics = Nothing

            Try
                'create maps graphics surface from bitmap image

                gm = Graphics.FromImage(Img.Maps)
                ' Map imagery starts on opaque white, so areas no map covers show white. The layer
                ' and plugin surfaces are cleared to transparent instead so they can lie over it.
                gm.Clear(Color.White)
                gm.InterpolationMode = Settings.MapInterpolation
                gm.SmoothingMode = Settings.DrawingSmoothing
                gm.TextRenderingHint = Drawing.Text.TextRenderingHint.SystemDefault
                gm.CompositingQuality = Drawing.Drawing2D.CompositingQuality.HighSpeed
                gm.PixelOffsetMode = Drawing.Drawing2D.PixelOffsetMode.None

            Catch ex As Exception
                LogError(Script.ExProc, Script.ExCls, "cPublic", "RedrawScreen", "f(111)", ex.Message)
                If gm IsNot Nothing Then gm.Dispose()
                GoTo Catch1
            End Try

            Try
                'if zero maps loaded/activated, draw text message
                If LoadedMaps.Count < 1 And UserMaps.Count < 1 Then
                    Dim s As String = ""
                    If Maps.Count > 0 Then
                        s = GetLanguageValue(63)  'No activated maps
                    Else
                        s = GetLanguageValue(1577) 'No downloaded maps
                    End If
                    ' Uses an 8-point regular face of the program font's family; the font and
                    ' brush are disposed right after drawing.
                    Dim fs As New Font(FontName, 8, FontStyle.Regular)
                    Dim gi As New SolidBrush(Color.Red)
                    gm.DrawString(s, fs, gi, 20, 20)
                    fs.Dispose()
                    gi.Dispose()
                End If

            Catch ex As Exception
                LogError(Script.ExProc, Script.ExCls, "cPublic", "RedrawScreen", "f(112)", ex.Message)
                gm.Dispose()
                GoTo Catch1
            End Try

            Dim mk As String = ""


            ' While network activation is on and its status is "blocked", no map content is drawn.
            ' That covers loaded and user maps, relief, brightness, ruler, grids and tile
            ' outlines; only the message appears. It is placed at y=40 so it sits under the y=20
            ' message when both are shown.
            If NetworkActivationMode And NetworkActivationStatus = "blocked" Then
                Try
                    'if blocked, draw text message
                    Dim s As String = GetLanguageValue(1764)  'Network activation is paused
                    Dim fs As New Font(FontName, 8, FontStyle.Regular)
                    Dim gi As New SolidBrush(Color.Red)
                    gm.DrawString(s, fs, gi, 20, 40)

                    fs.Dispose()
                    gi.Dispose()

                Catch ex As Exception
                    LogError(Script.ExProc, Script.ExCls, "cPublic", "RedrawScreen", "f(113)", ex.Message)
                    gm.Dispose()
                    GoTo Catch1
                End Try
            Else

                'draw loaded maps

                Dim nd As Crownwood.DotNetMagic2005.Controls.Node = Nothing
                Dim m2 As cMap = Nothing

                For l = 0 To LoadedMaps.Count - 1
                    m2 = LoadedMaps(l)
                    m = m2
                    ' Each loaded map's tree node is reset to regular here and set to bold only if
                    ' DrawMap reports success, so the tree shows which maps actually drew in this
                    ' view.
                    nd = frmMain.fExplorer.treeMaps.GetNodeFromKey(m.Key)
                    nd.NodeFont = FontRegular
                    ' A map is drawn if it is activated or has a valid subscription, and only
                    ' while it is visible.
                    If (m.Activated Or m.Subscription.IsValid) And m.Visible Then
                        If m.DrawMap("", _
                                     MapScreen.ZoomFactor, MapScreen.X1, MapScreen.Y1, MapScreen.X2, MapScreen.Y2, _
                                     CInt(MapScreen.Xpix), CInt(MapScreen.Ypix), gm, False, True, False) Then
                            nd.NodeFont = FontBold
                            ' mk ends up holding the key of the last map in LoadedMaps order that
                            ' drew and has a minimap, because later maps overwrite it.
                            If m2.HasMiniMap Then mk = m2.Key
                        End If
                    End If


                Next

                ' User maps (and the calibration tool's preview) lie over the loaded maps.
                DrawUserMaps(MapScreen.ZoomFactor, MapScreen.X1, MapScreen.Y1, MapScreen.X2, MapScreen.Y2, CInt(MapScreen.Xpix), CInt(MapScreen.Ypix), gm)

                ' Shaded relief is skipped during a drag and while the redraw timer is pending, so
                ' it runs only once the view has settled.
                If Not DragMapActive And _
                  Not frmMain.tmrRedraw.Enabled And _
                  MapScreen.ReliefEnabled Then

                    ' The stored intensity is divided by 10 before use; for example, a setting of
                    ' 7 is passed as 0.7.
                    DrawShadedRelief(MapScreen.ZoomFactor, MapScreen.X1, MapScreen.Y1, MapScreen.X2, MapScreen.Y2, _
                                     CInt(MapScreen.Xpix), CInt(MapScreen.Ypix), gm, MapScreen.ReliefShadingIntensity / 10)

                End If

                ' Runs after the maps and relief and before the ruler, grids and tile outlines, so
                ' the brightness change is applied to the map imagery but not to those later
                ' overlays.
                DrawBrightness(gm, MapScreen.MapBrightness, MapScreen.Xpix, MapScreen.Ypix)

                If MapScreen.MapRulerEnabled Then
                    DrawRuler(MapScreen.ZoomFactor, MapScreen.CrdSysId, MapScreen.X1, MapScreen.Y1, MapScreen.X2, MapScreen.Y2, _
                              CInt(MapScreen.Xpix), CInt(MapScreen.Ypix), gm)
                End If

                'draw grids
                If MapScreen.OSGridEnabled Then
                    ' The grid is drawn only for coordinate system ids 800 and 1000; any other id
                    ' draws no grid even when the grid is enabled.
                    Select Case MapScreen.CrdSysId
                        Case 800
                            DrawOSGrid(MapScreen.ZoomFactor, MapScreen.X1, MapScreen.Y1, MapScreen.X2, MapScreen.Y2, _
                                       CInt(MapScreen.Xpix), CInt(MapScreen.Ypix), gm)
                        Case 1000
                            DrawOSiGrid(MapScreen.ZoomFactor, MapScreen.X1, MapScreen.Y1, MapScreen.X2, MapScreen.Y2, _
                                        CInt(MapScreen.Xpix), CInt(MapScreen.Ypix), gm)
                    End Select
                End If

                'if allowed by settings, draw all maps tiles area edges
                If Settings.DrawMapsTilesAreas Then
                    ' Tile area outlines are drawn for every loaded map that has drawable tiles,
                    ' without checking Visible. The label loop below also requires the map to be
                    ' visible.
                    For l = 0 To LoadedMaps.Count - 1
                        m = LoadedMaps(l)
                        If m.MapHasTiles And m.MapHasValidTilesForDrawing And m.DrawTiles Then
                            m.DrawMapTilesAreas(gm)
                        End If
                    Next
                End If


                'draw all map tile labels
                For l = 0 To LoadedMaps.Count - 1
                    m = LoadedMaps(l)
                    If m.MapHasTiles And m.MapHasValidTilesForDrawing And m.DrawTiles And m.DrawLabels And m.Visible Then
                        m.DrawMapTilesLabels(gm)
                    End If
                Next

            End If

            Try
                ' Disposal errors are ignored because the bitmap has already been fully drawn at
                ' this point.
                gm.Dispose()
            Catch
            End Try

            'update maps in memory DIB
            If Img.MapsDib IsNot Nothing Then
                Img.MapsDib.Dispose()
                Img.MapsDib = Nothing
            End If
            Img.MapsDib = New DIBitmap32(Img.Maps)

            'update minimap if dynamic
            If mk <> "" And mk <> Settings.MiniMapKey And Settings.MiniMapDynamic Then
                frmMain.fExplorer.LoadMiniMap(mk)
                frmMain.fExplorer.CheckMiniMapMenu(mk, True)
            Else
                frmMain.fExplorer.picMiniMap.Refresh()

            End If

        End If

        'Draw layers 1 ----------------------------------
        If bDrawLayers1 Then

            Try
                Img.Layers1.Dispose()
                'renew layers image
                Img.Layers1 = _
                    New Bitmap(CInt(MapScreen.Xpix), CInt(MapScreen.Ypix), Imaging.PixelFormat.Format32bppPArgb)

            Catch ex As Exception
                LogError(Script.ExProc, Script.ExCls, "cPublic", "RedrawScreen", "f(114)", ex.Message)
                GoTo Catch1
            End Try

            Dim gr1 As Graphics = Nothing

            'create layers graphics surface from bitmap image
            Try
                gr1 = Graphics.FromImage(Img.Layers1)
                gr1.Clear(Color.Transparent)
                gr1.SmoothingMode = Settings.Layers1Smoothing
                gr1.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit
            Catch ex As Exception
                LogError(Script.ExProc, Script.ExCls, "cPublic", "RedrawScreen", "f(115)", ex.Message)
                If gr1 IsNot Nothing Then gr1.Dispose()
                GoTo Catch1
            End Try

            ' Non-animated groups go to Layers1 and animated groups go to Layers2, so animated
            ' content can be redrawn without redrawing the static layers. Groups are drawn before
            ' AppGroups, so app groups end up on top.
            For i = 0 To Groups.Count - 1
                g = Groups(i)
                If Not g.Animated Then
                    g.Draw(MapScreen.ZoomFactor, MapScreen.X1, MapScreen.Y1, MapScreen.X2, MapScreen.Y2, _
                           CInt(MapScreen.Xpix), CInt(MapScreen.Ypix), gr1)
                End If
            Next

            For i = 0 To AppGroups.Count - 1
                g = AppGroups(i)
                If Not g.Animated Then

                    g.Draw(MapScreen.ZoomFactor, MapScreen.X1, MapScreen.Y1, MapScreen.X2, MapScreen.Y2, _
                           CInt(MapScreen.Xpix), CInt(MapScreen.Ypix), gr1)
                End If
            Next

            Try
                gr1.Dispose()
            Catch
            End Try

        End If

        'Draw layers 2 ----------------------------------
        If bDrawLayers2 Then

            Try
                Img.Layers2.Dispose()
                'renew layers image
                Img.Layers2 = _
                    New Bitmap(CInt(MapScreen.Xpix), CInt(MapScreen.Ypix), Imaging.PixelFormat.Format32bppPArgb)
            Catch ex As Exception
                LogError(Script.ExProc, Script.ExCls, "cPublic", "RedrawScreen", "f(116)", ex.Message)
                GoTo Catch1
            End Try

            Dim gr2 As Graphics = Nothing

            'create layers graphics surface from bitmap image
            Try
                gr2 = Graphics.FromImage(Img.Layers2)
                gr2.Clear(Color.Transparent)
                gr2.SmoothingMode = Settings.Layers2Smoothing
                gr2.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit
            Catch ex As Exception
                LogError(Script.ExProc, Script.ExCls, "cPublic", "RedrawScreen", "f(117)", ex.Message)
                If gr2 IsNot Nothing Then gr2.Dispose()
                GoTo Catch1
            End Try


            ' Same pass as for Layers1, but only for groups flagged Animated, drawn onto the
            ' Layers2 surface.
            For i = 0 To Groups.Count - 1
                g = Groups(i)
                If g.Animated Then
                    g.Draw(MapScreen.ZoomFactor, MapScreen.X1, MapScreen.Y1, MapScreen.X2, MapScreen.Y2, _
                           CInt(MapScreen.Xpix), CInt(MapScreen.Ypix), gr2)
                End If
            Next

            For i = 0 To AppGroups.Count - 1
                g = AppGroups(i)
                If g.Animated Then
                    g.Draw(MapScreen.ZoomFactor, MapScreen.X1, MapScreen.Y1, MapScreen.X2, MapScreen.Y2, _
                           CInt(MapScreen.Xpix), CInt(MapScreen.Ypix), gr2)

                End If
            Next

            Try
                gr2.Dispose()
            Catch
            End Try

        End If

        'Draw plugin markers ------------------------------
        If bDrawPlugins Then
            Try
                Img.Plugins.Dispose()
                'renew plugin markers image
                Img.Plugins = _
                    New Bitmap(CInt(MapScreen.Xpix), CInt(MapScreen.Ypix), Imaging.PixelFormat.Format32bppPArgb)
            Catch ex As Exception
                LogError(Script.ExProc, Script.ExCls, "cPublic", "RedrawScreen", "f(118)", ex.Message)
                GoTo Catch1
            End Try

            Dim gr3 As Graphics = Nothing

            Try
                'create plugins graphics surface from bitmap image
                gr3 = Graphics.FromImage(Img.Plugins)
                gr3.Clear(Color.Transparent)
                gr3.SmoothingMode = Settings.PluginsSmoothing
                gr3.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit

            Catch ex As Exception
                LogError(Script.ExProc, Script.ExCls, "cPublic", "RedrawScreen", "f(119)", ex.Message)
                If gr3 IsNot Nothing Then gr3.Dispose()
                GoTo Catch1
            End Try
            'draw screen from plugins markers 
            Try
                ' Plugin drawing errors are swallowed, so a failing plugin neither stops the
                ' redraw nor reaches Catch1. ZoomCorrectionY is passed in addition to the usual
                ' viewport values.
                frmMain.SendDrawMessage(MapScreen.ZoomFactor, MapScreen.X1, MapScreen.Y1, MapScreen.X2, MapScreen.Y2, _
                       CInt(MapScreen.Xpix), CInt(MapScreen.Ypix), gr3, MapScreen.ZoomCorrectionY, "")

            Catch
            End Try


            Try
                gr3.Dispose()
            Catch
            End Try

        End If

        Try
            ' The drawing and real-time overlays are recreated on every call, whatever the flags.
            ' Their contents are therefore cleared and resized with the view, and they are not
            ' part of Img.All.
            Img.Drawing.Dispose()
            Img.Drawing = _
                New Bitmap(CInt(MapScreen.Xpix), CInt(MapScreen.Ypix), Imaging.PixelFormat.Format32bppPArgb)

            Img.RealTime.Dispose()
            'renew real time image
            Img.RealTime = _
                New Bitmap(CInt(MapScreen.Xpix), CInt(MapScreen.Ypix), Imaging.PixelFormat.Format32bppPArgb)


            Dim gDrawing As Graphics = Nothing

            'create drawing graphics 
            gDrawing = Graphics.FromImage(Img.Drawing)
            gDrawing.Clear(Color.Transparent)
            gDrawing.Dispose()

            gDrawing = Graphics.FromImage(Img.RealTime)
            gDrawing.Clear(Color.Transparent)

            gDrawing.Dispose()

        Catch ex As Exception
            LogError(Script.ExProc, Script.ExCls, "cPublic", "RedrawScreen", "f(120)", ex.Message)
            GoTo Catch1
        End Try


        'when drag is active, do not redraw all
        If Not DragMapActive Then


            Try
                ' The null check allows for Img.All not existing yet. The four buffers it is built
                ' from are disposed above without such a check.
                If Img.All IsNot Nothing Then Img.All.Dispose()

                'recreate image All
                Img.All = _
                    New Bitmap(CInt(MapScreen.Xpix), CInt(MapScreen.Ypix), Imaging.PixelFormat.Format32bppPArgb)


                ' Images are stacked in this order: maps, static layers, animated layers, plugin
                ' markers; each later image covers the ones before it. Buffers not rebuilt in this
                ' call still contribute the pixels from their last redraw.
                Dim gAll As Graphics = Graphics.FromImage(Img.All)
                gAll.Clear(Color.Transparent)

                'draw maps image
                gAll.DrawImage(Img.Maps, 0, 0)

                'draw layers1 on the same surface
                gAll.DrawImage(Img.Layers1, 0, 0)

                'draw layers2 on the same surface
                gAll.DrawImage(Img.Layers2, 0, 0)

                ' draw plugins markers image
                gAll.DrawImage(Img.Plugins, 0, 0)

                gAll.Dispose()

            Catch ex As Exception
                LogError(Script.ExProc, Script.ExCls, "cPublic", "RedrawScreen", "f(110)", ex.Message)
                GoTo Catch1
            End Try

        End If

        'Paint map view
        frmMain.picMap.Refresh()

        If bShowGUI Then
            frmMain.Cursor = Cursors.Default
            'status: idle
            SetInfoText("", True)
        End If


        RedrawingScreen = False

        Return True

' The error box uses the current ExProc plus a localized caption. Buffers rebuilt before the
' failure keep their new contents, but the view is not refreshed.
Catch1:
        MessageBox.Show(GetLanguageValue(98), _
        CStr(Script.ExProc + GetLanguageValue(99)), MessageBoxButtons.OK, MessageBoxIcon.Error)

        ' Cursor and status text are restored only when the caller asked for GUI feedback,
        ' matching the setup at the start of the call.
        If bShowGUI Then
            frmMain.Cursor = Cursors.Default
            SetInfoText("", True)
        End If

        RedrawingScreen = False
        Return False

    End Function

    

    ' The family of the program's regular font (FontRegular), for the messages drawn on the map.
    Private ReadOnly Property FontName As String
        Get
            Return FontRegular.Name
        End Get
    End Property
End Class
