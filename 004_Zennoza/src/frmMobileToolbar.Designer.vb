<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMobileToolbar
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMobileToolbar))
        Me.lstTiles = New System.Windows.Forms.ListBox()
        Me.pnlOpt = New System.Windows.Forms.Panel()
        Me.chkMoveAll = New System.Windows.Forms.CheckBox()
        Me.tbarMobile = New Crownwood.DotNetMagic.Controls.ToolControl()
        Me.btnExport = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.SeparatorCommand1 = New Crownwood.DotNetMagic.Controls.Command.SeparatorCommand()
        Me.btnAddTile = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.btnRemoveTile = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.btnRenameTile = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.SeparatorCommand2 = New Crownwood.DotNetMagic.Controls.Command.SeparatorCommand()
        Me.btnCancel = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.pnlOpt.SuspendLayout()
        CType(Me.tbarMobile, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lstTiles
        '
        Me.lstTiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstTiles.FormattingEnabled = True
        Me.lstTiles.IntegralHeight = False
        Me.lstTiles.Location = New System.Drawing.Point(0, 34)
        Me.lstTiles.Name = "lstTiles"
        Me.lstTiles.Size = New System.Drawing.Size(246, 134)
        Me.lstTiles.TabIndex = 1
        '
        'pnlOpt
        '
        Me.pnlOpt.Controls.Add(Me.chkMoveAll)
        Me.pnlOpt.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlOpt.Location = New System.Drawing.Point(0, 168)
        Me.pnlOpt.Name = "pnlOpt"
        Me.pnlOpt.Size = New System.Drawing.Size(246, 28)
        Me.pnlOpt.TabIndex = 3
        '
        'chkMoveAll
        '
        Me.chkMoveAll.AutoSize = True
        Me.chkMoveAll.Location = New System.Drawing.Point(7, 6)
        Me.chkMoveAll.Name = "chkMoveAll"
        Me.chkMoveAll.Size = New System.Drawing.Size(90, 17)
        Me.chkMoveAll.TabIndex = 2
        Me.chkMoveAll.Text = "Move all tiles"
        Me.chkMoveAll.UseVisualStyleBackColor = True
        '
        'tbarMobile
        '
        Me.tbarMobile.Commands.AddRange(New Crownwood.DotNetMagic.Controls.Command.CommandBase() {Me.btnExport, Me.SeparatorCommand1, Me.btnAddTile, Me.btnRemoveTile, Me.btnRenameTile, Me.SeparatorCommand2, Me.btnCancel})
        Me.tbarMobile.Location = New System.Drawing.Point(0, 0)
        Me.tbarMobile.Name = "tbarMobile"
        Me.tbarMobile.OnlyHorizontalText = True
        Me.tbarMobile.Size = New System.Drawing.Size(246, 34)
        Me.tbarMobile.Style = Crownwood.DotNetMagic.Common.VisualStyle.IDE2005
        Me.tbarMobile.TabIndex = 0
        '
        'btnExport
        '
        Me.btnExport.Image = CType(resources.GetObject("btnExport.Image"), System.Drawing.Image)
        Me.btnExport.Tag = Nothing
        Me.btnExport.Text = "Export"
        Me.btnExport.Tooltip = "Export"
        '
        'SeparatorCommand1
        '
        Me.SeparatorCommand1.Tag = Nothing
        '
        'btnAddTile
        '
        Me.btnAddTile.Image = CType(resources.GetObject("btnAddTile.Image"), System.Drawing.Image)
        Me.btnAddTile.Tag = Nothing
        Me.btnAddTile.Text = ""
        Me.btnAddTile.Tooltip = "Add current tile"
        '
        'btnRemoveTile
        '
        Me.btnRemoveTile.Image = CType(resources.GetObject("btnRemoveTile.Image"), System.Drawing.Image)
        Me.btnRemoveTile.Tag = Nothing
        Me.btnRemoveTile.Text = ""
        Me.btnRemoveTile.Tooltip = "Remove selected tile"
        '
        'btnRenameTile
        '
        Me.btnRenameTile.Image = CType(resources.GetObject("btnRenameTile.Image"), System.Drawing.Image)
        Me.btnRenameTile.Tag = Nothing
        Me.btnRenameTile.Text = ""
        Me.btnRenameTile.Tooltip = "Rename tile"
        '
        'SeparatorCommand2
        '
        Me.SeparatorCommand2.Tag = Nothing
        '
        'btnCancel
        '
        Me.btnCancel.Image = CType(resources.GetObject("btnCancel.Image"), System.Drawing.Image)
        Me.btnCancel.Tag = Nothing
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.Tooltip = "Cancel"
        '
        'frmMobileToolbar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(246, 196)
        Me.Controls.Add(Me.lstTiles)
        Me.Controls.Add(Me.pnlOpt)
        Me.Controls.Add(Me.tbarMobile)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMobileToolbar"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Mobile toolbar"
        Me.pnlOpt.ResumeLayout(False)
        Me.pnlOpt.PerformLayout()
        CType(Me.tbarMobile, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstTiles As System.Windows.Forms.ListBox
    Friend WithEvents pnlOpt As System.Windows.Forms.Panel
    Friend WithEvents chkMoveAll As System.Windows.Forms.CheckBox
    Friend WithEvents tbarMobile As Crownwood.DotNetMagic.Controls.ToolControl
    Friend WithEvents btnExport As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents btnAddTile As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents btnRemoveTile As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents btnCancel As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents btnRenameTile As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents SeparatorCommand1 As Crownwood.DotNetMagic.Controls.Command.SeparatorCommand
    Friend WithEvents SeparatorCommand2 As Crownwood.DotNetMagic.Controls.Command.SeparatorCommand
End Class
