''' <summary>
''' Draws an elevation chart for a list of profiles into a bitmap the instance owns, and maps mouse
''' positions on that chart back to a distance, an altitude and a map position. Redraw sets the axis
''' ranges, either from the limits given to the constructor or, when dynamic scaling is on, from the
''' data. It converts those ranges to display units, lays out the plot rectangle inside fixed
''' margins, and paints the grid, the filled profile lines, the axes and the labels. The ranges,
''' pixel rectangle and scale are left in public fields, which MouseAction reads, so MouseAction
''' only gives sensible results after a Redraw that got past its size checks. Dispose releases the
''' bitmap that Image exposes.
''' </summary>
Public Class cProfile


#Region "Private Variables"
   ''' <summary>
   ''' Fallback ranges in meters, given to the constructor; Redraw uses them for an axis when
   ''' dynamic scaling is off or finds no usable profile.
   ''' </summary>
   Private myXminMeters As Double = 0.0#
   Private myYminMeters As Double = 0.0#
   Private myXmaxMeters As Double = 0.0#
   Private myYmaxMeters As Double = 0.0#
   ''' <summary>
   ''' Despite the name, Redraw uses these as the number of grid divisions: plot size divided by the
   ''' count gives the grid spacing, so 10 divisions over a 490 pixel width gives 49 pixels.
   ''' </summary>
   Private myXstepsMeters As Double = 0.0#
   Private myYstepsMeters As Double = 0.0#
   ''' <summary>
   ''' Created anew on each Redraw and released by Dispose.
   ''' </summary>
   Private myGraphBitMap As Bitmap = Nothing
   ''' <summary>
   ''' The margins leave room for the labels; a 600 by 400 bitmap gives a plot area of 490 by 310
   ''' pixels.
   ''' </summary>
   Private LeftMargin As Integer = 70
   Private RightMargin As Integer = 40
   Private TopMargin As Integer = 40
   Private BottomMargin As Integer = 50
   ''' <summary>
   ''' When set, X runs from 0 to the largest final TotalAirDistance among the profiles, and Y spans
   ''' their overall MinAltitude to MaxAltitude.
   ''' </summary>
   Private Dynamic_X_Scale As Boolean = False
   Private Dynamic_Y_Scale As Boolean = False
#End Region

#Region "Public Variables"
   ''' <summary>
   ''' Axis ranges in meters as chosen by the last Redraw; MouseAction works in these.
   ''' </summary>
   Public XminMeters As Double = 0.0#
   Public XmaxMeters As Double = 0.0#
   Public YminMeters As Double = 0.0#
   Public YmaxMeters As Double = 0.0#

   ''' <summary>
   ''' The same ranges converted to the display units picked in the settings.
   ''' </summary>
   Public XminUnits As Double = 0.0#
   Public XmaxUnits As Double = 0.0#
   Public YminUnits As Double = 0.0#
   Public YmaxUnits As Double = 0.0#

   ''' <summary>
   ''' Plot rectangle: X1/Y1 is the top-left corner and X2/Y2 the bottom-right; pixel Y grows
   ''' downward, so Y2Pix is the row of the lowest value.
   ''' </summary>
   Public X1Pix As Single = 0
   Public X2Pix As Single = 0
   Public Y1Pix As Single = 0
   Public Y2Pix As Single = 0
   Public WidthPix As Single = 0
   Public HeightPix As Single = 0

   Public XstepPix As Single = 0
   Public YstepPix As Single = 0

   ''' <summary>
   ''' Display units per pixel, used to place data points and tick labels.
   ''' </summary>
   Public UnitsPerPixelX As Double = 0.0#
   Public UnitsPerPixelY As Double = 0.0#
   ''' <summary>
   ''' Set while Redraw draws its labels; MouseAction reuses them to format its readout.
   ''' </summary>
   Public DecimalPlacesX As Integer = 0
   Public DecimalPlacesY As Integer = 0
   Public DisplayUnitsX As String = ""
   Public DisplayUnitsY As String = ""
#End Region


#Region "Constructor"
   ''' <summary>
   ''' Stores the limits and step counts as given; nothing is checked or drawn until Redraw.
   ''' </summary>
   Public Sub New(ByVal XminMeters As Double, ByVal XmaxMeters As Double, _
                  ByVal YminMeters As Double, ByVal YmaxMeters As Double, _
                  ByVal Xsteps As Double, ByVal Ysteps As Double, ByVal DynamicX As Boolean, ByVal DynamicY As Boolean)
      myXminMeters = XminMeters
      myXmaxMeters = XmaxMeters
      myYminMeters = YminMeters
      myYmaxMeters = YmaxMeters

      myXstepsMeters = Xsteps
      myYstepsMeters = Ysteps

      Dynamic_X_Scale = DynamicX
      Dynamic_Y_Scale = DynamicY
   End Sub
#End Region

#Region "Destructor"
   ''' <summary>
   ''' The class does not implement IDisposable, so the owner has to call this itself to free the
   ''' bitmap.
   ''' </summary>
   Public Sub Dispose()
      If Not (myGraphBitMap Is Nothing) Then myGraphBitMap.Dispose()
   End Sub
#End Region

#Region "Draw"
   ''' <summary>
   ''' Rebuilds the whole chart at the given pixel size; ProfileData holds frmProfile.sProfileData
   ''' items whose Points lists hold cPoint values.
   ''' </summary>
   Public Sub Redraw(ByVal Xpix As Integer, ByVal Ypix As Integer, ByVal ProfileData As ArrayList)

      ' A zero size, as a minimized window has, keeps the previous chart.
      If Xpix < 1 Or Ypix < 1 Then Return
      ' Any bitmap a caller got earlier through Image is released here, so callers should fetch
      ' Image again after each redraw.
      If Not (myGraphBitMap Is Nothing) Then myGraphBitMap.Dispose()
      myGraphBitMap = New Bitmap(Xpix, Ypix, Imaging.PixelFormat.Format32bppPArgb)

      Dim SingleProfile As frmProfile.sProfileData = Nothing
      Dim P As cPoint = Nothing

      ' -1 marks "no profile found"; the loop below can only raise XmaxMeters, so it stays -1 when
      ' no profile has points.
      XminMeters = -1
      XmaxMeters = -1

      If Dynamic_X_Scale Then

         If Not (ProfileData Is Nothing) Then

            For I As Integer = 0 To ProfileData.Count - 1

               SingleProfile = ProfileData.Item(I)
               If Not (SingleProfile.Points Is Nothing) Then
                  If SingleProfile.Points.Count > 0 Then
                     ' The last point's TotalAirDistance is taken as the profile's length, which
                     ' relies on the points being stored in order of distance.
                     P = SingleProfile.Points.Item(SingleProfile.Points.Count - 1)
                     If P.TotalAirDistance > XmaxMeters Then XmaxMeters = P.TotalAirDistance
                  End If
               End If

            Next

         End If

      End If

      ' With data found, X always starts at 0: profiles ending at 1200 m and 3400 m give 0 to 3400
      ' m, and a single point at 0 m gives 0 to 1 m so the width is never zero.
      If XminMeters = -1 And XmaxMeters = -1 Then
         XminMeters = myXminMeters
         XmaxMeters = myXmaxMeters
      Else
         XminMeters = 0.0#
         If XmaxMeters <= XminMeters Then XmaxMeters = XminMeters + 1.0#
      End If

      ' The sentinels start at opposite extremes, so the first profile with points replaces both.
      YminMeters = 1E+12
      YmaxMeters = -1E+12

      If Dynamic_Y_Scale Then

         If Not (ProfileData Is Nothing) Then

            For I As Integer = 0 To ProfileData.Count - 1

               SingleProfile = ProfileData.Item(I)
               If Not (SingleProfile.Points Is Nothing) Then
                  If SingleProfile.Points.Count > 0 Then
                     If SingleProfile.MinAltitude < YminMeters Then YminMeters = SingleProfile.MinAltitude
                     If SingleProfile.MaxAltitude > YmaxMeters Then YmaxMeters = SingleProfile.MaxAltitude
                  End If
               End If

            Next

         End If

      End If

      If YminMeters = 1E+12 And YmaxMeters = -1E+12 Then
         YminMeters = myYminMeters
         YmaxMeters = myYmaxMeters
      Else
         ' A flat profile at 250 m gives 250 to 251 m, which keeps UnitsPerPixelY from becoming
         ' zero.
         If YmaxMeters <= YminMeters Then YmaxMeters = YminMeters + 1.0#
      End If

      XminUnits = goPublic.ConvertDistance(XminMeters, goPublic.Settings.DisplayDistanceId)
      XmaxUnits = goPublic.ConvertDistance(XmaxMeters, goPublic.Settings.DisplayDistanceId)

      YminUnits = goPublic.ConvertDistance(YminMeters, goPublic.Settings.DisplayAltitudeId)
      YmaxUnits = goPublic.ConvertDistance(YmaxMeters, goPublic.Settings.DisplayAltitudeId)

      ' The plot fills the bitmap minus the margins; its size can be zero or negative for small
      ' windows, which the checks below catch.
      X1Pix = LeftMargin
      Y1Pix = TopMargin
      WidthPix = myGraphBitMap.Width - (LeftMargin + RightMargin)
      HeightPix = myGraphBitMap.Height - (TopMargin + BottomMargin)
      X2Pix = X1Pix + WidthPix
      Y2Pix = Y1Pix + HeightPix

      ' Grid spacing in pixels: 310 pixels of height with 5 steps gives 62.
      XstepPix = WidthPix / myXstepsMeters
      YstepPix = HeightPix / myYstepsMeters

      ' These checks stop before anything is painted, so the new bitmap stays blank, and the scale
      ' fields keep their values from the previous draw.
      If WidthPix < 1 Then Return
      If HeightPix < 1 Then Return
      If XstepPix < 1 Then Return
      If YstepPix < 1 Then Return

      ' For example, 0 to 4900 display units over 490 pixels gives 10 units per pixel.
      UnitsPerPixelX = (XmaxUnits - XminUnits) / WidthPix
      UnitsPerPixelY = (YmaxUnits - YminUnits) / HeightPix

      Dim G As Graphics = System.Drawing.Graphics.FromImage(myGraphBitMap)
      G = System.Drawing.Graphics.FromImage(myGraphBitMap)
      G.SmoothingMode = Drawing2D.SmoothingMode.None
      G.Clear(Color.White)
      Dim P1 As Pen = Nothing
      Dim SF As Drawing2D.SmoothingMode = Nothing
      Dim B As SolidBrush = Nothing
      Dim Points As PointF() = Nothing
      Dim PREV As PointF() = Nothing

      ' draw a vert and horiz dashed grid
      P1 = New Pen(Color.LightGray, 1)
      P1.DashStyle = Drawing2D.DashStyle.Dash
      ' Running the loop to WidthPix + 1 lets the last grid line land on the right edge despite
      ' rounding in the Single steps.
      For I As Single = 0 To (WidthPix + 1) Step XstepPix
         G.DrawLine(P1, X1Pix + I, Y1Pix, X1Pix + I, Y2Pix)
      Next
      For I As Single = 0 To (HeightPix + 1) Step YstepPix
         G.DrawLine(P1, X1Pix, Y2Pix - I, X2Pix, Y2Pix - I)
      Next
      P1.Dispose()


      ' draw the profile data
      G = System.Drawing.Graphics.FromImage(myGraphBitMap)
      G.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

      B = Nothing

      Dim Xunit As Double = 0
      Dim Y1unit As Double = 0
      Dim Y2unit As Double = 0

      Dim CurrX As Single
      Dim CurrY As Single
      Dim CurrY2 As Single

      If Not (ProfileData Is Nothing) Then

         For I As Integer = 0 To ProfileData.Count - 1

            SingleProfile = ProfileData.Item(I)
            ' As in the scans above, a profile without points is left out: it has no line to draw.
            If Not (SingleProfile.Points Is Nothing) AndAlso SingleProfile.Points.Count > 0 Then

               ' Points gets Count + 2 slots: the first and last are baseline anchors that close
               ' the line into a polygon that can be filled. PREV gets Count + 1 slots and starts
               ' at the same bottom-left corner.
               ReDim Points(SingleProfile.Points.Count + 1)
               ReDim PREV(SingleProfile.Points.Count)

               Points(0) = New PointF(X1Pix, Y2Pix)
               PREV(0) = New PointF(X1Pix, Y2Pix)

               For K As Integer = 0 To SingleProfile.Points.Count - 1

                  P = SingleProfile.Points.Item(K)

                  Xunit = goPublic.ConvertDistance(P.TotalAirDistance, goPublic.Settings.DisplayDistanceId)
                  Y1unit = goPublic.ConvertDistance(P.Altitude, goPublic.Settings.DisplayAltitudeId)
                  Y2unit = goPublic.ConvertDistance(P.AnalysisAltitude, goPublic.Settings.DisplayAltitudeId)

                  ' With X1Pix 70, XminUnits 0 and 10 units per pixel, a point at 1020 units lands
                  ' at pixel 172; with Y2Pix 350, YminUnits 200 and 1 unit per pixel, an altitude
                  ' of 300 lands at row 250.
                  CurrX = X1Pix + (Xunit - XminUnits) / UnitsPerPixelX
                  CurrY = Y2Pix - (Y1unit - YminUnits) / UnitsPerPixelY
                  CurrY2 = Y2Pix - (Y2unit - YminUnits) / UnitsPerPixelY
                  ' Clamping keeps every vertex inside the plot when fixed ranges are narrower
                  ' than the data.
                  If CurrX < X1Pix Then CurrX = X1Pix
                  If CurrX > X2Pix Then CurrX = X2Pix
                  If CurrY < Y1Pix Then CurrY = Y1Pix
                  If CurrY > Y2Pix Then CurrY = Y2Pix
                  If CurrY2 < Y1Pix Then CurrY2 = Y1Pix
                  If CurrY2 > Y2Pix Then CurrY2 = Y2Pix

                  Points(K + 1) = New PointF(CurrX, CurrY)
                  PREV(K + 1) = New PointF(CurrX, CurrY2)

               Next

               ' drop the last point down to the Y2Pix value
               Points(Points.Length - 1) = New PointF(CurrX, Y2Pix)

               P1 = New Pen((SingleProfile.MapObject.ProfileLineColorEx), SingleProfile.MapObject.ProfileLineWidthEx)
               ' The outline includes the two baseline segments, so it traces the same shape that
               ' is filled below.
               G.DrawLines(P1, Points)

               ' A transparency of 255 skips the fill; otherwise alpha is 255 minus transparency,
               ' so 55 gives an alpha of 200.
               If SingleProfile.MapObject.ProfileFillTransparencyEx < 255 Then
                  B = New SolidBrush(Color.FromArgb(255 - SingleProfile.MapObject.ProfileFillTransparencyEx, SingleProfile.MapObject.ProfileFillColorEx.R, SingleProfile.MapObject.ProfileFillColorEx.G, SingleProfile.MapObject.ProfileFillColorEx.B))
                  G.FillPolygon(B, Points)
                  B.Dispose()
               End If

               P1.Dispose()

               ' This second line, from each point's AnalysisAltitude, is drawn over the fill in
               ' red when the setting asks for it.
               If goPublic.Settings.DrawGradeConsideredAsLevelOnProfile Then
                  P1 = New Pen(Color.Red, 1)
                  G.DrawLines(P1, PREV)
                  P1.Dispose()
               End If

            End If

         Next

      End If

      G.Dispose()
      ' draw the axes
      G = System.Drawing.Graphics.FromImage(myGraphBitMap)
      G.SmoothingMode = Drawing2D.SmoothingMode.None
      P1 = New Pen(Color.Black, 1)
      ' The axes lie along the bottom and left edges of the plot, and each tick mark reaches 5
      ' pixels to both sides of its axis.
      G.DrawLine(P1, X1Pix, Y2Pix, X2Pix, Y2Pix)
      G.DrawLine(P1, X1Pix, Y1Pix, X1Pix, Y2Pix)

      For I As Single = 0 To (WidthPix + 1) Step XstepPix
         G.DrawLine(P1, X1Pix + I, Y2Pix + 5, X1Pix + I, Y2Pix - 5)
      Next
      For I As Single = 0 To (HeightPix + 1) Step YstepPix
         G.DrawLine(P1, X1Pix - 5, Y2Pix - I, X1Pix + 5, Y2Pix - I)
      Next
      P1.Dispose()

      Dim DisplayText As String = ""

      ' draw the axes labels
      Dim F As New Font(QuoMath.QuoMath.sDecode("ê^fì_VèT[befäJÄe"), 7, FontStyle.Regular)
      Dim S As New SizeF
      B = New SolidBrush(Color.Black)

      ' X units label & values
      DisplayUnitsX = goPublic.GetDisplayDistanceUnit(goPublic.Settings.DisplayDistanceId)
      DisplayUnitsY = goPublic.GetDisplayDistanceUnit(goPublic.Settings.DisplayAltitudeId)

      ' Text 833 from the language table, with the X unit filled in, is measured so that it sits 5
      ' pixels inside the bottom-right corner of the bitmap.
      DisplayText = goPublic.GetLanguageValue(833, DisplayUnitsX, "", "", "", "", "", "")
      S = G.MeasureString(DisplayText, F)
      G.DrawString(DisplayText, F, B, myGraphBitMap.Width - (S.Width + 5), myGraphBitMap.Height - (S.Height + 5))

      ' Y units label & values
      DisplayText = goPublic.GetLanguageValue(834, DisplayUnitsY, "", "", "", "", "", "")
      ' The Y unit label goes 5 pixels inside the top-left corner.
      G.DrawString(DisplayText, F, B, 5, 5)

      DecimalPlacesX = goPublic.GetDisplayDistanceDecimalPlaces(goPublic.Settings.DisplayDistanceId)
      DecimalPlacesY = goPublic.GetDisplayDistanceDecimalPlaces(goPublic.Settings.DisplayAltitudeId)

      ' Each tick label shows XminUnits plus the tick's pixel offset times the scale; at 49 pixels
      ' and 10 units per pixel that is 490. It is centered under the tick, 10 pixels below the
      ' axis.
      For I As Single = 0 To (WidthPix + 1) Step XstepPix
         DisplayText = Math.Round((XminUnits + (I * UnitsPerPixelX)), DecimalPlacesX).ToString(QuoMath.QuoMath.sDecode(".##"))
         S = G.MeasureString(DisplayText, F)
         G.DrawString(DisplayText, F, B, X1Pix + I - S.Width / 2, Y2Pix + 10)
      Next
      For I As Single = 0 To (HeightPix + 1) Step YstepPix
         DisplayText = Math.Round((YminUnits + (I * UnitsPerPixelY)), DecimalPlacesY).ToString(QuoMath.QuoMath.sDecode(".##"))
         S = G.MeasureString(DisplayText, F)
         ' Y labels end 5 pixels left of the axis and are centered vertically on their tick.
         G.DrawString(DisplayText, F, B, X1Pix - (S.Width + 5), Y2Pix - (I + (S.Height) / 2))
      Next
      B.Dispose()

      G.Dispose()

   End Sub
#End Region

#Region "MouseActions"
   ''' <summary>
   ''' Action 1 is a click and 2 a move. Points must be sorted by TotalAirDistance. For a hit, the
   ''' function moves the map marker and returns the pixel row of the altitude interpolated at the
   ''' cursor; otherwise it clears the outputs and returns -1.
   ''' </summary>
   Public Function MouseAction(ByVal Action As Integer, ByVal e As Windows.Forms.MouseEventArgs, _
                               ByVal Points As ArrayList, _
                               ByRef XaxisValue As Double, _
                               ByRef YaxisValue As Double, _
                               ByRef XaxisValueDisplay As String, _
                               ByRef YaxisValueDisplay As String) As Integer

      ' check if we are actually in the graph area
      If e.X < X1Pix Then GoTo NoMatch
      If e.X > X2Pix Then GoTo NoMatch
      If e.Y < Y1Pix Then GoTo NoMatch
      If e.Y > Y2Pix Then GoTo NoMatch

      ' e.X and e.Y are in pixels from the topleft of the client area
      Dim XPix As Single = e.X - X1Pix
      Dim YPix As Single = Y2Pix - e.Y

      If Points Is Nothing Then GoTo NoMatch
      ' Only the left button is handled, so a move with no button pressed also ends at NoMatch.
      If Not e.Button = Windows.Forms.MouseButtons.Left Then GoTo NoMatch

      ' This scale is in meters, so the target is a distance along the route: over 0 to 4900 m and
      ' 490 pixels, XPix 100 gives 1000 m.
      Dim UnitsPerPixX As Double = (XmaxMeters - XminMeters) / WidthPix
      Dim UnitsPerPixY As Double = (YmaxMeters - YminMeters) / HeightPix

      Dim TargetDistance As Double = XminMeters + (XPix * UnitsPerPixX)
      Dim AltValue As Double = 0.0#

      Dim CurrPoint As cPoint = Nothing
      Dim PrevPoint As cPoint = Nothing
      Dim NextPoint As cPoint = Nothing
      Dim LowerNdx As Integer = 0
      Dim UpperNdx As Integer = Points.Count - 1
      Dim CurrNdx As Integer = 0

      ' At least two points are needed to bracket the target.
      If UpperNdx <= 0 Then GoTo NoMatch

      Do

         ' find the halfway point between LowerNdx and UpperNdx
         If (LowerNdx + UpperNdx) Mod 2 = 0 Then
            CurrNdx = (LowerNdx + UpperNdx) \ 2
         Else
            CurrNdx = ((LowerNdx + UpperNdx) \ 2) + 1
         End If

         CurrPoint = Points.Item(CurrNdx)

         ' This keeps the target at or below the distance at UpperNdx, and above the distance at
         ' LowerNdx once LowerNdx has moved.
         If TargetDistance <= CurrPoint.TotalAirDistance Then
            UpperNdx = CurrNdx
         Else
            LowerNdx = CurrNdx
         End If

         If LowerNdx + 1 >= UpperNdx Then
            PrevPoint = Points.Item(LowerNdx)
            NextPoint = Points.Item(UpperNdx)
            ' A target past the last point leaves the loop and falls through to NoMatch instead of
            ' snapping to the final point.
            If TargetDistance > NextPoint.TotalAirDistance Then

               ' found no match  PREVENTS "SNAPPING"
               Exit Do

            End If

            ' The map position is found by walking from the previous point, along the bearing
            ' toward the next point, for the distance left over.
            Dim tmpTargetDistance As Double = TargetDistance - PrevPoint.TotalAirDistance

            Dim tmpAzimuth As Double = goPublic.CalculateBearingWgs(PrevPoint.Longitude, PrevPoint.Latitude, _
                                                                   NextPoint.Longitude, NextPoint.Latitude, _
                                                                   True)

            Dim tmpLon As Double = 0.0#
            Dim tmpLat As Double = 0.0#

            goPublic.CalculateLonLatFromDistBearing(PrevPoint.Longitude, PrevPoint.Latitude, _
                                                   tmpAzimuth, _
                                                   tmpTargetDistance, _
                                                   tmpLon, tmpLat)
            ' A double click centers the map on the position; a single click or a move only draws
            ' a cross there.
            Select Case Action
               Case 1  ' click
                  If e.Clicks > 1 Then
                     goPublic.CenterMap(100, tmpLon, tmpLat, True)
                  Else
                     goPublic.DrawCross(100, tmpLon, tmpLat)
                  End If
               Case 2  ' move
                  goPublic.DrawCross(100, tmpLon, tmpLat)
               Case Else
            End Select

            ' Linear interpolation between the bracketing points: 200 m at 1000 m and 250 m at
            ' 1100 m give 220 m at 1040 m.
            AltValue = ((NextPoint.Altitude - PrevPoint.Altitude) / (NextPoint.TotalAirDistance - PrevPoint.TotalAirDistance) * (TargetDistance - PrevPoint.TotalAirDistance)) + PrevPoint.Altitude
            XaxisValue = XminUnits + (XPix * UnitsPerPixelX)
            YaxisValue = AltValue
            XaxisValueDisplay = Math.Round(XaxisValue, DecimalPlacesX).ToString(QuoMath.QuoMath.sDecode(".##")) + " " + DisplayUnitsX
            YaxisValueDisplay = goPublic.ConvertDistanceToString(YaxisValue, goPublic.Settings.DisplayAltitudeId)

            ' The returned row follows the drawing formula: with Y2Pix 350, YminMeters 200 and 1 m
            ' per pixel, 220 m gives row 330.
            Return (Y2Pix - ((AltValue - YminMeters) / (UnitsPerPixY)))

         End If

      Loop

' Every early exit lands here with empty outputs and -1, which tells the caller there is no point
' to show.
NoMatch:
      XaxisValue = goPublic.DefaultEmptyValue
      YaxisValue = goPublic.DefaultEmptyValue
      XaxisValueDisplay = ""
      YaxisValueDisplay = ""
      Return -1

   End Function


#End Region


#Region "Properties"
   ''' <summary>
   ''' Nothing before the first Redraw; afterwards, the bitmap from the latest Redraw, which the
   ''' next Redraw releases.
   ''' </summary>
   Public ReadOnly Property Image() As Bitmap
      Get
         Return myGraphBitMap
      End Get
   End Property
#End Region


End Class
