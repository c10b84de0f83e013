' Loads and draws a tiled raster map whose tiles are listed in a binary header file and whose
' image parts are indexed in a second binary file. ReadQPFile reads the map description and any
' child maps from XML and registers the map. Load then reads both binary files, marks each tile
' activated or not, and decodes the embedded images. DrawMap walks the tile list, and for each
' visible part reads its bytes from the tile's data file and paints them with the opacity held in
' mImageAttributes. Load must run before drawing or any tile-based member, since those all read
' mMxmList.
Option Explicit On

Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.IO
Imports Crownwood.DotNetMagic2005.Controls

Public Class cMxRasterMap_v2 : Inherits cMap

#Region " Private vars"

    ''' <summary>
    ''' Full path of the tile header file, built in ReadQPFile as DataFolder plus HeaderFile.
    ''' </summary>
    Private mMxmFile As String
    ''' <summary>
    ''' Path of the part index file, derived from mMxmFile with the extension swapped.
    ''' </summary>
    Private mMxtFile As String
    ''' <summary>
    ''' Tile list read by LoadMXM; stays Nothing until Load and is set back to Nothing by Unload.
    ''' </summary>
    Private mMxmList As cMxmFile
    ''' <summary>
    ''' Part records that tiles point into by FirstIndex and PartCount.
    ''' </summary>
    Private mMxtList As cMxtFile
    ''' <summary>
    ''' Bounding box of all tiles, computed in LoadMXM; it drives the center properties and the
    ''' early intersection tests.
    ''' </summary>
    Private mVisibleTilesBorder As cBorder
    ''' <summary>
    ''' Border read from the XML BorderPoint values; GetNavigator reports it instead of the tile
    ''' bounds.
    ''' </summary>
    Private mCompleteBorder As cBorder
    ''' <summary>
    ''' Base64 text from the "Scale" XML value; Load decodes it into mCopyrightImage.
    ''' </summary>
    Private mCopyrightImageData As String
    Private mCopyrightImage As System.Drawing.Image
    Private mMiniMapData As String
    Private mMiniMapImage As System.Drawing.Image
    ''' <summary>
    ''' Rebuilt by SetImageAttributes whenever opacity changes; DrawMap passes it to every DrawImage
    ''' call.
    ''' </summary>
    Private mImageAttributes As Imaging.ImageAttributes

#End Region


#Region " Properties "

    ''' <summary>
    ''' Center of the tile bounding box, so it needs LoadMXM to have run first.
    ''' </summary>
    Public Overrides ReadOnly Property Xc() As Double
        Get
            Return mVisibleTilesBorder.CenterX
        End Get
    End Property
    Public Overrides ReadOnly Property Yc() As Double
        Get
            Return mVisibleTilesBorder.CenterY
        End Get
    End Property
    ''' <summary>
    ''' Midpoint of the configured zoom range, for example ZoomMinQP 2 and ZoomMaxQP 10 give 6.
    ''' </summary>
    Public Overrides ReadOnly Property ZoomFactor() As Double
        Get
            Return (ZoomMinQP + ZoomMaxQP) / 2
        End Get
    End Property


    <[ReadOnly](False), Bindable(False), DesignOnly(False), LocalDisplayName(106, "01."), TypeConverter(GetType(YesNoTypeConverter)), LocalCategory(151, "A."), DefaultValue(True), Browsable(True), LocalDescription(107)>
    Public Overrides Property Visible() As Boolean
        Get
            Return mVisible
        End Get
        Set(ByVal value As Boolean)
            mVisible = value
            ' The map's node in the explorer tree is looked up by Key; if no node exists, only the
            ' field changes.
            Dim cNode As Node = frmMain.fExplorer.treeMaps.GetNodeFromKey(Key)
            If Not (cNode Is Nothing) Then
                ' The flag is raised only while the check state is set, so this programmatic
                ' change is marked for the AfterCheck handling and cleared right after.
                SuppressAfterCheckEvent = True
                cNode.Checked = value
                SuppressAfterCheckEvent = False
            End If
        End Set
    End Property

    <Bindable(False), LocalDescription(1204), DesignOnly(False), [ReadOnly](False), LocalCategory(151, "A."), TypeConverter(GetType(YesNoTypeConverter)), LocalDisplayName(1203, "02."), Browsable(True), DefaultValue(True)>
    Public Overrides Property ForceZoomIn() As Boolean
        Get

            Return mForceZoomIn

        End Get
        Set(ByVal Value As Boolean)

            mForceZoomIn = Value

        End Set
    End Property


    <[ReadOnly](False), Browsable(True), DesignOnly(False), Bindable(False), LocalDescription(1206), LocalCategory(151, "A."), TypeConverter(GetType(YesNoTypeConverter)), DefaultValue(False), LocalDisplayName(1205, "03.")>
    Public Overrides Property ForceZoomOut() As Boolean
        Get
            Return mForceZoomOut
        End Get
        Set(ByVal Value As Boolean)
            mForceZoomOut = Value
        End Set
    End Property

    <[ReadOnly](False), Bindable(False), DesignOnly(False), Browsable(True), LocalDisplayName(1277, "04."), LocalCategory(151, "A."), LocalDescription(1278), DefaultValue(100)>
    Public Overrides Property Opacity() As Integer
        Get

            ' Stored as a fraction from 0 to 1 and shown as a percent, so 0.75 reads back as 75.
            Return mOpacity * 100

        End Get
        Set(ByVal Value As Integer)

            ' For example 150 becomes 1.5 and is clamped to 1, so the getter returns 100; -20 is
            ' clamped to 0.
            mOpacity = Convert.ToSingle(Value) / 100

            If mOpacity < 0 Then mOpacity = 0
            If mOpacity > 1 Then mOpacity = 1

            ' The attributes are rebuilt so the next draw uses the new opacity.
            SetImageAttributes()

        End Set
    End Property

    <[ReadOnly](False), Bindable(False), DesignOnly(False), Browsable(True), LocalCategory(115, "B."), TypeConverter(GetType(YesNoTypeConverter)), LocalDisplayName(110, "05."), DefaultValue(False), LocalDescription(111)>
    Public Overrides Property UseInPicture() As Boolean
        Get

            Return mUseInPicture

        End Get
        Set(ByVal Value As Boolean)

            mUseInPicture = Value

        End Set
    End Property


    <LocalDescription(1441), Browsable(True), DesignOnly(False), Bindable(False), [ReadOnly](True), LocalCategory(1439, "C."), TypeConverter(GetType(YesNoTypeConverter)), LocalDisplayName(1440, "06."), DefaultValue(False)>
    Public Overrides ReadOnly Property MapHasTiles() As Boolean
        Get
            ' Needs the tile list, so reading it before Load throws because mMxmList is still
            ' Nothing.
            Return mMxmList.Count > 0
        End Get
    End Property

    <DefaultValue(False), LocalDescription(1443), Browsable(True), TypeConverter(GetType(YesNoTypeConverter)), LocalCategory(1439, "C."), LocalDisplayName(1442, "07."), [ReadOnly](False), DesignOnly(False), Bindable(False)>
    Public Overrides Property DrawTiles() As Boolean
        Get
            ' With no tiles the flag always reads False, and the setter ignores changes, so an
            ' empty map can never draw tile areas.
            If mMxmList.Count > 0 Then
                Return mDrawTiles
            Else
                Return False
            End If
        End Get
        Set(ByVal Value As Boolean)
            If mMxmList.Count > 0 Then
                mDrawTiles = Value
            End If
        End Set
    End Property

    <[ReadOnly](False), Browsable(True), DesignOnly(False), Bindable(False), LocalDescription(1767), LocalCategory(1439, "C."), TypeConverter(GetType(YesNoTypeConverter)), DefaultValue(False), LocalDisplayName(1766, "08.")>
    Public Overrides Property DrawLabels() As Boolean
        Get
            ' Same rule as DrawTiles: labels are reported and settable only when at least one tile
            ' exists.
            If mMxmList.Count > 0 Then
                Return mDrawLabels
            Else
                Return False
            End If
        End Get
        Set(ByVal Value As Boolean)
            If mMxmList.Count > 0 Then
                mDrawLabels = Value
            End If
        End Set
    End Property

    <Browsable(False)>
    Public Overrides Property OfflineMode() As Boolean
    'do not use, map does not implement online map downloading'

#End Region

#Region " Public methods "

    Public Sub SetImageAttributes()

        ' A fresh object is built each call rather than changing the old one.
        mImageAttributes = New Imaging.ImageAttributes
        mImageAttributes.SetWrapMode(WrapMode.TileFlipXY)
        ' In a GDI+ color matrix the fourth row scales source alpha and the fifth row adds a
        ' constant; here the fourth row is all zeros and the fifth adds mOpacity, so every drawn
        ' pixel gets alpha equal to mOpacity whatever its source alpha, while RGB pass through
        ' unchanged.
        Dim cMatrix As New Imaging.ColorMatrix(New Single()() {
            New Single() {1, 0, 0, 0, 0},
            New Single() {0, 1, 0, 0, 0},
            New Single() {0, 0, 1, 0, 0},
            New Single(4) {},
            New Single() {0, 0, 0, mOpacity, 1}})
        mImageAttributes.SetColorMatrix(cMatrix)

    End Sub

    Public Overrides Sub ReadQPFile(ByVal QPFilePath As String, ByVal MapFolder As String, ByVal xpathDoc As System.Xml.XPath.XPathDocument, xmlNav As System.Xml.XPath.XPathNavigator)

        Dim xmlSIM As System.Xml.XPath.XPathNodeIterator = Nothing
        Dim xmlSim2 As System.Xml.XPath.XPathNodeIterator = Nothing

        ' ParentMap is cleared because this object is the top-level map; child maps created below
        ' point back to it.
        Me.QPFilePath = QPFilePath
        Me.ParentMap = Nothing

        Me.Name = ReadValueFromXml(xmlNav, "Name" & Settings.Language)                                  'Nazov mapy
        Me.Note = ReadValueFromXml(xmlNav, "Note" & Settings.Language)
        Me.Build = ReadValueFromXml(xmlNav, "Build")                                                    'Compilation Tool build (only for local reference, no functionality)
        Me.ZipPass = ReadValueFromXml(xmlNav, "ZipPass")                                                'Zip heslo
        Me.EncPass = ReadValueFromXml(xmlNav, "EncPass")                                                'Zip heslo
        Me.HeaderFile = ReadValueFromXml(xmlNav, "FileName")                                            'Nazov hlavickoveho suboru
        ' Every ".." in the stored data path is replaced by the map folder; HeaderFile is appended
        ' directly, so the path must end with a separator.
        Me.DataFolder = Replace(ReadValueFromXml(xmlNav, "DataPath"), "..", MapFolder)        'Nazov priecinka dat
        Me.mMxmFile = Me.DataFolder & Me.HeaderFile

        ' The mxt path is built from the lowercased mxm path, so "Area.MXM" yields "area.mxt". The
        ' legend path below replaces ".mxm" in any letter case.
        Me.mMxtFile = Me.mMxmFile.ToLower
        Me.mMxtFile = Me.mMxtFile.Replace(".mxm", ".mxt")

        ' Unlike the mxt path, this replacement is case-insensitive and keeps the original letter
        ' case of the rest of the path.
        Me.mMapLegendPath = Replace(Me.mMxmFile, ".mxm", ".leg", 1, -1, CompareMethod.Text)
        Me.Key = ReadValueFromXml(xmlNav, "Key")                      'Kod mapy'
        ' A map counts as activated when any non-empty activation value is stored under "Act" plus
        ' its key.
        Me.Activated = (ReadActVal("Act" & Me.Key) <> "")       'Ak je mapa aktivovana, ak ano, tak EXE vie citat aj prepocita'
        Me.Subscription = ReadSubVal("Sub" & Me.Key)            'Platnost predplateneho obdobia mapy (ak je 0, tak sa aktualizacie nesporistuju, ale aj tak sa dokoncia (za cenu aktualizacie) '
        Me.CrdSysId = Val(ReadValueFromXml(xmlNav, "CrdSysId"))              'ID suradnicoveho systemu

        ' Each GridSysId element adds one supported coordinate system id; Val turns non-numeric
        ' text into 0.
        xmlSIM = xmlNav.Select("GridSysId")
        If xmlSIM.Count > 0 Then
            For Y As Integer = 1 To xmlSIM.Count
                xmlSIM.MoveNext()
                SuppCrdSysId.Add(CInt(Val(xmlSIM.Current.Value)))
            Next
        End If

        Me.ZoomMinQP = ReadDoubleValueFromXml(xmlNav, "ZoomMinQP", 0)            'Horny limit zoom-u pri programovom nastaveni
        Me.ZoomMaxQP = ReadDoubleValueFromXml(xmlNav, "ZoomMaxQP", 0)            'Dolny limit zoom-u pri programovom nastaveni

        Me.mCopyrightImageData = ReadValueFromXml(xmlNav, "Scale")
        Me.mMiniMapData = ReadValueFromXml(xmlNav, "Logo")                                '64bit kodovany obrazok s logom mapy'

        Dim LMinX As Double
        Dim LMinY As Double
        Dim LMaxX As Double
        Dim LMaxY As Double
        LMinX = ReadDoubleValueFromXml(xmlNav, "BorderPointMinX", 0)             'X-ova suradnica od
        LMinY = ReadDoubleValueFromXml(xmlNav, "BorderPointMinY", 0)             'Y-ova suradnica od
        LMaxX = ReadDoubleValueFromXml(xmlNav, "BorderPointMaxX", 0)             'X-ova suradnica do
        LMaxY = ReadDoubleValueFromXml(xmlNav, "BorderPointMaxY", 0)             'Y-ova suradnica do
        Me.mCompleteBorder = New cBorder(LMinX, LMinY, LMaxX, LMaxY)

        ' VMapMenu is reused across iterations, so Name is reset each time; a menu with no child
        ' element named after the current language gets Nothing instead of the previous menu's
        ' name.
        Dim VMapMenu As sMapMenu
        xmlSIM = xmlNav.Select("Menu")
        If xmlSIM.Count > 0 Then
            For P As Integer = 1 To xmlSIM.Count
                xmlSIM.MoveNext()
                xmlSIM.Current.MoveToNextAttribute()
                VMapMenu.Name = Nothing
                VMapMenu.Key = xmlSIM.Current.GetAttribute("Key", "")
                ' Only element children are scanned, and each one whose tag equals the language
                ' code sets the name, so the last match wins.
                xmlSim2 = xmlSIM.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                For Z As Integer = 1 To xmlSim2.Count
                    xmlSim2.MoveNext()
                    If xmlSim2.Current.Name = Settings.Language Then
                        VMapMenu.Name = xmlSim2.Current.Value
                    End If
                Next
                ' VMapMenu is declared without New and its fields are assigned directly, so it is
                ' a structure and each Add stores the values as they stand at that point.
                MenuStruct.Add(VMapMenu)
            Next
        End If

        Me.MapsMenuSortId1 = ReadValueFromXml(xmlNav, "MapsMenuSortId1")
        Me.MapsMenuSortId2 = ReadValueFromXml(xmlNav, "MapsMenuSortId2")
        ' Only the two spellings "Missing" and "missing" are treated as absent and turned into an
        ' empty string.
        If MapsMenuSortId1 = "Missing" Or MapsMenuSortId1 = "missing" Then MapsMenuSortId1 = ""
        If MapsMenuSortId2 = "Missing" Or MapsMenuSortId2 = "missing" Then MapsMenuSortId2 = ""

        Me.QmxtMapSetId = ReadValueFromXml(xmlNav, "QmxtMapSetId")          'ID skupiny mapovych setov'
        If QmxtMapSetId = "Missing" Or QmxtMapSetId = "missing" Then QmxtMapSetId = ""
        Me.QmxtMapSetFolder = ReadValueFromXml(xmlNav, "QmxtMapSetFolder")           'Nazov priecinka setu
        If QmxtMapSetFolder = "Missing" Or QmxtMapSetFolder = "missing" Then QmxtMapSetFolder = ""
        Me.MustBeAlone = ReadBooleanValueFromXml(xmlNav, "MustBeAlone", False)
        Me.ExportToMobile = ReadBooleanValueFromXml(xmlNav, "ExportToMobile", True)
        Me.ChildMapsMultiZoom = ReadBooleanValueFromXml(xmlNav, "ChildMapsMultiZoom", False)
        Me.MarkChildMapsOnMiniMap = ReadBooleanValueFromXml(xmlNav, "MarkChildMapsOnMiniMap", False)
        Me.SortChildMapsByZoomFactor = ReadBooleanValueFromXml(xmlNav, "SortChildMapsByZoomFactor", False)
        Me.DefaultChildMapKey = ReadValueFromXml(xmlNav, "DefaultChildMapKey")
        Me.LicenseKey = ReadValueFromXml(xmlNav, "LicenseKey")
        Me.LicenseAlwaysOnMap = ReadBooleanValueFromXml(xmlNav, "LicenseAlwaysOnMap", False)
        Me.IncludesLicenseFile = ReadBooleanValueFromXml(xmlNav, "IncludesLicenseFile", False)

        ' Each SubMap element becomes a child map with its own name, passwords, header file, data
        ' folder, key and zoom range; the remaining settings are copied from this map as already
        ' read above.
        xmlSIM = xmlNav.Select("SubMap")
        If xmlSIM.Count > 0 Then
            For Z As Integer = 1 To xmlSIM.Count

                xmlSIM.MoveNext()

                Dim XMpNv As System.Xml.XPath.XPathNavigator = xmlSIM.Current.CreateNavigator()

                Dim ChildMap As New cQuoMap
                ChildMap.ParentMap = Me

                ChildMap.Name = ReadValueFromXml(XMpNv, "Name" & Settings.Language)
                ChildMap.ZipPass = ReadValueFromXml(XMpNv, "ZipPass")
                ChildMap.EncPass = ReadValueFromXml(XMpNv, "EncPass")
                ChildMap.HeaderFile = ReadValueFromXml(XMpNv, "FileName")
                ChildMap.DataFolder = Replace(ReadValueFromXml(XMpNv, "DataPath"), "..", MapFolder)
                ChildMap.Key = ReadValueFromXml(XMpNv, "Key")                      'Kod mapy'
                ChildMap.ZoomMinQP = ReadDoubleValueFromXml(XMpNv, "ZoomMinQP", 0)
                ChildMap.ZoomMaxQP = ReadDoubleValueFromXml(XMpNv, "ZoomMaxQP", 0)

                ChildMap.Note = Note
                ChildMap.Build = Build
                ChildMap.MustBeAlone = MustBeAlone
                ChildMap.ExportToMobile = ExportToMobile
                ChildMap.CrdSysId = CrdSysId                                                    'ID suradnicoveho systemu
                ChildMap.Activated = Activated                                                  'Ak je mapa aktivovana, aka no, tak EXE vie citat aj prepocita'
                ChildMap.Subscription = Subscription                                            'Platnost predplateneho obdobia mapy (ak je 0, tak sa aktualizacie nesporistuju, ale aj tak sa dokoncia (za cenu aktualizacie) '
                ChildMap.VisibleEx = VisibleEx

                ' With ChildMapsMultiZoom set, children never force zoom, so each shows only
                ' inside its own range; otherwise they copy this map's force flags.
                If ChildMapsMultiZoom Then
                    ChildMap.ForceZoomIn = False
                    ChildMap.ForceZoomOut = False
                Else
                    ChildMap.ForceZoomIn = ForceZoomIn
                    ChildMap.ForceZoomOut = ForceZoomOut
                End If

                ChildMap.UseInPicture = UseInPicture

                Me.ChildMaps.Add(ChildMap)

            Next
        End If

        ' The map registers itself only after all child maps are attached.
        Maps.Add(Me)

    End Sub

    Public Overrides Function Load() As Boolean

        ' The tile list is read before the part index; if either fails, Load returns False before
        ' activation or images are touched.
        If Not LoadMXM() Then Return False
        If Not LoadMXT() Then Return False

        mMapHasValidTilesForDrawing = mMxmList.Count > 0

        For Each mItem As cMxmTile In mMxmList
            ' Each tile's activation key is "Act", the map key, "_MTil_" and the tile file name,
            ' for example "ActK1_MTil_a.bmp"; DrawMap skips tiles left inactive.
            mItem.Activated = (ReadActVal("Act" & Me.Key & "_MTil_" & mItem.FileName) <> "")
        Next

        mCopyrightImage = Base64ToImage(mCopyrightImageData)
        mMiniMapImage = Base64ToImage(mMiniMapData)

        ' The minimap flag is set only when the Logo data decoded to an image.
        If Not mMiniMapImage Is Nothing Then mHasMiniMap = True

        ' Built here so DrawMap has attributes even if Opacity was never set.
        SetImageAttributes()

        Load = True

    End Function

    Public Overrides Sub LoadTilesInfoFile()
        'no need to load extra files for mxm maps'
    End Sub

    Private Function LoadMXM() As Boolean
        Try
            mMxmList = New cMxmFile(mMxmFile)

            ' The bounding box starts at the first tile and grows to cover every tile; for tiles
            ' (0,0,10,10) and (5,-2,20,8) it becomes (0,-2,20,10).
            If mMxmList.Count > 0 Then
                Dim cMinX As Double = mMxmList(0).MinX
                Dim cMinY As Double = mMxmList(0).MinY
                Dim cMaxX As Double = mMxmList(0).MaxX
                Dim cMaxY As Double = mMxmList(0).MaxY
                For Each cItem As cMxmTile In mMxmList
                    If cItem.MinX < cMinX Then cMinX = cItem.MinX
                    If cItem.MinY < cMinY Then cMinY = cItem.MinY
                    If cItem.MaxX > cMaxX Then cMaxX = cItem.MaxX
                    If cItem.MaxY > cMaxY Then cMaxY = cItem.MaxY
                Next
                mVisibleTilesBorder = New cBorder(cMinX, cMinY, cMaxX, cMaxY)
            Else
                ' An empty header gives a zero-size box at the origin.
                mVisibleTilesBorder = New cBorder(0, 0, 0, 0)
            End If

            Return True
        Catch ex As Exception
            LogError(Script.Name, Script.ProcHead, "Maps", "LoadMXM", "", "Nastala chyba pri nacitavani mapy v Maps procedure LoadMap:" & vbCrLf & mMxmFile, ex.Message, False)
            Return False
        End Try
    End Function

    Private Function LoadMXT() As Boolean
        Try
            mMxtList = New cMxtFile(mMxtFile)
            Return True
        Catch ex As Exception
            LogError(Script.Name, Script.ProcHead, "Maps", "LoadMXT", "", "Nastala chyba pri nacitavani mapy v Maps procedure LoadMap:" & vbCrLf & mMxtFile, ex.Message, False)
            Return False
        End Try
    End Function

    Public Overrides Function Unload() As Boolean
        ' The lists are cleared and dropped, so tile-based members need another Load before use.
        If Not mMxmList Is Nothing Then mMxmList.Clear()
        mMxmList = Nothing
        If Not mMxtList Is Nothing Then mMxtList.Clear()
        mMxtList = Nothing

        ' The result stays True unless disposing either image throws; each image has its own Try
        ' so one failure does not stop the other from being released.
        Unload = True

        Try
            If Not mCopyrightImage Is Nothing Then mCopyrightImage.Dispose()
            mCopyrightImage = Nothing
        Catch ex As Exception
            Unload = False
            mCopyrightImage = Nothing
            LogError(Script.Name, Script.ProcHead, "Maps", "UnLoad", "", "Chyba ukoncenia mapy v Maps v procedure UnLoad:", ex.Message, False)
        End Try

        Try
            If Not mMiniMapImage Is Nothing Then mMiniMapImage.Dispose()
            mMiniMapImage = Nothing
        Catch ex As Exception
            Unload = False
            mMiniMapImage = Nothing
            LogError(Script.Name, Script.ProcHead, "Maps", "UnLoad", "", "Chyba ukoncenia mapy v Maps v procedure UnLoad:", ex.Message, False)
        End Try

    End Function


    Public Overrides Function GetCopyright(ByRef MapSource As String, ByRef cImage As System.Drawing.Image) As Boolean

        Try
            MapSource = Note
            cImage = mCopyrightImage.Clone
            Return True
        Catch ex As Exception
            LogError(Script.Name, Script.ProcHead, "Maps", "GetCopyright", "", "Nastala chyba pri nacitavani informacii o pouzitom copyrighte mapy v MAps procedure  GetCopyright:", ex.Message, False)
            Return False
        End Try

    End Function

    Public Overrides Function GetNavigator(ByRef X1 As Double, ByRef Y1 As Double, ByRef X2 As Double, ByRef Y2 As Double) As System.Drawing.Image

        Try
            ' The border values are assigned before the clone, so the caller receives them even
            ' when the image is missing and Nothing is returned.
            X1 = mCompleteBorder.MinX : Y1 = mCompleteBorder.MinY
            X2 = mCompleteBorder.MaxX : Y2 = mCompleteBorder.MaxY
            Return mMiniMapImage.Clone
        Catch ex As Exception
            LogError(Script.Name, Script.ProcHead, "Maps", "GetNavigator", "", "Nastala chyba pri nacitavani informacii o polohe mapy(v procedure GetNavigator.", ex.Message, False)
            Return Nothing
        End Try

    End Function

    Public Overrides Function DrawMap(ByVal Source As String, ByVal ZoomFactor As Double, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal Xpix As Integer, ByVal Ypix As Integer, ByVal g As System.Drawing.Graphics, Optional ByVal OverrideForceZoom As Boolean = False, Optional ByVal UseTileBuffer As Boolean = True, Optional ByVal IgnoreEscapeKey As Boolean = False, Optional ByRef DrawnTilesCount As Integer = 0) As Boolean

        Dim Drawn As Boolean = False

        ' Drawing is skipped when hidden or when the zoom lies outside ZoomMinQP..ZoomMaxQP
        ' without the matching force flag; with range 2..10, zoom 12 draws only if ForceZoomOut is
        ' set.
        If Not Visible Then Return False
        If Not (((ZoomFactor >= ZoomMinQP Or ForceZoomIn) And (ZoomFactor <= ZoomMaxQP Or ForceZoomOut))) Then Return False

        Dim ScreenBorder As New cBorder(X1, Y1, X2, Y2)

        ' A quick rejection: if the view misses the whole tile area, no tile file is opened.
        If Not mVisibleTilesBorder.Intersects(ScreenBorder) Then Return False

        ' Horizontal scale is ZoomFactor, vertical scale is ZoomFactor divided by the screen's Y
        ' correction.
        Dim ZoomCorr As Object = ZoomFactor / MapScreen.ZoomCorrectionY
        ' Source "D" marks a pan, which changes when the picture box is refreshed below.
        Dim IsPan As Boolean = (Source = "D")

        For Each mTile As cMxmTile In mMxmList

            ' Inactive tiles and tiles outside the view are skipped before their data file is
            ' opened.
            If Not (mTile.Activated And mTile.Intersects(ScreenBorder)) Then Continue For

            ' The tile's data file stays open while all its parts are read, and is closed when the
            ' tile is done.
            Using cStream As FileStream = File.OpenRead(DataFolder & mTile.FileName)

            ' The part range is clamped to the index list; with FirstIndex 10, PartCount 5 and 12
            ' records, parts 10 to 11 are read. The Long arithmetic keeps the sum from overflowing
            ' Integer.
            Dim FirstMxtIndex As Integer = Math.Max(mTile.FirstIndex, 0) '1. Mxt Index
            Dim LastMxtIndex As Integer = CInt(Math.Min(CLng(mTile.FirstIndex) + mTile.PartCount - 1, CLng(mMxtList.Count) - 1))  'Posledny Mxt Index'
            For CrntMxtIndex As Integer = FirstMxtIndex To LastMxtIndex

                Dim cMxt As cMxtRecord = mMxtList.Item(CrntMxtIndex)

                If Not cMxt.Intersects(ScreenBorder) Then Continue For

                ' Parts with a negative offset or length, or whose byte range ends past the data
                ' file, are skipped rather than read.
                If cMxt.Offset < 0 Or cMxt.Length < 0 Then Continue For
                If CLng(cMxt.Offset) + CLng(cMxt.Length) > CLng(cStream.Length) Then Continue For

                Dim BMPreadArray() As Byte
                ReDim BMPreadArray(cMxt.Length)

                ' Each part is a separate encoded image stored at Offset in the tile's data file
                ' and decoded from these bytes.
                cStream.Seek(cMxt.Offset, SeekOrigin.Begin) 'Mxt Start
                cStream.Read(BMPreadArray, 0, cMxt.Length)

                Using MxtBitMap As Bitmap = ByteArrayToImage(BMPreadArray)


                ' World coordinates become pixels relative to the view's top-left corner; Y is
                ' measured down from the view's MaxY, because screen Y grows downward.
                Dim TilePointX As Single = CType((cMxt.MinX - ScreenBorder.MinX) / ZoomFactor, Single)
                Dim TilePointY As Single = CType((ScreenBorder.MaxY - cMxt.MaxY) / ZoomCorr, Single)
                ' One source pixel's worth of world size is added, so a part 256 units wide in a
                ' 256-pixel bitmap spans 257 units divided by zoom, and neighboring parts overlap
                ' slightly.
                Dim TileWidth As Single = CType((cMxt.Width + cMxt.Width / MxtBitMap.Width) / ZoomFactor, Single)
                Dim TileHeight As Single = CType((cMxt.Height + cMxt.Height / MxtBitMap.Height) / ZoomCorr, Single)

                ' The three points give the destination's upper-left, upper-right and lower-left
                ' corners, which DrawImage uses to place and scale the whole bitmap.
                Dim PointsRect() As PointF = {New PointF(TilePointX, TilePointY), New PointF(TilePointX + TileWidth, TilePointY), New PointF(TilePointX, TilePointY + TileHeight)}

                Dim TileRect As New Rectangle(0, 0, MxtBitMap.Width, MxtBitMap.Height)

                g.DrawImage(MxtBitMap, PointsRect, TileRect, GraphicsUnit.Pixel, mImageAttributes)
                End Using

                ' During a pan without smooth panning, the picture box is refreshed after every
                ' part so the image builds up visibly.
                If IsPan And Not MapScreen.SmoothPan Then frmMain.picMap.Refresh()

                ' The result is True when at least one part was drawn.
                Drawn = True

            Next
            End Using

        Next

        Return Drawn

    End Function

    ''' <summary>
    ''' Highlights every tile crossing the current view with a translucent red fill and black
    ''' outline; any exception ends the drawing silently.
    ''' </summary>
    Public Overrides Sub DrawMapTilesAreas(ByVal g As System.Drawing.Graphics)

        Try


            Dim VisibleScreenBorder As New cBorder(MapScreen.X1, MapScreen.Y1, MapScreen.X2, MapScreen.Y2)

            If Not mVisibleTilesBorder.Intersects(VisibleScreenBorder) Then Return

            Dim ZoomFactor As Double = MapScreen.ZoomFactor
            ' Same projection as DrawMap, but without the extra pixel, so these rectangles match
            ' the tile borders exactly.
            Dim ZoomCorr As Double = ZoomFactor / MapScreen.ZoomCorrectionY
            Dim VisibleTileAreas As New List(Of RectangleF)

            For Each mTile As cMxmTile In mMxmList
                If mTile.Intersects(VisibleScreenBorder) Then
                    Dim TilePointX As Single = CType((mTile.MinX - VisibleScreenBorder.MinX) / ZoomFactor, Single)
                    Dim TilePointY As Single = CType((VisibleScreenBorder.MaxY - mTile.MaxY) / ZoomCorr, Single)
                    Dim TileWidth As Single = CType(mTile.Width / ZoomFactor, Single)
                    Dim TileHeight As Single = CType(mTile.Height / ZoomCorr, Single)
                    VisibleTileAreas.Add(New RectangleF(TilePointX, TilePointY, TileWidth, TileHeight))
                End If
            Next

            ' Alpha 100 out of 255 keeps the map visible under the fill.
            Using BrushFill As New SolidBrush(Color.FromArgb(100, 255, 0, 0)), PenBorder As New Pen(Color.Black, 1)
            g.FillRectangles(BrushFill, VisibleTileAreas.ToArray)
            g.DrawRectangles(PenBorder, VisibleTileAreas.ToArray)
            End Using

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Writes each visible tile's file name, without folder or extension and in upper case,
    ''' centered on the tile, then darkens and outlines all visible tiles.
    ''' </summary>
    Public Overrides Sub DrawMapTilesLabels(ByVal g As System.Drawing.Graphics)

        Try


            Dim VisibleScreenBorder As New cBorder(MapScreen.X1, MapScreen.Y1, MapScreen.X2, MapScreen.Y2)

            If Not mVisibleTilesBorder.Intersects(VisibleScreenBorder) Then Return

            Dim ZoomFactor As Double = MapScreen.ZoomFactor
            Dim ZoomCorr As Double = ZoomFactor / MapScreen.ZoomCorrectionY
            Dim VisibleTileAreas As New List(Of RectangleF)

            For Each mTile As cMxmTile In mMxmList
                If mTile.Intersects(VisibleScreenBorder) Then
                    Dim TilePointX As Single = CType((mTile.MinX - VisibleScreenBorder.MinX) / ZoomFactor, Single)
                    Dim TilePointY As Single = CType((VisibleScreenBorder.MaxY - mTile.MaxY) / ZoomCorr, Single)
                    Dim TileWidth As Single = CType(mTile.Width / ZoomFactor, Single)
                    Dim TileHeight As Single = CType(mTile.Height / ZoomCorr, Single)

                    Using LabelFont As New Drawing.Font("bitstream vera sans", 10)
                    Dim TextSize As SizeF = g.MeasureString(System.IO.Path.GetFileNameWithoutExtension(mTile.FileName).ToUpper(), LabelFont)

                    ' When the name has a backslash, the text is measured again on the part after
                    ' it, so the size matches what is drawn below.
                    Dim LastSlashPos As Integer = mTile.FileName.LastIndexOf("\")
                    If LastSlashPos <> -1 Then
                        TextSize = g.MeasureString(System.IO.Path.GetFileNameWithoutExtension(mTile.FileName.Substring(LastSlashPos + 1)).ToUpper(), LabelFont)
                    End If

                    ' The label is centered: a tile at x 100 and 200 pixels wide with 60-pixel
                    ' text gives LabelX 170.
                    Dim LabelX As Single = (TileWidth / 2) + TilePointX - TextSize.Width / 2
                    Dim LabelY As Single = (TileHeight / 2) + TilePointY - TextSize.Height / 2

                    g.FillRectangle(Brushes.Yellow, LabelX, LabelY, TextSize.Width, TextSize.Height)
                    If Not LastSlashPos = -1 Then

                        ' The Single coordinates are converted to integers for Point, so the text
                        ' may sit up to half a pixel off its yellow background.
                        g.DrawString(System.IO.Path.GetFileNameWithoutExtension(mTile.FileName.Substring(LastSlashPos + 1)).ToUpper(), LabelFont, Brushes.Red, New Point(LabelX, LabelY))

                    Else

                        g.DrawString(System.IO.Path.GetFileNameWithoutExtension(mTile.FileName).ToUpper(), LabelFont, Brushes.Red, New Point(LabelX, LabelY))

                    End If

                    End Using

                    VisibleTileAreas.Add(New RectangleF(TilePointX, TilePointY, TileWidth, TileHeight))
                End If
            Next

            ' This fill is painted after the labels, so its translucent black also covers them.
            Using BrushFill As New SolidBrush(Color.FromArgb(100, 0, 0, 0)), PenBorder As New Pen(Color.Yellow, 2)
            g.FillRectangles(BrushFill, VisibleTileAreas.ToArray)
            g.DrawRectangles(PenBorder, VisibleTileAreas.ToArray)
            End Using

        Catch ex As Exception

        End Try

    End Sub


    Public Overrides Sub CenterMapTile(ByVal MapKey As String, ByVal mtIndx As Integer)

        ' Out-of-range indexes are ignored instead of throwing.
        If mtIndx < 0 Or mtIndx >= mMxmList.Count Then Exit Sub

        Dim cTile As cMxmTile = mMxmList.Item(mtIndx)

        ' The tile's center is passed in this map's coordinate system.
        CenterMap(CrdSysId, cTile.CenterX, cTile.CenterY, True)

    End Sub

    Public Overrides Sub DrawCrossInMapTileCenter(ByVal MapKey As String, ByVal mtIndx As Integer)

        If mtIndx < 0 Or mtIndx >= mMxmList.Count Then Exit Sub

        Dim cTile As cMxmTile = mMxmList.Item(mtIndx)

        DrawCross(CrdSysId, cTile.CenterX, cTile.CenterY)

    End Sub

    Public Overrides Sub PopulateMapTiles(ByVal MapNode As Crownwood.DotNetMagic2005.Controls.Node)

        If mMxmList Is Nothing Then Exit Sub
        ' The tile tree is shown only when the map has two or more tiles.
        If mMxmList.Count <= 1 Then Exit Sub

        Dim I As Integer = 0

        For Each cTile As cMxmTile In mMxmList

            Dim TileNode As New Node(System.IO.Path.GetFileNameWithoutExtension(cTile.FileName))

            ' Node keys use the tile's position in the list, not its file name as the activation
            ' key in Load does.
            TileNode.Key = Key & "_MTil_" & I.ToString
            TileNode.Tag = "MapTile"

            ' Inactive tiles are shown in red with a tooltip taken from the language table.
            If Not cTile.Activated Then
                TileNode.ForeColor = Color.Red
                TileNode.Tooltip = GetLanguageValue(1161, "", "", "", "", "", "", "")
            End If

            MapNode.Nodes.Add(TileNode)

            I += 1

        Next

    End Sub

    Public Overrides Function GetMapTileQmsPath(ByVal TileIndex As Integer) As String
        ' No range check here: an index outside the list throws from the list indexer.
        Dim Mxm As cMxmTile = mMxmList(TileIndex)
        Return DataFolder & Mxm.FileName
    End Function

    Public Overrides Function GetMapQmsPaths() As System.Collections.ArrayList
        Dim paths As New ArrayList
        For Each qms As cMxmTile In mMxmList
            Dim path As String = DataFolder & qms.FileName
            paths.Add(path)
        Next
        Return paths
    End Function

    ''' <summary>
    ''' Returns the QP file, the tile header and the part index, in that order.
    ''' </summary>
    Public Overrides Function GetMapHeaderFiles() As System.Collections.ArrayList
        Dim paths As New ArrayList
        paths.Add(Me.QPFilePath)
        paths.Add(mMxmFile)
        paths.Add(mMxtFile)
        Return paths
    End Function

    Public Overrides Function GetMapTileKey(ByVal TileIndex As Integer) As String
        Dim Mxm As cMxmTile = mMxmList(TileIndex)
        Return Mxm.FileName
    End Function

    Public Overrides Function GetMapTileKeys() As System.Collections.ArrayList
        Dim names As New ArrayList
        For Each qms As cMxmTile In mMxmList
            names.Add(qms.FileName)
        Next
        Return names
    End Function

#End Region

#Region " Private classes "

    ''' <summary>
    ''' Axis-aligned rectangle in map coordinates with MinX/MinY as one corner and MaxX/MaxY as the
    ''' opposite one.
    ''' </summary>
    Private Class cBorder
        Public MinX As Double
        Public MinY As Double
        Public MaxX As Double
        Public MaxY As Double

        Public ReadOnly Property CenterX() As Double
            Get
                Return (MaxX + MinX) / 2
            End Get
        End Property

        Public ReadOnly Property CenterY() As Double
            Get
                Return (MaxY + MinY) / 2
            End Get
        End Property

        Public ReadOnly Property Width() As Double
            Get
                Return MaxX - MinX
            End Get
        End Property

        Public ReadOnly Property Height() As Double
            Get
                Return MaxY - MinY
            End Get
        End Property

        Public Sub New(ByVal a As Double, ByVal b As Double, ByVal c As Double, ByVal d As Double)
            MinX = a
            MinY = b
            MaxX = c
            MaxY = d
        End Sub

        ''' <summary>
        ''' Edges count as touching, so (0,0,10,10) and (10,5,20,15) intersect at x 10.
        ''' </summary>
        Public Function Intersects(ByVal a As cBorder) As Boolean
            Return Not ((a.MaxX < MinX) Or (a.MinX > MaxX) Or (a.MaxY < MinY) Or (a.MinY > MaxY))
        End Function
        Public Function Contains(ByVal a As cBorder) As Boolean
            ' Inclusive on every side, so a rectangle contains itself.
            Return (a.MinX >= MinX) And (a.MaxX <= MaxX) And (a.MinY >= MinY) And (a.MaxY <= MaxY)
        End Function

    End Class

    Private Class cMxmFile : Inherits List(Of cMxmTile)

        Private InFile As String

        Public Sub New(ByVal iFile As String)
            InFile = iFile
            Load()
        End Sub

        ''' <summary>
        ''' Each record is 168 bytes: a 128-byte ASCII name padded with NUL, four little-endian
        ''' doubles for the bounds, then FirstIndex and PartCount as Int32. Reading stops exactly at
        ''' end of file, so a partial last record throws.
        ''' </summary>
        Private Sub Load()
            If Not IO.File.Exists(InFile) Then Throw New System.Exception(InFile & " was not found!")
            Using BinReadFile As New IO.BinaryReader(File.OpenRead(InFile))
            Do Until BinReadFile.BaseStream.Position = BinReadFile.BaseStream.Length
                Dim TileName As String = System.Text.Encoding.ASCII.GetString(BinReadFile.ReadBytes(128))
                ' The name must contain a NUL within its 128 bytes; without one, IndexOf returns
                ' -1 and Substring throws.
                TileName = TileName.Substring(0, TileName.IndexOf(System.Convert.ToChar(0)))
                Dim MinX As Double = BinReadFile.ReadDouble
                Dim MinY As Double = BinReadFile.ReadDouble
                Dim MaxX As Double = BinReadFile.ReadDouble
                Dim MaxY As Double = BinReadFile.ReadDouble
                Dim FirstIndex As Integer = BinReadFile.ReadInt32
                Dim PartCount As Integer = BinReadFile.ReadInt32
                Dim mTile As New cMxmTile(TileName, MinX, MinY, MaxX, MaxY, FirstIndex, PartCount)
                Me.Add(mTile)
            Loop
            End Using

        End Sub

    End Class

    ''' <summary>
    ''' One tile: its data file name relative to DataFolder, its bounds, and the range of part
    ''' records it owns in the index list.
    ''' </summary>
    Private Class cMxmTile : Inherits cBorder
        Public FileName As String
        Public FirstIndex As Integer
        Public PartCount As Integer
        ''' <summary>
        ''' Filled in by Load from the stored activation values; new tiles start inactive.
        ''' </summary>
        Public Activated As Boolean

        Public Sub New(ByVal a As String, ByVal b As Double, ByVal c As Double, ByVal d As Double, ByVal e As Double, ByVal f As Integer, ByVal g As Integer)
            MyBase.New(b, c, d, e)
            FileName = a
            FirstIndex = f
            PartCount = g
        End Sub

    End Class

    Private Class cMxtFile : Inherits List(Of cMxtRecord)

        Private InFile As String
        Public Sub New(ByVal iFile As String)
            InFile = iFile
            Load()
        End Sub
        ''' <summary>
        ''' Each record is 40 bytes: four doubles for the bounds, then the byte offset and length as
        ''' Int32; a missing file throws an exception with no message.
        ''' </summary>
        Private Sub Load()
            If Not IO.File.Exists(InFile) Then Throw New System.Exception()
            Using BinReadFile As New IO.BinaryReader(File.OpenRead(InFile))
            Do Until BinReadFile.BaseStream.Position = BinReadFile.BaseStream.Length
                Dim MinX As Double = BinReadFile.ReadDouble
                Dim MinY As Double = BinReadFile.ReadDouble
                Dim MaxX As Double = BinReadFile.ReadDouble
                Dim MaxY As Double = BinReadFile.ReadDouble
                Dim Offset As Integer = BinReadFile.ReadInt32
                Dim Length As Integer = BinReadFile.ReadInt32
                Dim mMxt As New cMxtRecord(MinX, MinY, MaxX, MaxY, Offset, Length)
                Me.Add(mMxt)
            Loop
            End Using

        End Sub
    End Class

    ''' <summary>
    ''' One image part: its world bounds and the byte range in its tile's data file that holds the
    ''' encoded image.
    ''' </summary>
    Private Class cMxtRecord : Inherits cBorder
        Public Offset As Integer
        Public Length As Integer

        Public Sub New(ByVal a As Double, ByVal b As Double, ByVal c As Double, ByVal d As Double, ByVal e As Integer, ByVal f As Integer)
            MyBase.New(a, b, c, d)
            Offset = e
            Length = f
        End Sub

    End Class

#End Region
End Class
