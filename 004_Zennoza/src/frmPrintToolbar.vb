''' <summary>
''' Shows a floating toolbar that manages the pages of the print document assigned to PrintDocument.
''' Each page is a cArea read from PrintDocument.PrintLayer.MapObjects and listed in lstPages.
''' Selecting a page marks its centre on the map, and double-clicking it centres the map there. The
''' add and remove buttons change the document and then rebuild the list through ShowPages.
''' PrintDocument must be set before the form loads, because Load calls ShowPages, which reads it
''' directly. Loading sets goPublic.PrintActive, and closing clears it and disposes the document, so
''' a closed toolbar's document must not be reused.
''' </summary>
Public Class frmPrintToolbar
    '####################################################################################################
    '###
    '#####################################################################################################
    Public PrintDocument As cPrintDocument = Nothing
    Public AllowShowAll As Boolean = False
    Public AllowHideAll As Boolean = False
    Public ReceiveMapMessages As Boolean = False
    Public ReceiveDrawMessages As Boolean = False
    Public ReceiveSystemMessages As Boolean = False
    '#####################################################################################################
    '###
    '#####################################################################################################
    Public Sub New()
        ' Double buffering with user painting is switched on before InitializeComponent, so the
        ' controls are created on a form that already paints without flicker.
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.InitializeComponent()
    End Sub
    '#######################################################
    <Security.Permissions.PermissionSet(Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' frmMain sees every message for this window first, and default handling still runs
        ' afterwards.
        frmMain.ProcessWindowMessage(Me, m)
        MyBase.WndProc(m)
    End Sub
    <Security.Permissions.PermissionSet(Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, KeyData As Keys) As Boolean
        ' frmMain handles the keystroke first, but the base class alone decides the return value
        ' that tells whether the key was consumed.
        frmMain.ProcessKeyborad(Me, msg, KeyData)
        Return MyBase.ProcessCmdKey(msg, KeyData)
    End Function
    '#######################################################
    Public Sub PrepareEdit()
        ' Passes False for all four arguments, so editing is turned off while the print toolbar is
        ' in use.
        goPublic.Edit.EnableEdit(False, False, False, False)
    End Sub
    '#######################################################
    Private Sub LoadLanguage()
        ' Each text comes from the language table by numeric id with empty substitution arguments,
        ' and the form caption and print button share one id.
        Me.Text = goPublic.GetLanguageValue(904, "", "", "", "", "", "", "")
        Me.btnPrint.Text = goPublic.GetLanguageValue(904, "", "", "", "", "", "", "")
        Me.btnPrint.Tooltip = goPublic.GetLanguageValue(904, "", "", "", "", "", "", "")
        Me.btnPrintPreview.Tooltip = goPublic.GetLanguageValue(912, "", "", "", "", "", "", "")
        Me.btnAddPage.Tooltip = goPublic.GetLanguageValue(913, "", "", "", "", "", "", "")
        Me.btnRemovePage.Tooltip = goPublic.GetLanguageValue(914, "", "", "", "", "", "", "")
        Me.btnCancel.Text = goPublic.GetLanguageValue(374, "", "", "", "", "", "", "")
        Me.btnCancel.Tooltip = goPublic.GetLanguageValue(374, "", "", "", "", "", "", "")
        Me.chkMoveAll.Text = goPublic.GetLanguageValue(1319, "", "", "", "", "", "", "")
    End Sub
    ''' <summary>
    ''' Rebuilds the list from the print layer and selects SelIndex when it matches a page;
    ''' otherwise it falls back to the first page. For example, SelIndex -1 or 5 with three pages
    ''' selects index 0.
    ''' </summary>
    Private Sub ShowPages(ByVal SelIndex As Integer)
        Me.lstPages.Items.Clear()
        Dim iArea As cArea = Nothing
        Dim SelIndex1 As Integer = 0
        For a As Integer = 0 To PrintDocument.PrintLayer.MapObjects.Count - 1
            iArea = PrintDocument.PrintLayer.MapObjects(a)
            Me.lstPages.Items.Add(iArea)
            If SelIndex = a Then SelIndex1 = a
        Next a
        ' SelIndex1 is never negative, so this test only skips selection when the list is empty.
        If SelIndex1 >= 0 And SelIndex1 < Me.lstPages.Items.Count Then
            Me.lstPages.SelectedIndex = SelIndex1
        End If
        ' Print and preview are available only while at least one page exists.
        If Me.lstPages.Items.Count > 0 Then
            Me.btnPrint.Enabled = True
            Me.btnPrintPreview.Enabled = True
        Else
            Me.btnPrint.Enabled = False
            Me.btnPrintPreview.Enabled = False
        End If
    End Sub
    Private Sub lstPages_DoubleClick(sender As Object, e As EventArgs) Handles lstPages.DoubleClick
        If Me.lstPages.SelectedItem Is Nothing Then Return
        Me.Cursor = Cursors.WaitCursor
        Dim iArea As cArea = Me.lstPages.SelectedItem
        ' The map centre is the midpoint of the page bounds. For example, longitudes 10 to 12 give
        ' 11.
        Dim xc As Double = (iArea.Bounds.Longitude_Min + iArea.Bounds.Longitude_Max) / 2
        Dim yc As Double = (iArea.Bounds.Latitude_Min + iArea.Bounds.Latitude_Max) / 2
        goPublic.CenterMap(100, xc, yc, True)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub lstPages_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstPages.SelectedIndexChanged
        If Me.lstPages.SelectedItem Is Nothing Then Return
        Dim iArea As cArea = Me.lstPages.SelectedItem
        Dim xc As Double = (iArea.Bounds.Longitude_Min + iArea.Bounds.Longitude_Max) / 2
        Dim yc As Double = (iArea.Bounds.Latitude_Min + iArea.Bounds.Latitude_Max) / 2
        ' Selecting a page only draws a marker at its centre and does not move the map, unlike the
        ' double-click.
        goPublic.DrawCross(100, xc, yc)
    End Sub
    '#######################################################
    Private Sub btnAddPage_Click(sender As Object, e As EventArgs) Handles btnAddPage.Click
        frmMain.Cursor = Cursors.WaitCursor
        goPublic.SetInfoText(goPublic.GetLanguageValue(915, "", "", "", "", "", "", ""), False)
        ' AddPage returns the index of the new page, so the rebuilt list selects it.
        Dim SelIndex As Integer = Me.PrintDocument.AddPage()
        Me.ShowPages(SelIndex)
        goPublic.SetInfoText("", False)
        frmMain.Cursor = Cursors.Default
    End Sub
    '#######################################################
    Private Sub btnRemovePage_Click(sender As Object, e As EventArgs) Handles btnRemovePage.Click
        If Me.lstPages.SelectedIndex < 0 Then
            MessageBox.Show(goPublic.GetLanguageValue(917, "", "", "", "", "", "", ""), goPublic.Script + goPublic.GetLanguageValue(918, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        ' A page can be removed only while two or more exist, so the document always keeps at
        ' least one page.
        If Me.lstPages.Items.Count < 2 Then
            MessageBox.Show(goPublic.GetLanguageValue(919, "", "", "", "", "", "", ""), goPublic.Script + goPublic.GetLanguageValue(918, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        '--------------------------------------------------------
        Dim r As DialogResult = MessageBox.Show(goPublic.GetLanguageValue(920, Me.lstPages.SelectedItem.Text, "", "", "", "", "", ""), goPublic.Script + goPublic.GetLanguageValue(918, "", "", "", "", "", "", ""), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
        If r <> Windows.Forms.DialogResult.Yes Then Return
        frmMain.Cursor = Cursors.WaitCursor
        goPublic.SetInfoText(goPublic.GetLanguageValue(916, "", "", "", "", "", "", ""), False)
        PrintDocument.RemovePage(Me.lstPages.SelectedIndex)
        ' The list has not been rebuilt yet, so SelectedIndex still points at the removed page,
        ' and the page before it is selected. Removing the first page passes -1, which ShowPages
        ' turns into index 0.
        Me.ShowPages(Me.lstPages.SelectedIndex - 1)
        goPublic.SetInfoText("", False)
        frmMain.Cursor = Cursors.Default
    End Sub
    '#######################################################
    Private Sub frmPrint_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.LoadLanguage()
        Me.ShowPages(-1)
        '--------------------------------------------------------------------------------------
        Me.Left = 20
        Me.Top = 120
        ' If this changes the check state, it raises CheckedChanged, which copies the value into
        ' PrintDocument.MoveAllPages.
        Me.chkMoveAll.Checked = True
        goPublic.PrintActive = True
    End Sub
    '#############################################################
    Private Sub frmPrintToolbar_Closed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Every close path ends here, including the close after printing, so the document is
        ' disposed exactly when the toolbar goes away.
        PrintDocument.Dispose(True)
        goPublic.PrintActive = False
    End Sub
    '#######################################################
    Private Sub chkMoveAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkMoveAll.CheckedChanged
        ' Guards against the event firing before a document has been assigned.
        If PrintDocument Is Nothing Then Return
        PrintDocument.MoveAllPages = Me.chkMoveAll.Checked
    End Sub
    '#######################################################
    Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
        PrintDocument.Print()
        ' Printing ends the session, and closing then disposes the document.
        Me.Close()
    End Sub
    '#######################################################
    Private Sub btnPrintPreview_Click(sender As Object, e As EventArgs) Handles btnPrintPreview.Click
        ' The preview is owned by this form, which stays open so pages can still be edited.
        PrintDocument.PrintPreview(Me)
    End Sub
    '#######################################################
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' No is the default button here, so pressing Enter does not discard the print session.
        Dim r As DialogResult = MessageBox.Show(goPublic.GetLanguageValue(942, "", "", "", "", "", "", ""), goPublic.Script + goPublic.GetLanguageValue(899, "", "", "", "", "", "", ""), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
        If r = System.Windows.Forms.DialogResult.Yes Then
            Me.Close()
        End If
    End Sub


End Class
