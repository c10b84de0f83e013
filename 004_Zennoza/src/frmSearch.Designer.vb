<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSearch
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        Try
            If Disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(Disposing)
        End Try
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSearch))
        Me.tabSearchMain = New Crownwood.DotNetMagic2005.Controls.TabControl()
        Me.tabSearch = New Crownwood.DotNetMagic2005.Controls.TabPage()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkDrawLabels = New System.Windows.Forms.CheckBox()
        Me.lbSearchCount = New System.Windows.Forms.Label()
        Me.chkDrawSearchResult = New System.Windows.Forms.CheckBox()
        Me.chkSearchVisibleAreaOnly = New System.Windows.Forms.CheckBox()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.lbSearchResult = New System.Windows.Forms.Label()
        Me.lbSearchName = New System.Windows.Forms.Label()
        Me.lbSearchDataType = New System.Windows.Forms.Label()
        Me.lbSearchDatabase = New System.Windows.Forms.Label()
        Me.txtSearchName = New System.Windows.Forms.TextBox()
        Me.lstSearchResult = New System.Windows.Forms.ListBox()
        Me.cmbSearchDataType = New System.Windows.Forms.ComboBox()
        Me.cmbSearchDatabase = New System.Windows.Forms.ComboBox()
        Me.tabESearch = New Crownwood.DotNetMagic2005.Controls.TabPage()
        Me.pnlESearchInfo = New System.Windows.Forms.Panel()
        Me.lbESearchInfo = New System.Windows.Forms.Label()
        Me.lbSearchTableUrl = New System.Windows.Forms.LinkLabel()
        Me.lbSerachTableInfo = New System.Windows.Forms.Label()
        Me.btnContent = New System.Windows.Forms.Button()
        Me.btnGeometry = New System.Windows.Forms.Button()
        Me.chkDrawESearchResult = New System.Windows.Forms.CheckBox()
        Me.btnAddToProject = New System.Windows.Forms.Button()
        Me.lbESearchResultInfo = New System.Windows.Forms.Label()
        Me.cmbSearchCategories = New System.Windows.Forms.ComboBox()
        Me.lbESearchCategories = New System.Windows.Forms.Label()
        Me.lbESearchResult = New System.Windows.Forms.Label()
        Me.lstESearchResult = New System.Windows.Forms.ListBox()
        Me.chkESearchVisibleAreaOnly = New System.Windows.Forms.CheckBox()
        Me.txtSearchValue = New System.Windows.Forms.TextBox()
        Me.lbESearchValue = New System.Windows.Forms.Label()
        Me.btnESearch = New System.Windows.Forms.Button()
        Me.cmbSearchTables = New System.Windows.Forms.ComboBox()
        Me.lbESearchTables = New System.Windows.Forms.Label()
        Me.chkESearchDrawLabels = New System.Windows.Forms.CheckBox()
        Me.btnESearchClear = New System.Windows.Forms.Button()
        Me.tabJumpToCoordinate = New Crownwood.DotNetMagic2005.Controls.TabPage()
        Me.JumpDrawOnMapCheckBox = New System.Windows.Forms.CheckBox()
        Me.lbFormatY = New System.Windows.Forms.Label()
        Me.lbFormatX = New System.Windows.Forms.Label()
        Me.txtY = New System.Windows.Forms.TextBox()
        Me.txtX = New System.Windows.Forms.TextBox()
        Me.lbY = New System.Windows.Forms.Label()
        Me.lbX = New System.Windows.Forms.Label()
        Me.cmbCrdSys = New System.Windows.Forms.ComboBox()
        Me.lbCrdSys = New System.Windows.Forms.Label()
        Me.btnJump = New System.Windows.Forms.Button()
        Me.ttMain = New System.Windows.Forms.ToolTip(Me.components)
        Me.tabSearchMain.SuspendLayout()
        Me.tabSearch.SuspendLayout()
        Me.tabESearch.SuspendLayout()
        Me.pnlESearchInfo.SuspendLayout()
        Me.tabJumpToCoordinate.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabSearchMain
        '
        Me.tabSearchMain.AllowDragReorder = False
        Me.tabSearchMain.AllowDrop = False
        Me.tabSearchMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabSearchMain.Font = New System.Drawing.Font("", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.tabSearchMain.IDE2005Style = Crownwood.DotNetMagic2005.Controls.IDE2005Style.StandardDark
        Me.tabSearchMain.Location = New System.Drawing.Point(0, 0)
        Me.tabSearchMain.Name = "tabSearchMain"
        Me.tabSearchMain.OfficeDockSides = False
        Me.tabSearchMain.PositionTop = True
        Me.tabSearchMain.RecordFocus = False
        Me.tabSearchMain.SelectedIndex = 0
        Me.tabSearchMain.ShowDropSelect = False
        Me.tabSearchMain.Size = New System.Drawing.Size(329, 571)
        Me.tabSearchMain.Style = Crownwood.DotNetMagic2005.Common.VisualStyle.Office2003
        Me.tabSearchMain.TabIndex = 1
        Me.tabSearchMain.TabPages.AddRange(New Crownwood.DotNetMagic2005.Controls.TabPage() {Me.tabSearch, Me.tabESearch, Me.tabJumpToCoordinate})
        Me.tabSearchMain.TextTips = True
        '
        'tabSearch
        '
        Me.tabSearch.Controls.Add(Me.btnClear)
        Me.tabSearch.Controls.Add(Me.Label1)
        Me.tabSearch.Controls.Add(Me.chkDrawLabels)
        Me.tabSearch.Controls.Add(Me.lbSearchCount)
        Me.tabSearch.Controls.Add(Me.chkDrawSearchResult)
        Me.tabSearch.Controls.Add(Me.chkSearchVisibleAreaOnly)
        Me.tabSearch.Controls.Add(Me.btnSearch)
        Me.tabSearch.Controls.Add(Me.lbSearchResult)
        Me.tabSearch.Controls.Add(Me.lbSearchName)
        Me.tabSearch.Controls.Add(Me.lbSearchDataType)
        Me.tabSearch.Controls.Add(Me.lbSearchDatabase)
        Me.tabSearch.Controls.Add(Me.txtSearchName)
        Me.tabSearch.Controls.Add(Me.lstSearchResult)
        Me.tabSearch.Controls.Add(Me.cmbSearchDataType)
        Me.tabSearch.Controls.Add(Me.cmbSearchDatabase)
        Me.tabSearch.InactiveBackColor = System.Drawing.Color.Empty
        Me.tabSearch.InactiveTextBackColor = System.Drawing.Color.Empty
        Me.tabSearch.InactiveTextColor = System.Drawing.Color.Empty
        Me.tabSearch.Location = New System.Drawing.Point(1, 24)
        Me.tabSearch.Name = "tabSearch"
        Me.tabSearch.SelectBackColor = System.Drawing.Color.Empty
        Me.tabSearch.SelectTextBackColor = System.Drawing.Color.Empty
        Me.tabSearch.SelectTextColor = System.Drawing.Color.Empty
        Me.tabSearch.Size = New System.Drawing.Size(327, 546)
        Me.tabSearch.TabIndex = 1
        Me.tabSearch.Title = ""
        Me.tabSearch.ToolTip = ""
        '
        'btnClear
        '
        Me.btnClear.Enabled = False
        Me.btnClear.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClear.Location = New System.Drawing.Point(243, 111)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(74, 24)
        Me.btnClear.TabIndex = 14
        Me.btnClear.Text = ""
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(251, 98)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(66, 13)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = ""
        '
        'chkDrawLabels
        '
        Me.chkDrawLabels.AutoSize = True
        Me.chkDrawLabels.Location = New System.Drawing.Point(11, 520)
        Me.chkDrawLabels.Name = "chkDrawLabels"
        Me.chkDrawLabels.Size = New System.Drawing.Size(84, 17)
        Me.chkDrawLabels.TabIndex = 8
        Me.chkDrawLabels.Text = ""
        '
        'lbSearchCount
        '
        Me.lbSearchCount.Location = New System.Drawing.Point(219, 142)
        Me.lbSearchCount.Name = "lbSearchCount"
        Me.lbSearchCount.Size = New System.Drawing.Size(98, 13)
        Me.lbSearchCount.TabIndex = 4
        Me.lbSearchCount.Text = "0"
        Me.lbSearchCount.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkDrawSearchResult
        '
        Me.chkDrawSearchResult.AutoSize = True
        Me.chkDrawSearchResult.Location = New System.Drawing.Point(11, 496)
        Me.chkDrawSearchResult.Name = "chkDrawSearchResult"
        Me.chkDrawSearchResult.Size = New System.Drawing.Size(158, 17)
        Me.chkDrawSearchResult.TabIndex = 7
        Me.chkDrawSearchResult.Text = ""
        '
        'chkSearchVisibleAreaOnly
        '
        Me.chkSearchVisibleAreaOnly.AutoSize = True
        Me.chkSearchVisibleAreaOnly.Location = New System.Drawing.Point(11, 472)
        Me.chkSearchVisibleAreaOnly.Name = "chkSearchVisibleAreaOnly"
        Me.chkSearchVisibleAreaOnly.Size = New System.Drawing.Size(142, 17)
        Me.chkSearchVisibleAreaOnly.TabIndex = 6
        Me.chkSearchVisibleAreaOnly.Text = ""
        '
        'btnSearch
        '
        Me.btnSearch.Enabled = False
        Me.btnSearch.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSearch.Location = New System.Drawing.Point(243, 112)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(74, 24)
        Me.btnSearch.TabIndex = 2
        Me.btnSearch.Text = ""
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'lbSearchResult
        '
        Me.lbSearchResult.AutoSize = True
        Me.lbSearchResult.Location = New System.Drawing.Point(11, 142)
        Me.lbSearchResult.Name = "lbSearchResult"
        Me.lbSearchResult.Size = New System.Drawing.Size(37, 13)
        Me.lbSearchResult.TabIndex = 3
        Me.lbSearchResult.Text = ""
        '
        'lbSearchName
        '
        Me.lbSearchName.AutoSize = True
        Me.lbSearchName.Location = New System.Drawing.Point(11, 98)
        Me.lbSearchName.Name = "lbSearchName"
        Me.lbSearchName.Size = New System.Drawing.Size(34, 13)
        Me.lbSearchName.TabIndex = 0
        Me.lbSearchName.Text = ""
        '
        'lbSearchDataType
        '
        Me.lbSearchDataType.AutoSize = True
        Me.lbSearchDataType.Location = New System.Drawing.Point(11, 54)
        Me.lbSearchDataType.Name = "lbSearchDataType"
        Me.lbSearchDataType.Size = New System.Drawing.Size(31, 13)
        Me.lbSearchDataType.TabIndex = 11
        Me.lbSearchDataType.Text = ""
        '
        'lbSearchDatabase
        '
        Me.lbSearchDatabase.AutoSize = True
        Me.lbSearchDatabase.Location = New System.Drawing.Point(11, 10)
        Me.lbSearchDatabase.Name = "lbSearchDatabase"
        Me.lbSearchDatabase.Size = New System.Drawing.Size(53, 13)
        Me.lbSearchDatabase.TabIndex = 9
        Me.lbSearchDatabase.Text = ""
        '
        'txtSearchName
        '
        Me.txtSearchName.Font = New System.Drawing.Font("", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtSearchName.Location = New System.Drawing.Point(11, 114)
        Me.txtSearchName.Name = "txtSearchName"
        Me.txtSearchName.Size = New System.Drawing.Size(226, 21)
        Me.txtSearchName.TabIndex = 1
        '
        'lstSearchResult
        '
        Me.lstSearchResult.Font = New System.Drawing.Font("", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lstSearchResult.HorizontalScrollbar = True
        Me.lstSearchResult.IntegralHeight = False
        Me.lstSearchResult.Location = New System.Drawing.Point(11, 158)
        Me.lstSearchResult.Name = "lstSearchResult"
        Me.lstSearchResult.Size = New System.Drawing.Size(306, 303)
        Me.lstSearchResult.TabIndex = 5
        '
        'cmbSearchDataType
        '
        Me.cmbSearchDataType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSearchDataType.Font = New System.Drawing.Font("", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.cmbSearchDataType.Location = New System.Drawing.Point(11, 70)
        Me.cmbSearchDataType.Name = "cmbSearchDataType"
        Me.cmbSearchDataType.Size = New System.Drawing.Size(306, 21)
        Me.cmbSearchDataType.TabIndex = 12
        '
        'cmbSearchDatabase
        '
        Me.cmbSearchDatabase.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSearchDatabase.Font = New System.Drawing.Font("", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.cmbSearchDatabase.Location = New System.Drawing.Point(11, 26)
        Me.cmbSearchDatabase.Name = "cmbSearchDatabase"
        Me.cmbSearchDatabase.Size = New System.Drawing.Size(306, 21)
        Me.cmbSearchDatabase.TabIndex = 10
        '
        'tabESearch
        '
        Me.tabESearch.Controls.Add(Me.pnlESearchInfo)
        Me.tabESearch.Controls.Add(Me.lbSearchTableUrl)
        Me.tabESearch.Controls.Add(Me.lbSerachTableInfo)
        Me.tabESearch.Controls.Add(Me.btnContent)
        Me.tabESearch.Controls.Add(Me.btnGeometry)
        Me.tabESearch.Controls.Add(Me.chkDrawESearchResult)
        Me.tabESearch.Controls.Add(Me.btnAddToProject)
        Me.tabESearch.Controls.Add(Me.lbESearchResultInfo)
        Me.tabESearch.Controls.Add(Me.cmbSearchCategories)
        Me.tabESearch.Controls.Add(Me.lbESearchCategories)
        Me.tabESearch.Controls.Add(Me.lbESearchResult)
        Me.tabESearch.Controls.Add(Me.lstESearchResult)
        Me.tabESearch.Controls.Add(Me.chkESearchVisibleAreaOnly)
        Me.tabESearch.Controls.Add(Me.txtSearchValue)
        Me.tabESearch.Controls.Add(Me.lbESearchValue)
        Me.tabESearch.Controls.Add(Me.btnESearch)
        Me.tabESearch.Controls.Add(Me.cmbSearchTables)
        Me.tabESearch.Controls.Add(Me.lbESearchTables)
        Me.tabESearch.Controls.Add(Me.chkESearchDrawLabels)
        Me.tabESearch.Controls.Add(Me.btnESearchClear)
        Me.tabESearch.InactiveBackColor = System.Drawing.Color.Empty
        Me.tabESearch.InactiveTextBackColor = System.Drawing.Color.Empty
        Me.tabESearch.InactiveTextColor = System.Drawing.Color.Empty
        Me.tabESearch.Location = New System.Drawing.Point(1, 24)
        Me.tabESearch.Name = "tabESearch"
        Me.tabESearch.SelectBackColor = System.Drawing.Color.Empty
        Me.tabESearch.Selected = False
        Me.tabESearch.SelectTextBackColor = System.Drawing.Color.Empty
        Me.tabESearch.SelectTextColor = System.Drawing.Color.Empty
        Me.tabESearch.Size = New System.Drawing.Size(327, 546)
        Me.tabESearch.TabIndex = 4
        Me.tabESearch.Title = ""
        Me.tabESearch.ToolTip = ""
        '
        'pnlESearchInfo
        '
        Me.pnlESearchInfo.BackColor = System.Drawing.SystemColors.Control
        Me.pnlESearchInfo.Controls.Add(Me.lbESearchInfo)
        Me.pnlESearchInfo.Location = New System.Drawing.Point(11, 291)
        Me.pnlESearchInfo.Name = "pnlESearchInfo"
        Me.pnlESearchInfo.Size = New System.Drawing.Size(295, 74)
        Me.pnlESearchInfo.TabIndex = 20
        '
        'lbESearchInfo
        '
        Me.lbESearchInfo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lbESearchInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbESearchInfo.Location = New System.Drawing.Point(13, 10)
        Me.lbESearchInfo.Name = "lbESearchInfo"
        Me.lbESearchInfo.Size = New System.Drawing.Size(259, 53)
        Me.lbESearchInfo.TabIndex = 0
        Me.lbESearchInfo.Text = ""
        Me.lbESearchInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbSearchTableUrl
        '
        Me.lbSearchTableUrl.AutoSize = True
        Me.lbSearchTableUrl.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lbSearchTableUrl.Location = New System.Drawing.Point(80, 78)
        Me.lbSearchTableUrl.Name = "lbSearchTableUrl"
        Me.lbSearchTableUrl.Size = New System.Drawing.Size(85, 13)
        Me.lbSearchTableUrl.TabIndex = 4
        Me.lbSearchTableUrl.TabStop = True
        Me.lbSearchTableUrl.Text = ""
        '
        'lbSerachTableInfo
        '
        Me.lbSerachTableInfo.Location = New System.Drawing.Point(80, 34)
        Me.lbSerachTableInfo.Name = "lbSerachTableInfo"
        Me.lbSerachTableInfo.Size = New System.Drawing.Size(236, 42)
        Me.lbSerachTableInfo.TabIndex = 3
        Me.lbSerachTableInfo.Text = ""
        '
        'btnContent
        '
        Me.btnContent.Image = CType(resources.GetObject("btnContent.Image"), System.Drawing.Image)
        Me.btnContent.Location = New System.Drawing.Point(11, 430)
        Me.btnContent.Name = "btnContent"
        Me.btnContent.Size = New System.Drawing.Size(59, 40)
        Me.btnContent.TabIndex = 16
        Me.ttMain.SetToolTip(Me.btnContent, "")
        Me.btnContent.UseVisualStyleBackColor = True
        '
        'btnGeometry
        '
        Me.btnGeometry.Image = CType(resources.GetObject("btnGeometry.Image"), System.Drawing.Image)
        Me.btnGeometry.Location = New System.Drawing.Point(11, 384)
        Me.btnGeometry.Name = "btnGeometry"
        Me.btnGeometry.Size = New System.Drawing.Size(59, 40)
        Me.btnGeometry.TabIndex = 15
        Me.ttMain.SetToolTip(Me.btnGeometry, "")
        Me.btnGeometry.UseVisualStyleBackColor = True
        '
        'chkDrawESearchResult
        '
        Me.chkDrawESearchResult.AutoSize = True
        Me.chkDrawESearchResult.Location = New System.Drawing.Point(80, 178)
        Me.chkDrawESearchResult.Name = "chkDrawESearchResult"
        Me.chkDrawESearchResult.Size = New System.Drawing.Size(158, 17)
        Me.chkDrawESearchResult.TabIndex = 10
        Me.chkDrawESearchResult.Text = ""
        Me.chkDrawESearchResult.UseVisualStyleBackColor = True
        '
        'btnAddToProject
        '
        Me.btnAddToProject.Image = CType(resources.GetObject("btnAddToProject.Image"), System.Drawing.Image)
        Me.btnAddToProject.Location = New System.Drawing.Point(11, 476)
        Me.btnAddToProject.Name = "btnAddToProject"
        Me.btnAddToProject.Size = New System.Drawing.Size(59, 40)
        Me.btnAddToProject.TabIndex = 17
        Me.ttMain.SetToolTip(Me.btnAddToProject, "")
        Me.btnAddToProject.UseVisualStyleBackColor = True
        '
        'lbESearchResultInfo
        '
        Me.lbESearchResultInfo.AutoSize = True
        Me.lbESearchResultInfo.Location = New System.Drawing.Point(11, 525)
        Me.lbESearchResultInfo.Name = "lbESearchResultInfo"
        Me.lbESearchResultInfo.Size = New System.Drawing.Size(261, 13)
        Me.lbESearchResultInfo.TabIndex = 18
        Me.lbESearchResultInfo.Text = ""
        '
        'cmbSearchCategories
        '
        Me.cmbSearchCategories.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSearchCategories.FormattingEnabled = True
        Me.cmbSearchCategories.Location = New System.Drawing.Point(80, 101)
        Me.cmbSearchCategories.Name = "cmbSearchCategories"
        Me.cmbSearchCategories.Size = New System.Drawing.Size(236, 21)
        Me.cmbSearchCategories.TabIndex = 6
        '
        'lbESearchCategories
        '
        Me.lbESearchCategories.AutoSize = True
        Me.lbESearchCategories.Location = New System.Drawing.Point(11, 104)
        Me.lbESearchCategories.Name = "lbESearchCategories"
        Me.lbESearchCategories.Size = New System.Drawing.Size(31, 13)
        Me.lbESearchCategories.TabIndex = 5
        Me.lbESearchCategories.Text = ""
        '
        'lbESearchResult
        '
        Me.lbESearchResult.AutoSize = True
        Me.lbESearchResult.Location = New System.Drawing.Point(11, 254)
        Me.lbESearchResult.Name = "lbESearchResult"
        Me.lbESearchResult.Size = New System.Drawing.Size(37, 13)
        Me.lbESearchResult.TabIndex = 13
        Me.lbESearchResult.Text = ""
        '
        'lstESearchResult
        '
        Me.lstESearchResult.FormattingEnabled = True
        Me.lstESearchResult.IntegralHeight = False
        Me.lstESearchResult.Location = New System.Drawing.Point(80, 254)
        Me.lstESearchResult.Name = "lstESearchResult"
        Me.lstESearchResult.Size = New System.Drawing.Size(236, 262)
        Me.lstESearchResult.TabIndex = 14
        '
        'chkESearchVisibleAreaOnly
        '
        Me.chkESearchVisibleAreaOnly.AutoSize = True
        Me.chkESearchVisibleAreaOnly.Location = New System.Drawing.Point(80, 155)
        Me.chkESearchVisibleAreaOnly.Name = "chkESearchVisibleAreaOnly"
        Me.chkESearchVisibleAreaOnly.Size = New System.Drawing.Size(142, 17)
        Me.chkESearchVisibleAreaOnly.TabIndex = 9
        Me.chkESearchVisibleAreaOnly.Text = ""
        Me.chkESearchVisibleAreaOnly.UseVisualStyleBackColor = True
        '
        'txtSearchValue
        '
        Me.txtSearchValue.Location = New System.Drawing.Point(80, 128)
        Me.txtSearchValue.Name = "txtSearchValue"
        Me.txtSearchValue.Size = New System.Drawing.Size(236, 21)
        Me.txtSearchValue.TabIndex = 8
        '
        'lbESearchValue
        '
        Me.lbESearchValue.AutoSize = True
        Me.lbESearchValue.Location = New System.Drawing.Point(11, 131)
        Me.lbESearchValue.Name = "lbESearchValue"
        Me.lbESearchValue.Size = New System.Drawing.Size(33, 13)
        Me.lbESearchValue.TabIndex = 7
        Me.lbESearchValue.Text = ""
        '
        'btnESearch
        '
        Me.btnESearch.Location = New System.Drawing.Point(242, 224)
        Me.btnESearch.Name = "btnESearch"
        Me.btnESearch.Size = New System.Drawing.Size(74, 24)
        Me.btnESearch.TabIndex = 12
        Me.btnESearch.Text = ""
        Me.btnESearch.UseVisualStyleBackColor = True
        '
        'cmbSearchTables
        '
        Me.cmbSearchTables.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSearchTables.FormattingEnabled = True
        Me.cmbSearchTables.Location = New System.Drawing.Point(80, 10)
        Me.cmbSearchTables.Name = "cmbSearchTables"
        Me.cmbSearchTables.Size = New System.Drawing.Size(236, 21)
        Me.cmbSearchTables.TabIndex = 2
        '
        'lbESearchTables
        '
        Me.lbESearchTables.AutoSize = True
        Me.lbESearchTables.Location = New System.Drawing.Point(11, 13)
        Me.lbESearchTables.Name = "lbESearchTables"
        Me.lbESearchTables.Size = New System.Drawing.Size(53, 13)
        Me.lbESearchTables.TabIndex = 1
        Me.lbESearchTables.Text = ""
        '
        'chkESearchDrawLabels
        '
        Me.chkESearchDrawLabels.AutoSize = True
        Me.chkESearchDrawLabels.Location = New System.Drawing.Point(80, 201)
        Me.chkESearchDrawLabels.Name = "chkESearchDrawLabels"
        Me.chkESearchDrawLabels.Size = New System.Drawing.Size(84, 17)
        Me.chkESearchDrawLabels.TabIndex = 11
        Me.chkESearchDrawLabels.Text = ""
        '
        'btnESearchClear
        '
        Me.btnESearchClear.Enabled = False
        Me.btnESearchClear.Location = New System.Drawing.Point(162, 224)
        Me.btnESearchClear.Name = "btnESearchClear"
        Me.btnESearchClear.Size = New System.Drawing.Size(74, 24)
        Me.btnESearchClear.TabIndex = 21
        Me.btnESearchClear.Text = ""
        Me.btnESearchClear.UseVisualStyleBackColor = True
        '
        'tabJumpToCoordinate
        '
        Me.tabJumpToCoordinate.Controls.Add(Me.JumpDrawOnMapCheckBox)
        Me.tabJumpToCoordinate.Controls.Add(Me.lbFormatY)
        Me.tabJumpToCoordinate.Controls.Add(Me.lbFormatX)
        Me.tabJumpToCoordinate.Controls.Add(Me.txtY)
        Me.tabJumpToCoordinate.Controls.Add(Me.txtX)
        Me.tabJumpToCoordinate.Controls.Add(Me.lbY)
        Me.tabJumpToCoordinate.Controls.Add(Me.lbX)
        Me.tabJumpToCoordinate.Controls.Add(Me.cmbCrdSys)
        Me.tabJumpToCoordinate.Controls.Add(Me.lbCrdSys)
        Me.tabJumpToCoordinate.Controls.Add(Me.btnJump)
        Me.tabJumpToCoordinate.InactiveBackColor = System.Drawing.Color.Empty
        Me.tabJumpToCoordinate.InactiveTextBackColor = System.Drawing.Color.Empty
        Me.tabJumpToCoordinate.InactiveTextColor = System.Drawing.Color.Empty
        Me.tabJumpToCoordinate.Location = New System.Drawing.Point(1, 24)
        Me.tabJumpToCoordinate.Name = "tabJumpToCoordinate"
        Me.tabJumpToCoordinate.SelectBackColor = System.Drawing.Color.Empty
        Me.tabJumpToCoordinate.Selected = False
        Me.tabJumpToCoordinate.SelectTextBackColor = System.Drawing.Color.Empty
        Me.tabJumpToCoordinate.SelectTextColor = System.Drawing.Color.Empty
        Me.tabJumpToCoordinate.Size = New System.Drawing.Size(327, 546)
        Me.tabJumpToCoordinate.TabIndex = 5
        Me.tabJumpToCoordinate.Title = ""
        Me.tabJumpToCoordinate.ToolTip = ""
        '
        'JumpDrawOnMapCheckBox
        '
        Me.JumpDrawOnMapCheckBox.AutoSize = True
        Me.JumpDrawOnMapCheckBox.Location = New System.Drawing.Point(108, 123)
        Me.JumpDrawOnMapCheckBox.Name = "JumpDrawOnMapCheckBox"
        Me.JumpDrawOnMapCheckBox.Size = New System.Drawing.Size(89, 17)
        Me.JumpDrawOnMapCheckBox.TabIndex = 11
        Me.JumpDrawOnMapCheckBox.Text = ""
        Me.JumpDrawOnMapCheckBox.UseVisualStyleBackColor = True
        '
        'lbFormatY
        '
        Me.lbFormatY.AutoSize = True
        Me.lbFormatY.ForeColor = System.Drawing.Color.SeaGreen
        Me.lbFormatY.Location = New System.Drawing.Point(162, 71)
        Me.lbFormatY.Name = "lbFormatY"
        Me.lbFormatY.Size = New System.Drawing.Size(50, 13)
        Me.lbFormatY.TabIndex = 9
        Me.lbFormatY.Text = ""
        '
        'lbFormatX
        '
        Me.lbFormatX.AutoSize = True
        Me.lbFormatX.ForeColor = System.Drawing.Color.SeaGreen
        Me.lbFormatX.Location = New System.Drawing.Point(8, 71)
        Me.lbFormatX.Name = "lbFormatX"
        Me.lbFormatX.Size = New System.Drawing.Size(50, 13)
        Me.lbFormatX.TabIndex = 8
        Me.lbFormatX.Text = ""
        '
        'txtY
        '
        Me.txtY.Location = New System.Drawing.Point(165, 87)
        Me.txtY.Name = "txtY"
        Me.txtY.Size = New System.Drawing.Size(151, 21)
        Me.txtY.TabIndex = 6
        '
        'txtX
        '
        Me.txtX.Location = New System.Drawing.Point(11, 87)
        Me.txtX.Name = "txtX"
        Me.txtX.Size = New System.Drawing.Size(148, 21)
        Me.txtX.TabIndex = 5
        '
        'lbY
        '
        Me.lbY.AutoSize = True
        Me.lbY.Location = New System.Drawing.Point(162, 54)
        Me.lbY.Name = "lbY"
        Me.lbY.Size = New System.Drawing.Size(46, 13)
        Me.lbY.TabIndex = 4
        Me.lbY.Text = ""
        '
        'lbX
        '
        Me.lbX.AutoSize = True
        Me.lbX.Location = New System.Drawing.Point(8, 54)
        Me.lbX.Name = "lbX"
        Me.lbX.Size = New System.Drawing.Size(54, 13)
        Me.lbX.TabIndex = 3
        Me.lbX.Text = ""
        '
        'cmbCrdSys
        '
        Me.cmbCrdSys.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCrdSys.FormattingEnabled = True
        Me.cmbCrdSys.Location = New System.Drawing.Point(11, 26)
        Me.cmbCrdSys.Name = "cmbCrdSys"
        Me.cmbCrdSys.Size = New System.Drawing.Size(305, 21)
        Me.cmbCrdSys.TabIndex = 2
        '
        'lbCrdSys
        '
        Me.lbCrdSys.AutoSize = True
        Me.lbCrdSys.Location = New System.Drawing.Point(8, 10)
        Me.lbCrdSys.Name = "lbCrdSys"
        Me.lbCrdSys.Size = New System.Drawing.Size(98, 13)
        Me.lbCrdSys.TabIndex = 1
        Me.lbCrdSys.Text = ""
        '
        'btnJump
        '
        Me.btnJump.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnJump.Location = New System.Drawing.Point(11, 118)
        Me.btnJump.Name = "btnJump"
        Me.btnJump.Size = New System.Drawing.Size(74, 24)
        Me.btnJump.TabIndex = 7
        Me.btnJump.Text = ""
        Me.btnJump.UseVisualStyleBackColor = True
        '
        'ttMain
        '
        Me.ttMain.AutoPopDelay = 7000
        Me.ttMain.InitialDelay = 200
        Me.ttMain.ReshowDelay = 100
        '
        'frmSearch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(329, 571)
        Me.Controls.Add(Me.tabSearchMain)
        Me.Font = New System.Drawing.Font("", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSearch"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = ""
        Me.tabSearchMain.ResumeLayout(False)
        Me.tabSearch.ResumeLayout(False)
        Me.tabSearch.PerformLayout()
        Me.tabESearch.ResumeLayout(False)
        Me.tabESearch.PerformLayout()
        Me.pnlESearchInfo.ResumeLayout(False)
        Me.tabJumpToCoordinate.ResumeLayout(False)
        Me.tabJumpToCoordinate.PerformLayout()
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents tabSearchMain As Crownwood.DotNetMagic2005.Controls.TabControl
    Friend WithEvents tabSearch As Crownwood.DotNetMagic2005.Controls.TabPage
    Friend WithEvents chkDrawLabels As System.Windows.Forms.CheckBox
    Friend WithEvents lbSearchCount As System.Windows.Forms.Label
    Friend WithEvents chkDrawSearchResult As System.Windows.Forms.CheckBox
    Friend WithEvents chkSearchVisibleAreaOnly As System.Windows.Forms.CheckBox
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents lbSearchResult As System.Windows.Forms.Label
    Friend WithEvents lbSearchName As System.Windows.Forms.Label
    Friend WithEvents lbSearchDataType As System.Windows.Forms.Label
    Friend WithEvents lbSearchDatabase As System.Windows.Forms.Label
    Friend WithEvents txtSearchName As System.Windows.Forms.TextBox
    Friend WithEvents lstSearchResult As System.Windows.Forms.ListBox
    Friend WithEvents cmbSearchDataType As System.Windows.Forms.ComboBox
    Friend WithEvents cmbSearchDatabase As System.Windows.Forms.ComboBox
    Friend WithEvents tabESearch As Crownwood.DotNetMagic2005.Controls.TabPage
    Friend WithEvents tabJumpToCoordinate As Crownwood.DotNetMagic2005.Controls.TabPage
    Friend WithEvents lbY As System.Windows.Forms.Label
    Friend WithEvents txtY As System.Windows.Forms.TextBox
    Friend WithEvents txtX As System.Windows.Forms.TextBox
    Friend WithEvents lbX As System.Windows.Forms.Label
    Friend WithEvents cmbCrdSys As System.Windows.Forms.ComboBox
    Friend WithEvents lbCrdSys As System.Windows.Forms.Label
    Friend WithEvents btnJump As System.Windows.Forms.Button
    Friend WithEvents lbSearchTableUrl As System.Windows.Forms.LinkLabel
    Friend WithEvents lbSerachTableInfo As System.Windows.Forms.Label
    Friend WithEvents btnContent As System.Windows.Forms.Button
    Friend WithEvents btnGeometry As System.Windows.Forms.Button
    Friend WithEvents chkDrawESearchResult As System.Windows.Forms.CheckBox
    Friend WithEvents btnAddToProject As System.Windows.Forms.Button
    Friend WithEvents lbESearchResultInfo As System.Windows.Forms.Label
    Friend WithEvents cmbSearchCategories As System.Windows.Forms.ComboBox
    Friend WithEvents lbESearchCategories As System.Windows.Forms.Label
    Friend WithEvents lbESearchResult As System.Windows.Forms.Label
    Friend WithEvents lstESearchResult As System.Windows.Forms.ListBox
    Friend WithEvents chkESearchVisibleAreaOnly As System.Windows.Forms.CheckBox
    Friend WithEvents txtSearchValue As System.Windows.Forms.TextBox
    Friend WithEvents lbESearchValue As System.Windows.Forms.Label
    Friend WithEvents btnESearch As System.Windows.Forms.Button
    Friend WithEvents cmbSearchTables As System.Windows.Forms.ComboBox
    Friend WithEvents lbESearchTables As System.Windows.Forms.Label
    Friend WithEvents ttMain As System.Windows.Forms.ToolTip
    Friend WithEvents pnlESearchInfo As System.Windows.Forms.Panel
    Friend WithEvents lbESearchInfo As System.Windows.Forms.Label
    Friend WithEvents lbFormatY As System.Windows.Forms.Label
    Friend WithEvents lbFormatX As System.Windows.Forms.Label
    Friend WithEvents chkESearchDrawLabels As System.Windows.Forms.CheckBox
    Friend WithEvents btnESearchClear As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents JumpDrawOnMapCheckBox As System.Windows.Forms.CheckBox
#End Region 
End Class
