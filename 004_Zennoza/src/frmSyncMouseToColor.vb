' A tool window for choosing which colors the map screen's mouse sync follows: a hue range, black
' or white. Load copies goPublic.MapScreen's SyncType and hue bounds into the controls while a
' flag mutes the change handlers; afterwards those handlers write user edits back to MapScreen and
' redraw a hue gradient preview. The pick button sets goPublic.PickColorFromMap, and the public
' ColorPicked classifies a pixel passed in from outside and then ends picking. Closing turns the
' sync off. Window messages and command keys go to frmMain first.
#Region " Imports "

Imports Zennoza.Shared

#End Region ' Imports

Public Class frmSyncMouseToColor

    Public AllowShowAll As Boolean = False
    Public AllowHideAll As Boolean = False
    Public ReceiveMapMessages As Boolean = False
    Public ReceiveDrawMessages As Boolean = False
    Public ReceiveSystemMessages As Boolean = False

    ' ---------------------------------------------------

    Private InitializationDone As Boolean = False

    Public Sub New()

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        ' Double Buffering - to avoid redraw flickering
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)

    End Sub

    ' --------------------------------------------------------------------------------------------------------------
    ' The methods of this form:


    ' React to messages

    <Security.Permissions.PermissionSet(Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Sub WndProc(ByRef m As Message)

        ' Every message goes to frmMain first, and base processing still runs afterwards.
        frmMain.ProcessWindowMessage(Me, m)

        MyBase.WndProc(m)

    End Sub

    ' Redirect Key-Commands to MainForm

    <Security.Permissions.PermissionSet(Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As System.Windows.Forms.Keys) As Boolean

        ' Redirect current shortcuts to mainform if they are not required in current form.
        If frmMain.ProcessKeyborad(Me, msg, keyData) Then Return True

        ' Keys that frmMain does not consume get the default handling.
        Return MyBase.ProcessCmdKey(msg, keyData)

    End Function

    Public Sub PrepareEdit()
        ' Passes False for all four EnableEdit arguments.
        goPublic.Edit.EnableEdit(False, False, False, False)
    End Sub


    ' --------------------------------------------------------------------------------------------------------------

    Private Sub TranslateInterface()

        With goPublic

            ' Captions are looked up by numeric id. Id 253 is also the pick button's idle text
            ' reused by EndPickColorAction, and 254 is its text while picking.
            Me.Text = .GetLanguageValue(245, "", "", "", "", "", "", "")
            lbMinCap.Text = .GetLanguageValue(247, "", "", "", "", "", "", "")
            lbMaxCap.Text = .GetLanguageValue(248, "", "", "", "", "", "", "")
            lbPreviewCap.Text = .GetLanguageValue(249, "", "", "", "", "", "", "")
            rbHue.Text = .GetLanguageValue(250, "", "", "", "", "", "", "")
            rbBlack.Text = .GetLanguageValue(251, "", "", "", "", "", "", "")
            rbWhite.Text = .GetLanguageValue(252, "", "", "", "", "", "", "")
            btnPickColor.Text = .GetLanguageValue(253, "", "", "", "", "", "", "")

        End With

    End Sub

    Private Sub frmSyncMouseToColor_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        TranslateInterface()

        ' The flag is True only while the controls are being filled, so SettingChanged and
        ' rbCheckedChanged skip writing half-loaded values back, for example after numMinH is set
        ' but before numMaxH is.
        InitializationDone = True

        With goPublic.MapScreen

            Select Case .SyncType

                ' SyncType codes are 1 for hue, 2 for black and 3 for white. Any other code
                ' selects the hue button, but MapScreen is left unchanged because the handlers are
                ' muted here.
                Case 1 : rbHue.Checked = True
                Case 2 : rbBlack.Checked = True
                Case 3 : rbWhite.Checked = True
                Case Else
                    rbHue.Checked = True

            End Select

            ' Hue
            numMinH.Value = .SyncHueMin
            numMaxH.Value = .SyncHueMax

        End With

        ' From here on, control changes are stored. The preview is drawn explicitly because the
        ' muted handlers did not draw it.
        InitializationDone = False

        RefreshPreview()

        ' Prevent Screen-Jumping
        goPublic.PrepareFixedSizeFormAutoScroll(Me)

    End Sub

    Private Sub frmSyncMouseToColor_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        frmMain.ChildClosing(sender, e)

        ' Both the MapScreen setting and the global flag are cleared, and any pick in progress is
        ' cancelled.
        goPublic.MapScreen.SyncMouseToColor = False
        goPublic.SyncMouseToColorActive = False

        EndPickColorAction()

        ' Refreshes the property grid so it shows the sync as off.
        If frmMain.fExplorer.Visible And frmMain.fExplorer.tabToolbox.Selected Then frmMain.fExplorer.propMapScreen.Refresh()

        frmMain.SetStatusBarShortcuts()

    End Sub

    Private Sub frmSyncMouseToColor_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed
        goPublic.Settings.SaveFormSettings(Me)
    End Sub

    ' Change Settings
    Private Sub SettingChanged(sender As Object, e As System.EventArgs) Handles numMinH.ValueChanged, numMaxH.ValueChanged

        ' Skipped while Load fills the controls.
        If InitializationDone Then Exit Sub

        Dim h1 As Single = numMinH.Value
        Dim h2 As Single = numMaxH.Value

        ' Bounds are stored in order: min 200 with max 100 is stored as 100 to 200, while the
        ' controls keep showing the reversed values.
        If h1 <= h2 Then
            goPublic.MapScreen.SyncHueMin = h1
            goPublic.MapScreen.SyncHueMax = h2
        Else
            goPublic.MapScreen.SyncHueMin = h2
            goPublic.MapScreen.SyncHueMax = h1
        End If

        RefreshPreview()

    End Sub

    Private Sub rbCheckedChanged(sender As Object, e As System.EventArgs) Handles rbHue.CheckedChanged, rbBlack.CheckedChanged, rbWhite.CheckedChanged

        If InitializationDone Then Exit Sub

        ' CheckedChanged fires for both the unchecked and the newly checked button, and each call
        ' writes the code of whichever button is now checked.
        If rbHue.Checked Then goPublic.MapScreen.SyncType = 1
        If rbBlack.Checked Then goPublic.MapScreen.SyncType = 2
        If rbWhite.Checked Then goPublic.MapScreen.SyncType = 3

    End Sub

    ' Draw preview

    Private Sub RefreshPreview()

        Me.Cursor = Cursors.WaitCursor

        Dim h1 As Single = goPublic.MapScreen.SyncHueMin
        Dim h2 As Single = goPublic.MapScreen.SyncHueMax
        Dim s As Single = 1
        Dim l As Single = 0.5

        ' Releases the previous bitmap before a new one replaces it.
        If lbPreview.Image IsNot Nothing Then lbPreview.Image.Dispose()

        Dim Width As Int32 = lbPreview.ClientSize.Width
        Dim Height As Int32 = lbPreview.ClientSize.Height

        Dim bmpColor As New Bitmap(Width, Height, System.Drawing.Imaging.PixelFormat.Format32bppPArgb)
        Dim gColor As Graphics = Graphics.FromImage(bmpColor)
        gColor.Clear(Color.Transparent)

        ' Draw color

        Dim ColorX As Single = 0

        ' Draws one vertical line per column, with hue interpolated linearly at full saturation
        ' and 0.5 lightness. With hue 0 to 120 and Width 240, column 120 gets hue 60.
        For x As Int32 = 0 To Width

            ColorX = h1 + (h2 - h1) * (x / Width)

            Dim pnColor As New Pen(goPublic.ColorFromAhsb(255, ColorX, s, l), 1)
            gColor.DrawLine(pnColor, x, 0, x, Height)
            pnColor.Dispose()

        Next

        gColor.Dispose()

        ' The label keeps this bitmap until the next refresh disposes it.
        lbPreview.Image = bmpColor
        Me.Cursor = Cursors.Default

    End Sub

    ' Color Picker

    Private Sub btnPickColor_Click(sender As Object, e As System.EventArgs) Handles btnPickColor.Click

        ' The button stays disabled until EndPickColorAction re-enables it.
        btnPickColor.Enabled = False
        btnPickColor.Text = goPublic.GetLanguageValue(254, "", "", "", "", "", "", "")
        goPublic.PickColorFromMap = True
        frmMain.SetMapScreenMouseCursor()

    End Sub

    Public Sub ColorPicked(pix As Pixel32)

        ' A pixel with brightness below 0.2 counts as black. Brightness above 0.8 with saturation
        ' below 0.2 counts as white. Anything else sets both hue bounds to the pixel's hue, so the
        ' ValueChanged handlers store a one-hue range and redraw. Setting Checked also makes
        ' rbCheckedChanged store SyncType.
        If pix.GetBrightness < 0.2 Then
            rbBlack.Checked = True
        Else
            If pix.GetBrightness > 0.8 And pix.GetSaturation < 0.2 Then
                rbWhite.Checked = True
            Else
                rbHue.Checked = True
                numMinH.Value = pix.GetHue
                numMaxH.Value = pix.GetHue
            End If
        End If

        EndPickColorAction()

    End Sub

    ''' <summary>
    ''' Shared by ColorPicked and FormClosing. It restores the idle button state and refreshes the
    ''' map cursor so it no longer shows picking.
    ''' </summary>
    Public Sub EndPickColorAction()
        goPublic.PickColorFromMap = False
        btnPickColor.Text = goPublic.GetLanguageValue(253, "", "", "", "", "", "", "")
        btnPickColor.Enabled = True
        lbColor.BackColor = Color.Transparent
        frmMain.SetMapScreenMouseCursor()
    End Sub

End Class
