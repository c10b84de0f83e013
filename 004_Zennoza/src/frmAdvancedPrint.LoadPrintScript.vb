' Restores a saved print script into the advanced print form. The file holds an ID, a version, a
' description, a map content type, a byte count and a zipped payload. The payload unzips to XML,
' and each named value in it is copied into the matching printer setting, control or text box.
' Pages are then rebuilt from the same XML using the map content type from the file header. Last
' come the preview scale and the refresh of bitmap, scale, maps list, properties and preview. Each
' failing stage is logged through goPublic.LogError and returns False.
Partial Public Class frmAdvancedPrint
    Inherits Form

#Region "Private Members"
    ''' <summary>
    ''' Zoom of the preview, taken from the script's PreviewScale value, or 1.0 when that value is
    ''' empty.
    ''' </summary>
    Private PrintScale As Double

#End Region

    ''' <summary>
    ''' Returns True only when reading, unzipping, XML parsing and LoadPages all succeed; on False,
    ''' controls set before the failing stage keep their new values.
    ''' </summary>
    Public Function LoadPrintScript(ByVal Path As String) As Boolean

        ' Read from the binary header instead of the XML and passed on to LoadPages.
        Dim iMapContentType As Integer = 0
        Dim memFile() As Byte = Nothing

        Try
            ' FileShare.Read lets other readers open the file while it is being loaded.
            Dim fsread As New IO.FileStream(Path, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
            Dim binReader As New IO.BinaryReader(fsread)
            ' The header fields have no tags, so they must be read in the order they were written;
            ' the ID is read to move past it.
            Dim ID As String = binReader.ReadString()
            Dim version As String = binReader.ReadString()

            ' Only the exact string "1", the version SavePrintScript writes, is accepted. Any other
            ' version is logged and the load stops before any control changes.
            If version <> "1" Then
                binReader.Close()
                fsread.Close()
                goPublic.LogError(CStr(goPublic.Script.Name), CStr(goPublic.Script.FileName), "frmAdvancedPrint", "LoadPrintScript", "Check Version", "Wrong print script version", version, False)
                Return False
            End If

            Dim sDesrciption As String = binReader.ReadString()
            iMapContentType = binReader.ReadInt32()
            Dim fSize As Integer = binReader.ReadInt32()
            ' fSize is the length prefix of the zipped payload; ReadBytes returns fewer bytes if
            ' the file ends first, and then unzipping fails further down.
            memFile = binReader.ReadBytes(fSize)
            binReader.Close()
            fsread.Close()
            fsread.Dispose()
            binReader = Nothing
            fsread = Nothing

        Catch ex As Exception
            ' Any open or read error, such as a missing file or a truncated header, is logged with
            ' the path.
            goPublic.LogError(CStr(goPublic.Script.Name), CStr(goPublic.Script.FileName), "frmAdvancedPrint", "LoadPrintScript", "Read Print Script", ex.Message, Path, False)
            Return False
        End Try

        ' Receives the unzipped XML that Doc.Load reads next.
        Dim memOutput As New IO.MemoryStream

        ' The stored bytes must be a zip archive protected with the password SavePrintScript sets.
        If Not goPublic.Zip.UncompressFromByteArrayToStream(memFile, "Print_Settings", memOutput) Then
            goPublic.LogError(CStr(goPublic.Script.Name), CStr(goPublic.Script.FileName), "frmAdvancedPrint", "LoadPrintScript", "Uncompress Print Script", goPublic.Zip.LastError.Message, "", False)
            Return False
        End If

        Dim Doc As Xml.XmlDocument = Nothing
        Dim sTmp As String = ""

        Try
            Doc = New Xml.XmlDocument
            ' With no resolver, external DTDs and entities named in the script are not fetched
            ' while parsing.
            Doc.XmlResolver = Nothing
            Doc.Load(memOutput)
        Catch ex As Exception
            goPublic.LogError(CStr(goPublic.Script.Name), CStr(goPublic.Script.FileName), "frmAdvancedPrint", "LoadPrintScript", "Load XML", ex.Message, "", False)
            Return False
        End Try

        '-- General

        SetPrinter(ReadStringValueFromXml(Doc, "Name"))
        ' Page settings are read straight from the XML document instead of from a single value.
        SetDefaultPageSettings(Doc)

        '-- Map

        SetNumValue(Me.numPositionLeft, ReadStringValueFromXml(Doc, "PositionLeft"))
        ' SetNumValue takes the raw string, so every numeric setting goes through the same
        ' conversion into its box.
        SetNumValue(Me.numPositionTop, ReadStringValueFromXml(Doc, "PositionTop"))

        SetNumValue(Me.numMapScale, ReadStringValueFromXml(Doc, "MapScale"))
        SetNumValue(Me.numMapWidth, ReadStringValueFromXml(Doc, "MapWidth"))
        SetNumValue(Me.numMapHeight, ReadStringValueFromXml(Doc, "MapHeight"))

        chkMapSharpenLevel.Checked = ReadBooleanValueFromXml(Doc, "MapSharpenEnabled", False)
        SetNumValue(Me.numMapSharpenLevel, ReadStringValueFromXml(Doc, "MapSharpenLevel"))

        chkReliefShadingIntensity.Checked = ReadBooleanValueFromXml(Doc, "MapReliefShadingIntensityEnabled", False)
        SetNumValue(Me.numReliefShadingIntensity, ReadStringValueFromXml(Doc, "MapReliefShadingIntensityLevel"))

        chkMapBrightness.Checked = ReadBooleanValueFromXml(Doc, "MapBrightnessEnabled", False)
        chkMapRuler.Checked = ReadBooleanValueFromXml(Doc, "MapRulerEnabled", False)
        chkMapGrid.Checked = ReadBooleanValueFromXml(Doc, "MapGridEnabled", False)

        chkMapOverlapEnabled.Checked = ReadBooleanValueFromXml(Doc, "MapOverlapEnabled", False)

        SetNumValue(Me.numMapOverlapLeft, ReadStringValueFromXml(Doc, "MapOverlapLeft"))
        SetNumValue(Me.numMapOverlapRight, ReadStringValueFromXml(Doc, "MapOverlapRight"))
        SetNumValue(Me.numMapOverlapTop, ReadStringValueFromXml(Doc, "MapOverlapTop"))
        SetNumValue(Me.numMapOverlapBottom, ReadStringValueFromXml(Doc, "MapOverlapBottom"))

        ' The stored color string is turned back into a Color by GetColor and shown as the label's
        ' background.
        Me.lbMapOverlapColorValue.BackColor = GetColor(ReadStringValueFromXml(Doc, "MapOverlapColor"))

        chkMapOverlapBW.Checked = ReadBooleanValueFromXml(Doc, "MapOverlapBW", False)

        SetNumValue(Me.numMapOverlapOpacity, ReadStringValueFromXml(Doc, "MapOverlapOpacity"))

        chkPrintMapCornerCoordinates.Checked = ReadBooleanValueFromXml(Doc, "MapPrintPointCorners", False)
        chkPrintPunchMarks.Checked = ReadBooleanValueFromXml(Doc, "MapPrintPtFromFinger", False)
        ' Unlike most flags here, page number and map scale pass True as the last argument.
        chkPrintPageNumber.Checked = ReadBooleanValueFromXml(Doc, "MapPrintPageNumber", True)
        chkPrintMapScale.Checked = ReadBooleanValueFromXml(Doc, "MapPrintMapScale", True)
        ' The stored ID is kept in the list's Tag for code that runs after loading.
        Me.lstMaps.Tag = ReadStringValueFromXml(Doc, "PrintModsID")

        '-- Title Page

        chkTitlePageEnabled.Checked = ReadBooleanValueFromXml(Doc, "TitlePageEnabled", False)

        sTmp = ReadStringValueFromXml(Doc, "TitlePageFont")
        ' An empty string leaves the current font; otherwise goPublic.StringToFont rebuilds it.
        If sTmp <> "" Then txtTitlePage.Font = goPublic.StringToFont(sTmp)

        sTmp = ReadStringValueFromXml(Doc, "TitlePageText")
        ' SavePrintScript stores each line break as " <br> "; the box gets CRLF back.
        If sTmp <> "" Then txtTitlePage.Text = sTmp.Replace(" <br> ", vbCrLf)

        '-- Header

        chkHeaderEnabled.Checked = ReadBooleanValueFromXml(Doc, "HeaderEnabled", False)
        SetNumValue(Me.numHeaderLeft, ReadStringValueFromXml(Doc, "HeaderTextLeft"))
        SetNumValue(Me.numHeaderTop, ReadStringValueFromXml(Doc, "HeaderTextTop"))

        sTmp = ReadStringValueFromXml(Doc, "HeaderText")
        ' Same line-break restore as the title page text.
        If sTmp <> "" Then txtHeader.Text = sTmp.Replace(" <br> ", vbCrLf)

        '-- Footer

        chkFooterEnabled.Checked = ReadBooleanValueFromXml(Doc, "FooterEnabled", False)
        SetNumValue(Me.numFooterLeft, ReadStringValueFromXml(Doc, "FooterTextLeft"))
        SetNumValue(Me.numFooterTop, ReadStringValueFromXml(Doc, "FooterTextTop"))

        sTmp = ReadStringValueFromXml(Doc, "FooterText")
        If sTmp <> "" Then txtFooter.Text = sTmp.Replace(" <br> ", vbCrLf)

        '-- Pages

        rbSourceEmpty.Checked = ReadBooleanValueFromXml(Doc, "SourceEmpty", False)
        ' SourceEmpty is applied first, then SourceSelection with True as its last argument.
        rbSourceSelection.Checked = ReadBooleanValueFromXml(Doc, "SourceSelection", True)

        chkPagesFromBounds.Checked = ReadBooleanValueFromXml(Doc, "ClearBoundsOutside", False)
        chkMoveAllPages.Checked = ReadBooleanValueFromXml(Doc, "MoveAllPages", True)
        chkLockMovePages.Checked = ReadBooleanValueFromXml(Doc, "LockMovePages", False)
        SetNumValue(Me.numMovePagesSnapStep, ReadStringValueFromXml(Doc, "MovePagesSnapStep"))

        ' Runs only after all controls above hold their loaded values.
        If LoadPages(Doc, iMapContentType) = False Then
            Return False
        End If

        sTmp = ReadStringValueFromXml(Doc, "PreviewScale")

        If sTmp <> "" Then
            ' Val reads the leading number with a dot as decimal point: "0.75" gives 0.75, and
            ' text with no number gives 0.
            Me.PrintScale = Val(sTmp)
        Else
            Me.PrintScale = 1.0R
        End If

        ' These refreshes come last so they see every loaded value, including PrintScale.
        SetupBitmap()
        SetScale()
        PopulateLoadedMaps()
        ClearProperties()
        RefreshPreview(Nothing)

        ' Redraws the main screen once the form state is fully restored.
        goPublic.RedrawScreen(False, True, True, False, True)

        Return True

    End Function

End Class

'Namespace Zennoza
