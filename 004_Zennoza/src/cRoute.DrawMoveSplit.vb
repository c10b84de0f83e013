Option Strict Off
Option Explicit On

Partial Public Class cRoute
    Inherits cMapObject

    ''' <summary>
    ''' Does this line object occupy this local position? Sensitive pixels will increase the line width with
    ''' 2 * SensitivePixels, to increase chances of a hit
    ''' </summary>
    ''' <remarks>This function also evaluates all points</remarks>
    Public Overrides Function IsOnPosition(ByVal LocalX As Double, ByVal LocalY As Double, ByVal SensitivePixels As Single, Optional ByVal SensitiveWholeObject As Boolean = False) As Boolean

        ' Cleared on every hit test so a point found by an earlier call never outlives it;
        ' MarkOnMap and MoveMouseDown read these two fields.
        mo_PointOnPosition = Nothing
        Me.mo_PointOnPositionIndex = -1

        Dim p As cPoint 'point iterator
        Dim ip As Integer 'index point
        Dim p1 As cPoint 'point from
        Dim p2 As cPoint 'point to
        Dim d As Double 'distance from point to line
        Dim nX As Double 'nearest point X (not used)
        Dim nY As Double 'nearest point Y (not used)
        Dim mX As Single = Nothing 'mouse x in pixels
        Dim mY As Single = Nothing 'mouse y in pixels
        Dim lx1 As Single = Nothing
        Dim ly1 As Single = Nothing
        Dim lx2 As Single = Nothing
        Dim ly2 As Single = Nothing

        ' Check wether the position is on the bounds of the object
        If LocalX < Me.Bounds.LocalX_Min - (SensitivePixels * goPublic.MapScreen.ZoomFactor) Then Return False
        If LocalX > Me.Bounds.LocalX_Max + (SensitivePixels * goPublic.MapScreen.ZoomFactor) Then Return False
        ' The Y margin is divided by ZoomCorrectionY because local Y units map to pixels at a
        ' different scale than X.
        If LocalY < Me.Bounds.LocalY_Min - (SensitivePixels * (goPublic.MapScreen.ZoomFactor / goPublic.MapScreen.ZoomCorrectionY)) Then Return False
        If LocalY > Me.Bounds.LocalY_Max + (SensitivePixels * (goPublic.MapScreen.ZoomFactor / goPublic.MapScreen.ZoomCorrectionY)) Then Return False

        If Me.mo_ShowPoints Then

            p = Nothing

            ' If a point is treated as being on this position this point
            ' will become the mo global PointOnPosition.
            For ip = 0 To Me.Points.Count - 1
                p = Me.Points.Item(ip)
                ' Points are tested before segments, so a point hit wins over a line hit, and the
                ' lowest index wins among overlapping points.
                If p.IsOnPosition(LocalX, LocalY, SensitivePixels, mo_PointWidth) Then
                    mo_PointOnPosition = p
                    Me.mo_PointOnPositionIndex = ip
                    Return True
                End If
            Next

        End If

        ' This is for making lines easier to select in edit mode
        If Not mo_Active And Me.mo_ShowLine Then

            ' Segments are only hit-tested while the route is not active.
            p1 = Nothing
            p2 = Nothing

            ' Calculate mouse pixel positions
            goPublic.MapScreenXYToPix(LocalX, LocalY, mX, mY)

            ' Starts at 1 to pair each point with its predecessor; a route with fewer than two
            ' points has no segments and ends up returning False.
            For ip = 1 To Me.Points.Count - 1
                p1 = Me.Points.Item(ip - 1)
                p2 = Me.Points.Item(ip)

                goPublic.MapScreenXYToPix(p1.LocalX, p1.LocalY, lx1, ly1)
                goPublic.MapScreenXYToPix(p2.LocalX, p2.LocalY, lx2, ly2)

                ' Measured in pixels, so the tolerance below stays the same on screen at any zoom.
                d = goPublic.DistanceFromPointToLine(mX, mY, lx1, ly1, lx2, ly2, nX, nY)
                ' A negative distance is never a hit. Example: line width 4 and SensitivePixels 3
                ' give a hit within 5 pixels of the segment.
                If d >= 0 And d <= ((mo_LineWidth / 2) + SensitivePixels) Then Return True

            Next ip

        End If

        Return False

    End Function

    Public Overrides Function MarkOnMap(ByVal g As System.Drawing.Graphics) As String

        ' Mark on map and return a tooltip.
        Dim p As cPoint         'point iterator
        Dim iStart As Integer   'start
        Dim color As System.Drawing.Color 'color for path background action

        Dim pPathArray() As System.Drawing.PointF

        ' Just to make sure, normally we won't mark a line if we point is on position
        If mo_PointOnPosition IsNot Nothing Then

            ' Mark the point (green square)
            mo_PointOnPosition.MarkOnMap(g, mo_PointWidth)

            Dim note As String = ""
            ' The last point's running total is the length of the whole route.
            Dim pp As cPoint = Me.Points.Item(Points.Count - 1)
            Dim tip As String = mo_Name & StringResources.GetString(862776760 Xor 862778818) & pp.DisplayTotalDistance & StringResources.GetString(-629001093 Xor -629014027) & mo_PointOnPosition.Name & StringResources.GetString(-1882264493 Xor -1882262487) & mo_PointOnPosition.DisplayTotalDistance & StringResources.GetString(-310237071 Xor -310234921)
            If goPublic.Settings.ShowNoteInTooltipOnMap And mo_PointOnPosition.Note <> "" Then
                tip &= StringResources.GetString((402064087 >> 5) Xor 12561870) & mo_PointOnPosition.Note
            End If

            Return tip

        Else

            ' One path entry per point.
            ReDim pPathArray(Points.Count - 1)
            p = Nothing

            ' Create a path array signifying the lines to be drawn.
            For iStart = 0 To Points.Count - 1
                p = Points.Item(iStart)
                goPublic.MapScreenXYToPix(p.LocalX, p.LocalY, pPathArray(iStart).X, pPathArray(iStart).Y)
            Next

            color = goPublic.Settings.MapObjectNormalMarkColor

            ' only draw when normal
            Dim pen As System.Drawing.Pen = New System.Drawing.Pen(color, mo_LineWidth + goPublic.Settings.MapObjectMarkPixels)
            ' Bevel joins keep a wide pen from drawing long spikes at sharp corners.
            pen.LineJoin = System.Drawing.Drawing2D.LineJoin.Bevel

            If Me.mo_ShowCurve Then
                g.DrawCurve(pen, pPathArray)
            Else
                g.DrawLines(pen, pPathArray)
            End If

            ' The pen holds a GDI+ handle, so it is released straight after drawing.
            pen.Dispose()

            ' Return a tooltip by creating a tip with line name and total distance to last wp from start.
            p = Me.Points.Item(Points.Count - 1)

            Dim tip As String = mo_Name & StringResources.GetString((402064087 >> 5) Xor 12558444) & p.DisplayTotalDistance & StringResources.GetString(1522144122 Xor 1522142172)
            If goPublic.Settings.ShowNoteInTooltipOnMap And mo_Note <> "" Then
                tip &= StringResources.GetString(-1173920167 Xor -1173916799) & mo_Note
            End If
            Return tip

        End If

    End Function

    Public Overrides Function CanMove() As Boolean

        ' We cannot move if the property says we can't move.
        If Not mo_Moveable Then Return False

        ' If we are a ghost (moving from another location) move this object.
        If Me.mo_IsGhost Then Return True

        ' No moves when locked at trackpoint
        If goPublic.Settings.LockMoveToPointsOnly Then
            ' With the lock on, only a drag that starts on a point may move; a whole-route move is
            ' refused. Ghosts return earlier and are not affected.
            If Not Me.mo_PointOnPositionIndex <> -1 Then Return False
        End If

        Return True

    End Function

    Public Overrides Sub MoveMouseDown(ByVal MouseLocalX As Double, ByVal MouseLocalY As Double)

        ' The start position is kept for the whole-route offset used in MoveMouseMove and
        ' MoveMouseUp.
        StartMoveLocalX = MouseLocalX
        StartMoveLocalY = MouseLocalY

        ' Synchronise the moving point index.
        mo_MoveActionPointIndex = Me.mo_PointOnPositionIndex

    End Sub

    Public Overrides Sub MoveMouseMove(ByVal g As System.Drawing.Graphics, ByVal MouseLocalX As Double, ByVal MouseLocalY As Double)

        ' We ghost more than move here. :)
        Dim dx As Double
        Dim dy As Double
        Dim p As cPoint
        Dim p1 As cPoint
        Dim p2 As cPoint
        Dim ip As Integer
        Dim pen As System.Drawing.Pen
        Dim pPath() As System.Drawing.PointF 'pointarry for the line
        Dim i1X As Integer
        Dim i1y As Integer
        Dim i2x As Integer
        Dim i2y As Integer
        Dim i3X As Integer
        Dim i3y As Integer
        Dim p1X As Single 'pixel X coordinate
        Dim p1y As Single 'pixel y coordinate

        EndMoveLocalX = MouseLocalX
        EndMoveLocalY = MouseLocalY
        pen = New System.Drawing.Pen(System.Drawing.Color.Black, 1)
        pen.DashStyle = Drawing2D.DashStyle.Solid
        pen.LineJoin = Drawing2D.LineJoin.Bevel

        ' An index of -1 means no point was under the mouse at mouse down, so the whole route
        ' moves.
        If mo_MoveActionPointIndex <> -1 Then

            ' We move only one point, so ghost both lines
            If Me.Points.Count > 1 Then

                p1 = Nothing
                p2 = Nothing

                goPublic.MapScreenXYToPix(MouseLocalX, MouseLocalY, p1X, p1y)
                ' Assigning Single to Integer rounds to whole pixels.
                i2y = p1y
                i2x = p1X

                Select Case mo_MoveActionPointIndex

                    ' The first point only has a following neighbour. Case 0 is checked first, so
                    ' with two points index 1 falls to the next case.
                    Case 0
                        p2 = Points.Item(1)
                        goPublic.MapScreenXYToPix(p2.LocalX, p2.LocalY, p1X, p1y)
                        i3y = p1y
                        i3X = p1X
                        g.DrawLine(pen, i2x, i2y, i3X, i3y)

                    ' The last point only has a preceding neighbour.
                    Case Is = Me.Points.Count - 1
                        p1 = Points.Item(Points.Count - 2)
                        goPublic.MapScreenXYToPix(p1.LocalX, p1.LocalY, p1X, p1y)
                        i3y = p1y
                        i3X = p1X
                        g.DrawLine(pen, i2x, i2y, i3X, i3y)

                    Case Else
                        p1 = Me.Points.Item(mo_MoveActionPointIndex - 1)
                        p2 = Me.Points.Item(mo_MoveActionPointIndex + 1)
                        goPublic.MapScreenXYToPix(p1.LocalX, p1.LocalY, p1X, p1y)
                        i3y = p1y
                        i3X = p1X
                        goPublic.MapScreenXYToPix(p2.LocalX, p2.LocalY, p1X, p1y)
                        i1y = p1y
                        i1X = p1X
                        g.DrawLine(pen, i2x, i2y, i3X, i3y)
                        g.DrawLine(pen, i2x, i2y, i1X, i1y)

                End Select

            End If

        Else

            ' We move all points.
            dx = EndMoveLocalX - StartMoveLocalX
            dy = EndMoveLocalY - StartMoveLocalY

            ReDim pPath(Me.Points.Count - 1)
            p = Nothing

            For ip = 0 To Me.Points.Count - 1
                p = Me.Points.Item(ip)
                goPublic.MapScreenXYToPix(p.LocalX + dx, p.LocalY + dy, pPath(ip).X, pPath(ip).Y)
            Next

            ' DrawLines and DrawCurve need at least two points.
            If Me.mo_ShowLine And (Me.Points.Count > 1) Then

                If Me.mo_ShowCurve Then
                    g.DrawCurve(pen, pPath)
                Else
                    g.DrawLines(pen, pPath)
                End If

            End If

        End If

        pen.Dispose()

    End Sub

    Public Overrides Sub MoveMouseUp(ByVal MouseLocalX As System.Double, ByVal MouseLocalY As System.Double)

        Dim dx As Double
        Dim dy As Double
        Dim p As cPoint
        Dim p1 As cPoint
        Dim p2 As cPoint
        Dim ip As Integer
        Dim newX As Double
        Dim newY As Double

        EndMoveLocalX = MouseLocalX
        EndMoveLocalY = MouseLocalY

        If Me.mo_MoveActionPointIndex <> -1 Then

            ' We move only one point
            p = Me.Points.Item(mo_MoveActionPointIndex)
            p.Update(MouseLocalX, MouseLocalY, True, False)

        Else

            ' We move all points
            dx = EndMoveLocalX - StartMoveLocalX
            dy = EndMoveLocalY - StartMoveLocalY

            p1 = Nothing
            p2 = Nothing

            ' Uses the same offset as the ghost, so the final position matches the preview.
            For ip = 0 To Me.Points.Count - 1
                p = Me.Points.Item(ip)
                newX = p.LocalX + dx
                newY = p.LocalY + dy
                p.Update(newX, newY, True, False)
            Next

        End If

        ' Finish any move elements.
        ' Redraw ourselves.
        AfterEdit(False)

        ' If not ghost move then redraw profile
        If Me.mo_ProfileIndex <> -1 Then goPublic.RecreateProfilePoints(Me.mo_ProfileIndex)

    End Sub

    Public Sub Split(ByVal Point As cPoint)

        Dim ip As Integer 'point index

        ip = Points.IndexOf(Point)
        Split(ip)

    End Sub

    Public Sub Split(ByVal PointIndex As Integer)

        ' Before: P1 ----------- Pn
        ' After : P1 ----------- Pn ---------------- Pn+1
        Dim ln1 As String 'line name one
        Dim ln2 As String 'line name two
        Dim pl1 As System.Collections.ArrayList 'point array range line 1
        Dim pl2 As System.Collections.ArrayList 'point array range line 2
        Dim pt As cPoint 'point we split in
        Dim oi As frmExplorer.sObjectInfo

        Dim r As cRoute 'route we will change and use as routie 1

        frmMain.Cursor = Cursors.WaitCursor

        ' Give user info.
        goPublic.SetInfoText(goPublic.GetLanguageValue(317, "", "", "", "", "", "", ""), False)

        ' The parts are named after this route with suffixes ":01" and ":02".
        ln1 = Me.mo_Name & "." & goPublic.GetLanguageValue(318, "", "", "", "", "", "", "") & ":01"
        ln2 = Me.mo_Name & "." & goPublic.GetLanguageValue(318, "", "", "", "", "", "", "") & ":02"

        pt = CType(Points.Item(PointIndex), cPoint)
        ' Deselected before cloning so neither part starts with the split point selected.
        pt.Selected = False
        ' The split point is in both parts. Example: 10 points split at index 4 give points 0 to 4
        ' here and points 4 to 9 in the second part.
        pl1 = goPublic.ClonePoints(Me.Points.GetRange(0, PointIndex + 1))
        pl2 = goPublic.ClonePoints(Me.Points.GetRange(PointIndex, Me.Points.Count - PointIndex))

        ' First change this object OK so I re-use myself BAD !!! :)
        mo_Name = ln1
        ' Both ranges were cloned above, so clearing the list here does not empty them.
        Points.Clear()

        ' Copy point array chunk
        Me.Points = pl1

        ' Re-draw myself etc...
        AfterEdit(False)

        ' Now create a object and add it under me
        r = New cRoute(Me)
        r.Name = ln2

        ' Copy the remaining points
        r.Points = pl2

        r.AfterEdit(False)

        ' The position of this route is looked up so the new route is inserted right after it in
        ' the same layer.
        oi = frmMain.fExplorer.GetProjectObjectInfo(ProjectNode.Key)

        ' Add the object to the layers list of objects.
        Dim g As cGroup = goPublic.Groups.Item(oi.GroupIndex)
        Dim l As cLayer = g.Layers.Item(oi.LayerIndex)
        l.MapObjects.Insert(oi.MapObjectIndex + 1, r)

        ' The explorer is refilled only after the insert so the new route shows up.
        frmMain.fExplorer.PopulateProject(ProjectNode.Key, True)

        ' Redraw Screen
        goPublic.RedrawScreen(False, True, True, False, True)

        If Me.mo_ProfileIndex <> -1 Then goPublic.RedrawProfile(Me.mo_ProfileIndex, True)

        ' MM / Undo Redo
        goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(340, "", "", "", "", "", "", ""))

        ' Blank info
        goPublic.SetInfoText("", True)

        ' The wait cursor set at the start is restored only after all redraws and the history
        ' record.
        frmMain.Cursor = Cursors.Default

    End Sub

    Public Overrides Function MiddleClick(ByVal Point As cPoint) As Boolean

        ' Insert the point at the specified position (including the selected one)
        InsertPointHere(Point.Clone, True)
        ' Always reports the click as handled.
        Return True

    End Function

End Class
