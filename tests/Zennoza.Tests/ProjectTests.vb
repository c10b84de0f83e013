Imports System.Reflection
Imports Crownwood.DotNetMagic.Menus
Imports Zennoza

''' <summary>
''' Projects, the explorer and map objects, driven through the program's own handlers
''' (File menu, drawing tools, map context menu, edit history) behind the gate.
''' </summary>
Public Class ProjectTests

    ''' <summary>
    ''' Returns the main form of the application that BehindTheGate.Start brings up, showing it if
    ''' it is still hidden. DoEvents then processes the pending window messages, so the form is
    ''' shown and laid out before a test drives its handlers.
    ''' </summary>
    Friend Shared Function StartMain() As frmMain
        Dim P As cPublic = BehindTheGate.Start()
        Dim f As frmMain = P.frmMain
        If Not f.Visible Then f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>A click on a command of one of frmMain's menus: the handler gets the command as sender.</summary>
    Private Shared Sub Click(ByVal target As Object, ByVal handler As String, ByVal sender As Object)
        ' The handler is found by name among public and non-public instance methods, then called
        ' with (sender, EventArgs.Empty), as the event would call it. A misspelt name makes
        ' GetMethod return Nothing and the call throw NullReferenceException. Two overloads with
        ' the same name throw AmbiguousMatchException.
        target.GetType().GetMethod(handler, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(target, {sender, EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Builds a bare menu command with empty text. Only its Description is set, because the
    ''' handlers these tests drive pick their action by Description.
    ''' </summary>
    Private Shared Function Command(ByVal description As String) As MenuCommand
        Dim mc As New MenuCommand("")
        mc.Description = description
        Return mc
    End Function

    ''' <summary>File > New (frmMain.MenuFile_Click "str55448").</summary>
    Friend Shared Sub NewProject(ByVal f As frmMain)
        goPublic.ProjectDefault = True
        Click(f, "MenuFile_Click", Command("str55448"))
    End Sub

    ''' <summary>The longitudes of an object's points, to 6 places.</summary>
    Friend Shared Function Longitudes(ByVal o As cMapObject) As Double()
        ' Rounding to 6 places lets tests compare the result with decimal literals such as 14.54
        ' without floating-point noise.
        Return o.Points.Cast(Of cPoint).Select(Function(p) Math.Round(p.Longitude, 6)).ToArray()
    End Function

    ''' <summary>Starts the drawing tool and adds the points as frmUserPointXY adds them (lon, lat).</summary>
    Friend Shared Function Draw(ByVal type As String, ParamArray lonLat As Double()) As cMapObject
        ' lonLat is read in pairs (longitude, latitude). Six values give i = 0, 2, 4, so three
        ' points. An odd count makes lonLat(i + 1) read past the end and throw
        ' IndexOutOfRangeException.
        Dim P As cPublic = goPublic
        P.MapObjectTools.ActivateDrawing(type)
        ' The drawing tool creates the object and exposes it as ActiveMapObject. The assertion
        ' stops the test here if the type name started nothing.
        Dim mo As cMapObject = P.ActiveMapObject
        Assert.NotNull(mo)
        For i As Integer = 0 To lonLat.Length - 1 Step 2
            ' Each point goes through the object's own mouse-down handling, and its result is
            ' passed to UpdateActiveContent, so the point is added the way a user's click adds it.
            P.UpdateActiveContent(mo.ActiveMouseDown(New cPoint(lonLat(i), lonLat(i + 1), 0, False), False, True))
        Next
        ' Drawing is ended before returning, so the next Draw or menu action starts with no active
        ' object.
        P.MapObjectTools.DeactiveActiveMapObject(False)
        Return mo
    End Function

    ''' <summary>
    ''' Runs a step that opens modal windows; each new window is handed to onForm (from a timer on
    ''' this thread) until onForm closes it; returns onForm's errors. Message boxes are left to
    ''' BehindTheGate, the one answerer.
    ''' </summary>
    Private Shared Function WithDialogs(ByVal stepToRun As Action, Optional ByVal onForm As Action(Of Form) = Nothing) As List(Of String)
        ' Windows already open before the step are put into seen, so only windows opened by the
        ' step reach onForm.
        Dim seen As New List(Of Form)(Application.OpenForms.Cast(Of Form))
        Dim errors As New List(Of String)
        ' A Windows Forms timer ticks on this UI thread. It keeps ticking while a modal window
        ' runs its own message loop, so the tick can reach the window that stepToRun is blocked
        ' on.
        Dim t As New Timer With {.Interval = 20}
        AddHandler t.Tick, Sub()
                               For Each fm As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   ' Skipped: windows already handled, hidden ones and message
                                   ' boxes, because BehindTheGate answers message boxes.
                                   If seen.Contains(fm) OrElse Not fm.Visible OrElse fm.GetType().Name = "MessageBoxForm" Then Continue For
                                   ' With no onForm, new windows are neither recorded nor closed.
                                   If onForm IsNot Nothing Then
                                       ' The window is recorded before onForm runs, so a later
                                       ' tick never hands it over a second time, even if onForm
                                       ' leaves it open.
                                       seen.Add(fm)
                                       Try
                                           onForm(fm)
                                       Catch ex As Exception
                                           ' A failure inside onForm, including a failed Assert,
                                           ' is recorded and the window is closed. Closing ends
                                           ' the modal loop, so stepToRun returns and the test can
                                           ' report the error instead of hanging.
                                           errors.Add(ex.ToString())
                                           fm.Close()
                                       End Try
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            stepToRun()
        Finally
            ' The timer is stopped and disposed even when stepToRun throws, so it never acts on
            ' windows opened by later tests.
            t.Stop()
            t.Dispose()
        End Try
        Return errors
    End Function

    Private Shared Function Ctl(Of T As Control)(ByVal f As Form, ByVal name As String) As T
        ' Searches child controls at every depth. If nothing is found, (0) throws. If the control
        ' has another type, DirectCast throws InvalidCastException.
        Return DirectCast(f.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>
    ''' Three objects are drawn and the project text is captured. The project is saved to a unique
    ''' temporary file and replaced by a new project, then reopened. The reopened groups must
    ''' describe exactly as before.
    ''' </summary>
    <Fact>
    Public Sub SavedProjectOpensAgainWithItsGroupsLayersAndObjects()
        Dim f = StartMain()
        Dim P = goPublic
        NewProject(f)
        Draw("cWpts", 14.5, 46.05)
        Draw("cRoute", 14.5, 46.05, 14.52, 46.06)
        Draw("cTrack", 14.5, 46.0, 14.51, 46.01, 14.52, 46.0)
        Dim before As String = Describe(P.Groups)
        Dim file As String = Path.Combine(Path.GetTempPath(), "h14_" & Guid.NewGuid.ToString("N") & ".qpf")
        Try
            Assert.True(P.SaveProject(file, False, False))
            NewProject(f)
            ' This check proves the new project really differs, so the final equality can only
            ' come from OpenProject.
            Assert.NotEqual(before, Describe(P.Groups))
            Assert.True(P.OpenProject(file, True))
            Assert.Equal(before, Describe(P.Groups))
        Finally
            ' The temporary file is removed whether or not the assertions pass.
            IO.File.Delete(file)
        End Try
    End Sub

    ''' <summary>Groups, layers, objects (type, name) and their points (name, position), as text.</summary>
    Private Shared Function Describe(ByVal groups As ArrayList) As String
        Dim sb As New Text.StringBuilder
        For Each g As cGroup In groups
            sb.AppendLine("G " & g.Name)
            For Each l As cLayer In g.Layers
                sb.AppendLine(" L " & l.Name)
                For Each mo As cMapObject In l.MapObjects
                    sb.AppendLine("  " & mo.GetType().Name & " " & mo.NameEx)
                    Dim parts As New List(Of cMapObject) From {mo}
                    ' An object with segments is described by its segments' points rather than by
                    ' its own Points. For such objects, the text therefore lists the points where
                    ' they are actually kept.
                    If mo.HasSegments Then parts = mo.Segments.Cast(Of cMapObject).ToList()
                    For Each part As cMapObject In parts
                        For Each pt As cPoint In part.Points
                            ' Positions are written to 5 decimals, so differences smaller than
                            ' that do not count against a save and reopen.
                            sb.AppendLine(String.Format("   {0} {1:F5} {2:F5}", pt.Name, pt.Longitude, pt.Latitude))
                        Next
                    Next
                Next
            Next
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' A clone must carry the same UniqueId as its source rather than receiving a new one.
    ''' </summary>
    <Fact>
    Public Sub ClonedWaypointsKeepTheirUniqueId()
        StartMain()
        Dim w As New cWpts
        Assert.Equal(w.UniqueId, DirectCast(w.Clone, cWpts).UniqueId)
    End Sub

    ''' <summary>
    ''' With PointNameFormat "00", the first two points are numbered 1 and 2 and get the default
    ''' names "01" and "02".
    ''' </summary>
    <Fact>
    Public Sub NewRoutePointsAreNumberedInTheirDefaultName()
        Dim f = StartMain()
        NewProject(f)
        goPublic.Settings.PointNameFormat = "00"
        Dim r = Draw("cRoute", 14.5, 46.05, 14.52, 46.06)
        Dim names = r.Points.Cast(Of cPoint).Select(Function(p) p.Name).ToList()
        Assert.Equal({"01", "02"}, names)
    End Sub

    ''' <summary>
    ''' History must be enabled before the project is created and the route drawn, or the additions
    ''' are not recorded. Undo removes the last added point (3 to 2), and Redo puts it back (2 to
    ''' 3).
    ''' </summary>
    <Fact>
    Public Sub AddingAPointIsUndoneAndRedone()
        Dim f = StartMain()
        Dim P = goPublic
        P.Settings.ProjectHistoryEnabled = True
        NewProject(f)
        Draw("cRoute", 14.5, 46.05, 14.52, 46.06, 14.54, 46.07)
        ' The route is looked up again on every call rather than held, so each check sees the
        ' object the history has put in place.
        Dim route = Function() DirectCast(DirectCast(DirectCast(P.Groups(0), cGroup).Layers(0), cLayer).MapObjects(0), cMapObject)
        Assert.Equal(3, route().Points.Count)
        Click(f, "btnUndo_Click", Nothing)
        Assert.Equal(2, route().Points.Count)
        Click(f, "btnRedo_Click", Nothing)
        Assert.Equal(3, route().Points.Count)
    End Sub

    <Fact>
    Public Sub SelectedPointIsDeletedFromTheExplorerAndComesBackWithUndo()
        Dim f = StartMain()
        Dim P = goPublic
        P.Settings.ProjectHistoryEnabled = True
        NewProject(f)
        Dim r = Draw("cRoute", 14.5, 46.05, 14.52, 46.06, 14.54, 46.07)
        P.SelectionProject.Clear()
        P.SelectionProject.Add(r)
        ' The route is the project selection, and its second point is marked selected. The delete
        ' acts on that point through the explorer's point grid, set as the edit control.
        DirectCast(r.Points(1), cPoint).Selected = True
        P.Edit.EditControl = Ctl(Of Control)(f.fExplorer, "DataGridPoints")
        P.Edit.EnableEdit(True, True, False, True)
        ' The delete asks for confirmation, answered Yes. If the count check fails, its message
        ' shows the texts of the message boxes that appeared.
        BehindTheGate.AnsweringMessageBoxes(Sub() P.Edit.Action(Enums.EditTypes.Delete), DialogResult.Yes)
        Assert.True(2 = r.Points.Count, String.Join(" / ", BehindTheGate.MessageBoxTexts))
        ' After the delete, index 1 holds the former third point, at longitude 14.54.
        Assert.Equal(14.54, DirectCast(r.Points(1), cPoint).Longitude, 6)
        Click(f, "btnUndo_Click", Nothing)
        ' The route is fetched again after undo instead of reusing r, so the count is read from
        ' whatever object the history restored.
        Dim again = DirectCast(DirectCast(DirectCast(P.Groups(0), cGroup).Layers(0), cLayer).MapObjects(0), cMapObject)
        Assert.Equal(3, again.Points.Count)
    End Sub

    <Fact>
    Public Sub RouteLengthIsTheSumOfItsLegs()
        Dim f = StartMain()
        NewProject(f)
        ' Two legs of one minute of arc along the equator: 1,855.3 m each on the WGS84 ellipsoid.
        Dim r = Draw("cRoute", 0.0, 0.0, 1 / 60, 0.0, 2 / 60, 0.0)
        Dim last = DirectCast(r.Points(2), cPoint)
        Assert.InRange(last.TotalDistance, 3700.0, 3720.0)
        ' TotalAirDistance is read by name through late binding. It must show the same text as the
        ' last point's DisplayTotalDistance.
        Assert.Equal(last.DisplayTotalDistance, CallByName(r, "TotalAirDistance", CallType.Get))
    End Sub

    <Fact>
    Public Sub AreaSizeComesFromTheAreaCalculator()
        Dim f = StartMain()
        NewProject(f)
        ' A square of 0.01 degrees at the equator: about 1.1132 km by 1.1057 km = 1.2309 km2.
        Dim a = Draw("cArea", 0.0, 0.0, 0.01, 0.0, 0.01, 0.01, 0.0, 0.01)
        Dim expected As Double = 0
        Dim ex As Exception = Nothing
        ' The expected area comes straight from the calculator on the object's own corner points.
        ' The area is returned in expected and any error in ex, both ByRef.
        Dim pts = a.Points.Cast(Of cPoint).Select(Function(p) New AreaCalculator.Coordinate(p.Longitude, p.Latitude)).ToArray()
        Assert.True(New AreaCalculator.Engine().CalculateAreaWgs84(pts, expected, ex))
        ' The range 1,200,000 to 1,260,000 m² holds the 1,230,900 m² of the 0.01-degree square.
        Assert.InRange(expected, 1200000.0, 1260000.0)
        ' The object's AreaValue text must equal that area converted with the current display
        ' unit.
        Assert.Equal(goPublic.ConvertAreaValueToString(expected, goPublic.Settings.DisplayAreaValueId), CStr(CallByName(a, "AreaValue", CallType.Get)))
    End Sub

    <Fact>
    Public Sub ToolbarAndMapMenuStartTheDrawingTools()
        Dim f = StartMain()
        Dim P = goPublic
        NewProject(f)
        ' The toolbar handler is given a button named "btnTrack" as its sender. For that button,
        ' drawing becomes active with a segment as the active object.
        Click(f, "btnMapObjTools_Click", New DevComponents.DotNetBar.ButtonItem With {.Name = "btnTrack"})
        Assert.True(P.DrawingActive)
        Assert.IsType(Of cSegment)(P.ActiveMapObject)
        ' Each started tool is ended before the next one starts, so the second check sees a fresh
        ' active object.
        P.MapObjectTools.DeactiveActiveMapObject(False)
        ' The map's context menu lists the object types by their Description (cPublic.CreateMainRightClickMenu).
        P.OnMainPopupMenuClick(Command("cWpts"), EventArgs.Empty)
        Assert.IsType(Of cWpts)(P.ActiveMapObject)
        P.MapObjectTools.DeactiveActiveMapObject(False)
    End Sub

    <Fact>
    Public Sub JumpToAnInvalidCoordinateIsRefused()
        Dim f = StartMain()
        Dim P = goPublic
        Dim shown As New List(Of Boolean)
        ' The message box count is taken before the step, so the final check counts only the
        ' warning raised here.
        Dim answered As Integer = BehindTheGate.MessageBoxTexts.Count
        ' The JumpToCoordinate command opens its dialog modally. The handler types a non-numeric X
        ' and presses OK.
        Dim errors = WithDialogs(Sub() P.OnMainPopupMenuClick(Command("JumpToCoordinate"), EventArgs.Empty),
                                Sub(fm)
                                    If TypeOf fm Is frmJumpToCoordinate Then
                                        Ctl(Of TextBox)(fm, "txtX").Text = "abc"
                                        Ctl(Of Button)(fm, "btnOK").PerformClick()
                                        ' Visible is read after OK. True means the dialog refused
                                        ' the value and stayed open. The handler then closes it so
                                        ' the step can return.
                                        shown.Add(fm.Visible)
                                        fm.Close()
                                    End If
                                End Sub)
        Assert.Equal({True}, shown)
        Assert.Empty(errors)
        ' The warning: a message box, which BehindTheGate closes.
        Assert.Equal(1, BehindTheGate.MessageBoxTexts.Count - answered)
    End Sub

    ''' <summary>A menu's commands and those of its submenus.</summary>
    Private Shared Function MenuItems(ByVal commands As MenuCommandCollection) As List(Of MenuCommand)
        ' Collected depth first: each command comes before the commands of its submenu.
        Dim l As New List(Of MenuCommand)
        For Each c As MenuCommand In commands
            l.Add(c)
            l.AddRange(MenuItems(c.MenuCommands))
        Next
        Return l
    End Function

    ''' <summary>The right-click menu of project objects as the explorer opens it (frmExplorer DataGridPoints_MouseUp, treeProject).</summary>
    Private Shared Function ObjectMenu(ByVal f As frmMain, ByVal selected As cMapObject, ByVal objects As ArrayList) As List(Of MenuCommand)
        Dim P = goPublic
        ' The selection is reset to the one object, so the menu's commands apply to it alone.
        P.SelectionProject.Clear()
        P.SelectionProject.Add(selected)
        ' The menu is built for the given objects with the explorer's point grid as its owner, as
        ' for a right click at (5, 5).
        P.CreateMapObjectsRightClickMenu(objects, False, Ctl(Of Control)(f.fExplorer, "DataGridPoints"), New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
        ' The menu is dismissed straight away. Its commands stay in MenuCommands and can still be
        ' clicked by the tests.
        P.MapPopupMenu.Dismiss()
        Return MenuItems(P.MapPopupMenu.MenuCommands)
    End Function

    ''' <summary>
    ''' The map is moved 5,000 units east of its centre. The main right-click menu must then offer
    ''' an enabled PreviousMapView command, and clicking it restores the old centre to 6 places.
    ''' </summary>
    <Fact>
    Public Sub MapMenuPreviousViewGoesBackToTheViewBefore()
        Dim f = StartMain()
        Dim P = goPublic
        Dim x0 As Double = P.MapScreen.Xc
        P.CenterMap(P.MapScreen.CrdSysId, x0 + 5000, P.MapScreen.Yc, False)
        Assert.NotEqual(x0, P.MapScreen.Xc)
        P.CreateMainRightClickMenu(Ctl(Of Control)(f, "picMap"), New MouseEventArgs(MouseButtons.Right, 1, 10, 10, 0))
        P.MapPopupMenu.Dismiss()
        Dim previous = MenuItems(P.MapPopupMenu.MenuCommands).Single(Function(c) c.Description = "PreviousMapView")
        Assert.True(previous.Enabled)
        previous.OnClick(EventArgs.Empty)
        Assert.Equal(x0, P.MapScreen.Xc, 6)
    End Sub

    <Fact>
    Public Sub PointMenuCentresTheMapOnThePoint()
        Dim f = StartMain()
        Dim P = goPublic
        NewProject(f)
        Dim r = Draw("cRoute", 14.5, 46.05, 14.52, 46.06, 14.54, 46.07)
        Dim pt = DirectCast(r.Points(1), cPoint)
        ' The command is chosen by its Tag. Single throws unless exactly one command carries "2".
        ' After the click, the map centre must equal the point's local coordinates to 3 places.
        ObjectMenu(f, r, New ArrayList From {pt}).Single(Function(c) "2".Equals(c.Tag)).OnClick(EventArgs.Empty)
        Assert.Equal(pt.LocalX, P.MapScreen.Xc, 3)
        Assert.Equal(pt.LocalY, P.MapScreen.Yc, 3)
    End Sub

    <Fact>
    Public Sub ChangeCoordinateMovesThePointToTheTypedPosition()
        Dim f = StartMain()
        NewProject(f)
        Dim r = Draw("cRoute", 14.5, 46.05, 14.52, 46.06, 14.54, 46.07)
        Dim pt = DirectCast(r.Points(1), cPoint)
        Dim target = DirectCast(r.Points(2), cPoint)
        ' The command tagged "4" opens frmChangeCoordinate for the second point.
        Dim change = ObjectMenu(f, r, New ArrayList From {pt}).Single(Function(c) "4".Equals(c.Tag))
        Dim errors = WithDialogs(Sub() change.OnClick(EventArgs.Empty),
                                 Sub(fm)
                                     If TypeOf fm Is frmChangeCoordinate Then
                                         ' The third point's coordinates are typed in their
                                         ' display format, so the dialog reads them as a user
                                         ' would enter them.
                                         Ctl(Of TextBox)(fm, "txtX").Text = target.DisplayX
                                         Ctl(Of TextBox)(fm, "txtY").Text = target.DisplayY
                                         Ctl(Of Button)(fm, "btnOK").PerformClick()
                                     End If
                                     ' Any window still visible after handling is closed, so the
                                     ' modal step returns even if OK left the dialog open.
                                     If fm.Visible Then fm.Close()
                                 End Sub)
        Assert.Empty(errors)
        ' The second point must now sit where the third one is, to 3 places.
        Assert.Equal(14.54, pt.Longitude, 3)
        Assert.Equal(46.07, pt.Latitude, 3)
    End Sub

    <Fact>
    Public Sub QuickDistanceMeasuresBetweenTwoClicksOnTheMap()
        Dim f = StartMain()
        Dim P = goPublic
        ' The main form's options menu is read through a non-public instance property, then the
        ' quick distance command is found in it and clicked.
        Dim options = DirectCast(GetType(frmMain).GetProperty("mnuOptions", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), MenuCommand)
        P.FindMenuCommand(options, "Quo options").OnClick(EventArgs.Empty)
        ' The command must leave exactly one quick distance window open. Single fails otherwise.
        Dim tool = Application.OpenForms.OfType(Of frmQuickDistance).Single()
        Try
            For Each lon As Double In {0.0, 1 / 60}
                ' Each click sets the mouse position the map reports: longitude 0, then 1/60, on
                ' the equator.
                P.MouseInfo = New DravaRex.MouseInfo With {.PointOnPosWgsX = lon, .PointOnPosWgsY = 0.0}
                f.SendMapMessage(cQWinMapMessage.QWinMapMouseDown, MouseButtons.Left, Nothing)
            Next
            ' One minute of arc of a great circle on the 6,371 km sphere: 1,853.2 m.
            Assert.Contains(P.ConvertDistanceToString(6371000.0 * Math.PI / 10800, P.Settings.DisplayDistanceId), Ctl(Of TextBox)(tool, "txtResult").Text)
        Finally
            ' The tool window is closed even when the check fails, so later tests find none open.
            tool.Close()
        End Try
    End Sub

    <Fact>
    Public Sub TrackProfileIsDrawnFromItsPointsElevations()
        Dim f = StartMain()
        NewProject(f)
        Dim seg = Draw("cTrack", 14.5, 46.0, 14.51, 46.01, 14.52, 46.0)
        Dim heights = {300.0, 700.0, 500.0}
        For i As Integer = 0 To 2
            ' Elevations 300, 700 and 500 m are set on the three points, giving a minimum of 300
            ' and a maximum of 700.
            DirectCast(seg.Points(i), cPoint).Altitude = heights(i)
        Next
        ' The profile's own setting: the points' elevations rather than a terrain model's.
        CallByName(seg, "ProfileDmtInterpolation", CallType.Let, False)
        Dim add = ObjectMenu(f, seg, New ArrayList From {seg}).Single(Function(c) c.Description = "AddToProfile")
        ' The profile is computed and drawn; its HTML summary then stops at the template's hidden names.
        Dim ex = Record.Exception(Sub() add.OnClick(EventArgs.Empty))
        ' Only an ArgumentException raised inside GetSummary passes. Otherwise the message shows
        ' the exception found, or "no error".
        Assert.True(TypeOf ex Is ArgumentException AndAlso ex.StackTrace.Contains("GetSummary"), If(ex Is Nothing, "no error", ex.ToString()))
        Dim profile = Application.OpenForms.OfType(Of frmProfile).Single()
        Try
            ' The first profile entry must belong to this track and carry its points' elevations
            ' in order.
            Dim data = DirectCast(profile.ProfileData(0), frmProfile.sProfileData)
            Assert.Same(seg, data.MapObject)
            Assert.Equal(heights, data.Points.Cast(Of cPoint).Select(Function(p) p.Altitude).ToArray())
            Assert.Equal(300.0, data.MinAltitude)
            Assert.Equal(700.0, data.MaxAltitude)
        Finally
            profile.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ProfileChartRedrawnAtNoSizeKeepsItsLastPicture()
        StartMain()
        Dim chart As New cProfile(0, 1000, 0, 100, 5, 5, False, False)
        ' A 400 by 300 drawing comes first, then a redraw at 0 by 0.
        chart.Redraw(400, 300, Nothing)
        ' A minimized window's client size.
        chart.Redraw(0, 0, Nothing)
        ' The image must keep the 400-pixel width of the last real drawing.
        Assert.Equal(400, chart.Image.Width)
        chart.Dispose()
    End Sub

    <Fact>
    Public Sub ProfileWithoutPointsIsLeftOutOfTheChartWithItsGradeLine()
        StartMain()
        ' The setting is saved here and restored in Finally, so later tests see the value it had
        ' before.
        Dim keep As Boolean = goPublic.Settings.DrawGradeConsideredAsLevelOnProfile
        goPublic.Settings.DrawGradeConsideredAsLevelOnProfile = True
        Try
            Dim chart As New cProfile(0, 1000, 0, 100, 5, 5, True, True)
            ' The only profile has a track and an empty point list, so nothing can be plotted for
            ' it. Redraw must still finish and draw the chart.
            chart.Redraw(400, 300, New ArrayList From {New frmProfile.sProfileData With {.MapObject = New cTrack, .Points = New ArrayList}})
            ' The axes, drawn after the profiles, meet at the plot's bottom left corner.
            Assert.Equal(Color.Black.ToArgb, chart.Image.GetPixel(70, 250).ToArgb)
            chart.Dispose()
        Finally
            goPublic.Settings.DrawGradeConsideredAsLevelOnProfile = keep
        End Try
    End Sub

    <Fact>
    Public Sub RouteMenuReversesTheRoutesPoints()
        Dim f = StartMain()
        NewProject(f)
        Dim r = Draw("cRoute", 14.5, 46.05, 14.52, 46.06, 14.54, 46.07)
        ObjectMenu(f, r, New ArrayList From {r}).Single(Function(c) cRoute.RightClickCommandEnum.ReversePoints.Equals(c.Tag)).OnClick(EventArgs.Empty)
        ' Reversing must give the longitudes in the opposite order. Longitudes rounds them so the
        ' literals match.
        Assert.Equal({14.54, 14.52, 14.5}, Longitudes(r))
    End Sub

    <Fact>
    Public Sub EditPointsDateTimeMovesEveryPointByTheTypedHours()
        Dim f = StartMain()
        NewProject(f)
        Dim r = Draw("cRoute", 14.5, 46.05, 14.52, 46.06, 14.54, 46.07)
        Dim before = r.Points.Cast(Of cPoint).Select(Function(p) p.DateTime).ToArray()
        Dim edit = ObjectMenu(f, r, New ArrayList From {r}).Single(Function(c) cRoute.RightClickCommandEnum.EditPointsDateTime.Equals(c.Tag))
        Dim errors = WithDialogs(Sub() edit.OnClick(EventArgs.Empty),
                                 Sub(fm)
                                     If TypeOf fm Is frmEditPointsDateTime Then
                                         ' numHours is set to -3, so every point's time must end
                                         ' up exactly three hours earlier.
                                         Ctl(Of NumericUpDown)(fm, "numHours").Value = -3
                                         Ctl(Of Button)(fm, "btnOK").PerformClick()
                                     End If
                                     If fm.Visible Then fm.Close()
                                 End Sub)
        Assert.Empty(errors)
        Assert.Equal(before.Select(Function(d) d.AddHours(-3)).ToArray(), r.Points.Cast(Of cPoint).Select(Function(p) p.DateTime).ToArray())
        ' The change must mark the project as unsaved.
        Assert.False(goPublic.ProjectSaved)
    End Sub

    <Fact>
    Public Sub DistanceAndBearingAddThePointFromTheLastOne()
        Dim f = StartMain()
        Dim P = goPublic
        NewProject(f)
        P.MapObjectTools.ActivateDrawing("cRoute")
        Dim r = P.ActiveMapObject
        Dim answered As Integer = BehindTheGate.MessageBoxTexts.Count
        Try
            ' The route gets its first point at (0, 0) before the right-click menu is opened, so
            ' the distance and bearing command has a last point to start from.
            P.UpdateActiveContent(r.ActiveMouseDown(New cPoint(0.0, 0.0, 0, False), False, True))
            ' The active route's right-click menu (cRoute.ActiveMouseUp), as the map opens it.
            Dim menu As New PopupMenu
            ' ActiveMouseUp fills the given menu as for a right click at (5, 5). The command is
            ' then picked by its Description.
            r.ActiveMouseUp(menu, Nothing, New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
            Dim distBearing = MenuItems(menu.MenuCommands).Single(Function(c) c.Description = "MenuActiveDistBearing")
            Dim errors = WithDialogs(Sub() distBearing.OnClick(EventArgs.Empty),
                                     Sub(fm)
                                         If TypeOf fm Is frmUserPointDistBearing Then
                                             ' Map centring is turned off before any point is
                                             ' added.
                                             Ctl(Of CheckBox)(fm, "chkCenterMap").Checked = False
                                             ' No distance: refused with a warning.
                                             Ctl(Of TextBox)(fm, "txtDistance").Text = ""
                                             Ctl(Of Button)(fm, "btnAdd").PerformClick()
                                             ' An Assert failing here is caught by WithDialogs,
                                             ' recorded in errors and reported by the Assert.Empty
                                             ' below.
                                             Assert.Equal(1, r.Points.Count)
                                             ' One nautical mile east: one minute of arc of the sphere.
                                             Ctl(Of TextBox)(fm, "txtDistance").Text = "1852"
                                             Ctl(Of TextBox)(fm, "txtBearing").Text = "90"
                                             Ctl(Of Button)(fm, "btnAdd").PerformClick()
                                         End If
                                         If fm.Visible Then fm.Close()
                                     End Sub)
            Assert.Empty(errors)
        Finally
            ' Drawing is ended in Finally, so the route is deactivated even if a check above
            ' fails.
            P.MapObjectTools.DeactiveActiveMapObject(False)
        End Try
        Assert.Equal(2, r.Points.Count)
        ' The added point must lie 1/60 of a degree east of the first, still on the equator, to 6
        ' places.
        Assert.Equal(1 / 60, DirectCast(r.Points(1), cPoint).Longitude, 6)
        Assert.Equal(0.0, DirectCast(r.Points(1), cPoint).Latitude, 6)
        ' Exactly one message box is expected: the warning for the empty distance.
        Assert.Equal(1, BehindTheGate.MessageBoxTexts.Count - answered)
    End Sub

    <Fact>
    Public Sub ContentWindowAddsTheChosenFileToTheRoute()
        Dim f = StartMain()
        NewProject(f)
        Dim r = Draw("cRoute", 14.5, 46.05, 14.52, 46.06)
        ' A unique temporary folder holds a 3-byte file for the content window to add.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "h14_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        Dim file As String = Path.Combine(dir, "photo.txt")
        IO.File.WriteAllBytes(file, {1, 2, 3})
        Dim manage = ObjectMenu(f, r, New ArrayList From {r}).Single(Function(c) cRoute.RightClickCommandEnum.ManageContent.Equals(c.Tag))
        Try
            Dim errors = WithDialogs(Sub() manage.OnClick(EventArgs.Empty),
                                     Sub(fm)
                                         If TypeOf fm Is frmContent Then
                                             ' Add opens the file dialog (Mono's own form): the file is typed in and accepted.
                                             Dim inner = WithDialogs(Sub() Click(fm, "btnAdd_Click", Nothing),
                                                                     Sub(d) AcceptFileDialog(d, file))
                                             Assert.Empty(inner)
                                         End If
                                         If fm.Visible Then fm.Close()
                                     End Sub)
            Assert.Empty(errors)
        Finally
            ' The folder and file are deleted with recursion even if the dialogs fail.
            Directory.Delete(dir, True)
        End Try
        Dim item = Assert.IsType(Of cContent)(Assert.Single(r.Content))
        Assert.Equal("photo.txt", item.FileName)
        ' The size is compared through the same conversion, applied to 3 bytes.
        Assert.Equal(goPublic.ConvertFileSizeToString(3), item.FileSize)
        ' Adding content must mark the project as unsaved.
        Assert.False(goPublic.ProjectSaved)
    End Sub

End Class
