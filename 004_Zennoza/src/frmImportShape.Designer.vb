<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportShape
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        lbCrdSys = New System.Windows.Forms.Label()
        cmbCrdSys = New System.Windows.Forms.ComboBox()
        btnCancel = New System.Windows.Forms.Button()
        btnFinish = New System.Windows.Forms.Button()
        lbOffsetCap = New System.Windows.Forms.Label()
        txtY = New System.Windows.Forms.TextBox()
        lbNorthingCap = New System.Windows.Forms.Label()
        txtX = New System.Windows.Forms.TextBox()
        lbEastingCap = New System.Windows.Forms.Label()
        lbAttributesCap = New System.Windows.Forms.Label()
        lbNameCap = New System.Windows.Forms.Label()
        lbNoteCap = New System.Windows.Forms.Label()
        cmbName = New System.Windows.Forms.ComboBox()
        cmbNote = New System.Windows.Forms.ComboBox()
        SuspendLayout()
        '
        'lbCrdSys
        '
        lbCrdSys.AutoSize = True
        lbCrdSys.Location = New System.Drawing.Point(12, 15)
        lbCrdSys.Name = "lbCrdSys"
        lbCrdSys.Size = New System.Drawing.Size(98, 13)
        lbCrdSys.TabIndex = 0
        lbCrdSys.Text = "Reference Datum:"
        '
        'cmbCrdSys
        '
        cmbCrdSys.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        cmbCrdSys.Location = New System.Drawing.Point(15, 31)
        cmbCrdSys.Name = "cmbCrdSys"
        cmbCrdSys.Size = New System.Drawing.Size(306, 21)
        cmbCrdSys.TabIndex = 1
        '
        'btnCancel
        '
        btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        btnCancel.Location = New System.Drawing.Point(12, 224)
        btnCancel.Name = "btnCancel"
        btnCancel.Size = New System.Drawing.Size(74, 24)
        btnCancel.TabIndex = 13
        btnCancel.Text = "Cancel"
        btnCancel.UseVisualStyleBackColor = True
        '
        'btnFinish
        '
        btnFinish.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        btnFinish.Location = New System.Drawing.Point(247, 224)
        btnFinish.Name = "btnFinish"
        btnFinish.Size = New System.Drawing.Size(74, 24)
        btnFinish.TabIndex = 12
        btnFinish.Text = "Finish"
        btnFinish.UseVisualStyleBackColor = True
        '
        'lbOffsetCap
        '
        lbOffsetCap.AutoSize = True
        lbOffsetCap.Location = New System.Drawing.Point(12, 63)
        lbOffsetCap.Name = "lbOffsetCap"
        lbOffsetCap.Size = New System.Drawing.Size(94, 13)
        lbOffsetCap.TabIndex = 2
        lbOffsetCap.Text = "Coordinate Offset"
        '
        'txtY
        '
        txtY.Location = New System.Drawing.Point(138, 110)
        txtY.Name = "txtY"
        txtY.Size = New System.Drawing.Size(183, 21)
        txtY.TabIndex = 6
        txtY.Text = "0.0"
        '
        'lbNorthingCap
        '
        lbNorthingCap.AutoSize = True
        lbNorthingCap.Location = New System.Drawing.Point(44, 113)
        lbNorthingCap.Name = "lbNorthingCap"
        lbNorthingCap.Size = New System.Drawing.Size(48, 13)
        lbNorthingCap.TabIndex = 5
        lbNorthingCap.Text = "Northing"
        lbNorthingCap.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtX
        '
        txtX.Location = New System.Drawing.Point(138, 83)
        txtX.Name = "txtX"
        txtX.Size = New System.Drawing.Size(183, 21)
        txtX.TabIndex = 4
        txtX.Text = "0.0"
        '
        'lbEastingCap
        '
        lbEastingCap.AutoSize = True
        lbEastingCap.Location = New System.Drawing.Point(44, 86)
        lbEastingCap.Name = "lbEastingCap"
        lbEastingCap.Size = New System.Drawing.Size(42, 13)
        lbEastingCap.TabIndex = 3
        lbEastingCap.Text = "Easting"
        lbEastingCap.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbAttributesCap
        '
        lbAttributesCap.AutoSize = True
        lbAttributesCap.Location = New System.Drawing.Point(12, 142)
        lbAttributesCap.Name = "lbAttributesCap"
        lbAttributesCap.Size = New System.Drawing.Size(55, 13)
        lbAttributesCap.TabIndex = 7
        lbAttributesCap.Text = "Attributes"
        '
        'lbNameCap
        '
        lbNameCap.AutoSize = True
        lbNameCap.Location = New System.Drawing.Point(44, 165)
        lbNameCap.Name = "lbNameCap"
        lbNameCap.Size = New System.Drawing.Size(34, 13)
        lbNameCap.TabIndex = 8
        lbNameCap.Text = "Name"
        lbNameCap.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbNoteCap
        '
        lbNoteCap.AutoSize = True
        lbNoteCap.Location = New System.Drawing.Point(44, 192)
        lbNoteCap.Name = "lbNoteCap"
        lbNoteCap.Size = New System.Drawing.Size(30, 13)
        lbNoteCap.TabIndex = 10
        lbNoteCap.Text = "Note"
        lbNoteCap.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbName
        '
        cmbName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        cmbName.FormattingEnabled = True
        cmbName.Location = New System.Drawing.Point(138, 162)
        cmbName.Name = "cmbName"
        cmbName.Size = New System.Drawing.Size(183, 21)
        cmbName.TabIndex = 9
        '
        'cmbNote
        '
        cmbNote.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        cmbNote.FormattingEnabled = True
        cmbNote.Location = New System.Drawing.Point(138, 189)
        cmbNote.Name = "cmbNote"
        cmbNote.Size = New System.Drawing.Size(183, 21)
        cmbNote.TabIndex = 11
        '
        'frmImportShape
        '
        AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        ClientSize = New System.Drawing.Size(333, 261)
        Controls.Add(cmbNote)
        Controls.Add(cmbName)
        Controls.Add(lbNoteCap)
        Controls.Add(lbNameCap)
        Controls.Add(lbAttributesCap)
        Controls.Add(txtY)
        Controls.Add(lbNorthingCap)
        Controls.Add(txtX)
        Controls.Add(lbEastingCap)
        Controls.Add(lbOffsetCap)
        Controls.Add(btnCancel)
        Controls.Add(btnFinish)
        Controls.Add(lbCrdSys)
        Controls.Add(cmbCrdSys)
        Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        KeyPreview = True
        MaximizeBox = False
        MinimizeBox = False
        Name = "frmImportShape"
        ShowIcon = False
        ShowInTaskbar = False
        StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Text = "Import ESRI Shape"
        ResumeLayout(False)
        PerformLayout()

    End Sub
    Friend WithEvents lbCrdSys As System.Windows.Forms.Label
    Friend WithEvents cmbCrdSys As System.Windows.Forms.ComboBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnFinish As System.Windows.Forms.Button
    Friend WithEvents lbOffsetCap As System.Windows.Forms.Label
    Friend WithEvents txtY As System.Windows.Forms.TextBox
    Friend WithEvents lbNorthingCap As System.Windows.Forms.Label
    Friend WithEvents txtX As System.Windows.Forms.TextBox
    Friend WithEvents lbEastingCap As System.Windows.Forms.Label
    Friend WithEvents lbAttributesCap As System.Windows.Forms.Label
    Friend WithEvents lbNameCap As System.Windows.Forms.Label
    Friend WithEvents lbNoteCap As System.Windows.Forms.Label
    Friend WithEvents cmbName As System.Windows.Forms.ComboBox
    Friend WithEvents cmbNote As System.Windows.Forms.ComboBox
End Class
