' Handles the end of a mouse action while a segment is being edited. On a left-button release,
' ActiveMouseUp records the finished edit; on any other button it fills a popup menu whose items
' route back to OnPopupMenuClick or OnRightClickMenuClick. OnPopupMenuClick identifies the clicked
' item only by comparing its caption with language strings from goPublic, so the captions used to
' build the menu and the values tested when dispatching must stay identical. Option Strict Off
' allows late binding, so one variable can hold either the root popup or a submenu.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.Form
Imports System.Drawing.Imaging
Imports System.Drawing.Printing

Partial Public Class cSegment
    Inherits cMapObject

    ''' <summary>
    ''' A left release closes an edit step. Any other button appends items to the supplied popup,
    ''' which closes itself after a choice. Point is the snap point under the cursor, and its
    ''' presence decides which extra items appear.
    ''' </summary>
    Public Overrides Sub ActiveMouseUp(ByVal PopupMenu As Crownwood.DotNetMagic.Menus.PopupMenu, ByVal Point As cPoint, ByVal e As System.Windows.Forms.MouseEventArgs)

        ' Declared As Object so that menu.menucommands resolves at run time against either a
        ' PopupMenu or a MenuCommand submenu, which strict typing would reject.
        Dim menu As Object
        Dim mnuItem As Crownwood.DotNetMagic.Menus.MenuCommand

        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' A value of -1 means the segment is in no profile, so only a profiled segment
            ' triggers a profile redraw.
            If Me.mo_ProfileIndex <> -1 Then
                goPublic.RedrawProfile(Me.mo_ProfileIndex, True)
            End If
            goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(1558))
            ' Makes the last point the active one. For example, with four points the index is 3,
            ' and with no points the index passed is -1.
            goPublic.UpdateActiveContent(Me.Points.Count - 1)
        Else

            'popup menu - popup here - closes automatically 
            menu = Nothing
            ' With a snap point, or with at most one project object listed, items go straight onto
            ' the root popup. When several objects share the menu, this segment gets its own
            ' titled submenu so that its items stay separate.
            If Not Point Is Nothing Then
                menu = PopupMenu
            ElseIf goPublic.MenuProjectObjects.Count > 1 Then
                menu = New Crownwood.DotNetMagic.Menus.MenuCommand(My.Resources.PROJECT_SELECTED & Me.mo_Name)
                PopupMenu.MenuCommands.Add(menu)
            Else
                menu = PopupMenu
            End If
            mnuItem = Nothing

            'add points (of all objects in project / profile)
            mnuItem = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(534), AddressOf Me.OnPopupMenuClick)
            mnuItem.Description = My.Resources.proc_Segment_ActiveMouseUp
            menu.menucommands.Add(mnuItem)

            'snap (only add if snap defined and we are snapping)
            If Not Point Is Nothing Then
                mnuItem = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(535), AddressOf Me.OnPopupMenuClick)
                mnuItem.Description = My.Resources.proc_Segment_ActiveMouseUp2
                ' The snapped point travels in Tag so the click handler can read it back from the
                ' sender.
                mnuItem.Tag = Point
                menu.menucommands.Add(mnuItem)
            End If

            'separator - add at once
            mnuItem = New Crownwood.DotNetMagic.Menus.MenuCommand("-")
            menu.menucommands.Add(mnuItem)

            'define by distance and bearing
            mnuItem = New Crownwood.DotNetMagic.Menus.MenuCommand(My.Resources.id04591, AddressOf Me.OnPopupMenuClick)
            mnuItem.Description = My.Resources.proc_Segment_ActiveMouseUp3
            menu.menucommands.Add(mnuItem)

            'define by cooordinates
            mnuItem = New Crownwood.DotNetMagic.Menus.MenuCommand(My.Resources.id04592, AddressOf Me.OnPopupMenuClick)
            mnuItem.Description = My.Resources.proc_Segment_ActiveMouseUp4
            menu.menucommands.Add(mnuItem)

            'separator 
            mnuItem = New Crownwood.DotNetMagic.Menus.MenuCommand("-")
            menu.menucommands.Add(mnuItem)

            'end marker
            mnuItem = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(228),
             AddressOf Me.OnPopupMenuClick)
            mnuItem.Description = My.Resources.proc_Segment_ActiveMouseUp0
            menu.menucommands.Add(mnuItem)

            ' close area
            mnuItem = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(229),
             AddressOf Me.OnPopupMenuClick)
            mnuItem.Description = My.Resources.proc_Segment_ActiveMouseUp6
            ' Closing an area needs at least one point, so the item is greyed out on an empty
            ' segment. The delete item below follows the same rule.
            If Points.Count < 1 Then mnuItem.Enabled = False
            menu.menucommands.Add(mnuItem)

            'separator 
            mnuItem = New Crownwood.DotNetMagic.Menus.MenuCommand("-")
            menu.menucommands.Add(mnuItem)

            'delete
            mnuItem = New Crownwood.DotNetMagic.Menus.MenuCommand(My.Resources.id04594,
             AddressOf Me.OnPopupMenuClick)
            mnuItem.Description = My.Resources.proc_Segment_ActiveMouseUp7
            If Points.Count < 1 Then mnuItem.Enabled = False
            menu.menucommands.Add(mnuItem)

            'separator 
            mnuItem = New Crownwood.DotNetMagic.Menus.MenuCommand("-")
            menu.menucommands.Add(mnuItem)

            ' Exactly one of add or remove is offered, chosen by current profile membership. These
            ' items are wired to OnRightClickMenuClick, not OnPopupMenuClick.
            If Me.mo_ProfileIndex = -1 Then
                ' if not profiled -  add to  profile
                mnuItem = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(819),
                 AddressOf Me.OnRightClickMenuClick)

                mnuItem.Description = MenuItemDescription(819)
                menu.menucommands.Add(mnuItem)

            Else
                ' if profiled - remove from profile
                mnuItem = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(821),
                   AddressOf Me.OnRightClickMenuClick)
                mnuItem.Description = MenuItemDescription(821)
                menu.menucommands.Add(mnuItem)

            End If

            If Not Point Is Nothing Then

                'measure
                mnuItem = New Crownwood.DotNetMagic.Menus.MenuCommand(My.Resources.id04530)
                ' The measure item has no click handler, so it acts only as a caption.
                menu.menucommands.Add(mnuItem)

                ' closest points
                mnuItem = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(215),
                 AddressOf Me.OnPopupMenuClick)
                mnuItem.Description = My.Resources.proc_Segment_ActiveMouseUp1
                menu.menucommands.Add(mnuItem)

                ' point properties
                mnuItem = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(216),
                 AddressOf Me.OnPopupMenuClick)
                mnuItem.Description = My.Resources.id04531
                menu.menucommands.Add(mnuItem)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Dispatches on sender.Text. Cases are tested in order and there is no Case Else, so text that
    ''' matches no language value does nothing. If two language values were equal, only the first
    ''' matching case would run.
    ''' </summary>
    Public Overrides Sub OnPopupMenuClick(ByVal sender As Object, ByVal e As System.EventArgs)

        'menu click

        Select Case sender.Text
            Case goPublic.GetLanguageValue(330)
                'done - deactivate 
                Me.Deactivate()
                'drawing stops
                goPublic.DrawingActive = False
                'no active map object
                goPublic.ActiveMapObject = Nothing
                'clear active  
                goPublic.RedrawScreen(False, True, True, False, True)

            Case goPublic.GetLanguageValue(321)
                'add point after selected point
                Dim iNewIndex As Integer = Me.ActiveMouseDown(sender.tag, False, False)
                If iNewIndex <> -1 Then
                    'changed active point
                    goPublic.UpdateActiveContent(iNewIndex)

                    ' The session ends in this order: deactivate, clear the drawing flag and the
                    ' active object, then redraw. The done case above uses the same sequence.
                    Me.Deactivate()
                    'drawing stops
                    goPublic.DrawingActive = False
                    'no active map object
                    goPublic.ActiveMapObject = Nothing
                    ' clear active point 
                    goPublic.RedrawScreen(False, True, True, False, True)
                End If

            Case goPublic.GetLanguageValue(534)
                'add to end of active object - used only by cSegment , cArea ,cArc

                goPublic.UserCreatePointXY()

            Case goPublic.GetLanguageValue(545)
                'snap 
                'points collection allready in - add it - and redraw both old and active object
                Dim Point1 As cPoint = CType(Me.Points(Me.Points.Count - 1), cPoint)
                goPublic.UserCreatePointDistBearing(Point1)


            Case goPublic.GetLanguageValue(535)
                'snap and edit
                'points collection allready in - add it - and redraw both old and active object
                frmMain.Cursor = Cursors.WaitCursor
                goPublic.SetInfoText(goPublic.GetLanguageValue(297), False)
                ''remove last added point
                Me.Points.RemoveAt(Me.Points.Count - 1)

                Me.AfterEdit(False)

                ' The explorer is repopulated only when this segment is the first entry of the
                ' project selection.
                If goPublic.SelectionProject.Count > 0 Then
                    If goPublic.SelectionProject(0) Is Me Then
                        frmMain.fExplorer.PopulateContent(-1, True)
                    End If
                End If


                ' Centres the map on the new last point if one remains. After removing the only
                ' point the list is empty, so a plain redraw is done instead.
                If Me.Points.Count > 0 Then
                    Dim Point1 As cPoint = CType(Me.Points(Me.Points.Count - 1), cPoint)
                    goPublic.CenterMap(100, Point1.Longitude, Point1.Latitude, False)
                Else
                    goPublic.RedrawScreen(False, True, True, False, True)
                End If
                ' History is recorded after the screen update. The info text is then cleared and
                ' the wait cursor set at the start of this case is restored.
                goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(339))
                goPublic.SetInfoText("")
                frmMain.Cursor = Cursors.Default
            ' AddToProfile's result is stored in mo_ProfileIndex, which ActiveMouseUp reads to
            ' decide on profile redraws and to choose between the add and remove items.
            Case goPublic.GetLanguageValue(819)
                ' add to current profile  

                mo_ProfileIndex = goPublic.AddToProfile(Me)

            Case goPublic.GetLanguageValue(821)
                'remove from current  profile if added 
                goPublic.RemoveFromProfile(Me, True)


            Case goPublic.GetLanguageValue(215)
                ' closest points

        End Select


    End Sub

End Class
