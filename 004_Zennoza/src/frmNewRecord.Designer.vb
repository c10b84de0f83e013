<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewRecord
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewRecord))
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.gridNew = New FlexCell.Grid()
        Me.gbDateTime = New System.Windows.Forms.GroupBox()
        Me.dtpTime = New System.Windows.Forms.DateTimePicker()
        Me.dtpDate = New System.Windows.Forms.DateTimePicker()
        Me.gbData = New System.Windows.Forms.GroupBox()
        Me.lbInfo = New System.Windows.Forms.Label()
        Me.gbDateTime.SuspendLayout()
        Me.gbData.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel.Location = New System.Drawing.Point(240, 382)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 24)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOK.Location = New System.Drawing.Point(12, 382)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(74, 24)
        Me.btnOK.TabIndex = 6
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'gridNew
        '
        Me.gridNew.AllowUserResizing = FlexCell.ResizeEnum.Both
        Me.gridNew.BoldFixedCell = False
        Me.gridNew.BorderStyle = FlexCell.BorderStyleEnum.FixedSingle
        Me.gridNew.CellBorderColor = System.Drawing.SystemColors.ControlDark
        Me.gridNew.CheckedImage = CType(resources.GetObject("gridNew.CheckedImage"), System.Drawing.Bitmap)
        Me.gridNew.Cols = 3
        Me.gridNew.EnterKeyMoveTo = FlexCell.MoveToEnum.Right
        Me.gridNew.GridColor = System.Drawing.SystemColors.ControlDark
        Me.gridNew.Location = New System.Drawing.Point(12, 20)
        Me.gridNew.MultiSelect = False
        Me.gridNew.Name = "gridNew"
        Me.gridNew.Rows = 5
        Me.gridNew.Size = New System.Drawing.Size(279, 220)
        Me.gridNew.TabIndex = 4
        Me.gridNew.UncheckedImage = CType(resources.GetObject("gridNew.UncheckedImage"), System.Drawing.Bitmap)
        '
        'gbDateTime
        '
        Me.gbDateTime.Controls.Add(Me.dtpTime)
        Me.gbDateTime.Controls.Add(Me.dtpDate)
        Me.gbDateTime.Location = New System.Drawing.Point(12, 12)
        Me.gbDateTime.Name = "gbDateTime"
        Me.gbDateTime.Size = New System.Drawing.Size(302, 53)
        Me.gbDateTime.TabIndex = 0
        Me.gbDateTime.TabStop = False
        Me.gbDateTime.Text = "Date / Time"
        '
        'dtpTime
        '
        Me.dtpTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtpTime.Location = New System.Drawing.Point(207, 20)
        Me.dtpTime.Name = "dtpTime"
        Me.dtpTime.ShowUpDown = True
        Me.dtpTime.Size = New System.Drawing.Size(84, 21)
        Me.dtpTime.TabIndex = 2
        '
        'dtpDate
        '
        Me.dtpDate.Location = New System.Drawing.Point(12, 20)
        Me.dtpDate.Name = "dtpDate"
        Me.dtpDate.Size = New System.Drawing.Size(189, 21)
        Me.dtpDate.TabIndex = 1
        '
        'gbData
        '
        Me.gbData.Controls.Add(Me.gridNew)
        Me.gbData.Location = New System.Drawing.Point(12, 71)
        Me.gbData.Name = "gbData"
        Me.gbData.Size = New System.Drawing.Size(302, 250)
        Me.gbData.TabIndex = 3
        Me.gbData.TabStop = False
        Me.gbData.Text = "Attribute"
        '
        'lbInfo
        '
        Me.lbInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lbInfo.ForeColor = System.Drawing.Color.SeaGreen
        Me.lbInfo.Location = New System.Drawing.Point(12, 328)
        Me.lbInfo.Name = "lbInfo"
        Me.lbInfo.Size = New System.Drawing.Size(302, 47)
        Me.lbInfo.TabIndex = 5
        Me.lbInfo.Text = "Only attributes with bold name require a value to be inserted. Others are option" & _
            "al."
        '
        'frmNewRecord
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(328, 418)
        Me.Controls.Add(Me.gbData)
        Me.Controls.Add(Me.gbDateTime)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lbInfo)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmNewRecord"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "New record"
        Me.gbDateTime.ResumeLayout(False)
        Me.gbData.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents gridNew As FlexCell.Grid
    Friend WithEvents gbDateTime As System.Windows.Forms.GroupBox
    Friend WithEvents dtpTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents gbData As System.Windows.Forms.GroupBox
    Friend WithEvents lbInfo As System.Windows.Forms.Label
End Class
