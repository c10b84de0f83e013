' Lays out printable page rectangles over the chosen map objects and then renders each visible
' page to a printer or to a preview. CreatePagesGrid tiles a bounding box, widened by a 100-pixel
' margin, into cArea pages sized from the page pixel dimensions and m_MetersPerPixel.
' AddCoveringPages appends either the whole grid or only the pages touched by the objects' points
' or by a sampled line to m_PagesLayer. ShowPrintPreview and Print collect the checked maps and
' visible pages into shared fields and swap in the zoom correction stored at layout time. They
' then drive printDoc_PrintPage, which prints an optional title sheet followed by one sheet per
' page, and they clear those fields and restore the screen correction afterwards.
Imports System.Drawing.Printing
Imports X8AfXyTGPNokLBlrSGo

Partial Public Class frmAdvancedPrint
    Inherits Form

#Region "Members"

    ''' <summary>
    ''' Layer holding the chosen page areas; its order sets the page numbers given by RenumberPages
    ''' and the order in which pages are printed.
    ''' </summary>
    Private m_PagesLayer As cLayer
    ''' <summary>
    ''' Running number used in page names by AddCoveringPages; it is only incremented in this file,
    ''' so names grow across calls until RenumberPages rewrites them.
    ''' </summary>
    Private m_PageCounter As Int32
    ''' <summary>
    ''' Snapshot of the visible pages for the current print run, filled by ShowPrintPreview or Print
    ''' and set to Nothing once the run ends.
    ''' </summary>
    Private m_PrintedPages As ArrayList
    ''' <summary>
    ''' Index into m_PrintedPages of the next map page to print; a title sheet does not advance it.
    ''' </summary>
    Private m_PrintPageIndex As Int32
    ''' <summary>
    ''' Sheets printed so far in this run, including the title sheet.
    ''' </summary>
    Private m_PrintSheetNumber As Int32
    ''' <summary>
    ''' Total sheets for the run: visible pages plus one when chkTitlePageEnabled is checked.
    ''' </summary>
    Private m_PrintSheetsCount As Int32
    ''' <summary>
    ''' True for preview and False for real printing; when False, printer hard margins are
    ''' subtracted from every drawing position.
    ''' </summary>
    Private m_PrintHardMarginsEnabled As Boolean
    ''' <summary>
    ''' rW5BqhCkW8 and midBpGn5Fh give the area that PrintTitlePage insets by 100 units on each
    ''' side.
    ''' </summary>
    Private rW5BqhCkW8 As Single
    Private midBpGn5Fh As Single
    ''' <summary>
    ''' ywSBmRcCDe and LteBWEEPYG are the left and top positions at which each map image is drawn on
    ''' a sheet.
    ''' </summary>
    Private ywSBmRcCDe As Single
    Private LteBWEEPYG As Single
    ''' <summary>
    ''' Page size in print pixels without overlap; multiplied by m_MetersPerPixel it gives the page
    ''' size in map units.
    ''' </summary>
    Private m_WidthOverlapPix As Single
    Private m_HeightOverlapPix As Single
    ''' <summary>
    ''' Extra pixels added around a page only at print time when chkMapOverlapEnabled is checked;
    ''' the layout grid excludes them, so neighbouring printed sheets share a strip of map.
    ''' </summary>
    Private m_OverlapLeftPix As Single
    Private m_OverlapRightPix As Single
    Private m_OverlapTopPix As Single
    Private m_OverlapBottomPix As Single
    ''' <summary>
    ''' Map units per print pixel horizontally; vertical distances divide it by ZoomCorrectionY.
    ''' </summary>
    Private m_MetersPerPixel As Double
    ''' <summary>
    ''' ZoomCorrectionY captured when the pages were laid out, so printing renders with the same
    ''' vertical scale.
    ''' </summary>
    Private m_PagesZoomCorrectionY As Double
    ''' <summary>
    ''' Snapshot of the maps checked in lstMaps for the current print run.
    ''' </summary>
    Private m_CheckedMaps As ArrayList

#End Region

#Region "Private - Add Map Objects"

    ''' <summary>
    ''' Builds one page area of print size m_WidthOverlapPix by m_HeightOverlapPix, scaled into map units and
    ''' centred on the given point.
    ''' </summary>
    Private Function CreatePageArea(centerX As Double, centerY As Double, pageNumber As Int32) As cArea
        ' The name uses pageNumber; CreatePagesGrid passes 0 because AddCoveringPages renames each
        ' page it keeps.
        Dim page = New cArea(goPublic.GetLanguageValue(901, "", "", "", "", "", "", "") & wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-310237071 Xor -310238211) & pageNumber.ToString(), wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(1953994855 << 4 Xor 1199101394), True, True, True, True, False, goPublic.GetLanguageValue(1209, "", "", "", "", "", "", ""), 1, Color.Black, 0, "", 4, Color.White, 0, Color.Black, 220, "", Color.Black, True, True)
        Dim corner As cPoint = Nothing
        ' Corners are added as min-X/max-Y, max-X/max-Y, max-X/min-Y, min-X/min-Y, a clockwise
        ' ring starting top left. Example: width 1000 px at 2 m per pixel gives a half width of
        ' 1000 m, so a centre X of 5000 spans 4000 to 6000; a height of 800 px with
        ' ZoomCorrectionY 1.25 spans 800 × 2 / 1.25 = 1280 m.
        Dim posX As Double = centerX - CDouble(m_WidthOverlapPix) / 2.0 * m_MetersPerPixel
        Dim posY As Double = centerY + CDouble(m_HeightOverlapPix) / 2.0 * (m_MetersPerPixel / goPublic.MapScreen.ZoomCorrectionY)
        corner = New cPoint(posX, posY, 0.0, True)
        corner.Name = wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(1221313950 Xor 1221254122)
        page.Points.Add(corner)
        posX = centerX + CDouble(m_WidthOverlapPix) / 2.0 * m_MetersPerPixel
        posY = centerY + CDouble(m_HeightOverlapPix) / 2.0 * (m_MetersPerPixel / goPublic.MapScreen.ZoomCorrectionY)
        corner = New cPoint(posX, posY, 0.0, True)
        corner.Name = wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-2134653761 Xor -2134713793)
        page.Points.Add(corner)
        posX = centerX + CDouble(m_WidthOverlapPix) / 2.0 * m_MetersPerPixel
        posY = centerY - CDouble(m_HeightOverlapPix) / 2.0 * (m_MetersPerPixel / goPublic.MapScreen.ZoomCorrectionY)
        corner = New cPoint(posX, posY, 0.0, True)
        corner.Name = wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(137536735 Xor 137607763)
        page.Points.Add(corner)
        posX = centerX - CDouble(m_WidthOverlapPix) / 2.0 * m_MetersPerPixel
        posY = centerY - CDouble(m_HeightOverlapPix) / 2.0 * (m_MetersPerPixel / goPublic.MapScreen.ZoomCorrectionY)
        corner = New cPoint(posX, posY, 0.0, True)
        corner.Name = wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-926690754 Xor -926757722)
        page.Points.Add(corner)
        ' Refreshes Bounds, which IsPointInPage and printDoc_PrintPage read.
        page.PrepareBounds()
        Return page
    End Function

    ''' <summary>
    ''' Returns without adding pages for a Nothing or empty list; the type name of the first element
    ''' chooses the strategy for the whole list.
    ''' </summary>
    Private Sub AddPagesForMapObjects(myMapObjects As ArrayList)
        If myMapObjects Is Nothing Then
            Return
        End If
        If myMapObjects.Count < 1 Then
            Return
        End If
        Select Case myMapObjects(0).[GetType]().Name
            ' In this branch the list is passed to AddCoveringPages as a point list, so its
            ' elements must cast to cPoint; a grid over the combined bounds keeps the pages that
            ' contain any of them.
            Case wgIx34TnjtEvNLqQiUe.XUpTpGVnrT((-665764126 - -1059512663) Xor 393765755)
                Dim pointBounds = New cMapObject.sBounds()
                Call goPublic.MapObjectTools.ResetBounds(pointBounds)
                Call goPublic.MapObjectTools.PrepareBounds(pointBounds, myMapObjects)
                Dim pointPages = CreatePagesGrid(pointBounds.LocalX_Min, pointBounds.LocalX_Max, pointBounds.LocalY_Min, pointBounds.LocalY_Max)
                Call AddCoveringPages(pointPages, myMapObjects, False, False)
                Return
        End Select
        ' With chkPagesFromBounds checked, the points of all objects, with segments flattened,
        ' form one bounding box; AddCoveringPages then adds every page of that grid, so the points
        ' only size the grid.
        If chkPagesFromBounds.Checked Then
            Dim allPoints = New ArrayList()
            For Each mapObject As cMapObject In myMapObjects
                If mapObject.HasSegments Then
                    For Each segment As cMapObject In mapObject.Segments
                        allPoints.AddRange(segment.Points)
                    Next
                Else
                    allPoints.AddRange(mapObject.Points)
                End If
            Next
            Dim bounds = New cMapObject.sBounds()
            Call goPublic.MapObjectTools.ResetBounds(bounds)
            Call goPublic.MapObjectTools.PrepareBounds(bounds, allPoints)
            Dim pages = CreatePagesGrid(bounds.LocalX_Min, bounds.LocalX_Max, bounds.LocalY_Min, bounds.LocalY_Max)
            Call AddCoveringPages(pages, allPoints, False, False)
            Return
        End If
        ' Otherwise each object gets its own grid sized to its own bounds.
        For Each mapObject As cMapObject In myMapObjects
            Select Case mapObject.[GetType]().Name
                ' Keeps only the grid pages that contain one of the object's vertices.
                Case wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-1836118568 Xor -1836101674)
                    Dim pages = CreatePagesGrid(mapObject.Bounds.LocalX_Min, mapObject.Bounds.LocalX_Max, mapObject.Bounds.LocalY_Min, mapObject.Bounds.LocalY_Max)
                    Call AddCoveringPages(pages, mapObject.Points, False, False)
                ' addAll is True, so the object's whole bounding grid is added.
                Case wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(Not 1728977477 Xor -1728982552)
                    Dim pages = CreatePagesGrid(mapObject.Bounds.LocalX_Min, mapObject.Bounds.LocalX_Max, mapObject.Bounds.LocalY_Min, mapObject.Bounds.LocalY_Max)
                    Call AddCoveringPages(pages, mapObject.Points, False, True)
                ' Lines are followed by sampling along each leg; objects with segments get a
                ' separate grid and sampling per segment.
                Case Else
                    If Not mapObject.HasSegments Then
                        Dim pages = CreatePagesGrid(mapObject.Bounds.LocalX_Min, mapObject.Bounds.LocalX_Max, mapObject.Bounds.LocalY_Min, mapObject.Bounds.LocalY_Max)
                        Call AddCoveringPages(pages, mapObject.Points, True, False)
                    Else
                        For Each segment As cMapObject In mapObject.Segments
                            Dim pages = CreatePagesGrid(segment.Bounds.LocalX_Min, segment.Bounds.LocalX_Max, segment.Bounds.LocalY_Min, segment.Bounds.LocalY_Max)
                            Call AddCoveringPages(pages, segment.Points, True, False)
                        Next
                    End If
            End Select
        Next
    End Sub

    Private Function CreatePagesGrid(minX As Double, maxX As Double, minY As Double, maxY As Double) As ArrayList
        ' The zoom correction has to be computed for this grid's centre before pageHeight uses
        ' goPublic.MapScreen.ZoomCorrectionY below.
        Call StorePagesZoomCorrection((minX + maxX) / 2.0, (minY + maxY) / 2.0)
        ' Example: 1000 × 800 px at 2 m per pixel with ZoomCorrectionY 1.25 gives pages of 2000 ×
        ' 1280 map units.
        Dim pageWidth As Double = CDouble(m_WidthOverlapPix) * m_MetersPerPixel
        Dim pageHeight As Double = CDouble(m_HeightOverlapPix) * (m_MetersPerPixel / goPublic.MapScreen.ZoomCorrectionY)
        ' 100 print pixels of slack on every side, converted to map units with the same horizontal
        ' and vertical factors as the page size.
        Dim margin As Int32 = 100
        Dim startX As Double = minX - m_MetersPerPixel * CDouble(margin)
        Dim endX As Double = maxX + m_MetersPerPixel * CDouble(margin)
        Dim endY As Double = minY - m_MetersPerPixel / goPublic.MapScreen.ZoomCorrectionY * CDouble(margin)
        Dim startY As Double = maxY + m_MetersPerPixel / goPublic.MapScreen.ZoomCorrectionY * CDouble(margin)
        Dim pages = New ArrayList()
        ' Rows run from the top (startY) downward while posY is at least endY, and (posX, posY) is
        ' each page's top-left corner. Example: startY 10000, endY 7000 and pageHeight 1280 give
        ' rows at 10000, 8720 and 7440, so the last row reaches down to 6160.
        For posY As Double = startY To endY Step -pageHeight
            For posX As Double = startX To endX Step pageWidth
                pages.Add(CreatePageArea(posX + pageWidth / 2.0, posY - pageHeight / 2.0, 0))
            Next
        Next
        Return pages
    End Function

    ''' <summary>
    ''' myMapObjects here is the list of candidate grid pages, and the filtering branches remove
    ''' each page they take from it, so one call never adds a page twice.
    ''' </summary>
    Private Sub AddCoveringPages(myMapObjects As ArrayList, myPolygonPoints As ArrayList, followLine As Boolean, addAll As Boolean)
        ' Both conditions are always evaluated; either one adds the whole grid without testing
        ' points.
        If chkPagesFromBounds.Checked Or addAll Then
            For Each page As cArea In myMapObjects
                m_PageCounter += 1
                ' m_PageCounter keeps counting across calls, so these names are provisional until
                ' renumbered.
                page.Name = goPublic.GetLanguageValue(901, "", "", "", "", "", "", "") & wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-1461876487 << 1 Xor 1371216510) & m_PageCounter.ToString()
                m_PagesLayer.MapObjects.Add(page)
            Next
        Else
            If Not followLine Then
                ' For each vertex, the first page containing it is taken.
                For Each p As cPoint In myPolygonPoints
                    For Each page As cArea In myMapObjects
                        If Not IsPointInPage(p, page) Then
                            Continue For
                        End If
                        m_PageCounter += 1
                        page.Name = goPublic.GetLanguageValue(901, "", "", "", "", "", "", "") & wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-84399844 Xor -84401520) & m_PageCounter.ToString()
                        m_PagesLayer.MapObjects.Add(page)
                        ' The list is changed during its own For Each, so the Exit For right after
                        ' is required to stop using the enumerator.
                        myMapObjects.Remove(page)
                        Exit For
                    Next
                Next
            Else
                ' Each leg between consecutive vertices is sampled every 10 distance units
                ' starting at 1, so pages that the line crosses between vertices are caught.
                ' Example: a leg of 35 is tested at 1, 11, 21 and 31, and a leg shorter than 1
                ' gives no samples.
                If followLine And myPolygonPoints.Count > 0 Then
                    For i = 0 To myPolygonPoints.Count - 2
                        Dim p1 As cPoint = CType(myPolygonPoints(i), cPoint)
                        Dim p2 As cPoint = CType(myPolygonPoints(i + 1), cPoint)
                        Dim dist As Double = goPublic.CalculateDistanceWgs(p1.Longitude, p1.Latitude, p2.Longitude, p2.Latitude)
                        Dim bear As Double = goPublic.CalculateBearingWgs(p1.Longitude, p1.Latitude, p2.Longitude, p2.Latitude, False)
                        For d As Double = 1 To dist Step 10
                            Dim newLon, newLat As Double
                            goPublic.CalculateLonLatFromDistBearing(p1.Longitude, p1.Latitude, bear, d, newLon, newLat)
                            Dim p3 = New cPoint(newLon, newLat, False)
                            For Each page As cArea In myMapObjects
                                If Not IsPointInPage(p3, page) Then
                                    Continue For
                                End If
                                m_PageCounter += 1
                                page.Name = goPublic.GetLanguageValue(901, "", "", "", "", "", "", "") & wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-889216573 Xor -889214385) & m_PageCounter.ToString()
                                m_PagesLayer.MapObjects.Add(page)
                                myMapObjects.Remove(page)
                                Exit For
                            Next
                        Next
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Comparisons are strict, so a point lying exactly on a page edge counts as outside that page.
    ''' </summary>
    Private Function IsPointInPage(pTest As cPoint, mapObject As cArea) As Boolean
        If (pTest.LocalX > mapObject.Bounds.LocalX_Min) And _
           (pTest.LocalX < mapObject.Bounds.LocalX_Max) And _
           (pTest.LocalY > mapObject.Bounds.LocalY_Min) And _
           (pTest.LocalY < mapObject.Bounds.LocalY_Max) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Replaces the provisional names with 1 to N in layer order, matching the order in which the
    ''' pages are printed.
    ''' </summary>
    Private Sub RenumberPages()
        Dim mapObject As cArea = Nothing
        For i = 0 To m_PagesLayer.MapObjects.Count - 1
            mapObject = m_PagesLayer.MapObjects(i)
            mapObject.Name = goPublic.GetLanguageValue(901, "", "", "", "", "", "", "") & wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(Not 2027695494 Xor -2027693579) & (i + 1).ToString()
        Next
    End Sub

    ''' <summary>
    ''' The value left in goPublic.MapScreen.ZoomCorrectionY after the call, computed for this
    ''' centre, is kept for printing.
    ''' </summary>
    Private Sub StorePagesZoomCorrection(centerX As Double, centerY As Double)
        goPublic.CalculateZoomCorrectionY(goPublic.MapScreen.CrdSysId, m_MetersPerPixel, centerX, centerY, m_WidthOverlapPix, m_HeightOverlapPix)
        m_PagesZoomCorrectionY = goPublic.MapScreen.ZoomCorrectionY
    End Sub

#End Region

#Region "Private - Print"

    ''' <summary>
    ''' The preview renders while the shared fields are filled, so they are cleared and the screen
    ''' correction restored only after the modal dialog closes.
    ''' </summary>
    Private Sub ShowPrintPreview()
        goPublic.SetMouseCursor(Cursors.WaitCursor)
        goPublic.SetInfoText(goPublic.GetLanguageValue(905, "", "", "", "", "", "", ""), False)
        goPublic.ResetTileBuffers()
        Dim savedZoomCorrection As Double = goPublic.MapScreen.ZoomCorrectionY
        ' Pages were laid out with the correction stored in StorePagesZoomCorrection, so rendering uses the same
        ' value. The screen value is restored afterwards.
        goPublic.MapScreen.ZoomCorrectionY = m_PagesZoomCorrectionY
        ' Unchecked maps and Nothing entries are skipped.
        m_CheckedMaps = New ArrayList()
        For Each checkedItem As cMap In lstMaps.CheckedItems
            If checkedItem Is Nothing Then
                Continue For
            End If
            m_CheckedMaps.Add(checkedItem)
        Next
        m_PrintedPages = New ArrayList()
        m_PrintPageIndex = 0
        m_PrintSheetNumber = 0
        m_PrintSheetsCount = 0
        Dim page As cArea = Nothing
        ' Hidden pages are skipped, so both the sheet count and the print order follow the visible
        ' pages in layer order.
        For index As Int32 = 0 To m_PagesLayer.MapObjects.Count - 1
            page = CType(m_PagesLayer.MapObjects(index), cArea)
            If page.Visible Then
                m_PrintedPages.Add(page)
                m_PrintSheetsCount += 1
            End If
        Next
        If chkTitlePageEnabled.Checked Then
            m_PrintSheetsCount += 1
        End If
        ' Hard margins are left in for preview, because preview graphics start at the paper
        ' corner.
        m_PrintHardMarginsEnabled = True
        Dim preview = New frmPrintPreview()
        preview.PrintSource = Me
        preview.PagesCount = m_PrintSheetsCount
        preview.ctrlPreview.Document = GetPrintDocument()
        goPublic.SetInfoText("", True)
        goPublic.SetMouseCursor(Cursors.Default)
        preview.ShowDialog(Owner)
        preview.Dispose()
        preview = Nothing
        If m_CheckedMaps IsNot Nothing Then
            m_CheckedMaps.Clear()
            m_CheckedMaps = Nothing
        End If
        If m_PrintedPages IsNot Nothing Then
            m_PrintedPages.Clear()
            m_PrintedPages = Nothing
        End If
        goPublic.ClearMemory(wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(1315246930 Xor 1315192980))
        goPublic.MapScreen.ZoomCorrectionY = savedZoomCorrection
    End Sub

    ''' <summary>
    ''' Does the same setup as ShowPrintPreview but prints directly, after PrintingTestOK allows it.
    ''' </summary>
    Public Sub Print()
        If Not PrintingTestOK() Then
            Return
        End If
        goPublic.SetMouseCursor(Cursors.WaitCursor)
        goPublic.SetInfoText(goPublic.GetLanguageValue(890, "", "", "", "", "", "", ""), False)
        goPublic.ResetTileBuffers()
        Dim savedZoomCorrection As Double = goPublic.MapScreen.ZoomCorrectionY
        goPublic.MapScreen.ZoomCorrectionY = m_PagesZoomCorrectionY
        m_CheckedMaps = New ArrayList()
        For Each checkedItem As cMap In lstMaps.CheckedItems
            If checkedItem Is Nothing Then
                Continue For
            End If
            m_CheckedMaps.Add(checkedItem)
        Next
        m_PrintedPages = New ArrayList()
        m_PrintPageIndex = 0
        m_PrintSheetNumber = 0
        m_PrintSheetsCount = 0
        Dim page As cArea = Nothing
        For index As Int32 = 0 To m_PagesLayer.MapObjects.Count - 1
            page = CType(m_PagesLayer.MapObjects(index), cArea)
            If page.Visible Then
                m_PrintedPages.Add(page)
                m_PrintSheetsCount += 1
            End If
        Next
        If chkTitlePageEnabled.Checked Then
            m_PrintSheetsCount += 1
        End If
        ' Real printer graphics start at the printable area's corner, so subtracting the hard
        ' margins keeps the output where the preview shows it.
        m_PrintHardMarginsEnabled = False
        Dim drawToPrint = GetPrintDocument()
        ' Raises printDoc_PrintPage once per sheet until HasMorePages is False; cleanup runs only
        ' after that.
        drawToPrint.Print()
        If m_CheckedMaps IsNot Nothing Then
            m_CheckedMaps.Clear()
            m_CheckedMaps = Nothing
        End If
        If m_PrintedPages IsNot Nothing Then
            m_PrintedPages.Clear()
            m_PrintedPages = Nothing
        End If
        goPublic.ClearMemory(wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-730638514 Xor -730725558))
        goPublic.MapScreen.ZoomCorrectionY = savedZoomCorrection
        goPublic.SetInfoText("", True)
        goPublic.SetMouseCursor(Cursors.Default)
    End Sub

    ''' <summary>
    ''' Handles one sheet per event, using the run state set up by ShowPrintPreview or Print.
    ''' </summary>
    Private Sub printDoc_PrintPage(sender As Object, e As PrintPageEventArgs) Handles printDoc.PrintPage
        m_PrintSheetNumber += 1
        ' The title page takes sheet 1. Example: three visible pages plus a title give four
        ' sheets, and sheets 2 to 4 print page indexes 0 to 2.
        If chkTitlePageEnabled.Checked And m_PrintSheetNumber = 1 Then
            Call PrintTitlePage(e)
        Else
            ' m_PrintPageIndex indexes only map pages, while m_PrintSheetNumber counts sheets. The title page
            ' uses sheet 1 without advancing the page index.
            Dim page As cArea = CType(m_PrintedPages(m_PrintPageIndex), cArea)
            m_PrintPageIndex += 1
            Dim posLeft As Single = ywSBmRcCDe
            Dim posTop As Single = LteBWEEPYG
            If Not m_PrintHardMarginsEnabled Then
                posLeft -= e.PageSettings.HardMarginX
                posTop -= e.PageSettings.HardMarginY
            End If
            Dim printWidth As Single = m_WidthOverlapPix
            Dim printHeight As Single = m_HeightOverlapPix
            Dim minX As Double = page.Bounds.LocalX_Min
            Dim minY As Double = page.Bounds.LocalY_Min
            Dim maxX As Double = page.Bounds.LocalX_Max
            Dim maxY As Double = page.Bounds.LocalY_Max
            ' The paper area and the map extent grow together, keeping the scale. Example: a 50 px
            ' left overlap at 2 m per pixel moves posLeft 50 left, adds 50 to printWidth and
            ' lowers minX by 100.
            If chkMapOverlapEnabled.Checked Then
                posLeft -= m_OverlapLeftPix
                posTop -= m_OverlapTopPix
                printWidth = printWidth + m_OverlapLeftPix + m_OverlapRightPix
                printHeight = printHeight + m_OverlapTopPix + m_OverlapBottomPix
                minX -= m_OverlapLeftPix * m_MetersPerPixel
                minY -= m_OverlapBottomPix * (m_MetersPerPixel / goPublic.MapScreen.ZoomCorrectionY)
                maxX += m_OverlapRightPix * m_MetersPerPixel
                maxY += m_OverlapTopPix * (m_MetersPerPixel / goPublic.MapScreen.ZoomCorrectionY)
            End If
            Dim pageImage = PrintCreateMapImage(minX, minY, maxX, maxY, printWidth, printHeight, False, False)
            ' The image is handed to PTwix before it is disposed, sharpened numMapSharpenLevel
            ' times, and replaced by the bitmap PTwix returns.
            If chkMapSharpenLevel.Checked And numMapSharpenLevel.Value > 0 Then
                goPublic.PTwix.SetImage(pageImage)
                pageImage.Dispose()
                pageImage = Nothing
                Dim sharpenCount = Convert.ToInt32(numMapSharpenLevel.Value)
                For index As Int32 = 1 To sharpenCount
                    goPublic.PTwix.Sharpen(False)
                Next
                pageImage = goPublic.PTwix.GetBitmap()
            End If
            e.Graphics.DrawImage(pageImage, posLeft, posTop, printWidth, printHeight)
            Call PrintDrawCopyright(e.Graphics, posLeft, posTop, printWidth, printHeight)
            Call PrintDrawPrintMapFrame(e.Graphics, posLeft, posTop, printWidth, printHeight)
            Call PrintDrawTitleUpper(e.Graphics, posLeft, posTop, printWidth, printHeight)
            If chkPrintMapScale.Checked Then
                Call PrintDrawTitleLower(e.Graphics, posLeft, posTop, printWidth, printHeight)
            End If
            If chkPrintMapCornerCoordinates.Checked Then
                Call PrintMapCornerCoordinates(e.Graphics, minX, minY, maxX, maxY, posLeft, posTop, printWidth, printHeight)
            End If
            If chkPrintPunchMarks.Checked Then
                Call PrintPunchMarks(e)
            End If
            If chkPrintPageNumber.Checked Then
                Call PrintPageNumber(e)
            End If
            If chkHeaderEnabled.Checked Then
                ' Dividing by 0.254 turns the millimetre values into the hundredths of an inch
                ' used by print graphics.
                Call PrintText(e, txtHeader.Text, txtHeader.Font, CSng(CDouble(numHeaderLeft.Value) / 0.254), CSng(CDouble(numHeaderTop.Value) / 0.254))
            End If
            If chkFooterEnabled.Checked Then
                Call PrintText(e, txtFooter.Text, txtFooter.Font, CSng(CDouble(numFooterLeft.Value) / 0.254), CSng(CDouble(numFooterTop.Value) / 0.254))
            End If
            pageImage.Dispose()
            pageImage = Nothing
        End If
        ' Asks for another sheet until the sheet number reaches m_PrintSheetsCount.
        If m_PrintSheetNumber < m_PrintSheetsCount Then
            e.HasMorePages = True
        Else
            e.HasMorePages = False
        End If
    End Sub

    ''' <summary>
    ''' Centres the title text horizontally in a rectangle inset 100 units from each edge; hard
    ''' margins are subtracted as for map sheets.
    ''' </summary>
    Private Sub PrintTitlePage(e As PrintPageEventArgs)
        Dim titleLeft As Single = 100.0!
        Dim titleTop As Single = 100.0!
        If Not m_PrintHardMarginsEnabled Then
            titleLeft -= e.PageSettings.HardMarginX
            titleTop -= e.PageSettings.HardMarginY
        End If
        Dim titleWidth As Single = rW5BqhCkW8 - 200.0!
        Dim titleHeight As Single = midBpGn5Fh - 200.0!
        Dim rect = New Rectangle(CInt(titleLeft), CInt(titleTop), CInt(titleWidth), CInt(titleHeight))
        Dim format = New StringFormat() With {
            .Alignment = StringAlignment.Center,
            .Trimming = StringTrimming.Word
        }
        e.Graphics.DrawString(txtTitlePage.Text, txtTitlePage.Font, Brushes.Black, CType(rect, RectangleF), format)
    End Sub

#End Region

End Class
