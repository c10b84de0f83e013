' Handles the control events of the advanced print form. Buttons clear, insert, remove and reorder
' the print pages, open the printer, page, color and font dialogs, and start a preview or a print.
' Check boxes enable or disable the controls that depend on them. The pages are held as map
' objects in _printingLayer. The insert, remove and move handlers first edit that list, then
' rebuild the list view with RefreshLvPages and LoadLvPages, then repaint the map with
' RedrawScreen. Numeric position, size and overlap inputs call RefreshPagesPreview, and both setup
' dialogs write back into the shared print document and save the options before refreshing the
' preview.
Imports Zennoza.GlobalVariables
Imports Zennoza.ApplicationTools
Imports DravaRex.Base
Imports System.Drawing.Color
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Drawing.Printing

Partial Public Class frmAdvancedPrint
    Inherits System.Windows.Forms.Form

#Region "Fields"

    ''' <summary>
    ''' When printing, this variable will be set to the active layer
    ''' </summary>
    Private _printingLayer As cLayer

    ''' <summary>
    ''' Original map resolution (zoom correction for calculating the default boundaries)
    ''' </summary>
    Private _originalMapResolution As Double

    ''' <summary>
    ''' Read by lstPages_SelectedIndexChanged, which ignores selection changes while this is True;
    ''' none of the handlers in this class set it.
    ''' </summary>
    Private _loading As Boolean

#End Region

#Region " Event Listeners"

    ''' <summary>
    ''' Warns and stops when the layer has no pages; otherwise a Yes/No confirmation guards the
    ''' removal.
    ''' </summary>
    Private Sub btnClearPages_Click(sender As Object, e As EventArgs) Handles btnClearPages.Click
        If _printingLayer.MapObjects.Count < 1 Then
            MessageBox.Show(goPublic.GetLanguageValue(1646, "", "", "", "", "", "", ""),
                    CStr(goPublic.Script.QUO + goPublic.GetLanguageValue(1639, "", "", "", "", "", "", "")),
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If
        Dim msgResult As DialogResult = MessageBox.Show(goPublic.GetLanguageValue(1641, "", "", "", "", "", "", ""),
                    CStr(goPublic.Script.QUO + goPublic.GetLanguageValue(1639, "", "", "", "", "", "", "")),
                    MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
        ' Any answer other than Yes leaves the pages untouched.
        If msgResult <> DialogResult.Yes Then Exit Sub
        RemoveAllPages(True, True)
        ' LoadLvPages is given Nothing here, whereas the insert and move handlers pass the page
        ' they just placed.
        LoadLvPages(Nothing)
    End Sub

    ''' <summary>
    ''' Preview and print share the same guard: with zero pages the user sees a warning and nothing
    ''' is rendered.
    ''' </summary>
    Private Sub btnPrintPreview_Click(sender As Object, e As EventArgs) Handles btnPrintPreview.Click
        If _printingLayer.MapObjects.Count < 1 Then
            MessageBox.Show(goPublic.GetLanguageValue(1640, "", "", "", "", "", "", ""),
                    CStr(goPublic.Script.QUO + goPublic.GetLanguageValue(1639, "", "", "", "", "", "", "")),
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        PrintPreview()
    End Sub

    Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
        If _printingLayer.MapObjects.Count < 1 Then
            MessageBox.Show(goPublic.GetLanguageValue(1640, "", "", "", "", "", "", ""),
                    CStr(goPublic.Script.QUO + goPublic.GetLanguageValue(1639, "", "", "", "", "", "", "")),
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        Print()
    End Sub

    ''' <summary>
    ''' The dialog works on the document from GetPrintDocument; only on OK is it passed to
    ''' SetPrintDocument, the options saved and the preview redrawn.
    ''' </summary>
    Private Sub btnPrinterSetup_Click(sender As Object, e As EventArgs) Handles btnPrinterSetup.Click
        Dim printDialog As New PrintDialog()
        printDialog.Document = GetPrintDocument()
        ' Only whole-document printing is offered: current page, selection and page ranges are
        ' switched off, and print-to-file is available but starts unchecked.
        printDialog.AllowCurrentPage = False
        printDialog.AllowPrintToFile = True
        printDialog.AllowSelection = False
        printDialog.AllowSomePages = False
        printDialog.UseEXDialog = False
        printDialog.PrintToFile = False
        printDialog.ShowHelp = False
        If printDialog.ShowDialog(goPublic.GetMainForm()) = DialogResult.OK Then
            goPublic.RefreshWindows()
            SetPrintDocument(printDialog.Document)
            SaveAdvancedPrintOptions()
            RefreshPagesPreview()
        End If
        ' The dialog is disposed whether or not the user confirmed.
        printDialog.Dispose()
        printDialog = Nothing
    End Sub

    ''' <summary>
    ''' Margins and printer choice are locked in this dialog, so only paper size and orientation can
    ''' change.
    ''' </summary>
    Private Sub btnPageSetup_Click(sender As Object, e As EventArgs) Handles btnPageSetup.Click
        Dim pageSetupDialog As New PageSetupDialog()
        pageSetupDialog.Document = GetPrintDocument()
        pageSetupDialog.AllowMargins = False
        pageSetupDialog.AllowOrientation = True
        pageSetupDialog.AllowPaper = True
        pageSetupDialog.AllowPrinter = False
        pageSetupDialog.ShowHelp = False
        pageSetupDialog.ShowNetwork = False
        ' Read the orientation before ShowDialog, because the dialog writes the user's choice into
        ' these same PageSettings. SwitchLandscape needs both the old and the new orientation.
        Dim prevLandscape As Boolean = pageSetupDialog.PageSettings.Landscape
        If pageSetupDialog.ShowDialog(Me) = DialogResult.OK Then
            goPublic.RefreshWindows()
            ' The new settings are stored on the document before the options are saved and before
            ' SwitchLandscape compares the orientations. For example, picking landscape on a
            ' portrait page passes False then True.
            GetPrintDocument().DefaultPageSettings = pageSetupDialog.PageSettings
            SaveAdvancedPrintOptions()
            SwitchLandscape(prevLandscape, pageSetupDialog.PageSettings.Landscape)
            RefreshPagesPreview()
        End If
        pageSetupDialog.Dispose()
    End Sub

    ''' <summary>
    ''' Each of the four position and size inputs redraws the preview on every value change,
    ''' including changes made from code, since ValueChanged also fires for those.
    ''' </summary>
    Private Sub numPositionLeft_ValueChanged(sender As Object, e As EventArgs) Handles numPositionLeft.ValueChanged
        RefreshPagesPreview()
    End Sub

    Private Sub numPositionTop_ValueChanged(sender As Object, e As EventArgs) Handles numPositionTop.ValueChanged
        RefreshPagesPreview()
    End Sub

    Private Sub numMapWidth_ValueChanged(sender As Object, e As EventArgs) Handles numMapWidth.ValueChanged
        RefreshPagesPreview()
    End Sub

    Private Sub numMapHeight_ValueChanged(sender As Object, e As EventArgs) Handles numMapHeight.ValueChanged
        RefreshPagesPreview()
    End Sub

    ''' <summary>
    ''' Only toggles whether the level can be edited; unlike the overlap toggle, no preview refresh
    ''' follows.
    ''' </summary>
    Private Sub chkMapSharpenLevel_CheckedChanged(sender As Object, e As EventArgs) Handles chkMapSharpenLevel.CheckedChanged
        numMapSharpenLevel.Enabled = chkMapSharpenLevel.Checked
    End Sub

    Private Sub chkReliefShadingIntensity_CheckedChanged(sender As Object, e As EventArgs) Handles chkReliefShadingIntensity.CheckedChanged
        numReliefShadingIntensity.Enabled = chkReliefShadingIntensity.Checked
    End Sub

    ''' <summary>
    ''' The overlap margins and their unit labels follow chkMapOverlapEnabled alone. Color, opacity
    ''' and lbp1 also need black-and-white to be off. For example, enabled with BW checked keeps the
    ''' margins editable but disables color and opacity.
    ''' </summary>
    Private Sub chkMapOverlapEnabled_CheckedChanged(sender As Object, e As EventArgs) Handles chkMapOverlapEnabled.CheckedChanged
        lbMapOverlapLeft.Enabled = chkMapOverlapEnabled.Checked
        lbMapOverlapRight.Enabled = chkMapOverlapEnabled.Checked
        lbMapOverlapTop.Enabled = chkMapOverlapEnabled.Checked
        lbMapOverlapBottom.Enabled = chkMapOverlapEnabled.Checked
        ' IIf returns Object, hence the CBool; the result equals Checked AndAlso Not
        ' chkMapOverlapBW.Checked.
        lbMapOverlapColor.Enabled = CBool(IIf(chkMapOverlapEnabled.Checked, Not chkMapOverlapBW.Checked, False))
        lbMapOverlapOpacity.Enabled = CBool(IIf(chkMapOverlapEnabled.Checked, Not chkMapOverlapBW.Checked, False))
        lbmm5.Enabled = chkMapOverlapEnabled.Checked
        lbmm6.Enabled = chkMapOverlapEnabled.Checked
        lbmm7.Enabled = chkMapOverlapEnabled.Checked
        lbmm8.Enabled = chkMapOverlapEnabled.Checked
        lbp1.Enabled = CBool(IIf(chkMapOverlapEnabled.Checked, Not chkMapOverlapBW.Checked, False))
        numMapOverlapLeft.Enabled = chkMapOverlapEnabled.Checked
        numMapOverlapRight.Enabled = chkMapOverlapEnabled.Checked
        numMapOverlapTop.Enabled = chkMapOverlapEnabled.Checked
        numMapOverlapBottom.Enabled = chkMapOverlapEnabled.Checked
        chkMapOverlapBW.Enabled = chkMapOverlapEnabled.Checked
        lbMapOverlapColorValue.Enabled = CBool(IIf(chkMapOverlapEnabled.Checked, Not chkMapOverlapBW.Checked, False))
        numMapOverlapOpacity.Enabled = CBool(IIf(chkMapOverlapEnabled.Checked, Not chkMapOverlapBW.Checked, False))
        ' Among the overlap toggles, only this one refreshes the preview; switching
        ' black-and-white mode alone does not.
        RefreshPagesPreview()
    End Sub

    ''' <summary>
    ''' Each overlap margin change redraws the preview so the overlap strips follow the value.
    ''' </summary>
    Private Sub numMapOverlapLeft_ValueChanged(sender As Object, e As EventArgs) Handles numMapOverlapLeft.ValueChanged
        RefreshPagesPreview()
    End Sub

    Private Sub numMapOverlapRight_ValueChanged(sender As Object, e As EventArgs) Handles numMapOverlapRight.ValueChanged
        RefreshPagesPreview()
    End Sub

    Private Sub numMapOverlapTop_ValueChanged(sender As Object, e As EventArgs) Handles numMapOverlapTop.ValueChanged
        RefreshPagesPreview()
    End Sub

    Private Sub numMapOverlapBottom_ValueChanged(sender As Object, e As EventArgs) Handles numMapOverlapBottom.ValueChanged
        RefreshPagesPreview()
    End Sub

    ''' <summary>
    ''' Recomputes the same color and opacity rule as the overlap toggle, so a control added to one
    ''' handler must be added to the other as well.
    ''' </summary>
    Private Sub chkMapOverlapBW_CheckedChanged(sender As Object, e As EventArgs) Handles chkMapOverlapBW.CheckedChanged
        lbMapOverlapColor.Enabled = CBool(IIf(chkMapOverlapEnabled.Checked, Not chkMapOverlapBW.Checked, False))
        lbMapOverlapOpacity.Enabled = CBool(IIf(chkMapOverlapEnabled.Checked, Not chkMapOverlapBW.Checked, False))
        lbMapOverlapColorValue.Enabled = CBool(IIf(chkMapOverlapEnabled.Checked, Not chkMapOverlapBW.Checked, False))
        numMapOverlapOpacity.Enabled = CBool(IIf(chkMapOverlapEnabled.Checked, Not chkMapOverlapBW.Checked, False))
        lbp1.Enabled = CBool(IIf(chkMapOverlapEnabled.Checked, Not chkMapOverlapBW.Checked, False))
    End Sub

    ''' <summary>
    ''' The label's BackColor holds the chosen overlap color: the dialog opens with it and replaces
    ''' it only on OK, without a preview refresh.
    ''' </summary>
    Private Sub lbMapOverlapColorValue_Click(sender As Object, e As EventArgs) Handles lbMapOverlapColorValue.Click
        Dim colordlg As New ColorDialog()
        colordlg.AllowFullOpen = True
        colordlg.AnyColor = True
        colordlg.Color = lbMapOverlapColorValue.BackColor
        colordlg.FullOpen = True
        colordlg.ShowHelp = False
        If colordlg.ShowDialog(goPublic.GetMainForm()) = DialogResult.OK Then
            lbMapOverlapColorValue.BackColor = colordlg.Color
        End If
        colordlg.Dispose()
    End Sub

    Private Sub chkTitlePageEnabled_CheckedChanged(sender As Object, e As EventArgs) Handles chkTitlePageEnabled.CheckedChanged
        btnTitlePageSelectFont.Enabled = chkTitlePageEnabled.Checked
        txtTitlePage.Enabled = chkTitlePageEnabled.Checked
    End Sub

    ''' <summary>
    ''' txtTitlePage.Font holds the chosen title font: the dialog starts from it and replaces it
    ''' only on OK. Color and Apply are hidden, so only face, size and style can change.
    ''' </summary>
    Private Sub btnTitlePageSelectFont_Click(sender As Object, e As EventArgs) Handles btnTitlePageSelectFont.Click
        Dim fontDialog As New FontDialog()
        fontDialog.ShowApply = False
        fontDialog.ShowColor = False
        fontDialog.ShowHelp = False
        fontDialog.Font = txtTitlePage.Font
        Dim result As DialogResult = fontDialog.ShowDialog(goPublic.GetMainForm())
        If result = DialogResult.OK Then
            goPublic.RefreshWindows()
            txtTitlePage.Font = fontDialog.Font
            txtTitlePage.Refresh()
        End If
        fontDialog.Dispose()
        fontDialog = Nothing
    End Sub

    ''' <summary>
    ''' The header and footer handlers mirror each other: each check box enables its offsets, unit
    ''' labels and text box together.
    ''' </summary>
    Private Sub chkHeaderEnabled_CheckedChanged(sender As Object, e As EventArgs) Handles chkHeaderEnabled.CheckedChanged
        lbHeaderLeft.Enabled = chkHeaderEnabled.Checked
        lbHeaderTop.Enabled = chkHeaderEnabled.Checked
        lbmm9.Enabled = chkHeaderEnabled.Checked
        lbmm10.Enabled = chkHeaderEnabled.Checked
        numHeaderLeft.Enabled = chkHeaderEnabled.Checked
        numHeaderTop.Enabled = chkHeaderEnabled.Checked
        txtHeader.Enabled = chkHeaderEnabled.Checked
    End Sub

    Private Sub chkFooterEnabled_CheckedChanged(sender As Object, e As EventArgs) Handles chkFooterEnabled.CheckedChanged
        lbFooterLeft.Enabled = chkFooterEnabled.Checked
        lbFooterTop.Enabled = chkFooterEnabled.Checked
        lbmm11.Enabled = chkFooterEnabled.Checked
        lbmm12.Enabled = chkFooterEnabled.Checked
        numFooterLeft.Enabled = chkFooterEnabled.Checked
        numFooterTop.Enabled = chkFooterEnabled.Checked
        txtFooter.Enabled = chkFooterEnabled.Checked
    End Sub

    ''' <summary>
    ''' Handles both radio buttons. chkPagesFromBounds is usable only with the selection source; if
    ''' neither button is checked, its state is left as it was.
    ''' </summary>
    Private Sub rbSource_CheckedChanged(sender As Object, e As EventArgs) Handles rbSourceSelection.CheckedChanged, rbSourceEmpty.CheckedChanged
        If rbSourceEmpty.Checked Then
            chkPagesFromBounds.Enabled = False
        End If
        If rbSourceSelection.Checked Then
            chkPagesFromBounds.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Centers the map on the middle of the page bounds. For example, longitudes 10 to 12 and
    ''' latitudes 45 to 47 give the point (11, 46). The wait cursor covers the CenterMap call.
    ''' </summary>
    Private Sub lstPages_DoubleClick(sender As Object, e As EventArgs) Handles lstPages.DoubleClick
        If lstPages.SelectedItem Is Nothing Then Exit Sub
        goPublic.SetMouseCursor(Cursors.WaitCursor)
        Dim mapArea As cArea = CType(lstPages.SelectedItem, cArea)
        Dim mapPointX As Double = (mapArea.Bounds.Longitude_Min + mapArea.Bounds.Longitude_Max) / 2.0
        Dim mapPointY As Double = (mapArea.Bounds.Latitude_Min + mapArea.Bounds.Latitude_Max) / 2.0
        goPublic.CenterMap(100, mapPointX, mapPointY, True)
        goPublic.SetMouseCursor(Cursors.Default)
    End Sub

    ''' <summary>
    ''' Uses the same center as the double click, but only marks it with DrawCross instead of moving
    ''' the map, and is skipped while _loading is True.
    ''' </summary>
    Private Sub lstPages_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstPages.SelectedIndexChanged
        If lstPages.SelectedItem Is Nothing Then Exit Sub
        If _loading Then Exit Sub
        Dim mapArea As cArea = CType(lstPages.SelectedItem, cArea)
        Dim mapPointX As Double = (mapArea.Bounds.Longitude_Min + mapArea.Bounds.Longitude_Max) / 2.0
        Dim mapPointY As Double = (mapArea.Bounds.Latitude_Min + mapArea.Bounds.Latitude_Max) / 2.0
        goPublic.DrawCross(100, mapPointX, mapPointY)
    End Sub

    ''' <summary>
    ''' Locking page movement disables the move-all option, and unlocking enables it again.
    ''' </summary>
    Private Sub chkLockMovePages_CheckedChanged(sender As Object, e As EventArgs) Handles chkLockMovePages.CheckedChanged
        chkMoveAllPages.Enabled = Not chkLockMovePages.Checked
    End Sub

    ''' <summary>
    ''' Inserts a page built from the current map view right after the selected page, or at the end
    ''' when nothing is selected. For example, with 5 pages and index 2 selected, the new page goes
    ''' to index 3. At least one page must already exist.
    ''' </summary>
    Private Sub btnPagesInsert_Click(sender As Object, e As EventArgs) Handles btnPagesInsert.Click
        If _printingLayer.MapObjects.Count < 1 Then
            MessageBox.Show(goPublic.GetLanguageValue(1640, "", "", "", "", "", "", ""),
                    CStr(goPublic.Script.QUO + goPublic.GetLanguageValue(1639, "", "", "", "", "", "", "")),
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        goPublic.SetMouseCursor(Cursors.WaitCursor)
        Dim selectedPage As cMapObject = CType(lstPages.SelectedItem, cMapObject)
        Dim newPosition As Integer = _printingLayer.MapObjects.Count
        If selectedPage IsNot Nothing Then newPosition = _printingLayer.MapObjects.IndexOf(selectedPage) + 1
        ' ZoomCorrectionY is set to _originalMapResolution only while MapScreenBoundsToMapArea
        ' computes the new page's bounds, so the page is sized against the original resolution
        ' rather than the current zoom; the old value is restored after insertion.
        Dim oldZoomCorrection As Double = goPublic.MapScreen.ZoomCorrectionY
        goPublic.MapScreen.ZoomCorrectionY = _originalMapResolution
        Dim newMapArea As cArea = MapScreenBoundsToMapArea(goPublic.MapScreen.Xc, goPublic.MapScreen.Yc, 0)
        _printingLayer.MapObjects.Insert(newPosition, newMapArea)
        goPublic.MapScreen.ZoomCorrectionY = oldZoomCorrection
        ' The list view is rebuilt with the new page passed to LoadLvPages, and the map is
        ' repainted so the new page outline appears.
        RefreshLvPages()
        LoadLvPages(newMapArea)
        goPublic.RedrawScreen(False, True, True, False, True)
        goPublic.SetMouseCursor(Cursors.Default)
    End Sub

    ''' <summary>
    ''' Needs at least one page and one selected list item, then a Yes confirmation. Every selected
    ''' page is removed from the layer in one pass before the list and map are refreshed.
    ''' </summary>
    Private Sub btnPagesRemove_Click(sender As Object, e As EventArgs) Handles btnPagesRemove.Click
        If _printingLayer.MapObjects.Count < 1 Or lstPages.SelectedItems.Count < 1 Then
            MessageBox.Show(goPublic.GetLanguageValue(1645, "", "", "", "", "", "", ""),
                     CStr(goPublic.Script.QUO + goPublic.GetLanguageValue(1639, "", "", "", "", "", "", "")),
                     MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If
        Dim msgResult As DialogResult = MessageBox.Show(goPublic.GetLanguageValue(1644, "", "", "", "", "", "", ""),
                     CStr(goPublic.Script.QUO + goPublic.GetLanguageValue(1639, "", "", "", "", "", "", "")),
                     MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
        If msgResult <> DialogResult.Yes Then Exit Sub
        goPublic.SetMouseCursor(Cursors.WaitCursor)
        For Each mapObject As cMapObject In lstPages.SelectedItems
            _printingLayer.MapObjects.Remove(mapObject)
        Next
        RefreshLvPages()
        LoadLvPages(Nothing)
        goPublic.RedrawScreen(False, True, True, False, True)
        goPublic.SetMouseCursor(Cursors.Default)
    End Sub

    ''' <summary>
    ''' Needs exactly one selected page, which is swapped with its predecessor.
    ''' </summary>
    Private Sub btnPagesMoveUp_Click(sender As Object, e As EventArgs) Handles btnPagesMoveUp.Click
        If _printingLayer.MapObjects.Count < 1 Or lstPages.SelectedItems.Count < 1 Or lstPages.SelectedItems.Count > 1 Then
            MessageBox.Show(goPublic.GetLanguageValue(1647, "", "", "", "", "", "", ""),
                     CStr(goPublic.Script.QUO + goPublic.GetLanguageValue(1639, "", "", "", "", "", "", "")),
                     MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If
        goPublic.SetMouseCursor(Cursors.WaitCursor)
        Dim selectedPage As cMapObject = CType(lstPages.SelectedItem, cMapObject)
        Dim index As Integer = _printingLayer.MapObjects.IndexOf(selectedPage)
        ' At index 0 nothing moves and no refresh happens; only the cursor is reset. For example,
        ' in A,B,C selecting C (index 2) gives A,C,B.
        If index > 0 Then
            Dim swap As cMapObject = CType(_printingLayer.MapObjects(index - 1), cMapObject)
            _printingLayer.MapObjects(index - 1) = selectedPage
            _printingLayer.MapObjects(index) = swap
            RefreshLvPages()
            LoadLvPages(selectedPage)
            goPublic.RedrawScreen(False, True, True, False, True)
        End If
        goPublic.SetMouseCursor(Cursors.Default)
    End Sub

    ''' <summary>
    ''' Mirror of moving up: needs exactly one selected page, which is swapped with its successor.
    ''' </summary>
    Private Sub btnPagesMoveDown_Click(sender As Object, e As EventArgs) Handles btnPagesMoveDown.Click
        If _printingLayer.MapObjects.Count < 1 Or lstPages.SelectedItems.Count < 1 Or lstPages.SelectedItems.Count > 1 Then
            MessageBox.Show(goPublic.GetLanguageValue(1647, "", "", "", "", "", "", ""),
                     CStr(goPublic.Script.QUO + goPublic.GetLanguageValue(1639, "", "", "", "", "", "", "")),
                     MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If
        goPublic.SetMouseCursor(Cursors.WaitCursor)
        Dim selectedPage As cMapObject = CType(lstPages.SelectedItem, cMapObject)
        Dim index As Integer = _printingLayer.MapObjects.IndexOf(selectedPage)
        ' The last page (index Count - 1) stays put. For example, in A,B,C selecting A (index 0)
        ' gives B,A,C, and A stays selected through LoadLvPages.
        If index < _printingLayer.MapObjects.Count - 1 Then
            Dim swap As cMapObject = CType(_printingLayer.MapObjects(index + 1), cMapObject)
            _printingLayer.MapObjects(index) = swap
            _printingLayer.MapObjects(index + 1) = selectedPage
            RefreshLvPages()
            LoadLvPages(selectedPage)
            goPublic.RedrawScreen(False, True, True, False, True)
        End If
        goPublic.SetMouseCursor(Cursors.Default)
    End Sub

#End Region

End Class
