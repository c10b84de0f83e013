<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExport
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
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.rbMobile = New System.Windows.Forms.RadioButton()
        Me.rbGps = New System.Windows.Forms.RadioButton()
        Me.rbFile = New System.Windows.Forms.RadioButton()
        Me.lbMobileInfo = New System.Windows.Forms.Label()
        Me.lbGpsInfo = New System.Windows.Forms.Label()
        Me.lbFileInfo = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(251, 161)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(74, 24)
        Me.btnNext.TabIndex = 3
        Me.btnNext.Text = "Next"
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(12, 161)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 24)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'rbMobile
        '
        Me.rbMobile.AutoSize = True
        Me.rbMobile.Location = New System.Drawing.Point(12, 103)
        Me.rbMobile.Name = "rbMobile"
        Me.rbMobile.Size = New System.Drawing.Size(90, 17)
        Me.rbMobile.TabIndex = 2
        Me.rbMobile.Text = "Export mobile"
        Me.rbMobile.UseVisualStyleBackColor = True
        '
        'rbGps
        '
        Me.rbGps.AutoSize = True
        Me.rbGps.Location = New System.Drawing.Point(12, 58)
        Me.rbGps.Name = "rbGps"
        Me.rbGps.Size = New System.Drawing.Size(79, 17)
        Me.rbGps.TabIndex = 1
        Me.rbGps.Text = "Export GPS"
        Me.rbGps.UseVisualStyleBackColor = True
        '
        'rbFile
        '
        Me.rbFile.AutoSize = True
        Me.rbFile.Checked = True
        Me.rbFile.Location = New System.Drawing.Point(12, 12)
        Me.rbFile.Name = "rbFile"
        Me.rbFile.Size = New System.Drawing.Size(41, 17)
        Me.rbFile.TabIndex = 0
        Me.rbFile.TabStop = True
        Me.rbFile.Text = "File"
        Me.rbFile.UseVisualStyleBackColor = True
        '
        'lbMobileInfo
        '
        Me.lbMobileInfo.AutoSize = True
        Me.lbMobileInfo.ForeColor = System.Drawing.Color.SeaGreen
        Me.lbMobileInfo.Location = New System.Drawing.Point(29, 123)
        Me.lbMobileInfo.Name = "lbMobileInfo"
        Me.lbMobileInfo.Size = New System.Drawing.Size(228, 13)
        Me.lbMobileInfo.TabIndex = 10
        Me.lbMobileInfo.Text = "Insert USB cable and turn on your device"
        '
        'lbGpsInfo
        '
        Me.lbGpsInfo.AutoSize = True
        Me.lbGpsInfo.ForeColor = System.Drawing.Color.SeaGreen
        Me.lbGpsInfo.Location = New System.Drawing.Point(29, 78)
        Me.lbGpsInfo.Name = "lbGpsInfo"
        Me.lbGpsInfo.Size = New System.Drawing.Size(207, 13)
        Me.lbGpsInfo.TabIndex = 9
        Me.lbGpsInfo.Text = "Export data to computer in GPX format"
        '
        'lbFileInfo
        '
        Me.lbFileInfo.AutoSize = True
        Me.lbFileInfo.ForeColor = System.Drawing.Color.SeaGreen
        Me.lbFileInfo.Location = New System.Drawing.Point(29, 32)
        Me.lbFileInfo.Name = "lbFileInfo"
        Me.lbFileInfo.Size = New System.Drawing.Size(246, 13)
        Me.lbFileInfo.TabIndex = 8
        Me.lbFileInfo.Text = "Export data to computer in Quo Data Format"
        '
        'frmExport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(337, 197)
        Me.Controls.Add(Me.lbMobileInfo)
        Me.Controls.Add(Me.lbGpsInfo)
        Me.Controls.Add(Me.lbFileInfo)
        Me.Controls.Add(Me.rbMobile)
        Me.Controls.Add(Me.rbGps)
        Me.Controls.Add(Me.rbFile)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnCancel)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmExport"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Export to..."
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents rbMobile As System.Windows.Forms.RadioButton
    Friend WithEvents rbGps As System.Windows.Forms.RadioButton
    Friend WithEvents rbFile As System.Windows.Forms.RadioButton
    Friend WithEvents lbMobileInfo As System.Windows.Forms.Label
    Friend WithEvents lbGpsInfo As System.Windows.Forms.Label
    Friend WithEvents lbFileInfo As System.Windows.Forms.Label
End Class
