<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBatchConverter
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
        Me.gbInput = New System.Windows.Forms.GroupBox()
        Me.cmbInputFileType = New System.Windows.Forms.ComboBox()
        Me.lbInputFileType = New System.Windows.Forms.Label()
        Me.btnInputFolderBrowse = New System.Windows.Forms.Button()
        Me.txtInputFolder = New System.Windows.Forms.TextBox()
        Me.lbInputFolder = New System.Windows.Forms.Label()
        Me.gbOutput = New System.Windows.Forms.GroupBox()
        Me.btnOutputFolderBrowse = New System.Windows.Forms.Button()
        Me.txtOutputFolder = New System.Windows.Forms.TextBox()
        Me.lbOutputFolder = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnConvert = New System.Windows.Forms.Button()
        Me.lbInfo = New System.Windows.Forms.Label()
        Me.gbInput.SuspendLayout()
        Me.gbOutput.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbInput
        '
        Me.gbInput.Controls.Add(Me.cmbInputFileType)
        Me.gbInput.Controls.Add(Me.lbInputFileType)
        Me.gbInput.Controls.Add(Me.btnInputFolderBrowse)
        Me.gbInput.Controls.Add(Me.txtInputFolder)
        Me.gbInput.Controls.Add(Me.lbInputFolder)
        Me.gbInput.Location = New System.Drawing.Point(12, 12)
        Me.gbInput.Name = "gbInput"
        Me.gbInput.Size = New System.Drawing.Size(583, 78)
        Me.gbInput.TabIndex = 0
        Me.gbInput.TabStop = False
        Me.gbInput.Text = "Vstup"
        '
        'cmbInputFileType
        '
        Me.cmbInputFileType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbInputFileType.FormattingEnabled = True
        Me.cmbInputFileType.Location = New System.Drawing.Point(81, 47)
        Me.cmbInputFileType.Name = "cmbInputFileType"
        Me.cmbInputFileType.Size = New System.Drawing.Size(268, 21)
        Me.cmbInputFileType.TabIndex = 5
        '
        'lbInputFileType
        '
        Me.lbInputFileType.AutoSize = True
        Me.lbInputFileType.Location = New System.Drawing.Point(6, 50)
        Me.lbInputFileType.Name = "lbInputFileType"
        Me.lbInputFileType.Size = New System.Drawing.Size(54, 13)
        Me.lbInputFileType.TabIndex = 4
        Me.lbInputFileType.Text = "Formát:"
        '
        'btnInputFolderBrowse
        '
        Me.btnInputFolderBrowse.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnInputFolderBrowse.Location = New System.Drawing.Point(489, 17)
        Me.btnInputFolderBrowse.Name = "btnInputFolderBrowse"
        Me.btnInputFolderBrowse.Size = New System.Drawing.Size(88, 24)
        Me.btnInputFolderBrowse.TabIndex = 3
        Me.btnInputFolderBrowse.Text = "Vybrat..."
        Me.btnInputFolderBrowse.UseVisualStyleBackColor = True
        '
        'txtInputFolder
        '
        Me.txtInputFolder.Location = New System.Drawing.Point(81, 20)
        Me.txtInputFolder.Name = "txtInputFolder"
        Me.txtInputFolder.Size = New System.Drawing.Size(402, 21)
        Me.txtInputFolder.TabIndex = 2
        '
        'lbInputFolder
        '
        Me.lbInputFolder.AutoSize = True
        Me.lbInputFolder.Location = New System.Drawing.Point(6, 23)
        Me.lbInputFolder.Name = "lbInputFolder"
        Me.lbInputFolder.Size = New System.Drawing.Size(41, 13)
        Me.lbInputFolder.TabIndex = 1
        Me.lbInputFolder.Text = "Složka:"
        '
        'gbOutput
        '
        Me.gbOutput.Controls.Add(Me.btnOutputFolderBrowse)
        Me.gbOutput.Controls.Add(Me.txtOutputFolder)
        Me.gbOutput.Controls.Add(Me.lbOutputFolder)
        Me.gbOutput.Location = New System.Drawing.Point(12, 96)
        Me.gbOutput.Name = "gbOutput"
        Me.gbOutput.Size = New System.Drawing.Size(583, 52)
        Me.gbOutput.TabIndex = 6
        Me.gbOutput.TabStop = False
        Me.gbOutput.Text = "Výstup"
        '
        'btnOutputFolderBrowse
        '
        Me.btnOutputFolderBrowse.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOutputFolderBrowse.Location = New System.Drawing.Point(489, 17)
        Me.btnOutputFolderBrowse.Name = "btnOutputFolderBrowse"
        Me.btnOutputFolderBrowse.Size = New System.Drawing.Size(88, 24)
        Me.btnOutputFolderBrowse.TabIndex = 9
        Me.btnOutputFolderBrowse.Text = "Vybrat..."
        Me.btnOutputFolderBrowse.UseVisualStyleBackColor = True
        '
        'txtOutputFolder
        '
        Me.txtOutputFolder.Location = New System.Drawing.Point(81, 20)
        Me.txtOutputFolder.Name = "txtOutputFolder"
        Me.txtOutputFolder.Size = New System.Drawing.Size(402, 21)
        Me.txtOutputFolder.TabIndex = 8
        '
        'lbOutputFolder
        '
        Me.lbOutputFolder.AutoSize = True
        Me.lbOutputFolder.Location = New System.Drawing.Point(6, 23)
        Me.lbOutputFolder.Name = "lbOutputFolder"
        Me.lbOutputFolder.Size = New System.Drawing.Size(41, 13)
        Me.lbOutputFolder.TabIndex = 7
        Me.lbOutputFolder.Text = "Složka:"
        '
        'btnClose
        '
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.Location = New System.Drawing.Point(521, 165)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(74, 24)
        Me.btnClose.TabIndex = 12
        Me.btnClose.Text = "Zavřít"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnConvert
        '
        Me.btnConvert.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnConvert.Location = New System.Drawing.Point(441, 165)
        Me.btnConvert.Name = "btnConvert"
        Me.btnConvert.Size = New System.Drawing.Size(74, 24)
        Me.btnConvert.TabIndex = 11
        Me.btnConvert.Text = "Převést"
        Me.btnConvert.UseVisualStyleBackColor = True
        '
        'lbInfo
        '
        Me.lbInfo.AutoSize = True
        Me.lbInfo.Location = New System.Drawing.Point(9, 171)
        Me.lbInfo.Name = "lbInfo"
        Me.lbInfo.Size = New System.Drawing.Size(395, 13)
        Me.lbInfo.TabIndex = 10
        Me.lbInfo.Text = "Rozhraní bude uživateli neaktivní, během důležitých procesů a převodů pro zabráněn" & _
    "í chyb a stavu programu."
        '
        'frmBatchConverter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(607, 202)
        Me.Controls.Add(Me.lbInfo)
        Me.Controls.Add(Me.btnConvert)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.gbOutput)
        Me.Controls.Add(Me.gbInput)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBatchConverter"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Dávkový převod formátů"
        Me.gbInput.ResumeLayout(False)
        Me.gbInput.PerformLayout()
        Me.gbOutput.ResumeLayout(False)
        Me.gbOutput.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gbInput As System.Windows.Forms.GroupBox
    Friend WithEvents txtInputFolder As System.Windows.Forms.TextBox
    Friend WithEvents lbInputFolder As System.Windows.Forms.Label
    Friend WithEvents btnInputFolderBrowse As System.Windows.Forms.Button
    Friend WithEvents lbInputFileType As System.Windows.Forms.Label
    Friend WithEvents cmbInputFileType As System.Windows.Forms.ComboBox
    Friend WithEvents gbOutput As System.Windows.Forms.GroupBox
    Friend WithEvents btnOutputFolderBrowse As System.Windows.Forms.Button
    Friend WithEvents txtOutputFolder As System.Windows.Forms.TextBox
    Friend WithEvents lbOutputFolder As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnConvert As System.Windows.Forms.Button
    Friend WithEvents lbInfo As System.Windows.Forms.Label
End Class
