''' <summary>
''' A note panel hosted in a Windows Forms editor drop-down, with its text loaded by language key;
''' closing the form or clicking its button closes the drop-down through wfes.
''' </summary>
Public Class frmNote
    ''' <summary>
    ''' Must be set before the form closes, because both close paths call CloseDropDown on it.
    ''' </summary>
    Public wfes As System.Windows.Forms.Design.IWindowsFormsEditorService
    Public Sub New()
        InitializeComponent()
        ' Not top-level, so it can be hosted as a child control.
        Me.TopLevel = False
    End Sub

    Private Sub frmNote_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lbInfo.Text = GetLanguageValue(1378, "", "", "", "", "", "", "")
        btnClose.Text = GetLanguageValue(215, "", "", "", "", "", "", "")
    End Sub

    Private Sub frmNote_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        wfes.CloseDropDown()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        wfes.CloseDropDown()
    End Sub
End Class
