<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTileShopTileSelector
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTileShopTileSelector))
        Me.btnContinueToEShop = New System.Windows.Forms.Button()
        Me.lstTileList = New System.Windows.Forms.ListBox()
        Me.lbTileList = New System.Windows.Forms.Label()
        Me.lbOrderList = New System.Windows.Forms.Label()
        Me.lstOrderList = New System.Windows.Forms.ListBox()
        Me.lbMapName = New System.Windows.Forms.Label()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.lbMax = New System.Windows.Forms.Label()
        Me.lbMaxCap = New System.Windows.Forms.Label()
        Me.lbOrderListCount = New System.Windows.Forms.Label()
        Me.lbOrderListCountCap = New System.Windows.Forms.Label()
        Me.lbTotalSize = New System.Windows.Forms.Label()
        Me.lbTotalSizeCap = New System.Windows.Forms.Label()
        Me.lbTotalPrice = New System.Windows.Forms.Label()
        Me.lbTotalPriceCap = New System.Windows.Forms.Label()
        Me.lbTilePrice = New System.Windows.Forms.Label()
        Me.lbTilePriceCap = New System.Windows.Forms.Label()
        Me.lbMin = New System.Windows.Forms.Label()
        Me.lbMinCap = New System.Windows.Forms.Label()
        Me.chkShowNames = New System.Windows.Forms.CheckBox()
        Me.lbInfo = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btnContinueToEShop
        '
        Me.btnContinueToEShop.Image = CType(resources.GetObject("btnContinueToEShop.Image"), System.Drawing.Image)
        Me.btnContinueToEShop.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnContinueToEShop.Location = New System.Drawing.Point(12, 540)
        Me.btnContinueToEShop.Name = "btnContinueToEShop"
        Me.btnContinueToEShop.Size = New System.Drawing.Size(243, 24)
        Me.btnContinueToEShop.TabIndex = 21
        Me.btnContinueToEShop.Text = "Weiter zur Bestellung"
        Me.btnContinueToEShop.UseVisualStyleBackColor = True
        '
        'lstTileList
        '
        Me.lstTileList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lstTileList.FormattingEnabled = True
        Me.lstTileList.IntegralHeight = False
        Me.lstTileList.Location = New System.Drawing.Point(12, 151)
        Me.lstTileList.Name = "lstTileList"
        Me.lstTileList.Size = New System.Drawing.Size(243, 95)
        Me.lstTileList.TabIndex = 3
        '
        'lbTileList
        '
        Me.lbTileList.AutoSize = True
        Me.lbTileList.Location = New System.Drawing.Point(12, 135)
        Me.lbTileList.Name = "lbTileList"
        Me.lbTileList.Size = New System.Drawing.Size(42, 13)
        Me.lbTileList.TabIndex = 2
        Me.lbTileList.Text = "Kacheln"
        '
        'lbOrderList
        '
        Me.lbOrderList.AutoSize = True
        Me.lbOrderList.Location = New System.Drawing.Point(12, 306)
        Me.lbOrderList.Name = "lbOrderList"
        Me.lbOrderList.Size = New System.Drawing.Size(54, 13)
        Me.lbOrderList.TabIndex = 7
        Me.lbOrderList.Text = "Bestellung"
        '
        'lstOrderList
        '
        Me.lstOrderList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lstOrderList.FormattingEnabled = True
        Me.lstOrderList.IntegralHeight = False
        Me.lstOrderList.Location = New System.Drawing.Point(12, 322)
        Me.lstOrderList.Name = "lstOrderList"
        Me.lstOrderList.Size = New System.Drawing.Size(243, 95)
        Me.lstOrderList.TabIndex = 8
        '
        'lbMapName
        '
        Me.lbMapName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lbMapName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lbMapName.Location = New System.Drawing.Point(12, 9)
        Me.lbMapName.Name = "lbMapName"
        Me.lbMapName.Size = New System.Drawing.Size(243, 33)
        Me.lbMapName.TabIndex = 0
        Me.lbMapName.Text = "Mapname"
        '
        'btnAdd
        '
        Me.btnAdd.Enabled = False
        Me.btnAdd.Location = New System.Drawing.Point(12, 275)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(118, 24)
        Me.btnAdd.TabIndex = 5
        Me.btnAdd.Text = "hinzufügen"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'btnRemove
        '
        Me.btnRemove.Enabled = False
        Me.btnRemove.Location = New System.Drawing.Point(137, 275)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(118, 24)
        Me.btnRemove.TabIndex = 6
        Me.btnRemove.Text = "entfernen"
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'lbMax
        '
        Me.lbMax.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbMax.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lbMax.Location = New System.Drawing.Point(171, 458)
        Me.lbMax.Name = "lbMax"
        Me.lbMax.Size = New System.Drawing.Size(81, 13)
        Me.lbMax.TabIndex = 14
        Me.lbMax.Text = "sb_ls"
        Me.lbMax.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lbMaxCap
        '
        Me.lbMaxCap.AutoSize = True
        Me.lbMaxCap.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lbMaxCap.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbMaxCap.Location = New System.Drawing.Point(12, 458)
        Me.lbMaxCap.Name = "lbMaxCap"
        Me.lbMaxCap.Size = New System.Drawing.Size(119, 13)
        Me.lbMaxCap.TabIndex = 13
        Me.lbMaxCap.Text = "maximale Kachelanzahl"
        '
        'lbOrderListCount
        '
        Me.lbOrderListCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbOrderListCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lbOrderListCount.Location = New System.Drawing.Point(171, 481)
        Me.lbOrderListCount.Name = "lbOrderListCount"
        Me.lbOrderListCount.Size = New System.Drawing.Size(81, 13)
        Me.lbOrderListCount.TabIndex = 16
        Me.lbOrderListCount.Text = "sb_ls"
        Me.lbOrderListCount.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lbOrderListCountCap
        '
        Me.lbOrderListCountCap.AutoSize = True
        Me.lbOrderListCountCap.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lbOrderListCountCap.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbOrderListCountCap.Location = New System.Drawing.Point(12, 481)
        Me.lbOrderListCountCap.Name = "lbOrderListCountCap"
        Me.lbOrderListCountCap.Size = New System.Drawing.Size(130, 13)
        Me.lbOrderListCountCap.TabIndex = 15
        Me.lbOrderListCountCap.Text = "gewählte Kachelanzahl"
        '
        'lbTotalSize
        '
        Me.lbTotalSize.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbTotalSize.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lbTotalSize.Location = New System.Drawing.Point(171, 498)
        Me.lbTotalSize.Name = "lbTotalSize"
        Me.lbTotalSize.Size = New System.Drawing.Size(81, 13)
        Me.lbTotalSize.TabIndex = 18
        Me.lbTotalSize.Text = "sb_str"
        Me.lbTotalSize.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lbTotalSizeCap
        '
        Me.lbTotalSizeCap.AutoSize = True
        Me.lbTotalSizeCap.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lbTotalSizeCap.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbTotalSizeCap.Location = New System.Drawing.Point(12, 498)
        Me.lbTotalSizeCap.Name = "lbTotalSizeCap"
        Me.lbTotalSizeCap.Size = New System.Drawing.Size(53, 13)
        Me.lbTotalSizeCap.TabIndex = 17
        Me.lbTotalSizeCap.Text = "Volumen"
        '
        'lbTotalPrice
        '
        Me.lbTotalPrice.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbTotalPrice.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lbTotalPrice.Location = New System.Drawing.Point(151, 515)
        Me.lbTotalPrice.Name = "lbTotalPrice"
        Me.lbTotalPrice.Size = New System.Drawing.Size(101, 15)
        Me.lbTotalPrice.TabIndex = 20
        Me.lbTotalPrice.Text = "sb_sp"
        Me.lbTotalPrice.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lbTotalPriceCap
        '
        Me.lbTotalPriceCap.AutoSize = True
        Me.lbTotalPriceCap.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lbTotalPriceCap.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbTotalPriceCap.Location = New System.Drawing.Point(12, 515)
        Me.lbTotalPriceCap.Name = "lbTotalPriceCap"
        Me.lbTotalPriceCap.Size = New System.Drawing.Size(57, 13)
        Me.lbTotalPriceCap.TabIndex = 19
        Me.lbTotalPriceCap.Text = "Preis ges."
        '
        'lbTilePrice
        '
        Me.lbTilePrice.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbTilePrice.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lbTilePrice.Location = New System.Drawing.Point(171, 424)
        Me.lbTilePrice.Name = "lbTilePrice"
        Me.lbTilePrice.Size = New System.Drawing.Size(81, 13)
        Me.lbTilePrice.TabIndex = 10
        Me.lbTilePrice.Text = "sb_plf"
        Me.lbTilePrice.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lbTilePriceCap
        '
        Me.lbTilePriceCap.AutoSize = True
        Me.lbTilePriceCap.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lbTilePriceCap.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbTilePriceCap.Location = New System.Drawing.Point(12, 424)
        Me.lbTilePriceCap.Name = "lbTilePriceCap"
        Me.lbTilePriceCap.Size = New System.Drawing.Size(49, 13)
        Me.lbTilePriceCap.TabIndex = 9
        Me.lbTilePriceCap.Text = "Preis/je"
        '
        'lbMin
        '
        Me.lbMin.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbMin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lbMin.ForeColor = System.Drawing.Color.Red
        Me.lbMin.Location = New System.Drawing.Point(171, 441)
        Me.lbMin.Name = "lbMin"
        Me.lbMin.Size = New System.Drawing.Size(81, 13)
        Me.lbMin.TabIndex = 12
        Me.lbMin.Text = "sb_ms"
        Me.lbMin.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lbMinCap
        '
        Me.lbMinCap.AutoSize = True
        Me.lbMinCap.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lbMinCap.ForeColor = System.Drawing.Color.Red
        Me.lbMinCap.Location = New System.Drawing.Point(12, 441)
        Me.lbMinCap.Name = "lbMinCap"
        Me.lbMinCap.Size = New System.Drawing.Size(115, 13)
        Me.lbMinCap.TabIndex = 11
        Me.lbMinCap.Text = "minimale Kachelanzahl"
        '
        'chkShowNames
        '
        Me.chkShowNames.AutoSize = True
        Me.chkShowNames.Location = New System.Drawing.Point(12, 252)
        Me.chkShowNames.Name = "chkShowNames"
        Me.chkShowNames.Size = New System.Drawing.Size(149, 17)
        Me.chkShowNames.TabIndex = 4
        Me.chkShowNames.Text = "Kachelnamen anzeigen"
        Me.chkShowNames.UseVisualStyleBackColor = True
        '
        'lbInfo
        '
        Me.lbInfo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lbInfo.ForeColor = System.Drawing.Color.SeaGreen
        Me.lbInfo.Location = New System.Drawing.Point(12, 42)
        Me.lbInfo.Name = "lbInfo"
        Me.lbInfo.Size = New System.Drawing.Size(243, 83)
        Me.lbInfo.TabIndex = 1
        Me.lbInfo.Text = "Füge Kacheln zur Bestellung hinzu, in dem du doppelt auf die Kachel schaust oder " &
    "wähle Kacheln aus und drücke danach auf die 'hinzufügen' Schaltfläche."
        '
        'frmTileShopTileSelector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(267, 576)
        Me.Controls.Add(Me.lbTilePrice)
        Me.Controls.Add(Me.lbTilePriceCap)
        Me.Controls.Add(Me.chkShowNames)
        Me.Controls.Add(Me.lbInfo)
        Me.Controls.Add(Me.lbMax)
        Me.Controls.Add(Me.lbMaxCap)
        Me.Controls.Add(Me.lbOrderListCount)
        Me.Controls.Add(Me.lbOrderListCountCap)
        Me.Controls.Add(Me.lbTotalSize)
        Me.Controls.Add(Me.lbTotalSizeCap)
        Me.Controls.Add(Me.lbTotalPrice)
        Me.Controls.Add(Me.lbTotalPriceCap)
        Me.Controls.Add(Me.lbMin)
        Me.Controls.Add(Me.lbMinCap)
        Me.Controls.Add(Me.btnRemove)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.lbMapName)
        Me.Controls.Add(Me.lbOrderList)
        Me.Controls.Add(Me.lbTileList)
        Me.Controls.Add(Me.btnContinueToEShop)
        Me.Controls.Add(Me.lstOrderList)
        Me.Controls.Add(Me.lstTileList)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmTileShopTileSelector"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "15259"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnContinueToEShop As System.Windows.Forms.Button
    Friend WithEvents lstTileList As System.Windows.Forms.ListBox
    Friend WithEvents lbTileList As System.Windows.Forms.Label
    Friend WithEvents lbOrderList As System.Windows.Forms.Label
    Friend WithEvents lstOrderList As System.Windows.Forms.ListBox
    Friend WithEvents lbMapName As System.Windows.Forms.Label
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents lbMax As System.Windows.Forms.Label
    Friend WithEvents lbMaxCap As System.Windows.Forms.Label
    Friend WithEvents lbOrderListCount As System.Windows.Forms.Label
    Friend WithEvents lbOrderListCountCap As System.Windows.Forms.Label
    Friend WithEvents lbTotalSize As System.Windows.Forms.Label
    Friend WithEvents lbTotalSizeCap As System.Windows.Forms.Label
    Friend WithEvents lbTotalPrice As System.Windows.Forms.Label
    Friend WithEvents lbTotalPriceCap As System.Windows.Forms.Label
    Friend WithEvents lbTilePrice As System.Windows.Forms.Label
    Friend WithEvents lbTilePriceCap As System.Windows.Forms.Label
    Friend WithEvents lbMin As System.Windows.Forms.Label
    Friend WithEvents lbMinCap As System.Windows.Forms.Label
    Friend WithEvents chkShowNames As System.Windows.Forms.CheckBox
    Friend WithEvents lbInfo As System.Windows.Forms.Label
End Class
