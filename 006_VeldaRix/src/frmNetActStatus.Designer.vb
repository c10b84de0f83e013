<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNetActStatus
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNetActStatus))
        Me.lbInfo = New System.Windows.Forms.Label()
        Me.lbLogo = New System.Windows.Forms.Label()
        Me.lbBgnd = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lbInfo
        '
        Me.lbInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lbInfo.Location = New System.Drawing.Point(12, 159)
        Me.lbInfo.Name = "lbInfo"
        Me.lbInfo.Size = New System.Drawing.Size(216, 31)
        Me.lbInfo.TabIndex = 0
        Me.lbInfo.Text = "Bitte warten..."
        Me.lbInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbLogo
        '
        Me.lbLogo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbLogo.Image = CType(resources.GetObject("lbLogo.Image"), System.Drawing.Image)
        Me.lbLogo.Location = New System.Drawing.Point(7, 4)
        Me.lbLogo.Name = "lbLogo"
        Me.lbLogo.Size = New System.Drawing.Size(226, 156)
        Me.lbLogo.TabIndex = 1
        '
        'lbBgnd
        '
        Me.lbBgnd.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbBgnd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbBgnd.Location = New System.Drawing.Point(0, 0)
        Me.lbBgnd.Name = "lbBgnd"
        Me.lbBgnd.Size = New System.Drawing.Size(240, 200)
        Me.lbBgnd.TabIndex = 0
        '
        'frmNetActStatus
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(240, 200)
        Me.ControlBox = False
        Me.Controls.Add(Me.lbLogo)
        Me.Controls.Add(Me.lbInfo)
        Me.Controls.Add(Me.lbBgnd)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Sylfaen", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmNetActStatus"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lbInfo As System.Windows.Forms.Label
    Friend WithEvents lbLogo As System.Windows.Forms.Label
    Friend WithEvents lbBgnd As System.Windows.Forms.Label


End Class
