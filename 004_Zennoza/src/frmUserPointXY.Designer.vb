<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUserPointXY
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
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.chkCenterMap = New System.Windows.Forms.CheckBox()
        Me.lbCrdSys = New System.Windows.Forms.Label()
        Me.cmbCrdSys = New System.Windows.Forms.ComboBox()
        Me.lbX = New System.Windows.Forms.Label()
        Me.txtX = New System.Windows.Forms.TextBox()
        Me.txtY = New System.Windows.Forms.TextBox()
        Me.lbY = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btnAdd
        '
        Me.btnAdd.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAdd.Location = New System.Drawing.Point(12, 116)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(74, 24)
        Me.btnAdd.TabIndex = 7
        Me.btnAdd.Text = "Add Point"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.Location = New System.Drawing.Point(206, 116)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(74, 24)
        Me.btnClose.TabIndex = 8
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'chkCenterMap
        '
        Me.chkCenterMap.AutoSize = True
        Me.chkCenterMap.Checked = True
        Me.chkCenterMap.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCenterMap.Location = New System.Drawing.Point(12, 91)
        Me.chkCenterMap.Name = "chkCenterMap"
        Me.chkCenterMap.Size = New System.Drawing.Size(82, 17)
        Me.chkCenterMap.TabIndex = 6
        Me.chkCenterMap.Text = "Center map"
        Me.chkCenterMap.UseVisualStyleBackColor = True
        '
        'lbCrdSys
        '
        Me.lbCrdSys.AutoSize = True
        Me.lbCrdSys.Location = New System.Drawing.Point(12, 8)
        Me.lbCrdSys.Name = "lbCrdSys"
        Me.lbCrdSys.Size = New System.Drawing.Size(98, 13)
        Me.lbCrdSys.TabIndex = 0
        Me.lbCrdSys.Text = "Coordinate system"
        '
        'cmbCrdSys
        '
        Me.cmbCrdSys.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCrdSys.FormattingEnabled = True
        Me.cmbCrdSys.Location = New System.Drawing.Point(12, 24)
        Me.cmbCrdSys.Name = "cmbCrdSys"
        Me.cmbCrdSys.Size = New System.Drawing.Size(268, 21)
        Me.cmbCrdSys.TabIndex = 1
        '
        'lbX
        '
        Me.lbX.AutoSize = True
        Me.lbX.Location = New System.Drawing.Point(12, 48)
        Me.lbX.Name = "lbX"
        Me.lbX.Size = New System.Drawing.Size(54, 13)
        Me.lbX.TabIndex = 2
        Me.lbX.Text = "Label X:"
        '
        'txtX
        '
        Me.txtX.Location = New System.Drawing.Point(12, 64)
        Me.txtX.Name = "txtX"
        Me.txtX.Size = New System.Drawing.Size(131, 21)
        Me.txtX.TabIndex = 3
        '
        'txtY
        '
        Me.txtY.Location = New System.Drawing.Point(149, 64)
        Me.txtY.Name = "txtY"
        Me.txtY.Size = New System.Drawing.Size(131, 21)
        Me.txtY.TabIndex = 5
        '
        'lbY
        '
        Me.lbY.AutoSize = True
        Me.lbY.Location = New System.Drawing.Point(149, 48)
        Me.lbY.Name = "lbY"
        Me.lbY.Size = New System.Drawing.Size(46, 13)
        Me.lbY.TabIndex = 4
        Me.lbY.Text = "Label Y"
        '
        'frmUserPointXY
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(292, 152)
        Me.Controls.Add(Me.lbY)
        Me.Controls.Add(Me.txtY)
        Me.Controls.Add(Me.txtX)
        Me.Controls.Add(Me.lbX)
        Me.Controls.Add(Me.cmbCrdSys)
        Me.Controls.Add(Me.lbCrdSys)
        Me.Controls.Add(Me.chkCenterMap)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnAdd)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUserPointXY"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "_Add User Defined Points_"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents chkCenterMap As System.Windows.Forms.CheckBox
    Friend WithEvents lbCrdSys As System.Windows.Forms.Label
    Friend WithEvents cmbCrdSys As System.Windows.Forms.ComboBox
    Friend WithEvents lbX As System.Windows.Forms.Label
    Friend WithEvents txtX As System.Windows.Forms.TextBox
    Friend WithEvents txtY As System.Windows.Forms.TextBox
    Friend WithEvents lbY As System.Windows.Forms.Label
End Class
