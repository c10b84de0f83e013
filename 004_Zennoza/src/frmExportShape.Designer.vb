<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExportShape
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnFinish = New System.Windows.Forms.Button()
        Me.lbCrdSys = New System.Windows.Forms.Label()
        Me.cmbCrdSys = New System.Windows.Forms.ComboBox()
        Me.lbInfo = New System.Windows.Forms.Label()
        Me.chkCreateEmptyDatabaseFile = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel.Location = New System.Drawing.Point(19, 171)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(92, 30)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnFinish
        '
        Me.btnFinish.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnFinish.Location = New System.Drawing.Point(309, 171)
        Me.btnFinish.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnFinish.Name = "btnFinish"
        Me.btnFinish.Size = New System.Drawing.Size(92, 30)
        Me.btnFinish.TabIndex = 4
        Me.btnFinish.Text = "Finish"
        Me.btnFinish.UseVisualStyleBackColor = True
        '
        'lbCrdSys
        '
        Me.lbCrdSys.AutoSize = True
        Me.lbCrdSys.Location = New System.Drawing.Point(15, 19)
        Me.lbCrdSys.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbCrdSys.Name = "lbCrdSys"
        Me.lbCrdSys.Size = New System.Drawing.Size(125, 17)
        Me.lbCrdSys.TabIndex = 0
        Me.lbCrdSys.Text = "Coordinate system"
        '
        'cmbCrdSys
        '
        Me.cmbCrdSys.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCrdSys.Location = New System.Drawing.Point(19, 39)
        Me.cmbCrdSys.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmbCrdSys.Name = "cmbCrdSys"
        Me.cmbCrdSys.Size = New System.Drawing.Size(382, 25)
        Me.cmbCrdSys.TabIndex = 1
        '
        'lbInfo
        '
        Me.lbInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbInfo.Location = New System.Drawing.Point(19, 74)
        Me.lbInfo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbInfo.Name = "lbInfo"
        Me.lbInfo.Size = New System.Drawing.Size(382, 52)
        Me.lbInfo.TabIndex = 2
        Me.lbInfo.Text = "Shape file must be a POINT type, using standard 32 bytes fields (32/64 bit "
        '
        'chkCreateEmptyDatabaseFile
        '
        Me.chkCreateEmptyDatabaseFile.AutoSize = True
        Me.chkCreateEmptyDatabaseFile.Checked = True
        Me.chkCreateEmptyDatabaseFile.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCreateEmptyDatabaseFile.Location = New System.Drawing.Point(19, 130)
        Me.chkCreateEmptyDatabaseFile.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkCreateEmptyDatabaseFile.Name = "chkCreateEmptyDatabaseFile"
        Me.chkCreateEmptyDatabaseFile.Size = New System.Drawing.Size(236, 21)
        Me.chkCreateEmptyDatabaseFile.TabIndex = 3
        Me.chkCreateEmptyDatabaseFile.Text = "Create empty database file"
        Me.chkCreateEmptyDatabaseFile.UseVisualStyleBackColor = True
        '
        'frmExportShape
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(120.0!, 120.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(420, 216)
        Me.Controls.Add(Me.chkCreateEmptyDatabaseFile)
        Me.Controls.Add(Me.lbInfo)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnFinish)
        Me.Controls.Add(Me.lbCrdSys)
        Me.Controls.Add(Me.cmbCrdSys)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmExportShape"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Save"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnFinish As Button
    Friend WithEvents lbCrdSys As Label
    Friend WithEvents cmbCrdSys As ComboBox
    Friend WithEvents lbInfo As System.Windows.Forms.Label
    Friend WithEvents chkCreateEmptyDatabaseFile As System.Windows.Forms.CheckBox
End Class
