' Shows a dialog for editing the 3D view settings held in VS. Load copies each VS field into a
' control. OK writes the controls back and records an OK result, and FormClosed turns that
' recorded result into the form's DialogResult. Cancel writes nothing back. Dragging in the light
' box writes the light position into VS straight away, so those fields change even when the dialog
' is cancelled.
Imports FlexCell
Imports Zennoza.AppCore.Globals

Public Class frm3DViewSettings
    ''' <summary>
    ''' Must be assigned before the form loads, because Load reads every field from it with no check
    ''' for Nothing.
    ''' </summary>
    Public VS As frm3DView.s3DViewSettings = Nothing

    ''' <summary>
    ''' Starts as Cancel, so closing through the title bar also reports Cancel; only btnOK switches
    ''' it to OK.
    ''' </summary>
    Private m_Result As DialogResult = DialogResult.Cancel

    ''' <summary>
    ''' Captions come from the language table by numeric key; the lights group box and its checkbox
    ''' share key 958.
    ''' </summary>
    Private Sub UpdateControlsLanguage()
        Text = goPublic.GetLanguageValue(395, "", "", "", "", "", "", "")
        btnOK.Text = goPublic.GetLanguageValue(384, "", "", "", "", "", "", "")
        btnCancel.Text = goPublic.GetLanguageValue(374, "", "", "", "", "", "", "")

        gb3DView.Text = goPublic.GetLanguageValue(203, "", "", "", "", "", "", "")
        lbViewAreaCap.Text = goPublic.GetLanguageValue(585, "", "", "", "", "", "", "")
        lbBgndClrCap.Text = goPublic.GetLanguageValue(725, "", "", "", "", "", "", "")
        chkLockAlt.Text = goPublic.GetLanguageValue(957, "", "", "", "", "", "", "")
        chkDrawOnMap.Text = goPublic.GetLanguageValue(1207, "", "", "", "", "", "", "")


        gbLights.Text = goPublic.GetLanguageValue(958, "", "", "", "", "", "", "")
        chkLights.Text = goPublic.GetLanguageValue(958, "", "", "", "", "", "", "")
        rbLightsInView.Text = goPublic.GetLanguageValue(959, "", "", "", "", "", "", "")
        rbLightsFromDirection.Text = goPublic.GetLanguageValue(960, "", "", "", "", "", "", "")


        gbAltStretch.Text = goPublic.GetLanguageValue(961, "", "", "", "", "", "", "")

        gbStartupPosition.Text = goPublic.GetLanguageValue(1173, "", "", "", "", "", "", "")
        rbStartupPositionCenter.Text = goPublic.GetLanguageValue(1174, "", "", "", "", "", "", "")
        rbStartupPositionEdge.Text = goPublic.GetLanguageValue(1175, "", "", "", "", "", "", "")
        rbStartupPositionAir.Text = goPublic.GetLanguageValue(1176, "", "", "", "", "", "", "")
    End Sub

    Private Sub frm3DViewSettings_Load(sender As Object, e As EventArgs) Handles Me.Load
        UpdateControlsLanguage()

        ' The box shows ViewArea divided by 1000, e.g. 2500 shows as 2.5, and btnOK multiplies by
        ' 1000 again; a value outside the box's limits makes the assignment throw.
        numViewArea.Value = CDec(VS.ViewArea / 1000.0)
        lbBgndClr.BackColor = System.Drawing.Color.FromArgb(VS.BackgroundColor)
        chkLockAlt.Checked = VS.LockAltitudeView
        numLockAlt.Value = CDec(VS.LockAltitudeMeters)
        chkDrawOnMap.Checked = VS.DrawOnMap

        chkLights.Checked = VS.LightsOn
        rbLightsInView.Checked = VS.LightsInView
        ' Both buttons are set explicitly so exactly one of them is checked.
        rbLightsFromDirection.Checked = Not (VS.LightsInView)

        trkAltScale.Value = CInt(VS.AltitudeScale)

        ' Any other value leaves all three buttons unchecked, and btnOK then keeps the stored
        ' value because none of its tests match.
        Select Case VS.StartupPosition
            Case 0 : rbStartupPositionCenter.Checked = True
            Case 1 : rbStartupPositionEdge.Checked = True
            Case 2 : rbStartupPositionAir.Checked = True
        End Select

        ' Called directly because setting Checked to a value it already has raises no
        ' CheckedChanged, and the enabled states would otherwise not follow the loaded values.
        chkLockAlt_CheckedChanged(sender, e)
        chkLights_CheckedChanged(sender, e)

        ' Repaints so the marker appears at the stored pixel position.
        picLight.Refresh()

        goPublic.PrepareFixedSizeFormAutoScroll(Me)
    End Sub

    Private Sub frm3DViewSettings_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Me.DialogResult = m_Result
    End Sub

    Private Sub lbBgndClr_Click(sender As Object, e As EventArgs) Handles lbBgndClr.Click
        Dim ColorDialog1 As New ColorDialog()
        ColorDialog1.AllowFullOpen = True
        ColorDialog1.AnyColor = True

        ColorDialog1.Color = lbBgndClr.BackColor

        ColorDialog1.FullOpen = True
        ColorDialog1.ShowHelp = False

        ' The chosen colour only shows on the label until btnOK stores it with ToArgb.
        If ColorDialog1.ShowDialog(goPublic.GetMainForm()) = Windows.Forms.DialogResult.OK Then
            lbBgndClr.BackColor = ColorDialog1.Color
        End If

        ColorDialog1.Dispose()
    End Sub

    Private Sub chkLockAlt_CheckedChanged(sender As Object, e As EventArgs) Handles chkLockAlt.CheckedChanged
        numLockAlt.Enabled = chkLockAlt.Checked
    End Sub

    Private Sub chkLights_CheckedChanged(sender As Object, e As EventArgs) Handles chkLights.CheckedChanged
        rbLightsInView.Enabled = chkLights.Checked
        rbLightsFromDirection.Enabled = chkLights.Checked
        picLight.Enabled = chkLights.Checked
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' Reverses the division in Load, e.g. 2.5 becomes 2500.
        VS.ViewArea = CDbl(numViewArea.Value * 1000)
        VS.BackgroundColor = lbBgndClr.BackColor.ToArgb
        VS.LockAltitudeView = chkLockAlt.Checked
        VS.LockAltitudeMeters = CDbl(numLockAlt.Value)
        VS.DrawOnMap = chkDrawOnMap.Checked

        VS.LightsOn = chkLights.Checked
        VS.LightsInView = rbLightsInView.Checked
        VS.AltitudeScale = trkAltScale.Value

        ' With no button checked, none of the three tests match and StartupPosition keeps its old
        ' value.
        If rbStartupPositionCenter.Checked Then
            VS.StartupPosition = 0
        End If

        If rbStartupPositionEdge.Checked Then
            VS.StartupPosition = 1
        End If

        If rbStartupPositionAir.Checked Then
            VS.StartupPosition = 2
        End If

        m_Result = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        m_Result = DialogResult.Cancel
        Me.Close()
    End Sub

#Region "LightDragging"
    Private Sub picLight_MouseDown(sender As Object, e As MouseEventArgs) Handles picLight.MouseDown
        ' Only the left button places the light; other buttons are ignored.
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
        VS.DirectionLightXpix = e.X
        VS.DirectionLightYpix = e.Y

        ' Clamps the point to 0..Width and 0..Height inclusive, so a drag past the edge, e.g. e.X
        ' = -12, holds the light at the border.
        If VS.DirectionLightXpix < 0 Then VS.DirectionLightXpix = 0
        If VS.DirectionLightYpix < 0 Then VS.DirectionLightYpix = 0
        If VS.DirectionLightXpix > picLight.Width Then VS.DirectionLightXpix = picLight.Width
        If VS.DirectionLightYpix > picLight.Height Then VS.DirectionLightYpix = picLight.Height
        Update3DLightFromPix()

        picLight.Refresh()
    End Sub

    Private Sub picLight_MouseMove(sender As Object, e As MouseEventArgs) Handles picLight.MouseMove
        ' Runs only while the left button is held, which makes this the drag step that follows
        ' MouseDown.
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
        VS.DirectionLightXpix = e.X
        VS.DirectionLightYpix = e.Y

        If VS.DirectionLightXpix < 0 Then VS.DirectionLightXpix = 0
        If VS.DirectionLightYpix < 0 Then VS.DirectionLightYpix = 0
        If VS.DirectionLightXpix > picLight.Width Then VS.DirectionLightXpix = picLight.Width
        If VS.DirectionLightYpix > picLight.Height Then VS.DirectionLightYpix = picLight.Height
        Update3DLightFromPix()

        picLight.Refresh()
    End Sub

    Private Sub picLight_Paint(sender As Object, e As PaintEventArgs) Handles picLight.Paint
        Dim OneSide As Integer = 4
        Dim RectPosX As Integer
        Dim RectPosY As Integer
        ' Centres the 4-pixel marker on the point, e.g. x=35 gives 33. Near the right or bottom
        ' edge it is held inside the box, so x=70 gives 66.
        RectPosX = CInt(VS.DirectionLightXpix - OneSide / 2)
        RectPosY = CInt(VS.DirectionLightYpix - OneSide / 2)

        If RectPosX <= 0 Then RectPosX = 0
        If RectPosY <= 0 Then RectPosY = 0
        If RectPosX >= picLight.Width - OneSide Then RectPosX = picLight.Width - OneSide
        If RectPosY >= picLight.Height - OneSide Then RectPosY = picLight.Height - OneSide

        ' The outline and the fill use the same colour, giving one solid square.
        Dim frameRect As New Rectangle(RectPosX, RectPosY, OneSide, OneSide)
        Dim LinePen As New Pen(Color.Red, 1)
        Dim FillBrush As New SolidBrush(Color.Red)
        e.Graphics.DrawRectangle(LinePen, frameRect)
        e.Graphics.FillRectangle(FillBrush, frameRect)

        ' The pen and brush are made new on every paint, so they are freed here each time.
        LinePen.Dispose()
        FillBrush.Dispose()
    End Sub

    ''' <summary>
    ''' Maps the pixel point to a range of -1..1 about the box centre. For a box 100 wide and 80
    ''' high, x=75 gives LightX = (75-50)*0.02 = 0.5, and y=0 gives LightZ = (40-0)*0.025 = 1.0.
    ''' Points above the centre therefore give a positive Z.
    ''' </summary>
    Private Sub Update3DLightFromPix()
        Dim MidX As Integer = CInt(picLight.Width / 2)
        Dim MidY As Integer = CInt(picLight.Height / 2)

        Dim w As Double = 2 / picLight.Width
        Dim h As Double = 2 / picLight.Height

        VS.LightX = CSng((0 - (MidX - VS.DirectionLightXpix)) * w)
        VS.LightZ = CSng((MidY - VS.DirectionLightYpix) * h)
    End Sub
#End Region

End Class
