<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGoogleMaps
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGoogleMaps))
        Me.barMain = New DevComponents.DotNetBar.Bar()
        Me.chkCrossLines = New System.Windows.Forms.CheckBox()
        Me.chkSyncPosition = New System.Windows.Forms.CheckBox()
        Me.btnStartRestart = New DevComponents.DotNetBar.ButtonItem()
        Me.btnClearMapObjects = New DevComponents.DotNetBar.ButtonItem()
        Me.ControlContainerItem1 = New DevComponents.DotNetBar.ControlContainerItem()
        Me.ControlContainerItem2 = New DevComponents.DotNetBar.ControlContainerItem()
        Me.cciSyncZoom = New DevComponents.DotNetBar.ControlContainerItem()
        Me.tmrGoogleMapsEvents = New System.Windows.Forms.Timer(Me.components)
        Me.WebBrowser1 = New Microsoft.Web.WebView2.WinForms.WebView2()
        Me.chkSyncZoom = New System.Windows.Forms.CheckBox()
        CType(Me.barMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.barMain.SuspendLayout()
        CType(Me.WebBrowser1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'barMain
        '
        Me.barMain.BackColor = System.Drawing.SystemColors.Control
        Me.barMain.CanAutoHide = False
        Me.barMain.CanCustomize = False
        Me.barMain.CanDockBottom = False
        Me.barMain.CanDockLeft = False
        Me.barMain.CanDockRight = False
        Me.barMain.CanDockTab = False
        Me.barMain.CanReorderTabs = False
        Me.barMain.CanUndock = False
        Me.barMain.Controls.Add(Me.chkSyncPosition)
        Me.barMain.Controls.Add(Me.chkCrossLines)
        Me.barMain.DisplayMoreItemsOnMenu = True
        Me.barMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.barMain.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnStartRestart, Me.btnClearMapObjects, Me.ControlContainerItem1, Me.ControlContainerItem2})
        Me.barMain.Location = New System.Drawing.Point(0, 0)
        Me.barMain.Name = "barMain"
        Me.barMain.PaddingBottom = 2
        Me.barMain.PaddingLeft = 2
        Me.barMain.PaddingRight = 2
        Me.barMain.PaddingTop = 2
        Me.barMain.RoundCorners = False
        Me.barMain.SaveLayoutChanges = False
        Me.barMain.Size = New System.Drawing.Size(784, 34)
        Me.barMain.Stretch = True
        Me.barMain.TabIndex = 41
        Me.barMain.TabStop = False
        '
        'chkCrossLines
        '
        Me.chkCrossLines.AutoSize = True
        Me.chkCrossLines.Location = New System.Drawing.Point(175, 7)
        Me.chkCrossLines.Name = "chkCrossLines"
        Me.chkCrossLines.Size = New System.Drawing.Size(85, 19)
        Me.chkCrossLines.TabIndex = 44
        Me.chkCrossLines.Text = "Smerníky"
        Me.chkCrossLines.UseVisualStyleBackColor = True
        '
        'chkSyncPosition
        '
        Me.chkSyncPosition.AutoSize = True
        Me.chkSyncPosition.Location = New System.Drawing.Point(71, 7)
        Me.chkSyncPosition.Name = "chkSyncPosition"
        Me.chkSyncPosition.Size = New System.Drawing.Size(100, 19)
        Me.chkSyncPosition.TabIndex = 42
        Me.chkSyncPosition.Text = "Synchronizovat"
        Me.chkSyncPosition.UseVisualStyleBackColor = True
        '
        'btnStartRestart
        '
        Me.btnStartRestart.BeginGroup = True
        Me.btnStartRestart.Image = CType(resources.GetObject("btnStartRestart.Image"), System.Drawing.Image)
        Me.btnStartRestart.Name = "btnStartRestart"
        Me.btnStartRestart.Tooltip = "Obnovit mapu"
        '
        'btnClearMapObjects
        '
        Me.btnClearMapObjects.BeginGroup = True
        Me.btnClearMapObjects.Image = CType(resources.GetObject("btnClearMapObjects.Image"), System.Drawing.Image)
        Me.btnClearMapObjects.Name = "btnClearMapObjects"
        Me.btnClearMapObjects.Tooltip = "Vymaž všechny objekty"
        '
        'ControlContainerItem1
        '
        Me.ControlContainerItem1.AllowItemResize = False
        Me.ControlContainerItem1.Control = Me.chkSyncPosition
        Me.ControlContainerItem1.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.ControlContainerItem1.Name = "ControlContainerItem1"
        '
        'ControlContainerItem2
        '
        Me.ControlContainerItem2.AllowItemResize = False
        Me.ControlContainerItem2.Control = Me.chkCrossLines
        Me.ControlContainerItem2.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.ControlContainerItem2.Name = "ControlContainerItem2"
        '
        'cciSyncZoom
        '
        Me.cciSyncZoom.AllowItemResize = False
        Me.cciSyncZoom.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.cciSyncZoom.Name = "cciSyncZoom"
        '
        'tmrGoogleMapsEvents
        '
        Me.tmrGoogleMapsEvents.Interval = 10
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser1.Location = New System.Drawing.Point(0, 34)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(784, 530)
        Me.WebBrowser1.TabIndex = 44
        '
        'chkSyncZoom
        '
        Me.chkSyncZoom.AutoSize = True
        Me.chkSyncZoom.Location = New System.Drawing.Point(351, 274)
        Me.chkSyncZoom.Name = "chkSyncZoom"
        Me.chkSyncZoom.Size = New System.Drawing.Size(82, 17)
        Me.chkSyncZoom.TabIndex = 45
        Me.chkSyncZoom.Text = "Synchronizovat"
        Me.chkSyncZoom.UseVisualStyleBackColor = True
        Me.chkSyncZoom.Visible = False
        '
        'frmGoogleMaps
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(784, 564)
        Me.Controls.Add(Me.WebBrowser1)
        Me.Controls.Add(Me.barMain)
        Me.Controls.Add(Me.chkSyncZoom)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frmGoogleMaps"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Google Earth"
        CType(Me.barMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.barMain.ResumeLayout(False)
        Me.barMain.PerformLayout()
        CType(Me.WebBrowser1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents barMain As DevComponents.DotNetBar.Bar
    Friend WithEvents tmrGoogleMapsEvents As System.Windows.Forms.Timer
    Friend WithEvents btnStartRestart As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents chkSyncPosition As System.Windows.Forms.CheckBox
    Friend WithEvents chkCrossLines As System.Windows.Forms.CheckBox
    Friend WithEvents cciSyncZoom As DevComponents.DotNetBar.ControlContainerItem
    Friend WithEvents btnClearMapObjects As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents WebBrowser1 As Microsoft.Web.WebView2.WinForms.WebView2
    Friend WithEvents ControlContainerItem1 As DevComponents.DotNetBar.ControlContainerItem
    Friend WithEvents ControlContainerItem2 As DevComponents.DotNetBar.ControlContainerItem
    Friend WithEvents chkSyncZoom As System.Windows.Forms.CheckBox
End Class
