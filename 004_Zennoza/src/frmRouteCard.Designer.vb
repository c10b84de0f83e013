<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRouteCard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRouteCard))
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnFinish = New System.Windows.Forms.Button()
        Me.tabMain = New Crownwood.DotNetMagic2005.Controls.TabControl()
        Me.tabInfo = New Crownwood.DotNetMagic2005.Controls.TabPage()
        Me.lbName7 = New System.Windows.Forms.Label()
        Me.lbName9 = New System.Windows.Forms.Label()
        Me.txtNoParty = New System.Windows.Forms.TextBox()
        Me.lbName5 = New System.Windows.Forms.Label()
        Me.txtObjective = New System.Windows.Forms.TextBox()
        Me.txtEndPlace = New System.Windows.Forms.TextBox()
        Me.lbName3 = New System.Windows.Forms.Label()
        Me.txtStartPlace = New System.Windows.Forms.TextBox()
        Me.lbName4 = New System.Windows.Forms.Label()
        Me.txtDesc = New System.Windows.Forms.TextBox()
        Me.lbName12 = New System.Windows.Forms.Label()
        Me.lbName11 = New System.Windows.Forms.Label()
        Me.lbName10 = New System.Windows.Forms.Label()
        Me.lbName2 = New System.Windows.Forms.Label()
        Me.lbName8 = New System.Windows.Forms.Label()
        Me.txtNameE = New System.Windows.Forms.TextBox()
        Me.txtPhoneE = New System.Windows.Forms.TextBox()
        Me.lbName6 = New System.Windows.Forms.Label()
        Me.dtpStartTime = New System.Windows.Forms.DateTimePicker()
        Me.dtpStartDate = New System.Windows.Forms.DateTimePicker()
        Me.txtNameN = New System.Windows.Forms.TextBox()
        Me.txtPhoneN = New System.Windows.Forms.TextBox()
        Me.lbName1 = New System.Windows.Forms.Label()
        Me.txtVehReg = New System.Windows.Forms.TextBox()
        Me.txtParkedAt = New System.Windows.Forms.TextBox()
        Me.tabOptions = New Crownwood.DotNetMagic2005.Controls.TabPage()
        Me.gbNaismithRule = New System.Windows.Forms.GroupBox()
        Me.numTimeCorrection = New System.Windows.Forms.NumericUpDown()
        Me.lbTimeCorrectionCap = New System.Windows.Forms.Label()
        Me.lbInfo1 = New System.Windows.Forms.Label()
        Me.numSlowDescAngle = New System.Windows.Forms.NumericUpDown()
        Me.cmbFitLevel = New System.Windows.Forms.ComboBox()
        Me.chkUseNaismith = New System.Windows.Forms.CheckBox()
        Me.chkStrongChestWind = New System.Windows.Forms.CheckBox()
        Me.lbSlowDescAngleCap = New System.Windows.Forms.Label()
        Me.chkNightTrip = New System.Windows.Forms.CheckBox()
        Me.chkUseCorrection = New System.Windows.Forms.CheckBox()
        Me.chkHardFoot = New System.Windows.Forms.CheckBox()
        Me.lbFitLevelCap = New System.Windows.Forms.Label()
        Me.chkHardLoad = New System.Windows.Forms.CheckBox()
        Me.gbGeneral = New System.Windows.Forms.GroupBox()
        Me.rbShowETA = New System.Windows.Forms.RadioButton()
        Me.rbShowDateTime = New System.Windows.Forms.RadioButton()
        Me.chkEmptyRouteCard = New System.Windows.Forms.CheckBox()
        Me.gbQuoRule = New System.Windows.Forms.GroupBox()
        Me.btnConfigure = New System.Windows.Forms.Button()
        Me.chkUseQuoRule = New System.Windows.Forms.CheckBox()
        Me.lbInfo2 = New System.Windows.Forms.Label()
        Me.tabMain.SuspendLayout()
        Me.tabInfo.SuspendLayout()
        Me.tabOptions.SuspendLayout()
        Me.gbNaismithRule.SuspendLayout()
        CType(Me.numTimeCorrection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSlowDescAngle, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbGeneral.SuspendLayout()
        Me.gbQuoRule.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel.Location = New System.Drawing.Point(12, 388)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 24)
        Me.btnCancel.TabIndex = 51
        Me.btnCancel.Text = "Annuler"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnFinish
        '
        Me.btnFinish.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnFinish.Location = New System.Drawing.Point(463, 388)
        Me.btnFinish.Name = "btnFinish"
        Me.btnFinish.Size = New System.Drawing.Size(74, 24)
        Me.btnFinish.TabIndex = 50
        Me.btnFinish.Text = "Valider"
        Me.btnFinish.UseVisualStyleBackColor = True
        '
        'tabMain
        '
        Me.tabMain.AllowDragReorder = False
        Me.tabMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.tabMain.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.tabMain.IDE2005Style = CType(1, Crownwood.DotNetMagic2005.Controls.IDE2005Style)
        Me.tabMain.Location = New System.Drawing.Point(0, 0)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.OfficeDockSides = False
        Me.tabMain.PositionTop = True
        Me.tabMain.SelectedIndex = 0
        Me.tabMain.ShowDropSelect = False
        Me.tabMain.Size = New System.Drawing.Size(549, 378)
        Me.tabMain.Style = CType(2, Crownwood.DotNetMagic2005.Common.VisualStyle)
        Me.tabMain.TabIndex = 0
        Me.tabMain.TabPages.AddRange(New Crownwood.DotNetMagic2005.Controls.TabPage() {Me.tabInfo, Me.tabOptions})
        Me.tabMain.TextTips = True
        '
        'tabInfo
        '
        Me.tabInfo.Controls.Add(Me.lbName7)
        Me.tabInfo.Controls.Add(Me.lbName9)
        Me.tabInfo.Controls.Add(Me.txtNoParty)
        Me.tabInfo.Controls.Add(Me.lbName5)
        Me.tabInfo.Controls.Add(Me.txtObjective)
        Me.tabInfo.Controls.Add(Me.txtEndPlace)
        Me.tabInfo.Controls.Add(Me.lbName3)
        Me.tabInfo.Controls.Add(Me.txtStartPlace)
        Me.tabInfo.Controls.Add(Me.lbName4)
        Me.tabInfo.Controls.Add(Me.txtDesc)
        Me.tabInfo.Controls.Add(Me.lbName12)
        Me.tabInfo.Controls.Add(Me.lbName11)
        Me.tabInfo.Controls.Add(Me.lbName10)
        Me.tabInfo.Controls.Add(Me.lbName2)
        Me.tabInfo.Controls.Add(Me.lbName8)
        Me.tabInfo.Controls.Add(Me.txtNameE)
        Me.tabInfo.Controls.Add(Me.txtPhoneE)
        Me.tabInfo.Controls.Add(Me.lbName6)
        Me.tabInfo.Controls.Add(Me.dtpStartTime)
        Me.tabInfo.Controls.Add(Me.dtpStartDate)
        Me.tabInfo.Controls.Add(Me.txtNameN)
        Me.tabInfo.Controls.Add(Me.txtPhoneN)
        Me.tabInfo.Controls.Add(Me.lbName1)
        Me.tabInfo.Controls.Add(Me.txtVehReg)
        Me.tabInfo.Controls.Add(Me.txtParkedAt)
        Me.tabInfo.InactiveBackColor = System.Drawing.Color.Empty
        Me.tabInfo.InactiveTextBackColor = System.Drawing.Color.Empty
        Me.tabInfo.InactiveTextColor = System.Drawing.Color.Empty
        Me.tabInfo.Location = New System.Drawing.Point(1, 24)
        Me.tabInfo.Name = "tabInfo"
        Me.tabInfo.SelectBackColor = System.Drawing.Color.Empty
        Me.tabInfo.SelectTextBackColor = System.Drawing.Color.Empty
        Me.tabInfo.SelectTextColor = System.Drawing.Color.Empty
        Me.tabInfo.Size = New System.Drawing.Size(547, 353)
        Me.tabInfo.TabIndex = 1
        Me.tabInfo.Title = "Informations"
        Me.tabInfo.ToolTip = ""
        '
        'lbName7
        '
        Me.lbName7.AutoSize = True
        Me.lbName7.Location = New System.Drawing.Point(361, 119)
        Me.lbName7.Name = "lbName7"
        Me.lbName7.Size = New System.Drawing.Size(37, 13)
        Me.lbName7.TabIndex = 15
        Me.lbName7.Text = "Heure"
        '
        'lbName9
        '
        Me.lbName9.AutoSize = True
        Me.lbName9.Location = New System.Drawing.Point(361, 146)
        Me.lbName9.Name = "lbName9"
        Me.lbName9.Size = New System.Drawing.Size(37, 13)
        Me.lbName9.TabIndex = 19
        Me.lbName9.Text = "Heure"
        '
        'txtNoParty
        '
        Me.txtNoParty.Location = New System.Drawing.Point(504, 8)
        Me.txtNoParty.Name = "txtNoParty"
        Me.txtNoParty.Size = New System.Drawing.Size(34, 21)
        Me.txtNoParty.TabIndex = 6
        '
        'lbName5
        '
        Me.lbName5.AutoSize = True
        Me.lbName5.Location = New System.Drawing.Point(5, 92)
        Me.lbName5.Name = "lbName5"
        Me.lbName5.Size = New System.Drawing.Size(53, 13)
        Me.lbName5.TabIndex = 11
        Me.lbName5.Text = "Objectif"
        '
        'txtObjective
        '
        Me.txtObjective.Location = New System.Drawing.Point(171, 89)
        Me.txtObjective.Name = "txtObjective"
        Me.txtObjective.Size = New System.Drawing.Size(367, 21)
        Me.txtObjective.TabIndex = 12
        '
        'txtEndPlace
        '
        Me.txtEndPlace.Location = New System.Drawing.Point(171, 62)
        Me.txtEndPlace.Name = "txtEndPlace"
        Me.txtEndPlace.Size = New System.Drawing.Size(367, 21)
        Me.txtEndPlace.TabIndex = 10
        '
        'lbName3
        '
        Me.lbName3.AutoSize = True
        Me.lbName3.Location = New System.Drawing.Point(5, 38)
        Me.lbName3.Name = "lbName3"
        Me.lbName3.Size = New System.Drawing.Size(59, 13)
        Me.lbName3.TabIndex = 7
        Me.lbName3.Text = "Départ (D)"
        '
        'txtStartPlace
        '
        Me.txtStartPlace.Location = New System.Drawing.Point(171, 35)
        Me.txtStartPlace.Name = "txtStartPlace"
        Me.txtStartPlace.Size = New System.Drawing.Size(367, 21)
        Me.txtStartPlace.TabIndex = 8
        '
        'lbName4
        '
        Me.lbName4.AutoSize = True
        Me.lbName4.Location = New System.Drawing.Point(5, 65)
        Me.lbName4.Name = "lbName4"
        Me.lbName4.Size = New System.Drawing.Size(53, 13)
        Me.lbName4.TabIndex = 9
        Me.lbName4.Text = "Arrivée (A)"
        '
        'txtDesc
        '
        Me.txtDesc.Location = New System.Drawing.Point(171, 224)
        Me.txtDesc.Multiline = True
        Me.txtDesc.Name = "txtDesc"
        Me.txtDesc.Size = New System.Drawing.Size(367, 120)
        Me.txtDesc.TabIndex = 26
        '
        'lbName12
        '
        Me.lbName12.AutoSize = True
        Me.lbName12.Location = New System.Drawing.Point(5, 227)
        Me.lbName12.Name = "lbName12"
        Me.lbName12.Size = New System.Drawing.Size(60, 13)
        Me.lbName12.TabIndex = 25
        Me.lbName12.Text = "Description"
        '
        'lbName11
        '
        Me.lbName11.AutoSize = True
        Me.lbName11.Location = New System.Drawing.Point(5, 200)
        Me.lbName11.Name = "lbName11"
        Me.lbName11.Size = New System.Drawing.Size(54, 13)
        Me.lbName11.TabIndex = 23
        Me.lbName11.Text = "Garé à (D)"
        '
        'lbName10
        '
        Me.lbName10.AutoSize = True
        Me.lbName10.Location = New System.Drawing.Point(5, 173)
        Me.lbName10.Name = "lbName10"
        Me.lbName10.Size = New System.Drawing.Size(101, 13)
        Me.lbName10.TabIndex = 21
        Me.lbName10.Text = "Type de véhicule (D)"
        '
        'lbName2
        '
        Me.lbName2.AutoSize = True
        Me.lbName2.Location = New System.Drawing.Point(410, 12)
        Me.lbName2.Name = "lbName2"
        Me.lbName2.Size = New System.Drawing.Size(64, 13)
        Me.lbName2.TabIndex = 5
        Me.lbName2.Text = "N° Equipage"
        '
        'lbName8
        '
        Me.lbName8.AutoSize = True
        Me.lbName8.Location = New System.Drawing.Point(5, 146)
        Me.lbName8.Name = "lbName8"
        Me.lbName8.Size = New System.Drawing.Size(107, 13)
        Me.lbName8.TabIndex = 17
        Me.lbName8.Text = "Poste équipier (min 3)"
        '
        'txtNameE
        '
        Me.txtNameE.Location = New System.Drawing.Point(171, 143)
        Me.txtNameE.Name = "txtNameE"
        Me.txtNameE.Size = New System.Drawing.Size(184, 21)
        Me.txtNameE.TabIndex = 18
        '
        'txtPhoneE
        '
        Me.txtPhoneE.Location = New System.Drawing.Point(413, 143)
        Me.txtPhoneE.Name = "txtPhoneE"
        Me.txtPhoneE.Size = New System.Drawing.Size(125, 21)
        Me.txtPhoneE.TabIndex = 20
        '
        'lbName6
        '
        Me.lbName6.AutoSize = True
        Me.lbName6.Location = New System.Drawing.Point(5, 119)
        Me.lbName6.Name = "lbName6"
        Me.lbName6.Size = New System.Drawing.Size(78, 13)
        Me.lbName6.TabIndex = 13
        Me.lbName6.Text = "Poste chef (D)"
        '
        'dtpStartTime
        '
        Me.dtpStartTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtpStartTime.Location = New System.Drawing.Point(281, 8)
        Me.dtpStartTime.Name = "dtpStartTime"
        Me.dtpStartTime.ShowUpDown = True
        Me.dtpStartTime.Size = New System.Drawing.Size(74, 21)
        Me.dtpStartTime.TabIndex = 4
        '
        'dtpStartDate
        '
        Me.dtpStartDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpStartDate.Location = New System.Drawing.Point(171, 8)
        Me.dtpStartDate.Name = "dtpStartDate"
        Me.dtpStartDate.Size = New System.Drawing.Size(100, 21)
        Me.dtpStartDate.TabIndex = 3
        '
        'txtNameN
        '
        Me.txtNameN.Location = New System.Drawing.Point(171, 116)
        Me.txtNameN.Name = "txtNameN"
        Me.txtNameN.Size = New System.Drawing.Size(184, 21)
        Me.txtNameN.TabIndex = 14
        '
        'txtPhoneN
        '
        Me.txtPhoneN.Location = New System.Drawing.Point(413, 116)
        Me.txtPhoneN.Name = "txtPhoneN"
        Me.txtPhoneN.Size = New System.Drawing.Size(125, 21)
        Me.txtPhoneN.TabIndex = 16
        '
        'lbName1
        '
        Me.lbName1.AutoSize = True
        Me.lbName1.Location = New System.Drawing.Point(5, 11)
        Me.lbName1.Name = "lbName1"
        Me.lbName1.Size = New System.Drawing.Size(136, 13)
        Me.lbName1.TabIndex = 2
        Me.lbName1.Text = "Date et heure de départ"
        '
        'txtVehReg
        '
        Me.txtVehReg.Location = New System.Drawing.Point(171, 170)
        Me.txtVehReg.Name = "txtVehReg"
        Me.txtVehReg.Size = New System.Drawing.Size(184, 21)
        Me.txtVehReg.TabIndex = 22
        '
        'txtParkedAt
        '
        Me.txtParkedAt.Location = New System.Drawing.Point(171, 197)
        Me.txtParkedAt.Name = "txtParkedAt"
        Me.txtParkedAt.Size = New System.Drawing.Size(184, 21)
        Me.txtParkedAt.TabIndex = 24
        '
        'tabOptions
        '
        Me.tabOptions.Controls.Add(Me.gbNaismithRule)
        Me.tabOptions.Controls.Add(Me.gbGeneral)
        Me.tabOptions.Controls.Add(Me.gbQuoRule)
        Me.tabOptions.InactiveBackColor = System.Drawing.Color.Empty
        Me.tabOptions.InactiveTextBackColor = System.Drawing.Color.Empty
        Me.tabOptions.InactiveTextColor = System.Drawing.Color.Empty
        Me.tabOptions.Location = New System.Drawing.Point(1, 24)
        Me.tabOptions.Name = "tabOptions"
        Me.tabOptions.SelectBackColor = System.Drawing.Color.Empty
        Me.tabOptions.Selected = False
        Me.tabOptions.SelectTextBackColor = System.Drawing.Color.Empty
        Me.tabOptions.SelectTextColor = System.Drawing.Color.Empty
        Me.tabOptions.Size = New System.Drawing.Size(547, 353)
        Me.tabOptions.TabIndex = 27
        Me.tabOptions.Title = "Options"
        Me.tabOptions.ToolTip = ""
        '
        'gbNaismithRule
        '
        Me.gbNaismithRule.Controls.Add(Me.numTimeCorrection)
        Me.gbNaismithRule.Controls.Add(Me.lbTimeCorrectionCap)
        Me.gbNaismithRule.Controls.Add(Me.lbInfo1)
        Me.gbNaismithRule.Controls.Add(Me.numSlowDescAngle)
        Me.gbNaismithRule.Controls.Add(Me.cmbFitLevel)
        Me.gbNaismithRule.Controls.Add(Me.chkUseNaismith)
        Me.gbNaismithRule.Controls.Add(Me.chkStrongChestWind)
        Me.gbNaismithRule.Controls.Add(Me.lbSlowDescAngleCap)
        Me.gbNaismithRule.Controls.Add(Me.chkNightTrip)
        Me.gbNaismithRule.Controls.Add(Me.chkUseCorrection)
        Me.gbNaismithRule.Controls.Add(Me.chkHardFoot)
        Me.gbNaismithRule.Controls.Add(Me.lbFitLevelCap)
        Me.gbNaismithRule.Controls.Add(Me.chkHardLoad)
        Me.gbNaismithRule.Location = New System.Drawing.Point(8, 60)
        Me.gbNaismithRule.Name = "gbNaismithRule"
        Me.gbNaismithRule.Size = New System.Drawing.Size(348, 285)
        Me.gbNaismithRule.TabIndex = 32
        Me.gbNaismithRule.TabStop = False
        Me.gbNaismithRule.Text = "Dénivelé et règle de Naismith"
        '
        'numTimeCorrection
        '
        Me.numTimeCorrection.Location = New System.Drawing.Point(191, 69)
        Me.numTimeCorrection.Name = "numTimeCorrection"
        Me.numTimeCorrection.Size = New System.Drawing.Size(45, 21)
        Me.numTimeCorrection.TabIndex = 37
        Me.numTimeCorrection.Value = New Decimal(New Integer() {25, 0, 0, 0})
        '
        'lbTimeCorrectionCap
        '
        Me.lbTimeCorrectionCap.AutoSize = True
        Me.lbTimeCorrectionCap.Location = New System.Drawing.Point(23, 71)
        Me.lbTimeCorrectionCap.Name = "lbTimeCorrectionCap"
        Me.lbTimeCorrectionCap.Size = New System.Drawing.Size(104, 13)
        Me.lbTimeCorrectionCap.TabIndex = 36
        Me.lbTimeCorrectionCap.Text = "Correction du temps"
        '
        'lbInfo1
        '
        Me.lbInfo1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbInfo1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lbInfo1.Location = New System.Drawing.Point(191, 159)
        Me.lbInfo1.Name = "lbInfo1"
        Me.lbInfo1.Size = New System.Drawing.Size(151, 117)
        Me.lbInfo1.TabIndex = 45
        Me.lbInfo1.Text = "Niveau de forme : de 1 à 5 - D=Débutant, E=Entraîné, P=Professionnel"
        '
        'numSlowDescAngle
        '
        Me.numSlowDescAngle.Location = New System.Drawing.Point(191, 42)
        Me.numSlowDescAngle.Maximum = New Decimal(New Integer() {90, 0, 0, 0})
        Me.numSlowDescAngle.Name = "numSlowDescAngle"
        Me.numSlowDescAngle.Size = New System.Drawing.Size(45, 21)
        Me.numSlowDescAngle.TabIndex = 35
        Me.numSlowDescAngle.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'cmbFitLevel
        '
        Me.cmbFitLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFitLevel.Location = New System.Drawing.Point(191, 130)
        Me.cmbFitLevel.Name = "cmbFitLevel"
        Me.cmbFitLevel.Size = New System.Drawing.Size(45, 21)
        Me.cmbFitLevel.TabIndex = 40
        '
        'chkUseNaismith
        '
        Me.chkUseNaismith.AutoSize = True
        Me.chkUseNaismith.Checked = True
        Me.chkUseNaismith.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUseNaismith.Location = New System.Drawing.Point(10, 20)
        Me.chkUseNaismith.Name = "chkUseNaismith"
        Me.chkUseNaismith.Size = New System.Drawing.Size(111, 17)
        Me.chkUseNaismith.TabIndex = 33
        Me.chkUseNaismith.Text = "Utiliser Naismith"
        Me.chkUseNaismith.UseVisualStyleBackColor = True
        '
        'chkStrongChestWind
        '
        Me.chkStrongChestWind.AutoSize = True
        Me.chkStrongChestWind.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkStrongChestWind.Location = New System.Drawing.Point(26, 229)
        Me.chkStrongChestWind.Name = "chkStrongChestWind"
        Me.chkStrongChestWind.Size = New System.Drawing.Size(122, 18)
        Me.chkStrongChestWind.TabIndex = 44
        Me.chkStrongChestWind.Text = "Brise de face forte"
        '
        'lbSlowDescAngleCap
        '
        Me.lbSlowDescAngleCap.AutoSize = True
        Me.lbSlowDescAngleCap.Location = New System.Drawing.Point(23, 44)
        Me.lbSlowDescAngleCap.Name = "lbSlowDescAngleCap"
        Me.lbSlowDescAngleCap.Size = New System.Drawing.Size(130, 13)
        Me.lbSlowDescAngleCap.TabIndex = 34
        Me.lbSlowDescAngleCap.Text = "Angle à descente lente"
        '
        'chkNightTrip
        '
        Me.chkNightTrip.AutoSize = True
        Me.chkNightTrip.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkNightTrip.Location = New System.Drawing.Point(26, 205)
        Me.chkNightTrip.Name = "chkNightTrip"
        Me.chkNightTrip.Size = New System.Drawing.Size(78, 18)
        Me.chkNightTrip.TabIndex = 43
        Me.chkNightTrip.Text = "Sortie noct."
        '
        'chkUseCorrection
        '
        Me.chkUseCorrection.AutoSize = True
        Me.chkUseCorrection.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkUseCorrection.Location = New System.Drawing.Point(10, 106)
        Me.chkUseCorrection.Name = "chkUseCorrection"
        Me.chkUseCorrection.Size = New System.Drawing.Size(149, 18)
        Me.chkUseCorrection.TabIndex = 38
        Me.chkUseCorrection.Text = "Utiliser la correction"
        '
        'chkHardFoot
        '
        Me.chkHardFoot.AutoSize = True
        Me.chkHardFoot.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkHardFoot.Location = New System.Drawing.Point(26, 181)
        Me.chkHardFoot.Name = "chkHardFoot"
        Me.chkHardFoot.Size = New System.Drawing.Size(80, 18)
        Me.chkHardFoot.TabIndex = 42
        Me.chkHardFoot.Text = "Terrain dur"
        '
        'lbFitLevelCap
        '
        Me.lbFitLevelCap.AutoSize = True
        Me.lbFitLevelCap.Location = New System.Drawing.Point(23, 133)
        Me.lbFitLevelCap.Name = "lbFitLevelCap"
        Me.lbFitLevelCap.Size = New System.Drawing.Size(47, 13)
        Me.lbFitLevelCap.TabIndex = 39
        Me.lbFitLevelCap.Text = "Niveau "
        '
        'chkHardLoad
        '
        Me.chkHardLoad.AutoSize = True
        Me.chkHardLoad.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkHardLoad.Location = New System.Drawing.Point(26, 157)
        Me.chkHardLoad.Name = "chkHardLoad"
        Me.chkHardLoad.Size = New System.Drawing.Size(81, 18)
        Me.chkHardLoad.TabIndex = 41
        Me.chkHardLoad.Text = "Lourde ch."
        '
        'gbGeneral
        '
        Me.gbGeneral.Controls.Add(Me.rbShowETA)
        Me.gbGeneral.Controls.Add(Me.rbShowDateTime)
        Me.gbGeneral.Controls.Add(Me.chkEmptyRouteCard)
        Me.gbGeneral.Location = New System.Drawing.Point(8, 8)
        Me.gbGeneral.Name = "gbGeneral"
        Me.gbGeneral.Size = New System.Drawing.Size(531, 46)
        Me.gbGeneral.TabIndex = 28
        Me.gbGeneral.TabStop = False
        Me.gbGeneral.Text = "Général"
        '
        'rbShowETA
        '
        Me.rbShowETA.AutoSize = True
        Me.rbShowETA.Location = New System.Drawing.Point(423, 19)
        Me.rbShowETA.Name = "rbShowETA"
        Me.rbShowETA.Size = New System.Drawing.Size(73, 17)
        Me.rbShowETA.TabIndex = 31
        Me.rbShowETA.Text = "Durée/ETA"
        Me.rbShowETA.UseVisualStyleBackColor = True
        '
        'rbShowDateTime
        '
        Me.rbShowDateTime.AutoSize = True
        Me.rbShowDateTime.Checked = True
        Me.rbShowDateTime.Location = New System.Drawing.Point(267, 19)
        Me.rbShowDateTime.Name = "rbShowDateTime"
        Me.rbShowDateTime.Size = New System.Drawing.Size(123, 17)
        Me.rbShowDateTime.TabIndex = 30
        Me.rbShowDateTime.TabStop = True
        Me.rbShowDateTime.Text = "Afficher date/heure"
        Me.rbShowDateTime.UseVisualStyleBackColor = True
        '
        'chkEmptyRouteCard
        '
        Me.chkEmptyRouteCard.AutoSize = True
        Me.chkEmptyRouteCard.Location = New System.Drawing.Point(10, 20)
        Me.chkEmptyRouteCard.Name = "chkEmptyRouteCard"
        Me.chkEmptyRouteCard.Size = New System.Drawing.Size(209, 17)
        Me.chkEmptyRouteCard.TabIndex = 29
        Me.chkEmptyRouteCard.Text = "Générer une feuille de route vierge"
        Me.chkEmptyRouteCard.UseVisualStyleBackColor = True
        '
        'gbQuoRule
        '
        Me.gbQuoRule.Controls.Add(Me.btnConfigure)
        Me.gbQuoRule.Controls.Add(Me.chkUseQuoRule)
        Me.gbQuoRule.Controls.Add(Me.lbInfo2)
        Me.gbQuoRule.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbQuoRule.Location = New System.Drawing.Point(362, 60)
        Me.gbQuoRule.Name = "gbQuoRule"
        Me.gbQuoRule.Size = New System.Drawing.Size(177, 285)
        Me.gbQuoRule.TabIndex = 46
        Me.gbQuoRule.TabStop = False
        Me.gbQuoRule.Text = "Règle de Quo"
        '
        'btnConfigure
        '
        Me.btnConfigure.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnConfigure.Location = New System.Drawing.Point(10, 46)
        Me.btnConfigure.Name = "btnConfigure"
        Me.btnConfigure.Size = New System.Drawing.Size(161, 24)
        Me.btnConfigure.TabIndex = 48
        Me.btnConfigure.Text = "Configurer"
        Me.btnConfigure.UseVisualStyleBackColor = True
        '
        'chkUseQuoRule
        '
        Me.chkUseQuoRule.AutoSize = True
        Me.chkUseQuoRule.Location = New System.Drawing.Point(10, 20)
        Me.chkUseQuoRule.Name = "chkUseQuoRule"
        Me.chkUseQuoRule.Size = New System.Drawing.Size(91, 17)
        Me.chkUseQuoRule.TabIndex = 47
        Me.chkUseQuoRule.Text = "Utiliser Quo"
        Me.chkUseQuoRule.UseVisualStyleBackColor = True
        '
        'lbInfo2
        '
        Me.lbInfo2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbInfo2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lbInfo2.Location = New System.Drawing.Point(10, 79)
        Me.lbInfo2.Name = "lbInfo2"
        Me.lbInfo2.Size = New System.Drawing.Size(161, 197)
        Me.lbInfo2.TabIndex = 49
        Me.lbInfo2.Text = resources.GetString("lbInfo2.Text")
        '
        'frmRouteCard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(549, 421)
        Me.Controls.Add(Me.tabMain)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnFinish)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRouteCard"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FEUILLE DE ROUTE"
        Me.tabMain.ResumeLayout(False)
        Me.tabInfo.ResumeLayout(False)
        Me.tabInfo.PerformLayout()
        Me.tabOptions.ResumeLayout(False)
        Me.gbNaismithRule.ResumeLayout(False)
        Me.gbNaismithRule.PerformLayout()
        CType(Me.numTimeCorrection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSlowDescAngle, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbGeneral.ResumeLayout(False)
        Me.gbGeneral.PerformLayout()
        Me.gbQuoRule.ResumeLayout(False)
        Me.gbQuoRule.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnFinish As System.Windows.Forms.Button
    Friend WithEvents tabMain As Crownwood.DotNetMagic2005.Controls.TabControl
    Friend WithEvents tabInfo As Crownwood.DotNetMagic2005.Controls.TabPage
    Friend WithEvents tabOptions As Crownwood.DotNetMagic2005.Controls.TabPage
    Friend WithEvents lbName7 As System.Windows.Forms.Label
    Friend WithEvents lbName9 As System.Windows.Forms.Label
    Friend WithEvents txtNoParty As System.Windows.Forms.TextBox
    Friend WithEvents lbName5 As System.Windows.Forms.Label
    Friend WithEvents txtObjective As System.Windows.Forms.TextBox
    Friend WithEvents txtEndPlace As System.Windows.Forms.TextBox
    Friend WithEvents lbName3 As System.Windows.Forms.Label
    Friend WithEvents txtStartPlace As System.Windows.Forms.TextBox
    Friend WithEvents lbName4 As System.Windows.Forms.Label
    Friend WithEvents txtDesc As System.Windows.Forms.TextBox
    Friend WithEvents lbName12 As System.Windows.Forms.Label
    Friend WithEvents lbName11 As System.Windows.Forms.Label
    Friend WithEvents lbName10 As System.Windows.Forms.Label
    Friend WithEvents lbName2 As System.Windows.Forms.Label
    Friend WithEvents lbName8 As System.Windows.Forms.Label
    Friend WithEvents txtNameE As System.Windows.Forms.TextBox
    Friend WithEvents txtPhoneE As System.Windows.Forms.TextBox
    Friend WithEvents lbName6 As System.Windows.Forms.Label
    Friend WithEvents dtpStartTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpStartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtNameN As System.Windows.Forms.TextBox
    Friend WithEvents txtPhoneN As System.Windows.Forms.TextBox
    Friend WithEvents lbName1 As System.Windows.Forms.Label
    Friend WithEvents txtVehReg As System.Windows.Forms.TextBox
    Friend WithEvents txtParkedAt As System.Windows.Forms.TextBox
    Friend WithEvents gbGeneral As System.Windows.Forms.GroupBox
    Friend WithEvents numSlowDescAngle As System.Windows.Forms.NumericUpDown
    Friend WithEvents lbSlowDescAngleCap As System.Windows.Forms.Label
    Friend WithEvents gbQuoRule As System.Windows.Forms.GroupBox
    Friend WithEvents lbInfo2 As System.Windows.Forms.Label
    Friend WithEvents lbInfo1 As System.Windows.Forms.Label
    Friend WithEvents cmbFitLevel As System.Windows.Forms.ComboBox
    Friend WithEvents chkStrongChestWind As System.Windows.Forms.CheckBox
    Friend WithEvents chkNightTrip As System.Windows.Forms.CheckBox
    Friend WithEvents chkHardFoot As System.Windows.Forms.CheckBox
    Friend WithEvents chkHardLoad As System.Windows.Forms.CheckBox
    Friend WithEvents lbFitLevelCap As System.Windows.Forms.Label
    Friend WithEvents chkUseCorrection As System.Windows.Forms.CheckBox
    Friend WithEvents gbNaismithRule As System.Windows.Forms.GroupBox
    Friend WithEvents chkUseNaismith As System.Windows.Forms.CheckBox
    Friend WithEvents btnConfigure As System.Windows.Forms.Button
    Friend WithEvents chkUseQuoRule As System.Windows.Forms.CheckBox
    Friend WithEvents chkEmptyRouteCard As System.Windows.Forms.CheckBox
    Friend WithEvents rbShowETA As System.Windows.Forms.RadioButton
    Friend WithEvents rbShowDateTime As System.Windows.Forms.RadioButton
    Friend WithEvents numTimeCorrection As System.Windows.Forms.NumericUpDown
    Friend WithEvents lbTimeCorrectionCap As System.Windows.Forms.Label
End Class
