Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports PixTwixLib

Partial Public Class frmAdvancedPrint
    Inherits Form

    ''' <summary>
    ''' Column and row of the page being printed. PrintPageNumber formats them into the page label,
    ''' so they must hold the current page's values before it runs.
    ''' </summary>
    Private m_Column As Integer
    Private m_Row As Integer

    ''' <summary>True for the print preview, whose pages are drawn from the paper edge (set by the print and preview steps).</summary>
    Private ReadOnly Property PrintHardMarginsEnabled() As Boolean
        Get
            Return m_PrintHardMarginsEnabled
        End Get
    End Property
    ''' <summary>
    ''' Full page size in page units. PrintPunchMarks centres its marks on it, and PrintPageNumber
    ''' measures its 50-unit inset from it.
    ''' </summary>
    Private PrintPagesWidthPixel As Single
    Private PrintPagesHeightPixel As Single

    ''' <summary>
    ''' Widths of the overlap band along each edge of a map area, in the same units as the map width
    ''' and height. The inner area is the map size minus the two opposite bands.
    ''' </summary>
    Private PrintMapOverlapLeftPix As Single
    Private PrintMapOverlapRightPix As Single
    Private PrintMapOverlapTopPix As Single
    Private PrintMapOverlapBottomPix As Single

    ''' <summary>
    ''' Scale passed to every drawing call for the map image. Base maps receive it divided by
    ''' m_ImageQualityScale.
    ''' </summary>
    Private PrintMapScale As Double
    ''' <summary>
    ''' Multiplier for the resolution of the base map bitmap: with 2, an 800 by 600 map area is
    ''' rendered on a 1600 by 1200 bitmap. Zero would ask for a zero-sized Bitmap, which throws.
    ''' </summary>
    Private m_ImageQualityScale As Integer

    ''' <summary>The checked maps that the print and preview steps collect before the pages are drawn.</summary>
    Private ReadOnly Property m_Maps() As ArrayList
        Get
            Return m_CheckedMaps
        End Get
    End Property

    ''' <summary>
    ''' Builds one map image for the area LocalXmin..LocalXmax by LocalYmin..LocalYmax. Base maps go
    ''' on a bitmap m_ImageQualityScale times larger. Every overlay is drawn at the plain size on a
    ''' transparent bitmap, which is then stretched over the base, so the returned bitmap has the
    ''' enlarged size. IsOverlapEnlargeMapImage True leaves out the overlap band, and DrawMapFrame
    ''' True outlines the inner area. The caller owns the result and must dispose it.
    ''' </summary>
    Private Function PrintCreateMapImage(ByVal LocalXmin As Double, ByVal LocalYmin As Double, ByVal LocalXmax As Double, ByVal LocalYmax As Double, _
                  ByVal PrintMapWidthPix As Single, ByVal PrintMapHeigthPix As Single, Optional ByVal DrawMapFrame As Boolean = False, Optional ByVal IsOverlapEnlargeMapImage As Boolean = False) As Bitmap

        Dim mpp As Double

        Dim MapPixelSize As Double = -1
        Dim MapCenterZCoord As Double = -1
        mpp = goPublic.CalculateMetersPerPixel(PrintMapScale, _
                                 goPublic.MapScreen.CrdSysId, LocalXmin, LocalYmin, LocalXmax, LocalYmax, _
                                 CInt(PrintMapWidthPix), CInt(PrintMapHeigthPix), MapPixelSize, MapCenterZCoord)

        ' Cleared to the screen's background colour, so parts that no map covers get that colour.
        Dim MapBitmap As New Bitmap(CInt(PrintMapWidthPix * m_ImageQualityScale), CInt(PrintMapHeigthPix * m_ImageQualityScale), Imaging.PixelFormat.Format32bppPArgb)
        Dim MapGraphics As Graphics = Graphics.FromImage(MapBitmap)
        MapGraphics.Clear(goPublic.MapScreen.MapBackgroundColor)
        MapGraphics.InterpolationMode = goPublic.Settings.MapInterpolation

        'BASE MAPS
        For Each Map As cMap In m_Maps
            If Map IsNot Nothing Then
                If goPublic.IsMapLoaded(Map.Key) And Map.Visible Then
                    ' The extent stays the same while the pixel size grows by the multiplier and
                    ' the scale shrinks by it, so the base maps cover the same area at a higher
                    ' pixel density.
                    Map.DrawMap(LocaleGreek.GetString(37412), PrintMapScale / m_ImageQualityScale, _
                            LocalXmin, LocalYmin, LocalXmax, LocalYmax, CInt(PrintMapWidthPix * m_ImageQualityScale), CInt(PrintMapHeigthPix * m_ImageQualityScale), MapGraphics, True, False, False, 0)
                End If
            End If
        Next

        ' The overlay bitmap has the plain size and starts transparent, so only what the overlays
        ' draw covers the base maps when it is stretched onto them.
        Dim AdvancedMapBitmap As New Bitmap(CInt(PrintMapWidthPix), CInt(PrintMapHeigthPix), Imaging.PixelFormat.Format32bppPArgb)
        Dim g As Graphics = Graphics.FromImage(AdvancedMapBitmap)
        g.Clear(Color.Transparent)
        g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit

        'RELIEF SHADING
        If chkReliefShadingIntensity.Checked And numReliefShadingIntensity.Value > 0 Then
            ' Relief is drawn only when it is enabled with a positive intensity. The control value
            ' is divided by 10, so 7 becomes 0.7.
            goPublic.DrawShadedRelief(PrintMapScale, LocalXmin, LocalYmin, LocalXmax, LocalYmax, _
                                   CInt(PrintMapWidthPix), CInt(PrintMapHeigthPix), g, Convert.ToDouble(numReliefShadingIntensity.Value / 10))
        End If

        'BRIGHTNESS
        If chkMapBrightness.Checked Then
            goPublic.DrawBrightness(g, goPublic.MapScreen.MapBrightness, PrintMapWidthPix, PrintMapHeigthPix)
        End If

        'RULER
        If chkMapRuler.Checked Then
            goPublic.DrawRuler(PrintMapScale, goPublic.MapScreen.CrdSysId, LocalXmin, LocalYmin, LocalXmax, LocalYmax, _
                                    CInt(PrintMapWidthPix), CInt(PrintMapHeigthPix), g)
        End If

        'GRID
        If chkMapGrid.Checked Then
            ' Only coordinate system ids 800 and 1000 have a grid drawer. For any other id, the
            ' grid option draws nothing.
            Select Case goPublic.MapScreen.CrdSysId
                Case 800
                    goPublic.DrawOSGrid(PrintMapScale, LocalXmin, LocalYmin, LocalXmax, LocalYmax, _
                                        CInt(PrintMapWidthPix), CInt(PrintMapHeigthPix), g)
                Case 1000
                    goPublic.DrawOSiGrid(PrintMapScale, LocalXmin, LocalYmin, LocalXmax, LocalYmax, _
                                         CInt(PrintMapWidthPix), CInt(PrintMapHeigthPix), g)
            End Select
        End If

        ' Non-animated groups and printable app groups are drawn first with Layers1Smoothing.
        ' Animated groups follow with Layers2Smoothing, so they land on top of the others.
        g.SmoothingMode = goPublic.Settings.Layers1Smoothing
        Dim AppGroup As cGroup = Nothing

        'LAYERS...
        For i As Integer = 0 To goPublic.Groups.Count - 1 Step 1
            AppGroup = goPublic.Groups(i)
            If Not AppGroup.Animated Then
                AppGroup.Draw(PrintMapScale, LocalXmin, LocalYmin, LocalXmax, LocalYmax, _
                       CInt(PrintMapWidthPix), CInt(PrintMapHeigthPix), g)
            End If
        Next

        'APP GROUPS (layers with only depends on variables in process)
        For i As Integer = 0 To goPublic.AppGroups.Count - 1 Step 1
            AppGroup = goPublic.AppGroups(i)
            ' App groups are printed only when AppGroupPrint is set, and the animated ones wait
            ' for the second pass.
            If AppGroup.AppGroupPrint And Not AppGroup.Animated Then
                AppGroup.Draw(PrintMapScale, LocalXmin, LocalYmin, LocalXmax, LocalYmax, _
                       CInt(PrintMapWidthPix), CInt(PrintMapHeigthPix), g)
            End If
        Next

        g.SmoothingMode = goPublic.Settings.Layers2Smoothing

        'HIGHTLIGHT LAYERS
        For i As Integer = 0 To goPublic.Groups.Count - 1 Step 1
            AppGroup = goPublic.Groups(i)
            If AppGroup.Animated Then
                AppGroup.Draw(PrintMapScale, LocalXmin, LocalYmin, LocalXmax, LocalYmax, _
                       CInt(PrintMapWidthPix), CInt(PrintMapHeigthPix), g)
            End If
        Next

        'HIGHLIGHT APP GROUPS
        For i As Integer = 0 To goPublic.AppGroups.Count - 1 Step 1
            AppGroup = goPublic.AppGroups(i)
            If AppGroup.AppGroupPrint And AppGroup.Animated Then
                AppGroup.Draw(PrintMapScale, LocalXmin, LocalYmin, LocalXmax, LocalYmax, _
                       CInt(PrintMapWidthPix), CInt(PrintMapHeigthPix), g)
            End If
        Next

        'QuoScript
        g.SmoothingMode = goPublic.Settings.PluginsSmoothing
        ' Plugin drawing gets the same area and pixel size as the layers and comes after them.
        ' Within this bitmap, only the overlap band is painted over it.
        frmMain.SendDrawMessage(PrintMapScale, LocalXmin, LocalYmin, LocalXmax, LocalYmax, _
                                         CInt(PrintMapWidthPix), CInt(PrintMapHeigthPix), g, _
                                         goPublic.MapScreen.ZoomCorrectionY, LocaleGreek.GetString(37412))

        'DRAW MAP OVERLAP
        If Not IsOverlapEnlargeMapImage And chkMapOverlapEnabled.Checked And Not chkMapOverlapBW.Checked Then

            ' Alpha falls as the control value rises. A value of 0 gives 255 (opaque) and 100
            ' gives 0. A value of 30 gives 255 − 76.5 = 178.5, which Convert.ToInt32 rounds to the
            ' even 178.
            Dim OverlapOpacity As Integer = Convert.ToInt32(255 - (255 * numMapOverlapOpacity.Value / 100))
            Dim OverlapColor As Color = Color.FromArgb(OverlapOpacity, lbMapOverlapColorValue.BackColor.R, lbMapOverlapColorValue.BackColor.G, lbMapOverlapColorValue.BackColor.B)
            ' The left and right bands take the full height, while top and bottom span only
            ' between them, so no corner is filled twice and the translucent colour stays even.
            ' With a width of 800 and bands of 40, top and bottom are 720 wide and start at x 40.
            Dim Brush As New SolidBrush(OverlapColor)

            'LEFT OVERLAP RECTANGLE
            g.FillRectangle(Brush, 0, 0, PrintMapOverlapLeftPix, PrintMapHeigthPix)

            'RIGHT OVERLAP RECTANGLE
            g.FillRectangle(Brush, PrintMapWidthPix - PrintMapOverlapRightPix, 0, PrintMapOverlapRightPix, PrintMapHeigthPix)

            'TOP OVERLAP RECTANGLE
            g.FillRectangle(Brush, PrintMapOverlapLeftPix, 0, PrintMapWidthPix - (PrintMapOverlapLeftPix + PrintMapOverlapRightPix), PrintMapOverlapTopPix)

            'BOTTOM OVERLAP RECTANGLE
            g.FillRectangle(Brush, PrintMapOverlapLeftPix, PrintMapHeigthPix - PrintMapOverlapBottomPix, PrintMapWidthPix - (PrintMapOverlapLeftPix + PrintMapOverlapRightPix), PrintMapOverlapBottomPix)

            Brush.Dispose()

            If DrawMapFrame Then
                Dim myPen As New Pen(Color.Black, 1)
                ' The frame traces the inner edge of the band, which is the area left untinted.
                g.DrawRectangle(myPen, PrintMapOverlapLeftPix, PrintMapOverlapTopPix, PrintMapWidthPix - (PrintMapOverlapLeftPix + PrintMapOverlapRightPix), PrintMapHeigthPix - (PrintMapOverlapTopPix + PrintMapOverlapBottomPix))
                myPen.Dispose()
            End If

        End If

        ' Stretches the plain-size overlays over the enlarged base. With a multiplier of 2, each
        ' overlay pixel covers 2 by 2 base pixels.
        mapgraphics.DrawImage(AdvancedMapBitmap, 0, 0, PrintMapWidthPix * m_ImageQualityScale, PrintMapHeigthPix * m_ImageQualityScale)

        AdvancedMapBitmap.Dispose()

        g.Dispose()
        mapgraphics.Dispose()

        ' In the black-and-white variant, the band around the inner area is turned to greyscale
        ' through PixTwix instead of being tinted. This works on the enlarged bitmap.
        If Not IsOverlapEnlargeMapImage And chkMapOverlapEnabled.Checked And chkMapOverlapBW.Checked Then

            goPublic.PTwix.SetImage(MapBitmap)
            MapBitmap.Dispose()
            ' MapBitmap is disposed here and replaced by the bitmap that GetBitmap returns, so the
            ' function still returns a single bitmap for the caller to dispose.
            MapBitmap = Nothing

            ' The selection corners are the inner area's left-top and right-bottom edges,
            ' multiplied by the quality factor because this bitmap is enlarged. With a width of
            ' 800, bands of 40 and a multiplier of 2, the horizontal span runs from 80 to 1520.
            goPublic.PTwix.SelectRectangle(CInt(PrintMapOverlapLeftPix * m_ImageQualityScale), CInt(PrintMapOverlapTopPix * m_ImageQualityScale), CInt((PrintMapWidthPix - (PrintMapOverlapRightPix)) * m_ImageQualityScale), CInt((PrintMapHeigthPix - (PrintMapOverlapBottomPix)) * m_ImageQualityScale))

            ' Inverting leaves the band outside the inner rectangle selected, so only the band is
            ' greyed.
            goPublic.PTwix.SelectionInvert()
            goPublic.PTwix.Grayscale(PixTwix.TxGrayscaleMode.Average, True)
            MapBitmap = goPublic.PTwix.GetBitmap()

            If DrawMapFrame Then
                Dim mg As Graphics = Graphics.FromImage(MapBitmap)
                Dim myPen As New Pen(Color.Black, 1)
                ' Coordinates are scaled here because this frame goes straight onto the enlarged
                ' bitmap, unlike the tinted path, which draws on the plain-size overlay.
                mg.DrawRectangle(myPen, PrintMapOverlapLeftPix * m_ImageQualityScale, PrintMapOverlapTopPix * m_ImageQualityScale, (PrintMapWidthPix - (PrintMapOverlapLeftPix + PrintMapOverlapRightPix)) * m_ImageQualityScale, (PrintMapHeigthPix - (PrintMapOverlapTopPix + PrintMapOverlapBottomPix)) * m_ImageQualityScale)
                myPen.Dispose()
                mg.Dispose()
            End If

        End If

        Return MapBitmap

    End Function

    Private Sub PrintDrawCopyright(ByVal g As Graphics, ByVal PrintMapLeftPix As Single, ByVal PrintMapTopPix As Single, ByVal PrintMapWidthPix As Single, ByVal PrintMapHeightPix As Single)

        'COPYRIGHT
        Dim CopyrightText As String = Nothing
        Dim CopyrightImage As Image = Nothing
        For MapIndex As Integer = m_Maps.Count - 1 To 0 Step -1
            Dim Map As cMap = CType(m_Maps(MapIndex), cMap)
            If Map IsNot Nothing Then
                If goPublic.IsMapLoaded(Map.Key) And Map.Visible Then
                    If Map.GetCopyright(CopyrightText, CopyrightImage) Then
                        If CopyrightImage IsNot Nothing Then
                            Exit For
                        End If
                    End If
                End If
            End If
        Next

        If CopyrightImage IsNot Nothing Then
            Dim CrLightMargin As Integer = 10
            Dim CroX As Single = PrintMapLeftPix + CrLightMargin
            ' Dividing the height by VerticalResolution/100 gives it in hundredths of an inch,
            ' which is how large DrawImage(image, x, y) draws it when the page unit is a hundredth
            ' of an inch. For example, 150 pixels at 300 dpi give 50, so the image's bottom sits
            ' 10 units above the map's bottom edge and 10 units in from its left.
            Dim CroY As Single = PrintMapTopPix + PrintMapHeightPix - (CopyrightImage.Height / (CopyrightImage.VerticalResolution / 100)) - CrLightMargin
            g.DrawImage(CopyrightImage, CroX, CroY)
        End If

        If CopyrightImage IsNot Nothing Then
            CopyrightImage.Dispose()
            CopyrightImage = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Outlines the map area and adds 10-unit marks that extend outward along each edge from the
    ''' four corners. When overlap is on, it also outlines the inner area, inset by the four band
    ''' widths. With a left of 100, a width of 500 and bands of 20, the inner outline starts at x
    ''' 120 and is 460 wide.
    ''' </summary>
    Private Sub PrintDrawPrintMapFrame(ByVal g As Graphics, ByVal PrintMapLeftPix As Single, ByVal PrintMapTopPix As Single, ByVal PrintMapWidthPix As Single, ByVal PrintMapHeightPix As Single)

        'ON SCREEN PRINT MAP FRAME
        Dim myPen As New Pen(Color.Black, 1)
        g.DrawRectangle(myPen, PrintMapLeftPix, PrintMapTopPix, PrintMapWidthPix, PrintMapHeightPix)

        Dim PunchMarkSize As Integer = 10

        'TOP LEFT CORNER
        g.DrawLine(Pens.Black, PrintMapLeftPix - PunchMarkSize, PrintMapTopPix, PrintMapLeftPix, PrintMapTopPix)
        g.DrawLine(Pens.Black, PrintMapLeftPix, PrintMapTopPix - PunchMarkSize, PrintMapLeftPix, PrintMapTopPix)

        'TOP RIGHT CORNER
        g.DrawLine(Pens.Black, PrintMapLeftPix + PrintMapWidthPix, PrintMapTopPix, PrintMapLeftPix + PrintMapWidthPix + PunchMarkSize, PrintMapTopPix)
        g.DrawLine(Pens.Black, PrintMapLeftPix + PrintMapWidthPix, PrintMapTopPix - PunchMarkSize, PrintMapLeftPix + PrintMapWidthPix, PrintMapTopPix)

        'BOTTOM LESFT CORNER
        g.DrawLine(Pens.Black, PrintMapLeftPix - PunchMarkSize, PrintMapTopPix + PrintMapHeightPix, PrintMapLeftPix, PrintMapTopPix + PrintMapHeightPix)
        g.DrawLine(Pens.Black, PrintMapLeftPix, PrintMapTopPix + PrintMapHeightPix, PrintMapLeftPix, PrintMapTopPix + PrintMapHeightPix + PunchMarkSize)

        'BOTTOM RIGHT CORNER
        g.DrawLine(Pens.Black, PrintMapLeftPix + PrintMapWidthPix, PrintMapTopPix + PrintMapHeightPix, PrintMapLeftPix + PrintMapWidthPix + PunchMarkSize, PrintMapTopPix + PrintMapHeightPix)
        g.DrawLine(Pens.Black, PrintMapLeftPix + PrintMapWidthPix, PrintMapTopPix + PrintMapHeightPix, PrintMapLeftPix + PrintMapWidthPix, PrintMapTopPix + PrintMapHeightPix + PunchMarkSize)

        'OVERLAP RECTANGLE
        If chkMapOverlapEnabled.Checked Then
            g.DrawRectangle(myPen, PrintMapLeftPix + PrintMapOverlapLeftPix, PrintMapTopPix + PrintMapOverlapTopPix, PrintMapWidthPix - (PrintMapOverlapLeftPix + PrintMapOverlapRightPix), PrintMapHeightPix - (PrintMapOverlapTopPix + PrintMapOverlapBottomPix))
        End If

        myPen.Dispose()

    End Sub

    ''' <summary>
    ''' Centres a caption above the map area with a 2-unit gap. With a map left of 100, a width of
    ''' 500 and text 120 wide, x is 100 + 250 − 60 = 290. The y position is the map top minus the
    ''' text height minus 2.
    ''' </summary>
    Private Sub PrintDrawTitleUpper(ByVal g As Graphics, ByVal PrintMapLeftPix As Single, ByVal PrintMapTopPix As Single, ByVal PrintMapWidthPix As Single, ByVal PrintMapHeightPix As Single)
        Dim Font As New Font(LocaleGreek.GetString(7944), 5, FontStyle.Regular)
        Dim CaptionText As String = goPublic.GetLanguageValue(1643, CStr(CallByName(goPublic.Script, LocaleGreek.GetString(686), CallType.Get)), "", "", "", "", "", "")
        Dim Size As SizeF = g.MeasureString(CaptionText, Font)
        Dim Offset As Integer = 2
        Dim PrintMapHeigthOffset As Single = PrintMapTopPix - Size.Height - Offset
        Dim CaptionPrintMapCenterXOffset As Single = PrintMapLeftPix + ((PrintMapWidthPix / 2) - (Size.Width / 2))
        g.DrawString(CaptionText, Font, Brushes.Black, CaptionPrintMapCenterXOffset, PrintMapHeigthOffset)
        Font.Dispose()
        Font = Nothing
    End Sub

    ''' <summary>
    ''' Uses the same centring as the upper caption but places the text 2 units below the map. The
    ''' map scale is always included, and when the ruler is on, the ruler value is appended after
    ''' it.
    ''' </summary>
    Private Sub PrintDrawTitleLower(ByVal g As Graphics, ByVal PrintMapLeftPix As Single, ByVal PrintMapTopPix As Single, ByVal PrintMapWidthPix As Single, ByVal PrintMapHeightPix As Single)
        Dim Font As New Font(LocaleGreek.GetString(7944), 5, FontStyle.Regular)
        Dim CaptionText As String = goPublic.GetLanguageValue(903, "", "", "", "", "", "", "") + numMapScale.Value.ToString(LocaleGreek.GetString(87092))
        If chkMapRuler.Checked Then CaptionText &= LocaleGreek.GetString(6302) & goPublic.GetLanguageValue(902, "", "", "", "", "", "", "") & goPublic.MapScreen.MapRulerValue.ToString(LocaleGreek.GetString(34116)) & LocaleGreek.GetString(87110)
        Dim Size As SizeF = g.MeasureString(CaptionText, Font)
        Dim Offset As Integer = 2
        Dim PrintMapHeigthOffset As Single = PrintMapTopPix + PrintMapHeightPix + Offset
        Dim CaptionPrintMapCenterXOffset As Single = PrintMapLeftPix + ((PrintMapWidthPix / 2) - (Size.Width / 2))
        g.DrawString(CaptionText, Font, Brushes.Black, CaptionPrintMapCenterXOffset, PrintMapHeigthOffset)
        Font.Dispose()
        Font = Nothing
    End Sub

    ''' <summary>
    ''' Labels the map area's corners with coordinates converted from the map's coordinate system to
    ''' the display one. The top labels use LocalYmax and the bottom ones LocalYmin, so larger Y is
    ''' treated as up while page Y grows downward. Each label sits 2 units inside the map
    ''' horizontally and 2 units outside it vertically. Right-hand labels are measured so their
    ''' right edge ends 2 units inside the map's right edge.
    ''' </summary>
    Private Sub PrintMapCornerCoordinates(ByVal g As Graphics, ByVal LocalXmin As Double, ByVal LocalYmin As Double, ByVal LocalXmax As Double, ByVal LocalYmax As Double, ByVal PrintMapLeftPix As Single, ByVal PrintMapTopPix As Single, ByVal PrintMapWidthPix As Single, ByVal PrintMapHeightPix As Single)

        Dim SXValue As String = ""
        Dim SYValue As String = ""
        ' SXValue and SYValue are reused as outputs of each conversion, so every result is
        ' captured into a string before the next call.
        goPublic.WorldConverter.DisplayConvert(goPublic.MapScreen.CrdSysId, goPublic.MapScreen.DisplayCrdSysId, LocalXmin, LocalYmax, SXValue, SYValue)
        Dim TopLeftSValue As String = Trim(SXValue & LocaleGreek.GetString(33418) & SYValue)

        goPublic.WorldConverter.DisplayConvert(goPublic.MapScreen.CrdSysId, goPublic.MapScreen.DisplayCrdSysId, LocalXmax, LocalYmax, SXValue, SYValue)
        Dim TopRigthSValue As String = Trim(SXValue & LocaleGreek.GetString(33418) & SYValue)

        goPublic.WorldConverter.DisplayConvert(goPublic.MapScreen.CrdSysId, goPublic.MapScreen.DisplayCrdSysId, LocalXmin, LocalYmin, SXValue, SYValue)
        Dim BottomLeftSValue As String = Trim(SXValue & LocaleGreek.GetString(33418) & SYValue)

        goPublic.WorldConverter.DisplayConvert(goPublic.MapScreen.CrdSysId, goPublic.MapScreen.DisplayCrdSysId, LocalXmax, LocalYmin, SXValue, SYValue)
        Dim BottomRigthSValue As String = Trim(SXValue & LocaleGreek.GetString(33418) & SYValue)

        Dim Offset As Integer = 2
        Dim Font As New Font(LocaleGreek.GetString(7944), 5, FontStyle.Regular)

        Dim Size As New SizeF()

        Size = g.MeasureString(TopLeftSValue, Font)
        g.DrawString(TopLeftSValue, Font, Brushes.Black, PrintMapLeftPix + Offset, PrintMapTopPix - Size.Height - Offset)

        Size = g.MeasureString(TopRigthSValue, Font)
        g.DrawString(TopRigthSValue, Font, Brushes.Black, PrintMapLeftPix + PrintMapWidthPix - Size.Width - Offset, PrintMapTopPix - Size.Height - Offset)

        Size = g.MeasureString(BottomLeftSValue, Font)
        g.DrawString(BottomLeftSValue, Font, Brushes.Black, PrintMapLeftPix + Offset, PrintMapTopPix + PrintMapHeightPix + Offset)

        Size = g.MeasureString(BottomRigthSValue, Font)
        g.DrawString(BottomRigthSValue, Font, Brushes.Black, PrintMapLeftPix + PrintMapWidthPix - Size.Width - Offset, PrintMapTopPix + PrintMapHeightPix + Offset)

        Font.Dispose()
        Font = Nothing

    End Sub

    ''' <summary>
    ''' Draws light-grey filing marks at the centre of one page edge: the left edge at x 17 in
    ''' portrait, or the top edge at y 17 in landscape. Two 20-unit circles are placed so that 296
    ''' units separate their facing edges. Each circle has a cross reaching 5 units past it, and a
    ''' 17-unit tick marks the centre line.
    ''' </summary>
    Private Sub PrintPunchMarks(ByVal e As PrintPageEventArgs)

        Dim SmallRectangleSize As Integer = 296
        Dim SmallCircleSize As Single = 20

        Dim siFirstX, siFirstY, siSecondX, siSecondY, siPole As Single

        If Not e.PageSettings.Landscape Then
            siPole = PrintPagesHeightPixel / 2
            ' When printing rather than previewing, the centre shifts up by one and a half times
            ' the printer's vertical hard margin. The landscape branch shifts it left by half the
            ' horizontal hard margin.
            If Not PrintHardMarginsEnabled Then siPole = CSng(siPole - GetPrintDocument().DefaultPageSettings.HardMarginY * 1.5)
            siFirstX = 17
            siSecondX = 17
            ' With a page height of 1100 in preview, the centre is 550, the first circle spans 382
            ' to 402 and the second spans 698 to 718.
            siFirstY = CSng(siPole - SmallRectangleSize / 2 - SmallCircleSize)
            siSecondY = CSng(siPole + SmallRectangleSize / 2)
        Else
            siPole = PrintPagesWidthPixel / 2
            If Not PrintHardMarginsEnabled Then siPole -= GetPrintDocument().DefaultPageSettings.HardMarginX / 2
            siFirstX = CSng(siPole - SmallRectangleSize / 2 - SmallCircleSize)
            siSecondX = CSng(siPole + SmallRectangleSize / 2)
            siFirstY = 17
            siSecondY = 17
        End If

        'CENTER MARK
        If Not e.PageSettings.Landscape Then
            e.Graphics.DrawLine(Pens.LightGray, siFirstX, siPole, siFirstX + 17, siPole)
        Else
            e.Graphics.DrawLine(Pens.LightGray, siPole, siFirstY, siPole, siFirstY + 17)
        End If

        'PUNCH HOLES
        e.Graphics.DrawEllipse(Pens.LightGray, siFirstX, siFirstY, SmallCircleSize, SmallCircleSize)
        e.Graphics.DrawEllipse(Pens.LightGray, siSecondX, siSecondY, SmallCircleSize, SmallCircleSize)

        'FIRST HOLE CROSS
        e.Graphics.DrawLine(Pens.LightGray, siFirstX - 5, siFirstY + (SmallCircleSize / 2), siFirstX + SmallCircleSize + 5, siFirstY + (SmallCircleSize / 2))
        e.Graphics.DrawLine(Pens.LightGray, siFirstX + (SmallCircleSize / 2), siFirstY - 5, siFirstX + (SmallCircleSize / 2), siFirstY + SmallCircleSize + 5)

        'SECOND HOLE CROSS
        e.Graphics.DrawLine(Pens.LightGray, siSecondX - 5, siSecondY + (SmallCircleSize / 2), siSecondX + SmallCircleSize + 5, siSecondY + (SmallCircleSize / 2))
        e.Graphics.DrawLine(Pens.LightGray, siSecondX + (SmallCircleSize / 2), siSecondY - 5, siSecondX + (SmallCircleSize / 2), siSecondY + SmallCircleSize + 5)

    End Sub

    ''' <summary>
    ''' Writes the page label built from m_Column and m_Row in the bottom-right corner, with its
    ''' right and bottom edges 50 units from the page size. When printing, it applies the same
    ''' hard-margin shift as PrintText.
    ''' </summary>
    Private Sub PrintPageNumber(ByVal e As PrintPageEventArgs)
        Dim Font As New Font(LocaleGreek.GetString(87118), 8, FontStyle.Regular)
        Dim NumberText As String = goPublic.GetLanguageValue(1552, m_Column.ToString, m_Row.ToString, "", "", "", "", "")
        Dim Size As SizeF = e.Graphics.MeasureString(NumberText, Font)
        Dim NumberX As Single = PrintPagesWidthPixel - Size.Width - 50
        Dim NumberY As Single = PrintPagesHeightPixel - Size.Height - 50
        If Not PrintHardMarginsEnabled Then
            NumberX = NumberX - e.PageSettings.HardMarginX
            NumberY = NumberY - e.PageSettings.HardMarginY
        End If
        e.Graphics.DrawString(NumberText, Font, Brushes.Black, NumberX, NumberY)
        Font.Dispose()
        Font = Nothing
    End Sub

    ''' <summary>
    ''' Draws text at a position given from the paper edge. For real printing, the position is moved
    ''' back by the hard margins. The preview uses the position unchanged.
    ''' </summary>
    Private Sub PrintText(ByVal e As PrintPageEventArgs, ByVal Text As String, ByVal Font As Font, ByVal X As Single, ByVal Y As Single)
        If Not PrintHardMarginsEnabled Then
            X = X - e.PageSettings.HardMarginX
            Y = Y - e.PageSettings.HardMarginY
        End If
        e.Graphics.DrawString(Text, Font, Brushes.Black, X, Y)
    End Sub

    ''' <summary>
    ''' Loads a saved print setup from Path, showing a wait cursor and a status message while it
    ''' runs. If LoadPrintScript returns False, an error box is shown. Afterwards the status text is
    ''' cleared and the default cursor restored.
    ''' </summary>
    Public Sub OpenPrintScript(ByVal Path As String)

        goPublic.SetMouseCursor(Cursors.WaitCursor)

        goPublic.SetInfoText(goPublic.GetLanguageValue(1699, "", "", "", "", "", "", ""), False)

        If Not LoadPrintScript(Path) Then
            MessageBox.Show(goPublic.GetLanguageValue(1692, "", "", "", "", "", "", ""), CStr(CallByName(goPublic.Script, LocaleGreek.GetString(686), CallType.Get) + goPublic.GetLanguageValue(1639, "", "", "", "", "", "", "")), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        goPublic.SetInfoText("", True)

        goPublic.SetMouseCursor(Cursors.Default)

    End Sub

End Class
