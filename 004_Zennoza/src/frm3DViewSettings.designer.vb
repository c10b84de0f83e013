<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm3DViewSettings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm3DViewSettings))
        Me.gbLights = New System.Windows.Forms.GroupBox()
        Me.picLight = New System.Windows.Forms.PictureBox()
        Me.chkLights = New System.Windows.Forms.CheckBox()
        Me.rbLightsInView = New System.Windows.Forms.RadioButton()
        Me.rbLightsFromDirection = New System.Windows.Forms.RadioButton()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.gb3DView = New System.Windows.Forms.GroupBox()
        Me.chkDrawOnMap = New System.Windows.Forms.CheckBox()
        Me.numLockAlt = New System.Windows.Forms.NumericUpDown()
        Me.chkLockAlt = New System.Windows.Forms.CheckBox()
        Me.lbBgndClr = New System.Windows.Forms.Label()
        Me.lbBgndClrCap = New System.Windows.Forms.Label()
        Me.numViewArea = New System.Windows.Forms.NumericUpDown()
        Me.lbViewAreaCap = New System.Windows.Forms.Label()
        Me.gbAltStretch = New System.Windows.Forms.GroupBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.trkAltScale = New System.Windows.Forms.TrackBar()
        Me.gbStartupPosition = New System.Windows.Forms.GroupBox()
        Me.rbStartupPositionAir = New System.Windows.Forms.RadioButton()
        Me.rbStartupPositionEdge = New System.Windows.Forms.RadioButton()
        Me.rbStartupPositionCenter = New System.Windows.Forms.RadioButton()
        Me.gbLights.SuspendLayout()
        CType(Me.picLight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gb3DView.SuspendLayout()
        CType(Me.numLockAlt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numViewArea, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbAltStretch.SuspendLayout()
        CType(Me.trkAltScale, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbStartupPosition.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbLights
        '
        Me.gbLights.Controls.Add(Me.picLight)
        Me.gbLights.Controls.Add(Me.chkLights)
        Me.gbLights.Controls.Add(Me.rbLightsInView)
        Me.gbLights.Controls.Add(Me.rbLightsFromDirection)
        Me.gbLights.Location = New System.Drawing.Point(12, 198)
        Me.gbLights.Name = "gbLights"
        Me.gbLights.Size = New System.Drawing.Size(322, 100)
        Me.gbLights.TabIndex = 12
        Me.gbLights.TabStop = False
        Me.gbLights.Text = "Svetlo"
        '
        'picLight
        '
        Me.picLight.BackColor = System.Drawing.Color.White
        Me.picLight.BackgroundImage = CType(resources.GetObject("picLight.BackgroundImage"), System.Drawing.Image)
        Me.picLight.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.picLight.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picLight.Cursor = System.Windows.Forms.Cursors.Cross
        Me.picLight.Location = New System.Drawing.Point(242, 20)
        Me.picLight.Name = "picLight"
        Me.picLight.Size = New System.Drawing.Size(70, 70)
        Me.picLight.TabIndex = 36
        Me.picLight.TabStop = False
        '
        'chkLights
        '
        Me.chkLights.AutoSize = True
        Me.chkLights.Checked = True
        Me.chkLights.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkLights.Location = New System.Drawing.Point(13, 20)
        Me.chkLights.Name = "chkLights"
        Me.chkLights.Size = New System.Drawing.Size(54, 17)
        Me.chkLights.TabIndex = 13
        Me.chkLights.Text = "Svetlo"
        Me.chkLights.UseVisualStyleBackColor = True
        '
        'rbLightsInView
        '
        Me.rbLightsInView.AutoSize = True
        Me.rbLightsInView.Checked = True
        Me.rbLightsInView.Location = New System.Drawing.Point(13, 43)
        Me.rbLightsInView.Name = "rbLightsInView"
        Me.rbLightsInView.Size = New System.Drawing.Size(89, 17)
        Me.rbLightsInView.TabIndex = 14
        Me.rbLightsInView.TabStop = True
        Me.rbLightsInView.Text = "Vo výhľade"
        Me.rbLightsInView.UseVisualStyleBackColor = True
        '
        'rbLightsFromDirection
        '
        Me.rbLightsFromDirection.AutoSize = True
        Me.rbLightsFromDirection.Location = New System.Drawing.Point(13, 66)
        Me.rbLightsFromDirection.Name = "rbLightsFromDirection"
        Me.rbLightsFromDirection.Size = New System.Drawing.Size(123, 17)
        Me.rbLightsFromDirection.TabIndex = 15
        Me.rbLightsFromDirection.Text = "Od nastaveného bodu"
        Me.rbLightsFromDirection.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel.Location = New System.Drawing.Point(367, 308)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 24)
        Me.btnCancel.TabIndex = 22
        Me.btnCancel.Text = "Zrušiť"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOK.Location = New System.Drawing.Point(12, 308)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(74, 24)
        Me.btnOK.TabIndex = 21
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'gb3DView
        '
        Me.gb3DView.Controls.Add(Me.chkDrawOnMap)
        Me.gb3DView.Controls.Add(Me.numLockAlt)
        Me.gb3DView.Controls.Add(Me.chkLockAlt)
        Me.gb3DView.Controls.Add(Me.lbBgndClr)
        Me.gb3DView.Controls.Add(Me.lbBgndClrCap)
        Me.gb3DView.Controls.Add(Me.numViewArea)
        Me.gb3DView.Controls.Add(Me.lbViewAreaCap)
        Me.gb3DView.Location = New System.Drawing.Point(12, 12)
        Me.gb3DView.Name = "gb3DView"
        Me.gb3DView.Size = New System.Drawing.Size(322, 124)
        Me.gb3DView.TabIndex = 0
        Me.gb3DView.TabStop = False
        Me.gb3DView.Text = "GroupBox8"
        '
        'chkDrawOnMap
        '
        Me.chkDrawOnMap.AutoSize = True
        Me.chkDrawOnMap.Location = New System.Drawing.Point(13, 95)
        Me.chkDrawOnMap.Name = "chkDrawOnMap"
        Me.chkDrawOnMap.Size = New System.Drawing.Size(238, 17)
        Me.chkDrawOnMap.TabIndex = 7
        Me.chkDrawOnMap.Text = "Vykresli 3D pohľad späť do kontrolného okna"
        Me.chkDrawOnMap.UseVisualStyleBackColor = True
        '
        'numLockAlt
        '
        Me.numLockAlt.Enabled = False
        Me.numLockAlt.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numLockAlt.Location = New System.Drawing.Point(251, 68)
        Me.numLockAlt.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.numLockAlt.Name = "numLockAlt"
        Me.numLockAlt.Size = New System.Drawing.Size(61, 21)
        Me.numLockAlt.TabIndex = 6
        Me.numLockAlt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.numLockAlt.ThousandsSeparator = True
        Me.numLockAlt.Value = New Decimal(New Integer() {500, 0, 0, 0})
        '
        'chkLockAlt
        '
        Me.chkLockAlt.AutoSize = True
        Me.chkLockAlt.Location = New System.Drawing.Point(13, 72)
        Me.chkLockAlt.Name = "chkLockAlt"
        Me.chkLockAlt.Size = New System.Drawing.Size(176, 17)
        Me.chkLockAlt.TabIndex = 5
        Me.chkLockAlt.Text = "Pevná vzdialenosť pozorovateľa"
        Me.chkLockAlt.UseVisualStyleBackColor = True
        '
        'lbBgndClr
        '
        Me.lbBgndClr.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbBgndClr.BackColor = System.Drawing.Color.Black
        Me.lbBgndClr.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbBgndClr.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lbBgndClr.Location = New System.Drawing.Point(292, 44)
        Me.lbBgndClr.Name = "lbBgndClr"
        Me.lbBgndClr.Size = New System.Drawing.Size(20, 20)
        Me.lbBgndClr.TabIndex = 4
        Me.lbBgndClr.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbBgndClrCap
        '
        Me.lbBgndClrCap.AutoSize = True
        Me.lbBgndClrCap.Location = New System.Drawing.Point(10, 48)
        Me.lbBgndClrCap.Name = "lbBgndClrCap"
        Me.lbBgndClrCap.Size = New System.Drawing.Size(91, 13)
        Me.lbBgndClrCap.TabIndex = 3
        Me.lbBgndClrCap.Text = "Farba pozadia..."
        '
        'numViewArea
        '
        Me.numViewArea.Location = New System.Drawing.Point(251, 20)
        Me.numViewArea.Maximum = New Decimal(New Integer() {40, 0, 0, 0})
        Me.numViewArea.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numViewArea.Name = "numViewArea"
        Me.numViewArea.Size = New System.Drawing.Size(61, 21)
        Me.numViewArea.TabIndex = 2
        Me.numViewArea.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.numViewArea.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'lbViewAreaCap
        '
        Me.lbViewAreaCap.AutoSize = True
        Me.lbViewAreaCap.Location = New System.Drawing.Point(10, 22)
        Me.lbViewAreaCap.Name = "lbViewAreaCap"
        Me.lbViewAreaCap.Size = New System.Drawing.Size(79, 13)
        Me.lbViewAreaCap.TabIndex = 1
        Me.lbViewAreaCap.Text = "Šírka výhľadu"
        '
        'gbAltStretch
        '
        Me.gbAltStretch.Controls.Add(Me.Label11)
        Me.gbAltStretch.Controls.Add(Me.Label10)
        Me.gbAltStretch.Controls.Add(Me.Label9)
        Me.gbAltStretch.Controls.Add(Me.trkAltScale)
        Me.gbAltStretch.Location = New System.Drawing.Point(340, 12)
        Me.gbAltStretch.Name = "gbAltStretch"
        Me.gbAltStretch.Size = New System.Drawing.Size(101, 286)
        Me.gbAltStretch.TabIndex = 16
        Me.gbAltStretch.TabStop = False
        Me.gbAltStretch.Text = "Vertikálne zväč."
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(68, 140)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(23, 13)
        Me.Label11.TabIndex = 19
        Me.Label11.Text = "Sea"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(68, 263)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(23, 13)
        Me.Label10.TabIndex = 20
        Me.Label10.Text = "Min"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(68, 26)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(27, 13)
        Me.Label9.TabIndex = 18
        Me.Label9.Text = "Max"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'trkAltScale
        '
        Me.trkAltScale.AutoSize = False
        Me.trkAltScale.LargeChange = 10
        Me.trkAltScale.Location = New System.Drawing.Point(10, 20)
        Me.trkAltScale.Maximum = -1
        Me.trkAltScale.Minimum = -120
        Me.trkAltScale.Name = "trkAltScale"
        Me.trkAltScale.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.trkAltScale.Size = New System.Drawing.Size(44, 256)
        Me.trkAltScale.SmallChange = 5
        Me.trkAltScale.TabIndex = 17
        Me.trkAltScale.TickFrequency = 10
        Me.trkAltScale.TickStyle = System.Windows.Forms.TickStyle.Both
        Me.trkAltScale.Value = -60
        '
        'gbStartupPosition
        '
        Me.gbStartupPosition.Controls.Add(Me.rbStartupPositionAir)
        Me.gbStartupPosition.Controls.Add(Me.rbStartupPositionEdge)
        Me.gbStartupPosition.Controls.Add(Me.rbStartupPositionCenter)
        Me.gbStartupPosition.Location = New System.Drawing.Point(12, 142)
        Me.gbStartupPosition.Name = "gbStartupPosition"
        Me.gbStartupPosition.Size = New System.Drawing.Size(322, 50)
        Me.gbStartupPosition.TabIndex = 8
        Me.gbStartupPosition.TabStop = False
        Me.gbStartupPosition.Text = "Na začiatku"
        '
        'rbStartupPositionAir
        '
        Me.rbStartupPositionAir.AutoSize = True
        Me.rbStartupPositionAir.Location = New System.Drawing.Point(219, 20)
        Me.rbStartupPositionAir.Name = "rbStartupPositionAir"
        Me.rbStartupPositionAir.Size = New System.Drawing.Size(65, 17)
        Me.rbStartupPositionAir.TabIndex = 11
        Me.rbStartupPositionAir.TabStop = True
        Me.rbStartupPositionAir.Text = "Prelet..."
        Me.rbStartupPositionAir.UseVisualStyleBackColor = True
        '
        'rbStartupPositionEdge
        '
        Me.rbStartupPositionEdge.AutoSize = True
        Me.rbStartupPositionEdge.Location = New System.Drawing.Point(121, 20)
        Me.rbStartupPositionEdge.Name = "rbStartupPositionEdge"
        Me.rbStartupPositionEdge.Size = New System.Drawing.Size(76, 17)
        Me.rbStartupPositionEdge.TabIndex = 10
        Me.rbStartupPositionEdge.TabStop = True
        Me.rbStartupPositionEdge.Text = "Na okraji..."
        Me.rbStartupPositionEdge.UseVisualStyleBackColor = True
        '
        'rbStartupPositionCenter
        '
        Me.rbStartupPositionCenter.AutoSize = True
        Me.rbStartupPositionCenter.Checked = True
        Me.rbStartupPositionCenter.Location = New System.Drawing.Point(13, 20)
        Me.rbStartupPositionCenter.Name = "rbStartupPositionCenter"
        Me.rbStartupPositionCenter.Size = New System.Drawing.Size(85, 17)
        Me.rbStartupPositionCenter.TabIndex = 9
        Me.rbStartupPositionCenter.TabStop = True
        Me.rbStartupPositionCenter.Text = "V strede..."
        Me.rbStartupPositionCenter.UseVisualStyleBackColor = True
        '
        'frm3DViewSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(454, 343)
        Me.Controls.Add(Me.gbStartupPosition)
        Me.Controls.Add(Me.gbAltStretch)
        Me.Controls.Add(Me.gb3DView)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.gbLights)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm3DViewSettings"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Vlastnosti 3D pohľadu"
        Me.gbLights.ResumeLayout(False)
        Me.gbLights.PerformLayout()
        CType(Me.picLight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gb3DView.ResumeLayout(False)
        Me.gb3DView.PerformLayout()
        CType(Me.numLockAlt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numViewArea, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbAltStretch.ResumeLayout(False)
        Me.gbAltStretch.PerformLayout()
        CType(Me.trkAltScale, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbStartupPosition.ResumeLayout(False)
        Me.gbStartupPosition.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gbLights As System.Windows.Forms.GroupBox
    Friend WithEvents picLight As System.Windows.Forms.PictureBox
    Friend WithEvents chkLights As System.Windows.Forms.CheckBox
    Friend WithEvents rbLightsInView As System.Windows.Forms.RadioButton
    Friend WithEvents rbLightsFromDirection As System.Windows.Forms.RadioButton
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents gb3DView As System.Windows.Forms.GroupBox
    Friend WithEvents lbViewAreaCap As System.Windows.Forms.Label
    Friend WithEvents numViewArea As System.Windows.Forms.NumericUpDown
    Friend WithEvents lbBgndClrCap As System.Windows.Forms.Label
    Friend WithEvents lbBgndClr As System.Windows.Forms.Label
    Friend WithEvents numLockAlt As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkLockAlt As System.Windows.Forms.CheckBox
    Friend WithEvents gbAltStretch As System.Windows.Forms.GroupBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents trkAltScale As System.Windows.Forms.TrackBar
    Friend WithEvents gbStartupPosition As System.Windows.Forms.GroupBox
    Friend WithEvents rbStartupPositionEdge As System.Windows.Forms.RadioButton
    Friend WithEvents rbStartupPositionCenter As System.Windows.Forms.RadioButton
    Friend WithEvents rbStartupPositionAir As System.Windows.Forms.RadioButton
    Friend WithEvents chkDrawOnMap As System.Windows.Forms.CheckBox
End Class
