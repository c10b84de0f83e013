Imports System.Drawing.Printing
Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>
''' The browser control of frmBrowser. frmBrowser uses the WebBrowser members Navigating, Refresh and
''' ShowSaveAsDialog as they are.
''' Mono's WebBrowser has no engine here: it shows nothing, and its print dialogs throw
''' NotImplementedException. So the page navigated to is kept, and the print dialogs print its
''' text through a PrintDocument: a line for each heading, paragraph, line break and table row,
''' the cells of a row side by side.
''' </summary>
Public Class exBrowser
    Inherits System.Windows.Forms.WebBrowser

    Private PagePath As String = ""
    Private WithEvents Doc As New PrintDocument
    Private Lines As List(Of String)
    Private NextLine As Integer

    ''' <summary>The document that ShowPrintDialog prints and ShowPrintPreviewDialog shows.</summary>
    Public ReadOnly Property PrintDocument As PrintDocument
        Get
            Return Doc
        End Get
    End Property

    Public Shadows Sub Navigate(ByVal urlString As String)
        PagePath = urlString
        MyBase.Navigate(urlString)
    End Sub

    Public Shadows Sub ShowPrintDialog()
        Using Dialog As New PrintDialog With {.Document = Doc, .UseEXDialog = True}
            If Dialog.ShowDialog(FindForm) = DialogResult.OK Then Doc.Print()
        End Using
    End Sub

    Public Shadows Sub ShowPrintPreviewDialog()
        Using Dialog As New PrintPreviewDialog With {.Document = Doc}
            Dialog.ShowDialog(FindForm)
        End Using
    End Sub

    ''' <summary>The text lines of the page (a file path or file: URL; anything else prints blank).</summary>
    Private Sub Doc_BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs) Handles Doc.BeginPrint
        Dim FilePath As String = PagePath
        Dim Url As Uri = Nothing
        If Uri.TryCreate(PagePath, UriKind.Absolute, Url) AndAlso Url.IsFile Then FilePath = Url.LocalPath
        Dim Html As String = If(File.Exists(FilePath), File.ReadAllText(FilePath), "")
        Html = Regex.Replace(Html, "<(head|script|style)\b.*?</\1\s*>", "", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Html = Regex.Replace(Html, "\s+", " ")
        Html = Regex.Replace(Html, "</t[dh]\s*>", "   ", RegexOptions.IgnoreCase)
        Html = Regex.Replace(Html, "<br\s*/?>|</(tr|p|div|h\d|li|table)\s*>", vbLf, RegexOptions.IgnoreCase)
        Html = Net.WebUtility.HtmlDecode(Regex.Replace(Html, "<[^>]*>", ""))
        Lines = Html.Split(CChar(vbLf)).Select(Function(l) l.Trim).Where(Function(l) l <> "").ToList
        NextLine = 0
    End Sub

    Private Sub Doc_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles Doc.PrintPage
        Using Font As New Font(FontFamily.GenericSansSerif, 9)
            Dim Area As Rectangle = e.MarginBounds
            Dim Top As Single = Area.Top
            Do While NextLine < Lines.Count
                Dim Height As Single = e.Graphics.MeasureString(Lines(NextLine), Font, Area.Width).Height
                If Top + Height > Area.Bottom And Top > Area.Top Then Exit Do
                e.Graphics.DrawString(Lines(NextLine), Font, Brushes.Black, New RectangleF(Area.Left, Top, Area.Width, Height))
                Top += Height
                NextLine += 1
            Loop
        End Using
        e.HasMorePages = NextLine < Lines.Count
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then Doc.Dispose()
        MyBase.Dispose(disposing)
    End Sub

End Class
