' Handles mouse presses and movement over the map picture box, sending each event to color
' picking, custom zoom, object drawing, object moving or copying, or the QDrawDown/QDrawMove
' handlers. MouseDown reads the MapObjectsOnMouse list that MouseMove last built by hit testing,
' and it sets MoveMapObjectsRequest. MouseMove turns that request into MovingMapObjects once the
' pointer leaves a pixel tolerance. MouseMove also redraws the Img.RealTime overlay on every pass
' and updates the status bar, magnifier and tooltip. Both handlers end by calling SendMapMessage
' unless they exit early.
Imports System.Web
Imports DravaRex
Imports VeldaRix
Imports QuareRo

Partial Public Class frmMain
    Inherits Form

	''' <summary>
	''' xp0, yp0 hold the corner where the custom zoom rectangle was pressed, and xp1, yp1 hold its
	''' moving corner. All four are set to the press point, then xp1, yp1 follow the mouse.
	''' </summary>
	Dim xp0, yp0, xp1, yp1 As Single
	''' <summary>
	''' Pixel dead zone around the press point. With 3 and DownXpix 100, e.X 104 starts moving
	''' objects but 103 does not.
	''' </summary>
	Dim MoveMapObjectsTolerancePix As Integer

    Private Sub picMap_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picMap.MouseDown

        ' Presses are ignored while tmrMapMoveContinue runs, and so is MouseMove.
        If tmrMapMoveContinue.Enabled Then Exit Sub
        If CheckPopup() Then
            Exit Sub
        End If

		' In color pick mode, left takes the MapsDib pixel under the cursor and right ends
		' picking. It returns before SetMouseInfo and SendMapMessage.
		If PickColorFromMap And Not CustomZoom Then

			Select Case e.Button
				Case Windows.Forms.MouseButtons.Left
					Dim col As Pixel32 = Img.MapsDib(e.X, e.Y)
					fSyncMouseToColor.ColorPicked(col)
				Case Windows.Forms.MouseButtons.Right
					fSyncMouseToColor.EndPickColorAction()
			End Select
			Exit Sub

		End If

		' Must run before the branches below, because they all read MouseInfo.
		SetMouseInfo(e.X, e.Y, True, Nothing)

        Select Case e.Button

            Case Windows.Forms.MouseButtons.Left

				' A double click centers the map on the clicked local coordinates and skips
				' SendMapMessage.
				If e.Clicks > 1 Then

					CenterMap(MapScreen.CrdSysId, MouseInfo.LocalX, MouseInfo.LocalY, False)
					Exit Sub

				Else
					' Both corners start at the press point, so the zoom rectangle begins empty
					' (mode 1).
					If CustomZoom Then

						xp0 = e.X
						yp0 = e.Y
                        xp1 = e.X
						yp1 = e.Y
                        DrawCustomZoom(1, xp0, yp0, xp1, yp1)
                        Exit Sub

                    ElseIf DrawingActive Then

                        '** Drawing mode active, so we do not move map (regular drawing of objects)

                        Dim FoundPos As cPoint = Nothing

                        ' Uses the PointOnPos coordinates only when neither equals -9999.
                        ' Otherwise it builds the point from the local coordinates.
                        If MouseInfo.PointOnPosWgsX <> -9999 And MouseInfo.PointOnPosWgsY <> -9999 Then
                            '** First priority search point location
                            FoundPos = New cPoint(MouseInfo.PointOnPosWgsX, MouseInfo.PointOnPosWgsY, MouseInfo.LocalX, MouseInfo.LocalY, MouseInfo.Altitude)
                        Else
                            '** Second priority search wgs x,y location
                            FoundPos = New cPoint(MouseInfo.LocalX, MouseInfo.LocalY, MouseInfo.Altitude, True)
                        End If

                        ' ActiveMouseDown returns -1 when there is no record to show.
                        Dim activeRecord As Integer = ActiveMapObject.ActiveMouseDown(FoundPos, True, False)

                        If activeRecord <> -1 Then
                            UpdateActiveContent(activeRecord)
                        End If

                    End If

                    '** Check which mapobjects we can move (if any)
                    DetectableMapObjects.Clear()
                    MoveActionMapObjects.Clear()
                    ' MapObjectsOnMouse comes from the last hit test in MouseMove. The drawing
                    ' branch above also falls through to here.
                    For Each mapObject As cMapObject In MapObjectsOnMouse

                        If mapObject.DetectableEx Then
                            DetectableMapObjects.Add(mapObject)
                            If mapObject.CanMove() Then
                                MoveActionMapObjects.Add(mapObject)
                                ' Each movable object gets the press position, so later
                                ' MoveMouseMove calls can move it relative to this point.
                                mapObject.MoveMouseDown(MouseInfo.LocalX, MouseInfo.LocalY)
                            End If
                        End If

                    Next

                    ' CKey 1 starts a copy drag of the detectable objects, and DoDragDrop blocks
                    ' until the drop ends. Any other value only requests a move, which MouseMove
                    ' confirms.
                    Select Case MouseInfo.CKey
                        Case 1 'copy
                            If DetectableMapObjects.Count > 0 Then
                                picMap.DoDragDrop(Blr22uuI9tLrIzzZG("X7OEZg=="), DragDropEffects.Copy)
                            End If
                        Case Else 'move
                            If MoveActionMapObjects.Count > 0 Then
                                MoveMapObjectsRequest = True
                            End If
                    End Select

                    ' QDrawDown runs only when no zoom, drawing or child drawing is active.
                    If Not CustomZoom And Not DrawingActive And Not IsChildDrawingActive() Then
						QDrawDown(e)
					End If
				End If

            ' A right click cancels custom zoom and exits. Otherwise it goes to QDrawDown.
            Case Windows.Forms.MouseButtons.Right

                If CustomZoom Then
                    DisableCustomZoom(True)
                    Exit Sub
                Else
                    QDrawDown(e)
                End If

            ' The middle button builds the same FoundPos as the drawing branch.
            Case Windows.Forms.MouseButtons.Middle

                Dim FoundPos As cPoint = Nothing

                If MouseInfo.PointOnPosWgsX <> -9999 And MouseInfo.PointOnPosWgsY <> -9999 Then
                    '** First priority search point location
                    FoundPos = New cPoint(MouseInfo.PointOnPosWgsX, MouseInfo.PointOnPosWgsY, MouseInfo.LocalX, MouseInfo.LocalY, MouseInfo.Altitude)
                Else
                    '** Second priority search wgs x,y location
                    FoundPos = New cPoint(MouseInfo.LocalX, MouseInfo.LocalY, MouseInfo.Altitude, True)
                End If

                If MapObjectsOnMouse IsNot Nothing Then
                    If MapObjectsOnMouse.Count > 0 Then
                        Dim CountUpdates As Integer = 0
                        For Each MapObject As cMapObject In MapObjectsOnMouse
                            If MapObject.DetectableEx Then
                                If MapObject.MiddleClick(FoundPos) Then CountUpdates += 1
                            End If
                        Next
                        ' Several updated objects still cause one redraw and one history entry.
                        If CountUpdates > 0 Then
                            RedrawScreen(False, True, True, False, True)
                            Edit.RecordHistory(GetLanguageValue(1556, "", "", "", "", "", "", ""))
                        End If
                    End If
                End If

        End Select

		SendMapMessage(cQWinMapMessage.QWinMapMouseDown, e.Button, Nothing)

    End Sub

    Private Sub picmap_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picMap.MouseMove

        ' Cleared on every move, so the tooltip shown at the end holds only what this pass
        ' collects.
        MapToolTipText = ""

        If tmrMapMoveContinue.Enabled Then Exit Sub
        If CheckPopupMouseMove(e) Then
            Exit Sub
        End If

        If PickColorFromMap And Not CustomZoom Then

            ' Shows the color under the cursor as a live preview, rebuilt from its alpha, hue,
            ' saturation and brightness.
            Dim col As Pixel32 = Img.MapsDib(e.X, e.Y)
            Dim col2 As Color = ColorFromAhsb(col.Alpha, col.GetHue, col.GetSaturation, col.GetBrightness)
            fSyncMouseToColor.lbColor.BackColor = col2
            fSyncMouseToColor.lbColor.Refresh()
            Exit Sub

        End If

        ' The overlay is wiped to transparent and redrawn on every move, then disposed after
        ' SendMapMessage.
        Dim MapGraphics As Graphics = Graphics.FromImage(Img.RealTime)
        MapGraphics.Clear(Color.Transparent)
        MapGraphics.SmoothingMode = Settings.RealTimeSmoothing
        MapGraphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit

        SetMouseInfo(e.X, e.Y, False, MapGraphics)

        If DragMapActive = False Then
            ' Status bar coordinates are converted to the display coordinate system and are not
            ' updated while the map is dragged.
            WorldConverter.DisplayConvert(MapScreen.CrdSysId, MapScreen.DisplayCrdSysId, MouseInfo.LocalX, MouseInfo.LocalY, sbarX.Text, sbarY.Text)
            If MouseInfo.DmtInfo <> "" Then
                sbarZ.Text = ConvertDistanceToString(MouseInfo.Altitude, Settings.DisplayAltitudeId) & Blr22uuI9tLrIzzZG("OaNATwAgwg==") & MouseInfo.DmtInfo & Blr22uuI9tLrIzzZG("EABvc+h3KA==")
            Else
                sbarZ.Text = ConvertDistanceToString(MouseInfo.Altitude, Settings.DisplayAltitudeId)
            End If
            sbarX.Refresh()
            sbarY.Refresh()
            sbarZ.Refresh()
        End If

        ' Cross lines, magnifier, inset and hit testing run only when neither dragging nor custom
        ' zoom is active. Otherwise the magnifier and inset are hidden.
        If DragMapActive = False And CustomZoom = False Then

            If MapScreen.CrossLines Then

                Dim p As New Pen(MapScreen.CrossLinesColor)
                MapGraphics.DrawLine(p, CType(e.X, Single), 0, CType(e.X, Single), MapScreen.Ypix)
                MapGraphics.DrawLine(p, 0, CType(e.Y, Single), MapScreen.Xpix, CType(e.Y, Single))
                p.Dispose()

                If fGoogleMaps.Visible And Settings.GoogleMapsCrossLines Then

                    ' Converts pixels to map coordinates. With ZoomFactor 2, X1 1000 and e.X 50
                    ' the result is 1100. With Y2 5000, correction 1 and e.Y 30 it is 4940.
                    Dim xgc As Double = e.X * MapScreen.ZoomFactor + MapScreen.X1
                    Dim ygc As Double = MapScreen.Y2 - (e.Y * (MapScreen.ZoomFactor / MapScreen.ZoomCorrectionY))

                    Dim latgc As Double, longgc As Double
                    latgc = 0 : longgc = 0

                    WorldConverter.MathConvert(MapScreen.CrdSysId, 100, xgc, ygc, latgc, longgc)

                    Dim s As New ArrayList

                    ' Invariant culture keeps a dot as the decimal separator whatever the user's
                    ' locale.
                    s.Add(Blr22uuI9tLrIzzZG("8ODEZRWYzCbu8NzEIh6cOg==") & longgc.ToString(System.Globalization.CultureInfo.InvariantCulture) & Blr22uuI9tLrIzzZG("m7UYyA==") & latgc.ToString(System.Globalization.CultureInfo.InvariantCulture) & Blr22uuI9tLrIzzZG("oPXrnA=="))

                    ExecuteGoogleMapsScripts(s)
                Else
                    SuppressGoogleMapsDrawCross = False
                End If

            End If

            UpdateMagnifier(sender, e)
            UpdateInPicture(sender, e, MouseInfo.LocalX, MouseInfo.LocalY)

            ' Refreshes the list that the next MouseDown uses. It is not refreshed during dragging
            ' or zoom.
            MapObjectsOnMouse = MapObjectTools.FindMapObjectsOnPosition(MouseInfo.OrgLocalX, MouseInfo.OrgLocalY, Settings.MouseMoveSensitivityPix, MapGraphics)

            If DrawingActive Then

                ActiveMapObject.ActiveMouseMove(MapGraphics, e, MouseInfo.Xpix, MouseInfo.Ypix, MouseInfo.LocalX, MouseInfo.LocalY)
                ' Draws the label 10 pixels right of and 5 pixels above the cursor.
                MapGraphics.DrawString(Blr22uuI9tLrIzzZG("FUWNmABFjg=="), FontRegular, System.Drawing.Brushes.Black, e.X + 10, e.Y - 5)

            End If
        Else
            If picMagnifier.Visible Then picMagnifier.Visible = False
            If picInPicture.Visible Then picInPicture.Visible = False
        End If

		Select Case e.Button

			Case Windows.Forms.MouseButtons.Left

				' Only the moving corner follows the mouse (mode 2).
				If CustomZoom Then
                    xp1 = e.X
                    yp1 = e.Y
                    DrawCustomZoom(2, xp0, yp0, xp1, yp1)
                End If

				If MoveMapObjectsRequest Then

					' Any axis beyond the tolerance on either side turns the request into an
					' actual move.
					If e.X < MouseInfo.DownXpix - MoveMapObjectsTolerancePix Then MovingMapObjects = True
					If e.X > MouseInfo.DownXpix + MoveMapObjectsTolerancePix Then MovingMapObjects = True
					If e.Y < MouseInfo.DownYpix - MoveMapObjectsTolerancePix Then MovingMapObjects = True
					If e.Y > MouseInfo.DownYpix + MoveMapObjectsTolerancePix Then MovingMapObjects = True

					' Clearing the request makes the cursor change and tolerance check happen once
					' per press.
					If MovingMapObjects Then
						SetMapScreenMouseCursor()
						MoveMapObjectsRequest = False
					End If

				End If

				If MovingMapObjects Then

					For Each mapObject As cMapObject In MoveActionMapObjects
						mapObject.MoveMouseMove(MapGraphics, MouseInfo.LocalX, MouseInfo.LocalY)
					Next

				End If

                ' QDrawMove is skipped while zooming or moving objects with the left button. Right
                ' drags always reach it.
                If CustomZoom = False And MovingMapObjects = False Then
                    QDrawMove(e)
                End If

			Case Windows.Forms.MouseButtons.Right

                QDrawMove(e)

		End Select

		' Runs before Dispose, so listeners can still draw into the overlay.
		SendMapMessage(cQWinMapMessage.QWinMapMouseMove, e.Button, MapGraphics)

		MapGraphics.Dispose()

		' The picture is not refreshed while the map is dragged.
		If DragMapActive = False Then picMap.Refresh()

		If Settings.ShowTooltipOnMap = False Then
			SetMapTooltip("")
		Else
			' Line feeds and carriage returns collected during the pass are trimmed from both
			' ends.
			SetMapTooltip(MapToolTipText.Trim(Chr(10), Chr(13)))
		End If

	End Sub

End Class
