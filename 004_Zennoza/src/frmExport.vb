''' <summary>
''' Lets the user pick where data is exported (file, GPS or mobile) and hands the choice back
''' through the form's Tag and DialogResult. On Load, the option used last time is preselected from
''' goPublic.Settings.LastExportType. btnNext stores the chosen type string in both Tag and that
''' setting, then closes with OK. Every close path goes through FormClosed, which copies the private
''' diaRes into DialogResult, so Escape, Cancel and the window's close box all end as Cancel.
''' </summary>
Public Class frmExport

    ''' <summary>
    ''' FormClosed copies this value into DialogResult, so only btnNext_Click can turn the outcome
    ''' into OK.
    ''' </summary>
    Private diaRes As DialogResult = DialogResult.Cancel

    Public Sub New()
        Me.ApplyFont_Quo()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#Region "form"
    Private Sub setLanguage()
        Me.Text = goPublic.GetLanguageValue(375, "", "", "", "", "", "", "")
        Me.btnNext.Text = goPublic.GetLanguageValue(373, "", "", "", "", "", "", "")
        Me.btnCancel.Text = goPublic.GetLanguageValue(374, "", "", "", "", "", "", "")
        Me.rbFile.Text = goPublic.GetLanguageValue(376, "", "", "", "", "", "", "")
        Me.rbGps.Text = goPublic.GetLanguageValue(377, "", "", "", "", "", "", "")
        Me.rbMobile.Text = goPublic.GetLanguageValue(379, "", "", "", "", "", "", "")
        Me.lbFileInfo.Text = goPublic.GetLanguageValue(440, "", "", "", "", "", "", "")
        Me.lbGpsInfo.Text = goPublic.GetLanguageValue(441, "", "", "", "", "", "", "")
        Me.lbMobileInfo.Text = goPublic.GetLanguageValue(442, "", "", "", "", "", "", "")
    End Sub

    Private Sub frmExport_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Me.setLanguage()
        Dim lastType As String = goPublic.Settings.LastExportType
        ' A stored value that matches neither the GPX nor the mobile constant, including an empty
        ' one, falls through to the file option.
        Select Case lastType
            Case frmImport.EXPORTTYPEGPX
                Me.rbGps.Checked = True
            Case frmImport.EXPORTTYPEMOBILE
                Me.rbMobile.Checked = True
            Case Else
                Me.rbFile.Checked = True
        End Select

        ' Reset on every Load so a form that is shown again starts from Cancel, not from a
        ' previous OK.
        Me.diaRes = DialogResult.Cancel

        goPublic.PrepareFixedSizeFormAutoScroll(Me)
    End Sub

    Private Sub frmExport_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Me.DialogResult = Me.diaRes
    End Sub

    Private Sub frmExport_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub
#End Region

    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        ' If none of the three options is checked, Tag keeps whatever it held before, and that
        ' value is what gets saved below.
        If Me.rbFile.Checked Then
            Me.Tag = frmImport.EXPORTTYPEFILE
        End If

        If Me.rbGps.Checked Then
            Me.Tag = frmImport.EXPORTTYPEGPX
        End If

        If Me.rbMobile.Checked Then
            Me.Tag = frmImport.EXPORTTYPEMOBILE
        End If

        ' The same string is kept in settings, so the next Load preselects this option.
        goPublic.Settings.LastExportType = CStr(Me.Tag)

        Me.diaRes = DialogResult.OK
        Me.Close()

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.diaRes = DialogResult.Cancel
        Me.Close()
    End Sub


    ' The window takes the program's regular font (cPublic.FontRegular) where one is set.
    Private Sub ApplyFont_Quo()
        If goPublic.FontRegular IsNot Nothing Then Me.Font = goPublic.FontRegular
    End Sub
End Class
