<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmContent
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmContent))
        Me.tbarContent = New Crownwood.DotNetMagic.Controls.ToolControl()
        Me.btnAdd = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.btnRemove = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.SeparatorCommand1 = New Crownwood.DotNetMagic.Controls.Command.SeparatorCommand()
        Me.btnShow = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.SeparatorCommand2 = New Crownwood.DotNetMagic.Controls.Command.SeparatorCommand()
        Me.lstContent = New System.Windows.Forms.ListBox()
        Me.propContent = New System.Windows.Forms.PropertyGrid()
        CType(Me.tbarContent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tbarContent
        '
        Me.tbarContent.Commands.AddRange(New Crownwood.DotNetMagic.Controls.Command.CommandBase() {Me.btnAdd, Me.btnRemove, Me.SeparatorCommand1, Me.btnShow, Me.SeparatorCommand2})
        Me.tbarContent.ImageAndText = Crownwood.DotNetMagic.Controls.Command.ImageAndText.ImageOnly
        Me.tbarContent.Location = New System.Drawing.Point(0, 0)
        Me.tbarContent.Name = "tbarContent"
        Me.tbarContent.Size = New System.Drawing.Size(274, 34)
        Me.tbarContent.Style = Crownwood.DotNetMagic.Common.VisualStyle.Office2007Blue
        Me.tbarContent.TabIndex = 0
        '
        'btnAdd
        '
        Me.btnAdd.Image = CType(resources.GetObject("btnAdd.Image"), System.Drawing.Image)
        Me.btnAdd.Tag = Nothing
        Me.btnAdd.Text = ""
        Me.btnAdd.Tooltip = "..."
        '
        'btnRemove
        '
        Me.btnRemove.Image = CType(resources.GetObject("btnRemove.Image"), System.Drawing.Image)
        Me.btnRemove.Tag = Nothing
        Me.btnRemove.Text = ""
        Me.btnRemove.Tooltip = "..."
        '
        'SeparatorCommand1
        '
        Me.SeparatorCommand1.Tag = Nothing
        '
        'btnShow
        '
        Me.btnShow.Image = CType(resources.GetObject("btnShow.Image"), System.Drawing.Image)
        Me.btnShow.Tag = Nothing
        Me.btnShow.Text = ""
        Me.btnShow.Tooltip = "..."
        '
        'SeparatorCommand2
        '
        Me.SeparatorCommand2.Tag = Nothing
        '
        'lstContent
        '
        Me.lstContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstContent.FormattingEnabled = True
        Me.lstContent.IntegralHeight = False
        Me.lstContent.Location = New System.Drawing.Point(0, 34)
        Me.lstContent.Name = "lstContent"
        Me.lstContent.Size = New System.Drawing.Size(274, 161)
        Me.lstContent.TabIndex = 1
        Me.lstContent.UseTabStops = False
        '
        'propContent
        '
        Me.propContent.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.propContent.Location = New System.Drawing.Point(0, 195)
        Me.propContent.Name = "propContent"
        Me.propContent.Size = New System.Drawing.Size(274, 229)
        Me.propContent.TabIndex = 2
        '
        'frmContent
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(274, 424)
        Me.Controls.Add(Me.lstContent)
        Me.Controls.Add(Me.tbarContent)
        Me.Controls.Add(Me.propContent)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmContent"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "..."
        CType(Me.tbarContent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tbarContent As Crownwood.DotNetMagic.Controls.ToolControl
    Friend WithEvents btnAdd As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents btnRemove As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents btnShow As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents lstContent As System.Windows.Forms.ListBox
    Friend WithEvents SeparatorCommand1 As Crownwood.DotNetMagic.Controls.Command.SeparatorCommand
    Friend WithEvents SeparatorCommand2 As Crownwood.DotNetMagic.Controls.Command.SeparatorCommand
    Friend WithEvents propContent As System.Windows.Forms.PropertyGrid
End Class
