<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDatabaseProject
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDatabaseProject))
        Me.chkVisible = New System.Windows.Forms.CheckBox()
        Me.lbInfo = New System.Windows.Forms.Label()
        Me.lbUrl = New System.Windows.Forms.LinkLabel()
        Me.btnShowInGoogleEarth = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'chkVisible
        '
        Me.chkVisible.AutoSize = True
        Me.chkVisible.Checked = True
        Me.chkVisible.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkVisible.Location = New System.Drawing.Point(15, 104)
        Me.chkVisible.Name = "chkVisible"
        Me.chkVisible.Size = New System.Drawing.Size(93, 17)
        Me.chkVisible.TabIndex = 2
        Me.chkVisible.Text = "Show objects"
        Me.chkVisible.UseVisualStyleBackColor = True
        '
        'lbInfo
        '
        Me.lbInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbInfo.Location = New System.Drawing.Point(12, 9)
        Me.lbInfo.Name = "lbInfo"
        Me.lbInfo.Size = New System.Drawing.Size(296, 69)
        Me.lbInfo.TabIndex = 0
        Me.lbInfo.Text = "Info:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'lbUrl
        '
        Me.lbUrl.AutoSize = True
        Me.lbUrl.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lbUrl.Location = New System.Drawing.Point(12, 82)
        Me.lbUrl.Name = "lbUrl"
        Me.lbUrl.Size = New System.Drawing.Size(29, 13)
        Me.lbUrl.TabIndex = 1
        Me.lbUrl.TabStop = True
        Me.lbUrl.Text = "Url:"
        '
        'btnShowInGoogleEarth
        '
        Me.btnShowInGoogleEarth.Location = New System.Drawing.Point(155, 98)
        Me.btnShowInGoogleEarth.Name = "btnShowInGoogleEarth"
        Me.btnShowInGoogleEarth.Size = New System.Drawing.Size(153, 23)
        Me.btnShowInGoogleEarth.TabIndex = 3
        Me.btnShowInGoogleEarth.Text = "Show in Google Earth"
        Me.btnShowInGoogleEarth.UseVisualStyleBackColor = True
        '
        'frmDatabaseProject
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(320, 130)
        Me.Controls.Add(Me.btnShowInGoogleEarth)
        Me.Controls.Add(Me.lbUrl)
        Me.Controls.Add(Me.lbInfo)
        Me.Controls.Add(Me.chkVisible)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmDatabaseProject"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "frmDatabaseProject"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkVisible As System.Windows.Forms.CheckBox
    Friend WithEvents lbInfo As System.Windows.Forms.Label
    Friend WithEvents lbUrl As System.Windows.Forms.LinkLabel
    Friend WithEvents btnShowInGoogleEarth As System.Windows.Forms.Button
End Class
