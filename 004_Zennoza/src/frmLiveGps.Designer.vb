<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLiveGps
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLiveGps))
        Me.tmrGps = New System.Windows.Forms.Timer(Me.components)
        Me.toolLiveGps = New Crownwood.DotNetMagic.Controls.ToolControl()
        Me.btnStartStop = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.SeparatorCommand1 = New Crownwood.DotNetMagic.Controls.Command.SeparatorCommand()
        Me.btnSettings = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.SeparatorCommand2 = New Crownwood.DotNetMagic.Controls.Command.SeparatorCommand()
        Me.sbarLiveGps = New Crownwood.DotNetMagic.Controls.StatusBarControl()
        Me.sbarInfo = New Crownwood.DotNetMagic.Controls.StatusPanel()
        Me.ttMain = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.toolLiveGps, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tmrGps
        '
        Me.tmrGps.Interval = 2000
        '
        'toolLiveGps
        '
        Me.toolLiveGps.Commands.AddRange(New Crownwood.DotNetMagic.Controls.Command.CommandBase() {Me.btnStartStop, Me.SeparatorCommand1, Me.btnSettings, Me.SeparatorCommand2})
        Me.toolLiveGps.Location = New System.Drawing.Point(0, 0)
        Me.toolLiveGps.Name = "toolLiveGps"
        Me.toolLiveGps.Size = New System.Drawing.Size(234, 34)
        Me.toolLiveGps.Style = Crownwood.DotNetMagic.Common.VisualStyle.Office2007Blue
        Me.toolLiveGps.TabIndex = 0
        '
        'btnStartStop
        '
        Me.btnStartStop.Image = CType(resources.GetObject("btnStartStop.Image"), System.Drawing.Image)
        Me.btnStartStop.Tag = Nothing
        Me.btnStartStop.Text = "&Start"
        '
        'SeparatorCommand1
        '
        Me.SeparatorCommand1.Tag = Nothing
        '
        'btnSettings
        '
        Me.btnSettings.Image = CType(resources.GetObject("btnSettings.Image"), System.Drawing.Image)
        Me.btnSettings.Tag = Nothing
        Me.btnSettings.Text = "Se&ttings"
        '
        'SeparatorCommand2
        '
        Me.SeparatorCommand2.Tag = Nothing
        '
        'sbarLiveGps
        '
        Me.sbarLiveGps.Location = New System.Drawing.Point(0, 32)
        Me.sbarLiveGps.Name = "sbarLiveGps"
        Me.sbarLiveGps.Size = New System.Drawing.Size(234, 22)
        Me.sbarLiveGps.SizingGrip = False
        Me.sbarLiveGps.StatusPanels.AddRange(New Crownwood.DotNetMagic.Controls.StatusPanel() {Me.sbarInfo})
        Me.sbarLiveGps.Style = Crownwood.DotNetMagic.Common.VisualStyle.Office2007Blue
        Me.sbarLiveGps.TabIndex = 1
        '
        'sbarInfo
        '
        Me.sbarInfo.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.sbarInfo.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.sbarInfo.AutoSizing = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.sbarInfo.Location = New System.Drawing.Point(2, 2)
        Me.sbarInfo.Name = "sbarInfo"
        Me.sbarInfo.Size = New System.Drawing.Size(111, 16)
        Me.sbarInfo.TabIndex = 0
        '
        'ttMain
        '
        Me.ttMain.AutoPopDelay = 7000
        Me.ttMain.InitialDelay = 200
        Me.ttMain.ReshowDelay = 100
        '
        'frmLiveGps
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(234, 54)
        Me.Controls.Add(Me.sbarLiveGps)
        Me.Controls.Add(Me.toolLiveGps)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmLiveGps"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Live GPS"
        CType(Me.toolLiveGps, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tmrGps As System.Windows.Forms.Timer
    Friend WithEvents toolLiveGps As Crownwood.DotNetMagic.Controls.ToolControl
    Friend WithEvents btnStartStop As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents btnSettings As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents sbarLiveGps As Crownwood.DotNetMagic.Controls.StatusBarControl
    Friend WithEvents sbarInfo As Crownwood.DotNetMagic.Controls.StatusPanel
    Friend WithEvents SeparatorCommand1 As Crownwood.DotNetMagic.Controls.Command.SeparatorCommand
    Friend WithEvents SeparatorCommand2 As Crownwood.DotNetMagic.Controls.Command.SeparatorCommand
    Friend WithEvents ttMain As System.Windows.Forms.ToolTip
End Class
