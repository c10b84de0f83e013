' Builds the main form's File and Edit menu bars and handles their clicks. Each rebuild method
' empties its bar, then re-adds commands whose captions come from GetLanguageValue by numeric id.
' Each command's Description holds a fixed key. The click handlers read that key, and for Edit the
' Tag, through late binding, which Option Strict Off allows. They then route it to the Prepare
' calls, print calls, dialogs or Edit.Action. Dispatch keys on Description, not caption, so a key
' added in a rebuild method must also be added to the matching Select Case or If, or its item does
' nothing.
Option Strict Off
Option Explicit On

Imports Crownwood.DotNetMagic.Menus

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


#Region "Menu handlers"

    ''' <summary>
    ''' Re-build menu for file handling
    ''' </summary>
    Private Sub rebuildMenuFile()
        ' One variable is reused for every command, and each command is added to the bar before
        ' the variable is reassigned.
        Dim menuItem As MenuCommand = Nothing

        ' Clearing first means a repeated call replaces the items rather than appending a second
        ' set.
        MenuFileBar.MenuCommands.Clear()

        ' The caption is looked up by id and can change, so the handler never matches on it; the
        ' Description set next is what MenuFile_Click compares.
        menuItem = New MenuCommand(GetLanguageValue(7, "", "", "", "", "", "", ""), Shortcut.CtrlN, New EventHandler(AddressOf MenuFile_Click))
        menuItem.Description = "str55448"
        menuItem.Image = ImageList.Images("str55688")
        MenuFileBar.MenuCommands.Add(menuItem)

        ' Both open items go to PrepareOpen: Ctrl+O passes False, and the Ctrl+Shift+O item below
        ' passes True.
        menuItem = New MenuCommand(GetLanguageValue(8, "", "", "", "", "", "", ""), Shortcut.CtrlO, New EventHandler(AddressOf MenuFile_Click))
        menuItem.Description = "str55458"
        menuItem.Image = ImageList.Images("str55698")
        MenuFileBar.MenuCommands.Add(menuItem)

        menuItem = New MenuCommand(GetLanguageValue(640, "", "", "", "", "", "", ""), Shortcut.CtrlShiftO, New EventHandler(AddressOf MenuFile_Click))
        menuItem.Description = "str55470"
        MenuFileBar.MenuCommands.Add(menuItem)

        ' A command built from text alone, with no shortcut or handler, sits between the open
        ' group and the save group; the same text is added between each later group.
        MenuFileBar.MenuCommands.Add(New MenuCommand("str13550"))

        ' The three save items map in order to PrepareSave(1), (2) and (3); for example, Ctrl+S
        ' raises the key "str55504", which the handler turns into PrepareSave(1).
        menuItem = New MenuCommand(GetLanguageValue(9, "", "", "", "", "", "", ""), Shortcut.CtrlS, New EventHandler(AddressOf MenuFile_Click))
        menuItem.Description = "str55504"
        menuItem.Image = ImageList.Images("str55710")
        MenuFileBar.MenuCommands.Add(menuItem)

        menuItem = New MenuCommand(GetLanguageValue(10, "", "", "", "", "", "", ""), New EventHandler(AddressOf MenuFile_Click))
        menuItem.Description = "str55722"
        MenuFileBar.MenuCommands.Add(menuItem)

        MenuFileBar.MenuCommands.Add(New MenuCommand("str13550"))

        menuItem = New MenuCommand(GetLanguageValue(11, "", "", "", "", "", "", ""), New EventHandler(AddressOf MenuFile_Click))
        menuItem.Description = "str55738"
        MenuFileBar.MenuCommands.Add(menuItem)

        MenuFileBar.MenuCommands.Add(New MenuCommand("str13550"))

        ' Import (Ctrl+I) and export (Ctrl+E) each call a parameterless Prepare method.
        menuItem = New MenuCommand(GetLanguageValue(12, "", "", "", "", "", "", ""), Shortcut.CtrlI, New EventHandler(AddressOf MenuFile_Click))
        menuItem.Description = "str22220"
        menuItem.Image = ImageList.Images("str55768")
        MenuFileBar.MenuCommands.Add(menuItem)

        menuItem = New MenuCommand(GetLanguageValue(13, "", "", "", "", "", "", ""), Shortcut.CtrlE, New EventHandler(AddressOf MenuFile_Click))
        menuItem.Description = "str22546"
        menuItem.Image = ImageList.Images("str55784")
        MenuFileBar.MenuCommands.Add(menuItem)

        MenuFileBar.MenuCommands.Add(New MenuCommand("str13550"))

        menuItem = New MenuCommand(GetLanguageValue(14, "", "", "", "", "", "", ""), Shortcut.CtrlP, New EventHandler(AddressOf MenuFile_Click))
        menuItem.Description = "str37412"
        menuItem.Image = ImageList.Images("str55800")
        MenuFileBar.MenuCommands.Add(menuItem)

        ' This item shows the same image as the print item but routes to PrepareAdvancedPrint
        ' rather than PreparePrint.
        menuItem = New MenuCommand(GetLanguageValue(1638, "", "", "", "", "", "", ""), Shortcut.CtrlShiftA, New EventHandler(AddressOf MenuFile_Click))
        menuItem.Description = "str55516"
        menuItem.Image = ImageList.Images("str55800")
        MenuFileBar.MenuCommands.Add(menuItem)

        menuItem = New MenuCommand(GetLanguageValue(880, "", "", "", "", "", "", ""), Shortcut.CtrlShiftP, New EventHandler(AddressOf MenuFile_Click))
        menuItem.Description = "str30648"
        MenuFileBar.MenuCommands.Add(menuItem)

        MenuFileBar.MenuCommands.Add(New MenuCommand("str13550"))

        ' This item has no shortcut; its click opens the batch converter dialog.
        menuItem = New MenuCommand(GetLanguageValue(1419, "", "", "", "", "", "", ""), New EventHandler(AddressOf MenuFile_Click))
        menuItem.Description = "str55814"
        MenuFileBar.MenuCommands.Add(menuItem)

        MenuFileBar.MenuCommands.Add(New MenuCommand("str13550"))

        menuItem = New MenuCommand(GetLanguageValue(17, "", "", "", "", "", "", ""), New EventHandler(AddressOf MenuFile_Click))
        menuItem.Description = "str39130"
        MenuFileBar.MenuCommands.Add(menuItem)

        MenuFileBar.MenuCommands.Add(New MenuCommand("str13550"))

        ' Ctrl+Q reaches Close on the main form.
        menuItem = New MenuCommand(GetLanguageValue(18, "", "", "", "", "", "", ""), Shortcut.CtrlQ, New EventHandler(AddressOf MenuFile_Click))
        menuItem.Description = "str39294"
        MenuFileBar.MenuCommands.Add(menuItem)

    End Sub

    ''' <summary>
    ''' File menu handler
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MenuFile_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' This is a late-bound read, so sender must expose Description, as every MenuCommand built
        ' in rebuildMenuFile does; a sender without it fails at runtime.
        Dim item As Object = sender.Description

        ' A Description with no matching Case falls through, and the click is ignored.
        Select Case item
            Case "str55448"
                PrepareNew(True, True)
            Case "str55458"
                PrepareOpen(False)
            Case "str55470"
                PrepareOpen(True)
            Case "str55504"
                PrepareSave(1)
            Case "str55722"
                PrepareSave(2)
            Case "str55738"
                PrepareSave(3)
            Case "str55842"
                PrepareSave(4)
            Case "str22220"
                PrepareImport()
            Case "str22546"
                PrepareExport()
            Case "str37412"
                ' Printing acts on whatever SelectionProject holds at the moment of the click.
                PreparePrint(SelectionProject)
            Case "str55516"
                PrepareAdvancedPrint()
            Case "str30648"
                PrintViewArea()
            Case "str55814"
                ' The converter is shown modally, so Dispose runs only after the user closes it.
                Dim converter As New frmBatchConverter
                converter.ShowDialog()
                converter.Dispose()
                converter = Nothing
            Case "str39294"
                Close()
        End Select

    End Sub

    ''' <summary>
    ''' Re-build menu for editing
    ''' </summary>
    Private Sub rebuildMenuEdit()
        ' As in rebuildMenuFile, one variable carries each command until it is added.
        Dim menuItem As MenuCommand = Nothing

        MenuEditBar.MenuCommands.Clear()

        ' For these edit items, MenuEdit_Click passes the Tag assigned below, not the Description,
        ' to Edit.Action.
        menuItem = New MenuCommand(GetLanguageValue(19, "", "", "", "", "", "", ""), Shortcut.CtrlZ, New EventHandler(AddressOf MenuEdit_Click))
        menuItem.Description = "str26890"
        menuItem.Tag = Enums.EditTypes.Undo
        MenuEditBar.MenuCommands.Add(menuItem)

        menuItem = New MenuCommand(GetLanguageValue(20, "", "", "", "", "", "", ""), Shortcut.CtrlShiftZ, New EventHandler(AddressOf MenuEdit_Click))
        menuItem.Description = "str26902"
        menuItem.Tag = Enums.EditTypes.Redo
        MenuEditBar.MenuCommands.Add(menuItem)

        MenuEditBar.MenuCommands.Add(New MenuCommand("str13550"))

        menuItem = New MenuCommand(GetLanguageValue(21, "", "", "", "", "", "", ""), Shortcut.CtrlX, New EventHandler(AddressOf MenuEdit_Click))
        menuItem.Description = "str26914"
        menuItem.Tag = Enums.EditTypes.Cut
        menuItem.Image = ImageList.Images("str55872")
        MenuEditBar.MenuCommands.Add(menuItem)

        menuItem = New MenuCommand(GetLanguageValue(22, "", "", "", "", "", "", ""), Shortcut.CtrlC, New EventHandler(AddressOf MenuEdit_Click))
        menuItem.Description = "str26924"
        menuItem.Tag = Enums.EditTypes.Copy
        menuItem.Image = ImageList.Images("str55882")
        MenuEditBar.MenuCommands.Add(menuItem)

        menuItem = New MenuCommand(GetLanguageValue(23, "", "", "", "", "", "", ""), Shortcut.CtrlV, New EventHandler(AddressOf MenuEdit_Click))
        menuItem.Description = "str26936"
        menuItem.Tag = Enums.EditTypes.Paste
        menuItem.Image = ImageList.Images("str55894")
        MenuEditBar.MenuCommands.Add(menuItem)

        menuItem = New MenuCommand(GetLanguageValue(24, "", "", "", "", "", "", ""), Shortcut.Del, New EventHandler(AddressOf MenuEdit_Click))
        menuItem.Description = "str13748"
        menuItem.Tag = Enums.EditTypes.Delete
        MenuEditBar.MenuCommands.Add(menuItem)

        ' When ApplicationLocked returns True, both the boundary command and the preferences item
        ' are left out, so the menu ends at Delete and the preferences branch of MenuEdit_Click
        ' cannot be reached from this bar.
        If Not ApplicationLocked() Then
            MenuEditBar.MenuCommands.Add(New MenuCommand("str13550"))

            menuItem = New MenuCommand(GetLanguageValue(25, "", "", "", "", "", "", ""), Shortcut.F12, New EventHandler(AddressOf MenuEdit_Click))
            menuItem.Description = "str55620"
            menuItem.Image = ImageList.Images("str55908")
            MenuEditBar.MenuCommands.Add(menuItem)
        End If

    End Sub

    ''' <summary>
    ''' Edit menu handler
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MenuEdit_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Only the preferences item is matched by its Description. Every other item is passed on by
        ' the command in its Tag.
        Dim item As Object = sender.Description

        ' This is a late-bound comparison of the Description against the preferences key; any
        ' other key falls to the Tag-based branch.
        If item = "str55620" Then
            Me.Cursor = Cursors.WaitCursor
            Dim preferences As New frmPreferences
            ' Passing GetMainForm() as owner ties the modal dialog to the main window, and Dispose
            ' follows once the dialog returns.
            preferences.ShowDialog(GetMainForm())
            preferences.Dispose()
        Else
            ' Each edit item carries its command (Enums.EditTypes) in its Tag, whatever the caption's language.
            Edit.Action(sender.Tag)
        End If

    End Sub

#End Region

End Class
