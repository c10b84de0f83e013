' Shows a dialog that lays out, in one tree, the user's maps, items from goPublic.Dmts, six fixed
' source entries, search databases, main-menu command texts and databases, and offers buttons for
' related actions. Each item that is not activated is coloured by its subscription state. Most
' buttons only store a code in Result and close the form, so the action is left to whichever code
' opened the form and reads Result afterwards. Load sets button captions and visibility from
' goPublic.Script before InitControls builds the tree. The password and download-link buttons send
' a command through GetHttpRequest and accept only the exact reply "OK_" as success.
Imports Crownwood.DotNetMagic.Menus
Imports Crownwood.DotNetMagic2005.Controls
Imports System.Windows.Forms

Public Class frmMyQuo
	''' <summary>
	''' Action code the caller reads after the form closes: -1 for Close or Escape, and 1 to 7 for
	''' Preferences, Activation, EShop, TileShop, OpenInstallerFile, CheckForUpdates and
	''' ViewLogFile, in that order.
	''' </summary>
	Public Result As Integer = -1

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Result = -1
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds the whole tree from scratch under one root with six branches; Nodes.Clear runs
    ''' first so repeat calls don't duplicate branches. A wait cursor and info text are shown while
    ''' it runs and reset at the end, but there is no Try, so an exception part-way leaves them set.
    ''' </summary>
    Private Sub InitControls()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        goPublic.SetInfoText(goPublic.GetLanguageValue(1393, goPublic.Script.MyQuo))

        Dim ItemNode As Node = Nothing
        Dim DmtNode As Node = Nothing

		Dim sTxt As String = Nothing

		treeMyQuo.Nodes.Clear()
		Dim MyNode As New Node(goPublic.GetLanguageValue(1392, goPublic.Script.MyQuo))
		treeMyQuo.Nodes.Add(MyNode)

		Dim MapMyNode As New Node(goPublic.GetLanguageValue(38, "", "", "", "", "", "Default"))
		MyNode.Nodes.Add(MapMyNode)
        ' Colouring rule shared with the branches below: activated items keep the default colour;
        ' otherwise an item is blue when a subscription exists and IsValid is True, and red when
        ' IsValid is False or no subscription exists. For example, an unactivated map with an
        ' existing subscription whose IsValid is False turns red, and ":" plus the subscription
        ' text is appended to its tooltip.
        For Each Map As cMap In goPublic.Maps
            ItemNode = New Node(Map.FullName)
            ItemNode.Tooltip = Map.Note
            If Not Map.Activated Then
                If Map.Subscription.Exists Then
                    If Map.Subscription.IsValid Then
                        ItemNode.ForeColor = Color.Blue
                    Else
                        ItemNode.ForeColor = Color.Red
                    End If
                    ItemNode.Tooltip &= ":" & Map.Subscription.ToString
                Else
                    ItemNode.ForeColor = Color.Red
                    ItemNode.Tooltip &= ":" & goPublic.GetLanguageValue(1160)
                End If
            End If
			' Tile info is loaded only for maps that aren't loaded yet, before PopulateMapTiles
			' fills ItemNode and the node joins the tree.
			If Not goPublic.IsMapLoaded(Map.Key) Then Map.LoadTilesInfoFile()
			Map.PopulateMapTiles(ItemNode)
			MapMyNode.Nodes.Add(ItemNode)
		Next

		Dim DmtMyNode As New Node(goPublic.GetLanguageValue(1397))
		MyNode.Nodes.Add(DmtMyNode)
		For Each Dmt As cQuoDmt In goPublic.Dmts
			ItemNode = New Node(Dmt.Name)
			ItemNode.Tooltip = Dmt.Note
			' Applies the same rule as the maps, but the missing-subscription tooltip uses
			' language text 1398 instead of 1160.
			If Not Dmt.Activated Then
				If Dmt.Subscription.Exists Then
					If Dmt.Subscription.IsValid Then ItemNode.ForeColor = Color.Blue Else ItemNode.ForeColor = Color.Red
					ItemNode.Tooltip &= ":" & Dmt.Subscription.ToString
				Else
					ItemNode.ForeColor = Color.Red
                    ItemNode.Tooltip &= ":" & goPublic.GetLanguageValue(1398)
                End If
			End If
			DmtMyNode.Nodes.Add(ItemNode)
		Next

        Dim SrcMyNode As New Node(goPublic.GetLanguageValue(1575))
        MyNode.Nodes.Add(SrcMyNode)

        ' These six source entries are fixed rather than built from a collection. Each one turns
        ' red, with a tooltip made from text 1394 and its own caption, when Ap.ReadActVal returns
        ' an empty string for its key. Otherwise it keeps the default colour and gets no tooltip.
        sTxt = goPublic.GetLanguageValue(1395)
        DmtNode = New Node(sTxt)
        If Ap.ReadActVal("eMIt") = "" Then
            DmtNode.ForeColor = Color.Red
            DmtNode.Tooltip = Ap.GetLanguageValue(1394, sTxt)
        End If
        SrcMyNode.Nodes.Add(DmtNode)

        sTxt = goPublic.GetLanguageValue(1396)
        DmtNode = New Node(sTxt)
		If Ap.ReadActVal("eMIm") = "" Then
			DmtNode.ForeColor = Color.Red
            DmtNode.Tooltip = Ap.GetLanguageValue(1394, sTxt)
		End If
        SrcMyNode.Nodes.Add(DmtNode)

        sTxt = goPublic.GetLanguageValue(573)
        DmtNode = New Node(sTxt)
		If Ap.ReadActVal("eMIl") = "" Then
			DmtNode.ForeColor = Color.Red
            DmtNode.Tooltip = Ap.GetLanguageValue(1394, sTxt)
		End If
        SrcMyNode.Nodes.Add(DmtNode)

        sTxt = goPublic.GetLanguageValue(574)
        DmtNode = New Node(sTxt)
		If Ap.ReadActVal("eMIs") = "" Then
			DmtNode.ForeColor = Color.Red
            DmtNode.Tooltip = Ap.GetLanguageValue(1394, sTxt)
		End If
        SrcMyNode.Nodes.Add(DmtNode)

        sTxt = goPublic.GetLanguageValue(904)
        DmtNode = New Node(sTxt)
		If Ap.ReadActVal("eMIa") = "" Then
			DmtNode.ForeColor = Color.Red
            DmtNode.Tooltip = Ap.GetLanguageValue(1394, sTxt)
		End If
        SrcMyNode.Nodes.Add(DmtNode)

        sTxt = goPublic.GetLanguageValue(824)
        DmtNode = New Node(sTxt)
		If Ap.ReadActVal("eMIw") = "" Then
			DmtNode.ForeColor = Color.Red
            DmtNode.Tooltip = Ap.GetLanguageValue(1394, sTxt)
		End If
        SrcMyNode.Nodes.Add(DmtNode)

        Dim SearchMyNode As New Node(goPublic.GetLanguageValue(921))
        MyNode.Nodes.Add(SearchMyNode)
		' Unlike maps and Dmts, search and database tooltips are assigned rather than appended,
		' because no note is set first; when no subscription exists, the item's name is passed
		' into the language text.
		For Each Search As cQuoSearch In goPublic.SearchDbs
			ItemNode = New Node(Search.Name)
			If Not Search.Activated Then
				If Search.Subscription.Exists Then
					If Search.Subscription.IsValid Then ItemNode.ForeColor = Color.Blue Else ItemNode.ForeColor = Color.Red
					ItemNode.Tooltip = Search.Subscription.ToString
				Else
					ItemNode.ForeColor = Color.Red
                    ItemNode.Tooltip = goPublic.GetLanguageValue(1399, Search.Name)
                End If
			End If
			SearchMyNode.Nodes.Add(ItemNode)
		Next

		Dim SymbMyNode As New Node(goPublic.GetLanguageValue(39, "", "", "", "", "", "Default"))
		MyNode.Nodes.Add(SymbMyNode)
        ' Entries come from the main form's menu, skipping separator items whose text is "-";
        ' these nodes get no colour or tooltip.
        For Each MenuCmd As MenuCommand In My.Forms.frmMain.Mnu.MenuCommands
            If MenuCmd.Text = "-" Then Continue For
            ItemNode = New Node(MenuCmd.Text)
            SymbMyNode.Nodes.Add(ItemNode)
        Next

        Dim DbMyNode As New Node(goPublic.GetLanguageValue(962, "", "", "", "", "", "Default"))
		MyNode.Nodes.Add(DbMyNode)
		For Each db As cDatabase In goPublic.Databases
			ItemNode = New Node(db.Name)
			If Not db.Activated Then
				If db.Subscription.Exists Then
					If db.Subscription.IsValid Then ItemNode.ForeColor = Color.Blue Else ItemNode.ForeColor = Color.Red
					ItemNode.Tooltip = db.Subscription.ToString
				Else
					ItemNode.ForeColor = Color.Red
                    ItemNode.Tooltip = goPublic.GetLanguageValue(1400, db.Name)
                End If
			End If
			DbMyNode.Nodes.Add(ItemNode)
		Next

		' Collapsing everything and then expanding only the selected root leaves just the six
		' branch headings showing.
		treeMyQuo.CollapseAll()
		treeMyQuo.SelectedNode = MyNode
		MyNode.Expand()

		goPublic.SetInfoText("", True)
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
	End Sub

	Private Sub frmMyQuo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = goPublic.GetLanguageValue(1392, goPublic.Script.MyQuo)
        lbInfo.Text = goPublic.GetLanguageValue(1401, goPublic.Script.ReadMe)
		btnMobileInstaller.Text = goPublic.GetLanguageValue(1086)
		btnPreferences.Text = goPublic.GetLanguageValue(25, "", "", "", "", "", "Default")
		btnActivation.Text = goPublic.GetLanguageValue(1018)
		btnEShop.Text = goPublic.GetLanguageValue(1026, "", "", "", "", "", "Default")
		btnOpenInstallerFile.Text = goPublic.GetLanguageValue(1167, "", "", "", "", "", "Default")
		btnCheckForUpdates.Text = goPublic.GetLanguageValue(1024, "", "", "", "", "", "Default")
		btnViewLogFile.Text = goPublic.GetLanguageValue(360, "", "", "", "", "", "Default")
		btnClose.Text = goPublic.GetLanguageValue(215)

		' Reset on each Load, so a form shown again starts without a previous choice.
		Me.Result = -1

		btnActivation.Enabled = goPublic.Script.ActivationEnabled
		btnActivation.Visible = goPublic.Script.ActivationVisible

		btnEShop.Enabled = goPublic.Script.EShopEnabled
		btnEShop.Visible = goPublic.Script.EShopVisible

		' The TileShop button is always hidden and disabled here, whatever the Script settings
		' are.
		btnTileShop.Enabled = False
		btnTileShop.Visible = False
		btnOpenInstallerFile.Enabled = goPublic.Script.AssociationEnabled
		btnOpenInstallerFile.Visible = goPublic.Script.AssociationVisible
		btnCheckForUpdates.Enabled = goPublic.Script.CheckForUpdatesEnabled
		btnCheckForUpdates.Visible = goPublic.Script.CheckForUpdatesVisible

        ' The tree is built only after all button captions and states are set.
        InitControls()
		goPublic.PrepareFixedSizeFormAutoScroll(Me)
	End Sub


    Private Sub frmMyQuo_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ' Escape goes through btnClose_Click, so it sets Result to -1 exactly as the Close button
        ' does.
        If e.KeyCode = Keys.Escape Then btnClose_Click(sender, e)
    End Sub

    Private Sub btnMobileInstaller_Click(sender As Object, e As EventArgs) Handles btnMobileInstaller.Click
        ' The installer path is built from the application folder and the current language; for
        ' example, language "en" gives ApplicationFolder\QuoSetup_Q2_en.exe. A missing file is
        ' logged and reported to the user, while a launch exception is only logged.
        Dim MobileApp As String = goPublic.ApplicationFolder & "\QuoSetup_Q2_" & goPublic.Settings.Language & ".exe"
        If Not IO.File.Exists(MobileApp) Then
            goPublic.LogError(goPublic.Script.ErrorSource, goPublic.Script.ErrorModule, "frmMyQuo", "btnMobileInstaller_Click", "Sub", "FileNotFound", "", False)
            MessageBox.Show(goPublic.GetLanguageValue(1081), CStr(goPublic.Script.Error + goPublic.GetLanguageValue(1082)), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            ' The wait cursor is restored after Process.Start even when the launch throws, because
            ' the Catch absorbs the exception.
            Me.Cursor = Cursors.WaitCursor
            Try
                Process.Start(MobileApp)
            Catch ex As Exception
                goPublic.LogError(goPublic.Script.ErrorSource, goPublic.Script.ErrorModule, "frmMyQuo", "btnMobileInstaller_Click", "Info", ex.Message, "", True)
            End Try
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub btnPreferences_Click(sender As Object, e As EventArgs) Handles btnPreferences.Click
        ' Each of these buttons only records its code and closes; the caller decides what happens
        ' next.
        Me.Result = 1
        Me.Close()
    End Sub

    Private Sub btnActivation_Click(sender As Object, e As EventArgs) Handles btnActivation.Click
        Me.Result = 2
        Me.Close()
    End Sub

    Private Sub btnEShop_Click(sender As Object, e As EventArgs) Handles btnEShop.Click
        Me.Result = 3
        Me.Close()
    End Sub

    Private Sub btnTileShop_Click(sender As Object, e As EventArgs) Handles btnTileShop.Click
        Me.Result = 4
        Me.Close()
    End Sub

    Private Sub btnOpenInstallerFile_Click(sender As Object, e As EventArgs) Handles btnOpenInstallerFile.Click
        Me.Result = 5
        Me.Close()
    End Sub

    Private Sub btnCheckForUpdates_Click(sender As Object, e As EventArgs) Handles btnCheckForUpdates.Click
        Me.Result = 6
        Me.Close()
    End Sub

    Private Sub btnViewLogFile_Click(sender As Object, e As EventArgs) Handles btnViewLogFile.Click
        Me.Result = 7
        Me.Close()
    End Sub

    Private Sub btnRetrievePassword_Click(sender As Object, e As EventArgs) Handles btnRetrievePassword.Click
        ' Uses the stored e-mail when there is one, otherwise asks through frmMyQuoPasswordPrompt.
        ' An entry that is empty after trimming shows an error, and a prompt closed without OK
        ' shows a failure and is logged.
        Dim sEMail As String = goPublic.Script.EMail
        If sEMail <> "" Then
            RetrievePassword(sEMail)
        Else
            Dim MailDlg As New frmMyQuoPasswordPrompt
            If MailDlg.ShowDialog = DialogResult.OK Then
                If MailDlg.txtEmail.Text.Trim <> "" Then
                    RetrievePassword(MailDlg.txtEmail.Text.Trim)
                Else
                    MessageBox.Show("EMailError", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Else
                MessageBox.Show("FailedRetrievePassword" & Environment.NewLine & "TryLater", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                goPublic.LogError(goPublic.Script.ErrorContext, goPublic.Script.ErrorModule, "frmMyQuo", "btnRetrievePassword_Click", "Info", "frmMyQuoPasswordPrompt.DialogResult", "", False)
            End If
        End If
    End Sub

    Private Sub RetrievePassword(sMailAddress As String)
        ' Nothing is sent unless the user confirms. Only an exact "OK_" reply counts as success;
        ' any other reply is thrown, so it reaches the same Catch as network errors and is shown
        ' and logged with the reply as its message.
        If MessageBox.Show("AskConfirmLoadingFromAddress " & sMailAddress & "?", "Confirmation", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.OK Then
            Try
                Dim sCmd As String = "AuID"
                Dim sResponse As String = GetHttpRequest(sCmd, sMailAddress)
                If sResponse = "OK_" Then
                    MessageBox.Show(sResponse & " To" & Environment.NewLine & "PasswordSent" & Environment.NewLine & "PleaseDoubleCheckSpamFolder", "Done", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    Throw New Exception(sResponse)
                End If
            Catch ex As Exception
                MessageBox.Show("Error" & Environment.NewLine & "FailedRetrievePassword", "RetrievePassword", MessageBoxButtons.OK, MessageBoxIcon.Error)
                goPublic.LogError(goPublic.Script.ErrorSource, goPublic.Script.ErrorModule, "frmMyQuo", "btnRetrievePassword_Click", "Sub", ex.Message, "", False)
            End Try
        End If
    End Sub

    Private Sub btnDownloadLinks_Click(sender As Object, e As EventArgs) Handles btnDownloadLinks.Click
        Dim sEMail As String = goPublic.Script.EMail
        ' Unlike password retrieval, there is no prompt fallback: without a stored e-mail it only
        ' shows an error and logs it.
        If sEMail <> "" Then
            If MessageBox.Show("AskConfirmLoadingFromAddress " & sEMail & Environment.NewLine & "AskConfirmLoadLinks", "Confirmation", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.OK Then
                Try
                    Dim sCmd As String = "ML"
                    Dim sResponse As String = GetHttpRequest(sCmd, sEMail)
                    If sResponse = "OK_" Then
                        MessageBox.Show(sResponse & " To" & Environment.NewLine & "DownloadLinksSent" & Environment.NewLine & "PleaseDoubleCheckSpamFolder", "Done", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        Throw New Exception(sResponse)
                    End If
                Catch ex As Exception
                    MessageBox.Show("Error LoadingDownloadLinks" & Environment.NewLine & "TryLater", "DownloadLinks", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    goPublic.LogError(goPublic.Script.ErrorSource, goPublic.Script.ErrorModule, "frmMyQuo", "btnDownloadLinks_Click", "Sub", ex.Message, "", False)
                End Try
            End If
        Else
            MessageBox.Show("EMailError" & Environment.NewLine & "AskActivateQuo", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            goPublic.LogError(goPublic.Script.ErrorSource, goPublic.Script.ErrorModule, "frmMyQuo", "btnDownload_Click", "Info", "EMail Error", "", False)
        End If
    End Sub

    Private Sub btnDeactivate_Click(sender As Object, e As EventArgs) Handles btnDeactivation.Click
        ' Opens the deactivation dialog modally, owned by this form; its outcome is not read and
        ' Result is left unchanged.
        Dim frm As New frmDeactivation
        frm.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Shared by both request buttons. It sets a 3000 ms timeout, writes an ASCII-encoded body
    ''' whose byte count is set as ContentLength, and returns the whole response text. Exceptions
    ''' are not caught here, so the callers' Try blocks turn them into error messages and log
    ''' entries.
    ''' </summary>
    Private Function GetHttpRequest(sCmd As String, sAddress As String) As String
        Dim request As System.Net.HttpWebRequest = CType(System.Net.HttpWebRequest.Create(sCmd), System.Net.HttpWebRequest)
        request.Method = "GET_"
        request.ContentType = "application_json"
        request.Accept = "application_json"
        request.Timeout = 3000
        Dim postData As Object = String.Format("email_0_s_", sAddress)
        Dim body As Byte() = System.Text.Encoding.ASCII.GetBytes(postData)
        request.ContentLength = body.Length
        ' The request stream is written and disposed before GetResponse is called; the Using block
        ' ensures it is closed even if Write throws.
        Using requestStream As IO.Stream = request.GetRequestStream
            requestStream.Write(body, 0, body.Length)
        End Using
        Using response As System.Net.HttpWebResponse = CType(request.GetResponse, System.Net.HttpWebResponse)
            Using responseStream As IO.Stream = response.GetResponseStream
                Using reader As IO.StreamReader = New System.IO.StreamReader(responseStream)
                    Dim sResponse As String = reader.ReadToEnd()
                    Return sResponse
                End Using
            End Using
        End Using
    End Function
End Class
