Partial Class frmPreferences
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPreferences))
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.chkShowTooltipOnMap = New System.Windows.Forms.CheckBox()
        Me.lbApplicationLanguage = New System.Windows.Forms.Label()
        Me.cmbApplicationLanguage = New System.Windows.Forms.ComboBox()
        Me.lbWindowTransparencyValue = New System.Windows.Forms.Label()
        Me.numWindowTransparency = New System.Windows.Forms.NumericUpDown()
        Me.numMonitorWidth = New System.Windows.Forms.NumericUpDown()
        Me.lbMonitorWidth = New System.Windows.Forms.Label()
        Me.gbMaps = New System.Windows.Forms.GroupBox()
        Me.btnClearMapBuffer = New System.Windows.Forms.Button()
        Me.lbMapBufferInfo = New System.Windows.Forms.Label()
        Me.lbMapsInterpolation = New System.Windows.Forms.Label()
        Me.lbMapBufferMax = New System.Windows.Forms.Label()
        Me.cmbMapsInterpolation = New System.Windows.Forms.ComboBox()
        Me.lbMapBufferMin = New System.Windows.Forms.Label()
        Me.lbMapBuffer = New System.Windows.Forms.Label()
        Me.trkMapBuffer = New System.Windows.Forms.TrackBar()
        Me.tabPreferences = New Crownwood.DotNetMagic2005.Controls.TabControl()
        Me.tabGeneral = New Crownwood.DotNetMagic2005.Controls.TabPage()
        Me.chkDrawGradeConsideredAsLevelOnProfile = New System.Windows.Forms.CheckBox()
        Me.chkDeleteProjectsBakFiles = New System.Windows.Forms.CheckBox()
        Me.chkCreateProjectBakFile = New System.Windows.Forms.CheckBox()
        Me.lbApplicationProfile = New System.Windows.Forms.Label()
        Me.cmbApplicationProfile = New System.Windows.Forms.ComboBox()
        Me.chkShowNewWaypointWindow = New System.Windows.Forms.CheckBox()
        Me.chkAutoRenamePointsAfterEdit = New System.Windows.Forms.CheckBox()
        Me.chkShowNoteInTooltipOnMap = New System.Windows.Forms.CheckBox()
        Me.chkCheckForQuoDVD = New System.Windows.Forms.CheckBox()
        Me.chkProjectTreeCheckboxes = New System.Windows.Forms.CheckBox()
        Me.chkDisplayNegativeBearing = New System.Windows.Forms.CheckBox()
        Me.chkOpenLastProjectAtStartup = New System.Windows.Forms.CheckBox()
        Me.numSimplifyTolerance = New System.Windows.Forms.NumericUpDown()
        Me.lbSimplifyToleranceCap = New System.Windows.Forms.Label()
        Me.numGradeConsideredAsLevel = New System.Windows.Forms.NumericUpDown()
        Me.lbGradeConsideredAsLevelCap = New System.Windows.Forms.Label()
        Me.chkLockMoveToPointsOnly = New System.Windows.Forms.CheckBox()
        Me.chkAutoSetZoomLevelOnMapLoad = New System.Windows.Forms.CheckBox()
        Me.chkAutoSortLoadedMaps = New System.Windows.Forms.CheckBox()
        Me.lbLangInfo = New System.Windows.Forms.Label()
        Me.tabGraphics = New Crownwood.DotNetMagic2005.Controls.TabPage()
        Me.gbDrawing = New System.Windows.Forms.GroupBox()
        Me.cmbSmoothingP = New System.Windows.Forms.ComboBox()
        Me.lbPlugins = New System.Windows.Forms.Label()
        Me.lbMapObjects = New System.Windows.Forms.Label()
        Me.cmbSmoothingMO = New System.Windows.Forms.ComboBox()
        Me.cmbSmoothingRTO = New System.Windows.Forms.ComboBox()
        Me.lbRealTimeObjects = New System.Windows.Forms.Label()
        Me.tabFolders = New Crownwood.DotNetMagic2005.Controls.TabPage()
        Me.gbPluginsFolder = New System.Windows.Forms.GroupBox()
        Me.lbPluginsFolder = New System.Windows.Forms.Label()
        Me.btnBrowsePluginsFolder = New System.Windows.Forms.Button()
        Me.gbQuo1xMaps = New System.Windows.Forms.GroupBox()
        Me.chkUseQuo1xMaps = New System.Windows.Forms.CheckBox()
        Me.lbQuo1xMapsFolder = New System.Windows.Forms.Label()
        Me.btnBrowseQuo1xMapsFolder = New System.Windows.Forms.Button()
        Me.gbDataFolder = New System.Windows.Forms.GroupBox()
        Me.lbDataFolder = New System.Windows.Forms.Label()
        Me.btnBrowseDataFolder = New System.Windows.Forms.Button()
        Me.gbMapsFolder = New System.Windows.Forms.GroupBox()
        Me.lbMapsFolder = New System.Windows.Forms.Label()
        Me.btnBrowseMapsFolder = New System.Windows.Forms.Button()
        Me.lbFoldersInfo = New System.Windows.Forms.Label()
        Me.tabInternet = New Crownwood.DotNetMagic2005.Controls.TabPage()
        Me.chkGoogleEarthStartAtStartup = New System.Windows.Forms.CheckBox()
        Me.gbTempDownloadFolder = New System.Windows.Forms.GroupBox()
        Me.btnClearTempDownloadFolder = New System.Windows.Forms.Button()
        Me.lbTempDownloadFolder = New System.Windows.Forms.Label()
        Me.btnBrowseTempDownloadFolder = New System.Windows.Forms.Button()
        Me.gbProxy = New System.Windows.Forms.GroupBox()
        Me.txtProxyDomain = New System.Windows.Forms.TextBox()
        Me.lbProxyDomain = New System.Windows.Forms.Label()
        Me.txtProxyPassword = New System.Windows.Forms.TextBox()
        Me.lbProxyPassword = New System.Windows.Forms.Label()
        Me.txtProxyUsername = New System.Windows.Forms.TextBox()
        Me.lbProxyUsername = New System.Windows.Forms.Label()
        Me.txtProxyPort = New System.Windows.Forms.TextBox()
        Me.lbProxyPort = New System.Windows.Forms.Label()
        Me.txtProxyAddress = New System.Windows.Forms.TextBox()
        Me.lbProxyAddress = New System.Windows.Forms.Label()
        Me.chkUseProxyServer = New System.Windows.Forms.CheckBox()
        Me.tabStartup = New Crownwood.DotNetMagic2005.Controls.TabPage()
        Me.treeStartup = New Crownwood.DotNetMagic2005.Controls.TreeControl()
        Me.toolTip = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.numWindowTransparency, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMonitorWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbMaps.SuspendLayout()
        CType(Me.trkMapBuffer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabPreferences.SuspendLayout()
        Me.tabGeneral.SuspendLayout()
        CType(Me.numSimplifyTolerance, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numGradeConsideredAsLevel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabGraphics.SuspendLayout()
        Me.gbDrawing.SuspendLayout()
        Me.tabFolders.SuspendLayout()
        Me.gbPluginsFolder.SuspendLayout()
        Me.gbQuo1xMaps.SuspendLayout()
        Me.gbDataFolder.SuspendLayout()
        Me.gbMapsFolder.SuspendLayout()
        Me.tabInternet.SuspendLayout()
        Me.gbTempDownloadFolder.SuspendLayout()
        Me.gbProxy.SuspendLayout()
        Me.tabStartup.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel.Location = New System.Drawing.Point(308, 588)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 24)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOK.Location = New System.Drawing.Point(12, 588)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(74, 24)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'chkShowTooltipOnMap
        '
        Me.chkShowTooltipOnMap.AutoSize = True
        Me.chkShowTooltipOnMap.Checked = True
        Me.chkShowTooltipOnMap.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowTooltipOnMap.Location = New System.Drawing.Point(11, 183)
        Me.chkShowTooltipOnMap.Name = "chkShowTooltipOnMap"
        Me.chkShowTooltipOnMap.Size = New System.Drawing.Size(125, 17)
        Me.chkShowTooltipOnMap.TabIndex = 12
        Me.chkShowTooltipOnMap.Text = "Show tooltip on map"
        Me.chkShowTooltipOnMap.UseVisualStyleBackColor = True
        '
        'lbApplicationLanguage
        '
        Me.lbApplicationLanguage.AutoSize = True
        Me.lbApplicationLanguage.Location = New System.Drawing.Point(8, 41)
        Me.lbApplicationLanguage.Name = "lbApplicationLanguage"
        Me.lbApplicationLanguage.Size = New System.Drawing.Size(109, 13)
        Me.lbApplicationLanguage.TabIndex = 2
        Me.lbApplicationLanguage.Text = "Application language"
        '
        'cmbApplicationLanguage
        '
        Me.cmbApplicationLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbApplicationLanguage.FormattingEnabled = True
        Me.cmbApplicationLanguage.Location = New System.Drawing.Point(140, 38)
        Me.cmbApplicationLanguage.Name = "cmbApplicationLanguage"
        Me.cmbApplicationLanguage.Size = New System.Drawing.Size(241, 21)
        Me.cmbApplicationLanguage.TabIndex = 3
        '
        'lbWindowTransparencyValue
        '
        Me.lbWindowTransparencyValue.AutoSize = True
        Me.lbWindowTransparencyValue.Location = New System.Drawing.Point(8, 71)
        Me.lbWindowTransparencyValue.Name = "lbWindowTransparencyValue"
        Me.lbWindowTransparencyValue.Size = New System.Drawing.Size(165, 13)
        Me.lbWindowTransparencyValue.TabIndex = 4
        Me.lbWindowTransparencyValue.Text = "Window transparency value"
        '
        'numWindowTransparency
        '
        Me.numWindowTransparency.Location = New System.Drawing.Point(335, 69)
        Me.numWindowTransparency.Maximum = New Decimal(New Integer() {80, 0, 0, 0})
        Me.numWindowTransparency.Minimum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.numWindowTransparency.Name = "numWindowTransparency"
        Me.numWindowTransparency.Size = New System.Drawing.Size(46, 21)
        Me.numWindowTransparency.TabIndex = 5
        Me.numWindowTransparency.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.numWindowTransparency.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'numMonitorWidth
        '
        Me.numMonitorWidth.Location = New System.Drawing.Point(335, 98)
        Me.numMonitorWidth.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.numMonitorWidth.Name = "numMonitorWidth"
        Me.numMonitorWidth.Size = New System.Drawing.Size(46, 21)
        Me.numMonitorWidth.TabIndex = 7
        Me.numMonitorWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbMonitorWidth
        '
        Me.lbMonitorWidth.AutoSize = True
        Me.lbMonitorWidth.Location = New System.Drawing.Point(8, 100)
        Me.lbMonitorWidth.Name = "lbMonitorWidth"
        Me.lbMonitorWidth.Size = New System.Drawing.Size(137, 13)
        Me.lbMonitorWidth.TabIndex = 6
        Me.lbMonitorWidth.Text = "Monitor maximum width"
        '
        'gbMaps
        '
        Me.gbMaps.Controls.Add(Me.btnClearMapBuffer)
        Me.gbMaps.Controls.Add(Me.lbMapBufferInfo)
        Me.gbMaps.Controls.Add(Me.lbMapsInterpolation)
        Me.gbMaps.Controls.Add(Me.lbMapBufferMax)
        Me.gbMaps.Controls.Add(Me.cmbMapsInterpolation)
        Me.gbMaps.Controls.Add(Me.lbMapBufferMin)
        Me.gbMaps.Controls.Add(Me.lbMapBuffer)
        Me.gbMaps.Controls.Add(Me.trkMapBuffer)
        Me.gbMaps.Location = New System.Drawing.Point(11, 5)
        Me.gbMaps.Name = "gbMaps"
        Me.gbMaps.Size = New System.Drawing.Size(370, 179)
        Me.gbMaps.TabIndex = 0
        Me.gbMaps.TabStop = False
        Me.gbMaps.Text = "Maps (offline)"
        '
        'btnClearMapBuffer
        '
        Me.btnClearMapBuffer.Location = New System.Drawing.Point(286, 149)
        Me.btnClearMapBuffer.Name = "btnClearMapBuffer"
        Me.btnClearMapBuffer.Size = New System.Drawing.Size(78, 24)
        Me.btnClearMapBuffer.TabIndex = 8
        Me.btnClearMapBuffer.Text = "Empty buffer"
        Me.btnClearMapBuffer.UseVisualStyleBackColor = True
        '
        'lbMapBufferInfo
        '
        Me.lbMapBufferInfo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbMapBufferInfo.BackColor = System.Drawing.SystemColors.Control
        Me.lbMapBufferInfo.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lbMapBufferInfo.ForeColor = System.Drawing.Color.SeaGreen
        Me.lbMapBufferInfo.Location = New System.Drawing.Point(9, 120)
        Me.lbMapBufferInfo.Name = "lbMapBufferInfo"
        Me.lbMapBufferInfo.Size = New System.Drawing.Size(271, 53)
        Me.lbMapBufferInfo.TabIndex = 7
        Me.lbMapBufferInfo.Text = "lbMapBufferInfo"
        '
        'lbMapsInterpolation
        '
        Me.lbMapsInterpolation.AutoSize = True
        Me.lbMapsInterpolation.BackColor = System.Drawing.SystemColors.Control
        Me.lbMapsInterpolation.Location = New System.Drawing.Point(8, 20)
        Me.lbMapsInterpolation.Name = "lbMapsInterpolation"
        Me.lbMapsInterpolation.Size = New System.Drawing.Size(69, 13)
        Me.lbMapsInterpolation.TabIndex = 1
        Me.lbMapsInterpolation.Text = "Interpolation"
        '
        'lbMapBufferMax
        '
        Me.lbMapBufferMax.AutoSize = True
        Me.lbMapBufferMax.BackColor = System.Drawing.SystemColors.Control
        Me.lbMapBufferMax.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lbMapBufferMax.Location = New System.Drawing.Point(337, 93)
        Me.lbMapBufferMax.Name = "lbMapBufferMax"
        Me.lbMapBufferMax.Size = New System.Drawing.Size(27, 13)
        Me.lbMapBufferMax.TabIndex = 6
        Me.lbMapBufferMax.Text = "800"
        '
        'cmbMapsInterpolation
        '
        Me.cmbMapsInterpolation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMapsInterpolation.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.cmbMapsInterpolation.Location = New System.Drawing.Point(147, 17)
        Me.cmbMapsInterpolation.Name = "cmbMapsInterpolation"
        Me.cmbMapsInterpolation.Size = New System.Drawing.Size(217, 21)
        Me.cmbMapsInterpolation.TabIndex = 2
        '
        'lbMapBufferMin
        '
        Me.lbMapBufferMin.AutoSize = True
        Me.lbMapBufferMin.BackColor = System.Drawing.SystemColors.Control
        Me.lbMapBufferMin.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lbMapBufferMin.Location = New System.Drawing.Point(9, 93)
        Me.lbMapBufferMin.Name = "lbMapBufferMin"
        Me.lbMapBufferMin.Size = New System.Drawing.Size(23, 13)
        Me.lbMapBufferMin.TabIndex = 5
        Me.lbMapBufferMin.Text = "10"
        '
        'lbMapBuffer
        '
        Me.lbMapBuffer.AutoSize = True
        Me.lbMapBuffer.BackColor = System.Drawing.SystemColors.Control
        Me.lbMapBuffer.Location = New System.Drawing.Point(9, 42)
        Me.lbMapBuffer.Name = "lbMapBuffer"
        Me.lbMapBuffer.Size = New System.Drawing.Size(60, 13)
        Me.lbMapBuffer.TabIndex = 3
        Me.lbMapBuffer.Text = "Map buffer"
        '
        'trkMapBuffer
        '
        Me.trkMapBuffer.AutoSize = False
        Me.trkMapBuffer.BackColor = System.Drawing.SystemColors.Control
        Me.trkMapBuffer.LargeChange = 10
        Me.trkMapBuffer.Location = New System.Drawing.Point(11, 58)
        Me.trkMapBuffer.Maximum = 800
        Me.trkMapBuffer.Minimum = 10
        Me.trkMapBuffer.Name = "trkMapBuffer"
        Me.trkMapBuffer.Size = New System.Drawing.Size(353, 40)
        Me.trkMapBuffer.SmallChange = 5
        Me.trkMapBuffer.TabIndex = 4
        Me.trkMapBuffer.TickFrequency = 10
        Me.trkMapBuffer.Value = 50
        '
        'tabPreferences
        '
        Me.tabPreferences.AllowDragReorder = False
        Me.tabPreferences.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.tabPreferences.IDE2005Style = Crownwood.DotNetMagic2005.Controls.IDE2005Style.StandardDark
        Me.tabPreferences.Location = New System.Drawing.Point(0, 0)
        Me.tabPreferences.Name = "tabPreferences"
        Me.tabPreferences.OfficeDockSides = False
        Me.tabPreferences.PositionTop = True
        Me.tabPreferences.SelectedIndex = 3
        Me.tabPreferences.ShowDropSelect = False
        Me.tabPreferences.Size = New System.Drawing.Size(394, 578)
        Me.tabPreferences.Style = Crownwood.DotNetMagic2005.Common.VisualStyle.Office2003
        Me.tabPreferences.TabIndex = 0
        Me.tabPreferences.TabPages.AddRange(New Crownwood.DotNetMagic2005.Controls.TabPage() {Me.tabGeneral, Me.tabGraphics, Me.tabFolders, Me.tabInternet, Me.tabStartup})
        Me.tabPreferences.TextTips = True
        '
        'tabGeneral
        '
        Me.tabGeneral.Controls.Add(Me.chkDrawGradeConsideredAsLevelOnProfile)
        Me.tabGeneral.Controls.Add(Me.chkDeleteProjectsBakFiles)
        Me.tabGeneral.Controls.Add(Me.chkCreateProjectBakFile)
        Me.tabGeneral.Controls.Add(Me.lbApplicationProfile)
        Me.tabGeneral.Controls.Add(Me.cmbApplicationProfile)
        Me.tabGeneral.Controls.Add(Me.chkShowNewWaypointWindow)
        Me.tabGeneral.Controls.Add(Me.chkAutoRenamePointsAfterEdit)
        Me.tabGeneral.Controls.Add(Me.chkShowNoteInTooltipOnMap)
        Me.tabGeneral.Controls.Add(Me.chkCheckForQuoDVD)
        Me.tabGeneral.Controls.Add(Me.chkProjectTreeCheckboxes)
        Me.tabGeneral.Controls.Add(Me.chkDisplayNegativeBearing)
        Me.tabGeneral.Controls.Add(Me.chkOpenLastProjectAtStartup)
        Me.tabGeneral.Controls.Add(Me.numSimplifyTolerance)
        Me.tabGeneral.Controls.Add(Me.lbSimplifyToleranceCap)
        Me.tabGeneral.Controls.Add(Me.numGradeConsideredAsLevel)
        Me.tabGeneral.Controls.Add(Me.lbGradeConsideredAsLevelCap)
        Me.tabGeneral.Controls.Add(Me.chkLockMoveToPointsOnly)
        Me.tabGeneral.Controls.Add(Me.chkAutoSetZoomLevelOnMapLoad)
        Me.tabGeneral.Controls.Add(Me.chkAutoSortLoadedMaps)
        Me.tabGeneral.Controls.Add(Me.lbApplicationLanguage)
        Me.tabGeneral.Controls.Add(Me.chkShowTooltipOnMap)
        Me.tabGeneral.Controls.Add(Me.numMonitorWidth)
        Me.tabGeneral.Controls.Add(Me.cmbApplicationLanguage)
        Me.tabGeneral.Controls.Add(Me.lbMonitorWidth)
        Me.tabGeneral.Controls.Add(Me.lbWindowTransparencyValue)
        Me.tabGeneral.Controls.Add(Me.numWindowTransparency)
        Me.tabGeneral.Controls.Add(Me.lbLangInfo)
        Me.tabGeneral.InactiveBackColor = System.Drawing.Color.Empty
        Me.tabGeneral.InactiveTextBackColor = System.Drawing.Color.Empty
        Me.tabGeneral.InactiveTextColor = System.Drawing.Color.Empty
        Me.tabGeneral.Location = New System.Drawing.Point(1, 24)
        Me.tabGeneral.Name = "tabGeneral"
        Me.tabGeneral.SelectBackColor = System.Drawing.Color.Empty
        Me.tabGeneral.Selected = False
        Me.tabGeneral.SelectTextBackColor = System.Drawing.Color.Empty
        Me.tabGeneral.SelectTextColor = System.Drawing.Color.Empty
        Me.tabGeneral.Size = New System.Drawing.Size(392, 553)
        Me.tabGeneral.TabIndex = 4
        Me.tabGeneral.Title = "General"
        Me.tabGeneral.ToolTip = ""
        '
        'chkDrawGradeConsideredAsLevelOnProfile
        '
        Me.chkDrawGradeConsideredAsLevelOnProfile.AutoSize = True
        Me.chkDrawGradeConsideredAsLevelOnProfile.Location = New System.Drawing.Point(11, 482)
        Me.chkDrawGradeConsideredAsLevelOnProfile.Name = "chkDrawGradeConsideredAsLevelOnProfile"
        Me.chkDrawGradeConsideredAsLevelOnProfile.Size = New System.Drawing.Size(231, 17)
        Me.chkDrawGradeConsideredAsLevelOnProfile.TabIndex = 25
        Me.chkDrawGradeConsideredAsLevelOnProfile.Text = "Fill areas on the profile with imm. slope"
        Me.chkDrawGradeConsideredAsLevelOnProfile.UseVisualStyleBackColor = True
        '
        'chkDeleteProjectsBakFiles
        '
        Me.chkDeleteProjectsBakFiles.AutoSize = True
        Me.chkDeleteProjectsBakFiles.Location = New System.Drawing.Point(11, 459)
        Me.chkDeleteProjectsBakFiles.Name = "chkDeleteProjectsBakFiles"
        Me.chkDeleteProjectsBakFiles.Size = New System.Drawing.Size(196, 17)
        Me.chkDeleteProjectsBakFiles.TabIndex = 24
        Me.chkDeleteProjectsBakFiles.Text = "Delete old project backup files"
        Me.chkDeleteProjectsBakFiles.UseVisualStyleBackColor = True
        '
        'chkCreateProjectBakFile
        '
        Me.chkCreateProjectBakFile.AutoSize = True
        Me.chkCreateProjectBakFile.Location = New System.Drawing.Point(11, 436)
        Me.chkCreateProjectBakFile.Name = "chkCreateProjectBakFile"
        Me.chkCreateProjectBakFile.Size = New System.Drawing.Size(241, 17)
        Me.chkCreateProjectBakFile.TabIndex = 23
        Me.chkCreateProjectBakFile.Text = "Create backup xml file for each project"
        Me.chkCreateProjectBakFile.UseVisualStyleBackColor = True
        '
        'lbApplicationProfile
        '
        Me.lbApplicationProfile.AutoSize = True
        Me.lbApplicationProfile.Location = New System.Drawing.Point(8, 14)
        Me.lbApplicationProfile.Name = "lbApplicationProfile"
        Me.lbApplicationProfile.Size = New System.Drawing.Size(92, 13)
        Me.lbApplicationProfile.TabIndex = 0
        Me.lbApplicationProfile.Text = "Application profile"
        '
        'cmbApplicationProfile
        '
        Me.cmbApplicationProfile.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbApplicationProfile.FormattingEnabled = True
        Me.cmbApplicationProfile.Location = New System.Drawing.Point(140, 11)
        Me.cmbApplicationProfile.Name = "cmbApplicationProfile"
        Me.cmbApplicationProfile.Size = New System.Drawing.Size(241, 21)
        Me.cmbApplicationProfile.TabIndex = 1
        '
        'chkShowNewWaypointWindow
        '
        Me.chkShowNewWaypointWindow.AutoSize = True
        Me.chkShowNewWaypointWindow.Location = New System.Drawing.Point(11, 413)
        Me.chkShowNewWaypointWindow.Name = "chkShowNewWaypointWindow"
        Me.chkShowNewWaypointWindow.Size = New System.Drawing.Size(166, 17)
        Me.chkShowNewWaypointWindow.TabIndex = 22
        Me.chkShowNewWaypointWindow.Text = "Show window for new waypoint"
        Me.chkShowNewWaypointWindow.UseVisualStyleBackColor = True
        '
        'chkAutoRenamePointsAfterEdit
        '
        Me.chkAutoRenamePointsAfterEdit.AutoSize = True
        Me.chkAutoRenamePointsAfterEdit.Location = New System.Drawing.Point(11, 390)
        Me.chkAutoRenamePointsAfterEdit.Name = "chkAutoRenamePointsAfterEdit"
        Me.chkAutoRenamePointsAfterEdit.Size = New System.Drawing.Size(172, 17)
        Me.chkAutoRenamePointsAfterEdit.TabIndex = 21
        Me.chkAutoRenamePointsAfterEdit.Text = "Rename points after edit-list"
        Me.chkAutoRenamePointsAfterEdit.UseVisualStyleBackColor = True
        '
        'chkShowNoteInTooltipOnMap
        '
        Me.chkShowNoteInTooltipOnMap.AutoSize = True
        Me.chkShowNoteInTooltipOnMap.Location = New System.Drawing.Point(11, 367)
        Me.chkShowNoteInTooltipOnMap.Name = "chkShowNoteInTooltipOnMap"
        Me.chkShowNoteInTooltipOnMap.Size = New System.Drawing.Size(162, 17)
        Me.chkShowNoteInTooltipOnMap.TabIndex = 20
        Me.chkShowNoteInTooltipOnMap.Text = "Show note in tooltip on map"
        Me.chkShowNoteInTooltipOnMap.UseVisualStyleBackColor = True
        '
        'chkCheckForQuoDVD
        '
        Me.chkCheckForQuoDVD.AutoSize = True
        Me.chkCheckForQuoDVD.Location = New System.Drawing.Point(11, 344)
        Me.chkCheckForQuoDVD.Name = "chkCheckForQuoDVD"
        Me.chkCheckForQuoDVD.Size = New System.Drawing.Size(215, 17)
        Me.chkCheckForQuoDVD.TabIndex = 19
        Me.chkCheckForQuoDVD.Text = "Checka QUO DVD in start periods"
        Me.chkCheckForQuoDVD.UseVisualStyleBackColor = True
        '
        'chkProjectTreeCheckboxes
        '
        Me.chkProjectTreeCheckboxes.AutoSize = True
        Me.chkProjectTreeCheckboxes.Location = New System.Drawing.Point(11, 321)
        Me.chkProjectTreeCheckboxes.Name = "chkProjectTreeCheckboxes"
        Me.chkProjectTreeCheckboxes.Size = New System.Drawing.Size(280, 17)
        Me.chkProjectTreeCheckboxes.TabIndex = 18
        Me.chkProjectTreeCheckboxes.Text = "Show checkboxes on project tree (Quo 1.x style)"
        Me.chkProjectTreeCheckboxes.UseVisualStyleBackColor = True
        '
        'chkDisplayNegativeBearing
        '
        Me.chkDisplayNegativeBearing.AutoSize = True
        Me.chkDisplayNegativeBearing.Location = New System.Drawing.Point(11, 298)
        Me.chkDisplayNegativeBearing.Name = "chkDisplayNegativeBearing"
        Me.chkDisplayNegativeBearing.Size = New System.Drawing.Size(145, 17)
        Me.chkDisplayNegativeBearing.TabIndex = 17
        Me.chkDisplayNegativeBearing.Text = "Show negative bearings"
        Me.chkDisplayNegativeBearing.UseVisualStyleBackColor = True
        '
        'chkOpenLastProjectAtStartup
        '
        Me.chkOpenLastProjectAtStartup.AutoSize = True
        Me.chkOpenLastProjectAtStartup.Location = New System.Drawing.Point(11, 275)
        Me.chkOpenLastProjectAtStartup.Name = "chkOpenLastProjectAtStartup"
        Me.chkOpenLastProjectAtStartup.Size = New System.Drawing.Size(164, 17)
        Me.chkOpenLastProjectAtStartup.TabIndex = 16
        Me.chkOpenLastProjectAtStartup.Text = "Open last project at startup"
        Me.chkOpenLastProjectAtStartup.UseVisualStyleBackColor = True
        '
        'numSimplifyTolerance
        '
        Me.numSimplifyTolerance.Location = New System.Drawing.Point(335, 156)
        Me.numSimplifyTolerance.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numSimplifyTolerance.Name = "numSimplifyTolerance"
        Me.numSimplifyTolerance.Size = New System.Drawing.Size(46, 21)
        Me.numSimplifyTolerance.TabIndex = 11
        Me.numSimplifyTolerance.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.numSimplifyTolerance.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'lbSimplifyToleranceCap
        '
        Me.lbSimplifyToleranceCap.AutoSize = True
        Me.lbSimplifyToleranceCap.Location = New System.Drawing.Point(8, 158)
        Me.lbSimplifyToleranceCap.Name = "lbSimplifyToleranceCap"
        Me.lbSimplifyToleranceCap.Size = New System.Drawing.Size(137, 13)
        Me.lbSimplifyToleranceCap.TabIndex = 10
        Me.lbSimplifyToleranceCap.Text = "Simplify tolerance (meter)"
        '
        'numGradeConsideredAsLevel
        '
        Me.numGradeConsideredAsLevel.DecimalPlaces = 1
        Me.numGradeConsideredAsLevel.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.numGradeConsideredAsLevel.Location = New System.Drawing.Point(335, 127)
        Me.numGradeConsideredAsLevel.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.numGradeConsideredAsLevel.Name = "numGradeConsideredAsLevel"
        Me.numGradeConsideredAsLevel.Size = New System.Drawing.Size(46, 21)
        Me.numGradeConsideredAsLevel.TabIndex = 9
        Me.numGradeConsideredAsLevel.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.numGradeConsideredAsLevel.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lbGradeConsideredAsLevelCap
        '
        Me.lbGradeConsideredAsLevelCap.AutoSize = True
        Me.lbGradeConsideredAsLevelCap.Location = New System.Drawing.Point(8, 129)
        Me.lbGradeConsideredAsLevelCap.Name = "lbGradeConsideredAsLevelCap"
        Me.lbGradeConsideredAsLevelCap.Size = New System.Drawing.Size(154, 13)
        Me.lbGradeConsideredAsLevelCap.TabIndex = 8
        Me.lbGradeConsideredAsLevelCap.Text = "Slope considered as level (%)"
        '
        'chkLockMoveToPointsOnly
        '
        Me.chkLockMoveToPointsOnly.AutoSize = True
        Me.chkLockMoveToPointsOnly.Location = New System.Drawing.Point(11, 252)
        Me.chkLockMoveToPointsOnly.Name = "chkLockMoveToPointsOnly"
        Me.chkLockMoveToPointsOnly.Size = New System.Drawing.Size(146, 17)
        Me.chkLockMoveToPointsOnly.TabIndex = 15
        Me.chkLockMoveToPointsOnly.Text = "Lock move to points only"
        Me.chkLockMoveToPointsOnly.UseVisualStyleBackColor = True
        '
        'chkAutoSetZoomLevelOnMapLoad
        '
        Me.chkAutoSetZoomLevelOnMapLoad.AutoSize = True
        Me.chkAutoSetZoomLevelOnMapLoad.Checked = True
        Me.chkAutoSetZoomLevelOnMapLoad.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAutoSetZoomLevelOnMapLoad.Location = New System.Drawing.Point(11, 229)
        Me.chkAutoSetZoomLevelOnMapLoad.Name = "chkAutoSetZoomLevelOnMapLoad"
        Me.chkAutoSetZoomLevelOnMapLoad.Size = New System.Drawing.Size(230, 17)
        Me.chkAutoSetZoomLevelOnMapLoad.TabIndex = 14
        Me.chkAutoSetZoomLevelOnMapLoad.Text = "Auto set zoom level on map center"
        Me.chkAutoSetZoomLevelOnMapLoad.UseVisualStyleBackColor = True
        '
        'chkAutoSortLoadedMaps
        '
        Me.chkAutoSortLoadedMaps.AutoSize = True
        Me.chkAutoSortLoadedMaps.Checked = True
        Me.chkAutoSortLoadedMaps.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAutoSortLoadedMaps.Location = New System.Drawing.Point(11, 206)
        Me.chkAutoSortLoadedMaps.Name = "chkAutoSortLoadedMaps"
        Me.chkAutoSortLoadedMaps.Size = New System.Drawing.Size(179, 17)
        Me.chkAutoSortLoadedMaps.TabIndex = 13
        Me.chkAutoSortLoadedMaps.Text = "Show newly loaded maps first"
        Me.chkAutoSortLoadedMaps.UseVisualStyleBackColor = True
        '
        'lbLangInfo
        '
        Me.lbLangInfo.AutoSize = True
        Me.lbLangInfo.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lbLangInfo.ForeColor = System.Drawing.Color.SeaGreen
        Me.lbLangInfo.Location = New System.Drawing.Point(11, 528)
        Me.lbLangInfo.Name = "lbLangInfo"
        Me.lbLangInfo.Size = New System.Drawing.Size(232, 13)
        Me.lbLangInfo.TabIndex = 26
        Me.lbLangInfo.Text = "The language changes will apply at next start"
        '
        'tabGraphics
        '
        Me.tabGraphics.Controls.Add(Me.gbDrawing)
        Me.tabGraphics.Controls.Add(Me.gbMaps)
        Me.tabGraphics.InactiveBackColor = System.Drawing.Color.Empty
        Me.tabGraphics.InactiveTextBackColor = System.Drawing.Color.Empty
        Me.tabGraphics.InactiveTextColor = System.Drawing.Color.Empty
        Me.tabGraphics.Location = New System.Drawing.Point(1, 24)
        Me.tabGraphics.Name = "tabGraphics"
        Me.tabGraphics.SelectBackColor = System.Drawing.Color.Empty
        Me.tabGraphics.Selected = False
        Me.tabGraphics.SelectTextBackColor = System.Drawing.Color.Empty
        Me.tabGraphics.SelectTextColor = System.Drawing.Color.Empty
        Me.tabGraphics.Size = New System.Drawing.Size(392, 553)
        Me.tabGraphics.TabIndex = 5
        Me.tabGraphics.Title = "Graphics"
        Me.tabGraphics.ToolTip = ""
        '
        'gbDrawing
        '
        Me.gbDrawing.Controls.Add(Me.cmbSmoothingP)
        Me.gbDrawing.Controls.Add(Me.lbPlugins)
        Me.gbDrawing.Controls.Add(Me.lbMapObjects)
        Me.gbDrawing.Controls.Add(Me.cmbSmoothingMO)
        Me.gbDrawing.Controls.Add(Me.cmbSmoothingRTO)
        Me.gbDrawing.Controls.Add(Me.lbRealTimeObjects)
        Me.gbDrawing.Location = New System.Drawing.Point(11, 190)
        Me.gbDrawing.Name = "gbDrawing"
        Me.gbDrawing.Size = New System.Drawing.Size(370, 104)
        Me.gbDrawing.TabIndex = 9
        Me.gbDrawing.TabStop = False
        Me.gbDrawing.Text = "Drawing"
        '
        'cmbSmoothingP
        '
        Me.cmbSmoothingP.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSmoothingP.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.cmbSmoothingP.Location = New System.Drawing.Point(147, 74)
        Me.cmbSmoothingP.Name = "cmbSmoothingP"
        Me.cmbSmoothingP.Size = New System.Drawing.Size(217, 21)
        Me.cmbSmoothingP.TabIndex = 15
        '
        'lbPlugins
        '
        Me.lbPlugins.AutoSize = True
        Me.lbPlugins.BackColor = System.Drawing.SystemColors.Control
        Me.lbPlugins.Location = New System.Drawing.Point(8, 77)
        Me.lbPlugins.Name = "lbPlugins"
        Me.lbPlugins.Size = New System.Drawing.Size(44, 13)
        Me.lbPlugins.TabIndex = 14
        Me.lbPlugins.Text = "Plugins"
        '
        'lbMapObjects
        '
        Me.lbMapObjects.AutoSize = True
        Me.lbMapObjects.BackColor = System.Drawing.SystemColors.Control
        Me.lbMapObjects.Location = New System.Drawing.Point(8, 23)
        Me.lbMapObjects.Name = "lbMapObjects"
        Me.lbMapObjects.Size = New System.Drawing.Size(67, 13)
        Me.lbMapObjects.TabIndex = 10
        Me.lbMapObjects.Text = "Map objects"
        '
        'cmbSmoothingMO
        '
        Me.cmbSmoothingMO.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSmoothingMO.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.cmbSmoothingMO.Location = New System.Drawing.Point(147, 20)
        Me.cmbSmoothingMO.Name = "cmbSmoothingMO"
        Me.cmbSmoothingMO.Size = New System.Drawing.Size(217, 21)
        Me.cmbSmoothingMO.TabIndex = 11
        '
        'cmbSmoothingRTO
        '
        Me.cmbSmoothingRTO.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSmoothingRTO.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.cmbSmoothingRTO.Location = New System.Drawing.Point(147, 47)
        Me.cmbSmoothingRTO.Name = "cmbSmoothingRTO"
        Me.cmbSmoothingRTO.Size = New System.Drawing.Size(217, 21)
        Me.cmbSmoothingRTO.TabIndex = 13
        '
        'lbRealTimeObjects
        '
        Me.lbRealTimeObjects.AutoSize = True
        Me.lbRealTimeObjects.BackColor = System.Drawing.SystemColors.Control
        Me.lbRealTimeObjects.Location = New System.Drawing.Point(8, 50)
        Me.lbRealTimeObjects.Name = "lbRealTimeObjects"
        Me.lbRealTimeObjects.Size = New System.Drawing.Size(92, 13)
        Me.lbRealTimeObjects.TabIndex = 12
        Me.lbRealTimeObjects.Text = "Real time objects"
        '
        'tabFolders
        '
        Me.tabFolders.Controls.Add(Me.gbPluginsFolder)
        Me.tabFolders.Controls.Add(Me.gbQuo1xMaps)
        Me.tabFolders.Controls.Add(Me.gbDataFolder)
        Me.tabFolders.Controls.Add(Me.gbMapsFolder)
        Me.tabFolders.Controls.Add(Me.lbFoldersInfo)
        Me.tabFolders.InactiveBackColor = System.Drawing.Color.Empty
        Me.tabFolders.InactiveTextBackColor = System.Drawing.Color.Empty
        Me.tabFolders.InactiveTextColor = System.Drawing.Color.Empty
        Me.tabFolders.Location = New System.Drawing.Point(1, 24)
        Me.tabFolders.Name = "tabFolders"
        Me.tabFolders.SelectBackColor = System.Drawing.Color.Empty
        Me.tabFolders.Selected = False
        Me.tabFolders.SelectTextBackColor = System.Drawing.Color.Empty
        Me.tabFolders.SelectTextColor = System.Drawing.Color.Empty
        Me.tabFolders.Size = New System.Drawing.Size(392, 553)
        Me.tabFolders.TabIndex = 6
        Me.tabFolders.Title = "Folders"
        Me.tabFolders.ToolTip = ""
        '
        'gbPluginsFolder
        '
        Me.gbPluginsFolder.Controls.Add(Me.lbPluginsFolder)
        Me.gbPluginsFolder.Controls.Add(Me.btnBrowsePluginsFolder)
        Me.gbPluginsFolder.Location = New System.Drawing.Point(11, 206)
        Me.gbPluginsFolder.Name = "gbPluginsFolder"
        Me.gbPluginsFolder.Size = New System.Drawing.Size(370, 93)
        Me.gbPluginsFolder.TabIndex = 6
        Me.gbPluginsFolder.TabStop = False
        Me.gbPluginsFolder.Text = "Plugins folder"
        '
        'lbPluginsFolder
        '
        Me.lbPluginsFolder.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbPluginsFolder.Location = New System.Drawing.Point(6, 17)
        Me.lbPluginsFolder.Name = "lbPluginsFolder"
        Me.lbPluginsFolder.Size = New System.Drawing.Size(358, 42)
        Me.lbPluginsFolder.TabIndex = 7
        Me.lbPluginsFolder.Text = "lbPluginsFolder"
        '
        'btnBrowsePluginsFolder
        '
        Me.btnBrowsePluginsFolder.Location = New System.Drawing.Point(286, 63)
        Me.btnBrowsePluginsFolder.Name = "btnBrowsePluginsFolder"
        Me.btnBrowsePluginsFolder.Size = New System.Drawing.Size(78, 24)
        Me.btnBrowsePluginsFolder.TabIndex = 8
        Me.btnBrowsePluginsFolder.Text = "Browse"
        Me.btnBrowsePluginsFolder.UseVisualStyleBackColor = True
        '
        'gbQuo1xMaps
        '
        Me.gbQuo1xMaps.Controls.Add(Me.chkUseQuo1xMaps)
        Me.gbQuo1xMaps.Controls.Add(Me.lbQuo1xMapsFolder)
        Me.gbQuo1xMaps.Controls.Add(Me.btnBrowseQuo1xMapsFolder)
        Me.gbQuo1xMaps.Location = New System.Drawing.Point(11, 305)
        Me.gbQuo1xMaps.Name = "gbQuo1xMaps"
        Me.gbQuo1xMaps.Size = New System.Drawing.Size(370, 93)
        Me.gbQuo1xMaps.TabIndex = 9
        Me.gbQuo1xMaps.TabStop = False
        Me.gbQuo1xMaps.Text = "Quo 1.x maps"
        '
        'chkUseQuo1xMaps
        '
        Me.chkUseQuo1xMaps.AutoSize = True
        Me.chkUseQuo1xMaps.Location = New System.Drawing.Point(9, 67)
        Me.chkUseQuo1xMaps.Name = "chkUseQuo1xMaps"
        Me.chkUseQuo1xMaps.Size = New System.Drawing.Size(114, 17)
        Me.chkUseQuo1xMaps.TabIndex = 11
        Me.chkUseQuo1xMaps.Text = "Use Quo 1.x maps"
        Me.chkUseQuo1xMaps.UseVisualStyleBackColor = True
        '
        'lbQuo1xMapsFolder
        '
        Me.lbQuo1xMapsFolder.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbQuo1xMapsFolder.Location = New System.Drawing.Point(6, 17)
        Me.lbQuo1xMapsFolder.Name = "lbQuo1xMapsFolder"
        Me.lbQuo1xMapsFolder.Size = New System.Drawing.Size(358, 42)
        Me.lbQuo1xMapsFolder.TabIndex = 10
        Me.lbQuo1xMapsFolder.Text = "lbQuo1xMapsFolder"
        '
        'btnBrowseQuo1xMapsFolder
        '
        Me.btnBrowseQuo1xMapsFolder.Location = New System.Drawing.Point(286, 62)
        Me.btnBrowseQuo1xMapsFolder.Name = "btnBrowseQuo1xMapsFolder"
        Me.btnBrowseQuo1xMapsFolder.Size = New System.Drawing.Size(78, 24)
        Me.btnBrowseQuo1xMapsFolder.TabIndex = 12
        Me.btnBrowseQuo1xMapsFolder.Text = "Browse"
        Me.btnBrowseQuo1xMapsFolder.UseVisualStyleBackColor = True
        '
        'gbDataFolder
        '
        Me.gbDataFolder.Controls.Add(Me.lbDataFolder)
        Me.gbDataFolder.Controls.Add(Me.btnBrowseDataFolder)
        Me.gbDataFolder.Location = New System.Drawing.Point(11, 107)
        Me.gbDataFolder.Name = "gbDataFolder"
        Me.gbDataFolder.Size = New System.Drawing.Size(370, 93)
        Me.gbDataFolder.TabIndex = 3
        Me.gbDataFolder.TabStop = False
        Me.gbDataFolder.Text = "Data folder"
        '
        'lbDataFolder
        '
        Me.lbDataFolder.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbDataFolder.Location = New System.Drawing.Point(6, 17)
        Me.lbDataFolder.Name = "lbDataFolder"
        Me.lbDataFolder.Size = New System.Drawing.Size(358, 42)
        Me.lbDataFolder.TabIndex = 4
        Me.lbDataFolder.Text = "lbDataFolder"
        '
        'btnBrowseDataFolder
        '
        Me.btnBrowseDataFolder.Location = New System.Drawing.Point(286, 63)
        Me.btnBrowseDataFolder.Name = "btnBrowseDataFolder"
        Me.btnBrowseDataFolder.Size = New System.Drawing.Size(78, 24)
        Me.btnBrowseDataFolder.TabIndex = 5
        Me.btnBrowseDataFolder.Text = "Browse"
        Me.btnBrowseDataFolder.UseVisualStyleBackColor = True
        '
        'gbMapsFolder
        '
        Me.gbMapsFolder.Controls.Add(Me.lbMapsFolder)
        Me.gbMapsFolder.Controls.Add(Me.btnBrowseMapsFolder)
        Me.gbMapsFolder.Location = New System.Drawing.Point(11, 8)
        Me.gbMapsFolder.Name = "gbMapsFolder"
        Me.gbMapsFolder.Size = New System.Drawing.Size(370, 93)
        Me.gbMapsFolder.TabIndex = 0
        Me.gbMapsFolder.TabStop = False
        Me.gbMapsFolder.Text = "Maps folder"
        '
        'lbMapsFolder
        '
        Me.lbMapsFolder.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbMapsFolder.Location = New System.Drawing.Point(6, 17)
        Me.lbMapsFolder.Name = "lbMapsFolder"
        Me.lbMapsFolder.Size = New System.Drawing.Size(358, 42)
        Me.lbMapsFolder.TabIndex = 1
        Me.lbMapsFolder.Text = "lbMapsFolder"
        '
        'btnBrowseMapsFolder
        '
        Me.btnBrowseMapsFolder.Location = New System.Drawing.Point(286, 63)
        Me.btnBrowseMapsFolder.Name = "btnBrowseMapsFolder"
        Me.btnBrowseMapsFolder.Size = New System.Drawing.Size(78, 24)
        Me.btnBrowseMapsFolder.TabIndex = 2
        Me.btnBrowseMapsFolder.Text = "Browse"
        Me.btnBrowseMapsFolder.UseVisualStyleBackColor = True
        '
        'lbFoldersInfo
        '
        Me.lbFoldersInfo.AutoSize = True
        Me.lbFoldersInfo.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lbFoldersInfo.ForeColor = System.Drawing.Color.SeaGreen
        Me.lbFoldersInfo.Location = New System.Drawing.Point(11, 528)
        Me.lbFoldersInfo.Name = "lbFoldersInfo"
        Me.lbFoldersInfo.Size = New System.Drawing.Size(221, 13)
        Me.lbFoldersInfo.TabIndex = 13
        Me.lbFoldersInfo.Text = "The folder changes will apply at next start"
        '
        'tabInternet
        '
        Me.tabInternet.Controls.Add(Me.chkGoogleEarthStartAtStartup)
        Me.tabInternet.Controls.Add(Me.gbTempDownloadFolder)
        Me.tabInternet.Controls.Add(Me.gbProxy)
        Me.tabInternet.InactiveBackColor = System.Drawing.Color.Empty
        Me.tabInternet.InactiveTextBackColor = System.Drawing.Color.Empty
        Me.tabInternet.InactiveTextColor = System.Drawing.Color.Empty
        Me.tabInternet.Location = New System.Drawing.Point(1, 24)
        Me.tabInternet.Name = "tabInternet"
        Me.tabInternet.SelectBackColor = System.Drawing.Color.Empty
        Me.tabInternet.SelectTextBackColor = System.Drawing.Color.Empty
        Me.tabInternet.SelectTextColor = System.Drawing.Color.Empty
        Me.tabInternet.Size = New System.Drawing.Size(392, 553)
        Me.tabInternet.TabIndex = 7
        Me.tabInternet.Title = "Internet"
        Me.tabInternet.ToolTip = ""
        '
        'chkGoogleEarthStartAtStartup
        '
        Me.chkGoogleEarthStartAtStartup.AutoSize = True
        Me.chkGoogleEarthStartAtStartup.Location = New System.Drawing.Point(11, 291)
        Me.chkGoogleEarthStartAtStartup.Name = "chkGoogleEarthStartAtStartup"
        Me.chkGoogleEarthStartAtStartup.Size = New System.Drawing.Size(197, 17)
        Me.chkGoogleEarthStartAtStartup.TabIndex = 18
        Me.chkGoogleEarthStartAtStartup.Text = "Start Google Earth at Quo startup"
        Me.chkGoogleEarthStartAtStartup.UseVisualStyleBackColor = True
        '
        'gbTempDownloadFolder
        '
        Me.gbTempDownloadFolder.Controls.Add(Me.btnClearTempDownloadFolder)
        Me.gbTempDownloadFolder.Controls.Add(Me.lbTempDownloadFolder)
        Me.gbTempDownloadFolder.Controls.Add(Me.btnBrowseTempDownloadFolder)
        Me.gbTempDownloadFolder.Location = New System.Drawing.Point(11, 169)
        Me.gbTempDownloadFolder.Name = "gbTempDownloadFolder"
        Me.gbTempDownloadFolder.Size = New System.Drawing.Size(370, 93)
        Me.gbTempDownloadFolder.TabIndex = 13
        Me.gbTempDownloadFolder.TabStop = False
        Me.gbTempDownloadFolder.Text = "Temp download folder"
        '
        'btnClearTempDownloadFolder
        '
        Me.btnClearTempDownloadFolder.Location = New System.Drawing.Point(202, 63)
        Me.btnClearTempDownloadFolder.Name = "btnClearTempDownloadFolder"
        Me.btnClearTempDownloadFolder.Size = New System.Drawing.Size(78, 24)
        Me.btnClearTempDownloadFolder.TabIndex = 15
        Me.btnClearTempDownloadFolder.Text = "Empty folder"
        Me.btnClearTempDownloadFolder.UseVisualStyleBackColor = True
        '
        'lbTempDownloadFolder
        '
        Me.lbTempDownloadFolder.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbTempDownloadFolder.Location = New System.Drawing.Point(6, 17)
        Me.lbTempDownloadFolder.Name = "lbTempDownloadFolder"
        Me.lbTempDownloadFolder.Size = New System.Drawing.Size(358, 42)
        Me.lbTempDownloadFolder.TabIndex = 14
        Me.lbTempDownloadFolder.Text = "lbTempDownloadFolder"
        '
        'btnBrowseTempDownloadFolder
        '
        Me.btnBrowseTempDownloadFolder.Location = New System.Drawing.Point(286, 63)
        Me.btnBrowseTempDownloadFolder.Name = "btnBrowseTempDownloadFolder"
        Me.btnBrowseTempDownloadFolder.Size = New System.Drawing.Size(78, 24)
        Me.btnBrowseTempDownloadFolder.TabIndex = 16
        Me.btnBrowseTempDownloadFolder.Text = "Browse"
        Me.btnBrowseTempDownloadFolder.UseVisualStyleBackColor = True
        '
        'gbProxy
        '
        Me.gbProxy.Controls.Add(Me.txtProxyDomain)
        Me.gbProxy.Controls.Add(Me.lbProxyDomain)
        Me.gbProxy.Controls.Add(Me.txtProxyPassword)
        Me.gbProxy.Controls.Add(Me.lbProxyPassword)
        Me.gbProxy.Controls.Add(Me.txtProxyUsername)
        Me.gbProxy.Controls.Add(Me.lbProxyUsername)
        Me.gbProxy.Controls.Add(Me.txtProxyPort)
        Me.gbProxy.Controls.Add(Me.lbProxyPort)
        Me.gbProxy.Controls.Add(Me.txtProxyAddress)
        Me.gbProxy.Controls.Add(Me.lbProxyAddress)
        Me.gbProxy.Controls.Add(Me.chkUseProxyServer)
        Me.gbProxy.Location = New System.Drawing.Point(11, 8)
        Me.gbProxy.Name = "gbProxy"
        Me.gbProxy.Size = New System.Drawing.Size(370, 155)
        Me.gbProxy.TabIndex = 1
        Me.gbProxy.TabStop = False
        Me.gbProxy.Text = "Proxy server"
        '
        'txtProxyDomain
        '
        Me.txtProxyDomain.Location = New System.Drawing.Point(111, 124)
        Me.txtProxyDomain.Name = "txtProxyDomain"
        Me.txtProxyDomain.Size = New System.Drawing.Size(253, 21)
        Me.txtProxyDomain.TabIndex = 12
        '
        'lbProxyDomain
        '
        Me.lbProxyDomain.AutoSize = True
        Me.lbProxyDomain.Location = New System.Drawing.Point(6, 127)
        Me.lbProxyDomain.Name = "lbProxyDomain"
        Me.lbProxyDomain.Size = New System.Drawing.Size(42, 13)
        Me.lbProxyDomain.TabIndex = 11
        Me.lbProxyDomain.Text = "Domain"
        '
        'txtProxyPassword
        '
        Me.txtProxyPassword.Location = New System.Drawing.Point(111, 97)
        Me.txtProxyPassword.Name = "txtProxyPassword"
        Me.txtProxyPassword.Size = New System.Drawing.Size(253, 21)
        Me.txtProxyPassword.TabIndex = 10
        Me.txtProxyPassword.UseSystemPasswordChar = True
        '
        'lbProxyPassword
        '
        Me.lbProxyPassword.AutoSize = True
        Me.lbProxyPassword.Location = New System.Drawing.Point(6, 100)
        Me.lbProxyPassword.Name = "lbProxyPassword"
        Me.lbProxyPassword.Size = New System.Drawing.Size(53, 13)
        Me.lbProxyPassword.TabIndex = 9
        Me.lbProxyPassword.Text = "Password"
        '
        'txtProxyUsername
        '
        Me.txtProxyUsername.Location = New System.Drawing.Point(111, 70)
        Me.txtProxyUsername.Name = "txtProxyUsername"
        Me.txtProxyUsername.Size = New System.Drawing.Size(253, 21)
        Me.txtProxyUsername.TabIndex = 8
        '
        'lbProxyUsername
        '
        Me.lbProxyUsername.AutoSize = True
        Me.lbProxyUsername.Location = New System.Drawing.Point(6, 73)
        Me.lbProxyUsername.Name = "lbProxyUsername"
        Me.lbProxyUsername.Size = New System.Drawing.Size(55, 13)
        Me.lbProxyUsername.TabIndex = 7
        Me.lbProxyUsername.Text = "Username"
        '
        'txtProxyPort
        '
        Me.txtProxyPort.Location = New System.Drawing.Point(326, 43)
        Me.txtProxyPort.Name = "txtProxyPort"
        Me.txtProxyPort.Size = New System.Drawing.Size(38, 21)
        Me.txtProxyPort.TabIndex = 6
        '
        'lbProxyPort
        '
        Me.lbProxyPort.AutoSize = True
        Me.lbProxyPort.Location = New System.Drawing.Point(287, 46)
        Me.lbProxyPort.Name = "lbProxyPort"
        Me.lbProxyPort.Size = New System.Drawing.Size(27, 13)
        Me.lbProxyPort.TabIndex = 5
        Me.lbProxyPort.Text = "Port"
        '
        'txtProxyAddress
        '
        Me.txtProxyAddress.Location = New System.Drawing.Point(111, 43)
        Me.txtProxyAddress.Name = "txtProxyAddress"
        Me.txtProxyAddress.Size = New System.Drawing.Size(170, 21)
        Me.txtProxyAddress.TabIndex = 4
        '
        'lbProxyAddress
        '
        Me.lbProxyAddress.AutoSize = True
        Me.lbProxyAddress.Location = New System.Drawing.Point(6, 46)
        Me.lbProxyAddress.Name = "lbProxyAddress"
        Me.lbProxyAddress.Size = New System.Drawing.Size(46, 13)
        Me.lbProxyAddress.TabIndex = 3
        Me.lbProxyAddress.Text = "Address"
        '
        'chkUseProxyServer
        '
        Me.chkUseProxyServer.AutoSize = True
        Me.chkUseProxyServer.Location = New System.Drawing.Point(6, 20)
        Me.chkUseProxyServer.Name = "chkUseProxyServer"
        Me.chkUseProxyServer.Size = New System.Drawing.Size(221, 17)
        Me.chkUseProxyServer.TabIndex = 2
        Me.chkUseProxyServer.Text = "Connect through a proxy server"
        Me.chkUseProxyServer.UseVisualStyleBackColor = True
        '
        'tabStartup
        '
        Me.tabStartup.Controls.Add(Me.treeStartup)
        Me.tabStartup.InactiveBackColor = System.Drawing.Color.Empty
        Me.tabStartup.InactiveTextBackColor = System.Drawing.Color.Empty
        Me.tabStartup.InactiveTextColor = System.Drawing.Color.Empty
        Me.tabStartup.Location = New System.Drawing.Point(1, 24)
        Me.tabStartup.Name = "tabStartup"
        Me.tabStartup.SelectBackColor = System.Drawing.Color.Empty
        Me.tabStartup.Selected = False
        Me.tabStartup.SelectTextBackColor = System.Drawing.Color.Empty
        Me.tabStartup.SelectTextColor = System.Drawing.Color.Empty
        Me.tabStartup.Size = New System.Drawing.Size(392, 553)
        Me.tabStartup.TabIndex = 8
        Me.tabStartup.Title = "Startup"
        Me.tabStartup.ToolTip = ""
        '
        'treeStartup
        '
        Me.treeStartup.AutoEdit = False
        Me.treeStartup.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.treeStartup.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.treeStartup.BorderStyle = Crownwood.DotNetMagic2005.Controls.TreeBorderStyle.Solid
        Me.treeStartup.FocusNode = Nothing
        Me.treeStartup.HotBackColor = System.Drawing.Color.Empty
        Me.treeStartup.HotForeColor = System.Drawing.Color.Empty
        Me.treeStartup.LabelEdit = False
        Me.treeStartup.Location = New System.Drawing.Point(11, 12)
        Me.treeStartup.Name = "treeStartup"
        Me.treeStartup.SelectedNode = Nothing
        Me.treeStartup.SelectedNoFocusBackColor = System.Drawing.SystemColors.Control
        Me.treeStartup.SelectSameLevel = True
        Me.treeStartup.Size = New System.Drawing.Size(370, 526)
        Me.treeStartup.TabIndex = 1
        '
        'toolTip
        '
        Me.toolTip.AutoPopDelay = 7000
        Me.toolTip.InitialDelay = 200
        Me.toolTip.ReshowDelay = 100
        '
        'frmPreferences
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(394, 624)
        Me.Controls.Add(Me.tabPreferences)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPreferences"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Preferences"
        CType(Me.numWindowTransparency, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMonitorWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbMaps.ResumeLayout(False)
        Me.gbMaps.PerformLayout()
        CType(Me.trkMapBuffer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabPreferences.ResumeLayout(False)
        Me.tabGeneral.ResumeLayout(False)
        Me.tabGeneral.PerformLayout()
        CType(Me.numSimplifyTolerance, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numGradeConsideredAsLevel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabGraphics.ResumeLayout(False)
        Me.gbDrawing.ResumeLayout(False)
        Me.gbDrawing.PerformLayout()
        Me.tabFolders.ResumeLayout(False)
        Me.tabFolders.PerformLayout()
        Me.gbPluginsFolder.ResumeLayout(False)
        Me.gbQuo1xMaps.ResumeLayout(False)
        Me.gbQuo1xMaps.PerformLayout()
        Me.gbDataFolder.ResumeLayout(False)
        Me.gbMapsFolder.ResumeLayout(False)
        Me.tabInternet.ResumeLayout(False)
        Me.tabInternet.PerformLayout()
        Me.gbTempDownloadFolder.ResumeLayout(False)
        Me.gbProxy.ResumeLayout(False)
        Me.gbProxy.PerformLayout()
        Me.tabStartup.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
