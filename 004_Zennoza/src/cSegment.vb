' Draws and edits a map segment, which is an ordered list of cPoint objects shown as a line or
' curve, with optional point markers and labels. The constructor sets the segment defaults and
' then applies the stored segment preset. Clone produces an independent copy. Draw repaints the
' whole segment for the current view. ActiveMouseDown appends one point, fills in its distance,
' total distance and bearing values, and paints only the new leg onto the shared drawing image.
' ActiveMouseMove, called while the mouse moves, adds points during a left-button drag and draws a
' rubber-band line with leg distance, total distance and bearing. It passes FromMap = True, so
' profile redraw and history recording are skipped during the drag.
Imports System.Drawing.Drawing2D

Partial Public Class cSegment
  Inherits cMapObject

#Region "Segment properties"

  ''' <summary>
  ''' Constructor
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub New()
    ' The base constructor runs first, so every assignment below overrides whatever cMapObject set
    ' for these fields.
    MyBase.New()
    mo_HasActiveDrawing = True
    mo_SplitActionText = goPublic.GetLanguageValue(541, "", "", "", "", "", "", "")
    mo_IsSegment = True
    mo_ParentChildType = eParentChild.Segment
    mo_TreeImageBytes = Nothing
    mo_Name = goPublic.GetLanguageValue(533, "", "", "", "", "", "", "")
    mo_TreeImage = Nothing
    mo_ShowPoints = False
    mo_LineColor = System.Drawing.Color.Red
    mo_LineStyle = goPublic.GetLanguageValue(178, "", "", "", "", "", "", "")
    mo_ProfileFillColor = System.Drawing.Color.Red
    ' LoadDefaultProperties runs last, so stored preset values for the segment group overwrite the
    ' hard-coded defaults above.
    LoadDefaultProperties(eDefaultPropertyGroup.Segment)
  End Sub

  ''' <summary>
  ''' Constructor
  ''' </summary>
  ''' <param name="MapObject"></param>
  ''' <remarks></remarks>
  Public Sub New(ByVal MapObject As cMapObject)
    ' Only the base constructor runs here, so none of the segment defaults from the parameterless
    ' constructor are applied.
    MyBase.New(MapObject)
  End Sub

#End Region

#Region "Clone"

  ''' <summary>
  ''' Clone properties.
  ''' </summary>
  ''' <remarks></remarks>
  Public Overrides Function Clone() As Object
    Dim MapObject As cSegment

    ' Creating the copy with New cSegment runs the parameterless constructor, including
    ' LoadDefaultProperties; each field copied below then overwrites those defaults.
    MapObject = New cSegment
    ' Points, sub-segments and content are copied through goPublic helpers rather than by reference, so
    ' editing the clone's lists leaves this segment's lists unchanged.
    MapObject.Points = goPublic.ClonePoints(Points)
    MapObject.Segments = goPublic.CloneMapObjects(Segments)
    MapObject.Content = goPublic.CloneContent(Content)
    MapObject.mo_Expanded = mo_Expanded
    MapObject.mo_Tag = mo_Tag
    MapObject.mo_IsGhost = mo_IsGhost
    MapObject.mo_RouteCardInfo = mo_RouteCardInfo
    MapObject.mo_HasActiveDrawing = mo_HasActiveDrawing
    MapObject.mo_SplitActionText = mo_SplitActionText
    MapObject.mo_DrawNameInCenter = mo_DrawNameInCenter
    ' Bounds are copied value by value into the clone's own Bounds, so the two segments do not
    ' share one bounds object.
    MapObject.Bounds.Longitude_Min = Bounds.Longitude_Min
    MapObject.Bounds.Longitude_Max = Bounds.Longitude_Max
    MapObject.Bounds.Latitude_Min = Bounds.Latitude_Min
    MapObject.Bounds.Latitude_Max = Bounds.Latitude_Max
    MapObject.Bounds.LocalX_Min = Bounds.LocalX_Min
    MapObject.Bounds.LocalX_Max = Bounds.LocalX_Max
    MapObject.Bounds.LocalY_Min = Bounds.LocalY_Min
    MapObject.Bounds.LocalY_Max = Bounds.LocalY_Max
    ' The byte array and the tree image are cloned rather than assigned, so disposing or changing
    ' one segment's image leaves the copy untouched; when they are Nothing, the clone keeps the
    ' Nothing set by its constructor.
    If mo_TreeImageBytes IsNot Nothing Then MapObject.mo_TreeImageBytes = DirectCast(mo_TreeImageBytes.Clone, Byte())
    MapObject.mo_Name = mo_Name 'Name
    MapObject.mo_Note = mo_Note 'Note
    If mo_TreeImage IsNot Nothing Then MapObject.mo_TreeImage = DirectCast(mo_TreeImage.Clone, Image) 'TreeImage
    MapObject.mo_PointDefaultName = mo_PointDefaultName 'DefaultNamePrefix
    MapObject.mo_Visible = mo_Visible
    MapObject.mo_Detectable = mo_Detectable
    MapObject.mo_Moveable = mo_Moveable
    MapObject.mo_ShowLine = mo_ShowLine 'Show Line
    MapObject.mo_ShowDirection = mo_ShowDirection 'Show direction
    MapObject.mo_ShowPoints = mo_ShowPoints 'Show point
    MapObject.mo_ShowLabels = mo_ShowLabels 'Show labels
    MapObject.mo_ShowCurve = mo_ShowCurve 'Show as a curve
    MapObject.mo_LineWidth = mo_LineWidth 'Line width
    MapObject.mo_LineColor = mo_LineColor 'Line color
    MapObject.mo_LineTransparency = mo_LineTransparency 'Line transparency
    MapObject.mo_LineStyle = mo_LineStyle 'Line style
    MapObject.mo_LineCapSize = mo_LineCapSize 'Arrow size
    MapObject.mo_PointWidth = mo_PointWidth 'Point size
    MapObject.mo_PointColor = mo_PointColor 'Point color
    MapObject.mo_PointTransparency = mo_PointTransparency 'Point transparency
    MapObject.mo_FillColor = mo_FillColor 'Fill color
    MapObject.mo_FillTransparency = mo_FillTransparency 'Fill transparency
    MapObject.mo_FillStyle = mo_FillStyle 'FillStyle
    MapObject.mo_FillStyleColor = mo_FillStyleColor 'FillStyleColor
    ' The font is cloned as well, so the clone holds its own Font instance.
    MapObject.mo_LabelFont = DirectCast(mo_LabelFont.Clone, Font) 'Font
    MapObject.mo_LabelForeColor = mo_LabelForeColor 'Font color
    MapObject.mo_LabelBackColor = mo_LabelBackColor 'BackColor
    MapObject.mo_LabelBorderColor = mo_LabelBorderColor 'Border color
    MapObject.mo_LabelPositionX = mo_LabelPositionX
    MapObject.mo_LabelPositionY = mo_LabelPositionY
    MapObject.mo_LabelBackColorTransparency = mo_LabelBackColorTransparency 'Backcolor transparency
    MapObject.mo_ProfileLineWidth = mo_ProfileLineWidth
    MapObject.mo_ProfileLineColor = mo_ProfileLineColor
    MapObject.mo_ProfileFillColor = mo_ProfileFillColor
    MapObject.mo_ProfileFillTransparency = mo_ProfileFillTransparency
    MapObject.mo_ProfileDmtInterpolation = mo_ProfileDmtInterpolation
    Return MapObject
  End Function

#End Region

  ''' <summary>
  ''' Draw segment.
  ''' </summary>
  ''' <param name="ZoomFactor">Zoom factor</param>
  ''' <param name="X1">Lower left X coordinate (meters transformed to local coordinate system)</param>
  ''' <param name="Y1">Lower left Y coordinate (meters transformed to local coordinate system)</param>
  ''' <param name="X2">Upper right X coordinate (meters transformed to local coordinate system)</param>
  ''' <param name="Y2">Upper right Y coordinate (meters transformed to local coordinate system)</param>
  ''' <remarks></remarks>
  Public Overrides Sub Draw(ByVal ZoomFactor As Double, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal Xpix As Integer, ByVal Ypix As Integer, ByVal g As System.Drawing.Graphics)
    Dim DirectionStyle As Integer
    Dim LineColor As Color
    Dim Pen As Pen
    Dim PenPoint As Pen
    Dim i As Integer
    Dim Point As cPoint
    Dim PointArray() As PointF
    Dim LabelArray() As RectangleF
    Dim PointRect() As RectangleF
    Dim PointRadius As Single
    Dim PointList As New ArrayList
    Dim TextSize As SizeF
    Dim FillColor As Color
    Dim LabelBrush As Brush
    Dim BrushPoint As Brush

    ' The checks that follow stop drawing early when the segment is hidden, has no points, would
    ' show nothing, or lies entirely outside the view. The view test is a rectangle overlap check
    ' of the local bounds against X1..X2 and Y1..Y2.
    If mo_Visible = False Then Exit Sub
    If Points.Count < 1 Then Exit Sub
    If mo_ShowLine = False And mo_ShowPoints = False And mo_ShowLabels = goPublic.GetLanguageValue(1209, "", "", "", "", "", "", "") Then Exit Sub     'Nothing to be drawn
    If Bounds.LocalX_Min > X2 Then Exit Sub
    If Bounds.LocalX_Max < X1 Then Exit Sub
    If Bounds.LocalY_Min > Y2 Then Exit Sub
    If Bounds.LocalY_Max < Y1 Then Exit Sub

    DirectionStyle = goPublic.StringToDirectionStyle(mo_ShowDirection)

    'Line
    LineColor = Color.FromArgb(255 - mo_LineTransparency, mo_LineColor.R, mo_LineColor.G, mo_LineColor.B)
    Pen = New Pen(LineColor, mo_LineWidth)
    Pen.DashStyle = goPublic.StringToDashStyle(mo_LineStyle)
    Pen.LineJoin = LineJoin.Bevel
    ' Any direction style above 0 puts an arrow cap on the line end. With style 2 each leg is
    ' drawn separately in the loop below, so every leg gets its own arrow rather than only the
    ' last one.
    If DirectionStyle > 0 Then Pen.CustomEndCap = goPublic.GetCustomLineCap(mo_LineCapSize)

    'Arrays
    ReDim PointArray(Points.Count - 1)
    ReDim LabelArray(Points.Count - 1)
    ReDim PointRect(Points.Count - 1)
    ' For example, a point width of 8 gives a radius of 4, so the marker square spans 4 pixels on
    ' each side of the point.
    PointRadius = CSng(mo_PointWidth / 2)

    'Local coordinates to screen coordinates
    For i = 0 To Points.Count - 1
      Point = DirectCast(Points.Item(i), cPoint)

      ' X is measured from the left edge X1 and Y from the top edge Y2, so screen Y grows
      ' downward. For example, with LocalX 1500, X1 1000 and ZoomFactor 2, the screen X is 250.
      ' The Y divisor also applies MapScreen.ZoomCorrectionY.
      PointArray(i).X = CSng((Point.LocalX - X1) / ZoomFactor)
      PointArray(i).Y = CSng((Y2 - Point.LocalY) / (ZoomFactor / goPublic.MapScreen.ZoomCorrectionY))

      ' A point with its own image gets a zero-size square here instead of a marker, and is
      ' collected in PointList so its image can be drawn after the marker squares.
      If Point.PointImage IsNot Nothing Then    'Add point with image to the list
        PointList.Add(Point)

        LabelArray(i).X = PointArray(i).X
        LabelArray(i).Y = PointArray(i).Y
        LabelArray(i).Width = 0
        LabelArray(i).Height = 0
      Else
        LabelArray(i).X = PointArray(i).X - PointRadius
        LabelArray(i).Y = PointArray(i).Y - PointRadius
        LabelArray(i).Width = mo_PointWidth
        LabelArray(i).Height = mo_PointWidth
      End If

      ' The label text comes from the point's Name, Note or DisplayXY, depending on which language
      ' value mo_ShowLabels matches. The box is offset from the point by LabelPositionX/Y and is 2
      ' pixels larger than the measured text, which leaves a 1-pixel margin for the text drawn at
      ' +1.
      If mo_ShowLabels <> goPublic.GetLanguageValue(1209, "", "", "", "", "", "", "") Then
        Select Case mo_ShowLabels
          Case goPublic.GetLanguageValue(1210, "", "", "", "", "", "", "")
            If Point.Name <> "" Then
              TextSize = g.MeasureString(Point.Name, mo_LabelFont)

              PointRect(i).X = PointArray(i).X + mo_LabelPositionX
              PointRect(i).Y = PointArray(i).Y + mo_LabelPositionY
              PointRect(i).Width = TextSize.Width + 2
              PointRect(i).Height = TextSize.Height + 2
            End If

          Case goPublic.GetLanguageValue(1211, "", "", "", "", "", "", "")
            If Point.Note <> "" Then
              TextSize = g.MeasureString(Point.Note, mo_LabelFont)

              PointRect(i).X = PointArray(i).X + mo_LabelPositionX
              PointRect(i).Y = PointArray(i).Y + mo_LabelPositionY
              PointRect(i).Width = TextSize.Width + 2
              PointRect(i).Height = TextSize.Height + 2
            End If

          Case goPublic.GetLanguageValue(1276, "", "", "", "", "", "", "")
            If Point.DisplayXY <> "" Then
              TextSize = g.MeasureString(Point.DisplayXY, mo_LabelFont)

              PointRect(i).X = PointArray(i).X + mo_LabelPositionX
              PointRect(i).Y = PointArray(i).Y + mo_LabelPositionY
              PointRect(i).Width = TextSize.Width + 2
              PointRect(i).Height = TextSize.Height + 2
            End If
        End Select
      End If

      'Draw direction
      If mo_ShowLine = True And DirectionStyle = 2 Then
        If i > 0 Then
          g.DrawLine(Pen, PointArray(i - 1).X, PointArray(i - 1).Y, PointArray(i).X, PointArray(i).Y)
        End If
      End If
    Next

    'Draw segment
    If mo_ShowLine = True And DirectionStyle < 2 And Points.Count > 1 Then
      If mo_ShowCurve Then    'Draw curve
        g.DrawCurve(Pen, PointArray)
      Else    'Draw polyline
        g.DrawLines(Pen, PointArray)
      End If
    End If
    Pen.Dispose()

    'Draw points
    If mo_ShowPoints = True Then
      'Point background
      FillColor = Color.FromArgb(255 - mo_PointTransparency, mo_PointColor.R, mo_PointColor.G, mo_PointColor.B)
      BrushPoint = New SolidBrush(FillColor)
      PenPoint = New Pen(Color.Black, 1)
      ' All marker squares are filled and outlined in one call each, using a 1-pixel black border.
      ' Image points are then drawn over them with the segment's point width, color and
      ' transparency.
      g.FillRectangles(BrushPoint, LabelArray)
      g.DrawRectangles(PenPoint, LabelArray)
      PenPoint.Dispose()
      BrushPoint.Dispose()

      'Point image
      Dim GeoImg As cPoint = Nothing
      For i = 0 To PointList.Count - 1
        GeoImg = DirectCast(PointList.Item(i), cPoint)
        GeoImg.Draw(ZoomFactor, X1, Y1, X2, Y2, Xpix, Ypix, g, mo_PointWidth, mo_PointColor, mo_PointTransparency)
      Next
    End If

    ' PointList is a local list, and it is cleared once the image points have been drawn.
    PointList.Clear()

    'Draw labels
    If mo_ShowLabels <> goPublic.GetLanguageValue(1209, "", "", "", "", "", "", "") Then
      'Background
      FillColor = Color.FromArgb(255 - mo_LabelBackColorTransparency, mo_LabelBackColor.R, mo_LabelBackColor.G, mo_LabelBackColor.B)
      LabelBrush = New SolidBrush(FillColor)
      Pen = New Pen(mo_LabelBorderColor, 1)
      g.FillRectangles(LabelBrush, PointRect)
      g.DrawRectangles(Pen, PointRect)

      Pen.Dispose()
      LabelBrush.Dispose()

      'Text
      LabelBrush = New SolidBrush(mo_LabelForeColor)
      For i = 0 To Points.Count - 1
        Point = DirectCast(Points.Item(i), cPoint)

        Select Case mo_ShowLabels
          Case goPublic.GetLanguageValue(1210, "", "", "", "", "", "", "")
            If Point.Name <> "" Then g.DrawString(Point.Name, mo_LabelFont, LabelBrush, PointRect(i).X + 1, PointRect(i).Y + 1)
          Case goPublic.GetLanguageValue(1211, "", "", "", "", "", "", "")
            If Point.Note <> "" Then g.DrawString(Point.Note, mo_LabelFont, LabelBrush, PointRect(i).X + 1, PointRect(i).Y + 1)
          Case goPublic.GetLanguageValue(1276, "", "", "", "", "", "", "")
            If Point.DisplayXY <> "" Then g.DrawString(Point.DisplayXY, mo_LabelFont, LabelBrush, PointRect(i).X + 1, PointRect(i).Y + 1)
        End Select
      Next
      LabelBrush.Dispose()
    End If
  End Sub

#Region "ActiveMouseDown"

  ''' <summary>
  ''' Add active point to the segment.
  ''' </summary>
  ''' <param name="Point"></param>
  ''' <param name="FromMap"></param>
  ''' <param name="FromDialog"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overrides Function ActiveMouseDown(ByVal Point As cPoint, ByVal FromMap As Boolean, ByVal FromDialog As Boolean) As Integer
    ' LastPoint stays Nothing when the segment is empty. The line drawing below is guarded by the
    ' same Points.Count > 0 test before LastPoint is used.
    Dim LastPoint As cPoint = Nothing

    'Set name, note, datetime, speed, distance, total distance and bearing for a new point.
    If mo_PointDefaultName <> "" Then
      ' Each counter slot (cPublic.mcParamPointsCount) in the prefix becomes the 1-based number of the new point. For example, "P@" with
      ' two existing points and the format "00" gives "P03".
      Point.Name = Replace(mo_PointDefaultName, cPublic.mcParamPointsCount, (Points.Count + 1).ToString(goPublic.Settings.PointNameFormat), 1, -1, CompareMethod.Binary)
    Else
      Point.Name = ""
    End If
    Point.Note = ""
    Point.DateTime = DateTime.Now
    Point.Speed = 0
    Point.Distance = 0
    Point.TotalDistance = 0
    ' -9999 marks the bearing as not yet known. The bearing is only filled in when the next point
    ' is appended, at which point the current last point gets the bearing towards the new one.
    Point.Bearing = -9999
    If Points.Count > 0 Then
      LastPoint = DirectCast(Points.Item(Points.Count - 1), cPoint)
      ' Leg distance and running total are computed on longitude/latitude. For example, if the
      ' last point's TotalDistance is 1200 and this leg is 300, the new point's TotalDistance is
      ' 1500.
      Point.Distance = goPublic.CalculateDistanceWgs(LastPoint.Longitude, LastPoint.Latitude, Point.Longitude, Point.Latitude)
      Point.TotalDistance = LastPoint.TotalDistance + Point.Distance
      LastPoint.Bearing = goPublic.CalculateBearingWgs(LastPoint.Longitude, LastPoint.Latitude, Point.Longitude, Point.Latitude, True)
    End If

    'Prepare drawing
    Dim g As Graphics
    Dim DirectionStyle As Integer
    Dim LineColor As System.Drawing.Color
    Dim Xp1 As Single, Yp1 As Single
    Dim Xp2 As Single, Yp2 As Single
    Dim Pen As Pen

    ' Only the new leg and point are painted, directly onto the shared goPublic.Img.Drawing image,
    ' rather than redrawing the whole segment. The smoothing mode is taken from the settings.
    g = Graphics.FromImage(goPublic.Img.Drawing)
    g.SmoothingMode = CType(goPublic.Settings.DrawingSmoothing, Drawing2D.SmoothingMode)
    g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit

    'Draw line
    If mo_ShowLine = True And Points.Count > 0 Then
      ' At this step the point has not yet been added, so LastPoint is still the previous end of
      ' the segment and the leg runs from it to the new point.
      goPublic.MapScreenXYToPix(LastPoint.LocalX, LastPoint.LocalY, Xp1, Yp1)
      goPublic.MapScreenXYToPix(Point.LocalX, Point.LocalY, Xp2, Yp2)

      DirectionStyle = goPublic.StringToDirectionStyle(mo_ShowDirection)
      LineColor = Color.FromArgb(255 - mo_LineTransparency, mo_LineColor.R, mo_LineColor.G, mo_LineColor.B)
      Pen = New Pen(LineColor, mo_LineWidth)
      Pen.DashStyle = goPublic.StringToDashStyle(mo_LineStyle)
      Pen.LineJoin = LineJoin.Bevel
      If DirectionStyle > 0 Then Pen.CustomEndCap = goPublic.GetCustomLineCap(mo_LineCapSize)

      g.DrawLine(Pen, Xp1, Yp1, Xp2, Yp2)
      Pen.Dispose()
    End If

    'Draw point
    If mo_ShowPoints = True Then
      Point.Draw(goPublic.MapScreen.ZoomFactor, goPublic.MapScreen.X1, goPublic.MapScreen.Y1, goPublic.MapScreen.X2, goPublic.MapScreen.Y2, CInt(goPublic.MapScreen.Xpix), CInt(goPublic.MapScreen.Ypix), g, mo_PointWidth, mo_PointColor, mo_PointTransparency)
    End If

    g.Dispose()

    'Prepare object bounds
    PrepareBounds(Point)

    goPublic.ProjectSaved = False     'Project is modified
    goPublic.ProjectDefault = False

    'Add point to the segment
    ActiveMouseDown = Points.Add(Point)

    'Draw profile
    If FromMap = False Then
      If mo_ProfileIndex <> -1 Then goPublic.RedrawProfile(mo_ProfileIndex, True)
      goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(336, "", "", "", "", "", "", ""))
    End If

  End Function

#End Region

#Region "ActiveMouseMove"

  ''' <summary>
  ''' Add point to the segment and draw realtime profiles.
  ''' </summary>
  ''' <param name="g">Drawing Graphics</param>
  ''' <param name="e">MouseEventArgs</param>
  ''' <param name="MouseXpix">Mouse X position in pixels</param>
  ''' <param name="MouseYpix">Mouse Y position in pixels</param>
  ''' <param name="MouseLocalX">Mouse X position in local coordinate system</param>
  ''' <param name="MouseLocalY">Mouse Y position in local coordinate system</param>
  ''' <remarks></remarks>
  Public Overrides Sub ActiveMouseMove(ByVal g As System.Drawing.Graphics, ByVal e As System.Windows.Forms.MouseEventArgs, ByVal MouseXpix As Single, ByVal MouseYpix As Single, ByVal MouseLocalX As Double, ByVal MouseLocalY As Double)
    Dim Redraw As Boolean
    Dim LastPoint As cPoint
    Dim X1 As Single, Y1 As Single
    Dim VLat As Double, VLon As Double
    Dim NextPoint As cPoint
    Dim d As Double
    Dim Dt As Double
    Dim Nt As Double
    Dim DirectionStyle As Integer
    Dim Pen As Pen
    Dim Text As String
    Dim TextSize As SizeF
    Dim BackBrush As SolidBrush
    Dim a As Double

    'Add point to the segment
    '************************
    If e.Button = Windows.Forms.MouseButtons.Left Then
      Redraw = True
      If Points.Count > 0 Then
        LastPoint = DirectCast(Points.Item(Points.Count - 1), cPoint)
        goPublic.MapScreenXYToPix(LastPoint.LocalX, LastPoint.LocalY, X1, Y1)
        If Math.Abs(X1 - MouseXpix) < 5 And Math.Abs(Y1 - MouseYpix) < 5 Then Redraw = False
      End If

      If Redraw = True Then
        Dim LastIndex As Integer
        Dim NewPoint As cPoint

        ' The altitude for the new point is looked up at the mouse position in the map screen's
        ' coordinate system. The point is then appended through ActiveMouseDown with FromMap =
        ' True.
        a = goPublic.GetAltitude(goPublic.MapScreen.CrdSysId, MouseLocalX, MouseLocalY, False, "")
        NewPoint = New cPoint(MouseLocalX, MouseLocalY, a, True)
        LastIndex = ActiveMouseDown(NewPoint, True, False)
      End If
    End If

    'Draw realtime profile
    '*********************
    If mo_ShowLine = True And Points.Count > 0 Then    'Draw line
      ' The mouse position is converted into VLon/VLat, which then feed the same WGS distance and
      ' bearing helpers that ActiveMouseDown uses. This way the preview values match what the
      ' point would get if it were added.
      goPublic.WorldConverter.MathConvert(goPublic.MapScreen.CrdSysId, 100, MouseLocalX, MouseLocalY, VLon, VLat)

      LastPoint = DirectCast(Points.Item(Points.Count - 1), cPoint)
      goPublic.MapScreenXYToPix(LastPoint.LocalX, LastPoint.LocalY, X1, Y1)

      d = goPublic.CalculateDistanceWgs(LastPoint.Longitude, LastPoint.Latitude, VLon, VLat)
      Dt = LastPoint.TotalDistance + d
      Nt = goPublic.CalculateBearingWgs(LastPoint.Longitude, LastPoint.Latitude, VLon, VLat, True)

      DirectionStyle = goPublic.StringToDirectionStyle(mo_ShowDirection)
      ' The rubber-band line is always drawn solid, black and 1 pixel wide, whatever the segment's
      ' own line style; only the arrow cap follows the direction style.
      Pen = New Pen(Color.Black, 1)
      Pen.DashStyle = Drawing2D.DashStyle.Solid
      Pen.LineJoin = LineJoin.Bevel
      If DirectionStyle > 0 Then Pen.CustomEndCap = goPublic.GetCustomLineCap(mo_LineCapSize)
      g.DrawLine(Pen, X1, Y1, MouseXpix, MouseYpix)
      Pen.Dispose()

      'Draw text
      Text = vbNewLine & goPublic.ConvertDistanceToString(d, goPublic.Settings.DisplayDistanceId) & _
             vbNewLine & goPublic.ConvertDistanceToString(Dt, goPublic.Settings.DisplayDistanceId) & _
             vbNewLine & goPublic.ConvertBearingToString(Nt, 0)
      TextSize = g.MeasureString(Text, goPublic.FontRegular)
      BackBrush = New SolidBrush(Color.White)
      ' The black box is drawn one pixel left of and above the text and is one pixel larger than
      ' the measured size, giving the white text a thin black frame next to the cursor.
      g.FillRectangle(Brushes.Black, MouseXpix + 14, MouseYpix + 14, TextSize.Width + 1, TextSize.Height + 1)
      g.DrawString(Text, goPublic.FontRegular, BackBrush, MouseXpix + 15, MouseYpix + 15)
      BackBrush.Dispose()

      ' A live profile is only built when the segment has a profile index. It uses a temporary
      ' point at the mouse position with its looked-up altitude, and the leg distance d.
      If mo_ProfileIndex <> -1 Then
        a = goPublic.GetAltitude(100, VLon, VLat, False, "")
        NextPoint = New cPoint(VLon, VLat, a, False)
        goPublic.CreateRealTimeProfile(Me, LastPoint, NextPoint, d)
      End If
    End If
  End Sub

#End Region


  ''' <summary>The map object type a segment stands for (CreateMapObjectEx) and the name of its preset file
  ''' (LoadDefaultProperties/SaveDefaultProperties; a route's is "Route", a track's "Track").</summary>
  Private NotInheritable Class eParentChild
    Public Const Segment As String = "cSegment"
  End Class
  ''' <summary>
  ''' Passed to LoadDefaultProperties in the parameterless constructor, so a new segment picks up
  ''' the stored presets of this group.
  ''' </summary>
  Private NotInheritable Class eDefaultPropertyGroup
    Public Const Segment As String = "Segment"
  End Class

End Class
