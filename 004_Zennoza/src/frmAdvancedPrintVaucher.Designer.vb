<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmAdvancedPrintVaucher
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAdvancedPrintVaucher))
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.lbInfo1 = New System.Windows.Forms.Label()
        Me.lbInfo2 = New System.Windows.Forms.Label()
        Me.txtVaucher = New System.Windows.Forms.TextBox()
        Me.linkEShop = New System.Windows.Forms.LinkLabel()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel.Location = New System.Drawing.Point(378, 174)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 24)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOK.Location = New System.Drawing.Point(12, 174)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(74, 24)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'lbInfo1
        '
        Me.lbInfo1.Location = New System.Drawing.Point(12, 9)
        Me.lbInfo1.Name = "lbInfo1"
        Me.lbInfo1.Size = New System.Drawing.Size(440, 99)
        Me.lbInfo1.TabIndex = 0
        Me.lbInfo1.Text = resources.GetString("lbInfo1.Text")
        '
        'lbInfo2
        '
        Me.lbInfo2.AutoSize = True
        Me.lbInfo2.Location = New System.Drawing.Point(12, 114)
        Me.lbInfo2.Name = "lbInfo2"
        Me.lbInfo2.Size = New System.Drawing.Size(314, 13)
        Me.lbInfo2.TabIndex = 1
        Me.lbInfo2.Text = "Voucher code"
        '
        'txtVaucher
        '
        Me.txtVaucher.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtVaucher.Location = New System.Drawing.Point(142, 134)
        Me.txtVaucher.Name = "txtVaucher"
        Me.txtVaucher.Size = New System.Drawing.Size(180, 30)
        Me.txtVaucher.TabIndex = 2
        Me.txtVaucher.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'linkEShop
        '
        Me.linkEShop.ActiveLinkColor = System.Drawing.Color.Black
        Me.linkEShop.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.linkEShop.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.linkEShop.LinkColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.linkEShop.Location = New System.Drawing.Point(92, 175)
        Me.linkEShop.Name = "linkEShop"
        Me.linkEShop.Size = New System.Drawing.Size(280, 23)
        Me.linkEShop.TabIndex = 5
        Me.linkEShop.TabStop = True
        Me.linkEShop.Text = "E-shop"
        Me.linkEShop.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmAdvancedPrintVaucher
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(464, 210)
        Me.Controls.Add(Me.linkEShop)
        Me.Controls.Add(Me.txtVaucher)
        Me.Controls.Add(Me.lbInfo2)
        Me.Controls.Add(Me.lbInfo1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAdvancedPrintVaucher"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Voucher"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lbInfo1 As System.Windows.Forms.Label
    Friend WithEvents lbInfo2 As System.Windows.Forms.Label
    Friend WithEvents txtVaucher As System.Windows.Forms.TextBox
    Friend WithEvents linkEShop As System.Windows.Forms.LinkLabel
End Class
