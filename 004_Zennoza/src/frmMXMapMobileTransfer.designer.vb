<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMXMapMobileTransfer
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMXMapMobileTransfer))
        Me.lblTilesNotOnDevice = New System.Windows.Forms.Label()
        Me.lblTilesOnDevice = New System.Windows.Forms.Label()
        Me.TreeMapsNotOnDevice = New Crownwood.DotNetMagic2005.Controls.TreeControl()
        Me.TreeMapsOnDevice = New Crownwood.DotNetMagic2005.Controls.TreeControl()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.btnSync = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'lblTilesNotOnDevice
        '
        Me.lblTilesNotOnDevice.AutoSize = True
        Me.lblTilesNotOnDevice.Location = New System.Drawing.Point(9, 9)
        Me.lblTilesNotOnDevice.Name = "lblTilesNotOnDevice"
        Me.lblTilesNotOnDevice.Size = New System.Drawing.Size(97, 13)
        Me.lblTilesNotOnDevice.TabIndex = 0
        Me.lblTilesNotOnDevice.Text = "Dostupne mose mape"
        '
        'lblTilesOnDevice
        '
        Me.lblTilesOnDevice.AutoSize = True
        Me.lblTilesOnDevice.Location = New System.Drawing.Point(311, 9)
        Me.lblTilesOnDevice.Name = "lblTilesOnDevice"
        Me.lblTilesOnDevice.Size = New System.Drawing.Size(79, 13)
        Me.lblTilesOnDevice.TabIndex = 1
        Me.lblTilesOnDevice.Text = "Mmaps Device"
        '
        'TreeMapsNotOnDevice
        '
        Me.TreeMapsNotOnDevice.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TreeMapsNotOnDevice.AutoEdit = False
        Me.TreeMapsNotOnDevice.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.TreeMapsNotOnDevice.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.TreeMapsNotOnDevice.BorderStyle = Crownwood.DotNetMagic2005.Controls.TreeBorderStyle.FixedSingle3D
        Me.TreeMapsNotOnDevice.FocusNode = Nothing
        Me.TreeMapsNotOnDevice.HotBackColor = System.Drawing.Color.Empty
        Me.TreeMapsNotOnDevice.HotForeColor = System.Drawing.Color.Empty
        Me.TreeMapsNotOnDevice.LabelEdit = False
        Me.TreeMapsNotOnDevice.Location = New System.Drawing.Point(12, 25)
        Me.TreeMapsNotOnDevice.Name = "TreeMapsNotOnDevice"
        Me.TreeMapsNotOnDevice.SelectedNode = Nothing
        Me.TreeMapsNotOnDevice.SelectedNoFocusBackColor = System.Drawing.SystemColors.Control
        Me.TreeMapsNotOnDevice.SelectSameLevel = True
        Me.TreeMapsNotOnDevice.Size = New System.Drawing.Size(255, 533)
        Me.TreeMapsNotOnDevice.TabIndex = 4
        Me.TreeMapsNotOnDevice.Text = "TreeControl1"
        '
        'TreeMapsOnDevice
        '
        Me.TreeMapsOnDevice.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TreeMapsOnDevice.AutoEdit = False
        Me.TreeMapsOnDevice.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.TreeMapsOnDevice.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.TreeMapsOnDevice.BorderStyle = Crownwood.DotNetMagic2005.Controls.TreeBorderStyle.FixedSingle3D
        Me.TreeMapsOnDevice.FocusNode = Nothing
        Me.TreeMapsOnDevice.HotBackColor = System.Drawing.Color.Empty
        Me.TreeMapsOnDevice.HotForeColor = System.Drawing.Color.Empty
        Me.TreeMapsOnDevice.LabelEdit = False
        Me.TreeMapsOnDevice.Location = New System.Drawing.Point(314, 25)
        Me.TreeMapsOnDevice.Name = "TreeMapsOnDevice"
        Me.TreeMapsOnDevice.SelectedNode = Nothing
        Me.TreeMapsOnDevice.SelectedNoFocusBackColor = System.Drawing.SystemColors.Control
        Me.TreeMapsOnDevice.SelectSameLevel = True
        Me.TreeMapsOnDevice.Size = New System.Drawing.Size(255, 533)
        Me.TreeMapsOnDevice.TabIndex = 5
        Me.TreeMapsOnDevice.Text = "TreeControl1"
        '
        'btnAdd
        '
        Me.btnAdd.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAdd.Location = New System.Drawing.Point(273, 208)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(35, 40)
        Me.btnAdd.TabIndex = 6
        Me.btnAdd.Text = "<"
        Me.ToolTip1.SetToolTip(Me.btnAdd, "Dodaj map")
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'btnRemove
        '
        Me.btnRemove.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRemove.Location = New System.Drawing.Point(273, 254)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(35, 40)
        Me.btnRemove.TabIndex = 7
        Me.btnRemove.Text = ">"
        Me.ToolTip1.SetToolTip(Me.btnRemove, "Odstrani map")
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'btnSync
        '
        Me.btnSync.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSync.Image = My.Resources.Resources.sync
        Me.btnSync.Location = New System.Drawing.Point(273, 518)
        Me.btnSync.Name = "btnSync"
        Me.btnSync.Size = New System.Drawing.Size(35, 40)
        Me.btnSync.TabIndex = 8
        Me.ToolTip1.SetToolTip(Me.btnSync, "Sinhronizacija")
        Me.btnSync.UseVisualStyleBackColor = True
        '
        'frmMXMapMobileTransfer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(581, 570)
        Me.Controls.Add(Me.btnSync)
        Me.Controls.Add(Me.btnRemove)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.TreeMapsOnDevice)
        Me.Controls.Add(Me.TreeMapsNotOnDevice)
        Me.Controls.Add(Me.lblTilesOnDevice)
        Me.Controls.Add(Me.lblTilesNotOnDevice)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmMXMapMobileTransfer"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Mape na napravah"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblTilesNotOnDevice As System.Windows.Forms.Label
    Friend WithEvents lblTilesOnDevice As System.Windows.Forms.Label
    Friend WithEvents TreeMapsNotOnDevice As Crownwood.DotNetMagic2005.Controls.TreeControl
    Friend WithEvents TreeMapsOnDevice As Crownwood.DotNetMagic2005.Controls.TreeControl
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnSync As System.Windows.Forms.Button
End Class
