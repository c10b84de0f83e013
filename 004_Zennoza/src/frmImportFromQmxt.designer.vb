<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportFromQmxt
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
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnFinish = New System.Windows.Forms.Button
        Me.lstGpsLogs = New System.Windows.Forms.CheckedListBox
        Me.lbGpsLogs = New System.Windows.Forms.Label
        Me.lbGpxFiles = New System.Windows.Forms.Label
        Me.lstGpxFiles = New System.Windows.Forms.CheckedListBox
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel.Location = New System.Drawing.Point(12, 384)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 24)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnFinish
        '
        Me.btnFinish.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFinish.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnFinish.Location = New System.Drawing.Point(222, 384)
        Me.btnFinish.Name = "btnFinish"
        Me.btnFinish.Size = New System.Drawing.Size(74, 24)
        Me.btnFinish.TabIndex = 4
        Me.btnFinish.Text = "Finish"
        Me.btnFinish.UseVisualStyleBackColor = True
        '
        'lstGpsLogs
        '
        Me.lstGpsLogs.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstGpsLogs.CheckOnClick = True
        Me.lstGpsLogs.FormattingEnabled = True
        Me.lstGpsLogs.IntegralHeight = False
        Me.lstGpsLogs.Location = New System.Drawing.Point(12, 25)
        Me.lstGpsLogs.Name = "lstGpsLogs"
        Me.lstGpsLogs.Size = New System.Drawing.Size(284, 156)
        Me.lstGpsLogs.TabIndex = 1
        '
        'lbGpsLogs
        '
        Me.lbGpsLogs.AutoSize = True
        Me.lbGpsLogs.Location = New System.Drawing.Point(12, 9)
        Me.lbGpsLogs.Name = "lbGpsLogs"
        Me.lbGpsLogs.Size = New System.Drawing.Size(51, 13)
        Me.lbGpsLogs.TabIndex = 0
        Me.lbGpsLogs.Text = "GPS Logs"
        '
        'lbGpxFiles
        '
        Me.lbGpxFiles.AutoSize = True
        Me.lbGpxFiles.Location = New System.Drawing.Point(9, 194)
        Me.lbGpxFiles.Name = "lbGpxFiles"
        Me.lbGpxFiles.Size = New System.Drawing.Size(50, 13)
        Me.lbGpxFiles.TabIndex = 2
        Me.lbGpxFiles.Text = "GPX files"
        '
        'lstGpxFiles
        '
        Me.lstGpxFiles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstGpxFiles.CheckOnClick = True
        Me.lstGpxFiles.FormattingEnabled = True
        Me.lstGpxFiles.IntegralHeight = False
        Me.lstGpxFiles.Location = New System.Drawing.Point(12, 210)
        Me.lstGpxFiles.Name = "lstGpxFiles"
        Me.lstGpxFiles.Size = New System.Drawing.Size(284, 156)
        Me.lstGpxFiles.TabIndex = 3
        '
        'frmImportFromQmxt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(308, 420)
        Me.Controls.Add(Me.lbGpxFiles)
        Me.Controls.Add(Me.lstGpxFiles)
        Me.Controls.Add(Me.lbGpsLogs)
        Me.Controls.Add(Me.lstGpsLogs)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnFinish)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmImportFromQmxt"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Import From QMAX File"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnFinish As System.Windows.Forms.Button
    Friend WithEvents lstGpsLogs As System.Windows.Forms.CheckedListBox
    Friend WithEvents lbGpsLogs As System.Windows.Forms.Label
    Friend WithEvents lbGpxFiles As System.Windows.Forms.Label
    Friend WithEvents lstGpxFiles As System.Windows.Forms.CheckedListBox
End Class
