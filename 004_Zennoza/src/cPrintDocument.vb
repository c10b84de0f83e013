' Builds a set of rectangular print pages on the map, then renders each page to a printer or a
' preview dialog. Prepare fixes the printable size and the map units per print unit, then adds
' either one page at the screen centre or, for a selection, a grid of pages filtered by what the
' selected objects touch; AddPage and RemovePage edit that list afterwards. The pages live as
' cArea objects in a private plot layer inside an application group, so the screen draws their
' frames while DrawScene leaves them out of the printout. Print and PrintPreview collect the
' visible pages, and the PrintPage handler draws one page per call: the map scene, then the frame,
' texts, coordinates, crop marks and page number. Prepare must run before either, since it sets
' the sizes and scale that every later step reads.
Imports System.ComponentModel
Imports System.Drawing.Printing


''' <summary>
''' Holds one PrintDocument and the page list for it; the caller sets the options through the
''' properties, calls Prepare, and ends with Dispose so the plot group leaves the shared application
''' groups.
''' </summary>
Public Class cPrintDocument

  '#Region "Page setup variables"
  Private PrintAreaMargin_Left As Integer = 100 'Potencially printed area, cutted area margins
  Private PrintAreaMargin_Top As Integer = 100  'Potencially printed area, cutted area margins
  Private PrintAreaMargin_Right As Integer = 100 'Potencially printed area, cutted area margins
  Private PrintAreaMargin_Bottom As Integer = 100 'Potencially printed area, cutted area margins
  Private LimitLineLength As Integer = 10 'Length of the limit lines at the page corners
  Private LimitLineDistance As Integer = 10 'Distance of the ruler title from the printed area
  Private CornerCoordDistance As Integer = 2 'Distance of the corner coordinates from the printed area

  ''' <summary>
  ''' In Prepare these cap the page bounds, swapped for landscape, so larger paper still gets an
  ''' A4-sized map frame.
  ''' </summary>
  Private PrintMaxWidth As Integer = 827 'Max. A4 width (1/100 inch)
  Private PrintMaxHeight As Integer = 1169 'Max. A4 height (1/100 inch)

  ''' <summary>
  ''' WithEvents ties the PrintPage event of whatever document is held here to p_PrintDoc_PrintPage,
  ''' including one assigned through the PrintDoc property.
  ''' </summary>
  Private WithEvents p_PrintDoc As PrintDocument = Nothing
  '#End Region

  Private m_PrintCounter As Integer = 0
  ''' <summary>
  ''' Number of pages the run emits: the visible page areas plus one for a title page. Print and
  ''' PrintPreview set it, and the PrintPage handler compares it with m_PrintCounter to end the run.
  ''' </summary>
  Private m_PagesCount As Integer = 0
  Private m_PrintToEdge As Boolean = False
  Private m_PunchMarks As Boolean = False
  Private m_CornerCoordinates As Boolean = False
  ''' <summary>
  ''' Scale denominator; Prepare multiplies the ground size of one hundredth of an inch by it, and
  ''' the ruler title prints it.
  ''' </summary>
  Private m_MapScale As Double = 0.0R
  Private m_PrintSelection As Boolean = False
  ''' <summary>
  ''' Map objects to print when m_PrintSelection is set; AddPrintPages reads it and casts every item
  ''' to cMapObject.
  ''' </summary>
  Private m_Selection As ArrayList = Nothing
  Private m_PrintGroup As cGroup = Nothing
  Private m_PrintLayer As cLayer = Nothing
  ''' <summary>
  ''' Width and height of the map frame in hundredths of an inch once Prepare has capped them and
  ''' removed the margins; they also size the vector bitmap in DrawScene.
  ''' </summary>
  Private m_PrintAreaWidth As Integer = 0
  Private m_PrintAreaHeight As Integer = 0
  ''' <summary>
  ''' Map coordinate units covered by one print unit; it sets page extents in CalculateMapArea and
  ''' the drawing scale in DrawScene.
  ''' </summary>
  Private m_MapMeterPerPix As Double = 0.0R
  ''' <summary>
  ''' Vertical zoom correction captured by ApplyZoomCorrection; AddPage, Print and PrintPreview put
  ''' it on the screen while they work and then restore the screen's own value.
  ''' </summary>
  Private m_ZoomCorrectionYXfer As Double = 0.0R
  ''' <summary>
  ''' Frame offsets from the page corner: the margin fields, or zero when printing to the edge. Only
  ''' left and top place the frame; all four shrink the print area.
  ''' </summary>
  Private m_PrintLeft As Integer = 0
  Private m_PrintTop As Integer = 0
  Private m_PrintRight As Integer = 0
  Private m_PrintBottom As Integer = 0
  Private m_Maps As ArrayList = Nothing
  ''' <summary>
  ''' Oversampling factor for raster maps: DrawScene renders them at this multiple of the print area
  ''' and the PrintPage handler draws the result back at print size.
  ''' </summary>
  Private m_MapQuality As Integer = 2
  Private m_MapObjectsMoveAllPages As Boolean = False
  ''' <summary>
  ''' Visible page areas in layer order, rebuilt by Print and PrintPreview and released after them;
  ''' the PrintPage handler indexes it by the page counter.
  ''' </summary>
  Private m_PreviewAreas As ArrayList
  ''' <summary>
  ''' Running number given to pages as AddMapObjectsPerPage accepts them; Prepare resets it.
  ''' </summary>
  Private m_AreaIndex As Integer = 0
  ''' <summary>
  ''' True while the preview dialog renders; the PrintPage handler then skips the hard-margin
  ''' offset.
  ''' </summary>
  Private m_PreviewMode As Boolean = False
  Private m_PrintTitlePage As Boolean = False
  Private m_TitlePageText As String = ""
  Private m_TitlePageFont As Font = Nothing
  Private m_PageHeaderText As String = ""
  Private m_PageFooterText As String = ""
  ''' <summary>
  ''' Number of sharpening passes applied to each rendered page; zero skips sharpening.
  ''' </summary>
  Private m_MapSharpen As Integer = 0
  ''' <summary>
  ''' When set, a selection gets every page of the grid over its joint bounds instead of only the
  ''' pages its objects touch.
  ''' </summary>
  Private m_PagePerBounds As Boolean = False
  Private m_ReliefShading As Double = 0.0R


  ''' <summary>
  ''' Creates the document and a plot group holding one layer for the page areas. The group goes
  ''' into the application groups with AppGroupPrint off, so the page frames show on screen, but
  ''' DrawScene, which draws only application groups with AppGroupPrint on, leaves them off the
  ''' printed map.
  ''' </summary>
  Public Sub New(ByVal Name As String)

    '#Region "Create print document and root plot group"
    p_PrintDoc = New PrintDocument
    p_PrintDoc.DocumentName = Name

    m_PrintGroup = New cGroup
    m_PrintGroup.Name = goPublic.GetLanguageValue(904, "", "", "", "", "", "", "") 'Plot
    m_PrintGroup.Tag = "plot"
    m_PrintGroup.Animated = False
    m_PrintGroup.AppGroupPrint = False
    goPublic.AppGroups.Add(m_PrintGroup)

    m_PrintLayer = New cLayer
    m_PrintLayer.Name = goPublic.GetLanguageValue(904, "", "", "", "", "", "", "") 'Plot
    m_PrintLayer.Tag = "plotLayer"
    m_PrintGroup.Layers.Add(m_PrintLayer)
    '#End Region

    m_Maps = New ArrayList

  End Sub

  ''' <summary>
  ''' Disposes the print document and takes the plot group out of the application groups, so the
  ''' page frames vanish on the next redraw; RedrawScr asks for that redraw right away.
  ''' </summary>
  Public Sub Dispose(ByVal RedrawScr As Boolean)
    If p_PrintDoc IsNot Nothing Then
      p_PrintDoc.Dispose()
    End If

    goPublic.AppGroups.Remove(m_PrintGroup)

    If RedrawScr = True Then
      goPublic.RedrawScreen(False, True, True, False, True)
    End If
  End Sub

  ''' <summary>
  ''' Fixes the print area and the map scale, then fills the plot layer with the first pages.
  ''' MapScale, PrintToEdge and the selection settings must be set before this call, since it is the
  ''' only place that reads them for page geometry.
  ''' </summary>
  Public Sub Prepare()
    frmMain.Cursor = Cursors.WaitCursor
    goPublic.SetInfoText(goPublic.GetLanguageValue(900, "", "", "", "", "", "", ""), False)

    ' Bounds is in hundredths of an inch. Example: portrait paper of 850 x 1100 is capped to 827 x
    ' 1100 and, with the 100 margins on each side, leaves 627 x 900 for the frame.
    m_PrintAreaWidth = p_PrintDoc.DefaultPageSettings.Bounds.Width
    m_PrintAreaHeight = p_PrintDoc.DefaultPageSettings.Bounds.Height

    If p_PrintDoc.DefaultPageSettings.Landscape = False Then
      If m_PrintAreaWidth > PrintMaxWidth Then
        m_PrintAreaWidth = PrintMaxWidth
      End If
      If m_PrintAreaHeight > PrintMaxHeight Then
        m_PrintAreaHeight = PrintMaxHeight
      End If
    Else
      ' Landscape swaps the caps, so the long side may reach 1169 and the short side 827.
      If m_PrintAreaWidth > PrintMaxHeight Then
        m_PrintAreaWidth = PrintMaxHeight
      End If
      If m_PrintAreaHeight > PrintMaxWidth Then
        m_PrintAreaHeight = PrintMaxWidth
      End If
    End If

    ' Printing to the edge drops the margins, so the frame takes the whole capped page.
    If m_PrintToEdge = True Then
      m_PrintLeft = 0
      m_PrintTop = 0
      m_PrintRight = 0
      m_PrintBottom = 0
    Else
      m_PrintLeft = PrintAreaMargin_Left
      m_PrintTop = PrintAreaMargin_Top
      m_PrintRight = PrintAreaMargin_Right
      m_PrintBottom = PrintAreaMargin_Bottom
    End If

    'm_PrintAreaWidth: Nutzgrösse in x-Richtung (bedruckbarer Bereich)
    'm_PrintAreaHeight: Nutzgrösse in y-Richtung (bedruckbarer Bereich)

    m_PrintAreaWidth = m_PrintAreaWidth - (m_PrintLeft + m_PrintRight)
    m_PrintAreaHeight = m_PrintAreaHeight - (m_PrintTop + m_PrintBottom)

    ' The area size cancels out, so each of these is 0.0254 / 100 = 0.000254 m, one hundredth of
    ' an inch in meters, and their average keeps that value.
    Dim meterPerPixDisplayX As Double = ((m_PrintAreaWidth / 100) * 0.0254) / m_PrintAreaWidth
    Dim meterPerPixDisplayY As Double = ((m_PrintAreaHeight / 100) * 0.0254) / m_PrintAreaHeight
    Dim meterPerPixDisplay As Double = (meterPerPixDisplayX + meterPerPixDisplayY) / 2
    ' Ground meters per print unit. Example: scale 25000 gives 0.000254 * 25000 = 6.35 m.
    Dim meterPerPixPrint As Double = meterPerPixDisplay * m_MapScale

    Dim cellSizeX As Double = -1
    Dim cellSizeY As Double = -1
    ' Meters per screen pixel for the current view, from the screen's extent and pixel size.
    Dim meterPerPixMapX As Double = goPublic.CalculateMetersPerPixel(goPublic.MapScreen.ZoomFactor, _
                                                                   goPublic.MapScreen.CrdSysId, _
                                                                   goPublic.MapScreen.X1, _
                                                                   goPublic.MapScreen.Y1, _
                                                                   goPublic.MapScreen.X2, _
                                                                   goPublic.MapScreen.Y2, _
                                                                   CInt(goPublic.MapScreen.Xpix), _
                                                                   CInt(goPublic.MapScreen.Ypix), _
                                                                   cellSizeX, _
                                                                   cellSizeY)

    ' Scales the print meters per unit by the screen's ratio of ZoomFactor to meters per pixel,
    ' which turns it into map units per print unit.
    m_MapMeterPerPix = goPublic.MapScreen.ZoomFactor / meterPerPixMapX * meterPerPixPrint

    ' Page numbering restarts at 1 on every Prepare.
    m_AreaIndex = 0
    If m_PrintSelection = False Then
      'Add first new page to map bounds object ...
      Call ApplyZoomCorrection(goPublic.MapScreen.Xc, goPublic.MapScreen.Yc)
      m_AreaIndex = m_AreaIndex + 1

      ' Without a selection the single page is centred on the screen centre and numbered 1.
      Dim newMapArea As cArea = CalculateMapArea(goPublic.MapScreen.Xc, goPublic.MapScreen.Yc, m_AreaIndex)

      m_PrintLayer.MapObjects.Add(newMapArea)
    Else
      'Add pages for the selection ...
      Call AddPrintPages()
    End If
    ' The screen gets its own correction back; the page geometry already holds the print one, and
    ' m_ZoomCorrectionYXfer keeps it.
    goPublic.ResetZoomCorrectionY()

    goPublic.RedrawScreen(False, True, True, False, True) 'Recalc Dimensions since m_PrintLayer may contain new objects...
    goPublic.SetInfoText("", True) 'Default Statusleistentext wird hergestellt...
    frmMain.Cursor = Cursors.Default
  End Sub

  ''' <summary>
  ''' Adds one more page centred on the current screen centre, using the zoom correction captured by
  ''' Prepare, and returns its index in the plot layer. Its number is the layer count plus one,
  ''' which matches the numbering RemovePage restores.
  ''' </summary>
  Public Function AddPage() As Integer
    Dim tmpZoomCorrY As Double = goPublic.MapScreen.ZoomCorrectionY
    ' The swap makes CalculateMapArea size the page height with the print correction rather than
    ' whatever the screen holds now.
    goPublic.MapScreen.ZoomCorrectionY = m_ZoomCorrectionYXfer

    Dim newMapArea As cArea = CalculateMapArea(goPublic.MapScreen.Xc, goPublic.MapScreen.Yc, m_PrintLayer.MapObjects.Count + 1)

    Dim newPageIndex As Integer
    newPageIndex = m_PrintLayer.MapObjects.Add(newMapArea)

    goPublic.MapScreen.ZoomCorrectionY = tmpZoomCorrY

    goPublic.RedrawScreen(False, True, True, False, True) 'Recalc Dimensions since m_PrintLayer may contain new objects...

    Return newPageIndex
  End Function

  ''' <summary>
  ''' Index is a position in the plot layer; after removal every page is renamed from its new
  ''' position, so the numbers stay 1 to n without gaps.
  ''' </summary>
  Public Sub RemovePage(ByVal Index As Integer)
    m_PrintLayer.MapObjects.RemoveAt(Index)
    Call RenumerateMapAreas()
    goPublic.RedrawScreen(False, True, True, False, True)
  End Sub

  ''' <summary>
  ''' Builds a page frame as a four-point cArea centred on (Xc, Yc), m_PrintAreaWidth *
  ''' m_MapMeterPerPix wide and m_PrintAreaHeight * m_MapMeterPerPix / ZoomCorrectionY high, with
  ''' the correction read from the screen at call time. The corners run top-left, top-right,
  ''' bottom-right, bottom-left and are named Hex(1) to Hex(4). Callers pass index 0 for grid pages
  ''' and rename them once they are accepted.
  ''' </summary>
  Private Function CalculateMapArea(ByVal Xc As Double, ByVal Yc As Double, ByVal index As Integer) As cArea
    Dim newMapBoundary As New cArea(goPublic.GetLanguageValue(901, "", "", "", "", "", "", "") & Hex(1) & index.ToString, "", True, True, True, True, False, goPublic.GetLanguageValue(1209, "", "", "", "", "", "", ""), 1, Color.Black, 0, "", 4, Color.White, 0, Color.Black, 220, "", Color.Black, True, True)

    '-get boundary points
    Dim Pt As cPoint = Nothing
    ' Example: at 2 map units per print unit and a correction of 1, a 627 x 969 frame spans 1254 x
    ' 1938 map units.
    Dim newX As Double = Xc - ((m_PrintAreaWidth / 2) * m_MapMeterPerPix)
    Dim newY As Double = Yc + ((m_PrintAreaHeight / 2) * (m_MapMeterPerPix / goPublic.MapScreen.ZoomCorrectionY))
    Pt = New cPoint(newX, newY, 0, True)
    Pt.Name = Hex(1)
    newMapBoundary.Points.Add(Pt)

    newX = Xc + ((m_PrintAreaWidth / 2) * m_MapMeterPerPix)
    newY = Yc + ((m_PrintAreaHeight / 2) * (m_MapMeterPerPix / goPublic.MapScreen.ZoomCorrectionY))
    Pt = New cPoint(newX, newY, 0, True)
    Pt.Name = Hex(2)
    newMapBoundary.Points.Add(Pt)

    newX = Xc + ((m_PrintAreaWidth / 2) * m_MapMeterPerPix)
    newY = Yc - ((m_PrintAreaHeight / 2) * (m_MapMeterPerPix / goPublic.MapScreen.ZoomCorrectionY))
    Pt = New cPoint(newX, newY, 0, True)
    Pt.Name = Hex(3)
    newMapBoundary.Points.Add(Pt)

    newX = Xc - ((m_PrintAreaWidth / 2) * m_MapMeterPerPix)
    newY = Yc - ((m_PrintAreaHeight / 2) * (m_MapMeterPerPix / goPublic.MapScreen.ZoomCorrectionY))
    Pt = New cPoint(newX, newY, 0, True)
    Pt.Name = Hex(4)
    newMapBoundary.Points.Add(Pt)

    ' Bounds, which IsPointOnPage, DrawScene and PrintCornerCoord read later, is prepared here
    ' from the four corners.
    newMapBoundary.PrepareBounds()

    Return newMapBoundary
  End Function

  ''' <summary>
  ''' Turns the selection into pages in one of three ways: the joint grid when the first item is a
  ''' cArea, the joint grid when PagesFromBounds is set, or one grid per object otherwise. Each way
  ''' builds the grid with CalculatePrintPages and lets AddMapObjectsPerPage decide which grid pages
  ''' join the plot layer.
  ''' </summary>
  Private Sub AddPrintPages()
    If m_Selection.Count < 1 Then Exit Sub

    ' Only the first item's type decides. If it is a cArea, the whole selection is printed from
    ' its joint bounds (every page of the grid) and the rules below are skipped. Types are matched
    ' by name, so subclasses fall through.
    Select Case m_Selection.Item(0).GetType.Name
      Case GetType(cArea).Name
        Dim aBounds As cMapObject.sBounds = New cMapObject.sBounds
        ' The bounds are taken over the points of all the selected objects.
        Dim aPoints As New ArrayList
        For Each aMapObj As cMapObject In m_Selection : aPoints.AddRange(aMapObj.Points) : Next
        'Set new boundaries...
        goPublic.MapObjectTools.ResetBounds(aBounds)
        goPublic.MapObjectTools.PrepareBounds(aBounds, aPoints)

        Dim selectionPages As ArrayList = CalculatePrintPages(aBounds.LocalX_Min, aBounds.LocalX_Max, aBounds.LocalY_Min, aBounds.LocalY_Max)
        ' Passing True as the last argument makes AddMapObjectsPerPage keep every grid page.
        AddMapObjectsPerPage(selectionPages, aPoints, False, True)
        Exit Sub
    End Select

    ' Segmented objects contribute the points of their segments, others their own points; every
    ' page of the joint grid is then kept because m_PagePerBounds is set.
    If m_PagePerBounds = True Then
      'Pages per selection bounds...
      Dim pointValues As New ArrayList
      For Each mapObj As cMapObject In m_Selection
        If mapObj.HasSegments = True Then
          For Each segment As cMapObject In mapObj.Segments
            pointValues.AddRange(segment.Points)
          Next segment
        Else
          pointValues.AddRange(mapObj.Points)
        End If
      Next mapObj

      Dim selBounds As New cMapObject.sBounds
      goPublic.MapObjectTools.ResetBounds(selBounds)

      goPublic.MapObjectTools.PrepareBounds(selBounds, pointValues)

      Dim selPages As ArrayList = CalculatePrintPages(selBounds.LocalX_Min, selBounds.LocalX_Max, selBounds.LocalY_Min, selBounds.LocalY_Max)
      AddMapObjectsPerPage(selPages, pointValues, False, False)
    Else
      ' Each object gets its own grid and filter, so objects that lie close together can each add
      ' a page over the same ground.
      For Each MapObj As cMapObject In m_Selection
        Select Case MapObj.GetType.Name
          ' A point keeps only the grid pages that contain one of its points.
          Case GetType(cPoint).Name
            Dim selPages As ArrayList = CalculatePrintPages(MapObj.Bounds.LocalX_Min, MapObj.Bounds.LocalX_Max, MapObj.Bounds.LocalY_Min, MapObj.Bounds.LocalY_Max)
            AddMapObjectsPerPage(selPages, MapObj.Points, False, False)
          ' A cLine goes in with the last flag set, so its whole grid is kept.
          Case GetType(cLine).Name
            Dim selPages As ArrayList = CalculatePrintPages(MapObj.Bounds.LocalX_Min, MapObj.Bounds.LocalX_Max, MapObj.Bounds.LocalY_Min, MapObj.Bounds.LocalY_Max)
            AddMapObjectsPerPage(selPages, MapObj.Points, False, True)
          ' Other types are traced along their point chain in 10 m steps; segmented ones are
          ' traced per segment, each with its own grid.
          Case Else
            If MapObj.HasSegments = False Then
              Dim selPages As ArrayList = CalculatePrintPages(MapObj.Bounds.LocalX_Min, MapObj.Bounds.LocalX_Max, MapObj.Bounds.LocalY_Min, MapObj.Bounds.LocalY_Max)
              AddMapObjectsPerPage(selPages, MapObj.Points, True, False)
            Else
              For Each segment As cMapObject In MapObj.Segments
                Dim selPages As ArrayList = CalculatePrintPages(segment.Bounds.LocalX_Min, segment.Bounds.LocalX_Max, segment.Bounds.LocalY_Min, segment.Bounds.LocalY_Max)
                AddMapObjectsPerPage(selPages, segment.Points, True, False)
              Next segment
            End If

        End Select
      Next MapObj
    End If
  End Sub


  ''' <summary>
  ''' Tiles the box from (FromX, FromY) to (ToX, ToY), widened on each side by 100 print units of
  ''' map distance, with page-sized cells, rows from the top down and columns left to right.
  ''' Example: for a single point with a 627-unit-wide page the padded box is 200 units across,
  ''' under one step, so the loop runs once and gives one column.
  ''' </summary>
  Private Function CalculatePrintPages(ByVal FromX As Double, ByVal ToX As Double, ByVal FromY As Double, ByVal ToY As Double) As ArrayList
    'Calculate pages for specified map area
    Call ApplyZoomCorrection((FromX + ToX) / 2, (FromY + ToY) / 2)

    ' The zoom correction for the box centre is set just before this, because the row height here
    ' reads it.
    Dim subsetDx As Double = m_PrintAreaWidth * m_MapMeterPerPix
    Dim subsetDy As Double = m_PrintAreaHeight * (m_MapMeterPerPix / goPublic.MapScreen.ZoomCorrectionY)
    Dim nObjZ As Integer = 100 'Add additional pages before/behind selection bounds...
    Dim nXmin As Double = FromX - (m_MapMeterPerPix * nObjZ)
    Dim nXmax As Double = ToX + (m_MapMeterPerPix * nObjZ)
    Dim nYmin As Double = FromY - ((m_MapMeterPerPix / goPublic.MapScreen.ZoomCorrectionY) * nObjZ)
    Dim nYmax As Double = ToY + ((m_MapMeterPerPix / goPublic.MapScreen.ZoomCorrectionY) * nObjZ)
    Dim retPages As New ArrayList

    Dim newY As Double
    ' Cells start at the top-left corner of the padded box; each centre lies half a step right of
    ' and below its corner, and the last row or column may reach past nYmin or nXmax.
    For newY = nYmax To nYmin Step -subsetDy
      Dim newX As Double
      For newX = nXmin To nXmax Step subsetDx
        retPages.Add(CalculateMapArea(newX + (subsetDx / 2), newY - (subsetDy / 2), 0))
      Next newX
    Next newY

    Return retPages
  End Function

  ''' <summary>
  ''' Runs the screen's vertical zoom correction for a page of print area size centred at (Xc, Yc),
  ''' then copies the screen's ZoomCorrectionY into m_ZoomCorrectionYXfer for later AddPage, Print
  ''' and PrintPreview calls. CalculateMapArea and CalculatePrintPages read the screen value right
  ''' after this call.
  ''' </summary>
  Private Sub ApplyZoomCorrection(ByVal Xc As Double, ByVal Yc As Double)
    goPublic.CalculateZoomCorrectionY(goPublic.MapScreen.CrdSysId, _
                                  m_MapMeterPerPix, _
                                  Xc, Yc, _
                                  m_PrintAreaWidth, _
                                  m_PrintAreaHeight)
    m_ZoomCorrectionYXfer = goPublic.MapScreen.ZoomCorrectionY
  End Sub

  ''' <summary>
  ''' Moves pages from a candidate grid into the plot layer, giving each the next m_AreaIndex
  ''' number. With m_PagePerBounds or isArrow every page is taken; otherwise only pages hit by a
  ''' point, or by a sample along the point chain when isLine is set. MapObjs must hold cPoint
  ''' items, since both filters cast them.
  ''' </summary>
  Private Sub AddMapObjectsPerPage(ByVal pages As ArrayList, ByVal MapObjs As ArrayList, ByVal isLine As Boolean, ByVal isArrow As Boolean)
    If m_PagePerBounds = True Or isArrow = True Then
      For Each Page As cArea In pages
        m_AreaIndex = m_AreaIndex + 1
        Page.Name = goPublic.GetLanguageValue(901, "", "", "", "", "", "", "") & Hex(1) & m_AreaIndex.ToString
        m_PrintLayer.MapObjects.Add(Page)
      Next Page
    Else
      If isLine = False Then
        For Each MapObj As cPoint In MapObjs
          For Each Page As cArea In pages
            ' The first page that contains the point is taken and removed from the candidates, so
            ' no page is added twice; Exit For leaves before the changed list is enumerated again,
            ' which an ArrayList enumerator would reject.
            If IsPointOnPage(MapObj, Page) = True Then
              m_AreaIndex = m_AreaIndex + 1
              Page.Name = goPublic.GetLanguageValue(901, "", "", "", "", "", "", "") & Hex(1) & m_AreaIndex.ToString
              m_PrintLayer.MapObjects.Add(Page)
              pages.Remove(Page)
              Exit For
            End If
          Next Page
        Next MapObj
      Else
        '-create tmp points per line
        If isLine = True And MapObjs.Count > 0 Then
          Dim cntr As Integer
          ' Pairs consecutive points; a list with a single point has no pairs and adds nothing.
          For cntr = 0 To MapObjs.Count - 2
            Dim cpt As cPoint = CType(MapObjs(cntr), cPoint)
            Dim npt As cPoint = CType(MapObjs(cntr + 1), cPoint)
            Dim dist As Double = goPublic.CalculateDistanceWgs(cpt.Longitude, cpt.Latitude, npt.Longitude, npt.Latitude)
            Dim bear As Double = goPublic.CalculateBearingWgs(cpt.Longitude, cpt.Latitude, npt.Longitude, npt.Latitude, False)

            Dim i As Double
            ' Samples start 1 m after each vertex and step 10 m while not past dist. Example: a 25
            ' m segment is sampled at 1, 11 and 21 m; a segment under 1 m gets no sample, and the
            ' vertices themselves are never tested.
            For i = 1 To dist Step 10 '10 meters step...
              Dim nLon As Double
              Dim nLat As Double
              ' Distance and bearing come from WGS longitude and latitude, so the step is in
              ' ground meters whatever the map's coordinate system.
              goPublic.CalculateLonLatFromDistBearing(cpt.Longitude, cpt.Latitude, bear, i, nLon, nLat)
              Dim newPt As New cPoint(nLon, nLat, False)

              For Each Page As cArea In pages
                If IsPointOnPage(newPt, Page) = True Then
                  m_AreaIndex = m_AreaIndex + 1
                  Page.Name = goPublic.GetLanguageValue(901, "", "", "", "", "", "", "") & Hex(1) & m_AreaIndex.ToString
                  m_PrintLayer.MapObjects.Add(Page)
                  pages.Remove(Page)
                  Exit For
                End If
              Next Page

            Next i
          Next cntr
        End If
      End If
    End If
  End Sub

  ''' <summary>
  ''' Strict comparisons against the page bounds in local coordinates: a point exactly on an edge
  ''' counts for neither neighbouring page.
  ''' </summary>
  Private Function IsPointOnPage(ByVal Point As cPoint, ByVal Page As cArea) As Boolean
    If Point.LocalX > Page.Bounds.LocalX_Min And _
        Point.LocalX < Page.Bounds.LocalX_Max And _
        Point.LocalY > Page.Bounds.LocalY_Min And _
        Point.LocalY < Page.Bounds.LocalY_Max Then
      Return True
    Else
      Return False
    End If
  End Function

  ''' <summary>
  ''' Renames every page from its list position, 1 to n; all items are cast to cArea, so the plot
  ''' layer must hold only pages.
  ''' </summary>
  Private Sub RenumerateMapAreas()
    Dim newMapBoundary As cArea = Nothing
    For i As Integer = 0 To m_PrintLayer.MapObjects.Count - 1
      newMapBoundary = CType(m_PrintLayer.MapObjects(i), cArea)
      newMapBoundary.Name = goPublic.GetLanguageValue(901, "", "", "", "", "", "", "") & Hex(1) & (i + 1).ToString
    Next i
  End Sub

  ''' <summary>
  ''' Prints the visible pages through the document's controller. Only pages with Visible set are
  ''' counted and kept in m_PreviewAreas, in layer order, and a title page adds one to the count.
  ''' The screen's zoom correction is swapped for the print one around the run and restored
  ''' afterwards.
  ''' </summary>
  Public Sub Print()
    frmMain.Cursor = Cursors.WaitCursor
    goPublic.SetInfoText(goPublic.GetLanguageValue(890, "", "", "", "", "", "", ""), False)
    goPublic.ResetTileBuffers()
    Dim tmpZoomCorrY As Double = goPublic.MapScreen.ZoomCorrectionY
    goPublic.MapScreen.ZoomCorrectionY = m_ZoomCorrectionYXfer
    m_PreviewAreas = New ArrayList
    m_PagesCount = 0
    '-determine page count
    Dim ma As cArea = Nothing
    For i As Integer = 0 To m_PrintLayer.MapObjects.Count - 1
      ma = CType(m_PrintLayer.MapObjects(i), cArea)
      If ma.Visible = True Then
        m_PreviewAreas.Add(ma)
        m_PagesCount = m_PagesCount + 1
      End If
    Next i
    ' Example: three visible pages and a title page give a count of 4.
    If m_PrintTitlePage = True Then m_PagesCount = m_PagesCount + 1
    ' A print started from the open preview goes to the printer, not to the preview's controller.
    If m_PreviewMode Then p_PrintDoc.PrintController = m_OwnPrintController
    m_PreviewMode = False
    ' The counter must start at zero because the PrintPage handler picks each page from it.
    m_PrintCounter = 0
    ' Print returns once the PrintPage handler has reported that no pages remain.
    p_PrintDoc.Print()

    ' The page list is dropped after the run; a new run needs Print or PrintPreview to rebuild it.
    If Not (m_PreviewAreas Is Nothing) Then
      m_PreviewAreas.Clear()
      m_PreviewAreas = Nothing
    End If
    goPublic.ClearMemory("cPrintDocument.Print")
    goPublic.MapScreen.ZoomCorrectionY = tmpZoomCorrY
    goPublic.SetInfoText("", True) 'Default Statusleistentext wird hergestellt...
    frmMain.Cursor = Cursors.Default
  End Sub

  ''' <summary>
  ''' Builds the same page list as Print, then shows it in a modal preview dialog bound to this
  ''' document. PrintSource hands the dialog this object, and m_PreviewMode tells the PrintPage
  ''' handler to skip the hard-margin offset.
  ''' </summary>
  Public Sub PrintPreview(ByVal Owner As Form)
    frmMain.Cursor = Cursors.WaitCursor
    goPublic.SetInfoText(goPublic.GetLanguageValue(905, "", "", "", "", "", "", ""), False)
    goPublic.ResetTileBuffers()

    Dim tmpZoomCorrY As Double = goPublic.MapScreen.ZoomCorrectionY
    goPublic.MapScreen.ZoomCorrectionY = m_ZoomCorrectionYXfer

    m_PreviewAreas = New ArrayList
    m_PagesCount = 0

    '-determine page count
    Dim ma As cArea = Nothing
    For i As Integer = 0 To m_PrintLayer.MapObjects.Count - 1
      ma = CType(m_PrintLayer.MapObjects(i), cArea)
      If ma.Visible = True Then
        m_PreviewAreas.Add(ma)
        m_PagesCount = m_PagesCount + 1
      End If
    Next i
    If m_PrintTitlePage = True Then m_PagesCount = m_PagesCount + 1

    m_PrintCounter = 0

    m_PreviewMode = True
    Dim newPreview As New frmPrintPreview
    newPreview.PrintSource = Me
    newPreview.PagesCount = m_PagesCount
    ' The preview control sets its own controller on the document; the document's own comes back after.
    m_OwnPrintController = p_PrintDoc.PrintController
    newPreview.ctrlPreview.Document = p_PrintDoc
    goPublic.SetInfoText("", True) 'Default Statusleistentext wird hergestellt...
    frmMain.Cursor = Cursors.Default
    ' ShowDialog blocks until the dialog closes; the controller, page list and screen correction
    ' are restored only after that.
    newPreview.ShowDialog(Owner)
    p_PrintDoc.PrintController = m_OwnPrintController
    newPreview.Dispose()
    newPreview = Nothing

    If Not (m_PreviewAreas Is Nothing) Then
      m_PreviewAreas.Clear()
      m_PreviewAreas = Nothing
    End If
    goPublic.ClearMemory("cPrintDocument.PrintPreview")
    goPublic.MapScreen.ZoomCorrectionY = tmpZoomCorrY
  End Sub

  ''' <summary>
  ''' Draws one page per call. Call 1 is the title page when one is requested; every other call
  ''' takes the next visible page, whose map scene is rendered, sharpened if requested and stretched
  ''' into the frame, then overlaid with texts and marks. A title page gets none of those overlays.
  ''' </summary>
  Private Sub p_PrintDoc_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles p_PrintDoc.PrintPage
    'Hinweis: Die Kartenausgabe wird aus DrawScene via AddMap gesteuert...

    m_PrintCounter = m_PrintCounter + 1
    Dim X1 As Single
    Dim Y1 As Single
    ' On a printer the Graphics origin sits at the hard margin, so that margin is subtracted to
    ' keep the frame at m_PrintLeft, m_PrintTop from the paper edge; in preview the origin is the
    ' page corner.
    If m_PreviewMode = False Then
      X1 = m_PrintLeft - e.PageSettings.HardMarginX
      Y1 = m_PrintTop - e.PageSettings.HardMarginY
    Else
      X1 = m_PrintLeft
      Y1 = m_PrintTop
    End If

    Dim mapA As cArea = Nothing
    ' With a title page the list index is counter - 2, since call 1 is the title; without it,
    ' counter - 1. Example: a count of 4 with a title prints the title, then indexes 0, 1 and 2.
    If m_PrintTitlePage = True Then
      If m_PrintCounter = 1 Then
        'Print title page only without margin lines...
        Call DrawTitlePage(e.Graphics, X1, Y1, m_PrintAreaWidth, m_PrintAreaHeight)
        Call PrintScriptText(e.Graphics, X1, Y1)
      Else
        'Print pages with margin regions...
        mapA = CType(m_PreviewAreas.Item(m_PrintCounter - 2), cArea)
      End If
    Else
      'Print pages with margin regions...
      mapA = CType(m_PreviewAreas.Item(m_PrintCounter - 1), cArea)
    End If

    If mapA Is Nothing = False Then
      Dim mapB As Bitmap = DrawScene(mapA)

      ' The scene bitmap is handed to PTwix and disposed; after the passes a new bitmap is fetched
      ' back from PTwix and drawn instead.
      If m_MapSharpen > 0 Then
        goPublic.PTwix.SetImage(mapB)
        mapB.Dispose()
        mapB = Nothing

        Dim cnt As Integer
        For cnt = 1 To m_MapSharpen
          goPublic.PTwix.Sharpen(False) 'Brightness=false
        Next cnt

        mapB = goPublic.PTwix.GetBitmap
      End If

      ' The bitmap is m_MapQuality times the frame size, so this draw scales it down. Example: a
      ' 627 x 969 frame at quality 2 is rendered at 1254 x 1938 pixels.
      e.Graphics.DrawImage(mapB, X1, Y1, m_PrintAreaWidth, m_PrintAreaHeight)
      e.Graphics.DrawRectangle(New Pen(Color.Black, 1), X1, Y1, m_PrintAreaWidth, m_PrintAreaHeight)

      If m_PrintToEdge = False Then
        Call PrintScriptText(e.Graphics, X1, Y1)
      End If

      Call PrintOSiLogo(e.Graphics, X1, Y1)
      Call PrintTitle(e.Graphics, X1, Y1)
      Call PrintFooter(e.Graphics, X1, Y1)
      If m_CornerCoordinates = True Then
        Call PrintCornerCoord(e.Graphics, mapA, X1, Y1)
      End If

      ' Crop marks, punch marks and the page number sit outside the frame and are left out when
      ' printing to the edge.
      If m_PrintToEdge = False Then
        Call PrintLimitLines(e.Graphics, X1, Y1)
      End If
      If m_PrintToEdge = False And m_PunchMarks = True Then
        Call PrintPunchMarks(e.Graphics)
      End If
      If m_PrintToEdge = False Then
        Call PrintPageNumber(e.Graphics, X1, Y1)
      End If

      mapB.Dispose()
      mapB = Nothing
    End If

    ' The run ends once the counter reaches the count set by Print or PrintPreview.
    If m_PrintCounter < m_PagesCount Then
      e.HasMorePages = True
    Else
      e.HasMorePages = False
    End If
  End Sub

  ''' <summary>
  ''' Renders one page: raster maps into a bitmap at m_MapQuality times the print size, then relief,
  ''' brightness, ruler, grid, groups and plugin drawings into a transparent print-size bitmap that
  ''' is stretched over it. The caller owns and disposes the returned bitmap.
  ''' </summary>
  Private Function DrawScene(ByVal MapObject As cArea) As Bitmap
    'Retrieve bounds for scale...
    Dim cellSizeX As Double = -1
    Dim cellSizeY As Double = -1
    Dim meterPerPix As Double = goPublic.CalculateMetersPerPixel(m_MapMeterPerPix, _
                                                                    goPublic.MapScreen.CrdSysId, _
                                                                    MapObject.Bounds.LocalX_Min, _
                                                                    MapObject.Bounds.LocalY_Min, _
                                                                    MapObject.Bounds.LocalX_Max, _
                                                                    MapObject.Bounds.LocalY_Max, _
                                                                    m_PrintAreaWidth, _
                                                                    m_PrintAreaHeight, _
                                                                    cellSizeX, _
                                                                    cellSizeY)

    ' Premultiplied ARGB, cleared to the map background so areas without map data print in that
    ' colour.
    Dim MapImage As New Bitmap(m_PrintAreaWidth * m_MapQuality, m_PrintAreaHeight * m_MapQuality, Imaging.PixelFormat.Format32bppPArgb)
    Dim graph As Graphics = Graphics.FromImage(MapImage)
    graph.Clear(goPublic.MapScreen.MapBackgroundColor)
    graph.InterpolationMode = goPublic.Settings.MapInterpolation

    '-MapBitmaps...
    Dim aMap As cMap = Nothing
    ' Maps are drawn in the order they were added with AddMap, each at map units per print unit
    ' divided by the quality to match the larger bitmap. Nothing entries, unloaded maps and hidden
    ' maps are skipped.
    For Each aMap In m_Maps
      If Not (aMap Is Nothing) Then
        If goPublic.IsMapLoaded(aMap.Key) = True And aMap.Visible = True Then
          aMap.DrawMap("cPrintDocument.DrawScene", _
                        m_MapMeterPerPix / m_MapQuality, _
                        MapObject.Bounds.LocalX_Min, _
                        MapObject.Bounds.LocalY_Min, _
                        MapObject.Bounds.LocalX_Max, _
                        MapObject.Bounds.LocalY_Max, _
                        m_PrintAreaWidth * m_MapQuality, _
                        m_PrintAreaHeight * m_MapQuality, _
                        graph, True, False, False, 0)
        End If
      End If
    Next aMap
    Dim vecImage As New Bitmap(m_PrintAreaWidth, m_PrintAreaHeight, Imaging.PixelFormat.Format32bppPArgb)
    Dim vecGraph As Graphics = Graphics.FromImage(vecImage)
    vecGraph.Clear(Color.Transparent)
    vecGraph.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit
    ' Relief shading is drawn only for an intensity above zero.
    If m_ReliefShading > 0 Then
      goPublic.DrawShadedRelief(m_MapMeterPerPix, _
                                 MapObject.Bounds.LocalX_Min, MapObject.Bounds.LocalY_Min, _
                                 MapObject.Bounds.LocalX_Max, MapObject.Bounds.LocalY_Max, _
                                 m_PrintAreaWidth, m_PrintAreaHeight, _
                                 vecGraph, m_ReliefShading)
    End If
    goPublic.DrawBrightness(vecGraph, goPublic.MapScreen.MapBrightness, m_PrintAreaWidth, m_PrintAreaHeight)

    If goPublic.MapScreen.MapRulerEnabled = True Then
      goPublic.DrawRuler(m_MapMeterPerPix, _
                             goPublic.MapScreen.CrdSysId, _
                             MapObject.Bounds.LocalX_Min, _
                             MapObject.Bounds.LocalY_Min, _
                             MapObject.Bounds.LocalX_Max, _
                             MapObject.Bounds.LocalY_Max, _
                             m_PrintAreaWidth, _
                             m_PrintAreaHeight, _
                             vecGraph)
    End If

    If goPublic.MapScreen.OSGridEnabled = True Then
      ' Only coordinate systems 800 and 1000 have a grid here; any other id draws none, even with
      ' the grid enabled.
      Select Case goPublic.MapScreen.CrdSysId
        Case 800
          goPublic.DrawOSGrid(m_MapMeterPerPix, _
                               MapObject.Bounds.LocalX_Min, _
                               MapObject.Bounds.LocalY_Min, _
                               MapObject.Bounds.LocalX_Max, _
                               MapObject.Bounds.LocalY_Max, _
                               m_PrintAreaWidth, _
                               m_PrintAreaHeight, _
                               vecGraph)
        Case 1000
          goPublic.DrawOSiGrid(m_MapMeterPerPix, _
                                 MapObject.Bounds.LocalX_Min, _
                                 MapObject.Bounds.LocalY_Min, _
                                 MapObject.Bounds.LocalX_Max, _
                                 MapObject.Bounds.LocalY_Max, _
                                 m_PrintAreaWidth, _
                                 m_PrintAreaHeight, _
                                 vecGraph)
      End Select
    End If

    vecGraph.SmoothingMode = goPublic.Settings.Layers1Smoothing

    '-Groups + AppGroups (not animated)
    Dim aGroup As cGroup = Nothing

    ' Groups that are not animated come first, then application groups flagged for print, then the
    ' animated ones in the same two passes, so animated content lies on top. The plot group has
    ' AppGroupPrint off, so page frames never reach the print.
    For i As Integer = 0 To goPublic.Groups.Count - 1
      aGroup = CType(goPublic.Groups.Item(i), cGroup)
      If aGroup.Animated = False Then
        aGroup.Draw(m_MapMeterPerPix, _
                     MapObject.Bounds.LocalX_Min, _
                     MapObject.Bounds.LocalY_Min, _
                     MapObject.Bounds.LocalX_Max, _
                     MapObject.Bounds.LocalY_Max, _
                     m_PrintAreaWidth, _
                     m_PrintAreaHeight, _
                     vecGraph)
      End If
    Next i

    For i As Integer = 0 To goPublic.AppGroups.Count - 1
      aGroup = CType(goPublic.AppGroups.Item(i), cGroup)
      If aGroup.AppGroupPrint = True And aGroup.Animated = False Then
        aGroup.Draw(m_MapMeterPerPix, _
                     MapObject.Bounds.LocalX_Min, _
                     MapObject.Bounds.LocalY_Min, _
                     MapObject.Bounds.LocalX_Max, _
                     MapObject.Bounds.LocalY_Max, _
                     m_PrintAreaWidth, _
                     m_PrintAreaHeight, _
                     vecGraph)
      End If
    Next i

    ' Animated content gets its own smoothing mode from the settings.
    vecGraph.SmoothingMode = goPublic.Settings.Layers2Smoothing
    '-Groups + AppGroups (animated)
    For i As Integer = 0 To goPublic.Groups.Count - 1
      aGroup = CType(goPublic.Groups.Item(i), cGroup)
      If aGroup.Animated = True Then
        aGroup.Draw(m_MapMeterPerPix, _
                     MapObject.Bounds.LocalX_Min, _
                     MapObject.Bounds.LocalY_Min, _
                     MapObject.Bounds.LocalX_Max, _
                     MapObject.Bounds.LocalY_Max, _
                     m_PrintAreaWidth, _
                     m_PrintAreaHeight, _
                     vecGraph)
      End If
    Next i

    For i As Integer = 0 To goPublic.AppGroups.Count - 1
      aGroup = CType(goPublic.AppGroups.Item(i), cGroup)
      If aGroup.AppGroupPrint = True And aGroup.Animated = True Then
        aGroup.Draw(m_MapMeterPerPix, _
                     MapObject.Bounds.LocalX_Min, _
                     MapObject.Bounds.LocalY_Min, _
                     MapObject.Bounds.LocalX_Max, _
                     MapObject.Bounds.LocalY_Max, _
                     m_PrintAreaWidth, _
                     m_PrintAreaHeight, _
                     vecGraph)
      End If
    Next i

    ' Plugin drawings go onto the vector layer last with their own smoothing and receive the
    ' current zoom correction, which Print and PrintPreview have set to the print one.
    vecGraph.SmoothingMode = goPublic.Settings.PluginsSmoothing

    '-Send draw message to plugins... 
    frmMain.SendDrawMessage(m_MapMeterPerPix, _
                            MapObject.Bounds.LocalX_Min, _
                            MapObject.Bounds.LocalY_Min, _
                            MapObject.Bounds.LocalX_Max, _
                            MapObject.Bounds.LocalY_Max, _
                            m_PrintAreaWidth, _
                            m_PrintAreaHeight, _
                            vecGraph, _
                            goPublic.MapScreen.ZoomCorrectionY, _
                            "DrawEmxPluginCmd.cs")

    ' The print-size vector bitmap is stretched to the quality size over the maps, so vector
    ' content stays at print resolution while the maps keep their extra detail.
    graph.DrawImage(vecImage, 0, 0, m_PrintAreaWidth * m_MapQuality, m_PrintAreaHeight * m_MapQuality)

    vecImage.Dispose()
    vecGraph.Dispose()

    graph.Dispose()
    Return MapImage
  End Function

  ''' <summary>
  ''' Centres each line of the title text horizontally in the frame, starting 30 units below its
  ''' top, or 130 when printing to the edge. The line step comes from the height of a fixed sample
  ''' string plus 1, so every line advances by the same amount. m_TitlePageFont must be set before a
  ''' title page is printed.
  ''' </summary>
  Private Sub DrawTitlePage(ByVal g As Graphics, ByVal X1 As Single, ByVal Y1 As Single, ByVal Width As Single, ByVal Height As Single)
    Dim ar() As String = Split(m_TitlePageText, vbNewLine)
    Dim mySize As SizeF = g.MeasureString("XXXX", m_TitlePageFont)
    Dim curYpos As Single = Y1 + 30
    If m_PrintToEdge = True Then curYpos = curYpos + 100

    For Each s As String In ar
      Dim myRowSize As SizeF = g.MeasureString(s, m_TitlePageFont)
      Dim tmpXpos As Single = X1 + (Width / 2) - (myRowSize.Width / 2)
      g.DrawString(s, m_TitlePageFont, Brushes.Black, tmpXpos, curYpos)
      curYpos = curYpos + mySize.Height + 1
    Next s
  End Sub

  ''' <summary>
  ''' Draws the script's print text twice on one row, once left-aligned and once right-aligned: 70
  ''' units above the frame normally, or 30 units inside it and 100 from each side when printing to
  ''' the edge.
  ''' </summary>
  Private Sub PrintScriptText(ByVal g As Graphics, ByVal X1 As Single, ByVal Y1 As Single)
    Dim Fnt As New Font("Arial", 8.0, FontStyle.Regular)
    Dim mySize As SizeF = g.MeasureString(CStr(goPublic.Script.PrintText), Fnt)

    If m_PrintToEdge = True Then
      g.DrawString(CStr(goPublic.Script.PrintText), Fnt, Brushes.Black, X1 + 100, Y1 + 30)
      g.DrawString(CStr(goPublic.Script.PrintText), Fnt, Brushes.Black, X1 - 100 + m_PrintAreaWidth - mySize.Width, Y1 + 30)
    Else
      g.DrawString(CStr(goPublic.Script.PrintText), Fnt, Brushes.Black, X1, Y1 - 70)
      g.DrawString(CStr(goPublic.Script.PrintText), Fnt, Brushes.Black, X1 + m_PrintAreaWidth - mySize.Width, Y1 - 70)
    End If
    Fnt.Dispose()
    Fnt = Nothing
  End Sub

  Private Sub PrintOSiLogo(ByVal g As Graphics, ByVal X1 As Single, ByVal Y1 As Single)
    Dim copyrightText As String = ""
    Dim copyrightImage As Image = Nothing
    For i As Integer = m_Maps.Count - 1 To 0 Step -1
      Dim aMap As cMap = CType(m_Maps(i), cMap)
      If Not (aMap Is Nothing) Then
        If goPublic.IsMapLoaded(aMap.Key) = True And aMap.Visible = True Then
          If aMap.GetCopyright(copyrightText, copyrightImage) = True Then
            If Not (copyrightImage Is Nothing) Then
              If m_PrintToEdge = True Then
                g.DrawImage(copyrightImage, X1 + 30, Y1 + m_PrintAreaHeight - 60)
              Else
                g.DrawImage(copyrightImage, X1, Y1 + m_PrintAreaHeight + 40)
              End If
              Exit For
            End If
          End If
        End If
      End If
    Next i
    If Not (copyrightImage Is Nothing) Then copyrightImage.Dispose()
    copyrightImage = Nothing
  End Sub

  ''' <summary>
  ''' Empty header text prints nothing. Printing to the edge puts the text 30 units inside the
  ''' top-left corner on a white box so it stays readable over the map; otherwise it goes 40 units
  ''' above the frame.
  ''' </summary>
  Private Sub PrintTitle(ByVal g As Graphics, ByVal X1 As Single, ByVal Y1 As Single)
    If m_PageHeaderText = "" Then Exit Sub
    Dim Fnt As New Font("Arial", 8.0, FontStyle.Regular)
    Dim mySize As SizeF = g.MeasureString(m_PageHeaderText, Fnt)
    If m_PrintToEdge = True Then
      g.FillRectangle(Brushes.White, New Rectangle(X1 + 30, Y1 + 30, mySize.Width, mySize.Height))
      g.DrawString(m_PageHeaderText, Fnt, Brushes.Black, X1 + 30, (Y1 + 30))
    Else
      g.DrawString(m_PageHeaderText, Fnt, Brushes.Black, X1, (Y1 - 40))
    End If
    Fnt.Dispose()
    Fnt = Nothing
  End Sub

  ''' <summary>
  ''' Follows the same rules as PrintTitle for the footer: on a white box 80 units above the frame
  ''' bottom when printing to the edge, otherwise 20 units below the frame.
  ''' </summary>
  Private Sub PrintFooter(ByVal g As Graphics, ByVal X1 As Single, ByVal Y1 As Single)
    If m_PageFooterText = "" Then Exit Sub
    Dim Fnt As New Font("Arial", 8.0, FontStyle.Regular)
    Dim mySize As SizeF = g.MeasureString(m_PageFooterText, Fnt)
    If m_PrintToEdge = True Then
      g.FillRectangle(Brushes.White, New Rectangle(X1 + 30, Y1 + m_PrintAreaHeight - 80, mySize.Width, mySize.Height))
      g.DrawString(m_PageFooterText, Fnt, Brushes.Black, X1 + 30, Y1 + m_PrintAreaHeight - 80)
    Else
      g.DrawString(m_PageFooterText, Fnt, Brushes.Black, X1, Y1 + m_PrintAreaHeight + 20)
    End If
    Fnt.Dispose()
    Fnt = Nothing
  End Sub

  ''' <summary>
  ''' Converts the four page corners from the map system to the display system and writes each as
  ''' two values joined by a slash: top-left and top-right use the maximum Y, bottom-left and
  ''' bottom-right the minimum Y. When printing to the edge each label sits 1 unit inside its corner
  ''' on a white box; otherwise it sits outside the frame, CornerCoordDistance away.
  ''' </summary>
  Private Sub PrintCornerCoord(ByVal g As Graphics, ByVal mapObject As cArea, ByVal X1 As Single, ByVal Y1 As Single)
    Dim cn1 As String = ""
    Dim cn2 As String = ""
    goPublic.WorldConverter.DisplayConvert(goPublic.MapScreen.CrdSysId, _
                                  goPublic.MapScreen.DisplayCrdSysId, _
                                  mapObject.Bounds.LocalX_Min, _
                                  mapObject.Bounds.LocalY_Max, _
                                  cn1, cn2)
    Dim s0 As String = cn1 & "   /   " & cn2
    goPublic.WorldConverter.DisplayConvert(goPublic.MapScreen.CrdSysId, _
                                  goPublic.MapScreen.DisplayCrdSysId, _
                                  mapObject.Bounds.LocalX_Max, _
                                  mapObject.Bounds.LocalY_Max, _
                                  cn1, cn2)
    Dim s1 As String = cn1 & "   /   " & cn2
    goPublic.WorldConverter.DisplayConvert(goPublic.MapScreen.CrdSysId, _
                                  goPublic.MapScreen.DisplayCrdSysId, _
                                  mapObject.Bounds.LocalX_Min, _
                                  mapObject.Bounds.LocalY_Min, _
                                  cn1, cn2)
    Dim s2 As String = cn1 & "   /   " & cn2
    goPublic.WorldConverter.DisplayConvert(goPublic.MapScreen.CrdSysId, _
                                  goPublic.MapScreen.DisplayCrdSysId, _
                                  mapObject.Bounds.LocalX_Max, _
                                  mapObject.Bounds.LocalY_Min, _
                                  cn1, cn2)
    Dim s3 As String = cn1 & "   /   " & cn2

    Dim Fnt As New Font("Arial", 5.0, FontStyle.Regular)
    Dim mySize As New SizeF
    mySize = g.MeasureString(s0, Fnt)
    If m_PrintToEdge = True Then
      g.FillRectangle(Brushes.White, New Rectangle(X1 + 1, Y1 + 1, mySize.Width, mySize.Height))
      g.DrawString(s0, Fnt, Brushes.Black, X1 + 1, (Y1 + 1))
    Else
      g.DrawString(s0, Fnt, Brushes.Black, X1 + CornerCoordDistance, Y1 - mySize.Height - CornerCoordDistance)
    End If

    mySize = g.MeasureString(s1, Fnt)
    If m_PrintToEdge = True Then
      g.FillRectangle(Brushes.White, New Rectangle(X1 + m_PrintAreaWidth - mySize.Width - 1, Y1 + 1, mySize.Width, mySize.Height))
      g.DrawString(s1, Fnt, Brushes.Black, X1 + m_PrintAreaWidth - mySize.Width - 1, (Y1 + 1))
    Else
      g.DrawString(s1, Fnt, Brushes.Black, X1 + m_PrintAreaWidth - mySize.Width - CornerCoordDistance, Y1 - mySize.Height - CornerCoordDistance)
    End If

    mySize = g.MeasureString(s2, Fnt)
    If m_PrintToEdge = True Then
      g.FillRectangle(Brushes.White, New Rectangle(X1 + 1, Y1 + m_PrintAreaHeight - mySize.Height - 1, mySize.Width, mySize.Height))
      g.DrawString(s2, Fnt, Brushes.Black, X1 + 1, Y1 + m_PrintAreaHeight - mySize.Height - 1)
    Else
      g.DrawString(s2, Fnt, Brushes.Black, X1 + CornerCoordDistance, Y1 + m_PrintAreaHeight + CornerCoordDistance)
    End If

    mySize = g.MeasureString(s3, Fnt)
    If m_PrintToEdge = True Then
      g.FillRectangle(Brushes.White, New Rectangle(X1 + m_PrintAreaWidth - mySize.Width - 1, Y1 + m_PrintAreaHeight - mySize.Height - 1, mySize.Width, mySize.Height))
      g.DrawString(s3, Fnt, Brushes.Black, X1 + m_PrintAreaWidth - mySize.Width - 1, Y1 + m_PrintAreaHeight - mySize.Height - 1)
    Else
      g.DrawString(s3, Fnt, Brushes.Black, X1 + m_PrintAreaWidth - mySize.Width - CornerCoordDistance, Y1 + m_PrintAreaHeight + CornerCoordDistance)
    End If

    Fnt.Dispose()
    Fnt = Nothing
  End Sub

  ''' <summary>
  ''' Crop marks: at each frame corner, two lines point outward, LimitLineLength units long.
  ''' </summary>
  Private Sub PrintLimitLines(ByVal g As Graphics, ByVal X1 As Single, ByVal Y1 As Single)
    '-Top-left
    g.DrawLine(Pens.Black, X1 - LimitLineLength, Y1, X1, Y1)
    g.DrawLine(Pens.Black, X1, Y1 - LimitLineLength, X1, Y1)

    '-Top-right
    g.DrawLine(Pens.Black, X1 + m_PrintAreaWidth, Y1, X1 + m_PrintAreaWidth + LimitLineLength, Y1)
    g.DrawLine(Pens.Black, X1 + m_PrintAreaWidth, Y1 - LimitLineLength, X1 + m_PrintAreaWidth, Y1)

    '-Bottom-left
    g.DrawLine(Pens.Black, X1 - LimitLineLength, Y1 + m_PrintAreaHeight, X1, Y1 + m_PrintAreaHeight)
    g.DrawLine(Pens.Black, X1, Y1 + m_PrintAreaHeight, X1, Y1 + m_PrintAreaHeight + LimitLineLength)

    '-Bottom-right
    g.DrawLine(Pens.Black, X1 + m_PrintAreaWidth, Y1 + m_PrintAreaHeight, X1 + m_PrintAreaWidth + LimitLineLength, Y1 + m_PrintAreaHeight)
    g.DrawLine(Pens.Black, X1 + m_PrintAreaWidth, Y1 + m_PrintAreaHeight, X1 + m_PrintAreaWidth, Y1 + m_PrintAreaHeight + LimitLineLength)

    '-Ruler title
    Dim RulerTitle As String = ""
    ' The ruler length joins the title only when the ruler is on. Example: a ruler of 500 and
    ' scale 25000 give text 902, then 500 m, then text 903 and 25000.0.
    If goPublic.MapScreen.MapRulerEnabled = True Then
      RulerTitle = goPublic.GetLanguageValue(902, "", "", "", "", "", "", "") & goPublic.MapScreen.MapRulerValue.ToString("N0") & " m   "
    End If

    If RulerTitle = "" Then
      RulerTitle = goPublic.GetLanguageValue(903, "", "", "", "", "", "", "") & m_MapScale.ToString("0.0")
    Else
      RulerTitle = RulerTitle & "   " & goPublic.GetLanguageValue(903, "", "", "", "", "", "", "") & m_MapScale.ToString("0.0")
    End If

    If RulerTitle <> "" Then
      Dim Fnt As New Font("Arial", 5.0, FontStyle.Regular)
      Dim mySize As SizeF = g.MeasureString(RulerTitle, Fnt)
      g.DrawString(RulerTitle, Fnt, Brushes.Black, CType(X1 + (Me.m_PrintAreaWidth / 2) - (mySize.Width / 2), Single), CType(Y1 + m_PrintAreaHeight + LimitLineDistance, Single))
      Fnt.Dispose()
      Fnt = Nothing
    End If

  End Sub

  Private Sub PrintPunchMarks(ByVal g As Graphics)
    Dim punchMarkWidthHeightMM As Integer = 296
    Dim circleDiameterMM As Integer = 20
    Dim centerPrintPageX As Single = 0
    Dim circle1MarginXmm As Single
    Dim circle1MarginYmm As Single
    Dim circle2MarginXmm As Single
    Dim circle2MarginYmm As Single

    If p_PrintDoc.DefaultPageSettings.Landscape = False Then
      centerPrintPageX = p_PrintDoc.DefaultPageSettings.Bounds.Height / 2 - p_PrintDoc.DefaultPageSettings.HardMarginY * 1.5
      circle1MarginXmm = 17
      circle2MarginXmm = 17
      circle1MarginYmm = centerPrintPageX - (punchMarkWidthHeightMM / 2) - circleDiameterMM
      circle2MarginYmm = centerPrintPageX + (punchMarkWidthHeightMM / 2)
      g.DrawLine(Pens.LightGray, circle1MarginXmm, centerPrintPageX, circle1MarginXmm + 17, centerPrintPageX)
    Else
      centerPrintPageX = p_PrintDoc.DefaultPageSettings.Bounds.Width / 2 - p_PrintDoc.DefaultPageSettings.HardMarginX / 2
      circle1MarginXmm = centerPrintPageX - (punchMarkWidthHeightMM / 2) - circleDiameterMM
      circle2MarginXmm = centerPrintPageX + (punchMarkWidthHeightMM / 2)
      circle1MarginYmm = 17
      circle2MarginYmm = 17
      g.DrawLine(Pens.LightGray, centerPrintPageX, circle1MarginYmm, centerPrintPageX, circle1MarginYmm + 17)
    End If

    g.DrawEllipse(Pens.LightGray, circle1MarginXmm, circle1MarginYmm, circleDiameterMM, circleDiameterMM)
    g.DrawEllipse(Pens.LightGray, circle2MarginXmm, circle2MarginYmm, circleDiameterMM, circleDiameterMM)

    g.DrawLine(Pens.LightGray, CInt(circle1MarginXmm - 5), CInt(circle1MarginYmm + circleDiameterMM / 2), CInt(circle1MarginXmm + circleDiameterMM + 5), CInt(circle1MarginYmm + circleDiameterMM / 2))
    g.DrawLine(Pens.LightGray, CInt(circle1MarginXmm + circleDiameterMM / 2), CInt(circle1MarginYmm - 5), CInt(circle1MarginXmm + circleDiameterMM / 2), CInt(circle1MarginYmm + circleDiameterMM + 5))
    g.DrawLine(Pens.LightGray, CInt(circle2MarginXmm - 5), CInt(circle2MarginYmm + circleDiameterMM / 2), CInt(circle2MarginXmm + circleDiameterMM + 5), CInt(circle2MarginYmm + circleDiameterMM / 2))
    g.DrawLine(Pens.LightGray, CInt(circle2MarginXmm + circleDiameterMM / 2), CInt(circle2MarginYmm - 5), CInt(circle2MarginXmm + circleDiameterMM / 2), CInt(circle2MarginYmm + circleDiameterMM + 5))
  End Sub

  ''' <summary>
  ''' Text 1552 receives the current counter and the total; with a title page both include it, so
  ''' the first map page is numbered 2.
  ''' </summary>
  Private Sub PrintPageNumber(ByVal g As Graphics, ByVal X1 As Single, ByVal Y1 As Single)
    Dim Fnt As New Font("Arial", 8.0, FontStyle.Regular)
    Dim newText As String = goPublic.GetLanguageValue(1552, m_PrintCounter.ToString, m_PagesCount.ToString, "", "", "", "", "") 'Seite (0) von (1)
    Dim mySize As SizeF = g.MeasureString(newText, Fnt)
    g.DrawString(newText, Fnt, Brushes.Black, X1 + m_PrintAreaWidth - mySize.Width, Y1 + m_PrintAreaHeight + 40)
    Fnt.Dispose()
    Fnt = Nothing
  End Sub

  Public Sub AddMap(ByVal M As cMap)
    m_Maps.Add(M)
  End Sub

  ''' <summary>
  ''' Hit test for the page frames. Normally it returns visible, detectable pages under the position
  ''' and appends each one's marker text to MapToolTipText; with MoveAllPages set it returns and
  ''' marks every page regardless of position, visibility or detectability, and leaves the tooltip
  ''' unchanged.
  ''' </summary>
  Public Sub FindMapObjectsOnPosition(ByVal LocalX As Double, ByVal LocalY As Double, ByVal SensitivePixels As Single, ByVal mg As Graphics, ByRef result As ArrayList, ByRef MapToolTipText As String)
    Dim M1 As cArea = Nothing

    If m_MapObjectsMoveAllPages = False Then
      For i As Integer = 0 To m_PrintLayer.MapObjects.Count - 1
        M1 = CType(m_PrintLayer.MapObjects.Item(i), cArea)
        If M1.Visible = True And M1.Detectable = True Then
          If M1.IsOnPosition(LocalX, LocalY, SensitivePixels, True) = True Then
            result.Add(M1)
            MapToolTipText = MapToolTipText & M1.MarkOnMap(mg) & vbCrLf
          End If
        End If
      Next i
    Else
      For i As Integer = 0 To m_PrintLayer.MapObjects.Count - 1
        M1 = CType(m_PrintLayer.MapObjects.Item(i), cArea)
        result.Add(M1)
        M1.MarkOnMap(mg)
      Next i
    End If
  End Sub

  ''' <summary>
  ''' Replacing the document moves the WithEvents binding to the new one, so its PrintPage calls the
  ''' handler here; this setter does not dispose the old one.
  ''' </summary>
  <Browsable(False)> _
  Public Property PrintDoc() As PrintDocument
    Get
      Return p_PrintDoc
    End Get
    Set(ByVal value As PrintDocument)
      p_PrintDoc = value
    End Set
  End Property

  ''' <summary>
  ''' Read by Prepare for the margins and by the drawing methods for placement, so change it before
  ''' Prepare to keep both in step.
  ''' </summary>
  <Browsable(False)> _
  Public Property PrintToEdge() As Boolean
    Get
      Return m_PrintToEdge
    End Get
    Set(ByVal value As Boolean)
      m_PrintToEdge = value
    End Set
  End Property

  <Browsable(False)> _
  Public Property PunchMarks() As Boolean
    Get
      Return m_PunchMarks
    End Get
    Set(ByVal value As Boolean)
      m_PunchMarks = value
    End Set
  End Property

  <Browsable(False)> _
  Public Property CornerCoordinates() As Boolean
    Get
      Return m_CornerCoordinates
    End Get
    Set(ByVal value As Boolean)
      m_CornerCoordinates = value
    End Set
  End Property

  ''' <summary>
  ''' Read by Prepare for the page scale and by PrintLimitLines for the ruler title; set it before
  ''' Prepare.
  ''' </summary>
  <Browsable(False)> _
  Public Property MapScale() As Double
    Get
      Return m_MapScale
    End Get
    Set(ByVal value As Double)
      m_MapScale = value
    End Set
  End Property

  ''' <summary>
  ''' Decides in Prepare between one page at the screen centre and pages built from Selection.
  ''' </summary>
  <Browsable(False)> _
  Public Property PrintSelection() As Boolean
    Get
      Return m_PrintSelection
    End Get
    Set(ByVal value As Boolean)
      m_PrintSelection = value
    End Set
  End Property

  <Browsable(False)> _
  Public Property Selection() As ArrayList
    Get
      Return m_Selection
    End Get
    Set(ByVal value As ArrayList)
      m_Selection = value
    End Set
  End Property

  ''' <summary>
  ''' Switches FindMapObjectsOnPosition to return every page.
  ''' </summary>
  <Browsable(False)> _
  Public Property MoveAllPages() As Boolean
    Get
      Return m_MapObjectsMoveAllPages
    End Get
    Set(ByVal value As Boolean)
      m_MapObjectsMoveAllPages = value
    End Set
  End Property

  <Browsable(False)> _
  Public Property PrintTitlePage() As Boolean
    Get
      Return m_PrintTitlePage
    End Get
    Set(ByVal value As Boolean)
      m_PrintTitlePage = value
    End Set
  End Property

  <Browsable(False)> _
  Public Property TitlePageText() As String
    Get
      Return m_TitlePageText
    End Get
    Set(ByVal value As String)
      m_TitlePageText = value
    End Set
  End Property

  ''' <summary>
  ''' Needed whenever PrintTitlePage is set, because DrawTitlePage measures and draws with it.
  ''' </summary>
  <Browsable(False)> _
  Public Property TitlePageFont() As Font
    Get
      Return m_TitlePageFont
    End Get
    Set(ByVal value As Font)
      m_TitlePageFont = value
    End Set
  End Property

  <Browsable(False)> _
  Public Property PageHeaderText() As String
    Get
      Return m_PageHeaderText
    End Get
    Set(ByVal value As String)
      m_PageHeaderText = value
    End Set
  End Property

  <Browsable(False)> _
  Public Property PageFooterText() As String
    Get
      Return m_PageFooterText
    End Get
    Set(ByVal value As String)
      m_PageFooterText = value
    End Set
  End Property

  ''' <summary>
  ''' Number of sharpen passes per page; values below 1 turn sharpening off.
  ''' </summary>
  <Browsable(False)> _
  Public Property MapSharpenLevel() As Integer
    Get
      Return m_MapSharpen
    End Get
    Set(ByVal value As Integer)
      m_MapSharpen = value
    End Set
  End Property

  ''' <summary>
  ''' When set, the selection is printed as the full grid over its joint bounds.
  ''' </summary>
  <Browsable(False)> _
  Public Property PagesFromBounds() As Boolean
    Get
      Return m_PagePerBounds
    End Get
    Set(ByVal value As Boolean)
      m_PagePerBounds = value
    End Set
  End Property

  ''' <summary>
  ''' Passed to DrawShadedRelief; zero or less skips the shading.
  ''' </summary>
  <Browsable(False)> _
  Public Property ReliefShadingIntensity() As Double
    Get
      Return m_ReliefShading
    End Get
    Set(ByVal value As Double)
      m_ReliefShading = value
    End Set
  End Property

  ''' <summary>
  ''' Valid after Print or PrintPreview have counted the pages, and includes the title page.
  ''' </summary>
  <Browsable(False)> _
  Public ReadOnly Property PagesCount() As Integer
    Get
      Return m_PagesCount
    End Get
  End Property

  ''' <summary>
  ''' The page list; every item must be a cArea, since the printing and renumbering code casts each
  ''' one.
  ''' </summary>
  <Browsable(False)> _
  Public ReadOnly Property PrintLayer() As cLayer
    Get
      Return m_PrintLayer
    End Get
  End Property


End Class
