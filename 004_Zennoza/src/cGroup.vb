Imports DravaRex.Base
Imports System.ComponentModel
Imports Crownwood.DotNetMagic2005.Controls
Imports Crownwood.DotNetMagic.Menus
Imports System.Drawing
Imports DravaRex

''' <summary>
''' The DefaultProperty attribute makes a property grid select Name first. Sorting compares names,
''' and cloning copies the layers through goPublic.CloneLayers.
''' </summary>
<System.ComponentModel.DefaultProperty("Name")> Public Class cGroup
    Implements IComparable
    Implements ICloneable

#Region "Public variables"
    ''' <summary>
    ''' The group's node in the project tree. It is Nothing until set from outside, and the Name,
    ''' TreeImage and Visible setters push their new values to it only when it is set.
    ''' </summary>
    Public ProjectNode As Node
    ''' <summary>
    ''' The group's cLayer items. Their order decides the drawing order, the order in the file, and
    ''' the index used to build the tree key in the "copy" command.
    ''' </summary>
    Public Layers As ArrayList
#End Region

#Region "Private variables"

    Private mAnimated As Boolean
    ''' <summary>
    ''' The constructor leaves this at 0. Any value above 0 locks editing and marks the name with
    ''' "*".
    ''' </summary>
    Private mCopyright As Integer
    Private mExpanded As Boolean
    Private mTag As String
    Private mSelected As Boolean
    Private mVisibleInProject As Boolean
    Private mUniqueId As String
    Private mAppGroupPrint As Boolean

    Private mImageBytes As Byte()
    Private mName As String
    Private mNote As String
    Private mTreeImage As Image
    Private mVisible As Boolean
    Private mDetectable As Boolean

#End Region

#Region "Create and Dispose"

    ''' <summary>
    ''' The first block resets every field and the second assigns the real defaults. Each new
    ''' instance gets a fresh unique id, and its name comes from language text 145, which is also
    ''' the LocalDefaultValue on Name. The icon is kept both as bytes and as an Image, because Save
    ''' writes the bytes and the tree shows the image.
    ''' </summary>
    Public Sub New()
        ProjectNode = Nothing
        Layers = Nothing

        'group properties
        Me.mAnimated = False
        Me.mCopyright = 0
        Me.mExpanded = False
        Me.mTag = Nothing
        Me.mSelected = False 'selected
        Me.mVisibleInProject = False 'visible in project
        Me.mUniqueId = Nothing
        Me.mAppGroupPrint = False  'selected in appgroup

        'project properties
        Me.mImageBytes = Nothing
        Me.mName = Nothing
        Me.mNote = Nothing
        Me.mTreeImage = Nothing
        Me.mVisible = False
        Me.mDetectable = False

        '---------------------------------------------------------------

        Me.ProjectNode = Nothing
        Me.Layers = New ArrayList

        'group properties
        Me.mUniqueId = goPublic.CreateUniqueId
        Me.mAnimated = False
        Me.mExpanded = True
        Me.mTag = ""
        Me.mSelected = False
        Me.mVisibleInProject = True
        Me.mAppGroupPrint = False

        'project properties

        Me.mImageBytes = GetEmbeddedResourceBytes("group_icon.bmp")
        Me.mName = GetLanguageValue(145)
        Me.mNote = ""
        Me.mTreeImage = ByteArrayToImage(mImageBytes)
        Me.mVisible = True
        Me.mDetectable = True


    End Sub

    Public Sub Dispose()
        ' Profile entries are removed while the layers and their map objects can still be walked,
        ' before the layers are disposed further down. Segments of each map object are checked as
        ' well.
        For Each layer As cLayer In Layers
            For Each mapObject As cMapObject In layer.MapObjects
                ' A ProfileIndex of -1 marks an object with no profile entry, so RemoveFromProfile
                ' is only called for the others.
                If Not mapObject.ProfileIndex = -1 Then
                    goPublic.RemoveFromProfile(mapObject, False)
                End If

                For Each segment As cMapObject In mapObject.Segments
                    If Not segment.ProfileIndex = -1 Then
                        goPublic.RemoveFromProfile(segment, False)
                    End If
                Next
            Next
        Next


        ' The tree node is disposed and released before the layers, and only when one was set.
        If Me.ProjectNode IsNot Nothing Then
            Me.ProjectNode.Dispose()
            Me.ProjectNode = Nothing
        End If


        For Each layer As cLayer In Me.Layers
            layer.Dispose()
            layer = Nothing
        Next
        Me.Layers.Clear()
        Me.Layers = Nothing
        Me.mUniqueId = Nothing

        Me.mAnimated = False
        Me.mExpanded = False
        Me.mTag = Nothing
        Me.mSelected = False
        Me.mVisibleInProject = False
        Me.mAppGroupPrint = False

        Me.mImageBytes = Nothing
        Me.mName = Nothing
        Me.mNote = Nothing
        ' The image is disposed because the group holds its own copy, which Clone also makes for
        ' each new group.
        If Me.mTreeImage IsNot Nothing Then
            Me.mTreeImage.Dispose()
            Me.mTreeImage = Nothing
        End If
        Me.mVisible = False
        Me.mDetectable = False
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim newGroup As New cGroup

        newGroup.Layers = goPublic.CloneLayers(Me.Layers)


        newGroup.mAnimated = Me.mAnimated
        newGroup.mExpanded = Me.mExpanded
        newGroup.mTag = Me.mTag
        newGroup.mVisibleInProject = Me.mVisibleInProject
        newGroup.mAppGroupPrint = Me.mAppGroupPrint

        ' Copying the byte array and the image lets either group dispose or change its own image
        ' without touching the other's.
        If Me.mImageBytes IsNot Nothing Then
            newGroup.mImageBytes = DirectCast(Me.mImageBytes.Clone, Byte())
        End If

        newGroup.mName = Me.mName
        newGroup.mNote = Me.mNote

        If Me.mTreeImage IsNot Nothing Then
            newGroup.mTreeImage = DirectCast(Me.mTreeImage.Clone, Drawing.Image)
        End If

        newGroup.mVisible = Me.mVisible
        newGroup.mDetectable = Me.mDetectable


        Return newGroup
    End Function

    ''' <summary>
    ''' The comparison uses the raw stored name, not the Name property with its "*" prefix. obj must
    ''' be a cGroup, or DirectCast throws.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        Dim other As cGroup = DirectCast(obj, cGroup)
        Return Me.mName.CompareTo(other.mName)
    End Function

    Public Overrides Function ToString() As String
        Return Me.mName
    End Function

#End Region

#Region "Draw"

    ''' <summary>
    ''' A hidden group draws nothing. Otherwise each layer draws onto the same Graphics in list
    ''' order, so later layers are painted after earlier ones.
    ''' </summary>
    Public Sub Draw(ByVal ZoomFactor As Double, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal Xpix As Integer, ByVal Ypix As Integer, ByVal g As Graphics)
        If Not Me.mVisible Then Exit Sub

        For Each layer As cLayer In Me.Layers
            layer.Draw(ZoomFactor, X1, Y1, X2, Y2, Xpix, Ypix, g)
        Next
    End Sub

    ''' <summary>
    ''' Passes the change on to every layer.
    ''' </summary>
    Sub LocalCrdSysChanged()
        For Each layer As cLayer In Me.Layers
            layer.LocalCrdSysChanged()
        Next
    End Sub

    Sub DisplayCrdSysChanged()
        For Each layer As cLayer In Me.Layers
            layer.DisplayCrdSysChanged()
        Next
    End Sub

    Sub DisplayChanged(ByVal DisplayType As Integer)
        For Each layer As cLayer In Me.Layers
            layer.DisplayChanged(DisplayType)
        Next
    End Sub

#End Region

#Region "Shortcut Menu"

    ''' <summary>
    ''' Adds this group's commands to a shared popup menu. The Description set on each item is the
    ''' key that OnRightClickMenuClick matches.
    ''' </summary>
    Public Sub RightClickMouseUp(ByVal PopupMenu As PopupMenu)
        Dim menuItem As MenuCommand = Nothing
        Dim menuParent As Object = Nothing

        ' When more than one project object feeds the menu, this group's items go into a submenu
        ' titled with its name. Otherwise they go straight into the popup. menuParent is typed
        ' Object because both paths are reached through their MenuCommands member.
        If MenuProjectObjects.Count > 1 Then
            menuParent = New MenuCommand(Me.mName)
            PopupMenu.MenuCommands.Add(DirectCast(menuParent, Crownwood.DotNetMagic.Menus.MenuCommand))
        Else
            menuParent = PopupMenu
        End If

        ' A group without layers adds no items, so the submenu can be left empty.
        If Me.Layers.Count > 0 Then

            menuItem = New MenuCommand(GetLanguageValue(586), AddressOf Me.OnRightClickMenuClick)
            menuItem.Description = "exchild"
            menuParent.MenuCommands.Add(menuItem)


            menuItem = New MenuCommand(GetLanguageValue(587), AddressOf Me.OnRightClickMenuClick)
            menuItem.Description = "clchild"
            menuParent.MenuCommands.Add(menuItem)


            menuItem = New MenuCommand("-", AddressOf Me.OnRightClickMenuClick)
            menuParent.MenuCommands.Add(menuItem)


            menuItem = New MenuCommand(GetLanguageValue(638), AddressOf Me.OnRightClickMenuClick)
            menuItem.Description = "all"
            menuParent.MenuCommands.Add(menuItem)


            menuItem = New MenuCommand(GetLanguageValue(1184), AddressOf Me.OnRightClickMenuClick)
            menuItem.Description = "sort"
            menuParent.MenuCommands.Add(menuItem)
            '-----------------------------------------------------------------------------------------------------
            'checkam če je vsaj en layer v projektu ki ima mapobjects
            Dim objectCount As Integer = 0
            Dim layer As cLayer = Nothing
            ' Stops at the first layer that has any map objects, because only "more than zero"
            ' matters here.
            For i As Integer = 0 To Me.Layers.Count - 1
                layer = Me.Layers.Item(i)
                objectCount += layer.MapObjects.Count
                If objectCount > 0 Then
                    Exit For
                End If
            Next

            ' "copy" is offered only when at least one layer has map objects to copy.
            If objectCount > 0 Then
                menuItem = New MenuCommand("-", AddressOf Me.OnRightClickMenuClick)
                menuParent.MenuCommands.Add(menuItem)


                menuItem = New MenuCommand(GetLanguageValue(588), AddressOf Me.OnRightClickMenuClick)
                menuItem.Description = "copy"
                menuParent.MenuCommands.Add(menuItem)
            End If
            '----------------------------------------------------------------------------------------------------

        End If

    End Sub

    '-----------------------------------------------------------------------------------------
    ' handler for left and right click menu
    Public Sub OnRightClickMenuClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The Description is read late-bound from the clicked MenuCommand. Separators have no key
        ' set, so they match no case.
        Dim action As Object = sender.Description
        Select Case action
            Case "exchild"
                frmMain.Cursor = System.Windows.Forms.Cursors.WaitCursor
                goPublic.SetInfoText(GetLanguageValue(589), False)
                ' The progress bar runs from 0 to Layers.Count - 1, and the loop index is its
                ' value. With 4 layers it goes 0..3.
                goPublic.SetProgressBar(0, Me.Layers.Count - 1, 0, False)
                Dim layer As cLayer = Nothing
                For i As Integer = 0 To Me.Layers.Count - 1
                    layer = Me.Layers.Item(i)
                    layer.Expanded = True
                    ' Both the layer flag and its tree node change, so every layer must have a
                    ' ProjectNode here.
                    layer.ProjectNode.Expanded = True
                    goPublic.Progress.Value = i
                Next
                ' Expanding changes the project, so it is marked unsaved and not default, and a
                ' history step is recorded before the bar and the info text are cleared.
                goPublic.ProjectSaved = False
                goPublic.ProjectDefault = False
                goPublic.Edit.RecordHistory(GetLanguageValue(592))
                goPublic.SetProgressBar(0, 0, 0, True)
                goPublic.SetInfoText("", True)
                frmMain.Cursor = System.Windows.Forms.Cursors.Default

            Case "clchild"
                frmMain.Cursor = System.Windows.Forms.Cursors.WaitCursor
                goPublic.SetInfoText(GetLanguageValue(590), False)
                goPublic.SetProgressBar(0, Me.Layers.Count - 1, 0, False)
                Dim layer As cLayer = Nothing
                For i As Integer = 0 To Me.Layers.Count - 1
                    layer = Me.Layers.Item(i)
                    layer.Expanded = False
                    layer.ProjectNode.Expanded = False
                    goPublic.Progress.Value = i
                Next
                goPublic.ProjectSaved = False
                goPublic.ProjectDefault = False
                goPublic.Edit.RecordHistory(GetLanguageValue(593))
                goPublic.SetProgressBar(0, 0, 0, True)
                goPublic.SetInfoText("", True)
                frmMain.Cursor = System.Windows.Forms.Cursors.Default

            Case "all"
                'select all layers in group
                frmMain.Cursor = System.Windows.Forms.Cursors.WaitCursor
                goPublic.SetInfoText(GetLanguageValue(90), False)
                ' SelectionInProgress and the suspended layout group the per-node selections into
                ' one batch. AfterSelection then runs once after all nodes are selected.
                frmMain.fExplorer.SelectionInProgress = True
                frmMain.fExplorer.treeProject.SuspendLayout()
                frmMain.fExplorer.treeProject.DeselectAll()
                ' Same-level selection is turned off while the layer nodes are selected and turned
                ' back on afterwards.
                frmMain.fExplorer.treeProject.SelectSameLevel = False
                Dim layer As cLayer = Nothing
                For i As Integer = 0 To Me.Layers.Count - 1
                    layer = Me.Layers.Item(i)
                    layer.ProjectNode.Select()
                Next
                frmMain.fExplorer.treeProject.SelectSameLevel = True
                frmMain.fExplorer.SelectionInProgress = False
                frmMain.fExplorer.AfterSelection()
                frmMain.fExplorer.treeProject.ResumeLayout()
                goPublic.SetInfoText("", True)
                frmMain.Cursor = System.Windows.Forms.Cursors.Default

            ' Sorting changes only the order of the Layers list. This branch updates no other
            ' project state.
            Case "sort"
                'sort collection of layers
                goPublic.SortProject(Me.Layers, False)

            Case "copy"
                frmMain.Cursor = System.Windows.Forms.Cursors.WaitCursor
                goPublic.SetInfoText(GetLanguageValue(591), False)

                goPublic.SetProgressBar(0, Me.Layers.Count - 1, 0, False)

                'make copy of map objects of all layers in a new layer
                Dim newLayer As New cLayer
                newLayer.Name = GetLanguageValue(595)
                newLayer.Copyright = Copyright

                Dim layer As cLayer = Nothing
                For i As Integer = 0 To Me.Layers.Count - 1
                    layer = Me.Layers.Item(i)
                    ' Map objects are cloned, not shared, so the copy can be edited apart from the
                    ' source layers.
                    newLayer.MapObjects.AddRange(goPublic.CloneMapObjects(layer.MapObjects))
                    goPublic.Progress.Value = i
                Next

                ' ArrayList.Add returns the new item's index, and the tree key below is built from
                ' it. For group index 2 with 3 existing layers, the key is "G2_3_".
                Dim newIndex As Integer = Me.Layers.Add(newLayer)

                Dim info As frmExplorer.sObjectInfo = frmMain.fExplorer.GetProjectObjectInfo(Me.ProjectNode.Key)

                frmMain.fExplorer.PopulateProject("G" & info.GroupIndex.ToString & "_" & newIndex.ToString & "_", True)

                goPublic.ProjectSaved = False
                goPublic.ProjectDefault = False
                goPublic.Edit.RecordHistory(GetLanguageValue(594))

                goPublic.SetProgressBar(0, 0, 0, True)
                goPublic.SetInfoText("", True)
                frmMain.Cursor = System.Windows.Forms.Cursors.Default
        End Select
    End Sub

#End Region

#Region "Open and Save to file"

    Public Sub Open(ByVal BinReader As System.IO.BinaryReader, ByVal ShowProgress As Boolean, ByVal IsProtected As Boolean, ByVal Build As Integer)
        ' The first string is the language id that Save writes. It is read to keep the stream in
        ' step and is not used otherwise.
        Dim header As String = BinReader.ReadString

        Me.mAnimated = BinReader.ReadBoolean
        Me.mExpanded = BinReader.ReadBoolean
        Me.mTag = BinReader.ReadString
        Me.mVisibleInProject = BinReader.ReadBoolean
        Me.mUniqueId = BinReader.ReadString()

        'project
        Me.mName = BinReader.ReadString
        Me.mNote = BinReader.ReadString

        ' mImageBytes is handed to ReadBytes, and the next line builds the tree image from it.
        goPublic.ReadBytes(BinReader, Me.mImageBytes)

        Me.mTreeImage = ByteArrayToImage(Me.mImageBytes)
        ' The build number is passed along, so how the image name is read can depend on the file's
        ' build.
        goPublic.ReadImageName(BinReader, Build, Me.mTreeImage)

        Me.mVisible = BinReader.ReadBoolean
        Me.mDetectable = BinReader.ReadBoolean

        '---------

        Dim layerCount As Integer = BinReader.ReadInt32
        ' Each layer reads its own data from the same stream in saved order and is appended. On a
        ' new group the list starts empty.
        For i As Integer = 0 To layerCount - 1
            Dim layer As New cLayer
            layer.Open(BinReader, ShowProgress, IsProtected, Build)
            Me.Layers.Add(layer)
            ' The progress bar goes up once per layer, so the caller must set a maximum that
            ' allows for these steps.
            If ShowProgress Then goPublic.Progress.Value += 1
        Next

    End Sub


    Public Sub Save(ByVal BinWriter As System.IO.BinaryWriter, ByVal ShowProgress As Boolean)

        ' The language id is written first, and Open reads it back as the header.
        BinWriter.Write(GetLanguageID)

        BinWriter.Write(Me.mAnimated)
        BinWriter.Write(Me.mExpanded)
        BinWriter.Write(Me.mTag)
        BinWriter.Write(Me.mVisibleInProject)
        BinWriter.Write(Me.mUniqueId)

        BinWriter.Write(Me.mName)
        BinWriter.Write(Me.mNote)
        goPublic.WriteBytes(BinWriter, Me.mImageBytes)
        goPublic.WriteImageName(BinWriter, Me.mTreeImage)
        BinWriter.Write(Me.mVisible)
        BinWriter.Write(Me.mDetectable)

        '----

        Dim saveCount As Integer = 0
        For Each layer As cLayer In Me.Layers
            If layer.Copyright < 1 Then
                saveCount += 1
            End If
        Next
        BinWriter.Write(saveCount)

        For Each layer As cLayer In Me.Layers
            If layer.Copyright < 1 Then
                layer.Save(BinWriter, ShowProgress)
                If ShowProgress Then goPublic.Progress.Value += 1
            End If
        Next

    End Sub

#End Region

#Region "Prepare for Gpx export"

    Public Sub PrepareForGpx(ByRef Routes As ArrayList, ByRef Tracks As ArrayList, ByRef Waypoints As ArrayList, ByRef Areas As ArrayList, ByRef NotExportedCount As Integer)
        For Each layer As cLayer In Me.Layers
            If layer.Copyright < 1 Then layer.PrepareForGpx(Routes, Tracks, Waypoints, Areas, NotExportedCount)
        Next
    End Sub

#End Region

#Region "Export to Delimited Text"

    ''' <summary>
    ''' Each layer writes its own rows and gets the group's raw name, so its rows can carry the
    ''' group.
    ''' </summary>
    Public Sub ExportDelimitedText(ByVal StrWriter As System.IO.StreamWriter, ByVal Delimiter As String)
        For Each layer As cLayer In Me.Layers
            If layer.Copyright < 1 Then
                layer.ExportDelimitedText(StrWriter, Delimiter, Me.mName)
            End If
        Next
    End Sub

#End Region

#Region "Export to GPX"

    ''' <summary>
    ''' ErrorCount is ByRef and only incremented, never reset, so a caller can add up errors over
    ''' several groups.
    ''' </summary>
    Public Function ToGpx(ByRef ErrorCount As Integer) As DravaRex.gpx11.gpxType
        'first prepare for export
        Dim Routes As New ArrayList
        Dim Tracks As New ArrayList
        Dim Waypoints As New ArrayList
        Dim Areas As New ArrayList
        Dim TMP_NotExportedCount As Integer = 0
        ' The not-exported count from preparation stays local to this method and is not returned.
        PrepareForGpx(Routes, Tracks, Waypoints, Areas, TMP_NotExportedCount)

        Dim gpx As New DravaRex.gpx11.gpxType
        Dim rte As DravaRex.gpx11.rteType = Nothing
        Dim trk As DravaRex.gpx11.trkType = Nothing
        Dim trkSeg As DravaRex.gpx11.trksegType = Nothing
        Dim wpt As DravaRex.gpx11.wptType = Nothing


        gpx.creator = CStr(goPublic.Script.ProductName)
        gpx.version = "1.1"

        gpx.metadata = New DravaRex.gpx11.metadataType
        gpx.metadata.desc = GetLanguageValue(443, CStr(goPublic.Script.ProductName))
        gpx.metadata.time = Date.Now
        gpx.metadata.timeSpecified = True

        ' An array bound of 1 gives two slots, and only slot 0 is filled.
        gpx.metadata.link = New DravaRex.gpx11.linkType(1) {}

        Dim link As New DravaRex.gpx11.linkType
        link.text = CStr(goPublic.Script.ProductName)
        link.href = CStr(goPublic.Script.Website)
        gpx.metadata.link(0) = link

        ' VB array declarations take the upper bound, so each array has Count + 1 slots. Slots
        ' whose conversion returned Nothing stay Nothing, as does the last slot. With 2 routes
        ' where the second fails, rte holds one route, two Nothing slots, and ErrorCount rises by
        ' 1.
        gpx.rte = New DravaRex.gpx11.rteType(Routes.Count) {}
        gpx.trk = New DravaRex.gpx11.trkType(Tracks.Count) {}
        gpx.wpt = New DravaRex.gpx11.wptType(Waypoints.Count) {}

        'add routes
        Dim route As cRoute
        For i As Integer = 0 To Routes.Count - 1
            route = DirectCast(Routes.Item(i), cRoute)
            rte = route.ConvertToGpx
            If rte IsNot Nothing Then
                gpx.rte(i) = rte
            Else
                ErrorCount += 1
            End If
        Next


        'add waypoints
        Dim point As cPoint
        For i As Integer = 0 To Waypoints.Count - 1
            point = DirectCast(Waypoints.Item(i), cPoint)
            wpt = point.ConvertToGpx
            If wpt IsNot Nothing Then
                gpx.wpt(i) = wpt
            Else
                ErrorCount += 1
            End If
        Next

        'add tracks
        For i As Integer = 0 To Tracks.Count - 1
            Dim track As cTrack = DirectCast(Tracks.Item(i), cTrack)
            trk = track.ConvertToGpx
            If trk IsNot Nothing Then
                gpx.trk(i) = trk
            Else
                ErrorCount += 1
            End If
        Next
        'dodatek: se izveze tudi Polygon - so v cArea
        If Areas.Count > 0 Then
            gpx.extensions = New DravaRex.gpx11.extensionsType
            ' Here the array is sized exactly, with index 0 to Areas.Count - 1, and areas go into
            ' extensions as XML from ToXml.
            ReDim gpx.extensions.Any(Areas.Count - 1)

            Dim area As cArea = Nothing
            For i As Integer = 0 To Areas.Count - 1
                area = DirectCast(Areas.Item(i), cArea)
                gpx.extensions.Any(i) = area.ToXml
            Next
        End If

        Return gpx
    End Function

#End Region

#Region "Properties"

    <Browsable(False)> Property Animated() As Boolean
        Get
            Return Me.mAnimated
        End Get
        Set(ByVal Value As Boolean)
            Me.mAnimated = Value
        End Set
    End Property

    <Browsable(False)> Property Copyright() As Integer
        Get
            Return Me.mCopyright
        End Get
        Set(ByVal Value As Integer)
            Me.mCopyright = Value
        End Set
    End Property

    <Browsable(False)> Property Expanded() As Boolean
        Get
            Return Me.mExpanded
        End Get
        Set(ByVal Value As Boolean)
            Me.mExpanded = Value
        End Set
    End Property

    <Browsable(False)> Property Tag() As String
        Get
            Return Me.mTag
        End Get
        Set(ByVal Value As String)
            Me.mTag = Value
        End Set
    End Property

    <Browsable(False)> Property Selected() As Boolean
        Get
            Return Me.mSelected
        End Get
        Set(ByVal Value As Boolean)
            Me.mSelected = Value
        End Set
    End Property

    <Browsable(False)> Property VisibleInProject() As Boolean
        Get
            Return Me.mVisibleInProject
        End Get
        Set(ByVal Value As Boolean)
            Me.mVisibleInProject = Value
        End Set
    End Property

    <Browsable(False)> Property UniqueId() As String
        Get
            Return Me.mUniqueId
        End Get
        Set(ByVal Value As String)
            Me.mUniqueId = Value
        End Set
    End Property

    <Browsable(False)> Property AppGroupPrint() As Boolean
        Get
            Return Me.mAppGroupPrint
        End Get
        Set(ByVal Value As Boolean)
            Me.mAppGroupPrint = Value
        End Set
    End Property

    <Browsable(False)>
    Public ReadOnly Property TotalDistance As Double
        Get
            Dim total As Double = 0
            For Each layer As cLayer In Me.Layers
                total += layer.TotalDistance
            Next
            Return total
        End Get
    End Property

    '-------------------------------------------------------------------------

    <LocalCategory(146, "A."), LocalDisplayName(147, "01."), LocalDescription(148), LocalDefaultValue(145), System.ComponentModel.Browsable(True), System.ComponentModel.ReadOnly(False), System.ComponentModel.Bindable(False), System.ComponentModel.DesignOnly(False)> Property Name() As String
        Get
            If Me.mCopyright > 0 Then
                Return ("*" & Me.mName)
            Else
                Return Me.mName
            End If
        End Get
        Set(ByVal Value As String)
            If Me.mCopyright > 0 Then Exit Property
            Me.mName = Value
            If Not Me.ProjectNode Is Nothing Then Me.ProjectNode.Text = Me.mName
        End Set
    End Property

    <LocalCategory(146, "A."), LocalDisplayName(149, "02."), LocalDescription(150), System.ComponentModel.Browsable(True), System.ComponentModel.DefaultValue(""), System.ComponentModel.ReadOnly(False), System.ComponentModel.Bindable(False), System.ComponentModel.DesignOnly(False), System.ComponentModel.Editor("Zennoza.NoteEditor", GetType(System.Drawing.Design.UITypeEditor))> Property Note() As String
        Get
            Return Me.mNote
        End Get
        Set(ByVal Value As String)
            If Me.mCopyright > 0 Then Exit Property
            Me.mNote = Value
        End Set
    End Property

    <LocalCategory(146, "A."), LocalDisplayName(159, "03."), LocalDescription(160), System.ComponentModel.Browsable(True), System.ComponentModel.DefaultValue(GetType(Bitmap), "bitmap"), System.ComponentModel.ReadOnly(False), System.ComponentModel.Bindable(False), System.ComponentModel.DesignOnly(False), System.ComponentModel.TypeConverterAttribute("Zennoza.ImageExTypeConverter"), System.ComponentModel.Editor("Zennoza.ImageEditor", GetType(System.Drawing.Design.UITypeEditor))> Property TreeImage() As Image
        Get
            Return Me.mTreeImage
        End Get
        Set(ByVal Value As Image)
            If Me.mCopyright > 0 Then Exit Property

            Me.mTreeImage = Value

            If Me.mTreeImage IsNot Nothing Then
                ' The image's Tag is set to goPublic.ImagePropertyTag before the bytes are taken
                ' and the tree node is updated.
                Me.mTreeImage.Tag = goPublic.ImagePropertyTag
            End If

            ' The stored bytes come from goPublic.ImageBytes, not from Value. That must hold the
            ' bytes of the image being assigned, because Save writes mImageBytes.
            Me.mImageBytes = goPublic.ImageBytes 'save image as byte array

            If Not Me.ProjectNode Is Nothing Then
                Me.ProjectNode.Image = Me.mTreeImage
            End If
        End Set
    End Property

    <LocalCategory(151, "B."), LocalDisplayName(152, "04."), LocalDescription(153), System.ComponentModel.Browsable(True), System.ComponentModel.TypeConverterAttribute(GetType(YesNoTypeConverter)), System.ComponentModel.DefaultValue(True), System.ComponentModel.ReadOnly(False), System.ComponentModel.Bindable(False), System.ComponentModel.DesignOnly(False)> Property Visible() As Boolean
        Get
            Return Me.mVisible
        End Get
        Set(ByVal Value As Boolean)
            Me.mVisible = Value
            If Not Me.ProjectNode Is Nothing Then
                ' The flag is raised only while the node's Checked state changes and is cleared
                ' right after, so code that reads it during that change can tell the change came
                ' from this setter.
                goPublic.SuppressAfterCheckEvent = True
                Me.ProjectNode.Checked = Value
                goPublic.SuppressAfterCheckEvent = False
            End If
        End Set
    End Property

    <LocalCategory(151, "B."), LocalDisplayName(156, "05."), LocalDescription(157), System.ComponentModel.Browsable(True), System.ComponentModel.TypeConverterAttribute(GetType(YesNoTypeConverter)), System.ComponentModel.DefaultValue(True), System.ComponentModel.ReadOnly(False), System.ComponentModel.Bindable(False), System.ComponentModel.DesignOnly(False)> Property Detectable() As Boolean
        Get
            If Me.mCopyright > 0 Then Return False
            Return Me.mDetectable
        End Get
        Set(ByVal Value As Boolean)
            If Me.mCopyright > 0 Then Exit Property
            Me.mDetectable = Value
        End Set
    End Property

#End Region

    ' The first value a saved group writes: the language of the program that saved it.
    Private Function GetLanguageID() As String
        Return goPublic.Settings.Language
    End Function
End Class
