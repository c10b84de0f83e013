' Builds the right-click menu for an area object and dispatches its clicks, and decides whether a
' map position hits the area. ActiveMouseUp fills a PopupMenu with MenuCommands whose Description
' strings come from the current language, and OnPopupMenuClick later matches the clicked command's
' Description against those same strings to choose its action. IsOnPosition first rejects clicks
' outside the tolerance-widened bounds, then tests vertices, then either the outline edges or the
' filled polygon interior. It also records which vertex was hit in mo_PointOnPosition and
' mo_PointOnPositionIndex for later use.
Imports Crownwood.DotNetMagic.Menus

Partial Public Class cArea
    Inherits cMapObject

    Public Overrides Sub ActiveMouseUp(ByVal PopupMenu As PopupMenu, ByVal Point As cPoint, ByVal e As MouseEventArgs)
        ' Only non-left buttons open the menu; a left release leaves the popup untouched.
        If e.Button = MouseButtons.Left Then Exit Sub

        Dim MainMenu As Object
        Dim cmd As MenuCommand
        MainMenu = Nothing
        ' With a clicked vertex the commands go straight into the popup. Without one, they are
        ' grouped under a submenu named after this area when more than one project object
        ' contributes to the same popup, so each object's commands stay apart.
        If Not Point Is Nothing Then
            MainMenu = PopupMenu
        Else
            If goPublic.MenuProjectObjects.Count > 1 Then
                MainMenu = New MenuCommand(CurrentLanguage.layertree & " " & mo_Name)
                PopupMenu.MenuCommands.Add(MainMenu)
            Else
                MainMenu = PopupMenu
            End If
        End If
        cmd = Nothing


        ' Commands given OnPopupMenuClick as handler also get a Description, because that
        ' Description is the only key OnPopupMenuClick uses to pick the action.
        cmd = New MenuCommand(goPublic.GetLanguageValue(460, "", "", "", "", "", "", ""), AddressOf Me.OnPopupMenuClick)
        cmd.Description = CurrentLanguage.descriptionnewarea
        MainMenu.MenuCommands.Add(cmd)

        If Not Point Is Nothing Then 'Add point
            cmd = New MenuCommand(goPublic.GetLanguageValue(461, "", "", "", "", "", "", ""), AddressOf Me.OnPopupMenuClick)
            cmd.Description = CurrentLanguage.descriptionnewpointongps
            ' The clicked vertex travels in Tag so the click handler can read it back from
            ' sender.Tag.
            cmd.Tag = Point
            MainMenu.MenuCommands.Add(cmd)
        End If

        cmd = New MenuCommand(CurrentLanguage.addvertex)
        MainMenu.MenuCommands.Add(cmd)

        cmd = New MenuCommand(goPublic.GetLanguageValue(228, "", "", "", "", "", "", ""), AddressOf Me.OnPopupMenuClick)
        cmd.Description = CurrentLanguage.descriptionaddarea
        MainMenu.MenuCommands.Add(cmd)
        cmd = New MenuCommand(goPublic.GetLanguageValue(229, "", "", "", "", "", "", ""), AddressOf Me.OnPopupMenuClick)
        cmd.Description = CurrentLanguage.descriptionremovearea
        ' An area without points offers this command disabled, since its handler works on the last
        ' point in Points.
        If Points.Count < 1 Then cmd.Enabled = False
        MainMenu.MenuCommands.Add(cmd)
        cmd = New MenuCommand(CurrentLanguage.removevertex)
        MainMenu.MenuCommands.Add(cmd)
        cmd = New MenuCommand(goPublic.GetLanguageValue(1275, "", "", "", "", "", "", ""), AddressOf Me.OnPopupMenuClick)
        cmd.Description = CurrentLanguage.setareacolor
        If Points.Count < 1 Then cmd.Enabled = False
        MainMenu.MenuCommands.Add(cmd)

        If Not Point Is Nothing Then
            cmd = New MenuCommand(CurrentLanguage.removeandconnect)
            MainMenu.MenuCommands.Add(cmd)
            cmd = New MenuCommand(goPublic.GetLanguageValue(215, "", "", "", "", "", "", ""), AddressOf Me.OnPopupMenuClick)
            cmd.Description = CurrentLanguage.descriptionremovepoint
            MainMenu.MenuCommands.Add(cmd)
        End If

    End Sub

    Public Overrides Sub OnPopupMenuClick(ByVal sender As Object, ByVal e As EventArgs)
        ' sender is late-bound; each Case re-reads the language text through CurrentLanguage, so a
        ' Description matches only while the language in use is the same one that built the menu.
        Select Case sender.Description
            Case CurrentLanguage.descriptionnewarea
                ' Leaves drawing mode: the area is deactivated and dropped as the active object
                ' before the screen is redrawn without it.
                Deactivate()
                goPublic.DrawingActive = False
                goPublic.ActiveMapObject = Nothing
                goPublic.RedrawScreen(False, True, True, False, True)
            Case CurrentLanguage.descriptionnewpointongps
                Dim ActivePoint As Integer
                ' ActiveMouseDown returns the index of the affected vertex or -1; on -1 nothing is
                ' changed and drawing mode stays on.
                ActivePoint = ActiveMouseDown(sender.Tag, True, False)
                If ActivePoint = -1 Then Exit Sub
                goPublic.UpdateActiveContent(ActivePoint)
                Deactivate()
                goPublic.DrawingActive = False
                goPublic.ActiveMapObject = Nothing
                goPublic.RedrawScreen(False, True, True, False, True)
            Case CurrentLanguage.descriptionaddarea
                goPublic.UserCreatePointXY()

            Case CurrentLanguage.descriptionremovearea
                ' Passes the last point in Points; the menu disables this command when Points is
                ' empty, so Count - 1 is at least 0 here.
                goPublic.UserCreatePointDistBearing(CType(Points(Points.Count - 1), cPoint))

            Case CurrentLanguage.setareacolor
                frmMain.Cursor = Cursors.WaitCursor
                goPublic.SetInfoText(goPublic.GetLanguageValue(297, "", "", "", "", "", "", ""), False)
                ' Removes the last vertex, then AfterEdit runs before the explorer refresh and
                ' redraw so both see the shortened list.
                Points.RemoveAt(Points.Count - 1)
                AfterEdit(False)
                If goPublic.SelectionProject.Count > 0 Then
                    ' The explorer content is rebuilt only when this area is the first selected
                    ' project object.
                    If goPublic.SelectionProject(0) Is Me Then
                        Call frmMain.fExplorer.PopulateContent(-1, True)
                    End If
                End If
                ' With vertices left, the map centers on the new last vertex, for example after
                ' dropping the third of three points it centers on the second; with none left, a
                ' plain redraw replaces centering.
                If Points.Count > 0 Then
                    Dim p As cPoint
                    p = Points(Points.Count - 1)
                    goPublic.CenterMap(100, p.Longitude, p.Latitude, False)
                Else
                    goPublic.RedrawScreen(False, True, True, False, True)
                End If
                ' History is recorded after the edit and refresh so the stored state already lacks
                ' the removed vertex.
                goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(339, "", "", "", "", "", "", ""))
                goPublic.SetInfoText("", True)
                frmMain.Cursor = Cursors.Default

            Case CurrentLanguage.descriptionremovepoint

        End Select

    End Sub

    Public Overrides Function IsOnPosition(ByVal LocalX As Double, ByVal LocalY As Double, ByVal SensitivePixels As Single, Optional ByVal SensitiveWholeObject As Boolean = False) As Boolean
        '/////////////////
        '//Function checks if the user clicks on the boundary of the area or if the object is fully transparent also inside the area
        '/////////////////
        Dim LineDistance As Double
        Dim NearestPointX As Double
        Dim NearestPointY As Double
        Dim CalibratedPoint1X As Single
        Dim CalibratedPoint1Y As Single
        Dim CalibratedPoint2X As Single
        Dim CalibratedPoint2Y As Single
        Dim CalibratedClickLocationX As Single
        Dim CalibratedClickLocationY As Single

        'Check if the label points correspond
        mo_PointOnPosition = Nothing
        ' Cleared on entry so a miss, or a hit on an edge or the interior, never leaves a vertex
        ' from an earlier call.
        mo_PointOnPositionIndex = -1

        '//Exit if out of bounds, thus touching the object's outer limits
        If LocalX < Bounds.LocalX_Min - SensitivePixels * goPublic.MapScreen.ZoomFactor Then
            IsOnPosition = False
            Exit Function
        End If
        If LocalX > Bounds.LocalX_Max + SensitivePixels * goPublic.MapScreen.ZoomFactor Then
            IsOnPosition = False
            Exit Function
        End If
        If LocalY < Bounds.LocalY_Min - SensitivePixels * (goPublic.MapScreen.ZoomFactor / goPublic.MapScreen.ZoomCorrectionY) Then
            IsOnPosition = False
            Exit Function
        End If
        If LocalY > Bounds.LocalY_Max + SensitivePixels * (goPublic.MapScreen.ZoomFactor / goPublic.MapScreen.ZoomCorrectionY) Then
            IsOnPosition = False
            Exit Function
        End If

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '//Check on vertex of inactive line
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If mo_ShowPoints Then
            Dim Point As cPoint = Nothing
            For i As Integer = 0 To Points.Count - 1
                Point = Points(i)
                ' The first vertex within mo_PointWidth plus the tolerance wins, and its index is
                ' stored so callers know which vertex was hit.
                If Point.IsOnPosition(LocalX, LocalY, SensitivePixels, mo_PointWidth) = True Then
                    mo_PointOnPosition = Point
                    mo_PointOnPositionIndex = i
                    IsOnPosition = True
                    Exit Function
                End If
            Next
        End If

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '//Check on line segments (only if object is no "box" to handle it later on fill transparency, as the vertex can not be selected afterwards)
        '//Points of box can not be selected, because they are directly on the boundary
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If SensitiveWholeObject = False Then
            If mo_Active = False And mo_ShowLine Then
                Dim p1 As cPoint = Nothing
                Dim p2 As cPoint = Nothing
                ' Edge distances are measured in screen pixels, so the click and each vertex are
                ' converted with MapScreenXYToPix before comparing against the pixel line width.
                goPublic.MapScreenXYToPix(LocalX, LocalY, CalibratedClickLocationX, CalibratedClickLocationY)
                ' Checks the open segments between consecutive vertices; with 3 points that is 0-1
                ' and 1-2, and the closing edge 2-0 follows below.
                For i As Integer = 1 To Points.Count - 1
                    p1 = Points(i - 1)
                    p2 = Points(i)
                    goPublic.MapScreenXYToPix(p1.LocalX, p1.LocalY, CalibratedPoint1X, CalibratedPoint1Y)
                    goPublic.MapScreenXYToPix(p2.LocalX, p2.LocalY, CalibratedPoint2X, CalibratedPoint2Y)
                    LineDistance = goPublic.DistanceFromPointToLine(CalibratedClickLocationX, CalibratedClickLocationY, CalibratedPoint1X, CalibratedPoint1Y, CalibratedPoint2X, CalibratedPoint2Y, NearestPointX, NearestPointY)
                    ' A hit needs the distance within half the line width plus the tolerance; with
                    ' mo_LineWidth 4 and SensitivePixels 3, any distance up to 5 pixels counts. A
                    ' negative distance is never a hit.
                    If LineDistance >= 0 And LineDistance <= mo_LineWidth / 2 + SensitivePixels Then
                        IsOnPosition = True
                        Exit Function
                    End If
                Next
                If Points.Count > 0 Then
                    p1 = Points(Points.Count - 1)
                    p2 = Points(0)
                    goPublic.MapScreenXYToPix(p1.LocalX, p1.LocalY, CalibratedPoint1X, CalibratedPoint1Y)
                    goPublic.MapScreenXYToPix(p2.LocalX, p2.LocalY, CalibratedPoint2X, CalibratedPoint2Y)
                    LineDistance = goPublic.DistanceFromPointToLine(CalibratedClickLocationX, CalibratedClickLocationY, CalibratedPoint1X, CalibratedPoint1Y, CalibratedPoint2X, CalibratedPoint2Y, NearestPointX, NearestPointY)
                    If LineDistance >= 0 And LineDistance <= mo_LineWidth / 2 + SensitivePixels Then
                        IsOnPosition = True
                        Exit Function
                    End If
                End If
            End If
        Else
            ' The interior test runs only for an inactive area whose fill is not fully opaque
            ' (transparency below 255).
            If mo_Active = False And mo_FillTransparency < 255 Then
                Dim CalibratedClickLocation As Point
                CalibratedClickLocation = New Point
                goPublic.MapScreenXYToPix(LocalX, LocalY, CalibratedClickLocation.X, CalibratedClickLocation.Y)
                Dim Point As cPoint = Nothing
                ' VB sizes the array to Points.Count + 1 elements so the first vertex can be
                ' repeated at the end to close the ring; 3 points give p0, p1, p2, p0.
                Dim CalibratedPoints(Points.Count) As PointF
                For i As Integer = 0 To Points.Count - 1
                    Point = Points(i)
                    goPublic.MapScreenXYToPix(Point.LocalX, Point.LocalY, CalibratedPoints(i).X, CalibratedPoints(i).Y)
                Next
                Point = Points(0)
                goPublic.MapScreenXYToPix(Point.LocalX, Point.LocalY, CalibratedPoints(Points.Count).X, CalibratedPoints(Points.Count).Y)
                IsOnPosition = goPublic.IsPointInsidePolygon(CalibratedClickLocation, CalibratedPoints) '//Sensitive whole object only works as deviation of pixels outside/inside is minimal 
                Exit Function
            End If
        End If

        '==> No Line and no object was hit
        IsOnPosition = False

    End Function


    ''' <summary>
    ''' The texts of the menus above in the current language, each read by its name
    ''' (cPublic.GetLanguageValue(name)).
    ''' </summary>
    Private ReadOnly Property CurrentLanguage As cMenuTexts
        Get
            ' Each access builds a new cMenuTexts, so every property read through CurrentLanguage
            ' looks up all texts again in the language in use at that moment.
            Return New cMenuTexts
        End Get
    End Property

    ''' <summary>
    ''' Holds the menu texts, each initialized once per instance from goPublic.GetLanguageValue with
    ''' the key matching its property name.
    ''' </summary>
    Private Class cMenuTexts
        Public ReadOnly Property layertree As String = goPublic.GetLanguageValue("layertree")
        Public ReadOnly Property addvertex As String = goPublic.GetLanguageValue("addvertex")
        Public ReadOnly Property removevertex As String = goPublic.GetLanguageValue("removevertex")
        Public ReadOnly Property removeandconnect As String = goPublic.GetLanguageValue("removeandconnect")
        Public ReadOnly Property setareacolor As String = goPublic.GetLanguageValue("setareacolor")
        Public ReadOnly Property descriptionnewarea As String = goPublic.GetLanguageValue("descriptionnewarea")
        Public ReadOnly Property descriptionnewpointongps As String = goPublic.GetLanguageValue("descriptionnewpointongps")
        Public ReadOnly Property descriptionaddarea As String = goPublic.GetLanguageValue("descriptionaddarea")
        Public ReadOnly Property descriptionremovearea As String = goPublic.GetLanguageValue("descriptionremovearea")
        Public ReadOnly Property descriptionremovepoint As String = goPublic.GetLanguageValue("descriptionremovepoint")
    End Class

End Class
