''' <summary>
''' Activation dialog that collects an email, password, friendly name and optional key, passes them
''' to Script.Activate, and on success closes itself and calls MainScript.LoadQuoScript. Script
''' starts as Nothing, so the caller must assign it before OK is clicked, because the OK handler
''' calls it directly. On load, the form disables its inputs if MTP_is_running returns True.
''' Clicking the manual-activation link sets DialogResult to Ignore, which the caller can check.
''' </summary>
Public Class frmActivation
    Public Script As cScript = Nothing

    Private Sub SetLanguage()
        Me.Text = MainScript.translate(1019)
        btnOK.Text = MainScript.translate(384)
        btnCancel.Text = MainScript.translate(374)
        lbInfo1.Text = MainScript.translate(1020)
        lbEmail.Text = MainScript.translate(1021)
        lbPassword.Text = MainScript.translate(1022)
        chkActivationCode.Text = MainScript.translate(1023)
        lbInfo2.Text = MainScript.translate(1025)
        linkManualAct.Text = MainScript.translate(1213)
    End Sub

    Private Sub FormLoad(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        SetLanguage()

        ' If MTP_is_running is True, the inputs and link are disabled, but Cancel stays usable so
        ' the dialog can still be closed.
        If MainScript.MTP_is_running() = True Then
            lbInfo1.Text = MainScript.translate(1762)
            lbInfo1.TextAlign = ContentAlignment.MiddleCenter
            txtEmail.Enabled = False
            txtPassword.Enabled = False
            chkActivationCode.Enabled = False
            linkManualAct.Enabled = False
        End If
        MainScript.frmDarkForm(Me)
    End Sub

    Private Sub frmActivation_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            ' Escape goes through the Cancel handler, so it does nothing while Cancel is disabled
            ' during an activation attempt.
            btnCancel_Click(sender, e)
        End If
    End Sub

    Private Sub txtLoader_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEmail.TextChanged, txtPassword.TextChanged, txtFriendlyName.TextChanged
        ' OK is enabled only when email and friendly name are non-blank and the trimmed password
        ' has at least four characters, so " abc " (three after trimming) keeps OK disabled. The
        ' key is not checked, so it is optional.
        If Trim(txtEmail.Text) <> "" And Trim(txtPassword.Text) <> "" And Trim(txtPassword.Text).Length > 3 And Trim(txtFriendlyName.Text) <> "" Then
            btnOK.Enabled = True
        Else
            btnOK.Enabled = False
        End If
    End Sub

    Private Sub chkActivationCode_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkActivationCode.CheckedChanged
        ' Only the editability of txtKey is toggled. Whatever text it holds is still passed to
        ' Activate.
        txtKey.Enabled = chkActivationCode.Checked
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' For manual activation, choosing Cancel on the warning closes the form without
        ' activating. Choosing OK continues.
        If Script.GetActIsManual() = True Then
            If MessageBox.Show(MainScript.translate(1350) & Environment.NewLine & _
                        MainScript.translate(1351) & Environment.NewLine & _
                        MainScript.translate(1133) & Environment.NewLine & _
                        MainScript.translate(1132), _
                        "Activation", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Cancel Then
                MessageBox.Show(MainScript.translate(1352), "Activation", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
                Exit Sub
            End If
        End If
        If txtFriendlyName.Text = "" Then
            MessageBox.Show(MainScript.translate(1023), "Activation", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        Else
            ' Controls stay disabled while Activate runs, so Cancel, Escape and the link have no
            ' effect until it returns.
            btnOK.Enabled = False
            btnCancel.Enabled = False
            linkManualAct.Enabled = False
            If Script.Activate(txtEmail.Text, txtPassword.Text, txtFriendlyName.Text, txtKey.Text, "", False) = True Then
                MessageBox.Show(MainScript.translate(1330), Script.Name + MainScript.translate(1143), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
                MainScript.LoadQuoScript()
            End If
            ' Controls are re-enabled after a failed attempt so the user can try again.
            btnOK.Enabled = True
            btnCancel.Enabled = True
            linkManualAct.Enabled = True
        End If
    End Sub


    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        If btnCancel.Enabled = True Then
            Me.Close()
        End If
    End Sub

    Private Sub linkManualAct_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkManualAct.LinkClicked
        If linkManualAct.Enabled = True Then
            ' A modally shown form closes when DialogResult is set, and Ignore marks the manual
            ' route for the caller.
            Me.DialogResult = System.Windows.Forms.DialogResult.Ignore
        End If
    End Sub

End Class
