' Builds the main form's View, Options, Plugins and Windows menus and handles their clicks. Every
' clickable command gets a Description string, and the click handlers switch on that string, so
' the text set when a menu is built must match its Case label exactly; the visible captions come
' from language lookups and may differ. View clicks toggle bars and save the state to settings,
' then resize the map and redraw it. Full-screen mode reuses the Windows menu handler by finding
' its commands by Description. Options clicks open or close a tool form whose Tag repeats the
' Description. Plugin commands carry the plugin key in Tag.
Imports QuoScript.Script
Imports Crownwood.DotNetMagic.Controls
Imports Crownwood.DotNetMagic.Menus
Imports Crownwood.DotNetMagic.Common

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Declarations"
    ''' <summary>
    ''' Set by the full-screen branch just before it calls OnExplorerWindowClick; OnViewMenuClick
    ''' then recomputes and redraws the map itself once the switch is done.
    ''' </summary>
    Private m_DontRedrawImmediately As Boolean
    ''' <summary>
    ''' Result of Plugin.FindPlugins, also handed to PluginArray; Nothing when the search returns no
    ''' plug-ins.
    ''' </summary>
    Private m_PluginString() As Plugin.AvailablePlugin

#End Region

    ''' <summary>
    ''' Clears the View menu before rebuilding it, so calling this again does not duplicate items.
    ''' Only the MenuBar and StatusBar commands start with a check mark, taken from the saved
    ''' settings.
    ''' </summary>
    Private Sub m_InitViewMenu()
        Dim mnuCommand As MenuCommand = Nothing
        mnuView.MenuCommands.Clear()
        ' The Description, not the translated caption, is what OnViewMenuClick matches on;
        ' changing this text without changing the Case label makes the item do nothing.
        mnuCommand = New MenuCommand(goPublic.GetLanguageValue(26, "", "", "", "", "", "", ""), AddressOf OnViewMenuClick)
        mnuCommand.Description = "Shows or hides the MenuBar"
        mnuCommand.Checked = goPublic.Settings.ViewToolbar
        mnuView.MenuCommands.Add(mnuCommand)

        mnuCommand = New MenuCommand(goPublic.GetLanguageValue(27, "", "", "", "", "", "", ""), AddressOf OnViewMenuClick)
        mnuCommand.Description = "Shows or hides the StatusBar"
        mnuCommand.Checked = goPublic.Settings.ViewStatusBar
        mnuView.MenuCommands.Add(mnuCommand)

        mnuView.MenuCommands.Add(New MenuCommand("-"))

        ' This command and the next three have no matching Case in OnViewMenuClick, so a click
        ' falls into Case Else and only restores the cursor.
        mnuCommand = New MenuCommand(goPublic.GetLanguageValue(389, "", "", "", "", "", "", ""), AddressOf OnViewMenuClick)
        mnuCommand.Description = "Shows or hides the mini toolbar"
        mnuView.MenuCommands.Add(mnuCommand)

        mnuCommand = New MenuCommand(goPublic.GetLanguageValue(679, "", "", "", "", "", "", ""), AddressOf OnViewMenuClick)
        mnuCommand.Description = "Shows or hides the top toolbar"
        mnuView.MenuCommands.Add(mnuCommand)

        mnuCommand = New MenuCommand(goPublic.GetLanguageValue(680, "", "", "", "", "", "", ""), AddressOf OnViewMenuClick)
        mnuCommand.Description = "Shows or hides the Quickbar for fast access"
        mnuView.MenuCommands.Add(mnuCommand)

        mnuCommand = New MenuCommand(goPublic.GetLanguageValue(681, "", "", "", "", "", "", ""), AddressOf OnViewMenuClick)
        mnuCommand.Description = "Shows or hides the QuickAction bar"
        mnuView.MenuCommands.Add(mnuCommand)

        mnuCommand = New MenuCommand(goPublic.GetLanguageValue(1473, "", "", "", "", "", "", ""), AddressOf OnViewMenuClick)
        mnuCommand.Description = "Shows or hides the layer menu bar at top"
        mnuView.MenuCommands.Add(mnuCommand)

        mnuView.MenuCommands.Add(New MenuCommand("-"))

        ' Its Description is also the full-screen Case label; F11 triggers the same handler as a
        ' click.
        mnuCommand = New MenuCommand(goPublic.GetLanguageValue(684, "", "", "", "", "", "", ""), Shortcut.F11, AddressOf OnViewMenuClick)
        mnuCommand.Description = "Switches to full screen view"
        mnuCommand.Image = imglMain.Images("FULLSCREEN.PNG")
        mnuView.MenuCommands.Add(mnuCommand)
    End Sub

    ''' <summary>
    ''' sender is typed Object, so Description and Checked are resolved at run time against the
    ''' MenuCommand that raised the click.
    ''' </summary>
    Private Sub OnViewMenuClick(ByVal sender As Object, ByVal e As EventArgs)
        Me.Cursor = Cursors.WaitCursor

        Select Case sender.Description

            Case "Shows or hides the MenuBar" 'toolbar
                ' Flips the check mark first, then uses the new state both to show or hide the bar
                ' and to save the choice, so the next start-up matches.
                If sender.Checked = True Then
                    sender.Checked = False
                Else
                    sender.Checked = True
                End If
                mainBar.Visible = CType(sender.Checked, Boolean)
                goPublic.Settings.ViewToolbar = CType(sender.Checked, Boolean)

            Case "Shows or hides the StatusBar" 'statusbar
                If sender.Checked = True Then
                    sender.Checked = False
                Else
                    sender.Checked = True
                End If
                sbarMain.Visible = CType(sender.Checked, Boolean)
                goPublic.Settings.ViewStatusBar = CType(sender.Checked, Boolean)
            ' mnuMain.Visible picks the direction. Entering full screen hides the menu, toolbar
            ' and status bar. Leaving restores the bars from the saved settings rather than from
            ' their state before the switch, so a bar the user had turned off stays off.
            Case "Switches to full screen view" 'fullscreen
                Dim iMnu As MenuCommand = Nothing
                If mnuMain.Visible Then
                    mnuMain.Visible = False
                    mainBar.Visible = False
                    sbarMain.Visible = False
                    ' The command is found by Description, so this text must match the one set in
                    ' m_InitWindowsMenu; if it is not found, iMnu stays Nothing when passed on.
                    iMnu = goPublic.FindMenuCommand(mnuExplorer, "Closes the focused tool window")
                    m_DontRedrawImmediately = True
                    Me.OnExplorerWindowClick(iMnu, Nothing)
                Else
                    mnuMain.Visible = True
                    mainBar.Visible = goPublic.Settings.ViewToolbar
                    sbarMain.Visible = goPublic.Settings.ViewStatusBar
                    iMnu = goPublic.FindMenuCommand(mnuExplorer, "Makes the next tool window closable")
                    m_DontRedrawImmediately = True
                    Me.OnExplorerWindowClick(iMnu, Nothing)
                End If
                goPublic.RefreshWindows()
            ' Unmatched commands return here, skipping the map resize and redraw below.
            Case Else
                Me.Cursor = Cursors.Default
                Exit Sub
        End Select

        ' Showing or hiding bars changes picMap's client area, so the map screen size is re-read
        ' before the coordinates are recalculated.
        goPublic.MapScreen.Xpix = picMap.ClientSize.Width
        goPublic.MapScreen.Ypix = picMap.ClientSize.Height
        ' Clamps each size to at least 1 pixel; if picMap has collapsed to 0 by 300, the map
        ' screen becomes 1 by 300.
        If goPublic.MapScreen.Xpix < 1 Then goPublic.MapScreen.Xpix = 1
        If goPublic.MapScreen.Ypix < 1 Then goPublic.MapScreen.Ypix = 1
        goPublic.CalculateMapScreenCoordinates()

        ' Full redraw with every flag set, followed by the license overlay on the new map size.
        goPublic.RedrawScreen(True, True, True, True, True)
        goPublic.RedrawLicensesOnMap()
    End Sub

    ''' <summary>
    ''' Rebuilds the Options menu with four commands. Their Descriptions are also used as Tags of
    ''' the tool forms they open, which is how OnOptionsMenuClick finds an open form again.
    ''' </summary>
    Private Sub m_InitOptionsMenu()

        Dim mnuCommand As MenuCommand = Nothing

        mnuOptions.MenuCommands.Clear()

        mnuCommand = New MenuCommand(goPublic.GetLanguageValue(1563, "", "", "", "", "", "", ""), AddressOf OnOptionsMenuClick)
        mnuCommand.Description = "Quo options"
        mnuOptions.MenuCommands.Add(mnuCommand)

        mnuCommand = New MenuCommand(goPublic.GetLanguageValue(597, "", "", "", "", "", "", ""), AddressOf OnOptionsMenuClick)
        mnuCommand.Description = "QuoTrails options"
        mnuOptions.MenuCommands.Add(mnuCommand)

        mnuCommand = New MenuCommand(goPublic.GetLanguageValue(818, "", "", "", "", "", "", ""), AddressOf OnOptionsMenuClick)
        mnuCommand.Description = "QuoSaves options"
        mnuOptions.MenuCommands.Add(mnuCommand)

        mnuCommand = New MenuCommand(goPublic.GetLanguageValue(203, "", "", "", "", "", "", ""), AddressOf OnOptionsMenuClick)
        mnuCommand.Description = "Map tile options"
        mnuOptions.MenuCommands.Add(mnuCommand)

    End Sub

    ''' <summary>
    ''' When no plug-ins are found the menu is hidden and returns before Clear, so any earlier items
    ''' stay in place. Plug-ins marked not visible get no command, and each command keeps the
    ''' plug-in key in Tag.
    ''' </summary>
    Private Sub m_InitAvailablePlugins()

        Dim I As Integer
        Dim mnuCommand As MenuCommand = Nothing

        m_PluginString = Plugin.FindPlugins()
        PluginArray = m_PluginString        ' LoadPluginWithFocus looks the clicked plug-in up here
        If m_PluginString Is Nothing Then
            mnuPlugins.Visible = False
            Exit Sub
        End If

        mnuPlugins.MenuCommands.Clear()

        For I = 0 To m_PluginString.Length - 1
            If m_PluginString(I).Visible = False Then Continue For
            ' The English menu text is used for caption, Description and Text alike, so no
            ' language lookup applies to plug-in items.
            mnuCommand = New MenuCommand(m_PluginString(I).MenuTextEN, AddressOf OnPluginMenuClick)
            mnuCommand.Description = m_PluginString(I).MenuTextEN
            mnuCommand.Text = m_PluginString(I).MenuTextEN
            mnuCommand.Tag = m_PluginString(I).Key
            mnuPlugins.MenuCommands.Add(mnuCommand)

        Next
    End Sub

    Private Sub OnPluginMenuClick(ByVal sender As Object, ByVal e As EventArgs)
        LoadPluginWithFocus(sender.Tag) ''Every plugin must have a unique key !
    End Sub

    ''' <summary>
    ''' For each command, an unchecked state creates and shows a new tool form owned by this form,
    ''' and a checked state closes the form found by its Tag. This handler reads Checked but never
    ''' sets it. Unknown Descriptions match no Case and just restore the cursor.
    ''' </summary>
    Private Sub OnOptionsMenuClick(ByVal sender As Object, ByVal e As EventArgs)

        Me.Cursor = Cursors.WaitCursor

        Select Case sender.Description

            Case "QuoTrails options"
                Dim liveGpsForm As frmLiveGps = Nothing
                If sender.Checked = False Then
                    liveGpsForm = New frmLiveGps
                    ' The Tag must equal the string passed to GetLoadedForm below, or the form can
                    ' no longer be found and closed from this menu.
                    liveGpsForm.Tag = "QuoTrails options"
                    liveGpsForm.Show(Me)
                Else
                    liveGpsForm = CType(GetLoadedForm("QuoTrails options"), frmLiveGps)
                    If liveGpsForm IsNot Nothing Then liveGpsForm.Close()
                End If

            Case "QuoSaves options"
                Dim profileForm As frmProfile = Nothing
                If sender.Checked = False Then
                    profileForm = New frmProfile
                    profileForm.Tag = "QuoSaves options"
                    profileForm.Show(Me)
                Else
                    profileForm = CType(GetLoadedForm("QuoSaves options"), frmProfile)
                    If profileForm IsNot Nothing Then profileForm.Close()
                End If

            Case "Map tile options"
                Dim view3DForm As frm3DView = Nothing
                If sender.Checked = False Then
                    view3DForm = New frm3DView
                    view3DForm.Tag = "Map tile options"
                    ' The 3D form is shown only if Init3D succeeds; otherwise it is disposed
                    ' unshown.
                    If view3DForm.Init3D() Then
                        view3DForm.Show(Me)
                    Else
                        view3DForm.Dispose()
                    End If
                Else
                    view3DForm = CType(GetLoadedForm("Map tile options"), frm3DView)
                    If view3DForm IsNot Nothing Then view3DForm.Close()
                End If

            Case "Quo options"
                Dim quickDistanceForm As frmQuickDistance = Nothing
                If sender.Checked = False Then
                    quickDistanceForm = New frmQuickDistance
                    quickDistanceForm.Tag = "Quo options"
                    quickDistanceForm.Show(Me)
                Else
                    quickDistanceForm = CType(GetLoadedForm("Quo options"), frmQuickDistance)
                    If quickDistanceForm IsNot Nothing Then quickDistanceForm.Close()
                End If

        End Select

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Rebuilds the Windows menu. The Google Earth item is added only when the script server flag
    ''' is true, so item positions shift between runs. The full-screen toggle therefore looks
    ''' commands up by Description rather than by index.
    ''' </summary>
    Private Sub m_InitWindowsMenu()
        Dim mnuCommand As MenuCommand = Nothing

        mnuExplorer.MenuCommands.Clear()

        mnuCommand = New MenuCommand(goPublic.GetLanguageValue(28, "", "", "", "", "", "", ""), Shortcut.F5, AddressOf OnExplorerWindowClick) 'Explorer
        mnuCommand.Description = "Shows or hides explorer tool window"

        ' Initial check states come from the saved visibility of each tool window.
        mnuCommand.Checked = goPublic.Settings.FormExplorerVisible
        mnuExplorer.MenuCommands.Add(mnuCommand)

        mnuCommand = New MenuCommand(goPublic.GetLanguageValue(1333, "", "", "", "", "", "", ""), Shortcut.F3, AddressOf OnExplorerWindowClick)
        mnuCommand.Description = "Shows or hides search form"

        mnuCommand.Checked = goPublic.Settings.FormSearchVisible
        mnuExplorer.MenuCommands.Add(mnuCommand)

        'add Google Earth button only if Script is running
        If goPublic.Script.getServerBool = True Then
            mnuCommand = New MenuCommand(goPublic.GetLanguageValue(1716, "", "", "", "", "", "", ""), AddressOf OnExplorerWindowClick) 'Google Earth
            mnuCommand.Description = "Shows or hides the Google Earth tool"

            mnuCommand.Checked = goPublic.Settings.FormGoogleEarthVisible
            mnuExplorer.MenuCommands.Add(mnuCommand)
        End If

        mnuCommand = New MenuCommand("-")
        mnuCommand.Description = "Separator"
        mnuExplorer.MenuCommands.Add(mnuCommand)

        ' A second separator is added hidden, so it takes no space in the menu.
        mnuCommand = New MenuCommand("-")
        mnuCommand.Description = "Separator"
        mnuCommand.Visible = False
        mnuExplorer.MenuCommands.Add(mnuCommand)

        ' The F9 and F10 commands are the ones OnViewMenuClick locates by Description when
        ' switching full screen, so their Description strings must stay unchanged.
        mnuCommand = New MenuCommand(goPublic.GetLanguageValue(31, "", "", "", "", "", "", ""), Shortcut.F9, AddressOf OnExplorerWindowClick)
        mnuCommand.Description = "Makes the next tool window closable"
        mnuExplorer.MenuCommands.Add(mnuCommand)

        mnuCommand = New MenuCommand(goPublic.GetLanguageValue(32, "", "", "", "", "", "", ""), Shortcut.F10, AddressOf OnExplorerWindowClick)
        mnuCommand.Description = "Closes the focused tool window"
        mnuExplorer.MenuCommands.Add(mnuCommand)

        mnuExplorer.MenuCommands.Add(New MenuCommand("-")) 'Separator

        mnuCommand = New MenuCommand(goPublic.GetLanguageValue(1631, "", "", "", "", "", "", ""), AddressOf OnExplorerWindowClick)
        ' An empty Description means this command has no text to match on in a handler that
        ' switches on Description.
        mnuCommand.Description = ""
        mnuExplorer.MenuCommands.Add(mnuCommand)

        mnuExplorer.MenuCommands.Add(New MenuCommand("-")) 'Separator

        ' Starts checked when transparency is enabled in the saved settings.
        mnuCommand = New MenuCommand(goPublic.GetLanguageValue(33, "", "", "", "", "", "", ""), AddressOf OnExplorerWindowClick) 'Transparent
        mnuCommand.Description = "Set the focused tool window transparent"
        mnuCommand.Checked = goPublic.Settings.FormTransparencyEnabled
        mnuExplorer.MenuCommands.Add(mnuCommand)

    End Sub
End Class
