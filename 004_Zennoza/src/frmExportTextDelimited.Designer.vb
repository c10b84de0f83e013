<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExportTextDelimited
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
        Me.btnFinish = New System.Windows.Forms.Button()
        Me.gbDelimiterExportOptions = New System.Windows.Forms.GroupBox()
        Me.chkHeader = New System.Windows.Forms.CheckBox()
        Me.txtOther = New System.Windows.Forms.TextBox()
        Me.rbD5 = New System.Windows.Forms.RadioButton()
        Me.rbD4 = New System.Windows.Forms.RadioButton()
        Me.rbD3 = New System.Windows.Forms.RadioButton()
        Me.rbD2 = New System.Windows.Forms.RadioButton()
        Me.rbD1 = New System.Windows.Forms.RadioButton()
        Me.gbDelimiterExportOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel.Location = New System.Drawing.Point(12, 95)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 24)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "Abort"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnFinish
        '
        Me.btnFinish.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnFinish.Location = New System.Drawing.Point(393, 95)
        Me.btnFinish.Name = "btnFinish"
        Me.btnFinish.Size = New System.Drawing.Size(74, 24)
        Me.btnFinish.TabIndex = 8
        Me.btnFinish.Text = "Export"
        Me.btnFinish.UseVisualStyleBackColor = True
        '
        'gbDelimiterExportOptions
        '
        Me.gbDelimiterExportOptions.BackColor = System.Drawing.SystemColors.Control
        Me.gbDelimiterExportOptions.Controls.Add(Me.chkHeader)
        Me.gbDelimiterExportOptions.Controls.Add(Me.txtOther)
        Me.gbDelimiterExportOptions.Controls.Add(Me.rbD5)
        Me.gbDelimiterExportOptions.Controls.Add(Me.rbD4)
        Me.gbDelimiterExportOptions.Controls.Add(Me.rbD3)
        Me.gbDelimiterExportOptions.Controls.Add(Me.rbD2)
        Me.gbDelimiterExportOptions.Controls.Add(Me.rbD1)
        Me.gbDelimiterExportOptions.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbDelimiterExportOptions.Location = New System.Drawing.Point(12, 12)
        Me.gbDelimiterExportOptions.Name = "gbDelimiterExportOptions"
        Me.gbDelimiterExportOptions.Size = New System.Drawing.Size(455, 73)
        Me.gbDelimiterExportOptions.TabIndex = 0
        Me.gbDelimiterExportOptions.TabStop = False
        Me.gbDelimiterExportOptions.Text = "Delimiter :"
        '
        'chkHeader
        '
        Me.chkHeader.AutoSize = True
        Me.chkHeader.Checked = True
        Me.chkHeader.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkHeader.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkHeader.Location = New System.Drawing.Point(9, 44)
        Me.chkHeader.Name = "chkHeader"
        Me.chkHeader.Size = New System.Drawing.Size(182, 18)
        Me.chkHeader.TabIndex = 7
        Me.chkHeader.Text = "Header (column description)"
        '
        'txtOther
        '
        Me.txtOther.Location = New System.Drawing.Point(421, 19)
        Me.txtOther.MaxLength = 1
        Me.txtOther.Name = "txtOther"
        Me.txtOther.Size = New System.Drawing.Size(24, 21)
        Me.txtOther.TabIndex = 6
        '
        'rbD5
        '
        Me.rbD5.AutoSize = True
        Me.rbD5.BackColor = System.Drawing.SystemColors.Control
        Me.rbD5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbD5.Location = New System.Drawing.Point(340, 20)
        Me.rbD5.Name = "rbD5"
        Me.rbD5.Size = New System.Drawing.Size(63, 18)
        Me.rbD5.TabIndex = 5
        Me.rbD5.Text = "Others"
        Me.rbD5.UseVisualStyleBackColor = False
        '
        'rbD4
        '
        Me.rbD4.AutoSize = True
        Me.rbD4.BackColor = System.Drawing.SystemColors.Control
        Me.rbD4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbD4.Location = New System.Drawing.Point(262, 20)
        Me.rbD4.Name = "rbD4"
        Me.rbD4.Size = New System.Drawing.Size(60, 18)
        Me.rbD4.TabIndex = 4
        Me.rbD4.Text = "Spaces"
        Me.rbD4.UseVisualStyleBackColor = False
        '
        'rbD3
        '
        Me.rbD3.AutoSize = True
        Me.rbD3.BackColor = System.Drawing.SystemColors.Control
        Me.rbD3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbD3.Location = New System.Drawing.Point(178, 20)
        Me.rbD3.Name = "rbD3"
        Me.rbD3.Size = New System.Drawing.Size(66, 18)
        Me.rbD3.TabIndex = 3
        Me.rbD3.Text = "TAB (&T)"
        Me.rbD3.UseVisualStyleBackColor = False
        '
        'rbD2
        '
        Me.rbD2.AutoSize = True
        Me.rbD2.BackColor = System.Drawing.SystemColors.Control
        Me.rbD2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbD2.Location = New System.Drawing.Point(82, 20)
        Me.rbD2.Name = "rbD2"
        Me.rbD2.Size = New System.Drawing.Size(78, 18)
        Me.rbD2.TabIndex = 2
        Me.rbD2.Text = "Semicolon"
        Me.rbD2.UseVisualStyleBackColor = False
        '
        'rbD1
        '
        Me.rbD1.AutoSize = True
        Me.rbD1.BackColor = System.Drawing.SystemColors.Control
        Me.rbD1.Checked = True
        Me.rbD1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbD1.Location = New System.Drawing.Point(9, 20)
        Me.rbD1.Name = "rbD1"
        Me.rbD1.Size = New System.Drawing.Size(49, 18)
        Me.rbD1.TabIndex = 1
        Me.rbD1.TabStop = True
        Me.rbD1.Text = "Tabs"
        Me.rbD1.UseVisualStyleBackColor = False
        '
        'frmExportTextDelimited
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(479, 129)
        Me.Controls.Add(Me.gbDelimiterExportOptions)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnFinish)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmExportTextDelimited"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Export points as ASCII (tab delimited) file"
        Me.gbDelimiterExportOptions.ResumeLayout(False)
        Me.gbDelimiterExportOptions.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnFinish As System.Windows.Forms.Button
    Friend WithEvents gbDelimiterExportOptions As System.Windows.Forms.GroupBox
    Friend WithEvents txtOther As System.Windows.Forms.TextBox
    Friend WithEvents rbD5 As System.Windows.Forms.RadioButton
    Friend WithEvents rbD4 As System.Windows.Forms.RadioButton
    Friend WithEvents rbD3 As System.Windows.Forms.RadioButton
    Friend WithEvents rbD2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbD1 As System.Windows.Forms.RadioButton
    Friend WithEvents chkHeader As System.Windows.Forms.CheckBox

End Class
