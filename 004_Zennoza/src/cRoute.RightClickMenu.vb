' Builds the right-click popup menu for a route by adding DotNetMagic MenuCommand items to the
' popup passed in. Every actionable item is bound to OnRightClickMenuClick, and its Tag is the
' RightClickCommandEnum value that handler receives. Which items appear depends on several things:
' whether the menu was opened from the map, the route's point count, the point index under the
' cursor in mo_PointOnPositionIndex (where -1 means no point), mo_ProfileIndex, whether scripting
' is enabled, and whether the note or the hit point holds a valid URL. Route-level items come
' first, and a point-level section is appended at the end only when a point was hit on the map.
#Region "Imports"

Imports Crownwood.DotNetMagic.Menus
Imports AppCore

#End Region

Partial Public Class cRoute
    Inherits cMapObject

    ''' <summary>
    ''' PopupMenu and m_TmpPointer are typed As Object, so their MenuCommands calls are late-bound
    ''' and resolved at run time. Any object exposing a MenuCommands collection with an Add method
    ''' is accepted as the target.
    ''' </summary>
    Public Overrides Sub RightClickMouseUp(PopupMenu As Object, FromMap As Boolean)
        Dim m_TmpMenu As MenuCommand = Nothing
        Dim m_TmpPointer As Object = Nothing
        Dim m_MenuCommand As MenuCommand

        ' When several project objects share one popup, this route's items go into a submenu
        ' captioned with mo_Name. With a single object, m_TmpPointer is the popup itself and the
        ' items are added at top level. For example, a count of 2 produces a submenu, and a count
        ' of 1 does not.
        If goPublic.MenuProjectObjects.Count > 1 Then
            m_TmpPointer = New Crownwood.DotNetMagic.Menus.MenuCommand(mo_Name)
            PopupMenu.MenuCommands.Add(m_TmpPointer)
        Else
            m_TmpPointer = PopupMenu
        End If

        ' Acts as a disabled title line. It has a handler but no Tag, so it cannot be chosen and
        ' carries no command.
        m_TmpMenu = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(168, "", "", "", "", "", "", "") & " " & mo_Name & " ...", AddressOf OnRightClickMenuClick)
        m_TmpMenu.Enabled = False
        m_TmpPointer.MenuCommands.Add(m_TmpMenu)

        m_TmpMenu = New Crownwood.DotNetMagic.Menus.MenuCommand("-")
        m_TmpPointer.MenuCommands.Add(m_TmpMenu)

        ' Edit property
        m_TmpMenu = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(294, "", "", "", "", "", "", ""), AddressOf OnRightClickMenuClick)
        ' Every item uses the same OnRightClickMenuClick handler. The Tag is the command that it
        ' selects on.
        m_TmpMenu.Description = "29C"
        m_TmpMenu.Tag = RightClickCommandEnum.ActivateMapObject
        m_TmpPointer.MenuCommands.Add(m_TmpMenu)

        ' Edit Route
        m_TmpMenu = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(292, "", "", "", "", "", "", ""), AddressOf OnRightClickMenuClick)
        m_TmpMenu.Description = "1B9"
        m_TmpMenu.Tag = RightClickCommandEnum.ReversePoints
        m_TmpPointer.MenuCommands.Add(m_TmpMenu)

        ' The caption takes the display name of the runtime type as its first language argument.
        ' Because Me.GetType.Name is used, a subclass of cRoute would show its own type name here.
        m_TmpMenu = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(1300, goPublic.MapObjectTools.GetMapObjectName(Me.GetType.Name), "", "", "", "", "", ""), AddressOf OnRightClickMenuClick)
        m_TmpMenu.Description = "515"
        m_TmpMenu.Tag = RightClickCommandEnum.SimplifyRoute
        m_TmpPointer.MenuCommands.Add(m_TmpMenu)

        ' Only map-opened menus read mo_PointOnPositionIndex and the mouse position. The Else
        ' branch offers a single item instead, guarded by Points.Count.
        If FromMap Then
            ' Add Point
            m_TmpMenu = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(293, "", "", "", "", "", "", ""), AddressOf OnRightClickMenuClick)
            m_TmpMenu.Description = "B36"
            m_TmpMenu.Tag = RightClickCommandEnum.DeleteRoute
            m_TmpPointer.MenuCommands.Add(m_TmpMenu)

            ' Only interior points qualify; the first and last points are excluded, and so is -1.
            ' With 5 points, indices 1 to 3 pass, while 0, 4 and -1 fail. Both sides of And are
            ' always evaluated.
            If mo_PointOnPositionIndex > 0 And mo_PointOnPositionIndex < Points.Count - 1 Then
                m_TmpMenu = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(312, "", "", "", "", "", "", ""), AddressOf OnRightClickMenuClick)
                m_TmpMenu.Description = "1CDD"
                m_TmpMenu.Tag = RightClickCommandEnum.SplitRoute
                m_TmpPointer.MenuCommands.Add(m_TmpMenu)
            End If

            ' Change height by offset
            m_TmpMenu = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(382, "", "", "", "", "", "", ""), AddressOf OnRightClickMenuClick)
            m_TmpMenu.Description = "D2D8"
            m_TmpMenu.Tag = RightClickCommandEnum.GotoProjectNode
            m_TmpPointer.MenuCommands.Add(m_TmpMenu)

            ' An index of -1 means the click missed every point. The mouse position is stored
            ' now, so the command later uses the spot where the menu was opened.
            If mo_PointOnPositionIndex = -1 Then
                m_TmpMenu = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(1554, "", "", "", "", "", "", ""), AddressOf OnRightClickMenuClick)
                m_TmpMenu.Description = "904"
                ' The coordinate is built from the current local X, local Y and altitude in
                ' goPublic.MouseInfo, and is kept on the instance in mo_InsertPointCoordinate.
                Dim m_TmpCoordinate = New cPoint(goPublic.MouseInfo.LocalX, goPublic.MouseInfo.LocalY, goPublic.MouseInfo.Altitude, True)
                mo_InsertPointCoordinate = m_TmpCoordinate
                m_TmpMenu.Tag = RightClickCommandEnum.InsertPointHere
                m_TmpPointer.MenuCommands.Add(m_TmpMenu)
            End If
        Else
            ' Add Point
            If Points.Count > 0 Then
                m_TmpMenu = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(388, "", "", "", "", "", "", ""), AddressOf OnRightClickMenuClick)
                m_TmpMenu.Description = "55F"
                m_TmpMenu.Tag = RightClickCommandEnum.FindOnMap
                m_TmpPointer.MenuCommands.Add(m_TmpMenu)
            End If
        End If

        ' Advanced
        m_TmpMenu = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(659, "", "", "", "", "", "", ""), AddressOf OnRightClickMenuClick)
        m_TmpMenu.Description = "-68E532F"
        m_TmpPointer.MenuCommands.Add(m_TmpMenu)

        m_MenuCommand = Nothing

        ' Send by Email
        m_MenuCommand = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(54, "", "", "", "", "", "", ""), AddressOf OnRightClickMenuClick)
        m_MenuCommand.Description = "563"
        m_MenuCommand.Tag = RightClickCommandEnum.SavePropertiesToMemory
        m_TmpMenu.MenuCommands.Add(m_MenuCommand)

        ' Export to disk
        m_MenuCommand = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(55, "", "", "", "", "", "", ""), AddressOf OnRightClickMenuClick)
        m_MenuCommand.Description = "D35"
        m_MenuCommand.Tag = RightClickCommandEnum.LoadPropertiesFromMemory
        ' The item is still added but stays disabled while goPublic.MapObjectProperties is
        ' Nothing. It becomes clickable only once that shared value has been set.
        If goPublic.MapObjectProperties Is Nothing Then
            m_MenuCommand.Enabled = False
        End If
        m_TmpMenu.MenuCommands.Add(m_MenuCommand)

        ' Separator
        m_MenuCommand = New Crownwood.DotNetMagic.Menus.MenuCommand("-")
        m_TmpMenu.MenuCommands.Add(m_MenuCommand)

        ' Convert to point array
        m_MenuCommand = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(672, "", "", "", "", "", "", ""), AddressOf OnRightClickMenuClick)
        m_MenuCommand.Description = "2D9"
        m_MenuCommand.Tag = RightClickCommandEnum.SaveDefaultProperties
        m_TmpMenu.MenuCommands.Add(m_MenuCommand)

        ' PrepareConvertToMenu supplies a finished MenuCommand for this route, which is added as
        ' returned. A route with no points gets no convert menu.
        If Points.Count > 0 Then
            ' Convert to
            m_TmpMenu = goPublic.MapObjectTools.PrepareConvertToMenu(Me)
            m_TmpPointer.MenuCommands.Add(m_TmpMenu)
        End If

        ' Convert to script
        m_TmpMenu = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(861, "", "", "", "", "", "", ""), AddressOf OnRightClickMenuClick)
        m_TmpMenu.Description = "FFF05A6"
        m_TmpMenu.Tag = RightClickCommandEnum.ManageContent
        m_TmpPointer.MenuCommands.Add(m_TmpMenu)

        ' VIEW ======================================
        ' Align by Route
        m_TmpMenu = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(734, "", "", "", "", "", "", ""), AddressOf OnRightClickMenuClick)
        m_TmpMenu.Description = "DB2EC"
        m_TmpMenu.Tag = RightClickCommandEnum.CreateRouteCard
        m_TmpPointer.MenuCommands.Add(m_TmpMenu)

        ' Open Web Browser
        m_TmpMenu = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(114, "", "", "", "", "", "", ""), AddressOf OnRightClickMenuClick)
        m_TmpMenu.Description = "FCC1D0F"
        m_TmpMenu.Tag = RightClickCommandEnum.ShowSummary
        m_TmpPointer.MenuCommands.Add(m_TmpMenu)

        ' PROFILES======================
        If mo_ProfileIndex = -1 Then
            ' Profile
            m_TmpMenu = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(819, "", "", "", "", "", "", ""), AddressOf OnRightClickMenuClick)
            m_TmpMenu.Description = "FCC1D2E"
            m_TmpMenu.Tag = RightClickCommandEnum.AddToProfile
            m_TmpPointer.MenuCommands.Add(m_TmpMenu)
        Else
            m_TmpMenu = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(821, "", "", "", "", "", "", ""), AddressOf OnRightClickMenuClick)
            m_TmpMenu.Description = "C662C0B"
            m_TmpMenu.Tag = RightClickCommandEnum.RemoveFromProfile
            m_TmpPointer.MenuCommands.Add(m_TmpMenu)
        End If

        ' GPS TRACK ====================================================

        If Points.Count > 0 Then
            ' New Gps Track
            m_TmpMenu = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(1730, "", "", "", "", "", "", ""), AddressOf OnRightClickMenuClick)
            m_TmpMenu.Description = "C297B95"
            m_TmpMenu.Tag = RightClickCommandEnum.EditPointsDateTime
            m_TmpPointer.MenuCommands.Add(m_TmpMenu)
        End If

        ' SCRIPTS ==================================================
        If goPublic.Script.Enabled = True And Points.Count > 0 Then
            ' Run script
            m_TmpMenu = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(1410, "", "", "", "", "", "", ""), AddressOf OnRightClickMenuClick)
            m_TmpMenu.Description = "178C770"
            m_TmpMenu.Tag = RightClickCommandEnum.ShowInGoogleMaps
            m_TmpPointer.MenuCommands.Add(m_TmpMenu)
        End If

        ' Hyperlinks =============================================
        If goPublic.IsUrlValid(mo_Note, False) Then
            ' Open Url in Web
            m_TmpMenu = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(1462, "", "", "", "", "", "", ""), AddressOf OnRightClickMenuClick)
            m_TmpMenu.Description = "1BA86C6"
            m_TmpMenu.Tag = RightClickCommandEnum.OpenUrl
            m_TmpPointer.MenuCommands.Add(m_TmpMenu)
        End If

        ' Point menu
        If FromMap And mo_PointOnPositionIndex <> -1 Then
            Dim m_Point As cPoint = Points.Item(mo_PointOnPositionIndex)

            m_TmpMenu = New Crownwood.DotNetMagic.Menus.MenuCommand("-")
            m_TmpPointer.MenuCommands.Add(m_TmpMenu)


            ' Menu codename
            m_TmpMenu = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(139, "", "", "", "", "", "", "") & " " & m_Point.Name & " ...", AddressOf OnRightClickMenuClick)
            m_TmpMenu.Enabled = False
            m_TmpPointer.MenuCommands.Add(m_TmpMenu)

            ' Separator
            m_TmpMenu = New Crownwood.DotNetMagic.Menus.MenuCommand("-")
            m_TmpPointer.MenuCommands.Add(m_TmpMenu)

            ' The Count > 1 guard matters because with one point, index 0 matches both Case 0 and
            ' Case Points.Count - 1. Select Case would then take only the first match. With two or
            ' more points the cases are distinct: for 3 points, index 0 gets only
            ' InsertPointRight, index 2 only InsertPointLeft, and index 1 both.
            If Points.Count > 1 Then
                ' Add point before
                Select Case mo_PointOnPositionIndex
                    Case 0
                        m_TmpMenu = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(289, "", "", "", "", "", "", ""), AddressOf OnRightClickMenuClick)
                        m_TmpMenu.Description = "1633E5D"
                        m_TmpMenu.Tag = RightClickCommandEnum.InsertPointRight
                        m_TmpPointer.MenuCommands.Add(m_TmpMenu)
                    ' The case value is computed at run time from the current count. With 2 points
                    ' it is 1, so the second point lands here.
                    Case Points.Count - 1
                        ' Adding point after
                        m_TmpMenu = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(290, "", "", "", "", "", "", ""), AddressOf OnRightClickMenuClick)
                        m_TmpMenu.Description = "876752B"
                        m_TmpMenu.Tag = RightClickCommandEnum.InsertPointLeft
                        m_TmpPointer.MenuCommands.Add(m_TmpMenu)
                    ' Interior points get both insert items, with InsertPointLeft added before
                    ' InsertPointRight. This is the reverse of the order the endpoint cases would
                    ' suggest.
                    Case Else
                        ' Adding point after
                        m_TmpMenu = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(290, "", "", "", "", "", "", ""), AddressOf OnRightClickMenuClick)
                        m_TmpMenu.Description = "76E96A1"
                        m_TmpMenu.Tag = RightClickCommandEnum.InsertPointLeft
                        m_TmpPointer.MenuCommands.Add(m_TmpMenu)

                        ' Add point before
                        m_TmpMenu = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(289, "", "", "", "", "", "", ""), AddressOf OnRightClickMenuClick)
                        m_TmpMenu.Description = "-860C266"
                        m_TmpMenu.Tag = RightClickCommandEnum.InsertPointRight
                        m_TmpPointer.MenuCommands.Add(m_TmpMenu)
                End Select
            End If

            ' Change elevation 
            m_TmpMenu = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(291, "", "", "", "", "", "", ""), AddressOf OnRightClickMenuClick)
            m_TmpMenu.Description = "876F9FB"
            m_TmpMenu.Tag = RightClickCommandEnum.DeletePointHere
            m_TmpPointer.MenuCommands.Add(m_TmpMenu)

            ' Modify point force
            m_TmpMenu = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(531, "", "", "", "", "", "", ""), AddressOf OnRightClickMenuClick)
            m_TmpMenu.Description = "1021FCE"
            m_TmpMenu.Tag = RightClickCommandEnum.GotoProjectNodePoint
            m_TmpPointer.MenuCommands.Add(m_TmpMenu)

            ' Moves point position
            m_TmpMenu = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(1273, "", "", "", "", "", "", ""), AddressOf OnRightClickMenuClick)
            m_TmpMenu.Description = "D2D8"
            m_TmpMenu.Tag = RightClickCommandEnum.CopyPointCoordinateToClipboard
            m_TmpPointer.MenuCommands.Add(m_TmpMenu)

            ' Delete
            m_TmpMenu = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(383, "", "", "", "", "", "", ""), AddressOf OnRightClickMenuClick)
            m_TmpMenu.Description = "87377DB"
            m_TmpMenu.Tag = RightClickCommandEnum.EditPointHere
            m_TmpPointer.MenuCommands.Add(m_TmpMenu)

            ' Add GPS Track from
            m_TmpMenu = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(874, "", "", "", "", "", "", ""), AddressOf OnRightClickMenuClick)
            m_TmpMenu.Description = "AC170FC"
            m_TmpMenu.Tag = RightClickCommandEnum.ManagePointContent
            m_TmpPointer.MenuCommands.Add(m_TmpMenu)

            ' Unlike the route-level script item, no point-count check is needed here, because
            ' reaching this block means a point was hit.
            If goPublic.Script.Enabled = True Then
                ' Run script
                m_TmpMenu = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(1410, "", "", "", "", "", "", ""), AddressOf OnRightClickMenuClick)
                m_TmpMenu.Description = "825B0E0"
                m_TmpMenu.Tag = RightClickCommandEnum.ShowPointInGoogleMaps
                m_TmpPointer.MenuCommands.Add(m_TmpMenu)
            End If

            ' The test uses the hit point's own Url, not the route's note, so the route and the
            ' point can each offer a separate URL item.
            If goPublic.IsUrlValid(m_Point.Url, False) Then
                ' Open Url in Web
                m_TmpMenu = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(1462, "", "", "", "", "", "", ""), AddressOf OnRightClickMenuClick)
                m_TmpMenu.Description = "BD47A14"
                m_TmpMenu.Tag = RightClickCommandEnum.OpenUrlPoint
                m_TmpPointer.MenuCommands.Add(m_TmpMenu)
            End If
        End If

    End Sub


End Class
