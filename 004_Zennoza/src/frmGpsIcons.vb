''' <summary>
''' Drop-down icon picker. The chosen icon is returned through ImageProperty, goPublic.ImageBytes and
''' goPublic.ImagePropertyTag.
''' </summary>
Public Class frmGpsIcons

    ' The empty text, and the procedure and class names of the log entry of a failed icon read.
    Private Const q_EMPTY_STRING As String = ""
    Private Const q_UNDEFINED_INTEGER As Integer = -1
    Private Const q_FORM_GPS_ICONS As String = "frmGpsIcons"

    ''' <summary>
    ''' The icon the picker starts with and hands back. A caller may set it before Load, which then
    ''' shows it and enables the Clear button. Clear, Browse and any list selection replace it.
    ''' </summary>
    Public ImageProperty As Image = Nothing
    ''' <summary>
    ''' Must be assigned before the form closes, because FormClosed calls CloseDropDown on it. Every
    ''' path that closes the form ends the drop-down this way.
    ''' </summary>
    Public wfes As System.Windows.Forms.Design.IWindowsFormsEditorService

    ''' <summary>
    ''' True only while ReloadIcons is filling the two lists.
    ''' </summary>
    Private bLoading As Boolean = False

    ''' <summary>
    ''' Fills both lists from goPublic.QResources. Each item's image index is its position in the
    ''' image list, and its Tag holds the full image-list key. The selection handlers pass that key
    ''' back to fetch the icon at full size.
    ''' </summary>
    Private Sub ReloadIcons()
        Cursor.Current = Cursors.WaitCursor
        bLoading = True
        lstvIconsInternal.BeginUpdate()

        ' Internal System Icons
        lstvIconsInternal.Items.Clear()
        lstvIconsInternal.SmallImageList = goPublic.QResources.GetIcons(16)
        For i As Integer = 0 To lstvIconsInternal.SmallImageList.Images.Count - 1
            Dim sKey As String = lstvIconsInternal.SmallImageList.Images.Keys(i)
            ' Shortens the key to a display name by removing the prefix and the extension, so
            ' "icons16x16.car.png" becomes "car".
            Dim lvi As New ListViewItem(sKey.Replace("icons16x16.", q_EMPTY_STRING).Replace(".png", ""), i)
            lvi.Tag = sKey
            lstvIconsInternal.Items.Add(lvi)
        Next
        lstvIconsInternal.EndUpdate()
        lstvIconsInternal.Refresh()

        ' Custom Device icons
        lstvIconsCustom.BeginUpdate()
        lstvIconsCustom.Items.Clear()
        lstvIconsCustom.SmallImageList = goPublic.QResources.GetIcons(-1)
        For i As Integer = 0 To lstvIconsCustom.SmallImageList.Images.Count - 1
            Dim sKey As String = lstvIconsCustom.SmallImageList.Images.Keys(i)
            ' Custom keys are shown as their file name without its extension, so "truck.png"
            ' becomes "truck".
            Dim lvi As New ListViewItem(IO.Path.GetFileNameWithoutExtension(sKey), i)
            lvi.Tag = sKey
            lstvIconsCustom.Items.Add(lvi)
        Next
        lstvIconsCustom.EndUpdate()
        lstvIconsCustom.Refresh()

        bLoading = False
        Cursor.Current = Cursors.Default
    End Sub

    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        TopLevel = False
        tabInternal.BackColor = Color.FromKnownColor(KnownColor.Control)
        tabCustom.BackColor = Color.FromKnownColor(KnownColor.Control)
    End Sub

    Private Sub frmIcons1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        tabInternal.Text = goPublic.GetLanguageValue(1634)
        tabCustom.Text = goPublic.GetLanguageValue(1635)

        btnBrowse.Text = goPublic.GetLanguageValue(663)
        btnClear.Text = goPublic.GetLanguageValue(1331)
        btnClose.Text = goPublic.GetLanguageValue(215)

        rbSmall.Text = goPublic.GetLanguageValue(1384)
        rbMedium.Text = goPublic.GetLanguageValue(1385)
        rbLarge.Text = goPublic.GetLanguageValue(1386)

        ' Maps the saved size to a radio button, and any value other than 16, 32 or 48 falls back
        ' to Small. The size handler listens to Click, not CheckedChanged, so setting Checked here
        ' writes nothing back to the settings.
        Select Case goPublic.Settings.DefaultGpsIconSize
            Case 16
                rbSmall.Checked = True
            Case 32
                rbMedium.Checked = True
            Case 48
                rbLarge.Checked = True
            Case Else
                rbSmall.Checked = True
        End Select
        ' If assigning the stored tab index throws, the first tab is shown instead. Either
        ' assignment raises SelectedIndexChanged, which saves the index that was used.
        Try
            tabMain.SelectedIndex = goPublic.Settings.GpsIconsSelectedTabIndex
        Catch ex As Exception
            ' reset
            tabMain.SelectedIndex = 0
        End Try

        If Not ImageProperty Is Nothing Then
            lbImage.Image = ImageProperty
            btnClear.Enabled = True
        Else
            btnClear.Enabled = False
        End If

        ReloadIcons()
    End Sub

    Private Sub frmGpsIcons_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        wfes.CloseDropDown()
    End Sub

    Private Sub tabMain_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabMain.SelectedIndexChanged
        ' Saving the tab on every change lets the next opening of the picker return to the same
        ' tab.
        goPublic.Settings.GpsIconsSelectedTabIndex = tabMain.SelectedIndex
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim ofd As New OpenFileDialog()
        ofd.Title = goPublic.GetLanguageValue(664)
        ofd.Filter = goPublic.GetLanguageValue(665)
        ofd.FilterIndex = 1
        ofd.InitialDirectory = goPublic.Settings.LastFolderBrowseGpsIcon
        ' The previous working directory is restored after the dialog only when the remembered
        ' folder no longer exists.
        ofd.RestoreDirectory = Not IO.Directory.Exists(goPublic.Settings.LastFolderBrowseGpsIcon)
        If ofd.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            goPublic.Settings.LastFolderBrowseGpsIcon = IO.Path.GetDirectoryName(ofd.FileName)

            Me.Cursor = Cursors.WaitCursor

            ' Both shared values are cleared before reading, so a failed read leaves no bytes or
            ' tag from an earlier pick.
            goPublic.ImagePropertyTag = Nothing ' Since the browse button is here to load a NEW image with a NEW tag
            goPublic.ImageBytes = Nothing ' reset the image buffer

            Try
                Dim fs As New IO.FileStream(ofd.FileName, IO.FileMode.Open, IO.FileAccess.Read)
                ' The buffer is sized to the file length. A file longer than Integer allows makes
                ' the conversion throw, which the Catch handles. An empty file gives a zero-length
                ' array.
                ReDim goPublic.ImageBytes(CType(fs.Length, Integer) - 1)
                fs.Read(goPublic.ImageBytes, 0, goPublic.ImageBytes.Length)

                fs.Close()
                fs.Dispose()
                fs = Nothing
            Catch ex As Exception
                ' On a read failure the error is logged and shown, and both shared values are
                ' cleared. The GoTo then skips decoding, so ImageProperty keeps its earlier value.
                goPublic.LogError(goPublic.Script.TryingReadXml(), goPublic.Script.FromFolder(), Nothing, q_UNDEFINED_INTEGER, q_FORM_GPS_ICONS, ex.Message, ofd.FileName, False)

                MessageBox.Show(goPublic.GetLanguageValue(666), goPublic.Script.ErrorReadingIconsFolder() + goPublic.GetLanguageValue(1332), MessageBoxButtons.OK, MessageBoxIcon.Error)
                goPublic.ImagePropertyTag = Nothing
                goPublic.ImageBytes = Nothing
                GoTo DISPOSE_EXIT
            End Try

            ' A Nothing result means the bytes could not be decoded as an image. In that case the
            ' tag stays empty and the preview and Clear button are left unchanged.
            ImageProperty = goPublic.ByteArrayToImageEx(goPublic.ImageBytes)
            If ImageProperty Is Nothing Then
                MessageBox.Show(goPublic.GetLanguageValue(666), goPublic.Script.ErrorReadingIconsFolder() + goPublic.GetLanguageValue(1332), MessageBoxButtons.OK, MessageBoxIcon.Error)
                goPublic.ImagePropertyTag = Nothing
                goPublic.ImageBytes = Nothing
            Else
                ' The tag is the chosen file's name without its extension, so a file named
                ' "truck.png" gives "truck".
                goPublic.ImagePropertyTag = IO.Path.GetFileNameWithoutExtension(ofd.FileName)
                lbImage.Image = ImageProperty
                btnClear.Enabled = True
            End If
        End If
' Reached after a successful read, after a failed read via the GoTo, and after a cancelled dialog.
' In every case the dialog is disposed and the cursor restored.
DISPOSE_EXIT:
        ofd.Dispose()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        ' Disposes the current image and clears all three outputs, so the caller receives no icon.
        ' It does nothing when no image is set.
        If Not Me.ImageProperty Is Nothing Then
            Me.ImageProperty.Dispose()
            Me.ImageProperty = Nothing
            goPublic.ImagePropertyTag = Nothing
            goPublic.ImageBytes = Nothing
            lbImage.Image = Nothing
            btnClear.Enabled = False
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Handles the Click event of all three buttons, so Checked already reflects the new choice
    ''' when it runs. It then re-runs the internal selection so a selected built-in icon is fetched
    ''' again at the new size. Custom icons are not refetched.
    ''' </summary>
    Private Sub rbSmall_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbSmall.Click, rbMedium.Click, rbLarge.Click
        If rbSmall.Checked Then
            goPublic.Settings.DefaultGpsIconSize = 16
        End If
        If rbMedium.Checked Then
            goPublic.Settings.DefaultGpsIconSize = 32
        End If
        If rbLarge.Checked Then
            goPublic.Settings.DefaultGpsIconSize = 48
        End If
        lstvIconsInternal_SelectedIndexChanged(sender, e)
    End Sub

    ''' <summary>
    ''' The selection is applied first, and then Close fires FormClosed, which ends the drop-down.
    ''' </summary>
    Private Sub lstvIconsInternal_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstvIconsInternal.DoubleClick
        lstvIconsInternal_SelectedIndexChanged(sender, e)
        Me.Close()
    End Sub

    Private Sub lstvIconsInternal_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstvIconsInternal.SelectedIndexChanged
        If lstvIconsInternal.SelectedItems.Count < 1 Then Exit Sub
        Cursor.Current = Cursors.WaitCursor

        Dim lvi As ListViewItem = lstvIconsInternal.SelectedItems.Item(0)

        ' Defaults to 16 when no size button is checked, for example when Medium is checked the
        ' value becomes 32.
        Dim nSize As Integer = 16
        If rbSmall.Checked Then nSize = 16
        If rbMedium.Checked Then nSize = 32
        If rbLarge.Checked Then nSize = 48

        goPublic.ImagePropertyTag = Nothing ' clear the tag
        goPublic.ImageBytes = Nothing ' reset the image buffer
        ' The icon is looked up by its full key, not its display text, at the size chosen above.
        ImageProperty = goPublic.QResources.GetInternalIconFromKey(nSize, CType(lvi.Tag, String))

        If Not ImageProperty Is Nothing Then ' convert image to bytes
            Dim StreamImage As New IO.MemoryStream
            ' Encodes the icon as PNG so that ImageBytes holds the image at the selected size, for
            ' example 48 by 48 when Large is checked.
            ImageProperty.Save(StreamImage, Drawing.Imaging.ImageFormat.Png)
            goPublic.ImageBytes = StreamImage.ToArray() ' convert back to bytes
            StreamImage.Close()
            StreamImage.Dispose()
            StreamImage = Nothing
        End If
        lbImage.Image = ImageProperty

        If Not ImageProperty Is Nothing Then
            ' The tag is the display name, such as "car", not the full key, and it is set only
            ' when the lookup returned an image.
            goPublic.ImagePropertyTag = lvi.Text ' image tag
            btnClear.Enabled = True
        End If

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub lstvIconsCustom_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstvIconsCustom.DoubleClick
        lstvIconsCustom_SelectedIndexChanged(sender, e)
        Me.Close()
    End Sub

    Private Sub lstvIconsCustom_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstvIconsCustom.SelectedIndexChanged
        If lstvIconsCustom.SelectedItems.Count < 1 Then Exit Sub
        Cursor.Current = Cursors.WaitCursor

        Dim lvi As ListViewItem = lstvIconsCustom.SelectedItems.Item(0)

        goPublic.ImagePropertyTag = Nothing ' clear the tag
        goPublic.ImageBytes = Nothing ' reset the image buffer
        ' Custom icons come as their stored bytes, and the preview image is decoded from those
        ' same bytes.
        goPublic.ImageBytes = goPublic.QResources.GetCustomIconBytesFromKey(CType(lvi.Tag, String))
        ImageProperty = goPublic.ByteArrayToImageEx(goPublic.ImageBytes)
        lbImage.Image = ImageProperty

        ' The tag and the Clear button are set only when the bytes decode into an image.
        If Not ImageProperty Is Nothing Then
            goPublic.ImagePropertyTag = lvi.Text ' image tag
            btnClear.Enabled = True
        End If

        Cursor.Current = Cursors.Default
    End Sub
End Class
