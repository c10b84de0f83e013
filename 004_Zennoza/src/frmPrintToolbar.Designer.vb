<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrintToolbar
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrintToolbar))
        Me.tbarPrint = New Crownwood.DotNetMagic.Controls.ToolControl()
        Me.btnPrint = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.btnPrintPreview = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.SeparatorCommand1 = New Crownwood.DotNetMagic.Controls.Command.SeparatorCommand()
        Me.btnAddPage = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.btnRemovePage = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.SeparatorCommand2 = New Crownwood.DotNetMagic.Controls.Command.SeparatorCommand()
        Me.btnCancel = New Crownwood.DotNetMagic.Controls.Command.ButtonCommand()
        Me.lstPages = New System.Windows.Forms.ListBox()
        Me.pnlOpt = New System.Windows.Forms.Panel()
        Me.chkMoveAll = New System.Windows.Forms.CheckBox()
        CType(Me.tbarPrint, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlOpt.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbarPrint
        '
        Me.tbarPrint.Commands.AddRange(New Crownwood.DotNetMagic.Controls.Command.CommandBase() {Me.btnPrint, Me.btnPrintPreview, Me.SeparatorCommand1, Me.btnAddPage, Me.btnRemovePage, Me.SeparatorCommand2, Me.btnCancel})
        Me.tbarPrint.Location = New System.Drawing.Point(0, 0)
        Me.tbarPrint.Name = "tbarPrint"
        Me.tbarPrint.OnlyHorizontalText = True
        Me.tbarPrint.Size = New System.Drawing.Size(246, 34)
        Me.tbarPrint.Style = Crownwood.DotNetMagic.Common.VisualStyle.IDE2005
        Me.tbarPrint.TabIndex = 0
        '
        'btnPrint
        '
        Me.btnPrint.Image = CType(resources.GetObject("btnPrint.Image"), System.Drawing.Image)
        Me.btnPrint.Tag = Nothing
        Me.btnPrint.Text = "Drucken"
        Me.btnPrint.Tooltip = "Drucken"
        '
        'btnPrintPreview
        '
        Me.btnPrintPreview.Image = CType(resources.GetObject("btnPrintPreview.Image"), System.Drawing.Image)
        Me.btnPrintPreview.Tag = Nothing
        Me.btnPrintPreview.Text = ""
        Me.btnPrintPreview.Tooltip = "Druckvorschau"
        '
        'SeparatorCommand1
        '
        Me.SeparatorCommand1.Tag = Nothing
        '
        'btnAddPage
        '
        Me.btnAddPage.Image = CType(resources.GetObject("btnAddPage.Image"), System.Drawing.Image)
        Me.btnAddPage.Tag = Nothing
        Me.btnAddPage.Text = ""
        Me.btnAddPage.Tooltip = "Neue Druckseite hinzufügen"
        '
        'btnRemovePage
        '
        Me.btnRemovePage.Image = CType(resources.GetObject("btnRemovePage.Image"), System.Drawing.Image)
        Me.btnRemovePage.Tag = Nothing
        Me.btnRemovePage.Text = ""
        Me.btnRemovePage.Tooltip = "Markierte Druckseite löschen"
        '
        'SeparatorCommand2
        '
        Me.SeparatorCommand2.Tag = Nothing
        '
        'btnCancel
        '
        Me.btnCancel.Image = CType(resources.GetObject("btnCancel.Image"), System.Drawing.Image)
        Me.btnCancel.Tag = Nothing
        Me.btnCancel.Text = "Schließen"
        Me.btnCancel.Tooltip = "Schließen"
        '
        'lstPages
        '
        Me.lstPages.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstPages.FormattingEnabled = True
        Me.lstPages.IntegralHeight = False
        Me.lstPages.Location = New System.Drawing.Point(0, 34)
        Me.lstPages.Name = "lstPages"
        Me.lstPages.Size = New System.Drawing.Size(246, 134)
        Me.lstPages.TabIndex = 1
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
        Me.chkMoveAll.Size = New System.Drawing.Size(98, 17)
        Me.chkMoveAll.TabIndex = 2
        Me.chkMoveAll.Text = "Zusammen Halten"
        Me.chkMoveAll.UseVisualStyleBackColor = True
        '
        'frmPrintToolbar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(246, 196)
        Me.Controls.Add(Me.lstPages)
        Me.Controls.Add(Me.pnlOpt)
        Me.Controls.Add(Me.tbarPrint)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPrintToolbar"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Drucken"
        CType(Me.tbarPrint, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlOpt.ResumeLayout(False)
        Me.pnlOpt.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tbarPrint As Crownwood.DotNetMagic.Controls.ToolControl
    Friend WithEvents btnPrint As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents btnPrintPreview As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents btnCancel As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents lstPages As System.Windows.Forms.ListBox
    Friend WithEvents pnlOpt As System.Windows.Forms.Panel
    Friend WithEvents chkMoveAll As System.Windows.Forms.CheckBox
    Friend WithEvents btnAddPage As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents btnRemovePage As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents SeparatorCommand1 As Crownwood.DotNetMagic.Controls.Command.SeparatorCommand
    Friend WithEvents SeparatorCommand2 As Crownwood.DotNetMagic.Controls.Command.SeparatorCommand
End Class
