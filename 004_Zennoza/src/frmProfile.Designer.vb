<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProfile
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents sbarProfile As Crownwood.DotNetMagic.Controls.StatusBarControl
    Friend WithEvents toolProfile As Crownwood.DotNetMagic.Controls.ToolControl
    Friend WithEvents btnPrint As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents btnSave As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents scProfile As System.Windows.Forms.SplitContainer
    Friend WithEvents picProfile As System.Windows.Forms.PictureBox
    Friend WithEvents picProfileRT As System.Windows.Forms.PictureBox
    Friend WithEvents sbarMouseX As Crownwood.DotNetMagic.Controls.StatusPanel
    Friend WithEvents sbarMouseY As Crownwood.DotNetMagic.Controls.StatusPanel
    Friend WithEvents btnSettings As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents btnProfileRT As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents sbarActiveProfile As Crownwood.DotNetMagic.Controls.StatusPanel
    Friend WithEvents ttMain As System.Windows.Forms.ToolTip
    Friend WithEvents tabProfile As Crownwood.DotNetMagic.Controls.TabControl
    Friend WithEvents tabRTProfile As Crownwood.DotNetMagic.Controls.TabPage
    Friend WithEvents tabSummary As Crownwood.DotNetMagic.Controls.TabPage
    Friend WithEvents wbSummary As System.Windows.Forms.WebBrowser
    Friend WithEvents btnClearProfile As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents SeparatorCommand1 As Crownwood.DotNetMagic.Controls.Command.SeparatorCommand
    Friend WithEvents SeparatorCommand2 As Crownwood.DotNetMagic.Controls.Command.SeparatorCommand
    Friend WithEvents SeparatorCommand3 As Crownwood.DotNetMagic.Controls.Command.SeparatorCommand
    Friend WithEvents SeparatorCommand4 As Crownwood.DotNetMagic.Controls.Command.SeparatorCommand
    Friend WithEvents SeparatorCommand5 As Crownwood.DotNetMagic.Controls.Command.SeparatorCommand
    Friend WithEvents sbarMouseZoneX As Crownwood.DotNetMagic.Controls.StatusPanel
    Friend WithEvents sbarMouseZoneY As Crownwood.DotNetMagic.Controls.StatusPanel
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProfile))
        Me.sbarProfile = New Crownwood.DotNetMagic.Controls.StatusBarControl
        Me.sbarActiveProfile = New Crownwood.DotNetMagic.Controls.StatusPanel
        Me.sbarMouseX = New Crownwood.DotNetMagic.Controls.StatusPanel
        Me.sbarMouseY = New Crownwood.DotNetMagic.Controls.StatusPanel
        Me.sbarMouseZoneX = New Crownwood.DotNetMagic.Controls.StatusPanel
        Me.sbarMouseZoneY = New Crownwood.DotNetMagic.Controls.StatusPanel
        Me.toolProfile = New Crownwood.DotNetMagic.Controls.ToolControl
        Me.btnSave = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand
        Me.SeparatorCommand1 = New Crownwood.DotNetMagic.Controls.Command.SeparatorCommand
        Me.btnPrint = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand
        Me.SeparatorCommand2 = New Crownwood.DotNetMagic.Controls.Command.SeparatorCommand
        Me.btnClearProfile = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand
        Me.SeparatorCommand3 = New Crownwood.DotNetMagic.Controls.Command.SeparatorCommand
        Me.btnSettings = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand
        Me.SeparatorCommand4 = New Crownwood.DotNetMagic.Controls.Command.SeparatorCommand
        Me.btnProfileRT = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand
        Me.SeparatorCommand5 = New Crownwood.DotNetMagic.Controls.Command.SeparatorCommand
        Me.scProfile = New System.Windows.Forms.SplitContainer
        Me.picProfile = New System.Windows.Forms.PictureBox
        Me.tabProfile = New Crownwood.DotNetMagic.Controls.TabControl
        Me.tabRTProfile = New Crownwood.DotNetMagic.Controls.TabPage
        Me.picProfileRT = New System.Windows.Forms.PictureBox
        Me.tabSummary = New Crownwood.DotNetMagic.Controls.TabPage
        Me.wbSummary = New System.Windows.Forms.WebBrowser
        Me.ttMain = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.toolProfile, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scProfile.Panel1.SuspendLayout()
        Me.scProfile.Panel2.SuspendLayout()
        Me.scProfile.SuspendLayout()
        CType(Me.picProfile, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabProfile.SuspendLayout()
        Me.tabRTProfile.SuspendLayout()
        CType(Me.picProfileRT, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabSummary.SuspendLayout()
        Me.SuspendLayout()
        '
        'sbarProfile
        '
        Me.sbarProfile.Location = New System.Drawing.Point(0, 234)
        Me.sbarProfile.Name = "sbarProfile"
        Me.sbarProfile.Size = New System.Drawing.Size(864, 22)
        Me.sbarProfile.SizingGrip = False
        Me.sbarProfile.StatusPanels.AddRange(New Crownwood.DotNetMagic.Controls.StatusPanel() {Me.sbarActiveProfile, Me.sbarMouseX, Me.sbarMouseY, Me.sbarMouseZoneX, Me.sbarMouseZoneY})
        Me.sbarProfile.Style = Crownwood.DotNetMagic.Common.VisualStyle.IDE2005
        Me.sbarProfile.TabIndex = 3
        '
        'sbarActiveProfile
        '
        Me.sbarActiveProfile.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.sbarActiveProfile.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.sbarActiveProfile.Location = New System.Drawing.Point(2, 2)
        Me.sbarActiveProfile.Name = "sbarActiveProfile"
        Me.sbarActiveProfile.RequestedWidth = 200
        Me.sbarActiveProfile.Size = New System.Drawing.Size(200, 16)
        Me.sbarActiveProfile.TabIndex = 0
        '
        'sbarMouseX
        '
        Me.sbarMouseX.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.sbarMouseX.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.sbarMouseX.Location = New System.Drawing.Point(2, 2)
        Me.sbarMouseX.Name = "sbarMouseX"
        Me.sbarMouseX.Size = New System.Drawing.Size(100, 16)
        Me.sbarMouseX.TabIndex = 0
        '
        'sbarMouseY
        '
        Me.sbarMouseY.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.sbarMouseY.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.sbarMouseY.Location = New System.Drawing.Point(2, 2)
        Me.sbarMouseY.Name = "sbarMouseY"
        Me.sbarMouseY.Size = New System.Drawing.Size(100, 16)
        Me.sbarMouseY.TabIndex = 0
        '
        'sbarMouseZoneX
        '
        Me.sbarMouseZoneX.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.sbarMouseZoneX.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.sbarMouseZoneX.Location = New System.Drawing.Point(2, 2)
        Me.sbarMouseZoneX.Name = "sbarMouseZoneX"
        Me.sbarMouseZoneX.Size = New System.Drawing.Size(100, 16)
        Me.sbarMouseZoneX.TabIndex = 0
        '
        'sbarMouseZoneY
        '
        Me.sbarMouseZoneY.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.sbarMouseZoneY.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.sbarMouseZoneY.Location = New System.Drawing.Point(2, 2)
        Me.sbarMouseZoneY.Name = "sbarMouseZoneY"
        Me.sbarMouseZoneY.Size = New System.Drawing.Size(100, 16)
        Me.sbarMouseZoneY.TabIndex = 0
        '
        'toolProfile
        '
        Me.toolProfile.Commands.AddRange(New Crownwood.DotNetMagic.Controls.Command.CommandBase() {Me.btnSave, Me.SeparatorCommand1, Me.btnPrint, Me.SeparatorCommand2, Me.btnClearProfile, Me.SeparatorCommand3, Me.btnSettings, Me.SeparatorCommand4, Me.btnProfileRT, Me.SeparatorCommand5})
        Me.toolProfile.Location = New System.Drawing.Point(0, 0)
        Me.toolProfile.Name = "toolProfile"
        Me.toolProfile.Size = New System.Drawing.Size(864, 34)
        Me.toolProfile.Style = Crownwood.DotNetMagic.Common.VisualStyle.IDE2005
        Me.toolProfile.TabIndex = 2
        '
        'btnSave
        '
        Me.btnSave.Image = CType(resources.GetObject("btnSave.Image"), System.Drawing.Image)
        Me.btnSave.Tag = Nothing
        Me.btnSave.Text = ""
        Me.btnSave.Tooltip = "Snimi sliku profila"
        '
        'SeparatorCommand1
        '
        Me.SeparatorCommand1.Tag = Nothing
        '
        'btnPrint
        '
        Me.btnPrint.Image = CType(resources.GetObject("btnPrint.Image"), System.Drawing.Image)
        Me.btnPrint.Tag = Nothing
        Me.btnPrint.Text = ""
        Me.btnPrint.Tooltip = "Ispisi profil"
        '
        'SeparatorCommand2
        '
        Me.SeparatorCommand2.Tag = Nothing
        '
        'btnClearProfile
        '
        Me.btnClearProfile.Image = CType(resources.GetObject("btnClearProfile.Image"), System.Drawing.Image)
        Me.btnClearProfile.Tag = Nothing
        Me.btnClearProfile.Text = ""
        Me.btnClearProfile.Tooltip = "Obrisi profil"
        '
        'SeparatorCommand3
        '
        Me.SeparatorCommand3.Tag = Nothing
        '
        'btnSettings
        '
        Me.btnSettings.Image = CType(resources.GetObject("btnSettings.Image"), System.Drawing.Image)
        Me.btnSettings.Tag = Nothing
        Me.btnSettings.Text = ""
        Me.btnSettings.Tooltip = "Postavke profila"
        '
        'SeparatorCommand4
        '
        Me.SeparatorCommand4.Tag = Nothing
        '
        'btnProfileRT
        '
        Me.btnProfileRT.ButtonStyle = Crownwood.DotNetMagic.Common.ButtonStyle.PushButton
        Me.btnProfileRT.Image = CType(resources.GetObject("btnProfileRT.Image"), System.Drawing.Image)
        Me.btnProfileRT.Pushed = True
        Me.btnProfileRT.Tag = Nothing
        Me.btnProfileRT.Text = ""
        Me.btnProfileRT.Tooltip = "Profil u realnom vremenu"
        '
        'SeparatorCommand5
        '
        Me.SeparatorCommand5.Tag = Nothing
        '
        'scProfile
        '
        Me.scProfile.AllowDrop = True
        Me.scProfile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scProfile.Location = New System.Drawing.Point(0, 34)
        Me.scProfile.Name = "scProfile"
        '
        'scProfile.Panel1
        '
        Me.scProfile.Panel1.Controls.Add(Me.picProfile)
        '
        'scProfile.Panel2
        '
        Me.scProfile.Panel2.Controls.Add(Me.tabProfile)
        Me.scProfile.Size = New System.Drawing.Size(864, 200)
        Me.scProfile.SplitterDistance = 516
        Me.scProfile.TabIndex = 4
        '
        'picProfile
        '
        Me.picProfile.BackColor = System.Drawing.Color.White
        Me.picProfile.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picProfile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picProfile.Location = New System.Drawing.Point(0, 0)
        Me.picProfile.Name = "picProfile"
        Me.picProfile.Size = New System.Drawing.Size(516, 200)
        Me.picProfile.TabIndex = 0
        Me.picProfile.TabStop = False
        '
        'tabProfile
        '
        Me.tabProfile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabProfile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.tabProfile.Location = New System.Drawing.Point(0, 0)
        Me.tabProfile.Name = "tabProfile"
        Me.tabProfile.OfficeDockSides = False
        Me.tabProfile.PositionTop = True
        Me.tabProfile.SelectedIndex = 1
        Me.tabProfile.ShowDropSelect = False
        Me.tabProfile.Size = New System.Drawing.Size(344, 200)
        Me.tabProfile.Style = Crownwood.DotNetMagic.Common.VisualStyle.IDE2005
        Me.tabProfile.TabIndex = 0
        Me.tabProfile.TabPages.AddRange(New Crownwood.DotNetMagic.Controls.TabPage() {Me.tabRTProfile, Me.tabSummary})
        Me.tabProfile.TextTips = True
        '
        'tabRTProfile
        '
        Me.tabRTProfile.Controls.Add(Me.picProfileRT)
        Me.tabRTProfile.InactiveBackColor = System.Drawing.Color.Empty
        Me.tabRTProfile.InactiveTextBackColor = System.Drawing.Color.Empty
        Me.tabRTProfile.InactiveTextColor = System.Drawing.Color.Empty
        Me.tabRTProfile.Location = New System.Drawing.Point(1, 26)
        Me.tabRTProfile.Name = "tabRTProfile"
        Me.tabRTProfile.SelectBackColor = System.Drawing.Color.Empty
        Me.tabRTProfile.Selected = False
        Me.tabRTProfile.SelectTextBackColor = System.Drawing.Color.Empty
        Me.tabRTProfile.SelectTextColor = System.Drawing.Color.Empty
        Me.tabRTProfile.Size = New System.Drawing.Size(342, 173)
        Me.tabRTProfile.TabIndex = 4
        Me.tabRTProfile.Title = "RT p"
        Me.tabRTProfile.ToolTip = ""
        '
        'picProfileRT
        '
        Me.picProfileRT.BackColor = System.Drawing.Color.White
        Me.picProfileRT.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picProfileRT.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picProfileRT.Location = New System.Drawing.Point(0, 0)
        Me.picProfileRT.Name = "picProfileRT"
        Me.picProfileRT.Size = New System.Drawing.Size(342, 173)
        Me.picProfileRT.TabIndex = 1
        Me.picProfileRT.TabStop = False
        '
        'tabSummary
        '
        Me.tabSummary.Controls.Add(Me.wbSummary)
        Me.tabSummary.InactiveBackColor = System.Drawing.Color.Empty
        Me.tabSummary.InactiveTextBackColor = System.Drawing.Color.Empty
        Me.tabSummary.InactiveTextColor = System.Drawing.Color.Empty
        Me.tabSummary.Location = New System.Drawing.Point(1, 26)
        Me.tabSummary.Name = "tabSummary"
        Me.tabSummary.SelectBackColor = System.Drawing.Color.Empty
        Me.tabSummary.SelectTextBackColor = System.Drawing.Color.Empty
        Me.tabSummary.SelectTextColor = System.Drawing.Color.Empty
        Me.tabSummary.Size = New System.Drawing.Size(342, 173)
        Me.tabSummary.TabIndex = 5
        Me.tabSummary.Title = "Sa"
        Me.tabSummary.ToolTip = ""
        '
        'wbSummary
        '
        Me.wbSummary.AllowWebBrowserDrop = False
        Me.wbSummary.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wbSummary.IsWebBrowserContextMenuEnabled = False
        Me.wbSummary.Location = New System.Drawing.Point(0, 0)
        Me.wbSummary.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wbSummary.Name = "wbSummary"
        Me.wbSummary.Size = New System.Drawing.Size(342, 173)
        Me.wbSummary.TabIndex = 0
        Me.wbSummary.WebBrowserShortcutsEnabled = False
        '
        'ttMain
        '
        Me.ttMain.AutoPopDelay = 7000
        Me.ttMain.InitialDelay = 200
        Me.ttMain.ReshowDelay = 100
        '
        'frmProfile
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(864, 256)
        Me.Controls.Add(Me.scProfile)
        Me.Controls.Add(Me.sbarProfile)
        Me.Controls.Add(Me.toolProfile)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmProfile"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Profil"
        CType(Me.toolProfile, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scProfile.Panel1.ResumeLayout(False)
        Me.scProfile.Panel2.ResumeLayout(False)
        Me.scProfile.ResumeLayout(False)
        CType(Me.picProfile, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabProfile.ResumeLayout(False)
        Me.tabRTProfile.ResumeLayout(False)
        CType(Me.picProfileRT, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabSummary.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
