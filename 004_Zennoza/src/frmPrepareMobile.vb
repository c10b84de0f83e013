' Collects the options for preparing a mobile device, keeps them in an XML settings file between
' sessions, and hands them to a caller-supplied mobile document before starting its connection. On
' load, the captions are set, the saved settings are read, the combo box lists the exportable
' maps, and the project list is filled from the document's selection. The Next button stays
' disabled until both the map name and the device id are filled in. Clicking Next saves the
' settings, fills the document, calls RAPIConnectAsync and closes with OK. The result is stored in
' a private field and applied when the form closes, so every other way of closing gives Cancel.
Imports System.Xml.Serialization
Imports System.IO
Imports Zennoza.CKeys
Imports [Shared]

Public Class frmPrepareMobile

    ''' <summary>
    ''' The caller must assign this before the form loads, because LoadMobileDocPreferences reads
    ''' its Selection and btnNext_Click writes the chosen options into it.
    ''' </summary>
    Public MobileDocument As cMobileDocument = Nothing
    ''' <summary>
    ''' Copied to DialogResult in FormClosed, so closing with Escape or the window box leaves
    ''' Cancel; only btnNext_Click sets OK.
    ''' </summary>
    Private _DialogResult As DialogResult = DialogResult.Cancel
    ''' <summary>
    ''' LoadSettings replaces this with the deserialized file and SaveSettings writes it back; when
    ''' no file exists, the empty defaults of a new structure remain.
    ''' </summary>
    Public Settings As sPrepareMobileSettings = New sPrepareMobileSettings

    ''' <summary>
    ''' XmlSerializer writes the three public fields as elements of the settings file, and reads
    ''' them back in LoadSettings.
    ''' </summary>
    <Serializable()> _
    Public Structure sPrepareMobileSettings
        Public DeviceId As String
        Public MapKey As String
        Public ExportMapOnly As Boolean
    End Structure

    Private Sub InitUI()

        Me.Text = GetLanguageValue(936, "", "", "", "", "", "", "")
        Me.btnNext.Text = GetLanguageValue(373, "", "", "", "", "", "", "")
        Me.btnCancel.Text = GetLanguageValue(374, "", "", "", "", "", "", "")
        Me.gbOpt.Text = GetLanguageValue(741, "Options", "", "", "", "", "", "")
        Me.lbMapName.Text = GetLanguageValue(938, "", "", "", "", "", "", "")
        Me.lbDeviceId.Text = GetLanguageValue(939, "", "", "", "", "", "", "")
        Me.gbMap.Text = GetLanguageValue(888, "", "", "", "", "", "", "")
        Me.gbProject.Text = GetLanguageValue(895, "", "", "", "", "", "", "")
        Me.rbEmpty.Text = GetLanguageValue(1163, "", "", "", "", "", "", "")
        Me.rbSelection.Text = GetLanguageValue(897, "", "", "", "", "", "", "")
        Me.gbInstaller.Text = GetLanguageValue(1076, "Brasator mobile ce Installer", "", "", "", "", "", "")
        Me.btnInstall.Text = GetLanguageValue(1079, "Installer", "", "", "", "", "", "")
        Me.lbInstallInfo.Text = GetLanguageValue(1080, "Click to start the Brasator Mobile clienty installation client", "", "", "", "", "", "")
        Me.lbOptionsInfo.Text = GetLanguageValue(1297, "Please fill the requested options to prepare successfully this mobile device.", "", "", "", "", "", "")
        Me.chkExportMapOnly.Text = GetLanguageValue(1299, "Export map only (no project, styles or custom symbols)", "", "", "", "", "", "")

    End Sub

    ''' <summary>
    ''' Lists only maps flagged ExportToMobile and preselects the one whose Key equals the saved
    ''' MapKey. cmbIdxMap is a combo index, not a LoadedMaps index. For example, if only the 1st and
    ''' 3rd of three maps export and the key matches the 3rd, cmbIdxMap becomes 1. With no match,
    ''' the first item is selected; with no items, nothing is selected.
    ''' </summary>
    Private Sub LoadMapsCombo()

        Me.cmbMaps.Items.Clear()

        Dim map As cMap = Nothing
        Dim cmbIdxMap As Integer = 0

        For k As Integer = 0 To LoadedMaps.Count - 1
            map = LoadedMaps.Item(k)
            If map.ExportToMobile Then
                Me.cmbMaps.Items.Add(map)
                If map.Key = Settings.MapKey Then cmbIdxMap = Me.cmbMaps.Items.Count - 1
            End If
        Next

        If Me.cmbMaps.Items.Count > 0 Then Me.cmbMaps.SelectedIndex = cmbIdxMap

    End Sub

    ''' <summary>
    ''' When the document's selection is empty, the selection option is disabled, so only the
    ''' empty-project choice is possible.
    ''' </summary>
    Private Sub LoadMobileDocPreferences()

        lstProject.Items.Clear()

        For k As Integer = 0 To MobileDocument.Selection.Count - 1
            lstProject.Items.Add(MobileDocument.Selection.Item(k))
        Next

        If MobileDocument.Selection.count > 0 Then
            rbEmpty.Checked = False
            rbSelection.Enabled = True
            rbSelection.Checked = True
            lstProject.Enabled = True
        Else
            rbEmpty.Checked = True
            rbSelection.Enabled = False
            rbSelection.Checked = False
            lstProject.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Both radio buttons share this handler, so it runs for the button being unchecked as well as
    ''' the one being checked.
    ''' </summary>
    Private Sub rbCheckChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbSelection.CheckedChanged, rbEmpty.CheckedChanged

        If rbEmpty.Checked Then lstProject.Enabled = False
        If rbSelection.Checked Then lstProject.Enabled = True

    End Sub

    Private Sub btnInstall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInstall.Click

        ' One installer per UI language, e.g. Language "en" gives
        ' \Mobile\BrasatorMobileCe.Installer.en.msi.
        Dim fileFullName As String = ApplicationFolder() & "\Mobile\BrasatorMobileCe.Installer." & goPublic.Settings.Language & ".msi"

        ' A missing installer is logged and reported, and the method returns before the cursor is
        ' changed.
        If File.Exists(fileFullName) = False Then
            LogError(Script.ToString, Script.GetCodeLineNumber, "frmPrepareMobile", "btnInstall_Click", "MsgBox", "BrasatorStrings.BrasatorMobileInstaller_NotExist", "", False)
            MessageBox.Show(GetLanguageValue(1081, "The installer does not exist.", "", "", "", "", "", ""), Script.ToString + GetLanguageValue(1082, "Install", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' The exception from Process.Start is caught, so the cursor is restored whether or not the
        ' start fails.
        Me.Cursor = Cursors.WaitCursor

        Try
            System.Diagnostics.Process.Start(fileFullName)
        Catch ex As Exception
            LogError(Script.ToString, Script.GetCodeLineNumber, "frmPrepareMobile", "btnInstall_Click", "Error starting client", ex.Message, "", True)
        End Try

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Leaves the defaults when the file is absent. If deserialization fails, the error is logged,
    ''' the stream is disposed, and the text box and check box keep their designer values.
    ''' Deserialize returns Object and is assigned to the structure without a cast, which relies on
    ''' late binding.
    ''' </summary>
    Private Sub LoadSettings()

        Dim fileFullName As String = ApplicationDataFolder() & "\Settings.PrepareMobile.xml"
        If File.Exists(fileFullName) = False Then Exit Sub

        Dim fsr As FileStream = Nothing

        Try
            fsr = New FileStream(fileFullName, FileMode.Open, FileAccess.Read)
            Dim x As New XmlSerializer(GetType(sPrepareMobileSettings))
            Me.Settings = x.Deserialize(fsr)
        Catch ex As Exception
            LogError(Script.ToString, Script.GetCodeLineNumber, "frmPrepareMobile", "LoadSettings", "MsgBox", ex.Message, "", False)
            If fsr IsNot Nothing Then fsr.Dispose()
            Exit Sub
        End Try

        Try
            fsr.Close()
            fsr.Dispose()
        Catch ex As Exception
        End Try

        ' MapKey is not applied here; LoadMapsCombo uses it afterwards to preselect the map.
        Me.txtDeviceId.Text = Settings.DeviceId
        Me.chkExportMapOnly.Checked = Settings.ExportMapOnly

    End Sub

    ''' <summary>
    ''' Copies the current control values into Settings and overwrites the settings file. Errors
    ''' from the delete are ignored, and write errors are only logged.
    ''' </summary>
    Private Sub SaveSettings()

        Settings.DeviceId = txtDeviceId.Text
        Settings.MapKey = Me.cmbMaps.SelectedItem.Key
        Settings.ExportMapOnly = Me.chkExportMapOnly.Checked

        Dim fileFullName As String = ApplicationDataFolder() & "\Settings.PrepareMobile.xml"

        Try
            If File.Exists(fileFullName) Then File.Delete(fileFullName)
        Catch ex As Exception
        End Try

        Dim fsw As FileStream = Nothing

        Try
            fsw = New FileStream(fileFullName, FileMode.Create, FileAccess.Write)
            Dim x As New XmlSerializer(GetType(sPrepareMobileSettings))
            x.Serialize(fsw, Me.Settings)
        Catch ex As Exception
            LogError(Script.ToString, Script.GetCodeLineNumber, "frmPrepareMobile", "SaveSettings", "MsgBox", ex.Message, "", False)
        End Try

        ' Wrapped in its own Try, so a stream that was never created does not raise here.
        Try
            fsw.Close()
            fsw.Dispose()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' LoadSettings must run before LoadMapsCombo, because the combo preselection reads
    ''' Settings.MapKey. The final call with Nothing arguments evaluates the mandatory fields once,
    ''' so Next starts disabled when they are empty.
    ''' </summary>
    Private Sub frmPrepareMobile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.InitUI()
        Me.LoadSettings()
        Me.LoadMapsCombo()
        Me.LoadMobileDocPreferences()
        Me.txtDeviceId_TextChanged(Nothing, Nothing)

        ' The resize handler is called once directly so that the list height fits the group box
        ' from the start.
        PrepareFixedSizeFormAutoScroll(Me)
        frmPrepareMobile_Resize(sender, e)

    End Sub

    Private Sub frmPrepareMobile_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.Escape Then Me.Close()

    End Sub

    Private Sub frmPrepareMobile_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Sizes the list to the space left in the group box. For example, with gbProject Top 100
        ' and Bottom 300 and lstProject.Top 20, the height is 300 - 120 - 8 = 172. Math.Abs keeps
        ' the height positive when the box is too small.
        Me.lstProject.Height = Math.Abs(gbProject.Bottom - (gbProject.Top + lstProject.Top) - 8)
    End Sub

    Private Sub frmPrepareMobile_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Me.DialogResult = _DialogResult
    End Sub
    ''' <summary>
    ''' Strips / * ? \ | [ &lt; &gt; ] : and the double quote, with one warning. Setting Text raises
    ''' this event again, but the second pass finds no invalid characters, so no second message
    ''' appears. Either way, the mandatory-field check runs at the end.
    ''' </summary>
    Private Sub txtMapName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMapName.TextChanged

        Dim bInvalidChar As Boolean = False
        If InStr(txtMapName.Text, "/") > 0 Then bInvalidChar = True
        If InStr(txtMapName.Text, "*") > 0 Then bInvalidChar = True
        If InStr(txtMapName.Text, "?") > 0 Then bInvalidChar = True
        If InStr(txtMapName.Text, "\") > 0 Then bInvalidChar = True
        If InStr(txtMapName.Text, "|") > 0 Then bInvalidChar = True
        If InStr(txtMapName.Text, "[") > 0 Then bInvalidChar = True
        If InStr(txtMapName.Text, "<") > 0 Then bInvalidChar = True
        If InStr(txtMapName.Text, ">") > 0 Then bInvalidChar = True
        If InStr(txtMapName.Text, "]") > 0 Then bInvalidChar = True
        If InStr(txtMapName.Text, ":") > 0 Then bInvalidChar = True
        If InStr(txtMapName.Text, ChrW(34)) > 0 Then bInvalidChar = True

        If bInvalidChar Then

            MessageBox.Show(GetLanguageValue(1292, "Invalid characters.", "", "", "", "", "", ""), Script.ToString + GetLanguageValue(1293, "The system removes those characters automatically.", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Warning)

            Dim m As String = Me.txtMapName.Text
            m = m.Replace("/", "")
            m = m.Replace("*", "")
            m = m.Replace("?", "")
            m = m.Replace("\", "")
            m = m.Replace("|", "")
            m = m.Replace(":", "")
            m = m.Replace("<", "")
            m = m.Replace(">", "")
            m = m.Replace(ChrW(34), "")
            m = m.Replace("[", "")
            m = m.Replace("]", "")
            Me.txtMapName.Text = m

        End If

        txtDeviceId_TextChanged(sender, e)

    End Sub

    ''' <summary>
    ''' Text containing only spaces counts as empty, because both fields are trimmed before the
    ''' comparison.
    ''' </summary>
    Private Sub txtDeviceId_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDeviceId.TextChanged
        If Me.txtMapName.Text.Trim <> "" And Me.txtDeviceId.Text.Trim <> "" Then
            Me.btnNext.Enabled = True
            Me.lbErrorInfo.Text = ""
        Else
            Me.btnNext.Enabled = False
            Me.lbErrorInfo.Text = GetLanguageValue(1298, "Please fill all mandatory fields.", "", "", "", "", "", "")
        End If
    End Sub

    ''' <summary>
    ''' Saves the settings first, so that the next opening restores these choices. ExportSelection
    ''' is true whenever the empty-project option is unchecked.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click

        Me.SaveSettings()

        Me.MobileDocument.MapName = Me.txtMapName.Text
        Me.MobileDocument.DeviceId = Me.txtDeviceId.Text
        Me.MobileDocument.MapKey = Me.cmbMaps.SelectedItem.Key

        MobileDocument.ExportMapOnly = Me.chkExportMapOnly.Checked
        MobileDocument.ExportSelection = Not rbEmpty.Checked

        'Finaly start the async method
        MobileDocument.RAPIConnectAsync()

        _DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    ''' <summary>
    ''' Sets Cancel explicitly and closes; FormClosed then copies this value to DialogResult.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        _DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
