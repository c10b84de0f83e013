<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPreparePrint
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnNext = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.gbPrinter = New System.Windows.Forms.GroupBox
        Me.btnChange = New System.Windows.Forms.Button
        Me.lbPrinter = New System.Windows.Forms.Label
        Me.rbPortrait = New System.Windows.Forms.RadioButton
        Me.rbLandscape = New System.Windows.Forms.RadioButton
        Me.gbPageSettings = New System.Windows.Forms.GroupBox
        Me.gbMap = New System.Windows.Forms.GroupBox
        Me.lstMaps = New System.Windows.Forms.CheckedListBox
        Me.numScale = New System.Windows.Forms.NumericUpDown
        Me.lbScale = New System.Windows.Forms.Label
        Me.gbPrintOpt = New System.Windows.Forms.GroupBox
        Me.chkReliefShadingIntensity = New System.Windows.Forms.CheckBox
        Me.chkMapSharpenLevel = New System.Windows.Forms.CheckBox
        Me.numReliefShadingIntensity = New System.Windows.Forms.NumericUpDown
        Me.numMapSharpenLevel = New System.Windows.Forms.NumericUpDown
        Me.chkPrintTitlePage = New System.Windows.Forms.CheckBox
        Me.chkCornerCrds = New System.Windows.Forms.CheckBox
        Me.chkPunchMarks = New System.Windows.Forms.CheckBox
        Me.chkPrintToEdge = New System.Windows.Forms.CheckBox
        Me.gbProject = New System.Windows.Forms.GroupBox
        Me.chkPagesFromBounds = New System.Windows.Forms.CheckBox
        Me.lstProject = New System.Windows.Forms.ListBox
        Me.rbSelection = New System.Windows.Forms.RadioButton
        Me.rbEmpty = New System.Windows.Forms.RadioButton
        Me.gbHeaderFooter = New System.Windows.Forms.GroupBox
        Me.txtFooter = New System.Windows.Forms.TextBox
        Me.lbFooterCap = New System.Windows.Forms.Label
        Me.txtHeader = New System.Windows.Forms.TextBox
        Me.lbHeaderCap = New System.Windows.Forms.Label
        Me.gbTitlePage = New System.Windows.Forms.GroupBox
        Me.btnSelectFont = New System.Windows.Forms.Button
        Me.txtTitlePage = New System.Windows.Forms.TextBox
        Me.gbScale = New System.Windows.Forms.GroupBox
        Me.gbPrinter.SuspendLayout()
        Me.gbPageSettings.SuspendLayout()
        Me.gbMap.SuspendLayout()
        CType(Me.numScale, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbPrintOpt.SuspendLayout()
        CType(Me.numReliefShadingIntensity, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMapSharpenLevel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbProject.SuspendLayout()
        Me.gbHeaderFooter.SuspendLayout()
        Me.gbTitlePage.SuspendLayout()
        Me.gbScale.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(693, 545)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(74, 24)
        Me.btnNext.TabIndex = 33
        Me.btnNext.Text = "Next"
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(12, 545)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 24)
        Me.btnCancel.TabIndex = 34
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'gbPrinter
        '
        Me.gbPrinter.Controls.Add(Me.btnChange)
        Me.gbPrinter.Controls.Add(Me.lbPrinter)
        Me.gbPrinter.Location = New System.Drawing.Point(12, 12)
        Me.gbPrinter.Name = "gbPrinter"
        Me.gbPrinter.Size = New System.Drawing.Size(415, 57)
        Me.gbPrinter.TabIndex = 0
        Me.gbPrinter.TabStop = False
        Me.gbPrinter.Text = "Printer"
        '
        'btnChange
        '
        Me.btnChange.Location = New System.Drawing.Point(327, 20)
        Me.btnChange.Name = "btnChange"
        Me.btnChange.Size = New System.Drawing.Size(78, 24)
        Me.btnChange.TabIndex = 2
        Me.btnChange.Text = "Change..."
        Me.btnChange.UseVisualStyleBackColor = True
        '
        'lbPrinter
        '
        Me.lbPrinter.AutoSize = True
        Me.lbPrinter.Location = New System.Drawing.Point(6, 26)
        Me.lbPrinter.Name = "lbPrinter"
        Me.lbPrinter.Size = New System.Drawing.Size(100, 13)
        Me.lbPrinter.TabIndex = 1
        Me.lbPrinter.Text = "HP Laser Jet 1234"
        Me.lbPrinter.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'rbPortrait
        '
        Me.rbPortrait.AutoSize = True
        Me.rbPortrait.Checked = True
        Me.rbPortrait.Location = New System.Drawing.Point(9, 20)
        Me.rbPortrait.Name = "rbPortrait"
        Me.rbPortrait.Size = New System.Drawing.Size(61, 17)
        Me.rbPortrait.TabIndex = 7
        Me.rbPortrait.TabStop = True
        Me.rbPortrait.Text = "Portrait"
        Me.rbPortrait.UseVisualStyleBackColor = True
        '
        'rbLandscape
        '
        Me.rbLandscape.AutoSize = True
        Me.rbLandscape.Location = New System.Drawing.Point(115, 20)
        Me.rbLandscape.Name = "rbLandscape"
        Me.rbLandscape.Size = New System.Drawing.Size(76, 17)
        Me.rbLandscape.TabIndex = 8
        Me.rbLandscape.TabStop = True
        Me.rbLandscape.Text = "Landscape"
        Me.rbLandscape.UseVisualStyleBackColor = True
        '
        'gbPageSettings
        '
        Me.gbPageSettings.Controls.Add(Me.rbPortrait)
        Me.gbPageSettings.Controls.Add(Me.rbLandscape)
        Me.gbPageSettings.Location = New System.Drawing.Point(12, 75)
        Me.gbPageSettings.Name = "gbPageSettings"
        Me.gbPageSettings.Size = New System.Drawing.Size(296, 51)
        Me.gbPageSettings.TabIndex = 6
        Me.gbPageSettings.TabStop = False
        Me.gbPageSettings.Text = "Page Settings"
        '
        'gbMap
        '
        Me.gbMap.Controls.Add(Me.lstMaps)
        Me.gbMap.Location = New System.Drawing.Point(314, 75)
        Me.gbMap.Name = "gbMap"
        Me.gbMap.Size = New System.Drawing.Size(245, 229)
        Me.gbMap.TabIndex = 18
        Me.gbMap.TabStop = False
        Me.gbMap.Text = "Map"
        '
        'lstMaps
        '
        Me.lstMaps.CheckOnClick = True
        Me.lstMaps.FormattingEnabled = True
        Me.lstMaps.IntegralHeight = False
        Me.lstMaps.Location = New System.Drawing.Point(9, 20)
        Me.lstMaps.Name = "lstMaps"
        Me.lstMaps.Size = New System.Drawing.Size(224, 198)
        Me.lstMaps.TabIndex = 19
        '
        'numScale
        '
        Me.numScale.Location = New System.Drawing.Point(30, 23)
        Me.numScale.Maximum = New Decimal(New Integer() {10000000, 0, 0, 0})
        Me.numScale.Name = "numScale"
        Me.numScale.Size = New System.Drawing.Size(84, 21)
        Me.numScale.TabIndex = 5
        Me.numScale.ThousandsSeparator = True
        Me.numScale.Value = New Decimal(New Integer() {25000, 0, 0, 0})
        '
        'lbScale
        '
        Me.lbScale.AutoSize = True
        Me.lbScale.Location = New System.Drawing.Point(7, 25)
        Me.lbScale.Name = "lbScale"
        Me.lbScale.Size = New System.Drawing.Size(17, 13)
        Me.lbScale.TabIndex = 4
        Me.lbScale.Text = "1:"
        '
        'gbPrintOpt
        '
        Me.gbPrintOpt.Controls.Add(Me.chkReliefShadingIntensity)
        Me.gbPrintOpt.Controls.Add(Me.chkMapSharpenLevel)
        Me.gbPrintOpt.Controls.Add(Me.numReliefShadingIntensity)
        Me.gbPrintOpt.Controls.Add(Me.numMapSharpenLevel)
        Me.gbPrintOpt.Controls.Add(Me.chkPrintTitlePage)
        Me.gbPrintOpt.Controls.Add(Me.chkCornerCrds)
        Me.gbPrintOpt.Controls.Add(Me.chkPunchMarks)
        Me.gbPrintOpt.Controls.Add(Me.chkPrintToEdge)
        Me.gbPrintOpt.Location = New System.Drawing.Point(12, 132)
        Me.gbPrintOpt.Name = "gbPrintOpt"
        Me.gbPrintOpt.Size = New System.Drawing.Size(296, 172)
        Me.gbPrintOpt.TabIndex = 9
        Me.gbPrintOpt.TabStop = False
        Me.gbPrintOpt.Text = "Print Options"
        '
        'chkReliefShadingIntensity
        '
        Me.chkReliefShadingIntensity.AutoSize = True
        Me.chkReliefShadingIntensity.Location = New System.Drawing.Point(10, 141)
        Me.chkReliefShadingIntensity.Name = "chkReliefShadingIntensity"
        Me.chkReliefShadingIntensity.Size = New System.Drawing.Size(140, 17)
        Me.chkReliefShadingIntensity.TabIndex = 16
        Me.chkReliefShadingIntensity.Text = "Relief Shading Intensity:"
        Me.chkReliefShadingIntensity.UseVisualStyleBackColor = True
        '
        'chkMapSharpenLevel
        '
        Me.chkMapSharpenLevel.AutoSize = True
        Me.chkMapSharpenLevel.Location = New System.Drawing.Point(10, 114)
        Me.chkMapSharpenLevel.Name = "chkMapSharpenLevel"
        Me.chkMapSharpenLevel.Size = New System.Drawing.Size(117, 17)
        Me.chkMapSharpenLevel.TabIndex = 14
        Me.chkMapSharpenLevel.Text = "Map Sharpen Level:"
        Me.chkMapSharpenLevel.UseVisualStyleBackColor = True
        '
        'numReliefShadingIntensity
        '
        Me.numReliefShadingIntensity.Location = New System.Drawing.Point(239, 140)
        Me.numReliefShadingIntensity.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numReliefShadingIntensity.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numReliefShadingIntensity.Name = "numReliefShadingIntensity"
        Me.numReliefShadingIntensity.Size = New System.Drawing.Size(47, 21)
        Me.numReliefShadingIntensity.TabIndex = 17
        Me.numReliefShadingIntensity.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'numMapSharpenLevel
        '
        Me.numMapSharpenLevel.Location = New System.Drawing.Point(239, 113)
        Me.numMapSharpenLevel.Maximum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.numMapSharpenLevel.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numMapSharpenLevel.Name = "numMapSharpenLevel"
        Me.numMapSharpenLevel.Size = New System.Drawing.Size(47, 21)
        Me.numMapSharpenLevel.TabIndex = 15
        Me.numMapSharpenLevel.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkPrintTitlePage
        '
        Me.chkPrintTitlePage.AutoSize = True
        Me.chkPrintTitlePage.Location = New System.Drawing.Point(10, 90)
        Me.chkPrintTitlePage.Name = "chkPrintTitlePage"
        Me.chkPrintTitlePage.Size = New System.Drawing.Size(98, 17)
        Me.chkPrintTitlePage.TabIndex = 13
        Me.chkPrintTitlePage.Text = "Print Title Page"
        Me.chkPrintTitlePage.UseVisualStyleBackColor = True
        '
        'chkCornerCrds
        '
        Me.chkCornerCrds.AutoSize = True
        Me.chkCornerCrds.Location = New System.Drawing.Point(10, 67)
        Me.chkCornerCrds.Name = "chkCornerCrds"
        Me.chkCornerCrds.Size = New System.Drawing.Size(120, 17)
        Me.chkCornerCrds.TabIndex = 12
        Me.chkCornerCrds.Text = "Marginal Coordinates"
        Me.chkCornerCrds.UseVisualStyleBackColor = True
        '
        'chkPunchMarks
        '
        Me.chkPunchMarks.AutoSize = True
        Me.chkPunchMarks.Location = New System.Drawing.Point(10, 44)
        Me.chkPunchMarks.Name = "chkPunchMarks"
        Me.chkPunchMarks.Size = New System.Drawing.Size(86, 17)
        Me.chkPunchMarks.TabIndex = 11
        Me.chkPunchMarks.Text = "Punch Marks"
        Me.chkPunchMarks.UseVisualStyleBackColor = True
        '
        'chkPrintToEdge
        '
        Me.chkPrintToEdge.AutoSize = True
        Me.chkPrintToEdge.Location = New System.Drawing.Point(10, 21)
        Me.chkPrintToEdge.Name = "chkPrintToEdge"
        Me.chkPrintToEdge.Size = New System.Drawing.Size(88, 17)
        Me.chkPrintToEdge.TabIndex = 10
        Me.chkPrintToEdge.Text = "Bleed to edge"
        Me.chkPrintToEdge.UseVisualStyleBackColor = True
        '
        'gbProject
        '
        Me.gbProject.Controls.Add(Me.chkPagesFromBounds)
        Me.gbProject.Controls.Add(Me.lstProject)
        Me.gbProject.Controls.Add(Me.rbSelection)
        Me.gbProject.Controls.Add(Me.rbEmpty)
        Me.gbProject.Location = New System.Drawing.Point(565, 12)
        Me.gbProject.Name = "gbProject"
        Me.gbProject.Size = New System.Drawing.Size(202, 292)
        Me.gbProject.TabIndex = 20
        Me.gbProject.TabStop = False
        Me.gbProject.Text = "Project"
        '
        'chkPagesFromBounds
        '
        Me.chkPagesFromBounds.Location = New System.Drawing.Point(10, 251)
        Me.chkPagesFromBounds.Name = "chkPagesFromBounds"
        Me.chkPagesFromBounds.Size = New System.Drawing.Size(181, 30)
        Me.chkPagesFromBounds.TabIndex = 24
        Me.chkPagesFromBounds.Text = "Generate Pages to fit the Bounds of all Selected Shapes"
        Me.chkPagesFromBounds.UseVisualStyleBackColor = True
        '
        'lstProject
        '
        Me.lstProject.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstProject.IntegralHeight = False
        Me.lstProject.Location = New System.Drawing.Point(10, 83)
        Me.lstProject.Name = "lstProject"
        Me.lstProject.SelectionMode = System.Windows.Forms.SelectionMode.None
        Me.lstProject.Size = New System.Drawing.Size(181, 162)
        Me.lstProject.TabIndex = 23
        '
        'rbSelection
        '
        Me.rbSelection.AutoSize = True
        Me.rbSelection.Location = New System.Drawing.Point(10, 50)
        Me.rbSelection.Name = "rbSelection"
        Me.rbSelection.Size = New System.Drawing.Size(68, 17)
        Me.rbSelection.TabIndex = 22
        Me.rbSelection.Text = "Selection"
        Me.rbSelection.UseVisualStyleBackColor = True
        '
        'rbEmpty
        '
        Me.rbEmpty.AutoSize = True
        Me.rbEmpty.Checked = True
        Me.rbEmpty.Location = New System.Drawing.Point(10, 25)
        Me.rbEmpty.Name = "rbEmpty"
        Me.rbEmpty.Size = New System.Drawing.Size(121, 17)
        Me.rbEmpty.TabIndex = 21
        Me.rbEmpty.TabStop = True
        Me.rbEmpty.Text = "Empty / Reduced map"
        Me.rbEmpty.UseVisualStyleBackColor = True
        '
        'gbHeaderFooter
        '
        Me.gbHeaderFooter.Controls.Add(Me.txtFooter)
        Me.gbHeaderFooter.Controls.Add(Me.lbFooterCap)
        Me.gbHeaderFooter.Controls.Add(Me.txtHeader)
        Me.gbHeaderFooter.Controls.Add(Me.lbHeaderCap)
        Me.gbHeaderFooter.Location = New System.Drawing.Point(12, 310)
        Me.gbHeaderFooter.Name = "gbHeaderFooter"
        Me.gbHeaderFooter.Size = New System.Drawing.Size(755, 75)
        Me.gbHeaderFooter.TabIndex = 25
        Me.gbHeaderFooter.TabStop = False
        Me.gbHeaderFooter.Text = "Page Footer"
        '
        'txtFooter
        '
        Me.txtFooter.Location = New System.Drawing.Point(61, 47)
        Me.txtFooter.MaxLength = 255
        Me.txtFooter.Name = "txtFooter"
        Me.txtFooter.Size = New System.Drawing.Size(683, 21)
        Me.txtFooter.TabIndex = 29
        '
        'lbFooterCap
        '
        Me.lbFooterCap.AutoSize = True
        Me.lbFooterCap.Location = New System.Drawing.Point(6, 50)
        Me.lbFooterCap.Name = "lbFooterCap"
        Me.lbFooterCap.Size = New System.Drawing.Size(39, 13)
        Me.lbFooterCap.TabIndex = 28
        Me.lbFooterCap.Text = "Footer"
        '
        'txtHeader
        '
        Me.txtHeader.Location = New System.Drawing.Point(61, 20)
        Me.txtHeader.MaxLength = 255
        Me.txtHeader.Name = "txtHeader"
        Me.txtHeader.Size = New System.Drawing.Size(683, 21)
        Me.txtHeader.TabIndex = 27
        '
        'lbHeaderCap
        '
        Me.lbHeaderCap.AutoSize = True
        Me.lbHeaderCap.Location = New System.Drawing.Point(6, 23)
        Me.lbHeaderCap.Name = "lbHeaderCap"
        Me.lbHeaderCap.Size = New System.Drawing.Size(42, 13)
        Me.lbHeaderCap.TabIndex = 26
        Me.lbHeaderCap.Text = "Header"
        '
        'gbTitlePage
        '
        Me.gbTitlePage.Controls.Add(Me.btnSelectFont)
        Me.gbTitlePage.Controls.Add(Me.txtTitlePage)
        Me.gbTitlePage.Location = New System.Drawing.Point(12, 391)
        Me.gbTitlePage.Name = "gbTitlePage"
        Me.gbTitlePage.Size = New System.Drawing.Size(755, 144)
        Me.gbTitlePage.TabIndex = 30
        Me.gbTitlePage.TabStop = False
        Me.gbTitlePage.Text = "Title page"
        '
        'btnSelectFont
        '
        Me.btnSelectFont.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSelectFont.Location = New System.Drawing.Point(642, 20)
        Me.btnSelectFont.Name = "btnSelectFont"
        Me.btnSelectFont.Size = New System.Drawing.Size(102, 24)
        Me.btnSelectFont.TabIndex = 32
        Me.btnSelectFont.Text = "Select Font..."
        Me.btnSelectFont.UseVisualStyleBackColor = True
        '
        'txtTitlePage
        '
        Me.txtTitlePage.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtTitlePage.Location = New System.Drawing.Point(9, 20)
        Me.txtTitlePage.Multiline = True
        Me.txtTitlePage.Name = "txtTitlePage"
        Me.txtTitlePage.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtTitlePage.Size = New System.Drawing.Size(627, 114)
        Me.txtTitlePage.TabIndex = 31
        Me.txtTitlePage.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'gbScale
        '
        Me.gbScale.Controls.Add(Me.numScale)
        Me.gbScale.Controls.Add(Me.lbScale)
        Me.gbScale.Location = New System.Drawing.Point(433, 12)
        Me.gbScale.Name = "gbScale"
        Me.gbScale.Size = New System.Drawing.Size(126, 57)
        Me.gbScale.TabIndex = 3
        Me.gbScale.TabStop = False
        Me.gbScale.Text = "Scale"
        '
        'frmPreparePrint
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(779, 578)
        Me.Controls.Add(Me.gbTitlePage)
        Me.Controls.Add(Me.gbHeaderFooter)
        Me.Controls.Add(Me.gbProject)
        Me.Controls.Add(Me.gbPrintOpt)
        Me.Controls.Add(Me.gbScale)
        Me.Controls.Add(Me.gbMap)
        Me.Controls.Add(Me.gbPageSettings)
        Me.Controls.Add(Me.gbPrinter)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnCancel)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPreparePrint"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Print"
        Me.gbPrinter.ResumeLayout(False)
        Me.gbPrinter.PerformLayout()
        Me.gbPageSettings.ResumeLayout(False)
        Me.gbPageSettings.PerformLayout()
        Me.gbMap.ResumeLayout(False)
        CType(Me.numScale, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbPrintOpt.ResumeLayout(False)
        Me.gbPrintOpt.PerformLayout()
        CType(Me.numReliefShadingIntensity, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMapSharpenLevel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbProject.ResumeLayout(False)
        Me.gbProject.PerformLayout()
        Me.gbHeaderFooter.ResumeLayout(False)
        Me.gbHeaderFooter.PerformLayout()
        Me.gbTitlePage.ResumeLayout(False)
        Me.gbTitlePage.PerformLayout()
        Me.gbScale.ResumeLayout(False)
        Me.gbScale.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents gbPrinter As System.Windows.Forms.GroupBox
    Friend WithEvents btnChange As System.Windows.Forms.Button
    Friend WithEvents lbPrinter As System.Windows.Forms.Label
    Friend WithEvents rbPortrait As System.Windows.Forms.RadioButton
    Friend WithEvents rbLandscape As System.Windows.Forms.RadioButton
    Friend WithEvents gbPageSettings As System.Windows.Forms.GroupBox
    Friend WithEvents gbMap As System.Windows.Forms.GroupBox
    Friend WithEvents numScale As System.Windows.Forms.NumericUpDown
    Friend WithEvents lbScale As System.Windows.Forms.Label
    Friend WithEvents gbPrintOpt As System.Windows.Forms.GroupBox
    Friend WithEvents chkPunchMarks As System.Windows.Forms.CheckBox
    Friend WithEvents chkPrintToEdge As System.Windows.Forms.CheckBox
    Friend WithEvents chkCornerCrds As System.Windows.Forms.CheckBox
    Friend WithEvents gbProject As System.Windows.Forms.GroupBox
    Friend WithEvents rbSelection As System.Windows.Forms.RadioButton
    Friend WithEvents rbEmpty As System.Windows.Forms.RadioButton
    Friend WithEvents lstProject As System.Windows.Forms.ListBox
    Friend WithEvents chkPrintTitlePage As System.Windows.Forms.CheckBox
    Friend WithEvents gbHeaderFooter As System.Windows.Forms.GroupBox
    Friend WithEvents txtHeader As System.Windows.Forms.TextBox
    Friend WithEvents lbHeaderCap As System.Windows.Forms.Label
    Friend WithEvents txtFooter As System.Windows.Forms.TextBox
    Friend WithEvents lbFooterCap As System.Windows.Forms.Label
    Friend WithEvents gbTitlePage As System.Windows.Forms.GroupBox
    Friend WithEvents txtTitlePage As System.Windows.Forms.TextBox
    Friend WithEvents btnSelectFont As System.Windows.Forms.Button
    Friend WithEvents numMapSharpenLevel As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkPagesFromBounds As System.Windows.Forms.CheckBox
    Friend WithEvents lstMaps As System.Windows.Forms.CheckedListBox
    Friend WithEvents gbScale As System.Windows.Forms.GroupBox
    Friend WithEvents numReliefShadingIntensity As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkReliefShadingIntensity As System.Windows.Forms.CheckBox
    Friend WithEvents chkMapSharpenLevel As System.Windows.Forms.CheckBox
End Class
