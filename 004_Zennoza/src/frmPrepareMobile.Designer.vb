<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrepareMobile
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrepareMobile))
        Me.gbProject = New System.Windows.Forms.GroupBox()
        Me.lstProject = New System.Windows.Forms.ListBox()
        Me.rbSelection = New System.Windows.Forms.RadioButton()
        Me.rbEmpty = New System.Windows.Forms.RadioButton()
        Me.gbMap = New System.Windows.Forms.GroupBox()
        Me.chkExportMapOnly = New System.Windows.Forms.CheckBox()
        Me.cmbMaps = New System.Windows.Forms.ComboBox()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.gbOpt = New System.Windows.Forms.GroupBox()
        Me.txtMapName = New System.Windows.Forms.TextBox()
        Me.lbMapName = New System.Windows.Forms.Label()
        Me.txtDeviceId = New System.Windows.Forms.TextBox()
        Me.lbDeviceId = New System.Windows.Forms.Label()
        Me.lbOptionsInfo = New System.Windows.Forms.Label()
        Me.gbInstaller = New System.Windows.Forms.GroupBox()
        Me.btnInstall = New System.Windows.Forms.Button()
        Me.lbInstallInfo = New System.Windows.Forms.Label()
        Me.lbErrorInfo = New System.Windows.Forms.Label()
        Me.gbProject.SuspendLayout()
        Me.gbMap.SuspendLayout()
        Me.gbOpt.SuspendLayout()
        Me.gbInstaller.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbProject
        '
        Me.gbProject.Controls.Add(Me.lstProject)
        Me.gbProject.Controls.Add(Me.rbSelection)
        Me.gbProject.Controls.Add(Me.rbEmpty)
        Me.gbProject.Location = New System.Drawing.Point(339, 105)
        Me.gbProject.Name = "gbProject"
        Me.gbProject.Size = New System.Drawing.Size(189, 209)
        Me.gbProject.TabIndex = 12
        Me.gbProject.TabStop = False
        Me.gbProject.Text = "Project"
        '
        'lstProject
        '
        Me.lstProject.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstProject.IntegralHeight = False
        Me.lstProject.Location = New System.Drawing.Point(10, 67)
        Me.lstProject.Name = "lstProject"
        Me.lstProject.SelectionMode = System.Windows.Forms.SelectionMode.None
        Me.lstProject.Size = New System.Drawing.Size(169, 132)
        Me.lstProject.TabIndex = 15
        '
        'rbSelection
        '
        Me.rbSelection.AutoSize = True
        Me.rbSelection.Location = New System.Drawing.Point(10, 43)
        Me.rbSelection.Name = "rbSelection"
        Me.rbSelection.Size = New System.Drawing.Size(68, 17)
        Me.rbSelection.TabIndex = 14
        Me.rbSelection.Text = "Selection"
        Me.rbSelection.UseVisualStyleBackColor = True
        '
        'rbEmpty
        '
        Me.rbEmpty.AutoSize = True
        Me.rbEmpty.Checked = True
        Me.rbEmpty.Location = New System.Drawing.Point(10, 20)
        Me.rbEmpty.Name = "rbEmpty"
        Me.rbEmpty.Size = New System.Drawing.Size(113, 17)
        Me.rbEmpty.TabIndex = 13
        Me.rbEmpty.TabStop = True
        Me.rbEmpty.Text = "Empty (no project)"
        Me.rbEmpty.UseVisualStyleBackColor = True
        '
        'gbMap
        '
        Me.gbMap.Controls.Add(Me.chkExportMapOnly)
        Me.gbMap.Controls.Add(Me.cmbMaps)
        Me.gbMap.Location = New System.Drawing.Point(12, 240)
        Me.gbMap.Name = "gbMap"
        Me.gbMap.Size = New System.Drawing.Size(321, 74)
        Me.gbMap.TabIndex = 9
        Me.gbMap.TabStop = False
        Me.gbMap.Text = "Map Selection"
        '
        'chkExportMapOnly
        '
        Me.chkExportMapOnly.AutoSize = True
        Me.chkExportMapOnly.Checked = True
        Me.chkExportMapOnly.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkExportMapOnly.Location = New System.Drawing.Point(9, 47)
        Me.chkExportMapOnly.Name = "chkExportMapOnly"
        Me.chkExportMapOnly.Size = New System.Drawing.Size(264, 17)
        Me.chkExportMapOnly.TabIndex = 11
        Me.chkExportMapOnly.Text = "Export map only (no project, styles or custom symbols)"
        Me.chkExportMapOnly.UseVisualStyleBackColor = True
        '
        'cmbMaps
        '
        Me.cmbMaps.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMaps.FormattingEnabled = True
        Me.cmbMaps.Location = New System.Drawing.Point(9, 20)
        Me.cmbMaps.Name = "cmbMaps"
        Me.cmbMaps.Size = New System.Drawing.Size(303, 21)
        Me.cmbMaps.TabIndex = 10
        '
        'btnNext
        '
        Me.btnNext.Enabled = False
        Me.btnNext.Location = New System.Drawing.Point(454, 324)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(74, 24)
        Me.btnNext.TabIndex = 16
        Me.btnNext.Text = "Start"
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(12, 324)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 24)
        Me.btnCancel.TabIndex = 18
        Me.btnCancel.Text = "Close"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'gbOpt
        '
        Me.gbOpt.Controls.Add(Me.txtMapName)
        Me.gbOpt.Controls.Add(Me.lbMapName)
        Me.gbOpt.Controls.Add(Me.txtDeviceId)
        Me.gbOpt.Controls.Add(Me.lbDeviceId)
        Me.gbOpt.Controls.Add(Me.lbOptionsInfo)
        Me.gbOpt.Location = New System.Drawing.Point(12, 102)
        Me.gbOpt.Name = "gbOpt"
        Me.gbOpt.Size = New System.Drawing.Size(321, 132)
        Me.gbOpt.TabIndex = 3
        Me.gbOpt.TabStop = False
        Me.gbOpt.Text = "Options"
        '
        'txtMapName
        '
        Me.txtMapName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtMapName.Location = New System.Drawing.Point(91, 100)
        Me.txtMapName.Name = "txtMapName"
        Me.txtMapName.Size = New System.Drawing.Size(221, 21)
        Me.txtMapName.TabIndex = 8
        '
        'lbMapName
        '
        Me.lbMapName.AutoSize = True
        Me.lbMapName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lbMapName.Location = New System.Drawing.Point(9, 103)
        Me.lbMapName.Name = "lbMapName"
        Me.lbMapName.Size = New System.Drawing.Size(57, 13)
        Me.lbMapName.TabIndex = 7
        Me.lbMapName.Text = "Map Name"
        Me.lbMapName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtDeviceId
        '
        Me.txtDeviceId.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtDeviceId.Location = New System.Drawing.Point(91, 73)
        Me.txtDeviceId.Name = "txtDeviceId"
        Me.txtDeviceId.Size = New System.Drawing.Size(221, 21)
        Me.txtDeviceId.TabIndex = 6
        '
        'lbDeviceId
        '
        Me.lbDeviceId.AutoSize = True
        Me.lbDeviceId.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lbDeviceId.Location = New System.Drawing.Point(9, 76)
        Me.lbDeviceId.Name = "lbDeviceId"
        Me.lbDeviceId.Size = New System.Drawing.Size(53, 13)
        Me.lbDeviceId.TabIndex = 5
        Me.lbDeviceId.Text = "Device Id"
        Me.lbDeviceId.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbOptionsInfo
        '
        Me.lbOptionsInfo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbOptionsInfo.ForeColor = System.Drawing.Color.SeaGreen
        Me.lbOptionsInfo.Location = New System.Drawing.Point(6, 17)
        Me.lbOptionsInfo.Name = "lbOptionsInfo"
        Me.lbOptionsInfo.Size = New System.Drawing.Size(306, 47)
        Me.lbOptionsInfo.TabIndex = 4
        Me.lbOptionsInfo.Text = "Control style"
        '
        'gbInstaller
        '
        Me.gbInstaller.Controls.Add(Me.btnInstall)
        Me.gbInstaller.Controls.Add(Me.lbInstallInfo)
        Me.gbInstaller.Location = New System.Drawing.Point(12, 12)
        Me.gbInstaller.Name = "gbInstaller"
        Me.gbInstaller.Size = New System.Drawing.Size(516, 84)
        Me.gbInstaller.TabIndex = 0
        Me.gbInstaller.TabStop = False
        Me.gbInstaller.Text = "Project"
        '
        'btnInstall
        '
        Me.btnInstall.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnInstall.Location = New System.Drawing.Point(420, 54)
        Me.btnInstall.Name = "btnInstall"
        Me.btnInstall.Size = New System.Drawing.Size(90, 24)
        Me.btnInstall.TabIndex = 2
        Me.btnInstall.Text = "Installer"
        Me.btnInstall.UseVisualStyleBackColor = True
        '
        'lbInstallInfo
        '
        Me.lbInstallInfo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbInstallInfo.ForeColor = System.Drawing.Color.SeaGreen
        Me.lbInstallInfo.Location = New System.Drawing.Point(6, 17)
        Me.lbInstallInfo.Name = "lbInstallInfo"
        Me.lbInstallInfo.Size = New System.Drawing.Size(408, 61)
        Me.lbInstallInfo.TabIndex = 1
        Me.lbInstallInfo.Text = resources.GetString("lbInstallInfo.Text")
        '
        'lbErrorInfo
        '
        Me.lbErrorInfo.AutoSize = True
        Me.lbErrorInfo.ForeColor = System.Drawing.Color.Red
        Me.lbErrorInfo.Location = New System.Drawing.Point(92, 330)
        Me.lbErrorInfo.Name = "lbErrorInfo"
        Me.lbErrorInfo.Size = New System.Drawing.Size(70, 13)
        Me.lbErrorInfo.TabIndex = 17
        Me.lbErrorInfo.Text = "Error Message"
        '
        'frmPrepareMobile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(538, 360)
        Me.Controls.Add(Me.gbInstaller)
        Me.Controls.Add(Me.gbOpt)
        Me.Controls.Add(Me.gbProject)
        Me.Controls.Add(Me.gbMap)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lbErrorInfo)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPrepareMobile"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Prepare for Mobile"
        Me.gbProject.ResumeLayout(False)
        Me.gbProject.PerformLayout()
        Me.gbMap.ResumeLayout(False)
        Me.gbMap.PerformLayout()
        Me.gbOpt.ResumeLayout(False)
        Me.gbOpt.PerformLayout()
        Me.gbInstaller.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gbProject As System.Windows.Forms.GroupBox
    Friend WithEvents lstProject As System.Windows.Forms.ListBox
    Friend WithEvents rbSelection As System.Windows.Forms.RadioButton
    Friend WithEvents rbEmpty As System.Windows.Forms.RadioButton
    Friend WithEvents gbMap As System.Windows.Forms.GroupBox
    Friend WithEvents cmbMaps As System.Windows.Forms.ComboBox
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents gbOpt As System.Windows.Forms.GroupBox
    Friend WithEvents txtDeviceId As System.Windows.Forms.TextBox
    Friend WithEvents lbDeviceId As System.Windows.Forms.Label
    Friend WithEvents gbInstaller As System.Windows.Forms.GroupBox
    Friend WithEvents btnInstall As System.Windows.Forms.Button
    Friend WithEvents lbInstallInfo As System.Windows.Forms.Label
    Friend WithEvents txtMapName As System.Windows.Forms.TextBox
    Friend WithEvents lbMapName As System.Windows.Forms.Label
    Friend WithEvents lbOptionsInfo As System.Windows.Forms.Label
    Friend WithEvents lbErrorInfo As System.Windows.Forms.Label
    Friend WithEvents chkExportMapOnly As System.Windows.Forms.CheckBox
End Class
