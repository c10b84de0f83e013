<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGpsImportExport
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
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnFinish = New System.Windows.Forms.Button
        Me.lbGpsDeviceCap = New System.Windows.Forms.Label
        Me.cmbGpsDevice = New System.Windows.Forms.ComboBox
        Me.lbPortCap = New System.Windows.Forms.Label
        Me.cmbPort = New System.Windows.Forms.ComboBox
        Me.chkWpts = New System.Windows.Forms.CheckBox
        Me.chkRoutes = New System.Windows.Forms.CheckBox
        Me.chkTracks = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel.Location = New System.Drawing.Point(12, 79)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 24)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnFinish
        '
        Me.btnFinish.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnFinish.Location = New System.Drawing.Point(299, 79)
        Me.btnFinish.Name = "btnFinish"
        Me.btnFinish.Size = New System.Drawing.Size(74, 24)
        Me.btnFinish.TabIndex = 5
        Me.btnFinish.Text = "finish"
        Me.btnFinish.UseVisualStyleBackColor = True
        '
        'lbGpsDeviceCap
        '
        Me.lbGpsDeviceCap.AutoSize = True
        Me.lbGpsDeviceCap.Location = New System.Drawing.Point(9, 9)
        Me.lbGpsDeviceCap.Name = "lbGpsDeviceCap"
        Me.lbGpsDeviceCap.Size = New System.Drawing.Size(61, 13)
        Me.lbGpsDeviceCap.TabIndex = 13
        Me.lbGpsDeviceCap.Text = "GPS device"
        '
        'cmbGpsDevice
        '
        Me.cmbGpsDevice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGpsDevice.FormattingEnabled = True
        Me.cmbGpsDevice.Location = New System.Drawing.Point(12, 25)
        Me.cmbGpsDevice.Name = "cmbGpsDevice"
        Me.cmbGpsDevice.Size = New System.Drawing.Size(269, 21)
        Me.cmbGpsDevice.TabIndex = 0
        '
        'lbPortCap
        '
        Me.lbPortCap.AutoSize = True
        Me.lbPortCap.Location = New System.Drawing.Point(284, 9)
        Me.lbPortCap.Name = "lbPortCap"
        Me.lbPortCap.Size = New System.Drawing.Size(27, 13)
        Me.lbPortCap.TabIndex = 15
        Me.lbPortCap.Text = "port"
        '
        'cmbPort
        '
        Me.cmbPort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPort.FormattingEnabled = True
        Me.cmbPort.Location = New System.Drawing.Point(287, 25)
        Me.cmbPort.Name = "cmbPort"
        Me.cmbPort.Size = New System.Drawing.Size(86, 21)
        Me.cmbPort.TabIndex = 1
        '
        'chkWpts
        '
        Me.chkWpts.AutoSize = True
        Me.chkWpts.Checked = True
        Me.chkWpts.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkWpts.Location = New System.Drawing.Point(12, 52)
        Me.chkWpts.Name = "chkWpts"
        Me.chkWpts.Size = New System.Drawing.Size(77, 17)
        Me.chkWpts.TabIndex = 2
        Me.chkWpts.Text = "Waypoints"
        Me.chkWpts.UseVisualStyleBackColor = True
        '
        'chkRoutes
        '
        Me.chkRoutes.AutoSize = True
        Me.chkRoutes.Checked = True
        Me.chkRoutes.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRoutes.Location = New System.Drawing.Point(103, 52)
        Me.chkRoutes.Name = "chkRoutes"
        Me.chkRoutes.Size = New System.Drawing.Size(60, 17)
        Me.chkRoutes.TabIndex = 3
        Me.chkRoutes.Text = "Routes"
        Me.chkRoutes.UseVisualStyleBackColor = True
        '
        'chkTracks
        '
        Me.chkTracks.AutoSize = True
        Me.chkTracks.Checked = True
        Me.chkTracks.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTracks.Location = New System.Drawing.Point(177, 52)
        Me.chkTracks.Name = "chkTracks"
        Me.chkTracks.Size = New System.Drawing.Size(57, 17)
        Me.chkTracks.TabIndex = 4
        Me.chkTracks.Text = "Tracks"
        Me.chkTracks.UseVisualStyleBackColor = True
        '
        'frmGpsImportExport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(385, 115)
        Me.Controls.Add(Me.chkTracks)
        Me.Controls.Add(Me.chkRoutes)
        Me.Controls.Add(Me.chkWpts)
        Me.Controls.Add(Me.cmbPort)
        Me.Controls.Add(Me.lbPortCap)
        Me.Controls.Add(Me.cmbGpsDevice)
        Me.Controls.Add(Me.lbGpsDeviceCap)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnFinish)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmGpsImportExport"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "GPS import/export settings"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnFinish As System.Windows.Forms.Button
    Friend WithEvents lbGpsDeviceCap As System.Windows.Forms.Label
    Friend WithEvents cmbGpsDevice As System.Windows.Forms.ComboBox
    Friend WithEvents lbPortCap As System.Windows.Forms.Label
    Friend WithEvents cmbPort As System.Windows.Forms.ComboBox
    Friend WithEvents chkWpts As System.Windows.Forms.CheckBox
    Friend WithEvents chkRoutes As System.Windows.Forms.CheckBox
    Friend WithEvents chkTracks As System.Windows.Forms.CheckBox
End Class
