<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportMapImage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImportMapImage))
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.cmbCrdSys = New System.Windows.Forms.ComboBox()
        Me.lbCrdSys = New System.Windows.Forms.Label()
        Me.lbY = New System.Windows.Forms.Label()
        Me.txtY2 = New System.Windows.Forms.TextBox()
        Me.txtX1 = New System.Windows.Forms.TextBox()
        Me.lbX = New System.Windows.Forms.Label()
        Me.txtY1 = New System.Windows.Forms.TextBox()
        Me.txtX2 = New System.Windows.Forms.TextBox()
        Me.lbX1Y2 = New System.Windows.Forms.Label()
        Me.lbX2Y1 = New System.Windows.Forms.Label()
        Me.lbInfo = New System.Windows.Forms.Label()
        Me.chkConvertImage = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel.Location = New System.Drawing.Point(300, 230)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 24)
        Me.btnCancel.TabIndex = 13
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOK.Location = New System.Drawing.Point(12, 230)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(74, 24)
        Me.btnOK.TabIndex = 12
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'cmbCrdSys
        '
        Me.cmbCrdSys.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCrdSys.FormattingEnabled = True
        Me.cmbCrdSys.Location = New System.Drawing.Point(106, 109)
        Me.cmbCrdSys.Name = "cmbCrdSys"
        Me.cmbCrdSys.Size = New System.Drawing.Size(268, 21)
        Me.cmbCrdSys.TabIndex = 2
        '
        'lbCrdSys
        '
        Me.lbCrdSys.AutoSize = True
        Me.lbCrdSys.Location = New System.Drawing.Point(103, 93)
        Me.lbCrdSys.Name = "lbCrdSys"
        Me.lbCrdSys.Size = New System.Drawing.Size(98, 13)
        Me.lbCrdSys.TabIndex = 1
        Me.lbCrdSys.Text = "Koordinátní systém:"
        '
        'lbY
        '
        Me.lbY.AutoSize = True
        Me.lbY.Location = New System.Drawing.Point(240, 133)
        Me.lbY.Name = "lbY"
        Me.lbY.Size = New System.Drawing.Size(46, 13)
        Me.lbY.TabIndex = 4
        Me.lbY.Text = "Label2"
        '
        'txtY2
        '
        Me.txtY2.Location = New System.Drawing.Point(243, 149)
        Me.txtY2.Name = "txtY2"
        Me.txtY2.Size = New System.Drawing.Size(131, 21)
        Me.txtY2.TabIndex = 7
        '
        'txtX1
        '
        Me.txtX1.Location = New System.Drawing.Point(106, 149)
        Me.txtX1.Name = "txtX1"
        Me.txtX1.Size = New System.Drawing.Size(131, 21)
        Me.txtX1.TabIndex = 6
        '
        'lbX
        '
        Me.lbX.AutoSize = True
        Me.lbX.Location = New System.Drawing.Point(103, 133)
        Me.lbX.Name = "lbX"
        Me.lbX.Size = New System.Drawing.Size(54, 13)
        Me.lbX.TabIndex = 3
        Me.lbX.Text = "Label1"
        '
        'txtY1
        '
        Me.txtY1.Location = New System.Drawing.Point(243, 176)
        Me.txtY1.Name = "txtY1"
        Me.txtY1.Size = New System.Drawing.Size(131, 21)
        Me.txtY1.TabIndex = 10
        '
        'txtX2
        '
        Me.txtX2.Location = New System.Drawing.Point(106, 176)
        Me.txtX2.Name = "txtX2"
        Me.txtX2.Size = New System.Drawing.Size(131, 21)
        Me.txtX2.TabIndex = 9
        '
        'lbX1Y2
        '
        Me.lbX1Y2.AutoSize = True
        Me.lbX1Y2.Location = New System.Drawing.Point(11, 152)
        Me.lbX1Y2.Name = "lbX1Y2"
        Me.lbX1Y2.Size = New System.Drawing.Size(58, 13)
        Me.lbX1Y2.TabIndex = 5
        Me.lbX1Y2.Text = "Label3"
        '
        'lbX2Y1
        '
        Me.lbX2Y1.AutoSize = True
        Me.lbX2Y1.Location = New System.Drawing.Point(11, 179)
        Me.lbX2Y1.Name = "lbX2Y1"
        Me.lbX2Y1.Size = New System.Drawing.Size(69, 13)
        Me.lbX2Y1.TabIndex = 8
        Me.lbX2Y1.Text = "Label4"
        '
        'lbInfo
        '
        Me.lbInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbInfo.ForeColor = System.Drawing.Color.SeaGreen
        Me.lbInfo.Location = New System.Drawing.Point(12, 9)
        Me.lbInfo.Name = "lbInfo"
        Me.lbInfo.Size = New System.Drawing.Size(362, 80)
        Me.lbInfo.TabIndex = 0
        Me.lbInfo.Text = resources.GetString("lbInfo.Text")
        '
        'chkConvertImage
        '
        Me.chkConvertImage.AutoSize = True
        Me.chkConvertImage.Checked = True
        Me.chkConvertImage.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkConvertImage.Location = New System.Drawing.Point(14, 203)
        Me.chkConvertImage.Name = "chkConvertImage"
        Me.chkConvertImage.Size = New System.Drawing.Size(344, 17)
        Me.chkConvertImage.TabIndex = 11
        Me.chkConvertImage.Text = "Automaticky převést barvy"
        Me.chkConvertImage.UseVisualStyleBackColor = True
        '
        'frmImportMapImage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(386, 265)
        Me.Controls.Add(Me.chkConvertImage)
        Me.Controls.Add(Me.lbX2Y1)
        Me.Controls.Add(Me.lbX1Y2)
        Me.Controls.Add(Me.txtY1)
        Me.Controls.Add(Me.txtX2)
        Me.Controls.Add(Me.lbY)
        Me.Controls.Add(Me.txtY2)
        Me.Controls.Add(Me.txtX1)
        Me.Controls.Add(Me.lbX)
        Me.Controls.Add(Me.cmbCrdSys)
        Me.Controls.Add(Me.lbCrdSys)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lbInfo)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmImportMapImage"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Import mapy "
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents cmbCrdSys As System.Windows.Forms.ComboBox
    Friend WithEvents lbCrdSys As System.Windows.Forms.Label
    Friend WithEvents lbY As System.Windows.Forms.Label
    Friend WithEvents txtY2 As System.Windows.Forms.TextBox
    Friend WithEvents txtX1 As System.Windows.Forms.TextBox
    Friend WithEvents lbX As System.Windows.Forms.Label
    Friend WithEvents txtY1 As System.Windows.Forms.TextBox
    Friend WithEvents txtX2 As System.Windows.Forms.TextBox
    Friend WithEvents lbX1Y2 As System.Windows.Forms.Label
    Friend WithEvents lbX2Y1 As System.Windows.Forms.Label
    Friend WithEvents lbInfo As System.Windows.Forms.Label
    Friend WithEvents chkConvertImage As System.Windows.Forms.CheckBox
End Class
