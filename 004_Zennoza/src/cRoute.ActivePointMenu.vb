' Builds the context menu shown when a mouse button other than the left is released while a route
' is being edited, and carries out the chosen command. ActiveMouseUp fills a popup with commands,
' each tagged by a Description string, and OnPopupMenuClick switches on that same string, so the
' two lists must stay in step. The commands are added to the given popup directly or to a submenu
' named after the route. The delete-point command also carries the clicked point in its Tag.
Option Strict Off
Option Explicit On

Imports Crownwood.DotNetMagic.Menus

Partial Public Class cRoute
    Inherits cMapObject

    Public Overrides Sub ActiveMouseUp(PopupMenu As PopupMenu, Point As cPoint, e As MouseEventArgs)

        ' A left-button release builds no menu; only other buttons go on.
        If e.Button = MouseButtons.Left Then Exit Sub

        'Menu item for active point
        Dim ActivePointPopup As Object = Nothing
        ' A clicked point puts the items at the top level. Otherwise they go in a submenu titled
        ' with the route name when the menu holds more than one project object, and at the top
        ' level when it holds one or none.
        If Not Point Is Nothing Then
            ActivePointPopup = PopupMenu
        Else
            If goPublic.MenuProjectObjects.Count > 1 Then
                ActivePointPopup = New MenuCommand(g_Language.TranslateItem(tListMenuActivePointSubMenu) & mo_Name)
                PopupMenu.MenuCommands.Add(ActivePointPopup)
            Else
                ActivePointPopup = PopupMenu
            End If
        End If

        Dim item As MenuCommand = Nothing

        '//--- MenuActiveFinishEdit
        item = New MenuCommand(goPublic.GetLanguageValue(213, "", "", "", "", "", "", ""), AddressOf Me.OnPopupMenuClick)
        item.Description = "MenuActiveFinishEdit"
        ActivePointPopup.MenuCommands.Add(item)

        '//--- MenuActiveDeletePoint
        If Not Point Is Nothing Then
            item = New MenuCommand(goPublic.GetLanguageValue(214, "", "", "", "", "", "", ""), AddressOf Me.OnPopupMenuClick)
            item.Description = "MenuActiveDeletePoint"
            ' The clicked point travels in the Tag so the click handler can pass it back to
            ' ActiveMouseDown.
            item.Tag = Point
            ActivePointPopup.MenuCommands.Add(item)
        End If

        item = New MenuCommand("-")
        ActivePointPopup.MenuCommands.Add(item)

        '//--- MenuActiveAddXYPoint
        item = New MenuCommand(goPublic.GetLanguageValue(228, "", "", "", "", "", "", ""), AddressOf Me.OnPopupMenuClick)
        item.Description = "MenuActiveAddXYPoint"
        ActivePointPopup.MenuCommands.Add(item)

        '//--- MenuActiveDistBearing
        item = New MenuCommand(goPublic.GetLanguageValue(229, "", "", "", "", "", "", ""), AddressOf Me.OnPopupMenuClick)
        item.Description = "MenuActiveDistBearing"
        ' Distance and bearing start from the route's last point, so the item is disabled when the
        ' route has no points; the handler reads Points(Points.Count - 1) without checking.
        If Points.Count < 1 Then item.Enabled = False
        ActivePointPopup.MenuCommands.Add(item)

        item = New MenuCommand("-")
        ActivePointPopup.MenuCommands.Add(item)

        '//--- MenuActiveRemoveLastPoint
        item = New MenuCommand(goPublic.GetLanguageValue(1275, "", "", "", "", "", "", ""), AddressOf Me.OnPopupMenuClick)
        item.Description = "MenuActiveRemoveLastPoint"
        ' Disabled for the same reason: with no points there is no last point to remove.
        If Points.Count < 1 Then item.Enabled = False
        ActivePointPopup.MenuCommands.Add(item)

        item = New MenuCommand("-")
        ActivePointPopup.MenuCommands.Add(item)

        '//--- Profile
        If mo_ProfileIndex = -1 Then
            item = New MenuCommand(goPublic.GetLanguageValue(819, "", "", "", "", "", "", ""), AddressOf Me.OnRightClickMenuClick)
            item.Description = "MenuAddToProfile"
            ActivePointPopup.MenuCommands.Add(item)
        Else
            item = New MenuCommand(goPublic.GetLanguageValue(821, "", "", "", "", "", "", ""), AddressOf Me.OnRightClickMenuClick)
            item.Description = "MenuRemoveFromProfile"
            ActivePointPopup.MenuCommands.Add(item)
        End If

        If Not Point Is Nothing Then
            item = New MenuCommand("-")
            ActivePointPopup.MenuCommands.Add(item)

            '//--- OnMapMenuActiveDeleteLosPoint
            item = New MenuCommand(goPublic.GetLanguageValue(215, "", "", "", "", "", "", ""), AddressOf Me.OnPopupMenuClick)
            item.Description = "MenuActiveDeleteLosPoint"
            ActivePointPopup.MenuCommands.Add(item)

        End If
    End Sub

    Public Overrides Sub OnPopupMenuClick(sender As Object, e As System.EventArgs)

        ' Description is read late-bound from the sender and must match the strings set in
        ' ActiveMouseUp; a Description with no matching case does nothing.
        Select Case sender.Description

            Case "MenuActiveFinishEdit"
                'Finish editing
                Deactivate()

                goPublic.DrawingActive = False
                goPublic.ActiveMapObject = Nothing
                goPublic.RedrawScreen(False, True, True, False, True)

            Case "MenuActiveDeletePoint"
                ' ActiveMouseDown is called with the tagged point. A returned index of -1 leaves
                ' editing active. Any other index refreshes the content at that index and ends
                ' editing as Finish Edit does.
                Dim Index As Integer = ActiveMouseDown(sender.Tag, False, False)

                If Index <> -1 Then
                    goPublic.UpdateActiveContent(Index)

                    'Finish editing
                    Deactivate()

                    goPublic.DrawingActive = False
                    goPublic.ActiveMapObject = Nothing
                    goPublic.RedrawScreen(False, True, True, False, True)
                End If

            Case "MenuActiveAddXYPoint"
                goPublic.UserCreatePointXY()

            Case "MenuActiveDistBearing"
                Dim P As cPoint
                P = Points(Points.Count - 1)
                goPublic.UserCreatePointDistBearing(P)

            Case "MenuActiveRemoveLastPoint"
                frmMain.Cursor = Cursors.WaitCursor
                goPublic.SetInfoText(goPublic.GetLanguageValue(297, "", "", "", "", "", "", ""), False)

                ' After the last point is removed, AfterEdit runs. The explorer is refreshed only
                ' when this route is the first selected object. The map then recentres on the new
                ' last point, or simply redraws if the route is now empty.
                Points.RemoveAt(Points.Count - 1)
                AfterEdit(False)
                If goPublic.SelectionProject.Count > 0 Then
                    If goPublic.SelectionProject(0) Is Me Then frmMain.fExplorer.PopulateContent(-1, True)
                End If

                If Points.Count > 0 Then
                    Dim P As cPoint
                    P = Points(Points.Count - 1)
                    goPublic.CenterMap(100, P.Longitude, P.Latitude, False)
                Else
                    goPublic.RedrawScreen(False, True, True, False, True)
                End If

                'Redraw profile
                If mo_ProfileIndex <> -1 Then goPublic.RedrawProfile(mo_ProfileIndex, True)

                ' The history entry is recorded only after the point removal and all redraws are
                ' done.
                goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(339, "", "", "", "", "", "", ""))
                goPublic.SetInfoText("", True)
                frmMain.Cursor = Cursors.Default

            Case "MenuAddToProfile"
                mo_ProfileIndex = goPublic.AddToProfile(Me)

            Case "MenuRemoveFromProfile"
                goPublic.RemoveFromProfile(Me, True)

            Case "MenuActiveDeleteLosPoint"

        End Select
    End Sub

    ' The title of the route's submenu, read by its name in the current language.
    Private Const tListMenuActivePointSubMenu As String = "tListMenuActivePointSubMenu"

    ''' <summary>
    ''' Looks up menu text by item name through the single-argument GetLanguageValue, in place of
    ''' the numeric ids used elsewhere.
    ''' </summary>
    Private NotInheritable Class g_Language
        Public Shared Function TranslateItem(ByVal Name As String) As String
            Return goPublic.GetLanguageValue(Name)
        End Function
    End Class
End Class
