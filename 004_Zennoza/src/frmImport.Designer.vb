<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImport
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
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.rbFile = New System.Windows.Forms.RadioButton()
        Me.rbGps = New System.Windows.Forms.RadioButton()
        Me.rbQuo1x = New System.Windows.Forms.RadioButton()
        Me.lbFileInfo = New System.Windows.Forms.Label()
        Me.lbGpsInfo = New System.Windows.Forms.Label()
        Me.lbQuo1xInfo = New System.Windows.Forms.Label()
        Me.lbMapImageInfo = New System.Windows.Forms.Label()
        Me.rbMapImage = New System.Windows.Forms.RadioButton()
        Me.lbSrtmInfo = New System.Windows.Forms.Label()
        Me.rbSrtm = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(12, 253)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 24)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(251, 253)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(74, 24)
        Me.btnNext.TabIndex = 10
        Me.btnNext.Text = "Next"
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'rbFile
        '
        Me.rbFile.AutoSize = True
        Me.rbFile.Checked = True
        Me.rbFile.Location = New System.Drawing.Point(12, 12)
        Me.rbFile.Name = "rbFile"
        Me.rbFile.Size = New System.Drawing.Size(41, 17)
        Me.rbFile.TabIndex = 0
        Me.rbFile.TabStop = True
        Me.rbFile.Text = "CSV"
        Me.rbFile.UseVisualStyleBackColor = True
        '
        'rbGps
        '
        Me.rbGps.AutoSize = True
        Me.rbGps.Location = New System.Drawing.Point(12, 59)
        Me.rbGps.Name = "rbGps"
        Me.rbGps.Size = New System.Drawing.Size(79, 17)
        Me.rbGps.TabIndex = 2
        Me.rbGps.Text = "Syncläge"
        Me.rbGps.UseVisualStyleBackColor = True
        '
        'rbQuo1x
        '
        Me.rbQuo1x.AutoSize = True
        Me.rbQuo1x.Location = New System.Drawing.Point(12, 106)
        Me.rbQuo1x.Name = "rbQuo1x"
        Me.rbQuo1x.Size = New System.Drawing.Size(101, 17)
        Me.rbQuo1x.TabIndex = 4
        Me.rbQuo1x.Text = "Gamla Quo files"
        Me.rbQuo1x.UseVisualStyleBackColor = True
        '
        'lbFileInfo
        '
        Me.lbFileInfo.AutoSize = True
        Me.lbFileInfo.ForeColor = System.Drawing.Color.SeaGreen
        Me.lbFileInfo.Location = New System.Drawing.Point(29, 32)
        Me.lbFileInfo.Name = "lbFileInfo"
        Me.lbFileInfo.Size = New System.Drawing.Size(238, 13)
        Me.lbFileInfo.TabIndex = 1
        Me.lbFileInfo.Text = "Välj nedan om du vill hämta hela data entiteter från en fil."
        '
        'lbGpsInfo
        '
        Me.lbGpsInfo.AutoSize = True
        Me.lbGpsInfo.ForeColor = System.Drawing.Color.SeaGreen
        Me.lbGpsInfo.Location = New System.Drawing.Point(29, 78)
        Me.lbGpsInfo.Name = "lbGpsInfo"
        Me.lbGpsInfo.Size = New System.Drawing.Size(199, 13)
        Me.lbGpsInfo.TabIndex = 3
        Me.lbGpsInfo.Text = "Välj nedan om du vill hämta koordinater."
        '
        'lbQuo1xInfo
        '
        Me.lbQuo1xInfo.AutoSize = True
        Me.lbQuo1xInfo.ForeColor = System.Drawing.Color.SeaGreen
        Me.lbQuo1xInfo.Location = New System.Drawing.Point(29, 123)
        Me.lbQuo1xInfo.Name = "lbQuo1xInfo"
        Me.lbQuo1xInfo.Size = New System.Drawing.Size(139, 13)
        Me.lbQuo1xInfo.TabIndex = 5
        Me.lbQuo1xInfo.Text = "HTML listfiler från Quo 1.x."
        '
        'lbMapImageInfo
        '
        Me.lbMapImageInfo.AutoSize = True
        Me.lbMapImageInfo.ForeColor = System.Drawing.Color.SeaGreen
        Me.lbMapImageInfo.Location = New System.Drawing.Point(29, 220)
        Me.lbMapImageInfo.Name = "lbMapImageInfo"
        Me.lbMapImageInfo.Size = New System.Drawing.Size(190, 13)
        Me.lbMapImageInfo.TabIndex = 7
        Me.lbMapImageInfo.Text = "Välj nedan om du vill hämta kartbilder."
        Me.lbMapImageInfo.Visible = False
        '
        'rbMapImage
        '
        Me.rbMapImage.AutoSize = True
        Me.rbMapImage.Location = New System.Drawing.Point(12, 200)
        Me.rbMapImage.Name = "rbMapImage"
        Me.rbMapImage.Size = New System.Drawing.Size(78, 17)
        Me.rbMapImage.TabIndex = 6
        Me.rbMapImage.Text = "Kartbilder"
        Me.rbMapImage.UseVisualStyleBackColor = True
        Me.rbMapImage.Visible = False
        '
        'lbSrtmInfo
        '
        Me.lbSrtmInfo.AutoSize = True
        Me.lbSrtmInfo.ForeColor = System.Drawing.Color.SeaGreen
        Me.lbSrtmInfo.Location = New System.Drawing.Point(29, 170)
        Me.lbSrtmInfo.Name = "lbSrtmInfo"
        Me.lbSrtmInfo.Size = New System.Drawing.Size(210, 13)
        Me.lbSrtmInfo.TabIndex = 9
        Me.lbSrtmInfo.Text = "Välj nedan om du vill hämta höjddata för SRTM."
        '
        'rbSrtm
        '
        Me.rbSrtm.AutoSize = True
        Me.rbSrtm.Location = New System.Drawing.Point(12, 153)
        Me.rbSrtm.Name = "rbSrtm"
        Me.rbSrtm.Size = New System.Drawing.Size(76, 17)
        Me.rbSrtm.TabIndex = 8
        Me.rbSrtm.Text = "SRTM files"
        Me.rbSrtm.UseVisualStyleBackColor = True
        '
        'frmImport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(337, 289)
        Me.Controls.Add(Me.lbSrtmInfo)
        Me.Controls.Add(Me.rbSrtm)
        Me.Controls.Add(Me.lbMapImageInfo)
        Me.Controls.Add(Me.rbMapImage)
        Me.Controls.Add(Me.lbQuo1xInfo)
        Me.Controls.Add(Me.lbGpsInfo)
        Me.Controls.Add(Me.lbFileInfo)
        Me.Controls.Add(Me.rbQuo1x)
        Me.Controls.Add(Me.rbGps)
        Me.Controls.Add(Me.rbFile)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnCancel)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmImport"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Hämta"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents rbFile As System.Windows.Forms.RadioButton
    Friend WithEvents rbGps As System.Windows.Forms.RadioButton
    Friend WithEvents rbQuo1x As System.Windows.Forms.RadioButton
    Friend WithEvents lbFileInfo As System.Windows.Forms.Label
    Friend WithEvents lbGpsInfo As System.Windows.Forms.Label
    Friend WithEvents lbQuo1xInfo As System.Windows.Forms.Label
    Friend WithEvents lbMapImageInfo As System.Windows.Forms.Label
    Friend WithEvents rbMapImage As System.Windows.Forms.RadioButton
    Friend WithEvents lbSrtmInfo As System.Windows.Forms.Label
    Friend WithEvents rbSrtm As System.Windows.Forms.RadioButton
End Class
