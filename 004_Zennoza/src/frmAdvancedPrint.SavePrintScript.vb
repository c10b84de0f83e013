' Saves the advanced print dialog's state to a file in two stages. The printer page settings, the
' map layout and image options, the header, footer and title texts, and every map object with its
' points are first written as an indented Unicode XML document into a memory stream. That stream
' is then compressed by Zip into a byte array. Finally a binary file is written: a block from
' goPublic.Script, a "1" marker, two coordinate-system values, then the length-prefixed compressed
' XML. Each caught error is logged and makes the function return False.
Imports System.Drawing.Printing
Imports System.Drawing.Imaging.PixelFormat
Imports System.Math
Imports DotNetMagic.Core

Partial Public Class frmAdvancedPrint
    Inherits System.Windows.Forms.Form

    Private Function SavePrintScript(ByVal Path As String) As Boolean

    ' Holds the whole XML document. The writer is flushed but never closed, so this stream stays
    ' open for the compression step after the Try block.
    Dim msS As New System.IO.MemoryStream

    Try
        ' With Encoding.Unicode the text is written as UTF-16, and WriteStartDocument declares
        ' that encoding.
        Dim xtw As New System.Xml.XmlTextWriter(msS, System.Text.Encoding.Unicode)

        xtw.Formatting = Xml.Formatting.Indented

        xtw.WriteStartDocument()

        '****************************************************** printer
        xtw.WriteStartElement("Printer")
        xtw.WriteStartElement("Name")
        xtw.WriteString(ActivePrinter.PrinterSettings.PrinterName)
        xtw.WriteEndElement()

        ' PageSettings is nested inside the Printer element opened just above.
        xtw.WriteStartElement("PageSettings")
        xtw.WriteStartElement("PageLandscape")
        ' Boolean.ToString yields "True" or "False", which is the form used for every flag in the
        ' document.
        xtw.WriteString(ActivePrinter.DefaultPageSettings.Landscape.ToString)
        xtw.WriteEndElement()
        xtw.WriteStartElement("PageMargins")
        xtw.WriteStartElement("PageMarginLeft")
        ' PageSettings margins are in hundredths of an inch, so a 1 inch left margin is stored as
        ' 100.
        xtw.WriteString(ActivePrinter.DefaultPageSettings.Margins.Left.ToString)
        xtw.WriteEndElement()
        xtw.WriteStartElement("PageMarginRight")
        xtw.WriteString(ActivePrinter.DefaultPageSettings.Margins.Right.ToString)
        xtw.WriteEndElement()
        xtw.WriteStartElement("PageMarginTop")
        xtw.WriteString(ActivePrinter.DefaultPageSettings.Margins.Top.ToString)
        xtw.WriteEndElement()
        xtw.WriteStartElement("PageMarginBottom")
        xtw.WriteString(ActivePrinter.DefaultPageSettings.Margins.Bottom.ToString)
        xtw.WriteEndElement()
        xtw.WriteEndElement()

        xtw.WriteStartElement("PaperSize")
        xtw.WriteStartElement("Type")
        xtw.WriteString(ActivePrinter.DefaultPageSettings.PaperSize.PaperName)
        xtw.WriteEndElement()
        xtw.WriteStartElement("Width")
        ' PaperSize width and height are also in hundredths of an inch; A4 portrait, for example,
        ' is 827 by 1169.
        xtw.WriteString(ActivePrinter.DefaultPageSettings.PaperSize.Width.ToString)
        xtw.WriteEndElement()
        xtw.WriteStartElement("Height")
        xtw.WriteString(ActivePrinter.DefaultPageSettings.PaperSize.Height.ToString)
        xtw.WriteEndElement()
        xtw.WriteStartElement("PaperKind")
        ' RawKind is stored as an integer rather than PaperName alone, so custom or
        ' driver-specific paper kinds can still be identified.
        xtw.WriteString(ActivePrinter.DefaultPageSettings.PaperSize.RawKind.ToString)
        xtw.WriteEndElement()
        xtw.WriteEndElement()

        xtw.WriteStartElement("PaperSource")
        xtw.WriteStartElement("Name")
        xtw.WriteString(ActivePrinter.DefaultPageSettings.PaperSource.SourceName)
        xtw.WriteEndElement()
        xtw.WriteStartElement("Type")
        xtw.WriteString(ActivePrinter.DefaultPageSettings.PaperSource.RawKind.ToString)
        xtw.WriteEndElement()
        xtw.WriteEndElement()
        ' This closes PageSettings only. Printer remains open and acts as the root element for
        ' every setting below, until it is closed after MapScreenCrdSysId.
        xtw.WriteEndElement()

        '****************************************************** position
        xtw.WriteStartElement("PositionLeft")
        ' Decimal.ToString uses the current culture, so the numeric-box values here are written
        ' with the local decimal separator, unlike the point coordinates further down.
        xtw.WriteString(numPositionLeft.Value.ToString)
        xtw.WriteEndElement()

        xtw.WriteStartElement("PositionTop")
        xtw.WriteString(numPositionTop.Value.ToString)
        xtw.WriteEndElement()

        '****************************************************** scale
        xtw.WriteStartElement("MapScale")
        xtw.WriteString(numMapScale.Value.ToString)
        xtw.WriteEndElement()

        '****************************************************** map size
        xtw.WriteStartElement("MapWidth")
        xtw.WriteString(numMapWidth.Value.ToString)
        xtw.WriteEndElement()

        xtw.WriteStartElement("MapHeight")
        xtw.WriteString(numMapHeight.Value.ToString)
        xtw.WriteEndElement()

        '****************************************************** sharpen
        xtw.WriteStartElement("MapSharpenEnabled")
        xtw.WriteString(chkMapSharpenLevel.Checked.ToString)
        xtw.WriteEndElement()

        xtw.WriteStartElement("MapSharpenLevel")
        xtw.WriteString(numMapSharpenLevel.Value.ToString)
        xtw.WriteEndElement()

        xtw.WriteStartElement("MapReliefShadingIntensityEnabled")
        xtw.WriteString(chkReliefShadingIntensity.Checked.ToString)
        xtw.WriteEndElement()

        xtw.WriteStartElement("MapReliefShadingIntensityLevel")
        xtw.WriteString(numReliefShadingIntensity.Value.ToString)
        xtw.WriteEndElement()

        '****************************************************** brightness
        xtw.WriteStartElement("MapBrightnessEnabled")
        xtw.WriteString(chkMapBrightness.Checked.ToString)
        xtw.WriteEndElement()

        '****************************************************** ruler
        xtw.WriteStartElement("MapRulerEnabled")
        xtw.WriteString(chkMapRuler.Checked.ToString)
        xtw.WriteEndElement()

        '****************************************************** grid
        xtw.WriteStartElement("MapGridEnabled")
        xtw.WriteString(chkMapGrid.Checked.ToString)
        xtw.WriteEndElement()

        xtw.WriteStartElement("MapOverlapEnabled")
        xtw.WriteString(chkMapOverlapEnabled.Checked.ToString)
        xtw.WriteEndElement()

        xtw.WriteStartElement("MapOverlapLeft")
        xtw.WriteString(numMapOverlapLeft.Value.ToString)
        xtw.WriteEndElement()

        xtw.WriteStartElement("MapOverlapRight")
        xtw.WriteString(numMapOverlapRight.Value.ToString)
        xtw.WriteEndElement()

        xtw.WriteStartElement("MapOverlapTop")
        xtw.WriteString(numMapOverlapTop.Value.ToString)
        xtw.WriteEndElement()

        xtw.WriteStartElement("MapOverlapBottom")
        xtw.WriteString(numMapOverlapBottom.Value.ToString)
        xtw.WriteEndElement()

        xtw.WriteStartElement("MapOverlapBW")
        xtw.WriteString(chkMapOverlapBW.Checked.ToString)
        xtw.WriteEndElement()

        xtw.WriteStartElement("MapOverlapColor")
        ' The colour is kept as a signed ARGB integer; for example opaque red, FF FF 00 00, is
        ' written as -65536.
        xtw.WriteString(lbMapOverlapColorValue.BackColor.ToArgb.ToString)
        xtw.WriteEndElement()

        xtw.WriteStartElement("MapOverlapOpacity")
        xtw.WriteString(numMapOverlapOpacity.Value.ToString)
        xtw.WriteEndElement()

        '****************************************************** points
        xtw.WriteStartElement("MapPrintPointCorners")
        xtw.WriteString(chkPrintMapCornerCoordinates.Checked.ToString)
        xtw.WriteEndElement()

        xtw.WriteStartElement("MapPrintPtFromFinger")
        xtw.WriteString(chkPrintPunchMarks.Checked.ToString)
        xtw.WriteEndElement()

        xtw.WriteStartElement("MapPrintPageNumber")
        xtw.WriteString(chkPrintPageNumber.Checked.ToString)
        xtw.WriteEndElement()

        xtw.WriteStartElement("MapPrintMapScale")
        xtw.WriteString(chkPrintMapScale.Checked.ToString)
        xtw.WriteEndElement()

        '****************************************************** print ID
        xtw.WriteStartElement("PrintModsID")
        ' Stores whatever string GetPrintModsID returns, without any conversion.
        xtw.WriteString(GetPrintModsID)
        xtw.WriteEndElement()

        '****************************************************** title page
        xtw.WriteStartElement("TitlePageEnabled")
        xtw.WriteString(chkTitlePageEnabled.Checked.ToString)
        xtw.WriteEndElement()

        xtw.WriteStartElement("TitlePageFont")
        xtw.WriteString(goPublic.FontToString(txtTitlePage.Font))
        xtw.WriteEndElement()

        xtw.WriteStartElement("TitlePageText")
        ' Each CRLF becomes " <br> " so that multi-line text fits in one element. WriteString
        ' escapes the brackets as &lt;br&gt;. "A" CRLF "B" is stored as "A <br> B", and a lone LF
        ' is left unchanged.
        xtw.WriteString(txtTitlePage.Text.Replace(vbCrLf, " <br> "))
        xtw.WriteEndElement()

        '****************************************************** header
        xtw.WriteStartElement("HeaderEnabled")
        xtw.WriteString(chkHeaderEnabled.Checked.ToString)
        xtw.WriteEndElement()

        xtw.WriteStartElement("HeaderTextLeft")
        xtw.WriteString(numHeaderLeft.Value.ToString)
        xtw.WriteEndElement()

        xtw.WriteStartElement("HeaderTextTop")
        xtw.WriteString(numHeaderTop.Value.ToString)
        xtw.WriteEndElement()

        xtw.WriteStartElement("HeaderText")
        xtw.WriteString(txtHeader.Text.Replace(vbCrLf, " <br> "))
        xtw.WriteEndElement()

        '****************************************************** footer
        xtw.WriteStartElement("FooterEnabled")
        xtw.WriteString(chkFooterEnabled.Checked.ToString)
        xtw.WriteEndElement()

        xtw.WriteStartElement("FooterTextLeft")
        xtw.WriteString(numFooterLeft.Value.ToString)
        xtw.WriteEndElement()

        xtw.WriteStartElement("FooterTextTop")
        xtw.WriteString(numFooterTop.Value.ToString)
        xtw.WriteEndElement()

        xtw.WriteStartElement("FooterText")
        xtw.WriteString(txtFooter.Text.Replace(vbCrLf, " <br> "))
        xtw.WriteEndElement()

        '****************************************************** source Rect
        xtw.WriteStartElement("SourceEmpty")
        ' Both radio-button states are saved, not just the selected option.
        xtw.WriteString(rbSourceEmpty.Checked.ToString)
        xtw.WriteEndElement()

        xtw.WriteStartElement("SourceSelection")
        xtw.WriteString(rbSourceSelection.Checked.ToString)
        xtw.WriteEndElement()

        '****************************************************** map cut
        xtw.WriteStartElement("ClearBoundsOutside")
        ' The element name differs from the control it stores; a reader must map
        ' ClearBoundsOutside back to chkPagesFromBounds.
        xtw.WriteString(chkPagesFromBounds.Checked.ToString)
        xtw.WriteEndElement()

        xtw.WriteStartElement("MoveAllPages")
        xtw.WriteString(chkMoveAllPages.Checked.ToString)
        xtw.WriteEndElement()

        xtw.WriteStartElement("LockMovePages")
        xtw.WriteString(chkLockMovePages.Checked.ToString)
        xtw.WriteEndElement()

        xtw.WriteStartElement("MovePagesSnapStep")
        xtw.WriteString(numMovePagesSnapStep.Value.ToString)
        xtw.WriteEndElement()

        '****************************************************** map objects
        xtw.WriteStartElement("MapObjects")

        Dim xMO As cMapObject
        ' Writes one MapObject element per entry, in collection order, and each contains an
        ' Object_PointList of that object's points.
        For Each xMO In MapPrint.MapObjects
            xtw.WriteStartElement("MapObject")
            ' The empty namespace argument keeps the attributes unqualified.
            xtw.WriteAttributeString("name", "", xMO.NameEx)
            xtw.WriteAttributeString("visible", "", xMO.VisibleEx.ToString)
            xtw.WriteStartElement("Object_PointList")
            Dim xPT As cPoint
            For Each xPT In xMO.Points

                xtw.WriteStartElement("Object_Point")
                xtw.WriteAttributeString("name", "", xPT.Name)
                ' The number is formatted in the current culture, then DecimalSeparator is
                ' replaced with "." so the file is culture-neutral; with a comma separator "14,25"
                ' becomes "14.25".
                xtw.WriteAttributeString("x", "", xPT.Longitude.ToString.Replace(DecimalSeparator, "."))
                xtw.WriteAttributeString("y", "", xPT.Latitude.ToString.Replace(DecimalSeparator, "."))
                xtw.WriteAttributeString("localx", "", xPT.LocalX.ToString.Replace(DecimalSeparator, "."))
                xtw.WriteAttributeString("localy", "", xPT.LocalY.ToString.Replace(DecimalSeparator, "."))
                xtw.WriteEndElement()

            Next
            ' Closes Object_PointList; the next line closes MapObject, so a MapObject with no
            ' points still gets an empty list element.
            xtw.WriteEndElement()
            xtw.WriteEndElement()
        Next
        xtw.WriteEndElement()

        '****************************************************** MapScreen.CrdSysId
        xtw.WriteStartElement("MapScreenCrdSysId")
        ' Here DecimalSeparator is replaced with "," instead of the "." used for the point
        ' coordinates.
        xtw.WriteString(mMapScreenCrdSysId.ToString.Replace(DecimalSeparator, ","))
        xtw.WriteEndElement()

        ' Closes the root Printer element.
        xtw.WriteEndElement()

        xtw.WriteEndDocument()

        ' Pushes the buffered XML into msS so the compressor sees the complete document. Closing
        ' the writer instead would also close msS.
        xtw.Flush()
    Catch e As Exception
        LogError(goPublic.Script.FormName, goPublic.Script.FuncName, 10, 10, 10, e.Message, "", False)
        Return False
    End Try

    Dim arFull() As Byte = Nothing

    ' Compresses msS into arFull, which is filled through the argument, under the name
    ' "Print_Settings". The file name without its extension is also passed, so "trip.prn" gives
    ' "trip". On failure the reason comes from Zip.LastError.
    If Not Zip.CompressFromStreamToByteArrayEx(msS, "Print_Settings", System.IO.Path.GetFileNameWithoutExtension(Path), arFull) Then
        LogError(goPublic.Script.FormName, goPublic.Script.FuncName, 10, 10, 10, Zip.LastError.Message, "", False)
        Return False
    Else

        Try
            ' The memory stream is released only after compression succeeds, because arFull now
            ' holds everything needed.
            msS.Close()
            msS.Dispose()
            msS = Nothing
        Catch e As Exception
            LogError(goPublic.Script.FormName, goPublic.Script.FuncName, 10, 10, 10, e.Message, "", False)
            Return False
        End Try

        Try
            ' FileMode.Create overwrites an existing file. FileShare.Read lets other processes
            ' read it while it is being written.
            Dim fs As New System.IO.FileStream(Path, System.IO.FileMode.Create, System.IO.FileAccess.ReadWrite, System.IO.FileShare.Read)
            Dim bw As New System.IO.BinaryWriter(fs)

            ' The fields are written in a fixed sequence, and a loader must read them back in
            ' exactly this order. This first block is whatever SavePointsToStream returns, written
            ' with the BinaryWriter overload for its type.
            bw.Write(goPublic.Script.SavePointsToStream)

            ' BinaryWriter writes a string as a length prefix followed by its characters, so "1"
            ' takes two bytes: 1 and then the character.
            bw.Write("1")
            bw.Write(QUOCrdSysPrinter)
            bw.Write(MapScreen.CrdSysId)

            ' The Int32 length, 4 bytes little-endian, tells a reader how many compressed bytes
            ' follow. A 2048-byte archive is written as 2048 and then its 2048 bytes.
            bw.Write(arFull.Length)
            bw.Write(arFull)

            bw.Flush()
            ' Closing the BinaryWriter also closes the underlying FileStream.
            bw.Close()

            fs.Close()
            fs.Dispose()

            bw = Nothing
            fs = Nothing
        Catch e As Exception
            LogError(goPublic.Script.FormName, goPublic.Script.FuncName, 10, 10, 10, e.Message, Path, False)
            Return False
        End Try
        arFull = Nothing
        ' True is returned only after the XML, the compression and the file write have all
        ' completed.
        Return True
    End If

    End Function

End Class
