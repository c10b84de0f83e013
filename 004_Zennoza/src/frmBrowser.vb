' Hosts a web browser with save, print-preview, print and refresh buttons, and turns marked
' show-in-point links clicked in the page into map centering instead of navigation. Load sets the
' button tooltips, the Navigating handler intercepts marked URLs, and Escape closes the form.
Imports Crownwood.DotNetMagic.Common
Imports Crownwood.DotNetMagic.Controls
Imports Crownwood.DotNetMagic.Docking
Imports Crownwood.DotNetMagic.Menus
Imports System.Web
Imports Zennoza.Language

Public Class frmBrowser


    Private Sub frmNewspaper_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Tooltip texts are looked up through goPublic by numeric language keys rather than
        ' written in the code.
        btnSave.Tooltip = goPublic.GetLanguageValue(797)
        btnPrintPreview.Tooltip = goPublic.GetLanguageValue(798)
        btnPrint.Tooltip = goPublic.GetLanguageValue(799)
        btnRefresh.Tooltip = goPublic.GetLanguageValue(1357)

    End Sub

    Private Sub frmKeypad_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub WebBrowser_Navigating(sender As Object, e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles WebBrowser.Navigating

        ' Upper-casing the URL lets the upper-case marker and category constant match however the
        ' link is cased.
        Dim s As String = e.Url.ToString.ToUpper

        Dim t As String = "SHOWINPOINT?NAME=KOORDX:Y"
        Dim pos As Integer = InStr(s, t, CompareMethod.Text)

        ' URLs without the marker navigate normally.
        If pos < 1 Then Exit Sub

        ' For example a tail of HPGR;12.5;48.1 splits into the category and both coordinates, and
        ' Val turns non-numeric text into 0.
        s = Mid(s, pos + t.Length)
        Dim arr() As String = Split(s, CHAR_SEP)
        If arr.Length > 0 Then
            Select Case arr(0)
                Case GMKAT_HPGR
                    goPublic.CenterMap(100, Val(arr(1)), Val(arr(2)), True)
            End Select
        End If
        ' Every marked link is cancelled, even one with an unknown category, so the page stays
        ' put.
        e.Cancel = True

    End Sub

    Private Sub btnRefresh_Click(sender As System.Object, e As System.EventArgs) Handles btnRefresh.Click
        Me.WebBrowser.Refresh()
    End Sub

    Private Sub btnSave_Click(sender As System.Object, e As System.EventArgs) Handles btnSave.Click
        Me.WebBrowser.ShowSaveAsDialog()
    End Sub

    Private Sub btnPrintPreview_Click(sender As System.Object, e As System.EventArgs) Handles btnPrintPreview.Click
        Me.WebBrowser.ShowPrintPreviewDialog()
    End Sub

    Private Sub btnPrint_Click(sender As System.Object, e As System.EventArgs) Handles btnPrint.Click
        Me.WebBrowser.ShowPrintDialog()
    End Sub

    ' A show-in-point link carries, after its marker, the category and the two coordinates,
    ' separated by CHAR_SEP; GMKAT_HPGR is the category of a point given in WGS84 (100).
    Private Const CHAR_SEP As String = ";"
    Private Const GMKAT_HPGR As String = "HPGR"
End Class
