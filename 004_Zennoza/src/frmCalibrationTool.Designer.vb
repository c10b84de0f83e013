<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCalibrationTool
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlImage = New System.Windows.Forms.Panel()
        Me.picImage = New System.Windows.Forms.PictureBox()
        Me.btnOpen = New System.Windows.Forms.Button()
        Me.lbMapProjection = New System.Windows.Forms.Label()
        Me.cmbMapProjection = New System.Windows.Forms.ComboBox()
        Me.lbInputCrdSys = New System.Windows.Forms.Label()
        Me.cmbInputCrdSys = New System.Windows.Forms.ComboBox()
        Me.lbNameX = New System.Windows.Forms.Label()
        Me.lbNameY = New System.Windows.Forms.Label()
        Me.rbPts1 = New System.Windows.Forms.RadioButton()
        Me.numPts1X = New System.Windows.Forms.NumericUpDown()
        Me.numPts1Y = New System.Windows.Forms.NumericUpDown()
        Me.txtPts1X = New System.Windows.Forms.TextBox()
        Me.txtPts1Y = New System.Windows.Forms.TextBox()
        Me.rbPts2 = New System.Windows.Forms.RadioButton()
        Me.numPts2X = New System.Windows.Forms.NumericUpDown()
        Me.numPts2Y = New System.Windows.Forms.NumericUpDown()
        Me.txtPts2X = New System.Windows.Forms.TextBox()
        Me.txtPts2Y = New System.Windows.Forms.TextBox()
        Me.lbOpacity = New System.Windows.Forms.Label()
        Me.numOpacity = New System.Windows.Forms.NumericUpDown()
        Me.chkPreview = New System.Windows.Forms.CheckBox()
        Me.lbCalibrationInfo = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.pnlImage.SuspendLayout()
        CType(Me.picImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numPts1X, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numPts1Y, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numPts2X, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numPts2Y, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numOpacity, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlImage
        '
        Me.pnlImage.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlImage.AutoScroll = True
        Me.pnlImage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlImage.Controls.Add(Me.picImage)
        Me.pnlImage.Location = New System.Drawing.Point(8, 8)
        Me.pnlImage.Name = "pnlImage"
        Me.pnlImage.Size = New System.Drawing.Size(400, 420)
        Me.pnlImage.TabIndex = 0
        '
        'picImage
        '
        Me.picImage.Cursor = System.Windows.Forms.Cursors.Cross
        Me.picImage.Location = New System.Drawing.Point(0, 0)
        Me.picImage.Name = "picImage"
        Me.picImage.Size = New System.Drawing.Size(100, 100)
        Me.picImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picImage.TabIndex = 0
        Me.picImage.TabStop = False
        '
        'btnOpen
        '
        Me.btnOpen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOpen.Location = New System.Drawing.Point(416, 8)
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(280, 24)
        Me.btnOpen.TabIndex = 1
        Me.btnOpen.Text = "Open map image..."
        Me.btnOpen.UseVisualStyleBackColor = True
        '
        'lbMapProjection
        '
        Me.lbMapProjection.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbMapProjection.Location = New System.Drawing.Point(416, 42)
        Me.lbMapProjection.Name = "lbMapProjection"
        Me.lbMapProjection.Size = New System.Drawing.Size(280, 16)
        Me.lbMapProjection.Text = "Projection of the map image"
        '
        'cmbMapProjection
        '
        Me.cmbMapProjection.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbMapProjection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMapProjection.Location = New System.Drawing.Point(416, 60)
        Me.cmbMapProjection.Name = "cmbMapProjection"
        Me.cmbMapProjection.Size = New System.Drawing.Size(280, 21)
        Me.cmbMapProjection.TabIndex = 2
        '
        'lbInputCrdSys
        '
        Me.lbInputCrdSys.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbInputCrdSys.Location = New System.Drawing.Point(416, 90)
        Me.lbInputCrdSys.Name = "lbInputCrdSys"
        Me.lbInputCrdSys.Size = New System.Drawing.Size(280, 16)
        Me.lbInputCrdSys.Text = "Coordinate system of the points"
        '
        'cmbInputCrdSys
        '
        Me.cmbInputCrdSys.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbInputCrdSys.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbInputCrdSys.Location = New System.Drawing.Point(416, 108)
        Me.cmbInputCrdSys.Name = "cmbInputCrdSys"
        Me.cmbInputCrdSys.Size = New System.Drawing.Size(280, 21)
        Me.cmbInputCrdSys.TabIndex = 3
        '
        'lbNameX
        '
        Me.lbNameX.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbNameX.Location = New System.Drawing.Point(556, 140)
        Me.lbNameX.Name = "lbNameX"
        Me.lbNameX.Size = New System.Drawing.Size(68, 16)
        Me.lbNameX.Text = "X"
        '
        'lbNameY
        '
        Me.lbNameY.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbNameY.Location = New System.Drawing.Point(628, 140)
        Me.lbNameY.Name = "lbNameY"
        Me.lbNameY.Size = New System.Drawing.Size(68, 16)
        Me.lbNameY.Text = "Y"
        '
        'rbPts1
        '
        Me.rbPts1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbPts1.Checked = True
        Me.rbPts1.Location = New System.Drawing.Point(416, 158)
        Me.rbPts1.Name = "rbPts1"
        Me.rbPts1.Size = New System.Drawing.Size(36, 20)
        Me.rbPts1.TabIndex = 4
        Me.rbPts1.TabStop = True
        Me.rbPts1.Text = "1"
        '
        'numPts1X
        '
        Me.numPts1X.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.numPts1X.Location = New System.Drawing.Point(452, 158)
        Me.numPts1X.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.numPts1X.Name = "numPts1X"
        Me.numPts1X.Size = New System.Drawing.Size(48, 20)
        Me.numPts1X.TabIndex = 5
        '
        'numPts1Y
        '
        Me.numPts1Y.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.numPts1Y.Location = New System.Drawing.Point(504, 158)
        Me.numPts1Y.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.numPts1Y.Name = "numPts1Y"
        Me.numPts1Y.Size = New System.Drawing.Size(48, 20)
        Me.numPts1Y.TabIndex = 6
        '
        'txtPts1X
        '
        Me.txtPts1X.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPts1X.Location = New System.Drawing.Point(556, 158)
        Me.txtPts1X.Name = "txtPts1X"
        Me.txtPts1X.Size = New System.Drawing.Size(68, 20)
        Me.txtPts1X.TabIndex = 7
        '
        'txtPts1Y
        '
        Me.txtPts1Y.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPts1Y.Location = New System.Drawing.Point(628, 158)
        Me.txtPts1Y.Name = "txtPts1Y"
        Me.txtPts1Y.Size = New System.Drawing.Size(68, 20)
        Me.txtPts1Y.TabIndex = 8
        '
        'rbPts2
        '
        Me.rbPts2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbPts2.Location = New System.Drawing.Point(416, 184)
        Me.rbPts2.Name = "rbPts2"
        Me.rbPts2.Size = New System.Drawing.Size(36, 20)
        Me.rbPts2.TabIndex = 9
        Me.rbPts2.Text = "2"
        '
        'numPts2X
        '
        Me.numPts2X.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.numPts2X.Location = New System.Drawing.Point(452, 184)
        Me.numPts2X.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.numPts2X.Name = "numPts2X"
        Me.numPts2X.Size = New System.Drawing.Size(48, 20)
        Me.numPts2X.TabIndex = 10
        '
        'numPts2Y
        '
        Me.numPts2Y.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.numPts2Y.Location = New System.Drawing.Point(504, 184)
        Me.numPts2Y.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.numPts2Y.Name = "numPts2Y"
        Me.numPts2Y.Size = New System.Drawing.Size(48, 20)
        Me.numPts2Y.TabIndex = 11
        '
        'txtPts2X
        '
        Me.txtPts2X.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPts2X.Location = New System.Drawing.Point(556, 184)
        Me.txtPts2X.Name = "txtPts2X"
        Me.txtPts2X.Size = New System.Drawing.Size(68, 20)
        Me.txtPts2X.TabIndex = 12
        '
        'txtPts2Y
        '
        Me.txtPts2Y.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPts2Y.Location = New System.Drawing.Point(628, 184)
        Me.txtPts2Y.Name = "txtPts2Y"
        Me.txtPts2Y.Size = New System.Drawing.Size(68, 20)
        Me.txtPts2Y.TabIndex = 13
        '
        'lbOpacity
        '
        Me.lbOpacity.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbOpacity.Location = New System.Drawing.Point(416, 218)
        Me.lbOpacity.Name = "lbOpacity"
        Me.lbOpacity.Size = New System.Drawing.Size(136, 16)
        Me.lbOpacity.Text = "Opacity (%)"
        '
        'numOpacity
        '
        Me.numOpacity.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.numOpacity.Location = New System.Drawing.Point(556, 216)
        Me.numOpacity.Name = "numOpacity"
        Me.numOpacity.Size = New System.Drawing.Size(68, 20)
        Me.numOpacity.TabIndex = 14
        Me.numOpacity.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'chkPreview
        '
        Me.chkPreview.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkPreview.Checked = True
        Me.chkPreview.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPreview.Location = New System.Drawing.Point(416, 244)
        Me.chkPreview.Name = "chkPreview"
        Me.chkPreview.Size = New System.Drawing.Size(280, 20)
        Me.chkPreview.TabIndex = 15
        Me.chkPreview.Text = "Preview on the map"
        '
        'lbCalibrationInfo
        '
        Me.lbCalibrationInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbCalibrationInfo.Location = New System.Drawing.Point(416, 272)
        Me.lbCalibrationInfo.Name = "lbCalibrationInfo"
        Me.lbCalibrationInfo.Size = New System.Drawing.Size(280, 124)
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(540, 404)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 24)
        Me.btnOK.TabIndex = 16
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(621, 404)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 24)
        Me.btnCancel.TabIndex = 17
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmCalibrationTool
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(704, 436)
        Me.Controls.Add(Me.pnlImage)
        Me.Controls.Add(Me.btnOpen)
        Me.Controls.Add(Me.lbMapProjection)
        Me.Controls.Add(Me.cmbMapProjection)
        Me.Controls.Add(Me.lbInputCrdSys)
        Me.Controls.Add(Me.cmbInputCrdSys)
        Me.Controls.Add(Me.lbNameX)
        Me.Controls.Add(Me.lbNameY)
        Me.Controls.Add(Me.rbPts1)
        Me.Controls.Add(Me.numPts1X)
        Me.Controls.Add(Me.numPts1Y)
        Me.Controls.Add(Me.txtPts1X)
        Me.Controls.Add(Me.txtPts1Y)
        Me.Controls.Add(Me.rbPts2)
        Me.Controls.Add(Me.numPts2X)
        Me.Controls.Add(Me.numPts2Y)
        Me.Controls.Add(Me.txtPts2X)
        Me.Controls.Add(Me.txtPts2Y)
        Me.Controls.Add(Me.lbOpacity)
        Me.Controls.Add(Me.numOpacity)
        Me.Controls.Add(Me.chkPreview)
        Me.Controls.Add(Me.lbCalibrationInfo)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.MinimizeBox = False
        Me.Name = "frmCalibrationTool"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Calibration tool"
        Me.pnlImage.ResumeLayout(False)
        Me.pnlImage.PerformLayout()
        CType(Me.picImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numPts1X, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numPts1Y, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numPts2X, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numPts2Y, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numOpacity, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlImage As System.Windows.Forms.Panel
    Friend WithEvents picImage As System.Windows.Forms.PictureBox
    Friend WithEvents btnOpen As System.Windows.Forms.Button
    Friend WithEvents lbMapProjection As System.Windows.Forms.Label
    Friend WithEvents cmbMapProjection As System.Windows.Forms.ComboBox
    Friend WithEvents lbInputCrdSys As System.Windows.Forms.Label
    Friend WithEvents cmbInputCrdSys As System.Windows.Forms.ComboBox
    Friend WithEvents lbNameX As System.Windows.Forms.Label
    Friend WithEvents lbNameY As System.Windows.Forms.Label
    Friend WithEvents rbPts1 As System.Windows.Forms.RadioButton
    Friend WithEvents numPts1X As System.Windows.Forms.NumericUpDown
    Friend WithEvents numPts1Y As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtPts1X As System.Windows.Forms.TextBox
    Friend WithEvents txtPts1Y As System.Windows.Forms.TextBox
    Friend WithEvents rbPts2 As System.Windows.Forms.RadioButton
    Friend WithEvents numPts2X As System.Windows.Forms.NumericUpDown
    Friend WithEvents numPts2Y As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtPts2X As System.Windows.Forms.TextBox
    Friend WithEvents txtPts2Y As System.Windows.Forms.TextBox
    Friend WithEvents lbOpacity As System.Windows.Forms.Label
    Friend WithEvents numOpacity As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkPreview As System.Windows.Forms.CheckBox
    Friend WithEvents lbCalibrationInfo As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
