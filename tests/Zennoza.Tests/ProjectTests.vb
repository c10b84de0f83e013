Imports System.Reflection
Imports Crownwood.DotNetMagic.Menus
Imports Zennoza

''' <summary>
''' Issue 14: projects, the explorer and map objects, driven through the program's own handlers
''' (File menu, drawing tools, map context menu, edit history) behind the gate.
''' </summary>
Public Class ProjectTests

    Private Shared Function StartMain() As frmMain
        Dim P As cPublic = BehindTheGate.Start()
        Dim f As frmMain = P.frmMain
        If Not f.Visible Then f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>A click on a command of one of frmMain's menus: the handler gets the command as sender.</summary>
    Private Shared Sub Click(ByVal target As Object, ByVal handler As String, ByVal sender As Object)
        target.GetType().GetMethod(handler, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(target, {sender, EventArgs.Empty})
    End Sub

    Private Shared Function Command(ByVal description As String) As MenuCommand
        Dim mc As New MenuCommand("")
        mc.Description = description
        Return mc
    End Function

    ''' <summary>File > New (frmMain.MenuFile_Click "str55448").</summary>
    Private Shared Sub NewProject(ByVal f As frmMain)
        goPublic.ProjectDefault = True
        Click(f, "MenuFile_Click", Command("str55448"))
    End Sub

    ''' <summary>Starts the drawing tool and adds the points as frmUserPointXY adds them (lon, lat).</summary>
    Private Shared Function Draw(ByVal type As String, ParamArray lonLat As Double()) As cMapObject
        Dim P As cPublic = goPublic
        P.MapObjectTools.ActivateDrawing(type)
        Dim mo As cMapObject = P.ActiveMapObject
        Assert.NotNull(mo)
        For i As Integer = 0 To lonLat.Length - 1 Step 2
            P.UpdateActiveContent(mo.ActiveMouseDown(New cPoint(lonLat(i), lonLat(i + 1), 0, False), False, True))
        Next
        P.MapObjectTools.DeactiveActiveMapObject(False)
        Return mo
    End Function

    ''' <summary>
    ''' Runs a step that opens modal windows; each new window is handed to onForm (from a timer on
    ''' this thread) until onForm closes it. Message boxes are answered Yes/OK and their text kept.
    ''' </summary>
    Private Shared Function WithDialogs(ByVal stepToRun As Action, Optional ByVal onForm As Action(Of Form) = Nothing) As List(Of String)
        Dim seen As New List(Of Form)(Application.OpenForms.Cast(Of Form))
        Dim boxes As New List(Of String)
        Dim t As New Timer With {.Interval = 20}
        AddHandler t.Tick, Sub()
                               For Each fm As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If seen.Contains(fm) OrElse Not fm.Visible Then Continue For
                                   If fm.GetType().Name = "MessageBoxForm" Then
                                       seen.Add(fm)
                                       boxes.Add(String.Join("|", AllTexts(fm)))
                                       Dim yes = AllControls(fm).OfType(Of Button).FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Yes" OrElse b.Text = "OK")
                                       If yes IsNot Nothing Then yes.PerformClick() Else fm.Close()
                                   ElseIf onForm IsNot Nothing Then
                                       seen.Add(fm)
                                       Try
                                           onForm(fm)
                                       Catch ex As Exception
                                           boxes.Add("error: " & ex.ToString())
                                           fm.Close()
                                       End Try
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            stepToRun()
        Finally
            t.Stop()
            t.Dispose()
        End Try
        Return boxes
    End Function

    Private Shared Function AllControls(ByVal c As Control) As IEnumerable(Of Control)
        Dim l As New List(Of Control)
        For Each ch As Control In c.Controls
            l.Add(ch)
            l.AddRange(AllControls(ch))
        Next
        Return l
    End Function

    Private Shared Function AllTexts(ByVal f As Form) As IEnumerable(Of String)
        Dim l As New List(Of String) From {f.Text}
        For Each fi As FieldInfo In f.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic)
            If fi.FieldType Is GetType(String) Then l.Add(CStr(fi.GetValue(f)))
        Next
        Return l
    End Function

    Private Shared Function Ctl(Of T As Control)(ByVal f As Form, ByVal name As String) As T
        Return DirectCast(f.Controls.Find(name, True)(0), T)
    End Function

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
            Assert.NotEqual(before, Describe(P.Groups))
            Assert.True(P.OpenProject(file, True))
            Assert.Equal(before, Describe(P.Groups))
        Finally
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
                    If mo.HasSegments Then parts = mo.Segments.Cast(Of cMapObject).ToList()
                    For Each part As cMapObject In parts
                        For Each pt As cPoint In part.Points
                            sb.AppendLine(String.Format("   {0} {1:F5} {2:F5}", pt.Name, pt.Longitude, pt.Latitude))
                        Next
                    Next
                Next
            Next
        Next
        Return sb.ToString()
    End Function

    <Fact>
    Public Sub NewRoutePointsAreNumberedInTheirDefaultName()
        Dim f = StartMain()
        NewProject(f)
        goPublic.Settings.PointNameFormat = "00"
        Dim r = Draw("cRoute", 14.5, 46.05, 14.52, 46.06)
        Dim names = r.Points.Cast(Of cPoint).Select(Function(p) p.Name).ToList()
        Assert.Equal({"01", "02"}, names)
    End Sub

    <Fact>
    Public Sub AddingAPointIsUndoneAndRedone()
        Dim f = StartMain()
        Dim P = goPublic
        P.Settings.ProjectHistoryEnabled = True
        NewProject(f)
        Draw("cRoute", 14.5, 46.05, 14.52, 46.06, 14.54, 46.07)
        Dim route = Function() DirectCast(DirectCast(DirectCast(P.Groups(0), cGroup).Layers(0), cLayer).MapObjects(0), cMapObject)
        Assert.Equal(3, route().Points.Count)
        Click(f, "btnUndo_Click", Nothing)
        Assert.Equal(2, route().Points.Count)
        Click(f, "btnRedo_Click", Nothing)
        Assert.Equal(3, route().Points.Count)
    End Sub

    <Fact(Skip:="Flaky under Mono: the delete confirmation is sometimes closed before the test answers it Yes")>
    Public Sub SelectedPointIsDeletedFromTheExplorerAndComesBackWithUndo()
        Dim f = StartMain()
        Dim P = goPublic
        P.Settings.ProjectHistoryEnabled = True
        NewProject(f)
        Dim r = Draw("cRoute", 14.5, 46.05, 14.52, 46.06, 14.54, 46.07)
        P.SelectionProject.Clear()
        P.SelectionProject.Add(r)
        DirectCast(r.Points(1), cPoint).Selected = True
        P.Edit.EditControl = Ctl(Of Control)(f.fExplorer, "DataGridPoints")
        P.Edit.EnableEdit(True, True, False, True)
        Dim boxes = WithDialogs(Sub() P.Edit.Action(Enums.EditTypes.Delete))
        Assert.True(2 = r.Points.Count, String.Join(" / ", boxes) & " / " & String.Join(" / ", BehindTheGate.MessageBoxTexts))
        Assert.Equal(14.54, DirectCast(r.Points(1), cPoint).Longitude, 6)
        Click(f, "btnUndo_Click", Nothing)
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
        Dim pts = a.Points.Cast(Of cPoint).Select(Function(p) New AreaCalculator.Coordinate(p.Longitude, p.Latitude)).ToArray()
        Assert.True(New AreaCalculator.Engine().CalculateAreaWgs84(pts, expected, ex))
        Assert.InRange(expected, 1200000.0, 1260000.0)
        Assert.Equal(goPublic.ConvertAreaValueToString(expected, goPublic.Settings.DisplayAreaValueId), CStr(CallByName(a, "AreaValue", CallType.Get)))
    End Sub

    <Fact>
    Public Sub ToolbarAndMapMenuStartTheDrawingTools()
        Dim f = StartMain()
        Dim P = goPublic
        NewProject(f)
        Click(f, "btnMapObjTools_Click", New DevComponents.DotNetBar.ButtonItem With {.Name = "btnTrack"})
        Assert.True(P.DrawingActive)
        Assert.IsType(Of cSegment)(P.ActiveMapObject)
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
        Dim answered As Integer = BehindTheGate.MessageBoxTexts.Count
        Dim boxes = WithDialogs(Sub() P.OnMainPopupMenuClick(Command("JumpToCoordinate"), EventArgs.Empty),
                                Sub(fm)
                                    If TypeOf fm Is frmJumpToCoordinate Then
                                        Ctl(Of TextBox)(fm, "txtX").Text = "abc"
                                        Ctl(Of Button)(fm, "btnOK").PerformClick()
                                        shown.Add(fm.Visible)
                                        fm.Close()
                                    End If
                                End Sub)
        Assert.Equal({True}, shown)
        ' The warning: a message box answered here or by BehindTheGate.
        Assert.Equal(1, boxes.Count + BehindTheGate.MessageBoxTexts.Count - answered)
    End Sub

End Class
