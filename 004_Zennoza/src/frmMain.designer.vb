Imports Brasator.QCore
Imports System.Threading
Imports Crownwood.DotNetMagic.Common
Imports Crownwood.DotNetMagic.Menus
Imports BrasatorCore.Core
Imports DevComponents.DotNetBar
Imports DevComponents.Editors
Imports DevComponents.Editors.DateTimeAdv
Imports DevComponents.Editors.ColorPicker

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents btnUndo As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents picMap As System.Windows.Forms.PictureBox
    Friend WithEvents btnPrint As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents tmrClock As System.Windows.Forms.Timer
    Friend WithEvents tmrGPS As System.Windows.Forms.Timer
    Friend WithEvents mnuMain As Crownwood.DotNetMagic.Menus.MenuControl
    Friend WithEvents FileMenu As Crownwood.DotNetMagic.Menus.MenuCommand
    Friend WithEvents sbarMain As Crownwood.DotNetMagic.Controls.StatusBarControl
    Friend WithEvents sbarInfo As Crownwood.DotNetMagic.Controls.StatusPanel
    Friend WithEvents sbarX As Crownwood.DotNetMagic.Controls.StatusPanel
    Friend WithEvents sbarY As Crownwood.DotNetMagic.Controls.StatusPanel
    Private WithEvents sbarProgress As Crownwood.DotNetMagic.Controls.StatusPanel
    Private WithEvents sbarZ As Crownwood.DotNetMagic.Controls.StatusPanel
    Friend WithEvents ToolTipMain As System.Windows.Forms.ToolTip
    Friend WithEvents picInPicture As System.Windows.Forms.PictureBox
    Friend WithEvents picMagnifier As System.Windows.Forms.PictureBox
    Friend WithEvents EditMenu As Crownwood.DotNetMagic.Menus.MenuCommand
    Friend WithEvents ViewMenu As Crownwood.DotNetMagic.Menus.MenuCommand
    Friend WithEvents ToolsMenu As Crownwood.DotNetMagic.Menus.MenuCommand
    Friend WithEvents WindowMenu As Crownwood.DotNetMagic.Menus.MenuCommand
    Friend WithEvents GPSMenu As Crownwood.DotNetMagic.Menus.MenuCommand
    Friend WithEvents HelpMenu As Crownwood.DotNetMagic.Menus.MenuCommand
    Friend WithEvents sbarMapScale As Crownwood.DotNetMagic.Controls.StatusPanel
    Friend WithEvents menuOptions As Crownwood.DotNetMagic.Menus.MenuCommand
    Friend WithEvents mcExit As Crownwood.DotNetMagic.Menus.MenuCommand
    Private WithEvents sbarARP As Crownwood.DotNetMagic.Controls.StatusPanel
    Private WithEvents sbarCL As Crownwood.DotNetMagic.Controls.StatusPanel
    Private WithEvents sbarMAG As Crownwood.DotNetMagic.Controls.StatusPanel
    Private WithEvents sbarPP As Crownwood.DotNetMagic.Controls.StatusPanel
    Private WithEvents sbarSMC As Crownwood.DotNetMagic.Controls.StatusPanel
    Private WithEvents sbarMR As Crownwood.DotNetMagic.Controls.StatusPanel
    Private WithEvents sbarRF As Crownwood.DotNetMagic.Controls.StatusPanel
    Friend WithEvents numMapScale As System.Windows.Forms.NumericUpDown
    Friend WithEvents pnlMapScale As System.Windows.Forms.Panel
    Friend WithEvents lbMapScale As System.Windows.Forms.Label
    Private WithEvents sbarOSG As Crownwood.DotNetMagic.Controls.StatusPanel
    Friend WithEvents imgLogos As System.Windows.Forms.ImageList
    Friend WithEvents btnSave As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnSaveAs As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnNew As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnOpen As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnRedo As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnZoomOut As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnZoomIn As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnMoveLeft As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnMoveDown As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnMoveRight As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnMoveUp As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnCustomZoom As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnAdvancedPrint As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnImport As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnExport As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents mainBar As DevComponents.DotNetBar.Bar
    Friend WithEvents btnEShop As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnSearch As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnGoogleEarth As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnTrack As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnWpts As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnExplorer As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents tmrStatusMsg As System.Windows.Forms.Timer
    Friend WithEvents btnRoute As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnArea As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnTileShop As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnMyBrasator As DevComponents.DotNetBar.ButtonItem

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.picMap = New System.Windows.Forms.PictureBox
        Me.mnuMain = New Crownwood.DotNetMagic.Menus.MenuControl
        Me.FileMenu = New Crownwood.DotNetMagic.Menus.MenuCommand
        Me.EditMenu = New Crownwood.DotNetMagic.Menus.MenuCommand
        Me.ViewMenu = New Crownwood.DotNetMagic.Menus.MenuCommand
        Me.ToolsMenu = New Crownwood.DotNetMagic.Menus.MenuCommand
        Me.WindowMenu = New Crownwood.DotNetMagic.Menus.MenuCommand
        Me.GPSMenu = New Crownwood.DotNetMagic.Menus.MenuCommand
        Me.HelpMenu = New Crownwood.DotNetMagic.Menus.MenuCommand
        Me.menuOptions = New Crownwood.DotNetMagic.Menus.MenuCommand
        Me.mcExit = New Crownwood.DotNetMagic.Menus.MenuCommand
        Me.sbarMain = New Crownwood.DotNetMagic.Controls.StatusBarControl
        Me.sbarInfo = New Crownwood.DotNetMagic.Controls.StatusPanel
        Me.sbarProgress = New Crownwood.DotNetMagic.Controls.StatusPanel
        Me.sbarX = New Crownwood.DotNetMagic.Controls.StatusPanel
        Me.sbarY = New Crownwood.DotNetMagic.Controls.StatusPanel
        Me.sbarZ = New Crownwood.DotNetMagic.Controls.StatusPanel
        Me.sbarMapScale = New Crownwood.DotNetMagic.Controls.StatusPanel
        Me.sbarARP = New Crownwood.DotNetMagic.Controls.StatusPanel
        Me.sbarCL = New Crownwood.DotNetMagic.Controls.StatusPanel
        Me.sbarMAG = New Crownwood.DotNetMagic.Controls.StatusPanel
        Me.sbarPP = New Crownwood.DotNetMagic.Controls.StatusPanel
        Me.sbarSMC = New Crownwood.DotNetMagic.Controls.StatusPanel
        Me.sbarMR = New Crownwood.DotNetMagic.Controls.StatusPanel
        Me.sbarRF = New Crownwood.DotNetMagic.Controls.StatusPanel
        Me.sbarOSG = New Crownwood.DotNetMagic.Controls.StatusPanel
        Me.ToolTipMain = New System.Windows.Forms.ToolTip(Me.components)
        Me.picInPicture = New System.Windows.Forms.PictureBox
        Me.picMagnifier = New System.Windows.Forms.PictureBox
        Me.numMapScale = New System.Windows.Forms.NumericUpDown
        Me.pnlMapScale = New System.Windows.Forms.Panel
        Me.lbMapScale = New System.Windows.Forms.Label
        Me.imgLogos = New System.Windows.Forms.ImageList(Me.components)
        Me.mainBar = New DevComponents.DotNetBar.Bar
        Me.btnNew = New DevComponents.DotNetBar.ButtonItem
        Me.btnOpen = New DevComponents.DotNetBar.ButtonItem
        Me.btnSave = New DevComponents.DotNetBar.ButtonItem
        Me.btnSaveAs = New DevComponents.DotNetBar.ButtonItem
        Me.btnImport = New DevComponents.DotNetBar.ButtonItem
        Me.btnExport = New DevComponents.DotNetBar.ButtonItem
        Me.btnPrint = New DevComponents.DotNetBar.ButtonItem
        Me.btnAdvancedPrint = New DevComponents.DotNetBar.ButtonItem
        Me.btnUndo = New DevComponents.DotNetBar.ButtonItem
        Me.btnRedo = New DevComponents.DotNetBar.ButtonItem
        Me.btnExplorer = New DevComponents.DotNetBar.ButtonItem
        Me.btnSearch = New DevComponents.DotNetBar.ButtonItem
        Me.btnGoogleEarth = New DevComponents.DotNetBar.ButtonItem
        Me.btnWpts = New DevComponents.DotNetBar.ButtonItem
        Me.btnRoute = New DevComponents.DotNetBar.ButtonItem
        Me.btnTrack = New DevComponents.DotNetBar.ButtonItem
        Me.btnArea = New DevComponents.DotNetBar.ButtonItem
        Me.btnMoveLeft = New DevComponents.DotNetBar.ButtonItem
        Me.btnMoveRight = New DevComponents.DotNetBar.ButtonItem
        Me.btnMoveUp = New DevComponents.DotNetBar.ButtonItem
        Me.btnMoveDown = New DevComponents.DotNetBar.ButtonItem
        Me.btnCustomZoom = New DevComponents.DotNetBar.ButtonItem
        Me.btnZoomIn = New DevComponents.DotNetBar.ButtonItem
        Me.btnZoomOut = New DevComponents.DotNetBar.ButtonItem
        Me.btnEShop = New DevComponents.DotNetBar.ButtonItem
        Me.btnTileShop = New DevComponents.DotNetBar.ButtonItem
        Me.btnMyBrasator = New DevComponents.DotNetBar.ButtonItem
        Me.tmrClock = New System.Windows.Forms.Timer(Me.components)
        Me.tmrGPS = New System.Windows.Forms.Timer(Me.components)
        Me.tmrStatusMsg = New System.Windows.Forms.Timer(Me.components)
        CType(Me.picMap, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picInPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picMagnifier, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMapScale, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMapScale.SuspendLayout()
        CType(Me.mainBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picMap
        '
        Me.picMap.BackColor = System.Drawing.SystemColors.Window
        Me.picMap.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picMap.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picMap.Location = New System.Drawing.Point(0, 73)
        Me.picMap.Name = "picMap"
        Me.picMap.Size = New System.Drawing.Size(1202, 469)
        Me.picMap.TabIndex = 3
        Me.picMap.TabStop = False
        '
        'mnuMain
        '
        Me.mnuMain.AllowLayered = True
        Me.mnuMain.AnimateStyle = Crownwood.DotNetMagic.Menus.Animation.System
        Me.mnuMain.AnimateTime = 100
        Me.mnuMain.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.mnuMain.Direction = Crownwood.DotNetMagic.Common.LayoutDirection.Horizontal
        Me.mnuMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.mnuMain.Font = New System.Drawing.Font("Segoe UI", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me.mnuMain.HighlightTextColor = System.Drawing.SystemColors.MenuText
        Me.mnuMain.IDE2005GradBack = False
        Me.mnuMain.IgnoreF10 = False
        Me.mnuMain.Location = New System.Drawing.Point(0, 0)
        Me.mnuMain.MenuCommands.AddRange(New Crownwood.DotNetMagic.Menus.MenuCommand() {Me.FileMenu, Me.EditMenu, Me.ViewMenu, Me.ToolsMenu, Me.WindowMenu, Me.GPSMenu, Me.HelpMenu, Me.menuOptions, Me.mcExit})
        Me.mnuMain.MultiLine = True
        Me.mnuMain.Name = "mnuMain"
        Me.mnuMain.Size = New System.Drawing.Size(1202, 25)
        Me.mnuMain.Style = Crownwood.DotNetMagic.Common.VisualStyle.IDE2005
        Me.mnuMain.TabIndex = 0
        Me.mnuMain.TabStop = False
        Me.mnuMain.Text = "MenuTOP"
        '
        'FileMenu
        '
        Me.FileMenu.Description = "This includes all file-related commands such as Open, Save and Print."
        Me.FileMenu.Text = "File"
        '
        'EditMenu
        '
        Me.EditMenu.Description = "This includes all edit-related functions such as Undo, Redo, Copy to Clipboard" & _
            "."
        Me.EditMenu.Text = "Edit"
        '
        'ViewMenu
        '
        Me.ViewMenu.Description = "This includes commands specific to viewing the map in various ways."
        Me.ViewMenu.Text = "View"
        '
        'ToolsMenu
        '
        Me.ToolsMenu.Description = "This includes BRASATOR related tools."
        Me.ToolsMenu.Text = "Tools"
        '
        'WindowMenu
        '
        Me.WindowMenu.Description = "This includes all of the associated window display options."
        Me.WindowMenu.Text = "Window"
        '
        'GPSMenu
        '
        Me.GPSMenu.Description = "This includes all functions related to GPS Tracking."
        Me.GPSMenu.Text = "GPS"
        '
        'HelpMenu
        '
        Me.HelpMenu.Description = "This includes help topics as well as the information menu."
        Me.HelpMenu.Text = "Help"
        '
        'menuOptions
        '
        Me.menuOptions.Description = ""
        Me.menuOptions.Text = ""
        '
        'mcExit
        '
        Me.mcExit.Description = "This includes BRASATOR related tools."
        Me.mcExit.Text = ""
        '
        'sbarMain
        '
        Me.sbarMain.IDE2005GradBack = False
        Me.sbarMain.Location = New System.Drawing.Point(0, 542)
        Me.sbarMain.Name = "sbarMain"
        Me.sbarMain.Size = New System.Drawing.Size(1202, 24)
        Me.sbarMain.StatusPanels.AddRange(New Crownwood.DotNetMagic.Controls.StatusPanel() {Me.sbarInfo, Me.sbarProgress, Me.sbarX, Me.sbarY, Me.sbarZ, Me.sbarMapScale, Me.sbarARP, Me.sbarCL, Me.sbarMAG, Me.sbarPP, Me.sbarSMC, Me.sbarMR, Me.sbarRF, Me.sbarOSG})
        Me.sbarMain.Style = Crownwood.DotNetMagic.Common.VisualStyle.IDE2005
        Me.sbarMain.TabIndex = 6
        '
        'sbarInfo
        '
        Me.sbarInfo.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.sbarInfo.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.sbarInfo.Location = New System.Drawing.Point(2, 2)
        Me.sbarInfo.Name = "sbarInfo"
        Me.sbarInfo.RequestedWidth = 220
        Me.sbarInfo.Size = New System.Drawing.Size(220, 18)
        Me.sbarInfo.TabIndex = 0
        Me.sbarInfo.Text = ""
        '
        'sbarProgress
        '
        Me.sbarProgress.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.sbarProgress.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.sbarProgress.Location = New System.Drawing.Point(2, 2)
        Me.sbarProgress.Name = "sbarProgress"
        Me.sbarProgress.Size = New System.Drawing.Size(100, 18)
        Me.sbarProgress.TabIndex = 0
        '
        'sbarX
        '
        Me.sbarX.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.sbarX.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.sbarX.Location = New System.Drawing.Point(2, 2)
        Me.sbarX.Name = "sbarX"
        Me.sbarX.RequestedWidth = 110
        Me.sbarX.Size = New System.Drawing.Size(110, 18)
        Me.sbarX.TabIndex = 0
        Me.sbarX.Text = ""
        '
        'sbarY
        '
        Me.sbarY.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.sbarY.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.sbarY.Location = New System.Drawing.Point(2, 2)
        Me.sbarY.Name = "sbarY"
        Me.sbarY.RequestedWidth = 110
        Me.sbarY.Size = New System.Drawing.Size(110, 18)
        Me.sbarY.TabIndex = 0
        Me.sbarY.Text = ""
        '
        'sbarZ
        '
        Me.sbarZ.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.sbarZ.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.sbarZ.Location = New System.Drawing.Point(2, 2)
        Me.sbarZ.Name = "sbarZ"
        Me.sbarZ.RequestedWidth = 220
        Me.sbarZ.Size = New System.Drawing.Size(220, 18)
        Me.sbarZ.TabIndex = 0
        Me.sbarZ.Text = ""
        '
        'sbarMapScale
        '
        Me.sbarMapScale.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.sbarMapScale.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.sbarMapScale.Location = New System.Drawing.Point(2, 2)
        Me.sbarMapScale.Name = "sbarMapScale"
        Me.sbarMapScale.Size = New System.Drawing.Size(100, 18)
        Me.sbarMapScale.TabIndex = 0
        Me.sbarMapScale.Text = ""
        '
        'sbarARP
        '
        Me.sbarARP.Alignment = System.Drawing.StringAlignment.Center
        Me.sbarARP.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.sbarARP.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.sbarARP.Cursor = System.Windows.Forms.Cursors.Hand
        Me.sbarARP.Location = New System.Drawing.Point(2, 2)
        Me.sbarARP.Name = "sbarARP"
        Me.sbarARP.RequestedWidth = 30
        Me.sbarARP.Size = New System.Drawing.Size(30, 18)
        Me.sbarARP.TabIndex = 0
        Me.sbarARP.Text = ""
        '
        'sbarCL
        '
        Me.sbarCL.Alignment = System.Drawing.StringAlignment.Center
        Me.sbarCL.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.sbarCL.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.sbarCL.Cursor = System.Windows.Forms.Cursors.Hand
        Me.sbarCL.Location = New System.Drawing.Point(2, 2)
        Me.sbarCL.Name = "sbarCL"
        Me.sbarCL.RequestedWidth = 30
        Me.sbarCL.Size = New System.Drawing.Size(30, 18)
        Me.sbarCL.TabIndex = 0
        Me.sbarCL.Text = ""
        '
        'sbarMAG
        '
        Me.sbarMAG.Alignment = System.Drawing.StringAlignment.Center
        Me.sbarMAG.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.sbarMAG.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.sbarMAG.Cursor = System.Windows.Forms.Cursors.Hand
        Me.sbarMAG.Location = New System.Drawing.Point(2, 2)
        Me.sbarMAG.Name = "sbarMAG"
        Me.sbarMAG.RequestedWidth = 30
        Me.sbarMAG.Size = New System.Drawing.Size(30, 18)
        Me.sbarMAG.TabIndex = 0
        Me.sbarMAG.Text = ""
        '
        'sbarPP
        '
        Me.sbarPP.Alignment = System.Drawing.StringAlignment.Center
        Me.sbarPP.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.sbarPP.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.sbarPP.Cursor = System.Windows.Forms.Cursors.Hand
        Me.sbarPP.Location = New System.Drawing.Point(2, 2)
        Me.sbarPP.Name = "sbarPP"
        Me.sbarPP.RequestedWidth = 30
        Me.sbarPP.Size = New System.Drawing.Size(30, 18)
        Me.sbarPP.TabIndex = 0
        Me.sbarPP.Text = ""
        '
        'sbarSMC
        '
        Me.sbarSMC.Alignment = System.Drawing.StringAlignment.Center
        Me.sbarSMC.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.sbarSMC.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.sbarSMC.Cursor = System.Windows.Forms.Cursors.Hand
        Me.sbarSMC.Location = New System.Drawing.Point(2, 2)
        Me.sbarSMC.Name = "sbarSMC"
        Me.sbarSMC.RequestedWidth = 30
        Me.sbarSMC.Size = New System.Drawing.Size(30, 18)
        Me.sbarSMC.TabIndex = 0
        Me.sbarSMC.Text = ""
        '
        'sbarMR
        '
        Me.sbarMR.Alignment = System.Drawing.StringAlignment.Center
        Me.sbarMR.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.sbarMR.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.sbarMR.Cursor = System.Windows.Forms.Cursors.Hand
        Me.sbarMR.Location = New System.Drawing.Point(2, 2)
        Me.sbarMR.Name = "sbarMR"
        Me.sbarMR.RequestedWidth = 30
        Me.sbarMR.Size = New System.Drawing.Size(30, 18)
        Me.sbarMR.TabIndex = 0
        Me.sbarMR.Text = ""
        '
        'sbarRF
        '
        Me.sbarRF.Alignment = System.Drawing.StringAlignment.Center
        Me.sbarRF.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.sbarRF.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.sbarRF.Cursor = System.Windows.Forms.Cursors.Hand
        Me.sbarRF.Location = New System.Drawing.Point(2, 2)
        Me.sbarRF.Name = "sbarRF"
        Me.sbarRF.RequestedWidth = 30
        Me.sbarRF.Size = New System.Drawing.Size(30, 18)
        Me.sbarRF.TabIndex = 0
        Me.sbarRF.Text = ""
        '
        'sbarOSG
        '
        Me.sbarOSG.Alignment = System.Drawing.StringAlignment.Center
        Me.sbarOSG.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.sbarOSG.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.sbarOSG.Cursor = System.Windows.Forms.Cursors.Hand
        Me.sbarOSG.Location = New System.Drawing.Point(2, 2)
        Me.sbarOSG.Name = "sbarOSG"
        Me.sbarOSG.RequestedWidth = 30
        Me.sbarOSG.Size = New System.Drawing.Size(30, 18)
        Me.sbarOSG.TabIndex = 0
        Me.sbarOSG.Text = ""
        '
        'ToolTipMain
        '
        Me.ToolTipMain.AutoPopDelay = 7000
        Me.ToolTipMain.InitialDelay = 200
        Me.ToolTipMain.ReshowDelay = 100
        Me.ToolTipMain.ShowAlways = True
        '
        'picInPicture
        '
        Me.picInPicture.BackColor = System.Drawing.SystemColors.Window
        Me.picInPicture.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picInPicture.Location = New System.Drawing.Point(172, 84)
        Me.picInPicture.Name = "picInPicture"
        Me.picInPicture.Size = New System.Drawing.Size(150, 150)
        Me.picInPicture.TabIndex = 21
        Me.picInPicture.TabStop = False
        Me.picInPicture.Visible = False
        '
        'picMagnifier
        '
        Me.picMagnifier.BackColor = System.Drawing.SystemColors.Window
        Me.picMagnifier.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picMagnifier.Location = New System.Drawing.Point(12, 84)
        Me.picMagnifier.Name = "picMagnifier"
        Me.picMagnifier.Size = New System.Drawing.Size(150, 150)
        Me.picMagnifier.TabIndex = 20
        Me.picMagnifier.TabStop = False
        Me.picMagnifier.Visible = False
        '
        'numMapScale
        '
        Me.numMapScale.BackColor = System.Drawing.SystemColors.Window
        Me.numMapScale.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.numMapScale.Dock = System.Windows.Forms.DockStyle.Fill
        Me.numMapScale.Location = New System.Drawing.Point(17, 0)
        Me.numMapScale.Maximum = New Decimal(New Integer() {100000000, 0, 0, 0})
        Me.numMapScale.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numMapScale.Name = "numMapScale"
        Me.numMapScale.Size = New System.Drawing.Size(71, 17)
        Me.numMapScale.TabIndex = 22
        Me.numMapScale.TabStop = False
        Me.numMapScale.ThousandsSeparator = True
        Me.numMapScale.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'pnlMapScale
        '
        Me.pnlMapScale.Controls.Add(Me.numMapScale)
        Me.pnlMapScale.Controls.Add(Me.lbMapScale)
        Me.pnlMapScale.Location = New System.Drawing.Point(663, 495)
        Me.pnlMapScale.Name = "pnlMapScale"
        Me.pnlMapScale.Size = New System.Drawing.Size(88, 32)
        Me.pnlMapScale.TabIndex = 23
        '
        'lbMapScale
        '
        Me.lbMapScale.BackColor = System.Drawing.SystemColors.Window
        Me.lbMapScale.Dock = System.Windows.Forms.DockStyle.Left
        Me.lbMapScale.Location = New System.Drawing.Point(0, 0)
        Me.lbMapScale.Name = "lbMapScale"
        Me.lbMapScale.Size = New System.Drawing.Size(17, 32)
        Me.lbMapScale.TabIndex = 23
        Me.lbMapScale.Text = ""
        '
        'imgLogos
        '
        Me.imgLogos.ImageStream = CType(resources.GetObject("imgLogos.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgLogos.TransparentColor = System.Drawing.Color.Transparent
        Me.imgLogos.Images.SetKeyName(0, "")
        Me.imgLogos.Images.SetKeyName(1, "")
        Me.imgLogos.Images.SetKeyName(2, "")
        Me.imgLogos.Images.SetKeyName(3, "")
        Me.imgLogos.Images.SetKeyName(4, "")
        Me.imgLogos.Images.SetKeyName(5, "")
        Me.imgLogos.Images.SetKeyName(6, "")
        Me.imgLogos.Images.SetKeyName(7, "")
        Me.imgLogos.Images.SetKeyName(8, "")
        Me.imgLogos.Images.SetKeyName(9, "")
        Me.imgLogos.Images.SetKeyName(10, "")
        Me.imgLogos.Images.SetKeyName(11, "")
        Me.imgLogos.Images.SetKeyName(12, "")
        Me.imgLogos.Images.SetKeyName(13, "")
        Me.imgLogos.Images.SetKeyName(14, "")
        Me.imgLogos.Images.SetKeyName(15, "")
        Me.imgLogos.Images.SetKeyName(16, "")
        Me.imgLogos.Images.SetKeyName(17, "")
        Me.imgLogos.Images.SetKeyName(18, "")
        Me.imgLogos.Images.SetKeyName(19, "")
        Me.imgLogos.Images.SetKeyName(20, "")
        '
        'mainBar
        '
        Me.mainBar.AccessibleDescription = "DotNetBar Bar (numMainBar)"
        Me.mainBar.AccessibleName = "numMainBar"
        Me.mainBar.AccessibleRole = System.Windows.Forms.AccessibleRole.ToolBar
        Me.mainBar.BackColor = System.Drawing.SystemColors.Control
        Me.mainBar.CanAutoHide = False
        Me.mainBar.CanCustomize = False
        Me.mainBar.CanDockBottom = False
        Me.mainBar.CanDockLeft = False
        Me.mainBar.CanDockRight = False
        Me.mainBar.CanDockTab = False
        Me.mainBar.CanReorderTabs = False
        Me.mainBar.CanUndock = False
        Me.mainBar.ColorScheme.BarBackground = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.mainBar.ColorScheme.BarBackground2 = System.Drawing.SystemColors.Control
        Me.mainBar.ColorScheme.BarBackgroundGradientAngle = 180
        Me.mainBar.ColorScheme.BarCaptionInactiveBackground = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.mainBar.DisplayMoreItemsOnMenu = True
        Me.mainBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.mainBar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.mainBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnNew, Me.btnOpen, Me.btnSave, Me.btnSaveAs, Me.btnImport, Me.btnExport, Me.btnPrint, Me.btnUndo, Me.btnRedo, Me.btnExplorer, Me.btnSearch, Me.btnGoogleEarth, Me.btnWpts, Me.btnRoute, Me.btnTrack, Me.btnArea, Me.btnMoveLeft, Me.btnMoveRight, Me.btnMoveUp, Me.btnMoveDown, Me.btnCustomZoom, Me.btnZoomIn, Me.btnZoomOut, Me.btnEShop, Me.btnTileShop, Me.btnMyBrasator})
        Me.mainBar.Location = New System.Drawing.Point(0, 25)
        Me.mainBar.Name = "mainBar"
        Me.mainBar.PaddingBottom = 2
        Me.mainBar.PaddingLeft = 2
        Me.mainBar.PaddingRight = 2
        Me.mainBar.PaddingTop = 2
        Me.mainBar.RoundCorners = False
        Me.mainBar.SaveLayoutChanges = False
        Me.mainBar.Size = New System.Drawing.Size(1202, 48)
        Me.mainBar.Stretch = True
        Me.mainBar.TabIndex = 24
        Me.mainBar.TabStop = False
        Me.mainBar.Text = "numMainBar"
        '
        'btnNew
        '
        Me.btnNew.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnNew.Image = CType(resources.GetObject("btnNew.Image"), System.Drawing.Image)
        Me.btnNew.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Text = "New"
        Me.btnNew.Tooltip = "New Project"
        '
        'btnOpen
        '
        Me.btnOpen.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnOpen.Image = CType(resources.GetObject("btnOpen.Image"), System.Drawing.Image)
        Me.btnOpen.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Text = "Open"
        Me.btnOpen.Tooltip = "Open Project"
        '
        'btnSave
        '
        Me.btnSave.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnSave.Image = CType(resources.GetObject("btnSave.Image"), System.Drawing.Image)
        Me.btnSave.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Text = "Save"
        Me.btnSave.Tooltip = "Save Project"
        '
        'btnSaveAs
        '
        Me.btnSaveAs.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnSaveAs.Image = CType(resources.GetObject("btnSaveAs.Image"), System.Drawing.Image)
        Me.btnSaveAs.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnSaveAs.Name = "btnSaveAs"
        Me.btnSaveAs.Text = "Save As"
        Me.btnSaveAs.Tooltip = "Save Project As"
        '
        'btnImport
        '
        Me.btnImport.BeginGroup = True
        Me.btnImport.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnImport.Image = CType(resources.GetObject("btnImport.Image"), System.Drawing.Image)
        Me.btnImport.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Text = "Import"
        Me.btnImport.Tooltip = "Import any type of File into Brasator"
        '
        'btnExport
        '
        Me.btnExport.Image = CType(resources.GetObject("btnExport.Image"), System.Drawing.Image)
        Me.btnExport.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Text = "Export"
        Me.btnExport.Tooltip = "Export to other programs"
        '
        'btnPrint
        '
        Me.btnPrint.BeginGroup = True
        Me.btnPrint.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnPrint.Image = CType(resources.GetObject("btnPrint.Image"), System.Drawing.Image)
        Me.btnPrint.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnAdvancedPrint})
        Me.btnPrint.Text = "Print"
        Me.btnPrint.Tooltip = "Print"
        '
        'btnAdvancedPrint
        '
        Me.btnAdvancedPrint.Name = "btnAdvancedPrint"
        Me.btnAdvancedPrint.Text = "Advanced Print"
        '
        'btnUndo
        '
        Me.btnUndo.BeginGroup = True
        Me.btnUndo.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnUndo.Image = CType(resources.GetObject("btnUndo.Image"), System.Drawing.Image)
        Me.btnUndo.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnUndo.Name = "btnUndo"
        Me.btnUndo.Text = "Undo"
        Me.btnUndo.Tooltip = "Undo"
        '
        'btnRedo
        '
        Me.btnRedo.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnRedo.Image = CType(resources.GetObject("btnRedo.Image"), System.Drawing.Image)
        Me.btnRedo.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnRedo.Name = "btnRedo"
        Me.btnRedo.Text = "Redo"
        Me.btnRedo.Tooltip = "Redo"
        '
        'btnExplorer
        '
        Me.btnExplorer.BeginGroup = True
        Me.btnExplorer.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnExplorer.Image = CType(resources.GetObject("btnExplorer.Image"), System.Drawing.Image)
        Me.btnExplorer.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnExplorer.Name = "btnExplorer"
        Me.btnExplorer.Text = "Explorer"
        Me.btnExplorer.Tooltip = "Open Project Explorer"
        '
        'btnSearch
        '
        Me.btnSearch.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnSearch.Image = CType(resources.GetObject("btnSearch.Image"), System.Drawing.Image)
        Me.btnSearch.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Text = "Search"
        Me.btnSearch.Tooltip = "Search"
        '
        'btnGoogleEarth
        '
        Me.btnGoogleEarth.Image = CType(resources.GetObject("btnGoogleEarth.Image"), System.Drawing.Image)
        Me.btnGoogleEarth.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnGoogleEarth.Name = "btnGoogleEarth"
        Me.btnGoogleEarth.Text = "Earth"
        '
        'btnWpts
        '
        Me.btnWpts.BeginGroup = True
        Me.btnWpts.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnWpts.Image = CType(resources.GetObject("btnWpts.Image"), System.Drawing.Image)
        Me.btnWpts.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnWpts.Name = "btnWpts"
        Me.btnWpts.Text = "Waypoints"
        Me.btnWpts.Tooltip = "Waypoint Tool"
        '
        'btnRoute
        '
        Me.btnRoute.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnRoute.Image = CType(resources.GetObject("btnRoute.Image"), System.Drawing.Image)
        Me.btnRoute.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnRoute.Name = "btnRoute"
        Me.btnRoute.Text = "Routes"
        Me.btnRoute.Tooltip = "Route Tool"
        '
        'btnTrack
        '
        Me.btnTrack.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnTrack.Image = CType(resources.GetObject("btnTrack.Image"), System.Drawing.Image)
        Me.btnTrack.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnTrack.Name = "btnTrack"
        Me.btnTrack.Text = "Tracks"
        Me.btnTrack.Tooltip = "Track Tool"
        '
        'btnArea
        '
        Me.btnArea.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnArea.Image = CType(resources.GetObject("btnArea.Image"), System.Drawing.Image)
        Me.btnArea.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnArea.Name = "btnArea"
        Me.btnArea.Text = "Areas"
        Me.btnArea.Tooltip = "Area Tool"
        '
        'btnMoveLeft
        '
        Me.btnMoveLeft.BeginGroup = True
        Me.btnMoveLeft.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnMoveLeft.Image = CType(resources.GetObject("btnMoveLeft.Image"), System.Drawing.Image)
        Me.btnMoveLeft.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnMoveLeft.Name = "btnMoveLeft"
        Me.btnMoveLeft.Text = "Left"
        Me.btnMoveLeft.Tooltip = "Move Map Left"
        '
        'btnMoveRight
        '
        Me.btnMoveRight.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnMoveRight.Image = CType(resources.GetObject("btnMoveRight.Image"), System.Drawing.Image)
        Me.btnMoveRight.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnMoveRight.Name = "btnMoveRight"
        Me.btnMoveRight.Text = "Right"
        Me.btnMoveRight.Tooltip = "Move Map Right"
        '
        'btnMoveUp
        '
        Me.btnMoveUp.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnMoveUp.Image = CType(resources.GetObject("btnMoveUp.Image"), System.Drawing.Image)
        Me.btnMoveUp.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnMoveUp.Name = "btnMoveUp"
        Me.btnMoveUp.Text = "Up"
        Me.btnMoveUp.Tooltip = "Move Map Up"
        '
        'btnMoveDown
        '
        Me.btnMoveDown.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnMoveDown.Image = CType(resources.GetObject("btnMoveDown.Image"), System.Drawing.Image)
        Me.btnMoveDown.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnMoveDown.Name = "btnMoveDown"
        Me.btnMoveDown.Text = "Down"
        Me.btnMoveDown.Tooltip = "Move Map Down"
        '
        'btnCustomZoom
        '
        Me.btnCustomZoom.BeginGroup = True
        Me.btnCustomZoom.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnCustomZoom.Image = CType(resources.GetObject("btnCustomZoom.Image"), System.Drawing.Image)
        Me.btnCustomZoom.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnCustomZoom.Name = "btnCustomZoom"
        Me.btnCustomZoom.Text = "Custom"
        Me.btnCustomZoom.Tooltip = "Custom Zoom"
        '
        'btnZoomIn
        '
        Me.btnZoomIn.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnZoomIn.Image = CType(resources.GetObject("btnZoomIn.Image"), System.Drawing.Image)
        Me.btnZoomIn.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnZoomIn.Name = "btnZoomIn"
        Me.btnZoomIn.Text = "In"
        Me.btnZoomIn.Tooltip = "Zoom In"
        '
        'btnZoomOut
        '
        Me.btnZoomOut.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnZoomOut.Image = CType(resources.GetObject("btnZoomOut.Image"), System.Drawing.Image)
        Me.btnZoomOut.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnZoomOut.Name = "btnZoomOut"
        Me.btnZoomOut.Text = "Out"
        Me.btnZoomOut.Tooltip = "Zoom Out"
        '
        'btnEShop
        '
        Me.btnEShop.BeginGroup = True
        Me.btnEShop.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnEShop.Image = CType(resources.GetObject("btnEShop.Image"), System.Drawing.Image)
        Me.btnEShop.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnEShop.Name = "btnEShop"
        Me.btnEShop.Text = "eShop"
        '
        'btnTileShop
        '
        Me.btnTileShop.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnTileShop.Image = CType(resources.GetObject("btnTileShop.Image"), System.Drawing.Image)
        Me.btnTileShop.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnTileShop.Name = "btnTileShop"
        Me.btnTileShop.Text = "Tile Shop"
        '
        'btnMyBrasator
        '
        Me.btnMyBrasator.BeginGroup = True
        Me.btnMyBrasator.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnMyBrasator.Image = CType(resources.GetObject("btnMyBrasator.Image"), System.Drawing.Image)
        Me.btnMyBrasator.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnMyBrasator.Name = "btnMyBrasator"
        Me.btnMyBrasator.Text = "MyBrasator"
        '
        'tmrClock
        '
        Me.tmrClock.Interval = 1000
        '
        'tmrGPS
        '
        Me.tmrGPS.Interval = 250
        '
        'tmrStatusMsg
        '
        Me.tmrStatusMsg.Interval = 1000
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(1202, 566)
        Me.Controls.Add(Me.pnlMapScale)
        Me.Controls.Add(Me.picMagnifier)
        Me.Controls.Add(Me.picInPicture)
        Me.Controls.Add(Me.picMap)
        Me.Controls.Add(Me.sbarMain)
        Me.Controls.Add(Me.mainBar)
        Me.Controls.Add(Me.mnuMain)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Brasator Explorer"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.picMap, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picInPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picMagnifier, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMapScale, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMapScale.ResumeLayout(False)
        CType(Me.mainBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
