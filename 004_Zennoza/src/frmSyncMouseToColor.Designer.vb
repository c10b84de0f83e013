<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSyncMouseToColor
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
        Me.components = New System.ComponentModel.Container()
        Me.numMinH = New System.Windows.Forms.NumericUpDown()
        Me.numMaxH = New System.Windows.Forms.NumericUpDown()
        Me.lbMinCap = New System.Windows.Forms.Label()
        Me.lbMaxCap = New System.Windows.Forms.Label()
        Me.lbPreview = New System.Windows.Forms.Label()
        Me.lbPreviewCap = New System.Windows.Forms.Label()
        Me.ttMain = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnPickColor = New System.Windows.Forms.Button()
        Me.rbHue = New System.Windows.Forms.RadioButton()
        Me.rbBlack = New System.Windows.Forms.RadioButton()
        Me.rbWhite = New System.Windows.Forms.RadioButton()
        Me.lbColor = New System.Windows.Forms.Label()
        CType(Me.numMinH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMaxH, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'numMinH
        '
        Me.numMinH.Location = New System.Drawing.Point(99, 25)
        Me.numMinH.Maximum = New Decimal(New Integer() {360, 0, 0, 0})
        Me.numMinH.Name = "numMinH"
        Me.numMinH.Size = New System.Drawing.Size(40, 21)
        Me.numMinH.TabIndex = 4
        '
        'numMaxH
        '
        Me.numMaxH.Location = New System.Drawing.Point(145, 25)
        Me.numMaxH.Maximum = New Decimal(New Integer() {360, 0, 0, 0})
        Me.numMaxH.Name = "numMaxH"
        Me.numMaxH.Size = New System.Drawing.Size(40, 21)
        Me.numMaxH.TabIndex = 5
        '
        'lbMinCap
        '
        Me.lbMinCap.AutoSize = True
        Me.lbMinCap.Location = New System.Drawing.Point(96, 9)
        Me.lbMinCap.Name = "lbMinCap"
        Me.lbMinCap.Size = New System.Drawing.Size(23, 13)
        Me.lbMinCap.TabIndex = 0
        Me.lbMinCap.Text = "Min"
        '
        'lbMaxCap
        '
        Me.lbMaxCap.AutoSize = True
        Me.lbMaxCap.Location = New System.Drawing.Point(142, 9)
        Me.lbMaxCap.Name = "lbMaxCap"
        Me.lbMaxCap.Size = New System.Drawing.Size(27, 13)
        Me.lbMaxCap.TabIndex = 1
        Me.lbMaxCap.Text = "Max"
        '
        'lbPreview
        '
        Me.lbPreview.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbPreview.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbPreview.Location = New System.Drawing.Point(191, 25)
        Me.lbPreview.Name = "lbPreview"
        Me.lbPreview.Size = New System.Drawing.Size(92, 21)
        Me.lbPreview.TabIndex = 6
        '
        'lbPreviewCap
        '
        Me.lbPreviewCap.AutoSize = True
        Me.lbPreviewCap.Location = New System.Drawing.Point(188, 9)
        Me.lbPreviewCap.Name = "lbPreviewCap"
        Me.lbPreviewCap.Size = New System.Drawing.Size(45, 13)
        Me.lbPreviewCap.TabIndex = 2
        Me.lbPreviewCap.Text = "Preview"
        '
        'ttMain
        '
        Me.ttMain.AutomaticDelay = 200
        Me.ttMain.AutoPopDelay = 7000
        Me.ttMain.InitialDelay = 200
        Me.ttMain.ReshowDelay = 40
        '
        'btnPickColor
        '
        Me.btnPickColor.Location = New System.Drawing.Point(146, 64)
        Me.btnPickColor.Name = "btnPickColor"
        Me.btnPickColor.Size = New System.Drawing.Size(137, 24)
        Me.btnPickColor.TabIndex = 10
        Me.btnPickColor.Text = "Pick Color from Map"
        Me.btnPickColor.UseVisualStyleBackColor = True
        '
        'rbHue
        '
        Me.rbHue.AutoSize = True
        Me.rbHue.Checked = True
        Me.rbHue.Location = New System.Drawing.Point(12, 25)
        Me.rbHue.Name = "rbHue"
        Me.rbHue.Size = New System.Drawing.Size(80, 17)
        Me.rbHue.TabIndex = 3
        Me.rbHue.TabStop = True
        Me.rbHue.Text = "Hue Range"
        Me.rbHue.UseVisualStyleBackColor = True
        '
        'rbBlack
        '
        Me.rbBlack.AutoSize = True
        Me.rbBlack.Location = New System.Drawing.Point(12, 48)
        Me.rbBlack.Name = "rbBlack"
        Me.rbBlack.Size = New System.Drawing.Size(49, 17)
        Me.rbBlack.TabIndex = 7
        Me.rbBlack.Text = "Black"
        Me.rbBlack.UseVisualStyleBackColor = True
        '
        'rbWhite
        '
        Me.rbWhite.AutoSize = True
        Me.rbWhite.Location = New System.Drawing.Point(12, 71)
        Me.rbWhite.Name = "rbWhite"
        Me.rbWhite.Size = New System.Drawing.Size(53, 17)
        Me.rbWhite.TabIndex = 8
        Me.rbWhite.Text = "White"
        Me.rbWhite.UseVisualStyleBackColor = True
        '
        'lbColor
        '
        Me.lbColor.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbColor.Location = New System.Drawing.Point(99, 64)
        Me.lbColor.Name = "lbColor"
        Me.lbColor.Size = New System.Drawing.Size(40, 24)
        Me.lbColor.TabIndex = 9
        '
        'frmSyncMouseToColor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(295, 100)
        Me.Controls.Add(Me.lbColor)
        Me.Controls.Add(Me.rbWhite)
        Me.Controls.Add(Me.rbBlack)
        Me.Controls.Add(Me.rbHue)
        Me.Controls.Add(Me.btnPickColor)
        Me.Controls.Add(Me.lbPreviewCap)
        Me.Controls.Add(Me.lbPreview)
        Me.Controls.Add(Me.lbMaxCap)
        Me.Controls.Add(Me.lbMinCap)
        Me.Controls.Add(Me.numMaxH)
        Me.Controls.Add(Me.numMinH)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSyncMouseToColor"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Sync Mouse to Color"
        CType(Me.numMinH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMaxH, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents numMinH As System.Windows.Forms.NumericUpDown
    Friend WithEvents numMaxH As System.Windows.Forms.NumericUpDown
    Friend WithEvents lbMinCap As System.Windows.Forms.Label
    Friend WithEvents lbMaxCap As System.Windows.Forms.Label
    Friend WithEvents lbPreview As System.Windows.Forms.Label
    Friend WithEvents lbPreviewCap As System.Windows.Forms.Label
    Friend WithEvents ttMain As System.Windows.Forms.ToolTip
    Friend WithEvents btnPickColor As System.Windows.Forms.Button
    Friend WithEvents rbHue As System.Windows.Forms.RadioButton
    Friend WithEvents rbBlack As System.Windows.Forms.RadioButton
    Friend WithEvents rbWhite As System.Windows.Forms.RadioButton
    Friend WithEvents lbColor As System.Windows.Forms.Label
End Class
