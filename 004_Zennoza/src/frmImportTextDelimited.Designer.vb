<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportTextDelimited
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnFinish = New System.Windows.Forms.Button
        Me.DataGridImport = New System.Windows.Forms.DataGridView
        Me.gbDelimiterImportOptions = New System.Windows.Forms.GroupBox
        Me.cmbTextQ = New System.Windows.Forms.ComboBox
        Me.chkHeader = New System.Windows.Forms.CheckBox
        Me.btnApplyOptions = New System.Windows.Forms.Button
        Me.txtOther = New System.Windows.Forms.TextBox
        Me.rbD5 = New System.Windows.Forms.RadioButton
        Me.rbD4 = New System.Windows.Forms.RadioButton
        Me.rbD3 = New System.Windows.Forms.RadioButton
        Me.rbD2 = New System.Windows.Forms.RadioButton
        Me.rbD1 = New System.Windows.Forms.RadioButton
        Me.lbTextQ = New System.Windows.Forms.Label
        Me.btnTrueFalse = New System.Windows.Forms.Button
        Me.gbFieldOptions = New System.Windows.Forms.GroupBox
        Me.lbDateTime = New System.Windows.Forms.Label
        Me.cmbDateTime = New System.Windows.Forms.ComboBox
        Me.cmbGrouping = New System.Windows.Forms.ComboBox
        Me.lbGrouping = New System.Windows.Forms.Label
        Me.cmbNote = New System.Windows.Forms.ComboBox
        Me.lbNote = New System.Windows.Forms.Label
        Me.cmbSpeed = New System.Windows.Forms.ComboBox
        Me.lbSpeed = New System.Windows.Forms.Label
        Me.cmbY = New System.Windows.Forms.ComboBox
        Me.cmbX = New System.Windows.Forms.ComboBox
        Me.lbY = New System.Windows.Forms.Label
        Me.lbX = New System.Windows.Forms.Label
        Me.cmbName = New System.Windows.Forms.ComboBox
        Me.cmbAltitude = New System.Windows.Forms.ComboBox
        Me.lbAltitude = New System.Windows.Forms.Label
        Me.lbName = New System.Windows.Forms.Label
        Me.lbAltitudeUnitsCap = New System.Windows.Forms.Label
        Me.cmbAltitudeUnits = New System.Windows.Forms.ComboBox
        Me.lbSpeedUnitsCap = New System.Windows.Forms.Label
        Me.cmbSpeedUnits = New System.Windows.Forms.ComboBox
        Me.cmbCrdSys = New System.Windows.Forms.ComboBox
        Me.lbCrdSys = New System.Windows.Forms.Label
        Me.gbUnits = New System.Windows.Forms.GroupBox
        Me.gbData = New System.Windows.Forms.GroupBox
        Me.lbImportDataAsCap = New System.Windows.Forms.Label
        Me.rbOutputArea = New System.Windows.Forms.RadioButton
        Me.rbOutputWpts = New System.Windows.Forms.RadioButton
        Me.rbOutputRoute = New System.Windows.Forms.RadioButton
        Me.cmbUrl = New System.Windows.Forms.ComboBox
        Me.lbUrl = New System.Windows.Forms.Label
        CType(Me.DataGridImport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbDelimiterImportOptions.SuspendLayout()
        Me.gbFieldOptions.SuspendLayout()
        Me.gbUnits.SuspendLayout()
        Me.gbData.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel.Location = New System.Drawing.Point(11, 528)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 24)
        Me.btnCancel.TabIndex = 45
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnFinish
        '
        Me.btnFinish.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnFinish.Location = New System.Drawing.Point(511, 528)
        Me.btnFinish.Name = "btnFinish"
        Me.btnFinish.Size = New System.Drawing.Size(74, 24)
        Me.btnFinish.TabIndex = 44
        Me.btnFinish.Text = "Finish"
        Me.btnFinish.UseVisualStyleBackColor = True
        '
        'DataGridImport
        '
        Me.DataGridImport.AllowUserToAddRows = False
        Me.DataGridImport.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.AliceBlue
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.DataGridImport.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridImport.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DataGridImport.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.Disable
        Me.DataGridImport.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridImport.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridImport.GridColor = System.Drawing.SystemColors.Control
        Me.DataGridImport.Location = New System.Drawing.Point(10, 46)
        Me.DataGridImport.Name = "DataGridImport"
        Me.DataGridImport.ReadOnly = True
        Me.DataGridImport.RowHeadersVisible = False
        Me.DataGridImport.RowTemplate.Height = 16
        Me.DataGridImport.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridImport.ShowCellToolTips = False
        Me.DataGridImport.ShowEditingIcon = False
        Me.DataGridImport.Size = New System.Drawing.Size(556, 178)
        Me.DataGridImport.TabIndex = 43
        '
        'gbDelimiterImportOptions
        '
        Me.gbDelimiterImportOptions.BackColor = System.Drawing.SystemColors.Control
        Me.gbDelimiterImportOptions.Controls.Add(Me.cmbTextQ)
        Me.gbDelimiterImportOptions.Controls.Add(Me.chkHeader)
        Me.gbDelimiterImportOptions.Controls.Add(Me.btnApplyOptions)
        Me.gbDelimiterImportOptions.Controls.Add(Me.txtOther)
        Me.gbDelimiterImportOptions.Controls.Add(Me.rbD5)
        Me.gbDelimiterImportOptions.Controls.Add(Me.rbD4)
        Me.gbDelimiterImportOptions.Controls.Add(Me.rbD3)
        Me.gbDelimiterImportOptions.Controls.Add(Me.rbD2)
        Me.gbDelimiterImportOptions.Controls.Add(Me.rbD1)
        Me.gbDelimiterImportOptions.Controls.Add(Me.lbTextQ)
        Me.gbDelimiterImportOptions.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbDelimiterImportOptions.Location = New System.Drawing.Point(12, 12)
        Me.gbDelimiterImportOptions.Name = "gbDelimiterImportOptions"
        Me.gbDelimiterImportOptions.Size = New System.Drawing.Size(284, 126)
        Me.gbDelimiterImportOptions.TabIndex = 0
        Me.gbDelimiterImportOptions.TabStop = False
        Me.gbDelimiterImportOptions.Text = "Delimited Import Options"
        '
        'cmbTextQ
        '
        Me.cmbTextQ.Location = New System.Drawing.Point(115, 94)
        Me.cmbTextQ.MaxLength = 1
        Me.cmbTextQ.Name = "cmbTextQ"
        Me.cmbTextQ.Size = New System.Drawing.Size(78, 21)
        Me.cmbTextQ.TabIndex = 9
        '
        'chkHeader
        '
        Me.chkHeader.AutoSize = True
        Me.chkHeader.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkHeader.Location = New System.Drawing.Point(9, 70)
        Me.chkHeader.Name = "chkHeader"
        Me.chkHeader.Size = New System.Drawing.Size(182, 18)
        Me.chkHeader.TabIndex = 7
        Me.chkHeader.Text = "Import first line as header"
        '
        'btnApplyOptions
        '
        Me.btnApplyOptions.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnApplyOptions.Location = New System.Drawing.Point(202, 92)
        Me.btnApplyOptions.Name = "btnApplyOptions"
        Me.btnApplyOptions.Size = New System.Drawing.Size(74, 24)
        Me.btnApplyOptions.TabIndex = 10
        Me.btnApplyOptions.Text = "Apply"
        Me.btnApplyOptions.UseVisualStyleBackColor = True
        '
        'txtOther
        '
        Me.txtOther.Location = New System.Drawing.Point(252, 19)
        Me.txtOther.MaxLength = 1
        Me.txtOther.Name = "txtOther"
        Me.txtOther.Size = New System.Drawing.Size(24, 21)
        Me.txtOther.TabIndex = 4
        '
        'rbD5
        '
        Me.rbD5.AutoSize = True
        Me.rbD5.BackColor = System.Drawing.SystemColors.Control
        Me.rbD5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbD5.Location = New System.Drawing.Point(183, 20)
        Me.rbD5.Name = "rbD5"
        Me.rbD5.Size = New System.Drawing.Size(63, 18)
        Me.rbD5.TabIndex = 3
        Me.rbD5.Text = "Other:"
        Me.rbD5.UseVisualStyleBackColor = False
        '
        'rbD4
        '
        Me.rbD4.AutoSize = True
        Me.rbD4.BackColor = System.Drawing.SystemColors.Control
        Me.rbD4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbD4.Location = New System.Drawing.Point(9, 42)
        Me.rbD4.Name = "rbD4"
        Me.rbD4.Size = New System.Drawing.Size(60, 18)
        Me.rbD4.TabIndex = 5
        Me.rbD4.Text = "Colon :"
        Me.rbD4.UseVisualStyleBackColor = False
        '
        'rbD3
        '
        Me.rbD3.AutoSize = True
        Me.rbD3.BackColor = System.Drawing.SystemColors.Control
        Me.rbD3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbD3.Location = New System.Drawing.Point(91, 43)
        Me.rbD3.Name = "rbD3"
        Me.rbD3.Size = New System.Drawing.Size(66, 18)
        Me.rbD3.TabIndex = 6
        Me.rbD3.Text = "Space :"
        Me.rbD3.UseVisualStyleBackColor = False
        '
        'rbD2
        '
        Me.rbD2.AutoSize = True
        Me.rbD2.BackColor = System.Drawing.SystemColors.Control
        Me.rbD2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbD2.Location = New System.Drawing.Point(91, 19)
        Me.rbD2.Name = "rbD2"
        Me.rbD2.Size = New System.Drawing.Size(78, 18)
        Me.rbD2.TabIndex = 2
        Me.rbD2.Text = "Semicolon :"
        Me.rbD2.UseVisualStyleBackColor = False
        '
        'rbD1
        '
        Me.rbD1.AutoSize = True
        Me.rbD1.BackColor = System.Drawing.SystemColors.Control
        Me.rbD1.Checked = True
        Me.rbD1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbD1.Location = New System.Drawing.Point(9, 20)
        Me.rbD1.Name = "rbD1"
        Me.rbD1.Size = New System.Drawing.Size(49, 18)
        Me.rbD1.TabIndex = 1
        Me.rbD1.TabStop = True
        Me.rbD1.Text = "Tab :"
        Me.rbD1.UseVisualStyleBackColor = False
        '
        'lbTextQ
        '
        Me.lbTextQ.AutoSize = True
        Me.lbTextQ.Location = New System.Drawing.Point(6, 97)
        Me.lbTextQ.Name = "lbTextQ"
        Me.lbTextQ.Size = New System.Drawing.Size(76, 13)
        Me.lbTextQ.TabIndex = 8
        Me.lbTextQ.Text = "Text Qualifier:"
        Me.lbTextQ.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnTrueFalse
        '
        Me.btnTrueFalse.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnTrueFalse.Location = New System.Drawing.Point(10, 16)
        Me.btnTrueFalse.Name = "btnTrueFalse"
        Me.btnTrueFalse.Size = New System.Drawing.Size(167, 24)
        Me.btnTrueFalse.TabIndex = 38
        Me.btnTrueFalse.Text = "True / False"
        Me.btnTrueFalse.UseVisualStyleBackColor = True
        '
        'gbFieldOptions
        '
        Me.gbFieldOptions.Controls.Add(Me.lbUrl)
        Me.gbFieldOptions.Controls.Add(Me.cmbUrl)
        Me.gbFieldOptions.Controls.Add(Me.lbDateTime)
        Me.gbFieldOptions.Controls.Add(Me.cmbDateTime)
        Me.gbFieldOptions.Controls.Add(Me.cmbGrouping)
        Me.gbFieldOptions.Controls.Add(Me.lbGrouping)
        Me.gbFieldOptions.Controls.Add(Me.cmbNote)
        Me.gbFieldOptions.Controls.Add(Me.lbNote)
        Me.gbFieldOptions.Controls.Add(Me.cmbSpeed)
        Me.gbFieldOptions.Controls.Add(Me.lbSpeed)
        Me.gbFieldOptions.Controls.Add(Me.cmbY)
        Me.gbFieldOptions.Controls.Add(Me.cmbX)
        Me.gbFieldOptions.Controls.Add(Me.lbY)
        Me.gbFieldOptions.Controls.Add(Me.lbX)
        Me.gbFieldOptions.Controls.Add(Me.cmbName)
        Me.gbFieldOptions.Controls.Add(Me.cmbAltitude)
        Me.gbFieldOptions.Controls.Add(Me.lbAltitude)
        Me.gbFieldOptions.Controls.Add(Me.lbName)
        Me.gbFieldOptions.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbFieldOptions.Location = New System.Drawing.Point(302, 12)
        Me.gbFieldOptions.Name = "gbFieldOptions"
        Me.gbFieldOptions.Size = New System.Drawing.Size(284, 266)
        Me.gbFieldOptions.TabIndex = 18
        Me.gbFieldOptions.TabStop = False
        Me.gbFieldOptions.Text = "Field Options"
        '
        'lbDateTime
        '
        Me.lbDateTime.AutoSize = True
        Me.lbDateTime.Location = New System.Drawing.Point(6, 212)
        Me.lbDateTime.Name = "lbDateTime"
        Me.lbDateTime.Size = New System.Drawing.Size(56, 13)
        Me.lbDateTime.TabIndex = 33
        Me.lbDateTime.Text = "Date/Time"
        '
        'cmbDateTime
        '
        Me.cmbDateTime.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDateTime.Location = New System.Drawing.Point(110, 209)
        Me.cmbDateTime.Name = "cmbDateTime"
        Me.cmbDateTime.Size = New System.Drawing.Size(166, 21)
        Me.cmbDateTime.TabIndex = 34
        '
        'cmbGrouping
        '
        Me.cmbGrouping.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGrouping.Location = New System.Drawing.Point(110, 236)
        Me.cmbGrouping.Name = "cmbGrouping"
        Me.cmbGrouping.Size = New System.Drawing.Size(166, 21)
        Me.cmbGrouping.TabIndex = 36
        '
        'lbGrouping
        '
        Me.lbGrouping.AutoSize = True
        Me.lbGrouping.Location = New System.Drawing.Point(6, 239)
        Me.lbGrouping.Name = "lbGrouping"
        Me.lbGrouping.Size = New System.Drawing.Size(50, 13)
        Me.lbGrouping.TabIndex = 35
        Me.lbGrouping.Text = "Grouping"
        '
        'cmbNote
        '
        Me.cmbNote.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNote.Location = New System.Drawing.Point(110, 47)
        Me.cmbNote.Name = "cmbNote"
        Me.cmbNote.Size = New System.Drawing.Size(166, 21)
        Me.cmbNote.TabIndex = 22
        '
        'lbNote
        '
        Me.lbNote.AutoSize = True
        Me.lbNote.Location = New System.Drawing.Point(6, 50)
        Me.lbNote.Name = "lbNote"
        Me.lbNote.Size = New System.Drawing.Size(30, 13)
        Me.lbNote.TabIndex = 21
        Me.lbNote.Text = "Note"
        '
        'cmbSpeed
        '
        Me.cmbSpeed.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSpeed.Location = New System.Drawing.Point(110, 182)
        Me.cmbSpeed.Name = "cmbSpeed"
        Me.cmbSpeed.Size = New System.Drawing.Size(166, 21)
        Me.cmbSpeed.TabIndex = 32
        '
        'lbSpeed
        '
        Me.lbSpeed.AutoSize = True
        Me.lbSpeed.Location = New System.Drawing.Point(6, 185)
        Me.lbSpeed.Name = "lbSpeed"
        Me.lbSpeed.Size = New System.Drawing.Size(37, 13)
        Me.lbSpeed.TabIndex = 31
        Me.lbSpeed.Text = "Speed"
        '
        'cmbY
        '
        Me.cmbY.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbY.Location = New System.Drawing.Point(110, 128)
        Me.cmbY.Name = "cmbY"
        Me.cmbY.Size = New System.Drawing.Size(166, 21)
        Me.cmbY.TabIndex = 28
        '
        'cmbX
        '
        Me.cmbX.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbX.Location = New System.Drawing.Point(110, 101)
        Me.cmbX.Name = "cmbX"
        Me.cmbX.Size = New System.Drawing.Size(166, 21)
        Me.cmbX.TabIndex = 26
        '
        'lbY
        '
        Me.lbY.AutoSize = True
        Me.lbY.Location = New System.Drawing.Point(6, 131)
        Me.lbY.Name = "lbY"
        Me.lbY.Size = New System.Drawing.Size(46, 13)
        Me.lbY.TabIndex = 27
        Me.lbY.Text = "Latitude"
        '
        'lbX
        '
        Me.lbX.AutoSize = True
        Me.lbX.Location = New System.Drawing.Point(6, 104)
        Me.lbX.Name = "lbX"
        Me.lbX.Size = New System.Drawing.Size(54, 13)
        Me.lbX.TabIndex = 25
        Me.lbX.Text = "Longitude"
        '
        'cmbName
        '
        Me.cmbName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbName.Location = New System.Drawing.Point(110, 20)
        Me.cmbName.Name = "cmbName"
        Me.cmbName.Size = New System.Drawing.Size(166, 21)
        Me.cmbName.TabIndex = 20
        '
        'cmbAltitude
        '
        Me.cmbAltitude.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAltitude.Location = New System.Drawing.Point(110, 155)
        Me.cmbAltitude.Name = "cmbAltitude"
        Me.cmbAltitude.Size = New System.Drawing.Size(166, 21)
        Me.cmbAltitude.TabIndex = 30
        '
        'lbAltitude
        '
        Me.lbAltitude.AutoSize = True
        Me.lbAltitude.Location = New System.Drawing.Point(6, 158)
        Me.lbAltitude.Name = "lbAltitude"
        Me.lbAltitude.Size = New System.Drawing.Size(44, 13)
        Me.lbAltitude.TabIndex = 29
        Me.lbAltitude.Text = "Altitude"
        '
        'lbName
        '
        Me.lbName.AutoSize = True
        Me.lbName.Location = New System.Drawing.Point(6, 23)
        Me.lbName.Name = "lbName"
        Me.lbName.Size = New System.Drawing.Size(34, 13)
        Me.lbName.TabIndex = 19
        Me.lbName.Text = "Name"
        '
        'lbAltitudeUnitsCap
        '
        Me.lbAltitudeUnitsCap.AutoSize = True
        Me.lbAltitudeUnitsCap.Location = New System.Drawing.Point(6, 49)
        Me.lbAltitudeUnitsCap.Name = "lbAltitudeUnitsCap"
        Me.lbAltitudeUnitsCap.Size = New System.Drawing.Size(44, 13)
        Me.lbAltitudeUnitsCap.TabIndex = 14
        Me.lbAltitudeUnitsCap.Text = "Altitude"
        '
        'cmbAltitudeUnits
        '
        Me.cmbAltitudeUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAltitudeUnits.Location = New System.Drawing.Point(110, 46)
        Me.cmbAltitudeUnits.Name = "cmbAltitudeUnits"
        Me.cmbAltitudeUnits.Size = New System.Drawing.Size(166, 21)
        Me.cmbAltitudeUnits.TabIndex = 15
        '
        'lbSpeedUnitsCap
        '
        Me.lbSpeedUnitsCap.AutoSize = True
        Me.lbSpeedUnitsCap.Location = New System.Drawing.Point(6, 76)
        Me.lbSpeedUnitsCap.Name = "lbSpeedUnitsCap"
        Me.lbSpeedUnitsCap.Size = New System.Drawing.Size(37, 13)
        Me.lbSpeedUnitsCap.TabIndex = 16
        Me.lbSpeedUnitsCap.Text = "Speed"
        '
        'cmbSpeedUnits
        '
        Me.cmbSpeedUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSpeedUnits.Location = New System.Drawing.Point(110, 73)
        Me.cmbSpeedUnits.Name = "cmbSpeedUnits"
        Me.cmbSpeedUnits.Size = New System.Drawing.Size(166, 21)
        Me.cmbSpeedUnits.TabIndex = 17
        '
        'cmbCrdSys
        '
        Me.cmbCrdSys.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCrdSys.Location = New System.Drawing.Point(110, 19)
        Me.cmbCrdSys.Name = "cmbCrdSys"
        Me.cmbCrdSys.Size = New System.Drawing.Size(166, 21)
        Me.cmbCrdSys.TabIndex = 13
        '
        'lbCrdSys
        '
        Me.lbCrdSys.AutoSize = True
        Me.lbCrdSys.Location = New System.Drawing.Point(6, 22)
        Me.lbCrdSys.Name = "lbCrdSys"
        Me.lbCrdSys.Size = New System.Drawing.Size(98, 13)
        Me.lbCrdSys.TabIndex = 12
        Me.lbCrdSys.Text = "Coordinate System"
        '
        'gbUnits
        '
        Me.gbUnits.Controls.Add(Me.lbAltitudeUnitsCap)
        Me.gbUnits.Controls.Add(Me.lbCrdSys)
        Me.gbUnits.Controls.Add(Me.cmbCrdSys)
        Me.gbUnits.Controls.Add(Me.cmbAltitudeUnits)
        Me.gbUnits.Controls.Add(Me.lbSpeedUnitsCap)
        Me.gbUnits.Controls.Add(Me.cmbSpeedUnits)
        Me.gbUnits.Location = New System.Drawing.Point(12, 144)
        Me.gbUnits.Name = "gbUnits"
        Me.gbUnits.Size = New System.Drawing.Size(284, 107)
        Me.gbUnits.TabIndex = 11
        Me.gbUnits.TabStop = False
        Me.gbUnits.Text = "Units"
        '
        'gbData
        '
        Me.gbData.Controls.Add(Me.lbImportDataAsCap)
        Me.gbData.Controls.Add(Me.rbOutputArea)
        Me.gbData.Controls.Add(Me.DataGridImport)
        Me.gbData.Controls.Add(Me.rbOutputWpts)
        Me.gbData.Controls.Add(Me.rbOutputRoute)
        Me.gbData.Controls.Add(Me.btnTrueFalse)
        Me.gbData.Location = New System.Drawing.Point(11, 284)
        Me.gbData.Name = "gbData"
        Me.gbData.Size = New System.Drawing.Size(574, 234)
        Me.gbData.TabIndex = 37
        Me.gbData.TabStop = False
        Me.gbData.Text = "Data"
        '
        'lbImportDataAsCap
        '
        Me.lbImportDataAsCap.AutoSize = True
        Me.lbImportDataAsCap.Location = New System.Drawing.Point(224, 22)
        Me.lbImportDataAsCap.Name = "lbImportDataAsCap"
        Me.lbImportDataAsCap.Size = New System.Drawing.Size(79, 13)
        Me.lbImportDataAsCap.TabIndex = 39
        Me.lbImportDataAsCap.Text = "Import Data As:"
        '
        'rbOutputArea
        '
        Me.rbOutputArea.AutoSize = True
        Me.rbOutputArea.Location = New System.Drawing.Point(500, 20)
        Me.rbOutputArea.Name = "rbOutputArea"
        Me.rbOutputArea.Size = New System.Drawing.Size(48, 17)
        Me.rbOutputArea.TabIndex = 42
        Me.rbOutputArea.Text = "Area"
        Me.rbOutputArea.UseVisualStyleBackColor = True
        '
        'rbOutputWpts
        '
        Me.rbOutputWpts.AutoSize = True
        Me.rbOutputWpts.Checked = True
        Me.rbOutputWpts.Location = New System.Drawing.Point(320, 20)
        Me.rbOutputWpts.Name = "rbOutputWpts"
        Me.rbOutputWpts.Size = New System.Drawing.Size(50, 17)
        Me.rbOutputWpts.TabIndex = 40
        Me.rbOutputWpts.TabStop = True
        Me.rbOutputWpts.Text = "Point"
        Me.rbOutputWpts.UseVisualStyleBackColor = True
        '
        'rbOutputRoute
        '
        Me.rbOutputRoute.AutoSize = True
        Me.rbOutputRoute.Location = New System.Drawing.Point(414, 20)
        Me.rbOutputRoute.Name = "rbOutputRoute"
        Me.rbOutputRoute.Size = New System.Drawing.Size(54, 17)
        Me.rbOutputRoute.TabIndex = 41
        Me.rbOutputRoute.Text = "Route"
        Me.rbOutputRoute.UseVisualStyleBackColor = True
        '
        'cmbUrl
        '
        Me.cmbUrl.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbUrl.Location = New System.Drawing.Point(110, 74)
        Me.cmbUrl.Name = "cmbUrl"
        Me.cmbUrl.Size = New System.Drawing.Size(166, 21)
        Me.cmbUrl.TabIndex = 24
        '
        'lbUrl
        '
        Me.lbUrl.AutoSize = True
        Me.lbUrl.Location = New System.Drawing.Point(6, 77)
        Me.lbUrl.Name = "lbUrl"
        Me.lbUrl.Size = New System.Drawing.Size(20, 13)
        Me.lbUrl.TabIndex = 23
        Me.lbUrl.Text = "Url"
        '
        'frmImportTextDelimited
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(597, 563)
        Me.Controls.Add(Me.gbData)
        Me.Controls.Add(Me.gbFieldOptions)
        Me.Controls.Add(Me.gbUnits)
        Me.Controls.Add(Me.gbDelimiterImportOptions)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnFinish)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmImportDelimitedText"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Import Delimited Text"
        CType(Me.DataGridImport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbDelimiterImportOptions.ResumeLayout(False)
        Me.gbDelimiterImportOptions.PerformLayout()
        Me.gbFieldOptions.ResumeLayout(False)
        Me.gbFieldOptions.PerformLayout()
        Me.gbUnits.ResumeLayout(False)
        Me.gbUnits.PerformLayout()
        Me.gbData.ResumeLayout(False)
        Me.gbData.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnFinish As System.Windows.Forms.Button
    Friend WithEvents DataGridImport As System.Windows.Forms.DataGridView
    Friend WithEvents gbDelimiterImportOptions As System.Windows.Forms.GroupBox
    Friend WithEvents txtOther As System.Windows.Forms.TextBox
    Friend WithEvents rbD5 As System.Windows.Forms.RadioButton
    Friend WithEvents rbD4 As System.Windows.Forms.RadioButton
    Friend WithEvents rbD3 As System.Windows.Forms.RadioButton
    Friend WithEvents rbD2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbD1 As System.Windows.Forms.RadioButton
    Friend WithEvents lbTextQ As System.Windows.Forms.Label
    Friend WithEvents cmbTextQ As System.Windows.Forms.ComboBox
    Friend WithEvents chkHeader As System.Windows.Forms.CheckBox
    Friend WithEvents btnApplyOptions As System.Windows.Forms.Button
    Friend WithEvents btnTrueFalse As System.Windows.Forms.Button
    Friend WithEvents gbFieldOptions As System.Windows.Forms.GroupBox
    Friend WithEvents cmbCrdSys As System.Windows.Forms.ComboBox
    Friend WithEvents lbCrdSys As System.Windows.Forms.Label
    Friend WithEvents cmbY As System.Windows.Forms.ComboBox
    Friend WithEvents cmbX As System.Windows.Forms.ComboBox
    Friend WithEvents lbY As System.Windows.Forms.Label
    Friend WithEvents lbX As System.Windows.Forms.Label
    Friend WithEvents cmbName As System.Windows.Forms.ComboBox
    Friend WithEvents cmbAltitude As System.Windows.Forms.ComboBox
    Friend WithEvents lbAltitude As System.Windows.Forms.Label
    Friend WithEvents lbName As System.Windows.Forms.Label
    Friend WithEvents cmbDateTime As System.Windows.Forms.ComboBox
    Friend WithEvents lbDateTime As System.Windows.Forms.Label
    Friend WithEvents cmbSpeed As System.Windows.Forms.ComboBox
    Friend WithEvents lbSpeed As System.Windows.Forms.Label
    Friend WithEvents cmbNote As System.Windows.Forms.ComboBox
    Friend WithEvents lbNote As System.Windows.Forms.Label
    Friend WithEvents lbSpeedUnitsCap As System.Windows.Forms.Label
    Friend WithEvents cmbSpeedUnits As System.Windows.Forms.ComboBox
    Friend WithEvents lbAltitudeUnitsCap As System.Windows.Forms.Label
    Friend WithEvents cmbAltitudeUnits As System.Windows.Forms.ComboBox
    Friend WithEvents gbUnits As System.Windows.Forms.GroupBox
    Friend WithEvents gbData As System.Windows.Forms.GroupBox
    Friend WithEvents cmbGrouping As System.Windows.Forms.ComboBox
    Friend WithEvents lbGrouping As System.Windows.Forms.Label
    Friend WithEvents rbOutputArea As System.Windows.Forms.RadioButton
    Friend WithEvents rbOutputWpts As System.Windows.Forms.RadioButton
    Friend WithEvents rbOutputRoute As System.Windows.Forms.RadioButton
    Friend WithEvents lbImportDataAsCap As System.Windows.Forms.Label
    Friend WithEvents lbUrl As System.Windows.Forms.Label
    Friend WithEvents cmbUrl As System.Windows.Forms.ComboBox
End Class
