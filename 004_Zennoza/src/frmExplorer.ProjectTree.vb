Imports Crownwood.DotNetMagic2005.Controls

Partial Public Class frmExplorer

#Region "Project tree"

    ''' <summary>
    ''' Reads the indices out of a project node key. The keys are built as in
    ''' cMapObjectTools.CreateMapObject ("cRoute_group0_layer1_mapobject2_", a segment adds
    ''' "mapobject3"); callers also pass other spellings ("G0L1O2S3", "{3}", "G2_5_"), so the
    ''' numbers are taken in order: group, layer, map object, segment. Indices missing from the key
    ''' are -1. ObjectType is the type name of the object found (cGroup, cLayer, cRoute, ...), and
    ''' DropLevel its depth in the tree (1 group .. 4 segment), or -1 when the key points at no
    ''' object.
    ''' </summary>
    Public Function GetProjectObjectInfo(ByVal Key As String) As sObjectInfo
        Dim Info As New sObjectInfo
        Info.ObjectType = ""
        Info.GroupIndex = -1
        Info.LayerIndex = -1
        Info.MapObjectIndex = -1
        Info.SegmentIndex = -1
        Info.DropLevel = -1

        Dim Numbers As New List(Of Integer)
        If Key IsNot Nothing Then
            For Each m As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(Key, "\d+")
                Numbers.Add(CInt(m.Value))
            Next
        End If
        If Numbers.Count > 0 Then Info.GroupIndex = Numbers(0)
        If Numbers.Count > 1 Then Info.LayerIndex = Numbers(1)
        If Numbers.Count > 2 Then Info.MapObjectIndex = Numbers(2)
        If Numbers.Count > 3 Then Info.SegmentIndex = Numbers(3)

        Dim o As Object = GetProjectObject(Info)
        If o IsNot Nothing Then
            Info.ObjectType = o.GetType.Name
            Info.DropLevel = Math.Min(Numbers.Count, 4)
        End If
        Return Info
    End Function

    ''' <summary>
    ''' The group, layer, map object or segment that a project node key points at, or Nothing.
    ''' </summary>
    Public Function GetProjectObject(ByVal Key As String) As Object
        Return GetProjectObject(GetProjectObjectInfo(Key))
    End Function

    Private Function GetProjectObject(ByVal Info As sObjectInfo) As Object
        If Info.GroupIndex < 0 Or Info.GroupIndex >= goPublic.Groups.Count Then Return Nothing
        Dim Group As cGroup = CType(goPublic.Groups(Info.GroupIndex), cGroup)
        If Info.LayerIndex < 0 Then Return Group
        If Info.LayerIndex >= Group.Layers.Count Then Return Nothing
        Dim Layer As cLayer = CType(Group.Layers(Info.LayerIndex), cLayer)
        If Info.MapObjectIndex < 0 Then Return Layer
        If Info.MapObjectIndex >= Layer.MapObjects.Count Then Return Nothing
        Dim MapObject As cMapObject = CType(Layer.MapObjects(Info.MapObjectIndex), cMapObject)
        If Info.SegmentIndex < 0 Then Return MapObject
        If Not MapObject.HasSegments OrElse Info.SegmentIndex >= MapObject.Segments.Count Then Return Nothing
        Return MapObject.Segments(Info.SegmentIndex)
    End Function

    ''' <summary>
    ''' Builds the project tree again from goPublic.Groups, gives every group, layer, map object and
    ''' segment its node (keys as cMapObjectTools builds them), and selects the node that
    ''' SelectKey points at (any key spelling GetProjectObjectInfo reads; "" selects nothing). With
    ''' RefreshViews the property grid and the content views follow the new selection at once;
    ''' callers inside the explorer pass False and refresh them themselves.
    ''' </summary>
    Public Sub PopulateProject(ByVal SelectKey As String, ByVal RefreshViews As Boolean)
        Dim OldSuppress As Boolean = goPublic.SuppressAfterCheckEvent
        goPublic.SuppressAfterCheckEvent = True
        SelectionInProgress = True
        treeProject.SuspendLayout()
        treeProject.Nodes.Clear()

        For g As Integer = 0 To goPublic.Groups.Count - 1
            Dim Group As cGroup = CType(goPublic.Groups(g), cGroup)
            Dim GroupKey As String = "group" & g.ToString & "_"
            Group.ProjectNode = NewProjectNode(Group.Name, GroupKey, Group.TreeImage, Group.Expanded, Group.Visible)
            Group.ProjectNode.Visible = Group.VisibleInProject
            treeProject.Nodes.Add(Group.ProjectNode)

            For l As Integer = 0 To Group.Layers.Count - 1
                Dim Layer As cLayer = CType(Group.Layers(l), cLayer)
                Dim LayerKey As String = GroupKey & "layer" & l.ToString & "_"
                Layer.ProjectNode = NewProjectNode(Layer.Name, LayerKey, Layer.TreeImage, Layer.Expanded, Layer.Visible)
                Group.ProjectNode.Nodes.Add(Layer.ProjectNode)

                For m As Integer = 0 To Layer.MapObjects.Count - 1
                    Dim MapObject As cMapObject = CType(Layer.MapObjects(m), cMapObject)
                    Dim ObjectKey As String = LayerKey & "mapobject" & m.ToString & "_"
                    MapObject.ProjectNode = NewProjectNode(MapObject.NameEx, MapObject.GetType.Name & "_" & ObjectKey, MapObject.TreeImageEx, MapObject.Expanded, MapObject.VisibleEx)
                    Layer.ProjectNode.Nodes.Add(MapObject.ProjectNode)

                    If MapObject.HasSegments Then
                        For s As Integer = 0 To MapObject.Segments.Count - 1
                            Dim Segment As cMapObject = CType(MapObject.Segments(s), cMapObject)
                            Segment.ProjectNode = NewProjectNode(Segment.NameEx, Segment.GetType.Name & "_" & ObjectKey & "mapobject" & s.ToString, Segment.TreeImageEx, Segment.Expanded, Segment.VisibleEx)
                            MapObject.ProjectNode.Nodes.Add(Segment.ProjectNode)
                        Next
                    End If
                Next
            Next
        Next

        ' Selection: the object the key points at, shown unfolded.
        Dim Target As Object = Nothing
        If SelectKey <> "" Then Target = GetProjectObject(SelectKey)
        If Target IsNot Nothing AndAlso Target.ProjectNode IsNot Nothing Then
            Dim TargetNode As Node = Target.ProjectNode
            treeProject.SelectSameLevel = False
            treeProject.SelectedNode = TargetNode
            treeProject.EnsureDisplayed(TargetNode)
            treeProject.SelectSameLevel = True
        End If

        treeProject.ResumeLayout()
        SelectionInProgress = False
        goPublic.SuppressAfterCheckEvent = OldSuppress

        If RefreshViews Then AfterSelectProject(Nothing, Nothing)
    End Sub

    Private Function NewProjectNode(ByVal Text As String, ByVal Key As String, ByVal Image As Image, ByVal Expanded As Boolean, ByVal Checked As Boolean) As Node
        Dim n As New Node(Text)
        n.Key = Key
        n.Image = Image
        n.Expanded = Expanded
        n.Checked = Checked
        Return n
    End Function

    ''' <summary>
    ''' The project tree's selection handler: the selected nodes' objects become
    ''' goPublic.SelectionProject (marked Selected), fill the property grid, the points grid and the
    ''' file content, and the map is redrawn to show the selection. Nothing happens while a caller
    ''' selects nodes one by one (SelectionInProgress); it calls AfterSelection once at the end.
    ''' </summary>
    Public Sub AfterSelectProject(ByVal sender As Object, ByVal e As EventArgs) Handles treeProject.AfterSelectionChanged
        If SelectionInProgress Then Exit Sub
        If goPublic.SelectionProject Is Nothing Then Exit Sub

        Me.Cursor = Cursors.WaitCursor
        goPublic.SetInfoText(goPublic.GetLanguageValue(90, "", "", "", "", "", "", ""), False)

        For Each o As Object In goPublic.SelectionProject
            o.Selected = False
        Next
        goPublic.SelectionProject.Clear()

        For Each n As Node In treeProject.SelectedNodes
            Dim o As Object = GetProjectObject(n.Key)
            If o IsNot Nothing Then
                o.Selected = True
                goPublic.SelectionProject.Add(o)
            End If
        Next

        Me.propProject.SelectedObjects = goPublic.SelectionProject.ToArray
        PopulateContent(-1, False)
        ResetFileContent()
        If goPublic.SelectionProject.Count > 0 AndAlso TypeOf goPublic.SelectionProject(0) Is cMapObject Then PopulateFileContent(goPublic.SelectionProject(0))

        goPublic.Edit.EditControl = treeProject
        PrepareEdit()
        goPublic.RedrawScreen(False, True, True, False, True)

        goPublic.SetInfoText("", True)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>Called by groups and layers after they selected their nodes one by one.</summary>
    Public Sub AfterSelection()
        AfterSelectProject(Nothing, Nothing)
    End Sub

    Public Sub treeProject_AfterSelect(ByVal sender As Object, ByVal e As EventArgs)
        AfterSelectProject(sender, e)
    End Sub

    ''' <summary>Refreshes the views of the project selection after the tree was rebuilt.</summary>
    Public Sub RefreshProjectView(ByVal sender As Object, ByVal e As EventArgs)
        AfterSelectProject(sender, e)
    End Sub

    ''' <summary>The points grid's selection handler, after the grid was filled again.</summary>
    Public Sub AfterSelectContent(ByVal sender As Object, ByVal e As EventArgs)
        DataGridPoints_SelectionChanged(sender, e)
    End Sub

    Public Sub RefreshPointsView(ByVal sender As Object, ByVal e As EventArgs)
        DataGridPoints_SelectionChanged(sender, e)
    End Sub

    ''' <summary>
    ''' A node renamed in the tree (F2: frmMain.ProcessKeyborad begins the edit) renames its group,
    ''' layer, map object or segment, as a name typed into the property grid does. A protected
    ''' object keeps its name and its node the old text; a cancelled edit brings no label.
    ''' </summary>
    Private Sub treeProject_AfterLabelEdit(ByVal sender As Object, ByVal e As NodeLabelEditEventArgs) Handles treeProject.AfterLabelEdit
        If e.Label Is Nothing Then Exit Sub
        Dim o As Object = GetProjectObject(CType(e.Node, Node).Key)
        If o Is Nothing Then Exit Sub
        o.Name = e.Label
        If o.Name <> e.Label Then
            e.CancelEdit = True
            Exit Sub
        End If
        goPublic.ProjectSaved = False
        goPublic.ProjectDefault = False
        goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(335, System.ComponentModel.TypeDescriptor.GetProperties(o)("Name").DisplayName, "", "", "", "", "", ""))
    End Sub

#End Region

#Region "Edit commands"

    ' The edit commands as DoEditAction receives them (cEdit.Action).
    Private Const EDIT_CUT As String = Enums.EditTypes.Cut
    Private Const EDIT_COPY As String = Enums.EditTypes.Copy
    Private Const EDIT_PASTE As String = Enums.EditTypes.Paste
    Private Const EDIT_DELETE As String = Enums.EditTypes.Delete

    ''' <summary>The name this window logs its errors under.</summary>
    Private Const CurrentSourceFileName As String = "frmExplorer"

    ''' <summary>Pastes the project clipboard (both grids share it).</summary>
    Private Sub PasteObjects()
        PasteMapObjectIntoProject()
    End Sub

    ''' <summary>Deletes the selected project objects (DeleteGroups handles groups, layers and map objects).</summary>
    Private Sub EditCommandClear(ByVal p_responseAsk As Boolean, Optional ByVal p_responseDirty As Boolean = False, Optional ByVal p_responseSilent As Boolean = False)
        DeleteGroups(p_responseAsk, p_responseDirty, p_responseSilent)
    End Sub

#End Region

#Region "Edit"

    ''' <summary>
    ''' The edit commands on the project selection (the Edit menu calls them as CopyArea and
    ''' DeleteArea): the groups' copy and delete routines handle groups, layers and map objects.
    ''' </summary>
    Private Sub CopyArea()
        CopyGroups()
    End Sub

    Private Sub DeleteArea(ByVal p_responseAsk As Boolean, Optional ByVal p_responseDirty As Boolean = False, Optional ByVal p_responseSilent As Boolean = False)
        DeleteGroups(p_responseAsk, p_responseDirty, p_responseSilent)
    End Sub

    ''' <summary>cEdit.Action hands the edit command to the form that holds the edit control.</summary>
    Public Sub Action(ByVal a As String)
        DoEditAction(a)
    End Sub

#End Region

#Region "Mini-map"

    ''' <summary>
    ''' Builds the mini-map's options menu. The start calls it before the maps are loaded and the
    ''' progress bar exists; the list of loaded maps is filled wherever they change (PopulateMiniMapsMenu).
    ''' </summary>
    Friend Sub PrepareMiniMapMenus()
        PopulateMiniMapOptionsMenu()
    End Sub

#End Region

#Region "User maps"

    ''' <summary>Shows the selected user maps in the property grid and sets the toolbar.</summary>
    Public Sub SelectUserMap()
        lstUserMaps_SelectedIndexChanged(lstUserMaps, EventArgs.Empty)
    End Sub

    ''' <summary>A double-clicked user map is centred on the map.</summary>
    Public Sub EditUserMap(ByVal sender As Object, ByVal e As EventArgs)
        btnUserMapsCenter_Click(sender, e)
    End Sub

#End Region

    ''' <summary>
    ''' The explorer filters no application messages: every message goes on to its window.
    ''' </summary>
    Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
        Return False
    End Function

    ''' <summary>
    ''' Holds the explorer's property-grid editing state (pv_Expander); no member of it is used.
    ''' </summary>
    Public Class cExpander
    End Class

End Class
