' Localizes and persists the layout of the explorer window. LoadLanguage fills captions and
' tooltips from goPublic.GetLanguageValue by numeric text ID. SaveSettingsEx stores the collapsed
' flags and splitter distance of four split containers, plus the file-content toggle, as a
' 13-entry ordered list under the form's name. LoadSettingsEx reads that list back by position and
' then aligns the toggle buttons with the restored panes. The save and load order must stay in
' step, because entries are matched by index and not by name.
Imports Quo

Partial Public Class frmExplorer
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every text comes from goPublic.GetLanguageValue with a numeric ID and seven empty extra
    ''' arguments, starting with the form title. Most buttons pass the same ID for Text and Tooltip,
    ''' so the tooltip repeats the caption.
    ''' </summary>
    Private Sub LoadLanguage()
        Me.Text = goPublic.GetLanguageValue(57, "", "", "", "", "", "", "")

        ' kategorije
        tabProject.Title = goPublic.GetLanguageValue(71, "", "", "", "", "", "", "") ' project
        tabLoadedMaps.Title = goPublic.GetLanguageValue(72, "", "", "", "", "", "", "") ' loaded maps
        tabMiniMaps.Title = goPublic.GetLanguageValue(73, "", "", "", "", "", "", "") ' minimaps
        tabToolbox.Title = goPublic.GetLanguageValue(74, "", "", "", "", "", "", "") ' toolbox
        tabHistory.Title = goPublic.GetLanguageValue(922, "", "", "", "", "", "", "") ' history

        btnProjectNewGroup.Text = goPublic.GetLanguageValue(87, "", "", "", "", "", "", "") ' nova grupa
        btnProjectNewGroup.Tooltip = goPublic.GetLanguageValue(87, "", "", "", "", "", "", "")
        btnProjectNewLayer.Text = goPublic.GetLanguageValue(88, "", "", "", "", "", "", "") ' nova layer
        btnProjectNewLayer.Tooltip = goPublic.GetLanguageValue(88, "", "", "", "", "", "", "")
        btnProjectSearch.Text = goPublic.GetLanguageValue(1186, "", "", "", "", "", "", "")
        btnProjectSearch.Tooltip = goPublic.GetLanguageValue(1186, "", "", "", "", "", "", "")
        ' IDs 154 and 155 are shared by the move up/down buttons of the project, loaded-maps and
        ' user-maps groups, so editing one of these texts changes all three groups.
        btnProjectMoveUp.Text = goPublic.GetLanguageValue(154, "", "", "", "", "", "", "")
        btnProjectMoveUp.Tooltip = goPublic.GetLanguageValue(154, "", "", "", "", "", "", "")
        btnProjectMoveDown.Text = goPublic.GetLanguageValue(155, "", "", "", "", "", "", "")
        btnProjectMoveDown.Tooltip = goPublic.GetLanguageValue(155, "", "", "", "", "", "", "")
        btnShowProjectInfo.Text = goPublic.GetLanguageValue(1567, "", "", "", "", "", "", "") ' project info about project
        btnShowProjectInfo.Tooltip = goPublic.GetLanguageValue(1567, "", "", "", "", "", "", "")

        btnProjectTreeView.Text = goPublic.GetLanguageValue(50, "", "", "", "", "", "", "") ' stablo pregled
        btnProjectTreeView.Tooltip = goPublic.GetLanguageValue(50, "", "", "", "", "", "", "")
        btnProjectContent.Text = goPublic.GetLanguageValue(76, "", "", "", "", "", "", "") ' sadržaj mape
        btnProjectContent.Tooltip = goPublic.GetLanguageValue(76, "", "", "", "", "", "", "")
        ' The same ID labels lbFileContent below, so the toggle button and the list caption always
        ' read alike.
        btnProjectFileContent.Text = goPublic.GetLanguageValue(1162, "", "", "", "", "", "", "") ' file content
        btnProjectFileContent.Tooltip = goPublic.GetLanguageValue(1162, "", "", "", "", "", "", "")
        btnProjectProperties.Text = goPublic.GetLanguageValue(77, "", "", "", "", "", "", "") ' svojstva
        btnProjectProperties.Tooltip = goPublic.GetLanguageValue(77, "", "", "", "", "", "", "")
        ' Expand and collapse receive only a caption; no tooltip is assigned to them here.
        btnProjectExpand.Text = goPublic.GetLanguageValue(1586, "", "", "", "", "", "", "")
        btnProjectCollapse.Text = goPublic.GetLanguageValue(1587, "", "", "", "", "", "", "")

        ' lista datoteke dole
        lbFileContent.Text = goPublic.GetLanguageValue(1162, "", "", "", "", "", "", "")

        ' učitane mape
        btnLMapsOpen.Text = goPublic.GetLanguageValue(1282, "", "", "", "", "", "", "") ' ubaci mapu
        btnLMapsOpen.Tooltip = goPublic.GetLanguageValue(1282, "", "", "", "", "", "", "")
        btnLMapsSave.Text = goPublic.GetLanguageValue(1283, "", "", "", "", "", "", "") ' snimi mapu
        btnLMapsSave.Tooltip = goPublic.GetLanguageValue(1283, "", "", "", "", "", "", "")
        ' Unlike its neighbours, this button takes its caption and its tooltip from two different
        ' IDs, 1602 and 1603.
        btnLMapsTransferMaps.Text = goPublic.GetLanguageValue(1602, "", "", "", "", "", "", "") 'upload maps to qwms
        btnLMapsTransferMaps.Tooltip = goPublic.GetLanguageValue(1603, "", "", "", "", "", "", "")
        btnLMapsCenterMap.Text = goPublic.GetLanguageValue(79, "", "", "", "", "", "", "") ' prikaži cijelu mapu
        btnLMapsCenterMap.Tooltip = goPublic.GetLanguageValue(79, "", "", "", "", "", "", "")
        btnLMapsOriginalZoom.Text = goPublic.GetLanguageValue(80, "", "", "", "", "", "", "") ' originalni zoom
        btnLMapsOriginalZoom.Tooltip = goPublic.GetLanguageValue(80, "", "", "", "", "", "", "")
        btnLMapsUnload.Text = goPublic.GetLanguageValue(78, "", "", "", "", "", "", "") ' makni mapu
        btnLMapsUnload.Tooltip = goPublic.GetLanguageValue(78, "", "", "", "", "", "", "")
        btnLMapsMoveUp.Text = goPublic.GetLanguageValue(154, "", "", "", "", "", "", "") ' pomakni mapu gore
        btnLMapsMoveUp.Tooltip = goPublic.GetLanguageValue(154, "", "", "", "", "", "", "")
        btnLMapsMoveDown.Text = goPublic.GetLanguageValue(155, "", "", "", "", "", "", "") ' pomakni dolje
        btnLMapsMoveDown.Tooltip = goPublic.GetLanguageValue(155, "", "", "", "", "", "", "")
        btnLMapsMapLegend.Text = goPublic.GetLanguageValue(1279, "", "", "", "", "", "", "") ' izrauj legendu
        btnLMapsMapLegend.Tooltip = goPublic.GetLanguageValue(1279, "", "", "", "", "", "", "")
        btnLMapsUMaps.Text = goPublic.GetLanguageValue(1122, "", "", "", "", "", "", "") ' pregled kartografske baze
        btnLMapsUMaps.Tooltip = goPublic.GetLanguageValue(1122, "", "", "", "", "", "", "")
        ' Shares ID 77 with btnProjectProperties, so both property buttons carry the same text.
        btnLMapsProperties.Text = goPublic.GetLanguageValue(77, "", "", "", "", "", "", "") ' svojstva
        btnLMapsProperties.Tooltip = goPublic.GetLanguageValue(77, "", "", "", "", "", "", "")

        ' pregled mapa
        btnUserMapsImport.Text = goPublic.GetLanguageValue(1108, "", "", "", "", "", "", "")
        btnUserMapsImport.Tooltip = goPublic.GetLanguageValue(1108, "", "", "", "", "", "", "") ' 1108 Pridruži mapu
        btnUserMapsCenter.Text = goPublic.GetLanguageValue(1123, "", "", "", "", "", "", "")
        btnUserMapsCenter.Tooltip = goPublic.GetLanguageValue(1123, "", "", "", "", "", "", "") ' 1123 Centriraj mapu
        btnUserMapsUnload.Text = goPublic.GetLanguageValue(1124, "", "", "", "", "", "", "")
        btnUserMapsUnload.Tooltip = goPublic.GetLanguageValue(1124, "", "", "", "", "", "", "") ' 1124 Makni mapu
        btnCalibrationTool.Text = goPublic.GetLanguageValue(1228, "", "", "", "", "", "", "")
        btnCalibrationTool.Tooltip = goPublic.GetLanguageValue(1228, "", "", "", "", "", "", "") ' 1228 Kalibriraj mapu
        btnLMapsDrawMapsTilesAreas.Text = goPublic.GetLanguageValue(1444, "", "", "", "", "", "", "") ' Nacrtaj područje LMap (tuš) na PRM
        btnLMapsDrawMapsTilesAreas.Tooltip = goPublic.GetLanguageValue(1444, "", "", "", "", "", "", "")
        btnUserMapsMoveUp.Text = goPublic.GetLanguageValue(154, "", "", "", "", "", "", "") ' pomakni gore
        btnUserMapsMoveUp.Tooltip = goPublic.GetLanguageValue(154, "", "", "", "", "", "", "")
        btnUserMapsMoveDown.Text = goPublic.GetLanguageValue(155, "", "", "", "", "", "", "") ' pomakni dolje
        btnUserMapsMoveDown.Tooltip = goPublic.GetLanguageValue(155, "", "", "", "", "", "", "")

        ' These two buttons are the fields declared at the end of this class.
        Me.btnUserMaps.Text = goPublic.GetLanguageValue(81, "", "", "", "", "", "", "")
        Me.btnResFiles.Text = goPublic.GetLanguageValue(82, "", "", "", "", "", "", "") ' resource files

        ' povijest
        btnUndo.Text = goPublic.GetLanguageValue(51, "", "", "", "", "", "", "") ' poništi
        btnUndo.Tooltip = goPublic.GetLanguageValue(51, "", "", "", "", "", "", "")
        btnRedo.Text = goPublic.GetLanguageValue(52, "", "", "", "", "", "", "") ' ponovi
        btnRedo.Tooltip = goPublic.GetLanguageValue(52, "", "", "", "", "", "", "")
        btnClear.Text = goPublic.GetLanguageValue(326, "", "", "", "", "", "", "") ' očisti
        btnClear.Tooltip = goPublic.GetLanguageValue(326, "", "", "", "", "", "", "")
        btnHistoryOnOff.Text = goPublic.GetLanguageValue(366, "", "", "", "", "", "", "") ' uključi/isključi
        btnHistoryOnOff.Tooltip = goPublic.GetLanguageValue(366, "", "", "", "", "", "", "")
    End Sub

    ''' <summary>
    ''' Restores the pane layout written by SaveSettingsEx. Entries are read by index 0 to 12 in the
    ''' exact order SaveSettingsEx appends them, and their Name fields are never checked.
    ''' </summary>
    Private Sub LoadSettingsEx()
        Dim sSet As New cSettings.sSetting
        Dim als As ArrayList = Nothing

        ' When the settings store reports failure, the method returns before the final block, so
        ' the toggle buttons keep their designer states instead of being synced.
        If Not goPublic.Settings.LoadFormSettingsEx(Me.Name, als) Then Return

        Try
            ' Each index is guarded by the count, so a shorter list applies only its leading
            ' entries. A 7-item list, for example, restores the project panes and the file-content
            ' toggle and leaves both map split containers at their designer layout.
            If als.Count > 0 Then
                sSet = CType(als(0), cSettings.sSetting)
                ' Value holds Boolean.ToString text such as "True", which CBool converts back; any
                ' other text throws and jumps to the Catch.
                scProjectObjects.Panel1Collapsed = CBool(sSet.Value)
            End If
            If als.Count > 1 Then
                sSet = CType(als(1), cSettings.sSetting)
                scProjectObjects.Panel2Collapsed = CBool(sSet.Value)
            End If
            If als.Count > 2 Then
                sSet = CType(als(2), cSettings.sSetting)
                ' Val reads the leading number of the text, so "250" gives 250 and non-numeric
                ' text gives 0; CInt then converts that Double. A distance the container rejects
                ' throws, which ends the restore at this entry.
                scProjectObjects.SplitterDistance = CInt(Val(sSet.Value))
            End If

            If als.Count > 3 Then
                sSet = CType(als(3), cSettings.sSetting)
                scProjectMain.Panel1Collapsed = CBool(sSet.Value)
            End If
            If als.Count > 4 Then
                sSet = CType(als(4), cSettings.sSetting)
                scProjectMain.Panel2Collapsed = CBool(sSet.Value)
            End If
            If als.Count > 5 Then
                sSet = CType(als(5), cSettings.sSetting)
                scProjectMain.SplitterDistance = CInt(Val(sSet.Value))
            End If

            ' Index 6 is the file-content toggle, which sits between the project and map groups
            ' just as in the save order.
            If als.Count > 6 Then
                sSet = CType(als(6), cSettings.sSetting)
                btnProjectFileContent.Checked = CBool(sSet.Value)
            End If

            If als.Count > 7 Then
                sSet = CType(als(7), cSettings.sSetting)
                scLMapsUMaps.Panel1Collapsed = CBool(sSet.Value)
            End If
            If als.Count > 8 Then
                sSet = CType(als(8), cSettings.sSetting)
                scLMapsUMaps.Panel2Collapsed = CBool(sSet.Value)
            End If
            If als.Count > 9 Then
                sSet = CType(als(9), cSettings.sSetting)
                scLMapsUMaps.SplitterDistance = CInt(Val(sSet.Value))
            End If

            If als.Count > 10 Then
                sSet = CType(als(10), cSettings.sSetting)
                scLMapsMain.Panel1Collapsed = CBool(sSet.Value)
            End If
            If als.Count > 11 Then
                sSet = CType(als(11), cSettings.sSetting)
                scLMapsMain.Panel2Collapsed = CBool(sSet.Value)
            End If
            If als.Count > 12 Then
                sSet = CType(als(12), cSettings.sSetting)
                scLMapsMain.SplitterDistance = CInt(Val(sSet.Value))
            End If

        Catch ex As Exception
            ' A failure is only logged. Entries after the failing one are skipped, but the button
            ' sync below still runs on whatever state had been reached.
            goPublic.LogError(CStr(goPublic.Script.Name), CStr(goPublic.Script.Version), "frmExplorer", "LoadSettingsEx", "", ex.Message, "", False)
        End Try

        ' Runs after the restore so each toggle button shows whether its pane is visible: Checked
        ' is the inverse of that pane's collapsed flag.
        btnProjectTreeView.Checked = Not scProjectObjects.Panel1Collapsed
        btnProjectContent.Checked = Not scProjectObjects.Panel2Collapsed
        btnProjectProperties.Checked = Not scProjectMain.Panel2Collapsed
        btnLMapsUMaps.Checked = Not scLMapsUMaps.Panel2Collapsed
        btnLMapsProperties.Checked = Not scLMapsMain.Panel2Collapsed

        ' The file list and its caption follow the toggle, whether it was restored from index 6 or
        ' left at its designer value.
        lbFileContent.Visible = btnProjectFileContent.Checked
        lstFileContent.Visible = btnProjectFileContent.Checked
    End Sub

    ''' <summary>
    ''' Captures each of the four split containers as a triple of first-panel collapsed,
    ''' second-panel collapsed and splitter distance, with the file-content toggle between the
    ''' project and map groups.
    ''' </summary>
    Private Sub SaveSettingsEx()
        Dim sSet As New cSettings.sSetting
        Dim als As New ArrayList
        ' The order of the Add calls fixes each entry's index for LoadSettingsEx. Any entry
        ' inserted or moved here must be mirrored there, and new entries belong at the end so that
        ' older saved lists still line up.
        sSet.Name = "ProjectObjPanel1Collapsed"
        ' Boolean.ToString yields "True" or "False", the text that CBool parses on load.
        sSet.Value = scProjectObjects.Panel1Collapsed.ToString
        als.Add(sSet)
        sSet.Name = "ProjectObjPanel2Collapsed"
        sSet.Value = scProjectObjects.Panel2Collapsed.ToString
        als.Add(sSet)
        sSet.Name = "ProjectObjSplDistance"
        sSet.Value = scProjectObjects.SplitterDistance.ToString
        als.Add(sSet)
        sSet.Name = "ProjectMainPanel1Collapsed"
        sSet.Value = scProjectMain.Panel1Collapsed.ToString
        als.Add(sSet)
        sSet.Name = "ProjectMainPanel2Collapsed"
        sSet.Value = scProjectMain.Panel2Collapsed.ToString
        als.Add(sSet)
        sSet.Name = "ProjectMainSplDistance"
        sSet.Value = scProjectMain.SplitterDistance.ToString
        als.Add(sSet)
        ' Stored at index 6, matching the position LoadSettingsEx reads for btnProjectFileContent.
        sSet.Name = "FileContentVisible"
        sSet.Value = btnProjectFileContent.Checked.ToString
        als.Add(sSet)

        sSet.Name = "LMapsUMapsPanel1Collapsed"
        sSet.Value = scLMapsUMaps.Panel1Collapsed.ToString
        als.Add(sSet)
        sSet.Name = "LMapsUMapsPanel2Collapsed"
        sSet.Value = scLMapsUMaps.Panel2Collapsed.ToString
        als.Add(sSet)
        sSet.Name = "LMapsUMapsSplDistance"
        sSet.Value = scLMapsUMaps.SplitterDistance.ToString
        als.Add(sSet)
        sSet.Name = "LMapsMainPanel1Collapsed"
        sSet.Value = scLMapsMain.Panel1Collapsed.ToString
        als.Add(sSet)
        sSet.Name = "LMapsMainPanel2Collapsed"
        sSet.Value = scLMapsMain.Panel2Collapsed.ToString
        als.Add(sSet)
        sSet.Name = "LMapsMainSplDistance"
        sSet.Value = scLMapsMain.SplitterDistance.ToString
        als.Add(sSet)

        ' Stored under Me.Name, the same key LoadSettingsEx passes when reading the list back.
        goPublic.Settings.SaveFormSettingsEx(Me.Name, als)
    End Sub


    ' The buttons of the user maps and the resource files, whose texts the language loader above
    ' sets; no bar of this window shows them.
    Friend WithEvents btnUserMaps As New DevComponents.DotNetBar.ButtonItem
    ''' <summary>
    ''' As New creates both buttons together with the form instance, so LoadLanguage can set their
    ''' Text without checking for Nothing.
    ''' </summary>
    Friend WithEvents btnResFiles As New DevComponents.DotNetBar.ButtonItem
End Class
