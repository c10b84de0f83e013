' Handles the main form's shutdown, resizing and the mouse feedback on the map pane. Closing first
' asks goPublic.CheckSave; once the form has closed, it saves and unloads maps, saves settings,
' closes the other loaded forms and releases shared resources. Resize copies the map pane's client
' size into the map screen state and recomputes coordinates, redrawing fully only when the window
' moves between maximized and normal. One-shot timers run a startup script, an automatic
' activation step, or a redraw followed by a cursor message. Mouse helpers choose the map cursor
' from the active mode, detect edge bands that scroll the map, draw the magnifier and in-picture
' previews next to the pointer, and turn a press into a drag once the pointer leaves a tolerance
' square.
Imports Microsoft.Web.WebView2.Core
Imports Microsoft.Web.WebView2.WinForms
Imports VeldaRix
Imports System.Web.Script.Serialization

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set while minimized, so the first Resize after restoring is skipped without recalculating
    ''' the map screen.
    ''' </summary>
    Private bWasMinimized As Boolean
    ''' <summary>
    ''' Script run by the startup timer; an empty string means no script is run.
    ''' </summary>
    Private m_StartupScriptFile As String

    Private CursorCustomZoom As Cursor
    Private klU0M4T6oE As Cursor
    Private CursorMoveMapObjects As Cursor
    Private CursorSyncMouseToColor As Cursor
    Private CursorPickColor As Cursor
    Private CursorMapEdgeLeft As Cursor
    Private CursorMapEdgeRight As Cursor
    Private CursorMapEdgeTop As Cursor
    Private CursorMapEdgeBottom As Cursor
    ''' <summary>
    ''' The magnifier and in-picture previews are painted into these bitmaps before their picture
    ''' boxes are refreshed.
    ''' </summary>
    Private m_MagnifierBitmap As Bitmap
    Private m_InPictureBitmap As Bitmap
    ''' <summary>
    ''' Drag origin and latest pointer position in picMap pixels; StartDragMap fixes the origin and
    ''' DoDragMap updates the current pair.
    ''' </summary>
    Private DragStartX As Single
    Private DragStartY As Single
    Private DragCurrentX As Single
    Private DragCurrentY As Single
    ''' <summary>
    ''' Half-width in pixels of the square around the press point that the pointer must leave before
    ''' a drag starts.
    ''' </summary>
    Private DragStartTolerancePix As Integer
    ''' <summary>
    ''' Width in pixels of the band along each side of picMap that counts as a map edge.
    ''' </summary>
    Private MapEdgeMarginPix As Integer
    ''' <summary>
    ''' Edge under the pointer: 0 none, 1 left, 2 right, 3 top, 4 bottom. Only 1 to 4 make
    ''' MoveMapAtEdge scroll.
    ''' </summary>
    Private MapEdgeDirection As Integer
    ''' <summary>
    ''' Stored by DisableCustomZoom from its argument.
    ''' </summary>
    Private m_CancelMouseUp As Boolean

    ''' <summary>
    ''' A False result from CheckSave cancels the close. UnloadingApplication is raised only when
    ''' the close goes ahead, and FormClosed clears it again at its end.
    ''' </summary>
    Private Sub frmMain_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing


        If goPublic.CheckSave() = False Then

            e.Cancel = True

        Else

            If e.Cancel = False Then goPublic.UnloadingApplication = True

        End If

    End Sub

    Private Sub frmMain_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Dim frm As Form
        Dim i As Integer
        Dim dmt As cQuoDmt

        ' The offers screen appears only if all four hold: no automatic activation, no restart,
        ' the rental-end check is True and the setting is on.
        If Pub.AutomaticActivationActive = False And Pub.ApplicationRestarting = False And Pub.Script.LicenseCheckForRentalEnd = True And Pub.Settings.ShowSpecialOffersScreenOnExit = True Then
            Pub.Script.ShowSpecialOffers()
        End If

        If Pub.NetworkActivationMode = True Then
            Pub.Script.NetworkLogoff()
        End If

        ' Loaded maps are saved before they are unloaded, and user maps likewise; map screen state
        ' and settings are saved after the maps.
        goPublic.DeleteProjectsBackupFiles()

        goPublic.MapScreen.SaveLoadedMaps()
        goPublic.MapScreen.UnloadLoadedMaps()
        goPublic.SaveUserMaps()
        goPublic.UnloadUserMaps()
        goPublic.MapScreen.Save()
        goPublic.Settings.Save()
        goPublic.Edit.Dispose()

        frm = Nothing

        ' Each form gets its own Try, so one form that fails to close or dispose does not stop the
        ' rest.
        For i = 0 To LoadedForms.Count - 1
            Try
                frm = CType(LoadedForms.Item(i), Form)
                frm.Close()
                frm.Dispose()
            Catch ex As Exception

            End Try
        Next

        ' Every loaded cQuoDmt is unloaded; none of these calls is guarded.
        For Each dmt In goPublic.LoadedDmts
            dmt.Unload()
        Next

        ' These disposals share one Try, so an exception skips every disposal after it in the
        ' block.
        Try
            fExplorer.Dispose()
            fSearch.Dispose()
            fSyncMouseToColor.Dispose()
            goPublic.FontRegular.Dispose()
            goPublic.FontBold.Dispose()
        Catch ex As Exception

        End Try

        ' QResources is disposed outside any Try and then cleared, so later code finds Nothing
        ' rather than a disposed object.
        goPublic.QResources.Dispose()
        goPublic.QResources = Nothing

        ' Cleared again once teardown is complete.
        goPublic.UnloadingApplication = False

    End Sub

    Private Sub frmMain_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        ' The minimized window is only recorded; its zero client size never reaches the map
        ' screen.
        If WindowState = FormWindowState.Minimized Then
            bWasMinimized = True
            Exit Sub
        End If

        If bWasMinimized = True Then
            bWasMinimized = False
            Exit Sub
        End If

        goPublic.MapScreen.Xpix = picMap.ClientSize.Width
        goPublic.MapScreen.Ypix = picMap.ClientSize.Height

        ' Sizes are clamped to at least 1 pixel, so a collapsed pane never gives a zero width or
        ' height.
        If goPublic.MapScreen.Xpix < 1 Then goPublic.MapScreen.Xpix = 1
        If goPublic.MapScreen.Ypix < 1 Then goPublic.MapScreen.Ypix = 1

        goPublic.CalculateMapScreenCoordinates()

        ' While the application loads, size and coordinates are updated but nothing is redrawn.
        If goPublic.LoadingApplication = True Then Exit Sub

        ' A full redraw happens only when the window state changes to maximized or back to normal
        ' (Normal is 0). The stored FormState keeps ordinary drag-resizes from repeating it.
        If WindowState = FormWindowState.Maximized And goPublic.MapScreen.FormState <> FormWindowState.Maximized Then
            goPublic.MapScreen.FormState = WindowState
            goPublic.RedrawScreen(True, True, True, True, True)
        End If
        If WindowState = FormWindowState.Normal And goPublic.MapScreen.FormState <> 0 Then
            goPublic.MapScreen.FormState = WindowState
            goPublic.RedrawScreen(True, True, True, True, True)
        End If

        ' License markings are redrawn after every resize that gets this far once loading is over.
        goPublic.RedrawLicensesOnMap()

    End Sub

    ''' <summary>
    ''' Shared handler for events that need a full redraw; it is ignored while the application is
    ''' loading.
    ''' </summary>
    Private Sub RedrawScreenHandler(sender As Object, e As System.EventArgs)

        If goPublic.LoadingApplication = True Then Exit Sub

        goPublic.RedrawScreen(True, True, True, True, True)

    End Sub

    Private Sub numMapScale_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles numMapScale.KeyDown

        If e.KeyCode = Keys.Enter Then
            ' The scale is applied only on Enter. CInt rounds the decimal value to an integer,
            ' half to even.
            goPublic.SetMapScale(CInt(numMapScale.Value))

        End If

    End Sub

    Private Sub tmrExecuteScriptFile_Tick(sender As Object, e As EventArgs) Handles tmrRunScriptFile.Tick

        ' Disabling first makes the timer fire once. The info text and wait cursor are cleared
        ' before the script runs.
        tmrExecuteScriptFile.Enabled = False
        goPublic.SetInfoText("", True)
        Cursor = Cursors.Default
        If m_StartupScriptFile <> "" Then goPublic.RunScriptFile(m_StartupScriptFile)

    End Sub

    Private Sub tmrAutomaticActivation_Tick(sender As Object, e As EventArgs) Handles tmrAutoActivation.Tick

        Dim AAfile As String = ""
        Dim User As String = ""
        Dim Password As String = ""
        Dim UnloadApp As Object

        ' One-shot like the script timer. If automatic activation was switched off in the
        ' meantime, the tick does nothing.
        tmrAutomaticActivation.Enabled = False

        If Pub.AutomaticActivationActive = False Then Exit Sub

        Pub.SetInfoText("", True)
        Cursor = Cursors.Default

        ' ReadAutoActFile fills the file, user and password by reference. The file is deleted only
        ' when the activation call returns True, and then the application exits.
        If ReadAutoActFile(AAfile, User, Password) = True Then
            UnloadApp = Pub.Script.ChangeUserAutomaticActivation(AAfile, User, Password, "", True)
            If UnloadApp = True Then
                DeleteAutoActFile()
                Pub.ExitApplication()
            End If
        End If

    End Sub

    Private Sub tmrSendXYMessage_Tick(sender As Object, e As EventArgs) Handles tmrRedrawScreen.Tick

        ' One-shot: a full redraw, then a "CURSOR" system message with no payload.
        tmrSendXYMessage.Enabled = False

        goPublic.RedrawScreen(True, True, True, True, True)

        SendSystemMessage("CURSOR", "", Nothing)

    End Sub

    Public Sub SetPluginMenuCheckedState(Key As String, Value As Boolean)

        Dim i As Integer

        For i = 0 To dpv.MenuCommands.Count - 1
            ' Every command whose Text equals Key is updated, duplicates included. When nothing
            ' matches, nothing changes.
            If dpv.MenuCommands.Item(i).Text = Key Then dpv.MenuCommands.Item(i).Checked = Value
        Next

    End Sub

    ''' <summary>
    ''' Modes are checked in order: drag, custom zoom, colour picking, moving objects, sync mouse to
    ''' colour. The first active one decides the cursor.
    ''' </summary>
    Public Sub SetMapScreenMouseCursor()

        If goPublic.DragMapActive = True Then
            picMap.Cursor = CursorDragMap
        ElseIf goPublic.CustomZoom = True Then
            picMap.Cursor = CursorCustomZoom
        ElseIf goPublic.PickColorFromMap = True Then
            picMap.Cursor = CursorPickColor
        ElseIf goPublic.MovingMapObjects = True Then
            picMap.Cursor = CursorMoveMapObjects
        ElseIf goPublic.SyncMouseToColorActive = True Then
            picMap.Cursor = CursorSyncMouseToColor
        Else
            ' The stored cursor choice is compared with language texts 137 to 139, so it only
            ' matches text in the current language. Anything else falls back to the default arrow.
            Select Case goPublic.MapScreen.MouseCursor
                Case goPublic.GetLanguageValue(137, "", "", "", "", "", "", "")
                    picMap.Cursor = Cursors.Default
                Case goPublic.GetLanguageValue(138, "", "", "", "", "", "", "")
                    picMap.Cursor = Cursors.Cross
                Case goPublic.GetLanguageValue(139, "", "", "", "", "", "", "")
                    picMap.Cursor = klU0M4T6oE
                Case Else
                    picMap.Cursor = Cursors.Default
            End Select
        End If

    End Sub

    Public Sub DisableCustomZoom(bCancelMouseUp As Boolean)

        goPublic.CustomZoom = False
        btnCustomZoom.Checked = False
        SetMapScreenMouseCursor()
        ' Saves whether the next mouse-up should be ignored, then broadcasts the new custom zoom
        ' state, which is False at this point.
        m_CancelMouseUp = bCancelMouseUp

        SendSystemMessage("CUSTOMZOOM", "", goPublic.CustomZoom)

    End Sub

    ''' <summary>
    ''' Returns True and sets a directional cursor when the pointer is inside an edge band. Left and
    ''' right are tested before top and bottom, so corners scroll horizontally. Example: margin 10
    ''' and width 500; X=5 gives left, X=495 gives right, X=490 gives neither. Dragging or custom
    ''' zoom turns edge detection off.
    ''' </summary>
    Private Function CheckMapEdgeCursor(ByVal e As MouseEventArgs) As Boolean

        If goPublic.DragMapActive = True OrElse goPublic.CustomZoom = True Then
            MapEdgeDirection = 0
            SetMapScreenMouseCursor()
            Return False
        End If

        If e.X < MapEdgeMarginPix Then
            MapEdgeDirection = 1
            picMap.Cursor = CursorMapEdgeLeft
            Return True
        End If
        If e.X > picMap.ClientSize.Width - MapEdgeMarginPix Then
            MapEdgeDirection = 2
            picMap.Cursor = CursorMapEdgeRight
            Return True
        End If
        If e.Y < MapEdgeMarginPix Then
            MapEdgeDirection = 3
            picMap.Cursor = CursorMapEdgeTop
            Return True
        End If
        If e.Y > picMap.ClientSize.Height - MapEdgeMarginPix Then
            MapEdgeDirection = 4
            picMap.Cursor = CursorMapEdgeBottom
            Return True
        End If

        MapEdgeDirection = 0
        SetMapScreenMouseCursor()

        Return False

    End Function

    Private Function MoveMapAtEdge() As Boolean

        ' Moves the map one step in the stored direction per call. Returns True if it moved.
        Select Case MapEdgeDirection
            Case 1, 2, 3, 4
                goPublic.MoveMap(MapEdgeDirection)
                Return True
        End Select

        Return False

    End Function

    Private Sub DrawMagnifier(sender As Object, e As MouseEventArgs)

        Dim CurrentCursorPos As System.Drawing.Point
        Dim SrcRectMap As System.Drawing.Rectangle
        Dim Rct As System.Drawing.Rectangle
        Dim gr2 As Graphics
        Dim pn5 As Pen

        If goPublic.MapScreen.UseMagnifier = True Then

            ' The source is a magnifier-sized square centred on the pointer, drawn into a
            ' destination three times as large and shifted by one size. This gives 3x
            ' magnification with the pointer at the centre. Example: 100x100 box, pointer
            ' (300,200): source (250,150,100,100), destination (-100,-100,300,300), so the pointer
            ' pixel lands at (50,50).
            SrcRectMap = New System.Drawing.Rectangle(CInt(e.X - picMagnifier.ClientSize.Width / 2), CInt(e.Y - picMagnifier.ClientSize.Height / 2), picMagnifier.ClientSize.Width, picMagnifier.ClientSize.Height)
            Rct = New System.Drawing.Rectangle(0 - picMagnifier.ClientSize.Width, 0 - picMagnifier.ClientSize.Height, picMagnifier.ClientSize.Width * 3, picMagnifier.ClientSize.Height * 3)
            gr2 = System.Drawing.Graphics.FromImage(m_MagnifierBitmap)
            gr2.Clear(goPublic.MapScreen.MapBackgroundColor)

            gr2.InterpolationMode = CType(goPublic.Settings.MapInterpolation, System.Drawing.Drawing2D.InterpolationMode)

            ' Language text 140 draws the maps-only image; any other type draws the composite
            ' image.
            Select Case goPublic.MapScreen.MagnifierType
                Case goPublic.GetLanguageValue(140, "", "", "", "", "", "", "")
                    gr2.DrawImage(goPublic.Img.Maps, Rct, SrcRectMap, GraphicsUnit.Pixel)
                Case goPublic.GetLanguageValue(141, "", "", "", "", "", "", "")
                    gr2.DrawImage(goPublic.Img.All, Rct, SrcRectMap, GraphicsUnit.Pixel)
                Case Else
                    gr2.DrawImage(goPublic.Img.All, Rct, SrcRectMap, GraphicsUnit.Pixel)
            End Select

            pn5 = New System.Drawing.Pen(System.Drawing.Color.Red)
            pn5.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
            gr2.DrawLine(pn5, CSng(picMagnifier.ClientSize.Width / 2), 0, CSng(picMagnifier.ClientSize.Width / 2), CSng(picMagnifier.ClientSize.Height))
            gr2.DrawLine(pn5, 0, CSng(picMagnifier.ClientSize.Height / 2), CSng(picMagnifier.ClientSize.Width), CSng(picMagnifier.ClientSize.Height / 2))
            gr2.Dispose()
            pn5.Dispose()

            ' The magnifier sits 20 pixels right of and 30 pixels below the pointer, in form
            ' coordinates.
            CurrentCursorPos = New System.Drawing.Point(picMap.Left + e.X + 10, picMap.Top + e.Y + 10)
            picMagnifier.Left = CurrentCursorPos.X + 10
            picMagnifier.Top = CurrentCursorPos.Y + 20
            If picMagnifier.Visible = False Then picMagnifier.Visible = True
            picMagnifier.Refresh()

        Else
            If picMagnifier.Visible = True Then picMagnifier.Visible = False
        End If

    End Sub

    Private Sub DrawInPicture(sender As Object, e As MouseEventArgs, MapX As Double, MapY As Double)

        Dim i As Integer
        Dim MapIndex As Integer
        Dim m As cMap
        Dim MinX As Double
        Dim MaxX As Double
        Dim MinY As Double
        Dim MaxY As Double
        Dim gr2 As Graphics
        Dim pn5 As Pen
        Dim LoopX As Integer
        Dim CurrentCursorPos As System.Drawing.Point
        Dim s As String

        If goPublic.MapScreen.UseInPicture = True Then

            ' The first loaded map with UseInPicture set is used; later flagged maps are ignored.
            MapIndex = -1
            For i = 0 To goPublic.LoadedMaps.Count - 1
                m = CType(goPublic.LoadedMaps.Item(i), cMap)
                If m.UseInPicture = True Then
                    MapIndex = i
                    Exit For
                End If
            Next i

            ' With no such map, the box is painted white and shows language text 86 in red.
            If MapIndex < 0 Then

                gr2 = System.Drawing.Graphics.FromImage(m_InPictureBitmap)
                gr2.Clear(System.Drawing.Color.White)

                Dim fnt As New System.Drawing.Font("", 8, System.Drawing.FontStyle.Regular)
                Dim brs As New System.Drawing.SolidBrush(System.Drawing.Color.Red)
                s = goPublic.GetLanguageValue(86, "", "", "", "", "", "", "")
                gr2.DrawString(s, fnt, brs, 5, 5)
                gr2.Dispose()
                fnt.Dispose()
                brs.Dispose()

            Else

                m = CType(goPublic.LoadedMaps.Item(MapIndex), cMap)

                LoopX = picInPicture.ClientSize.Width
                Dim LoopY As Integer = picInPicture.ClientSize.Height

                ' The world extent is half the pane size times ZoomFactor on each side, with Y
                ' divided by ZoomCorrectionY. Example: width 200, ZoomFactor 5, MapX 1000 gives
                ' MinX 500 and MaxX 1500.
                MinX = MapX - LoopX / 2 * m.ZoomFactor
                MaxX = MapX + LoopX / 2 * m.ZoomFactor
                MinY = MapY - LoopY / 2 * (m.ZoomFactor / goPublic.MapScreen.ZoomCorrectionY)
                MaxY = MapY + LoopY / 2 * (m.ZoomFactor / goPublic.MapScreen.ZoomCorrectionY)

                gr2 = System.Drawing.Graphics.FromImage(m_InPictureBitmap)
                gr2.Clear(goPublic.MapScreen.MapBackgroundColor)
                m.DrawMap("", m.ZoomFactor, MinX, MinY, MaxX, MaxY, LoopX, LoopY, gr2, False, True, False, 0)

                pn5 = New System.Drawing.Pen(System.Drawing.Color.Red)
                pn5.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
                gr2.DrawLine(pn5, CSng(LoopX / 2), 0, CSng(LoopX / 2), CSng(LoopY))
                gr2.DrawLine(pn5, 0, CSng(LoopY / 2), CSng(LoopX), CSng(LoopY / 2))
                gr2.Dispose()
                pn5.Dispose()

            End If

            CurrentCursorPos = New System.Drawing.Point(picMap.Left + e.X + 10, picMap.Top + e.Y + 10)
            ' When the magnifier is also on, the inset's right edge is placed at the pointer so it
            ' does not overlap the magnifier, which sits to the right.
            If goPublic.MapScreen.UseMagnifier = True Then
                picInPicture.Left = CurrentCursorPos.X - (picInPicture.Width + 10)
                picInPicture.Top = CurrentCursorPos.Y + 20
            Else
                picInPicture.Left = CurrentCursorPos.X + 10
                picInPicture.Top = CurrentCursorPos.Y + 20
            End If
            If picInPicture.Visible = False Then picInPicture.Visible = True
            picInPicture.Refresh()

        Else
            If picInPicture.Visible = True Then picInPicture.Visible = False
        End If

    End Sub

    Private Sub StartDragMap(e As MouseEventArgs)

        DragStartX = e.X
        DragStartY = e.Y
        DragCurrentX = e.X
        DragCurrentY = e.Y

        ' This only requests a drag; DoDragMap starts it once the pointer leaves the tolerance
        ' square.
        DragMapRequest = True

    End Sub

    Private Sub DoDragMap(e As MouseEventArgs)

        If DragMapRequest = True Then
            ' Dragging begins only after the mouse leaves a square of DragStartTolerancePix pixels around the
            ' press point. Example: with 3 and a press at X=100, X=104 starts a drag and X=103
            ' does not.
            If e.X < goPublic.MouseInfo.DownXpix - DragStartTolerancePix Then goPublic.DragMapActive = True
            If e.X > goPublic.MouseInfo.DownXpix + DragStartTolerancePix Then goPublic.DragMapActive = True
            If e.Y < goPublic.MouseInfo.DownYpix - DragStartTolerancePix Then goPublic.DragMapActive = True
            If e.Y > goPublic.MouseInfo.DownYpix + DragStartTolerancePix Then goPublic.DragMapActive = True
            ' When the drag starts, the cursor is updated and the request is cleared so the
            ' tolerance check stops. The current view is saved as the previous view before the map
            ' moves.
            If goPublic.DragMapActive = True Then
                SetMapScreenMouseCursor()
                DragMapRequest = False
                goPublic.MapScreen.SetPreviousMapView()

            End If
        End If
        ' On every move during a drag, the fixed origin and current pixel position are passed to
        ' goPublic.DragMap with mode 2.
        If goPublic.DragMapActive = True Then
            DragCurrentX = e.X
            DragCurrentY = e.Y
            goPublic.DragMap(2, DragStartX, DragStartY, CInt(DragCurrentX), CInt(DragCurrentY))
        End If

    End Sub

    Private Sub picMap_Click(sender As Object, e As System.EventArgs) Handles picMap.Click
        ' Clicking gives picMap focus, so leaving it later raises LostFocus.
        picMap.Focus()
    End Sub

    Private Sub picMap_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles picMap.LostFocus
        ' Leaving the map pane cancels custom zoom without ignoring the next mouse-up.
        If goPublic.CustomZoom = True Then DisableCustomZoom(False)
    End Sub

End Class
