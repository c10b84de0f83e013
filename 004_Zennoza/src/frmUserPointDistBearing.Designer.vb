<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUserPointDistBearing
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
        Me.lbBearing = New System.Windows.Forms.Label()
        Me.txtBearing = New System.Windows.Forms.TextBox()
        Me.txtDistance = New System.Windows.Forms.TextBox()
        Me.lbDist = New System.Windows.Forms.Label()
        Me.chkCenterMap = New System.Windows.Forms.CheckBox()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lbBearing
        '
        Me.lbBearing.AutoSize = True
        Me.lbBearing.Location = New System.Drawing.Point(181, 9)
        Me.lbBearing.Name = "lbBearing"
        Me.lbBearing.Size = New System.Drawing.Size(94, 13)
        Me.lbBearing.TabIndex = 2
        Me.lbBearing.Text = "bearing (0-360)"
        '
        'txtBearing
        '
        Me.txtBearing.Location = New System.Drawing.Point(180, 25)
        Me.txtBearing.Name = "txtBearing"
        Me.txtBearing.Size = New System.Drawing.Size(100, 21)
        Me.txtBearing.TabIndex = 3
        '
        'txtDistance
        '
        Me.txtDistance.Location = New System.Drawing.Point(12, 25)
        Me.txtDistance.Name = "txtDistance"
        Me.txtDistance.Size = New System.Drawing.Size(162, 21)
        Me.txtDistance.TabIndex = 0
        '
        'lbDist
        '
        Me.lbDist.AutoSize = True
        Me.lbDist.Location = New System.Drawing.Point(12, 9)
        Me.lbDist.Name = "lbDist"
        Me.lbDist.Size = New System.Drawing.Size(92, 13)
        Me.lbDist.TabIndex = 1
        Me.lbDist.Text = "distance (meters)"
        '
        'chkCenterMap
        '
        Me.chkCenterMap.AutoSize = True
        Me.chkCenterMap.Checked = True
        Me.chkCenterMap.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCenterMap.Location = New System.Drawing.Point(12, 52)
        Me.chkCenterMap.Name = "chkCenterMap"
        Me.chkCenterMap.Size = New System.Drawing.Size(82, 17)
        Me.chkCenterMap.TabIndex = 4
        Me.chkCenterMap.Text = "center map"
        Me.chkCenterMap.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.Location = New System.Drawing.Point(206, 76)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(74, 24)
        Me.btnClose.TabIndex = 6
        Me.btnClose.Text = "cancel"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnAdd
        '
        Me.btnAdd.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAdd.Location = New System.Drawing.Point(12, 76)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(74, 24)
        Me.btnAdd.TabIndex = 5
        Me.btnAdd.Text = "OK"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'frmUserPointDistBearing
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(292, 112)
        Me.Controls.Add(Me.lbBearing)
        Me.Controls.Add(Me.txtBearing)
        Me.Controls.Add(Me.txtDistance)
        Me.Controls.Add(Me.lbDist)
        Me.Controls.Add(Me.chkCenterMap)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnAdd)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUserPointDistBearing"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "point from distance, bearing"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbBearing As System.Windows.Forms.Label
    Friend WithEvents txtBearing As System.Windows.Forms.TextBox
    Friend WithEvents txtDistance As System.Windows.Forms.TextBox
    Friend WithEvents lbDist As System.Windows.Forms.Label
    Friend WithEvents chkCenterMap As System.Windows.Forms.CheckBox
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
End Class
