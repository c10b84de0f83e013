' Dialog that asks which coordinate system a shape export should use and returns the answer
' through CrdSysId. On load it fills the combo box from the main form's display coordinate-system
' menu, keeping only entries usable for "shape" and preselecting the one currently displayed.
' Finish stores the chosen entry's id, while Cancel, Escape or a failure leave -1, so the caller
' reads CrdSysId after the dialog closes and treats -1 as no choice. ShapeFile should be set
' before the form loads, since the title shows its file name.
Option Strict Off
Option Explicit On

Public Class frmExportShape

    Public CrdSysId As Integer = -1
    Public ShapeFile As String = ""

    Private Sub LoadLanguage()

        Text = GetLanguageValue(1406, System.IO.Path.GetFileName(ShapeFile), "", "", "", "", "", "")
        btnFinish.Text = GetLanguageValue(400, "", "", "", "", "", "", "")
        btnCancel.Text = GetLanguageValue(374, "", "", "", "", "", "", "")

        lbCrdSys.Text = GetLanguageValue(232, "", "", "", "", "", "", "")
        lbInfo.Text = GetLanguageValue(1407, "", "", "", "", "", "", "")

        chkCreateEmptyDatabaseFile.Text = GetLanguageValue(1408, "", "", "", "", "", "", "")

    End Sub

    Private Sub LoadCoordSys()

        ' MenuItemId counts only the entries actually added, so it follows the combo index rather
        ' than the menu index; with menu items A, "-", B where B is displayed, B gets index 1.
        Dim MenuItemId As Integer = 0
        Dim DefaultItemId As Integer = 0

        cmbCrdSys.Items.Clear()

        For i As Integer = 0 To frmMain.mnuDispCrdSys.MenuCommands.Count - 1

            If frmMain.mnuDispCrdSys.MenuCommands(i).Text = "-" Then Continue For

            If GetCoordSysUse(frmMain.mnuDispCrdSys.MenuCommands(i).Description, "shape") = False Then Continue For

            cmbCrdSys.Items.Add(New cListItem(frmMain.mnuDispCrdSys.MenuCommands(i).Text, frmMain.mnuDispCrdSys.MenuCommands(i).Description))

            If frmMain.mnuDispCrdSys.MenuCommands(i).Description = MapScreen.DisplayCrdSysId.ToString Then
                DefaultItemId = MenuItemId
            End If

            MenuItemId += 1

        Next

        ' With no matching entry, DefaultItemId stays 0 and the first entry is selected.
        cmbCrdSys.SelectedIndex = DefaultItemId

    End Sub

    Private Sub frmSaveAsBetra_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' Resetting here means that closing by any path other than Finish, such as the window's
        ' own close button, reports -1.
        CrdSysId = -1

        LoadLanguage()
        LoadCoordSys()

        PrepareFixedSizeFormAutoScroll(Me)

    End Sub

    Private Sub frmSaveAsBetra_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If eventArgs.KeyCode = Keys.Escape Then btnCancel_Click(eventSender, eventArgs)

    End Sub

    Private Sub btnFinish_Click(sender As Object, e As EventArgs) Handles btnFinish.Click

        Try

            ' ItemData holds the menu entry's Description, and Val turns it into a number, giving
            ' 0 for non-numeric text.
            Me.CrdSysId = Val(CType(cmbCrdSys.Items(cmbCrdSys.SelectedIndex), cListItem).ItemData)

        Catch ex As Exception

            LogError(Script.Name, Script.Declaration, "btnFinish_Click", "", "", ex.Message, "", True)

            Me.CrdSysId = -1

        End Try

        Me.Close()

    End Sub

    Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click

        CrdSysId = -1

        Me.Close()

    End Sub
End Class
