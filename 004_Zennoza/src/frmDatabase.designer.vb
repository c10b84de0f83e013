Partial Class frmDatabase
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDatabase))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.tbarDatabase = New Crownwood.DotNetMagic.Controls.ToolControl()
        Me.btnNew = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.SeparatorCommand1 = New Crownwood.DotNetMagic.Controls.Command.SeparatorCommand()
        Me.btnEdit = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.btnDelete = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.SeparatorCommand2 = New Crownwood.DotNetMagic.Controls.Command.SeparatorCommand()
        Me.btnSearch = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.SeparatorCommand3 = New Crownwood.DotNetMagic.Controls.Command.SeparatorCommand()
        Me.btnExport = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.SeparatorCommand4 = New Crownwood.DotNetMagic.Controls.Command.SeparatorCommand()
        Me.btnShowMap = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.SeparatorCommand5 = New Crownwood.DotNetMagic.Controls.Command.SeparatorCommand()
        Me.sbarDatabase = New Crownwood.DotNetMagic.Controls.StatusBarControl()
        Me.sbarInfo = New Crownwood.DotNetMagic.Controls.StatusPanel()
        Me.sbarNew = New Crownwood.DotNetMagic.Controls.StatusPanel()
        Me.sbarSearch = New Crownwood.DotNetMagic.Controls.StatusPanel()
        Me.GridData = New System.Windows.Forms.DataGridView()
        Me.splitMain = New System.Windows.Forms.SplitContainer()
        Me.pnlWeb = New System.Windows.Forms.Panel()
        Me.wbView = New System.Windows.Forms.WebBrowser()
        Me.tbarBrowser = New Crownwood.DotNetMagic.Controls.ToolControl()
        Me.btnSave = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.SeparatorCommand6 = New Crownwood.DotNetMagic.Controls.Command.SeparatorCommand()
        Me.btnPrintPreview = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.btnPrint = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.SeparatorCommand7 = New Crownwood.DotNetMagic.Controls.Command.SeparatorCommand()
        CType(Me.tbarDatabase, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitMain.Panel1.SuspendLayout()
        Me.splitMain.Panel2.SuspendLayout()
        Me.splitMain.SuspendLayout()
        Me.pnlWeb.SuspendLayout()
        CType(Me.tbarBrowser, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tbarDatabase
        '
        Me.tbarDatabase.Commands.AddRange(New Crownwood.DotNetMagic.Controls.Command.CommandBase() {Me.btnNew, Me.SeparatorCommand1, Me.btnEdit, Me.btnDelete, Me.SeparatorCommand2, Me.btnSearch, Me.SeparatorCommand3, Me.btnExport, Me.SeparatorCommand4, Me.btnShowMap, Me.SeparatorCommand5})
        Me.tbarDatabase.Location = New System.Drawing.Point(0, 0)
        Me.tbarDatabase.Name = "tbarDatabase"
        Me.tbarDatabase.Size = New System.Drawing.Size(558, 34)
        Me.tbarDatabase.Style = Crownwood.DotNetMagic.Common.VisualStyle.IDE2005
        Me.tbarDatabase.TabIndex = 1
        '
        'btnNew
        '
        Me.btnNew.ButtonStyle = Crownwood.DotNetMagic.Common.ButtonStyle.PushButton
        Me.btnNew.Image = CType(resources.GetObject("btnNew.Image"), System.Drawing.Image)
        Me.btnNew.Tag = Nothing
        Me.btnNew.Text = "Nový"
        Me.btnNew.Tooltip = "Vytvoří záznam nového objektu"
        '
        'SeparatorCommand1
        '
        Me.SeparatorCommand1.Tag = Nothing
        '
        'btnEdit
        '
        Me.btnEdit.Image = CType(resources.GetObject("resource.Image"), System.Drawing.Image)
        Me.btnEdit.Tag = Nothing
        Me.btnEdit.Text = "Zobrazit"
        Me.btnEdit.Tooltip = "Zobrazit vybraný objekt"
        '
        'btnDelete
        '
        Me.btnDelete.Image = CType(resources.GetObject("resource.Image1"), System.Drawing.Image)
        Me.btnDelete.Tag = Nothing
        Me.btnDelete.Text = "Smazat"
        Me.btnDelete.Tooltip = "Smaže vybraný objekt"
        '
        'SeparatorCommand2
        '
        Me.SeparatorCommand2.Tag = Nothing
        '
        'btnSearch
        '
        Me.btnSearch.Image = CType(resources.GetObject("btnSearch.Image"), System.Drawing.Image)
        Me.btnSearch.Tag = Nothing
        Me.btnSearch.Text = "Hledat"
        Me.btnSearch.Tooltip = "Hledat podle zadaných kriterií"
        '
        'SeparatorCommand3
        '
        Me.SeparatorCommand3.Tag = Nothing
        '
        'btnExport
        '
        Me.btnExport.Image = CType(resources.GetObject("btnExport.Image"), System.Drawing.Image)
        Me.btnExport.Tag = Nothing
        Me.btnExport.Text = "Export"
        '
        'SeparatorCommand4
        '
        Me.SeparatorCommand4.Tag = Nothing
        '
        'btnShowMap
        '
        Me.btnShowMap.ButtonStyle = Crownwood.DotNetMagic.Common.ButtonStyle.PushButton
        Me.btnShowMap.Image = CType(resources.GetObject("resource.Image2"), System.Drawing.Image)
        Me.btnShowMap.Pushed = True
        Me.btnShowMap.Tag = Nothing
        Me.btnShowMap.Text = ""
        Me.btnShowMap.Tooltip = "Zobrazit vybraný objekt v mapě"
        '
        'SeparatorCommand5
        '
        Me.SeparatorCommand5.Tag = Nothing
        '
        'sbarDatabase
        '
        Me.sbarDatabase.Location = New System.Drawing.Point(0, 244)
        Me.sbarDatabase.Name = "sbarDatabase"
        Me.sbarDatabase.Size = New System.Drawing.Size(558, 22)
        Me.sbarDatabase.SizingGrip = False
        Me.sbarDatabase.StatusPanels.AddRange(New Crownwood.DotNetMagic.Controls.StatusPanel() {Me.sbarInfo, Me.sbarNew, Me.sbarSearch})
        Me.sbarDatabase.Style = Crownwood.DotNetMagic.Common.VisualStyle.IDE2005
        Me.sbarDatabase.TabIndex = 2
        '
        'sbarInfo
        '
        Me.sbarInfo.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.sbarInfo.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.sbarInfo.AutoSizing = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.sbarInfo.Location = New System.Drawing.Point(2, 2)
        Me.sbarInfo.Name = "sbarInfo"
        Me.sbarInfo.Size = New System.Drawing.Size(0, 16)
        Me.sbarInfo.TabIndex = 0
        Me.sbarInfo.Text = "Class"
        '
        'sbarNew
        '
        Me.sbarNew.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.sbarNew.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.sbarNew.Image = CType(resources.GetObject("sbarNew.Image"), System.Drawing.Image)
        Me.sbarNew.Location = New System.Drawing.Point(2, 2)
        Me.sbarNew.Name = "sbarNew"
        Me.sbarNew.RequestedWidth = 180
        Me.sbarNew.Size = New System.Drawing.Size(180, 16)
        Me.sbarNew.TabIndex = 0
        Me.sbarNew.Text = "Nový objekt"
        '
        'sbarSearch
        '
        Me.sbarSearch.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.sbarSearch.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.sbarSearch.Image = CType(resources.GetObject("sbarSearch.Image"), System.Drawing.Image)
        Me.sbarSearch.Location = New System.Drawing.Point(2, 2)
        Me.sbarSearch.Name = "sbarSearch"
        Me.sbarSearch.RequestedWidth = 180
        Me.sbarSearch.Size = New System.Drawing.Size(180, 16)
        Me.sbarSearch.TabIndex = 0
        Me.sbarSearch.Text = "Hledaný objekt"
        '
        'GridData
        '
        Me.GridData.AllowUserToAddRows = False
        Me.GridData.AllowUserToDeleteRows = False
        Me.GridData.AllowUserToOrderColumns = True
        Me.GridData.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.AliceBlue
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Verdana", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.GridData.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.GridData.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.GridData.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.Disable
        Me.GridData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridData.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.GridData.GridColor = System.Drawing.SystemColors.Control
        Me.GridData.Location = New System.Drawing.Point(0, 0)
        Me.GridData.Name = "GridData"
        Me.GridData.ReadOnly = True
        Me.GridData.RowHeadersVisible = False
        Me.GridData.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.GridData.ShowCellToolTips = False
        Me.GridData.ShowEditingIcon = False
        Me.GridData.Size = New System.Drawing.Size(340, 210)
        Me.GridData.TabIndex = 3
        '
        'splitMain
        '
        Me.splitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitMain.Location = New System.Drawing.Point(0, 34)
        Me.splitMain.Name = "splitMain"
        '
        'splitMain.Panel1
        '
        Me.splitMain.Panel1.Controls.Add(Me.GridData)
        '
        'splitMain.Panel2
        '
        Me.splitMain.Panel2.Controls.Add(Me.pnlWeb)
        Me.splitMain.Panel2.Controls.Add(Me.tbarBrowser)
        Me.splitMain.Size = New System.Drawing.Size(558, 210)
        Me.splitMain.SplitterDistance = 340
        Me.splitMain.TabIndex = 4
        '
        'pnlWeb
        '
        Me.pnlWeb.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlWeb.Controls.Add(Me.wbView)
        Me.pnlWeb.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlWeb.Location = New System.Drawing.Point(0, 34)
        Me.pnlWeb.Name = "pnlWeb"
        Me.pnlWeb.Size = New System.Drawing.Size(214, 176)
        Me.pnlWeb.TabIndex = 0
        '
        'wbView
        '
        Me.wbView.AllowWebBrowserDrop = False
        Me.wbView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wbView.IsWebBrowserContextMenuEnabled = False
        Me.wbView.Location = New System.Drawing.Point(0, 0)
        Me.wbView.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wbView.Name = "wbView"
        Me.wbView.Size = New System.Drawing.Size(210, 172)
        Me.wbView.TabIndex = 0
        Me.wbView.WebBrowserShortcutsEnabled = False
        '
        'tbarBrowser
        '
        Me.tbarBrowser.Commands.AddRange(New Crownwood.DotNetMagic.Controls.Command.CommandBase() {Me.btnSave, Me.SeparatorCommand6, Me.btnPrintPreview, Me.btnPrint, Me.SeparatorCommand7})
        Me.tbarBrowser.ImageAndText = Crownwood.DotNetMagic.Controls.Command.ImageAndText.ImageOnly
        Me.tbarBrowser.Location = New System.Drawing.Point(0, 0)
        Me.tbarBrowser.Name = "tbarBrowser"
        Me.tbarBrowser.Size = New System.Drawing.Size(214, 34)
        Me.tbarBrowser.Style = Crownwood.DotNetMagic.Common.VisualStyle.IDE2005
        Me.tbarBrowser.TabIndex = 2
        Me.tbarBrowser.TextEdge = Crownwood.DotNetMagic.Common.TextEdge.FarLine
        '
        'btnSave
        '
        Me.btnSave.Image = CType(resources.GetObject("btnSave.Image"), System.Drawing.Image)
        Me.btnSave.Tag = Nothing
        Me.btnSave.Text = ""
        Me.btnSave.Tooltip = "Uložit náhled do souboru"
        '
        'SeparatorCommand6
        '
        Me.SeparatorCommand6.Tag = Nothing
        '
        'btnPrintPreview
        '
        Me.btnPrintPreview.Image = CType(resources.GetObject("btnPrintPreview.Image"), System.Drawing.Image)
        Me.btnPrintPreview.Tag = Nothing
        Me.btnPrintPreview.Text = ""
        Me.btnPrintPreview.Tooltip = "Zobrazit náhled tisku"
        '
        'btnPrint
        '
        Me.btnPrint.Image = CType(resources.GetObject("btnPrint.Image"), System.Drawing.Image)
        Me.btnPrint.Tag = Nothing
        Me.btnPrint.Text = ""
        Me.btnPrint.Tooltip = "Vytisknout aktuální záznam"
        '
        'SeparatorCommand7
        '
        Me.SeparatorCommand7.Tag = Nothing
        '
        'frmDatabase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(558, 266)
        Me.Controls.Add(Me.splitMain)
        Me.Controls.Add(Me.tbarDatabase)
        Me.Controls.Add(Me.sbarDatabase)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmDatabase"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Databáze"
        CType(Me.tbarDatabase, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.Panel1.ResumeLayout(False)
        Me.splitMain.Panel2.ResumeLayout(False)
        Me.splitMain.ResumeLayout(False)
        Me.pnlWeb.ResumeLayout(False)
        CType(Me.tbarBrowser, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tbarDatabase As Crownwood.DotNetMagic.Controls.ToolControl
    Friend WithEvents btnNew As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents btnDelete As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents btnSearch As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents sbarDatabase As Crownwood.DotNetMagic.Controls.StatusBarControl
    Friend WithEvents GridData As System.Windows.Forms.DataGridView
    Friend WithEvents sbarInfo As Crownwood.DotNetMagic.Controls.StatusPanel
    Friend WithEvents btnEdit As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents splitMain As System.Windows.Forms.SplitContainer
End Class
