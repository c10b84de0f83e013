<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGpsIcons
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Me.lstvIconsInternal = New System.Windows.Forms.ListView()
    Me.col1 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
    Me.rbSmall = New System.Windows.Forms.RadioButton()
    Me.rbMedium = New System.Windows.Forms.RadioButton()
    Me.rbLarge = New System.Windows.Forms.RadioButton()
    Me.lbImage = New System.Windows.Forms.Label()
    Me.btnClose = New System.Windows.Forms.Button()
    Me.btnClear = New System.Windows.Forms.Button()
    Me.btnBrowse = New System.Windows.Forms.Button()
    Me.tabMain = New System.Windows.Forms.TabControl()
    Me.tabInternal = New System.Windows.Forms.TabPage()
    Me.tabCustom = New System.Windows.Forms.TabPage()
    Me.lstvIconsCustom = New System.Windows.Forms.ListView()
    Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
    Me.tabMain.SuspendLayout
    Me.tabInternal.SuspendLayout
    Me.tabCustom.SuspendLayout
    Me.SuspendLayout
    '
    'lstvIconsInternal
    '
    Me.lstvIconsInternal.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.col1})
    Me.lstvIconsInternal.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
    Me.lstvIconsInternal.HideSelection = false
    Me.lstvIconsInternal.LabelWrap = false
    Me.lstvIconsInternal.Location = New System.Drawing.Point(6, 29)
    Me.lstvIconsInternal.MultiSelect = false
    Me.lstvIconsInternal.Name = "lstvIconsInternal"
    Me.lstvIconsInternal.ShowGroups = false
    Me.lstvIconsInternal.Size = New System.Drawing.Size(216, 209)
    Me.lstvIconsInternal.TabIndex = 3
    Me.lstvIconsInternal.UseCompatibleStateImageBehavior = false
    Me.lstvIconsInternal.View = System.Windows.Forms.View.Details
    '
    'col1
    '
    Me.col1.Width = 180
    '
    'rbSmall
    '
    Me.rbSmall.AutoSize = true
    Me.rbSmall.Checked = true
    Me.rbSmall.Location = New System.Drawing.Point(6, 6)
    Me.rbSmall.Name = "rbSmall"
    Me.rbSmall.Size = New System.Drawing.Size(49, 17)
    Me.rbSmall.TabIndex = 0
    Me.rbSmall.TabStop = true
    Me.rbSmall.Text = "Small"
    Me.rbSmall.UseVisualStyleBackColor = true
    '
    'rbMedium
    '
    Me.rbMedium.AutoSize = true
    Me.rbMedium.Location = New System.Drawing.Point(77, 6)
    Me.rbMedium.Name = "rbMedium"
    Me.rbMedium.Size = New System.Drawing.Size(61, 17)
    Me.rbMedium.TabIndex = 1
    Me.rbMedium.TabStop = true
    Me.rbMedium.Text = "Medium"
    Me.rbMedium.UseVisualStyleBackColor = true
    '
    'rbLarge
    '
    Me.rbLarge.AutoSize = true
    Me.rbLarge.Location = New System.Drawing.Point(154, 6)
    Me.rbLarge.Name = "rbLarge"
    Me.rbLarge.Size = New System.Drawing.Size(52, 17)
    Me.rbLarge.TabIndex = 2
    Me.rbLarge.TabStop = true
    Me.rbLarge.Text = "Large"
    Me.rbLarge.UseVisualStyleBackColor = true
    '
    'lbImage
    '
    Me.lbImage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.lbImage.Location = New System.Drawing.Point(12, 288)
    Me.lbImage.Name = "lbImage"
    Me.lbImage.Size = New System.Drawing.Size(151, 151)
    Me.lbImage.TabIndex = 4
    '
    'btnClose
    '
    Me.btnClose.Location = New System.Drawing.Point(169, 415)
    Me.btnClose.Name = "btnClose"
    Me.btnClose.Size = New System.Drawing.Size(82, 24)
    Me.btnClose.TabIndex = 7
    Me.btnClose.Text = "Close"
    Me.btnClose.UseVisualStyleBackColor = true
    '
    'btnClear
    '
    Me.btnClear.Location = New System.Drawing.Point(169, 318)
    Me.btnClear.Name = "btnClear"
    Me.btnClear.Size = New System.Drawing.Size(82, 24)
    Me.btnClear.TabIndex = 6
    Me.btnClear.Text = "Clear"
    Me.btnClear.UseVisualStyleBackColor = true
    '
    'btnBrowse
    '
    Me.btnBrowse.Location = New System.Drawing.Point(169, 288)
    Me.btnBrowse.Name = "btnBrowse"
    Me.btnBrowse.Size = New System.Drawing.Size(82, 24)
    Me.btnBrowse.TabIndex = 5
    Me.btnBrowse.Text = "Browse..."
    Me.btnBrowse.UseVisualStyleBackColor = true
    '
    'tabMain
    '
    Me.tabMain.Controls.Add(Me.tabInternal)
    Me.tabMain.Controls.Add(Me.tabCustom)
    Me.tabMain.Location = New System.Drawing.Point(12, 12)
    Me.tabMain.Name = "tabMain"
    Me.tabMain.SelectedIndex = 0
    Me.tabMain.Size = New System.Drawing.Size(239, 270)
    Me.tabMain.TabIndex = 8
    '
    'tabInternal
    '
    Me.tabInternal.BackColor = System.Drawing.Color.Transparent
    Me.tabInternal.Controls.Add(Me.rbSmall)
    Me.tabInternal.Controls.Add(Me.lstvIconsInternal)
    Me.tabInternal.Controls.Add(Me.rbMedium)
    Me.tabInternal.Controls.Add(Me.rbLarge)
    Me.tabInternal.Location = New System.Drawing.Point(4, 22)
    Me.tabInternal.Name = "tabInternal"
    Me.tabInternal.Padding = New System.Windows.Forms.Padding(3)
    Me.tabInternal.Size = New System.Drawing.Size(231, 244)
    Me.tabInternal.TabIndex = 0
    Me.tabInternal.Text = "Internal"
    Me.tabInternal.UseVisualStyleBackColor = true
    '
    'tabCustom
    '
    Me.tabCustom.BackColor = System.Drawing.Color.Transparent
    Me.tabCustom.Controls.Add(Me.lstvIconsCustom)
    Me.tabCustom.Location = New System.Drawing.Point(4, 22)
    Me.tabCustom.Name = "tabCustom"
    Me.tabCustom.Padding = New System.Windows.Forms.Padding(3)
    Me.tabCustom.Size = New System.Drawing.Size(231, 244)
    Me.tabCustom.TabIndex = 1
    Me.tabCustom.Text = "Custom"
    Me.tabCustom.UseVisualStyleBackColor = true
    '
    'lstvIconsCustom
    '
    Me.lstvIconsCustom.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
    Me.lstvIconsCustom.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
    Me.lstvIconsCustom.HideSelection = false
    Me.lstvIconsCustom.LabelWrap = false
    Me.lstvIconsCustom.Location = New System.Drawing.Point(6, 6)
    Me.lstvIconsCustom.MultiSelect = false
    Me.lstvIconsCustom.Name = "lstvIconsCustom"
    Me.lstvIconsCustom.ShowGroups = false
    Me.lstvIconsCustom.Size = New System.Drawing.Size(216, 232)
    Me.lstvIconsCustom.TabIndex = 4
    Me.lstvIconsCustom.UseCompatibleStateImageBehavior = false
    Me.lstvIconsCustom.View = System.Windows.Forms.View.Details
    '
    'ColumnHeader1
    '
    Me.ColumnHeader1.Width = 180
    '
    'frmGpsIcons
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(96!, 96!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
    Me.ClientSize = New System.Drawing.Size(261, 450)
    Me.ControlBox = false
    Me.Controls.Add(Me.tabMain)
    Me.Controls.Add(Me.btnClose)
    Me.Controls.Add(Me.btnClear)
    Me.Controls.Add(Me.btnBrowse)
    Me.Controls.Add(Me.lbImage)
    Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238,Byte))
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
    Me.MaximizeBox = false
    Me.MinimizeBox = false
    Me.Name = "frmGpsIcons"
    Me.ShowInTaskbar = false
    Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
    Me.Text = "frmGpsChild"
    Me.tabMain.ResumeLayout(false)
    Me.tabInternal.ResumeLayout(false)
    Me.tabInternal.PerformLayout
    Me.tabCustom.ResumeLayout(false)
    Me.ResumeLayout(false)

End Sub
    Friend WithEvents lstvIconsInternal As System.Windows.Forms.ListView
    Friend WithEvents rbSmall As System.Windows.Forms.RadioButton
    Friend WithEvents rbMedium As System.Windows.Forms.RadioButton
    Friend WithEvents rbLarge As System.Windows.Forms.RadioButton
    Friend WithEvents lbImage As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents col1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents tabMain As System.Windows.Forms.TabControl
    Friend WithEvents tabInternal As System.Windows.Forms.TabPage
    Friend WithEvents tabCustom As System.Windows.Forms.TabPage
    Friend WithEvents lstvIconsCustom As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
End Class
