Partial Public Class frmExplorer
    Inherits Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExplorer))
        Me.tabExplorer = New Crownwood.DotNetMagic2005.Controls.TabControl
        Me.tabProject = New Crownwood.DotNetMagic2005.Controls.TabPage
        Me.scProjectMain = New System.Windows.Forms.SplitContainer
        Me.scProjectObjects = New System.Windows.Forms.SplitContainer
        Me.treeProject = New Crownwood.DotNetMagic2005.Controls.TreeControl
        Me.lbFileContent = New System.Windows.Forms.Label
        Me.lstFileContent = New System.Windows.Forms.ListBox
        Me.DataGridPoints = New System.Windows.Forms.DataGridView
        Me.propProject = New System.Windows.Forms.PropertyGrid
        Me.barProject = New DevComponents.DotNetBar.Bar
        Me.btnProjectNewGroup = New DevComponents.DotNetBar.ButtonItem
        Me.btnProjectNewLayer = New DevComponents.DotNetBar.ButtonItem
        Me.btnProjectSearch = New DevComponents.DotNetBar.ButtonItem
        Me.btnImportMXMapMobileData = New DevComponents.DotNetBar.ButtonItem
        Me.btnExportMXMobileData = New DevComponents.DotNetBar.ButtonItem
        Me.btnProjectMoveUp = New DevComponents.DotNetBar.ButtonItem
        Me.btnProjectMoveDown = New DevComponents.DotNetBar.ButtonItem
        Me.btnShowProjectInfo = New DevComponents.DotNetBar.ButtonItem
        Me.btnProjectTreeView = New DevComponents.DotNetBar.ButtonItem
        Me.btnProjectExpand = New DevComponents.DotNetBar.ButtonItem
        Me.btnProjectCollapse = New DevComponents.DotNetBar.ButtonItem
        Me.btnProjectContent = New DevComponents.DotNetBar.ButtonItem
        Me.btnProjectFileContent = New DevComponents.DotNetBar.ButtonItem
        Me.btnProjectProperties = New DevComponents.DotNetBar.ButtonItem
        Me.tabLoadedMaps = New Crownwood.DotNetMagic2005.Controls.TabPage
        Me.scLMapsMain = New System.Windows.Forms.SplitContainer
        Me.scLMapsUMaps = New System.Windows.Forms.SplitContainer
        Me.treeMaps = New Crownwood.DotNetMagic2005.Controls.TreeControl
        Me.lstUserMaps = New System.Windows.Forms.ListBox
        Me.barUserMaps = New DevComponents.DotNetBar.Bar
        Me.btnUserMapsImport = New DevComponents.DotNetBar.ButtonItem
        Me.btnUserMapsCenter = New DevComponents.DotNetBar.ButtonItem
        Me.btnUserMapsUnload = New DevComponents.DotNetBar.ButtonItem
        Me.btnUserMapsMoveUp = New DevComponents.DotNetBar.ButtonItem
        Me.btnUserMapsMoveDown = New DevComponents.DotNetBar.ButtonItem
        Me.btnCalibrationTool = New DevComponents.DotNetBar.ButtonItem
        Me.propMaps = New System.Windows.Forms.PropertyGrid
        Me.barLoadedMaps = New DevComponents.DotNetBar.Bar
        Me.btnLMapsOpen = New DevComponents.DotNetBar.ButtonItem
        Me.btnLMapsSave = New DevComponents.DotNetBar.ButtonItem
        Me.btnLMapsTransferMaps = New DevComponents.DotNetBar.ButtonItem
        Me.btnTransferMXMobileMaps = New DevComponents.DotNetBar.ButtonItem
        Me.btnLMapsCenterMap = New DevComponents.DotNetBar.ButtonItem
        Me.btnLMapsOriginalZoom = New DevComponents.DotNetBar.ButtonItem
        Me.btnLMapsUnload = New DevComponents.DotNetBar.ButtonItem
        Me.btnLMapsMoveUp = New DevComponents.DotNetBar.ButtonItem
        Me.btnLMapsMoveDown = New DevComponents.DotNetBar.ButtonItem
        Me.btnLMapsMapLegend = New DevComponents.DotNetBar.ButtonItem
        Me.btnLMapsUMaps = New DevComponents.DotNetBar.ButtonItem
        Me.btnLMapsProperties = New DevComponents.DotNetBar.ButtonItem
        Me.btnLMapsDrawMapsTilesAreas = New DevComponents.DotNetBar.ButtonItem
        Me.tabMiniMaps = New Crownwood.DotNetMagic2005.Controls.TabPage
        Me.picMiniMap = New System.Windows.Forms.PictureBox
        Me.mnuMiniMaps = New Crownwood.DotNetMagic.Menus.MenuControl
        Me.cmdMiniMaps1 = New Crownwood.DotNetMagic.Menus.MenuCommand
        Me.cmdMiniMaps2 = New Crownwood.DotNetMagic.Menus.MenuCommand
        Me.tabToolbox = New Crownwood.DotNetMagic2005.Controls.TabPage
        Me.propMapScreen = New System.Windows.Forms.PropertyGrid
        Me.tabHistory = New Crownwood.DotNetMagic2005.Controls.TabPage
        Me.lstHistory = New System.Windows.Forms.ListBox
        Me.barHistory = New DevComponents.DotNetBar.Bar
        Me.btnUndo = New DevComponents.DotNetBar.ButtonItem
        Me.btnRedo = New DevComponents.DotNetBar.ButtonItem
        Me.btnClear = New DevComponents.DotNetBar.ButtonItem
        Me.btnHistoryOnOff = New DevComponents.DotNetBar.ButtonItem
        Me.ToolTipMenu = New ToolTip(Me.components)
        Me.tabExplorer.SuspendLayout()
        Me.tabProject.SuspendLayout()
        Me.scProjectMain.Panel1.SuspendLayout()
        Me.scProjectMain.Panel2.SuspendLayout()
        Me.scProjectMain.SuspendLayout()
        Me.scProjectObjects.Panel1.SuspendLayout()
        Me.scProjectObjects.Panel2.SuspendLayout()
        Me.scProjectObjects.SuspendLayout()
        CType(Me.DataGridPoints, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.barProject, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabLoadedMaps.SuspendLayout()
        Me.scLMapsMain.Panel1.SuspendLayout()
        Me.scLMapsMain.Panel2.SuspendLayout()
        Me.scLMapsMain.SuspendLayout()
        Me.scLMapsUMaps.Panel1.SuspendLayout()
        Me.scLMapsUMaps.Panel2.SuspendLayout()
        Me.scLMapsUMaps.SuspendLayout()
        CType(Me.barUserMaps, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.barLoadedMaps, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabMiniMaps.SuspendLayout()
        CType(Me.picMiniMap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabToolbox.SuspendLayout()
        Me.tabHistory.SuspendLayout()
        CType(Me.barHistory, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tabExplorer
        '
        Me.tabExplorer.AllowDragReorder = False
        Me.tabExplorer.AllowDrop = False
        Me.tabExplorer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabExplorer.IDE2005Style = Crownwood.DotNetMagic2005.Controls.IDE2005Style.StandardDark
        Me.tabExplorer.Location = New System.Drawing.Point(0, 0)
        Me.tabExplorer.Name = "tabExplorer"
        Me.tabExplorer.OfficeDockSides = False
        Me.tabExplorer.PositionTop = True
        Me.tabExplorer.RecordFocus = False
        Me.tabExplorer.SelectedIndex = 1
        Me.tabExplorer.ShowDropSelect = False
        Me.tabExplorer.Size = New System.Drawing.Size(486, 574)
        Me.tabExplorer.Style = Crownwood.DotNetMagic2005.Common.VisualStyle.Office2003
        Me.tabExplorer.TabIndex = 0
        Me.tabExplorer.TabPages.AddRange(New Crownwood.DotNetMagic2005.Controls.TabPage() {Me.tabProject, Me.tabLoadedMaps, Me.tabMiniMaps, Me.tabToolbox, Me.tabHistory})
        Me.tabExplorer.TextTips = True
        '
        'tabProject
        '
        Me.tabProject.AccessibleName = "tabProject"
        Me.tabProject.Controls.Add(Me.scProjectMain)
        Me.tabProject.Controls.Add(Me.barProject)
        Me.tabProject.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.tabProject.InactiveBackColor = System.Drawing.Color.Empty
        Me.tabProject.InactiveTextBackColor = System.Drawing.Color.Empty
        Me.tabProject.InactiveTextColor = System.Drawing.Color.Empty
        Me.tabProject.Location = New System.Drawing.Point(1, 24)
        Me.tabProject.Name = "tabProject"
        Me.tabProject.SelectBackColor = System.Drawing.Color.Empty
        Me.tabProject.Selected = False
        Me.tabProject.SelectTextBackColor = System.Drawing.Color.Empty
        Me.tabProject.SelectTextColor = System.Drawing.Color.Empty
        Me.tabProject.Size = New System.Drawing.Size(484, 549)
        Me.tabProject.TabIndex = 1
        Me.tabProject.Title = "Project"
        Me.tabProject.ToolTip = ""
        '
        'scProjectMain
        '
        Me.scProjectMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scProjectMain.Location = New System.Drawing.Point(0, 34)
        Me.scProjectMain.Name = "scProjectMain"
        Me.scProjectMain.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scProjectMain.Panel1
        '
        Me.scProjectMain.Panel1.Controls.Add(Me.scProjectObjects)
        '
        'scProjectMain.Panel2
        '
        Me.scProjectMain.Panel2.Controls.Add(Me.propProject)
        Me.scProjectMain.Panel2MinSize = 120
        Me.scProjectMain.Size = New System.Drawing.Size(484, 515)
        Me.scProjectMain.SplitterDistance = 229
        Me.scProjectMain.SplitterWidth = 5
        Me.scProjectMain.TabIndex = 6
        '
        'scProjectObjects
        '
        Me.scProjectObjects.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scProjectObjects.Location = New System.Drawing.Point(0, 0)
        Me.scProjectObjects.Name = "scProjectObjects"
        '
        'scProjectObjects.Panel1
        '
        Me.scProjectObjects.Panel1.Controls.Add(Me.treeProject)
        Me.scProjectObjects.Panel1.Controls.Add(Me.lbFileContent)
        Me.scProjectObjects.Panel1.Controls.Add(Me.lstFileContent)
        '
        'scProjectObjects.Panel2
        '
        Me.scProjectObjects.Panel2.Controls.Add(Me.DataGridPoints)
        Me.scProjectObjects.Size = New System.Drawing.Size(484, 229)
        Me.scProjectObjects.SplitterDistance = 238
        Me.scProjectObjects.SplitterWidth = 5
        Me.scProjectObjects.TabIndex = 4
        '
        'treeProject
        '
        Me.treeProject.AccessibleName = ""
        Me.treeProject.AllowDrop = True
        Me.treeProject.AutoEdit = False
        Me.treeProject.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.treeProject.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.treeProject.BorderStyle = Crownwood.DotNetMagic2005.Controls.TreeBorderStyle.Ridge
        Me.treeProject.CheckStates = Crownwood.DotNetMagic2005.Controls.CheckStates.Enabled
        Me.treeProject.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeProject.FocusNode = Nothing
        Me.treeProject.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.treeProject.HotBackColor = System.Drawing.Color.Empty
        Me.treeProject.HotForeColor = System.Drawing.Color.Empty
        Me.treeProject.Location = New System.Drawing.Point(0, 0)
        Me.treeProject.Name = "treeProject"
        Me.treeProject.SelectedNode = Nothing
        Me.treeProject.SelectedNoFocusBackColor = System.Drawing.SystemColors.Control
        Me.treeProject.SelectSameLevel = True
        Me.treeProject.Size = New System.Drawing.Size(238, 136)
        Me.treeProject.TabIndex = 2
        Me.treeProject.Text = "TreeControl1"
        '
        'lbFileContent
        '
        Me.lbFileContent.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lbFileContent.Location = New System.Drawing.Point(0, 136)
        Me.lbFileContent.Name = "lbFileContent"
        Me.lbFileContent.Size = New System.Drawing.Size(238, 17)
        Me.lbFileContent.TabIndex = 5
        Me.lbFileContent.Text = "File content"
        Me.lbFileContent.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lstFileContent
        '
        Me.lstFileContent.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lstFileContent.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lstFileContent.FormattingEnabled = True
        Me.lstFileContent.IntegralHeight = False
        Me.lstFileContent.Location = New System.Drawing.Point(0, 153)
        Me.lstFileContent.Name = "lstFileContent"
        Me.lstFileContent.Size = New System.Drawing.Size(238, 76)
        Me.lstFileContent.TabIndex = 4
        '
        'DataGridPoints
        '
        Me.DataGridPoints.AllowUserToAddRows = False
        Me.DataGridPoints.AllowUserToDeleteRows = False
        Me.DataGridPoints.AllowUserToOrderColumns = True
        Me.DataGridPoints.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.AliceBlue
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Arial Unicode MS", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.DataGridPoints.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridPoints.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DataGridPoints.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.Disable
        Me.DataGridPoints.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridPoints.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridPoints.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridPoints.GridColor = System.Drawing.SystemColors.Control
        Me.DataGridPoints.Location = New System.Drawing.Point(0, 0)
        Me.DataGridPoints.Name = "DataGridPoints"
        Me.DataGridPoints.ReadOnly = True
        Me.DataGridPoints.RowHeadersVisible = False
        Me.DataGridPoints.RowTemplate.Height = 16
        Me.DataGridPoints.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridPoints.ShowCellToolTips = False
        Me.DataGridPoints.ShowEditingIcon = False
        Me.DataGridPoints.Size = New System.Drawing.Size(241, 229)
        Me.DataGridPoints.TabIndex = 3
        '
        'propProject
        '
        Me.propProject.AccessibleName = ""
        Me.propProject.Dock = System.Windows.Forms.DockStyle.Fill
        Me.propProject.Location = New System.Drawing.Point(0, 0)
        Me.propProject.Name = "propProject"
        Me.propProject.Size = New System.Drawing.Size(484, 281)
        Me.propProject.TabIndex = 5
        Me.propProject.TabStop = False
        '
        'barProject
        '
        Me.barProject.BackColor = System.Drawing.SystemColors.Control
        Me.barProject.CanAutoHide = False
        Me.barProject.CanCustomize = False
        Me.barProject.CanDockBottom = False
        Me.barProject.CanDockLeft = False
        Me.barProject.CanDockRight = False
        Me.barProject.CanDockTab = False
        Me.barProject.CanReorderTabs = False
        Me.barProject.CanUndock = False
        Me.barProject.DisplayMoreItemsOnMenu = True
        Me.barProject.Dock = System.Windows.Forms.DockStyle.Top
        Me.barProject.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.barProject.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnProjectNewGroup, Me.btnProjectNewLayer, Me.btnProjectSearch, Me.btnImportMXMapMobileData, Me.btnExportMXMobileData, Me.btnProjectMoveUp, Me.btnProjectMoveDown, Me.btnShowProjectInfo, Me.btnProjectTreeView, Me.btnProjectContent, Me.btnProjectFileContent, Me.btnProjectProperties})
        Me.barProject.Location = New System.Drawing.Point(0, 0)
        Me.barProject.Name = "barProject"
        Me.barProject.PaddingBottom = 2
        Me.barProject.PaddingLeft = 2
        Me.barProject.PaddingRight = 2
        Me.barProject.PaddingTop = 2
        Me.barProject.RoundCorners = False
        Me.barProject.SaveLayoutChanges = False
        Me.barProject.Size = New System.Drawing.Size(484, 34)
        Me.barProject.Stretch = True
        Me.barProject.TabIndex = 6
        Me.barProject.TabStop = False
        '
        'btnProjectNewGroup
        '
        Me.btnProjectNewGroup.Image = CType(resources.GetObject("btnProjectNewGroup.Image"), System.Drawing.Image)
        Me.btnProjectNewGroup.Name = "btnProjectNewGroup"
        Me.btnProjectNewGroup.Text = "Insert New Group"
        Me.btnProjectNewGroup.Tooltip = "Insert New Group"
        '
        'btnProjectNewLayer
        '
        Me.btnProjectNewLayer.Image = CType(resources.GetObject("btnProjectNewLayer.Image"), System.Drawing.Image)
        Me.btnProjectNewLayer.Name = "btnProjectNewLayer"
        Me.btnProjectNewLayer.Text = "Insert New Layer"
        Me.btnProjectNewLayer.Tooltip = "Insert New Layer"
        '
        'btnProjectSearch
        '
        Me.btnProjectSearch.BeginGroup = True
        Me.btnProjectSearch.Image = CType(resources.GetObject("btnProjectSearch.Image"), System.Drawing.Image)
        Me.btnProjectSearch.Name = "btnProjectSearch"
        Me.btnProjectSearch.Text = "Project's Search"
        Me.btnProjectSearch.Tooltip = "Project's Search"
        '
        'btnImportMXMapMobileData
        '
        Me.btnImportMXMapMobileData.BeginGroup = True
        Me.btnImportMXMapMobileData.Image = CType(resources.GetObject("btnImportMXMapMobileData.Image"), System.Drawing.Image)
        Me.btnImportMXMapMobileData.Name = "btnImportMXMapMobileData"
        Me.btnImportMXMapMobileData.Text = "Import MXMap Mobile Files"
        Me.btnImportMXMapMobileData.Tooltip = "Import MXMap Mobile Files"
        '
        'btnExportMXMobileData
        '
        Me.btnExportMXMobileData.BeginGroup = True
        Me.btnExportMXMobileData.Image = CType(resources.GetObject("btnExportMXMobileData.Image"), System.Drawing.Image)
        Me.btnExportMXMobileData.Name = "btnExportMXMobileData"
        Me.btnExportMXMobileData.Text = "Export MXMobile Data"
        Me.btnExportMXMobileData.Tooltip = "Export MXMobile Data"
        '
        'btnProjectMoveUp
        '
        Me.btnProjectMoveUp.BeginGroup = True
        Me.btnProjectMoveUp.Image = CType(resources.GetObject("btnProjectMoveUp.Image"), System.Drawing.Image)
        Me.btnProjectMoveUp.Name = "btnProjectMoveUp"
        Me.btnProjectMoveUp.Text = "Move Object Up"
        Me.btnProjectMoveUp.Tooltip = "Move Object Up"
        '
        'btnProjectMoveDown
        '
        Me.btnProjectMoveDown.Image = CType(resources.GetObject("btnProjectMoveDown.Image"), System.Drawing.Image)
        Me.btnProjectMoveDown.Name = "btnProjectMoveDown"
        Me.btnProjectMoveDown.Text = "Move Object Down"
        Me.btnProjectMoveDown.Tooltip = "Move Object Down"
        '
        'btnShowProjectInfo
        '
        Me.btnShowProjectInfo.BeginGroup = True
        Me.btnShowProjectInfo.Image = CType(resources.GetObject("btnShowProjectInfo.Image"), System.Drawing.Image)
        Me.btnShowProjectInfo.Name = "btnShowProjectInfo"
        Me.btnShowProjectInfo.Text = "Show Project Info"
        Me.btnShowProjectInfo.Tooltip = "Show Project Info"
        '
        'btnProjectTreeView
        '
        Me.btnProjectTreeView.BeginGroup = True
        Me.btnProjectTreeView.Image = CType(resources.GetObject("btnProjectTreeView.Image"), System.Drawing.Image)
        Me.btnProjectTreeView.Name = "btnProjectTreeView"
        Me.btnProjectTreeView.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnProjectExpand, Me.btnProjectCollapse})
        Me.btnProjectTreeView.Text = "TreeView Commands"
        Me.btnProjectTreeView.Tooltip = "TreeView Commands"
        '
        'btnProjectExpand
        '
        Me.btnProjectExpand.Name = "btnProjectExpand"
        Me.btnProjectExpand.Text = "Expand All Nodes"
        '
        'btnProjectCollapse
        '
        Me.btnProjectCollapse.Name = "btnProjectCollapse"
        Me.btnProjectCollapse.Text = "Collapse All Nodes"
        '
        'btnProjectContent
        '
        Me.btnProjectContent.Image = CType(resources.GetObject("btnProjectContent.Image"), System.Drawing.Image)
        Me.btnProjectContent.Name = "btnProjectContent"
        Me.btnProjectContent.Text = "Project Content"
        Me.btnProjectContent.Tooltip = "Project Content"
        '
        'btnProjectFileContent
        '
        Me.btnProjectFileContent.Image = CType(resources.GetObject("btnProjectFileContent.Image"), System.Drawing.Image)
        Me.btnProjectFileContent.Name = "btnProjectFileContent"
        Me.btnProjectFileContent.Text = "File Content"
        Me.btnProjectFileContent.Tooltip = "File Content"
        '
        'btnProjectProperties
        '
        Me.btnProjectProperties.Image = CType(resources.GetObject("btnProjectProperties.Image"), System.Drawing.Image)
        Me.btnProjectProperties.Name = "btnProjectProperties"
        Me.btnProjectProperties.Text = "Project Properties"
        Me.btnProjectProperties.Tooltip = "Project Properties"
        '
        'tabLoadedMaps
        '
        Me.tabLoadedMaps.Controls.Add(Me.scLMapsMain)
        Me.tabLoadedMaps.Controls.Add(Me.barLoadedMaps)
        Me.tabLoadedMaps.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.tabLoadedMaps.InactiveBackColor = System.Drawing.Color.Empty
        Me.tabLoadedMaps.InactiveTextBackColor = System.Drawing.Color.Empty
        Me.tabLoadedMaps.InactiveTextColor = System.Drawing.Color.Empty
        Me.tabLoadedMaps.Location = New System.Drawing.Point(1, 24)
        Me.tabLoadedMaps.Name = "tabLoadedMaps"
        Me.tabLoadedMaps.SelectBackColor = System.Drawing.Color.Empty
        Me.tabLoadedMaps.SelectTextBackColor = System.Drawing.Color.Empty
        Me.tabLoadedMaps.SelectTextColor = System.Drawing.Color.Empty
        Me.tabLoadedMaps.Size = New System.Drawing.Size(484, 549)
        Me.tabLoadedMaps.TabIndex = 1
        Me.tabLoadedMaps.Title = "Maps"
        Me.tabLoadedMaps.ToolTip = ""
        '
        'scLMapsMain
        '
        Me.scLMapsMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scLMapsMain.Location = New System.Drawing.Point(0, 34)
        Me.scLMapsMain.Name = "scLMapsMain"
        Me.scLMapsMain.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scLMapsMain.Panel1
        '
        Me.scLMapsMain.Panel1.Controls.Add(Me.scLMapsUMaps)
        '
        'scLMapsMain.Panel2
        '
        Me.scLMapsMain.Panel2.Controls.Add(Me.propMaps)
        Me.scLMapsMain.Panel2MinSize = 120
        Me.scLMapsMain.Size = New System.Drawing.Size(484, 515)
        Me.scLMapsMain.SplitterDistance = 305
        Me.scLMapsMain.SplitterWidth = 5
        Me.scLMapsMain.TabIndex = 7
        '
        'scLMapsUMaps
        '
        Me.scLMapsUMaps.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scLMapsUMaps.Location = New System.Drawing.Point(0, 0)
        Me.scLMapsUMaps.Name = "scLMapsUMaps"
        '
        'scLMapsUMaps.Panel1
        '
        Me.scLMapsUMaps.Panel1.Controls.Add(Me.treeMaps)
        '
        'scLMapsUMaps.Panel2
        '
        Me.scLMapsUMaps.Panel2.Controls.Add(Me.lstUserMaps)
        Me.scLMapsUMaps.Panel2.Controls.Add(Me.barUserMaps)
        Me.scLMapsUMaps.Panel2Collapsed = True
        Me.scLMapsUMaps.Size = New System.Drawing.Size(484, 305)
        Me.scLMapsUMaps.SplitterDistance = 260
        Me.scLMapsUMaps.SplitterWidth = 5
        Me.scLMapsUMaps.TabIndex = 4
        '
        'treeMaps
        '
        Me.treeMaps.AutoEdit = False
        Me.treeMaps.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.treeMaps.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.treeMaps.BorderStyle = Crownwood.DotNetMagic2005.Controls.TreeBorderStyle.Ridge
        Me.treeMaps.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeMaps.FocusNode = Nothing
        Me.treeMaps.HotBackColor = System.Drawing.Color.Empty
        Me.treeMaps.HotForeColor = System.Drawing.Color.Empty
        Me.treeMaps.LabelEdit = False
        Me.treeMaps.Location = New System.Drawing.Point(0, 0)
        Me.treeMaps.Name = "treeMaps"
        Me.treeMaps.SelectedNode = Nothing
        Me.treeMaps.SelectedNoFocusBackColor = System.Drawing.SystemColors.Control
        Me.treeMaps.SelectSameLevel = True
        Me.treeMaps.Size = New System.Drawing.Size(484, 305)
        Me.treeMaps.TabIndex = 3
        Me.treeMaps.Text = "TreeControl1"
        '
        'lstUserMaps
        '
        Me.lstUserMaps.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstUserMaps.FormattingEnabled = True
        Me.lstUserMaps.IntegralHeight = False
        Me.lstUserMaps.Location = New System.Drawing.Point(0, 34)
        Me.lstUserMaps.Name = "lstUserMaps"
        Me.lstUserMaps.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstUserMaps.Size = New System.Drawing.Size(96, 66)
        Me.lstUserMaps.TabIndex = 6
        Me.lstUserMaps.Visible = False
        '
        'barUserMaps
        '
        Me.barUserMaps.BackColor = System.Drawing.SystemColors.Control
        Me.barUserMaps.CanAutoHide = False
        Me.barUserMaps.CanCustomize = False
        Me.barUserMaps.CanDockBottom = False
        Me.barUserMaps.CanDockLeft = False
        Me.barUserMaps.CanDockRight = False
        Me.barUserMaps.CanDockTab = False
        Me.barUserMaps.CanReorderTabs = False
        Me.barUserMaps.CanUndock = False
        Me.barUserMaps.DisplayMoreItemsOnMenu = True
        Me.barUserMaps.Dock = System.Windows.Forms.DockStyle.Top
        Me.barUserMaps.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.barUserMaps.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnUserMapsImport, Me.btnUserMapsCenter, Me.btnUserMapsUnload, Me.btnUserMapsMoveUp, Me.btnUserMapsMoveDown, Me.btnCalibrationTool})
        Me.barUserMaps.Location = New System.Drawing.Point(0, 0)
        Me.barUserMaps.Name = "barUserMaps"
        Me.barUserMaps.PaddingBottom = 2
        Me.barUserMaps.PaddingLeft = 2
        Me.barUserMaps.PaddingRight = 2
        Me.barUserMaps.PaddingTop = 2
        Me.barUserMaps.RoundCorners = False
        Me.barUserMaps.SaveLayoutChanges = False
        Me.barUserMaps.Size = New System.Drawing.Size(96, 34)
        Me.barUserMaps.Stretch = True
        Me.barUserMaps.TabIndex = 9
        Me.barUserMaps.TabStop = False
        Me.barUserMaps.Visible = False
        '
        'btnUserMapsImport
        '
        Me.btnUserMapsImport.Image = CType(resources.GetObject("btnUserMapsImport.Image"), System.Drawing.Image)
        Me.btnUserMapsImport.Name = "btnUserMapsImport"
        Me.btnUserMapsImport.Text = "Add User Maps"
        Me.btnUserMapsImport.Tooltip = "Add User Maps"
        '
        'btnUserMapsCenter
        '
        Me.btnUserMapsCenter.BeginGroup = True
        Me.btnUserMapsCenter.Image = CType(resources.GetObject("btnUserMapsCenter.Image"), System.Drawing.Image)
        Me.btnUserMapsCenter.Name = "btnUserMapsCenter"
        Me.btnUserMapsCenter.Text = "Center Map"
        Me.btnUserMapsCenter.Tooltip = "Center Map"
        '
        'btnUserMapsUnload
        '
        Me.btnUserMapsUnload.BeginGroup = True
        Me.btnUserMapsUnload.Image = CType(resources.GetObject("btnUserMapsUnload.Image"), System.Drawing.Image)
        Me.btnUserMapsUnload.Name = "btnUserMapsUnload"
        Me.btnUserMapsUnload.Text = "Unload"
        Me.btnUserMapsUnload.Tooltip = "Unload"
        '
        'btnUserMapsMoveUp
        '
        Me.btnUserMapsMoveUp.BeginGroup = True
        Me.btnUserMapsMoveUp.Image = CType(resources.GetObject("btnUserMapsMoveUp.Image"), System.Drawing.Image)
        Me.btnUserMapsMoveUp.Name = "btnUserMapsMoveUp"
        Me.btnUserMapsMoveUp.Text = "Map Up"
        Me.btnUserMapsMoveUp.Tooltip = "Map Up"
        '
        'btnUserMapsMoveDown
        '
        Me.btnUserMapsMoveDown.Image = CType(resources.GetObject("btnUserMapsMoveDown.Image"), System.Drawing.Image)
        Me.btnUserMapsMoveDown.Name = "btnUserMapsMoveDown"
        Me.btnUserMapsMoveDown.Text = "Map Down"
        Me.btnUserMapsMoveDown.Tooltip = "Map Down"
        '
        'btnCalibrationTool
        '
        Me.btnCalibrationTool.BeginGroup = True
        Me.btnCalibrationTool.Image = CType(resources.GetObject("btnCalibrationTool.Image"), System.Drawing.Image)
        Me.btnCalibrationTool.Name = "btnCalibrationTool"
        Me.btnCalibrationTool.Text = "Launch Calibration Tool"
        Me.btnCalibrationTool.Tooltip = "Launch Calibration Tool"
        '
        'propMaps
        '
        Me.propMaps.Dock = System.Windows.Forms.DockStyle.Fill
        Me.propMaps.Location = New System.Drawing.Point(0, 0)
        Me.propMaps.Name = "propMaps"
        Me.propMaps.Size = New System.Drawing.Size(484, 205)
        Me.propMaps.TabIndex = 8
        Me.propMaps.TabStop = False
        '
        'barLoadedMaps
        '
        Me.barLoadedMaps.BackColor = System.Drawing.SystemColors.Control
        Me.barLoadedMaps.CanAutoHide = False
        Me.barLoadedMaps.CanCustomize = False
        Me.barLoadedMaps.CanDockBottom = False
        Me.barLoadedMaps.CanDockLeft = False
        Me.barLoadedMaps.CanDockRight = False
        Me.barLoadedMaps.CanDockTab = False
        Me.barLoadedMaps.CanReorderTabs = False
        Me.barLoadedMaps.CanUndock = False
        Me.barLoadedMaps.DisplayMoreItemsOnMenu = True
        Me.barLoadedMaps.Dock = System.Windows.Forms.DockStyle.Top
        Me.barLoadedMaps.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.barLoadedMaps.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnLMapsOpen, Me.btnLMapsSave, Me.btnLMapsTransferMaps, Me.btnTransferMXMobileMaps, Me.btnLMapsCenterMap, Me.btnLMapsOriginalZoom, Me.btnLMapsUnload, Me.btnLMapsMoveUp, Me.btnLMapsMoveDown, Me.btnLMapsMapLegend, Me.btnLMapsUMaps, Me.btnLMapsProperties, Me.btnLMapsDrawMapsTilesAreas})
        Me.barLoadedMaps.Location = New System.Drawing.Point(0, 0)
        Me.barLoadedMaps.Name = "barLoadedMaps"
        Me.barLoadedMaps.PaddingBottom = 2
        Me.barLoadedMaps.PaddingLeft = 2
        Me.barLoadedMaps.PaddingRight = 2
        Me.barLoadedMaps.PaddingTop = 2
        Me.barLoadedMaps.RoundCorners = False
        Me.barLoadedMaps.SaveLayoutChanges = False
        Me.barLoadedMaps.Size = New System.Drawing.Size(484, 34)
        Me.barLoadedMaps.Stretch = True
        Me.barLoadedMaps.TabIndex = 8
        Me.barLoadedMaps.TabStop = False
        '
        'btnLMapsOpen
        '
        Me.btnLMapsOpen.Image = CType(resources.GetObject("btnLMapsOpen.Image"), System.Drawing.Image)
        Me.btnLMapsOpen.Name = "btnLMapsOpen"
        Me.btnLMapsOpen.Text = "Add Maps"
        Me.btnLMapsOpen.Tooltip = "Add Maps"
        '
        'btnLMapsSave
        '
        Me.btnLMapsSave.Image = CType(resources.GetObject("btnLMapsSave.Image"), System.Drawing.Image)
        Me.btnLMapsSave.Name = "btnLMapsSave"
        Me.btnLMapsSave.Text = "Save to Project"
        Me.btnLMapsSave.Tooltip = "Save to Project"
        '
        'btnLMapsTransferMaps
        '
        Me.btnLMapsTransferMaps.BeginGroup = True
        Me.btnLMapsTransferMaps.Image = CType(resources.GetObject("btnLMapsTransferMaps.Image"), System.Drawing.Image)
        Me.btnLMapsTransferMaps.Name = "btnLMapsTransferMaps"
        Me.btnLMapsTransferMaps.Text = "GpsToley Loaded Online Maps"
        Me.btnLMapsTransferMaps.Tooltip = "GpsToley Loaded Online Maps"
        '
        'btnTransferMXMobileMaps
        '
        Me.btnTransferMXMobileMaps.BeginGroup = True
        Me.btnTransferMXMobileMaps.Image = CType(resources.GetObject("btnTransferMXMobileMaps.Image"), System.Drawing.Image)
        Me.btnTransferMXMobileMaps.Name = "btnTransferMXMobileMaps"
        Me.btnTransferMXMobileMaps.Text = "GpsTool Loaded MXMobile Map Files"
        Me.btnTransferMXMobileMaps.Tooltip = "GpsTool Loaded MXMobile Map Files"
        '
        'btnLMapsCenterMap
        '
        Me.btnLMapsCenterMap.BeginGroup = True
        Me.btnLMapsCenterMap.Image = CType(resources.GetObject("btnLMapsCenterMap.Image"), System.Drawing.Image)
        Me.btnLMapsCenterMap.Name = "btnLMapsCenterMap"
        Me.btnLMapsCenterMap.Text = "Center Map"
        Me.btnLMapsCenterMap.Tooltip = "Center Map"
        '
        'btnLMapsOriginalZoom
        '
        Me.btnLMapsOriginalZoom.Image = CType(resources.GetObject("btnLMapsOriginalZoom.Image"), System.Drawing.Image)
        Me.btnLMapsOriginalZoom.Name = "btnLMapsOriginalZoom"
        Me.btnLMapsOriginalZoom.Text = "Original Zoom"
        Me.btnLMapsOriginalZoom.Tooltip = "Original Zoom"
        '
        'btnLMapsUnload
        '
        Me.btnLMapsUnload.BeginGroup = True
        Me.btnLMapsUnload.Image = CType(resources.GetObject("btnLMapsUnload.Image"), System.Drawing.Image)
        Me.btnLMapsUnload.Name = "btnLMapsUnload"
        Me.btnLMapsUnload.Text = "Unload"
        Me.btnLMapsUnload.Tooltip = "Unload"
        '
        'btnLMapsMoveUp
        '
        Me.btnLMapsMoveUp.BeginGroup = True
        Me.btnLMapsMoveUp.Image = CType(resources.GetObject("btnLMapsMoveUp.Image"), System.Drawing.Image)
        Me.btnLMapsMoveUp.Name = "btnLMapsMoveUp"
        Me.btnLMapsMoveUp.Text = "Map Up"
        Me.btnLMapsMoveUp.Tooltip = "Map Up"
        '
        'btnLMapsMoveDown
        '
        Me.btnLMapsMoveDown.Image = CType(resources.GetObject("btnLMapsMoveDown.Image"), System.Drawing.Image)
        Me.btnLMapsMoveDown.Name = "btnLMapsMoveDown"
        Me.btnLMapsMoveDown.Text = "Map Down"
        Me.btnLMapsMoveDown.Tooltip = "Map Down"
        '
        'btnLMapsMapLegend
        '
        Me.btnLMapsMapLegend.BeginGroup = True
        Me.btnLMapsMapLegend.Image = CType(resources.GetObject("btnLMapsMapLegend.Image"), System.Drawing.Image)
        Me.btnLMapsMapLegend.Name = "btnLMapsMapLegend"
        Me.btnLMapsMapLegend.Text = "Map Legend"
        Me.btnLMapsMapLegend.Tooltip = "Map Legend"
        '
        'btnLMapsUMaps
        '
        Me.btnLMapsUMaps.BeginGroup = True
        Me.btnLMapsUMaps.Image = CType(resources.GetObject("btnLMapsUMaps.Image"), System.Drawing.Image)
        Me.btnLMapsUMaps.Name = "btnLMapsUMaps"
        Me.btnLMapsUMaps.Text = "Add/Del User Maps"
        Me.btnLMapsUMaps.Tooltip = "Add/Del User Maps"
        Me.btnLMapsUMaps.Visible = False
        '
        'btnLMapsProperties
        '
        Me.btnLMapsProperties.Image = CType(resources.GetObject("btnLMapsProperties.Image"), System.Drawing.Image)
        Me.btnLMapsProperties.Name = "btnLMapsProperties"
        Me.btnLMapsProperties.Text = "Loaded Maps Properties"
        Me.btnLMapsProperties.Tooltip = "Loaded Maps Properties"
        '
        'btnLMapsDrawMapsTilesAreas
        '
        Me.btnLMapsDrawMapsTilesAreas.BeginGroup = True
        Me.btnLMapsDrawMapsTilesAreas.Image = CType(resources.GetObject("btnLMapsDrawMapsTilesAreas.Image"), System.Drawing.Image)
        Me.btnLMapsDrawMapsTilesAreas.Name = "btnLMapsDrawMapsTilesAreas"
        Me.btnLMapsDrawMapsTilesAreas.Text = "Search Data Tiles"
        Me.btnLMapsDrawMapsTilesAreas.Tooltip = "Search Data Tiles"
        '
        'tabMiniMaps
        '
        Me.tabMiniMaps.Controls.Add(Me.picMiniMap)
        Me.tabMiniMaps.Controls.Add(Me.mnuMiniMaps)
        Me.tabMiniMaps.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.tabMiniMaps.InactiveBackColor = System.Drawing.Color.Empty
        Me.tabMiniMaps.InactiveTextBackColor = System.Drawing.Color.Empty
        Me.tabMiniMaps.InactiveTextColor = System.Drawing.Color.Empty
        Me.tabMiniMaps.Location = New System.Drawing.Point(1, 24)
        Me.tabMiniMaps.Name = "tabMiniMaps"
        Me.tabMiniMaps.SelectBackColor = System.Drawing.Color.Empty
        Me.tabMiniMaps.Selected = False
        Me.tabMiniMaps.SelectTextBackColor = System.Drawing.Color.Empty
        Me.tabMiniMaps.SelectTextColor = System.Drawing.Color.Empty
        Me.tabMiniMaps.Size = New System.Drawing.Size(484, 549)
        Me.tabMiniMaps.TabIndex = 1
        Me.tabMiniMaps.Title = "Maps Miniature"
        Me.tabMiniMaps.ToolTip = ""
        '
        'picMiniMap
        '
        Me.picMiniMap.BackColor = System.Drawing.SystemColors.Window
        Me.picMiniMap.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picMiniMap.Cursor = System.Windows.Forms.Cursors.Default
        Me.picMiniMap.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picMiniMap.Location = New System.Drawing.Point(0, 25)
        Me.picMiniMap.Name = "picMiniMap"
        Me.picMiniMap.Size = New System.Drawing.Size(484, 524)
        Me.picMiniMap.TabIndex = 0
        Me.picMiniMap.TabStop = False
        '
        'mnuMiniMaps
        '
        Me.mnuMiniMaps.AllowLayered = True
        Me.mnuMiniMaps.AnimateStyle = Crownwood.DotNetMagic.Menus.Animation.System
        Me.mnuMiniMaps.AnimateTime = 100
        Me.mnuMiniMaps.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.mnuMiniMaps.Direction = Crownwood.DotNetMagic.Common.LayoutDirection.Horizontal
        Me.mnuMiniMaps.Dock = System.Windows.Forms.DockStyle.Top
        Me.mnuMiniMaps.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.mnuMiniMaps.HighlightTextColor = System.Drawing.SystemColors.MenuText
        Me.mnuMiniMaps.IgnoreF10 = False
        Me.mnuMiniMaps.Location = New System.Drawing.Point(0, 0)
        Me.mnuMiniMaps.MenuCommands.AddRange(New Crownwood.DotNetMagic.Menus.MenuCommand() {Me.cmdMiniMaps1, Me.cmdMiniMaps2})
        Me.mnuMiniMaps.Name = "mnuMiniMaps"
        Me.mnuMiniMaps.Size = New System.Drawing.Size(484, 25)
        Me.mnuMiniMaps.Style = Crownwood.DotNetMagic.Common.VisualStyle.IDE2005
        Me.mnuMiniMaps.TabIndex = 2
        Me.mnuMiniMaps.TabStop = False
        Me.mnuMiniMaps.Text = "smallControls1"
        '
        'cmdMiniMaps1
        '
        Me.cmdMiniMaps1.Description = ""
        Me.cmdMiniMaps1.Text = ""
        '
        'cmdMiniMaps2
        '
        Me.cmdMiniMaps2.Description = ""
        Me.cmdMiniMaps2.Text = ""
        '
        'tabToolbox
        '
        Me.tabToolbox.Controls.Add(Me.propMapScreen)
        Me.tabToolbox.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.tabToolbox.InactiveBackColor = System.Drawing.Color.Empty
        Me.tabToolbox.InactiveTextBackColor = System.Drawing.Color.Empty
        Me.tabToolbox.InactiveTextColor = System.Drawing.Color.Empty
        Me.tabToolbox.Location = New System.Drawing.Point(1, 24)
        Me.tabToolbox.Name = "tabToolbox"
        Me.tabToolbox.SelectBackColor = System.Drawing.Color.Empty
        Me.tabToolbox.Selected = False
        Me.tabToolbox.SelectTextBackColor = System.Drawing.Color.Empty
        Me.tabToolbox.SelectTextColor = System.Drawing.Color.Empty
        Me.tabToolbox.Size = New System.Drawing.Size(484, 549)
        Me.tabToolbox.TabIndex = 1
        Me.tabToolbox.Title = "Drawing Tools"
        Me.tabToolbox.ToolTip = ""
        '
        'propMapScreen
        '
        Me.propMapScreen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.propMapScreen.Location = New System.Drawing.Point(0, 0)
        Me.propMapScreen.Name = "propMapScreen"
        Me.propMapScreen.Size = New System.Drawing.Size(484, 549)
        Me.propMapScreen.TabIndex = 2
        Me.propMapScreen.TabStop = False
        '
        'tabHistory
        '
        Me.tabHistory.Controls.Add(Me.lstHistory)
        Me.tabHistory.Controls.Add(Me.barHistory)
        Me.tabHistory.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.tabHistory.InactiveBackColor = System.Drawing.Color.Empty
        Me.tabHistory.InactiveTextBackColor = System.Drawing.Color.Empty
        Me.tabHistory.InactiveTextColor = System.Drawing.Color.Empty
        Me.tabHistory.Location = New System.Drawing.Point(1, 24)
        Me.tabHistory.Name = "tabHistory"
        Me.tabHistory.SelectBackColor = System.Drawing.Color.Empty
        Me.tabHistory.Selected = False
        Me.tabHistory.SelectTextBackColor = System.Drawing.Color.Empty
        Me.tabHistory.SelectTextColor = System.Drawing.Color.Empty
        Me.tabHistory.Size = New System.Drawing.Size(484, 549)
        Me.tabHistory.TabIndex = 1
        Me.tabHistory.Title = "History"
        Me.tabHistory.ToolTip = ""
        '
        'lstHistory
        '
        Me.lstHistory.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstHistory.FormattingEnabled = True
        Me.lstHistory.HorizontalScrollbar = True
        Me.lstHistory.IntegralHeight = False
        Me.lstHistory.Location = New System.Drawing.Point(0, 34)
        Me.lstHistory.Name = "lstHistory"
        Me.lstHistory.Size = New System.Drawing.Size(484, 515)
        Me.lstHistory.TabIndex = 3
        '
        'barHistory
        '
        Me.barHistory.BackColor = System.Drawing.SystemColors.Control
        Me.barHistory.CanAutoHide = False
        Me.barHistory.CanCustomize = False
        Me.barHistory.CanDockBottom = False
        Me.barHistory.CanDockLeft = False
        Me.barHistory.CanDockRight = False
        Me.barHistory.CanDockTab = False
        Me.barHistory.CanReorderTabs = False
        Me.barHistory.CanUndock = False
        Me.barHistory.DisplayMoreItemsOnMenu = True
        Me.barHistory.Dock = System.Windows.Forms.DockStyle.Top
        Me.barHistory.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.barHistory.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnUndo, Me.btnRedo, Me.btnClear, Me.btnHistoryOnOff})
        Me.barHistory.Location = New System.Drawing.Point(0, 0)
        Me.barHistory.Name = "barHistory"
        Me.barHistory.PaddingBottom = 2
        Me.barHistory.PaddingLeft = 2
        Me.barHistory.PaddingRight = 2
        Me.barHistory.PaddingTop = 2
        Me.barHistory.RoundCorners = False
        Me.barHistory.SaveLayoutChanges = False
        Me.barHistory.Size = New System.Drawing.Size(484, 34)
        Me.barHistory.Stretch = True
        Me.barHistory.TabIndex = 9
        Me.barHistory.TabStop = False
        '
        'btnUndo
        '
        Me.btnUndo.Image = CType(resources.GetObject("btnUndo.Image"), System.Drawing.Image)
        Me.btnUndo.Name = "btnUndo"
        Me.btnUndo.Text = "Undo"
        Me.btnUndo.Tooltip = "Undo"
        '
        'btnRedo
        '
        Me.btnRedo.Image = CType(resources.GetObject("btnRedo.Image"), System.Drawing.Image)
        Me.btnRedo.Name = "btnRedo"
        Me.btnRedo.Text = "Redo"
        Me.btnRedo.Tooltip = "Redo"
        '
        'btnClear
        '
        Me.btnClear.BeginGroup = True
        Me.btnClear.Image = CType(resources.GetObject("btnClear.Image"), System.Drawing.Image)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Text = "Clear History"
        Me.btnClear.Tooltip = "Clear History"
        '
        'btnHistoryOnOff
        '
        Me.btnHistoryOnOff.BeginGroup = True
        Me.btnHistoryOnOff.Image = CType(resources.GetObject("btnHistoryOnOff.Image"), System.Drawing.Image)
        Me.btnHistoryOnOff.Name = "btnHistoryOnOff"
        Me.btnHistoryOnOff.Text = "OnOff"
        Me.btnHistoryOnOff.Tooltip = "OnOff"
        '
        'ToolTipMenu
        '
        Me.ToolTipMenu.AutomaticDelay = 200
        Me.ToolTipMenu.AutoPopDelay = 7000
        Me.ToolTipMenu.InitialDelay = 200
        Me.ToolTipMenu.ReshowDelay = 40
        '
        'frmExplorer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(486, 574)
        Me.Controls.Add(Me.tabExplorer)
        Me.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmExplorer"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Explorer"
        Me.tabExplorer.ResumeLayout(False)
        Me.tabProject.ResumeLayout(False)
        Me.scProjectMain.Panel1.ResumeLayout(False)
        Me.scProjectMain.Panel2.ResumeLayout(False)
        Me.scProjectMain.ResumeLayout(False)
        Me.scProjectObjects.Panel1.ResumeLayout(False)
        Me.scProjectObjects.Panel2.ResumeLayout(False)
        Me.scProjectObjects.ResumeLayout(False)
        CType(Me.DataGridPoints, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.barProject, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabLoadedMaps.ResumeLayout(False)
        Me.scLMapsMain.Panel1.ResumeLayout(False)
        Me.scLMapsMain.Panel2.ResumeLayout(False)
        Me.scLMapsMain.ResumeLayout(False)
        Me.scLMapsUMaps.Panel1.ResumeLayout(False)
        Me.scLMapsUMaps.Panel2.ResumeLayout(False)
        Me.scLMapsUMaps.ResumeLayout(False)
        CType(Me.barUserMaps, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.barLoadedMaps, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabMiniMaps.ResumeLayout(False)
        CType(Me.picMiniMap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabToolbox.ResumeLayout(False)
        Me.tabHistory.ResumeLayout(False)
        CType(Me.barHistory, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
