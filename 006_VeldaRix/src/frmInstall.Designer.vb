<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInstall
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
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnInstall = New System.Windows.Forms.Button()
        Me.ProgressOne = New System.Windows.Forms.ProgressBar()
        Me.ProgressAll = New System.Windows.Forms.ProgressBar()
        Me.lbInfo = New System.Windows.Forms.Label()
        Me.lstResult = New System.Windows.Forms.ListView()
        Me.colFile = New System.Windows.Forms.ColumnHeader()
        Me.colStatus = New System.Windows.Forms.ColumnHeader()
        Me.chkOverwrite = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel.Location = New System.Drawing.Point(389, 293)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 24)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnInstall
        '
        Me.btnInstall.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnInstall.Location = New System.Drawing.Point(12, 293)
        Me.btnInstall.Name = "btnInstall"
        Me.btnInstall.Size = New System.Drawing.Size(74, 24)
        Me.btnInstall.TabIndex = 0
        Me.btnInstall.Text = "Install"
        Me.btnInstall.UseVisualStyleBackColor = True
        '
        'ProgressOne
        '
        Me.ProgressOne.Location = New System.Drawing.Point(311, 34)
        Me.ProgressOne.Name = "ProgressOne"
        Me.ProgressOne.Size = New System.Drawing.Size(152, 18)
        Me.ProgressOne.TabIndex = 5
        '
        'ProgressAll
        '
        Me.ProgressAll.Location = New System.Drawing.Point(12, 34)
        Me.ProgressAll.Name = "ProgressAll"
        Me.ProgressAll.Size = New System.Drawing.Size(293, 18)
        Me.ProgressAll.TabIndex = 4
        '
        'lbInfo
        '
        Me.lbInfo.AutoSize = True
        Me.lbInfo.Location = New System.Drawing.Point(12, 9)
        Me.lbInfo.Name = "lbInfo"
        Me.lbInfo.Size = New System.Drawing.Size(218, 13)
        Me.lbInfo.TabIndex = 6
        Me.lbInfo.Text = "Please choose your preferred install option:"
        Me.lbInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lstResult
        '
        Me.lstResult.CheckBoxes = True
        Me.lstResult.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colFile, Me.colStatus})
        Me.lstResult.FullRowSelect = True
        Me.lstResult.GridLines = True
        Me.lstResult.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lstResult.HideSelection = False
        Me.lstResult.LabelWrap = False
        Me.lstResult.Location = New System.Drawing.Point(12, 58)
        Me.lstResult.MultiSelect = False
        Me.lstResult.Name = "lstResult"
        Me.lstResult.Size = New System.Drawing.Size(451, 225)
        Me.lstResult.TabIndex = 3
        Me.lstResult.UseCompatibleStateImageBehavior = False
        Me.lstResult.View = System.Windows.Forms.View.Details
        '
        'colFile
        '
        Me.colFile.Text = "File"
        Me.colFile.Width = 280
        '
        'colStatus
        '
        Me.colStatus.Text = "Status"
        Me.colStatus.Width = 140
        '
        'chkOverwrite
        '
        Me.chkOverwrite.AutoSize = True
        Me.chkOverwrite.Checked = True
        Me.chkOverwrite.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkOverwrite.Location = New System.Drawing.Point(92, 298)
        Me.chkOverwrite.Name = "chkOverwrite"
        Me.chkOverwrite.Size = New System.Drawing.Size(214, 17)
        Me.chkOverwrite.TabIndex = 1
        Me.chkOverwrite.Text = "Accept the license conditions and install"
        Me.chkOverwrite.UseVisualStyleBackColor = True
        '
        'frmInstall
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(475, 330)
        Me.Controls.Add(Me.ProgressOne)
        Me.Controls.Add(Me.lstResult)
        Me.Controls.Add(Me.ProgressAll)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnInstall)
        Me.Controls.Add(Me.chkOverwrite)
        Me.Controls.Add(Me.lbInfo)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmInstall"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Install"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnInstall As System.Windows.Forms.Button
    Friend WithEvents ProgressOne As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressAll As System.Windows.Forms.ProgressBar
    Friend WithEvents lbInfo As System.Windows.Forms.Label
    Friend WithEvents lstResult As System.Windows.Forms.ListView
    Friend WithEvents colFile As System.Windows.Forms.ColumnHeader
    Friend WithEvents colStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents chkOverwrite As System.Windows.Forms.CheckBox
End Class
