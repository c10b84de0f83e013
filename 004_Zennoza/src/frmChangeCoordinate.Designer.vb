<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChangeCoordinate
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
        Me.lbFormatY = New System.Windows.Forms.Label()
        Me.lbFormatX = New System.Windows.Forms.Label()
        Me.lbY = New System.Windows.Forms.Label()
        Me.txtY = New System.Windows.Forms.TextBox()
        Me.txtX = New System.Windows.Forms.TextBox()
        Me.lbX = New System.Windows.Forms.Label()
        Me.cmbCrdSys = New System.Windows.Forms.ComboBox()
        Me.lbCrdSys = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel.Location = New System.Drawing.Point(206, 117)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 24)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOK.Location = New System.Drawing.Point(12, 117)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(74, 24)
        Me.btnOK.TabIndex = 8
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'lbFormatY
        '
        Me.lbFormatY.AutoSize = True
        Me.lbFormatY.ForeColor = System.Drawing.Color.SeaGreen
        Me.lbFormatY.Location = New System.Drawing.Point(146, 70)
        Me.lbFormatY.Name = "lbFormatY"
        Me.lbFormatY.Size = New System.Drawing.Size(50, 13)
        Me.lbFormatY.TabIndex = 5
        Me.lbFormatY.Text = "y.yyyyyy"
        '
        'lbFormatX
        '
        Me.lbFormatX.AutoSize = True
        Me.lbFormatX.ForeColor = System.Drawing.Color.SeaGreen
        Me.lbFormatX.Location = New System.Drawing.Point(9, 70)
        Me.lbFormatX.Name = "lbFormatX"
        Me.lbFormatX.Size = New System.Drawing.Size(50, 13)
        Me.lbFormatX.TabIndex = 4
        Me.lbFormatX.Text = "x.xxxxxx"
        '
        'lbY
        '
        Me.lbY.AutoSize = True
        Me.lbY.Location = New System.Drawing.Point(146, 53)
        Me.lbY.Name = "lbY"
        Me.lbY.Size = New System.Drawing.Size(46, 13)
        Me.lbY.TabIndex = 3
        Me.lbY.Text = "lbY.Text"
        '
        'txtY
        '
        Me.txtY.Location = New System.Drawing.Point(149, 86)
        Me.txtY.Name = "txtY"
        Me.txtY.Size = New System.Drawing.Size(131, 21)
        Me.txtY.TabIndex = 7
        '
        'txtX
        '
        Me.txtX.Location = New System.Drawing.Point(12, 86)
        Me.txtX.Name = "txtX"
        Me.txtX.Size = New System.Drawing.Size(131, 21)
        Me.txtX.TabIndex = 6
        '
        'lbX
        '
        Me.lbX.AutoSize = True
        Me.lbX.Location = New System.Drawing.Point(9, 53)
        Me.lbX.Name = "lbX"
        Me.lbX.Size = New System.Drawing.Size(54, 13)
        Me.lbX.TabIndex = 2
        Me.lbX.Text = "lbX.Text"
        '
        'cmbCrdSys
        '
        Me.cmbCrdSys.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCrdSys.FormattingEnabled = True
        Me.cmbCrdSys.Location = New System.Drawing.Point(12, 25)
        Me.cmbCrdSys.Name = "cmbCrdSys"
        Me.cmbCrdSys.Size = New System.Drawing.Size(268, 21)
        Me.cmbCrdSys.TabIndex = 1
        '
        'lbCrdSys
        '
        Me.lbCrdSys.AutoSize = True
        Me.lbCrdSys.Location = New System.Drawing.Point(9, 9)
        Me.lbCrdSys.Name = "lbCrdSys"
        Me.lbCrdSys.Size = New System.Drawing.Size(98, 13)
        Me.lbCrdSys.TabIndex = 0
        Me.lbCrdSys.Text = "Coordinate System"
        '
        'frmChangeCoordinate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(292, 151)
        Me.Controls.Add(Me.lbFormatY)
        Me.Controls.Add(Me.lbFormatX)
        Me.Controls.Add(Me.lbY)
        Me.Controls.Add(Me.txtY)
        Me.Controls.Add(Me.txtX)
        Me.Controls.Add(Me.lbX)
        Me.Controls.Add(Me.cmbCrdSys)
        Me.Controls.Add(Me.lbCrdSys)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmChangeCoordinate"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Position"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lbFormatY As System.Windows.Forms.Label
    Friend WithEvents lbFormatX As System.Windows.Forms.Label
    Friend WithEvents lbY As System.Windows.Forms.Label
    Friend WithEvents txtY As System.Windows.Forms.TextBox
    Friend WithEvents txtX As System.Windows.Forms.TextBox
    Friend WithEvents lbX As System.Windows.Forms.Label
    Friend WithEvents cmbCrdSys As System.Windows.Forms.ComboBox
    Friend WithEvents lbCrdSys As System.Windows.Forms.Label
End Class
