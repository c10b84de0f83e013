' Provides hit-testing, hover highlighting, mouse dragging and splitting for a segment built from
' an ordered list of track points. IsOnPosition stores the point under the cursor in
' mo_PointOnPosition and mo_PointOnPositionIndex. MarkOnMap, CanMove and MoveMouseDown read that
' state, so the hit test must run before them. MoveMouseDown copies the index into
' mo_MoveActionPointIndex, which decides whether MoveMouseMove previews, and MoveMouseUp applies,
' a drag of one point or a shift of the whole segment. Split divides the points at one index
' between this segment and a new segment inserted right after it in the owning track.
Partial Public Class cSegment
    Inherits cMapObject


    ''' <summary>
    ''' Function tests if object is on specified LocalX and LocalY position. 
    ''' </summary>
    Public Overrides Function IsOnPosition(ByVal LocalX As Double, ByVal LocalY As Double, ByVal SensitivePixels As Single, Optional ByVal SensitiveWholeObject As Boolean = False) As Boolean
        Dim i As Integer
        ' Both fields are cleared on every call, so a miss leaves no stale point for MarkOnMap,
        ' CanMove or MoveMouseDown to act on.
        mo_PointOnPosition = Nothing
        mo_PointOnPositionIndex = -1

        'Test if in rectangle
        If LocalX < Bounds.LocalX_Min - SensitivePixels * goPublic.MapScreen.ZoomFactor Then Return False
        If LocalX > Bounds.LocalX_Max + SensitivePixels * goPublic.MapScreen.ZoomFactor Then Return False
        If LocalY < Bounds.LocalY_Min - SensitivePixels * (goPublic.MapScreen.ZoomFactor / goPublic.MapScreen.ZoomCorrectionY) Then Return False
        If LocalY > Bounds.LocalY_Max + SensitivePixels * (goPublic.MapScreen.ZoomFactor / goPublic.MapScreen.ZoomCorrectionY) Then Return False


        ' Points are tested before lines, and the first hit in list order wins. That point's index
        ' is what a later drag will move.
        If mo_ShowPoints Then
            'Test if hitting track point
            Dim Point As cPoint = Nothing
            For i = 0 To Points.Count - 1
                Point = Points.Item(i)
                If Point.IsOnPosition(LocalX, LocalY, SensitivePixels, mo_PointWidth) Then
                    mo_PointOnPosition = Point
                    mo_PointOnPositionIndex = i
                    Return True
                End If
            Next
        End If

        'Test if hitting track combined segment lines
        If Not mo_Active And mo_ShowLine Then
            ' Line hits are only looked for while the segment is not active and its line is shown.
            ' A line hit returns True but leaves the point index at -1, so a drag then moves the
            ' whole segment.
            Dim Point1 As cPoint = Nothing
            Dim Point2 As cPoint = Nothing

            Dim LocalX1, LocalY1, LocalX2, LocalY2, P1, P2 As Single
            Dim LocalXdummy, LocalYdummy As Double
            Dim Distance As Double

            ' The mouse position and both ends of each piece are converted to pixels, so the
            ' distance is measured in the same units as mo_LineWidth and SensitivePixels.
            goPublic.MapScreenXYToPix(LocalX, LocalY, P1, P2)

            ' The loop walks consecutive point pairs. With fewer than two points it does not run.
            For i = 1 To Points.Count - 1
                Point1 = Points.Item(i - 1)
                Point2 = Points.Item(i)

                goPublic.MapScreenXYToPix(Point1.LocalX, Point1.LocalY, LocalX1, LocalY1)
                goPublic.MapScreenXYToPix(Point2.LocalX, Point2.LocalY, LocalX2, LocalY2)

                Distance = goPublic.DistanceFromPointToLine(P1, P2, LocalX1, LocalY1, LocalX2, LocalY2, LocalXdummy, LocalYdummy)

                ' With a line width of 4 and a sensitivity of 3, a hit is anything within 5 pixels
                ' of the line. A negative Distance is never counted as a hit.
                If (Distance >= 0 And Distance <= mo_LineWidth / 2 + SensitivePixels) Then
                    Return True

                End If

            Next


        End If


        Return False


    End Function


    ''' <summary>
    ''' The method draws a highlight and returns the tooltip text. The branch depends on whether the
    ''' last IsOnPosition call found a point.
    ''' </summary>
    Public Overrides Function MarkOnMap(ByVal g As Graphics) As String
        Dim Result As String

        If mo_PointOnPosition IsNot Nothing Then
            mo_PointOnPosition.MarkOnMap(g, mo_PointWidth)

            Dim P As String = ""
            ' The last point's DisplayTotalDistance is shown as the segment's total, so at least
            ' one point is expected here.
            Dim Point As cPoint = Points(Points.Count - 1)

            ' The text reads "segment name: total / point name: distance to that point".
            Result = mo_Name & ": " & Point.DisplayTotalDistance & " / " & mo_PointOnPosition.Name & ": " & mo_PointOnPosition.DisplayTotalDistance & ""


            If goPublic.Settings.ShowNoteInTooltipOnMap And mo_PointOnPosition.Note <> "" Then
                Result = Result & vbCrLf & mo_PointOnPosition.Note
            End If

        Else
            ' The upper bound Points.Count - 1 gives exactly one PointF per point.
            Dim PU As PointF() = New PointF(Points.Count - 1) {}
            Dim i As Integer
            Dim Point As cPoint = Nothing

            For i = 0 To Points.Count - 1
                Point = Points(i)
                goPublic.MapScreenXYToPix(Point.LocalX, Point.LocalY, PU(i).X, PU(i).Y)
            Next


            Dim PenColor As Color = goPublic.Settings.MapObjectNormalMarkColor
            ' The mark pen is wider than the line by MapObjectMarkPixels, so it shows as an
            ' outline around the normal drawing.
            Dim MarkPen As New Pen(PenColor, mo_LineWidth + goPublic.Settings.MapObjectMarkPixels)
            MarkPen.LineJoin = Drawing2D.LineJoin.Bevel

            ' The highlight follows the same curve-or-polyline choice as the segment's own
            ' drawing, so it lines up with the drawn shape.
            If mo_ShowCurve Then
                g.DrawCurve(MarkPen, PU)
            Else
                g.DrawLines(MarkPen, PU)
            End If


            MarkPen.Dispose()

            Point = CType(Points(Points.Count - 1), cPoint)
            Result = mo_Name & ": " & Point.DisplayTotalDistance & ""

            If goPublic.Settings.ShowNoteInTooltipOnMap And mo_Note <> "" Then
                Result = Result & vbCrLf & mo_Note
            End If

        End If


        Return Result

    End Function


    ''' <summary>
    ''' Returns true if object can be moved
    ''' </summary>
    Public Overrides Function CanMove() As Boolean

        ' The checks apply in order: an unmovable segment never moves, and a ghost always can.
        ' Otherwise, with LockMoveToPointsOnly set, only a grab on a point is allowed.
        If Not mo_Moveable Then Return False
        If mo_IsGhost Then Return True

        If Not goPublic.Settings.LockMoveToPointsOnly Then
            Return True
        Else
            If mo_PointOnPositionIndex <> -1 Then
                Return True
            Else
                Return False
            End If
        End If


    End Function

    ''' <summary>
    ''' Saves LocalX and LocalY as starting move point (when using mouse)
    ''' </summary>
    Public Overrides Sub MoveMouseDown(ByVal MouseLocalX As Double, ByVal MouseLocalY As Double)
        StartMoveLocalX = MouseLocalX
        StartMoveLocalY = MouseLocalY

        ' The hovered index is captured at mouse-down, so later hover tests during the drag cannot
        ' change what is being moved.
        mo_MoveActionPointIndex = mo_PointOnPositionIndex

    End Sub

    ''' <summary>
    ''' This only draws a one-pixel black preview of the drag; the points themselves are not changed
    ''' until MoveMouseUp.
    ''' </summary>
    Public Overrides Sub MoveMouseMove(ByVal g As System.Drawing.Graphics, ByVal MouseLocalX As Double, ByVal MouseLocalY As Double)

        EndMoveLocalX = MouseLocalX
        EndMoveLocalY = MouseLocalY


        Dim Pen As New Pen(Color.Black, 1)
        Pen.DashStyle = Drawing2D.DashStyle.Solid
        Pen.LineJoin = Drawing2D.LineJoin.Bevel


        ' While dragging one point, rubber-band lines are drawn from the mouse to that point's
        ' neighbours. A single-point segment gets no preview.
        If mo_MoveActionPointIndex <> -1 Then
            If Points.Count > 1 Then
                Dim Point As cPoint = Nothing
                Dim Point1 As cPoint = Nothing
                Dim Point2 As cPoint = Nothing

                Dim ScreenX, ScreenY, ScreenX1, ScreenY1, ScreenX2, ScreenY2 As Integer
                goPublic.MapScreenXYToPix(MouseLocalX, MouseLocalY, ScreenX, ScreenY)

                ' Index 0 links to point 1, and the last index links to the one before it. Any
                ' other index links to both neighbours; with 6 points, index 3 draws lines to
                ' points 2 and 4. Case 0 is checked first.
                Select Case mo_MoveActionPointIndex

                    Case 0
                        Point = CType(Points.Item(1), cPoint)
                        goPublic.MapScreenXYToPix(Point.LocalX, Point.LocalY, ScreenX1, ScreenY1)
                        g.DrawLine(Pen, ScreenX, ScreenY, ScreenX1, ScreenY1)

                    Case Points.Count - 1
                        Point = CType(Points.Item(Points.Count - 2), cPoint)
                        goPublic.MapScreenXYToPix(Point.LocalX, Point.LocalY, ScreenX1, ScreenY1)
                        g.DrawLine(Pen, ScreenX, ScreenY, ScreenX1, ScreenY1)

                    Case Else

                        Point1 = CType(Points.Item(mo_MoveActionPointIndex - 1), cPoint)
                        Point2 = CType(Points.Item(mo_MoveActionPointIndex + 1), cPoint)
                        goPublic.MapScreenXYToPix(Point1.LocalX, Point1.LocalY, ScreenX1, ScreenY1)
                        goPublic.MapScreenXYToPix(Point2.LocalX, Point2.LocalY, ScreenX2, ScreenY2)
                        g.DrawLine(Pen, ScreenX, ScreenY, ScreenX1, ScreenY1)
                        g.DrawLine(Pen, ScreenX, ScreenY, ScreenX2, ScreenY2)

                End Select


            End If

        Else

            Dim MoveLocalX, MoveLocalY, XDiff, YDiff As Double
            ' The whole segment is shifted by the mouse offset since mouse-down. For example, a
            ' start of (10,20) and an end of (13,18) shift every point by (3,-2).
            XDiff = EndMoveLocalX - StartMoveLocalX
            YDiff = EndMoveLocalY - StartMoveLocalY

            Dim PU As PointF() = New PointF(Points.Count - 1) {}
            Dim i As Integer
            Dim Point As cPoint = Nothing

            For i = 0 To Points.Count - 1
                Point = Points(i)
                MoveLocalX = Point.LocalX + XDiff
                MoveLocalY = Point.LocalY + YDiff

                goPublic.MapScreenXYToPix(MoveLocalX, MoveLocalY, PU(i).X, PU(i).Y)

            Next

            ' The moved outline is only drawn when the line is shown and there are at least two
            ' points to connect.
            If mo_ShowLine And Points.Count > 1 Then


                If mo_ShowCurve Then
                    g.DrawCurve(Pen, PU)
                Else
                    g.DrawLines(Pen, PU)
                End If

            End If

        End If

        Pen.Dispose()

    End Sub

    Public Overrides Sub MoveMouseUp(MouseLocalX As Double, MouseLocalY As Double)
        Dim MoveLocalX, MoveLocalY, XDiff, YDiff As Double

        EndMoveLocalX = MouseLocalX
        EndMoveLocalY = MouseLocalY

        ' Here the move is committed with the same rule as the preview: either only the grabbed
        ' point goes to the mouse position, or every point gets the same offset.
        If mo_MoveActionPointIndex <> -1 Then
            Dim Point As cPoint = CType(Points.Item(mo_MoveActionPointIndex), cPoint)
            Point.Update(MouseLocalX, MouseLocalY, True, False)

        Else
            XDiff = EndMoveLocalX - StartMoveLocalX
            YDiff = EndMoveLocalY - StartMoveLocalY

            Dim Point As cPoint = Nothing
            Dim Point1 As cPoint = Nothing

            For i As Integer = 0 To Points.Count - 1
                Point = CType(Points.Item(i), cPoint)

                MoveLocalX = Point.LocalX + XDiff
                MoveLocalY = Point.LocalY + YDiff


                Point.Update(MoveLocalX, MoveLocalY, True, False)

            Next
        End If

        ' AfterEdit runs after the points change. A profile is rebuilt only when mo_ProfileIndex
        ' is set.
        AfterEdit(False)

        If Not mo_ProfileIndex = -1 Then goPublic.RecreateProfilePoints(mo_ProfileIndex)


    End Sub

    Public Sub Split(ByVal Point As cPoint)
        ' The point object is looked up by its position in Points, then the index overload does
        ' the split.
        Dim Index As Integer = Points.IndexOf(Point)
        Split(Index)

    End Sub

    Public Sub Split(ByVal PointIndex As Integer)

        frmMain.Cursor = Cursors.WaitCursor

        goPublic.SetInfoText(goPublic.GetLanguageValue(Constants.Translations.Splitting_Track, "", "", "", "", "", "", ""), False)

        Dim Name1 As String = Name & " " & goPublic.GetLanguageValue(Constants.Translations.Part_Name, "", "", "", "", "", "", "") & " 1"
        Dim Name2 As String = Name & " " & goPublic.GetLanguageValue(Constants.Translations.Part_Name, "", "", "", "", "", "", "") & " 2"

        ' The split point belongs to both halves. With 10 points and PointIndex 4, the first part
        ' gets points 0–4 and the second gets points 4–9.
        Dim Points1 As ArrayList = goPublic.ClonePoints(Points.GetRange(0, PointIndex + 1))
        Dim Points2 As ArrayList = goPublic.ClonePoints(Points.GetRange(PointIndex, Points.Count - PointIndex))

        ' This segment keeps the first half under the "part 1" name and is refreshed with
        ' AfterEdit.
        Name = Name1
        Points.Clear()
        Points = Points1
        AfterEdit(False)

        'Create new segment object
        Dim Segment As New cSegment(Me)
        ' The new segment is built from this one, then given the "part 2" name and the second half
        ' of the points.
        Segment.Name = Name2
        Segment.Points = Points2
        Segment.AfterEdit(False)

        'Insert new segment object
        Dim Info As frmExplorer.sObjectInfo = frmMain.fExplorer.GetProjectObjectInfo(ProjectNode.Key)
        ' The owning track is found through the group, layer and map-object indexes the explorer
        ' reports for this node. The new segment is inserted directly after this one, so segment
        ' order is preserved.
        Dim Group As cGroup = CType(goPublic.Groups.Item(Info.GroupIndex), cGroup)
        Dim Layer As cLayer = CType(Group.Layers.Item(Info.LayerIndex), cLayer)
        Dim Track As cTrack = CType(Layer.MapObjects.Item(Info.MapObjectIndex), cTrack)
        Track.Segments.Insert(Info.SegmentIndex + 1, Segment)

        ' The tree and screen are refreshed first, and history is recorded after that, so the
        ' recorded state already contains both parts.
        frmMain.fExplorer.PopulateProject(ProjectNode.Key, True)
        goPublic.RedrawScreen(False, True, True, False, True)

        goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(Constants.Translations.Split_Track, "", "", "", "", "", "", ""))
        goPublic.SetInfoText("", True)
        frmMain.Cursor = Cursors.Default

    End Sub


    Public Overrides Function MiddleClick(ByVal Point As cPoint) As Boolean
        ' A clone of the given point is passed to InsertPointHere, so the inserted object is
        ' separate from the argument. The method always reports the click as handled.
        InsertPointHere(CType(Point.Clone, cPoint), True)
        Return True
    End Function

    ''' <summary>Language ids of Split, the same texts a route's split uses (cRoute.DrawMoveSplit): info text, part name, history.</summary>
    Private NotInheritable Class Constants
        Public NotInheritable Class Translations
            Public Const Splitting_Track As Integer = 317
            Public Const Part_Name As Integer = 318
            Public Const Split_Track As Integer = 340
        End Class
    End Class

End Class
