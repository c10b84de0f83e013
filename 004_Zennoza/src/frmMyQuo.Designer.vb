<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMyQuo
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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMyQuo))
		Me.btnClose = New System.Windows.Forms.Button()
		Me.treeMyQuo = New Crownwood.DotNetMagic2005.Controls.TreeControl()
		Me.btnActivation = New System.Windows.Forms.Button()
		Me.lbInfo = New System.Windows.Forms.Label()
		Me.btnOpenInstallerFile = New System.Windows.Forms.Button()
		Me.btnViewLogFile = New System.Windows.Forms.Button()
		Me.btnCheckForUpdates = New System.Windows.Forms.Button()
		Me.btnPreferences = New System.Windows.Forms.Button()
		Me.btnEShop = New System.Windows.Forms.Button()
		Me.btnTileShop = New System.Windows.Forms.Button()
		Me.btnMobileInstaller = New System.Windows.Forms.Button()
		Me.btnRetrievePassword = New System.Windows.Forms.Button()
		Me.btnDownloadLinks = New System.Windows.Forms.Button()
		Me.btnDeactivation = New System.Windows.Forms.Button()
		Me.SuspendLayout()
		'
		'btnClose
		'
		Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.btnClose.Location = New System.Drawing.Point(605, 487)
		Me.btnClose.Name = "btnClose"
		Me.btnClose.Size = New System.Drawing.Size(74, 24)
		Me.btnClose.TabIndex = 10
		Me.btnClose.Text = "Close"
		Me.btnClose.UseVisualStyleBackColor = True
		'
		'treeMyQuo
		'
		Me.treeMyQuo.AutoEdit = False
		Me.treeMyQuo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
		Me.treeMyQuo.BorderColor = System.Drawing.SystemColors.ControlDark
		Me.treeMyQuo.BorderStyle = Crownwood.DotNetMagic2005.Controls.TreeBorderStyle.FixedSingle
		Me.treeMyQuo.FocusNode = Nothing
		Me.treeMyQuo.HotBackColor = System.Drawing.Color.Empty
		Me.treeMyQuo.HotForeColor = System.Drawing.Color.Empty
		Me.treeMyQuo.LabelEdit = False
		Me.treeMyQuo.Location = New System.Drawing.Point(12, 12)
		Me.treeMyQuo.Name = "treeMyQuo"
		Me.treeMyQuo.SelectedNode = Nothing
		Me.treeMyQuo.SelectedNoFocusBackColor = System.Drawing.SystemColors.Control
		Me.treeMyQuo.SelectSameLevel = True
		Me.treeMyQuo.Size = New System.Drawing.Size(490, 454)
		Me.treeMyQuo.TabIndex = 0
		Me.treeMyQuo.Text = "treeInstall"
		'
		'btnActivation
		'
		Me.btnActivation.Image = CType(resources.GetObject("btnActivation.Image"), System.Drawing.Image)
		Me.btnActivation.ImageAlign = System.Drawing.ContentAlignment.TopCenter
		Me.btnActivation.Location = New System.Drawing.Point(512, 104)
		Me.btnActivation.Name = "btnActivation"
		Me.btnActivation.Size = New System.Drawing.Size(170, 40)
		Me.btnActivation.TabIndex = 4
		Me.btnActivation.Text = "Activation..."
		Me.btnActivation.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.btnActivation.UseVisualStyleBackColor = True
		'
		'lbInfo
		'
		Me.lbInfo.Location = New System.Drawing.Point(9, 469)
		Me.lbInfo.Name = "lbInfo"
		Me.lbInfo.Size = New System.Drawing.Size(490, 42)
		Me.lbInfo.TabIndex = 1
		Me.lbInfo.Text = "label1"
		'
		'btnOpenInstallerFile
		'
		Me.btnOpenInstallerFile.Image = CType(resources.GetObject("btnOpenInstallerFile.Image"), System.Drawing.Image)
		Me.btnOpenInstallerFile.ImageAlign = System.Drawing.ContentAlignment.TopCenter
		Me.btnOpenInstallerFile.Location = New System.Drawing.Point(512, 242)
		Me.btnOpenInstallerFile.Name = "btnOpenInstallerFile"
		Me.btnOpenInstallerFile.Size = New System.Drawing.Size(170, 40)
		Me.btnOpenInstallerFile.TabIndex = 7
		Me.btnOpenInstallerFile.Text = "Make Quo! default"
		Me.btnOpenInstallerFile.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.btnOpenInstallerFile.UseVisualStyleBackColor = True
		'
		'btnViewLogFile
		'
		Me.btnViewLogFile.Image = CType(resources.GetObject("btnViewLogFile.Image"), System.Drawing.Image)
		Me.btnViewLogFile.ImageAlign = System.Drawing.ContentAlignment.TopCenter
		Me.btnViewLogFile.Location = New System.Drawing.Point(512, 334)
		Me.btnViewLogFile.Name = "btnViewLogFile"
		Me.btnViewLogFile.Size = New System.Drawing.Size(170, 40)
		Me.btnViewLogFile.TabIndex = 9
		Me.btnViewLogFile.Text = "Log file..."
		Me.btnViewLogFile.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.btnViewLogFile.UseVisualStyleBackColor = True
		'
		'btnCheckForUpdates
		'
		Me.btnCheckForUpdates.Image = CType(resources.GetObject("btnCheckForUpdates.Image"), System.Drawing.Image)
		Me.btnCheckForUpdates.ImageAlign = System.Drawing.ContentAlignment.TopCenter
		Me.btnCheckForUpdates.Location = New System.Drawing.Point(512, 288)
		Me.btnCheckForUpdates.Name = "btnCheckForUpdates"
		Me.btnCheckForUpdates.Size = New System.Drawing.Size(170, 40)
		Me.btnCheckForUpdates.TabIndex = 8
		Me.btnCheckForUpdates.Text = "Check for updates..."
		Me.btnCheckForUpdates.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.btnCheckForUpdates.UseVisualStyleBackColor = True
		'
		'btnPreferences
		'
		Me.btnPreferences.Image = CType(resources.GetObject("btnPreferences.Image"), System.Drawing.Image)
		Me.btnPreferences.ImageAlign = System.Drawing.ContentAlignment.TopCenter
		Me.btnPreferences.Location = New System.Drawing.Point(512, 58)
		Me.btnPreferences.Name = "btnPreferences"
		Me.btnPreferences.Size = New System.Drawing.Size(170, 40)
		Me.btnPreferences.TabIndex = 3
		Me.btnPreferences.Text = "Preferences..."
		Me.btnPreferences.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.btnPreferences.UseVisualStyleBackColor = True
		'
		'btnEShop
		'
		Me.btnEShop.Image = CType(resources.GetObject("btnEShop.Image"), System.Drawing.Image)
		Me.btnEShop.ImageAlign = System.Drawing.ContentAlignment.TopCenter
		Me.btnEShop.Location = New System.Drawing.Point(512, 196)
		Me.btnEShop.Name = "btnEShop"
		Me.btnEShop.Size = New System.Drawing.Size(170, 40)
		Me.btnEShop.TabIndex = 5
		Me.btnEShop.Text = "Activation..."
		Me.btnEShop.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.btnEShop.UseVisualStyleBackColor = True
		'
		'btnTileShop
		'
		Me.btnTileShop.Image = CType(resources.GetObject("btnTileShop.Image"), System.Drawing.Image)
		Me.btnTileShop.Location = New System.Drawing.Point(726, 196)
		Me.btnTileShop.Name = "btnTileShop"
		Me.btnTileShop.Size = New System.Drawing.Size(170, 40)
		Me.btnTileShop.TabIndex = 6
		Me.btnTileShop.Text = "Shop with maps..."
		Me.btnTileShop.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.btnTileShop.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.btnTileShop.UseVisualStyleBackColor = True
		'
		'btnMobileInstaller
		'
		Me.btnMobileInstaller.Image = CType(resources.GetObject("btnMobileInstaller.Image"), System.Drawing.Image)
		Me.btnMobileInstaller.ImageAlign = System.Drawing.ContentAlignment.TopCenter
		Me.btnMobileInstaller.Location = New System.Drawing.Point(512, 12)
		Me.btnMobileInstaller.Name = "btnMobileInstaller"
		Me.btnMobileInstaller.Size = New System.Drawing.Size(170, 40)
		Me.btnMobileInstaller.TabIndex = 2
		Me.btnMobileInstaller.Text = "Mobile Installer..."
		Me.btnMobileInstaller.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.btnMobileInstaller.UseVisualStyleBackColor = True
		'
		'btnRetrievePassword
		'
		Me.btnRetrievePassword.Image = CType(resources.GetObject("btnRetrievePassword.Image"), System.Drawing.Image)
		Me.btnRetrievePassword.ImageAlign = System.Drawing.ContentAlignment.TopCenter
		Me.btnRetrievePassword.Location = New System.Drawing.Point(512, 380)
		Me.btnRetrievePassword.Name = "btnRetrievePassword"
		Me.btnRetrievePassword.Size = New System.Drawing.Size(170, 40)
		Me.btnRetrievePassword.TabIndex = 11
		Me.btnRetrievePassword.Text = "Retrieve password"
		Me.btnRetrievePassword.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.btnRetrievePassword.UseVisualStyleBackColor = True
		'
		'btnDownloadLinks
		'
		Me.btnDownloadLinks.Image = CType(resources.GetObject("btnDownloadLinks.Image"), System.Drawing.Image)
		Me.btnDownloadLinks.ImageAlign = System.Drawing.ContentAlignment.TopCenter
		Me.btnDownloadLinks.Location = New System.Drawing.Point(512, 426)
		Me.btnDownloadLinks.Name = "btnDownloadLinks"
		Me.btnDownloadLinks.Size = New System.Drawing.Size(170, 40)
		Me.btnDownloadLinks.TabIndex = 12
		Me.btnDownloadLinks.Text = "Download links..."
		Me.btnDownloadLinks.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.btnDownloadLinks.UseVisualStyleBackColor = True
		'
		'btnDeactivation
		'
		Me.btnDeactivation.ForeColor = System.Drawing.SystemColors.ControlText
		Me.btnDeactivation.Image = CType(resources.GetObject("btnDeactivation.Image"), System.Drawing.Image)
		Me.btnDeactivation.ImageAlign = System.Drawing.ContentAlignment.TopCenter
		Me.btnDeactivation.Location = New System.Drawing.Point(512, 150)
		Me.btnDeactivation.Name = "btnDeactivation"
		Me.btnDeactivation.Size = New System.Drawing.Size(170, 40)
		Me.btnDeactivation.TabIndex = 13
		Me.btnDeactivation.Text = "Deactivation..."
		Me.btnDeactivation.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.btnDeactivation.UseVisualStyleBackColor = True
		'
		'frmMyQuo
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.ClientSize = New System.Drawing.Size(694, 525)
		Me.Controls.Add(Me.btnDeactivation)
		Me.Controls.Add(Me.btnDownloadLinks)
		Me.Controls.Add(Me.btnRetrievePassword)
		Me.Controls.Add(Me.btnMobileInstaller)
		Me.Controls.Add(Me.btnTileShop)
		Me.Controls.Add(Me.btnEShop)
		Me.Controls.Add(Me.btnPreferences)
		Me.Controls.Add(Me.btnCheckForUpdates)
		Me.Controls.Add(Me.btnViewLogFile)
		Me.Controls.Add(Me.btnOpenInstallerFile)
		Me.Controls.Add(Me.btnActivation)
		Me.Controls.Add(Me.treeMyQuo)
		Me.Controls.Add(Me.btnClose)
		Me.Controls.Add(Me.lbInfo)
		Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.KeyPreview = True
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmMyQuo"
		Me.ShowIcon = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "My Quo"
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents treeMyQuo As Crownwood.DotNetMagic2005.Controls.TreeControl
    Friend WithEvents btnActivation As System.Windows.Forms.Button
    Friend WithEvents lbInfo As System.Windows.Forms.Label
    Friend WithEvents btnOpenInstallerFile As Windows.Forms.Button
    Friend WithEvents btnViewLogFile As Windows.Forms.Button
    Friend WithEvents btnCheckForUpdates As Windows.Forms.Button
    Friend WithEvents btnPreferences As Windows.Forms.Button
    Friend WithEvents btnEShop As Windows.Forms.Button
    Friend WithEvents btnTileShop As Windows.Forms.Button
    Friend WithEvents btnMobileInstaller As Windows.Forms.Button
    Friend WithEvents btnRetrievePassword As Windows.Forms.Button
    Friend WithEvents btnDownloadLinks As System.Windows.Forms.Button
	Friend WithEvents btnDeactivation As System.Windows.Forms.Button
End Class
