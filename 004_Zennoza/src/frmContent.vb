''' <summary>
''' A form for editing a list of cContent items held in the caller-supplied Content ArrayList. Items
''' are added from a file picker, listed in lstContent and edited through the propContent property
''' grid. Any add, remove or property edit sets ContentChanged so the owner can tell whether the
''' list was altered. ListContent always rebuilds the list box from Content and then re-syncs the
''' buttons and property grid, so every change to Content is followed by a call to it.
''' </summary>
Public Class frmContent

    Public Content As ArrayList
    Public ContentChanged As Boolean = False

    '''''''''''''''''''''''''''''''''''''''''''''''''''
    'Inicializace
    Private Sub InitForm()

        ' Tooltip texts come from the language table, so they follow the selected interface
        ' language.
        btnAdd.Tooltip = goPublic.GetLanguageValue(864, "", "", "", "", "", "", "")
        btnRemove.Tooltip = goPublic.GetLanguageValue(865, "", "", "", "", "", "", "")
        btnShow.Tooltip = goPublic.GetLanguageValue(866, "", "", "", "", "", "", "")

    End Sub

    Private Sub ListContent(ByVal pos As Integer)
        Me.lstContent.Items.Clear()
        If Not Content Is Nothing Then
            Dim item As cContent = Nothing
            For a = 0 To Me.Content.Count - 1
                item = Me.Content(a)
                Me.lstContent.Items.Add(item)
                ' The requested position is selected while the list is refilled; any pos outside 0
                ' to Count-1, such as -1, leaves nothing selected.
                If pos = a Then Me.lstContent.SelectedIndex = a
            Next
        End If
        ' The handler is called directly so the buttons and property grid match the rebuilt list
        ' even when no selection event fires.
        lstContent_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    Private Sub lstContent_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstContent.SelectedIndexChanged
        If lstContent.SelectedIndex > -1 Then
            btnRemove.Enabled = True
            btnShow.Enabled = True
        Else
            btnRemove.Enabled = False
            btnShow.Enabled = False
        End If
        ' With no selection, SelectedItem is Nothing and the grid is cleared.
        Me.propContent.SelectedObject = Me.lstContent.SelectedItem
    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''
    'Funkce tlacitek
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click
        Dim dlg As New OpenFileDialog
        dlg.Title = goPublic.GetLanguageValue(867, "", "", "", "", "", "", "")
        dlg.Filter = goPublic.GetLanguageValue(868, "", "", "", "", "", "", "")
        dlg.FilterIndex = 1
        dlg.InitialDirectory = goPublic.Settings.LastFolderContent
        ' RestoreDirectory is turned on only when the remembered folder no longer exists.
        dlg.RestoreDirectory = Not System.IO.Directory.Exists(goPublic.Settings.LastFolderContent)
        If dlg.ShowDialog(goPublic.GetMainForm()) = Windows.Forms.DialogResult.OK Then
            goPublic.Settings.LastFolderContent = IO.Path.GetDirectoryName(dlg.FileName)
            Me.Cursor = Cursors.WaitCursor
            goPublic.RefreshWindows()
            Dim finfo As New IO.FileInfo(dlg.FileName)
            ' Files over 1,000,000 bytes need a Yes/No confirmation that defaults to No. Any
            ' answer but Yes jumps to ending, which still disposes the dialog and resets the
            ' cursor.
            If finfo.Length > 1000000 Then
                Dim reslt As DialogResult = MessageBox.Show(goPublic.GetLanguageValue(1165, "", "", "", "", "", "", ""), goPublic.Script + goPublic.GetLanguageValue(1166, "", "", "", "", "", "", ""), MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)
                If reslt <> Windows.Forms.DialogResult.Yes Then GoTo ending
            End If
            Dim item As New cContent(dlg.FileName)
            ' ArrayList.Add returns the new item's index, which is then used to select it.
            Dim pos As Integer = Content.Add(item)
            ContentChanged = True
            ListContent(pos)
        End If
ending:
        dlg.Dispose()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemove.Click
        Dim item As cContent = Me.lstContent.SelectedItem
        Dim result As DialogResult = MessageBox.Show(goPublic.GetLanguageValue(869, item.ToString, "", "", "", "", "", ""), goPublic.Script + goPublic.GetLanguageValue(870, "", "", "", "", "", "", ""), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
        If result <> Windows.Forms.DialogResult.Yes Then Exit Sub

        ' The item is disposed before it is dropped from Content.
        item.Dispose()
        Me.Content.RemoveAt(lstContent.SelectedIndex)
        ContentChanged = True
        ' The list box has not been rebuilt yet, so SelectedIndex is still the removed item's
        ' index. Removing index 3 selects index 2, and removing index 0 gives -1, which leaves
        ' nothing selected.
        ListContent(lstContent.SelectedIndex - 1)
    End Sub

    Private Sub btnShow_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnShow.Click
        Me.Cursor = Cursors.WaitCursor
        goPublic.SetInfoText(goPublic.GetLanguageValue(871, "", "", "", "", "", "", ""), False)
        Dim item As cContent = CType(Me.lstContent.SelectedItem, cContent)
        ' A False result from Show is reported as an error box.
        If Not item.Show Then MessageBox.Show(goPublic.GetLanguageValue(872, "", "", "", "", "", "", ""), goPublic.Script + goPublic.GetLanguageValue(873, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Hand)
        goPublic.SetInfoText("", True)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub lstContent_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lstContent.DoubleClick
        ' A double-click with no item selected is ignored, so btnShow_Click never receives a null
        ' item.
        If lstContent.SelectedItem Is Nothing Then Exit Sub
        btnShow_Click(sender, e)
    End Sub

    Private Sub propContent_PropertyValueChanged(ByVal sender As Object, ByVal e As Windows.Forms.PropertyValueChangedEventArgs) Handles propContent.PropertyValueChanged
        Dim propname As String = e.ChangedItem.PropertyDescriptor.Name
        Select Case propname
            Case "Debug"
                ' Changing Debug rebuilds the list, so each entry's display text is read again
                ' while the same row stays selected.
                ListContent(lstContent.SelectedIndex)
        End Select
        ContentChanged = True
    End Sub

    Private Sub frmContent_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        InitForm()
        ListContent(-1)
        ' The flag is reset after loading, so the form opens with the list marked unchanged.
        ContentChanged = False
        goPublic.PrepareFixedSizeFormAutoScroll(Me)
    End Sub


    Private Sub frmContent_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        ' Escape closes the form.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

End Class
