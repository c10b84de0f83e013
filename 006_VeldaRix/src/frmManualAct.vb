''' <summary>
''' Runs manual activation for the current script in one of two ways: writing an activation request
''' file chosen in a save dialog, or importing an .act or .sub file chosen in an open dialog. Both
''' handlers pass the chosen file to Script. While the work runs they disable both buttons, show a
''' busy status and set the wait cursor on this form and on the main window, then restore all of
''' these. Success sets Status and DialogResult OK, which closes the modal form. Failure shows an
''' error box and leaves the form open for another try.
''' </summary>
Public Class frmManualAct

#Region " Declarations "

    ''' <summary>
    ''' Must be assigned before the form loads, because Load and both button handlers call into it.
    ''' </summary>
    Public Script As cScript = Nothing
    ''' <summary>
    ''' Holds the request file path chosen in btnCreate_Click, so the caller can read it after the
    ''' form closes.
    ''' </summary>
    Public Path As String = ""
    ''' <summary>
    ''' Result code for the caller: 0 means nothing done, 1 means a request file was created, 2
    ''' means an activation file was imported.
    ''' </summary>
    Public Status As Integer = 0

#End Region


    '*****************************************************************************
    '*****************************************************************************
    '*****************************************************************************
    '*****************************************************************************
    '*****************************************************************************

    Private Sub frmManualAct_Load(ByVal Sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Text = gMain.LNG(1214)
        lbInfo1.Text = gMain.LNG(1215, Script.SupportEmail())
        btnCreate.Text = gMain.LNG(1216)
        lbInfo2.Text = gMain.LNG(1220, gMain.Registration.OrderId)
        btnImportAct.Text = gMain.LNG(1221)

        ' Reset on each load so a reused form instance does not report an earlier outcome.
        Status = 0
        Path = ""

    End Sub

    Private Sub frmManualAct_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    '*****************************************************************************
    '*****************************************************************************
    '*****************************************************************************
    '*****************************************************************************
    '*****************************************************************************

    Private Sub btnCreate_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles btnCreate.Click
        Dim result As Boolean = False
        Dim dlgSave As SaveFileDialog = New SaveFileDialog
        dlgSave.Title = gMain.LNG(1216)
        dlgSave.Filter = gMain.LNG(1217, gMain.Registration.OrderId)
        ' Suggests a default file name built from the script's cleaned name with the .act
        ' extension.
        dlgSave.FileName = Script.CleanName() & ".act"
        dlgSave.RestoreDirectory = True
        If dlgSave.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.Cursor = Cursors.WaitCursor
            gMain.SetCursor(Cursors.WaitCursor)
            gMain.StatusBusy(gMain.LNG(1225))
            btnCreate.Enabled = False
            btnImportAct.Enabled = False
            ' Repaints so the disabled buttons and busy status show before CreateActReq blocks the
            ' UI thread.
            gMain.RefreshUI()
            ' Stored before the call, so Path keeps the chosen file even when creation fails.
            Path = dlgSave.FileName
            result = Script.CreateActReq(Path)
            dlgSave.Dispose()
            btnCreate.Enabled = True
            btnImportAct.Enabled = True
            gMain.StatusBusy("", True)
            gMain.SetCursor(Cursors.Default)
            Me.Cursor = Cursors.Default
        Else
            dlgSave.Dispose()
            ' Cancelling the dialog leaves Status and DialogResult untouched, so the form stays
            ' open.
            Exit Sub
        End If
        If result Then
            Status = 1
            ' Setting DialogResult on a modal form closes it, and ShowDialog returns OK to the
            ' caller.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Else
            MessageBox.Show(gMain.LNG(1218), Script.Name() + gMain.LNG(1219), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub


    '*****************************************************************************
    '*****************************************************************************
    '*****************************************************************************
    '*****************************************************************************
    '*****************************************************************************

    Private Sub btnImportAct_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles btnImportAct.Click

        Dim result As Boolean = False
        Dim dlgLoad As OpenFileDialog = New OpenFileDialog
        dlgLoad.Title = gMain.LNG(1221)
        dlgLoad.Filter = gMain.LNG(1222, gMain.Registration.OrderId)
        dlgLoad.FilterIndex = 1
        dlgLoad.RestoreDirectory = True

        If dlgLoad.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.Cursor = Cursors.WaitCursor
            gMain.SetCursor(Cursors.WaitCursor)
            gMain.StatusBusy(gMain.LNG(1226))
            btnCreate.Enabled = False
            btnImportAct.Enabled = False
            gMain.RefreshUI()
            ' The extension is compared in lower case, so ".ACT" also matches. Any other extension
            ' skips both imports, leaving result False and showing the error box.
            Select Case System.IO.Path.GetExtension(dlgLoad.FileName).ToLower()
                Case ".act"
                    result = Script.ImportActFile(dlgLoad.FileName)
                Case ".sub"
                    result = Script.ImportSubFile(dlgLoad.FileName)
            End Select
            dlgLoad.Dispose()
            btnCreate.Enabled = True
            btnImportAct.Enabled = True
            gMain.StatusBusy("", True)
            gMain.SetCursor(Cursors.Default)
            Me.Cursor = Cursors.Default
        Else
            dlgLoad.Dispose()
            Exit Sub
        End If

        If result Then
            Status = 2
            ' Status 2 here, unlike 1 from request creation, tells the caller that activation data
            ' was actually imported.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Else
            MessageBox.Show(gMain.LNG(1223), Script.Name() + gMain.LNG(1224), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

    End Sub


End Class
