<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLiveGpsSettings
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
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.cmbPort = New System.Windows.Forms.ComboBox()
        Me.lbPortCap = New System.Windows.Forms.Label()
        Me.cmbBaudRate = New System.Windows.Forms.ComboBox()
        Me.lbBaudRateCap = New System.Windows.Forms.Label()
        Me.rbTimeInterval = New System.Windows.Forms.RadioButton()
        Me.rbDistanceInterval = New System.Windows.Forms.RadioButton()
        Me.numTime = New System.Windows.Forms.NumericUpDown()
        Me.numDistance = New System.Windows.Forms.NumericUpDown()
        Me.chkLocalDate = New System.Windows.Forms.CheckBox()
        Me.gbComm = New System.Windows.Forms.GroupBox()
        Me.chkGarminUsb = New System.Windows.Forms.CheckBox()
        Me.gbData = New System.Windows.Forms.GroupBox()
        Me.gbMap = New System.Windows.Forms.GroupBox()
        Me.rbCenterMap3 = New System.Windows.Forms.RadioButton()
        Me.rbCenterMap2 = New System.Windows.Forms.RadioButton()
        Me.rbCenterMap1 = New System.Windows.Forms.RadioButton()
        Me.gbSource = New System.Windows.Forms.GroupBox()
        Me.rbExternalGPS = New System.Windows.Forms.RadioButton()
        Me.btnInternalGPS = New System.Windows.Forms.RadioButton()
        CType(Me.numTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numDistance, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbComm.SuspendLayout()
        Me.gbData.SuspendLayout()
        Me.gbMap.SuspendLayout()
        Me.gbSource.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel.Location = New System.Drawing.Point(224, 364)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 24)
        Me.btnCancel.TabIndex = 17
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOK.Location = New System.Drawing.Point(12, 364)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(74, 24)
        Me.btnOK.TabIndex = 16
        Me.btnOK.Text = "Start"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'cmbPort
        '
        Me.cmbPort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPort.FormattingEnabled = True
        Me.cmbPort.Location = New System.Drawing.Point(9, 33)
        Me.cmbPort.Name = "cmbPort"
        Me.cmbPort.Size = New System.Drawing.Size(132, 21)
        Me.cmbPort.TabIndex = 3
        '
        'lbPortCap
        '
        Me.lbPortCap.AutoSize = True
        Me.lbPortCap.Location = New System.Drawing.Point(6, 17)
        Me.lbPortCap.Name = "lbPortCap"
        Me.lbPortCap.Size = New System.Drawing.Size(27, 13)
        Me.lbPortCap.TabIndex = 1
        Me.lbPortCap.Text = "Port"
        '
        'cmbBaudRate
        '
        Me.cmbBaudRate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBaudRate.FormattingEnabled = True
        Me.cmbBaudRate.Location = New System.Drawing.Point(147, 33)
        Me.cmbBaudRate.Name = "cmbBaudRate"
        Me.cmbBaudRate.Size = New System.Drawing.Size(132, 21)
        Me.cmbBaudRate.TabIndex = 4
        '
        'lbBaudRateCap
        '
        Me.lbBaudRateCap.AutoSize = True
        Me.lbBaudRateCap.Location = New System.Drawing.Point(144, 17)
        Me.lbBaudRateCap.Name = "lbBaudRateCap"
        Me.lbBaudRateCap.Size = New System.Drawing.Size(57, 13)
        Me.lbBaudRateCap.TabIndex = 2
        Me.lbBaudRateCap.Text = "Baud rate"
        '
        'rbTimeInterval
        '
        Me.rbTimeInterval.AutoSize = True
        Me.rbTimeInterval.Checked = True
        Me.rbTimeInterval.Location = New System.Drawing.Point(9, 20)
        Me.rbTimeInterval.Name = "rbTimeInterval"
        Me.rbTimeInterval.Size = New System.Drawing.Size(138, 17)
        Me.rbTimeInterval.TabIndex = 7
        Me.rbTimeInterval.TabStop = True
        Me.rbTimeInterval.Text = "Time interval (seconds)"
        Me.rbTimeInterval.UseVisualStyleBackColor = True
        '
        'rbDistanceInterval
        '
        Me.rbDistanceInterval.AutoSize = True
        Me.rbDistanceInterval.Location = New System.Drawing.Point(9, 47)
        Me.rbDistanceInterval.Name = "rbDistanceInterval"
        Me.rbDistanceInterval.Size = New System.Drawing.Size(151, 17)
        Me.rbDistanceInterval.TabIndex = 9
        Me.rbDistanceInterval.Text = "Distance interval (meters)"
        Me.rbDistanceInterval.UseVisualStyleBackColor = True
        '
        'numTime
        '
        Me.numTime.Location = New System.Drawing.Point(216, 20)
        Me.numTime.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.numTime.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numTime.Name = "numTime"
        Me.numTime.Size = New System.Drawing.Size(64, 21)
        Me.numTime.TabIndex = 8
        Me.numTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.numTime.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'numDistance
        '
        Me.numDistance.Location = New System.Drawing.Point(216, 47)
        Me.numDistance.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.numDistance.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numDistance.Name = "numDistance"
        Me.numDistance.Size = New System.Drawing.Size(64, 21)
        Me.numDistance.TabIndex = 10
        Me.numDistance.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.numDistance.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'chkLocalDate
        '
        Me.chkLocalDate.AutoSize = True
        Me.chkLocalDate.Location = New System.Drawing.Point(9, 74)
        Me.chkLocalDate.Name = "chkLocalDate"
        Me.chkLocalDate.Size = New System.Drawing.Size(143, 17)
        Me.chkLocalDate.TabIndex = 11
        Me.chkLocalDate.Text = "Use local machine date"
        Me.chkLocalDate.UseVisualStyleBackColor = True
        '
        'gbComm
        '
        Me.gbComm.Controls.Add(Me.chkGarminUsb)
        Me.gbComm.Controls.Add(Me.lbPortCap)
        Me.gbComm.Controls.Add(Me.cmbPort)
        Me.gbComm.Controls.Add(Me.lbBaudRateCap)
        Me.gbComm.Controls.Add(Me.cmbBaudRate)
        Me.gbComm.Location = New System.Drawing.Point(12, 63)
        Me.gbComm.Name = "gbComm"
        Me.gbComm.Size = New System.Drawing.Size(286, 84)
        Me.gbComm.TabIndex = 0
        Me.gbComm.TabStop = False
        Me.gbComm.Text = "Communication"
        '
        'chkGarminUsb
        '
        Me.chkGarminUsb.AutoSize = True
        Me.chkGarminUsb.Location = New System.Drawing.Point(9, 60)
        Me.chkGarminUsb.Name = "chkGarminUsb"
        Me.chkGarminUsb.Size = New System.Drawing.Size(81, 17)
        Me.chkGarminUsb.TabIndex = 5
        Me.chkGarminUsb.Text = "Garmin USB"
        Me.chkGarminUsb.UseVisualStyleBackColor = True
        '
        'gbData
        '
        Me.gbData.Controls.Add(Me.rbTimeInterval)
        Me.gbData.Controls.Add(Me.rbDistanceInterval)
        Me.gbData.Controls.Add(Me.chkLocalDate)
        Me.gbData.Controls.Add(Me.numTime)
        Me.gbData.Controls.Add(Me.numDistance)
        Me.gbData.Location = New System.Drawing.Point(12, 153)
        Me.gbData.Name = "gbData"
        Me.gbData.Size = New System.Drawing.Size(286, 101)
        Me.gbData.TabIndex = 6
        Me.gbData.TabStop = False
        Me.gbData.Text = "GPS data"
        '
        'gbMap
        '
        Me.gbMap.Controls.Add(Me.rbCenterMap3)
        Me.gbMap.Controls.Add(Me.rbCenterMap2)
        Me.gbMap.Controls.Add(Me.rbCenterMap1)
        Me.gbMap.Location = New System.Drawing.Point(12, 260)
        Me.gbMap.Name = "gbMap"
        Me.gbMap.Size = New System.Drawing.Size(286, 94)
        Me.gbMap.TabIndex = 12
        Me.gbMap.TabStop = False
        Me.gbMap.Text = "Center map to"
        '
        'rbCenterMap3
        '
        Me.rbCenterMap3.AutoSize = True
        Me.rbCenterMap3.Location = New System.Drawing.Point(9, 66)
        Me.rbCenterMap3.Name = "rbCenterMap3"
        Me.rbCenterMap3.Size = New System.Drawing.Size(109, 17)
        Me.rbCenterMap3.TabIndex = 15
        Me.rbCenterMap3.Text = "Follow mid-coord"
        Me.rbCenterMap3.UseVisualStyleBackColor = True
        '
        'rbCenterMap2
        '
        Me.rbCenterMap2.AutoSize = True
        Me.rbCenterMap2.Checked = True
        Me.rbCenterMap2.Location = New System.Drawing.Point(9, 43)
        Me.rbCenterMap2.Name = "rbCenterMap2"
        Me.rbCenterMap2.Size = New System.Drawing.Size(222, 17)
        Me.rbCenterMap2.TabIndex = 14
        Me.rbCenterMap2.TabStop = True
        Me.rbCenterMap2.Text = "Center map view to last coordinates"
        Me.rbCenterMap2.UseVisualStyleBackColor = True
        '
        'rbCenterMap1
        '
        Me.rbCenterMap1.AutoSize = True
        Me.rbCenterMap1.Location = New System.Drawing.Point(9, 20)
        Me.rbCenterMap1.Name = "rbCenterMap1"
        Me.rbCenterMap1.Size = New System.Drawing.Size(181, 17)
        Me.rbCenterMap1.TabIndex = 13
        Me.rbCenterMap1.Text = "Don't center map view to GPS"
        Me.rbCenterMap1.UseVisualStyleBackColor = True
        '
        'gbSource
        '
        Me.gbSource.Controls.Add(Me.btnInternalGPS)
        Me.gbSource.Controls.Add(Me.rbExternalGPS)
        Me.gbSource.Location = New System.Drawing.Point(12, 12)
        Me.gbSource.Name = "gbSource"
        Me.gbSource.Size = New System.Drawing.Size(286, 45)
        Me.gbSource.TabIndex = 18
        Me.gbSource.TabStop = False
        Me.gbSource.Text = "GPS Source"
        '
        'rbExternalGPS
        '
        Me.rbExternalGPS.AutoSize = True
        Me.rbExternalGPS.Checked = True
        Me.rbExternalGPS.Location = New System.Drawing.Point(9, 20)
        Me.rbExternalGPS.Name = "rbExternalGPS"
        Me.rbExternalGPS.Size = New System.Drawing.Size(87, 17)
        Me.rbExternalGPS.TabIndex = 0
        Me.rbExternalGPS.TabStop = True
        Me.rbExternalGPS.Text = "External GPS"
        Me.rbExternalGPS.UseVisualStyleBackColor = True
        '
        'btnInternalGPS
        '
        Me.btnInternalGPS.AutoSize = True
        Me.btnInternalGPS.Enabled = False
        Me.btnInternalGPS.Location = New System.Drawing.Point(147, 19)
        Me.btnInternalGPS.Name = "btnInternalGPS"
        Me.btnInternalGPS.Size = New System.Drawing.Size(85, 17)
        Me.btnInternalGPS.TabIndex = 1
        Me.btnInternalGPS.Text = "Internal GPS"
        Me.btnInternalGPS.UseVisualStyleBackColor = True
        '
        'frmLiveGpsSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(310, 398)
        Me.Controls.Add(Me.gbSource)
        Me.Controls.Add(Me.gbMap)
        Me.Controls.Add(Me.gbData)
        Me.Controls.Add(Me.gbComm)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLiveGpsSettings"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "GPS settings"
        CType(Me.numTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numDistance, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbComm.ResumeLayout(False)
        Me.gbComm.PerformLayout()
        Me.gbData.ResumeLayout(False)
        Me.gbData.PerformLayout()
        Me.gbMap.ResumeLayout(False)
        Me.gbMap.PerformLayout()
        Me.gbSource.ResumeLayout(False)
        Me.gbSource.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents cmbPort As System.Windows.Forms.ComboBox
    Friend WithEvents lbPortCap As System.Windows.Forms.Label
    Friend WithEvents cmbBaudRate As System.Windows.Forms.ComboBox
    Friend WithEvents lbBaudRateCap As System.Windows.Forms.Label
    Friend WithEvents rbTimeInterval As System.Windows.Forms.RadioButton
    Friend WithEvents rbDistanceInterval As System.Windows.Forms.RadioButton
    Friend WithEvents numTime As System.Windows.Forms.NumericUpDown
    Friend WithEvents numDistance As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkLocalDate As System.Windows.Forms.CheckBox
    Friend WithEvents gbComm As System.Windows.Forms.GroupBox
    Friend WithEvents gbData As System.Windows.Forms.GroupBox
    Friend WithEvents gbMap As System.Windows.Forms.GroupBox
    Friend WithEvents rbCenterMap1 As System.Windows.Forms.RadioButton
    Friend WithEvents rbCenterMap2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbCenterMap3 As System.Windows.Forms.RadioButton
    Friend WithEvents chkGarminUsb As System.Windows.Forms.CheckBox
    Friend WithEvents gbSource As System.Windows.Forms.GroupBox
    Friend WithEvents btnInternalGPS As System.Windows.Forms.RadioButton
    Friend WithEvents rbExternalGPS As System.Windows.Forms.RadioButton
End Class
