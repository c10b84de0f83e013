' Builds the About/Tools menu of the main form and handles its clicks. InitAboutToolsMenu fills
' AboutToolsMenu with localized captions, and each command's Description is the key that
' AboutToolsMenuClick matches to pick an action. Optional entries appear only when the matching
' Script flag is on, so the handler must tolerate commands that were never added.
' GetMapMenuCommand looks up a real-time map command by its key.
Imports System.IO
Imports System.Security.Permissions
Imports VeldaRix
Imports DravaRex.Common
Imports DravaRex.Settings
Imports DravaRex.Actions
Imports Crownwood.DotNetMagic.Menus
Imports Crownwood.DotNetMagic.Common
Imports Crownwood.DotNetMagic.Controls
Imports FlexCell
Imports DravaRex.QuoTools
Imports DravaRex.Stream
Imports DravaRex.QuoTrail
Imports DravaRex.Drawing
Imports DravaRex.Local
Imports DravaRex.TopoRoad
Imports DravaRex.Temporary
Imports DravaRex.VisibleTemporarySymbols
Imports QuareRo.QuareRo
Imports DravaRex.Database
Imports DravaRex.SelectDb
Imports DravaRex.SelectFolder
Imports DravaRex.EnterComment
Imports DravaRex.InputBox
Imports DravaRex.Printer
Imports DravaRex.Qdb
Imports DravaRex.CellsDictionary
Imports DravaRex.ToolTip
Imports DravaRex.FolderTree
Imports DravaRex.Selection
Imports DravaRex.Data
Imports DravaRex.Mms
Imports DravaRex.Serial

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

#Region "Declarations"

#End Region

#Region "Menu"

	''' <summary>
	''' Rebuilds the menu from scratch, so calling it again after Script flags change shows the
	''' current set of entries. Captions come from GetLanguageValue by text number, while the
	''' English Description stays fixed for dispatch.
	''' </summary>
	Private Sub InitAboutToolsMenu()
		Dim Command As MenuCommand

		' Clearing first keeps repeated calls from appending a second copy of every entry.
		AboutToolsMenu.MenuCommands.Clear()

		' About is the only entry given a keyboard shortcut (F1). It and the next separator are
		' always present.
		Command = New MenuCommand(GetLanguageValue(34, "", "", "", "", "", "", ""), Shortcut.F1, AddressOf AboutToolsMenuClick)
		With Command
			.Description = "About"
			.Image = Images.Images("info.bmp")
		End With
		AboutToolsMenu.MenuCommands.Add(Command)

		Command = New MenuCommand("-")
		AboutToolsMenu.MenuCommands.Add(Command)

		'License
		If Script.License = True Then
			Command = New MenuCommand(GetLanguageValue(1024, "", "", "", "", "", "", ""), AddressOf AboutToolsMenuClick)
			With Command
				.Description = "License"
				.Image = Images.Images("license.bmp")
			End With
			AboutToolsMenu.MenuCommands.Add(Command)
			Command = New MenuCommand("-")
			AboutToolsMenu.MenuCommands.Add(Command)
		End If

		If Script.AllowControlPanel = True Then
			Command = New MenuCommand(GetLanguageValue(1167, "", "", "", "", "", "", ""), AddressOf AboutToolsMenuClick)
			With Command
				.Description = "Open installer file"
				.Image = Images.Images("control_panel.bmp")
			End With
			AboutToolsMenu.MenuCommands.Add(Command)
			Command = New MenuCommand("-")
			AboutToolsMenu.MenuCommands.Add(Command)
		End If

		If Script.TraceDebugExecutable = True Then
			Command = New MenuCommand(GetLanguageValue(1018, "", "", "", "", "", "", ""), AddressOf AboutToolsMenuClick)
			With Command
				.Description = "Exception log"
				.Image = Images.Images("exception_log.bmp")
			End With
			AboutToolsMenu.MenuCommands.Add(Command)
			Command = New MenuCommand("-")
			AboutToolsMenu.MenuCommands.Add(Command)
		End If

		Command = New MenuCommand(GetLanguageValue(360, "", "", "", "", "", "", ""), AddressOf AboutToolsMenuClick)
		With Command
			.Description = "View logfile"
			.Image = Images.Images("logfiles.bmp")
		End With
		AboutToolsMenu.MenuCommands.Add(Command)

		Command = New MenuCommand("-")
		AboutToolsMenu.MenuCommands.Add(Command)
		If Script.MyQuoEnabled = True Then
			' Script.ProductName is passed as a substitution argument so the caption can name the
			' product.
			Command = New MenuCommand(GetLanguageValue(1391, CStr(Script.ProductName), "", "", "", "", "", ""), AddressOf AboutToolsMenuClick)
			With Command
				.Description = "Select MyQuo"
				.Image = Images.Images("log_file.bmp")
			End With
			AboutToolsMenu.MenuCommands.Add(Command)
			Command = New MenuCommand("-")
			AboutToolsMenu.MenuCommands.Add(Command)
		End If
		If Script.HelpAvailable = True Then
			Command = New MenuCommand(GetLanguageValue(1026, "", "", "", "", "", "", ""), AddressOf AboutToolsMenuClick)
			With Command
				.Description = "Help"
				.Image = Images.Images("help.bmp")
			End With
			AboutToolsMenu.MenuCommands.Add(Command)
		End If

		If Script.PlugInsEnabled = True Then
			Command = New MenuCommand(GetLanguageValue(1413, "", "", "", "", "", "", ""), AddressOf AboutToolsMenuClick)
			With Command
				.Description = "Plug-Ins"
			End With
			AboutToolsMenu.MenuCommands.Add(Command)
		End If

		' The separator before Tools appears only when plug-ins or logging is enabled. With
		' neither set, Help, if shown, sits directly above Tools.
		If Script.PlugInsEnabled = True Or Script.LogEnabled = True Then
			Command = New MenuCommand("-")
			AboutToolsMenu.MenuCommands.Add(Command)
		End If

		Command = New MenuCommand(GetLanguageValue(359, "", "", "", "", "", "", ""), AddressOf AboutToolsMenuClick)
		With Command
			.Description = "Tools"
		End With
		AboutToolsMenu.MenuCommands.Add(Command)

	End Sub

	''' <summary>
	''' Dispatches on the sender's Description, read late-bound, so any object with that property
	''' can drive it. The MyQuo branch calls this method that way. A Description with no matching
	''' Case does nothing.
	''' </summary>
	Private Sub AboutToolsMenuClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Select Case sender.Description
			Case "About"
				Script.ShowAbout()
			Case "Exception log"
				Script.ShowExceptionLog()
			Case "Help"
				Script.ShowHelp()
			Case "Advanced exceptions"
				Script.DisableAdvancedExceptionsLogging()
			Case "License"
				Script.ShowLicense()
			Case "Open installer file"
				Dim OpenFolderDlg As New OpenFileDialog
				OpenFolderDlg.Title = GetLanguageValue(1167, "", "", "", "", "", "Select installer file", "")
				OpenFolderDlg.Filter = GetLanguageValue(1168, CStr(Script.ProductName), "", "", "", "", "", "")
				OpenFolderDlg.InitialDirectory = Settings.LastFolderOpenInstallerFile
				' RestoreDirectory is switched on only when the remembered folder no longer
				' exists.
				OpenFolderDlg.RestoreDirectory = Not Directory.Exists(Settings.LastFolderOpenInstallerFile)
				If OpenFolderDlg.ShowDialog(Me) = DialogResult.OK Then
					' The folder is saved before the script runs, so the next dialog opens there
					' even if the script fails. Windows are refreshed before the file is handed to
					' RunScriptFile.
					Settings.LastFolderOpenInstallerFile = Path.GetDirectoryName(OpenFolderDlg.FileName)
					RefreshWindows()
					RunScriptFile(OpenFolderDlg.FileName)
				End If
				OpenFolderDlg.Dispose()
			Case "View logfile"
				Dim frm As New frmLogFile
				frm.ShowDialog(GetMainForm)
				frm.Dispose()
			Case "Select MyQuo"
				Dim frm As New frmMyQuo
				frm.ShowDialog(GetMainForm)
				' The MyQuo dialog's Result chooses an action, which is carried out by calling the
				' menu handlers with the command FindMenuCommand looks up. For example, Result 7
				' finds the "View logfile" command, re-enters this method and shows frmLogFile.
				' Result 1 goes to the sales tools handler. Any value outside 1 to 7 does nothing.
				Select Case frm.Result
					Case 1
						SalesToolsMenuItemClick(FindMenuCommand(CustomToolsMenu, "Data handling"), e)
					Case 2
						AboutToolsMenuClick(FindMenuCommand(AboutToolsMenu, "Exception log"), e)
					Case 3
						AboutToolsMenuClick(FindMenuCommand(AboutToolsMenu, "Help"), e)
					Case 4
						AboutToolsMenuClick(FindMenuCommand(AboutToolsMenu, "Advanced exceptions"), e)
					Case 5
						AboutToolsMenuClick(FindMenuCommand(AboutToolsMenu, "Open installer file"), e)
					Case 6
						AboutToolsMenuClick(FindMenuCommand(AboutToolsMenu, "License"), e)
					Case 7
						AboutToolsMenuClick(FindMenuCommand(AboutToolsMenu, "View logfile"), e)
				End Select
				' The frmMyQuo form is disposed only after the chosen follow-up action has
				' finished, since that action runs before this line.
				frm.Dispose()
			Case "Plug-Ins"
				Script.ShowPlugIns()
			Case "Quo Central"
				Exit Sub
			Case "Reset exceptions"
				Script.ResetExceptionsLog()

		End Select
	End Sub

#End Region

#Region "Get"

	''' <summary>
	''' Walks RealTimeMapsMenu in order and returns the menu command of the first entry whose Key
	''' equals the given key. With entries keyed "A", "B" and "B", asking for "B" returns the second
	''' entry's command. An unknown key, or an empty list, returns Nothing.
	''' </summary>
	Public Function GetMapMenuCommand(ByVal Key As String) As MenuCommand
		Dim Item As sRealTimeMapsMenu = Nothing
		For I As Integer = 0 To RealTimeMapsMenu.Count - 1
			Item = CType(RealTimeMapsMenu.Item(I), sRealTimeMapsMenu)
			If Item.Key = Key Then Return Item.mc
		Next
		Return Nothing
	End Function

#End Region

End Class
