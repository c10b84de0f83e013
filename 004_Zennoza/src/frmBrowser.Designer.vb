<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBrowser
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBrowser))
        Me.tbarBrowser = New Crownwood.DotNetMagic.Controls.ToolControl()
        Me.btnRefresh = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.SeparatorCommand1 = New Crownwood.DotNetMagic.Controls.Command.SeparatorCommand()
        Me.btnSave = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.SeparatorCommand2 = New Crownwood.DotNetMagic.Controls.Command.SeparatorCommand()
        Me.btnPrint = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.btnPrintPreview = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.SeparatorCommand3 = New Crownwood.DotNetMagic.Controls.Command.SeparatorCommand()
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.WebBrowser = New Zennoza.exBrowser()
        CType(Me.tbarBrowser, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbarBrowser
        '
        Me.tbarBrowser.Commands.AddRange(New Crownwood.DotNetMagic.Controls.Command.CommandBase() {Me.btnRefresh, Me.SeparatorCommand1, Me.btnSave, Me.SeparatorCommand2, Me.btnPrint, Me.btnPrintPreview, Me.SeparatorCommand3})
        Me.tbarBrowser.ImageAndText = Crownwood.DotNetMagic.Controls.Command.ImageAndText.Image
        Me.tbarBrowser.Location = New System.Drawing.Point(0, 0)
        Me.tbarBrowser.Name = "tbarBrowser"
        Me.tbarBrowser.Size = New System.Drawing.Size(712, 34)
        Me.tbarBrowser.Style = Crownwood.DotNetMagic.Common.VisualStyle.Office2007
        Me.tbarBrowser.TabIndex = 0
        Me.tbarBrowser.TextEdge = Crownwood.DotNetMagic.Common.TextEdge.Bottom
        '
        'btnRefresh
        '
        Me.btnRefresh.Image = CType(resources.GetObject("btnRefresh.Image"), System.Drawing.Image)
        Me.btnRefresh.Tag = Nothing
        Me.btnRefresh.Text = ""
        Me.btnRefresh.Tooltip = "Ponovno učitaj"
        '
        'SeparatorCommand1
        '
        Me.SeparatorCommand1.Tag = Nothing
        '
        'btnSave
        '
        Me.btnSave.Image = CType(resources.GetObject("btnSave.Image"), System.Drawing.Image)
        Me.btnSave.Tag = Nothing
        Me.btnSave.Text = ""
        Me.btnSave.Tooltip = "Spremi"
        '
        'SeparatorCommand2
        '
        Me.SeparatorCommand2.Tag = Nothing
        '
        'btnPrint
        '
        Me.btnPrint.Image = CType(resources.GetObject("btnPrint.Image"), System.Drawing.Image)
        Me.btnPrint.Tag = Nothing
        Me.btnPrint.Text = ""
        Me.btnPrint.Tooltip = "Print"
        '
        'btnPrintPreview
        '
        Me.btnPrintPreview.Image = CType(resources.GetObject("btnPrintPreview.Image"), System.Drawing.Image)
        Me.btnPrintPreview.Tag = Nothing
        Me.btnPrintPreview.Text = ""
        Me.btnPrintPreview.Tooltip = "Pregled printa"
        '
        'SeparatorCommand3
        '
        Me.SeparatorCommand3.Tag = Nothing
        '
        'pnlMain
        '
        Me.pnlMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlMain.Controls.Add(Me.WebBrowser)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 34)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(712, 340)
        Me.pnlMain.TabIndex = 2
        '
        'WebBrowser
        '
        Me.WebBrowser.AllowWebBrowserDrop = False
        Me.WebBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser.IsWebBrowserContextMenuEnabled = False
        Me.WebBrowser.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser.Name = "WebBrowser"
        Me.WebBrowser.ScriptErrorsSuppressed = True
        Me.WebBrowser.Size = New System.Drawing.Size(708, 336)
        Me.WebBrowser.TabIndex = 1
        Me.WebBrowser.WebBrowserShortcutsEnabled = False
        '
        'frmBrowser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(712, 374)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.tbarBrowser)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.KeyPreview = True
        Me.Name = "frmBrowser"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Quo-"
        CType(Me.tbarBrowser, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tbarBrowser As Crownwood.DotNetMagic.Controls.ToolControl
    Friend WithEvents btnPrint As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents btnSave As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents btnPrintPreview As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents WebBrowser As exBrowser
    Friend WithEvents btnRefresh As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents SeparatorCommand1 As Crownwood.DotNetMagic.Controls.Command.SeparatorCommand
    Friend WithEvents SeparatorCommand2 As Crownwood.DotNetMagic.Controls.Command.SeparatorCommand
    Friend WithEvents SeparatorCommand3 As Crownwood.DotNetMagic.Controls.Command.SeparatorCommand
End Class
