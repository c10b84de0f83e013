Imports System.ComponentModel
Imports System.Drawing.Design
Imports Crownwood.DotNetMagic.Menus
Imports GpsShapeNET
Imports System.IO
Public Class cTrack
    Inherits cMapObject
    ''' <summary>
    ''' Sets the flags the base class reads to treat a track as a drawable parent of cSegment
    ''' children. Saved "Track" defaults are loaded last, after the name and icon are set.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        mo_HasActiveDrawing = True
        mo_SplitActionText = "Split"
        mo_HasSegments = True
        mo_ParentChildType = "cSegment"

        ' The icon bytes are kept next to the decoded image because Save and Clone work on the
        ' bytes.
        mo_TreeImageBytes = goPublic.GetEmbeddedResourceBytes("Big.Track.ico")
        mo_Name = goPublic.GetLanguageValue(370)
        mo_TreeImage = goPublic.ByteArrayToImage(mo_TreeImageBytes)

        'Default Values
        LoadDefaultProperties("Track")
    End Sub

#Region "Inherited Methods"

    ''' <summary>
    ''' Builds a new cTrack and copies the collections through goPublic clone helpers, so points,
    ''' segments and content are not shared with the source. The image bytes and image are copied
    ''' only when present. Fields not assigned here keep the values the constructor gave the new
    ''' instance.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim CloneObject As New cTrack
        CloneObject.Points = goPublic.ClonePoints(Points)
        CloneObject.Segments = goPublic.CloneMapObjects(Segments)
        CloneObject.Content = goPublic.CloneContent(Content)
        CloneObject.mo_Expanded = mo_Expanded
        CloneObject.mo_Tag = mo_Tag
        CloneObject.mo_IsGhost = mo_IsGhost
        CloneObject.mo_RouteCardInfo = mo_RouteCardInfo
        CloneObject.mo_HasActiveDrawing = mo_HasActiveDrawing
        CloneObject.mo_SplitActionText = mo_SplitActionText
        CloneObject.mo_DrawNameInCenter = mo_DrawNameInCenter

        If mo_TreeImageBytes IsNot Nothing Then
            CloneObject.mo_TreeImageBytes = DirectCast(mo_TreeImageBytes.Clone(), Byte())
        End If
        CloneObject.mo_Name = mo_Name
        CloneObject.mo_Note = mo_Note

        If mo_TreeImage IsNot Nothing Then
            CloneObject.mo_TreeImage = DirectCast(mo_TreeImage.Clone(), Image)
        End If
        CloneObject.mo_PointDefaultName = mo_PointDefaultName
        CloneObject.mo_Visible = mo_Visible
        CloneObject.mo_Detectable = mo_Detectable
        CloneObject.mo_Moveable = mo_Moveable

        Clone = CloneObject
    End Function

    ''' <summary>
    ''' A hidden track skips all of its segments. Otherwise each segment draws itself in list order,
    ''' so a later segment paints over an earlier one where they overlap.
    ''' </summary>
    Public Overrides Sub Draw(ZoomFactor As Double, X1 As Double, Y1 As Double, X2 As Double, Y2 As Double, Xpix As Integer, Ypix As Integer, g As Graphics)
        If mo_Visible = False Then Exit Sub
        Dim Segment As cMapObject
        For Each Segment In Segments
            Segment.Draw(ZoomFactor, X1, Y1, X2, Y2, Xpix, Ypix, g)
        Next
    End Sub

    ''' <summary>
    ''' Returns on the first segment, in list order, that is visible, detectable and hit. It records
    ''' that segment's index for the calls that follow, or -1 when no segment is hit.
    ''' SensitiveWholeObject is not passed on to the segments.
    ''' </summary>
    Public Overrides Function IsOnPosition(LocalX As Double, LocalY As Double, SensitivePixels As Single, Optional SensitiveWholeObject As Boolean = False) As Boolean
        Dim Segment As cSegment = Nothing
        For i = 0 To Segments.Count - 1
            Segment = DirectCast(Segments(i), cSegment)
            If Segment.Visible = True And Segment.Detectable = True Then
                If Segment.IsOnPosition(LocalX, LocalY, SensitivePixels) = True Then
                    ' MarkOnMap, CanMove, MoveMouseDown, MiddleClick and RightClickMouseUp all
                    ' read this index, so they reflect the most recent hit test.
                    mo_SegmentIndexOnPosition = i
                    Return True
                End If
            End If
        Next
        mo_SegmentIndexOnPosition = -1
        Return False
    End Function

    ''' <summary>
    ''' When a segment was hit, the tooltip is the track name, total distance and that segment's own
    ''' result, joined by "/". Otherwise every segment is marked and the tooltip is only
    ''' "name/distance", for example "Ride/12 km". When the setting is on and the note is not empty,
    ''' ": " and the note are added to the end.
    ''' </summary>
    Public Overrides Function MarkOnMap(g As Graphics) As String
        If mo_SegmentIndexOnPosition <> -1 Then
            Dim Segment As cSegment = DirectCast(Segments(mo_SegmentIndexOnPosition), cSegment)
            Return mo_Name & "/" & TotalAirDistance & "/" & Segment.MarkOnMap(g)
        Else
            For Each Segment As cSegment In Segments
                Segment.MarkOnMap(g)
            Next
            Dim MarkOnMap_Result As String = mo_Name & "/" & TotalAirDistance & ""
            If goPublic.Settings.ShowNoteInTooltipOnMap = True And mo_Note <> "" Then
                MarkOnMap_Result = MarkOnMap_Result & ": " & mo_Note
            End If
            Return MarkOnMap_Result
        End If
    End Function

    ''' <summary>
    ''' Moving is allowed only when the track is moveable and a segment was hit, and then the hit
    ''' segment decides.
    ''' </summary>
    Public Overrides Function CanMove() As Boolean
        If mo_Moveable = False Then Return False
        If mo_SegmentIndexOnPosition < 0 Then Return False
        Dim Segment As cSegment = DirectCast(Segments(mo_SegmentIndexOnPosition), cSegment)
        Return Segment.CanMove()
    End Function

    ''' <summary>
    ''' Captures the hit segment's index in a separate field, so the matching move and mouse-up
    ''' calls go to the segment pressed even if later hit tests change mo_SegmentIndexOnPosition.
    ''' </summary>
    Public Overrides Sub MoveMouseDown(MouseLocalX As Double, MouseLocalY As Double)
        mo_MoveActionSegmentIndex = mo_SegmentIndexOnPosition
        ' With no hit segment, the captured index stays negative and the move and mouse-up
        ' handlers exit early.
        If mo_MoveActionSegmentIndex < 0 Then Exit Sub
        Dim Segment As cSegment = DirectCast(Segments(mo_MoveActionSegmentIndex), cSegment)
        If Segment.Moveable = False Then Exit Sub
        Segment.MoveMouseDown(MouseLocalX, MouseLocalY)
    End Sub

    Public Overrides Sub MoveMouseMove(g As Graphics, MouseLocalX As Double, MouseLocalY As Double)
        If mo_MoveActionSegmentIndex < 0 Then Exit Sub
        Dim Segment As cSegment = DirectCast(Segments(mo_MoveActionSegmentIndex), cSegment)
        If Segment.Moveable = False Then Exit Sub
        Segment.MoveMouseMove(g, MouseLocalX, MouseLocalY)
    End Sub

    Public Overrides Sub MoveMouseUp(MouseLocalX As Double, MouseLocalY As Double)
        If mo_MoveActionSegmentIndex < 0 Then Exit Sub
        Dim Segment As cSegment = DirectCast(Segments(mo_MoveActionSegmentIndex), cSegment)
        If Segment.Moveable = False Then Exit Sub
        Segment.MoveMouseUp(MouseLocalX, MouseLocalY)
    End Sub

    ''' <summary>
    ''' Returns False without acting when the last hit test found no segment.
    ''' </summary>
    Public Overrides Function MiddleClick(Point As cPoint) As Boolean
        If mo_SegmentIndexOnPosition <> -1 Then
            Dim Segment As cSegment = DirectCast(Segments(mo_SegmentIndexOnPosition), cSegment)
            Return Segment.MiddleClick(Point)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds this track's part of a context menu. Every actionable item gets a Description tag
    ''' that OnRightClickMenuClick dispatches on. Some items appear only for map clicks, some only
    ''' for tree clicks, and some only when a segment holds points.
    ''' </summary>
    Public Overrides Sub RightClickMouseUp(PopupMenu As Object, FromMap As Boolean)
        Dim NewMenuCommand As MenuCommand = Nothing
        ' Declared as Object so that either a new MenuCommand or the passed popup menu can be used
        ' through late-bound MenuCommands access.
        Dim ProjectMenu As Object = Nothing
        Dim SubNewMenuCommand As MenuCommand = Nothing
        ' With several project objects under the cursor, this track's items go into a submenu
        ' titled with its name; otherwise they are added straight to the popup.
        If goPublic.MenuProjectObjects.Count > 1 Then
            ProjectMenu = New MenuCommand(mo_Name)
            PopupMenu.MenuCommands.Add(ProjectMenu)
        Else
            ProjectMenu = PopupMenu
        End If

        '--------------------------

        NewMenuCommand = New MenuCommand(goPublic.GetLanguageValue(370) & ": " & mo_Name & "...", AddressOf OnRightClickMenuClick)
        ' The first item is a disabled title line, not an action.
        NewMenuCommand.Enabled = False
        ProjectMenu.MenuCommands.Add(NewMenuCommand)

        NewMenuCommand = New MenuCommand("-")
        ProjectMenu.MenuCommands.Add(NewMenuCommand)

        NewMenuCommand = New MenuCommand(goPublic.GetLanguageValue(548), AddressOf OnRightClickMenuClick)
        NewMenuCommand.Description = "A"
        ProjectMenu.MenuCommands.Add(NewMenuCommand)


        ' The "exp" item, which merges segments, is offered only when there are at least two
        ' segments to merge.
        If Segments.Count > 1 Then
            NewMenuCommand = New MenuCommand(goPublic.GetLanguageValue(1581), AddressOf OnRightClickMenuClick)
            NewMenuCommand.Description = "exp"
            ProjectMenu.MenuCommands.Add(NewMenuCommand)
        End If

        NewMenuCommand = New MenuCommand(goPublic.GetLanguageValue(551), AddressOf OnRightClickMenuClick)
        NewMenuCommand.Description = "EA"
        ProjectMenu.MenuCommands.Add(NewMenuCommand)

        ' A map click offers the "reverse" and "show" items. A tree click instead offers
        ' "Shifting", and only when at least one segment has points.
        If FromMap = True Then
            NewMenuCommand = New MenuCommand(goPublic.GetLanguageValue(550), AddressOf OnRightClickMenuClick)
            NewMenuCommand.Description = "reverse"
            ProjectMenu.MenuCommands.Add(NewMenuCommand)

            NewMenuCommand = New MenuCommand(goPublic.GetLanguageValue(549), AddressOf OnRightClickMenuClick)
            NewMenuCommand.Description = "show"
            ProjectMenu.MenuCommands.Add(NewMenuCommand)
        ElseIf Segments.Count > 0 Then
            For i = 0 To Segments.Count - 1
                Dim Segment As cSegment = DirectCast(Segments(i), cSegment)
                If Segment.Points.Count > 0 Then
                    NewMenuCommand = New MenuCommand(goPublic.GetLanguageValue(388), AddressOf OnRightClickMenuClick)
                    NewMenuCommand.Description = "Shifting"
                    ProjectMenu.MenuCommands.Add(NewMenuCommand)
                    Exit For
                End If
            Next
        End If

        NewMenuCommand = New MenuCommand(goPublic.GetLanguageValue(659), AddressOf OnRightClickMenuClick)
        NewMenuCommand.Description = "ReCalculate"
        ProjectMenu.MenuCommands.Add(NewMenuCommand)

        '--------------------------
        SubNewMenuCommand = Nothing
        '--------------------------
        SubNewMenuCommand = New MenuCommand(goPublic.GetLanguageValue(54), AddressOf OnRightClickMenuClick)
        SubNewMenuCommand.Description = "CNPI"
        ' NewMenuCommand still refers to the item tagged "ReCalculate" here, so this group of
        ' items becomes its submenu.
        NewMenuCommand.MenuCommands.Add(SubNewMenuCommand)
        '--------------------------
        SubNewMenuCommand = New MenuCommand(goPublic.GetLanguageValue(55), AddressOf OnRightClickMenuClick)
        SubNewMenuCommand.Description = "EdN"
        ' The "EdN" and "EdNC" items stay disabled while goPublic.MapObjectProperties is Nothing.
        If goPublic.MapObjectProperties Is Nothing Then SubNewMenuCommand.Enabled = False
        NewMenuCommand.MenuCommands.Add(SubNewMenuCommand)

        SubNewMenuCommand = New MenuCommand(goPublic.GetLanguageValue(1453), AddressOf OnRightClickMenuClick)
        SubNewMenuCommand.Description = "EdNC"
        If goPublic.MapObjectProperties Is Nothing Then SubNewMenuCommand.Enabled = False
        NewMenuCommand.MenuCommands.Add(SubNewMenuCommand)

        SubNewMenuCommand = New MenuCommand("-")
        NewMenuCommand.MenuCommands.Add(SubNewMenuCommand)

        SubNewMenuCommand = New MenuCommand(goPublic.GetLanguageValue(672), AddressOf OnRightClickMenuClick)
        SubNewMenuCommand.Description = "DFP"
        NewMenuCommand.MenuCommands.Add(SubNewMenuCommand)


        ' The convert-to menu is built by MapObjectTools and added only when at least one segment
        ' has points; the loop stops at the first such segment.
        If Segments.Count > 0 Then
            Dim Segment As cSegment = Nothing
            For i = 0 To Segments.Count - 1
                Segment = DirectCast(Segments(i), cSegment)
                If Segment.Points.Count > 0 Then
                    NewMenuCommand = goPublic.MapObjectTools.PrepareConvertToMenu(Me)
                    ProjectMenu.MenuCommands.Add(NewMenuCommand)
                    Exit For
                End If
            Next
        End If

        '--------------------------
        For i = 0 To Segments.Count - 1
            Dim Segment As cSegment = DirectCast(Segments(i), cSegment)
            If Segment.Points.Count > 0 Then
                NewMenuCommand = New MenuCommand(goPublic.GetLanguageValue(1730), AddressOf OnRightClickMenuClick)
                NewMenuCommand.Description = "ChangePointDateTime"
                ProjectMenu.MenuCommands.Add(NewMenuCommand)
                Exit For
            End If
        Next

        ' This item needs scripting enabled as well as a segment with points.
        If goPublic.Script.Enabled = True And Segments.Count > 0 Then
            For i = 0 To Segments.Count - 1
                Dim Segment As cSegment = DirectCast(Segments(i), cSegment)
                If Segment.Points.Count > 0 Then
                    NewMenuCommand = New MenuCommand(goPublic.GetLanguageValue(1410), AddressOf OnRightClickMenuClick)
                    NewMenuCommand.Description = "ChangePointAltitudeBaro"
                    ProjectMenu.MenuCommands.Add(NewMenuCommand)
                    Exit For
                End If
            Next
        End If

        '--------------------------
        If goPublic.IsUrlValid(mo_Note, False) = True Then
            NewMenuCommand = New MenuCommand(goPublic.GetLanguageValue(1462), AddressOf OnRightClickMenuClick)
            NewMenuCommand.Description = "OUN"
            ProjectMenu.MenuCommands.Add(NewMenuCommand)
        End If

        '--------------------------
        If FromMap = True Then
            ' Without a hit segment, the menu ends here and no segment items are added.
            If mo_SegmentIndexOnPosition < 0 Then Exit Sub

            NewMenuCommand = New MenuCommand("...")
            ProjectMenu.MenuCommands.Add(NewMenuCommand)

            Dim Segment As cSegment = DirectCast(Segments(mo_SegmentIndexOnPosition), cSegment)
            ' The hit segment adds its own items to the same menu, after a "..." item, unless it
            ' is a ghost.
            If Segment.IsGhost = False Then Segment.RightClickMouseUp(ProjectMenu, FromMap)
        End If
    End Sub

    ''' <summary>
    ''' The Description read from sender is late-bound; it is the tag given in RightClickMouseUp. An
    ''' unknown tag falls through with no action.
    ''' </summary>
    Public Overrides Sub OnRightClickMenuClick(sender As Object, e As EventArgs)
        Select Case sender.Description
            Case "A"
                CreateSegment()

            ' Reverses the point order of every segment in place and calls AfterEdit on each. The
            ' content list is rebuilt only when this track is the first selected object, and then
            ' the change is recorded in the edit history.
            Case "EA"
                frmMain.Cursor = Cursors.WaitCursor
                goPublic.SetInfoText(goPublic.GetLanguageValue(552), False)

                Dim Segment As cSegment = Nothing
                For i = 0 To Segments.Count - 1
                    Segment = DirectCast(Segments(i), cSegment)
                    Segment.Points.Reverse()
                    Segment.AfterEdit(False)
                Next

                If goPublic.SelectionProject.Count > 0 Then
                    If goPublic.SelectionProject(0) Is Me Then frmMain.fExplorer.PopulateContent(-1, True)
                End If
                goPublic.RedrawScreen(False, True, True, False, True)
                goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(553))
                goPublic.SetInfoText("", True)
                frmMain.Cursor = Cursors.Default

            ' Merges all segments into one. Points are cloned from every segment in list order
            ' before the old segments are disposed, so the new segment does not hold references
            ' into disposed objects. The active object is deactivated first, in case it is one of
            ' the segments being removed.
            Case "exp"
                frmMain.Cursor = Cursors.WaitCursor
                goPublic.SetInfoText(goPublic.GetLanguageValue(1582), False)
                goPublic.MapObjectTools.DeactiveActiveMapObject(False, False)

                Dim AllPoints As New ArrayList
                For Each Segment As cMapObject In Segments
                    AllPoints.AddRange(goPublic.ClonePoints(Segment.Points))
                Next
                Dim OldSegment As cSegment
                For Each OldSegment In Segments
                    OldSegment.Dispose()
                    OldSegment = Nothing
                Next
                Segments.Clear()

                Dim NewSegment As New cSegment
                ' Segments has just been cleared, so Count + 1 is 1 here.
                NewSegment.Name = goPublic.GetLanguageValue(1329, NewSegment.Name & " " & CStr(Segments.Count + 1))
                NewSegment.Points = AllPoints
                NewSegment.AfterEdit(False)
                Segments.Add(NewSegment)

                ' The explorer tree is rebuilt for this track's group, layer and object indices so
                ' it shows the single new segment.
                Dim ObjectInfo As frmExplorer.sObjectInfo = frmMain.fExplorer.GetProjectObjectInfo(ProjectNode.Key)
                Dim NodeKey As String = "" & ObjectInfo.GroupIndex.ToString & "-LayerIndex_" & ObjectInfo.LayerIndex.ToString & "-MapObjectIndex_" & ObjectInfo.MapObjectIndex.ToString & ""
                frmMain.fExplorer.PopulateProject(NodeKey, True)

                goPublic.RedrawScreen(False, True, True, False, True)
                goPublic.ProjectSaved = False
                goPublic.ProjectDefault = False
                goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(1583))
                goPublic.SetInfoText("", True)
                frmMain.Cursor = Cursors.Default

            ' After a yes/no confirmation, this branch removes the whole track from its layer. It
            ' finds the track through the group, layer and object indices its tree node reports,
            ' then rebuilds the project tree from the root.
            Case "reverse"
                Dim Result As DialogResult = MessageBox.Show(goPublic.GetLanguageValue(754, Name), CStr(goPublic.Script.ProgramName + goPublic.GetLanguageValue(755)), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                If Result <> DialogResult.Yes Then Exit Sub

                frmMain.Cursor = Cursors.WaitCursor
                goPublic.SetInfoText(goPublic.GetLanguageValue(554), False)

                Dim ObjectInfo As frmExplorer.sObjectInfo = frmMain.fExplorer.GetProjectObjectInfo(ProjectNode.Key)
                Dim Group As cGroup = DirectCast(goPublic.Groups(ObjectInfo.GroupIndex), cGroup)
                Dim Layer As cLayer = DirectCast(Group.Layers(ObjectInfo.LayerIndex), cLayer)
                Layer.MapObjects.RemoveAt(ObjectInfo.MapObjectIndex)
                frmMain.fExplorer.PopulateProject("", True)

                goPublic.RedrawScreen(False, True, True, False, True)
                goPublic.ProjectSaved = False
                goPublic.ProjectDefault = False
                goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(555))
                goPublic.SetInfoText("", True)
                frmMain.Cursor = Cursors.Default

            ' Shows the explorer if it is hidden and syncs the saved visibility setting, then
            ' selects and scrolls to this track's node and switches to the project tab.
            Case "show"
                frmMain.Cursor = Cursors.WaitCursor
                If frmMain.fExplorer.Visible = False Then
                    Dim ExplorerMenuCommand As MenuCommand = goPublic.FindMenuCommand(frmMain.MainMenuCommands(), "")
                    If ExplorerMenuCommand IsNot Nothing Then
                        frmMain.ChildFormShowHide(ExplorerMenuCommand, frmMain.fExplorer, False)
                        goPublic.Settings.FormExplorerVisible = ExplorerMenuCommand.Checked
                    End If
                End If
                ' SelectSameLevel is turned off only while the node is selected and then turned
                ' back on, the same pattern CreateSegment uses.
                frmMain.fExplorer.treeProject.SelectSameLevel = False
                frmMain.fExplorer.treeProject.SelectedNode = ProjectNode
                frmMain.fExplorer.treeProject.EnsureDisplayed(ProjectNode)
                frmMain.fExplorer.treeProject.SelectSameLevel = True
                If frmMain.fExplorer.tabProject.Selected = False Then frmMain.fExplorer.tabProject.Selected = True
                frmMain.Cursor = Cursors.Default

            Case "Shifting"
                FindOnMap()

            Case "CNPI"
                SavePropertiesToMemory("Track")

            Case "EdN"
                LoadPropertiesFromMemory("Track", False)

            ' Applies the stored "CHILD" properties to each segment and counts the segments whose
            ' load returns a negative value. One error message is shown if any failed, and the
            ' rest are still applied.
            Case "EdNC"
                goPublic.SetMouseCursor(Cursors.WaitCursor)
                goPublic.SetInfoText(goPublic.GetLanguageValue(1446), False)

                Dim ErrorCount As Integer = 0
                For Each Segment As cSegment In Segments
                    If Segment.LoadPropertiesFromMemory("CHILD", True) < 0 Then ErrorCount += 1
                Next
                If ErrorCount > 0 Then MessageBox.Show(goPublic.GetLanguageValue(1450), CStr(goPublic.Script.ProgramName + goPublic.GetLanguageValue(1448)), MessageBoxButtons.OK, MessageBoxIcon.Hand)

                DirectCast(frmMain.fExplorer.treeProject, Control).Refresh()
                frmMain.fExplorer.propProject.Refresh()
                goPublic.RedrawScreen(False, True, True, False, True)
                goPublic.ProjectSaved = False
                goPublic.ProjectDefault = False
                goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(1454, mo_Name))
                goPublic.SetInfoText("", True)
                goPublic.SetMouseCursor(Cursors.Default)

            Case "DFP"
                SaveDefaultProperties("Track")

            ' Gathers the points of all segments into one list without cloning them, then passes
            ' the list to the date and time editor.
            Case "ChangePointDateTime"
                Dim AllPoints As New ArrayList
                For Each Segment As cMapObject In Segments
                    AllPoints.AddRange(Segment.Points)
                Next
                goPublic.EditPointsDateTime(Name, AllPoints)

            ' This branch sets the busy cursor and info text, then calls ShowInGoogleMaps.
            Case "ChangePointAltitudeBaro"
                goPublic.SetMouseCursor(Cursors.WaitCursor)
                goPublic.SetInfoText(goPublic.GetLanguageValue(1411), False)
                ShowInGoogleMaps()
                goPublic.SetInfoText("", True)
                goPublic.SetMouseCursor(Cursors.Default)

            Case "OUN"
                goPublic.OpenUrl(mo_Note)
        End Select
    End Sub

    Public Overrides Function CreateSegment() As cMapObject
        goPublic.MapObjectTools.DeactiveActiveMapObject(True, False)

        frmMain.Cursor = Cursors.WaitCursor
        goPublic.SetInfoText(goPublic.GetLanguageValue(556), False)

        Dim NewSegment As New cSegment
        NewSegment.Name = NewSegment.Name & " " & CStr(Segments.Count + 1)
        NewSegment.Copyright = mo_Copyright
        ' ArrayList.Add returns the new element's index, which becomes part of the tree node key
        ' below.
        Dim SegmentIndex As Integer = Segments.Add(NewSegment)

        Dim ObjectInfo As frmExplorer.sObjectInfo = frmMain.fExplorer.GetProjectObjectInfo(ProjectNode.Key)
        NewSegment.ProjectNode = New Crownwood.DotNetMagic2005.Controls.Node(NewSegment.Name)
        NewSegment.ProjectNode.Image = NewSegment.TreeImage
        ' The key has the form GroupIndex_g-LayerIndex_l-MapObjectIndex_m-SegmentIndex_s, built
        ' from the parent's position and the new index.
        NewSegment.ProjectNode.Key = "GroupIndex_" & ObjectInfo.GroupIndex.ToString & "-LayerIndex_" & ObjectInfo.LayerIndex.ToString & "-MapObjectIndex_" & ObjectInfo.MapObjectIndex.ToString & "-SegmentIndex_" & SegmentIndex.ToString
        NewSegment.ProjectNode.Expanded = NewSegment.Expanded
        NewSegment.ProjectNode.Checked = NewSegment.Visible
        ProjectNode.Nodes.Add(NewSegment.ProjectNode)

        frmMain.fExplorer.treeProject.SelectSameLevel = False
        frmMain.fExplorer.treeProject.SelectedNode = NewSegment.ProjectNode
        frmMain.fExplorer.treeProject.EnsureDisplayed(NewSegment.ProjectNode)
        frmMain.fExplorer.treeProject.SelectSameLevel = True

        goPublic.ProjectSaved = False
        goPublic.ProjectDefault = False
        goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(557))

        ' The drawing flag follows the new segment's HasActiveDrawing, so the user can start
        ' placing points at once.
        goPublic.ActiveMapObject = NewSegment
        If goPublic.ActiveMapObject IsNot Nothing Then
            goPublic.ActiveMapObject.Activate()
            goPublic.DrawingActive = goPublic.ActiveMapObject.HasActiveDrawing
        Else
            goPublic.DrawingActive = False
        End If

        goPublic.SetInfoText("", True)

        frmMain.Cursor = Cursors.Default

        CreateSegment = NewSegment
    End Function

    ''' <summary>
    ''' Reads fields in the same order Save writes them. Builds below 202 also hold track-level
    ''' line, point and label styles between the moveable flag and the segment count, and these must
    ''' be read to keep the stream aligned.
    ''' </summary>
    Public Overrides Sub Open(BinReader As BinaryReader, Build As Integer, IsProtected As Boolean)
        If IsProtected = True Then mo_Copyright = 1

        mo_Expanded = BinReader.ReadBoolean()
        mo_Tag = BinReader.ReadString()
        mo_UniqueId = BinReader.ReadString()
        mo_Name = BinReader.ReadString()
        mo_Note = BinReader.ReadString()

        goPublic.ReadBytes(BinReader, mo_TreeImageBytes)
        mo_TreeImage = goPublic.ByteArrayToImage(mo_TreeImageBytes)
        goPublic.ReadImageName(BinReader, Build, mo_TreeImage)

        mo_Visible = BinReader.ReadBoolean()
        mo_Detectable = BinReader.ReadBoolean()
        mo_Moveable = BinReader.ReadBoolean()

        Dim ArgbValue As Integer = 0

        Select Case Build
            Case Is < 202
                mo_ShowLine = BinReader.ReadBoolean()
                mo_ShowDirection = goPublic.LangIdToPropertyString(BinReader.ReadString())

                mo_ShowPoints = BinReader.ReadBoolean()
                Dim ShowLabels As String = goPublic.GetLanguageValue(1209)
                ' Label visibility depends on the build. Build 200 stores a boolean, builds 201
                ' and later store a language-id string, and builds below 200 store nothing, so the
                ' default from language value 1209 applies.
                Select Case Build
                    Case 200
                        Dim ShowPointName As Boolean = BinReader.ReadBoolean()
                        If ShowPointName = True Then ShowLabels = goPublic.GetLanguageValue(1210)
                    Case Is > 200
                        ShowLabels = goPublic.LangIdToPropertyString(BinReader.ReadString())
                End Select
                mo_ShowLabels = ShowLabels

                mo_ShowCurve = BinReader.ReadBoolean()

                mo_LineWidth = BinReader.ReadInt32()
                ArgbValue = BinReader.ReadInt32()
                mo_LineColor = Color.FromArgb(ArgbValue)
                mo_LineTransparency = BinReader.ReadInt32()
                mo_LineStyle = goPublic.LangIdToPropertyString(BinReader.ReadString())

                mo_PointWidth = BinReader.ReadInt32()
                ArgbValue = BinReader.ReadInt32()
                mo_PointColor = Color.FromArgb(ArgbValue)
                mo_PointTransparency = BinReader.ReadInt32()

                Dim LabelFontName As String = BinReader.ReadString()
                Dim LabelFontSize As Single = BinReader.ReadSingle()
                Dim LabelFontStyle As Integer = BinReader.ReadInt32()
                ' The font style integer is turned back into a FontStyle by
                ' goPublic.IntegerToFontStyle.
                mo_LabelFont = New Font(LabelFontName, LabelFontSize, goPublic.IntegerToFontStyle(LabelFontStyle))

                ArgbValue = BinReader.ReadInt32()
                mo_LabelForeColor = Color.FromArgb(ArgbValue)
                ArgbValue = BinReader.ReadInt32()
                mo_LabelBackColor = Color.FromArgb(ArgbValue)
                ArgbValue = BinReader.ReadInt32()
                mo_LabelBorderColor = Color.FromArgb(ArgbValue)
                mo_LabelBackColorTransparency = BinReader.ReadInt32()
                mo_LabelPositionX = BinReader.ReadInt32()
                mo_LabelPositionY = BinReader.ReadInt32()
        End Select

        ' Each segment reads its own block with the same build and protection flags, in the order
        ' they were saved.
        Dim Count As Integer = BinReader.ReadInt32()
        For i As Integer = 0 To Count - 1
            Dim Segment As New cSegment
            Segment.Open(BinReader, Build, IsProtected)
            Segments.Add(Segment)
        Next
    End Sub

    ''' <summary>
    ''' The field order here must match the order Open reads for builds 202 and later. The leading
    ''' "cTrack" tag is read by cLayer.Open to pick the type, not by Open. The style fields that Open
    ''' reads for builds below 202 are never written.
    ''' </summary>
    Public Overrides Sub Save(BinWriter As BinaryWriter)
        BinWriter.Write("cTrack")
        BinWriter.Write(mo_Expanded)
        BinWriter.Write(mo_Tag)
        BinWriter.Write(mo_UniqueId)
        BinWriter.Write(mo_Name)
        BinWriter.Write(mo_Note)

        goPublic.WriteBytes(BinWriter, mo_TreeImageBytes)
        goPublic.WriteImageName(BinWriter, mo_TreeImage)

        BinWriter.Write(mo_Visible)
        BinWriter.Write(mo_Detectable)

        BinWriter.Write(mo_Moveable)
        BinWriter.Write(Segments.Count)
        Dim Segment As cSegment = Nothing
        For i = 0 To Segments.Count - 1
            Segment = DirectCast(Segments(i), cSegment)
            Segment.Save(BinWriter)
        Next
    End Sub

#End Region

#Region "ImportExport-Functions"

    ''' <summary>
    ''' Fills this track from a GPX track element. The name falls back to the localized default when
    ''' empty. The description and comment are joined with a line break, and either one may be
    ''' missing. A segment whose conversion returns False is skipped. Any exception is logged and
    ''' returns False, and segments added before the exception stay in the list.
    ''' </summary>
    Public Function ConvertFromGpx(Trk As DravaRex.gpx11.trkType) As Boolean
        Try
            mo_Name = goPublic.CheckString(Trk.name)
            If mo_Name = "" Then mo_Name = goPublic.GetLanguageValue(370)
            mo_Note = goPublic.CheckString(Trk.desc)
            If goPublic.CheckString(Trk.cmt) <> "" Then
                If mo_Note = "" Then
                    mo_Note = goPublic.CheckString(Trk.cmt)
                Else
                    mo_Note = mo_Note & vbCrLf & goPublic.CheckString(Trk.cmt)
                End If
            End If

            ' Restores the drawing style from the GPX extensions through the base XmlToDrawing.
            XmlToDrawing(Trk.extensions)

            '----------
            Dim GpxSegment As DravaRex.gpx11.trksegType = Nothing
            Dim Segment As cSegment = Nothing
            For i = 0 To Trk.trkseg.Length - 1
                GpxSegment = Trk.trkseg(i)
                Segment = New cSegment
                If Segment.ConvertFromGpx(GpxSegment) = True Then
                    Segments.Add(Segment)
                End If
            Next

            Return True
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.ProgramName, goPublic.Script.ProgramVersion, "cTrack.vb", "ConvertFromGpx", "", ex.Message, "", False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds a GPX track element: name and note go into name and desc, and the drawing style goes
    ''' into a single extension element. With zero segments, the ReDim to -1 gives an empty trkseg
    ''' array. On any exception, it logs the error and returns Nothing.
    ''' </summary>
    Public Function ConvertToGpx() As DravaRex.gpx11.trkType
        Try
            Dim Trk As New DravaRex.gpx11.trkType
            Trk.name = mo_Name
            Trk.desc = mo_Note

            Trk.extensions = New DravaRex.gpx11.extensionsType
            ReDim Trk.extensions.Any(0)
            Trk.extensions.Any(0) = DrawingToXml(New System.Xml.XmlDocument)

            ReDim Trk.trkseg(Segments.Count - 1)

            Dim Segment As cSegment = Nothing
            Dim GpxSegment As DravaRex.gpx11.trksegType = Nothing
            For i = 0 To Segments.Count - 1
                Segment = DirectCast(Segments(i), cSegment)
                Trk.trkseg(i) = Segment.ConvertToGpx()
            Next
            Return Trk
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.ProgramName, goPublic.Script.ProgramVersion, "cTrack.vb", "ConvertToGpx", "", ex.Message, "", False)
            Return Nothing
        End Try
    End Function

    Public Overrides Sub ExportDelimitedText(StrWriter As StreamWriter, Delimiter As String, GroupName As String, LayerName As String, MapObjectName As String)
        Dim Segment As cSegment = Nothing
        For i = 0 To Segments.Count - 1
            Segment = DirectCast(Segments(i), cSegment)
            If Segment.Copyright < 1 And Segment.IsGhost = False Then
                Segment.ExportDelimitedText(StrWriter, Delimiter, GroupName, LayerName, mo_Name)
            End If
        Next
    End Sub

    Public Function ConvertToShape(SF As ShapeFile, CrdSysId As Integer) As Boolean
        Dim Segment As cSegment = Nothing
        Dim Result As Boolean = True
        For i = 0 To Segments.Count - 1
            Segment = DirectCast(Segments(i), cSegment)
            If Segment.Copyright < 1 And Segment.IsGhost = False Then
                If Segment.ConvertToShape(SF, CrdSysId) = False Then Result = False
            End If
        Next
        Return Result
    End Function

#End Region

#Region "GoogleEarth Functions"

    ''' <summary>
    ''' Joins each segment's script list, in segment order.
    ''' </summary>
    Public Overrides Function PrepareGEScript() As ArrayList
        Dim GEScripts As New ArrayList
        For Each Segment As cMapObject In Segments
            GEScripts.AddRange(Segment.PrepareGEScript())
        Next
        Return GEScripts
    End Function

#End Region

#Region "GoogleMaps Functions"

    ''' <summary>
    ''' Builds one polyline statement per segment, using the track's line colour and width. The
    ''' bounds are the union of the segments' boxes, and the centre is the average of all point
    ''' coordinates. Numbers use the invariant culture so the decimal separator is always a point,
    ''' whatever the user's locale.
    ''' </summary>
    Public Overrides Function GetGoogleMapsScripts() As ArrayList
        Dim min_y As Double = Double.MaxValue
        Dim max_x As Double = Double.MinValue
        Dim max_y As Double = Double.MinValue
        Dim min_x As Double = Double.MaxValue
        Dim AvgLatitude As Double = 0R
        Dim AvgLongitude As Double = 0R
        Dim Count As Integer = 0
        Dim GoogleMapsScript As String = Nothing
        Dim ShowInGoogleMapsScript As String = Nothing
        Dim GoogleMapsScripts As New ArrayList
        For Each Segment As cMapObject In Segments
            GoogleMapsScript = "Pts:["

            ' min_y and max_y track latitude and min_x and max_x track longitude. They start at
            ' the opposite extremes so the first segment sets them.
            min_y = Math.Min(Segment.Bounds.Latitude_Min, min_y)
            max_x = Math.Max(Segment.Bounds.Longitude_Max, max_x)
            max_y = Math.Max(Segment.Bounds.Latitude_Max, max_y)
            min_x = Math.Min(Segment.Bounds.Longitude_Min, min_x)
            For Each Point As cPoint In Segment.Points
                AvgLatitude = AvgLatitude + Point.Latitude
                AvgLongitude = AvgLongitude + Point.Longitude
                Count += 1

                GoogleMapsScript &= "{Lat:" & Point.Latitude.ToString(Globalization.CultureInfo.InvariantCulture) & ",Lng:" _
                     & Point.Longitude.ToString(Globalization.CultureInfo.InvariantCulture) & "},"
            Next
            GoogleMapsScript = GoogleMapsScript.TrimEnd(","c) & "}"


            ShowInGoogleMapsScript = "{strokeColor:'" & ColorToHex(mo_LineColor) & "'"
            GoogleMapsScripts.Add("ob" & mo_UniqueId.ToString() & " = new google.maps.Polyline(" _
                 & GoogleMapsScript & "," & ShowInGoogleMapsScript _
                 & ",strokeWeight:" & mo_LineWidth.ToString() & "});")
        Next
        ' Count is the total number of points across all segments. When there are no points, both
        ' averages are 0/0, which gives NaN in Double.
        AvgLongitude /= Count
        AvgLatitude /= Count

        GoogleMapsScripts.Add("bounds.extend(new google.maps.LatLng(" & min_y.ToString(Globalization.CultureInfo.InvariantCulture) & "," & min_x.ToString(Globalization.CultureInfo.InvariantCulture) & "));")
        GoogleMapsScripts.Add("bounds.extend(new google.maps.LatLng(" & max_y.ToString(Globalization.CultureInfo.InvariantCulture) & "," & max_x.ToString(Globalization.CultureInfo.InvariantCulture) & "));")

        GoogleMapsScripts.Add("for(var i=0;i<bound_partials.length;i++)bounds.union(bound_partials[i]);")
        GoogleMapsScripts.Add("map.fitBounds(bounds);")

        GoogleMapsScripts.Add("map.setCenter(new google.maps.LatLng(" & AvgLatitude.ToString(Globalization.CultureInfo.InvariantCulture) & "," & AvgLongitude.ToString(Globalization.CultureInfo.InvariantCulture) & "));")


        Return GoogleMapsScripts
    End Function

    ''' <summary>
    ''' Builds the scripts and passes them to goPublic.ExecuteGoogleMapsScripts; the result is
    ''' whatever that call returns.
    ''' </summary>
    Public Overrides Function ShowInGoogleMaps() As Boolean
        Dim GoogleMapsScripts As ArrayList = GetGoogleMapsScripts()
        Return goPublic.ExecuteGoogleMapsScripts(GoogleMapsScripts)
    End Function

    Private Function ColorToHex(ColorValue As Color) As String
        ' BitConverter.ToString of one byte gives two uppercase hex digits, so R=255, G=128, B=0
        ' gives "#FF8000". Alpha is ignored.
        Return "#" & BitConverter.ToString(New Byte() {ColorValue.R}) & BitConverter.ToString(New Byte() {ColorValue.G}) & BitConverter.ToString(New Byte() {ColorValue.B})
    End Function

#End Region

#Region "Properties"

    <LocalCategory(146, "A.")> _
    <LocalDescription(148)> _
    <LocalDisplayName(147, "01.")> _
    <LocalDefaultValue(370)> _
    <Browsable(True)> _
    <[ReadOnly](False)> _
    <Bindable(False)> _
    <DesignOnly(False)> _
    Public Property Name() As String
        Get
            If mo_Copyright > 0 Then
                Name = "(C) " & mo_Name
            Else
                Name = mo_Name
            End If
        End Get
        Set(value As String)
            If mo_Copyright > 0 Then Exit Property
            mo_Name = value
            If ProjectNode IsNot Nothing Then ProjectNode.Text = value
            If mo_ProfileIndex <> -1 Then
                goPublic.DisplayActiveProfile()
            End If
        End Set
    End Property

    <LocalCategory(146, "A.")> _
    <LocalDescription(150)> _
    <LocalDisplayName(149, "02.")> _
    <DefaultValue("")> _
    <Browsable(True)> _
    <[ReadOnly](False)> _
    <Bindable(False)> _
    <DesignOnly(False)> _
    <Editor("Zennoza.NoteEditor", GetType(UITypeEditor))> _
    Public Property Note() As String
        Get
            Return mo_Note
        End Get
        Set(value As String)
            If mo_Copyright > 0 Then Exit Property
            mo_Note = value
        End Set
    End Property

    <LocalCategory(146, "A.")> _
    <LocalDescription(160)> _
    <LocalDisplayName(159, "03.")> _
    <DefaultValue(GetType(Bitmap), "bitmap")> _
    <Browsable(True)> _
    <[ReadOnly](False)> _
    <Bindable(False)> _
    <DesignOnly(False)> _
    <Editor("Zennoza.ImageEditor", GetType(UITypeEditor))> _
    <TypeConverter("Zennoza.ImageExTypeConverter")> _
    Public Property TreeImage() As Image
        Get
            Return mo_TreeImage
        End Get
        Set(value As Image)
            If mo_Copyright > 0 Then Exit Property
            mo_TreeImage = value
            ' The image is tagged with goPublic.ImagePropertyTag before it is shown in the tree.
            If mo_TreeImage IsNot Nothing Then mo_TreeImage.Tag = goPublic.ImagePropertyTag
            ' The stored bytes come from goPublic.ImageBytes, not from value, and Save writes these
            ' bytes.
            mo_TreeImageBytes = goPublic.ImageBytes
            If ProjectNode IsNot Nothing Then ProjectNode.Image = value
        End Set
    End Property

    <LocalCategory(151, "B.")> _
    <LocalDescription(153)> _
    <LocalDisplayName(152, "04.")> _
    <DefaultValue(True)> _
    <Browsable(True)> _
    <[ReadOnly](False)> _
    <Bindable(False)> _
    <DesignOnly(False)> _
    <TypeConverter(GetType(YesNoTypeConverter))> _
    Public Property Visible() As Boolean
        Get
            Return mo_Visible
        End Get
        Set(value As Boolean)
            mo_Visible = value
            If ProjectNode IsNot Nothing Then
                goPublic.SuppressAfterCheckEvent = True
                ProjectNode.Checked = value
                goPublic.SuppressAfterCheckEvent = False
            End If
        End Set
    End Property

    <LocalCategory(151, "B.")> _
    <LocalDescription(157)> _
    <LocalDisplayName(156, "05.")> _
    <DefaultValue(True)> _
    <Browsable(True)> _
    <[ReadOnly](False)> _
    <Bindable(False)> _
    <DesignOnly(False)> _
    <TypeConverter(GetType(YesNoTypeConverter))> _
    Public Property Detectable() As Boolean
        Get
            If mo_Copyright > 0 Then Return False
            Return mo_Detectable
        End Get
        Set(value As Boolean)
            If mo_Copyright > 0 Then Exit Property
            mo_Detectable = value
        End Set
    End Property

    <LocalCategory(151, "B.")> _
    <LocalDescription(731)> _
    <LocalDisplayName(730, "06.")> _
    <DefaultValue(True)> _
    <Browsable(True)> _
    <[ReadOnly](False)> _
    <Bindable(False)> _
    <DesignOnly(False)> _
    <TypeConverter(GetType(YesNoTypeConverter))> _
    Public Property Moveable() As Boolean
        Get
            If mo_Copyright > 0 Then Return False
            Return mo_Moveable
        End Get
        Set(value As Boolean)
            If mo_Copyright > 0 Then Exit Property
            mo_Moveable = value
        End Set
    End Property


#End Region

#Region "ReadOnly-Properties"


    <LocalCategory(273, "C.")> _
    <LocalDescription(1470)> _
    <LocalDisplayName(1469, "07.")> _
    <Browsable(True)> _
    <[ReadOnly](True)> _
    <Bindable(False)> _
    <DesignOnly(False)> _
    Public ReadOnly Property PointsCount() As Integer
        Get
            ' Adds up the point counts of all segments and skips any segment whose point list is
            ' Nothing.
            Dim PC As Integer = 0
            For Each Segment As cSegment In Segments
                If Segment.Points IsNot Nothing Then PC += Segment.Points.Count
            Next
            Return PC
        End Get
    End Property


    <LocalCategory(273, "C.")> _
    <LocalDescription(1472)> _
    <LocalDisplayName(1471, "08.")> _
    <Browsable(True)> _
    <[ReadOnly](True)> _
    <Bindable(False)> _
    <DesignOnly(False)> _
    Public ReadOnly Property TotalAirDistance() As String
        Get
            ' Reads the TotalDistance of each segment's last point and treats it as that segment's
            ' length; a segment with fewer than two points adds nothing. For example, segments
            ' ending at 3.2 and 4.8 sum to 8.0. The sum is then converted to the display unit set
            ' in Settings.
            Dim ConvertedDistance As Double = 0R
            For Each Segment As cSegment In Segments
                If Segment.Points IsNot Nothing Then
                    If Segment.Points.Count > 1 Then
                        Dim Point As cPoint = DirectCast(Segment.Points(Segment.Points.Count - 1), cPoint)
                        ConvertedDistance += Point.TotalDistance
                    End If
                End If
            Next
            Return goPublic.ConvertDistanceToString(ConvertedDistance, goPublic.Settings.DisplayDistanceId)
        End Get
    End Property


#End Region

#Region "Empty inherited Methods"

    Public Overrides Function ActiveMouseDown(Point As cPoint, FromMap As Boolean, FromDialog As Boolean) As Integer
        ' Returning Nothing from an Integer function yields 0.
        Return Nothing
    End Function

    Public Overrides Sub ActiveMouseMove(g As Graphics, e As MouseEventArgs, MouseXpix As Single, MouseYpix As Single, MouseLocalX As Double, MouseLocalY As Double)
    End Sub

    Public Overrides Sub ActiveMouseUp(PopupMenu As PopupMenu, Point As cPoint, e As System.Windows.Forms.MouseEventArgs)
    End Sub

    Public Overrides Sub OnPopupMenuClick(sender As Object, e As EventArgs)
    End Sub

#End Region

End Class
