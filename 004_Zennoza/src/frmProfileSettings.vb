''' <summary>
''' Dialog for editing the X and Y axis ranges of the profile settings held in PS. On load, the
''' values in PS fill the controls. OK checks that each axis start is below its end, then writes the
''' controls back into PS and closes with OK. Cancel, or closing the window any other way, leaves PS
''' untouched and returns Cancel. MyDialogResult holds the chosen result until FormClosed applies
''' it.
''' </summary>
Public Class frmProfileSettings

    Public PS As New frmProfile.sProfileSettings
    ''' <summary>
    ''' Starts as Cancel, so any close that does not go through a successful OK reports Cancel.
    ''' </summary>
    Dim MyDialogResult As DialogResult = Windows.Forms.DialogResult.Cancel

    Private Sub InitForm()
        Me.Text = GetLanguageValue(844)
        Me.btnOK.Text = GetLanguageValue(384)
        Me.btnCancel.Text = GetLanguageValue(374)
        Me.gbXaxis.Text = GetLanguageValue(845)
        Me.chkDynamicX.Text = GetLanguageValue(846)
        Me.lbStartX.Text = GetLanguageValue(847)
        Me.lbEndX.Text = GetLanguageValue(848)
        Me.lbStepX.Text = GetLanguageValue(849)
        Me.gbYaxis.Text = GetLanguageValue(850)
        Me.chkDynamicY.Text = GetLanguageValue(846)
        Me.lbStartY.Text = GetLanguageValue(847)
        Me.lbEndY.Text = GetLanguageValue(848)
        Me.lbStepY.Text = GetLanguageValue(849)
    End Sub

    Private Sub frmProfileSettings_Load(sender As Object, e As EventArgs) Handles Me.Load
        InitForm()
        chkDynamicX.Checked = PS.DynamicX
        ' NumericUpDown throws if a value from PS lies outside the control's Minimum or Maximum.
        numStartX.Value = PS.StartX
        numEndX.Value = PS.EndX
        numStepX.Value = PS.StepX

        chkDynamicY.Checked = PS.DynamicY
        numStartY.Value = PS.StartY
        numEndY.Value = PS.EndY
        numStepY.Value = PS.StepY

        ' Called directly with Nothing arguments to set which start and end boxes are enabled from
        ' the loaded check boxes. The handler ignores its arguments.
        chkDynamicX_CheckedChanged(Nothing, Nothing)
        PrepareFixedSizeFormAutoScroll(Me)
    End Sub

    Private Sub frmProfileSettings_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Me.DialogResult = MyDialogResult
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' Equal values also fail, for example start 5 and end 5. Nothing in PS is written unless
        ' both axes pass, and step values are not checked.
        If (numStartX.Value >= numEndX.Value) Then
            MessageBox.Show(GetLanguageValue(851), Script.ProgramName + GetLanguageValue(852), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        If (numStartY.Value >= numEndY.Value) Then
            MessageBox.Show(GetLanguageValue(851), Script.ProgramName + GetLanguageValue(852), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        PS.DynamicX = chkDynamicX.Checked
        PS.StartX = numStartX.Value
        PS.EndX = numEndX.Value
        PS.StepX = numStepX.Value

        PS.DynamicY = chkDynamicY.Checked
        PS.StartY = numStartY.Value
        PS.EndY = numEndY.Value
        PS.StepY = numStepY.Value

        MyDialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        MyDialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Both check boxes share this handler, so either change recomputes both axes. Step boxes stay
    ''' enabled, and disabled values are still saved on OK.
    ''' </summary>
    Private Sub chkDynamicX_CheckedChanged(sender As Object, e As EventArgs) Handles chkDynamicX.CheckedChanged, chkDynamicY.CheckedChanged
        numStartX.Enabled = Not chkDynamicX.Checked
        numEndX.Enabled = Not chkDynamicX.Checked
        numStartY.Enabled = Not chkDynamicY.Checked
        numEndY.Enabled = Not chkDynamicY.Checked
    End Sub

End Class
