' Represents a route as an ordered list of cPoint objects and renders it on a map Graphics. Draw
' skips routes outside the visible window, converts each point's local coordinates to screen
' pixels, then paints the line, point markers and label boxes in that order so later layers sit on
' top. Interactive editing runs through two methods. ActiveMouseMove previews a rubber-band
' segment from the last point to the cursor, with distance and bearing text. ActiveMouseDown fills
' in the new point's distance fields, draws just the new piece onto the shared
' goPublic.Img.Drawing buffer and then appends the point. Label modes are chosen by comparing
' mo_ShowLabels with localized text from goPublic.GetLanguageValue.
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Math

Partial Public Class cRoute
    Inherits cMapObject

    ''' <summary>
    ''' Builds a new, empty route with its defaults: localized name and split-action text, the
    ''' embedded rte.bmp tree icon decoded to an Image, and blue line and profile fill.
    ''' LoadDefaultProperties runs last, so any value it assigns replaces the hard-coded ones above.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        mo_HasActiveDrawing = True

        mo_SplitActionText = goPublic.GetLanguageValue(312, "", "", "", "", "", "", "")

        'default tree image
        mo_TreeImageBytes = goPublic.GetEmbeddedResourceBytes("rte.bmp")

        mo_Name = goPublic.GetLanguageValue(168, "", "", "", "", "", "", "")

        'tree image
        mo_TreeImage = goPublic.ByteArrayToImage(mo_TreeImageBytes)

        'lines
        mo_LineColor = Color.Blue

        'profile
        mo_ProfileFillColor = Color.Blue

        'use default properties
        LoadDefaultProperties(enMapObjectType.eMOTRoute)

    End Sub

    ''' <summary>
    ''' Builds a route on top of an existing map object handed to the base constructor. Unlike the
    ''' parameterless constructor, it loads no tree icon, colors or default properties here and only
    ''' turns on active drawing.
    ''' </summary>
    Public Sub New(ByVal MapObject As cMapObject)
        MyBase.New(MapObject)

        mo_HasActiveDrawing = True

    End Sub

    'clone
    Public Overrides Function Clone() As Object

        ' Starts from New cRoute, so the parameterless constructor first runs and loads language
        ' text, the tree icon and default properties. Every assignment below then overwrites those
        ' defaults with this route's values, and anything not assigned keeps the constructor's
        ' default.
        Dim route As cRoute
        route = New cRoute

        'must first clone points and segments - references to other map objects
        route.Points = goPublic.ClonePoints(Me.Points)
        route.Segments = goPublic.CloneMapObjects(Me.Segments)
        route.Content = goPublic.CloneContent(Me.Content)

        'other private variables (other exceptions: object references - images, fonts, documents etc.
        route.mo_Expanded = mo_Expanded
        route.mo_Tag = mo_Tag
        route.mo_IsGhost = mo_IsGhost
        route.mo_RouteCardInfo = mo_RouteCardInfo
        route.mo_HasActiveDrawing = mo_HasActiveDrawing
        route.mo_SplitActionText = mo_SplitActionText
        route.mo_DrawNameInCenter = mo_DrawNameInCenter

        ' The eight extent values are copied one by one into the clone's Bounds. Draw uses the
        ' local X and Y extents to decide whether to skip a route, so the clone needs them before
        ' it is first drawn.
        route.Bounds.Longitude_Min = Me.Bounds.Longitude_Min
        route.Bounds.Longitude_Max = Me.Bounds.Longitude_Max
        route.Bounds.Latitude_Min = Me.Bounds.Latitude_Min
        route.Bounds.Latitude_Max = Me.Bounds.Latitude_Max
        route.Bounds.LocalX_Min = Me.Bounds.LocalX_Min
        route.Bounds.LocalX_Max = Me.Bounds.LocalX_Max
        route.Bounds.LocalY_Min = Me.Bounds.LocalY_Min
        route.Bounds.LocalY_Max = Me.Bounds.LocalY_Max

        'other properties

        If mo_TreeImageBytes IsNot Nothing Then
            ' The byte array and the tree image are each cloned, so the copy gets its own buffer
            ' and Image. Both are guarded by Nothing checks, and when the source has none the
            ' clone keeps the constructor's rte.bmp default.
            route.mo_TreeImageBytes = CType(mo_TreeImageBytes.Clone(), Byte())
        End If
        route.mo_Name = mo_Name
        route.mo_Note = mo_Note

        If Not mo_TreeImage Is Nothing Then
            route.mo_TreeImage = CType(mo_TreeImage.Clone(), Image)
        End If
        route.mo_PointDefaultName = mo_PointDefaultName

        route.mo_Visible = mo_Visible
        route.mo_Detectable = mo_Detectable
        route.mo_Moveable = mo_Moveable

        route.mo_ShowLine = mo_ShowLine
        route.mo_ShowDirection = mo_ShowDirection
        route.mo_ShowPoints = mo_ShowPoints
        route.mo_ShowLabels = mo_ShowLabels
        route.mo_ShowCurve = mo_ShowCurve

        route.mo_LineWidth = mo_LineWidth
        route.mo_LineColor = mo_LineColor
        route.mo_LineTransparency = mo_LineTransparency
        route.mo_LineStyle = mo_LineStyle
        route.mo_LineCapSize = mo_LineCapSize
        route.mo_PointWidth = mo_PointWidth
        route.mo_PointColor = mo_PointColor
        route.mo_PointTransparency = mo_PointTransparency
        route.mo_FillColor = mo_FillColor
        route.mo_FillTransparency = mo_FillTransparency
        route.mo_FillStyle = mo_FillStyle
        route.mo_FillStyleColor = mo_FillStyleColor

        ' Unlike the tree image, the font is cloned with no Nothing check, so a route needs a
        ' label font before Clone is called.
        route.mo_LabelFont = CType(mo_LabelFont.Clone(), Font)

        route.mo_LabelForeColor = mo_LabelForeColor
        route.mo_LabelBackColor = mo_LabelBackColor
        route.mo_LabelBorderColor = mo_LabelBorderColor
        route.mo_LabelPositionX = mo_LabelPositionX
        route.mo_LabelPositionY = mo_LabelPositionY
        route.mo_LabelBackColorTransparency = mo_LabelBackColorTransparency
        route.mo_ProfileLineWidth = mo_ProfileLineWidth
        route.mo_ProfileLineColor = mo_ProfileLineColor
        route.mo_ProfileFillColor = mo_ProfileFillColor
        route.mo_ProfileFillTransparency = mo_ProfileFillTransparency
        route.mo_ProfileDmtInterpolation = mo_ProfileDmtInterpolation

        ' Returns the copy as Object to match the Overrides signature, so it has to be cast back
        ' to cRoute for typed use.
        Return route

    End Function

    'draw
    Public Overrides Sub Draw(ByVal ZoomFactor As Double, ByVal X1 As Double, ByVal Y1 As Double, _
        ByVal X2 As Double, ByVal Y2 As Double, ByVal Xpix As Integer, ByVal Ypix As Integer, ByVal g As Graphics)

        ' Exits early for hidden or empty routes; the arrays below are sized from Points.Count and
        ' need at least one point.
        If mo_Visible = False Then Return
        If Points.Count < 1 Then Return

        ' mo_ShowLabels holds display text, so every label mode is matched against
        ' goPublic.GetLanguageValue strings rather than constants. The mode names must match that text
        ' exactly. With line, points and labels all off, nothing is drawn.
        If mo_ShowLine = False And mo_ShowPoints = False And mo_ShowLabels = goPublic.GetLanguageValue(1209, "", "", "", "", "", "", "") Then Return

        ' Skips the route when its local-coordinate bounding box lies wholly outside the visible
        ' window X1..X2, Y1..Y2. Any overlap, even partial, falls through and all points are
        ' processed.
        If Bounds.LocalX_Min > X2 Then Return
        If Bounds.LocalX_Max < X1 Then Return
        If Bounds.LocalY_Min > Y2 Then Return
        If Bounds.LocalY_Max < Y1 Then Return

        '----line----

        'line direction style
        Dim ls As Integer

        ' ls selects how the line is painted. 0 adds no end cap, while any value above 0 adds a
        ' custom end cap. A value of 2 draws each segment with its own DrawLine inside the loop,
        ' and values below 2 draw the whole route as one polyline or curve after the loop. So with
        ' 2 every segment gets a cap, and with 1 only the route's final end does.
        ls = goPublic.StringToDirectionStyle(mo_ShowDirection)

        'translate transparent percents to alpha value
        Dim LineColor As System.Drawing.Color

        ' Example: mo_LineTransparency 55 gives alpha 200. Color.FromArgb throws for alpha outside
        ' 0 to 255, so the transparency value must stay within that range.
        LineColor = Color.FromArgb(255 - mo_LineTransparency, mo_LineColor.R, mo_LineColor.G, mo_LineColor.B)

        'line
        Dim apen As Pen

        apen = New Pen(LineColor, CSng(mo_LineWidth))
        apen.DashStyle = goPublic.StringToDashStyle(mo_LineStyle)
        apen.LineJoin = LineJoin.Bevel

        ' The cap is set before any drawing because this one pen serves both the per-segment calls
        ' in the loop and the single polyline call after it.
        If ls > 0 Then apen.CustomEndCap = goPublic.GetCustomLineCap(mo_LineCapSize)

        '----coordinates and point rectangles----

        'coordinates
        Dim RoutePoints(Points.Count - 1) As PointF

        'point rectangles
        Dim PointRect() As RectangleF
        Dim LabelRect() As RectangleF

        ' One rectangle per point keeps the arrays aligned index for index with Points and
        ' RoutePoints, so they can go straight to FillRectangles and DrawRectangles. Entries never
        ' assigned stay as zero-size rectangles at the origin.
        ReDim PointRect(Points.Count - 1)
        ReDim LabelRect(Points.Count - 1)

        Dim p As cPoint 'point
        Dim c As Single 'point radius
        Dim px As Single 'point center position x
        Dim py As Single 'point center position y

        ' c is half the marker width and centers each square on its point. For example, width 6
        ' gives a square running from 3 pixels left and above the point to 3 pixels right and
        ' below.
        c = CSng(mo_PointWidth / 2)

        p = Nothing

        ' Points carrying their own PointImage are gathered here and drawn later with cPoint.Draw,
        ' after the plain square markers, so the images are painted over lines and squares.
        Dim ImagePoints As ArrayList
        ImagePoints = New ArrayList

        '----create coordinates and draw----
        Dim LabelSize As SizeF
        LabelSize = New SizeF

        Dim i As Integer

        ' A single pass converts coordinates and sizes point markers and label boxes. In direction
        ' style 2 it also draws each segment as soon as both of its ends are known.
        For i = 0 To Points.Count - 1
            p = CType(Points(i), cPoint)

            'line or point coordinates (center point)
            RoutePoints(i).X = CSng((p.LocalX - X1) / ZoomFactor)
            ' Screen X grows with local X from the window's left edge X1. Screen Y is flipped,
            ' measured down from the top edge Y2 and scaled by ZoomCorrectionY. Example: X1 1000,
            ' LocalX 1100 and ZoomFactor 2 give X 50; Y2 5000, LocalY 4900, ZoomFactor 2 and
            ' correction 1 give Y 50.
            RoutePoints(i).Y = CSng((Y2 - p.LocalY) / (ZoomFactor / goPublic.MapScreen.ZoomCorrectionY))

            'draw point (perform in a second run to display points above lines)
            If p.PointImage IsNot Nothing Then
                'image
                ImagePoints.Add(p)

                'point rectangle
                PointRect(i).X = RoutePoints(i).X
                ' Image points get a zero-size rectangle at their center, so their marker comes
                ' from cPoint.Draw instead of the square fill.
                PointRect(i).Y = RoutePoints(i).Y
                PointRect(i).Width = 0
                PointRect(i).Height = 0

            Else
                'point center
                px = RoutePoints(i).X
                py = RoutePoints(i).Y

                'point rectangle
                PointRect(i).X = px - c
                PointRect(i).Y = py - c
                PointRect(i).Width = CSng(mo_PointWidth)
                PointRect(i).Height = CSng(mo_PointWidth)

            End If

            'create label rectangle
            If mo_ShowLabels <> goPublic.GetLanguageValue(1209, "", "", "", "", "", "", "") Then
                'label size
                Select Case mo_ShowLabels
                    ' Each mode places its box at the point plus the label offset, two pixels
                    ' larger than the measured text, so the text can be drawn one pixel in from
                    ' each edge. A point with an empty Name, Note or DisplayXY keeps its zero-size
                    ' rectangle.
                    Case goPublic.GetLanguageValue(1210, "", "", "", "", "", "", "")
                        If p.Name <> "" Then
                            LabelSize = g.MeasureString(p.Name, mo_LabelFont)
                            'rectangle for clicking on label
                            LabelRect(i).X = RoutePoints(i).X + mo_LabelPositionX
                            LabelRect(i).Y = RoutePoints(i).Y + mo_LabelPositionY
                            LabelRect(i).Width = LabelSize.Width + 2
                            LabelRect(i).Height = LabelSize.Height + 2
                        End If

                    Case goPublic.GetLanguageValue(1211, "", "", "", "", "", "", "")
                        If p.Note <> "" Then
                            LabelSize = g.MeasureString(p.Note, mo_LabelFont)
                            'rectangle for clicking on label
                            LabelRect(i).X = RoutePoints(i).X + mo_LabelPositionX
                            LabelRect(i).Y = RoutePoints(i).Y + mo_LabelPositionY
                            LabelRect(i).Width = LabelSize.Width + 2
                            LabelRect(i).Height = LabelSize.Height + 2
                        End If

                    Case goPublic.GetLanguageValue(1276, "", "", "", "", "", "", "")
                        If p.DisplayXY <> "" Then
                            LabelSize = g.MeasureString(p.DisplayXY, mo_LabelFont)
                            'rectangle for clicking on label
                            LabelRect(i).X = RoutePoints(i).X + mo_LabelPositionX
                            LabelRect(i).Y = RoutePoints(i).Y + mo_LabelPositionY
                            LabelRect(i).Width = LabelSize.Width + 2
                            LabelRect(i).Height = LabelSize.Height + 2
                        End If

                    ' The two distance modes are measured without an emptiness check, so every
                    ' point gets a box sized from GetLabelText. The second of these modes passes
                    ' True to put the point name in front.
                    Case goPublic.GetLanguageValue(1756, "", "", "", "", "", "", "")
                        LabelSize = g.MeasureString(GetLabelText(p), mo_LabelFont)
                        'rectangle for clicking on label
                        LabelRect(i).X = RoutePoints(i).X + mo_LabelPositionX
                        LabelRect(i).Y = RoutePoints(i).Y + mo_LabelPositionY
                        LabelRect(i).Width = LabelSize.Width + 2
                        LabelRect(i).Height = LabelSize.Height + 2

                    Case goPublic.GetLanguageValue(1757, "", "", "", "", "", "", "")
                        LabelSize = g.MeasureString(GetLabelText(p, True), mo_LabelFont)
                        'rectangle for clicking on label
                        LabelRect(i).X = RoutePoints(i).X + mo_LabelPositionX
                        LabelRect(i).Y = RoutePoints(i).Y + mo_LabelPositionY
                        LabelRect(i).Width = LabelSize.Width + 2
                        LabelRect(i).Height = LabelSize.Height + 2

                End Select

            End If

            'draw line segment - do it here to improve performance (line segment can also go out of boundaries and vice versa
            If mo_ShowLine = True Then
                ' Drawing from point i-1 to point i as soon as point i is converted avoids a
                ' second loop. Point 0 has no predecessor and draws nothing here.
                If ls = 2 Then
                    If i > 0 Then
                        g.DrawLine(apen, RoutePoints(i - 1).X, RoutePoints(i - 1).Y, RoutePoints(i).X, RoutePoints(i).Y)
                    End If
                End If
            End If

        Next i

        '----line----

        'not only points
        If mo_ShowLine = True And ls < 2 And Points.Count > 1 Then
            ' This runs only with at least two points, since one point forms no segment for
            ' DrawLines or DrawCurve. mo_ShowCurve switches between a smooth spline through all
            ' points and straight segments.
            If mo_ShowCurve Then
                g.DrawCurve(apen, RoutePoints)
            Else
                g.DrawLines(apen, RoutePoints)
            End If
        End If

        ' The pen is disposed here, and the variable is reused for the marker and label outlines
        ' below.
        apen.Dispose()
        apen = Nothing

        '----points----
        If mo_ShowPoints Then

            'translate transparent percents to alpha value
            Dim PointColor As System.Drawing.Color

            ' Plain markers are filled in the point color and outlined with a 1-pixel black pen,
            ' each call taking the whole rectangle array at once.
            PointColor = Color.FromArgb(255 - mo_PointTransparency, mo_PointColor.R, mo_PointColor.G, mo_PointColor.B)

            'point
            Dim SolidBrush As SolidBrush

            'convert from transparent percent to alpha value
            SolidBrush = New SolidBrush(PointColor)

            'outline pen
            apen = New Pen(Color.Black, 1)

            g.FillRectangles(SolidBrush, PointRect)
            g.DrawRectangles(apen, PointRect)

            apen.Dispose()
            apen = Nothing

            SolidBrush.Dispose()
            SolidBrush = Nothing

            Dim np As cPoint = Nothing

            For i = 0 To ImagePoints.Count - 1
                np = CType(ImagePoints(i), cPoint)
                ' Each image point draws itself, with the route's marker width, color and
                ' transparency passed down.
                np.Draw(ZoomFactor, X1, Y1, X2, Y2, Xpix, Ypix, g, mo_PointWidth, mo_PointColor, mo_PointTransparency)
            Next i
        End If

        ' ImagePoints is local and rebuilt on every call, so clearing it only empties this call's
        ' list.
        ImagePoints.Clear()

        '----draw labels----
        If mo_ShowLabels <> goPublic.GetLanguageValue(1209, "", "", "", "", "", "", "") Then
            Dim LabelBackColor As System.Drawing.Color
            Dim SolidBrush As SolidBrush

            ' All label backgrounds and borders are drawn before any text, so no label box can
            ' cover another label's text.
            LabelBackColor = Color.FromArgb(255 - mo_LabelBackColorTransparency, mo_LabelBackColor.R, mo_LabelBackColor.G, mo_LabelBackColor.B)

            SolidBrush = New SolidBrush(LabelBackColor) 'label back color

            apen = New Pen(mo_LabelBorderColor, 1)

            g.FillRectangles(SolidBrush, LabelRect)
            g.DrawRectangles(apen, LabelRect)

            apen.Dispose()
            apen = Nothing

            SolidBrush.Dispose()
            SolidBrush = Nothing

            ' A second loop walks the points again with the same mode test as the sizing loop,
            ' writing each text one pixel inside the LabelRect built for that index.
            SolidBrush = New SolidBrush(mo_LabelForeColor)

            For i = 0 To Points.Count - 1
                p = CType(Points(i), cPoint)

                Select Case mo_ShowLabels
                    Case goPublic.GetLanguageValue(1210, "", "", "", "", "", "", "")
                        If p.Name <> "" Then
                            g.DrawString(p.Name, mo_LabelFont, SolidBrush, LabelRect(i).X + 1, LabelRect(i).Y + 1)
                        End If

                    Case goPublic.GetLanguageValue(1211, "", "", "", "", "", "", "")
                        If p.Note <> "" Then
                            g.DrawString(p.Note, mo_LabelFont, SolidBrush, LabelRect(i).X + 1, LabelRect(i).Y + 1)
                        End If

                    Case goPublic.GetLanguageValue(1276, "", "", "", "", "", "", "")
                        If p.DisplayXY <> "" Then
                            g.DrawString(p.DisplayXY, mo_LabelFont, SolidBrush, LabelRect(i).X + 1, LabelRect(i).Y + 1)
                        End If

                    Case goPublic.GetLanguageValue(1756, "", "", "", "", "", "", "")
                        g.DrawString(GetLabelText(p), mo_LabelFont, _
                            SolidBrush, LabelRect(i).X + 1, LabelRect(i).Y + 1)

                    Case goPublic.GetLanguageValue(1757, "", "", "", "", "", "", "")
                        g.DrawString(GetLabelText(p, True), mo_LabelFont, _
                            SolidBrush, LabelRect(i).X + 1, LabelRect(i).Y + 1)
                End Select

            Next i

            SolidBrush.Dispose()
            SolidBrush = Nothing

        End If

    End Sub

    ''' <summary>
    ''' Builds the distance label from the point's display strings. It always starts with the
    ''' running total, then adds the segment distance in parentheses unless
    ''' RtePtsLabelsDispTotDistOnly is set or the two strings match. It is prefixed with the name
    ''' and a colon when ShowName is True and the point has a name. Example: total "3.2 km", segment
    ''' "1.1 km", name "A" and ShowName True give "A: 3.2 km (1.1 km)".
    ''' </summary>
    Private Function GetLabelText(p As cPoint, Optional ShowName As Boolean = False) As String
        Dim Lbl As String
        Lbl = p.DisplayTotalDistance

        If goPublic.Settings.RtePtsLabelsDispTotDistOnly = False Then
            ' Skipping equal strings avoids printing the same value twice. This can happen on a
            ' route's second point, whose TotalDistance equals its own Distance.
            If p.DisplayDistance <> p.DisplayTotalDistance Then
                Lbl = Lbl & " (" & p.DisplayDistance & ")"
            End If
        End If

        If ShowName And p.Name <> "" Then
            Lbl = p.Name & ": " & Lbl
        End If

        Return Lbl
    End Function

    'active mouse down - add point, draw without MapScreen.BufferImage update
    Public Overrides Function ActiveMouseDown(ByVal Point As cPoint, _
        ByVal FromMap As Boolean, ByVal FromDialog As Boolean) As Integer

        ' Appends a clicked point. It names the point, resets its measured fields, links it to the
        ' current last point and paints the new piece onto the drawing buffer, and only then adds
        ' it to Points. That order matters because Points.Count - 1 must still refer to the
        ' previous point while distances are computed and the line is drawn.
        Dim PrecPoint As cPoint
        PrecPoint = Nothing

        If mo_PointDefaultName <> "" Then
            ' Every counter slot (cPublic.mcParamPointsCount) becomes the 1-based number of the new point in PointNameFormat, so with 3
            ' existing points the slot becomes 4 in that format.
            Point.Name = Replace(mo_PointDefaultName, cPublic.mcParamPointsCount, (Points.Count + 1).ToString(goPublic.Settings.PointNameFormat))
        Else
            ' With no default name pattern, the new point is left unnamed.
            Point.Name = ""
        End If

        Point.Note = ""

        Point.DateTime = DateTime.Now

        Point.Speed = 0
        Point.Distance = 0
        Point.TotalDistance = 0
        ' Speed, distances and bearing are reset so values carried in by the passed point are
        ' overwritten. The bearing stays -9999 until a later point is added, because each add sets
        ' the bearing only on the point before it.
        Point.Bearing = -9999

        If Points.Count > 0 Then
            PrecPoint = CType(Points(Points.Count - 1), cPoint)
            ' Distance and bearing use Longitude and Latitude through the WGS helpers, while
            ' drawing uses LocalX and LocalY. Totals accumulate: a previous total of 500 plus a
            ' segment of 120 gives 620. The bearing is stored on the previous point, from it
            ' toward the new one.
            Point.Distance = goPublic.CalculateDistanceWgs(PrecPoint.Longitude, PrecPoint.Latitude, Point.Longitude, Point.Latitude)
            Point.TotalDistance = PrecPoint.TotalDistance + Point.Distance
            PrecPoint.Bearing = goPublic.CalculateBearingWgs(PrecPoint.Longitude, PrecPoint.Latitude, Point.Longitude, Point.Latitude, True)
        End If

        Dim g As Graphics

        ' Draws only the new segment and marker straight onto goPublic.Img.Drawing, without redrawing
        ' the whole map.
        g = Graphics.FromImage(goPublic.Img.Drawing)
        ' Smoothing comes from the DrawingSmoothing setting, cast to SmoothingMode.
        g.SmoothingMode = CType(goPublic.Settings.DrawingSmoothing, Drawing2D.SmoothingMode)
        g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit

        'draw on to cPublc.Img.Drawing buffer image drawing
        Dim x1 As Single
        Dim y1 As Single
        Dim x2 As Single
        Dim y2 As Single

        ' PrecPoint is set exactly when Points.Count > 0, so this test also ensures it is not
        ' Nothing before its coordinates are read.
        If mo_ShowLine = True And Points.Count > 0 Then

            ' MapScreenXYToPix turns local coordinates into buffer pixels, writing its results
            ' through x1, y1 and x2, y2.
            goPublic.MapScreenXYToPix(PrecPoint.LocalX, PrecPoint.LocalY, x1, y1)
            goPublic.MapScreenXYToPix(Point.LocalX, Point.LocalY, x2, y2)

            '----line----

            'line direction style
            Dim ls As Integer

            ls = goPublic.StringToDirectionStyle(mo_ShowDirection)

            'translate transparent percents to alpha value
            Dim LineColor As System.Drawing.Color

            LineColor = Color.FromArgb(255 - mo_LineTransparency, mo_LineColor.R, mo_LineColor.G, mo_LineColor.B)

            'line
            Dim apen As Pen

            apen = New Pen(LineColor, CSng(mo_LineWidth))
            apen.DashStyle = goPublic.StringToDashStyle(mo_LineStyle)
            apen.LineJoin = LineJoin.Bevel

            If ls > 0 Then apen.CustomEndCap = goPublic.GetCustomLineCap(mo_LineCapSize)

            ' Only the one new segment is drawn, with a pen built by the same color, dash and cap
            ' rules as in Draw.
            g.DrawLine(apen, x1, y1, x2, y2)

            apen.Dispose()
            apen = Nothing

        End If

        '----points----
        If mo_ShowPoints Then
            ' The marker uses the map screen's current window and zoom, since this method receives
            ' no view parameters.
            Point.Draw(goPublic.MapScreen.ZoomFactor, goPublic.MapScreen.X1, goPublic.MapScreen.Y1, goPublic.MapScreen.X2, goPublic.MapScreen.Y2, CInt(goPublic.MapScreen.Xpix), CInt(goPublic.MapScreen.Ypix), _
                g, mo_PointWidth, mo_PointColor, mo_PointTransparency)
        End If

        ' The Graphics is disposed before the point is added; the new pixels stay in
        ' goPublic.Img.Drawing.
        g.Dispose()
        g = Nothing

        ' Bounds are extended with the new point before it is added, so Draw's visibility test
        ' covers it on the next redraw.
        PrepareBounds(Point)

        ' Marks the project as changed and no longer the default. idx is the position Points.Add
        ' reports for the new point and is returned to the caller.
        goPublic.ProjectSaved = False
        goPublic.ProjectDefault = False

        Dim idx As Integer
        idx = Points.Add(Point)

        '----update profile----
        If mo_ProfileIndex <> -1 Then goPublic.RedrawProfile(mo_ProfileIndex, True)

        ' A profile index of -1 skips the profile redraw. The history entry is recorded last,
        ' after the point is already in Points.
        goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(336, "", "", "", "", "", "", ""))

        Return idx
    End Function

    'active mouse move - opdates picture on surface
    Public Overrides Sub ActiveMouseMove(ByVal g As Graphics, ByVal e As System.Windows.Forms.MouseEventArgs, _
        ByVal MouseXpix As Single, ByVal MouseYpix As Single, ByVal MouseLocalX As Double, ByVal MouseLocalY As Double)

        'endpoints lon, lat
        Dim x2 As Double
        Dim y2 As Double

        'endpoints local coordinates
        Dim p2 As cPoint

        'endpoints screen x,y coordinates
        Dim X1 As Single
        Dim Y1 As Single

        'line segment lenght, bearing
        Dim LineLength As Double
        Dim Bearing As Double
        Dim TotalDistance As Double

        ' The rubber-band preview is drawn only while lines are shown and the route already has a
        ' point to stretch from. g belongs to the caller and is not disposed here.
        If mo_ShowLine = True And Points.Count > 0 Then

            ' Converts the cursor's local position into x2, y2, so the distance and bearing
            ' helpers get the same longitude and latitude kind of values they get for stored
            ' points.
            goPublic.WorldConverter.MathConvert(goPublic.MapScreen.CrdSysId, 100, MouseLocalX, MouseLocalY, x2, y2)

            'NOTE point coordinates can be local, just use MapScreenXYToPix
            p2 = CType(Points(Points.Count - 1), cPoint)
            goPublic.MapScreenXYToPix(p2.LocalX, p2.LocalY, X1, Y1)
            ' Uses the same arithmetic as ActiveMouseDown but stores nothing. It gives the length
            ' from the last point to the cursor, the total the route would reach if clicked now,
            ' and the bearing from the last point.
            LineLength = goPublic.CalculateDistanceWgs(p2.Longitude, p2.Latitude, x2, y2)
            TotalDistance = p2.TotalDistance + LineLength
            Bearing = goPublic.CalculateBearingWgs(p2.Longitude, p2.Latitude, x2, y2, True)

            '----draw line and distance to mouse position - rubber band mode

            'line direction style
            Dim ls As Integer

            ls = goPublic.StringToDirectionStyle(mo_ShowDirection)

            'line
            Dim apen As Pen

            ' The preview line is always a 1-pixel solid black pen rather than the route's own
            ' style, but it gets the route's end cap when the direction style is above 0.
            apen = New Pen(Color.Black, 1)
            apen.DashStyle = Drawing2D.DashStyle.Solid
            apen.LineJoin = LineJoin.Bevel

            If ls > 0 Then apen.CustomEndCap = goPublic.GetCustomLineCap(mo_LineCapSize)

            g.DrawLine(apen, X1, Y1, MouseXpix, MouseYpix)

            apen.Dispose()
            apen = Nothing

            Dim Text As String
            Dim TextSize As SizeF
            Dim TextBrush As SolidBrush

            'radius circle
            If Control.IsKeyLocked(Keys.CapsLock) = True Then
                Dim r As Double
                ' With Caps Lock on, a translucent circle centered on the last point passes
                ' through the cursor, with r the pixel distance between them. Example: last point
                ' (100, 100) and cursor (130, 140) give r 50 and a bounding square at (50, 50),
                ' 100 by 100. An r of 0 draws nothing.
                r = Sqrt((X1 - MouseXpix) ^ 2 + (Y1 - MouseYpix) ^ 2)
                If r > 0 Then
                    Dim MapFacilityCircle As RectangleF

                    MapFacilityCircle = New RectangleF(CSng(X1 - r), CSng(Y1 - r), CSng(r * 2), CSng(r * 2))

                    Dim SolidBrush As SolidBrush
                    Dim CirclePen As Pen

                    ' An alpha of 40 shades the circle lightly while keeping the map beneath it
                    ' visible.
                    SolidBrush = New SolidBrush(Color.FromArgb(40, 0, 0, 0))
                    CirclePen = New Pen(Color.Black, 1)

                    g.FillEllipse(SolidBrush, MapFacilityCircle)
                    g.DrawEllipse(CirclePen, MapFacilityCircle)

                    SolidBrush.Dispose()
                    SolidBrush = Nothing

                    CirclePen.Dispose()
                    CirclePen = Nothing

                End If
            End If

            ' The text shows segment length, running total and bearing, each preceded by a space;
            ' distances use the unit chosen in DisplayDistanceId.
            Text = " " & goPublic.ConvertDistanceToString(LineLength, goPublic.Settings.DisplayDistanceId) & _
                " " & goPublic.ConvertDistanceToString(TotalDistance, goPublic.Settings.DisplayDistanceId) & _
                " " & goPublic.ConvertBearingToString(Bearing, 0)

            TextSize = g.MeasureString(Text, goPublic.FontRegular)

            TextBrush = New SolidBrush(Color.White)
            ' The black box starts 14 pixels right of and below the cursor and is one pixel larger
            ' than the text. The text is drawn at 15, one pixel inside the box. Brushes.Black is a
            ' shared system brush and is not disposed, unlike TextBrush.
            g.FillRectangle(Brushes.Black, _
                    MouseXpix + 14, _
                    MouseYpix + 14, _
                    TextSize.Width + 1, _
                    TextSize.Height + 1)

            g.DrawString(Text, goPublic.FontRegular, TextBrush, MouseXpix + 15, MouseYpix + 15)
            TextBrush.Dispose()

            '----profile control----
            If mo_ProfileIndex <> -1 Then
                ' The preview point at the cursor takes its altitude from goPublic.GetAltitude, so the
                ' profile can show the pending segment before the click.
                Dim alt As Double = goPublic.GetAltitude(100, x2, y2, False, "")
                ' The preview point at the cursor is handed, with the last point and the segment
                ' length, to CreateRealTimeProfile; it never joins Points.
                Dim PreviewPoint As cPoint = New cPoint(x2, y2, alt, False)
                goPublic.CreateRealTimeProfile(Me, p2, PreviewPoint, LineLength)
            End If

        End If

    End Sub


    ''' <summary>The name of the route's preset file (SaveDefaultProperties("Route") in cRoute.RightClickCommands).</summary>
    Private NotInheritable Class enMapObjectType
        ''' <summary>
        ''' The parameterless constructor hands this string to LoadDefaultProperties.
        ''' </summary>
        Public Const eMOTRoute As String = "Route"
    End Class
End Class
