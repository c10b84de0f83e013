''' <summary>
''' Dialog that collects print options, remembers them between runs in Print.xml under the
''' application data folder, and hands the final choices to the caller's cPrintDocument. On Load,
''' captions are set, saved settings are read into the controls and into PrintDoc, and then the
''' printer, map list and selection list are filled from PrintDoc, goPublic.LoadedMaps and
''' PrintDocument.Selection. Map choices travel through the Settings structure as a key string built
''' by GetMapKey and matched by LoadMaps. btnNext_Click saves the settings, copies each option onto
''' PrintDocument, sets Result to OK and closes. FormClosed then turns Result into the form's
''' DialogResult, so every other way of closing reports Cancel.
''' </summary>
Public Class frmPreparePrint


    ''' <summary>
    ''' Must be set by the caller before the form is shown, because Load and most handlers
    ''' dereference it and its PrintDoc without checks.
    ''' </summary>
    Public PrintDocument As cPrintDocument = Nothing
    ''' <summary>
    ''' Starts as Cancel, so closing with Escape or the window's close box reports Cancel; only
    ''' btnNext_Click sets OK.
    ''' </summary>
    Private Result As DialogResult = Windows.Forms.DialogResult.Cancel
    ''' <summary>
    ''' A value type, so Nothing here gives a structure whose fields all have their default values
    ''' until LoadSettings replaces it.
    ''' </summary>
    Public Settings As sPreparePrintSettings = Nothing

    ''' <summary>
    ''' Round-tripped through XmlSerializer by LoadSettings and SaveSettings, so renaming or
    ''' retyping a public field changes the XML in Print.xml and affects reading files written
    ''' before.
    ''' </summary>
    <Serializable()> _
    Public Structure sPreparePrintSettings
        Public PrinterName As String
        Public PageLandscape As Boolean
        Public PrintToEdge As Boolean
        Public PunchMarks As Boolean
        Public CornerCoordinates As Boolean
        ''' <summary>
        ''' Key of each checked map followed by ";", for example "A;C;" when maps with keys A and C
        ''' were checked.
        ''' </summary>
        Public MapKey As String
        Public MapScale As Double
        Public PrintTitlePage As Boolean
        Public Header As String
        Public Footer As String
        ''' <summary>
        ''' Stored with bare line feeds; LoadSettings turns them back into CR LF for the text box.
        ''' </summary>
        Public TitlePageText As String
        Public TitlePageFontName As String
        Public TitlePageFontSize As Single
        ''' <summary>
        ''' FontStyle flags kept as an Integer and cast back to FontStyle when the font is rebuilt.
        ''' </summary>
        Public TitlePageFontStyle As Integer
        Public MapSharpenLevelEnabled As Boolean
        Public MapSharpenLevelValue As Integer
        Public PagesFromBounds As Boolean
        Public ReliefShadingIntensityEnabled As Boolean
        ''' <summary>
        ''' Raw control value; btnNext_Click divides it by 10 before passing it on.
        ''' </summary>
        Public ReliefShadingIntensityValue As Integer

    End Structure


    ''' <summary>
    ''' Sets the captions of the form and its controls from goPublic.GetLanguageValue, each looked
    ''' up by a numeric text id.
    ''' </summary>
    Private Sub Language()

        Me.Text = goPublic.GetLanguageValue(882, "", "", "", "", "", "", "")
        Me.btnNext.Text = goPublic.GetLanguageValue(373, "", "", "", "", "", "", "")
        Me.btnCancel.Text = goPublic.GetLanguageValue(374, "", "", "", "", "", "", "")

        Me.gbPrinter.Text = goPublic.GetLanguageValue(883, "", "", "", "", "", "", "")
        Me.btnChange.Text = goPublic.GetLanguageValue(884, "", "", "", "", "", "", "")

        Me.gbMap.Text = goPublic.GetLanguageValue(888, "", "", "", "", "", "", "")
        Me.gbScale.Text = goPublic.GetLanguageValue(889, "", "", "", "", "", "", "")
        Me.gbPageSettings.Text = goPublic.GetLanguageValue(885, "", "", "", "", "", "", "")
        Me.rbPortrait.Text = goPublic.GetLanguageValue(886, "", "", "", "", "", "", "")
        Me.rbLandscape.Text = goPublic.GetLanguageValue(887, "", "", "", "", "", "", "")

        Me.gbPrintOpt.Text = goPublic.GetLanguageValue(891, "", "", "", "", "", "", "")
        Me.chkPrintToEdge.Text = goPublic.GetLanguageValue(892, "", "", "", "", "", "", "")
        Me.chkPunchMarks.Text = goPublic.GetLanguageValue(893, "", "", "", "", "", "", "")
        Me.chkCornerCrds.Text = goPublic.GetLanguageValue(894, "", "", "", "", "", "", "")
        Me.chkPrintTitlePage.Text = goPublic.GetLanguageValue(1314, "", "", "", "", "", "", "")
        Me.chkMapSharpenLevel.Text = goPublic.GetLanguageValue(1382, "", "", "", "", "", "", "")
        Me.chkReliefShadingIntensity.Text = goPublic.GetLanguageValue(1531, "", "", "", "", "", "", "")

        Me.gbProject.Text = goPublic.GetLanguageValue(895, "", "", "", "", "", "", "")
        Me.rbEmpty.Text = goPublic.GetLanguageValue(896, "", "", "", "", "", "", "")
        Me.rbSelection.Text = goPublic.GetLanguageValue(897, "", "", "", "", "", "", "")
        Me.gbHeaderFooter.Text = goPublic.GetLanguageValue(1315, "", "", "", "", "", "", "")
        Me.lbHeaderCap.Text = goPublic.GetLanguageValue(1316, "", "", "", "", "", "", "")
        Me.lbFooterCap.Text = goPublic.GetLanguageValue(1317, "", "", "", "", "", "", "")
        Me.gbTitlePage.Text = goPublic.GetLanguageValue(1323, "", "", "", "", "", "", "")
        Me.btnSelectFont.Text = goPublic.GetLanguageValue(1318, "", "", "", "", "", "", "")
        Me.chkPagesFromBounds.Text = goPublic.GetLanguageValue(1409, "", "", "", "", "", "", "")

    End Sub

    ''' <summary>
    ''' Shows PrintDoc's current printer and orientation; run after LoadSettings and after the
    ''' printer dialog so the controls follow PrintDoc.
    ''' </summary>
    Private Sub PrinterDetails()

        Me.lbPrinter.Text = Me.PrintDocument.PrintDoc.PrinterSettings.PrinterName
        Me.rbPortrait.Checked = Not Me.PrintDocument.PrintDoc.DefaultPageSettings.Landscape
        Me.rbLandscape.Checked = Me.PrintDocument.PrintDoc.DefaultPageSettings.Landscape

    End Sub

    ''' <summary>
    ''' Lists every loaded map and checks those whose key appears in Settings.MapKey, so it must run
    ''' after LoadSettings.
    ''' </summary>
    Private Sub LoadMaps()
        Me.lstMaps.Items.Clear()
        Dim Map As cMap = Nothing
        Dim Checked As Boolean = False

        For i As Integer = 0 To goPublic.LoadedMaps.Count - 1

            Map = goPublic.LoadedMaps.Item(i)
            Checked = False
            ' Matches the key plus its ";" terminator; with MapKey "A;C;" the maps with keys A and
            ' C come up checked.
            If InStr(Settings.MapKey, Map.Key & ";") > 0 Then
                Checked = True
            End If
            ' The cMap itself is the item, which lets GetMapKey and btnNext_Click cast
            ' CheckedItems back to cMap.
            Me.lstMaps.Items.Add(Map, Checked)

        Next

    End Sub

    ''' <summary>
    ''' Fills the project list from PrintDocument.Selection and picks the matching radio button; the
    ''' Checked changes raise SelectionChanged, which sets the list and chkPagesFromBounds enabled
    ''' state.
    ''' </summary>
    Private Sub LoadPNKs()

        Me.lstProject.Items.Clear()
        For i As Integer = 0 To Me.PrintDocument.Selection.Count - 1
            Me.lstProject.Items.Add(Me.PrintDocument.Selection.Item(i))
        Next

        ' With at least one selected item the selection option is chosen; with none, the empty
        ' option is forced and the selection option cannot be chosen.
        If (Me.PrintDocument.Selection.Count > 0) Then
            Me.rbEmpty.Checked = False
            Me.rbSelection.Enabled = True
            Me.rbSelection.Checked = True
            Me.lstProject.Enabled = True
        Else
            Me.rbEmpty.Checked = True
            Me.rbSelection.Enabled = False
            Me.rbSelection.Checked = False
            Me.lstProject.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Shared by both radio buttons; the project list and chkPagesFromBounds are usable only while
    ''' the selection option is checked. If neither is checked, nothing changes.
    ''' </summary>
    Private Sub SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbSelection.CheckedChanged, rbEmpty.CheckedChanged

        If rbEmpty.Checked Then
            lstProject.Enabled = False
            chkPagesFromBounds.Enabled = False
        End If
        If Me.rbSelection.Checked Then
            Me.lstProject.Enabled = True
            Me.chkPagesFromBounds.Enabled = True
        End If

    End Sub


    ''' <summary>
    ''' Does nothing when Print.xml is missing, so controls keep their designer values and Settings
    ''' keeps its defaults.
    ''' </summary>
    Private Sub LoadSettings()

        'If settings file exists Load it
        Dim FileName As String = goPublic.ApplicationDataFolder() & "\Print.xml"

        If System.IO.File.Exists(FileName) Then
            Dim fs As System.IO.FileStream = Nothing
            Try
                fs = New System.IO.FileStream(FileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                Dim ser As System.Xml.Serialization.XmlSerializer = New System.Xml.Serialization.XmlSerializer(GetType(frmPreparePrint.sPreparePrintSettings))
                ' If reading or deserializing fails, the error is logged and the Sub exits, so no
                ' control or PrintDoc value is touched.
                Me.Settings = ser.Deserialize(fs)
            Catch ex As Exception
                goPublic.LogError(goPublic.Script.Context, goPublic.Script.Name, "frmPreparePrint", "LoadSettings", "Read settings failed", ex.Message, "", False)
                If fs IsNot Nothing Then fs.Close()
                Exit Sub
            End Try
            Try
                fs.Close()
                fs.Dispose()
            Catch ex As Exception
            End Try

            ' An exception in any line of this block skips the rest of it, for example an
            ' out-of-range scale leaves header, footer and title page text unset.
            Try
                ' A saved printer that is no longer valid is ignored and PrintDoc keeps its
                ' current printer.
                If goPublic.IsPrinterValid(Me.Settings.PrinterName) Then
                    Me.PrintDocument.PrintDoc.PrinterSettings.PrinterName = Me.Settings.PrinterName
                End If

                ' Orientation goes into PrintDoc rather than the radio buttons; PrinterDetails
                ' copies it to them later in Load.
                Me.PrintDocument.PrintDoc.DefaultPageSettings.Landscape = Me.Settings.PageLandscape
                chkPrintToEdge.Checked = Me.Settings.PrintToEdge
                chkPunchMarks.Checked = Me.Settings.PunchMarks
                chkCornerCrds.Checked = Me.Settings.CornerCoordinates
                ' NumericUpDown.Value is a Decimal; a saved Double outside the control's range
                ' raises an exception, caught below.
                numScale.Value = Me.Settings.MapScale
                Me.chkPrintTitlePage.Checked = Me.Settings.PrintTitlePage
                If Not Me.Settings.Header Is Nothing Then
                    Me.txtHeader.Text = Me.Settings.Header
                Else
                    Me.txtHeader.Text = ""
                End If
                If Not Me.Settings.Footer Is Nothing Then
                    Me.txtFooter.Text = Me.Settings.Footer
                Else
                    Me.txtFooter.Text = ""
                End If

                If Not Me.Settings.TitlePageText Is Nothing Then
                    ' Reverses the CR LF to LF change made in SaveSettings so the multiline text
                    ' box shows proper line breaks.
                    Me.txtTitlePage.Text = Me.Settings.TitlePageText.Replace(Chr(10), ChrW(13) & ChrW(10))
                Else
                    Me.txtTitlePage.Text = ""
                End If
            Catch ex As Exception
                goPublic.LogError(goPublic.Script.Context, goPublic.Script.Name, "frmPreparePrint", "LoadSettings", "Load from settings failed", ex.Message, "", False)
            End Try
            ' The font and each later value have their own Try, so one bad entry only leaves that
            ' control as it was.
            Try
                Dim Style As FontStyle = Me.Settings.TitlePageFontStyle
                Me.txtTitlePage.Font = New Drawing.Font(Me.Settings.TitlePageFontName, Me.Settings.TitlePageFontSize, Style)
            Catch ex As Exception
                goPublic.LogError(goPublic.Script.Context, goPublic.Script.Name, "frmPreparePrint", "LoadSettings", "LoadTitlePageFont", ex.Message, "", False)
            End Try

            Try
                Me.chkMapSharpenLevel.Checked = Me.Settings.MapSharpenLevelEnabled
            Catch ex As Exception
                goPublic.LogError(goPublic.Script.Context, goPublic.Script.Name, "frmPreparePrint", "LoadSettings", "Load map sharpen level failed", ex.Message, "", False)
            End Try

            Try
                Me.numMapSharpenLevel.Value = Me.Settings.MapSharpenLevelValue
            Catch ex As Exception
                goPublic.LogError(goPublic.Script.Context, goPublic.Script.Name, "frmPreparePrint", "LoadSettings", "Load map sharpen level value failed", ex.Message, "", False)
            End Try

            Try
                chkPagesFromBounds.Checked = Me.Settings.PagesFromBounds
            Catch ex As Exception
                goPublic.LogError(goPublic.Script.Context, goPublic.Script.Name, "frmPreparePrint", "LoadSettings", "Load pages from bounds failed", ex.Message, "", False)
            End Try

            Try
                Me.chkReliefShadingIntensity.Checked = Me.Settings.ReliefShadingIntensityEnabled
            Catch ex As Exception
                goPublic.LogError(goPublic.Script.Context, goPublic.Script.Name, "frmPreparePrint", "LoadSettings", "Load relief shading intensity failed", ex.Message, "", False)
            End Try

            Try
                Me.numReliefShadingIntensity.Value = Me.Settings.ReliefShadingIntensityValue
            Catch ex As Exception
                goPublic.LogError(goPublic.Script.Context, goPublic.Script.Name, "frmPreparePrint", "LoadSettings", "Load relief shading intensity value failed", ex.Message, "", False)
            End Try

        End If
    End Sub
    ''' <summary>
    ''' Copies the controls into Settings, then rewrites Print.xml; called from btnNext_Click, so
    ''' cancelling saves nothing.
    ''' </summary>
    Private Sub SaveSettings()

        Me.Settings.PrinterName = Me.PrintDocument.PrintDoc.PrinterSettings.PrinterName
        Me.Settings.PageLandscape = rbLandscape.Checked
        Me.Settings.PrintToEdge = chkPrintToEdge.Checked
        Me.Settings.PunchMarks = chkPunchMarks.Checked
        Me.Settings.CornerCoordinates = chkCornerCrds.Checked

        Me.Settings.MapKey = GetMapKey()
        ' Decimal control value stored as Double.
        Me.Settings.MapScale = Me.numScale.Value
        Me.Settings.PrintTitlePage = Me.chkPrintTitlePage.Checked
        Me.Settings.Header = txtHeader.Text
        Me.Settings.Footer = txtFooter.Text
        ' Stores line breaks as bare LF; LoadSettings converts them back.
        Me.Settings.TitlePageText = Me.txtTitlePage.Text.Replace(ChrW(13) & ChrW(10), Chr(10))
        Me.Settings.TitlePageFontName = Me.txtTitlePage.Font.Name
        Me.Settings.TitlePageFontSize = Me.txtTitlePage.Font.Size
        Me.Settings.TitlePageFontStyle = Me.txtTitlePage.Font.Style
        Me.Settings.MapSharpenLevelEnabled = Me.chkMapSharpenLevel.Checked
        Me.Settings.MapSharpenLevelValue = Me.numMapSharpenLevel.Value
        Me.Settings.PagesFromBounds = Me.chkPagesFromBounds.Checked
        Me.Settings.ReliefShadingIntensityEnabled = Me.chkReliefShadingIntensity.Checked
        Me.Settings.ReliefShadingIntensityValue = Me.numReliefShadingIntensity.Value

        Dim FileName As String = goPublic.ApplicationDataFolder() & "\Print.xml"

        ' Delete errors are ignored; FileMode.Create below truncates any file still there.
        Try
            If System.IO.File.Exists(FileName) Then
                System.IO.File.Delete(FileName)
            End If
        Catch ex As Exception
        End Try
        Dim fs As System.IO.FileStream = Nothing
        Try
            fs = New System.IO.FileStream(FileName, System.IO.FileMode.Create, System.IO.FileAccess.Write)
            Dim ser As System.Xml.Serialization.XmlSerializer = New System.Xml.Serialization.XmlSerializer(GetType(sPreparePrintSettings))
            ser.Serialize(fs, Me.Settings)
        Catch ex As Exception
            ' A failure is only logged; the dialog still continues.
            goPublic.LogError(goPublic.Script.Context, goPublic.Script.Name, "frmPreparePrint", "SaveSettings", "Save to settings failed", ex.Message, "", False)
        End Try

        ' The empty Catch also covers fs being Nothing when the stream could not be opened.
        Try
            fs.Close()
            fs.Dispose()
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Joins the keys of the checked maps in list order, each followed by ";"; returns an empty
    ''' string when none are checked.
    ''' </summary>
    Private Function GetMapKey() As String
        Dim MapKey As String = ""
        For Each Map As cMap In Me.lstMaps.CheckedItems
            If Map Is Nothing Then Continue For
            MapKey = MapKey & Map.Key & ";"
        Next
        Return MapKey
    End Function

    ''' <summary>
    ''' Order matters: settings are loaded before PrinterDetails and LoadMaps, which read what
    ''' LoadSettings wrote to PrintDoc and Settings.
    ''' </summary>
    Private Sub PrintPrepare_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Language()
        LoadSettings()
        ' The enable-state handlers are called directly because CheckedChanged fires only on a
        ' change, so a loaded value equal to the designer value would otherwise leave dependent
        ' controls in their designer state.
        PrintToEdge(sender, e)
        chkPrintTitlePage_CheckedChanged(sender, e)
        chkMapSharpenLevel_CheckedChanged(sender, e)
        chkReliefShadingIntensity_CheckedChanged(sender, e)
        PrinterDetails()
        LoadMaps()
        LoadPNKs()
        goPublic.PrepareFixedSizeFormAutoScroll(Me)
        ' Called once so the lists are sized before the first user resize.
        PrintPrepare_Resize(sender, e)
    End Sub
    Private Sub PrintPrepare_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Closes without touching Result, so the caller sees Cancel unless OK was already set.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub PrintPrepare_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Stretches the map list to the bottom of its group box, 12 pixels short of the edge.
        Me.lstMaps.Height = Me.gbMap.Height - Me.lstMaps.Top - 12
        ' Height runs from the list's top to 8 pixels above chkPagesFromBounds, for example tops
        ' 100 and 300 give 192; Abs keeps the value non-negative.
        Me.lstProject.Height = System.Math.Abs(Me.chkPagesFromBounds.Top - Me.lstProject.Top - 8)
    End Sub

    ''' <summary>
    ''' Applies the stored Result, so ShowDialog returns OK only after btnNext_Click.
    ''' </summary>
    Private Sub PrintPrepare_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Me.DialogResult = Me.Result
    End Sub

    ''' <summary>
    ''' Opens the printer dialog on the same PrintDoc, with page range, current page and selection
    ''' options turned off; on OK the controls are refreshed from the chosen printer.
    ''' </summary>
    Private Sub btnChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChange.Click

        Dim PrintDialog As New Windows.Forms.PrintDialog
        PrintDialog.Document = Me.PrintDocument.PrintDoc
        PrintDialog.AllowCurrentPage = False
        PrintDialog.AllowPrintToFile = True
        PrintDialog.AllowSelection = False
        PrintDialog.AllowSomePages = False
        PrintDialog.PrintToFile = False
        PrintDialog.UseEXDialog = False

        If PrintDialog.ShowDialog(goPublic.GetMainForm) = System.Windows.Forms.DialogResult.OK Then
            goPublic.RefreshWindows()
            Me.PrintDocument.PrintDoc = PrintDialog.Document
            PrinterDetails()
        End If

        PrintDialog.Dispose()
        PrintDialog = Nothing
    End Sub

    ''' <summary>
    ''' Handles Click rather than CheckedChanged, so the Checked changes made by PrinterDetails
    ''' don't run it; orientation is written straight into PrintDoc.
    ''' </summary>
    Private Sub rbPrinter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPortrait.Click, rbLandscape.Click
        If rbPortrait.Checked Then
            Me.PrintDocument.PrintDoc.DefaultPageSettings.Landscape = False
        Else
            Me.PrintDocument.PrintDoc.DefaultPageSettings.Landscape = True
        End If
    End Sub

    ''' <summary>
    ''' Printing to the edge disables the punch marks box, but its Checked value is kept and still
    ''' passed on in btnNext_Click.
    ''' </summary>
    Private Sub PrintToEdge(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPrintToEdge.CheckedChanged
        chkPunchMarks.Enabled = Not chkPrintToEdge.Checked
    End Sub

    Private Sub chkMapSharpenLevel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMapSharpenLevel.CheckedChanged
        Me.numMapSharpenLevel.Enabled = Me.chkMapSharpenLevel.Checked
    End Sub
    Private Sub chkReliefShadingIntensity_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkReliefShadingIntensity.CheckedChanged
        Me.numReliefShadingIntensity.Enabled = Me.chkReliefShadingIntensity.Checked
    End Sub


    ''' <summary>
    ''' The title page text, font button and group box are usable only while a title page is
    ''' requested.
    ''' </summary>
    Private Sub chkPrintTitlePage_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPrintTitlePage.CheckedChanged
        Me.txtTitlePage.Enabled = Me.chkPrintTitlePage.Checked
        Me.btnSelectFont.Enabled = Me.chkPrintTitlePage.Checked
        Me.gbTitlePage.Enabled = Me.chkPrintTitlePage.Checked
    End Sub

    ''' <summary>
    ''' Starts from the text box's current font; on OK that font is shown in the text box, which
    ''' SaveSettings and btnNext_Click both read.
    ''' </summary>
    Private Sub btnSelectFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectFont.Click
        Dim fd As New System.Windows.Forms.FontDialog
        fd.ShowApply = False
        fd.ShowColor = False
        fd.ShowHelp = False
        fd.Font = Me.txtTitlePage.Font
        If fd.ShowDialog(goPublic.GetMainForm) = System.Windows.Forms.DialogResult.OK Then
            goPublic.RefreshWindows()
            txtTitlePage.Font = fd.Font
            txtTitlePage.Refresh()
        End If
        fd.Dispose()
        fd = Nothing
    End Sub

    ''' <summary>
    ''' Saves settings first, then copies each option onto PrintDocument and closes with OK.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click

        SaveSettings()

        Me.PrintDocument.PrintToEdge = chkPrintToEdge.Checked
        Me.PrintDocument.PunchMarks = chkPunchMarks.Checked
        Me.PrintDocument.CornerCoordinates = chkCornerCrds.Checked
        Me.PrintDocument.PrintTitlePage = Me.chkPrintTitlePage.Checked
        ' Header, footer and title text are trimmed for printing, but saved untrimmed.
        Me.PrintDocument.PageHeaderText = txtHeader.Text.Trim
        Me.PrintDocument.PageFooterText = txtFooter.Text.Trim

        ' Each checked map is added in list order through AddMap.
        For Each Map As cMap In lstMaps.CheckedItems
            If Map Is Nothing Then Continue For
            Me.PrintDocument.AddMap(Map)
        Next

        Me.PrintDocument.MapScale = Me.numScale.Value
        ' The selection is printed unless the empty option was chosen.
        Me.PrintDocument.PrintSelection = Not rbEmpty.Checked
        Me.PrintDocument.TitlePageText = Me.txtTitlePage.Text.Trim
        Me.PrintDocument.TitlePageFont = Me.txtTitlePage.Font
        ' A disabled sharpen option is passed as 0, whatever the number box holds.
        If Me.chkMapSharpenLevel.Checked Then
            Me.PrintDocument.MapSharpenLevel = Me.numMapSharpenLevel.Value
        Else
            Me.PrintDocument.MapSharpenLevel = 0
        End If

        Me.PrintDocument.PagesFromBounds = chkPagesFromBounds.Checked

        If Me.chkReliefShadingIntensity.Checked Then
            ' Scales the control value down by 10, so 7 becomes 0.7; a disabled option is passed
            ' as 0.
            Me.PrintDocument.ReliefShadingIntensity = Me.numReliefShadingIntensity.Value / 10
        Else
            Me.PrintDocument.ReliefShadingIntensity = 0
        End If

        ' Set before Close so FormClosed copies OK into DialogResult.
        Result = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Result = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
