<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmActivation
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmActivation))
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.lbInfo1 = New System.Windows.Forms.Label()
        Me.lbEmail = New System.Windows.Forms.Label()
        Me.lbPassword = New System.Windows.Forms.Label()
        Me.txtEmail = New System.Windows.Forms.TextBox()
        Me.txtKey = New System.Windows.Forms.TextBox()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.lbInfo2 = New System.Windows.Forms.Label()
        Me.linkManualAct = New System.Windows.Forms.LinkLabel()
        Me.chkActivationCode = New System.Windows.Forms.CheckBox()
        Me.lbFriendlyName = New System.Windows.Forms.Label()
        Me.txtFriendlyName = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel.Location = New System.Drawing.Point(270, 463)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 24)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Enabled = False
        Me.btnOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOK.Location = New System.Drawing.Point(12, 463)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(74, 24)
        Me.btnOK.TabIndex = 8
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'lbInfo1
        '
        Me.lbInfo1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lbInfo1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lbInfo1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbInfo1.Location = New System.Drawing.Point(12, 9)
        Me.lbInfo1.Name = "lbInfo1"
        Me.lbInfo1.Size = New System.Drawing.Size(332, 257)
        Me.lbInfo1.TabIndex = 0
        Me.lbInfo1.Text = resources.GetString("lbInfo1.Text")
        '
        'lbEmail
        '
        Me.lbEmail.AutoSize = True
        Me.lbEmail.Location = New System.Drawing.Point(12, 224)
        Me.lbEmail.Name = "lbEmail"
        Me.lbEmail.Size = New System.Drawing.Size(77, 13)
        Me.lbEmail.TabIndex = 1
        Me.lbEmail.Text = "Email address"
        '
        'lbPassword
        '
        Me.lbPassword.AutoSize = True
        Me.lbPassword.Location = New System.Drawing.Point(12, 268)
        Me.lbPassword.Name = "lbPassword"
        Me.lbPassword.Size = New System.Drawing.Size(169, 13)
        Me.lbPassword.TabIndex = 3
        Me.lbPassword.Text = "Password of QuoMove account"
        '
        'txtEmail
        '
        Me.txtEmail.Location = New System.Drawing.Point(12, 240)
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(332, 21)
        Me.txtEmail.TabIndex = 2
        '
        'txtKey
        '
        Me.txtKey.Enabled = False
        Me.txtKey.Location = New System.Drawing.Point(12, 418)
        Me.txtKey.Name = "txtKey"
        Me.txtKey.Size = New System.Drawing.Size(332, 21)
        Me.txtKey.TabIndex = 7
        Me.txtKey.Visible = False
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(12, 284)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(332, 21)
        Me.txtPassword.TabIndex = 4
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'lbInfo2
        '
        Me.lbInfo2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lbInfo2.ForeColor = System.Drawing.Color.SeaGreen
        Me.lbInfo2.Location = New System.Drawing.Point(12, 442)
        Me.lbInfo2.Name = "lbInfo2"
        Me.lbInfo2.Size = New System.Drawing.Size(332, 20)
        Me.lbInfo2.TabIndex = 7
        Me.lbInfo2.Text = "When you click OK a secure connection will established to activate your license."
        Me.lbInfo2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'linkManualAct
        '
        Me.linkManualAct.ActiveLinkColor = System.Drawing.Color.Black
        Me.linkManualAct.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.linkManualAct.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.linkManualAct.LinkColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.linkManualAct.Location = New System.Drawing.Point(14, 488)
        Me.linkManualAct.Name = "linkManualAct"
        Me.linkManualAct.Size = New System.Drawing.Size(332, 36)
        Me.linkManualAct.TabIndex = 10
        Me.linkManualAct.TabStop = True
        Me.linkManualAct.Text = "By clicking here you can try to activate manually (if OK button doesn't work)"
        Me.linkManualAct.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkActivationCode
        '
        Me.chkActivationCode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.chkActivationCode.Location = New System.Drawing.Point(12, 372)
        Me.chkActivationCode.Name = "chkActivationCode"
        Me.chkActivationCode.Size = New System.Drawing.Size(332, 40)
        Me.chkActivationCode.TabIndex = 6
        Me.chkActivationCode.Text = "I want to manually enter my activation code (otherwise will be taken automatically" & _
    ")"
        Me.chkActivationCode.UseVisualStyleBackColor = True
        Me.chkActivationCode.Visible = False
        '
        'lbFriendlyName
        '
        Me.lbFriendlyName.AutoSize = True
        Me.lbFriendlyName.Location = New System.Drawing.Point(12, 318)
        Me.lbFriendlyName.Name = "lbFriendlyName"
        Me.lbFriendlyName.Size = New System.Drawing.Size(216, 13)
        Me.lbFriendlyName.TabIndex = 11
        Me.lbFriendlyName.Text = "Friendly name (to identify in your account)"
        '
        'txtFriendlyName
        '
        Me.txtFriendlyName.Location = New System.Drawing.Point(12, 334)
        Me.txtFriendlyName.Name = "txtFriendlyName"
        Me.txtFriendlyName.Size = New System.Drawing.Size(332, 21)
        Me.txtFriendlyName.TabIndex = 5
        '
        'frmActivation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(358, 526)
        Me.Controls.Add(Me.txtFriendlyName)
        Me.Controls.Add(Me.lbFriendlyName)
        Me.Controls.Add(Me.chkActivationCode)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.lbPassword)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.txtEmail)
        Me.Controls.Add(Me.txtKey)
        Me.Controls.Add(Me.lbEmail)
        Me.Controls.Add(Me.lbInfo1)
        Me.Controls.Add(Me.lbInfo2)
        Me.Controls.Add(Me.linkManualAct)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmActivation"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Product Activation"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lbInfo1 As System.Windows.Forms.Label
    Friend WithEvents lbEmail As System.Windows.Forms.Label
    Friend WithEvents lbPassword As System.Windows.Forms.Label
    Friend WithEvents txtEmail As System.Windows.Forms.TextBox
    Friend WithEvents txtKey As System.Windows.Forms.TextBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents lbInfo2 As System.Windows.Forms.Label
    Friend WithEvents linkManualAct As System.Windows.Forms.LinkLabel
    Friend WithEvents chkActivationCode As System.Windows.Forms.CheckBox
    Friend WithEvents lbFriendlyName As System.Windows.Forms.Label
    Friend WithEvents txtFriendlyName As System.Windows.Forms.TextBox
End Class
