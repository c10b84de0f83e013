' The preferences dialog copies goPublic.Settings into its controls when it loads. Two handlers
' write a changed value straight back to the settings and redraw the profile at once. bLoading
' stays True from construction until frmPreferences_Load has filled every control, so the handlers
' that check it ignore the events raised by that filling. The startup tab is a two-level tree
' built by LoadStartupPlugins, and GetStartupPlugins turns its checked leaves back into one
' %-separated string of tags. Closing the dialog calls goPublic.Restart only when bReloadQuo was
' set after the last load.
Imports Crownwood.DotNetMagic.Menus
Imports Crownwood.DotNetMagic2005.Controls

Partial Public Class frmPreferences
    Inherits System.Windows.Forms.Form

    Public AllowShowAll As Boolean = False
    Public AllowHideAll As Boolean = False
    Public ReceiveMapMessages As Boolean = False
    Public ReceiveDrawMessages As Boolean = False
    Public ReceiveSystemMessages As Boolean = False
    ''' <summary>
    ''' Reset to False at the start of each load; frmPreferences_Closed restarts the application
    ''' when it is True.
    ''' </summary>
    Private bReloadQuo As Boolean = False
    ''' <summary>
    ''' While True, the ValueChanged/CheckedChanged handlers that test it return at once, so filling
    ''' a control does not rewrite a setting or redraw the profile.
    ''' </summary>
    Private bLoading As Boolean = False

    ''' <summary>
    ''' Rebuilds treeStartup with two parents, markers/calculators and then databases. Each leaf's
    ''' Tag is a one-character prefix plus an identifier: "+" and the menu command's Description, or
    ''' "$" and the database Key. A leaf starts checked when IndexOf finds that tag in
    ''' goPublic.Settings.StartupPlugins.
    ''' </summary>
    Private Sub LoadStartupPlugins()
        Dim objNode As Node = Nothing
        treeStartup.Nodes.Clear()
        'Add node for markers and calculators
        Dim objNodeMarkersCalculators As New Node(goPublic.GetLanguageValue(39, "", "", "", "", "", "", ""))
        treeStartup.Nodes.Add(objNodeMarkersCalculators)
        'Add all markers and calculators
        For Each objMarkerCalculator As MenuCommand In My.Forms.frmMain.MenuMarkersCalculators.MenuCommands
            ' Menu entries whose text is "-" are separators and get no leaf.
            If objMarkerCalculator.Text <> "-" Then
                objNode = New Node(objMarkerCalculator.Text)
                objNode.Tag = "+" & objMarkerCalculator.Description
                objNode.CheckStates = NodeCheckStates.TwoStateCheck
                If goPublic.Settings.StartupPlugins.IndexOf(objNode.Tag) > -1 Then objNode.Checked = True
                objNodeMarkersCalculators.Nodes.Add(objNode)
            End If
        Next objMarkerCalculator
        'Add node for databases
        Dim objNodeDatabases As New Node(goPublic.GetLanguageValue(962, "", "", "", "", "", "", ""))
        treeStartup.Nodes.Add(objNodeDatabases)
        'Add all databases
        For Each objDatabase As cDatabase In goPublic.Databases
            objNode = New Node(objDatabase.Name)
            objNode.Tag = "$" & objDatabase.Key
            objNode.CheckStates = NodeCheckStates.TwoStateCheck
            If goPublic.Settings.StartupPlugins.IndexOf(objNode.Tag) > -1 Then objNode.Checked = True
            ' Activated databases keep the default colour and no tooltip. Otherwise the node is
            ' blue with the subscription text if a valid subscription exists, red with the
            ' subscription text if it is invalid, and red with language text 1400 (given the
            ' database name) if there is none.
            If objDatabase.Activated = False Then
                'Check expiration date
                If objDatabase.Subscription.Exists = True Then
                    'Check validity
                    If objDatabase.Subscription.IsValid = True Then
                        objNode.ForeColor = Color.Blue
                    Else
                        objNode.ForeColor = Color.Red
                    End If
                    objNode.Tooltip = objDatabase.Subscription.ToString
                Else
                    objNode.ForeColor = Color.Red
                    objNode.Tooltip = goPublic.GetLanguageValue(1400, objDatabase.Name, "", "", "", "", "", "")
                End If
            End If
            objNodeDatabases.Nodes.Add(objNode)
        Next objDatabase
        ' Expands both parents so every leaf and its check box is visible when the tab opens.
        treeStartup.ExpandAll()
    End Sub

    ''' <summary>
    ''' Builds "&lt;value&gt;% - " plus language text 704. For any value from 10 through 800, a line
    ''' feed and text 705 follow. For example, 250 gives two lines, while 5 or 900 gives only the
    ''' first line.
    ''' </summary>
    Private Function GetTooltipTextForTrackBar(intPer As Integer) As String
        Dim sTemp As String = intPer.ToString & "% - " & goPublic.GetLanguageValue(704, "", "", "", "", "", "", "") & ""
        Select Case intPer
            Case 10 To 50 : sTemp &= Chr(10) & goPublic.GetLanguageValue(705, "", "", "", "", "", "", "")
            Case 51 To 100 : sTemp &= Chr(10) & goPublic.GetLanguageValue(705, "", "", "", "", "", "", "")
            Case 101 To 200 : sTemp &= Chr(10) & goPublic.GetLanguageValue(705, "", "", "", "", "", "", "")
            Case 201 To 300 : sTemp &= Chr(10) & goPublic.GetLanguageValue(705, "", "", "", "", "", "", "")
            Case 301 To 400 : sTemp &= Chr(10) & goPublic.GetLanguageValue(705, "", "", "", "", "", "", "")
            Case 401 To 500 : sTemp &= Chr(10) & goPublic.GetLanguageValue(705, "", "", "", "", "", "", "")
            Case 501 To 600 : sTemp &= Chr(10) & goPublic.GetLanguageValue(705, "", "", "", "", "", "", "")
            Case 601 To 700 : sTemp &= Chr(10) & goPublic.GetLanguageValue(705, "", "", "", "", "", "", "")
            Case 701 To 800 : sTemp &= Chr(10) & goPublic.GetLanguageValue(705, "", "", "", "", "", "", "")
        End Select
        Return sTemp
    End Function

    ''' <summary>
    ''' Walks only the second level of treeStartup, so the two parent nodes never contribute.
    ''' Checked tags are appended in tree order, each followed by "%".
    ''' </summary>
    Private Function GetStartupPlugins() As String
        Dim strPlugins As String = ""
        Dim objParentNode As Node
        For Each objParentNode In treeStartup.Nodes
            For Each objNode As Node In objParentNode.Nodes
                If objNode.Checked = True Then strPlugins = strPlugins + objNode.Tag + "%"
            Next objNode
        Next objParentNode
        ' With leaves "+A" and "$B" checked, the loop builds "+A%$B%" and this returns "+A%$B".
        ' With nothing checked it returns an empty string.
        Return strPlugins.TrimEnd("%"c)
    End Function

    Public Sub New()
        ' Raised before InitializeComponent, so change events fired while the designer code sets
        ' initial control values are ignored as well.
        bLoading = True
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Order matters here: bLoading is raised first, every control is filled, and only then is
    ''' bLoading cleared. After that, the scroll setup and the map buffer tooltip run.
    ''' </summary>
    Private Sub frmPreferences_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        bLoading = True
        tabPreferences.SelectedIndex = 0 'Select first tab
        bReloadQuo = False
        'Setting values
        LoadLanguage()
        LoadGeneral()
        LoadListeners()
        ' The stored value is a fraction and the box shows a percentage of see-through. A stored
        ' 0.8 shows as 100 - 80 = 20.
        numWindowTransparency.Value = CDec(100 - goPublic.Settings.FormTransparencyValue * 100)
        numMonitorWidth.Value = goPublic.Settings.MonitorWidthInMillimeters
        numGradeConsideredAsLevel.Value = goPublic.Settings.GradeConsideredAsLevel
        ' Tag keeps the loaded value next to the box, because the ValueChanged handler overwrites
        ' the setting as soon as the user changes it.
        numGradeConsideredAsLevel.Tag = goPublic.Settings.GradeConsideredAsLevel
        numSimplifyTolerance.Value = goPublic.Settings.SimplifyTolerance
        chkShowTooltipOnMap.Checked = goPublic.Settings.ShowTooltipOnMap
        chkAutoSortLoadedMaps.Checked = goPublic.Settings.AutoSortLoadedMaps
        chkAutoSetZoomLevelOnMapLoad.Checked = goPublic.Settings.AutoSetZoomLevelOnMapLoad
        chkLockMoveToPointsOnly.Checked = goPublic.Settings.LockMoveToPointsOnly
        chkOpenLastProjectAtStartup.Checked = goPublic.Settings.OpenLastProjectAtStartup
        chkDisplayNegativeBearing.Checked = goPublic.Settings.DisplayNegativeBearing
        chkProjectTreeCheckboxes.Checked = goPublic.Settings.ProjectTreeCheckboxes
        chkCheckForQuoDVD.Checked = goPublic.Settings.CheckForQuoDvdOnStart
        chkShowNoteInTooltipOnMap.Checked = goPublic.Settings.ShowNoteInTooltipOnMap
        chkAutoRenamePointsAfterEdit.Checked = goPublic.Settings.AutoRenamePointsAfterEdit
        chkShowNewWaypointWindow.Checked = goPublic.Settings.ShowNewWaypointWindow
        chkCreateProjectBakFile.Checked = goPublic.Settings.CreateProjectBakFileAfterOpen
        chkDeleteProjectsBakFiles.Checked = goPublic.Settings.DeleteProjectsBakFilesOnExit
        ' Setting this directly is needed because CheckedChanged does not fire when the loaded
        ' value equals the box's current state.
        chkDeleteProjectsBakFiles.Enabled = chkCreateProjectBakFile.Checked
        chkDrawGradeConsideredAsLevelOnProfile.Checked = goPublic.Settings.DrawGradeConsideredAsLevelOnProfile
        ' As with the grade box, Tag holds the loaded value while the handler writes changes into
        ' the settings at once.
        chkDrawGradeConsideredAsLevelOnProfile.Tag = goPublic.Settings.DrawGradeConsideredAsLevelOnProfile
        LoadMessagesTree()
        trkMapBuffer.Value = goPublic.Settings.MapBuffer
        LoadSmoothing(Me.cmbSmoothingMO, goPublic.Settings.Layers1Smoothing)
        LoadSmoothing(Me.cmbSmoothingRTO, goPublic.Settings.DrawingSmoothing)
        LoadSmoothing(Me.cmbSmoothingP, goPublic.Settings.PluginsSmoothing)
        'Directories
        If goPublic.Settings.Quo1xMapsFolder <> "" Then
            lbQuo1xMapsFolder.Text = goPublic.Settings.Quo1xMapsFolder
        Else
            ' An empty folder setting shows language text 1073 in the label in place of a path.
            lbQuo1xMapsFolder.Text = goPublic.GetLanguageValue(1073, "", "", "", "", "", "", "")
        End If
        chkUseQuo1xMaps.Checked = goPublic.Settings.UseQuo1xMaps
        lbMapsFolder.Text = goPublic.Settings.MapsFolder
        lbDataFolder.Text = goPublic.Settings.DataFolder
        lbPluginsFolder.Text = goPublic.Settings.PluginsFolder
        ' The Quo 1.x maps group is both usable and shown only when goPublic.Script.IsDVD is True.
        gbQuo1xMaps.Enabled = goPublic.Script.IsDVD
        gbQuo1xMaps.Visible = goPublic.Script.IsDVD
        ' While goPublic.RedirectEnabled is set, none of the folder groups can be changed.
        gbMapsFolder.Enabled = Not goPublic.RedirectEnabled
        gbDataFolder.Enabled = Not goPublic.RedirectEnabled
        gbPluginsFolder.Enabled = Not goPublic.RedirectEnabled
        gbTempDownloadFolder.Enabled = Not goPublic.RedirectEnabled
        'Proxy
        chkUseProxyServer.Checked = goPublic.Settings.ProxyEnabled
        txtProxyAddress.Text = goPublic.Settings.ProxyAddress
        txtProxyPort.Text = goPublic.Settings.ProxyPort.ToString
        txtProxyUsername.Text = goPublic.Settings.ProxyUsername
        txtProxyPassword.Text = goPublic.Settings.ProxyPassword
        txtProxyDomain.Text = goPublic.Settings.ProxyDomain
        lbTempDownloadFolder.Text = goPublic.Settings.TempDownloadFolder
        chkGoogleEarthStartAtStartup.Checked = goPublic.Settings.GoogleEarthStartAtStartup
        LoadStartupPlugins()
        ' Cleared only after LoadStartupPlugins, so from here on the value-change handlers act on
        ' user edits.
        bLoading = False
        goPublic.PrepareFixedSizeFormAutoScroll(Me)
        __OnLoad(sender, e)
        ' Once the dialog is filled, the main form's cursor is put back to the default.
        My.Forms.frmMain.Cursor = Cursors.Default
    End Sub

    Private Sub frmPreferences_Closed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Runs however the form closes, including Escape through the KeyDown handler.
        If bReloadQuo = True Then goPublic.Restart()
    End Sub

    Private Sub frmPreferences_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

#Region "General"
    Private Sub numGradeConsideredAsLevel_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numGradeConsideredAsLevel.ValueChanged
        ' Ignores the value assignment made during load. After load, every change is saved
        ' immediately and the profile redrawn, with no separate apply step.
        If bLoading = True Then Return
        goPublic.Settings.GradeConsideredAsLevel = numGradeConsideredAsLevel.Value
        goPublic.RedrawProfile(True)
    End Sub

    ''' <summary>
    ''' No bLoading test is needed, because this only toggles whether the delete-backups box is
    ''' usable and never writes a setting.
    ''' </summary>
    Private Sub chkCreateProjectBakFile_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkCreateProjectBakFile.CheckedChanged
        chkDeleteProjectsBakFiles.Enabled = chkCreateProjectBakFile.Checked
    End Sub

    Private Sub chkDrawGradeConsideredAsLevelOnProfile_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDrawGradeConsideredAsLevelOnProfile.CheckedChanged
        ' Same pattern as the grade box: skipped during load, then each toggle is saved and the
        ' profile redrawn.
        If bLoading = True Then Return
        goPublic.Settings.DrawGradeConsideredAsLevelOnProfile = chkDrawGradeConsideredAsLevelOnProfile.Checked
        goPublic.RedrawProfile(True)
    End Sub
#End Region

#Region "Performance"
    Private Sub trkMapBuffer_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles trkMapBuffer.MouseEnter
        ' Refreshed on hover as well as on scroll, so the tooltip always matches the current
        ' position.
        toolTip.SetToolTip(Me.trkMapBuffer, GetTooltipTextForTrackBar(trkMapBuffer.Value))
    End Sub

    Private Sub trkMapBuffer_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles trkMapBuffer.Scroll
        toolTip.SetToolTip(Me.trkMapBuffer, GetTooltipTextForTrackBar(trkMapBuffer.Value))
    End Sub

    Private Sub btnClearMapBuffer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClearMapBuffer.Click
        ' Text 1713 is the question and the caption is the script logo followed by text 1714. Yes
        ' is the default button.
        Dim decision As DialogResult = MessageBox.Show(goPublic.GetLanguageValue(1713, "", "", "", "", "", "", ""), goPublic.Script.GetLogo + goPublic.GetLanguageValue(1714, "", "", "", "", "", "", ""), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
        ' The tile buffers are reset only after a Yes, with the wait cursor shown while
        ' goPublic.ResetTileBuffers runs.
        If decision = Windows.Forms.DialogResult.Yes Then
            'Show wait cursor
            goPublic.SetMouseCursor(Cursors.WaitCursor)
            'Clear maps cache
            goPublic.ResetTileBuffers()
            'Show default cursor
            goPublic.SetMouseCursor(Cursors.Default)
        End If
    End Sub
#End Region

#Region "Directories"
    'Directories
    Private Sub btnBrowseQuo1xMapsFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseQuo1xMapsFolder.Click
        ' The dialog opens at the folder now shown in the label, and a chosen path goes only into
        ' the label text. The dialog is disposed after use whatever the result.
        Dim objOrtsuchen As New System.Windows.Forms.FolderBrowserDialog
        objOrtsuchen.Description = goPublic.GetLanguageValue(1072, "", "", "", "", "", "", "")
        objOrtsuchen.RootFolder = Environment.SpecialFolder.Desktop
        objOrtsuchen.SelectedPath = lbQuo1xMapsFolder.Text
        objOrtsuchen.ShowNewFolderButton = False
        If objOrtsuchen.ShowDialog(goPublic.GetMainForm) = Windows.Forms.DialogResult.OK Then
            lbQuo1xMapsFolder.Text = objOrtsuchen.SelectedPath
        End If
        objOrtsuchen.Dispose()
    End Sub

    ''' <summary>
    ''' Same browse pattern as above, for the maps folder with prompt text 996.
    ''' </summary>
    Private Sub btnBrowseMapsFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseMapsFolder.Click
        Dim objOrtsuchen As New System.Windows.Forms.FolderBrowserDialog
        objOrtsuchen.Description = goPublic.GetLanguageValue(996, "", "", "", "", "", "", "")
        objOrtsuchen.RootFolder = Environment.SpecialFolder.Desktop
        objOrtsuchen.SelectedPath = lbMapsFolder.Text
        objOrtsuchen.ShowNewFolderButton = False
        If objOrtsuchen.ShowDialog(goPublic.GetMainForm) = Windows.Forms.DialogResult.OK Then
            lbMapsFolder.Text = objOrtsuchen.SelectedPath
        End If
        objOrtsuchen.Dispose()
    End Sub

    ''' <summary>
    ''' Same browse pattern, for the data folder with prompt text 997.
    ''' </summary>
    Private Sub btnBrowseDataFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseDataFolder.Click
        Dim objOrtsuchen As New System.Windows.Forms.FolderBrowserDialog
        objOrtsuchen.Description = goPublic.GetLanguageValue(997, "", "", "", "", "", "", "")
        objOrtsuchen.RootFolder = Environment.SpecialFolder.Desktop
        objOrtsuchen.SelectedPath = lbDataFolder.Text
        objOrtsuchen.ShowNewFolderButton = False
        If objOrtsuchen.ShowDialog(goPublic.GetMainForm) = Windows.Forms.DialogResult.OK Then
            lbDataFolder.Text = objOrtsuchen.SelectedPath
        End If
        objOrtsuchen.Dispose()
    End Sub

    ''' <summary>
    ''' Same browse pattern, for the plugins folder with prompt text 1569.
    ''' </summary>
    Private Sub btnBrowsePluginsFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowsePluginsFolder.Click
        Dim objOrtsuchen As New System.Windows.Forms.FolderBrowserDialog
        objOrtsuchen.Description = goPublic.GetLanguageValue(1569, "", "", "", "", "", "", "")
        objOrtsuchen.RootFolder = Environment.SpecialFolder.Desktop
        objOrtsuchen.SelectedPath = lbPluginsFolder.Text
        objOrtsuchen.ShowNewFolderButton = False
        If objOrtsuchen.ShowDialog(goPublic.GetMainForm) = Windows.Forms.DialogResult.OK Then
            lbPluginsFolder.Text = objOrtsuchen.SelectedPath
        End If
        objOrtsuchen.Dispose()
    End Sub
#End Region
#Region "Loading"

    ''' <summary>Captions in the current language, and the language list with the current language selected.</summary>
    Private Sub LoadLanguage()
        LanguageUpdate_ControlsText()
        LanguageUpdate_PopulateLanguageCombo()
    End Sub

    ''' <summary>The profile list (current country code selected) and the map interpolation list.</summary>
    Private Sub LoadGeneral()
        LanguageUpdate_PopulateApplicationProfileComboBox()
        LanguageUpdate_Load_cmbMapsInterpolation()
    End Sub

    ''' <summary>
    ''' The change handlers of this dialog are bound by Handles and are kept quiet by bLoading while the
    ''' controls are filled, so there is nothing to attach here.
    ''' </summary>
    Private Sub LoadListeners()
    End Sub

    ''' <summary>This dialog has no tree of messages to fill (its only tree is the startup list, LoadStartupPlugins).</summary>
    Private Sub LoadMessagesTree()
    End Sub

    ''' <summary>
    ''' Fills a smoothing list with the modes of System.Drawing.Drawing2D.SmoothingMode in value order (the
    ''' index is the stored setting, which the drawing code assigns to Graphics.SmoothingMode) and selects
    ''' Value. Tag keeps the value for btnCancel_Click.
    ''' </summary>
    Private Sub LoadSmoothing(ByVal cmb As ComboBox, ByVal Value As Integer)
        cmb.Items.Clear()
        ' Default through AntiAlias are the values 0 to 4, so five entries are added and the list
        ' index equals the enum value. Invalid is excluded.
        For i As Integer = Drawing2D.SmoothingMode.Default To Drawing2D.SmoothingMode.AntiAlias
            cmb.Items.Add(CType(i, Drawing2D.SmoothingMode).ToString)
        Next
        ' A stored 4 selects "AntiAlias". A value outside 0 to 4 is rejected by SelectedIndex with
        ' an exception.
        cmb.SelectedIndex = Value
        cmb.Tag = Value
    End Sub

    ''' <summary>Once loaded: the map buffer's tooltip shows the loaded value.</summary>
    Private Sub __OnLoad(ByVal sender As Object, ByVal e As EventArgs)
        ' Called once bLoading has been cleared, so the tooltip reflects the MapBuffer value the
        ' trackbar was loaded with.
        toolTip.SetToolTip(Me.trkMapBuffer, GetTooltipTextForTrackBar(trkMapBuffer.Value))
    End Sub

#End Region

End Class
