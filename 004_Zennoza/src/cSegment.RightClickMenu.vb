' Builds the right-click context menu for a segment, either into the popup directly or into a
' submenu named after the segment. Each item's label comes from a language id through
' GetLanguageValue, and MenuItemDescription turns that same id into a command key kept in the
' item's Description. Every clickable item routes to OnRightClickMenuClick. Which items appear
' depends on where the click came from, whether it landed on the line or on a vertex, the point
' count, the profile index, script mode and whether a URL is valid.
Imports Crownwood.DotNetMagic.Menus

Partial Public Class cSegment
    Inherits cMapObject

#Region "RightMenu"

    ''' <summary>
    ''' Right mouse click on map
    ''' </summary>
    Public Overrides Sub RightClickMouseUp(PopupMenu As Object, FromMap As Boolean)

        Dim c As MenuCommand = Nothing

        ' Find the MenuCommand for this object
        Dim ParentMenu As Object = Nothing
        Dim SubItem As MenuCommand

        ' Items go into a per-object submenu only when several project objects are listed and the
        ' click did not come from the map. For example, with three objects selected in the list,
        ' each segment's items sit under its own MO_Name entry. Otherwise they are added straight
        ' into PopupMenu.
        If goPublic.MenuProjectObjects.Count > 1 AndAlso Not FromMap Then

            ParentMenu = New MenuCommand(MO_Name)
            ' PopupMenu and ParentMenu are typed Object, so MenuCommands is bound at run time, and
            ' whatever is passed in must expose that collection.
            PopupMenu.MenuCommands.Add(ParentMenu)
        Else
            ParentMenu = PopupMenu
        End If

        ' The label is built from the text of id 533, a tab, the name and a trailing quote
        ' character. The item is disabled, so it acts only as a heading.
        c = New MenuCommand(goPublic.GetLanguageValue(533) & vbTab & MO_Name & """", AddressOf OnRightClickMenuClick)           'Object properties
        c.Enabled = False
        ParentMenu.MenuCommands.Add(c)

        c = New MenuCommand(vbTab)           'Divider
        ParentMenu.MenuCommands.Add(c)

        c = New MenuCommand(goPublic.GetLanguageValue(538), AddressOf OnRightClickMenuClick)              'träffa
        ' Description carries the command key, not help text. The id given to MenuItemDescription
        ' must match the id used for the label, or the click is routed to a different command or
        ' to none.
        c.Description = MenuItemDescription(538)
        ParentMenu.MenuCommands.Add(c)

        c = New MenuCommand(goPublic.GetLanguageValue(539), AddressOf OnRightClickMenuClick)           'Vägbeskrivning
        c.Description = MenuItemDescription(539)
        ParentMenu.MenuCommands.Add(c)

        ' The second argument fills the text of id 1300 with this object's type display name,
        ' looked up by the runtime class name.
        c = New MenuCommand(goPublic.GetLanguageValue(1300, goPublic.MapObjectTools.GetMapObjectName(Me.GetType().Name)), AddressOf OnRightClickMenuClick)
        c.Description = MenuItemDescription(1300)
        ParentMenu.MenuCommands.Add(c)

        If FromMap Then

            c = New MenuCommand(goPublic.GetLanguageValue(540), AddressOf OnRightClickMenuClick)                           'Stödpunkt
            c.Description = MenuItemDescription(540)
            ParentMenu.MenuCommands.Add(c)

            ' mo_PointOnPositionIndex holds the hit vertex, or -1 for a hit on the line itself.
            ' Only interior vertices qualify: with 5 points, indices 1 to 3 pass, while 0 and 4 do
            ' not.
            If mo_PointOnPositionIndex > 0 And mo_PointOnPositionIndex < Points.Count - 1 Then          ' Point
                c = New MenuCommand(goPublic.GetLanguageValue(541), AddressOf OnRightClickMenuClick)                       'ta bort stödpunkt
                c.Description = MenuItemDescription(541)
                ParentMenu.MenuCommands.Add(c)
            End If

            c = New MenuCommand(goPublic.GetLanguageValue(542), AddressOf OnRightClickMenuClick)                       'Separera
            c.Description = MenuItemDescription(542)
            ParentMenu.MenuCommands.Add(c)

            ' The mouse position at the moment the menu is built is stored in the item's Tag. This
            ' lets the inserted point carry the clicked location with the item.
            If mo_PointOnPositionIndex = -1 Then        ' On segment

                c = New MenuCommand(goPublic.GetLanguageValue(1554), AddressOf OnRightClickMenuClick)
                c.Description = MenuItemDescription(1554)
                Dim p As New cPoint(goPublic.MouseInfo.LocalX, goPublic.MouseInfo.LocalY, goPublic.MouseInfo.Altitude, True)
                c.Tag = p
                ParentMenu.MenuCommands.Add(c)

            End If

        Else

            ' When opened from the list rather than the map, the point-editing entry replaces the
            ' map-only point items above, and only if there are points.
            If Points.Count > 0 Then
                c = New MenuCommand(goPublic.GetLanguageValue(388), AddressOf OnRightClickMenuClick)         'Redigera stödpunkter
                c.Description = MenuItemDescription(388)
                ParentMenu.MenuCommands.Add(c)
            End If

        End If

        ' This item becomes the parent of the four submenu entries below. Its text id 659 maps to
        ' an empty key, and c must not be reassigned until those entries are added.
        c = New MenuCommand(goPublic.GetLanguageValue(659), AddressOf OnRightClickMenuClick)
        c.Description = MenuItemDescription(659)
        ParentMenu.MenuCommands.Add(c)

        SubItem = Nothing

        SubItem = New MenuCommand(goPublic.GetLanguageValue(54), AddressOf OnRightClickMenuClick)           'Använd definierad färg
        SubItem.Description = MenuItemDescription(54)
        c.MenuCommands.Add(SubItem)

        SubItem = New MenuCommand(goPublic.GetLanguageValue(55), AddressOf OnRightClickMenuClick)           'Ändra definierad färg
        SubItem.Description = MenuItemDescription(55)
        ' The entry stays visible but disabled when no MapObjectProperties is available.
        If goPublic.MapObjectProperties Is Nothing Then SubItem.Enabled = False
        c.MenuCommands.Add(SubItem)

        SubItem = New MenuCommand(vbTab)           'Divider
        c.MenuCommands.Add(SubItem)

        SubItem = New MenuCommand(goPublic.GetLanguageValue(672), AddressOf OnRightClickMenuClick)         'Redigera eget område
        SubItem.Description = MenuItemDescription(672)
        c.MenuCommands.Add(SubItem)

        If Points.Count > 0 Then

            ' Convert to submenu
            c = goPublic.MapObjectTools.PrepareConvertToMenu(Me)
            ' The convert submenu is built entirely by MapObjectTools from this object and is
            ' offered only when the segment has points.
            ParentMenu.MenuCommands.Add(c)

        End If

        ' Zoom
        c = New MenuCommand(goPublic.GetLanguageValue(861), AddressOf OnRightClickMenuClick)
        c.Description = MenuItemDescription(861)
        ParentMenu.MenuCommands.Add(c)

        c = New MenuCommand(goPublic.GetLanguageValue(734), AddressOf OnRightClickMenuClick)
        c.Description = MenuItemDescription(734)
        ParentMenu.MenuCommands.Add(c)

        'Länk...
        c = New MenuCommand(goPublic.GetLanguageValue(114), AddressOf OnRightClickMenuClick)           'Länk
        c.Description = MenuItemDescription(114)
        ParentMenu.MenuCommands.Add(c)

        ' Previews
        If mo_ProfileIndex = -1 Then
            c = New MenuCommand(goPublic.GetLanguageValue(819), AddressOf OnRightClickMenuClick)
            c.Description = MenuItemDescription(819)
            ParentMenu.MenuCommands.Add(c)
        Else
            c = New MenuCommand(goPublic.GetLanguageValue(821), AddressOf OnRightClickMenuClick)
            c.Description = MenuItemDescription(821)
            ParentMenu.MenuCommands.Add(c)
        End If

        If Points.Count > 0 Then

            c = New MenuCommand(goPublic.GetLanguageValue(1730), AddressOf OnRightClickMenuClick)         'Visa del
            c.Description = MenuItemDescription(1730)
            ParentMenu.MenuCommands.Add(c)

        End If


        'S-läge
        If goPublic.Script.Enabled = True And Points.Count > 0 Then

            c = New MenuCommand(goPublic.GetLanguageValue(1410), AddressOf OnRightClickMenuClick)           'S-läge i segmentant
            c.Description = MenuItemDescription(1410)
            ParentMenu.MenuCommands.Add(c)
        End If

        'URL - only add if string is not empty
        If goPublic.IsUrlValid(MO_Note) Then
            c = New MenuCommand(goPublic.GetLanguageValue(1462), AddressOf OnRightClickMenuClick)
            c.Description = MenuItemDescription(1462)
            ParentMenu.MenuCommands.Add(c)
        End If

        ' Only available when clicked on Map!
        If FromMap = True And mo_PointOnPositionIndex <> -1 Then

            Dim p As cPoint = Points(mo_PointOnPositionIndex)

            c = New MenuCommand(vbTab)           'Divider

            ParentMenu.MenuCommands.Add(c)

            'ändra namn på hörn
            c = New MenuCommand(goPublic.GetLanguageValue(139) & vbTab & p.Name & """", AddressOf OnRightClickMenuClick)
            c.Enabled = False
            ParentMenu.MenuCommands.Add(c)

            c = New MenuCommand(vbTab)           'Divider
            ParentMenu.MenuCommands.Add(c)

            ' A single-point segment gets no start or end removal items. For larger ones, index 0
            ' gets only 289 and the last index gets only 290. Interior vertices get both, 290
            ' first: with 4 points, index 3 yields 290 only, while index 1 yields 290 then 289.
            If Points.Count > 1 Then

                Select Case mo_PointOnPositionIndex
                    Case 0
                        c = New MenuCommand(goPublic.GetLanguageValue(289), AddressOf OnRightClickMenuClick)                     'Ta bort startpunkt
                        c.Description = MenuItemDescription(289)
                        ParentMenu.MenuCommands.Add(c)
                    ' Select Case evaluates Points.Count - 1 at run time. Because Count > 1 here,
                    ' this case never coincides with Case 0.
                    Case Points.Count - 1
                        c = New MenuCommand(goPublic.GetLanguageValue(290), AddressOf OnRightClickMenuClick)                          'Ta bort slutpunkt
                        c.Description = MenuItemDescription(290)
                        ParentMenu.MenuCommands.Add(c)

                    Case Else
                        c = New MenuCommand(goPublic.GetLanguageValue(290), AddressOf OnRightClickMenuClick)                          'Ta bort slutpunkt
                        c.Description = MenuItemDescription(290)
                        ParentMenu.MenuCommands.Add(c)
                        c = New MenuCommand(goPublic.GetLanguageValue(289), AddressOf OnRightClickMenuClick)                     'Ta bort startpunkt
                        c.Description = MenuItemDescription(289)
                        ParentMenu.MenuCommands.Add(c)
                End Select


            End If

            'dela
            c = New MenuCommand(goPublic.GetLanguageValue(291), AddressOf OnRightClickMenuClick)       'Separera
            c.Description = MenuItemDescription(291)
            ParentMenu.MenuCommands.Add(c)

            'låst
            c = New MenuCommand(goPublic.GetLanguageValue(531), AddressOf OnRightClickMenuClick)       'Lås
            c.Description = MenuItemDescription(531)
            ParentMenu.MenuCommands.Add(c)

            'Position
            c = New MenuCommand(goPublic.GetLanguageValue(1273), AddressOf OnRightClickMenuClick)       'Justera positionen för segmentet
            c.Description = MenuItemDescription(1273)
            ParentMenu.MenuCommands.Add(c)

            'Höjdprofil
            c = New MenuCommand(goPublic.GetLanguageValue(383), AddressOf OnRightClickMenuClick)
            c.Description = MenuItemDescription(383)
            ParentMenu.MenuCommands.Add(c)

            c = New MenuCommand(goPublic.GetLanguageValue(874), AddressOf OnRightClickMenuClick)
            c.Description = MenuItemDescription(874)
            ParentMenu.MenuCommands.Add(c)

            'S-läge
            If goPublic.Script.Enabled = True Then

                c = New MenuCommand(goPublic.GetLanguageValue(1410), AddressOf OnRightClickMenuClick)           'S-läge i segmentant
                ' Passing True selects the vertex variant of the key for id 1410, so the same
                ' label maps to a different command than the segment-level item.
                c.Description = MenuItemDescription(1410, True)
                ParentMenu.MenuCommands.Add(c)
            End If

            'URL - only add if string is not empty
            If goPublic.IsUrlValid(p.Url) Then
                c = New MenuCommand(goPublic.GetLanguageValue(1462), AddressOf OnRightClickMenuClick)
                c.Description = MenuItemDescription(1462, True)
                ParentMenu.MenuCommands.Add(c)
            End If

        End If

    End Sub

    ''' <summary>
    ''' The command name that OnRightClickMenuClick selects on, for the language id of a menu item's text
    ''' (OnPoint: an item of the clicked-vertex part of the menu). Ids without a command give "".
    ''' </summary>
    Private Function MenuItemDescription(ByVal LanguageId As Integer, Optional ByVal OnPoint As Boolean = False) As String
        ' The lookup is keyed only by language id, so changing an item's label id also changes its
        ' command. Ids 1410 and 1462 are the only ones whose key depends on OnPoint.
        Select Case LanguageId
            Case 538 : Return "Activate"
            Case 539 : Return "ReversePoints"
            Case 1300 : Return "Simplify"
            Case 540 : Return "Delete"
            Case 541 : Return "Split"
            Case 542 : Return "ShowInExplorer"
            Case 1554 : Return "InsertPoint"
            Case 388 : Return "FindOnMap"
            Case 54 : Return "StoreProperties"
            Case 55 : Return "RestoreProperties"
            Case 672 : Return "DefaultProperties"
            Case 861 : Return "Content"
            Case 734 : Return "RouteCard"
            Case 114 : Return "Summary"
            Case 819 : Return "AddToProfile"
            Case 821 : Return "RemoveFromProfile"
            Case 1730 : Return "EditPointsDateTime"
            Case 1410 : Return If(OnPoint, "ShowPointInGoogleMaps", "ShowInGoogleMaps")
            Case 1462 : Return If(OnPoint, "OpenPointUrl", "OpenUrl")
            ' A new point after the clicked vertex (offered at the start point) or before it (at the end point).
            Case 289 : Return "OpenUrlOnPosition"
            Case 290 : Return "OpenUrlOnPoint"
            Case 291 : Return "DeletePoint"
            Case 531 : Return "ShowPointInExplorer"
            Case 1273 : Return "CopyCoordinateToClipboard"
            Case 383 : Return "ChangeCoordinate"
            Case 874 : Return "EditPointContent"
            ' Ids used only as headings, dividers or submenu parents, such as 659, land here and
            ' leave Description empty.
            Case Else : Return ""
        End Select
    End Function

#End Region

End Class
