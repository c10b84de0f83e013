' Part of the advanced print window that handles the window messages, keystrokes and interface
' notifications sent to it, and fills its captions from the language table. WndProc and
' ProcessCmdKey pass input to the main form first. MapMessage lets a click on the page layer
' select the matching entry in the page list; on a later action with the left button it focuses
' that list. SystemMessage reloads the map list when the map changes, and on project close it
' warns about pages still present. The constructor sets double-buffered painting before the
' designer builds the controls.
Imports DravaRex

Partial Public Class frmAdvancedPrint
    Inherits System.Windows.Forms.Form

    Public AllowShowAll As Boolean = True
    Public AllowHideAll As Boolean = True

    ''' <summary>
    ''' Public switches that start with map and system messages accepted and drawing messages
    ''' refused.
    ''' </summary>
    Public ReceiveMapMessages As Boolean = True
    Public ReceiveDrawMessages As Boolean = False
    Public ReceiveSystemMessages As Boolean = True

    ''' <summary>
    ''' The page layer holds the page frames as cArea objects; MapMessage reads it without a null
    ''' check, so it must be set before any left-button action 1 arrives.
    ''' </summary>
    Private myMap As cGroup = Nothing
    Private myPageLayer As cLayer = Nothing
    Private m_ProjectID As Integer = 0

    Private CurrentlyEditedPages As ArrayList = Nothing
    Private CurrentlyEditedPagesCount As Integer = 0
    Private LastSelectedPageNumber As Integer = 0
    Private CurrentPageCount As Integer = 0
    Private State_IsLockPagesChecked As Boolean = False
    Private State_MapUTMX As Single = 0
    Private State_MapUTMY As Single = 0
    Private State_MapWidth As Single = 0
    Private State_MapHeight As Single = 0
    Private State_MapMarginLeft As Single = 0
    Private State_MapMarginTop As Single = 0
    Private State_MapMarginRight As Single = 0
    Private State_MapMarginBottom As Single = 0
    Private State_HeaderLeft As Single = 0
    Private State_HeaderTop As Single = 0
    Private State_MapScale As Double = 0
    Private State_MapScaleInit As Double = 0
    Private State_FirstPageNumber As Integer = 0

    Private CurrentlyEditedPagesLastLeft As ArrayList = Nothing
    ''' <summary>
    ''' Set by MapMessage when action 1 hits a page frame, and read by action 3. Action 3 does not
    ''' clear it; the next action 1 does.
    ''' </summary>
    Private IsFrameLineMovingActive As Boolean = False
    ''' <summary>
    ''' Raised only while MapMessage changes the lstPages selection from code, and lowered right
    ''' after.
    ''' </summary>
    Private SuppressListBoxEventsPages As Boolean = False

    Public Sub New()

        ' These styles give double-buffered, owner-drawn painting with the erase step folded into
        ' WM_PAINT. They are set before InitializeComponent so they apply before any control is
        ' created.
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)

        InitializeComponent()

        ' Runs after InitializeComponent because the tab pages exist only once it has built them;
        ' each tab is painted in the system Control colour.
        tabGeneral.BackColor = Color.FromKnownColor(KnownColor.Control)
        tabTitlePage.BackColor = Color.FromKnownColor(KnownColor.Control)
        tabHeaderFooter.BackColor = Color.FromKnownColor(KnownColor.Control)
        tabPages.BackColor = Color.FromKnownColor(KnownColor.Control)

    End Sub

#Region "WndProc functions"
    <System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Each message goes to the main form's shared handler first and then to the base window
        ' procedure, so default handling still runs.
        My.Forms.frmMain.ProcessWindowMessage(Me, m)
        MyBase.WndProc(m)
    End Sub

    <System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal KeyData As System.Windows.Forms.Keys) As Boolean
        ' Keystrokes are passed to the main form's keyboard handler; nothing is assigned to the
        ' return value.
        My.Forms.frmMain.ProcessKeyborad(Me, msg, KeyData)
    End Function
#End Region

#Region "Functions to process Zennoza interface messages"

    ''' <summary>
    ''' MouseInfo supplies local map coordinates for the hit test, and the settings supply a pixel
    ''' tolerance. The g argument is not used here.
    ''' </summary>
    Public Sub MapMessage(ByVal MouseAction As Integer, ByVal MouseButton As Windows.Forms.MouseButtons, ByVal MouseInfo As DravaRex.MouseInfo, ByVal g As Graphics)

        ' On action 1 with the left button, the drag flag is cleared first. It is set again only
        ' if a frame is hit, so a click on empty space leaves it False.
        If MouseAction = 1 And MouseButton = Windows.Forms.MouseButtons.Left Then

            'Reset first
            IsFrameLineMovingActive = False

            Dim lLine As cArea = Nothing
            ' Each object is treated as a cArea, and only visible and detectable frames are
            ' tested. Exit For stops at the first hit in layer order, so when frames overlap the
            ' lowest index wins. For example, if frames 0 and 2 both contain the point, frame 0 is
            ' selected.
            For i As Integer = 0 To myPageLayer.MapObjects.Count - 1
                lLine = myPageLayer.MapObjects(i)
                If lLine.Visible = True And lLine.Detectable = True Then
                    If lLine.IsOnPosition(MouseInfo.LocalX, MouseInfo.LocalY, goPublic.Settings.MouseMoveSensitivityPix, True) = True Then

                        ' The list is cleared and then set to the hit frame so that only that page
                        ' is selected; the suppression flag brackets this change made from code.
                        SuppressListBoxEventsPages = True
                        lstPages.SelectedItems.Clear()
                        lstPages.SelectedItem = lLine
                        lstPages.Refresh()
                        SuppressListBoxEventsPages = False

                        IsFrameLineMovingActive = True

                        Exit For
                    End If
                End If
            Next
        End If

        ' Action 3 acts only if the last action 1 hit a frame. The focus and refresh bring the
        ' page list forward so it shows the selection made earlier.
        If MouseAction = 3 And MouseButton = Windows.Forms.MouseButtons.Left And IsFrameLineMovingActive = True Then

            lstPages.Focus()
            lstPages.Refresh()

        End If

    End Sub

    Public Function IsDrawingActive() As Boolean

    End Function

    Public Sub SystemMessage(ByVal MsgType As String, Optional ByVal ValueString As String = "", Optional ByVal ValueObject As Object = Nothing)

        ' Message types other than the two handled here are ignored. ValueString and ValueObject
        ' are not read.
        Select Case MsgType
            Case SystemMessages.MapChanged
                PopulateLoadedMaps()
            Case SystemMessages.ProjectClosing

                ' The warning appears only when a page layer exists and holds at least one object;
                ' after it is dismissed, DrawPageAsRectangle(True, True) is called.
                If myPageLayer IsNot Nothing Then
                    If myPageLayer.MapObjects.Count > 0 Then
                        MessageBox.Show(goPublic.GetLanguageValue(1695), goPublic.Script + goPublic.GetLanguageValue(1639), MessageBoxButtons.OK, MessageBoxIcon.Warning)

                        DrawPageAsRectangle(True, True)
                    End If
                End If

        End Select

    End Sub

    Public Sub PrepareEdit()

        'Disable edit
        goPublic.Edit.EnableEdit(False, False, False, False)

    End Sub

#End Region

    Private Sub LanguageRefresh()

        ' The window title comes from entry 1638 with its last argument passed as an empty string.
        ' Every "&&" is removed before the title is trimmed.
        Text = goPublic.GetLanguageValue(1638, , , , , , "").Replace("&&", "").Trim

        ' Each caption and tooltip is looked up by its numeric language ID. Some IDs are shared,
        ' such as 1673 for all four enable checkboxes and 1664 or 1665 for the left and top
        ' labels, so changing one entry renames all of them.
        btnOpenPrintScript.Text = goPublic.GetLanguageValue(44)
        btnOpenPrintScript.Tooltip = goPublic.GetLanguageValue(1648)

        btnSavePrintScript.Text = goPublic.GetLanguageValue(797)
        btnSavePrintScript.Tooltip = goPublic.GetLanguageValue(1649)

        btnAddToProjectContent.Text = goPublic.GetLanguageValue(1696)

        btnGeneratePages.Text = goPublic.GetLanguageValue(1650)
        btnGeneratePages.Tooltip = goPublic.GetLanguageValue(1651)

        btnClearPages.Text = goPublic.GetLanguageValue(1652)
        btnClearPages.Tooltip = goPublic.GetLanguageValue(1653)

        btnPrintPreview.Text = goPublic.GetLanguageValue(1654)
        btnPrintPreview.Tooltip = goPublic.GetLanguageValue(1655)

        btnPrint.Text = goPublic.GetLanguageValue(904)
        btnPrint.Tooltip = goPublic.GetLanguageValue(1656)

        tabGeneral.Text = goPublic.GetLanguageValue(753)
        tabTitlePage.Text = goPublic.GetLanguageValue(1323)
        tabHeaderFooter.Text = goPublic.GetLanguageValue(1315)
        tabPages.Text = goPublic.GetLanguageValue(1659)

        gbPrinterSetup.Text = goPublic.GetLanguageValue(1660)
        btnPrinterSetup.Text = goPublic.GetLanguageValue(884)
        gbPageSetup.Text = goPublic.GetLanguageValue(1661)
        btnPageSetup.Text = goPublic.GetLanguageValue(884)

        gbPosition.Text = goPublic.GetLanguageValue(1739)
        lbPositionLeft.Text = goPublic.GetLanguageValue(1664)
        lbPositionTop.Text = goPublic.GetLanguageValue(1665)
        gbMapSetup.Text = goPublic.GetLanguageValue(1662)
        lbMapScale.Text = goPublic.GetLanguageValue(1663)
        lbMapWidth.Text = goPublic.GetLanguageValue(1666)
        lbMapHeight.Text = goPublic.GetLanguageValue(1667)
        chkMapSharpenLevel.Text = goPublic.GetLanguageValue(1668)
        chkReliefShadingIntensity.Text = goPublic.GetLanguageValue(1669)
        chkMapBrightness.Text = goPublic.GetLanguageValue(121)
        chkMapRuler.Text = goPublic.GetLanguageValue(1670)
        chkMapGrid.Text = goPublic.GetLanguageValue(1537)
        lbInfo1.Text = goPublic.GetLanguageValue(1671)
        gbMapOverlapSetup.Text = goPublic.GetLanguageValue(1672)
        chkMapOverlapEnabled.Text = goPublic.GetLanguageValue(1673)
        lbMapOverlapLeft.Text = goPublic.GetLanguageValue(1664)
        lbMapOverlapRight.Text = goPublic.GetLanguageValue(1674)
        lbMapOverlapTop.Text = goPublic.GetLanguageValue(1665)
        lbMapOverlapBottom.Text = goPublic.GetLanguageValue(1675)
        lbMapOverlapColor.Text = goPublic.GetLanguageValue(1676)
        chkMapOverlapBW.Text = goPublic.GetLanguageValue(1715)
        lbMapOverlapOpacity.Text = goPublic.GetLanguageValue(1677)
        gbMiscPrintOptions.Text = goPublic.GetLanguageValue(1678)
        chkPrintMapCornerCoordinates.Text = goPublic.GetLanguageValue(894)
        chkPrintPunchMarks.Text = goPublic.GetLanguageValue(893)
        chkPrintPageNumber.Text = goPublic.GetLanguageValue(1679)
        chkPrintMapScale.Text = goPublic.GetLanguageValue(1740)

        gbMap.Text = goPublic.GetLanguageValue(888)
        gbTitlePage.Text = goPublic.GetLanguageValue(1323)
        chkTitlePageEnabled.Text = goPublic.GetLanguageValue(1673)
        btnTitlePageSelectFont.Text = goPublic.GetLanguageValue(1318)
        gbHeader.Text = goPublic.GetLanguageValue(1316)
        chkHeaderEnabled.Text = goPublic.GetLanguageValue(1673)
        lbHeaderLeft.Text = goPublic.GetLanguageValue(1664)
        lbHeaderTop.Text = goPublic.GetLanguageValue(1665)
        gbFooter.Text = goPublic.GetLanguageValue(1317)
        chkFooterEnabled.Text = goPublic.GetLanguageValue(1673)
        lbFooterLeft.Text = goPublic.GetLanguageValue(1664)
        lbFooterTop.Text = goPublic.GetLanguageValue(1665)
        gbSource.Text = goPublic.GetLanguageValue(1680)
        rbSourceEmpty.Text = goPublic.GetLanguageValue(1681)
        rbSourceSelection.Text = goPublic.GetLanguageValue(1682)
        chkPagesFromBounds.Text = goPublic.GetLanguageValue(1683)
        gbPages.Text = goPublic.GetLanguageValue(1659)
        chkMoveAllPages.Text = goPublic.GetLanguageValue(1319)
        chkLockMovePages.Text = goPublic.GetLanguageValue(1747)

        ' The page list buttons are captioned last; no tooltips are set for them.
        btnPagesInsert.Text = goPublic.GetLanguageValue(1684)
        btnPagesRemove.Text = goPublic.GetLanguageValue(1685)
        btnPagesMoveUp.Text = goPublic.GetLanguageValue(1686)
        btnPagesMoveDown.Text = goPublic.GetLanguageValue(1687)

    End Sub

End Class
