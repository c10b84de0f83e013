<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBrightness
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
        Me.lbB = New System.Windows.Forms.Label()
        Me.lbD = New System.Windows.Forms.Label()
        Me.lbN = New System.Windows.Forms.Label()
        Me.trkBright = New System.Windows.Forms.TrackBar()
        Me.ttMain = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.trkBright, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lbB
        '
        Me.lbB.AutoSize = True
        Me.lbB.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lbB.Location = New System.Drawing.Point(161, 39)
        Me.lbB.Name = "lbB"
        Me.lbB.Size = New System.Drawing.Size(35, 13)
        Me.lbB.TabIndex = 3
        Me.lbB.Text = "Bright"
        '
        'lbD
        '
        Me.lbD.AutoSize = True
        Me.lbD.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lbD.Location = New System.Drawing.Point(12, 39)
        Me.lbD.Name = "lbD"
        Me.lbD.Size = New System.Drawing.Size(29, 13)
        Me.lbD.TabIndex = 1
        Me.lbD.Text = "Dark"
        '
        'lbN
        '
        Me.lbN.AutoSize = True
        Me.lbN.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lbN.Location = New System.Drawing.Point(84, 39)
        Me.lbN.Name = "lbN"
        Me.lbN.Size = New System.Drawing.Size(40, 13)
        Me.lbN.TabIndex = 2
        Me.lbN.Text = "Normal"
        '
        'trkBright
        '
        Me.trkBright.AutoSize = False
        Me.trkBright.LargeChange = 20
        Me.trkBright.Location = New System.Drawing.Point(12, 12)
        Me.trkBright.Maximum = 200
        Me.trkBright.Minimum = -200
        Me.trkBright.Name = "trkBright"
        Me.trkBright.Size = New System.Drawing.Size(184, 21)
        Me.trkBright.SmallChange = 10
        Me.trkBright.TabIndex = 0
        Me.trkBright.TickFrequency = 20
        '
        'ttMain
        '
        Me.ttMain.AutomaticDelay = 200
        Me.ttMain.AutoPopDelay = 7000
        Me.ttMain.InitialDelay = 200
        Me.ttMain.ReshowDelay = 40
        '
        'frmBrightness
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(210, 63)
        Me.ControlBox = False
        Me.Controls.Add(Me.lbB)
        Me.Controls.Add(Me.lbD)
        Me.Controls.Add(Me.lbN)
        Me.Controls.Add(Me.trkBright)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBrightness"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Brightness"
        CType(Me.trkBright, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lbB As System.Windows.Forms.Label
    Friend WithEvents lbD As System.Windows.Forms.Label
    Friend WithEvents lbN As System.Windows.Forms.Label
    Friend WithEvents trkBright As System.Windows.Forms.TrackBar
    Friend WithEvents ttMain As System.Windows.Forms.ToolTip
End Class
