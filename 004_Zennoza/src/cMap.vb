Imports System.IO
Imports Crownwood.DotNetMagic2005.Controls
Imports DravaRex
Imports System.Xml.XPath

''' <summary>
''' DefaultProperty and the Browsable(False) attributes below only affect how a PropertyGrid or
''' designer presents instances; they do not change runtime behaviour.
''' </summary>
<System.ComponentModel.DefaultProperty("Visible")> _
Public MustInherit Class cMap
    Implements IComparable
    Public Structure sMapMenu
        Public Name As String
        Public Key As String
    End Structure
    ''' <summary>
    ''' Set by ReadQPFile from the activation store: True when the lookup for this map's key returns
    ''' any non-empty text.
    ''' </summary>
    Public Activated As Boolean = False
    Public Subscription As cSubscription = Nothing
    Public Name As String = ""
    Public Note As String = ""
    Public Build As String = ""
    Public ZipPass As String = ""
    Public EncPass As String = ""
    Public QPFilePath As String = ""
    Public HeaderFile As String = ""
    Public DataFolder As String = ""
    Public Key As String = ""
    Public MustBeAlone As Boolean = False
    Public ExportToMobile As Boolean = True            'If .Activated = True then this parameter is used for including or excluding the map at both legacy QuoMx export and new QuoMx.Process().
    Public CrdSysId As Integer = 0
    ''' <summary>
    ''' Coordinate system ids read from every SuppCrdSysId element; ReadQPFile appends to this list
    ''' and never clears it.
    ''' </summary>
    Public SuppCrdSysId As ArrayList = Nothing
    ''' <summary>
    ''' Ordered sMapMenu entries forming the menu path; both SortName and FullName walk it in
    ''' insertion order.
    ''' </summary>
    Public MenuStruct As ArrayList = Nothing
    ''' <summary>
    ''' Nothing for a map read by ReadQPFile; set to the owning map for each cQuoMap created in its
    ''' child loop.
    ''' </summary>
    Public ParentMap As cMap = Nothing
    Public ChildMapsMultiZoom As Boolean = False
    Public MarkChildMapsOnMiniMap As Boolean = False
    Public SortChildMapsByZoomFactor As Boolean = False
    Public DefaultChildMapKey As String = ""
    ''' <summary>
    ''' Filled with cQuoMap instances by ReadQPFile; these children are not added to the global Maps
    ''' list there.
    ''' </summary>
    Public ChildMaps As ArrayList = Nothing
    Public QmxtMapSetId As String = ""              'MapId part of QuoMx 3.0 mapset. This information is saved in qpfile
    Public QmxtMapSetFolder As String = ""              'MapFolder part of QuoMx 3.0 mapset. This information is saved in qpfile
    Public MXMobileMapFolder As String = ""
    Public ZoomMinQP As Double = 0 'Default nothing
    Public ZoomMaxQP As Double = 0 'Default nothing
    Public MapsMenuSortId1 As String = ""
    Public MapsMenuSortId2 As String = ""
    Public LicenseKey As String = ""
    Public LicenseAlwaysOnMap As Boolean = False
    Public IncludesLicenseFile As Boolean = False
    Public LicenseImage As Image = Nothing
    Public Version As String = ""
    Protected LastError As Exception = Nothing
    '*** PROTECTED VARIABLES ***
    Protected mMapLegendPath As String = ""
    '** MAP PROPERTIES ***
    Protected mMapHasValidTilesForDrawing As Boolean = False
    Protected mVisible As Boolean = True
    Protected mForceZoomIn As Boolean = True
    Protected mForceZoomOut As Boolean = False
    Protected mUseInPicture As Boolean = False
    Protected mHasMiniMap As Boolean = False
    Protected mOpacity As Single = 1.0 '0..1  (0=no effect, 1=full effect)
    Protected mDrawTiles As Boolean = True
    Protected mDrawLabels As Boolean = False
    Protected mOfflineMode As Boolean = False
    Protected attr As System.Drawing.Imaging.ImageAttributes
    Public MustOverride Sub LoadTilesInfoFile()                             'NEW SUB
    Public MustOverride Sub PopulateMapTiles(ByVal MapNode As Node)         'NEW SUB

    Public MustOverride Sub DrawCrossInMapTileCenter(ByVal MapKey As String, ByVal mtIndx As Integer) 'NEW SUB
    Public MustOverride Sub CenterMapTile(ByVal MapKey As String, ByVal mtIndx As Integer)
    Public MustOverride Function Load() As Boolean
    Public MustOverride Function Unload() As Boolean
    Public MustOverride Function GetCopyright(ByRef MapSource As String, ByRef cImage As Image) As Boolean   'MODIFIED TO SUPPORT MyMap
    Public MustOverride Function GetNavigator(ByRef X1 As Double, ByRef Y1 As Double, ByRef X2 As Double, ByRef Y2 As Double) As Image
    Public MustOverride Function DrawMap(ByVal Source As String, _
                                         ByVal ZoomFactor As Double, _
                                         ByVal X1 As Double, _
                                         ByVal Y1 As Double, _
                                         ByVal X2 As Double, _
                                         ByVal Y2 As Double, _
                                         ByVal Xpix As Integer, _
                                         ByVal Ypix As Integer, _
                                         ByVal g As Graphics, _
                                         Optional ByVal OverrideForceZoom As Boolean = False, _
                                         Optional ByVal UseTileBuffer As Boolean = True, _
                                         Optional ByVal IgnoreEscapeKey As Boolean = False, _
                                         Optional ByRef DrawnTilesCount As Integer = 0) As Boolean
    Public MustOverride Sub DrawMapTilesAreas(ByVal g As Graphics)         'NEW SUB
    Public MustOverride Sub DrawMapTilesLabels(ByVal g As Graphics)        'NEW SUB
    Public MustOverride Function GetMapTileQmsPath(ByVal TileIndex As Integer) As String 'Returns "" if TileIndex not found
    Public MustOverride Function GetMapQmsPaths() As ArrayList
    <System.ComponentModel.Browsable(False)> _
    Public MustOverride ReadOnly Property Xc() As Double
    <System.ComponentModel.Browsable(False)> _
    Public MustOverride ReadOnly Property Yc() As Double
    <System.ComponentModel.Browsable(False)> _
    Public MustOverride ReadOnly Property ZoomFactor() As Double
    Public MustOverride Property Visible() As Boolean
    Public MustOverride Property ForceZoomIn() As Boolean
    Public MustOverride Property ForceZoomOut() As Boolean
    Public MustOverride Property Opacity() As Integer
    Public MustOverride Property UseInPicture() As Boolean
    Public MustOverride ReadOnly Property MapHasTiles() As Boolean
    Public MustOverride Property DrawTiles() As Boolean
    Public MustOverride Property DrawLabels() As Boolean
    Public MustOverride Property OfflineMode() As Boolean

    ''' <summary>
    ''' Allocates the three lists so ReadQPFile can append to them and SortName or FullName can
    ''' iterate them without first creating them.
    ''' </summary>
    Public Sub New()
        SuppCrdSysId = New ArrayList
        MenuStruct = New ArrayList
        ChildMaps = New ArrayList
        ParentMap = Nothing
        ZoomMinQP = 0
        ZoomMaxQP = 0
        MapsMenuSortId1 = ""
        MapsMenuSortId2 = ""
        LicenseKey = ""
        LicenseAlwaysOnMap = False
        IncludesLicenseFile = False
        LicenseImage = Nothing
    End Sub

    ''' <summary>
    ''' Default for maps without header files; subclasses override to return their own.
    ''' </summary>
    Public Overridable Function GetMapHeaderFiles() As ArrayList
        Return New ArrayList
    End Function
    ''' <summary>
    ''' Base default returns an empty key for any index; subclasses that have tiles override it.
    ''' </summary>
    Public Overridable Function GetMapTileKey(ByVal TileIndex As Integer) As String
        Return ""
    End Function
    Public Overridable Function GetMapTileKeys() As ArrayList
        Return New ArrayList
    End Function
    ''' <summary>
    ''' Must be called after Key-independent settings are available to the caller; the order inside
    ''' matters because activation, subscription and child maps all depend on values read earlier in
    ''' this method.
    ''' </summary>
    Public Overridable Sub ReadQPFile(ByVal QPFilePath As String, ByVal MapFolder As String, ByVal xpathDoc As XPathDocument, ByVal xmlNav As XPathNavigator)
        Me.QPFilePath = QPFilePath                         'NEW INSTRUCTION

        Dim xnList As XPathNodeIterator = Nothing
        Dim xnList2 As XPathNodeIterator = Nothing
        ' A structure, so each MenuStruct.Add stores a boxed copy; reusing cN across iterations
        ' does not make earlier entries change.
        Dim cN As cMap.sMapMenu

        ' A map read from its own file is treated as top level; only children created below get a
        ' parent.
        Me.ParentMap = Nothing

        If DebugMode Then
            WriteDebugLog("Map.ReadQPFile xmlNav.Select Qpass")
        End If

        Me.Version = ReadValueFromXml(xmlNav, "Version")
        ' The element name carries the language suffix, so with Settings.Language "EN" this reads
        ' "NameEN"; Note works the same way.
        Me.Name = ReadValueFromXml(xmlNav, "Name" & Settings.Language)    'NEW INSTRUCTION
        Me.Note = ReadValueFromXml(xmlNav, "Note" & Settings.Language)
        Me.Build = ReadValueFromXml(xmlNav, "Build")      'NEW INSTRUCTION
        Me.ZipPass = ReadValueFromXml(xmlNav, "ZipPass")  'NEW INSTRUCTION
        Me.EncPass = ReadValueFromXml(xmlNav, "EncPass")  'NEW INSTRUCTION
        Me.HeaderFile = ReadValueFromXml(xmlNav, "HeaderFile")        'NEW INSTRUCTION
        ' The "_MAP_" token in the stored folder is replaced by MapFolder, so a value "_MAP_\data"
        ' with MapFolder "C:\m" becomes "C:\m\data".
        Me.DataFolder = Replace(ReadValueFromXml(xmlNav, "DataFolder"), "_MAP_", MapFolder)          'NEW INSTRUCTION
        Me.Key = ReadValueFromXml(xmlNav, "Key")
        Me.MustBeAlone = ReadBooleanValueFromXml(xmlNav, "MustBeAlone", False)      'NEW INSTRUCTION

        Me.ExportToMobile = ReadBooleanValueFromXml(xmlNav, "ExportToMobile", True)
        '*NEW INSTRUCTIONS vvv
        Me.CrdSysId = Val(ReadValueFromXml(xmlNav, "CrdSysId"))
        Me.ChildMapsMultiZoom = ReadBooleanValueFromXml(xmlNav, "ChildMapsMultiZoom", False)
        Me.MarkChildMapsOnMiniMap = ReadBooleanValueFromXml(xmlNav, "MarkChildMapsOnMiniMap", False)
        Me.SortChildMapsByZoomFactor = ReadBooleanValueFromXml(xmlNav, "SortChildMapsByZoomFactor", False)
        Me.DefaultChildMapKey = ReadValueFromXml(xmlNav, "DefaultChildMapKey")

        '*NEW INSTRUCTIONS vvv
        Me.QmxtMapSetId = ReadValueFromXml(xmlNav, "MapId")
        ' The literals "None" and "NoMapSet" are normalised to an empty string, so later checks
        ' only need to test for "".
        If Me.QmxtMapSetId = "None" Or Me.QmxtMapSetId = "NoMapSet" Then Me.QmxtMapSetId = ""
        Me.QmxtMapSetFolder = ReadValueFromXml(xmlNav, "MapSetFolder")
        If Me.QmxtMapSetFolder = "None" Or Me.QmxtMapSetFolder = "NoMapSet" Then Me.QmxtMapSetFolder = ""
        Me.ZoomMinQP = ReadDoubleValueFromXml(xmlNav, "ZoomMinQP", 0)      'NEW INSTRUCTION
        Me.ZoomMaxQP = ReadDoubleValueFromXml(xmlNav, "ZoomMaxQP", 0)      'NEW INSTRUCTION
        Me.MapsMenuSortId1 = ReadValueFromXml(xmlNav, "MapsMenuSortId1")    'NEW INSTRUCTION
        Me.MapsMenuSortId2 = ReadValueFromXml(xmlNav, "MapsMenuSortId2")    'NEW INSTRUCTION
        If Me.MapsMenuSortId1 = "None" Or Me.MapsMenuSortId1 = "NoSortId" Then Me.MapsMenuSortId1 = ""
        If Me.MapsMenuSortId2 = "None" Or Me.MapsMenuSortId2 = "NoSortId" Then Me.MapsMenuSortId2 = ""
        Me.LicenseKey = ReadValueFromXml(xmlNav, "LicenseKey")  'NEW INSTRUCTION
        Me.LicenseAlwaysOnMap = ReadBooleanValueFromXml(xmlNav, "LicenseAlwaysOnMap", False)  'NEW INSTRUCTION
        Me.IncludesLicenseFile = ReadBooleanValueFromXml(xmlNav, "IncludesLicenseFile", False)  'NEW INSTRUCTION
        ' The image is decoded only when the flag is set; otherwise LicenseImage keeps its current
        ' value, which the constructor sets to Nothing.
        If Me.IncludesLicenseFile Then
            Dim sLicense As String = ReadValueFromXml(xmlNav, "LicenseImage")
            Me.LicenseImage = Base64ToImage(sLicense)     'NEW INSTRUCTION
        End If

        'Reading supported CrdSysId(s)
        If DebugMode Then
            WriteDebugLog("Map.ReadQPFile xmlNav.Select SuppCrdSysId")
        End If

        ' An XPath starting with "//" searches the whole document behind xmlNav, not only the
        ' nodes below its current position.
        xnList = xmlNav.Select("//SuppCrdSysId")
        If xnList.Count > 0 Then
            ' The iterator starts before its first node, so MoveNext must run before Current is
            ' read on each pass; the loop runs exactly Count times.
            For C As Integer = 1 To xnList.Count
                xnList.MoveNext()
                SuppCrdSysId.Add(CInt(Val(xnList.Current.Value)))
            Next
        End If

        If DebugMode Then
            WriteDebugLog("Map.ReadQPFile xmlNav.Select MapMenu")
        End If

        'Reading MapMenu
        cN = Nothing
        xnList = xmlNav.Select("//Menu/Part")
        If xnList.Count > 0 Then
            For C As Integer = 1 To xnList.Count
                xnList.MoveNext()
                xnList.Current.MoveToNextAttribute()
                cN.Name = Nothing
                ' Each Part contributes its Key attribute and the text of its child element whose
                ' name equals Settings.Language; if no child matches, Name stays Nothing, and if
                ' several match, the last one wins.
                cN.Key = xnList.Current.GetAttribute("Key", "")
                xnList2 = xnList.Current.SelectChildren(XPathNodeType.Element)
                For C2 As Integer = 1 To xnList2.Count
                    xnList2.MoveNext()
                    If xnList2.Current.Name = Settings.Language Then
                        cN.Name = xnList2.Current.Value
                    End If
                Next


                MenuStruct.Add(cN)
            Next
        End If
        If DebugMode Then
            WriteDebugLog("Map.ReadQPFile ReadActVal")
        End If
        'Reading map activation status
        If ReadActVal("Map_" & Key & "_Enabled") <> "" Then
            Me.Activated = True
        Else
            Me.Activated = False
        End If

        'Reading map subscription status
        Me.Subscription = ReadSubVal("MapKey_" & Key)

        If DebugMode Then
            WriteDebugLog("Map.ReadQPFile cMap init")
        End If

        'MAP PROPERTIES - Initialized but overridable by child class (GENERAL MAP PROPERTIES ARE IMPLEMENTED IN CLASS CMAP BUT EXTENDED PROPERTIES ARE RESET AT CHILD CLASS INSTANCE)
        Me.VisibleEx = True
        ' ForceZoomIn, ForceZoomOut and UseInPicture are MustOverride, so these assignments run
        ' the subclass implementations; they must come before the child loop, which copies them.
        Me.ForceZoomIn = True
        Me.ForceZoomOut = False
        Me.UseInPicture = False

        ' Only this map is registered here; its children are reachable only through ChildMaps.
        Maps.Add(Me)

        'Resursively reading the child maps:

        If DebugMode Then
            WriteDebugLog("Map.ReadQPFile xmlNav.Select Child maps")
        End If

        xnList = xmlNav.Select("//QuoMap")
        If xnList.Count > 0 Then
            For C As Integer = 1 To xnList.Count
                xnList.MoveNext()
                Dim xNav2 As XPathNavigator = xnList.Current.CreateNavigator
                ' Each child is built field by field from its QuoMap element rather than through
                ' ReadQPFile, so only name, passwords, header, folder, key and zoom range come
                ' from the child's own XML.
                Dim CH As New cQuoMap
                CH.ParentMap = Me
                CH.Name = ReadValueFromXml(xNav2, "Name" & Settings.Language)
                CH.ZipPass = ReadValueFromXml(xNav2, "ZipPass")
                CH.EncPass = ReadValueFromXml(xNav2, "EncPass")
                CH.HeaderFile = ReadValueFromXml(xNav2, "HeaderFile")
                CH.DataFolder = Replace(ReadValueFromXml(xNav2, "DataFolder"), "_MAP_", MapFolder)
                CH.Key = ReadValueFromXml(xNav2, "Key")
                '*NEW INSTRUCTIONS vvv
                CH.ZoomMinQP = ReadDoubleValueFromXml(xNav2, "ZoomMinQP", 0)
                CH.ZoomMaxQP = ReadDoubleValueFromXml(xNav2, "ZoomMaxQP", 0)
                'NOTE: In Zennoza art Map Activations are per ZoomSet and MUST depend from the ZOOM_SET_SELECTION.
                CH.Note = Me.Note
                CH.Build = Me.Build
                CH.MustBeAlone = Me.MustBeAlone
                CH.ExportToMobile = Me.ExportToMobile
                'ZoomSet Specific Data > must be read here since different ChildMaps can have different CrdSysId
                CH.CrdSysId = Me.CrdSysId
                CH.Activated = Me.Activated
                CH.Subscription = Me.Subscription
                CH.VisibleEx = Me.VisibleEx
                ' When child maps share multiple zoom levels, both force-zoom flags are cleared on
                ' the children; otherwise they mirror the parent's flags.
                If ChildMapsMultiZoom = True Then
                    CH.ForceZoomIn = False
                    CH.ForceZoomOut = False
                Else
                    CH.ForceZoomIn = Me.ForceZoomIn
                    CH.ForceZoomOut = Me.ForceZoomOut
                End If
                CH.UseInPicture = Me.UseInPicture
                'ZoomSet Specific Data > must be read here since different ChildMaps can have different CrdSysId - STOP
                ChildMaps.Add(CH)
            Next
        End If
        If DebugMode Then
            WriteDebugLog("Map.ReadQPFile END")
        End If
    End Sub
    ''' <summary>
    ''' Lets an ArrayList of maps be sorted with Sort; any argument that is not a cMap, Nothing
    ''' included, throws InvalidCastException.
    ''' </summary>
    Public Overloads Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        If Not TypeOf obj Is cMap Then Throw New InvalidCastException("The 'obj' argument is not a cMap object.")
        Return SortName.CompareTo(CType(obj, cMap).SortName)
    End Function
    ''' <summary>
    ''' With MapsMenuSortId1 "A", menu names "Roads" and "North", MapsMenuSortId2 "" and Name
    ''' "Alps", the key is "ARoadsNorthAlps" before the literal "zzVuote" is removed wherever it
    ''' appears.
    ''' </summary>
    Public Function SortName() As String
        Dim s As String = MapsMenuSortId1
        If MenuStruct IsNot Nothing Then
            For Each S1 As sMapMenu In MenuStruct
                s &= S1.Name
            Next
        End If
        s &= MapsMenuSortId2 & Name
        Return s.Replace("zzVuote", "")
    End Function
    ''' <summary>
    ''' Joins every menu name followed by Settings.PathSeparator, then the map name; with parts
    ''' "Europe" and "Italy", a separator "/" and Name "Alps" this gives "Europe/Italy/Alps".
    ''' </summary>
    Public Function FullName() As String
        Dim c As String = ""
        If MenuStruct IsNot Nothing Then
            For Each S As sMapMenu In MenuStruct
                c &= S.Name & Settings.PathSeparator
            Next
        End If
        c &= Me.Name
        Return c
    End Function
    Public Overrides Function ToString() As String
        Return Name
    End Function
    ''' <summary>
    ''' A non-overridable accessor for mVisible, letting ReadQPFile set and copy visibility without
    ''' calling the MustOverride Visible property.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public Property VisibleEx() As Boolean       'RENAMED
        Get
            Return mVisible
        End Get
        Set(ByVal Value As Boolean)
            mVisible = Value
        End Set
    End Property
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property MapLegendPath() As String
        Get
            ' Returns the stored path only when the file exists at the time of the call; a blank
            ' or missing path yields "".
            If File.Exists(mMapLegendPath) Then
                Return mMapLegendPath
            Else
                Return ""
            End If
        End Get
    End Property
    '*NEW PROPERTIES added to the Map class
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property HasMiniMap() As Boolean
        Get
            Return mHasMiniMap
        End Get
    End Property
    ''' <summary>
    ''' Read-only here; the flag is set only through the protected field, which subclasses are
    ''' expected to maintain.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property MapHasValidTilesForDrawing() As Boolean
        Get
            Return mMapHasValidTilesForDrawing
        End Get
    End Property
End Class
