' A map area: an ordered list of points drawn as an open polyline while the area is active and as
' a filled, outlined polygon otherwise, with optional point markers, per-point labels and a name
' centered in its bounding box. Draw projects every point from local map coordinates to screen
' pixels and builds marker and label rectangles in one pass. It then paints fill, outline, markers
' and labels in that order, so later layers sit on top. While the area is active, ActiveMouseMove
' previews the next leg from the last point to the cursor with distance and bearing readouts.
' ActiveMouseDown commits the clicked point, fills in its distance fields, paints the new leg onto
' the shared drawing image and records a history entry. Clone builds an independent copy through
' the default constructor.
Partial Public Class cArea
    Inherits cMapObject

    Private mo_Flag As Boolean = False

    ''' <summary>
    ''' Default constructor, also used by Clone: sets drawing defaults, loads the tree icon bytes
    ''' and the display name from the language table, then calls LoadDefaultProperties last so
    ''' anything it sets overrides the values assigned above, including the green line color.
    ''' </summary>
    Public Sub New()

        mo_HasActiveDrawing = True
        mo_SplitActionText = ""
        mo_Flag = False

        mo_TreeImageBytes = goPublic.GetEmbeddedResourceBytes("")
        mo_Name = goPublic.GetLanguageValue(458, "", "", "", "", "", "", "")
        ' The image is built from the bytes read just before, so the byte load must come first.
        mo_TreeImage = goPublic.ByteArrayToImage(mo_TreeImageBytes)

        mo_LineColor = Color.Green

        LoadDefaultProperties("")

    End Sub

    ''' <summary>
    ''' Builds an area from explicit style values; unlike the default constructor it leaves the tree
    ''' image and its bytes empty and does not call LoadDefaultProperties, so only the fields passed
    ''' in are set here.
    ''' </summary>
    Public Sub New(ByVal aName As String, ByVal aTag As String, ByVal aVisible As Boolean, ByVal aDetectable As Boolean, ByVal aMoveable As Boolean, ByVal aShowLine As Boolean, ByVal aShowPoints As Boolean, ByVal aShowLabels As String, ByVal aLineWidth As Integer, ByVal aLineColor As Color, ByVal aLineTransparency As Integer, ByVal aLineStyle As String, ByVal aPointWidth As Integer, ByVal aPointColor As Color, ByVal aPointTransparency As Integer, ByVal aFillColor As Color, ByVal aFillTransparency As Integer, ByVal aFillStyle As String, ByVal aFillStyleColor As Color, ByVal aIsGhost As Boolean, ByVal aDrawNameInCenter As Boolean)

        mo_Name = aName
        mo_Tag = aTag
        mo_IsGhost = aIsGhost
        mo_DrawNameInCenter = aDrawNameInCenter

        mo_TreeImage = Nothing
        mo_TreeImageBytes = Nothing

        mo_Visible = aVisible
        mo_Detectable = aDetectable
        mo_Moveable = aMoveable

        mo_ShowLine = aShowLine
        mo_ShowPoints = aShowPoints
        mo_ShowLabels = aShowLabels

        mo_LineWidth = aLineWidth
        mo_LineColor = aLineColor
        mo_LineTransparency = aLineTransparency
        mo_LineStyle = aLineStyle

        mo_PointWidth = aPointWidth
        mo_PointColor = aPointColor
        mo_PointTransparency = aPointTransparency

        mo_FillColor = aFillColor
        mo_FillTransparency = aFillTransparency
        mo_FillStyle = aFillStyle
        mo_FillStyleColor = aFillStyleColor

    End Sub

    ''' <summary>
    ''' Returns a new cArea carrying this area's points, segments, content, bounds and every style
    ''' setting copied below.
    ''' </summary>
    Public Overrides Function Clone() As Object

        ' Going through the default constructor gives the copy its defaults first; the assignments
        ' that follow then overwrite them with this area's values.
        Dim area As New cArea()

        ' Point, segment and content lists go through goPublic's clone helpers instead of being
        ' assigned directly.
        area.Points = goPublic.ClonePoints(Points)
        area.Segments = goPublic.CloneMapObjects(Segments)
        area.Content = goPublic.CloneContent(Content)

        area.mo_Expanded = mo_Expanded
        area.mo_Tag = mo_Tag
        area.mo_IsGhost = mo_IsGhost
        area.mo_RouteCardInfo = mo_RouteCardInfo
        area.mo_HasActiveDrawing = mo_HasActiveDrawing
        area.mo_SplitActionText = mo_SplitActionText
        area.mo_DrawNameInCenter = mo_DrawNameInCenter

        ' Bounds are copied field by field into the copy's own Bounds object rather than assigning
        ' the object itself.
        area.Bounds.Longitude_Min = Bounds.Longitude_Min
        area.Bounds.Longitude_Max = Bounds.Longitude_Max
        area.Bounds.Latitude_Min = Bounds.Latitude_Min
        area.Bounds.Latitude_Max = Bounds.Latitude_Max
        area.Bounds.LocalX_Min = Bounds.LocalX_Min
        area.Bounds.LocalX_Max = Bounds.LocalX_Max
        area.Bounds.LocalY_Min = Bounds.LocalY_Min
        area.Bounds.LocalY_Max = Bounds.LocalY_Max

        ' When this area has no tree bytes, the copy keeps the bytes its default constructor
        ' loaded; the same holds for the tree image below.
        If Not (mo_TreeImageBytes Is Nothing) Then area.mo_TreeImageBytes = DirectCast(mo_TreeImageBytes.Clone, Byte())

        area.mo_Name = mo_Name
        area.mo_Note = mo_Note

        If Not (mo_TreeImage Is Nothing) Then area.mo_TreeImage = DirectCast(mo_TreeImage.Clone, Image)

        area.mo_PointDefaultName = mo_PointDefaultName

        area.mo_Visible = mo_Visible
        area.mo_Detectable = mo_Detectable
        area.mo_Moveable = mo_Moveable

        area.mo_ShowLine = mo_ShowLine
        area.mo_ShowDirection = mo_ShowDirection
        area.mo_ShowPoints = mo_ShowPoints
        area.mo_ShowLabels = mo_ShowLabels

        area.mo_ShowCurve = mo_ShowCurve

        area.mo_LineWidth = mo_LineWidth
        area.mo_LineColor = mo_LineColor
        area.mo_LineTransparency = mo_LineTransparency
        area.mo_LineStyle = mo_LineStyle
        area.mo_LineCapSize = mo_LineCapSize

        area.mo_PointWidth = mo_PointWidth
        area.mo_PointColor = mo_PointColor
        area.mo_PointTransparency = mo_PointTransparency

        area.mo_FillColor = mo_FillColor
        area.mo_FillTransparency = mo_FillTransparency
        area.mo_FillStyle = mo_FillStyle
        area.mo_FillStyleColor = mo_FillStyleColor

        ' The label font is cloned, so mo_LabelFont must be set at this point; the copy gets its
        ' own Font object.
        area.mo_LabelFont = DirectCast(mo_LabelFont.Clone, Font)
        area.mo_LabelForeColor = mo_LabelForeColor
        area.mo_LabelBackColor = mo_LabelBackColor
        area.mo_LabelBorderColor = mo_LabelBorderColor
        area.mo_LabelPositionX = mo_LabelPositionX
        area.mo_LabelPositionY = mo_LabelPositionY
        area.mo_LabelBackColorTransparency = mo_LabelBackColorTransparency

        area.mo_ProfileLineWidth = mo_ProfileLineWidth
        area.mo_ProfileLineColor = mo_ProfileLineColor
        area.mo_ProfileFillColor = mo_ProfileFillColor
        area.mo_ProfileFillTransparency = mo_ProfileFillTransparency
        area.mo_ProfileDmtInterpolation = mo_ProfileDmtInterpolation

        Return area

    End Function

    ''' <summary>
    ''' Paints the area onto g for the visible window X1..X2 / Y1..Y2 in local units, where
    ''' ZoomFactor is local units per pixel.
    ''' </summary>
    Public Overrides Sub Draw(ByVal ZoomFactor As Double, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal Xpix As Integer, ByVal Ypix As Integer, ByVal g As Graphics)

        If Not (mo_Visible) Then Exit Sub
        If Points.Count < 1 Then Exit Sub

        ' Skips drawing when nothing would show: no line, no markers, the label mode that disables
        ' labels, no fill style and fill transparency 255, which gives alpha 0.
        If (Not mo_ShowLine) And (Not mo_ShowPoints) And (mo_ShowLabels = goPublic.GetLanguageValue(1209, "", "", "", "", "", "", "")) And (mo_FillStyle = goPublic.NoneValue) And (mo_FillTransparency > 254) Then Exit Sub

        ' Bounding-box culling: any overlap with the visible window passes, and only an area lying
        ' wholly outside one edge returns here.
        If Bounds.LocalX_Min > X2 Then Exit Sub
        If Bounds.LocalX_Max < X1 Then Exit Sub
        If Bounds.LocalY_Min > Y2 Then Exit Sub
        If Bounds.LocalY_Max < Y1 Then Exit Sub

        ' All three arrays are indexed by point position; label rectangles stay empty for points
        ' with no text, so the batch fill and border calls later draw nothing visible for them.
        Dim points1(Points.Count - 1) As PointF
        Dim pointsImage(Points.Count - 1) As RectangleF
        Dim labels(Points.Count - 1) As RectangleF
        ' Markers are squares of mo_PointWidth centered on the point; with width 6 the square
        ' starts 3 pixels left of and above it.
        Dim halfPointWidth As Single = CSng(mo_PointWidth / 2.0)
        Dim currPoint As cPoint = Nothing
        Dim profilePoints As New ArrayList()
        Dim labelSize As New SizeF()
        Dim drawColor As New Color()

        For i As Integer = 0 To Points.Count - 1

            currPoint = DirectCast(Points.Item(i), cPoint)

            ' X is measured from the left edge X1 and Y is flipped from the top edge Y2. With X1 =
            ' 100, LocalX = 150 and ZoomFactor 2, x = 25 px; with Y2 = 500, LocalY = 400 and
            ' ZoomCorrectionY 1, y = 50 px.
            points1(i).X = CSng((currPoint.LocalX - X1) / ZoomFactor)
            points1(i).Y = CSng((Y2 - currPoint.LocalY) / (ZoomFactor / goPublic.MapScreen.ZoomCorrectionY))

            ' Points with their own image get a zero-size marker rectangle here and are drawn
            ' later through their own Draw call, so the plain square is not painted under the
            ' image.
            If Not (currPoint.PointImage Is Nothing) Then

                profilePoints.Add(currPoint)

                pointsImage(i).X = points1(i).X
                pointsImage(i).Y = points1(i).Y
                pointsImage(i).Width = 0.0F
                pointsImage(i).Height = 0.0F
            Else

                pointsImage(i).X = points1(i).X - halfPointWidth
                pointsImage(i).Y = points1(i).Y - halfPointWidth
                pointsImage(i).Width = mo_PointWidth
                pointsImage(i).Height = mo_PointWidth
            End If

            ' The label rectangle is sized for whichever point text the label mode selects: name,
            ' note or displayed coordinates.
            If mo_ShowLabels <> goPublic.GetLanguageValue(1209, "", "", "", "", "", "", "") Then

                Select Case mo_ShowLabels

                    Case goPublic.GetLanguageValue(1210, "", "", "", "", "", "", "")

                        If currPoint.Name <> "" Then

                            labelSize = g.MeasureString(currPoint.Name, mo_LabelFont)

                            ' Labels sit at a fixed pixel offset from the point, and the extra 2
                            ' pixels leave a 1-pixel margin on each side of the text.
                            labels(i).X = points1(i).X + mo_LabelPositionX
                            labels(i).Y = points1(i).Y + mo_LabelPositionY
                            labels(i).Width = labelSize.Width + 2
                            labels(i).Height = labelSize.Height + 2
                        End If

                    Case goPublic.GetLanguageValue(1211, "", "", "", "", "", "", "")

                        If currPoint.Note <> "" Then

                            labelSize = g.MeasureString(currPoint.Note, mo_LabelFont)

                            labels(i).X = points1(i).X + mo_LabelPositionX
                            labels(i).Y = points1(i).Y + mo_LabelPositionY
                            labels(i).Width = labelSize.Width + 2
                            labels(i).Height = labelSize.Height + 2
                        End If

                    Case goPublic.GetLanguageValue(1276, "", "", "", "", "", "", "")

                        If currPoint.DisplayXY <> "" Then

                            labelSize = g.MeasureString(currPoint.DisplayXY, mo_LabelFont)

                            labels(i).X = points1(i).X + mo_LabelPositionX
                            labels(i).Y = points1(i).Y + mo_LabelPositionY
                            labels(i).Width = labelSize.Width + 2
                            labels(i).Height = labelSize.Height + 2
                        End If
                End Select
            End If
        Next

        ' An active area is still being edited, so it is shown as an open polyline without fill;
        ' an inactive area is filled and then outlined.
        If Active Then

            If mo_ShowLine And Points.Count > 1 Then

                ' Transparency is the inverse of alpha: a transparency of 55 gives alpha 200, 0 is
                ' fully opaque and 255 is invisible.
                drawColor = Color.FromArgb(255 - mo_LineTransparency, mo_LineColor.R, mo_LineColor.G, mo_LineColor.B)

                Dim linePen As New Pen(drawColor, mo_LineWidth)

                linePen.DashStyle = goPublic.StringToDashStyle(mo_LineStyle)
                linePen.LineJoin = System.Drawing.Drawing2D.LineJoin.Bevel

                ' DrawLines leaves the shape open, so no closing edge back to the first point
                ' appears while editing.
                g.DrawLines(linePen, points1)

                linePen.Dispose()
            End If

        Else

            drawColor = Color.FromArgb(255 - mo_FillTransparency, mo_FillColor.R, mo_FillColor.G, mo_FillColor.B)

            Dim fillBrush As Brush = Nothing

            ' An empty or None fill style gives a solid fill; any other style name becomes a hatch
            ' brush with mo_FillStyleColor as the hatch lines and the fill color as background.
            Select Case mo_FillStyle

                Case "", goPublic.NoneValue

                    fillBrush = New SolidBrush(drawColor)

                Case Else

                    fillBrush = New Drawing2D.HatchBrush(goPublic.StringToHatchStyle(mo_FillStyle), mo_FillStyleColor, drawColor)
            End Select

            g.FillPolygon(fillBrush, points1)

            fillBrush.Dispose()

            If mo_ShowLine And Points.Count > 1 Then

                drawColor = Color.FromArgb(255 - mo_LineTransparency, mo_LineColor.R, mo_LineColor.G, mo_LineColor.B)

                Dim linePen As New Pen(drawColor, mo_LineWidth)

                linePen.DashStyle = goPublic.StringToDashStyle(mo_LineStyle)
                linePen.LineJoin = System.Drawing.Drawing2D.LineJoin.Bevel

                ' DrawPolygon closes the outline back to the first point, which the active
                ' polyline above does not.
                g.DrawPolygon(linePen, points1)

                linePen.Dispose()
            End If
        End If

        ' Plain markers are filled and then bordered in 1-pixel black; points with their own image
        ' are drawn afterwards so they sit on top, using the area's marker width, color and
        ' transparency.
        If mo_ShowPoints Then

            drawColor = Color.FromArgb(255 - mo_PointTransparency, mo_PointColor.R, mo_PointColor.G, mo_PointColor.B)

            Dim pointBrush As New SolidBrush(drawColor)
            Dim pointPen As New Pen(Color.Black, 1)

            g.FillRectangles(pointBrush, pointsImage)
            g.DrawRectangles(pointPen, pointsImage)

            pointPen.Dispose()
            pointBrush.Dispose()

            Dim profilePoint As cPoint = Nothing

            For i As Integer = 0 To profilePoints.Count - 1

                profilePoint = DirectCast(profilePoints.Item(i), cPoint)

                profilePoint.Draw(ZoomFactor, X1, Y1, X2, Y2, Xpix, Ypix, g, mo_PointWidth, mo_PointColor, mo_PointTransparency)
            Next
        End If

        profilePoints.Clear()

        ' Label backgrounds and borders are painted for all rectangles in one batch before any
        ' text, so no background covers another label's text.
        If mo_ShowLabels <> goPublic.GetLanguageValue(1209, "", "", "", "", "", "", "") Then

            drawColor = Color.FromArgb(255 - mo_LabelBackColorTransparency, mo_LabelBackColor.R, mo_LabelBackColor.G, mo_LabelBackColor.B)

            Dim textBrush As New SolidBrush(drawColor)
            Dim borderPen As New Pen(mo_LabelBorderColor, 1)

            g.FillRectangles(textBrush, labels)
            g.DrawRectangles(borderPen, labels)

            borderPen.Dispose()
            textBrush.Dispose()

            textBrush = New SolidBrush(mo_LabelForeColor)

            ' The second pass repeats the same mode choice as the measuring loop, so text is drawn
            ' only where a rectangle was sized, 1 pixel inside it.
            For i As Integer = 0 To Points.Count - 1

                currPoint = DirectCast(Points.Item(i), cPoint)

                Select Case mo_ShowLabels

                    Case goPublic.GetLanguageValue(1210, "", "", "", "", "", "", "")

                        If currPoint.Name <> "" Then g.DrawString(currPoint.Name, mo_LabelFont, textBrush, labels(i).X + 1, labels(i).Y + 1)

                    Case goPublic.GetLanguageValue(1211, "", "", "", "", "", "", "")

                        If currPoint.Note <> "" Then g.DrawString(currPoint.Note, mo_LabelFont, textBrush, labels(i).X + 1, labels(i).Y + 1)

                    Case goPublic.GetLanguageValue(1276, "", "", "", "", "", "", "")

                        If currPoint.DisplayXY <> "" Then g.DrawString(currPoint.DisplayXY, mo_LabelFont, textBrush, labels(i).X + 1, labels(i).Y + 1)
                End Select
            Next

            textBrush.Dispose()
        End If

        ' The name is centered on the middle of the bounding box, not on the polygon's centroid;
        ' for X from 0 to 200 the center is 100, which is then projected like the points.
        If mo_DrawNameInCenter Then

            Dim x As Single = CSng(((Bounds.LocalX_Min + Bounds.LocalX_Max) / 2.0 - X1) / ZoomFactor)
            Dim y As Single = CSng((Y2 - (Bounds.LocalY_Min + Bounds.LocalY_Max) / 2.0) / (ZoomFactor / goPublic.MapScreen.ZoomCorrectionY))
            Dim nameSize As SizeF = g.MeasureString(mo_Name, mo_LabelFont)

            x -= nameSize.Width / 2
            y -= nameSize.Height / 2

            ' The box is 1 pixel larger than the measured text on every side.
            Dim rect As New Rectangle(CInt(x - 1), CInt(y - 1), CInt(nameSize.Width + 2), CInt(nameSize.Height + 2))

            drawColor = Color.FromArgb(255 - mo_LabelBackColorTransparency, mo_LabelBackColor.R, mo_LabelBackColor.G, mo_LabelBackColor.B)

            Dim labelBrush As New SolidBrush(drawColor)
            Dim labelPen As New Pen(mo_LabelBorderColor, 1)

            g.FillRectangle(labelBrush, rect)
            g.DrawRectangle(labelPen, rect)

            labelPen.Dispose()
            labelBrush.Dispose()

            labelBrush = New SolidBrush(mo_LabelForeColor)

            g.DrawString(mo_Name, mo_LabelFont, labelBrush, x, y)

            labelBrush.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Commits a clicked point as the area's new last point and returns the index Points.Add gives
    ''' it.
    ''' </summary>
    Public Overrides Function ActiveMouseDown(ByVal Point As cPoint, ByVal FromMap As Boolean, ByVal FromDialog As Boolean) As Integer

        Dim pointPrev As cPoint = Nothing

        ' The counter slot (cPublic.mcParamPointsCount) is replaced by the new point's 1-based number. With "P@", two existing points and
        ' format "00", the name is "P03".
        If mo_PointDefaultName <> "" Then
            'Prepare point name
            Point.Name = Replace(mo_PointDefaultName, cPublic.mcParamPointsCount, (Me.Points.Count + 1).ToString(goPublic.Settings.PointNameFormat))
        Else
            Point.Name = ""
        End If

        ' Fields a caller may have filled in are reset, so every new point starts from the same
        ' state.
        Point.Note = ""
        Point.DateTime = Date.Now

        Point.Speed = 0.0
        Point.Distance = 0.0
        Point.TotalDistance = 0.0
        ' -9999 marks a point with no outgoing leg yet; it gets a real bearing when the next point
        ' is added.
        Point.Bearing = -9999.0

        ' Distances are computed before the point is added, so Points.Count - 1 is still the
        ' previous point and not the new one.
        If Me.Points.Count > 0 Then

            pointPrev = DirectCast(Points.Item(Points.Count - 1), cPoint)

            Point.Distance = goPublic.CalculateDistanceWgs(pointPrev.Longitude, pointPrev.Latitude, Point.Longitude, Point.Latitude)
            ' The running total builds on the previous point: with a previous total of 1200 and a
            ' new leg of 300, the new total is 1500.
            Point.TotalDistance = pointPrev.TotalDistance + Point.Distance
            ' The bearing is stored on the previous point, describing the leg that leaves it
            ' toward the new point.
            pointPrev.Bearing = goPublic.CalculateBearingWgs(pointPrev.Longitude, pointPrev.Latitude, Point.Longitude, Point.Latitude, True)
        End If

        ' Only the new leg and marker are painted onto the shared drawing image, so the whole area
        ' does not need a redraw on each click.
        Dim g As Graphics = Graphics.FromImage(goPublic.Img.Drawing)

        g.SmoothingMode = CType(goPublic.Settings.DrawingSmoothing, Drawing2D.SmoothingMode)
        g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit

        Dim index As Integer
        Dim x1 As Single
        Dim y1 As Single
        Dim x2 As Single
        Dim y2 As Single

        ' pointPrev was set under the same Points.Count > 0 condition above, so it is available
        ' here.
        If mo_ShowLine And Points.Count > 0 Then

            goPublic.MapScreenXYToPix(pointPrev.LocalX, pointPrev.LocalY, x1, y1)
            goPublic.MapScreenXYToPix(Point.LocalX, Point.LocalY, x2, y2)

            Dim lineColor As Color = Color.FromArgb(255 - mo_LineTransparency, mo_LineColor.R, mo_LineColor.G, mo_LineColor.B)
            Dim linePen As New Pen(lineColor, mo_LineWidth)

            linePen.DashStyle = goPublic.StringToDashStyle(mo_LineStyle)
            linePen.LineJoin = System.Drawing.Drawing2D.LineJoin.Bevel

            g.DrawLine(linePen, x1, y1, x2, y2)

            linePen.Dispose()
        End If

        If mo_ShowPoints Then
            Point.Draw(goPublic.MapScreen.ZoomFactor, goPublic.MapScreen.X1, goPublic.MapScreen.Y1, goPublic.MapScreen.X2, goPublic.MapScreen.Y2, CInt(goPublic.MapScreen.Xpix), CInt(goPublic.MapScreen.Ypix), g, mo_PointWidth, mo_PointColor, mo_PointTransparency)
        End If

        g.Dispose()

        ' Bounds are widened by the new point before it joins the list.
        PrepareBounds(Point)

        ' Adding a point marks the project as changed and no longer the default one.
        goPublic.ProjectSaved = False
        goPublic.ProjectDefault = False

        ' ArrayList.Add returns the zero-based position of the new point, which becomes the return
        ' value.
        index = Me.Points.Add(Point)
        goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(336, "", "", "", "", "", "", ""))

        Return index

    End Function

    ''' <summary>
    ''' Rubber-band preview for the next point: a line from the last point to the cursor with leg
    ''' distance, running total and bearing, drawn only when lines are shown and at least one point
    ''' exists.
    ''' </summary>
    Public Overrides Sub ActiveMouseMove(ByVal g As Graphics, ByVal e As System.Windows.Forms.MouseEventArgs, ByVal MouseXpix As Single, ByVal MouseYpix As Single, ByVal MouseLocalX As Double, ByVal MouseLocalY As Double)

        Dim x As Double
        Dim y As Double
        Dim pointPrevious As cPoint
        Dim x1 As Single
        Dim y1 As Single

        If mo_ShowLine And Points.Count > 0 Then

            ' The mouse position is converted from local map coordinates so it can be passed to
            ' the same WGS distance and bearing calls used for committed points.
            goPublic.WorldConverter.MathConvert(goPublic.MapScreen.CrdSysId, 100, MouseLocalX, MouseLocalY, x, y)

            pointPrevious = DirectCast(Points.Item(Points.Count - 1), cPoint)

            goPublic.MapScreenXYToPix(pointPrevious.LocalX, pointPrevious.LocalY, x1, y1)

            ' These values are only displayed; nothing is written back to the points until
            ' ActiveMouseDown.
            Dim distance As Double = goPublic.CalculateDistanceWgs(pointPrevious.Longitude, pointPrevious.Latitude, x, y)
            Dim distanceSum As Double = pointPrevious.TotalDistance + distance
            Dim bearing As Double = goPublic.CalculateBearingWgs(pointPrevious.Longitude, pointPrevious.Latitude, x, y, True)

            Dim linePen As New Pen(Color.Black, 1)

            linePen.DashStyle = Drawing2D.DashStyle.Solid
            linePen.LineJoin = Drawing2D.LineJoin.Bevel

            g.DrawLine(linePen, x1, y1, MouseXpix, MouseYpix)

            linePen.Dispose()

            Dim s As String = " " & goPublic.ConvertDistanceToString(distance, goPublic.Settings.DisplayDistanceId) & "   " & goPublic.ConvertDistanceToString(distanceSum, goPublic.Settings.DisplayDistanceId) & "   " & goPublic.ConvertBearingToString(bearing, 0)
            Dim textSize As SizeF = g.MeasureString(s, goPublic.FontRegular)

            Dim textBrush As New SolidBrush(Color.White)

            ' The readout box sits 14 pixels below and right of the cursor and is 1 pixel larger
            ' than the text, which is drawn 1 pixel further in, white on black.
            g.FillRectangle(Brushes.Black, CSng(MouseXpix + 14), CSng(MouseYpix + 14), textSize.Width + 1, textSize.Height + 1)
            g.DrawString(s, goPublic.FontRegular, textBrush, CSng(MouseXpix + 15), CSng(MouseYpix + 15))

            textBrush.Dispose()
        End If

    End Sub

End Class
