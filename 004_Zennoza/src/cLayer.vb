<ComponentModel.DefaultProperty("Name")> _
Public Class cLayer
    Implements IComparable, ICloneable

    ''' <summary>
    ''' The Name, TreeImage and Visible setters copy their new values into this node when it is set,
    ''' and SimplifyBelowPoints needs it for its Key, so that menu command throws while it is
    ''' Nothing.
    ''' </summary>
    Public ProjectNode As Crownwood.DotNetMagic2005.Controls.Node = Nothing   'Treefolder node in project explorer
    ''' <summary>
    ''' Every loop here enumerates it as cMapObject, so any other element type throws
    ''' InvalidCastException when the loop reaches it.
    ''' </summary>
    Public MapObjects As ArrayList = New ArrayList

    ''' <summary>
    ''' Profile removal runs for all objects and their segments before any object is disposed, so
    ''' RemoveFromProfile still sees whole objects; the tree node goes next, then the objects
    ''' themselves.
    ''' </summary>
    Public Sub Dispose()
        For Each MapObject As cMapObject In MapObjects
            ' An index of -1 is skipped; any other value, for the object or for any of its
            ' segments, is passed to RemoveFromProfile.
            If MapObject.ProfileIndex <> -1 Then RemoveFromProfile(MapObject, False)
            For Each Segment As cMapObject In MapObject.Segments
                If Segment.ProfileIndex <> -1 Then RemoveFromProfile(Segment, False)
            Next
        Next

        If Not ProjectNode Is Nothing Then
            ProjectNode.Dispose()
            ProjectNode = Nothing
        End If

        For Each myMapObject As cMapObject In MapObjects
            myMapObject.Dispose()
            myMapObject = Nothing
        Next
        MapObjects.Clear()
        ' From here on Draw, Save, TotalDistance and the menu handlers throw
        ' NullReferenceException on this instance.
        MapObjects = Nothing

        m_UniqueId = Nothing
        m_Expanded = Nothing
        m_Tag = Nothing
        m_Selected = Nothing
        m_ImageBytes = Nothing
        m_Name = Nothing
        m_Note = Nothing
        ' ProjectNode, whose Image the TreeImage setter may have pointed at this same image, is
        ' already disposed at this point.
        If Not m_TreeImage Is Nothing Then
            m_TreeImage.Dispose()
            m_TreeImage = Nothing
        End If
        m_Visible = Nothing
        m_Detectable = Nothing
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim myClone As New cLayer

        myClone.MapObjects = CloneMapObjects(MapObjects)
        myClone.m_Expanded = Me.m_Expanded
        myClone.m_Tag = Me.m_Tag
        ' Array.Clone gives the clone its own byte array, so later changes to either layer's bytes
        ' do not reach the other.
        If Not Me.m_ImageBytes Is Nothing Then myClone.m_ImageBytes = CType(Me.m_ImageBytes.Clone(), Byte())
        myClone.m_Name = Me.m_Name
        myClone.m_Note = Me.m_Note
        ' Image.Clone gives a separate image, so disposing one layer's image leaves the other's
        ' intact.
        If Not Me.m_TreeImage Is Nothing Then myClone.m_TreeImage = CType(Me.m_TreeImage.Clone(), System.Drawing.Image)
        myClone.m_Visible = Me.m_Visible
        myClone.m_Detectable = Me.m_Detectable

        Return myClone
    End Function

    ''' <summary>
    ''' String.CompareTo is culture-sensitive, so sort order follows the current culture, and a
    ''' Nothing m_Name on this layer throws.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Dim CompObj As cLayer
        CompObj = CType(obj, cLayer)
        ' A sender that is not a cLayer throws InvalidCastException, and Nothing throws
        ' NullReferenceException. This layer's bare m_Name is compared with the other layer's bare
        ' m_Name.
        Return (m_Name.CompareTo(CompObj.m_Name))
    End Function

    Public Overrides Function ToString() As String
        Return m_Name
    End Function

    ''' <summary>
    ''' A hidden layer draws nothing. Otherwise each object gets the same viewport arguments in list
    ''' order, so later objects paint over earlier ones. Detectable is not checked here.
    ''' </summary>
    Public Sub Draw(ByVal ZoomFactor As Double, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal Xpix As Integer, ByVal Ypix As Integer, ByVal g As Graphics)
        If m_Visible = False Then Return
        For Each MapObject As cMapObject In MapObjects
            MapObject.Draw(ZoomFactor, X1, Y1, X2, Y2, Xpix, Ypix, g)
        Next
    End Sub

    ''' <summary>
    ''' This and the next two notifications are passed unchanged to every map object. Unlike Draw
    ''' they ignore Visible, so hidden layers stay current.
    ''' </summary>
    Public Sub LocalCrdSysChanged()
        For Each MapObject As cMapObject In MapObjects
            MapObject.LocalCrdSysChanged()
        Next
    End Sub

    Public Sub DisplayCrdSysChanged()
        For Each MapObject As cMapObject In MapObjects
            MapObject.DisplayCrdSysChanged()
        Next
    End Sub

    Public Sub DisplayChanged(ByVal DisplayType As Integer)
        For Each MapObject As cMapObject In MapObjects
            MapObject.DisplayChanged(DisplayType)
        Next
    End Sub

    ''' <summary>
    ''' With more than one object in MenuProjectObjects, the items go into a submenu named after the
    ''' layer; otherwise they go straight into the popup. An empty layer still gets its empty
    ''' submenu in the first case.
    ''' </summary>
    Public Sub RightClickMouseUp(ByVal PopupMenu As Crownwood.DotNetMagic.Menus.PopupMenu)
        Dim WorkMenuItem As Crownwood.DotNetMagic.Menus.MenuCommand = Nothing
        ' It is declared Object so that AddMenuTo.MenuCommands binds late and works for either the
        ' MenuCommand or the PopupMenu.
        Dim AddMenuTo As Object = Nothing

        If MenuProjectObjects.Count > 1 Then
            AddMenuTo = New Crownwood.DotNetMagic.Menus.MenuCommand(Me.m_Name)
            PopupMenu.MenuCommands.Add(CType(AddMenuTo, Crownwood.DotNetMagic.Menus.MenuCommand))
        Else
            AddMenuTo = PopupMenu
        End If

        If Me.MapObjects.Count > 0 Then
            WorkMenuItem = New Crownwood.DotNetMagic.Menus.MenuCommand(GetLanguageValue(639), AddressOf OnRightClickMenuClick)
            ' Each Description is the key that OnRightClickMenuClick matches in its Select Case,
            ' so the strings must stay identical in both places.
            WorkMenuItem.Description = "ShowPoints"
            AddMenuTo.MenuCommands.Add(WorkMenuItem)

            WorkMenuItem = New Crownwood.DotNetMagic.Menus.MenuCommand(GetLanguageValue(1185), AddressOf OnRightClickMenuClick)
            WorkMenuItem.Description = "EditDateTime"
            AddMenuTo.MenuCommands.Add(WorkMenuItem)

            WorkMenuItem = New Crownwood.DotNetMagic.Menus.MenuCommand(GetLanguageValue(1455), AddressOf OnRightClickMenuClick)
            WorkMenuItem.Description = "EditTimingPoints"
            ' The item is still added but greyed out while MapObjectProperties is Nothing.
            If MapObjectProperties Is Nothing Then WorkMenuItem.Enabled = False
            AddMenuTo.MenuCommands.Add(WorkMenuItem)

            WorkMenuItem = New Crownwood.DotNetMagic.Menus.MenuCommand(GetLanguageValue(1460), AddressOf OnRightClickMenuClick)
            WorkMenuItem.Description = "SimplifyBelowPoints"
            AddMenuTo.MenuCommands.Add(WorkMenuItem)

            WorkMenuItem = New Crownwood.DotNetMagic.Menus.MenuCommand(GetLanguageValue(1730), AddressOf OnRightClickMenuClick)
            WorkMenuItem.Description = "SetWaypointTime"
            AddMenuTo.MenuCommands.Add(WorkMenuItem)

            ' The Google Earth command is offered only when Script.RemoteScriptingSupport is True.
            If Script.RemoteScriptingSupport = True Then
                WorkMenuItem = New Crownwood.DotNetMagic.Menus.MenuCommand(GetLanguageValue(1410), AddressOf OnRightClickMenuClick)
                WorkMenuItem.Description = "GoogleEarth"
                AddMenuTo.MenuCommands.Add(WorkMenuItem)
            End If
        End If

    End Sub

    ''' <summary>
    ''' The fields are read in the exact order Save writes them. m_Name is assigned directly, so a
    ''' protected layer still loads its name and ProjectNode.Text is not updated here.
    ''' </summary>
    Public Sub Open(ByVal BinReader As System.IO.BinaryReader, ByVal ShowProgress As Boolean, ByVal IsProtected As Boolean, ByVal Build As Integer)
        If IsProtected Then Copyright = 1

        Dim MyMapObjectIdent As String 'Indent of saved map object, should be something like - cObject
        Dim MyMapObjectCount As Integer
        Dim WorkMapObject As cMapObject
        Dim WorkString As String

        ' This reads the slot where Save writes the literal "cLayer"; the value is discarded.
        WorkString = BinReader.ReadString   'Deprecated Name
        m_Expanded = BinReader.ReadBoolean
        m_Tag = BinReader.ReadString
        m_UniqueId = BinReader.ReadString
        m_Name = BinReader.ReadString
        m_Note = BinReader.ReadString
        ReadBytes(BinReader, m_ImageBytes)
        m_TreeImage = ByteArrayToImage(m_ImageBytes)
        ' This must follow the image bytes because Save calls WriteImageName right after
        ' WriteBytes; how much it reads depends on Build.
        ReadImageName(BinReader, Build, m_TreeImage)
        m_Visible = BinReader.ReadBoolean
        m_Detectable = BinReader.ReadBoolean

        ' Save writes here the number of objects it actually saved, so it matches the entries that
        ' follow.
        MyMapObjectCount = BinReader.ReadInt32

        MyMapObjectIdent = ""
        For I As Integer = 0 To MyMapObjectCount - 1
            MyMapObjectIdent = BinReader.ReadString
            ' When CreateMapObjectEx returns Nothing for an identifier, that entry is neither
            ' opened nor added, and nothing more is read for it.
            WorkMapObject = MapObjectTools.CreateMapObjectEx(MyMapObjectIdent)
            If Not WorkMapObject Is Nothing Then
                WorkMapObject.Open(BinReader, Build, IsProtected)
                MapObjects.Add(WorkMapObject)
            End If
            ' Progress moves once per entry, including entries that were not added, so the
            ' caller's maximum must count every stored entry.
            If ShowProgress Then Progress.Value = Progress.Value + 1
        Next
    End Sub

    Public Sub Save(ByVal BinWriter As System.IO.BinaryWriter, ByVal ShowProgress As Boolean)
        Dim NotCopyright As Integer = 0 'Number of map objects that are not copyright protected
        Dim WorkMapObject As cMapObject

        ' This tag fills the slot that Open reads and discards.
        BinWriter.Write("cLayer")
        BinWriter.Write(m_Expanded)
        BinWriter.Write(m_Tag)
        BinWriter.Write(m_UniqueId)
        BinWriter.Write(m_Name)
        BinWriter.Write(m_Note)
        WriteBytes(BinWriter, m_ImageBytes)
        WriteImageName(BinWriter, m_TreeImage)
        BinWriter.Write(m_Visible)
        BinWriter.Write(m_Detectable)

        'Count not copyright protected mapobjects
        For Each WorkMapObject In MapObjects
            If WorkMapObject.Copyright < 1 Then NotCopyright += 1
        Next

        BinWriter.Write(NotCopyright)

        For Each WorkMapObject In MapObjects
            If WorkMapObject.Copyright < 1 Then 'Save only not copyright protected
                WorkMapObject.Save(BinWriter)
                ' Progress moves only for saved objects, while Open moves it for every entry read.
                If ShowProgress Then Progress.Value = Progress.Value + 1
            End If
        Next
    End Sub

    Public Sub PrepareForGpx(ByRef Routes As ArrayList, ByRef Tracks As ArrayList, ByRef Waypoints As ArrayList, ByRef Areas As ArrayList, ByRef NotExportedCount As Integer)
        Dim WorkString As String

        For Each MapObject As cMapObject In MapObjects
            WorkString = MapObject.GetType.Name

            ' Dispatch is by runtime class name, so renaming one of these classes moves it into
            ' Case Else without any error. cWpts contributes its points as GPX waypoints rather
            ' than the object itself.
            Select Case WorkString
                Case "cRoute"
                    If MapObject.Copyright < 1 And MapObject.IsGhost = False Then Routes.Add(MapObject)
                Case "cWpts"
                    If MapObject.Copyright < 1 And MapObject.IsGhost = False Then Waypoints.AddRange(MapObject.Points)
                Case "cTrack"
                    If MapObject.Copyright < 1 And MapObject.IsGhost = False Then Tracks.Add(MapObject)
                Case "cArea"
                    If MapObject.Copyright < 1 And MapObject.IsGhost = False Then Areas.Add(MapObject)
                Case Else
                    ' For a protected non-ghost cRoute and a non-ghost object of an unsupported
                    ' type, Routes is unchanged and NotExportedCount rises by exactly 1.
                    If MapObject.IsGhost = False Then NotExportedCount += 1
            End Select
        Next
    End Sub

    Public Sub ExportDelimitedText(ByVal StrWriter As System.IO.StreamWriter, ByVal Delimiter As String, ByVal GroupName As String)
        For Each MapObject As cMapObject In MapObjects
            If MapObject.Copyright < 1 And MapObject.IsGhost = False Then MapObject.ExportDelimitedText(StrWriter, Delimiter, GroupName, m_Name, "")
        Next
    End Sub

    Private m_Copyright As Integer = 0
    Private m_Expanded As Boolean = True
    Private m_Tag As String = ""
    Private m_Selected As Boolean = False

    ''' <summary>
    ''' Every new instance, including clones and the layer built by SimplifyBelowPoints, gets a new
    ''' id; Open overwrites it with the stored one.
    ''' </summary>
    Private m_UniqueId As String = CreateUniqueId()

    Private m_ImageBytes As Byte() = GetEmbeddedResourceBytes("Layer.gif")
    Private m_Name As String = GetLanguageValue(158)
    Private m_Note As String = ""
    ''' <summary>
    ''' Field initializers run in declaration order, so this decodes the bytes already loaded into
    ''' m_ImageBytes above.
    ''' </summary>
    Private m_TreeImage As System.Drawing.Image = ByteArrayToImage(m_ImageBytes)
    Private m_Visible As Boolean = True

    ''' <summary>
    ''' Any value above zero makes the Name, Note, TreeImage and Detectable setters silently do
    ''' nothing.
    ''' </summary>
    <ComponentModel.Browsable(False)> _
    Public Property Copyright() As Integer
        Get
            Return m_Copyright
        End Get
        Set(ByVal Value As Integer)
            m_Copyright = Value
        End Set
    End Property

    <ComponentModel.Browsable(False)> _
    Public Property Expanded() As Boolean
        Get
            Return m_Expanded
        End Get
        Set(ByVal Value As Boolean)
            m_Expanded = Value
        End Set
    End Property

    <ComponentModel.Browsable(False)> _
    Public Property Tag() As String
        Get
            Return m_Tag
        End Get
        Set(ByVal Value As String)
            m_Tag = Value
        End Set
    End Property

    ''' <summary>
    ''' Selected is neither written by Save nor copied by Clone.
    ''' </summary>
    <ComponentModel.Browsable(False)> _
    Public Property Selected() As Boolean
        Get
            Return m_Selected
        End Get
        Set(ByVal Value As Boolean)
            m_Selected = Value
        End Set
    End Property

    <ComponentModel.Browsable(False)> _
    Public Property UniqueId() As String
        Get
            Return m_UniqueId
        End Get
        Set(ByVal Value As String)
            m_UniqueId = Value
        End Set
    End Property

    <ComponentModel.Browsable(False)> _
    Public ReadOnly Property TotalDistance() As Double
        Get
            ' The property name serves as the accumulator. It covers every object, ghost or
            ' protected, and an empty layer gives 0; distances 1.5 and 2.0 give 3.5.
            TotalDistance = 0
            For Each MapObject As cMapObject In MapObjects
                TotalDistance += MapObject.TotalDistance
            Next
        End Get
    End Property

    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DesignOnly(False)> _
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.ReadOnly(False)> _
    <LocalCategory(146, "A.")> _
    <LocalDisplayName(147, "01.")> _
    <LocalDescription(148)> _
    <LocalDefaultValue(158)> _
    Public Property Name() As String
        Get
            If Copyright > 0 Then
                Return "COPYRIGHT " & m_Name
            End If

            Return m_Name
        End Get
        Set(ByVal Value As String)
            ' The new value is dropped without an exception, so a property-grid edit on a
            ' protected layer simply does not take effect.
            If Copyright > 0 Then Return

            m_Name = Value
            If Not ProjectNode Is Nothing Then ProjectNode.Text = m_Name
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DesignOnly(False)> _
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.ReadOnly(False)> _
    <LocalCategory(146, "A.")> _
    <LocalDisplayName(149, "02.")> _
    <LocalDescription(150)> _
    <System.ComponentModel.DefaultValue("")> _
    <System.ComponentModel.Editor("Zennoza.NoteEditor", GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Note() As String
        Get
            Return m_Note
        End Get
        Set(ByVal Value As String)
            ' As with Name, a protected layer keeps its note, but the getter adds no prefix.
            If Copyright > 0 Then Return
            m_Note = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DesignOnly(False)> _
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.ReadOnly(False)> _
    <LocalCategory(146, "A.")> _
    <LocalDisplayName(159, "03.")> _
    <LocalDescription(160)> _
    <System.ComponentModel.DefaultValue(GetType(System.Drawing.Bitmap), "bitmap")> _
    <ComponentModel.Editor("Zennoza.ImageEditor", GetType(System.Drawing.Design.UITypeEditor))> _
    <ComponentModel.TypeConverter("Zennoza.ImageExTypeConverter")> _
    Public Property TreeImage() As System.Drawing.Image
        Get
            Return m_TreeImage
        End Get
        Set(ByVal Value As System.Drawing.Image)
            ' The image is assigned and tagged before m_ImageBytes is refreshed from ImageBytes,
            ' and the tree node is updated last. A Nothing value skips the Tag step.
            If Copyright > 0 Then Return
            m_TreeImage = Value
            If Not m_TreeImage Is Nothing Then m_TreeImage.Tag = ImagePropertyTag
            m_ImageBytes = ImageBytes
            If Not ProjectNode Is Nothing Then ProjectNode.Image = m_TreeImage
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DesignOnly(False)> _
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.ReadOnly(False)> _
    <System.ComponentModel.DefaultValue(True)> _
    <ComponentModel.TypeConverter(GetType(YesNoTypeConverter))> _
    <LocalCategory(151, "B.")> _
    <LocalDisplayName(152, "04.")> _
    <LocalDescription(153)> _
    Public Property Visible() As Boolean
        Get
            Return m_Visible
        End Get
        Set(ByVal Value As Boolean)
            m_Visible = Value
            If Not ProjectNode Is Nothing Then
                ' SuppressAfterCheckEvent is True only while the node's Checked value is being
                ' assigned, and it is reset right after.
                SuppressAfterCheckEvent = True
                ProjectNode.Checked = Value
                SuppressAfterCheckEvent = False
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DesignOnly(False)> _
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.ReadOnly(False)> _
    <System.ComponentModel.DefaultValue(True)> _
    <ComponentModel.TypeConverter(GetType(YesNoTypeConverter))> _
    <LocalCategory(151, "B.")> _
    <LocalDisplayName(156, "05.")> _
    <LocalDescription(157)> _
    Public Property Detectable() As Boolean
        Get
            ' A protected layer always reports False, but m_Detectable is kept, and Save writes
            ' that stored value rather than this getter.
            If Copyright > 0 Then Return False

            Return m_Detectable
        End Get
        Set(ByVal Value As Boolean)
            If Copyright > 0 Then Return
            m_Detectable = Value
        End Set
    End Property
    Private m_Detectable As Boolean = True

    ''' <summary>
    ''' Description is read late-bound from sender and matched against the keys set in
    ''' RightClickMouseUp; only the GoogleEarth branch awaits.
    ''' </summary>
    Public Async Sub OnRightClickMenuClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Select Case sender.Description

            Case "ShowPoints"
                frmMain.Cursor = Cursors.WaitCursor  'CURSOR
                SetInfoText(GetLanguageValue(90))
                ' Same-level selection and the SelectionInProgress flag are relaxed while each
                ' object's node is selected, then restored before AfterSelection runs once for the
                ' whole selection. Each object's ProjectNode must be set.
                frmMain.fExplorer.SelectionInProgress = True
                frmMain.fExplorer.treeProject.DeselectAll()
                frmMain.fExplorer.treeProject.SelectSameLevel = False
                For Each MapObject As cMapObject In MapObjects
                    MapObject.ProjectNode.Select()
                Next
                frmMain.fExplorer.treeProject.SelectSameLevel = True
                frmMain.fExplorer.SelectionInProgress = False
                frmMain.fExplorer.AfterSelection()
                SetInfoText("", True)
                frmMain.Cursor = Cursors.Default  'CURSOR

            Case "EditDateTime"
                ' This branch only calls SortProject on the layer's list.
                SortProject(MapObjects, False)

            Case "EditTimingPoints"
                SetMouseCursor(Cursors.WaitCursor)
                SetInfoText(GetLanguageValue(1446))

                Dim ErrorCount As Integer = 0

                For Each MapObject As cMapObject In MapObjects
                    ' An object counts as loaded only when the result is above zero, but a segment
                    ' counts as failed only below zero, so a segment result of 0 passes. An object
                    ' returning 0 adds one error and its segments are skipped; an object returning
                    ' 2 with one segment returning -1 also adds one error.
                    If MapObject.LoadPropertiesFromMemory(MapObject.GetType.Name, True) > 0 Then
                        If MapObject.HasSegments Then
                            For Each Segment As cSegment In MapObject.Segments
                                If Segment.LoadPropertiesFromMemory("cPoint", True) < 0 Then
                                    ErrorCount += 1
                                End If
                            Next
                        End If

                    Else
                        ErrorCount += 1
                    End If
                Next

                If ErrorCount > 0 Then
                    MessageBox.Show(GetLanguageValue(1450), Script.Title + GetLanguageValue(1448), MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If

                ' The refresh, the unsaved flags and the history entry run whether or not any
                ' errors occurred.
                frmMain.fExplorer.treeProject.Refresh()
                frmMain.fExplorer.propProject.Refresh()
                RedrawScreen(False, True, True, False, True)
                ProjectSaved = False
                ProjectDefault = False
                Edit.RecordHistory(GetLanguageValue(1456, m_Name))
                SetInfoText("", True)
                SetMouseCursor(Cursors.Default)

            Case "SimplifyBelowPoints"
                'Simplify map object
                SetMouseCursor(Cursors.WaitCursor)
                SetInfoText(GetLanguageValue(1301))

                ' The new layer goes into the same group as this one, found through this layer's
                ' node key.
                Dim LayerInfo As frmExplorer.sObjectInfo = frmMain.fExplorer.GetProjectObjectInfo(ProjectNode.Key)
                Dim WorkGroup As cGroup = CType(Groups.Item(LayerInfo.GroupIndex), cGroup)

                Dim myLayer As New cLayer
                myLayer.Name = GetLanguageValue(1302, m_Name)
                myLayer.Copyright = 0
                ' The index returned by Add builds the key passed to PopulateProject; for group 2
                ' and new index 5 that key is "G2L5O".
                Dim myLayerIndex As Integer = WorkGroup.Layers.Add(myLayer)
                ' The reduction works on clones, so this layer's objects keep their original
                ' points.
                myLayer.MapObjects = CloneMapObjects(MapObjects)

                For Each MapObject As cMapObject In myLayer.MapObjects
                    ' Objects with segments are reduced segment by segment; the others have their
                    ' own point list reduced. Each reduced list is followed by AfterEdit.
                    If MapObject.HasSegments Then
                        For Each Segment As cSegment In MapObject.Segments
                            Segment.Points = MapObjectTools.DouglasPeuckerReduction(Segment.Points, Settings.SimplifyTolerance)
                            Segment.AfterEdit(False)
                        Next
                    Else
                        MapObject.Points = MapObjectTools.DouglasPeuckerReduction(MapObject.Points, Settings.SimplifyTolerance)
                        MapObject.AfterEdit(False)
                    End If
                Next

                frmMain.fExplorer.PopulateProject("G" + LayerInfo.GroupIndex.ToString + "L" + myLayerIndex.ToString + "O", True)
                RedrawScreen(False, True, True, False, True)
                ProjectSaved = False
                ProjectDefault = False
                Edit.RecordHistory(GetLanguageValue(1461, m_Name))
                SetInfoText("", True)
                SetMouseCursor(Cursors.Default)

            Case "SetWaypointTime"
                Dim AllPoints As New ArrayList

                For Each MapObject As cMapObject In MapObjects
                    ' Points of every object and of each of its segments, including ghost and
                    ' protected ones, are collected into one list.
                    AllPoints.AddRange(MapObject.Points)
                    For Each Segment As cMapObject In MapObject.Segments
                        AllPoints.AddRange(Segment.Points)
                    Next
                Next

                EditPointsDateTime(Me.Name, AllPoints)

            Case "GoogleEarth"
                Await RunGEScript()

        End Select
    End Sub

    Public Async Function RunGEScript() As Task
        SetMouseCursor(Cursors.WaitCursor)
        SetInfoText(GetLanguageValue(1411))
        ' The progress maximum equals the object count, and the loop moves it once per object
        ' sent.
        SetProgressBar(0, MapObjects.Count, 0, False)
        ' Escape is read once before the loop. Inside the loop, a negative result means the high
        ' bit is set, so Escape is held down. The loop then stops after the object already sent,
        ' and the progress bar, info text and cursor are reset either way.
        Dim WorkKey As Short = GetAsyncKeyState(Keys.Escape)
        For Each WorkMapObject As cMapObject In MapObjects
            Await ShowInGoogleEarth(WorkMapObject.PrepareGEScript)
            Progress.Value = Progress.Value + 1
            If GetAsyncKeyState(Keys.Escape) < 0 Then Exit For
        Next
        SetProgressBar(0, 0, 0, True)
        SetInfoText("", True)
        SetMouseCursor(Cursors.Default)
    End Function

End Class
