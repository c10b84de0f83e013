' Manages the main form's child windows. It finds owned forms by Tag and queries them through
' late-bound members, catching failures so that forms lacking those members are passed over. From
' the children that report a valid right-click context, it builds the shared map popup menu; each
' item keeps its command id in Description and its child in Tag, so clicks route back to that
' child's DoMenuCmd. It keeps LoadedForms in step with the Loaded Forms menu by rebuilding the
' menu after each add and each successful remove. It opens startup plugins by invoking the same
' click handlers a user click would.
Imports DravaRex
Imports Zennoza.Globals
Imports Zennoza.Globals.modGlobals

Imports System.Web
Imports System.Web.Services.Protocols

Imports System.Runtime.InteropServices


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Static Variables"
#End Region

#Region "Form Functions"


    ''' <summary>
    ''' Searches only OwnedForms and compares each form's Tag to Key through late binding. The first
    ''' match in owner order wins, and the result is Nothing when no owned form carries the key.
    ''' </summary>
    Public Function GetChildForm(ByVal Key As String) As Object
        ''Only Returns the first instance found
        Dim aChildForm As Object = Nothing
        For i1 As Integer = 0 To Me.OwnedForms.Length - 1
            aChildForm = Me.OwnedForms(i1)
            If aChildForm.Tag = Key Then
                Return aChildForm
            End If
        Next
        Return Nothing
    End Function

    Public Function IsChildDrawingActive() As Boolean
        ''Returns true if any child form is both showing and a child drawing
        Dim aChildForm As Object = Nothing
        ' Each member is read inside its own Try, so an owned form without IsChildDrawing or
        ' IsShowing counts as false instead of stopping the scan. IsShowing is only read after
        ' IsChildDrawing is true.
        For i1 As Integer = 0 To Me.OwnedForms.Length - 1
            aChildForm = Me.OwnedForms(i1)
            Dim IsChildDrawing As Boolean = False
            Try
                IsChildDrawing = aChildForm.IsChildDrawing
            Catch ex As Exception : End Try
            If IsChildDrawing Then
                Dim IsShowing As Boolean = False
                Try
                    IsShowing = aChildForm.IsShowing
                Catch ex As Exception : End Try
                If IsShowing Then Return True
            End If

        Next
        'Must be false
        Return False
    End Function

    ''' <summary>
    ''' A child qualifies only when both IsRightClickMenuValid and IsRightClickMenuContext are true,
    ''' in that order. The result keeps owner order, and its count decides whether
    ''' CreateChildRightClickMenu nests submenus.
    ''' </summary>
    Public Function GetActiveRightClickMenuChildren() As ArrayList
        ''Only Returns the first instance found of each child menu type
        Dim MapChildMenus As New ArrayList()

        Dim aChildForm As Object = Nothing
        For i1 As Integer = 0 To Me.OwnedForms.Length - 1
            aChildForm = Me.OwnedForms(i1)
            Dim IsRightClickMenuValid As Boolean = False
            Try
                IsRightClickMenuValid = aChildForm.IsRightClickMenuValid
            Catch ex As Exception
                ' Jumping to Tag001 skips the rest of this form and moves on to the next one, so a
                ' form without these members is left out of the list.
                GoTo Tag001
            End Try
            If IsRightClickMenuValid Then
                ''Child is showing
                Dim IsRightClickMenuContext As Boolean = False
                Try
                    IsRightClickMenuContext = aChildForm.IsRightClickMenuContext
                Catch ex As Exception
                    GoTo Tag001
                End Try
                If IsRightClickMenuContext Then
                    ''Child has the context of the current map for its process
                    ''Therefore add to the list because they can work on the current map
                    MapChildMenus.Add(aChildForm)
                End If
            End If
Tag001:
        Next
        Return MapChildMenus

    End Function

    ''' <summary>
    ''' The else branch reads element 0, so the list must hold at least one child. With two or more
    ''' children, each child gets its own submenu headed by its disabled name and a separator. With
    ''' exactly one, those items go straight into the popup.
    ''' </summary>
    Public Sub CreateChildRightClickMenu(ByVal ActiveRightClickMenuChildren As ArrayList, ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ''Creates a list of other applicable children that can do something to the map
        ''Provides a list of options for each child based upon the children built in menu
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        goPublic.SetInfoText(goPublic.GetLanguageValue(387), False)

        Dim aParentCommand As Crownwood.DotNetMagic.Menus.MenuCommand = Nothing
        Dim aCommand As Crownwood.DotNetMagic.Menus.MenuCommand = Nothing



        ' The popup is shared, so old items are cleared first; otherwise commands from the
        ' previous right-click would stay in the menu.
        goPublic.MapPopupMenu.MenuCommands.Clear()


        If ActiveRightClickMenuChildren.Count > 1 Then
            ''There is more than one child so need to create submenus
            For Each _Child In ActiveRightClickMenuChildren
                aParentCommand = New Crownwood.DotNetMagic.Menus.MenuCommand(_Child.GetDisplayName)
                goPublic.MapPopupMenu.MenuCommands.Add(aParentCommand)

                ''Name of the child window
                aCommand = New Crownwood.DotNetMagic.Menus.MenuCommand(_Child.GetDisplayName)
                aCommand.Enabled = False
                aParentCommand.MenuCommands.Add(aCommand)

                ''Add a dash
                aCommand = New Crownwood.DotNetMagic.Menus.MenuCommand("-")
                aParentCommand.MenuCommands.Add(aCommand)

                For Each _mc As cMenuCmdInfo In _Child.GetMenuCmds
                    aCommand = New Crownwood.DotNetMagic.Menus.MenuCommand(_mc.Name)
                    aCommand.Checked = _mc.Checked
                    aCommand.Description = _mc.Id
                    aCommand.Image = _mc.Img
                    ' Tag holds the child object and Description holds the command id, and
                    ' OnChildClick needs both to send the command back to the right child.
                    aCommand.Tag = _Child
                    ' The "LoadMaps" and "ActiveMaps" ids become submenus filled from main-form
                    ' data and get no Click handler. Every other id is sent to the child.
                    Select Case aCommand.Description
                        Case "LoadMaps"
                            LoadedMapMenus_Populate(aCommand)
                        Case "ActiveMaps"
                            ActiveMapMenus_Populate(aCommand)
                        Case Else
                            AddHandler aCommand.Click, AddressOf OnChildClick
                    End Select

                    aParentCommand.MenuCommands.Add(aCommand)
                Next

            Next
        Else
            ''Only one child
            Dim aChild As Object = ActiveRightClickMenuChildren(0)

            aCommand = New Crownwood.DotNetMagic.Menus.MenuCommand(aChild.GetDisplayName)
            aCommand.Enabled = False
            goPublic.MapPopupMenu.MenuCommands.Add(aCommand)

            ''Add a dash
            aCommand = New Crownwood.DotNetMagic.Menus.MenuCommand("-")
            goPublic.MapPopupMenu.MenuCommands.Add(aCommand)
            ''Add commands specific to this child

            For Each _mc As cMenuCmdInfo In aChild.GetMenuCmds
                aCommand = New Crownwood.DotNetMagic.Menus.MenuCommand(_mc.Name)
                aCommand.Checked = _mc.Checked
                aCommand.Description = _mc.Id
                aCommand.Image = _mc.Img
                aCommand.Tag = aChild
                Select Case aCommand.Description
                    Case "LoadMaps"
                        LoadedMapMenus_Populate(aCommand)
                    Case "ActiveMaps"
                        ActiveMapMenus_Populate(aCommand)
                    Case Else
                        AddHandler aCommand.Click, AddressOf OnChildClick
                End Select

                goPublic.MapPopupMenu.MenuCommands.Add(aCommand)
            Next

        End If
        ' The wait cursor and info text are reset before TrackPopup, because the popup is shown at
        ' the mouse point converted to screen coordinates from the sender control.
        goPublic.SetInfoText("")
        System.Windows.Forms.Cursor.Current = Cursors.Default
        goPublic.MapPopupMenu.TrackPopup(sender.PointToScreen(New Point(e.X, e.Y)))
    End Sub

    ''' <summary>
    ''' Relies on the Tag and Description set when the popup was built. The command id and the
    ''' item's caption go to the child's DoMenuCmd through late binding.
    ''' </summary>
    Private Sub OnChildClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ''Send command to child
        sender.Tag.DoMenuCmd(sender.Description, sender.Text)
    End Sub


    ''' <summary>
    ''' A child that has no readable IsUnLoading member is treated as unloading, because the catch
    ''' returns true.
    ''' </summary>
    Private Function IsChildUnLoading(ByVal aChild As Object) As Boolean
        Dim rtv As Boolean = False
        Try
            rtv = aChild.IsUnLoading
        Catch ex As Exception
            rtv = True
        End Try
        Return rtv
    End Function


    ''' <summary>
    ''' Adds each command found in SubMenuCmdCollection under the given menu item, so the submenu
    ''' matches that collection at the moment the popup is built.
    ''' </summary>
    Private Sub LoadedMapMenus_Populate(ByVal aMenu As Crownwood.DotNetMagic.Menus.MenuCommand)
        ''Creates the list of maps currently loaded in Main

        For Each _mcx As Crownwood.DotNetMagic.Menus.MenuCommand In Me.SubMenuCmdCollection.MenuCommands

            aMenu.MenuCommands.Add(_mcx)

        Next

    End Sub
    Private Sub ActiveMapMenus_Populate(ByVal aMenu As Crownwood.DotNetMagic.Menus.MenuCommand)
        ''Creates the list of maps currently loaded in Main

        Dim aCommand As Crownwood.DotNetMagic.Menus.MenuCommand = Nothing
        ' Adds one entry per loaded map, in the order of goPublic.LoadedMaps.
        For Each _mc As cMap In goPublic.LoadedMaps
            aCommand = New Crownwood.DotNetMagic.Menus.MenuCommand(_mc.Name, AddressOf goPublic.OnMainPopupMenuClick)
            ' Each entry carries BeginMapping as its action and the map key in Tag for
            ' goPublic.OnMainPopupMenuClick.
            aCommand.Description = eMainPopupMenuCommandClick.BeginMapping
            aCommand.Tag = _mc.Key
            aMenu.MenuCommands.Add(aCommand)
        Next

        ' With no loaded maps, the item is disabled rather than shown as an empty submenu.
        If aMenu.MenuCommands.Count > 0 Then
            aMenu.Enabled = True
        Else
            aMenu.Enabled = False
        End If

    End Sub

#End Region

#Region "Loaded forms Handlers"
    ''' <summary>
    ''' Rebuilds the menu after every add, so the returned index and the menu always reflect the
    ''' current list.
    ''' </summary>
    Public Function AddToLoadedForms(ByVal f As Form) As Integer
        Dim rtv As Integer = Me.LoadedForms.Add(f)
        PrepareLoadedFormsMenu()
        Return rtv
    End Function
    ''' <summary>
    ''' Only the first form with a matching Tag is removed. The menu is rebuilt only when something
    ''' was removed, and false means no form matched.
    ''' </summary>
    Public Function RemoveFromLoadedForms(ByVal FormTag As String) As Boolean
        Dim aForm As Form = Nothing
        For i1 As Integer = 0 To Me.LoadedForms.Count - 1
            aForm = Me.LoadedForms.Item(i1)
            If aForm.Tag = FormTag Then
                Me.LoadedForms.RemoveAt(i1)
                PrepareLoadedFormsMenu()
                Return True
            End If
        Next
        Return False
    End Function
    Public Function GetLoadedForm(ByVal FormTag As String) As Form
        Dim aForm As Form = Nothing
        For i1 As Integer = 0 To Me.LoadedForms.Count - 1
            aForm = Me.LoadedForms.Item(i1)
            If aForm.Tag = FormTag Then
                Return aForm
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Rebuilds the loaded-form entries in three passes. First it strips the old entries, then it
    ''' inserts one entry per form after the begin marker, and finally it reveals the Close All item
    ''' when at least one form is loaded.
    ''' </summary>
    Public Sub PrepareLoadedFormsMenu()
        ''Prepares the Map menu loaded forms menu by adding a entry for each loaded form below the seperator located after the key "LoadedForms" menu item   
        Dim aCommand As Crownwood.DotNetMagic.Menus.MenuCommand = Nothing
        Dim FoundMenus As Boolean = False
        Dim i As Integer
        ' Walking backwards keeps RemoveAt from shifting unvisited indexes. Hitting the end marker
        ' hides it and starts removal, and every item before it is removed until the LoadedForms
        ' marker stops removal and is itself kept.
        For i1 As Integer = LoadedFormsMenu.MenuCommands.Count - 1 To 0 Step -1
            aCommand = LoadedFormsMenu.MenuCommands(i1)
            If aCommand.Description = cCommandname.LoadedForms Then
                FoundMenus = False
            End If
            If aCommand.Description = cCommandname.LoadedFormsEND Then
                aCommand.Visible = False
                FoundMenus = True
            Else
                If FoundMenus = True Then
                    LoadedFormsMenu.MenuCommands.RemoveAt(i1)
                End If
            End If
        Next
        i = -1
        For i1 As Integer = 0 To LoadedFormsMenu.MenuCommands.Count - 1
            aCommand = LoadedFormsMenu.MenuCommands(i1)
            ' Insertion starts just after the item whose Description matches LoadedFormsBegin, and
            ' i advances so forms appear in LoadedForms order.
            If aCommand.Description = eMainPopupMenuCommandClick.LoadedFormsBegin Then
                i = i1 + 1
                Exit For
            End If
        Next
        Dim aForm As Form = Nothing
        For i1 As Integer = 0 To Me.LoadedForms.Count - 1
            aForm = Me.LoadedForms.Item(i1)
            aCommand = New Crownwood.DotNetMagic.Menus.MenuCommand(aForm.Text, AddressOf OnLoadedFormsMenuClick)
            ' Description carries the form's Tag, which OnLoadedFormsMenuClick uses to look the
            ' form up again. Checked mirrors whether the form is currently visible.
            aCommand.Description = CStr(aForm.Tag)
            aCommand.Checked = aForm.Visible
            aCommand.Visible = IsChildUnLoading(aForm)
            LoadedFormsMenu.MenuCommands.Insert(i, aCommand)
            i += 1
        Next

        If Me.LoadedForms.Count > 0 Then
            For i1 As Integer = 0 To LoadedFormsMenu.MenuCommands.Count - 1
                aCommand = LoadedFormsMenu.MenuCommands(i1)
                If aCommand.Description = eMainPopupMenuCommandClick.CloseAllForms Then
                    aCommand.Visible = True
                    Exit For
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Flips the item's check mark and then sets the form's Visible to match. For example, a
    ''' checked entry becomes unchecked and hides its form. Nothing happens if no loaded form has
    ''' the tag.
    ''' </summary>
    Public Sub OnLoadedFormsMenuClick(ByVal sender As Object, ByVal e As EventArgs)
        ''Toggle form
        Dim f As Form = GetLoadedForm(sender.Description)
        If f Is Nothing Then Return
        If sender.Checked = True Then
            sender.Checked = False
        Else
            sender.Checked = True
        End If
        f.Visible = sender.Checked
    End Sub

#End Region

#Region "Startup Plugins"
    ''' <summary>
    ''' Reads the startup plugin setting, splits it into entries, and splits each entry into a type
    ''' and a name. Entries that do not yield exactly two parts are skipped. The type picks whether
    ''' the Plugins or Tools menu is searched for the name, and a found command is passed to that
    ''' menu's click handler with no event arguments, as though the user had clicked it.
    ''' </summary>
    Private Sub LoadStartupPlugins()
        ''Opens the plugins listed in the settings
        If goPublic.Settings.StartupPlugins = "" Then Return
        Dim aPlugins() As String = Split(goPublic.Settings.StartupPlugins, "")
        If aPlugins Is Nothing Then Return
        If aPlugins.Length < 1 Then Return
        For Each aPlugin As String In aPlugins
            Dim aParts() As String = Split(aPlugin, "")
            If aParts IsNot Nothing Then
                If aParts.Length = 2 Then
                    Dim aPluginType As String = aParts(0)
                    Dim aPluginName As String = aParts(1)
                    Select Case aPluginType
                        Case ""
                            Dim aPluginCommand As Crownwood.DotNetMagic.Menus.MenuCommand = goPublic.FindMenuCommand(PluginsMenu, aPluginName)
                            If aPluginCommand IsNot Nothing Then OnPluginsMenuClick(aPluginCommand, Nothing)
                        Case ""
                            Dim aToolCommand As Crownwood.DotNetMagic.Menus.MenuCommand = goPublic.FindMenuCommand(ToolsMenu, aPluginName)
                            If aToolCommand IsNot Nothing Then OnToolsMenuClick(aToolCommand, Nothing)
                    End Select
                End If
            End If
        Next
    End Sub
#End Region


End Class
