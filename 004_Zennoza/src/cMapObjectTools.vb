''' <summary>
''' Registers the map-object kinds, builds groups, layers and map objects and hooks each into the
''' explorer tree, starts and ends interactive drawing, hit-tests objects under the pointer,
''' converts and merges objects, simplifies point lists with Douglas-Peucker, and rebuilds an object
''' from bytes. New objects come from CreateMapObjectEx, a factory keyed by type-name strings.
''' CreateMapObject then adds the object to its layer under a tree node whose key encodes the group,
''' layer and object indexes, which GetProjectObjectInfo later parses back. ActivateDrawing and
''' DeactiveActiveMapObject share goPublic.ActiveMapObject and goPublic.DrawingActive.
''' DouglasPeuckerReduction fills the unit and pixel-size fields that PerpendicularDistance reads
''' during the same pass.
''' </summary>
Public Class cMapObjectTools

	''' <summary>
	''' Registry of the five map-object kinds. The lookup helpers and both menu builders walk it in
	''' insertion order, and the first entry whose Type matches wins.
	''' </summary>
	Public MapObjectsInfo As ArrayList = Nothing
	''' <summary>
	''' Filled at the start of each DouglasPeuckerReduction call. PerpendicularDistance tests it
	''' against "DEGREES" to decide whether to rescale distances.
	''' </summary>
	Private CoordSysUnit As String = Nothing    'It can be in degrees (Longitude/Latitude) or local units (meters, Feet, ...)
	''' <summary>
	''' Filled together with PixHeight by the CalculateMetersPerPixel call in
	''' DouglasPeuckerReduction. Nothing else in this class reads it.
	''' </summary>
	Private PixWidth As Double = 0.0            'Width of pixel in CoordSysUnit measures
	Private PixHeight As Double = 0.0           'Height of pixel in CoordSysUnit measures
	''' <summary>
	''' Set on each reduction call and used by PerpendicularDistance to rescale heights measured in
	''' degree-based systems.
	''' </summary>
	Private MetersPerPixel As Double = 0.0      'Width of pixel in meters

	Public Sub New()

		MapObjectsInfo = New ArrayList
		' The display name comes from the language table, and the second argument is the class
		' name that CreateMapObjectEx and the lookup helpers match against. Only the track and
		' segment rows set the extra flags and type links, which pair cTrack with cSegment.
		MapObjectsInfo.Add(New cMapObjectInfo(goPublic.GetLanguageValue(450), "cWpts", False, False, "", ""))
		MapObjectsInfo.Add(New cMapObjectInfo(goPublic.GetLanguageValue(168), "cRoute", False, False, "", ""))
		MapObjectsInfo.Add(New cMapObjectInfo(goPublic.GetLanguageValue(370), "cTrack", True, False, "", "cSegment"))
		MapObjectsInfo.Add(New cMapObjectInfo(goPublic.GetLanguageValue(371), "cArea", False, False, "", ""))
		MapObjectsInfo.Add(New cMapObjectInfo(goPublic.GetLanguageValue(533), "cSegment", False, True, "cTrack", ""))

	End Sub

	Public Sub Dispose()
		' Setting moi to Nothing only clears the loop variable. The list itself is cleared and
		' released afterwards, so no lookup helper may run after Dispose.
		For Each moi As cMapObjectInfo In MapObjectsInfo
			moi.Dispose()
			moi = Nothing
		Next
		MapObjectsInfo.Clear()
		MapObjectsInfo = Nothing
	End Sub

#Region "Create Main Map Objects"

	Public Function CreateGroup(ByRef GroupIndex As Integer, Optional ByVal CopyrightValue As Integer = 0) As cGroup

		' Held True while the new node's Checked state is set and the node is inserted, then reset
		' just before returning.
		goPublic.SuppressAfterCheckEvent = True

		Dim NewGroup As New cGroup
		' The number is one more than the current group count, so with two groups the new one gets
		' the localized group word followed by " 3".
		NewGroup.Name = goPublic.GetLanguageValue(145) + " " + (goPublic.Groups.Count + 1).ToString
		NewGroup.Copyright = CopyrightValue
		'Explorer
		GroupIndex = goPublic.Groups.Add(NewGroup)
		NewGroup.ProjectNode = New Crownwood.DotNetMagic2005.Controls.Node(NewGroup.Name)
		NewGroup.ProjectNode.Visible = NewGroup.VisibleInProject
		NewGroup.ProjectNode.Image = NewGroup.TreeImage
		NewGroup.ProjectNode.Key = "group" + GroupIndex.ToString + "_"
		NewGroup.ProjectNode.Expanded = NewGroup.Expanded
		NewGroup.ProjectNode.Checked = NewGroup.Visible
		'
		frmMain.fExplorer.treeProject.Nodes.Add(NewGroup.ProjectNode)
		' SelectSameLevel is switched off only while the new node is selected and scrolled into
		' view, then set back to True.
		frmMain.fExplorer.treeProject.SelectSameLevel = False
		frmMain.fExplorer.treeProject.SelectedNode = NewGroup.ProjectNode
		frmMain.fExplorer.treeProject.EnsureDisplayed(NewGroup.ProjectNode)
		frmMain.fExplorer.treeProject.SelectSameLevel = True
		'
		goPublic.ProjectSaved = False
		goPublic.ProjectDefault = False
		goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(327, NewGroup.Name))

		goPublic.SuppressAfterCheckEvent = False
		Return NewGroup

	End Function

	Public Function CreateLayer(ByVal GroupIndex As Integer, ByRef LayerIndex As Integer, Optional ByVal CopyrightValue As Integer = 0) As cLayer

		goPublic.SuppressAfterCheckEvent = True

		' GroupIndex must be a valid position in goPublic.Groups, or the ArrayList indexer throws
		' before anything is created.
		Dim ParentGroup As cGroup = CType(goPublic.Groups(GroupIndex), cGroup)
		Dim NewLayer As New cLayer
		' The numbering counts layers in the parent group only, so the third layer of any group is
		' numbered 3.
		NewLayer.Name = goPublic.GetLanguageValue(158) + " " + (ParentGroup.Layers.Count + 1).ToString
		NewLayer.Copyright = CopyrightValue
		'Explorer
		LayerIndex = ParentGroup.Layers.Add(NewLayer)
		NewLayer.ProjectNode = New Crownwood.DotNetMagic2005.Controls.Node(NewLayer.Name)
		NewLayer.ProjectNode.Image = NewLayer.TreeImage
		' The key nests the layer under its group, e.g. "group0_layer1_" for the second layer of
		' the first group.
		NewLayer.ProjectNode.Key = "group" + GroupIndex.ToString + "_" + "layer" + LayerIndex.ToString + "_"
		NewLayer.ProjectNode.Expanded = NewLayer.Expanded
		NewLayer.ProjectNode.Checked = NewLayer.Visible
		'
		ParentGroup.ProjectNode.Nodes.Add(NewLayer.ProjectNode)
		'
		frmMain.fExplorer.treeProject.SelectSameLevel = False
		frmMain.fExplorer.treeProject.SelectedNode = NewLayer.ProjectNode
		frmMain.fExplorer.treeProject.EnsureDisplayed(NewLayer.ProjectNode)
		frmMain.fExplorer.treeProject.SelectSameLevel = True
		'
		goPublic.ProjectSaved = False
		goPublic.ProjectDefault = False
		goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(328, NewLayer.Name))

		goPublic.SuppressAfterCheckEvent = False
		Return NewLayer

	End Function

	Public Function CreateMapObject(ByVal MapObjectType As String, ByVal GroupIndex As Integer, ByVal LayerIndex As Integer, ByRef MapObjectIndex As Integer, _
		Optional ByVal CopyrightValue As Integer = 0, Optional ByVal MapObjectName As String = "$EMPTY$") As cMapObject

		'If parent child type <> ""
		'   then produces 2 objects in 2 & 3 phase !!!
		'   otherwise just one
		'When object is created, this function returns reference to the last created object

		Dim NewMapObject As cMapObject = Nothing

		' The group and layer are resolved before the type check. Bad indexes therefore throw
		' before any object, node or flag change is made.
		Dim ParentGroup As cGroup = CType(goPublic.Groups(GroupIndex), cGroup)
		Dim ParentLayer As cLayer = CType(ParentGroup.Layers(LayerIndex), cLayer)

		' An unknown type is logged and Nothing is returned. SuppressAfterCheckEvent has not been
		' raised yet at this point, so it needs no reset.
		Dim MapObject As cMapObject = CreateMapObjectEx(MapObjectType)
		If MapObject Is Nothing Then
			goPublic.LogError(goPublic.Script.SctName, goPublic.Script.SubName, goPublic.ERR_NOT_IMPLEMENTED, goPublic.ERR_NOT_IMPLEMENTED_INT, "Missing MapObject Create", "", MapObjectType, False)
			Return Nothing
		End If

		goPublic.SuppressAfterCheckEvent = True

		' "$EMPTY$" is the sentinel for "no explicit name"; any other value, including an empty
		' string, replaces the default name.
		If MapObjectName <> "$EMPTY$" Then
			MapObject.NameEx = MapObjectName
		Else
			' Auto-numbering counts the objects of this type already in the layer, e.g. two
			' routes give " 3". The drawing tools (ActivateDrawing) leave the name to this
			' numbering.
			MapObject.NameEx &= " " & goPublic.GetMapObjectsCountFromLayer(ParentLayer, MapObjectType) + 1
		End If

		MapObject.Copyright = CopyrightValue
		'Explorer
		MapObjectIndex = ParentLayer.MapObjects.Add(MapObject)
		MapObject.ProjectNode = New Crownwood.DotNetMagic2005.Controls.Node(MapObject.NameEx)
		MapObject.ProjectNode.Image = MapObject.TreeImageEx
		' Example key: "cTrack_group0_layer1_mapobject4_". The leading type name is what
		' GetProjectObjectInfo later returns as ObjectType.
		MapObject.ProjectNode.Key = MapObjectType + "_" + "group" + GroupIndex.ToString + "_" + "layer" + LayerIndex.ToString + "_" + "mapobject" + MapObjectIndex.ToString + "_"
		MapObject.ProjectNode.Expanded = MapObject.Expanded
		MapObject.ProjectNode.Checked = MapObject.VisibleEx
		'
		ParentLayer.ProjectNode.Nodes.Add(MapObject.ProjectNode)
		'
		frmMain.fExplorer.treeProject.SelectSameLevel = False
		frmMain.fExplorer.treeProject.SelectedNode = MapObject.ProjectNode
		frmMain.fExplorer.treeProject.EnsureDisplayed(MapObject.ProjectNode)
		frmMain.fExplorer.treeProject.SelectSameLevel = True
		'
		If Not MapObject.HasSegments Then
			NewMapObject = MapObject
		Else
			Dim chMapObject As cMapObject = CreateMapObjectEx(MapObject.ParentChildType)
			chMapObject.NameEx &= " " & MapObject.Segments.Count + 1
			chMapObject.Copyright = CopyrightValue
			Dim ChMapObjectIndex As Integer = MapObject.Segments.Add(chMapObject)
			chMapObject.ProjectNode = New Crownwood.DotNetMagic2005.Controls.Node(chMapObject.NameEx)
			chMapObject.ProjectNode.Image = chMapObject.TreeImageEx
			' The child key repeats the parent's path and adds a second "mapobject" index, with no
			' trailing underscore.
			chMapObject.ProjectNode.Key = MapObject.ParentChildType + "_" + "group" + GroupIndex.ToString + "_" + "layer" + LayerIndex.ToString + "_" + "mapobject" + MapObjectIndex.ToString + "_" + "mapobject" + ChMapObjectIndex.ToString
			chMapObject.ProjectNode.Expanded = chMapObject.Expanded
			chMapObject.ProjectNode.Checked = chMapObject.VisibleEx
			'
			MapObject.ProjectNode.Nodes.Add(chMapObject.ProjectNode)
			'
			frmMain.fExplorer.treeProject.SelectSameLevel = False
			frmMain.fExplorer.treeProject.SelectedNode = chMapObject.ProjectNode
			frmMain.fExplorer.treeProject.EnsureDisplayed(chMapObject.ProjectNode)
			frmMain.fExplorer.treeProject.SelectSameLevel = True
			'
			NewMapObject = chMapObject
		End If
		goPublic.ProjectSaved = False
		goPublic.ProjectDefault = False
		' The history text uses the lowercased display name of the requested type and the parent's
		' name, even when a child segment is returned.
		goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(329, GetMapObjectName(MapObjectType).ToLower, MapObject.NameEx))

		goPublic.SuppressAfterCheckEvent = False
		Return NewMapObject

	End Function

	Public Sub ActivateDrawing(ByVal MapObjectType As String)

		'Determine Active Group and Layer according to selected MapObject in Them Tree or default 
		'Group with first layer
		Dim Group As cGroup = Nothing
		Dim Layer As cLayer = Nothing
		Dim oi As New frmExplorer.sObjectInfo
		' With exactly one group holding exactly one layer, that layer is used whatever the tree
		' selection is.
		If (goPublic.Groups.Count = 1) Then
			Group = CType(goPublic.Groups(0), cGroup)
			If Group.Layers.Count = 1 Then
				oi.GroupIndex = 0
				oi.LayerIndex = 0
				GoTo ReadyForCreate
			End If
		End If
		Dim selNode As Crownwood.DotNetMagic2005.Controls.Node = frmMain.fExplorer.treeProject.SelectedNode
		If selNode Is Nothing Then
			' We don't know where to store new route
			MessageBox.Show(goPublic.GetLanguageValue(184), goPublic.Script.SctName + goPublic.GetLanguageValue(185), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			Exit Sub
		End If
		' The selected node's key is parsed back into indexes. A LayerIndex below zero means the
		' selection is a group or nothing usable, so there is no layer to draw into.
		oi = frmMain.fExplorer.GetProjectObjectInfo(selNode.Key)
		If (oi.LayerIndex < 0) Then
			' We don't know where to store new route
			MessageBox.Show(goPublic.GetLanguageValue(184), goPublic.Script.SctName + goPublic.GetLanguageValue(185), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			Exit Sub
		End If
		'
ReadyForCreate:

		Group = CType(goPublic.Groups(oi.GroupIndex), cGroup)
		If Group.Copyright > 0 Then
			MessageBox.Show(goPublic.GetLanguageValue(301), goPublic.Script.SctName + goPublic.GetLanguageValue(185), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			Exit Sub
		End If
		'
		Layer = CType(Group.Layers(oi.LayerIndex), cLayer)
		If Layer.Copyright > 0 Then
			MessageBox.Show(goPublic.GetLanguageValue(302), goPublic.Script.SctName + goPublic.GetLanguageValue(185), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			Exit Sub
		End If
		'
		DeactiveActiveMapObject(True)

		Dim PreviousActiveMapObjectIndex As Integer = 0

		' The index returned through ByRef is not used. The created object, or its first segment
		' for tracks, becomes the active object.
		goPublic.ActiveMapObject = CreateMapObject(MapObjectType, oi.GroupIndex, oi.LayerIndex, PreviousActiveMapObjectIndex, 0)

		If goPublic.ActiveMapObject IsNot Nothing Then
			goPublic.ActiveMapObject.Activate()
			' Drawing counts as active only when the new object reports HasActiveDrawing, so a
			' type without drawing support leaves DrawingActive False.
			goPublic.DrawingActive = goPublic.ActiveMapObject.HasActiveDrawing
		Else
			goPublic.DrawingActive = False
		End If

	End Sub

	Public Sub DeactiveActiveMapObject(ByVal Redraw As Boolean, Optional ByVal CreateNew As Boolean = False)

		'Called before changing active map object
		'1. Deactivate Old Active MapObject if any
		'2. If requested, create new active map object

		Dim oi As New frmExplorer.sObjectInfo

		' Nothing happens unless drawing is active, not even the requested redraw.
		If goPublic.DrawingActive Then

			' Find the group and layer to create MapObject from Selected MapObject in The Tree
			If goPublic.ActiveMapObject IsNot Nothing Then
				' The node key is read before deactivation because it is the only record of where
				' a replacement object should be created.
				oi = frmMain.fExplorer.GetProjectObjectInfo(goPublic.ActiveMapObject.ProjectNode.Key)
				goPublic.ActiveMapObject.Deactivate()
			End If
			goPublic.ActiveMapObject = Nothing
			goPublic.DrawingActive = False

			If Redraw Then goPublic.RedrawScreen(False, True, True, False, True)

			If CreateNew Then

				' This instance only probes the type. For a segment it is discarded, and the
				' owning object is asked to add a segment instead.
				Dim newMapObject As cMapObject = (CreateMapObjectEx(oi.ObjectType))
				If newMapObject.IsSegment Then
					'Create another segment
					Dim ParentGroup As cGroup = CType(goPublic.Groups(oi.GroupIndex), cGroup)
					Dim ParentLayer As cLayer = CType(ParentGroup.Layers(oi.LayerIndex), cLayer)
					' The object at oi.MapObjectIndex in the layer is treated as the segment's
					' owner, and CreateSegment on it continues the same track.
					Dim ActiveObject As cMapObject = CType(ParentLayer.MapObjects(oi.MapObjectIndex), cMapObject)
					ActiveObject.CreateSegment()
				Else
					' Any other type gets a fresh object of the same type in the same layer, so
					' drawing carries on without the user reselecting a tool.
					Dim PreviousActiveMapObjectIndex As Integer = 0
					goPublic.ActiveMapObject = CreateMapObject(oi.ObjectType, oi.GroupIndex, oi.LayerIndex, PreviousActiveMapObjectIndex, 0)
					If goPublic.ActiveMapObject IsNot Nothing Then
						goPublic.ActiveMapObject.Activate()
						goPublic.DrawingActive = goPublic.ActiveMapObject.HasActiveDrawing
					Else
						goPublic.DrawingActive = False
					End If
				End If
			End If

		End If

	End Sub

	Public Sub ResetBounds(ByRef b As cMapObject.sBounds)
		' Minimums start at +1e9 and maximums at -1e9, so the first point passed to PrepareBounds
		' replaces both ends of every range.
		b.Longitude_Min = 1000000000.0
		b.Longitude_Max = -1000000000.0
		b.Latitude_Min = 1000000000.0
		b.Latitude_Max = -1000000000.0
		b.LocalX_Min = 1000000000.0
		b.LocalX_Max = -1000000000.0
		b.LocalY_Min = 1000000000.0
		b.LocalY_Max = -1000000000.0
	End Sub

	''' <summary>
	''' Bounds are widened, never reset. Call ResetBounds first, or pass existing bounds to extend
	''' them over several point lists. An empty list leaves the values unchanged; for longitudes
	''' 17.1 and 17.3 the result is min 17.1 and max 17.3.
	''' </summary>
	Public Sub PrepareBounds(ByRef b As cMapObject.sBounds, ByVal Points As ArrayList)

		For Each p As cPoint In Points
			'WGS84 degrees
			If p.Longitude < b.Longitude_Min Then b.Longitude_Min = p.Longitude
			If p.Longitude > b.Longitude_Max Then b.Longitude_Max = p.Longitude
			If p.Latitude < b.Latitude_Min Then b.Latitude_Min = p.Latitude
			If p.Latitude > b.Latitude_Max Then b.Latitude_Max = p.Latitude
			'Local Coordinates
			If p.LocalX < b.LocalX_Min Then b.LocalX_Min = p.LocalX
			If p.LocalX > b.LocalX_Max Then b.LocalX_Max = p.LocalX
			If p.LocalY < b.LocalY_Min Then b.LocalY_Min = p.LocalY
			If p.LocalY > b.LocalY_Max Then b.LocalY_Max = p.LocalY
		Next

	End Sub

	Public Function FindMapObjectsOnPosition(ByVal LocalX As Double, ByVal LocalY As Double, ByVal SensitivePixels As Single, ByVal mg As Graphics) As ArrayList
		'Called during MouseMove to obtain the list of mapobjects under pointer
		Dim mObj As New ArrayList
		For Each gp As cGroup In goPublic.Groups
			' A group and then a layer must both be visible and detectable before any of their
			' objects are tested. Segments are not tested separately here.
			If gp.Visible And gp.Detectable Then
				For Each ly As cLayer In gp.Layers
					If ly.Visible And ly.Detectable Then
						For Each mo As cMapObject In ly.MapObjects
							If mo.VisibleEx And mo.DetectableEx Then
								If mo.IsOnPosition(LocalX, LocalY, SensitivePixels, False) Then
									mObj.Add(mo)
									' Appends to goPublic.MapToolTipText without clearing it first,
									' so the caller must reset it before each search.
									goPublic.MapToolTipText &= mo.MarkOnMap(mg) & vbCrLf
								End If
							End If
						Next
					End If
				Next
			End If
		Next
		'
		If goPublic.PrintActive Then goPublic.PrintDocument.FindMapObjectsOnPosition(LocalX, LocalY, SensitivePixels, mg, mObj, goPublic.MapToolTipText)
		If goPublic.AdvancedPrintActive Then goPublic.AdvancedPrintForm.FindMapObjectsOnPosition(LocalX, LocalY, SensitivePixels, mg, mObj, goPublic.MapToolTipText)
		If goPublic.MobileActive Then goPublic.MobileDocument.FindMapObjectsOnPosition(LocalX, LocalY, SensitivePixels, mg, mObj, goPublic.MapToolTipText)
		'
		goPublic.MapToolTipText = goPublic.MapToolTipText.Trim(vbCrLf)   'remove last vbCrLf
		Return mObj
	End Function

	Public Function GetPointOnMousePosition() As cPoint
		' Walks the objects found under the mouse in list order. Each object's own point is
		' checked before its segments, and the first non-Nothing point is returned.
		For Each mo As cMapObject In goPublic.MapObjectsOnMouse
			If mo.PointOnPosition IsNot Nothing Then Return mo.PointOnPosition
			For Each ch As cMapObject In mo.Segments
				If ch.PointOnPosition IsNot Nothing Then Return ch.PointOnPosition
			Next
		Next
		Return Nothing
	End Function

#End Region

#Region "Map Objects Manipulation"


	Public Function GetMapObjectsOrPoints(ByVal ProjectObjects As ArrayList) As ArrayList

		Dim selPoints As New ArrayList
		Dim selGroup As cGroup = Nothing
		Dim selLayer As cLayer = Nothing
		Dim selMapObject As cMapObject = Nothing
		Dim selPoint As cPoint = Nothing

		' Dispatches on the runtime type name. The result can mix whole map objects with single
		' cPoint entries.
		For i As Integer = 0 To ProjectObjects.Count - 1
			Select Case ProjectObjects(i).GetType.Name
				Case "cGroup"
					selGroup = CType(ProjectObjects(i), cGroup)
					If selGroup.Copyright < 1 Then
						For y As Integer = 0 To selGroup.Layers.Count - 1
							selLayer = CType(selGroup.Layers(y), cLayer)
							For Each mo As cMapObject In selLayer.MapObjects
								If mo.Copyright < 1 And mo.IsGhost = False Then
									selPoints.Add(mo)
								End If
							Next
						Next
					End If
				Case "cLayer"
					selLayer = CType(ProjectObjects(i), cLayer)
					For Each mo As cMapObject In selLayer.MapObjects
						If mo.Copyright < 1 And mo.IsGhost = False Then
							selPoints.Add(mo)
						End If
					Next
				' A point's eligibility is judged by the first entry of goPublic.SelectionProject,
				' which must be a cMapObject. An empty selection drops the point.
				Case "cPoint"
					'Extract single point that has been clicked
					If goPublic.SelectionProject.Count > 0 Then
						selMapObject = CType(goPublic.SelectionProject(0), cMapObject)
						If selMapObject.Copyright < 1 And selMapObject.IsGhost = False Then
							selPoint = CType(ProjectObjects(i), cPoint)
							selPoints.Add(selPoint)
						End If
					End If
				Case Else
					' Any other type name is cast to cMapObject. Items outside the map-object
					' hierarchy would throw InvalidCastException here.
					selMapObject = CType(ProjectObjects(i), cMapObject)
					If selMapObject.Copyright < 1 And selMapObject.IsGhost = False Then  'skip ghosts
						selPoints.Add(selMapObject)
					End If
			End Select
		Next
		'
		Return selPoints
		'
	End Function

	''' <summary>
	''' Searches depth-first through groups, layers, objects and one level of segments, ignoring
	''' visibility, and returns the first match. Nothing is returned when no UniqueId matches.
	''' </summary>
	Public Function FindUniqueMapObject(ByVal UniqueId As String) As cMapObject
		For Each gp As cGroup In goPublic.Groups
			For Each ly As cLayer In gp.Layers
				For Each mo As cMapObject In ly.MapObjects
					If mo.UniqueId = UniqueId Then Return mo
					For Each mp As cMapObject In mo.Segments
						If mp.UniqueId = UniqueId Then Return mp
					Next
				Next
			Next
		Next
		Return Nothing
	End Function
	
#End Region

#Region "MapObjects Conversions"

	Public Function PrepareConvertToMenu(ByVal MapObject As cMapObject) As Crownwood.DotNetMagic.Menus.MenuCommand

		Dim topMenu As New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(1199))
		'
		Dim subMenu As Crownwood.DotNetMagic.Menus.MenuCommand = Nothing

		For Each moi As cMapObjectInfo In MapObjectsInfo
			' Offers every non-segment kind except the object's own type and its child type. A
			' track offers waypoints, route and area; a route offers waypoints, track and area.
			If moi.Type <> MapObject.GetType.Name And Not moi.IsSegment And moi.Type <> MapObject.ParentChildType Then
				subMenu = New Crownwood.DotNetMagic.Menus.MenuCommand(moi.Name, New EventHandler(AddressOf ConvertToExEventHandler))
				' Tag carries the source object and Description the target type name, and the
				' click handler reads both back.
				subMenu.Tag = MapObject
				subMenu.Description = moi.Type
				topMenu.MenuCommands.Add(subMenu)
			End If
		Next

		Return topMenu

	End Function

	Private Sub ConvertToExEventHandler(ByVal sender As Object, ByVal e As EventArgs)

		frmMain.Cursor = Cursors.WaitCursor
		goPublic.SetInfoText(goPublic.GetLanguageValue(1200), False)
		'
		Dim oldMapObject As cMapObject = CType(sender.Tag, cMapObject)
		Dim Points As ArrayList = Nothing
		' A segmented source has its segments' points flattened, in order, into one list. The
		' points are cloned, so the original object keeps its own points.
		If oldMapObject.HasSegments Then
			Dim ChildPoints As New ArrayList
			For Each seg As cMapObject In oldMapObject.Segments
				ChildPoints.AddRange(seg.Points)
			Next
			Points = goPublic.ClonePoints(ChildPoints)
		Else
			Points = goPublic.ClonePoints(oldMapObject.Points)
		End If
		'
		Dim newMapObject As cMapObject = CreateMapObjectEx(sender.Description)
		newMapObject.NameEx = goPublic.GetLanguageValue(1202, GetMapObjectName(sender.Description), oldMapObject.NameEx)
		' A target with segments receives all points in a single new child. Otherwise the points
		' go directly to the new object, and AfterEdit runs in both cases.
		If newMapObject.HasSegments Then
			Dim ch As cMapObject = CreateMapObjectEx(newMapObject.ParentChildType)
			ch.NameEx &= newMapObject.Segments.Count + 1
			ch.Points = Points
			ch.AfterEdit(False)
			newMapObject.Segments.Add(ch)
		Else
			newMapObject.Points = Points
			newMapObject.AfterEdit(False)
		End If
		'
		Dim objInfo As frmExplorer.sObjectInfo = frmMain.fExplorer.GetProjectObjectInfo(oldMapObject.ProjectNode.Key)
		Dim group As cGroup = CType(goPublic.Groups(objInfo.GroupIndex), cGroup)
		Dim layer As cLayer = CType(group.Layers(objInfo.LayerIndex), cLayer)
		' The copy is inserted right after the original, shifting later objects down one place.
		' Their node keys are stale after this, so the tree is rebuilt with PopulateProject
		' instead of adding one node.
		layer.MapObjects.Insert(objInfo.MapObjectIndex + 1, newMapObject)
		'
		Dim str As String = sender.Description + "_group" + objInfo.GroupIndex.ToString + _
							"_layer" + objInfo.LayerIndex.ToString + _
							"_mapobject" + (objInfo.MapObjectIndex + 1).ToString + "_"
		'
		frmMain.fExplorer.PopulateProject(str, True)
		goPublic.RedrawScreen(False, True, True, False, True)
		goPublic.ProjectSaved = False
		goPublic.ProjectDefault = False
		goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(1201, oldMapObject.NameEx, GetMapObjectName(sender.Description)))
		goPublic.SetInfoText("", True)
		frmMain.Cursor = Cursors.Default

	End Sub

	Public Function PrepareMergeMenu(ByVal ProjectObjects As ArrayList) As Crownwood.DotNetMagic.Menus.MenuCommand

		' A merge needs at least two selected items, and the first must be a map object rather
		' than a group, layer or point. Only the first item's type is checked here.
		If ProjectObjects.Count < 2 Then Return Nothing

		Select Case ProjectObjects(0).GetType.Name
			Case "cGroup", "cLayer", "cPoint"
				Return Nothing
		End Select

		Dim topMenu As New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(1326))
		Dim subMenu As Crownwood.DotNetMagic.Menus.MenuCommand = Nothing

		For Each moi As cMapObjectInfo In MapObjectsInfo
			' All non-segment kinds are offered, including the sources' own type. Tag carries the
			' whole selection list.
			If Not moi.IsSegment Then
				subMenu = New Crownwood.DotNetMagic.Menus.MenuCommand(moi.Name, New EventHandler(AddressOf MergeExEventHandler))
				subMenu.Tag = ProjectObjects
				subMenu.Description = moi.Type
				topMenu.MenuCommands.Add(subMenu)
			End If
		Next

		Return topMenu

	End Function

	Private Sub MergeExEventHandler(ByVal sender As Object, ByVal e As EventArgs)

		frmMain.Cursor = Cursors.WaitCursor
		goPublic.SetInfoText(goPublic.GetLanguageValue(1327), False)
		'
		Dim objects As ArrayList = CType(sender.Tag, ArrayList)
		Dim newMapObjectPoints As New ArrayList

		' Extract the points from objects
		For Each obj As cMapObject In objects
			If obj.HasSegments Then
				For Each seg As cMapObject In obj.Segments
					newMapObjectPoints.AddRange(goPublic.ClonePoints(seg.Points))
				Next
			Else
				newMapObjectPoints.AddRange(goPublic.ClonePoints(obj.Points))
			End If
		Next

		' Make new MapObject
		Dim newMapObject As cMapObject = CreateMapObjectEx(sender.Description)
		newMapObject.NameEx = goPublic.GetLanguageValue(1329, GetMapObjectName(sender.Description))
		If newMapObject.HasSegments Then
			Dim ch As cMapObject = CreateMapObjectEx(newMapObject.ParentChildType)
			ch.NameEx &= newMapObject.Segments.Count + 1
			ch.Points = newMapObjectPoints
			ch.AfterEdit(False)
			newMapObject.Segments.Add(ch)
		Else
			newMapObject.Points = newMapObjectPoints
			newMapObject.AfterEdit(False)
		End If
		'
		Dim obj1 As cMapObject = CType(objects(0), cMapObject)
		Dim objInfo As frmExplorer.sObjectInfo = frmMain.fExplorer.GetProjectObjectInfo(obj1.ProjectNode.Key)
		Dim group As cGroup = CType(goPublic.Groups(objInfo.GroupIndex), cGroup)
		Dim layer As cLayer = CType(group.Layers(objInfo.LayerIndex), cLayer)
		objInfo.MapObjectIndex = layer.MapObjects.Add(newMapObject)
		Dim str As String = sender.Description + "_group" + objInfo.GroupIndex.ToString + _
							"_layer" + objInfo.LayerIndex.ToString + _
							"_mapobject" + objInfo.MapObjectIndex.ToString + "_"
		'
		frmMain.fExplorer.PopulateProject(str, True)
		goPublic.RedrawScreen(False, True, True, False, True)
		goPublic.ProjectSaved = False
		goPublic.ProjectDefault = False
		goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(1328, GetMapObjectName(sender.Description)))
		goPublic.SetInfoText("", True)
		frmMain.Cursor = Cursors.Default

	End Sub

#End Region

#Region "MapObjectsInfo"

	''' <summary>
	''' This helper and the four after it do a linear search of MapObjectsInfo by class name. An
	''' unknown type gives "" or False rather than an error.
	''' </summary>
	Public Function GetMapObjectName(ByVal Type As String) As String
		For Each moi As cMapObjectInfo In MapObjectsInfo
			If moi.Type = Type Then Return moi.Name
		Next
		Return ""
	End Function

	Public Function HasMapObjectSegments(ByVal Type As String) As Boolean
		For Each moi As cMapObjectInfo In MapObjectsInfo
			If moi.Type = Type Then Return moi.HasSegments
		Next
		Return False
	End Function

	Public Function IsMapObjectSegment(ByVal Type As String) As Boolean
		For Each moi As cMapObjectInfo In MapObjectsInfo
			If moi.Type = Type Then Return moi.IsSegment
		Next
		Return False
	End Function

	Public Function GetMapObjectParentType(ByVal Type As String) As String
		For Each moi As cMapObjectInfo In MapObjectsInfo
			If moi.Type = Type Then Return moi.ParentType
		Next
		Return ""
	End Function

	Public Function GetMapObjectChildType(ByVal Type As String) As String
		For Each moi As cMapObjectInfo In MapObjectsInfo
			If moi.Type = Type Then Return moi.ChildType
		Next
		Return ""
	End Function

#End Region

#Region "MapObject Properties"

	Public Function GetMapObjectMarkColor() As Color
		'Determine if CTRL key is pressed 
		Dim Control_Key_Pressed As Single = CInt(Control.ModifierKeys) \ &H10000   'delenie 65536
		Select Case Control_Key_Pressed
			Case 2
				'Control
				Return goPublic.Settings.MapObjectDetectedMarkColor
			Case Else
				Return goPublic.Settings.MapObjectNormalMarkColor
		End Select
	End Function

#End Region

#Region "Shape Generalization - Douglas-Peucker Algorithm"

	Public Function DouglasPeuckerReduction(ByVal Points As ArrayList, ByVal Tolerance As Double) As ArrayList
		'
		If (Points Is Nothing) OrElse (Points.Count < 3) Then Return Points
		'
		CoordSysUnit = goPublic.GetCoordSysUnit(goPublic.CoordSysUnitKey(goPublic.MapScreen.CrdSysId))
		MetersPerPixel = goPublic.CalculateMetersPerPixel(goPublic.MapScreen.ZoomFactor, goPublic.MapScreen.CrdSysId, goPublic.MapScreen.X1, goPublic.MapScreen.Y1, goPublic.MapScreen.X2, goPublic.MapScreen.Y2, _
			CInt(goPublic.MapScreen.Xpix), CInt(goPublic.MapScreen.Ypix), PixWidth, PixHeight)
		'
		Dim firstPoint As Integer = 0
		Dim lastPoint As Integer = Points.Count - 1
		Dim pointIndicesToKeep As New ArrayList
		'
		'Add the first and last index to the keepers
		pointIndicesToKeep.Add(firstPoint)
		' Both end indexes are kept before trimming, so the original last point survives even when
		' the loop below removes it from consideration.
		pointIndicesToKeep.Add(lastPoint)
		'
		'Check if the first and last points are in fact the same
		'if they are, remove the last point from consideration
		Dim pFirst As cPoint
		Dim pLast As cPoint
		' Trailing points that equal the first point, as in a closed ring, are skipped so the
		' baseline is not zero-length. A five-point ring ending at its start moves lastPoint from
		' 4 to 3.
		Do
			If lastPoint <= firstPoint Then Exit Do
			pFirst = CType(Points(firstPoint), cPoint)
			pLast = CType(Points(lastPoint), cPoint)
			If pFirst.LocalX = pLast.LocalX And pFirst.LocalY = pLast.LocalY Then
				lastPoint -= 1
			Else
				Exit Do
			End If
		Loop
		'
		DouglasPeuckerReductionRecursive(Points, firstPoint, lastPoint, Tolerance, pointIndicesToKeep)
		'
		' Return the reduced list
		Dim returnPoints As New ArrayList
		'
		pointIndicesToKeep.Sort()
		For Each i As Integer In pointIndicesToKeep
			returnPoints.Add(Points(i))
		Next
		'
		Return returnPoints
		'
	End Function

	Private Sub DouglasPeuckerReductionRecursive(ByVal Points As ArrayList, ByVal firstPoint As Integer, ByVal lastPoint As Integer, _
		ByVal Tolerance As Double, ByRef pointIndicesToKeep As ArrayList)

		' Find the point with the maximum distance
		Dim maxDistance As Double = 0.0
		Dim indexFarthest As Integer = 0

		' The scan starts at firstPoint, whose own distance is zero, and stops before lastPoint.
		' The chosen index therefore always lies strictly inside the span.
		For index As Integer = firstPoint To lastPoint - 1
			Dim Distance As Double = PerpendicularDistance(CType(Points(firstPoint), cPoint), CType(Points(lastPoint), cPoint), CType(Points(index), cPoint))
			If Distance > maxDistance Then
				maxDistance = Distance
				indexFarthest = index
			End If
		Next

		' indexFarthest stays 0 when no point lies off the baseline, and the second test stops
		' recursion there. Otherwise the farthest point is kept and both halves are simplified
		' around it.
		If maxDistance > Tolerance And indexFarthest <> 0 Then
			'Add the largest point that exceeds the tollerance
			pointIndicesToKeep.Add(indexFarthest)
			DouglasPeuckerReductionRecursive(Points, firstPoint, indexFarthest, Tolerance, pointIndicesToKeep)
			DouglasPeuckerReductionRecursive(Points, indexFarthest, lastPoint, Tolerance, pointIndicesToKeep)
		End If
	End Sub

	''' <summary>
	''' Returns the height of the triangle abc over base ab. For a=(0,0), b=(4,0), c=(1,3) the area
	''' is 6 and the base is 4, so the height is 6/4*2 = 3.
	''' </summary>
	Private Function PerpendicularDistance(ByVal a As cPoint, ByVal b As cPoint, ByVal c As cPoint) As Double

		'Use the formula that calculates the area of any triangle given the coordinates of its corners.
		Dim Area As Double = Math.Abs(.5 * (a.LocalX * b.LocalY + b.LocalX * c.LocalY + c.LocalX * a.LocalY - b.LocalX * a.LocalY - c.LocalX * b.LocalY - a.LocalX * c.LocalY))
		' Bottom of the triangle is the distance between points 1 and 2
		Dim Bottom As Double = Math.Sqrt(Math.Pow(a.LocalX - b.LocalX, 2) + Math.Pow(a.LocalY - b.LocalY, 2))
		' If a and b coincide, Bottom is zero and Double division gives Infinity or NaN instead of
		' throwing. NaN fails the later tolerance comparison.
		Dim Height As Double = Area / Bottom * 2
		'
		If CoordSysUnit = "DEGREES" Then
			Height /= goPublic.MapScreen.ZoomFactor
			Height *= MetersPerPixel
		End If
		'
		Return Height
	End Function

#End Region

#Region "Map Objects Factories"

	Public Function CreateGroupEx() As cGroup
		'
		Return New cGroup()
		'
	End Function

	Public Function CreateLayerEx() As cLayer
		'
		Return New cLayer()
		'
	End Function

	''' <summary>
	''' The strings must match the class names used in MapObjectsInfo and in node keys. Any other
	''' value returns Nothing, which CreateMapObject checks for.
	''' </summary>
	Public Function CreateMapObjectEx(ByVal MapObjectType As String) As cMapObject
		'
		Select Case MapObjectType
			Case "cRoute"
				Return New cRoute()
			Case "cWpts"
				Return New cWpts()
			Case "cArea"
				Return New cArea()
			Case "cTrack"
				Return New cTrack()
			Case "cSegment"
				Return New cSegment()
			Case Else
				Return Nothing
		End Select
		'
	End Function

	Public Function CreatePointEx(ByVal CrdSysId As Integer, ByVal X As Double, ByVal Y As Double) As cPoint

		Dim Longitude As Double
		Dim Latitude As Double

		' X and Y in system CrdSysId are converted to longitude and latitude through
		' WorldConverter with target id 100, and the outputs land in the two locals.
		goPublic.WorldConverter.MathConvert(CrdSysId, 100, X, Y, Longitude, Latitude)

		Dim p As New cPoint(Longitude, Latitude, False)

		Return p

	End Function

	Public Function CreateAreaEx(ByVal aName As String, _
								 ByVal aTag As String, _
								 ByVal aVisible As Boolean, _
								 ByVal aDetectable As Boolean, _
								 ByVal aMoveable As Boolean, _
								 ByVal aShowLine As Boolean, _
								 ByVal aShowPoints As Boolean, _
								 ByVal aShowLabels As Boolean, _
								 ByVal aLineWidth As Integer, _
								 ByVal aLineColor As Color, _
								 ByVal aLineTransparency As Integer, _
								 ByVal aLineStyle As String, _
								 ByVal aPointWidth As Integer, _
								 ByVal aPointColor As Color, _
								 ByVal aPointTransparency As Integer, _
								 ByVal aFillColor As Color, _
								 ByVal aFillTransparency As Integer, _
								 ByVal aFillStyle As String, _
								 ByVal aFillStyleColor As Color, _
								 ByVal aIsGhost As Boolean, _
								 ByVal aDrawNameInCenter As Boolean) As cArea
		'
		Return New cArea(aName, aTag, aVisible, aDetectable, aMoveable, aShowLine, aShowPoints, CStr(aShowLabels), aLineWidth, aLineColor, aLineTransparency, aLineStyle, aPointWidth, _
			aPointColor, aPointTransparency, aFillColor, aFillTransparency, aFillStyle, aFillStyleColor, aIsGhost, aDrawNameInCenter)
		'
	End Function

	Public Function FindAreaOnPositionEx(ByVal Layer As cLayer, ByVal MouseInfo As DravaRex.MouseInfo) As cArea

		Dim area As cArea = Nothing
		'
		For i As Integer = 0 To Layer.MapObjects.Count - 1
			area = CType(Layer.MapObjects(i), cArea)
			If area.Visible And area.Detectable Then
				If area.IsOnPosition(MouseInfo.OrgLocalX, MouseInfo.OrgLocalY, goPublic.Settings.MouseMoveSensitivityPix, True) Then
					Return area
				End If
			End If
		Next
		'
		Return Nothing
		'
	End Function

#End Region

#Region "MapObject Communication on Server Machine"

	Public Function CreateMapObjectFromBytes(ByVal moBytes As Byte(), ByVal moProjectBuild As Integer) As cMapObject

		Try

			Dim mStream As New System.IO.MemoryStream(moBytes)
			Dim binReader As New System.IO.BinaryReader(mStream)
			' The stream starts with a length-prefixed type name as written by BinaryWriter,
			' followed by the object's own data, which Open reads.
			Dim mapObjectType As String = binReader.ReadString
			Dim msMapObject As cMapObject = goPublic.MapObjectTools.CreateMapObjectEx(mapObjectType)
			msMapObject.Open(binReader, moProjectBuild, False)

			Return msMapObject

		Catch ex As Exception
			' Any failure, including an unknown type name that leaves msMapObject as Nothing, is
			' logged, and Nothing is returned.
			goPublic.LogError(goPublic.Script.SctName, goPublic.Script.SubName, goPublic.ERR_EXCEPTION, "0", goPublic.ERR_EXCEPTION_TEXT, ex.Message, "", False)
			Return Nothing
		End Try

	End Function

#End Region

End Class
