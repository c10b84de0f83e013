<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmManualAct
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmManualAct))
        Me.btnCreate = New System.Windows.Forms.Button()
        Me.btnImportAct = New System.Windows.Forms.Button()
        Me.lbInfo1 = New System.Windows.Forms.Label()
        Me.lbInfo2 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btnCreate
        '
        Me.btnCreate.Location = New System.Drawing.Point(12, 91)
        Me.btnCreate.Name = "btnCreate"
        Me.btnCreate.Size = New System.Drawing.Size(237, 28)
        Me.btnCreate.TabIndex = 1
        Me.btnCreate.Text = "create activation request"
        Me.btnCreate.UseVisualStyleBackColor = True
        '
        'btnImportAct
        '
        Me.btnImportAct.Location = New System.Drawing.Point(12, 218)
        Me.btnImportAct.Name = "btnImportAct"
        Me.btnImportAct.Size = New System.Drawing.Size(237, 28)
        Me.btnImportAct.TabIndex = 3
        Me.btnImportAct.Text = "import activation data"
        Me.btnImportAct.UseVisualStyleBackColor = True
        '
        'lbInfo1
        '
        Me.lbInfo1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbInfo1.Location = New System.Drawing.Point(12, 9)
        Me.lbInfo1.Name = "lbInfo1"
        Me.lbInfo1.Size = New System.Drawing.Size(237, 79)
        Me.lbInfo1.TabIndex = 0
        Me.lbInfo1.Text = "Product not activated. To activate offline please contact support"
        '
        'lbInfo2
        '
        Me.lbInfo2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbInfo2.Location = New System.Drawing.Point(12, 147)
        Me.lbInfo2.Name = "lbInfo2"
        Me.lbInfo2.Size = New System.Drawing.Size(237, 68)
        Me.lbInfo2.TabIndex = 2
        Me.lbInfo2.Text = "Send the activation request file to the support mentioning your OrderId: {0}  "
        '
        'frmManualAct
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(260, 257)
        Me.Controls.Add(Me.btnImportAct)
        Me.Controls.Add(Me.btnCreate)
        Me.Controls.Add(Me.lbInfo1)
        Me.Controls.Add(Me.lbInfo2)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmManualAct"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Activation"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCreate As Button
    Friend WithEvents btnImportAct As Button
    Friend WithEvents lbInfo1 As Label
    Friend WithEvents lbInfo2 As Label
End Class
