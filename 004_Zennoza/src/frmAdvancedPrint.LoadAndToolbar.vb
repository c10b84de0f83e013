' Implements loading, closing and toolbar actions of the advanced print form, sharing the print
' document, the map list and the size fields across the partial class. The Load handler builds a
' fresh PrintDocument, wires handlers, restores settings and runs the section loaders before
' filling the page info, position warning and map list; FormClosed saves settings and releases the
' same document. Page and map sizes are turned into millimetres with a factor of 0.254 wherever
' they are shown or tested. The toolbar opens, saves or attaches print scripts and generates pages
' from the selection or, with no selection source, from a null list.
Imports System.IO

Partial Public Class frmAdvancedPrint
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Its MapObjects are all cast to cArea and counted by visibility when a size check asks for
    ''' confirmation.
    ''' </summary>
    Private m_lrMainGrid As cLayer
    ''' <summary>
    ''' Map size and overlap margins, multiplied by 0.254 in PrintingTestOK to get millimetres for
    ''' the area test.
    ''' </summary>
    Private m_lMapWidth As Single
    Private m_lMapHeigth As Single
    Private m_lMapOverlapLeft As Single
    Private m_lMapOverlapRight As Single
    Private m_lMapOverlapTop As Single
    Private m_lMapOverlapBottom As Single
    Private m_lPageCountHor As Integer
    Private m_bMovingTitle As Boolean
    Private m_bMovingVectorMaps As Boolean


    ''' <summary>
    ''' Rebuilds the checked map list from goPublic.LoadedMaps; lstMaps.Tag holds keys each followed
    ''' by "|", the same format GetCheckedMapList returns, so Tag "k1|k3|" checks the maps with keys
    ''' k1 and k3.
    ''' </summary>
    Public Sub PopulateLoadedMaps()

        Dim lMap As cMap = Nothing
        Dim lChecked As Boolean = False
        Dim lMapKeyDecomp As String = CStr(lstMaps.Tag)

        ' BeginUpdate/EndUpdate hold back redraws while every item is re-added.
        lstMaps.BeginUpdate()
        lstMaps.Items.Clear()
        For i = 0 To goPublic.LoadedMaps.Count - 1
            lMap = CType(goPublic.LoadedMaps(i), cMap)
            lChecked = False
            If InStr(lMapKeyDecomp, lMap.Key & "|") > 0 Then lChecked = True
            lstMaps.Items.Add(lMap, lChecked)
        Next
        lstMaps.EndUpdate()

    End Sub


    ''' <summary>
    ''' Joins the keys of the checked maps, each followed by "|"; no checked maps gives an empty
    ''' string.
    ''' </summary>
    Private Function GetCheckedMapList() As String

        Dim lMaps As String = ""

        For Each lMap As cMap In lstMaps.CheckedItems
            If lMap IsNot Nothing Then
                lMaps = lMaps & lMap.Key & "|"
            End If
        Next

        Return lMaps

    End Function


    ''' <summary>
    ''' PaperSize is in hundredths of an inch, so 0.254 gives millimetres; A4 portrait 827 x 1169
    ''' shows as 210 mm x 297 mm.
    ''' </summary>
    Private Sub UpdatePrinterInfoAndPageSetupInfo()

        lbPrinterInfo.Text = PrintDocument.PrinterSettings.PrinterName

        Dim lLines As String = goPublic.GetLanguageValue(886, "", "", "", "", "", "", "")
        If PrintDocument.DefaultPageSettings.Landscape Then lLines = goPublic.GetLanguageValue(887, "", "", "", "", "", "", "")

        Dim lPage As String = PrintDocument.DefaultPageSettings.PaperSize.PaperName
        Dim lWidth As String = Math.Round(PrintDocument.DefaultPageSettings.PaperSize.Width * 0.254, 0).ToString
        Dim lHeight As String = Math.Round(PrintDocument.DefaultPageSettings.PaperSize.Height * 0.254, 0).ToString

        ' In landscape the paper's height becomes the printed width, so the two values trade
        ' places.
        If PrintDocument.DefaultPageSettings.Landscape Then
            lWidth = Math.Round(PrintDocument.DefaultPageSettings.PaperSize.Height * 0.254, 0).ToString
            lHeight = Math.Round(PrintDocument.DefaultPageSettings.PaperSize.Width * 0.254, 0).ToString
        End If

        lbPageInfo.Text = lLines & ", " & lPage & ": " & lWidth & " mm x " & lHeight & " mm"

    End Sub


    ''' <summary>
    ''' Returns the selection's single object, or Nothing when the list is null, holds zero or
    ''' several items, or the item's exact runtime type name is cArea, cLineString or cMapPoint.
    ''' </summary>
    Private Function GetMapObject(ByVal al As ArrayList) As cMapObject

        If al Is Nothing Then Return Nothing
        If al.Count <> 1 Then Return Nothing
        Dim s As String = al(0).GetType().Name
        If s = "cArea" OrElse _
           s = "cLineString" OrElse _
           s = "cMapPoint" Then Return Nothing
        Return CType(al(0), cMapObject)

    End Function


    ''' <summary>
    ''' Sizes the map in millimetres (plus all four overlaps when enabled) and tests its area; e.g.
    ''' 1000 x 1500 becomes 254 x 381 mm, area 96774, which falls in the second band.
    ''' </summary>
    Private Function PrintingTestOK() As Boolean

        Dim lMapWidth As Single = CSng(m_lMapWidth * 0.254)
        If chkMapOverlapEnabled.Checked Then lMapWidth = CSng(lMapWidth + (m_lMapOverlapLeft + m_lMapOverlapRight) * 0.254)
        Dim lMapHeight As Single = CSng(m_lMapHeigth * 0.254)
        If chkMapOverlapEnabled.Checked Then lMapHeight = CSng(lMapHeight + (m_lMapOverlapTop + m_lMapOverlapBottom) * 0.254)

        Dim lSquare As Single = lMapWidth * lMapHeight
        Select Case lSquare
            ' Areas up to 62370 pass with no check, and areas above 999949 always fail.
            Case Is <= 62370.0!
                Return True
            Case Is <= 124740.0!
                ' In the middle bands only the standard activation opens the confirmation dialog;
                ' any other activation value drops out of the Select and returns True.
                If _MyFrmMain.ReadActVal("") = rbActivationStandard.Name Then Return PrintScriptSize(lSquare, "167")
            Case Is <= 249480.0!
                If _MyFrmMain.ReadActVal("") = rbActivationStandard.Name Then Return PrintScriptSize(lSquare, "237")
            Case Is <= 499554.0!
                If _MyFrmMain.ReadActVal("") = rbActivationStandard.Name Then Return PrintScriptSize(lSquare, "333")
            Case Is <= 999949.0!
                If _MyFrmMain.ReadActVal("") = rbActivationStandard.Name Then Return PrintScriptSize(lSquare, "473")
            Case Else
                Return False
        End Select

        Return True

    End Function


    ''' <summary>
    ''' Counts the visible objects of the main grid layer and passes area, band string and count to
    ''' the confirmation dialog; only an OK result returns True.
    ''' </summary>
    Private Function PrintScriptSize(ByVal SumPapeSize As Single, ByVal PapeSize As String) As Boolean

        Dim lOK As Boolean = False
        Dim lMapObjectCount As Integer = 0
        Dim lArea As cArea = Nothing

        For i = 0 To m_lrMainGrid.MapObjects.Count - 1
            lArea = CType(m_lrMainGrid.MapObjects(i), cArea)
            If lArea.Visible Then lMapObjectCount = lMapObjectCount + 1
        Next

        Dim frm As New frmAdvancedPrintVaucher
        frm.Init(SumPapeSize, PapeSize, lMapObjectCount)
        If frm.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then lOK = True
        ' The dialog was shown modally, so it is disposed here once its result has been read.
        frm.Dispose()
        frm = Nothing

        Return lOK

    End Function


    ''' <summary>
    ''' Colors the page info label yellow when the map, with overlap if enabled, leaves the paper;
    ''' all values are millimetres, e.g. left 10 plus width 200 on a 210 mm page gives right 210,
    ''' still inside.
    ''' </summary>
    Private Sub ShowMapPositionInfo()

        ' A missing document, page settings or paper size leaves the label unchanged.
        If PrintDocument Is Nothing Then Exit Sub
        If PrintDocument.DefaultPageSettings Is Nothing Then Exit Sub
        If PrintDocument.DefaultPageSettings.PaperSize Is Nothing Then Exit Sub

        Dim lPageWidth As Double = Math.Round(PrintDocument.DefaultPageSettings.PaperSize.Width * 0.254, 0)
        Dim lPageHeight As Double = Math.Round(PrintDocument.DefaultPageSettings.PaperSize.Height * 0.254, 0)

        If PrintDocument.DefaultPageSettings.Landscape Then
            lPageWidth = Math.Round(PrintDocument.DefaultPageSettings.PaperSize.Height * 0.254, 0)
            lPageHeight = Math.Round(PrintDocument.DefaultPageSettings.PaperSize.Width * 0.254, 0)
        End If

        Dim lMapLeft As Double = CDbl(numPositionLeft.Value)
        Dim lMapTop As Double = CDbl(numPositionTop.Value)
        ' lMapRight and lMapBottom are the right and bottom edges of the map, including overlap when it is
        ' enabled.
        Dim lMapRight As Double = (lMapLeft + CDbl(numMapWidth.Value))
        Dim lMapBottom As Double = (lMapTop + CDbl(numMapHeight.Value))

        If chkMapOverlapEnabled.Checked Then
            lMapRight = lMapRight + CDbl(numMapOverlapLeft.Value) + CDbl(numMapOverlapRight.Value)
            lMapBottom = lMapBottom + CDbl(numMapOverlapTop.Value) + CDbl(numMapOverlapBottom.Value)
        End If

        Dim bOutOfRange As Boolean = False
        If lMapLeft < 0 Then bOutOfRange = True
        If lMapTop < 0 Then bOutOfRange = True
        If lMapRight > lPageWidth Then bOutOfRange = True
        If lMapBottom > lPageHeight Then bOutOfRange = True

        lbPageInfo.BackColor = CType(IIf(bOutOfRange, Color.Yellow, Color.Transparent), System.Drawing.Color)
        lbPageInfo.Refresh()

    End Sub


    ''' <summary>
    ''' Swaps map width with height and left with top so the map keeps its place when the page is
    ''' turned; nothing happens when the orientation did not change.
    ''' </summary>
    Private Sub SwitchLandscape(ByVal bOldLandscape As Boolean, ByVal bNewLandscape As Boolean)

        If bOldLandscape = bNewLandscape Then Exit Sub

        Dim iNotUsed As Integer
        iNotUsed = CInt(numMapWidth.Value)
        numMapWidth.Value = numMapHeight.Value
        numMapHeight.Value = iNotUsed
        iNotUsed = CInt(numPositionLeft.Value)
        numPositionLeft.Value = numPositionTop.Value
        numPositionTop.Value = iNotUsed

    End Sub


    ''' <summary>
    ''' The print document is created before the section loaders and the info updates, which all
    ''' read it.
    ''' </summary>
    Private Sub frmAdvancedPrint_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        PrintDocument = New Printing.PrintDocument()
        PrintDocument.DocumentName = _Script & goPublic.GetLanguageValue(1639, "", "", "", "", "", "", "")
        m_lPageCountHor = 2
        m_bMovingTitle = False
        m_bMovingVectorMaps = False

        AddHandlers()
        LoadSettings()
        FormLoad_Preview(sender, e)
        FormLoad_Overview(sender, e)
        FormLoad_Print(sender, e)
        FormLoad_Script(sender, e)
        FormLoad_Layout(sender, e)
        FormLoad_Content(sender, e)
        UpdateControlStates()

        ' The page info text is set before ShowMapPositionInfo colors that same label.
        UpdatePrinterInfoAndPageSetupInfo()
        ShowMapPositionInfo()
        PopulateLoadedMaps()

        frmMain.AddToLoadedForms(Me)

        ' Auto-scroll preparation and final control sizing run after the section loaders, so they
        ' see the finished layout.
        goPublic.PrepareFixedSizeFormAutoScroll(Me)
        FormLoadLast(sender, e)

        ' Marks the form as the single active advanced print window; FormClosed clears both
        ' values.
        goPublic.AdvancedPrintActive = True
        goPublic.AdvancedPrintForm = Me

    End Sub


    ''' <summary>
    ''' Settings are saved first, while the controls and print document still hold their values.
    ''' </summary>
    Private Sub frmAdvancedPrint_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        SaveSettings()

        RemoveHandlers()

        If PrintDocument IsNot Nothing Then PrintDocument.Dispose()
        PrintDocument = Nothing

        ' The form is removed from the loaded list by its Tag key.
        frmMain.RemoveFromLoadedForms(CStr(Me.Tag))
        goPublic.AdvancedPrintActive = False
        goPublic.AdvancedPrintForm = Nothing

    End Sub


    ''' <summary>
    ''' Stretches each list or text box to the bottom of its group box, leaving a 12-pixel margin.
    ''' </summary>
    Private Sub FormLoadLast(ByVal sender As Object, ByVal e As System.EventArgs)

        lstMaps.Height = gbMap.Height - lstMaps.Top - 12
        txtTitlePage.Height = gbTitlePage.Height - txtTitlePage.Top - 12
        txtHeader.Height = gbHeader.Height - txtHeader.Top - 12
        txtFooter.Height = gbFooter.Height - txtFooter.Top - 12

    End Sub


    Private Sub btnOpenPrintScript_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOpenPrintScript.Click

        Dim lD As OpenFileDialog = New OpenFileDialog
        lD.Title = goPublic.GetLanguageValue(1690, "", "", "", "", "", "", "")
        lD.Filter = goPublic.GetLanguageValue(1689, "", "", "", "", "", "", "")
        lD.InitialDirectory = goPublic.Settings.LastFolderAdvancedPrintScript
        ' The remembered folder is used as start folder, and RestoreDirectory is set only when
        ' that folder no longer exists.
        lD.RestoreDirectory = Not Directory.Exists(goPublic.Settings.LastFolderAdvancedPrintScript)

        If lD.ShowDialog() = DialogResult.OK Then
            ' The folder is remembered before loading, so it is kept even if the load fails.
            goPublic.Settings.LastFolderAdvancedPrintScript = Path.GetDirectoryName(lD.FileName)
            goPublic.RefreshWindows()
            goPublic.SetMouseCursor(Cursors.WaitCursor)
            goPublic.SetInfoText(goPublic.GetLanguageValue(1699, "", "", "", "", "", "", ""), False)
            ' A failed load shows an error box; the wait cursor and info text are reset either
            ' way.
            If Not LoadPrintScript(lD.FileName) Then
                MessageBox.Show(goPublic.GetLanguageValue(1692, "", "", "", "", "", "", ""), _Script & goPublic.GetLanguageValue(1639, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            goPublic.SetInfoText("", True)
            goPublic.SetMouseCursor(Cursors.Default)
        End If
        lD.Dispose()

    End Sub


    Private Sub btnSavePrintScript_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSavePrintScript.Click

        Dim lD As SaveFileDialog = New SaveFileDialog
        lD.Title = goPublic.GetLanguageValue(1691, "", "", "", "", "", "", "")
        lD.Filter = goPublic.GetLanguageValue(1689, "", "", "", "", "", "", "")
        lD.OverwritePrompt = True
        lD.InitialDirectory = goPublic.Settings.LastFolderAdvancedPrintScript
        lD.RestoreDirectory = Not Directory.Exists(goPublic.Settings.LastFolderAdvancedPrintScript)

        If lD.ShowDialog() = DialogResult.OK Then
            goPublic.Settings.LastFolderAdvancedPrintScript = Path.GetDirectoryName(lD.FileName)
            goPublic.RefreshWindows()
            goPublic.SetMouseCursor(Cursors.WaitCursor)
            goPublic.SetInfoText(goPublic.GetLanguageValue(1700, "", "", "", "", "", "", ""), False)
            If Not SavePrintScript(lD.FileName) Then
                MessageBox.Show(goPublic.GetLanguageValue(1693, "", "", "", "", "", "", ""), _Script & goPublic.GetLanguageValue(1639, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            goPublic.SetInfoText("", True)
            goPublic.SetMouseCursor(Cursors.Default)
        End If
        lD.Dispose()

    End Sub


    ''' <summary>
    ''' Saves the current script to a temp file and attaches it as content to the single selected
    ''' object, after asking for a content name.
    ''' </summary>
    Private Sub btnAddToProjectContent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddToProjectContent.Click

        Dim lMapObject As cMapObject = GetMapObject(goPublic.SelectionProject)
        If lMapObject Is Nothing Then
            MessageBox.Show(goPublic.GetLanguageValue(1697, "", "", "", "", "", "", ""), _Script & goPublic.GetLanguageValue(1639, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        Dim lInputBox As String = InputBox(goPublic.GetLanguageValue(1702, "", "", "", "", "", "", ""), goPublic.GetLanguageValue(1696, "", "", "", "", "", "", ""), goPublic.GetLanguageValue(1698, "", "", "", "", "", "", "").Trim)
        lInputBox = lInputBox.Trim
        ' Cancelling the input box or entering only spaces gives an empty string and aborts.
        If lInputBox = "" Then Exit Sub

        goPublic.SetMouseCursor(Cursors.WaitCursor)
        goPublic.SetInfoText(goPublic.GetLanguageValue(1701, "", "", "", "", "", "", ""), False)

        ' The temp file name comes from language text 1698 filled with the object's file-safe
        ' name, plus ".err"; any older file there is deleted first.
        Dim lScriptFilePath As String = Path.GetTempPath & goPublic.GetLanguageValue(1698, goPublic.NameToFileName(lMapObject.NameEx).Trim, "", "", "", "", "", "").Trim & ".err"
        goPublic.DeleteFile(lScriptFilePath)

        If SavePrintScript(lScriptFilePath) Then
            Dim lContent As cContent = New cContent(lScriptFilePath)
            lContent.Name = lInputBox
            ' The note records the page info text and the map scale for the attached content.
            lContent.Note = lbPageInfo.Text & ", " & goPublic.GetLanguageValue(903, "", "", "", "", "", "", "") & numMapScale.Value.ToString
            lMapObject.Content.Add(lContent)
            frmMain.fExplorer.PopulateFileContent(lMapObject)
            ' Attaching content marks the project unsaved and records an undo history step.
            goPublic.ProjectSaved = False
            goPublic.ProjectDefault = False
            goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(863, "", "", "", "", "", "", ""))
        Else
            MessageBox.Show(goPublic.GetLanguageValue(1693, "", "", "", "", "", "", ""), _Script & goPublic.GetLanguageValue(1639, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        goPublic.SetInfoText("", True)
        goPublic.SetMouseCursor(Cursors.Default)

    End Sub


    ''' <summary>
    ''' With selection as source, an empty selection aborts with a warning; otherwise a null list is
    ''' passed.
    ''' </summary>
    Private Sub btnGeneratePages_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGeneratePages.Click

        Dim lArea As ArrayList = Nothing
        If rbSourceSelection.Checked Then
            lArea = goPublic.MapObjectTools.GetMapObjectsOrPoints(goPublic.SelectionProject)
            If lArea.Count < 1 Then
                MessageBox.Show(goPublic.GetLanguageValue(1642, "", "", "", "", "", "", ""), _Script & goPublic.GetLanguageValue(1639, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
        End If

        GeneratePrintablePages(lArea)
        AddContentFromPrintScript(Nothing)

    End Sub


End Class
