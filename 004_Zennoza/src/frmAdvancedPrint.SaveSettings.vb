' Saves the advanced print form's state to an XML file and supplies helpers for reading single
' values back from an XmlDocument and for choosing a printer. SaveSettings stores the form
' settings through goPublic.Settings and then writes one PrintSettings root element. Under the
' root sit a Printer element, a nested Page element (orientation, margins, paper, source) and a
' flat run of elements that copy each option control's value. The read helpers evaluate their
' XPath from the document element and fall back to an empty string or a caller-given default.
' SetPrinter applies a printer name when it is non-empty and IsPrinterValid accepts it.
#Region "IMPORTS"
Imports System.Text
Imports System.Data.SQLite
Imports System.Drawing.Text
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging.PixelFormat
Imports System.Windows.Forms.SystemInformation
Imports System.Security.Cryptography
Imports System.IO
Imports System.Math
Imports System.Convert
Imports System.Web
Imports System.Xml
Imports GeoFrameworkNET200
Imports DravaRex.GeoFrameworkFunctions
Imports DravaRex.Common
Imports DravaRex.CoordinateTransformation
Imports VeldaRix
Imports Brejc.DemLibrary
#End Region


Partial Public Class frmAdvancedPrint
    Inherits System.Windows.Forms.Form

#Region "CONFIGURATION"
    ''' <summary>
    ''' Every value is written as text in a fixed element order, so renaming or moving an element
    ''' changes the file layout that readers of PrintSettings.xml depend on.
    ''' </summary>
    Private Sub SaveSettings()
        ' This call sits outside the Try, so an exception here leaves SaveSettings unhandled and
        ' no XML file is written.
        goPublic.Settings.SaveFormSettings(Me)
        ' The path is built by plain concatenation, so ApplicationDataFolder must already end with
        ' a path separator for the file to land inside that folder.
        Dim fileName As String = goPublic.ApplicationDataFolder & "PrintSettings.xml"
        Try
            ' FileMode.Create truncates any existing file, so each save replaces the whole
            ' document. FileShare.Read lets other readers open the file while it is being written.
            Dim fileStream As New FileStream(fileName, FileMode.Create, FileAccess.Write, FileShare.Read)
            ' Encoding.Unicode is UTF-16, and WriteStartDocument records that encoding in the XML
            ' declaration, so readers must honour the declaration rather than assume UTF-8.
            Dim xmlWriter As New XmlTextWriter(fileStream, System.Text.Encoding.Unicode)
            xmlWriter.Formatting = Formatting.Indented
            xmlWriter.WriteStartDocument()
            xmlWriter.WriteStartElement("PrintSettings")
            'printer
            xmlWriter.WriteStartElement("Printer")
            ' WriteString escapes characters such as & and <, so any printer name survives as
            ' element text.
            xmlWriter.WriteString(PrintDocument1.PrinterSettings.PrinterName)
            xmlWriter.WriteEndElement()
            'page
            xmlWriter.WriteStartElement("Page")
            'landscape
            xmlWriter.WriteStartElement("Landscape")
            ' Boolean.ToString gives "True" or "False", which CBool in ReadBooleanValueFromXml
            ' turns back into a Boolean.
            xmlWriter.WriteString(PrintDocument1.DefaultPageSettings.Landscape.ToString)
            xmlWriter.WriteEndElement()
            'margins
            xmlWriter.WriteStartElement("Margins")
            xmlWriter.WriteStartElement("MarginLeft")
            ' Margins are whole numbers in hundredths of an inch, so a left margin of 0.5 inch is
            ' stored as "50".
            xmlWriter.WriteString(PrintDocument1.DefaultPageSettings.Margins.Left.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("MarginRight")
            xmlWriter.WriteString(PrintDocument1.DefaultPageSettings.Margins.Right.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("MarginTop")
            xmlWriter.WriteString(PrintDocument1.DefaultPageSettings.Margins.Top.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("MarginBottom")
            xmlWriter.WriteString(PrintDocument1.DefaultPageSettings.Margins.Bottom.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteEndElement() 'margins
            'paper
            xmlWriter.WriteStartElement("Paper")
            xmlWriter.WriteStartElement("Name")
            ' Paper and Source both contain Name and RawKind children, so a reader must address
            ' them through their parent path, for example "Page/Paper/Name" as opposed to
            ' "Page/Source/Name".
            xmlWriter.WriteString(PrintDocument1.DefaultPageSettings.PaperSize.PaperName)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("Width")
            xmlWriter.WriteString(PrintDocument1.DefaultPageSettings.PaperSize.Width.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("Height")
            xmlWriter.WriteString(PrintDocument1.DefaultPageSettings.PaperSize.Height.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("RawKind")
            xmlWriter.WriteString(PrintDocument1.DefaultPageSettings.PaperSize.RawKind.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteEndElement() 'paper
            'source
            xmlWriter.WriteStartElement("Source")
            xmlWriter.WriteStartElement("Name")
            xmlWriter.WriteString(PrintDocument1.DefaultPageSettings.PaperSource.SourceName)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("RawKind")
            xmlWriter.WriteString(PrintDocument1.DefaultPageSettings.PaperSource.RawKind.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteEndElement() 'source
            xmlWriter.WriteEndElement() 'page
            xmlWriter.WriteStartElement("PositionLeft")
            ' NumericUpDown.Value is a Decimal, and Decimal.ToString uses the current culture, so
            ' 12.5 is written as "12,5" on a system that uses a comma as the decimal separator.
            xmlWriter.WriteString(numPositionLeft.Value.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("PositionTop")
            xmlWriter.WriteString(numPositionTop.Value.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("MapScale")
            xmlWriter.WriteString(numMapScale.Value.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("MapWidth")
            xmlWriter.WriteString(numMapWidth.Value.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("MapHeight")
            xmlWriter.WriteString(numMapHeight.Value.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("MapSharpen")
            xmlWriter.WriteString(chkMapSharpenLevel.Checked.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("MapSharpenLevel")
            xmlWriter.WriteString(numMapSharpenLevel.Value.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("ReliefShadingIntensity")
            xmlWriter.WriteString(chkReliefShadingIntensity.Checked.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("ReliefShadingIntensityLevel")
            xmlWriter.WriteString(numReliefShadingIntensity.Value.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("MapBrightness")
            xmlWriter.WriteString(chkMapBrightness.Checked.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("MapRuler")
            xmlWriter.WriteString(chkMapRuler.Checked.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("MapGrid")
            xmlWriter.WriteString(chkMapGrid.Checked.ToString)
            xmlWriter.WriteEndElement()
            ' overlap
            xmlWriter.WriteStartElement("MapOverlapEnabled")
            xmlWriter.WriteString(chkMapOverlapEnabled.Checked.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("MapOverlapLeft")
            xmlWriter.WriteString(numMapOverlapLeft.Value.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("MapOverlapRight")
            xmlWriter.WriteString(numMapOverlapRight.Value.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("MapOverlapTop")
            xmlWriter.WriteString(numMapOverlapTop.Value.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("MapOverlapBottom")
            xmlWriter.WriteString(numMapOverlapBottom.Value.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("MapOverlapBW")
            xmlWriter.WriteString(chkMapOverlapBW.Checked.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("MapOverlapColor")
            ' ToArgb packs alpha, red, green and blue into a signed 32-bit integer, so opaque
            ' colours come out negative. For example, opaque red (FF FF 00 00) is written as
            ' "-65536".
            xmlWriter.WriteString(lbMapOverlapColorValue.BackColor.ToArgb.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("MapOverlapOpacity")
            xmlWriter.WriteString(numMapOverlapOpacity.Value.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("PrintMapCornerCoordinates")
            xmlWriter.WriteString(chkPrintMapCornerCoordinates.Checked.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("PrintPunchMarks")
            xmlWriter.WriteString(chkPrintPunchMarks.Checked.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("PageNumber")
            xmlWriter.WriteString(chkPrintPageNumber.Checked.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("MapScaleToFooter")
            xmlWriter.WriteString(chkPrintMapScale.Checked.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("ContourLineType")
            xmlWriter.WriteString(ContourLineType)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("TitlePageEnabled")
            xmlWriter.WriteString(chkTitlePageEnabled.Checked.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("TitlePageFont")
            ' The title font is turned into text by goPublic.FontToString, so its format is
            ' whatever that method produces.
            xmlWriter.WriteString(goPublic.FontToString(txtTitlePage.Font))
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("TitlePageText")
            ' Each CR LF pair becomes "|", which keeps the text on one line inside the element. A
            ' "|" typed by the user then looks the same as a line break, and a lone CR or LF is
            ' left unchanged.
            xmlWriter.WriteString(txtTitlePage.Text.Replace(Chr(13) + Chr(10), "|"))
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("HeaderEnabled")
            xmlWriter.WriteString(chkHeaderEnabled.Checked.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("HeaderLeft")
            xmlWriter.WriteString(numHeaderLeft.Value.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("HeaderTop")
            xmlWriter.WriteString(numHeaderTop.Value.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("HeaderText")
            ' The header text uses the same "|" line-break encoding as the title page text.
            xmlWriter.WriteString(txtHeader.Text.Replace(Chr(13) + Chr(10), "|"))
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("FooterEnabled")
            xmlWriter.WriteString(chkFooterEnabled.Checked.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("FooterLeft")
            xmlWriter.WriteString(numFooterLeft.Value.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("FooterTop")
            xmlWriter.WriteString(numFooterTop.Value.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("FooterText")
            xmlWriter.WriteString(txtFooter.Text.Replace(Chr(13) + Chr(10), "|"))
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("SourceEmpty")
            ' Each radio button's state is stored as its own Boolean element, not as a single
            ' choice value.
            xmlWriter.WriteString(rbSourceEmpty.Checked.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("SourceSelection")
            xmlWriter.WriteString(rbSourceSelection.Checked.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("PagesFromBounds")
            xmlWriter.WriteString(chkPagesFromBounds.Checked.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("MoveAllPages")
            xmlWriter.WriteString(chkMoveAllPages.Checked.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("LockMovePages")
            xmlWriter.WriteString(chkLockMovePages.Checked.ToString)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("MovePagesSnapStep")
            xmlWriter.WriteString(numMovePagesSnapStep.Value.ToString)
            xmlWriter.WriteEndElement()
            ' This closes the PrintSettings root; the Page element was already closed above, so
            ' the closing calls balance here.
            xmlWriter.WriteEndElement() 'PrintSettings
            xmlWriter.WriteEndDocument()

            ' The buffered output is flushed before the writer and stream are closed, so the whole
            ' document reaches the file.
            xmlWriter.Flush()
            xmlWriter.Close()
            fileStream.Close()

            xmlWriter = Nothing
            fileStream = Nothing

        Catch ex As Exception
            ' The failure is logged with the file name as detail and is not rethrown, so the
            ' caller cannot tell whether the save succeeded.
            LogError(goPublic.Script.GetCurrentMethodName, goPublic.Script.GetCurrentClassName,
                     MsgSeverity.ERRORR, "SerialPort", "Advanced print", ex.Message, fileName, False)
        End Try

    End Sub
    ''' <summary>
    ''' Returns the text of the first node that matches the XPath, including the text of all its
    ''' child nodes. A missing node, an empty element and an invalid XPath all give "", so callers
    ''' cannot tell these cases apart. Only the invalid XPath is logged. A path without a leading "/"
    ''' is read under the root element, as LoadPrintScript names its values.
    ''' </summary>
    Private Function ReadStringValueFromXml(ByVal Xdoc As XmlDocument, ByVal Xpath As String) As String
        Try
            ' A document with no root element makes DocumentElement Nothing. The resulting
            ' exception is caught below, so that case is logged and also returns "".
            Dim selNode As XmlNode = Xdoc.DocumentElement.SelectSingleNode(Xpath)
            If Not selNode Is Nothing Then
                Return selNode.InnerText
            Else
                Return ""
            End If
        Catch ex As Exception
            LogError(goPublic.Script.GetCurrentMethodName, goPublic.Script.GetCurrentClassName,
                                    MsgSeverity.ERRORR, "Minidom", "Advanced print", ex.Message, Xpath, False)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Returns the Boolean stored at the XPath, evaluated under the root element. A missing node
    ''' silently gives bDefaultValue. CBool accepts "True" or "False" in any letter case, as well as
    ''' numeric text such as "0" (False) or "1" (True). Other text, including the empty text of an
    ''' element like &lt;MapGrid/&gt;, throws InvalidCastException, which is logged, and the default
    ''' is returned.
    ''' </summary>
    Private Function ReadBooleanValueFromXml(ByVal Xdoc As XmlDocument, ByVal Xpath As String, ByVal bDefaultValue As Boolean) As Boolean
        Try
            Dim selNode As XmlNode = Xdoc.DocumentElement.SelectSingleNode(Xpath)
            If Not selNode Is Nothing Then
                Return CBool(selNode.InnerText)
            Else
                Return bDefaultValue
            End If
        Catch ex As Exception
            LogError(goPublic.Script.GetCurrentMethodName, goPublic.Script.GetCurrentClassName,
                                    MsgSeverity.ERRORR, "Minidom", "Advanced print", ex.Message, Xpath, False)
            Return bDefaultValue
        End Try
    End Function
    ''' <summary>
    ''' An empty name or one that IsPrinterValid rejects leaves the current printer unchanged
    ''' without logging. An empty string is what ReadStringValueFromXml returns when the Printer
    ''' element is missing.
    ''' </summary>
    Private Sub SetPrinter(ByVal PrinterName As String)
        If PrinterName = "" Then Exit Sub
        If Not IsPrinterValid(PrinterName) Then Exit Sub
        Try
            ' Only an exception raised while assigning the name is logged, with the requested
            ' printer name as detail.
            PrintDocument1.PrinterSettings.PrinterName = PrinterName
        Catch ex As Exception
            LogError(goPublic.Script.GetCurrentMethodName, goPublic.Script.GetCurrentClassName,
                                               MsgSeverity.ERRORR, "Set printer", "Advanced print", ex.Message, PrinterName, False)
        End Try
    End Sub
#End Region

End Class
