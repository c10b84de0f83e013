<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDatabaseSearch
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDatabaseSearch))
        Me.gbData = New System.Windows.Forms.GroupBox()
        Me.gridNew = New FlexCell.Grid()
        Me.gbDateTime = New System.Windows.Forms.GroupBox()
        Me.chkDTTo = New System.Windows.Forms.CheckBox()
        Me.dtpTimeTo = New System.Windows.Forms.DateTimePicker()
        Me.dtpDateTo = New System.Windows.Forms.DateTimePicker()
        Me.chkDTFrom = New System.Windows.Forms.CheckBox()
        Me.dtpTimeFrom = New System.Windows.Forms.DateTimePicker()
        Me.dtpDateFrom = New System.Windows.Forms.DateTimePicker()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.lbInfo = New System.Windows.Forms.Label()
        Me.gbData.SuspendLayout()
        Me.gbDateTime.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbData
        '
        Me.gbData.Controls.Add(Me.gridNew)
        Me.gbData.Location = New System.Drawing.Point(12, 95)
        Me.gbData.Name = "gbData"
        Me.gbData.Size = New System.Drawing.Size(361, 250)
        Me.gbData.TabIndex = 7
        Me.gbData.TabStop = False
        Me.gbData.Text = "gbData"
        '
        'gridNew
        '
        Me.gridNew.AllowUserResizing = FlexCell.ResizeEnum.Both
        Me.gridNew.BoldFixedCell = False
        Me.gridNew.BorderStyle = FlexCell.BorderStyleEnum.FixedSingle
        Me.gridNew.CellBorderColor = System.Drawing.SystemColors.ControlDark
        Me.gridNew.CheckedImage = CType(resources.GetObject("gridNew.CheckedImage"), System.Drawing.Bitmap)
        Me.gridNew.Cols = 4
        Me.gridNew.EnterKeyMoveTo = FlexCell.MoveToEnum.NextCell
        Me.gridNew.GridColor = System.Drawing.SystemColors.ControlDark
        Me.gridNew.Location = New System.Drawing.Point(12, 20)
        Me.gridNew.MultiSelect = False
        Me.gridNew.Name = "gridNew"
        Me.gridNew.Rows = 5
        Me.gridNew.Size = New System.Drawing.Size(338, 220)
        Me.gridNew.TabIndex = 8
        Me.gridNew.UncheckedImage = CType(resources.GetObject("gridNew.UncheckedImage"), System.Drawing.Bitmap)
        '
        'gbDateTime
        '
        Me.gbDateTime.Controls.Add(Me.chkDTTo)
        Me.gbDateTime.Controls.Add(Me.dtpTimeTo)
        Me.gbDateTime.Controls.Add(Me.dtpDateTo)
        Me.gbDateTime.Controls.Add(Me.chkDTFrom)
        Me.gbDateTime.Controls.Add(Me.dtpTimeFrom)
        Me.gbDateTime.Controls.Add(Me.dtpDateFrom)
        Me.gbDateTime.Location = New System.Drawing.Point(12, 12)
        Me.gbDateTime.Name = "gbDateTime"
        Me.gbDateTime.Size = New System.Drawing.Size(361, 77)
        Me.gbDateTime.TabIndex = 0
        Me.gbDateTime.TabStop = False
        Me.gbDateTime.Text = "gbDateTime"
        '
        'chkDTTo
        '
        Me.chkDTTo.AutoSize = True
        Me.chkDTTo.Location = New System.Drawing.Point(9, 50)
        Me.chkDTTo.Name = "chkDTTo"
        Me.chkDTTo.Size = New System.Drawing.Size(38, 17)
        Me.chkDTTo.TabIndex = 4
        Me.chkDTTo.Text = "To"
        Me.chkDTTo.UseVisualStyleBackColor = True
        '
        'dtpTimeTo
        '
        Me.dtpTimeTo.Enabled = False
        Me.dtpTimeTo.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtpTimeTo.Location = New System.Drawing.Point(266, 47)
        Me.dtpTimeTo.Name = "dtpTimeTo"
        Me.dtpTimeTo.ShowUpDown = True
        Me.dtpTimeTo.Size = New System.Drawing.Size(84, 21)
        Me.dtpTimeTo.TabIndex = 6
        '
        'dtpDateTo
        '
        Me.dtpDateTo.Enabled = False
        Me.dtpDateTo.Location = New System.Drawing.Point(75, 47)
        Me.dtpDateTo.Name = "dtpDateTo"
        Me.dtpDateTo.Size = New System.Drawing.Size(185, 21)
        Me.dtpDateTo.TabIndex = 5
        '
        'chkDTFrom
        '
        Me.chkDTFrom.AutoSize = True
        Me.chkDTFrom.Location = New System.Drawing.Point(9, 23)
        Me.chkDTFrom.Name = "chkDTFrom"
        Me.chkDTFrom.Size = New System.Drawing.Size(50, 17)
        Me.chkDTFrom.TabIndex = 1
        Me.chkDTFrom.Text = "From"
        Me.chkDTFrom.UseVisualStyleBackColor = True
        '
        'dtpTimeFrom
        '
        Me.dtpTimeFrom.Enabled = False
        Me.dtpTimeFrom.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtpTimeFrom.Location = New System.Drawing.Point(266, 20)
        Me.dtpTimeFrom.Name = "dtpTimeFrom"
        Me.dtpTimeFrom.ShowUpDown = True
        Me.dtpTimeFrom.Size = New System.Drawing.Size(84, 21)
        Me.dtpTimeFrom.TabIndex = 3
        '
        'dtpDateFrom
        '
        Me.dtpDateFrom.Enabled = False
        Me.dtpDateFrom.Location = New System.Drawing.Point(75, 20)
        Me.dtpDateFrom.Name = "dtpDateFrom"
        Me.dtpDateFrom.Size = New System.Drawing.Size(185, 21)
        Me.dtpDateFrom.TabIndex = 2
        '
        'btnCancel
        '
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel.Location = New System.Drawing.Point(299, 412)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 24)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOK.Location = New System.Drawing.Point(12, 412)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(74, 24)
        Me.btnOK.TabIndex = 10
        Me.btnOK.Text = "btnOK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'lbInfo
        '
        Me.lbInfo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbInfo.ForeColor = System.Drawing.Color.SeaGreen
        Me.lbInfo.Location = New System.Drawing.Point(12, 348)
        Me.lbInfo.Name = "lbInfo"
        Me.lbInfo.Size = New System.Drawing.Size(361, 61)
        Me.lbInfo.TabIndex = 9
        Me.lbInfo.Text = "lbInfo"
        '
        'dlgDatabaseSearch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(385, 447)
        Me.Controls.Add(Me.gbData)
        Me.Controls.Add(Me.gbDateTime)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lbInfo)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgDatabaseSearch"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Database search"
        Me.gbData.ResumeLayout(False)
        Me.gbDateTime.ResumeLayout(False)
        Me.gbDateTime.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents gbData As System.Windows.Forms.GroupBox
    Friend WithEvents gridNew As FlexCell.Grid
    Friend WithEvents gbDateTime As System.Windows.Forms.GroupBox
    Friend WithEvents dtpTimeFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpDateFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents chkDTTo As System.Windows.Forms.CheckBox
    Friend WithEvents dtpTimeTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpDateTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents chkDTFrom As System.Windows.Forms.CheckBox
    Friend WithEvents lbInfo As System.Windows.Forms.Label

End Class
