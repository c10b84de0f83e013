<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm3DView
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm3DView))
        Me.sbar3D = New Crownwood.DotNetMagic.Controls.StatusBarControl()
        Me.sbarX = New Crownwood.DotNetMagic.Controls.StatusPanel()
        Me.sbarY = New Crownwood.DotNetMagic.Controls.StatusPanel()
        Me.sbarZ = New Crownwood.DotNetMagic.Controls.StatusPanel()
        Me.sbarBearing = New Crownwood.DotNetMagic.Controls.StatusPanel()
        Me.sbarDMT = New Crownwood.DotNetMagic.Controls.StatusPanel()
        Me.tbar3D = New Crownwood.DotNetMagic.Controls.ToolControl()
        Me.btnCreate3DView = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.SeparatorCommand1 = New Crownwood.DotNetMagic.Controls.Command.SeparatorCommand()
        Me.btnResetView = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.SeparatorCommand2 = New Crownwood.DotNetMagic.Controls.Command.SeparatorCommand()
        Me.btnMoveLeft = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.btnMoveRight = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.btnMoveForward = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.btnMoveBackward = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.SeparatorCommand3 = New Crownwood.DotNetMagic.Controls.Command.SeparatorCommand()
        Me.btnRotateLeft = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.btnRotateRight = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.btnRotateUp = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.btnRotateDown = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.SeparatorCommand4 = New Crownwood.DotNetMagic.Controls.Command.SeparatorCommand()
        Me.btnCameraUp = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.btnCameraDown = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.SeparatorCommand5 = New Crownwood.DotNetMagic.Controls.Command.SeparatorCommand()
        Me.btnZoomIn = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.btnZoomOut = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.SeparatorCommand6 = New Crownwood.DotNetMagic.Controls.Command.SeparatorCommand()
        Me.btnSave = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.btnPrint = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.SeparatorCommand7 = New Crownwood.DotNetMagic.Controls.Command.SeparatorCommand()
        Me.btnSettings = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.SeparatorCommand8 = New Crownwood.DotNetMagic.Controls.Command.SeparatorCommand()
        Me.pic3DView = New System.Windows.Forms.PictureBox()
        Me.tmrRender = New System.Windows.Forms.Timer(Me.components)
        Me.ttMain = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.tbar3D, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic3DView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'sbar3D
        '
        Me.sbar3D.Location = New System.Drawing.Point(0, 243)
        Me.sbar3D.Name = "sbar3D"
        Me.sbar3D.Size = New System.Drawing.Size(737, 22)
        Me.sbar3D.StatusPanels.AddRange(New Crownwood.DotNetMagic.Controls.StatusPanel() {Me.sbarX, Me.sbarY, Me.sbarZ, Me.sbarBearing, Me.sbarDMT})
        Me.sbar3D.Style = Crownwood.DotNetMagic.Common.VisualStyle.IDE2005
        Me.sbar3D.TabIndex = 1
        '
        'sbarX
        '
        Me.sbarX.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.sbarX.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.sbarX.Location = New System.Drawing.Point(2, 2)
        Me.sbarX.Name = "sbarX"
        Me.sbarX.RequestedWidth = 120
        Me.sbarX.Size = New System.Drawing.Size(120, 16)
        Me.sbarX.TabIndex = 0
        Me.sbarX.Text = "X"
        '
        'sbarY
        '
        Me.sbarY.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.sbarY.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.sbarY.Location = New System.Drawing.Point(2, 2)
        Me.sbarY.Name = "sbarY"
        Me.sbarY.RequestedWidth = 120
        Me.sbarY.Size = New System.Drawing.Size(120, 16)
        Me.sbarY.TabIndex = 0
        Me.sbarY.Text = "Y"
        '
        'sbarZ
        '
        Me.sbarZ.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.sbarZ.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.sbarZ.Location = New System.Drawing.Point(2, 2)
        Me.sbarZ.Name = "sbarZ"
        Me.sbarZ.Size = New System.Drawing.Size(100, 16)
        Me.sbarZ.TabIndex = 0
        Me.sbarZ.Text = "Z"
        '
        'sbarBearing
        '
        Me.sbarBearing.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.sbarBearing.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.sbarBearing.Location = New System.Drawing.Point(2, 2)
        Me.sbarBearing.Name = "sbarBearing"
        Me.sbarBearing.RequestedWidth = 80
        Me.sbarBearing.Size = New System.Drawing.Size(80, 16)
        Me.sbarBearing.TabIndex = 0
        Me.sbarBearing.Text = "Bearing"
        '
        'sbarDMT
        '
        Me.sbarDMT.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.sbarDMT.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.sbarDMT.Location = New System.Drawing.Point(2, 2)
        Me.sbarDMT.Name = "sbarDMT"
        Me.sbarDMT.RequestedWidth = 200
        Me.sbarDMT.Size = New System.Drawing.Size(200, 16)
        Me.sbarDMT.TabIndex = 0
        Me.sbarDMT.Text = "DMT"
        '
        'tbar3D
        '
        Me.tbar3D.Commands.AddRange(New Crownwood.DotNetMagic.Controls.Command.CommandBase() {Me.btnCreate3DView, Me.SeparatorCommand1, Me.btnResetView, Me.SeparatorCommand2, Me.btnMoveLeft, Me.btnMoveRight, Me.btnMoveForward, Me.btnMoveBackward, Me.SeparatorCommand3, Me.btnRotateLeft, Me.btnRotateRight, Me.btnRotateUp, Me.btnRotateDown, Me.SeparatorCommand4, Me.btnCameraUp, Me.btnCameraDown, Me.SeparatorCommand5, Me.btnZoomIn, Me.btnZoomOut, Me.SeparatorCommand6, Me.btnSave, Me.btnPrint, Me.SeparatorCommand7, Me.btnSettings, Me.SeparatorCommand8})
        Me.tbar3D.Location = New System.Drawing.Point(0, 0)
        Me.tbar3D.Name = "tbar3D"
        Me.tbar3D.Size = New System.Drawing.Size(737, 35)
        Me.tbar3D.Style = Crownwood.DotNetMagic.Common.VisualStyle.IDE2005
        Me.tbar3D.TabIndex = 0
        '
        'btnCreate3DView
        '
        Me.btnCreate3DView.Image = CType(resources.GetObject("btnCreate3DView.Image"), System.Drawing.Image)
        Me.btnCreate3DView.Tag = Nothing
        Me.btnCreate3DView.Text = "Create view"
        Me.btnCreate3DView.Tooltip = "Create view"
        '
        'SeparatorCommand1
        '
        Me.SeparatorCommand1.Tag = Nothing
        '
        'btnResetView
        '
        Me.btnResetView.Image = CType(resources.GetObject("btnResetView.Image"), System.Drawing.Image)
        Me.btnResetView.Tag = Nothing
        Me.btnResetView.Text = ""
        Me.btnResetView.Tooltip = "Reset view"
        '
        'SeparatorCommand2
        '
        Me.SeparatorCommand2.Tag = Nothing
        '
        'btnMoveLeft
        '
        Me.btnMoveLeft.Enabled = False
        Me.btnMoveLeft.Image = CType(resources.GetObject("btnMoveLeft.Image"), System.Drawing.Image)
        Me.btnMoveLeft.Tag = Nothing
        Me.btnMoveLeft.Text = ""
        Me.btnMoveLeft.Tooltip = "Move left"
        Me.btnMoveLeft.Visible = False
        '
        'btnMoveRight
        '
        Me.btnMoveRight.Enabled = False
        Me.btnMoveRight.Image = CType(resources.GetObject("btnMoveRight.Image"), System.Drawing.Image)
        Me.btnMoveRight.Tag = Nothing
        Me.btnMoveRight.Text = ""
        Me.btnMoveRight.Tooltip = "Move right"
        Me.btnMoveRight.Visible = False
        '
        'btnMoveForward
        '
        Me.btnMoveForward.Image = CType(resources.GetObject("btnMoveForward.Image"), System.Drawing.Image)
        Me.btnMoveForward.Tag = Nothing
        Me.btnMoveForward.Text = ""
        Me.btnMoveForward.Tooltip = "Move forward"
        '
        'btnMoveBackward
        '
        Me.btnMoveBackward.Image = CType(resources.GetObject("btnMoveBackward.Image"), System.Drawing.Image)
        Me.btnMoveBackward.Tag = Nothing
        Me.btnMoveBackward.Text = ""
        Me.btnMoveBackward.Tooltip = "Move backward"
        '
        'SeparatorCommand3
        '
        Me.SeparatorCommand3.Tag = Nothing
        '
        'btnRotateLeft
        '
        Me.btnRotateLeft.Image = CType(resources.GetObject("btnRotateLeft.Image"), System.Drawing.Image)
        Me.btnRotateLeft.Tag = Nothing
        Me.btnRotateLeft.Text = ""
        Me.btnRotateLeft.Tooltip = "Rotate left"
        '
        'btnRotateRight
        '
        Me.btnRotateRight.Image = CType(resources.GetObject("btnRotateRight.Image"), System.Drawing.Image)
        Me.btnRotateRight.Tag = Nothing
        Me.btnRotateRight.Text = ""
        Me.btnRotateRight.Tooltip = "Rotate right"
        '
        'btnRotateUp
        '
        Me.btnRotateUp.Image = CType(resources.GetObject("btnRotateUp.Image"), System.Drawing.Image)
        Me.btnRotateUp.Tag = Nothing
        Me.btnRotateUp.Text = ""
        Me.btnRotateUp.Tooltip = "Rotate up"
        '
        'btnRotateDown
        '
        Me.btnRotateDown.Image = CType(resources.GetObject("btnRotateDown.Image"), System.Drawing.Image)
        Me.btnRotateDown.Tag = Nothing
        Me.btnRotateDown.Text = ""
        Me.btnRotateDown.Tooltip = "Rotate down"
        '
        'SeparatorCommand4
        '
        Me.SeparatorCommand4.Tag = Nothing
        '
        'btnCameraUp
        '
        Me.btnCameraUp.Image = CType(resources.GetObject("btnCameraUp.Image"), System.Drawing.Image)
        Me.btnCameraUp.Tag = Nothing
        Me.btnCameraUp.Text = ""
        Me.btnCameraUp.Tooltip = "Camera up"
        '
        'btnCameraDown
        '
        Me.btnCameraDown.Image = CType(resources.GetObject("btnCameraDown.Image"), System.Drawing.Image)
        Me.btnCameraDown.Tag = Nothing
        Me.btnCameraDown.Text = ""
        Me.btnCameraDown.Tooltip = "Camera down"
        '
        'SeparatorCommand5
        '
        Me.SeparatorCommand5.Tag = Nothing
        '
        'btnZoomIn
        '
        Me.btnZoomIn.Image = CType(resources.GetObject("btnZoomIn.Image"), System.Drawing.Image)
        Me.btnZoomIn.Tag = Nothing
        Me.btnZoomIn.Text = ""
        Me.btnZoomIn.Tooltip = "Zoom in"
        '
        'btnZoomOut
        '
        Me.btnZoomOut.Image = CType(resources.GetObject("btnZoomOut.Image"), System.Drawing.Image)
        Me.btnZoomOut.Tag = Nothing
        Me.btnZoomOut.Text = ""
        Me.btnZoomOut.Tooltip = "Zoom out"
        '
        'SeparatorCommand6
        '
        Me.SeparatorCommand6.Tag = Nothing
        '
        'btnSave
        '
        Me.btnSave.Image = CType(resources.GetObject("btnSave.Image"), System.Drawing.Image)
        Me.btnSave.Tag = Nothing
        Me.btnSave.Text = ""
        Me.btnSave.Tooltip = "Save image"
        '
        'btnPrint
        '
        Me.btnPrint.Image = CType(resources.GetObject("btnPrint.Image"), System.Drawing.Image)
        Me.btnPrint.Tag = Nothing
        Me.btnPrint.Text = ""
        Me.btnPrint.Tooltip = "Print"
        '
        'SeparatorCommand7
        '
        Me.SeparatorCommand7.Tag = Nothing
        '
        'btnSettings
        '
        Me.btnSettings.Image = CType(resources.GetObject("btnSettings.Image"), System.Drawing.Image)
        Me.btnSettings.Tag = Nothing
        Me.btnSettings.Text = ""
        Me.btnSettings.Tooltip = "Settings"
        '
        'SeparatorCommand8
        '
        Me.SeparatorCommand8.Tag = Nothing
        '
        'pic3DView
        '
        Me.pic3DView.BackColor = System.Drawing.Color.White
        Me.pic3DView.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pic3DView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pic3DView.Location = New System.Drawing.Point(0, 35)
        Me.pic3DView.Name = "pic3DView"
        Me.pic3DView.Size = New System.Drawing.Size(737, 208)
        Me.pic3DView.TabIndex = 37
        Me.pic3DView.TabStop = False
        '
        'tmrRender
        '
        '
        'ttMain
        '
        Me.ttMain.AutomaticDelay = 200
        Me.ttMain.AutoPopDelay = 7000
        Me.ttMain.InitialDelay = 200
        Me.ttMain.ReshowDelay = 40
        Me.ttMain.ShowAlways = True
        '
        'frm3DView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(737, 265)
        Me.Controls.Add(Me.pic3DView)
        Me.Controls.Add(Me.tbar3D)
        Me.Controls.Add(Me.sbar3D)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frm3DView"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "3D View"
        CType(Me.tbar3D, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic3DView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents sbar3D As Crownwood.DotNetMagic.Controls.StatusBarControl
    Friend WithEvents tbar3D As Crownwood.DotNetMagic.Controls.ToolControl
    Friend WithEvents btnCreate3DView As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents pic3DView As System.Windows.Forms.PictureBox
    Friend WithEvents tmrRender As System.Windows.Forms.Timer
    Friend WithEvents btnSettings As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents btnMoveLeft As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents btnMoveRight As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents btnMoveForward As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents btnMoveBackward As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents btnRotateLeft As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents btnRotateRight As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents btnZoomIn As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents btnZoomOut As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents sbarX As Crownwood.DotNetMagic.Controls.StatusPanel
    Friend WithEvents sbarY As Crownwood.DotNetMagic.Controls.StatusPanel
    Friend WithEvents sbarZ As Crownwood.DotNetMagic.Controls.StatusPanel
    Friend WithEvents sbarBearing As Crownwood.DotNetMagic.Controls.StatusPanel
    Friend WithEvents ttMain As System.Windows.Forms.ToolTip
    Friend WithEvents btnResetView As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents btnRotateUp As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents btnRotateDown As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents btnCameraUp As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents btnCameraDown As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents btnSave As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents SeparatorCommand1 As Crownwood.DotNetMagic.Controls.Command.SeparatorCommand
    Friend WithEvents SeparatorCommand2 As Crownwood.DotNetMagic.Controls.Command.SeparatorCommand
    Friend WithEvents SeparatorCommand3 As Crownwood.DotNetMagic.Controls.Command.SeparatorCommand
    Friend WithEvents SeparatorCommand4 As Crownwood.DotNetMagic.Controls.Command.SeparatorCommand
    Friend WithEvents SeparatorCommand5 As Crownwood.DotNetMagic.Controls.Command.SeparatorCommand
    Friend WithEvents SeparatorCommand6 As Crownwood.DotNetMagic.Controls.Command.SeparatorCommand
    Friend WithEvents btnPrint As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents SeparatorCommand7 As Crownwood.DotNetMagic.Controls.Command.SeparatorCommand
    Friend WithEvents SeparatorCommand8 As Crownwood.DotNetMagic.Controls.Command.SeparatorCommand
    Friend WithEvents sbarDMT As Crownwood.DotNetMagic.Controls.StatusPanel

End Class
