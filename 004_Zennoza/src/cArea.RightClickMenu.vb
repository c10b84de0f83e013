' Builds the right-click context menu for an area map object and adds its MenuCommand items either
' straight to the supplied popup or to a submenu named after the area. Object-level commands come
' first. Which of them appear depends on whether the click came from the map, whether the area has
' points, whether scripting is on and whether the note is a valid URL. When the click landed on
' one of the area's points, a second block of point-level commands follows. Every command uses
' OnRightClickMenuClick as its handler and differs from the others only by caption and
' Description.
Imports Crownwood.DotNetMagic.Menus

Partial Public Class cArea
    Inherits cMapObject

#Region "Right click"

    ''' <summary>
    ''' PopupMenu is typed Object, so the MenuCommands calls on it are late-bound. FromMap is true
    ''' when the menu opens from the map view, which enables the rotate and shift commands and the
    ''' per-point block.
    ''' </summary>
    Overrides Sub RightClickMouseUp(PopupMenu As Object, FromMap As Boolean)
        Dim mc, i_mc As MenuCommand
        Dim o_popupMenu As Object = Nothing
        ' With more than one project object in the menu, this area's items go under their own
        ' submenu captioned with its name, so several objects can share one popup. Otherwise they
        ' go directly into PopupMenu.
        If goPublic.MenuProjectObjects.Count > 1 Then
            o_popupMenu = New MenuCommand(mo_Name)
            Call PopupMenu.MenuCommands.Add(o_popupMenu)
        Else
            o_popupMenu = PopupMenu
        End If

        ' A disabled caption item that shows the area's name as a header; it has a handler but
        ' cannot be clicked.
        mc = New MenuCommand(goPublic.GetLanguageValue(371) & mo_Name, AddressOf OnRightClickMenuClick)
        mc.Enabled = False
        Call o_popupMenu.MenuCommands.Add(mc)

        ' A caption of "|" is how this menu library draws a separator.
        mc = New MenuCommand("|")
        Call o_popupMenu.MenuCommands.Add(mc)


        'scaling
        mc = New MenuCommand(goPublic.GetLanguageValue(462), AddressOf OnRightClickMenuClick)
        mc.Description = "ScaleObject"
        Call o_popupMenu.MenuCommands.Add(mc)

        ' From the map, rotate and shift apply to the whole object. Elsewhere only rotation around
        ' a point is offered, and only when the area has at least one point.
        If FromMap Then
            'rotating
            mc = New MenuCommand(goPublic.GetLanguageValue(463), AddressOf OnRightClickMenuClick)
            mc.Description = "RotateObject"
            Call o_popupMenu.MenuCommands.Add(mc)
            'shifting whole object
            mc = New MenuCommand(goPublic.GetLanguageValue(464), AddressOf OnRightClickMenuClick)
            mc.Description = "ShiftObjectDialog"
            Call o_popupMenu.MenuCommands.Add(mc)
        Else
            'rotating
            If Points.Count > 0 Then
                mc = New MenuCommand(goPublic.GetLanguageValue(388), AddressOf OnRightClickMenuClick)
                mc.Description = "RotateObjectPoint"
                Call o_popupMenu.MenuCommands.Add(mc)
            End If
        End If


        'BUFFER OF AREA
        mc = New MenuCommand(goPublic.GetLanguageValue(659), AddressOf OnRightClickMenuClick)
        mc.Description = "AreaBuffer"
        Call o_popupMenu.MenuCommands.Add(mc)

        ' The next four items are added to mc, which still refers to the AreaBuffer command, so
        ' they appear as its submenu rather than at the top level.
        i_mc = Nothing

        i_mc = New MenuCommand(goPublic.GetLanguageValue(54), AddressOf OnRightClickMenuClick)
        i_mc.Description = "AreaProperties"
        Call mc.MenuCommands.Add(i_mc)
        i_mc = New MenuCommand(goPublic.GetLanguageValue(55), AddressOf OnRightClickMenuClick)
        i_mc.Description = "AreaPropertiesAdjustSize"
        ' Adjusting size depends on goPublic.MapObjectProperties, so the item is shown but
        ' disabled while that is Nothing.
        If goPublic.MapObjectProperties Is Nothing Then
            i_mc.Enabled = False
        End If
        Call mc.MenuCommands.Add(i_mc)


        i_mc = New MenuCommand("|")
        Call mc.MenuCommands.Add(i_mc)


        'ZOOM TO selected object
        i_mc = New MenuCommand(goPublic.GetLanguageValue(672), AddressOf OnRightClickMenuClick)
        i_mc.Description = "ZoomToObject"
        Call mc.MenuCommands.Add(i_mc)

        ' The convert-to submenu comes ready-made from MapObjectTools and is built for this area,
        ' so it is only requested when there are points to convert.
        If Points.Count > 0 Then 'GROUPS - NE RABI NA GROUPS
            'convert to ...
            mc = goPublic.MapObjectTools.PrepareConvertToMenu(Me)
            Call o_popupMenu.MenuCommands.Add(mc)
        End If


        mc = New MenuCommand(goPublic.GetLanguageValue(861), AddressOf OnRightClickMenuClick)
        mc.Description = "GeographicPropertiesCentroid"
        Call o_popupMenu.MenuCommands.Add(mc)

        If Points.Count > 0 Then 'GROUPS - NE RABI NA GROUPS
            'accurate area and length
            mc = New MenuCommand(goPublic.GetLanguageValue(1730), AddressOf OnRightClickMenuClick)
            mc.Description = "ObjectCorrectAKAFunctions"
            Call o_popupMenu.MenuCommands.Add(mc)
        End If

        ' The same script item can appear again in the point block below, so an area clicked on
        ' one of its points with scripting on gets it twice.
        If goPublic.Script.Enabled = True And Points.Count > 0 Then
            mc = New MenuCommand(goPublic.GetLanguageValue(1410), AddressOf OnRightClickMenuClick)
            mc.Description = "ObjectScriptFunctionsMenu"
            Call o_popupMenu.MenuCommands.Add(mc)
        End If

        ' The map-note item appears only when the area's note passes the URL check. Its
        ' Description marks it as object-level, unlike the point-level one below.
        If goPublic.IsUrlValid(mo_Note, False) Then
            mc = New MenuCommand(goPublic.GetLanguageValue(1462), AddressOf OnRightClickMenuClick)
            mc.Description = "ObjectMapNoteSubmenu"
            Call o_popupMenu.MenuCommands.Add(mc)
        End If

        ' A mo_PointOnPositionIndex of -1 means no point lies under the click. Any other value is
        ' used directly as an index into Points, so it must be within range here.
        If FromMap And mo_PointOnPositionIndex <> -1 Then
            Dim p As cPoint = CType(Points.Item(mo_PointOnPositionIndex), cPoint)
            mc = New MenuCommand("|")
            Call o_popupMenu.MenuCommands.Add(mc)

            ' Disabled header built from caption 139 and the point's name, framed by separators
            ' like the area header above.
            mc = New MenuCommand(goPublic.GetLanguageValue(139) & p.Name, AddressOf OnRightClickMenuClick)
            mc.Enabled = False
            Call o_popupMenu.MenuCommands.Add(mc)

            mc = New MenuCommand("|")
            Call o_popupMenu.MenuCommands.Add(mc)

            ' With one point, neither remove nor copy is offered. With three or more, both are
            ' offered. With exactly two, only one of them is offered, depending on which point was
            ' hit.
            If Points.Count > 1 Then
                If Points.Count > 2 Then
                    'remove point from object
                    mc = New MenuCommand(goPublic.GetLanguageValue(290), AddressOf OnRightClickMenuClick)
                    mc.Description = "RemovePointFromObjectDialog"
                    Call o_popupMenu.MenuCommands.Add(mc)
                    'copy point to another object
                    mc = New MenuCommand(goPublic.GetLanguageValue(289), AddressOf OnRightClickMenuClick)
                    mc.Description = "CopyPointToObjectDialog"
                    Call o_popupMenu.MenuCommands.Add(mc)
                Else
                    ' With two points, index 0 gets only the copy command and index 1, which
                    ' equals Points.Count - 1, gets only the remove command.
                    Select Case mo_PointOnPositionIndex
                        Case 0
                            'copy point to another object
                            mc = New MenuCommand(goPublic.GetLanguageValue(289), AddressOf OnRightClickMenuClick)
                            mc.Description = "CopyPointToObjectDialog"
                            Call o_popupMenu.MenuCommands.Add(mc)
                        Case Points.Count - 1
                            'remove point from object
                            mc = New MenuCommand(goPublic.GetLanguageValue(290), AddressOf OnRightClickMenuClick)
                            mc.Description = "RemovePointFromObjectDialog"
                            Call o_popupMenu.MenuCommands.Add(mc)
                        Case Else
                            'remove point from object
                            mc = New MenuCommand(goPublic.GetLanguageValue(290), AddressOf OnRightClickMenuClick)
                            mc.Description = "RemovePointFromObjectDialog"
                            Call o_popupMenu.MenuCommands.Add(mc)
                            'copy point to another object
                            mc = New MenuCommand(goPublic.GetLanguageValue(289), AddressOf OnRightClickMenuClick)
                            mc.Description = "CopyPointToObjectDialog"
                            Call o_popupMenu.MenuCommands.Add(mc)
                    End Select
                End If
            End If


            'add point before current point
            mc = New MenuCommand(goPublic.GetLanguageValue(291), AddressOf OnRightClickMenuClick)
            ' Add-before, add-after, photo, convert, elevation profile and the optional script
            ' item are offered for any clicked point, whatever the point count.
            mc.Description = "PointAddBefore"
            Call o_popupMenu.MenuCommands.Add(mc)

            'add point after current point
            mc = New MenuCommand(goPublic.GetLanguageValue(531), AddressOf OnRightClickMenuClick)
            mc.Description = "PointAddAfter"
            Call o_popupMenu.MenuCommands.Add(mc)

            'add photo (point)
            mc = New MenuCommand(goPublic.GetLanguageValue(1273), AddressOf OnRightClickMenuClick)
            mc.Description = "PointAddPhoto"
            Call o_popupMenu.MenuCommands.Add(mc)

            'convert to ...
            mc = New MenuCommand(goPublic.GetLanguageValue(383), AddressOf OnRightClickMenuClick)
            mc.Description = "ConvertTo"
            Call o_popupMenu.MenuCommands.Add(mc)


            'elevation profile
            mc = New MenuCommand(goPublic.GetLanguageValue(874), AddressOf OnRightClickMenuClick)
            mc.Description = "ElevationProfile"
            Call o_popupMenu.MenuCommands.Add(mc)

            If goPublic.Script.Enabled = True Then
                mc = New MenuCommand(goPublic.GetLanguageValue(1410), AddressOf OnRightClickMenuClick)
                mc.Description = "ObjectScriptFunctionsMenu"
                Call o_popupMenu.MenuCommands.Add(mc)
            End If

            ' The point-level note item checks the clicked point's own Url, not the area's note,
            ' and uses a separate Description.
            If goPublic.IsUrlValid(p.Url, False) Then
                mc = New MenuCommand(goPublic.GetLanguageValue(1462), AddressOf OnRightClickMenuClick)
                mc.Description = "PointMapNoteSubmenu"
                Call o_popupMenu.MenuCommands.Add(mc)
            End If
        End If
    End Sub

#End Region

End Class
