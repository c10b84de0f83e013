' Batch-converts every file of one chosen import format in a folder into project files in another
' folder. On load the form localizes its texts, restores both folders and the last used format
' code from saved form settings, and only then fills the format list, so that code can preselect
' an entry. The convert button validates the inputs, lists the matching files and passes each one
' to Convert. Convert chains a GPX conversion, a project-object conversion and a save. Folders and
' the format code are written back when the form closes, in the same positional order they are
' read.
Imports System.Windows.Forms

Public Class frmBatchConverter

    'local variables
    '..............................................................................
    Private LastUsedImportExportCode As String = cSettings.ImportExportGPXName


    'form load and close
    '..............................................................................
    Private Sub frmBatchConverter_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        '------------------------------------------------------------------------------------------------------------------------------

        'form localization 
        '.........................................................
        Me.Text = goPublic.GetLanguageValue(1420, "", "", "", "", "", "", "")
        Me.gbInput.Text = goPublic.GetLanguageValue(1421, "", "", "", "", "", "", "")
        Me.lbInputFolder.Text = goPublic.GetLanguageValue(1422, "", "", "", "", "", "", "")
        Me.lbInputFileType.Text = goPublic.GetLanguageValue(1423, "", "", "", "", "", "", "")
        ' The browse buttons of both groups share text 663, and both folder labels share text
        ' 1422.
        Me.btnInputFolderBrowse.Text = goPublic.GetLanguageValue(663, "", "", "", "", "", "", "")
        Me.gbOutput.Text = goPublic.GetLanguageValue(1424, "", "", "", "", "", "", "")
        Me.lbOutputFolder.Text = goPublic.GetLanguageValue(1422, "", "", "", "", "", "", "")
        Me.btnOutputFolderBrowse.Text = goPublic.GetLanguageValue(663, "", "", "", "", "", "", "")
        Me.lbInfo.Text = goPublic.GetLanguageValue(1433, "", "", "", "", "", "", "")
        Me.btnConvert.Text = goPublic.GetLanguageValue(1425, "", "", "", "", "", "", "")
        Me.btnClose.Text = goPublic.GetLanguageValue(215, "", "", "", "", "", "", "")


        'load settings
        '.........................................................
        Call Me.LoadSettingsEx()


        'format controls
        '.........................................................
        Call Me.FormatControls()


        'prepare form for fixed size
        '.........................................................
        Call goPublic.PrepareFixedSizeFormAutoScroll(Me)

    End Sub
    ''' <summary>
    ''' Escape goes through the close button handler, so closing by key still raises FormClosed and
    ''' saves the settings.
    ''' </summary>
    Private Sub frmBatchConverter_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        '....................................................................................................
        If e.KeyCode = Keys.Escape Then Call Me.btnClose_Click(sender, e)

    End Sub
    ''' <summary>
    ''' Saving here covers every way of closing, including Escape and the close button.
    ''' </summary>
    Private Sub frmBatchConverter_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        '....................................................................................................
        Call Me.SaveSettingsEx()
    End Sub
    Private Sub btnInputFolderBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInputFolderBrowse.Click
        '.....................................................................................................................................
        Dim fd As New FolderBrowserDialog
        ' A cancelled dialog leaves the text box as it was, and the dialog is disposed inside the
        ' With block either way.
        With fd
            .Description = goPublic.GetLanguageValue(1426, "", "", "", "", "", "", "")
            .RootFolder = Environment.SpecialFolder.Desktop
            .ShowNewFolderButton = False
            If .ShowDialog() = DialogResult.OK Then txtInputFolder.Text = .SelectedPath
            .Dispose()
        End With

    End Sub
    ''' <summary>
    ''' Same flow as the input browser, with its own description text 1427.
    ''' </summary>
    Private Sub btnOutputFolderBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOutputFolderBrowse.Click
        '.....................................................................................................................................
        Dim fd As New FolderBrowserDialog
        With fd
            .Description = goPublic.GetLanguageValue(1427, "", "", "", "", "", "", "")
            .RootFolder = Environment.SpecialFolder.Desktop
            .ShowNewFolderButton = False
            If .ShowDialog() = DialogResult.OK Then txtOutputFolder.Text = .SelectedPath
            .Dispose()
        End With

    End Sub
    Private Sub btnConvert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConvert.Click
        '..............................................................................................................
        Dim sIDir As String = Me.txtInputFolder.Text.Trim
        Dim sODir As String = Me.txtOutputFolder.Text.Trim
        ' SelectedItem is Nothing when the format list is empty, and the third check below catches
        ' that.
        Dim iItem As cListItem = Me.cmbInputFileType.SelectedItem


        'check input directory
        '...............................................................
        If sIDir = "" Or Not IO.Directory.Exists(sIDir) Then

            MessageBox.Show(goPublic.GetLanguageValue(1428, "", "", "", "", "", "", ""), goPublic.Script.AddOn + goPublic.GetLanguageValue(1431, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If


        'check output directory
        '...............................................................
        If sODir = "" Or Not IO.Directory.Exists(sODir) Then

            MessageBox.Show(goPublic.GetLanguageValue(1429, "", "", "", "", "", "", ""), goPublic.Script.AddOn + goPublic.GetLanguageValue(1431, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If


        'check format and file extension
        ' .....................................................................................
        If iItem Is Nothing Then

            MessageBox.Show(goPublic.GetLanguageValue(1430, "", "", "", "", "", "", ""), goPublic.Script.AddOn + goPublic.GetLanguageValue(1431, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        '...............................................................
        Dim ie As cPublic.sImportExport = CType(iItem.ItemData, cPublic.sImportExport)

        ' A format with no file-type pattern cannot drive the file search, so it gets the same
        ' warning as having no selection.
        If ie.FileType = "" Then

            MessageBox.Show(goPublic.GetLanguageValue(1430, "", "", "", "", "", "", ""), goPublic.Script.AddOn + goPublic.GetLanguageValue(1431, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If


        'convert
        '...............................................................
        Cursor.Current = Cursors.WaitCursor
        Call Me.DisplayInfo(goPublic.GetLanguageValue(1434, "", "", "", "", "", "", ""))   'inicializace a získání informace o počtu souborů
        ' The code is stored before any file is searched, so the format is preselected next time
        ' even when nothing matches or every conversion fails.
        Me.LastUsedImportExportCode = ie.Code

        ' FileType is used as the search pattern, and GetFiles called with only a pattern searches
        ' the top folder, not its subfolders.
        Dim sa() As String = IO.Directory.GetFiles(sIDir, ie.FileType)

        If sa.Length < 1 Then

            MessageBox.Show(goPublic.GetLanguageValue(1435, "", "", "", "", "", "", ""), goPublic.Script.AddOn + goPublic.GetLanguageValue(1431, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            Dim iError As Integer = 0

            ' One failing file does not stop the batch. For example, with 5 matches where the 2nd
            ' fails, all 5 are tried, iError ends at 1, and warning 1438 is shown instead of
            ' message 1432.
            For i As Integer = 0 To sa.Length - 1
                ' Text 1437 receives the current position and the total, for example 3 and 10 for
                ' the third of ten files.
                Call Me.DisplayInfo(goPublic.GetLanguageValue(1437, (i + 1).ToString, sa.Length.ToString, "", "", "", "", ""))

                If Not Me.Convert(sa(i), ie, sODir) Then iError += 1

            Next

            If iError > 0 Then
                MessageBox.Show(goPublic.GetLanguageValue(1438, "", "", "", "", "", "", ""), goPublic.Script.AddOn + goPublic.GetLanguageValue(1431, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                MessageBox.Show(goPublic.GetLanguageValue(1432, "", "", "", "", "", "", ""), goPublic.Script.AddOn + goPublic.GetLanguageValue(1431, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        End If
        ' This runs after both branches, so the info label and the cursor are reset even when no
        ' file was found.
        Call Me.DisplayInfo(goPublic.GetLanguageValue(1436, "", "", "", "", "", "", ""))   'Převod dokončen
        Cursor.Current = Cursors.Default

    End Sub
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        '...................................................................................................................
        Me.Close()
    End Sub


    'methods
    '..........................................................................................
    Private Sub FormatControls()
        '..........................................................................................
        'load data
        '.......................................................
        With Me.cmbInputFileType
            .Items.Clear()

            Dim ie As New cPublic.sImportExport

            ' Each entry of goPublic.ImportFileTypes is read as an sImportExport structure.
            For i As Integer = 0 To goPublic.ImportFileTypes.Count - 1
                ie = CType(goPublic.ImportFileTypes.Item(i), cPublic.sImportExport)


                'check file type
                Select Case ie.FileType
                    ' Entries with no file-type pattern, and these special types, are left out of
                    ' the list, so they can never be picked for batch conversion.
                    Case "", "ODB/2", "_all_", "ZMAP"
                        Continue For
                End Select


                'add item
                Dim li As New cListItem(ie.Name, ie)
                ' The item shows ie.Name and carries the whole structure in ItemData, which
                ' btnConvert_Click reads back.
                .Items.Add(li)

            Next


            'sort
            .Sorted = True


            'set default value
            If .Items.Count > 0 Then
                ' Matching uses Code, which is the value SaveSettingsEx stores, not the displayed
                ' name.
                For Each li As cListItem In .Items
                    ie = CType(li.ItemData, cPublic.sImportExport)

                    If ie.Code = Me.LastUsedImportExportCode Then
                        .SelectedItem = li
                        Exit For
                    End If
                Next

                ' Falls back to the first sorted entry when the saved code is not in the list, for
                ' example a skipped type or the ImportExportGPXName default when no setting was
                ' loaded.
                If .SelectedItem Is Nothing Then .SelectedIndex = 0

            End If

        End With

    End Sub
    ''' <summary>
    ''' Refresh repaints the label at once. The conversion loop runs on the UI thread without
    ''' yielding, so the new text would otherwise not show until the whole batch ends.
    ''' </summary>
    Private Sub DisplayInfo(ByVal Info As String)
        '................................................................
        Me.lbInfo.Text = Info
        Me.lbInfo.Refresh()

    End Sub
    ''' <summary>
    ''' Returns False as soon as either conversion step yields Nothing, and otherwise returns the
    ''' result of the save. It touches no form state.
    ''' </summary>
    Private Function Convert(ByVal InFile As String, ByVal IE As cPublic.sImportExport,
                             ByVal OutputFolder As String) As Boolean
        '..........................................................................
        Dim gpx As DravaRex.gpx11.gpxType = goPublic.GpsBabelConvertToGpx(InFile, IE, False)
        ' A Nothing result from the GPX conversion fails only this file, and the caller counts it
        ' and continues.
        If gpx Is Nothing Then Return False


        '..........................................................................
        Dim g As cGroup = goPublic.ConvertGpxToProjectObjects(gpx, IO.Path.GetFileName(InFile), False)
        ' A Nothing result here likewise fails only this file. The group was named from the input
        ' file name, extension included.
        If g Is Nothing Then Return False


        '..........................................................................
        Dim Projects As New ArrayList From
            {g}


        '..........................................................................
        Dim OutFile As String = OutputFolder.TrimEnd("\"c) & "\" & IO.Path.GetFileNameWithoutExtension(InFile) & cSettings.ProjectFileExtension

        ' The folder loses any trailing backslashes and gets exactly one, then the input's base
        ' name and the project extension follow. For example, C:\Out\ and D:\In\walk.dat give
        ' C:\Out\walk plus the extension, so inputs that differ only in extension map to the same
        ' output path.
        Return goPublic.SaveProjectEx(OutFile, Projects)


    End Function
    ''' <summary>
    ''' Entries are read by position, not by name: index 0 is the input folder, 1 the output folder
    ''' and 2 the format code, matching the order SaveSettingsEx writes. Missing entries keep the
    ''' current values, and a failed load returns before anything is set.
    ''' </summary>
    Private Sub LoadSettingsEx()
        '.........................................................
        Dim setting As New cSettings.sSetting
        Dim settings As ArrayList = Nothing
        If Not goPublic.Settings.LoadFormSettingsEx(Me.Name, settings) Then Exit Sub


        ' Errors while applying the values are logged as minor form-load errors and do not stop
        ' the form from opening.
        Try

            'set form
            '.........................................................
            If settings.Count > 0 Then
                setting = CType(settings.Item(0), cSettings.sSetting)
                Me.txtInputFolder.Text = setting.Value
            End If

            If settings.Count > 1 Then
                setting = CType(settings.Item(1), cSettings.sSetting)
                Me.txtOutputFolder.Text = setting.Value
            End If

            If settings.Count > 2 Then
                setting = CType(settings.Item(2), cSettings.sSetting)
                Me.LastUsedImportExportCode = setting.Value
            End If

        Catch ex As System.Exception
            goPublic.LogError(goPublic.Script.AddOn, goPublic.Script.CurrentSourceFile, "frmBatchConverter",
                               cSettings.ErrorLogSectionMinor, cSettings.ErrorLogSectionFormLoad, ex.Message, "", False)
        End Try

    End Sub
    ''' <summary>
    ''' The three entries must keep this order because LoadSettingsEx reads them by index. Adding at
    ''' the end keeps the existing indexes valid.
    ''' </summary>
    Private Sub SaveSettingsEx()
        '.......................................................
        Dim setting As New cSettings.sSetting
        Dim settings As New ArrayList

        setting.Name = "Input_Folder"
        setting.Value = Me.txtInputFolder.Text
        settings.Add(setting)

        setting.Name = "Output_Folder"
        setting.Value = Me.txtOutputFolder.Text
        settings.Add(setting)

        setting.Name = "Last_Used_Import_Export_Code"
        setting.Value = Me.LastUsedImportExportCode
        settings.Add(setting)


        'save
        '.......................................................
        goPublic.Settings.SaveFormSettingsEx(Me.Name, settings)

    End Sub

End Class
