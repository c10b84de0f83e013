<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmProfileSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.gbXaxis = New System.Windows.Forms.GroupBox()
        Me.lbStepX = New System.Windows.Forms.Label()
        Me.numStepX = New System.Windows.Forms.NumericUpDown()
        Me.numEndX = New System.Windows.Forms.NumericUpDown()
        Me.numStartX = New System.Windows.Forms.NumericUpDown()
        Me.lbEndX = New System.Windows.Forms.Label()
        Me.lbStartX = New System.Windows.Forms.Label()
        Me.chkDynamicX = New System.Windows.Forms.CheckBox()
        Me.gbYaxis = New System.Windows.Forms.GroupBox()
        Me.lbStepY = New System.Windows.Forms.Label()
        Me.numStepY = New System.Windows.Forms.NumericUpDown()
        Me.numEndY = New System.Windows.Forms.NumericUpDown()
        Me.numStartY = New System.Windows.Forms.NumericUpDown()
        Me.lbEndY = New System.Windows.Forms.Label()
        Me.lbStartY = New System.Windows.Forms.Label()
        Me.chkDynamicY = New System.Windows.Forms.CheckBox()
        Me.gbXaxis.SuspendLayout()
        CType(Me.numStepX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numEndX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numStartX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbYaxis.SuspendLayout()
        CType(Me.numStepY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numEndY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numStartY, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel.Location = New System.Drawing.Point(181, 284)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 24)
        Me.btnCancel.TabIndex = 17
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOK.Location = New System.Drawing.Point(12, 284)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(74, 24)
        Me.btnOK.TabIndex = 16
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'gbXaxis
        '
        Me.gbXaxis.Controls.Add(Me.lbStepX)
        Me.gbXaxis.Controls.Add(Me.numStepX)
        Me.gbXaxis.Controls.Add(Me.numEndX)
        Me.gbXaxis.Controls.Add(Me.numStartX)
        Me.gbXaxis.Controls.Add(Me.lbEndX)
        Me.gbXaxis.Controls.Add(Me.lbStartX)
        Me.gbXaxis.Controls.Add(Me.chkDynamicX)
        Me.gbXaxis.Location = New System.Drawing.Point(12, 12)
        Me.gbXaxis.Name = "gbXaxis"
        Me.gbXaxis.Size = New System.Drawing.Size(243, 128)
        Me.gbXaxis.TabIndex = 0
        Me.gbXaxis.TabStop = False
        Me.gbXaxis.Text = "Х - ОС"
        '
        'lbStepX
        '
        Me.lbStepX.AutoSize = True
        Me.lbStepX.Location = New System.Drawing.Point(6, 100)
        Me.lbStepX.Name = "lbStepX"
        Me.lbStepX.Size = New System.Drawing.Size(29, 13)
        Me.lbStepX.TabIndex = 6
        Me.lbStepX.Text = "Step"
        '
        'numStepX
        '
        Me.numStepX.Location = New System.Drawing.Point(196, 98)
        Me.numStepX.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.numStepX.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numStepX.Name = "numStepX"
        Me.numStepX.Size = New System.Drawing.Size(41, 21)
        Me.numStepX.TabIndex = 7
        Me.numStepX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.numStepX.ThousandsSeparator = True
        Me.numStepX.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'numEndX
        '
        Me.numEndX.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numEndX.Location = New System.Drawing.Point(163, 71)
        Me.numEndX.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.numEndX.Name = "numEndX"
        Me.numEndX.Size = New System.Drawing.Size(74, 21)
        Me.numEndX.TabIndex = 5
        Me.numEndX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.numEndX.ThousandsSeparator = True
        Me.numEndX.Value = New Decimal(New Integer() {10000, 0, 0, 0})
        '
        'numStartX
        '
        Me.numStartX.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numStartX.Location = New System.Drawing.Point(163, 44)
        Me.numStartX.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.numStartX.Name = "numStartX"
        Me.numStartX.Size = New System.Drawing.Size(74, 21)
        Me.numStartX.TabIndex = 3
        Me.numStartX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.numStartX.ThousandsSeparator = True
        '
        'lbEndX
        '
        Me.lbEndX.AutoSize = True
        Me.lbEndX.Location = New System.Drawing.Point(6, 73)
        Me.lbEndX.Name = "lbEndX"
        Me.lbEndX.Size = New System.Drawing.Size(69, 13)
        Me.lbEndX.TabIndex = 4
        Me.lbEndX.Text = "Крайна точка"
        '
        'lbStartX
        '
        Me.lbStartX.AutoSize = True
        Me.lbStartX.Location = New System.Drawing.Point(6, 46)
        Me.lbStartX.Name = "lbStartX"
        Me.lbStartX.Size = New System.Drawing.Size(75, 13)
        Me.lbStartX.TabIndex = 2
        Me.lbStartX.Text = "Начална точка"
        '
        'chkDynamicX
        '
        Me.chkDynamicX.AutoSize = True
        Me.chkDynamicX.Location = New System.Drawing.Point(6, 20)
        Me.chkDynamicX.Name = "chkDynamicX"
        Me.chkDynamicX.Size = New System.Drawing.Size(66, 17)
        Me.chkDynamicX.TabIndex = 1
        Me.chkDynamicX.Text = "Динамично"
        Me.chkDynamicX.UseVisualStyleBackColor = True
        '
        'gbYaxis
        '
        Me.gbYaxis.Controls.Add(Me.lbStepY)
        Me.gbYaxis.Controls.Add(Me.numStepY)
        Me.gbYaxis.Controls.Add(Me.numEndY)
        Me.gbYaxis.Controls.Add(Me.numStartY)
        Me.gbYaxis.Controls.Add(Me.lbEndY)
        Me.gbYaxis.Controls.Add(Me.lbStartY)
        Me.gbYaxis.Controls.Add(Me.chkDynamicY)
        Me.gbYaxis.Location = New System.Drawing.Point(12, 146)
        Me.gbYaxis.Name = "gbYaxis"
        Me.gbYaxis.Size = New System.Drawing.Size(243, 128)
        Me.gbYaxis.TabIndex = 8
        Me.gbYaxis.TabStop = False
        Me.gbYaxis.Text = "Y - ОС"
        '
        'lbStepY
        '
        Me.lbStepY.AutoSize = True
        Me.lbStepY.Location = New System.Drawing.Point(6, 100)
        Me.lbStepY.Name = "lbStepY"
        Me.lbStepY.Size = New System.Drawing.Size(29, 13)
        Me.lbStepY.TabIndex = 14
        Me.lbStepY.Text = "Step"
        '
        'numStepY
        '
        Me.numStepY.Location = New System.Drawing.Point(196, 98)
        Me.numStepY.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.numStepY.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numStepY.Name = "numStepY"
        Me.numStepY.Size = New System.Drawing.Size(41, 21)
        Me.numStepY.TabIndex = 15
        Me.numStepY.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.numStepY.ThousandsSeparator = True
        Me.numStepY.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'numEndY
        '
        Me.numEndY.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numEndY.Location = New System.Drawing.Point(163, 71)
        Me.numEndY.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.numEndY.Name = "numEndY"
        Me.numEndY.Size = New System.Drawing.Size(74, 21)
        Me.numEndY.TabIndex = 13
        Me.numEndY.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.numEndY.ThousandsSeparator = True
        Me.numEndY.Value = New Decimal(New Integer() {3000, 0, 0, 0})
        '
        'numStartY
        '
        Me.numStartY.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numStartY.Location = New System.Drawing.Point(163, 44)
        Me.numStartY.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.numStartY.Name = "numStartY"
        Me.numStartY.Size = New System.Drawing.Size(74, 21)
        Me.numStartY.TabIndex = 11
        Me.numStartY.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.numStartY.ThousandsSeparator = True
        '
        'lbEndY
        '
        Me.lbEndY.AutoSize = True
        Me.lbEndY.Location = New System.Drawing.Point(6, 73)
        Me.lbEndY.Name = "lbEndY"
        Me.lbEndY.Size = New System.Drawing.Size(69, 13)
        Me.lbEndY.TabIndex = 12
        Me.lbEndY.Text = "Крайна точка"
        '
        'lbStartY
        '
        Me.lbStartY.AutoSize = True
        Me.lbStartY.Location = New System.Drawing.Point(6, 46)
        Me.lbStartY.Name = "lbStartY"
        Me.lbStartY.Size = New System.Drawing.Size(75, 13)
        Me.lbStartY.TabIndex = 10
        Me.lbStartY.Text = "Начална точка"
        '
        'chkDynamicY
        '
        Me.chkDynamicY.AutoSize = True
        Me.chkDynamicY.Checked = True
        Me.chkDynamicY.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDynamicY.Location = New System.Drawing.Point(6, 20)
        Me.chkDynamicY.Name = "chkDynamicY"
        Me.chkDynamicY.Size = New System.Drawing.Size(66, 17)
        Me.chkDynamicY.TabIndex = 9
        Me.chkDynamicY.Text = "Динамично"
        Me.chkDynamicY.UseVisualStyleBackColor = True
        '
        'frmProfileSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(267, 320)
        Me.Controls.Add(Me.gbYaxis)
        Me.Controls.Add(Me.gbXaxis)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmProfileSettings"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Настройки"
        Me.gbXaxis.ResumeLayout(False)
        Me.gbXaxis.PerformLayout()
        CType(Me.numStepX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numEndX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numStartX, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbYaxis.ResumeLayout(False)
        Me.gbYaxis.PerformLayout()
        CType(Me.numStepY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numEndY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numStartY, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents gbXaxis As System.Windows.Forms.GroupBox
    Friend WithEvents chkDynamicX As System.Windows.Forms.CheckBox
    Friend WithEvents lbEndX As System.Windows.Forms.Label
    Friend WithEvents lbStartX As System.Windows.Forms.Label
    Friend WithEvents numEndX As System.Windows.Forms.NumericUpDown
    Friend WithEvents numStartX As System.Windows.Forms.NumericUpDown
    Friend WithEvents lbStepX As System.Windows.Forms.Label
    Friend WithEvents numStepX As System.Windows.Forms.NumericUpDown
    Friend WithEvents gbYaxis As System.Windows.Forms.GroupBox
    Friend WithEvents lbStepY As System.Windows.Forms.Label
    Friend WithEvents numStepY As System.Windows.Forms.NumericUpDown
    Friend WithEvents numEndY As System.Windows.Forms.NumericUpDown
    Friend WithEvents numStartY As System.Windows.Forms.NumericUpDown
    Friend WithEvents lbEndY As System.Windows.Forms.Label
    Friend WithEvents lbStartY As System.Windows.Forms.Label
    Friend WithEvents chkDynamicY As System.Windows.Forms.CheckBox
End Class
