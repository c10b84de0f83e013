''' <summary>
''' The browser control of frmBrowser. frmBrowser uses the WebBrowser members (Navigating, Refresh,
''' ShowSaveAsDialog, ShowPrintPreviewDialog, ShowPrintDialog) as they are.
''' </summary>
Public Class exBrowser
    Inherits System.Windows.Forms.WebBrowser
End Class
