Imports System.Reflection
Imports Crownwood.DotNetMagic2005.Controls
Imports Zennoza

''' <summary>
''' The explorer's project tree (drag and drop, rename with F2, copy, paste and delete
''' with the edit keys), the new waypoint window and the names of drawn objects, driven through
''' the program's own handlers behind the gate.
''' </summary>
Public Class ExplorerTests

    ''' <summary>The main window on a new project.</summary>
    Private Shared Function StartMain() As frmMain
        Dim f As frmMain = ProjectTests.StartMain()
        ProjectTests.NewProject(f)
        Return f
    End Function

    ''' <summary>Calls a handler or method of a form as its event or caller would.</summary>
    Private Shared Function Invoke(ByVal target As Object, ByVal name As String, ParamArray args As Object()) As Object
        ' GetMethod finds the member by name alone, private or public, so an overloaded name
        ' throws AmbiguousMatchException and a missing one leaves Nothing, which then fails with a
        ' NullReferenceException instead of calling anything.
        Return target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(target, args)
    End Function

    Private Shared Function Tree(ByVal f As frmMain) As TreeControl
        ' The search goes through all child controls and takes the first match, so it throws if
        ' the explorer has no control by this name.
        Return DirectCast(f.fExplorer.Controls.Find("treeProject", True)(0), TreeControl)
    End Function

    Private Shared Function Layer(ByVal index As Integer) As cLayer
        ' Reads the first group's layers by index; Layer(1) exists only after a test has added a
        ' second layer.
        Return DirectCast(DirectCast(goPublic.Groups(0), cGroup).Layers(index), cLayer)
    End Function

    ''' <summary>
    ''' Drags the selected nodes onto target as Mono's drag and drop hands them on: the same
    ''' arguments go to NodeDragOver and then, when it allows a drop, to NodeDragDrop.
    ''' </summary>
    Private Shared Function Drag(ByVal f As frmMain, ByVal target As Node, ByVal keyState As Integer) As DragDropEffects
        Dim t As TreeControl = Tree(f)
        ' The data object carries the tree's selected node, Copy and Move are both allowed, and
        ' Effect starts at None, so the drop runs only if NodeDragOver raises it.
        Dim e As New DragEventArgs(New DataObject(t.SelectedNode), keyState, 0, 0, DragDropEffects.Copy Or DragDropEffects.Move, DragDropEffects.None)
        Invoke(f.fExplorer, "treeProject_NodeDragOver", t, target, e)
        ' Returning the effect lets a test tell a refusal (None) from a move or a copy.
        If e.Effect <> DragDropEffects.None Then Invoke(f.fExplorer, "treeProject_NodeDragDrop", t, target, e)
        Return e.Effect
    End Function

    <Fact>
    Public Sub ShiftDragMovesAnObjectToAnotherLayer()
        Dim f = StartMain()
        Dim route = ProjectTests.Draw("cRoute", 14.5, 46.05, 14.52, 46.06)
        ' The new layer is appended after the drawn route's layer, so it becomes Layer(1).
        Invoke(f.fExplorer, "btnProjectNewLayer_Click", Nothing, EventArgs.Empty)
        Dim target = Layer(1)
        ' The name is taken before the drop so the test can check that the move keeps it.
        Dim name = route.NameEx
        Tree(f).SelectedNode = route.ProjectNode
        ' Shift and the left button (KeyState 5): a move.
        Assert.Equal(DragDropEffects.Move, Drag(f, target.ProjectNode, 5))
        Assert.Empty(Layer(0).MapObjects)
        Dim moved = Assert.IsType(Of cRoute)(Assert.Single(target.MapObjects))
        Assert.Equal(name, moved.NameEx)
        ' The moved route keeps its coordinates, here longitudes 14.5 and 14.52.
        Assert.Equal({14.5, 14.52}, ProjectTests.Longitudes(moved))
        Assert.Same(moved.ProjectNode.Parent, target.ProjectNode)
        Assert.False(goPublic.ProjectSaved)
    End Sub

    <Fact>
    Public Sub DropOntoTheLayerThatHoldsTheObjectIsRefused()
        Dim f = StartMain()
        Dim route = ProjectTests.Draw("cRoute", 14.5, 46.05, 14.52, 46.06)
        Tree(f).SelectedNode = route.ProjectNode
        ' KeyState 1 is the left button with no modifier key; over the layer that already holds
        ' the route, the drag-over leaves the effect at None and the drop handler is never called.
        Assert.Equal(DragDropEffects.None, Drag(f, Layer(0).ProjectNode, 1))
        Assert.Same(route, Assert.Single(Layer(0).MapObjects))
    End Sub

    ''' <summary>F2 in the explorer (frmExplorer.ProcessCmdKey hands keys to frmMain.ProcessKeyborad) edits the selected node.</summary>
    Private Shared Function Rename(ByVal f As frmMain, ByVal n As Node, ByVal text As String) As String
        Dim t As TreeControl = Tree(f)
        t.SelectedNode = n
        f.ActiveFormChanged(f.fExplorer)
        Invoke(f.fExplorer, "ProcessCmdKey", New Message(), Keys.F2)
        ' If F2 did not reach the tree, the test fails here rather than on the text.
        Assert.True(n.IsEditing)
        ' While a node is being edited its edit box is the tree's only TextBox child; Single
        ' throws if there is none or more than one.
        t.Controls.OfType(Of TextBox).Single().Text = text
        n.EndEdit(False)
        ' The node's text after the edit shows whether the new name was taken or refused.
        Return n.Text
    End Function

    <Fact>
    Public Sub F2RenamesTheSelectedLayer()
        Dim f = StartMain()
        Assert.Equal("Roads", Rename(f, Layer(0).ProjectNode, "Roads"))
        Assert.Equal("Roads", Layer(0).Name)
        Assert.False(goPublic.ProjectSaved)
    End Sub

    <Fact>
    Public Sub AProtectedLayerKeepsItsName()
        Dim f = StartMain()
        Dim l = Layer(0)
        l.Copyright = 1
        Dim before = l.Name
        Assert.NotEqual("Roads", Rename(f, l.ProjectNode, "Roads"))
        Assert.Equal(before, l.Name)
    End Sub

    ''' <summary>Adds a waypoint as a click on the map does, with the new waypoint window answered by onForm.</summary>
    Private Shared Function AddWaypoint(ByVal onForm As Action(Of frmNewWaypoint)) As cMapObject
        Dim P As cPublic = goPublic
        ' This setting makes the click below bring up the new waypoint window.
        P.Settings.ShowNewWaypointWindow = True
        P.MapObjectTools.ActivateDrawing("cWpts")
        Dim mo As cMapObject = P.ActiveMapObject
        Dim errors As New List(Of String)
        ' A WinForms timer ticks on the UI thread while the window runs its message loop, so
        ' onForm gets the window while ActiveMouseDown is still waiting on it.
        Dim t As New Timer With {.Interval = 20}
        AddHandler t.Tick, Sub()
                               ' The list is copied first because closing a window changes
                               ' Application.OpenForms while it is being walked.
                               For Each w In Application.OpenForms.OfType(Of frmNewWaypoint).Where(Function(x) x.Visible).ToList()
                                   Try
                                       onForm(w)
                                   Catch ex As Exception
                                       ' Failures are collected rather than thrown, because an
                                       ' exception thrown in a tick would not reach the test; they
                                       ' are asserted once the call has returned.
                                       errors.Add(ex.ToString())
                                   End Try
                                   ' A window that onForm left open is closed here, so the call
                                   ' returns instead of hanging.
                                   If w.Visible Then w.Close()
                               Next
                           End Sub
        t.Start()
        Try
            P.UpdateActiveContent(mo.ActiveMouseDown(New cPoint(14.5, 46.05, 0, False), True, False))
        Finally
            t.Stop()
            t.Dispose()
            ' The finally block stops the timer and ends the waypoint tool even when the click
            ' fails, so later tests do not start inside that drawing mode.
            P.MapObjectTools.DeactiveActiveMapObject(False)
        End Try
        Assert.Empty(errors)
        Return mo
    End Function

    <Fact>
    Public Sub NewWaypointWindowNamesThePointBeforeItIsAdded()
        StartMain()
        Dim wpts = AddWaypoint(Sub(w)
                                   Dim grid = DirectCast(w.Controls.Find("propPoint", True)(0), PropertyGrid)
                                   ' The name is set through the type descriptor, as an edit in
                                   ' the property grid would set it, and OK then adds the point
                                   ' under that name.
                                   ComponentModel.TypeDescriptor.GetProperties(grid.SelectedObject)("Name").SetValue(grid.SelectedObject, "Spring")
                                   DirectCast(w.Controls.Find("btnOK", True)(0), Button).PerformClick()
                               End Sub)
        Assert.Equal("Spring", DirectCast(Assert.Single(wpts.Points), cPoint).Name)
    End Sub

    <Fact>
    Public Sub CancelInTheNewWaypointWindowDropsThePoint()
        StartMain()
        Dim wpts = AddWaypoint(Sub(w) DirectCast(w.Controls.Find("btnCancel", True)(0), Button).PerformClick())
        ' After Cancel the waypoint object is left with no points.
        Assert.Empty(wpts.Points)
    End Sub

    ''' <summary>A key pressed in the explorer (frmExplorer.ProcessCmdKey hands it to frmMain.ProcessKeyborad).</summary>
    Private Shared Sub Press(ByVal f As frmMain, ByVal key As Keys)
        f.ActiveFormChanged(f.fExplorer)
        Invoke(f.fExplorer, "ProcessCmdKey", New Message(), key)
    End Sub

    <Fact>
    Public Sub AreaIsCopiedPastedAndDeletedWithTheEditKeys()
        Dim f = StartMain()
        Dim area = ProjectTests.Draw("cArea", 0.0, 0.0, 0.01, 0.0, 0.01, 0.01)
        Tree(f).SelectedNode = area.ProjectNode
        Press(f, Keys.Control Or Keys.C)
        Press(f, Keys.Control Or Keys.V)
        ' The paste lands in the copied area's own layer, after the original.
        Assert.Equal(2, Layer(0).MapObjects.Count)
        Dim pasted = Assert.IsType(Of cArea)(Layer(0).MapObjects(1))
        Assert.NotSame(area, pasted)
        ' The copy is a new object with the same longitudes (0.0, 0.01, 0.01).
        Assert.Equal({0.0, 0.01, 0.01}, ProjectTests.Longitudes(pasted))
        ' The pasted area is selected; Delete asks first.
        Assert.Same(pasted, Assert.Single(goPublic.SelectionProject))
        ' The confirmation is answered Yes; only the selected copy is deleted and the original
        ' remains.
        BehindTheGate.AnsweringMessageBoxes(Sub() Press(f, Keys.Delete), DialogResult.Yes)
        Assert.Same(area, Assert.Single(Layer(0).MapObjects))
    End Sub

    <Fact>
    Public Sub LayerIsCopiedAndPastedBesideTheSelectedLayerWithItsObjects()
        Dim f = StartMain()
        Dim route = ProjectTests.Draw("cRoute", 14.5, 46.05, 14.52, 46.06)
        ' With the layer node selected, the copy takes the whole layer, route included.
        Tree(f).SelectedNode = Layer(0).ProjectNode
        Press(f, Keys.Control Or Keys.C)
        Press(f, Keys.Control Or Keys.V)
        Dim layers = DirectCast(goPublic.Groups(0), cGroup).Layers
        Assert.Equal(2, layers.Count)
        Assert.NotSame(Layer(0), Layer(1))
        Dim pasted = Assert.IsType(Of cRoute)(Assert.Single(Layer(1).MapObjects))
        Assert.NotSame(route, pasted)
        Assert.Equal({14.5, 14.52}, ProjectTests.Longitudes(pasted))
        ' The original layer still holds its own route, untouched by the paste.
        Assert.Same(route, Assert.Single(Layer(0).MapObjects))
        Assert.False(goPublic.ProjectSaved)
    End Sub

    <Fact>
    Public Sub PointsCopiedInThePointsGridArePastedIntoAnotherRoute()
        Dim f = StartMain()
        Dim source = ProjectTests.Draw("cRoute", 14.5, 46.05, 14.51, 46.06, 14.52, 46.07)
        Dim target = ProjectTests.Draw("cRoute", 15.0, 46.0)
        Dim grid = DirectCast(f.fExplorer.Controls.Find("DataGridPoints", True)(0), DataGridView)
        Tree(f).SelectedNode = source.ProjectNode
        ' PopulateContent lists a route's points only for type names that are hidden strings, so
        ' the test binds the grid as it would; the rest runs through the explorer's own handlers.
        grid.DataSource = source.Points
        grid.ClearSelection()
        ' Rows 1 and 2 are the second and third points, at longitudes 14.51 and 14.52.
        grid.Rows(1).Selected = True
        grid.Rows(2).Selected = True
        Press(f, Keys.Control Or Keys.C)
        Tree(f).SelectedNode = target.ProjectNode
        ' With no row selected, the copied points are appended after the target's one point,
        ' giving 15.0, 14.51, 14.52.
        grid.ClearSelection()
        Press(f, Keys.Control Or Keys.V)
        Assert.Equal({15.0, 14.51, 14.52}, ProjectTests.Longitudes(target))
        ' The pasted points are copies, not the source's own cPoint objects.
        Assert.NotSame(source.Points(1), target.Points(1))
        Assert.Equal(3, source.Points.Count)
    End Sub

    <Fact>
    Public Sub DeleteKeyWithNothingSelectedDoesNothing()
        Dim f = StartMain()
        Dim area = ProjectTests.Draw("cArea", 0.0, 0.0, 0.01, 0.0, 0.01, 0.01)
        Tree(f).SelectedNode = area.ProjectNode
        ' Selecting the node and then clearing it empties the project selection through the tree's
        ' own handlers, as the next line checks.
        Tree(f).SelectedNode = Nothing
        Assert.Empty(goPublic.SelectionProject)
        ' If the message box count stays the same, Delete asked nothing and removed nothing.
        Dim asked = BehindTheGate.MessageBoxTexts.Count
        Press(f, Keys.Delete)
        Assert.Same(area, Assert.Single(Layer(0).MapObjects))
        Assert.Equal(asked, BehindTheGate.MessageBoxTexts.Count)
    End Sub

    <Fact>
    Public Sub DrawnObjectsAreNumberedByTypeInTheirLayer()
        StartMain()
        Dim first = ProjectTests.Draw("cRoute", 14.5, 46.05, 14.52, 46.06)
        ' A waypoint drawn between the two routes does not advance the route count.
        ProjectTests.Draw("cWpts", 14.5, 46.05)
        Dim second = ProjectTests.Draw("cRoute", 14.5, 46.05, 14.52, 46.06)
        Assert.EndsWith(" 1", first.NameEx)
        Assert.EndsWith(" 2", second.NameEx)
        ' The two routes' names differ only in their number, 1 and then 2.
        Assert.Equal(first.NameEx.Replace(" 1", " 2"), second.NameEx)
    End Sub

    <Fact>
    Public Sub MiniMapChosenBeforeItsImageIsLoadedPaintsBlank()
        Dim x As frmExplorer = StartMain().fExplorer
        ' The explorer is shown so that its mini map tab and picture box take part in painting.
        x.Show()
        DirectCast(x.Controls.Find("tabMiniMaps", True)(0), TabPage).Selected = True
        ' The user's mini map settings are saved here and put back in the finally block.
        Dim key As String = goPublic.Settings.MiniMapKey, stretch As Boolean = goPublic.Settings.MiniMapStretch
        ' A new MiniMapData holds no loaded image yet, which is the state this test paints in.
        GetType(frmExplorer).GetField("mMiniMap", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(x, New MiniMapData)
        goPublic.Settings.MiniMapKey = "h19mini"
        goPublic.Settings.MiniMapStretch = False
        Try
            Using b As New Bitmap(20, 20), g As Graphics = Graphics.FromImage(b)
                Invoke(x, "picMiniMap_Paint", x.Controls.Find("picMiniMap", True)(0), New PaintEventArgs(g, New Rectangle(0, 0, 20, 20)))
                ' The picture must be filled with the window background colour instead of failing
                ' or drawing anything else; pixel (5, 5) of the 20 by 20 bitmap is checked.
                Assert.Equal(SystemColors.Window.ToArgb, b.GetPixel(5, 5).ToArgb)
            End Using
        Finally
            goPublic.Settings.MiniMapKey = key
            goPublic.Settings.MiniMapStretch = stretch
        End Try
    End Sub

End Class
