Imports DevComponents.DotNetBar

Partial Class frmAdvancedPrint
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAdvancedPrint))
        Me.chkPagesFromBounds = New System.Windows.Forms.CheckBox()
        Me.rbSourceSelection = New System.Windows.Forms.RadioButton()
        Me.rbSourceEmpty = New System.Windows.Forms.RadioButton()
        Me.numMapScale = New System.Windows.Forms.NumericUpDown()
        Me.lbMapScale1 = New System.Windows.Forms.Label()
        Me.gbMap = New System.Windows.Forms.GroupBox()
        Me.lstMaps = New System.Windows.Forms.CheckedListBox()
        Me.gbPrinterSetup = New System.Windows.Forms.GroupBox()
        Me.btnPrinterSetup = New System.Windows.Forms.Button()
        Me.lbPrinterInfo = New System.Windows.Forms.Label()
        Me.gbMapSetup = New System.Windows.Forms.GroupBox()
        Me.lbInfo1 = New System.Windows.Forms.Label()
        Me.chkMapBrightness = New System.Windows.Forms.CheckBox()
        Me.chkMapRuler = New System.Windows.Forms.CheckBox()
        Me.chkMapGrid = New System.Windows.Forms.CheckBox()
        Me.chkMapSharpenLevel = New System.Windows.Forms.CheckBox()
        Me.numReliefShadingIntensity = New System.Windows.Forms.NumericUpDown()
        Me.chkReliefShadingIntensity = New System.Windows.Forms.CheckBox()
        Me.numMapSharpenLevel = New System.Windows.Forms.NumericUpDown()
        Me.lbmm4 = New System.Windows.Forms.Label()
        Me.lbmm3 = New System.Windows.Forms.Label()
        Me.lbMapScale = New System.Windows.Forms.Label()
        Me.numMapHeight = New System.Windows.Forms.NumericUpDown()
        Me.numMapWidth = New System.Windows.Forms.NumericUpDown()
        Me.lbMapHeight = New System.Windows.Forms.Label()
        Me.lbMapWidth = New System.Windows.Forms.Label()
        Me.chkMoveAllPages = New System.Windows.Forms.CheckBox()
        Me.gbMapOverlapSetup = New System.Windows.Forms.GroupBox()
        Me.chkMapOverlapHide = New System.Windows.Forms.CheckBox()
        Me.chkMapOverlapBW = New System.Windows.Forms.CheckBox()
        Me.lbp1 = New System.Windows.Forms.Label()
        Me.numMapOverlapOpacity = New System.Windows.Forms.NumericUpDown()
        Me.lbMapOverlapOpacity = New System.Windows.Forms.Label()
        Me.lbMapOverlapColor = New System.Windows.Forms.Label()
        Me.lbMapOverlapColorValue = New System.Windows.Forms.Label()
        Me.lbmm8 = New System.Windows.Forms.Label()
        Me.lbmm7 = New System.Windows.Forms.Label()
        Me.lbmm6 = New System.Windows.Forms.Label()
        Me.lbmm5 = New System.Windows.Forms.Label()
        Me.chkMapOverlapEnabled = New System.Windows.Forms.CheckBox()
        Me.numMapOverlapRight = New System.Windows.Forms.NumericUpDown()
        Me.numMapOverlapLeft = New System.Windows.Forms.NumericUpDown()
        Me.lbMapOverlapRight = New System.Windows.Forms.Label()
        Me.lbMapOverlapLeft = New System.Windows.Forms.Label()
        Me.numMapOverlapBottom = New System.Windows.Forms.NumericUpDown()
        Me.numMapOverlapTop = New System.Windows.Forms.NumericUpDown()
        Me.lbMapOverlapBottom = New System.Windows.Forms.Label()
        Me.lbMapOverlapTop = New System.Windows.Forms.Label()
        Me.gbPageSetup = New System.Windows.Forms.GroupBox()
        Me.btnPageSetup = New System.Windows.Forms.Button()
        Me.lbPageInfo = New System.Windows.Forms.Label()
        Me.gbMiscPrintOptions = New System.Windows.Forms.GroupBox()
        Me.chkPrintMapScale = New System.Windows.Forms.CheckBox()
        Me.chkPrintPageNumber = New System.Windows.Forms.CheckBox()
        Me.chkPrintMapCornerCoordinates = New System.Windows.Forms.CheckBox()
        Me.chkPrintPunchMarks = New System.Windows.Forms.CheckBox()
        Me.tabMain = New System.Windows.Forms.TabControl()
        Me.tabGeneral = New System.Windows.Forms.TabPage()
        Me.gbPosition = New System.Windows.Forms.GroupBox()
        Me.lbmm2 = New System.Windows.Forms.Label()
        Me.numPositionTop = New System.Windows.Forms.NumericUpDown()
        Me.lbPositionTop = New System.Windows.Forms.Label()
        Me.lbmm1 = New System.Windows.Forms.Label()
        Me.numPositionLeft = New System.Windows.Forms.NumericUpDown()
        Me.lbPositionLeft = New System.Windows.Forms.Label()
        Me.tabTitlePage = New System.Windows.Forms.TabPage()
        Me.gbTitlePage = New System.Windows.Forms.GroupBox()
        Me.txtTitlePage = New System.Windows.Forms.TextBox()
        Me.btnTitlePageSelectFont = New System.Windows.Forms.Button()
        Me.chkTitlePageEnabled = New System.Windows.Forms.CheckBox()
        Me.tabHeaderFooter = New System.Windows.Forms.TabPage()
        Me.gbFooter = New System.Windows.Forms.GroupBox()
        Me.txtFooter = New System.Windows.Forms.TextBox()
        Me.lbmm12 = New System.Windows.Forms.Label()
        Me.lbmm11 = New System.Windows.Forms.Label()
        Me.numFooterTop = New System.Windows.Forms.NumericUpDown()
        Me.numFooterLeft = New System.Windows.Forms.NumericUpDown()
        Me.lbFooterTop = New System.Windows.Forms.Label()
        Me.lbFooterLeft = New System.Windows.Forms.Label()
        Me.chkFooterEnabled = New System.Windows.Forms.CheckBox()
        Me.gbHeader = New System.Windows.Forms.GroupBox()
        Me.txtHeader = New System.Windows.Forms.TextBox()
        Me.lbmm10 = New System.Windows.Forms.Label()
        Me.lbmm9 = New System.Windows.Forms.Label()
        Me.numHeaderTop = New System.Windows.Forms.NumericUpDown()
        Me.numHeaderLeft = New System.Windows.Forms.NumericUpDown()
        Me.lbHeaderTop = New System.Windows.Forms.Label()
        Me.lbHeaderLeft = New System.Windows.Forms.Label()
        Me.chkHeaderEnabled = New System.Windows.Forms.CheckBox()
        Me.tabPages = New System.Windows.Forms.TabPage()
        Me.gbPages = New System.Windows.Forms.GroupBox()
        Me.gbMovePages = New System.Windows.Forms.GroupBox()
        Me.btnMovePagesRightDown = New System.Windows.Forms.Button()
        Me.btnMovePagesLeftDown = New System.Windows.Forms.Button()
        Me.btnMovePagesRightUp = New System.Windows.Forms.Button()
        Me.btnMovePagesLeftUp = New System.Windows.Forms.Button()
        Me.numMovePagesSnapStep = New System.Windows.Forms.NumericUpDown()
        Me.btnMovePagesLeft = New System.Windows.Forms.Button()
        Me.btnMovePagesDown = New System.Windows.Forms.Button()
        Me.btnMovePagesRight = New System.Windows.Forms.Button()
        Me.btnMovePagesUp = New System.Windows.Forms.Button()
        Me.chkLockMovePages = New System.Windows.Forms.CheckBox()
        Me.btnPagesMoveDown = New System.Windows.Forms.Button()
        Me.btnPagesMoveUp = New System.Windows.Forms.Button()
        Me.btnPagesRemove = New System.Windows.Forms.Button()
        Me.btnPagesInsert = New System.Windows.Forms.Button()
        Me.lstPages = New System.Windows.Forms.ListBox()
        Me.gbSource = New System.Windows.Forms.GroupBox()
        Me.barAdvancedPrint = New DevComponents.DotNetBar.Bar()
        Me.btnOpenPrintScript = New DevComponents.DotNetBar.ButtonItem()
        Me.btnSavePrintScript = New DevComponents.DotNetBar.ButtonItem()
        Me.btnAddToProjectContent = New DevComponents.DotNetBar.ButtonItem()
        Me.btnGeneratePages = New DevComponents.DotNetBar.ButtonItem()
        Me.btnClearPages = New DevComponents.DotNetBar.ButtonItem()
        Me.btnPrintPreview = New DevComponents.DotNetBar.ButtonItem()
        Me.btnPrint = New DevComponents.DotNetBar.ButtonItem()
        Me.lbSep1 = New DevComponents.DotNetBar.LabelItem()
        CType(Me.numMapScale, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbMap.SuspendLayout()
        Me.gbPrinterSetup.SuspendLayout()
        Me.gbMapSetup.SuspendLayout()
        CType(Me.numReliefShadingIntensity, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMapSharpenLevel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMapHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMapWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbMapOverlapSetup.SuspendLayout()
        CType(Me.numMapOverlapOpacity, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMapOverlapRight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMapOverlapLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMapOverlapBottom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMapOverlapTop, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbPageSetup.SuspendLayout()
        Me.gbMiscPrintOptions.SuspendLayout()
        Me.tabMain.SuspendLayout()
        Me.tabGeneral.SuspendLayout()
        Me.gbPosition.SuspendLayout()
        CType(Me.numPositionTop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numPositionLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabTitlePage.SuspendLayout()
        Me.gbTitlePage.SuspendLayout()
        Me.tabHeaderFooter.SuspendLayout()
        Me.gbFooter.SuspendLayout()
        CType(Me.numFooterTop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numFooterLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbHeader.SuspendLayout()
        CType(Me.numHeaderTop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numHeaderLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabPages.SuspendLayout()
        Me.gbPages.SuspendLayout()
        Me.gbMovePages.SuspendLayout()
        CType(Me.numMovePagesSnapStep, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbSource.SuspendLayout()
        CType(Me.barAdvancedPrint, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'chkPagesFromBounds
        '
        Me.chkPagesFromBounds.AutoSize = True
        Me.chkPagesFromBounds.Location = New System.Drawing.Point(8, 67)
        Me.chkPagesFromBounds.Name = "chkPagesFromBounds"
        Me.chkPagesFromBounds.Size = New System.Drawing.Size(267, 17)
        Me.chkPagesFromBounds.TabIndex = 80
        Me.chkPagesFromBounds.Text = "Get pages from work area and reference marks"
        Me.chkPagesFromBounds.UseVisualStyleBackColor = True
        '
        'rbSourceSelection
        '
        Me.rbSourceSelection.AutoSize = True
        Me.rbSourceSelection.Location = New System.Drawing.Point(8, 43)
        Me.rbSourceSelection.Name = "rbSourceSelection"
        Me.rbSourceSelection.Size = New System.Drawing.Size(255, 17)
        Me.rbSourceSelection.TabIndex = 79
        Me.rbSourceSelection.Text = "Get pages from selected reference mark pairs"
        Me.rbSourceSelection.UseVisualStyleBackColor = True
        '
        'rbSourceEmpty
        '
        Me.rbSourceEmpty.AutoSize = True
        Me.rbSourceEmpty.Checked = True
        Me.rbSourceEmpty.Location = New System.Drawing.Point(8, 20)
        Me.rbSourceEmpty.Name = "rbSourceEmpty"
        Me.rbSourceEmpty.Size = New System.Drawing.Size(283, 17)
        Me.rbSourceEmpty.TabIndex = 78
        Me.rbSourceEmpty.TabStop = True
        Me.rbSourceEmpty.Text = "Generate pages without selecting reference marks"
        Me.rbSourceEmpty.UseVisualStyleBackColor = True
        '
        'numMapScale
        '
        Me.numMapScale.Location = New System.Drawing.Point(127, 22)
        Me.numMapScale.Maximum = New Decimal(New Integer() {10000000, 0, 0, 0})
        Me.numMapScale.Name = "numMapScale"
        Me.numMapScale.Size = New System.Drawing.Size(88, 21)
        Me.numMapScale.TabIndex = 17
        Me.numMapScale.ThousandsSeparator = True
        Me.numMapScale.Value = New Decimal(New Integer() {25000, 0, 0, 0})
        '
        'lbMapScale1
        '
        Me.lbMapScale1.AutoSize = True
        Me.lbMapScale1.Location = New System.Drawing.Point(104, 24)
        Me.lbMapScale1.Name = "lbMapScale1"
        Me.lbMapScale1.Size = New System.Drawing.Size(17, 13)
        Me.lbMapScale1.TabIndex = 16
        Me.lbMapScale1.Text = "1:"
        '
        'gbMap
        '
        Me.gbMap.Controls.Add(Me.lstMaps)
        Me.gbMap.Location = New System.Drawing.Point(7, 464)
        Me.gbMap.Name = "gbMap"
        Me.gbMap.Size = New System.Drawing.Size(466, 112)
        Me.gbMap.TabIndex = 57
        Me.gbMap.TabStop = False
        Me.gbMap.Text = "Maps"
        '
        'lstMaps
        '
        Me.lstMaps.CheckOnClick = True
        Me.lstMaps.FormattingEnabled = True
        Me.lstMaps.IntegralHeight = False
        Me.lstMaps.Location = New System.Drawing.Point(10, 20)
        Me.lstMaps.Name = "lstMaps"
        Me.lstMaps.Size = New System.Drawing.Size(444, 80)
        Me.lstMaps.TabIndex = 58
        '
        'gbPrinterSetup
        '
        Me.gbPrinterSetup.Controls.Add(Me.btnPrinterSetup)
        Me.gbPrinterSetup.Controls.Add(Me.lbPrinterInfo)
        Me.gbPrinterSetup.Location = New System.Drawing.Point(7, 7)
        Me.gbPrinterSetup.Name = "gbPrinterSetup"
        Me.gbPrinterSetup.Size = New System.Drawing.Size(466, 57)
        Me.gbPrinterSetup.TabIndex = 1
        Me.gbPrinterSetup.TabStop = False
        Me.gbPrinterSetup.Text = "Printer setup"
        '
        'btnPrinterSetup
        '
        Me.btnPrinterSetup.Location = New System.Drawing.Point(371, 20)
        Me.btnPrinterSetup.Name = "btnPrinterSetup"
        Me.btnPrinterSetup.Size = New System.Drawing.Size(83, 24)
        Me.btnPrinterSetup.TabIndex = 3
        Me.btnPrinterSetup.Text = ". . ."
        Me.btnPrinterSetup.UseVisualStyleBackColor = True
        '
        'lbPrinterInfo
        '
        Me.lbPrinterInfo.AutoSize = True
        Me.lbPrinterInfo.Location = New System.Drawing.Point(6, 26)
        Me.lbPrinterInfo.Name = "lbPrinterInfo"
        Me.lbPrinterInfo.Size = New System.Drawing.Size(97, 13)
        Me.lbPrinterInfo.TabIndex = 2
        Me.lbPrinterInfo.Text = "Printer: [Printer]"
        Me.lbPrinterInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'gbMapSetup
        '
        Me.gbMapSetup.Controls.Add(Me.lbInfo1)
        Me.gbMapSetup.Controls.Add(Me.chkMapBrightness)
        Me.gbMapSetup.Controls.Add(Me.chkMapRuler)
        Me.gbMapSetup.Controls.Add(Me.chkMapGrid)
        Me.gbMapSetup.Controls.Add(Me.chkMapSharpenLevel)
        Me.gbMapSetup.Controls.Add(Me.numReliefShadingIntensity)
        Me.gbMapSetup.Controls.Add(Me.chkReliefShadingIntensity)
        Me.gbMapSetup.Controls.Add(Me.numMapSharpenLevel)
        Me.gbMapSetup.Controls.Add(Me.lbmm4)
        Me.gbMapSetup.Controls.Add(Me.lbmm3)
        Me.gbMapSetup.Controls.Add(Me.lbMapScale)
        Me.gbMapSetup.Controls.Add(Me.numMapScale)
        Me.gbMapSetup.Controls.Add(Me.lbMapScale1)
        Me.gbMapSetup.Controls.Add(Me.numMapHeight)
        Me.gbMapSetup.Controls.Add(Me.numMapWidth)
        Me.gbMapSetup.Controls.Add(Me.lbMapHeight)
        Me.gbMapSetup.Controls.Add(Me.lbMapWidth)
        Me.gbMapSetup.Location = New System.Drawing.Point(7, 217)
        Me.gbMapSetup.Name = "gbMapSetup"
        Me.gbMapSetup.Size = New System.Drawing.Size(230, 241)
        Me.gbMapSetup.TabIndex = 14
        Me.gbMapSetup.TabStop = False
        Me.gbMapSetup.Text = "Map setup"
        '
        'lbInfo1
        '
        Me.lbInfo1.ForeColor = System.Drawing.Color.SeaGreen
        Me.lbInfo1.Location = New System.Drawing.Point(107, 188)
        Me.lbInfo1.Name = "lbInfo1"
        Me.lbInfo1.Size = New System.Drawing.Size(112, 42)
        Me.lbInfo1.TabIndex = 31
        Me.lbInfo1.Text = "(Use Map options from the tab ""View"" to fine tune the map brightness and contrast" & _
            ")"
        '
        'chkMapBrightness
        '
        Me.chkMapBrightness.AutoSize = True
        Me.chkMapBrightness.Location = New System.Drawing.Point(9, 158)
        Me.chkMapBrightness.Name = "chkMapBrightness"
        Me.chkMapBrightness.Size = New System.Drawing.Size(76, 17)
        Me.chkMapBrightness.TabIndex = 28
        Me.chkMapBrightness.Text = "Settings >"
        Me.chkMapBrightness.UseVisualStyleBackColor = True
        '
        'chkMapRuler
        '
        Me.chkMapRuler.AutoSize = True
        Me.chkMapRuler.Location = New System.Drawing.Point(9, 185)
        Me.chkMapRuler.Name = "chkMapRuler"
        Me.chkMapRuler.Size = New System.Drawing.Size(51, 17)
        Me.chkMapRuler.TabIndex = 29
        Me.chkMapRuler.Text = "Ruler"
        Me.chkMapRuler.UseVisualStyleBackColor = True
        '
        'chkMapGrid
        '
        Me.chkMapGrid.AutoSize = True
        Me.chkMapGrid.Location = New System.Drawing.Point(9, 213)
        Me.chkMapGrid.Name = "chkMapGrid"
        Me.chkMapGrid.Size = New System.Drawing.Size(45, 17)
        Me.chkMapGrid.TabIndex = 30
        Me.chkMapGrid.Text = "Grid"
        Me.chkMapGrid.UseVisualStyleBackColor = True
        '
        'chkMapSharpenLevel
        '
        Me.chkMapSharpenLevel.AutoSize = True
        Me.chkMapSharpenLevel.Location = New System.Drawing.Point(9, 104)
        Me.chkMapSharpenLevel.Name = "chkMapSharpenLevel"
        Me.chkMapSharpenLevel.Size = New System.Drawing.Size(94, 17)
        Me.chkMapSharpenLevel.TabIndex = 24
        Me.chkMapSharpenLevel.Text = "Sharpen level"
        Me.chkMapSharpenLevel.UseVisualStyleBackColor = True
        '
        'numReliefShadingIntensity
        '
        Me.numReliefShadingIntensity.Location = New System.Drawing.Point(127, 130)
        Me.numReliefShadingIntensity.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numReliefShadingIntensity.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numReliefShadingIntensity.Name = "numReliefShadingIntensity"
        Me.numReliefShadingIntensity.Size = New System.Drawing.Size(68, 21)
        Me.numReliefShadingIntensity.TabIndex = 27
        Me.numReliefShadingIntensity.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'chkReliefShadingIntensity
        '
        Me.chkReliefShadingIntensity.AutoSize = True
        Me.chkReliefShadingIntensity.Location = New System.Drawing.Point(9, 131)
        Me.chkReliefShadingIntensity.Name = "chkReliefShadingIntensity"
        Me.chkReliefShadingIntensity.Size = New System.Drawing.Size(94, 17)
        Me.chkReliefShadingIntensity.TabIndex = 26
        Me.chkReliefShadingIntensity.Text = "Relief shading"
        Me.chkReliefShadingIntensity.UseVisualStyleBackColor = True
        '
        'numMapSharpenLevel
        '
        Me.numMapSharpenLevel.Location = New System.Drawing.Point(127, 103)
        Me.numMapSharpenLevel.Maximum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.numMapSharpenLevel.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numMapSharpenLevel.Name = "numMapSharpenLevel"
        Me.numMapSharpenLevel.Size = New System.Drawing.Size(68, 21)
        Me.numMapSharpenLevel.TabIndex = 25
        Me.numMapSharpenLevel.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lbmm4
        '
        Me.lbmm4.AutoSize = True
        Me.lbmm4.Location = New System.Drawing.Point(199, 79)
        Me.lbmm4.Name = "lbmm4"
        Me.lbmm4.Size = New System.Drawing.Size(23, 13)
        Me.lbmm4.TabIndex = 23
        Me.lbmm4.Text = "mm"
        '
        'lbmm3
        '
        Me.lbmm3.AutoSize = True
        Me.lbmm3.Location = New System.Drawing.Point(199, 51)
        Me.lbmm3.Name = "lbmm3"
        Me.lbmm3.Size = New System.Drawing.Size(23, 13)
        Me.lbmm3.TabIndex = 20
        Me.lbmm3.Text = "mm"
        '
        'lbMapScale
        '
        Me.lbMapScale.AutoSize = True
        Me.lbMapScale.Location = New System.Drawing.Point(7, 24)
        Me.lbMapScale.Name = "lbMapScale"
        Me.lbMapScale.Size = New System.Drawing.Size(36, 13)
        Me.lbMapScale.TabIndex = 15
        Me.lbMapScale.Text = "Scale:"
        '
        'numMapHeight
        '
        Me.numMapHeight.Location = New System.Drawing.Point(127, 76)
        Me.numMapHeight.Maximum = New Decimal(New Integer() {1189, 0, 0, 0})
        Me.numMapHeight.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numMapHeight.Name = "numMapHeight"
        Me.numMapHeight.Size = New System.Drawing.Size(68, 21)
        Me.numMapHeight.TabIndex = 22
        Me.numMapHeight.Value = New Decimal(New Integer() {217, 0, 0, 0})
        '
        'numMapWidth
        '
        Me.numMapWidth.Location = New System.Drawing.Point(127, 49)
        Me.numMapWidth.Maximum = New Decimal(New Integer() {1189, 0, 0, 0})
        Me.numMapWidth.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numMapWidth.Name = "numMapWidth"
        Me.numMapWidth.Size = New System.Drawing.Size(68, 21)
        Me.numMapWidth.TabIndex = 19
        Me.numMapWidth.Value = New Decimal(New Integer() {130, 0, 0, 0})
        '
        'lbMapHeight
        '
        Me.lbMapHeight.AutoSize = True
        Me.lbMapHeight.Location = New System.Drawing.Point(7, 79)
        Me.lbMapHeight.Name = "lbMapHeight"
        Me.lbMapHeight.Size = New System.Drawing.Size(42, 13)
        Me.lbMapHeight.TabIndex = 21
        Me.lbMapHeight.Text = "Height:"
        '
        'lbMapWidth
        '
        Me.lbMapWidth.AutoSize = True
        Me.lbMapWidth.Location = New System.Drawing.Point(7, 51)
        Me.lbMapWidth.Name = "lbMapWidth"
        Me.lbMapWidth.Size = New System.Drawing.Size(39, 13)
        Me.lbMapWidth.TabIndex = 18
        Me.lbMapWidth.Text = "Width:"
        '
        'chkMoveAllPages
        '
        Me.chkMoveAllPages.AutoSize = True
        Me.chkMoveAllPages.Checked = True
        Me.chkMoveAllPages.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMoveAllPages.Location = New System.Drawing.Point(8, 439)
        Me.chkMoveAllPages.Name = "chkMoveAllPages"
        Me.chkMoveAllPages.Size = New System.Drawing.Size(98, 17)
        Me.chkMoveAllPages.TabIndex = 83
        Me.chkMoveAllPages.Text = "Move all pages"
        Me.chkMoveAllPages.UseVisualStyleBackColor = True
        '
        'gbMapOverlapSetup
        '
        Me.gbMapOverlapSetup.Controls.Add(Me.chkMapOverlapHide)
        Me.gbMapOverlapSetup.Controls.Add(Me.chkMapOverlapBW)
        Me.gbMapOverlapSetup.Controls.Add(Me.lbp1)
        Me.gbMapOverlapSetup.Controls.Add(Me.numMapOverlapOpacity)
        Me.gbMapOverlapSetup.Controls.Add(Me.lbMapOverlapOpacity)
        Me.gbMapOverlapSetup.Controls.Add(Me.lbMapOverlapColor)
        Me.gbMapOverlapSetup.Controls.Add(Me.lbMapOverlapColorValue)
        Me.gbMapOverlapSetup.Controls.Add(Me.lbmm8)
        Me.gbMapOverlapSetup.Controls.Add(Me.lbmm7)
        Me.gbMapOverlapSetup.Controls.Add(Me.lbmm6)
        Me.gbMapOverlapSetup.Controls.Add(Me.lbmm5)
        Me.gbMapOverlapSetup.Controls.Add(Me.chkMapOverlapEnabled)
        Me.gbMapOverlapSetup.Controls.Add(Me.numMapOverlapRight)
        Me.gbMapOverlapSetup.Controls.Add(Me.numMapOverlapLeft)
        Me.gbMapOverlapSetup.Controls.Add(Me.lbMapOverlapRight)
        Me.gbMapOverlapSetup.Controls.Add(Me.lbMapOverlapLeft)
        Me.gbMapOverlapSetup.Controls.Add(Me.numMapOverlapBottom)
        Me.gbMapOverlapSetup.Controls.Add(Me.numMapOverlapTop)
        Me.gbMapOverlapSetup.Controls.Add(Me.lbMapOverlapBottom)
        Me.gbMapOverlapSetup.Controls.Add(Me.lbMapOverlapTop)
        Me.gbMapOverlapSetup.Location = New System.Drawing.Point(243, 244)
        Me.gbMapOverlapSetup.Name = "gbMapOverlapSetup"
        Me.gbMapOverlapSetup.Size = New System.Drawing.Size(230, 214)
        Me.gbMapOverlapSetup.TabIndex = 37
        Me.gbMapOverlapSetup.TabStop = False
        Me.gbMapOverlapSetup.Text = "Map overlapping setup"
        '
        'chkMapOverlapHide
        '
        Me.chkMapOverlapHide.AutoSize = True
        Me.chkMapOverlapHide.Enabled = False
        Me.chkMapOverlapHide.Location = New System.Drawing.Point(127, 24)
        Me.chkMapOverlapHide.Name = "chkMapOverlapHide"
        Me.chkMapOverlapHide.Size = New System.Drawing.Size(47, 17)
        Me.chkMapOverlapHide.TabIndex = 98
        Me.chkMapOverlapHide.Text = "Hide"
        Me.chkMapOverlapHide.UseVisualStyleBackColor = True
        Me.chkMapOverlapHide.Visible = False
        '
        'chkMapOverlapBW
        '
        Me.chkMapOverlapBW.AutoSize = True
        Me.chkMapOverlapBW.Location = New System.Drawing.Point(182, 157)
        Me.chkMapOverlapBW.Name = "chkMapOverlapBW"
        Me.chkMapOverlapBW.Size = New System.Drawing.Size(42, 17)
        Me.chkMapOverlapBW.TabIndex = 53
        Me.chkMapOverlapBW.Text = "B/W"
        Me.chkMapOverlapBW.UseVisualStyleBackColor = True
        '
        'lbp1
        '
        Me.lbp1.AutoSize = True
        Me.lbp1.Location = New System.Drawing.Point(199, 184)
        Me.lbp1.Name = "lbp1"
        Me.lbp1.Size = New System.Drawing.Size(18, 13)
        Me.lbp1.TabIndex = 56
        Me.lbp1.Text = "%"
        '
        'numMapOverlapOpacity
        '
        Me.numMapOverlapOpacity.Location = New System.Drawing.Point(127, 182)
        Me.numMapOverlapOpacity.Name = "numMapOverlapOpacity"
        Me.numMapOverlapOpacity.Size = New System.Drawing.Size(68, 21)
        Me.numMapOverlapOpacity.TabIndex = 55
        Me.numMapOverlapOpacity.Value = New Decimal(New Integer() {80, 0, 0, 0})
        '
        'lbMapOverlapOpacity
        '
        Me.lbMapOverlapOpacity.AutoSize = True
        Me.lbMapOverlapOpacity.Location = New System.Drawing.Point(7, 184)
        Me.lbMapOverlapOpacity.Name = "lbMapOverlapOpacity"
        Me.lbMapOverlapOpacity.Size = New System.Drawing.Size(48, 13)
        Me.lbMapOverlapOpacity.TabIndex = 54
        Me.lbMapOverlapOpacity.Text = "Opacity:"
        '
        'lbMapOverlapColor
        '
        Me.lbMapOverlapColor.AutoSize = True
        Me.lbMapOverlapColor.Location = New System.Drawing.Point(7, 157)
        Me.lbMapOverlapColor.Name = "lbMapOverlapColor"
        Me.lbMapOverlapColor.Size = New System.Drawing.Size(36, 13)
        Me.lbMapOverlapColor.TabIndex = 51
        Me.lbMapOverlapColor.Text = "Color:"
        '
        'lbMapOverlapColorValue
        '
        Me.lbMapOverlapColorValue.BackColor = System.Drawing.Color.Blue
        Me.lbMapOverlapColorValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbMapOverlapColorValue.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lbMapOverlapColorValue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbMapOverlapColorValue.Location = New System.Drawing.Point(127, 155)
        Me.lbMapOverlapColorValue.Name = "lbMapOverlapColorValue"
        Me.lbMapOverlapColorValue.Size = New System.Drawing.Size(47, 21)
        Me.lbMapOverlapColorValue.TabIndex = 52
        '
        'lbmm8
        '
        Me.lbmm8.AutoSize = True
        Me.lbmm8.Location = New System.Drawing.Point(199, 130)
        Me.lbmm8.Name = "lbmm8"
        Me.lbmm8.Size = New System.Drawing.Size(23, 13)
        Me.lbmm8.TabIndex = 50
        Me.lbmm8.Text = "mm"
        '
        'lbmm7
        '
        Me.lbmm7.AutoSize = True
        Me.lbmm7.Location = New System.Drawing.Point(199, 103)
        Me.lbmm7.Name = "lbmm7"
        Me.lbmm7.Size = New System.Drawing.Size(23, 13)
        Me.lbmm7.TabIndex = 47
        Me.lbmm7.Text = "mm"
        '
        'lbmm6
        '
        Me.lbmm6.AutoSize = True
        Me.lbmm6.Location = New System.Drawing.Point(199, 76)
        Me.lbmm6.Name = "lbmm6"
        Me.lbmm6.Size = New System.Drawing.Size(23, 13)
        Me.lbmm6.TabIndex = 44
        Me.lbmm6.Text = "mm"
        '
        'lbmm5
        '
        Me.lbmm5.AutoSize = True
        Me.lbmm5.Location = New System.Drawing.Point(199, 49)
        Me.lbmm5.Name = "lbmm5"
        Me.lbmm5.Size = New System.Drawing.Size(23, 13)
        Me.lbmm5.TabIndex = 41
        Me.lbmm5.Text = "mm"
        '
        'chkMapOverlapEnabled
        '
        Me.chkMapOverlapEnabled.AutoSize = True
        Me.chkMapOverlapEnabled.Checked = True
        Me.chkMapOverlapEnabled.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMapOverlapEnabled.Location = New System.Drawing.Point(9, 24)
        Me.chkMapOverlapEnabled.Name = "chkMapOverlapEnabled"
        Me.chkMapOverlapEnabled.Size = New System.Drawing.Size(64, 17)
        Me.chkMapOverlapEnabled.TabIndex = 38
        Me.chkMapOverlapEnabled.Text = "Enabled"
        Me.chkMapOverlapEnabled.UseVisualStyleBackColor = True
        '
        'numMapOverlapRight
        '
        Me.numMapOverlapRight.Location = New System.Drawing.Point(127, 74)
        Me.numMapOverlapRight.Maximum = New Decimal(New Integer() {1189, 0, 0, 0})
        Me.numMapOverlapRight.Name = "numMapOverlapRight"
        Me.numMapOverlapRight.Size = New System.Drawing.Size(68, 21)
        Me.numMapOverlapRight.TabIndex = 43
        Me.numMapOverlapRight.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'numMapOverlapLeft
        '
        Me.numMapOverlapLeft.Location = New System.Drawing.Point(127, 47)
        Me.numMapOverlapLeft.Maximum = New Decimal(New Integer() {1189, 0, 0, 0})
        Me.numMapOverlapLeft.Name = "numMapOverlapLeft"
        Me.numMapOverlapLeft.Size = New System.Drawing.Size(68, 21)
        Me.numMapOverlapLeft.TabIndex = 40
        Me.numMapOverlapLeft.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'lbMapOverlapRight
        '
        Me.lbMapOverlapRight.AutoSize = True
        Me.lbMapOverlapRight.Location = New System.Drawing.Point(7, 76)
        Me.lbMapOverlapRight.Name = "lbMapOverlapRight"
        Me.lbMapOverlapRight.Size = New System.Drawing.Size(36, 13)
        Me.lbMapOverlapRight.TabIndex = 42
        Me.lbMapOverlapRight.Text = "Right:"
        '
        'lbMapOverlapLeft
        '
        Me.lbMapOverlapLeft.AutoSize = True
        Me.lbMapOverlapLeft.Location = New System.Drawing.Point(7, 49)
        Me.lbMapOverlapLeft.Name = "lbMapOverlapLeft"
        Me.lbMapOverlapLeft.Size = New System.Drawing.Size(30, 13)
        Me.lbMapOverlapLeft.TabIndex = 39
        Me.lbMapOverlapLeft.Text = "Left:"
        '
        'numMapOverlapBottom
        '
        Me.numMapOverlapBottom.Location = New System.Drawing.Point(127, 128)
        Me.numMapOverlapBottom.Maximum = New Decimal(New Integer() {1189, 0, 0, 0})
        Me.numMapOverlapBottom.Name = "numMapOverlapBottom"
        Me.numMapOverlapBottom.Size = New System.Drawing.Size(68, 21)
        Me.numMapOverlapBottom.TabIndex = 49
        Me.numMapOverlapBottom.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'numMapOverlapTop
        '
        Me.numMapOverlapTop.Location = New System.Drawing.Point(127, 101)
        Me.numMapOverlapTop.Maximum = New Decimal(New Integer() {1189, 0, 0, 0})
        Me.numMapOverlapTop.Name = "numMapOverlapTop"
        Me.numMapOverlapTop.Size = New System.Drawing.Size(68, 21)
        Me.numMapOverlapTop.TabIndex = 46
        Me.numMapOverlapTop.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'lbMapOverlapBottom
        '
        Me.lbMapOverlapBottom.AutoSize = True
        Me.lbMapOverlapBottom.Location = New System.Drawing.Point(7, 130)
        Me.lbMapOverlapBottom.Name = "lbMapOverlapBottom"
        Me.lbMapOverlapBottom.Size = New System.Drawing.Size(45, 13)
        Me.lbMapOverlapBottom.TabIndex = 48
        Me.lbMapOverlapBottom.Text = "Bottom:"
        '
        'lbMapOverlapTop
        '
        Me.lbMapOverlapTop.AutoSize = True
        Me.lbMapOverlapTop.Location = New System.Drawing.Point(7, 103)
        Me.lbMapOverlapTop.Name = "lbMapOverlapTop"
        Me.lbMapOverlapTop.Size = New System.Drawing.Size(29, 13)
        Me.lbMapOverlapTop.TabIndex = 45
        Me.lbMapOverlapTop.Text = "Top:"
        '
        'gbPageSetup
        '
        Me.gbPageSetup.Controls.Add(Me.btnPageSetup)
        Me.gbPageSetup.Controls.Add(Me.lbPageInfo)
        Me.gbPageSetup.Location = New System.Drawing.Point(7, 70)
        Me.gbPageSetup.Name = "gbPageSetup"
        Me.gbPageSetup.Size = New System.Drawing.Size(466, 57)
        Me.gbPageSetup.TabIndex = 4
        Me.gbPageSetup.TabStop = False
        Me.gbPageSetup.Text = "Page setup"
        '
        'btnPageSetup
        '
        Me.btnPageSetup.Location = New System.Drawing.Point(371, 20)
        Me.btnPageSetup.Name = "btnPageSetup"
        Me.btnPageSetup.Size = New System.Drawing.Size(83, 24)
        Me.btnPageSetup.TabIndex = 6
        Me.btnPageSetup.Text = ". . ."
        Me.btnPageSetup.UseVisualStyleBackColor = True
        '
        'lbPageInfo
        '
        Me.lbPageInfo.AutoSize = True
        Me.lbPageInfo.Location = New System.Drawing.Point(6, 26)
        Me.lbPageInfo.Name = "lbPageInfo"
        Me.lbPageInfo.Size = New System.Drawing.Size(80, 13)
        Me.lbPageInfo.TabIndex = 5
        Me.lbPageInfo.Text = "Paper size: A4"
        Me.lbPageInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'gbMiscPrintOptions
        '
        Me.gbMiscPrintOptions.Controls.Add(Me.chkPrintMapScale)
        Me.gbMiscPrintOptions.Controls.Add(Me.chkPrintPageNumber)
        Me.gbMiscPrintOptions.Controls.Add(Me.chkPrintMapCornerCoordinates)
        Me.gbMiscPrintOptions.Controls.Add(Me.chkPrintPunchMarks)
        Me.gbMiscPrintOptions.Location = New System.Drawing.Point(243, 133)
        Me.gbMiscPrintOptions.Name = "gbMiscPrintOptions"
        Me.gbMiscPrintOptions.Size = New System.Drawing.Size(230, 105)
        Me.gbMiscPrintOptions.TabIndex = 32
        Me.gbMiscPrintOptions.TabStop = False
        Me.gbMiscPrintOptions.Text = "Misc print options"
        '
        'chkPrintMapScale
        '
        Me.chkPrintMapScale.AutoSize = True
        Me.chkPrintMapScale.Checked = True
        Me.chkPrintMapScale.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPrintMapScale.Location = New System.Drawing.Point(135, 22)
        Me.chkPrintMapScale.Name = "chkPrintMapScale"
        Me.chkPrintMapScale.Size = New System.Drawing.Size(74, 17)
        Me.chkPrintMapScale.TabIndex = 36
        Me.chkPrintMapScale.Text = "Map scale"
        Me.chkPrintMapScale.UseVisualStyleBackColor = True
        '
        'chkPrintPageNumber
        '
        Me.chkPrintPageNumber.AutoSize = True
        Me.chkPrintPageNumber.Checked = True
        Me.chkPrintPageNumber.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPrintPageNumber.Location = New System.Drawing.Point(9, 69)
        Me.chkPrintPageNumber.Name = "chkPrintPageNumber"
        Me.chkPrintPageNumber.Size = New System.Drawing.Size(90, 17)
        Me.chkPrintPageNumber.TabIndex = 35
        Me.chkPrintPageNumber.Text = "Page number"
        Me.chkPrintPageNumber.UseVisualStyleBackColor = True
        '
        'chkPrintMapCornerCoordinates
        '
        Me.chkPrintMapCornerCoordinates.AutoSize = True
        Me.chkPrintMapCornerCoordinates.Location = New System.Drawing.Point(9, 22)
        Me.chkPrintMapCornerCoordinates.Name = "chkPrintMapCornerCoordinates"
        Me.chkPrintMapCornerCoordinates.Size = New System.Drawing.Size(120, 17)
        Me.chkPrintMapCornerCoordinates.TabIndex = 33
        Me.chkPrintMapCornerCoordinates.Text = "Corner coordinates"
        Me.chkPrintMapCornerCoordinates.UseVisualStyleBackColor = True
        '
        'chkPrintPunchMarks
        '
        Me.chkPrintPunchMarks.AutoSize = True
        Me.chkPrintPunchMarks.Location = New System.Drawing.Point(9, 46)
        Me.chkPrintPunchMarks.Name = "chkPrintPunchMarks"
        Me.chkPrintPunchMarks.Size = New System.Drawing.Size(86, 17)
        Me.chkPrintPunchMarks.TabIndex = 34
        Me.chkPrintPunchMarks.Text = "Punch marks"
        Me.chkPrintPunchMarks.UseVisualStyleBackColor = True
        '
        'tabMain
        '
        Me.tabMain.Controls.Add(Me.tabGeneral)
        Me.tabMain.Controls.Add(Me.tabTitlePage)
        Me.tabMain.Controls.Add(Me.tabHeaderFooter)
        Me.tabMain.Controls.Add(Me.tabPages)
        Me.tabMain.Location = New System.Drawing.Point(8, 54)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.SelectedIndex = 0
        Me.tabMain.Size = New System.Drawing.Size(490, 610)
        Me.tabMain.TabIndex = 0
        '
        'tabGeneral
        '
        Me.tabGeneral.BackColor = System.Drawing.Color.Transparent
        Me.tabGeneral.Controls.Add(Me.gbPosition)
        Me.tabGeneral.Controls.Add(Me.gbMap)
        Me.tabGeneral.Controls.Add(Me.gbPrinterSetup)
        Me.tabGeneral.Controls.Add(Me.gbMiscPrintOptions)
        Me.tabGeneral.Controls.Add(Me.gbMapSetup)
        Me.tabGeneral.Controls.Add(Me.gbPageSetup)
        Me.tabGeneral.Controls.Add(Me.gbMapOverlapSetup)
        Me.tabGeneral.Location = New System.Drawing.Point(4, 22)
        Me.tabGeneral.Name = "tabGeneral"
        Me.tabGeneral.Padding = New System.Windows.Forms.Padding(3)
        Me.tabGeneral.Size = New System.Drawing.Size(482, 584)
        Me.tabGeneral.TabIndex = 0
        Me.tabGeneral.Text = "General settings"
        Me.tabGeneral.UseVisualStyleBackColor = True
        '
        'gbPosition
        '
        Me.gbPosition.Controls.Add(Me.lbmm2)
        Me.gbPosition.Controls.Add(Me.numPositionTop)
        Me.gbPosition.Controls.Add(Me.lbPositionTop)
        Me.gbPosition.Controls.Add(Me.lbmm1)
        Me.gbPosition.Controls.Add(Me.numPositionLeft)
        Me.gbPosition.Controls.Add(Me.lbPositionLeft)
        Me.gbPosition.Location = New System.Drawing.Point(7, 133)
        Me.gbPosition.Name = "gbPosition"
        Me.gbPosition.Size = New System.Drawing.Size(230, 78)
        Me.gbPosition.TabIndex = 7
        Me.gbPosition.TabStop = False
        Me.gbPosition.Text = "Position"
        '
        'lbmm2
        '
        Me.lbmm2.AutoSize = True
        Me.lbmm2.Location = New System.Drawing.Point(199, 49)
        Me.lbmm2.Name = "lbmm2"
        Me.lbmm2.Size = New System.Drawing.Size(23, 13)
        Me.lbmm2.TabIndex = 13
        Me.lbmm2.Text = "mm"
        '
        'numPositionTop
        '
        Me.numPositionTop.Location = New System.Drawing.Point(127, 47)
        Me.numPositionTop.Maximum = New Decimal(New Integer() {1189, 0, 0, 0})
        Me.numPositionTop.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numPositionTop.Name = "numPositionTop"
        Me.numPositionTop.Size = New System.Drawing.Size(68, 21)
        Me.numPositionTop.TabIndex = 12
        Me.numPositionTop.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'lbPositionTop
        '
        Me.lbPositionTop.AutoSize = True
        Me.lbPositionTop.Location = New System.Drawing.Point(7, 49)
        Me.lbPositionTop.Name = "lbPositionTop"
        Me.lbPositionTop.Size = New System.Drawing.Size(29, 13)
        Me.lbPositionTop.TabIndex = 11
        Me.lbPositionTop.Text = "Top:"
        '
        'lbmm1
        '
        Me.lbmm1.AutoSize = True
        Me.lbmm1.Location = New System.Drawing.Point(199, 22)
        Me.lbmm1.Name = "lbmm1"
        Me.lbmm1.Size = New System.Drawing.Size(23, 13)
        Me.lbmm1.TabIndex = 10
        Me.lbmm1.Text = "mm"
        '
        'numPositionLeft
        '
        Me.numPositionLeft.Location = New System.Drawing.Point(127, 20)
        Me.numPositionLeft.Maximum = New Decimal(New Integer() {1189, 0, 0, 0})
        Me.numPositionLeft.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numPositionLeft.Name = "numPositionLeft"
        Me.numPositionLeft.Size = New System.Drawing.Size(68, 21)
        Me.numPositionLeft.TabIndex = 9
        Me.numPositionLeft.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'lbPositionLeft
        '
        Me.lbPositionLeft.AutoSize = True
        Me.lbPositionLeft.Location = New System.Drawing.Point(7, 22)
        Me.lbPositionLeft.Name = "lbPositionLeft"
        Me.lbPositionLeft.Size = New System.Drawing.Size(30, 13)
        Me.lbPositionLeft.TabIndex = 8
        Me.lbPositionLeft.Text = "Left:"
        '
        'tabTitlePage
        '
        Me.tabTitlePage.Controls.Add(Me.gbTitlePage)
        Me.tabTitlePage.Location = New System.Drawing.Point(4, 22)
        Me.tabTitlePage.Name = "tabTitlePage"
        Me.tabTitlePage.Size = New System.Drawing.Size(482, 584)
        Me.tabTitlePage.TabIndex = 3
        Me.tabTitlePage.Text = "Title page"
        Me.tabTitlePage.UseVisualStyleBackColor = True
        '
        'gbTitlePage
        '
        Me.gbTitlePage.Controls.Add(Me.txtTitlePage)
        Me.gbTitlePage.Controls.Add(Me.btnTitlePageSelectFont)
        Me.gbTitlePage.Controls.Add(Me.chkTitlePageEnabled)
        Me.gbTitlePage.Location = New System.Drawing.Point(7, 7)
        Me.gbTitlePage.Name = "gbTitlePage"
        Me.gbTitlePage.Size = New System.Drawing.Size(466, 569)
        Me.gbTitlePage.TabIndex = 55
        Me.gbTitlePage.TabStop = False
        Me.gbTitlePage.Text = "Title page"
        '
        'txtTitlePage
        '
        Me.txtTitlePage.Font = New System.Drawing.Font("Arial Narrow", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtTitlePage.Location = New System.Drawing.Point(10, 52)
        Me.txtTitlePage.Multiline = True
        Me.txtTitlePage.Name = "txtTitlePage"
        Me.txtTitlePage.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtTitlePage.Size = New System.Drawing.Size(444, 505)
        Me.txtTitlePage.TabIndex = 58
        Me.txtTitlePage.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnTitlePageSelectFont
        '
        Me.btnTitlePageSelectFont.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnTitlePageSelectFont.Location = New System.Drawing.Point(352, 20)
        Me.btnTitlePageSelectFont.Name = "btnTitlePageSelectFont"
        Me.btnTitlePageSelectFont.Size = New System.Drawing.Size(102, 24)
        Me.btnTitlePageSelectFont.TabIndex = 57
        Me.btnTitlePageSelectFont.Text = "Select font . . ."
        Me.btnTitlePageSelectFont.UseVisualStyleBackColor = True
        '
        'chkTitlePageEnabled
        '
        Me.chkTitlePageEnabled.AutoSize = True
        Me.chkTitlePageEnabled.Location = New System.Drawing.Point(10, 25)
        Me.chkTitlePageEnabled.Name = "chkTitlePageEnabled"
        Me.chkTitlePageEnabled.Size = New System.Drawing.Size(64, 17)
        Me.chkTitlePageEnabled.TabIndex = 56
        Me.chkTitlePageEnabled.Text = "Enabled"
        Me.chkTitlePageEnabled.UseVisualStyleBackColor = True
        '
        'tabHeaderFooter
        '
        Me.tabHeaderFooter.Controls.Add(Me.gbFooter)
        Me.tabHeaderFooter.Controls.Add(Me.gbHeader)
        Me.tabHeaderFooter.Location = New System.Drawing.Point(4, 22)
        Me.tabHeaderFooter.Name = "tabHeaderFooter"
        Me.tabHeaderFooter.Size = New System.Drawing.Size(482, 584)
        Me.tabHeaderFooter.TabIndex = 4
        Me.tabHeaderFooter.Text = "Header / Footer"
        Me.tabHeaderFooter.UseVisualStyleBackColor = True
        '
        'gbFooter
        '
        Me.gbFooter.Controls.Add(Me.txtFooter)
        Me.gbFooter.Controls.Add(Me.lbmm12)
        Me.gbFooter.Controls.Add(Me.lbmm11)
        Me.gbFooter.Controls.Add(Me.numFooterTop)
        Me.gbFooter.Controls.Add(Me.numFooterLeft)
        Me.gbFooter.Controls.Add(Me.lbFooterTop)
        Me.gbFooter.Controls.Add(Me.lbFooterLeft)
        Me.gbFooter.Controls.Add(Me.chkFooterEnabled)
        Me.gbFooter.Location = New System.Drawing.Point(7, 295)
        Me.gbFooter.Name = "gbFooter"
        Me.gbFooter.Size = New System.Drawing.Size(466, 281)
        Me.gbFooter.TabIndex = 68
        Me.gbFooter.TabStop = False
        Me.gbFooter.Text = "Footer"
        '
        'txtFooter
        '
        Me.txtFooter.Font = New System.Drawing.Font("Arial Narrow", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtFooter.Location = New System.Drawing.Point(10, 110)
        Me.txtFooter.Multiline = True
        Me.txtFooter.Name = "txtFooter"
        Me.txtFooter.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
        Me.txtFooter.Size = New System.Drawing.Size(444, 160)
        Me.txtFooter.TabIndex = 76
        Me.txtFooter.WordWrap = False
        '
        'lbmm12
        '
        Me.lbmm12.AutoSize = True
        Me.lbmm12.Location = New System.Drawing.Point(127, 81)
        Me.lbmm12.Name = "lbmm12"
        Me.lbmm12.Size = New System.Drawing.Size(23, 13)
        Me.lbmm12.TabIndex = 75
        Me.lbmm12.Text = "mm"
        '
        'lbmm11
        '
        Me.lbmm11.AutoSize = True
        Me.lbmm11.Location = New System.Drawing.Point(127, 54)
        Me.lbmm11.Name = "lbmm11"
        Me.lbmm11.Size = New System.Drawing.Size(23, 13)
        Me.lbmm11.TabIndex = 72
        Me.lbmm11.Text = "mm"
        '
        'numFooterTop
        '
        Me.numFooterTop.Location = New System.Drawing.Point(55, 79)
        Me.numFooterTop.Maximum = New Decimal(New Integer() {1189, 0, 0, 0})
        Me.numFooterTop.Name = "numFooterTop"
        Me.numFooterTop.Size = New System.Drawing.Size(68, 21)
        Me.numFooterTop.TabIndex = 74
        Me.numFooterTop.Value = New Decimal(New Integer() {280, 0, 0, 0})
        '
        'numFooterLeft
        '
        Me.numFooterLeft.Location = New System.Drawing.Point(55, 52)
        Me.numFooterLeft.Maximum = New Decimal(New Integer() {1189, 0, 0, 0})
        Me.numFooterLeft.Name = "numFooterLeft"
        Me.numFooterLeft.Size = New System.Drawing.Size(68, 21)
        Me.numFooterLeft.TabIndex = 71
        Me.numFooterLeft.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'lbFooterTop
        '
        Me.lbFooterTop.AutoSize = True
        Me.lbFooterTop.Location = New System.Drawing.Point(7, 81)
        Me.lbFooterTop.Name = "lbFooterTop"
        Me.lbFooterTop.Size = New System.Drawing.Size(29, 13)
        Me.lbFooterTop.TabIndex = 73
        Me.lbFooterTop.Text = "Top:"
        '
        'lbFooterLeft
        '
        Me.lbFooterLeft.AutoSize = True
        Me.lbFooterLeft.Location = New System.Drawing.Point(7, 54)
        Me.lbFooterLeft.Name = "lbFooterLeft"
        Me.lbFooterLeft.Size = New System.Drawing.Size(30, 13)
        Me.lbFooterLeft.TabIndex = 70
        Me.lbFooterLeft.Text = "Left:"
        '
        'chkFooterEnabled
        '
        Me.chkFooterEnabled.AutoSize = True
        Me.chkFooterEnabled.Location = New System.Drawing.Point(10, 25)
        Me.chkFooterEnabled.Name = "chkFooterEnabled"
        Me.chkFooterEnabled.Size = New System.Drawing.Size(64, 17)
        Me.chkFooterEnabled.TabIndex = 69
        Me.chkFooterEnabled.Text = "Enabled"
        Me.chkFooterEnabled.UseVisualStyleBackColor = True
        '
        'gbHeader
        '
        Me.gbHeader.Controls.Add(Me.txtHeader)
        Me.gbHeader.Controls.Add(Me.lbmm10)
        Me.gbHeader.Controls.Add(Me.lbmm9)
        Me.gbHeader.Controls.Add(Me.numHeaderTop)
        Me.gbHeader.Controls.Add(Me.numHeaderLeft)
        Me.gbHeader.Controls.Add(Me.lbHeaderTop)
        Me.gbHeader.Controls.Add(Me.lbHeaderLeft)
        Me.gbHeader.Controls.Add(Me.chkHeaderEnabled)
        Me.gbHeader.Location = New System.Drawing.Point(7, 7)
        Me.gbHeader.Name = "gbHeader"
        Me.gbHeader.Size = New System.Drawing.Size(466, 281)
        Me.gbHeader.TabIndex = 59
        Me.gbHeader.TabStop = False
        Me.gbHeader.Text = "Header"
        '
        'txtHeader
        '
        Me.txtHeader.Font = New System.Drawing.Font("Arial Narrow", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtHeader.Location = New System.Drawing.Point(10, 110)
        Me.txtHeader.Multiline = True
        Me.txtHeader.Name = "txtHeader"
        Me.txtHeader.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
        Me.txtHeader.Size = New System.Drawing.Size(444, 160)
        Me.txtHeader.TabIndex = 67
        Me.txtHeader.WordWrap = False
        '
        'lbmm10
        '
        Me.lbmm10.AutoSize = True
        Me.lbmm10.Location = New System.Drawing.Point(127, 81)
        Me.lbmm10.Name = "lbmm10"
        Me.lbmm10.Size = New System.Drawing.Size(23, 13)
        Me.lbmm10.TabIndex = 66
        Me.lbmm10.Text = "mm"
        '
        'lbmm9
        '
        Me.lbmm9.AutoSize = True
        Me.lbmm9.Location = New System.Drawing.Point(127, 54)
        Me.lbmm9.Name = "lbmm9"
        Me.lbmm9.Size = New System.Drawing.Size(23, 13)
        Me.lbmm9.TabIndex = 63
        Me.lbmm9.Text = "mm"
        '
        'numHeaderTop
        '
        Me.numHeaderTop.Location = New System.Drawing.Point(55, 79)
        Me.numHeaderTop.Maximum = New Decimal(New Integer() {1189, 0, 0, 0})
        Me.numHeaderTop.Name = "numHeaderTop"
        Me.numHeaderTop.Size = New System.Drawing.Size(68, 21)
        Me.numHeaderTop.TabIndex = 65
        Me.numHeaderTop.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'numHeaderLeft
        '
        Me.numHeaderLeft.Location = New System.Drawing.Point(55, 52)
        Me.numHeaderLeft.Maximum = New Decimal(New Integer() {1189, 0, 0, 0})
        Me.numHeaderLeft.Name = "numHeaderLeft"
        Me.numHeaderLeft.Size = New System.Drawing.Size(68, 21)
        Me.numHeaderLeft.TabIndex = 62
        Me.numHeaderLeft.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'lbHeaderTop
        '
        Me.lbHeaderTop.AutoSize = True
        Me.lbHeaderTop.Location = New System.Drawing.Point(7, 81)
        Me.lbHeaderTop.Name = "lbHeaderTop"
        Me.lbHeaderTop.Size = New System.Drawing.Size(29, 13)
        Me.lbHeaderTop.TabIndex = 64
        Me.lbHeaderTop.Text = "Top:"
        '
        'lbHeaderLeft
        '
        Me.lbHeaderLeft.AutoSize = True
        Me.lbHeaderLeft.Location = New System.Drawing.Point(7, 54)
        Me.lbHeaderLeft.Name = "lbHeaderLeft"
        Me.lbHeaderLeft.Size = New System.Drawing.Size(30, 13)
        Me.lbHeaderLeft.TabIndex = 61
        Me.lbHeaderLeft.Text = "Left:"
        '
        'chkHeaderEnabled
        '
        Me.chkHeaderEnabled.AutoSize = True
        Me.chkHeaderEnabled.Location = New System.Drawing.Point(10, 25)
        Me.chkHeaderEnabled.Name = "chkHeaderEnabled"
        Me.chkHeaderEnabled.Size = New System.Drawing.Size(64, 17)
        Me.chkHeaderEnabled.TabIndex = 60
        Me.chkHeaderEnabled.Text = "Enabled"
        Me.chkHeaderEnabled.UseVisualStyleBackColor = True
        '
        'tabPages
        '
        Me.tabPages.Controls.Add(Me.gbPages)
        Me.tabPages.Controls.Add(Me.gbSource)
        Me.tabPages.Location = New System.Drawing.Point(4, 22)
        Me.tabPages.Name = "tabPages"
        Me.tabPages.Size = New System.Drawing.Size(482, 584)
        Me.tabPages.TabIndex = 2
        Me.tabPages.Text = "Pages"
        Me.tabPages.UseVisualStyleBackColor = True
        '
        'gbPages
        '
        Me.gbPages.Controls.Add(Me.gbMovePages)
        Me.gbPages.Controls.Add(Me.chkLockMovePages)
        Me.gbPages.Controls.Add(Me.btnPagesMoveDown)
        Me.gbPages.Controls.Add(Me.btnPagesMoveUp)
        Me.gbPages.Controls.Add(Me.btnPagesRemove)
        Me.gbPages.Controls.Add(Me.btnPagesInsert)
        Me.gbPages.Controls.Add(Me.chkMoveAllPages)
        Me.gbPages.Controls.Add(Me.lstPages)
        Me.gbPages.Location = New System.Drawing.Point(7, 112)
        Me.gbPages.Name = "gbPages"
        Me.gbPages.Size = New System.Drawing.Size(466, 464)
        Me.gbPages.TabIndex = 81
        Me.gbPages.TabStop = False
        Me.gbPages.Text = "Pages"
        '
        'gbMovePages
        '
        Me.gbMovePages.Controls.Add(Me.btnMovePagesRightDown)
        Me.gbMovePages.Controls.Add(Me.btnMovePagesLeftDown)
        Me.gbMovePages.Controls.Add(Me.btnMovePagesRightUp)
        Me.gbMovePages.Controls.Add(Me.btnMovePagesLeftUp)
        Me.gbMovePages.Controls.Add(Me.numMovePagesSnapStep)
        Me.gbMovePages.Controls.Add(Me.btnMovePagesLeft)
        Me.gbMovePages.Controls.Add(Me.btnMovePagesDown)
        Me.gbMovePages.Controls.Add(Me.btnMovePagesRight)
        Me.gbMovePages.Controls.Add(Me.btnMovePagesUp)
        Me.gbMovePages.Enabled = False
        Me.gbMovePages.Location = New System.Drawing.Point(261, 304)
        Me.gbMovePages.Name = "gbMovePages"
        Me.gbMovePages.Size = New System.Drawing.Size(194, 124)
        Me.gbMovePages.TabIndex = 93
        Me.gbMovePages.TabStop = False
        Me.gbMovePages.Text = "Move pages"
        Me.gbMovePages.Visible = False
        '
        'btnMovePagesRightDown
        '
        Me.btnMovePagesRightDown.Image = CType(resources.GetObject("btnMovePagesRightDown.Image"), System.Drawing.Image)
        Me.btnMovePagesRightDown.Location = New System.Drawing.Point(131, 88)
        Me.btnMovePagesRightDown.Name = "btnMovePagesRightDown"
        Me.btnMovePagesRightDown.Size = New System.Drawing.Size(57, 28)
        Me.btnMovePagesRightDown.TabIndex = 98
        Me.btnMovePagesRightDown.Tag = "1"
        Me.btnMovePagesRightDown.UseVisualStyleBackColor = True
        '
        'btnMovePagesLeftDown
        '
        Me.btnMovePagesLeftDown.Image = CType(resources.GetObject("btnMovePagesLeftDown.Image"), System.Drawing.Image)
        Me.btnMovePagesLeftDown.Location = New System.Drawing.Point(6, 88)
        Me.btnMovePagesLeftDown.Name = "btnMovePagesLeftDown"
        Me.btnMovePagesLeftDown.Size = New System.Drawing.Size(57, 28)
        Me.btnMovePagesLeftDown.TabIndex = 97
        Me.btnMovePagesLeftDown.Tag = "7"
        Me.btnMovePagesLeftDown.UseVisualStyleBackColor = True
        '
        'btnMovePagesRightUp
        '
        Me.btnMovePagesRightUp.Image = CType(resources.GetObject("btnMovePagesRightUp.Image"), System.Drawing.Image)
        Me.btnMovePagesRightUp.Location = New System.Drawing.Point(131, 20)
        Me.btnMovePagesRightUp.Name = "btnMovePagesRightUp"
        Me.btnMovePagesRightUp.Size = New System.Drawing.Size(57, 28)
        Me.btnMovePagesRightUp.TabIndex = 96
        Me.btnMovePagesRightUp.Tag = "3"
        Me.btnMovePagesRightUp.UseVisualStyleBackColor = True
        '
        'btnMovePagesLeftUp
        '
        Me.btnMovePagesLeftUp.Image = CType(resources.GetObject("btnMovePagesLeftUp.Image"), System.Drawing.Image)
        Me.btnMovePagesLeftUp.Location = New System.Drawing.Point(6, 20)
        Me.btnMovePagesLeftUp.Name = "btnMovePagesLeftUp"
        Me.btnMovePagesLeftUp.Size = New System.Drawing.Size(57, 28)
        Me.btnMovePagesLeftUp.TabIndex = 95
        Me.btnMovePagesLeftUp.Tag = "9"
        Me.btnMovePagesLeftUp.UseVisualStyleBackColor = True
        '
        'numMovePagesSnapStep
        '
        Me.numMovePagesSnapStep.Location = New System.Drawing.Point(69, 58)
        Me.numMovePagesSnapStep.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.numMovePagesSnapStep.Name = "numMovePagesSnapStep"
        Me.numMovePagesSnapStep.Size = New System.Drawing.Size(56, 21)
        Me.numMovePagesSnapStep.TabIndex = 94
        Me.numMovePagesSnapStep.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'btnMovePagesLeft
        '
        Me.btnMovePagesLeft.Image = CType(resources.GetObject("btnMovePagesLeft.Image"), System.Drawing.Image)
        Me.btnMovePagesLeft.Location = New System.Drawing.Point(6, 54)
        Me.btnMovePagesLeft.Name = "btnMovePagesLeft"
        Me.btnMovePagesLeft.Size = New System.Drawing.Size(57, 28)
        Me.btnMovePagesLeft.TabIndex = 89
        Me.btnMovePagesLeft.Tag = "4"
        Me.btnMovePagesLeft.UseVisualStyleBackColor = True
        '
        'btnMovePagesDown
        '
        Me.btnMovePagesDown.Image = CType(resources.GetObject("btnMovePagesDown.Image"), System.Drawing.Image)
        Me.btnMovePagesDown.Location = New System.Drawing.Point(68, 88)
        Me.btnMovePagesDown.Name = "btnMovePagesDown"
        Me.btnMovePagesDown.Size = New System.Drawing.Size(57, 28)
        Me.btnMovePagesDown.TabIndex = 92
        Me.btnMovePagesDown.Tag = "2"
        Me.btnMovePagesDown.UseVisualStyleBackColor = True
        '
        'btnMovePagesRight
        '
        Me.btnMovePagesRight.Image = CType(resources.GetObject("btnMovePagesRight.Image"), System.Drawing.Image)
        Me.btnMovePagesRight.Location = New System.Drawing.Point(131, 54)
        Me.btnMovePagesRight.Name = "btnMovePagesRight"
        Me.btnMovePagesRight.Size = New System.Drawing.Size(57, 28)
        Me.btnMovePagesRight.TabIndex = 90
        Me.btnMovePagesRight.Tag = "6"
        Me.btnMovePagesRight.UseVisualStyleBackColor = True
        '
        'btnMovePagesUp
        '
        Me.btnMovePagesUp.Image = CType(resources.GetObject("btnMovePagesUp.Image"), System.Drawing.Image)
        Me.btnMovePagesUp.Location = New System.Drawing.Point(68, 20)
        Me.btnMovePagesUp.Name = "btnMovePagesUp"
        Me.btnMovePagesUp.Size = New System.Drawing.Size(57, 28)
        Me.btnMovePagesUp.TabIndex = 91
        Me.btnMovePagesUp.Tag = "8"
        Me.btnMovePagesUp.UseVisualStyleBackColor = True
        '
        'chkLockMovePages
        '
        Me.chkLockMovePages.AutoSize = True
        Me.chkLockMovePages.Location = New System.Drawing.Point(120, 439)
        Me.chkLockMovePages.Name = "chkLockMovePages"
        Me.chkLockMovePages.Size = New System.Drawing.Size(108, 17)
        Me.chkLockMovePages.TabIndex = 84
        Me.chkLockMovePages.Text = "Lock moved pages"
        Me.chkLockMovePages.UseVisualStyleBackColor = True
        '
        'btnPagesMoveDown
        '
        Me.btnPagesMoveDown.Location = New System.Drawing.Point(261, 111)
        Me.btnPagesMoveDown.Name = "btnPagesMoveDown"
        Me.btnPagesMoveDown.Size = New System.Drawing.Size(194, 24)
        Me.btnPagesMoveDown.TabIndex = 88
        Me.btnPagesMoveDown.Text = "Move down"
        Me.btnPagesMoveDown.UseVisualStyleBackColor = True
        '
        'btnPagesMoveUp
        '
        Me.btnPagesMoveUp.Location = New System.Drawing.Point(261, 81)
        Me.btnPagesMoveUp.Name = "btnPagesMoveUp"
        Me.btnPagesMoveUp.Size = New System.Drawing.Size(194, 24)
        Me.btnPagesMoveUp.TabIndex = 87
        Me.btnPagesMoveUp.Text = "Move up"
        Me.btnPagesMoveUp.UseVisualStyleBackColor = True
        '
        'btnPagesRemove
        '
        Me.btnPagesRemove.Location = New System.Drawing.Point(261, 51)
        Me.btnPagesRemove.Name = "btnPagesRemove"
        Me.btnPagesRemove.Size = New System.Drawing.Size(194, 24)
        Me.btnPagesRemove.TabIndex = 86
        Me.btnPagesRemove.Text = "Remove"
        Me.btnPagesRemove.UseVisualStyleBackColor = True
        '
        'btnPagesInsert
        '
        Me.btnPagesInsert.Location = New System.Drawing.Point(261, 21)
        Me.btnPagesInsert.Name = "btnPagesInsert"
        Me.btnPagesInsert.Size = New System.Drawing.Size(194, 24)
        Me.btnPagesInsert.TabIndex = 85
        Me.btnPagesInsert.Text = "Add selected"
        Me.btnPagesInsert.UseVisualStyleBackColor = True
        '
        'lstPages
        '
        Me.lstPages.FormattingEnabled = True
        Me.lstPages.Location = New System.Drawing.Point(8, 21)
        Me.lstPages.Name = "lstPages"
        Me.lstPages.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstPages.Size = New System.Drawing.Size(243, 407)
        Me.lstPages.TabIndex = 82
        '
        'gbSource
        '
        Me.gbSource.Controls.Add(Me.chkPagesFromBounds)
        Me.gbSource.Controls.Add(Me.rbSourceEmpty)
        Me.gbSource.Controls.Add(Me.rbSourceSelection)
        Me.gbSource.Location = New System.Drawing.Point(7, 7)
        Me.gbSource.Name = "gbSource"
        Me.gbSource.Size = New System.Drawing.Size(466, 99)
        Me.gbSource.TabIndex = 77
        Me.gbSource.TabStop = False
        Me.gbSource.Text = "Pages"
        '
        'barAdvancedPrint
        '
        Me.barAdvancedPrint.BackColor = System.Drawing.SystemColors.Control
        Me.barAdvancedPrint.CanAutoHide = False
        Me.barAdvancedPrint.CanCustomize = False
        Me.barAdvancedPrint.CanDockBottom = False
        Me.barAdvancedPrint.CanDockLeft = False
        Me.barAdvancedPrint.CanDockRight = False
        Me.barAdvancedPrint.CanDockTab = False
        Me.barAdvancedPrint.CanReorderTabs = False
        Me.barAdvancedPrint.CanUndock = False
        Me.barAdvancedPrint.DisplayMoreItemsOnMenu = True
        Me.barAdvancedPrint.Dock = System.Windows.Forms.DockStyle.Top
        Me.barAdvancedPrint.Font = New System.Drawing.Font("Arial Narrow", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.barAdvancedPrint.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnOpenPrintScript, Me.btnSavePrintScript, Me.btnGeneratePages, Me.btnClearPages, Me.btnPrintPreview, Me.btnPrint, Me.lbSep1})
        Me.barAdvancedPrint.Location = New System.Drawing.Point(0, 0)
        Me.barAdvancedPrint.Name = "barAdvancedPrint"
        Me.barAdvancedPrint.PaddingBottom = 2
        Me.barAdvancedPrint.PaddingLeft = 2
        Me.barAdvancedPrint.PaddingRight = 2
        Me.barAdvancedPrint.PaddingTop = 2
        Me.barAdvancedPrint.RoundCorners = False
        Me.barAdvancedPrint.SaveLayoutChanges = False
        Me.barAdvancedPrint.Size = New System.Drawing.Size(504, 48)
        Me.barAdvancedPrint.Stretch = True
        Me.barAdvancedPrint.TabIndex = 32
        Me.barAdvancedPrint.TabStop = False
        '
        'btnOpenPrintScript
        '
        Me.btnOpenPrintScript.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnOpenPrintScript.Image = CType(resources.GetObject("btnOpenPrintScript.Image"), System.Drawing.Image)
        Me.btnOpenPrintScript.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnOpenPrintScript.Name = "btnOpenPrintScript"
        Me.btnOpenPrintScript.Text = "Import"
        Me.btnOpenPrintScript.Tooltip = "Import Script"
        '
        'btnSavePrintScript
        '
        Me.btnSavePrintScript.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnSavePrintScript.Image = CType(resources.GetObject("btnSavePrintScript.Image"), System.Drawing.Image)
        Me.btnSavePrintScript.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnSavePrintScript.Name = "btnSavePrintScript"
        Me.btnSavePrintScript.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnAddToProjectContent})
        Me.btnSavePrintScript.Text = "Export"
        Me.btnSavePrintScript.Tooltip = "Export Script"
        '
        'btnAddToProjectContent
        '
        Me.btnAddToProjectContent.Name = "btnAddToProjectContent"
        Me.btnAddToProjectContent.Text = "Save to project"
        '
        'btnGeneratePages
        '
        Me.btnGeneratePages.BeginGroup = True
        Me.btnGeneratePages.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnGeneratePages.Image = CType(resources.GetObject("btnGeneratePages.Image"), System.Drawing.Image)
        Me.btnGeneratePages.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnGeneratePages.Name = "btnGeneratePages"
        Me.btnGeneratePages.Text = "Pages"
        Me.btnGeneratePages.Tooltip = "Regenerate Pages"
        '
        'btnClearPages
        '
        Me.btnClearPages.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnClearPages.Image = CType(resources.GetObject("btnClearPages.Image"), System.Drawing.Image)
        Me.btnClearPages.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnClearPages.Name = "btnClearPages"
        Me.btnClearPages.Text = "Clear"
        Me.btnClearPages.Tooltip = "Clear Pages"
        '
        'btnPrintPreview
        '
        Me.btnPrintPreview.BeginGroup = True
        Me.btnPrintPreview.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnPrintPreview.Image = CType(resources.GetObject("btnPrintPreview.Image"), System.Drawing.Image)
        Me.btnPrintPreview.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnPrintPreview.Name = "btnPrintPreview"
        Me.btnPrintPreview.Text = "Preview"
        Me.btnPrintPreview.Tooltip = "Print Preview"
        '
        'btnPrint
        '
        Me.btnPrint.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnPrint.Image = CType(resources.GetObject("btnPrint.Image"), System.Drawing.Image)
        Me.btnPrint.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Text = "Print"
        Me.btnPrint.Tooltip = "Print Tiles"
        '
        'lbSep1
        '
        Me.lbSep1.BeginGroup = True
        Me.lbSep1.Name = "lbSep1"
        '
        'frmAdvancedPrint
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(504, 674)
        Me.Controls.Add(Me.barAdvancedPrint)
        Me.Controls.Add(Me.tabMain)
        Me.Font = New System.Drawing.Font("Arial Narrow", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmAdvancedPrint"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Advanced print"
        CType(Me.numMapScale, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbMap.ResumeLayout(False)
        Me.gbPrinterSetup.ResumeLayout(False)
        Me.gbPrinterSetup.PerformLayout()
        Me.gbMapSetup.ResumeLayout(False)
        Me.gbMapSetup.PerformLayout()
        CType(Me.numReliefShadingIntensity, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMapSharpenLevel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMapHeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMapWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbMapOverlapSetup.ResumeLayout(False)
        Me.gbMapOverlapSetup.PerformLayout()
        CType(Me.numMapOverlapOpacity, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMapOverlapRight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMapOverlapLeft, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMapOverlapBottom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMapOverlapTop, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbPageSetup.ResumeLayout(False)
        Me.gbPageSetup.PerformLayout()
        Me.gbMiscPrintOptions.ResumeLayout(False)
        Me.gbMiscPrintOptions.PerformLayout()
        Me.tabMain.ResumeLayout(False)
        Me.tabGeneral.ResumeLayout(False)
        Me.gbPosition.ResumeLayout(False)
        Me.gbPosition.PerformLayout()
        CType(Me.numPositionTop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numPositionLeft, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabTitlePage.ResumeLayout(False)
        Me.gbTitlePage.ResumeLayout(False)
        Me.gbTitlePage.PerformLayout()
        Me.tabHeaderFooter.ResumeLayout(False)
        Me.gbFooter.ResumeLayout(False)
        Me.gbFooter.PerformLayout()
        CType(Me.numFooterTop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numFooterLeft, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbHeader.ResumeLayout(False)
        Me.gbHeader.PerformLayout()
        CType(Me.numHeaderTop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numHeaderLeft, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabPages.ResumeLayout(False)
        Me.gbPages.ResumeLayout(False)
        Me.gbPages.PerformLayout()
        Me.gbMovePages.ResumeLayout(False)
        CType(Me.numMovePagesSnapStep, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbSource.ResumeLayout(False)
        Me.gbSource.PerformLayout()
        CType(Me.barAdvancedPrint, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
