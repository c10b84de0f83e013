' Builds the main form's popup menus for display units, export, edit and print, and places the
' floating child forms at startup. For each unit kind, CreateDisplayMenus fills a standalone menu
' from a conversion table and stores each unit Id in the item's Description. It checks the item
' that matches the saved setting, then adds the same command objects to the matching submenu of
' DisplayMenu. The click handlers treat each standalone menu as a radio group, store the chosen Id
' in Settings and call DisplayChanged. Option Strict Off is what allows late-bound calls such as
' sender.Checked and sender.Description.
Option Strict Off
Option Explicit On

Imports Zennoza.Script.PublicFunctions

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Create Popup Menus"
    ''' <summary>
    ''' Each menu is cleared before it is refilled, so calling this again rebuilds the lists instead
    ''' of adding duplicates, and the checks follow the current Settings values.
    ''' </summary>
    Public Sub CreateDisplayMenus()
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Display Menu
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim mnu As Crownwood.DotNetMagic.Menus.MenuCommand = Nothing

        mnuDisplayAltitude.Style = Crownwood.DotNetMagic.Common.VisualStyle.IDE2005
        mnuDisplayAltitude.MenuCommands.Clear()

        Dim i As Integer
        Dim m As cPublic.sMetricConversion

        m = New cPublic.sMetricConversion
        ' The loop starts at index 1, so element 0 of Metrics never becomes a menu item; a table
        ' of length 4 gives items for indexes 1 to 3.
        For i = 1 To Metrics.Length - 1
            m = Metrics(i)

            mnu = New Crownwood.DotNetMagic.Menus.MenuCommand(m.DisplayName, AddressOf OnChangeDistanceAltitudeClick)
            ' The Id is kept as text in Description so the click handler can read it back with
            ' Val, and it is compared with the saved setting to decide which item starts checked.
            mnu.Description = m.Id
            If m.Id = Settings.DisplayAltitudeId Then mnu.Checked = True
            mnuDisplayAltitude.MenuCommands.Add(mnu)
        Next


        ' The submenu in DisplayMenu receives the same MenuCommand objects, not copies, so a
        ' Checked change made through mnuDisplayAltitude in the handler is seen by both lists.
        mnu = FindMenuCommand(DisplayMenu, "mnudisplayaltitude")
        mnu.MenuCommands.Clear()
        For i = 0 To mnuDisplayAltitude.MenuCommands.Count - 1
            mnu.MenuCommands.Add(mnuDisplayAltitude.MenuCommands(i))
        Next


        mnuDisplayDistance.Style = Crownwood.DotNetMagic.Common.VisualStyle.IDE2005
        mnuDisplayDistance.MenuCommands.Clear()
        ' Distance draws on the same Metrics table as altitude but uses its own handler and its
        ' own saved setting.
        For i = 1 To Metrics.Length - 1
            m = Metrics(i)

            mnu = New Crownwood.DotNetMagic.Menus.MenuCommand(m.DisplayName, AddressOf OnChangeDistanceDistanceClick)
            mnu.Description = m.Id
            If m.Id = Settings.DisplayDistanceId Then mnu.Checked = True
            mnuDisplayDistance.MenuCommands.Add(mnu)
        Next

        mnu = FindMenuCommand(DisplayMenu, "mnudisplaydistance")
        mnu.MenuCommands.Clear()
        For i = 0 To mnuDisplayDistance.MenuCommands.Count - 1
            mnu.MenuCommands.Add(mnuDisplayDistance.MenuCommands(i))
        Next


        mnuDisplaySpeed.Style = Crownwood.DotNetMagic.Common.VisualStyle.IDE2005
        mnuDisplaySpeed.MenuCommands.Clear()
        ' Speed units come from CSpeed and also skip index 0.
        For i = 1 To CSpeed.Length - 1
            m = CSpeed(i)

            mnu = New Crownwood.DotNetMagic.Menus.MenuCommand(m.DisplayName, AddressOf OnChangeDistanceSpeedClick)
            mnu.Description = m.Id
            If m.Id = Settings.DisplaySpeedId Then mnu.Checked = True
            mnuDisplaySpeed.MenuCommands.Add(mnu)
        Next
        mnu = FindMenuCommand(DisplayMenu, "mnudisplayspeed")
        mnu.MenuCommands.Clear()
        For i = 0 To mnuDisplaySpeed.MenuCommands.Count - 1
            mnu.MenuCommands.Add(mnuDisplaySpeed.MenuCommands(i))
        Next


        mnuDisplayAreaValue.Style = Crownwood.DotNetMagic.Common.VisualStyle.IDE2005
        mnuDisplayAreaValue.MenuCommands.Clear()
        ' Area units come from CArea, following the same skip-index-0 and shared-object pattern.
        For i = 1 To CArea.Length - 1
            m = CArea(i)
            mnu = New Crownwood.DotNetMagic.Menus.MenuCommand(m.DisplayName, AddressOf OnChangeAreaValueClick)
            mnu.Description = m.Id
            If m.Id = Settings.DisplayAreaValueId Then mnu.Checked = True
            mnuDisplayAreaValue.MenuCommands.Add(mnu)
        Next
        mnu = FindMenuCommand(DisplayMenu, "mnudisplayareavalue")
        mnu.MenuCommands.Clear()
        For i = 0 To mnuDisplayAreaValue.MenuCommands.Count - 1
            mnu.MenuCommands.Add(mnuDisplayAreaValue.MenuCommands(i))
        Next
    End Sub


    ''' <summary>
    ''' Clicking the item that is already checked returns at once, so reselecting a unit triggers no
    ''' redraw.
    ''' </summary>
    Private Sub OnChangeDistanceAltitudeClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Check if already chcecked
        If sender.Checked = True Then Exit Sub

        Cursor = Cursors.WaitCursor
        SetInfoText(GetLanguageValue(678))

        Dim mnu As Crownwood.DotNetMagic.Menus.MenuCommand = Nothing
        Dim i As Integer
        ' Every item in the group is unchecked before the sender is checked, so only the clicked
        ' unit shows as selected.
        For i = 0 To mnuDisplayAltitude.MenuCommands.Count - 1
            mnu = mnuDisplayAltitude.MenuCommands(i)
            mnu.Checked = False
        Next


        sender.Checked = True
        ' Val turns the stored Id text back into a number; for example, "3" becomes 3, and text
        ' that is not numeric gives 0.
        Settings.DisplayAltitudeId = Val(sender.Description)

        ' The wait cursor and the status text set above stay in place while DisplayChanged
        ' refreshes altitude values; afterwards both are reset.
        DisplayChanged(eItemPropertiesChanged.Altitude)
        SetInfoText()
        Cursor = Cursors.Default
    End Sub
    Private Sub OnChangeDistanceDistanceClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Check if already chcecked
        If sender.Checked = True Then Exit Sub


        Cursor = Cursors.WaitCursor
        SetInfoText(GetLanguageValue(682))

        Dim mnu As Crownwood.DotNetMagic.Menus.MenuCommand = Nothing
        Dim i As Integer
        For i = 0 To mnuDisplayDistance.MenuCommands.Count - 1
            mnu = mnuDisplayDistance.MenuCommands(i)
            mnu.Checked = False
        Next


        sender.Checked = True
        Settings.DisplayDistanceId = Val(sender.Description)

        ' Unlike the other unit handlers, the distance change passes a second argument, True, to
        ' DisplayChanged.
        DisplayChanged(eItemPropertiesChanged.Distance, True)
        SetInfoText()
        Cursor = Cursors.Default
    End Sub

    Private Sub OnChangeDistanceSpeedClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Check if already chcecked
        If sender.Checked = True Then Exit Sub


        Cursor = Cursors.WaitCursor
        SetInfoText(GetLanguageValue(683))

        Dim mnu As Crownwood.DotNetMagic.Menus.MenuCommand = Nothing
        Dim i As Integer
        For i = 0 To mnuDisplaySpeed.MenuCommands.Count - 1
            mnu = mnuDisplaySpeed.MenuCommands(i)
            mnu.Checked = False
        Next


        sender.Checked = True
        Settings.DisplaySpeedId = Val(sender.Description)

        DisplayChanged(eItemPropertiesChanged.Speed)
        SetInfoText()
        Cursor = Cursors.Default
    End Sub

    Private Sub OnChangeAreaValueClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Check if already chcecked
        If sender.Checked = True Then Exit Sub


        Cursor = Cursors.WaitCursor
        SetInfoText(GetLanguageValue(1486))

        Dim mnu As Crownwood.DotNetMagic.Menus.MenuCommand = Nothing
        Dim i As Integer
        For i = 0 To mnuDisplayAreaValue.MenuCommands.Count - 1
            mnu = mnuDisplayAreaValue.MenuCommands(i)
            mnu.Checked = False
        Next


        sender.Checked = True
        Settings.DisplayAreaValueId = Val(sender.Description)

        DisplayChanged(eItemPropertiesChanged.AreaValue)
        SetInfoText()
        Cursor = Cursors.Default
    End Sub

#End Region

#Region " Export Menu Popup"

    ''' <summary>
    ''' The parent Export command has no handler and only opens its two children; each child stores
    ''' a code string in Description that OnExportClick switches on.
    ''' </summary>
    Private Sub CreateExportMenu()

        Dim nnn As Crownwood.DotNetMagic.Menus.MenuCommand = Nothing
        ExportMenu = New Crownwood.DotNetMagic.Menus.MenuCommand(GetLanguageValue(559))
        ExportMenu.Image = PopupMenuImages.Images("Export")
        nnn = New Crownwood.DotNetMagic.Menus.MenuCommand(GetLanguageValue(376), New EventHandler(AddressOf OnExportClick))
        nnn.Description = "2521"
        ExportMenu.MenuCommands.Add(nnn)

        nnn = New Crownwood.DotNetMagic.Menus.MenuCommand(GetLanguageValue(377), New EventHandler(AddressOf OnExportClick))
        nnn.Description = "2522"
        ExportMenu.MenuCommands.Add(nnn)

    End Sub

    ''' <summary>
    ''' All export actions work on MenuProjectObjects, so that field must already hold the current
    ''' selection when the menu is clicked.
    ''' </summary>
    Private Sub OnExportClick(ByVal sender As Object, e As EventArgs)
        Select Case sender.Description
            Case "2521"
                ' export to file
                ExportToFile(MenuProjectObjects)

            Case "2522"
                ' share file 
                ExportToGps(MenuProjectObjects)

            Case "2523"
                ' share file 
                ExportToMobile(MenuProjectObjects)
        End Select

    End Sub

#End Region

#Region " Edit Menu Popup"

    ''' <summary>
    ''' The edit menu reuses existing commands from projectPopupMenu rather than creating new ones.
    ''' Any command that FindMenuCommand cannot find is skipped, and those found are added in a
    ''' fixed order.
    ''' </summary>
    Sub CreateRightClickEditMenu()
        EditMenu = New Crownwood.DotNetMagic.Menus.MenuCommand(GetLanguageValue(36, "", "", "", "", "", "...", ""))

        Dim m As Crownwood.DotNetMagic.Menus.MenuCommand = Nothing

        m = FindMenuCommand(projectPopupMenu, "mnuprojectrequestupdate")
        If m IsNot Nothing Then EditMenu.MenuCommands.Add(m)

        m = FindMenuCommand(projectPopupMenu, "mnuprojectrequestaddkeywordtags")
        If m IsNot Nothing Then EditMenu.MenuCommands.Add(m)

        m = FindMenuCommand(projectPopupMenu, "mnuprojectrequestduration")
        If m IsNot Nothing Then EditMenu.MenuCommands.Add(m)

        m = FindMenuCommand(projectPopupMenu, "mnuprojectcut")
        If m IsNot Nothing Then EditMenu.MenuCommands.Add(m)

    End Sub
#End Region

#Region " Print Menu Popup"
    Private Sub CreatePrintMenu()

        ' The Description is the same number that GetLanguageValue uses for the caption, and
        ' OnPrintClick switches on that text.
        PrintMenu = New Crownwood.DotNetMagic.Menus.MenuCommand(GetLanguageValue(882), New EventHandler(AddressOf OnPrintClick))
        PrintMenu.Image = PopupMenuImages.Images("Print")
        PrintMenu.Description = "882"

        AdvancedPrintMenu = New Crownwood.DotNetMagic.Menus.MenuCommand(GetLanguageValue(1638, "", "", "", "", "", "...", ""), New EventHandler(AddressOf OnPrintClick))
        AdvancedPrintMenu.Image = PopupMenuImages.Images("AdvancedPrint")
        AdvancedPrintMenu.Description = "1638"

    End Sub
    ''' <summary>
    ''' Both print commands share this handler; only the plain print passes MenuProjectObjects,
    ''' while the advanced print takes no argument.
    ''' </summary>
    Private Sub OnPrintClick(ByVal sender As Object, ByVal e As EventArgs)
        Select Case sender.Description
            Case "882"
                PreparePrint(MenuProjectObjects)
            Case "1638"
                PrepareAdvancedPrint()
        End Select
    End Sub
#End Region

#Region " Static Forms "


    ''' <summary>
    ''' Each floating form gets its saved bounds when LoadFormSettings returns True; otherwise it
    ''' uses a default position relative to the main form.
    ''' </summary>
    Public Sub LoadStaticChildForms()
        Dim L As Integer
        Dim T As Integer
        Dim W As Integer
        Dim H As Integer

        If Settings.LoadFormSettings(fExplorer, L, T, W, H) Then
            fExplorer.Left = L
            fExplorer.Top = T
            fExplorer.Width = W
            fExplorer.Height = H

        Else
            ' The default position keeps the form 20 pixels from the right edge of the client
            ' area; with a client width of 1200 and a form width of 300, Left becomes 880. Top is
            ' set to 40 pixels below mainBar.
            fExplorer.Left = Me.ClientSize.Width - fExplorer.Width - 20
            fExplorer.Top = mainBar.Top + mainBar.Height + 40
        End If

        ' Show(Me) makes the form owned by the main form before Visible is set from the saved
        ' flag, so a form stored as hidden is shown and then hidden again.
        fExplorer.Show(Me)
        fExplorer.Visible = Settings.FormExplorerVisible


        If Settings.LoadFormSettings(fSearch, L, T, W, H) Then
            fSearch.Left = L
            fSearch.Top = T
            fSearch.Width = W
            fSearch.Height = H

        Else
            fSearch.Left = Me.ClientSize.Width - fSearch.Width - 20
            fSearch.Top = mainBar.Top + mainBar.Height + 40
        End If

        fSearch.Show(Me)
        fSearch.Visible = Settings.FormSearchVisible


        ' The map form is loaded and shown only when Script.Settings is True.
        If Script.Settings = True Then
            If Settings.LoadFormSettings(fGoogleMaps, L, T, W, H) Then
                fGoogleMaps.Left = L
                fGoogleMaps.Top = T
                fGoogleMaps.Width = W
                fGoogleMaps.Height = H

            Else
                fGoogleMaps.Left = Me.Left + 20
                fGoogleMaps.Top = mainBar.Top + mainBar.Height + 40
            End If

            fGoogleMaps.Show(Me)
            fGoogleMaps.Visible = Settings.FormGoogleEarthVisible
        End If


        ' Only the saved position is applied here; the form keeps its own width and height.
        If Settings.LoadFormSettings(fSyncMouseToColor, L, T, W, H) Then
            fSyncMouseToColor.Left = L
            fSyncMouseToColor.Top = T

        Else
            fSyncMouseToColor.Left = Me.Left + 20
            ' By default the form sits 20 pixels above the status bar, measured from the bottom of
            ' the main form.
            fSyncMouseToColor.Top = Me.Top + Me.Height - sbarMain.Height - fSyncMouseToColor.Height - 20
        End If

        ' This form is never opened with Show. Its visibility follows MapScreen.SyncMouseToColor,
        ' and ownership is set separately through AddOwnedForm.
        fSyncMouseToColor.Visible = MapScreen.SyncMouseToColor
        Me.AddOwnedForm(fSyncMouseToColor)
    End Sub

#End Region

End Class
