' Shows a print preview of a document that another object prints, with toolbar buttons for
' printing, zooming and paging, and status panels for the printer, zoom and page. The caller sets
' PrintSource, PagesCount and the preview control's document before the form loads, because Load
' reads them to fill the status panels and enable the page buttons. Each zoom and page handler
' changes the preview control, toggles the buttons at the limits and then refreshes the status
' panels.
Imports Crownwood.DotNetMagic.Common
Imports Crownwood.DotNetMagic.Controls

Public Class frmPrintPreview
    ''' <summary>
    ''' Bound late: whatever object is assigned must expose a parameterless Print method, called
    ''' only when the Print button is clicked.
    ''' </summary>
    Public PrintSource As Object ' Source form with method Print
    ''' <summary>
    ''' Also shown in the page status panel and used as the upper limit for the Next button.
    ''' </summary>
    Public PagesCount As Integer = 0
    ''' <summary>
    ''' Starting zoom is 40%; each button or wheel step changes it by 0.1.
    ''' </summary>
    Private _sngZoomValue As Single = 0.4
    Private _sngMaxZoom As Single = 5
    Private _sngMinZoom As Single = 0.1

#Region "Form events"
    Private Sub frmPrintPreview_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        setTexts()
        ctrlPreview.Zoom = _sngZoomValue
        setStatusPanels()
        SetPagesButtons()
    End Sub

    Private Sub frmPrintPreview_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            Me.Close()
        End If
    End Sub
#End Region

#Region "Control events"

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        ' Prints through the source object rather than the preview control, then closes the
        ' preview.
        PrintSource.Print()
        Me.Close()
    End Sub

    Private Sub btnZoomIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZoomIn.Click
        _sngZoomValue = _sngZoomValue + 0.1
        ctrlPreview.Zoom = _sngZoomValue
        btnZoomOut.Enabled = True
        ' Disables the button once one more step would pass the maximum, so zooming in stops at or
        ' below 5 (500%).
        If _sngZoomValue + 0.1 > _sngMaxZoom Then
            btnZoomIn.Enabled = False
        End If
        setStatusPanels()
    End Sub

    Private Sub btnZoomOut_Click _
    (ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZoomOut.Click
        _sngZoomValue = _sngZoomValue - 0.1
        ctrlPreview.Zoom = _sngZoomValue
        btnZoomIn.Enabled = True
        ' Mirrors the zoom-in check against the minimum of 0.1.
        If _sngZoomValue - 0.1 < _sngMinZoom Then
            btnZoomOut.Enabled = False
        End If
        setStatusPanels()
    End Sub

    Private Sub btnZoom100_Click _
    (ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZoom100.Click
        _sngZoomValue = 1
        ctrlPreview.Zoom = _sngZoomValue
        ' Resetting to 100% lies inside both limits, so both zoom directions become available
        ' again.
        btnZoomIn.Enabled = True
        btnZoomOut.Enabled = True
        setStatusPanels()
    End Sub

    Private Sub ctrlPreview_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ctrlPreview.MouseWheel
        Dim wheelDelta As Integer = e.Delta
        ' Calls the button handlers only while they are enabled, so the wheel keeps the same zoom
        ' limits; a delta of zero counts as zoom out.
        If wheelDelta > 0 Then
            If btnZoomIn.Enabled Then
                btnZoomIn_Click(sender, e)
            End If
        Else
            If btnZoomOut.Enabled Then
                btnZoomOut_Click(sender, e)
            End If
        End If
    End Sub

    Private Sub btnPrevPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevPage.Click
        ' StartPage is zero-based; reaching page 0 disables the Previous button.
        ctrlPreview.StartPage = ctrlPreview.StartPage - 1
        If ctrlPreview.StartPage <= 0 Then
            btnPrevPage.Enabled = False
        End If
        btnNextPage.Enabled = True
        setStatusPanels()
    End Sub

    Private Sub btnNextPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNextPage.Click
        ctrlPreview.StartPage = ctrlPreview.StartPage + 1
        ' With PagesCount 3, StartPage goes 0 to 1 to 2, and 2 >= 2 disables Next on the last
        ' page.
        If ctrlPreview.StartPage >= PagesCount - 1 Then
            btnNextPage.Enabled = False
        End If
        btnPrevPage.Enabled = True
        setStatusPanels()
    End Sub

#End Region

#Region "Own functions"
    Private Sub setTexts()
        ' Form
        Me.Text = goPublic.GetLanguageValue(906, "", "", "", "", "", "", "")

        ' Toolbar
        btnPrint.Text = goPublic.GetLanguageValue(904, "", "", "", "", "", "", "")
        btnPrint.Tooltip = goPublic.GetLanguageValue(904, "", "", "", "", "", "", "")
        btnZoomIn.Tooltip = goPublic.GetLanguageValue(907, "", "", "", "", "", "", "")
        btnZoomOut.Tooltip = goPublic.GetLanguageValue(908, "", "", "", "", "", "", "")
        btnZoom100.Tooltip = goPublic.GetLanguageValue(909, "", "", "", "", "", "", "")
        btnPrevPage.Tooltip = goPublic.GetLanguageValue(910, "", "", "", "", "", "", "")
        btnNextPage.Tooltip = goPublic.GetLanguageValue(911, "", "", "", "", "", "", "")
    End Sub

    Private Sub setStatusPanels()
        ' Needs ctrlPreview.Document to be set, or reading its printer settings fails.
        sbarPrinter.Text = ctrlPreview.Document.PrinterSettings.PrinterName
        sbarZoom.Text = FormatPercent(_sngZoomValue, 0)
        ' Text 1552 receives the one-based current page and the page count as its first two
        ' values.
        sbarPages.Text = goPublic.GetLanguageValue(1552, (ctrlPreview.StartPage + 1).ToString, PagesCount.ToString, "", "", "", "", "")
        sbarPrintPreview.Refresh()
    End Sub

    ''' <summary>
    ''' With fewer than two pages, both buttons stay disabled; otherwise paging starts on the first
    ''' page, so only Next is enabled.
    ''' </summary>
    Public Sub SetPagesButtons()
        If PagesCount < 2 Then
            btnPrevPage.Enabled = False
            btnNextPage.Enabled = False
            Exit Sub
        End If
        btnPrevPage.Enabled = False
        btnNextPage.Enabled = True
    End Sub

#End Region
 
End Class
