<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrintPreview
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrintPreview))
        Me.tbarPrintPreview = New Crownwood.DotNetMagic.Controls.ToolControl()
        Me.btnPrint = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.SeparatorCommand1 = New Crownwood.DotNetMagic.Controls.Command.SeparatorCommand()
        Me.btnZoomIn = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.btnZoomOut = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.btnZoom100 = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.SeparatorCommand2 = New Crownwood.DotNetMagic.Controls.Command.SeparatorCommand()
        Me.btnPrevPage = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.btnNextPage = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.SeparatorCommand3 = New Crownwood.DotNetMagic.Controls.Command.SeparatorCommand()
        Me.sbarPrintPreview = New Crownwood.DotNetMagic.Controls.StatusBarControl()
        Me.sbarPrinter = New Crownwood.DotNetMagic.Controls.StatusPanel()
        Me.sbarZoom = New Crownwood.DotNetMagic.Controls.StatusPanel()
        Me.sbarPages = New Crownwood.DotNetMagic.Controls.StatusPanel()
        Me.ctrlPreview = New System.Windows.Forms.PrintPreviewControl()
        Me.pnlPrintPreview = New System.Windows.Forms.Panel()
        CType(Me.tbarPrintPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlPrintPreview.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbarPrintPreview
        '
        Me.tbarPrintPreview.Commands.AddRange(New Crownwood.DotNetMagic.Controls.Command.CommandBase() {Me.btnPrint, Me.SeparatorCommand1, Me.btnZoomIn, Me.btnZoomOut, Me.btnZoom100, Me.SeparatorCommand2, Me.btnPrevPage, Me.btnNextPage, Me.SeparatorCommand3})
        Me.tbarPrintPreview.Location = New System.Drawing.Point(0, 0)
        Me.tbarPrintPreview.Name = "tbarPrintPreview"
        Me.tbarPrintPreview.Size = New System.Drawing.Size(792, 34)
        Me.tbarPrintPreview.Style = CType(3, Crownwood.DotNetMagic.Common.VisualStyle)
        Me.tbarPrintPreview.TabIndex = 0
        '
        'btnPrint
        '
        Me.btnPrint.Image = CType(resources.GetObject("btnPrint.Image"), System.Drawing.Image)
        Me.btnPrint.Tag = Nothing
        Me.btnPrint.Text = "btnPrint"
        Me.btnPrint.Tooltip = "btnPrint"
        '
        'SeparatorCommand1
        '
        Me.SeparatorCommand1.Tag = Nothing
        '
        'btnZoomIn
        '
        Me.btnZoomIn.Image = CType(resources.GetObject("btnZoomIn.Image"), System.Drawing.Image)
        Me.btnZoomIn.Tag = Nothing
        Me.btnZoomIn.Text = ""
        Me.btnZoomIn.Tooltip = "btnZoomIn"
        '
        'btnZoomOut
        '
        Me.btnZoomOut.Image = CType(resources.GetObject("btnZoomOut.Image"), System.Drawing.Image)
        Me.btnZoomOut.Tag = Nothing
        Me.btnZoomOut.Text = ""
        Me.btnZoomOut.Tooltip = "btnZoomOut"
        '
        'btnZoom100
        '
        Me.btnZoom100.Image = CType(resources.GetObject("btnZoom100.Image"), System.Drawing.Image)
        Me.btnZoom100.Tag = Nothing
        Me.btnZoom100.Text = ""
        Me.btnZoom100.Tooltip = "btnZoom100"
        '
        'SeparatorCommand2
        '
        Me.SeparatorCommand2.Tag = Nothing
        '
        'btnPrevPage
        '
        Me.btnPrevPage.Image = CType(resources.GetObject("btnPrevPage.Image"), System.Drawing.Image)
        Me.btnPrevPage.Tag = Nothing
        Me.btnPrevPage.Text = ""
        Me.btnPrevPage.Tooltip = "btnPrevPage"
        '
        'btnNextPage
        '
        Me.btnNextPage.Image = CType(resources.GetObject("btnNextPage.Image"), System.Drawing.Image)
        Me.btnNextPage.Tag = Nothing
        Me.btnNextPage.Text = ""
        Me.btnNextPage.Tooltip = "btnNextPage"
        '
        'SeparatorCommand3
        '
        Me.SeparatorCommand3.Tag = Nothing
        '
        'sbarPrintPreview
        '
        Me.sbarPrintPreview.Location = New System.Drawing.Point(0, 542)
        Me.sbarPrintPreview.Name = "sbarPrintPreview"
        Me.sbarPrintPreview.Size = New System.Drawing.Size(792, 24)
        Me.sbarPrintPreview.StatusPanels.AddRange(New Crownwood.DotNetMagic.Controls.StatusPanel() {Me.sbarPrinter, Me.sbarZoom, Me.sbarPages})
        Me.sbarPrintPreview.Style = CType(3, Crownwood.DotNetMagic.Common.VisualStyle)
        Me.sbarPrintPreview.TabIndex = 2
        '
        'sbarPrinter
        '
        Me.sbarPrinter.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.sbarPrinter.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.sbarPrinter.AutoSizing = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.sbarPrinter.Location = New System.Drawing.Point(2, 2)
        Me.sbarPrinter.Name = "sbarPrinter"
        Me.sbarPrinter.Size = New System.Drawing.Size(170, 18)
        Me.sbarPrinter.TabIndex = 0
        Me.sbarPrinter.Text = "Printer:"
        '
        'sbarZoom
        '
        Me.sbarZoom.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.sbarZoom.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.sbarZoom.Location = New System.Drawing.Point(2, 2)
        Me.sbarZoom.Name = "sbarZoom"
        Me.sbarZoom.Size = New System.Drawing.Size(100, 18)
        Me.sbarZoom.TabIndex = 0
        Me.sbarZoom.Text = "Zoom:"
        '
        'sbarPages
        '
        Me.sbarPages.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.sbarPages.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.sbarPages.Location = New System.Drawing.Point(2, 2)
        Me.sbarPages.Name = "sbarPages"
        Me.sbarPages.Size = New System.Drawing.Size(100, 18)
        Me.sbarPages.TabIndex = 0
        Me.sbarPages.Text = "Pages:"
        '
        'ctrlPreview
        '
        Me.ctrlPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctrlPreview.Location = New System.Drawing.Point(0, 0)
        Me.ctrlPreview.Name = "ctrlPreview"
        Me.ctrlPreview.Size = New System.Drawing.Size(788, 504)
        Me.ctrlPreview.TabIndex = 1
        '
        'pnlPrintPreview
        '
        Me.pnlPrintPreview.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlPrintPreview.Controls.Add(Me.ctrlPreview)
        Me.pnlPrintPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPrintPreview.Location = New System.Drawing.Point(0, 34)
        Me.pnlPrintPreview.Name = "pnlPrintPreview"
        Me.pnlPrintPreview.Size = New System.Drawing.Size(792, 508)
        Me.pnlPrintPreview.TabIndex = 4
        '
        'frmPrintPreview
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(792, 566)
        Me.Controls.Add(Me.pnlPrintPreview)
        Me.Controls.Add(Me.sbarPrintPreview)
        Me.Controls.Add(Me.tbarPrintPreview)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = "frmPrintPreview"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Print Preview"
        CType(Me.tbarPrintPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlPrintPreview.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tbarPrintPreview As Crownwood.DotNetMagic.Controls.ToolControl
    Friend WithEvents sbarPrintPreview As Crownwood.DotNetMagic.Controls.StatusBarControl
    Friend WithEvents btnPrint As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents btnZoomIn As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents btnZoomOut As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents btnZoom100 As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents btnPrevPage As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents btnNextPage As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents sbarPrinter As Crownwood.DotNetMagic.Controls.StatusPanel
    Friend WithEvents sbarZoom As Crownwood.DotNetMagic.Controls.StatusPanel
    Friend WithEvents sbarPages As Crownwood.DotNetMagic.Controls.StatusPanel
    Friend WithEvents SeparatorCommand1 As Crownwood.DotNetMagic.Controls.Command.SeparatorCommand
    Friend WithEvents SeparatorCommand2 As Crownwood.DotNetMagic.Controls.Command.SeparatorCommand
    Friend WithEvents SeparatorCommand3 As Crownwood.DotNetMagic.Controls.Command.SeparatorCommand
    Friend WithEvents ctrlPreview As System.Windows.Forms.PrintPreviewControl
    Friend WithEvents pnlPrintPreview As System.Windows.Forms.Panel
End Class
