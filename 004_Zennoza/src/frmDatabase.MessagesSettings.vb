' Holds the database form's startup styling, its message and key forwarding, its reaction to map
' mouse events, its localisation and its layout persistence. Window messages and command keys go
' to frmMain first, and only then to the base form. Map clicks and hover drawing do anything only
' while bDrawing is set. LoadSettings reads the two extra layout values by position, so it relies
' on SaveSettings adding them in the same order: the collapse flag first, then the splitter
' distance.
Imports System.Data.SQLite
Imports System.Security.Permissions
Imports Crownwood.DotNetMagic.Common
Imports Crownwood.DotNetMagic.Menus
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D

Partial Public Class frmDatabase
    Inherits System.Windows.Forms.Form

    'main database file
    Private cnMainDatabase As SQLiteConnection = Nothing
    ''' <summary>
    ''' Gates both map click handling and hover drawing in MapMessage, and is reported by
    ''' IsDrawingActive.
    ''' </summary>
    Private bDrawing As Boolean = False
    Private curFullName As String = ""
    Private curFromPoint As Integer = -1
    Private curDragGroup As cGroup = Nothing
    Private curDragLayer As cLayer = Nothing
    Private curDragWpts As cWpts = Nothing
    Private bWholeGroupDragging As Boolean = False

    Public AllowShowAll As Boolean = True
    Public AllowHideAll As Boolean = True
    Public ReceiveMapMessages As Boolean = True
    Public ReceiveDrawMessages As Boolean = False
    Public ReceiveSystemMessages As Boolean = True

    Dim mySetting As New cGridSettings

    Dim bClickEventDisabled As Boolean = False


    Dim ImportMenu As PopupMenu = Nothing

    Dim bUpdating As Boolean = False
    Dim sValue1 As String = ""
    Dim sValue2 As String = ""
    Dim sValue3 As String = ""

    Public Sub New()
        ' Double buffering with all painting done in WM_PAINT reduces flicker when the form
        ' redraws.
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)

        InitializeComponent()

        ' Both row styles use the same 8-point regular font, so alternating grid rows differ only
        ' in background colour (white versus AliceBlue).
        Dim aCellStyle As New DataGridViewCellStyle
        aCellStyle.BackColor = Color.White
        aCellStyle.Font = New Font("", 8.0F, FontStyle.Regular)
        GridData.DefaultCellStyle = aCellStyle

        Dim aAltCellStyle As New DataGridViewCellStyle
        aAltCellStyle.BackColor = Color.AliceBlue
        aAltCellStyle.Font = New Font("", 8.0F, FontStyle.Regular)
        GridData.AlternatingRowsDefaultCellStyle = aAltCellStyle
    End Sub

    <PermissionSet(SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' The main form sees every message first, and the message then always reaches the base
        ' handler as well.
        frmMain.ProcessWindowMessage(Me, m)
        MyBase.WndProc(m)
    End Sub

    <PermissionSet(SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal KeyData As System.Windows.Forms.Keys) As Boolean
        ' When frmMain reports the key as handled, True is returned and the form's own shortcut
        ' processing is skipped.
        If frmMain.ProcessKeyborad(Me, msg, KeyData) Then Return True
        Return MyBase.ProcessCmdKey(msg, KeyData)
    End Function

    ''' <summary>
    ''' Action 1 with the left button processes a map click, action 2 draws text 10 pixels right of
    ''' and 5 pixels above the pointer, and action 3 does nothing. Actions 1 and 2 act only while
    ''' drawing is active.
    ''' </summary>
    Public Sub MapMessage(ByVal MouseAction As Integer, ByVal MouseButton As System.Windows.Forms.MouseButtons, ByVal MouseInfo As DravaRex.MouseInfo, ByVal g As Graphics)
        Select Case MouseAction
            Case 1
                If MouseButton = System.Windows.Forms.MouseButtons.Left Then
                    If bDrawing Then ProcessMapClick(MouseInfo)
                End If
            Case 2
                If bDrawing Then
                    g.DrawString("", goPublic.FontRegular, Brushes.Black, MouseInfo.OrgXpix + 10, MouseInfo.OrgYpix - 5)
                End If
            Case 3
        End Select
    End Sub

    Public Function IsDrawingActive() As Boolean
        Return bDrawing
    End Function

    ''' <summary>
    ''' For one message type the integer in ValueObject picks the inner case; CInt of Nothing gives
    ''' 0, which matches no inner case.
    ''' </summary>
    Public Sub SystemMessage(ByVal MsgType As String, Optional ByVal ValueString As String = "", Optional ByVal ValueObject As Object = Nothing)
        Select Case MsgType
            Case ""
            Case ""
            Case ""
                Select Case CInt(ValueObject)
                    Case 1
                    Case 2
                    Case 3
                    Case 4
                    Case 5
                End Select
        End Select
    End Sub

    Public Sub PrepareEdit()
        ' Turns off all four edit options of the shared editor for this form.
        goPublic.Edit.EnableEdit(False, False, False, False)
    End Sub

    Private Sub changeLang()
        ' Each of these buttons takes its caption and tooltip from the same language entry, while
        ' the later buttons get only a caption or only a tooltip.
        btnNew.Text = goPublic.getLanguageValue(963)
        btnNew.Tooltip = goPublic.getLanguageValue(963)
        btnFind.Text = goPublic.getLanguageValue(979)
        btnFind.Tooltip = goPublic.getLanguageValue(979)
        btnGoto.Text = goPublic.getLanguageValue(964)
        btnGoto.Tooltip = goPublic.getLanguageValue(964)
        btnSearch.Text = goPublic.getLanguageValue(965)
        btnSearch.Tooltip = goPublic.getLanguageValue(965)


        btnExport.Text = goPublic.getLanguageValue(13)
        btnInfo.Tooltip = goPublic.getLanguageValue(1164)

        btnSave.Tooltip = goPublic.getLanguageValue(797)
        btnPrintPreview.Tooltip = goPublic.getLanguageValue(798)
        btnPrint.Tooltip = goPublic.getLanguageValue(799)

    End Sub

    Private Sub LoadSettings()
        Dim iLeft, iTop, iWidth, iHeight As Integer

        ' With no saved bounds the form keeps its designer size and is placed at 100,100.
        If goPublic.Settings.LoadFormSettings(Me, iLeft, iTop, iWidth, iHeight) Then
            Me.Left = iLeft
            Me.Top = iTop
            Me.Width = iWidth
            Me.Height = iHeight
        Else
            Me.Left = 100
            Me.Top = 100
        End If


        Dim aSetting As New cSettings.sSetting
        Dim aSettings As New ArrayList

        ' Without extended settings the split layout keeps its designer values; otherwise item 0
        ' is the collapse flag and item 1 is the splitter distance.
        If goPublic.Settings.LoadFormSettingsEx(Me.Name, aSettings) = False Then Exit Sub
        aSetting = aSettings.Item(0)
        ' The stored "True" or "False" text is converted implicitly to Boolean; Val gives 0 for
        ' non-numeric distance text.
        splitMain.Panel2Collapsed = aSetting.Value
        aSetting = aSettings.Item(1)
        splitMain.SplitterDistance = Val(aSetting.Value)

        ' The Info button shows as pushed exactly when the second panel is visible.
        btnInfo.Pushed = Not splitMain.Panel2Collapsed

    End Sub
    Private Sub SaveSettings()
        goPublic.Settings.SaveFormSettings(Me)

        'save other settings
        Dim aSetting As New cSettings.sSetting
        Dim aSettings As New ArrayList

        ' The "InfoVisible" entry stores the collapsed state, and it must be added first because
        ' LoadSettings reads it as item 0.
        aSetting.Name = "InfoVisible"
        aSetting.Value = splitMain.Panel2Collapsed.ToString
        aSettings.Add(aSetting)

        aSetting.Name = "SplitterDistance"
        aSetting.Value = splitMain.SplitterDistance.ToString
        aSettings.Add(aSetting)

        goPublic.Settings.SaveFormSettingsEx(Me.Name, aSettings)

    End Sub

End Class
