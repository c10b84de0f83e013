' Draws an area (a closed polygon of cPoint vertices) on the map and handles dragging it with the
' mouse. MarkOnMap paints a highlight and returns tooltip text. CanMove decides whether a drag may
' start. The drag itself needs a fixed order of calls: MoveMouseDown records the start position
' and which vertex is being moved, MoveMouseMove draws a rubber-band preview from that state, and
' MoveMouseUp commits the new coordinates and calls AfterEdit. An index of -1 means the whole
' polygon is translated; any other value moves only the vertex at that index in Points.
Imports System.Drawing.Drawing2D

Partial Public Class cArea
    Inherits cMapObject

#Region "Public Sub MoveMouseDown, Up, Move,  MarkOnMap"

    ''' <summary>
    ''' Returns the tooltip text for the area. When the area sits on a point's position, the
    ''' highlight is delegated to that point; otherwise the polygon outline is redrawn with a
    ''' thicker pen.
    ''' </summary>
    Public Overrides Function MarkOnMap(ByVal g As System.Drawing.Graphics) As String

        ' In this branch the polygon itself is not drawn, and the tooltip names the point and uses
        ' the point's note instead of the area's.
        If mo_PointOnPosition IsNot Nothing Then
            'Táto plocha leží na pozícii niektorého bodu.   
            mo_PointOnPosition.MarkOnMap(g, mo_PointWidth)

            Dim Inf As String = mo_Name & ",  " & AreaValue & ", " & mo_PointOnPosition.Name
            If goPublic.Settings.ShowNoteInTooltipOnMap = True And mo_PointOnPosition.Note <> "" Then
                Inf = Inf & " " & mo_PointOnPosition.Note
            End If
            Return Inf
        End If

        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        Dim PointsPix(Points.Count - 1) As PointF
        Dim pt As cPoint = Nothing

        ' Each vertex's local map coordinates are converted to screen pixels so the outline lines
        ' up with the current map view.
        For i As Integer = 0 To Points.Count - 1
            pt = Points(i)
            goPublic.MapScreenXYToPix(pt.LocalX, pt.LocalY, PointsPix(i).X, PointsPix(i).Y)
        Next

        ' Farba značky. Používam jedinú farbu pre všetky objekty na mape.
        Dim MarkColor As Color = goPublic.Settings.MapObjectNormalMarkColor

        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        Dim pn As New Pen(MarkColor, mo_LineWidth + goPublic.Settings.MapObjectMarkPixels)
        ' Bevel joins keep the widened stroke from spiking out at sharp polygon corners, which the
        ' default miter join can do.
        pn.LineJoin = LineJoin.Bevel
        g.DrawPolygon(pn, PointsPix)

        pn.Dispose()

        ' The note is added only when the setting is on and the area's own note is not empty.
        Dim MapInf As String = mo_Name & ",  " & AreaValue & ", "
        If goPublic.Settings.ShowNoteInTooltipOnMap = True And mo_Note <> "" Then
            MapInf = MapInf & " " & mo_Note
        End If
        Return MapInf


    End Function

    ''' <summary>
    ''' The checks run in priority order. A non-moveable object is always refused, even if it is a
    ''' ghost. A ghost is always allowed. Without the points-only lock everything is allowed. With
    ''' the lock, the area may move only while it sits on a point (index not -1).
    ''' </summary>
    Public Overrides Function CanMove() As Boolean

        ' Či sa dá objekt presúvať zo starej polohy na novú.

        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        If mo_Moveable = False Then Return False

        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        ' Ak ide o ghost objekt, tak sa vždy dá posúvat.
        If mo_IsGhost = True Then Return True

        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        ' Ak sa objekty nedajú presúvať iba na existujúce body, tak vo vsetkych ostatnych pripadoch sa dá objekt posúvať.
        If goPublic.Settings.LockMoveToPointsOnly = False Then Return True

        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        ' Ak je nastavenie že sa dajú objekty presúvať iba na existujúce body, tak sa objekt dá posúvať pokiaľ leží na nejakamo bode.
        If mo_PointOnPositionIndex <> -1 Then Return True
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Return False

    End Function

    ''' <summary>
    ''' Must be called before MoveMouseMove and MoveMouseUp, because both use the start position and
    ''' the vertex index stored here. When mo_PointOnPositionIndex is -1, the drag translates the
    ''' whole polygon.
    ''' </summary>
    Public Overrides Sub MoveMouseDown(ByVal MouseLocalX As Double, ByVal MouseLocalY As Double)

        StartMoveLocalX = MouseLocalX
        StartMoveLocalY = MouseLocalY
        mo_MoveActionPointIndex = mo_PointOnPositionIndex

    End Sub

    ''' <summary>
    ''' Draws only a preview in a 1-pixel black pen and changes no point. The stored end position is
    ''' overwritten on every call, and MoveMouseUp sets it again.
    ''' </summary>
    Public Overrides Sub MoveMouseMove(ByVal g As System.Drawing.Graphics, ByVal MouseLocalX As Double, ByVal MouseLocalY As Double)

        EndMoveLocalX = MouseLocalX
        EndMoveLocalY = MouseLocalY

        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        ' Farba pera umožni zobrazit čiary v lacimejšej farbe.
        Dim pn As New Pen(Color.Black, 1)
        pn.DashStyle = DashStyle.Solid
        pn.LineJoin = LineJoin.Bevel


        ' ****************************************************************************
        ' Budem presúvať len hraničný bod. Zosúvam len tie  úsečky ktoré spájajú bod v ktorom nastal MouseDawn
        '       s predichádzajúcim a nasledujúcim bodom.
        If mo_MoveActionPointIndex <> -1 Then
            ' A single-point area has no edges to preview, so nothing is drawn when a vertex is
            ' dragged.
            If Points.Count > 1 Then
                Dim ptPrev As cPoint = Nothing ' prvý a ostatný
                Dim ptNext As cPoint = Nothing ' druhý
                Dim PrevX As Integer, PrevY As Integer
                Dim NextX As Integer, NextY As Integer
                Dim pt1X As Integer, pt1Y As Integer ' prvy
                Dim pt2X As Integer, pt2Y As Integer ' druha
                Dim x As Single, y As Single

                goPublic.MapScreenXYToPix(MouseLocalX, MouseLocalY, x, y)
                PrevY = CInt(y)
                PrevX = CInt(x)

                ' Only the two edges that touch the dragged vertex are drawn, from the mouse
                ' position to its ring neighbours. With 5 points, index 0 joins Points(4) and
                ' Points(1), index 4 joins Points(3) and Points(0), and index 2 joins Points(1)
                ' and Points(3).
                Select Case mo_MoveActionPointIndex
                    Case 0
                        ' Bod ktorý sa presúva, je prvý nakreslenom polygone.
                        If Points.Count > 1 Then
                            ptPrev = Points(Points.Count - 1)   ' prvy
                            ptNext = Points(1) ' druha
                            '+++++++++++++++++++++++++++++++++++++++
                            goPublic.MapScreenXYToPix(ptPrev.LocalX, ptPrev.LocalY, pt1X, pt1Y)
                            '+++++++++++++++++++++++++++++++++++++++
                            goPublic.MapScreenXYToPix(ptNext.LocalX, ptNext.LocalY, pt2X, pt2Y)
                            '+++++++++++++++++++++++++++++++++++++++
                            g.DrawLine(pn, PrevX, PrevY, pt1X, pt1Y)
                            g.DrawLine(pn, PrevX, PrevY, pt2X, pt2Y)
                        Else
                            ptNext = Points(1) ' druha
                            '+++++++++++++++++++++++++++++++++++++++
                            goPublic.MapScreenXYToPix(ptNext.LocalX, ptNext.LocalY, pt1X, pt1Y)
                            '+++++++++++++++++++++++++++++++++++++++
                            g.DrawLine(pn, PrevX, PrevY, pt1X, pt1Y)
                        End If

                    ' Select Case takes the first matching case, so index 0 is always handled
                    ' above, and this case catches only the last vertex, whose next neighbour
                    ' wraps around to Points(0).
                    Case Points.Count - 1
                        ' Bod ktorý sa presúva, je posledný v nakreslenom polygone.
                        If Points.Count > 1 Then
                            ptPrev = Points(Points.Count - 2)   ' prvy
                            ptNext = Points(0) ' druha
                            '+++++++++++++++++++++++++++++++++++++++
                            goPublic.MapScreenXYToPix(ptPrev.LocalX, ptPrev.LocalY, pt1X, pt1Y)
                            '+++++++++++++++++++++++++++++++++++++++
                            goPublic.MapScreenXYToPix(ptNext.LocalX, ptNext.LocalY, pt2X, pt2Y)
                            '+++++++++++++++++++++++++++++++++++++++
                            g.DrawLine(pn, PrevX, PrevY, pt1X, pt1Y)
                            g.DrawLine(pn, PrevX, PrevY, pt2X, pt2Y)
                        Else
                            ptPrev = Points(Points.Count - 2)   ' prvy
                            '+++++++++++++++++++++++++++++++++++++++
                            goPublic.MapScreenXYToPix(ptPrev.LocalX, ptPrev.LocalY, pt1X, pt1Y)
                            '+++++++++++++++++++++++++++++++++++++++
                            g.DrawLine(pn, PrevX, PrevY, pt1X, pt1Y)
                        End If

                    ' Any inner vertex has both neighbours inside the list, so index-1 and index+1
                    ' are always valid here.
                    Case Else
                        ptPrev = Points(mo_MoveActionPointIndex - 1)    ' predchadzajuci
                        ptNext = Points(mo_MoveActionPointIndex + 1)    ' nasledujuci
                        '+++++++++++++++++++++++++++++++++++++++
                        goPublic.MapScreenXYToPix(ptPrev.LocalX, ptPrev.LocalY, pt1X, pt1Y)
                        '+++++++++++++++++++++++++++++++++++++++
                        goPublic.MapScreenXYToPix(ptNext.LocalX, ptNext.LocalY, pt2X, pt2Y)
                        '+++++++++++++++++++++++++++++++++++++++
                        g.DrawLine(pn, PrevX, PrevY, pt1X, pt1Y)
                        g.DrawLine(pn, PrevX, PrevY, pt2X, pt2Y)
                End Select
            End If
        Else

            ' Budem presúvať celý polygón.
            Dim Dx As Double = EndMoveLocalX - StartMoveLocalX
            Dim Dy As Double = EndMoveLocalY - StartMoveLocalY
            ' The offset is measured from the MouseDown position, not from the previous move
            ' event. For example, start (10,20) and mouse (13,18) give Dx=3 and Dy=-2, so the
            ' vertex (100,50) is previewed at (103,48).
            Dim PointsPix(Points.Count - 1) As PointF
            Dim pt As cPoint = Nothing
            Dim x As Double
            Dim y As Double
            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++


            For i As Integer = 0 To Points.Count - 1
                pt = Points(i)
                x = pt.LocalX + Dx
                y = pt.LocalY + Dy
                goPublic.MapScreenXYToPix(x, y, PointsPix(i).X, PointsPix(i).Y)
            Next

            ' When line display is off, the whole-polygon preview is not drawn at all; a single
            ' point is skipped because it has no outline.
            If mo_ShowLine = True Then
                If Points.Count > 1 Then g.DrawPolygon(pn, PointsPix)
            End If

        End If

        pn.Dispose()

    End Sub

    ''' <summary>
    ''' Commits the drag. This uses the same start position and vertex index as the preview, so the
    ''' result matches what MoveMouseMove last showed for the same mouse position.
    ''' </summary>
    Public Overrides Sub MoveMouseUp(ByVal MouseLocalX As Double, ByVal MouseLocalY As Double)

        'MoveActionPointIndex: 0 ... Points.Count - 1 
        '   Presúvam jeden bod a odchyľujú sa čiary, ktoré z neho vychádzajú.
        '
        ' MoveActionPointIndex = -1 
        '   Presúvam celý polygón, posúvajú sa všetky body.

        EndMoveLocalX = MouseLocalX
        EndMoveLocalY = MouseLocalY

        ' The dragged vertex is placed exactly at the release position rather than offset by the
        ' drag distance. The ghost flag is passed through to the point's update.
        If mo_MoveActionPointIndex <> -1 Then
            Dim ptMove As cPoint = Points(mo_MoveActionPointIndex)
            ptMove.Update(MouseLocalX, MouseLocalY, True, mo_IsGhost)
        Else
            Dim Dx As Double = EndMoveLocalX - StartMoveLocalX
            Dim Dy As Double = EndMoveLocalY - StartMoveLocalY
            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            Dim pt As cPoint = Nothing
            Dim ptUpdate As cPoint = Nothing
            Dim MoveLocalX As Double
            Dim MoveLocalY As Double

            ' Every vertex is shifted by the same Dx and Dy, so the shape and orientation of the
            ' polygon stay unchanged.
            For i As Integer = 0 To Points.Count - 1
                pt = Points(i)
                '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                MoveLocalX = pt.LocalX + Dx
                MoveLocalY = pt.LocalY + Dy
                '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                pt.Update(MoveLocalX, MoveLocalY, True, mo_IsGhost)
            Next
        End If ' If mo_MoveActionPointIndex <> -1 Then

        ' Runs once after all the points have been updated, whichever kind of move took place.
        AfterEdit(False)

    End Sub

#End Region




End Class
