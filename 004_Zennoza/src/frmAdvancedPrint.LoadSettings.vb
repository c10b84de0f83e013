' Restores the advanced print form's screen position and its print options from a saved XML
' printer-settings file. LoadSettings first places the form from the shared form settings, then
' stops if the settings file is absent, or logs the error and stops if the file cannot be parsed.
' Otherwise it reads each value by key: numbers go through SetNumValue, flags through
' ReadBooleanValueFromXml, colors through GetColor and fonts through goPublic.StringToFont, so
' each key feeds one control.
Imports Zennoza.LIb3dWM.LIb3dWM
Imports Zennoza.QuareRo
Imports Zennoza.QuoManagers
Imports Zennoza.QuoRenderer
Imports Zennoza.QuoReports
Imports Zennoza.DravaRex.Common
Imports System.Xml
Imports Zennoza.QuoInputForm
Imports DravaRex

Partial Public Class frmAdvancedPrint
    Inherits Form

#Region "Methods"
    Private Sub LoadSettings()
        Dim FormLeft As Integer
        Dim FormTop As Integer
        Dim FormWidth As Integer
        Dim FormHeight As Integer
        ' Only the left and top position are applied from stored form settings; with none stored,
        ' the form opens at 100,100.
        If goPublic.Settings.LoadFormSettings(Me, FormLeft, FormTop, FormWidth, FormHeight) Then
            Me.Left = FormLeft
            Me.Top = FormTop
        Else
            Me.Left = 100
            Me.Top = 100
        End If

        ' Folder and file name are joined by plain concatenation, so no separator is added between
        ' them.
        Dim xmlFile As String = goPublic.ApplicationDataFolder() & XServer.GlobalVariables.PrinterSettingsFileName
        ' With no settings file, the position set above is kept and every other control stays as
        ' designed.
        If System.IO.File.Exists(xmlFile) = False Then Exit Sub
        Dim printSettingsXDoc As System.Xml.XmlDocument = Nothing
        Dim InnerText As String = ""
        ' A load or parse failure is logged with the file path and ends the method before any
        ' control changes, so a malformed file changes nothing.
        Try
            printSettingsXDoc = New System.Xml.XmlDocument
            printSettingsXDoc.Load(xmlFile)
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.GetCallStack(), goPublic.Script.GetFormattedCallStack(), "LoadSettings", "frmAdvancedPrint", "", ex.Message, xmlFile, False)
            Exit Sub
        End Try

        ' The printer is chosen first, and page settings are then read from the same document.
        SetPrinter(ReadStringValueFromXml(printSettingsXDoc, GlobalVariables.PrinterName))
        SetDefaultPageSettings(printSettingsXDoc)

        SetNumValue(numPositionLeft, ReadStringValueFromXml(printSettingsXDoc, GlobalVariables.PrintPositionLeft))
        SetNumValue(numPositionTop, ReadStringValueFromXml(printSettingsXDoc, GlobalVariables.PrintPositionTop))

        SetNumValue(numMapScale, ReadStringValueFromXml(printSettingsXDoc, GlobalVariables.PrintMapScale))
        SetNumValue(numMapWidth, ReadStringValueFromXml(printSettingsXDoc, GlobalVariables.PrintMapWidth))
        SetNumValue(numMapHeight, ReadStringValueFromXml(printSettingsXDoc, GlobalVariables.PrintMapHeight))

        ' The last argument is passed as the default flag. Page number, map scale, selection
        ' source and move-all-pages pass True; every other flag passes False.
        chkMapSharpenLevel.Checked = ReadBooleanValueFromXml(printSettingsXDoc, GlobalVariables.SharpenEnabled, False)
        SetNumValue(numMapSharpenLevel, ReadStringValueFromXml(printSettingsXDoc, GlobalVariables.SharpenIntensity))

        chkReliefShadingIntensity.Checked = ReadBooleanValueFromXml(printSettingsXDoc, GlobalVariables.ShadingEnabled, False)
        SetNumValue(numReliefShadingIntensity, ReadStringValueFromXml(printSettingsXDoc, GlobalVariables.ShadingIntensity))

        chkMapBrightness.Checked = ReadBooleanValueFromXml(printSettingsXDoc, GlobalVariables.BrightnessEnabled, False)

        chkMapRuler.Checked = ReadBooleanValueFromXml(printSettingsXDoc, GlobalVariables.RulerEnabled, False)

        chkMapGrid.Checked = ReadBooleanValueFromXml(printSettingsXDoc, GlobalVariables.GridEnabled, False)

        chkMapOverlapEnabled.Checked = ReadBooleanValueFromXml(printSettingsXDoc, GlobalVariables.OverlapEnabled, False)

        SetNumValue(numMapOverlapLeft, ReadStringValueFromXml(printSettingsXDoc, GlobalVariables.OverlapLeft))
        SetNumValue(numMapOverlapRight, ReadStringValueFromXml(printSettingsXDoc, GlobalVariables.OverlapRight))
        SetNumValue(numMapOverlapTop, ReadStringValueFromXml(printSettingsXDoc, GlobalVariables.OverlapTop))
        SetNumValue(numMapOverlapBottom, ReadStringValueFromXml(printSettingsXDoc, GlobalVariables.OverlapBottom))

        chkMapOverlapBW.Checked = ReadBooleanValueFromXml(printSettingsXDoc, GlobalVariables.OverlapBW, False)

        ' The stored color string is turned into a color by GetColor and shown as the label's
        ' background.
        lbMapOverlapColorValue.BackColor = GetColor(ReadStringValueFromXml(printSettingsXDoc, GlobalVariables.OverlapColor))

        SetNumValue(numMapOverlapOpacity, ReadStringValueFromXml(printSettingsXDoc, GlobalVariables.OverlapOpacity))

        chkPrintMapCornerCoordinates.Checked = ReadBooleanValueFromXml(printSettingsXDoc, GlobalVariables.PrintCornerCoordinates, False)

        chkPrintPunchMarks.Checked = ReadBooleanValueFromXml(printSettingsXDoc, GlobalVariables.PrintPunchmarks, False)

        chkPrintPageNumber.Checked = ReadBooleanValueFromXml(printSettingsXDoc, GlobalVariables.PrintPageNumber, True)

        chkPrintMapScale.Checked = ReadBooleanValueFromXml(printSettingsXDoc, GlobalVariables.PrintScale, True)

        ' The saved map name is kept in the list's Tag and is not applied as a selection here.
        lstMaps.Tag = ReadStringValueFromXml(printSettingsXDoc, GlobalVariables.DemonName())

        chkTitlePageEnabled.Checked = ReadBooleanValueFromXml(printSettingsXDoc, GlobalVariables.TitlePageEnabled, False)
        InnerText = ReadStringValueFromXml(printSettingsXDoc, GlobalVariables.PrintTitleFont)
        ' An empty font string leaves the designer font in place.
        If InnerText <> "" Then txtTitlePage.Font = goPublic.StringToFont(InnerText)
        InnerText = ReadStringValueFromXml(printSettingsXDoc, GlobalVariables.PrintTitleText)
        ' Stored text encodes line breaks as the XMLstring0D marker, which is turned back into
        ' CRLF here. For example, "A", marker, "B" becomes two lines, "A" and "B". Empty text
        ' leaves the box unchanged.
        If InnerText <> "" Then txtTitlePage.Text = InnerText.Replace(GlobalVariables.XMLstring0D(), vbCrLf)

        chkHeaderEnabled.Checked = ReadBooleanValueFromXml(printSettingsXDoc, GlobalVariables.HeaderEnabled, False)
        SetNumValue(numHeaderLeft, ReadStringValueFromXml(printSettingsXDoc, GlobalVariables.HeaderLeftMargin))
        SetNumValue(numHeaderTop, ReadStringValueFromXml(printSettingsXDoc, GlobalVariables.HeaderTopMargin))

        InnerText = ReadStringValueFromXml(printSettingsXDoc, GlobalVariables.HeaderText)
        ' Header text is decoded the same way as the title text.
        If InnerText <> "" Then txtHeader.Text = InnerText.Replace(GlobalVariables.XMLstring0D(), vbCrLf)

        chkFooterEnabled.Checked = ReadBooleanValueFromXml(printSettingsXDoc, GlobalVariables.FooterEnabled, False)
        SetNumValue(numFooterLeft, ReadStringValueFromXml(printSettingsXDoc, GlobalVariables.FooterLeftMargin))
        SetNumValue(numFooterTop, ReadStringValueFromXml(printSettingsXDoc, GlobalVariables.FooterTopMargin))
        InnerText = ReadStringValueFromXml(printSettingsXDoc, GlobalVariables.FooterText)
        ' Footer text follows the same empty-check and line-break decoding.
        If InnerText <> "" Then txtFooter.Text = InnerText.Replace(GlobalVariables.XMLstring0D(), vbCrLf)

        ' Both source buttons are assigned. If they share a container with AutoCheck and both read
        ' True, rbSourceSelection is set later and wins.
        rbSourceEmpty.Checked = ReadBooleanValueFromXml(printSettingsXDoc, GlobalVariables.SourceEmpty, False)
        rbSourceSelection.Checked = ReadBooleanValueFromXml(printSettingsXDoc, GlobalVariables.SourceSelection, True)
        chkPagesFromBounds.Checked = ReadBooleanValueFromXml(printSettingsXDoc, GlobalVariables.PagessFromBounds, False)
        chkMoveAllPages.Checked = ReadBooleanValueFromXml(printSettingsXDoc, GlobalVariables.MoveAllPages, True)
        chkLockMovePages.Checked = ReadBooleanValueFromXml(printSettingsXDoc, GlobalVariables.LockMovePages, False)
        ' The snap step is the last value read. After a complete run, every control above reflects
        ' the file.
        SetNumValue(numMovePagesSnapStep, ReadStringValueFromXml(printSettingsXDoc, GlobalVariables.MovePagesSnapStep))
    End Sub
#End Region

End Class
