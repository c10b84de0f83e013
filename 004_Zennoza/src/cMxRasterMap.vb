' Loads an encrypted, compressed raster map from a binary header file and an XML tile index, and
' draws its tiles onto the map screen with opacity and an optional transparent colour. Load reads
' the header (LoadMXM) and then the tile index (LoadMXT), which builds cMxRasterMapTile objects
' that each hold cMxRasterMapSubTile entries; the image bytes of each subtile sit at a fixed
' offset in a per-tile data file. On each redraw DrawMap filters by visibility, zoom and overlap.
' It then calls Update on every activated tile, which opens or closes that tile's data file and
' loads or drops subtile bitmaps depending on whether they overlap the view, and then draws what
' is loaded. Subtiles that ran out of memory are drawn in a later deferred pass, which frees some
' loaded rasters and reads each remaining image only for the length of its draw. The map keeps
' lists of the loaded subtiles and bitmaps so that an opacity change can rewrite their palettes in
' place.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Xml

Partial Public Class cMxRasterMap
    Inherits cMap

    ' File extensions of the map definition (header), data and overlay files, the folder of the data
    ' files under the map's data folder, and the XML names of the tiles and subtiles in the data file.
    Private Const _gsMapDefExt As String = ".mxm"
    Private Const _gsMapDataExt As String = ".mxt"
    Private Const _kmlOverlayFileExt As String = ".kml"
    Private Const _mapTileFolder As String = ""
    Private Const _MapTileNodeName As String = "Tile"
    Private Const _SubtileNodeName As String = "SubTile"
    Private Const _mapGroupID As String = "GroupID"
    Private Const _mapTileNodeLeft As String = "Left"
    Private Const _mapTileNodeBottom As String = "Bottom"
    Private Const _mapTileNodeRight As String = "Right"
    Private Const _mapTileNodeTop As String = "Top"
    Private Const _mapTileNodeMetersPerPixelX As String = "MetersPerPixelX"
    Private Const _mapTileNodeMetersPerPixelY As String = "MetersPerPixelY"
    Private Const _mapTileNodeRotationX As String = "RotationX"
    Private Const _mapTileNodeRotationY As String = "RotationY"
    Private Const _subtileNodeStreamPosition As String = "StreamPosition"
    Private Const _subtileNodeStreamLength As String = "StreamLength"
    ' The activation and subscription keys of a tile (type\map key\tile, root & map key\tile); as for
    ' every map (cMap), a tile is activated where a value is stored under its key.
    Private Const _gsMapTypeName As String = "MxRasterMap"
    Private Const _osMapRoot As String = "MxRasterMap_"
    Private Const _SubActivated As String = ""
    ''' <summary>
    ''' Also passed to LogError when a deferred subtile draw fails.
    ''' </summary>
    Private Const _osMapDataFolder As String = "MxRasterMap"

#Region "GeoSetter Map Definition Files"

    Private mCopyright As String
    ''' <summary>
    ''' The header bounds read into these fields are overwritten by CalculateBounds during LoadMXT,
    ''' so after Load they hold the union of the tile bounds.
    ''' </summary>
    Private mLeft As Double           'Map left bound
    Private mBottom As Double         'Map bottom bound
    Private mRight As Double          'Map right bound
    Private mTop As Double            'Map top bound
    ''' <summary>
    ''' Navigator corner coordinates from the header, handed back unchanged by GetNavigator together
    ''' with a copy of the navigator image.
    ''' </summary>
    Private mNavX1 As Double          'Navigator TLC X
    Private mNavY1 As Double          'Navigator TLC Y
    Private mNavX2 As Double          'Navigator BRC X
    Private mNavY2 As Double          'Navigator BRC Y

    ''' <summary>
    ''' mTransColour is meaningful only while mHasTransColour is True; ReadRaster then makes that
    ''' colour transparent in every subtile bitmap it reads.
    ''' </summary>
    Private mHasTransColour As Boolean
    Private mTransColour As Color

    ''' <summary>
    ''' Both images belong to the map: Unload disposes them, and GetCopyright and GetNavigator hand
    ''' out clones so callers can dispose their own copies.
    ''' </summary>
    Private mCopyrightImage As Image
    Private mNavigatorImage As Image

    ''' <summary>
    ''' Tiles in file order; the tree node keys built in PopulateMapTiles and the indexes passed to
    ''' CenterMapTile and DrawCrossInMapTileCenter are positions in this list.
    ''' </summary>
    Private mTiles As New List(Of cMxRasterMapTile)

#End Region

#Region "GeoSetter Map Data Files"

    ''' <summary>
    ''' Holds a Boolean; it is set True only when a subtile load runs out of memory, which makes
    ''' DrawMap run the deferred pass, and it is reset to False at the end of that pass.
    ''' </summary>
    Private mDrawDeferred As Object
    ''' <summary>
    ''' Parallel bookkeeping of what is in memory: LoadRaster adds a subtile and its bitmap
    ''' together, and UnloadRaster removes both before disposing, so neither list holds a disposed
    ''' bitmap. ApplyOpacity walks the image list, and the deferred pass trims the subtile list from
    ''' its end.
    ''' </summary>
    Private mLoadedSubTiles As New List(Of cMxRasterMapSubTile)
    Private mLoadedImages As New List(Of Bitmap)

#End Region

    ''' <summary>
    ''' mDrawDeferred starts False, so the first DrawMap runs no deferred pass.
    ''' </summary>
    Sub New()
        MyBase.New()
        mDrawDeferred = False
    End Sub

    ''' <summary>
    ''' Each p-prefixed property passes reads and writes straight through to the like-named member
    ''' (here DataFolder), so the logic below works on the same state the rest of the application
    ''' sees.
    ''' </summary>
    Private Property pDataFolder As String
        Get
            Return DataFolder
        End Get
        Set(value As String)
            DataFolder = value
        End Set
    End Property

    Private Property pBuild As String
        Get
            Return Build
        End Get
        Set(value As String)
            Build = value
        End Set
    End Property

    Private Property pHeaderFile As String
        Get
            Return HeaderFile
        End Get
        Set(value As String)
            HeaderFile = value
        End Set
    End Property

    ''' <summary>
    ''' Data file name made from the header file name by swapping the extension; for example,
    ''' Area.mxm gives Area.mxt.
    ''' </summary>
    Private Property gsDataFileString As String
        Get
            Return pHeaderFile.Replace(_gsMapDefExt, _gsMapDataExt)
        End Get
        Set(value As String)
        End Set
    End Property

    Private Property pEncPass As String
        Get
            Return EncPass
        End Get
        Set(value As String)
            EncPass = value
        End Set
    End Property

    Private Property pCrdSysId As Integer
        Get
            Return CrdSysId
        End Get
        Set(value As Integer)
            CrdSysId = value
        End Set
    End Property

    Private Property pSuppCrdSysId As System.Collections.ArrayList
        Get
            Return SuppCrdSysId
        End Get
        Set(value As System.Collections.ArrayList)
            SuppCrdSysId = value
        End Set
    End Property

    Private Property pDrawTiles As Boolean
        Get
            Return mDrawTiles
        End Get
        Set(value As Boolean)
            mDrawTiles = value
        End Set
    End Property

    Private Property pDrawLabels As Boolean
        Get
            Return mDrawLabels
        End Get
        Set(value As Boolean)
            mDrawLabels = value
        End Set
    End Property

    Private Property pVisible As Boolean
        Get
            Return mVisible
        End Get
        Set(value As Boolean)
            mVisible = value
        End Set
    End Property

    Private Property pUseInPicture As Boolean
        Get
            Return mUseInPicture
        End Get
        Set(value As Boolean)
            mUseInPicture = value
        End Set
    End Property

    Private Property pZoomMinQP As Double
        Get
            Return ZoomMinQP
        End Get
        Set(value As Double)
            ZoomMinQP = value
        End Set
    End Property

    Private Property pZoomMaxQP As Double
        Get
            Return ZoomMaxQP
        End Get
        Set(value As Double)
            ZoomMaxQP = value
        End Set
    End Property

    Private Property pForceZoomIn As Boolean
        Get
            Return mForceZoomIn
        End Get
        Set(value As Boolean)
            mForceZoomIn = value
        End Set
    End Property

    Private Property pForceZoomOut As Boolean
        Get
            Return mForceZoomOut
        End Get
        Set(value As Boolean)
            mForceZoomOut = value
        End Set
    End Property

    Private Property pOpacity As Single
        Get
            Return mOpacity
        End Get
        Set(value As Single)
            mOpacity = value
        End Set
    End Property

    Private Property pAttr As ImageAttributes
        Get
            Return attr
        End Get
        Set(value As ImageAttributes)
            attr = value
        End Set
    End Property

    Private Property pLastError As Exception
        Get
            Return LastError
        End Get
        Set(value As Exception)
            LastError = value
        End Set
    End Property

    ''' <summary>Load a map (or level) into ZENNOZA</summary>
    Public Overrides Function Load() As Boolean

        ' Cleared first so that the message logged after a failure belongs to this call.
        pLastError = Nothing

        'Note that BOTH files MUST exist on disk for the map to load

        'Read the map definition file using decryption and
        'extract the required information
        If Not LoadMXM() Then
            ' LoadMXM sets pLastError on every path that returns False, so its message is
            ' available here.
            goPublic.LogError(goPublic.Script.TypeName, goPublic.Script.CurrentMethod, "gsDataFileString", "", "", pLastError.Message, "", False)
            Return False
        End If

        'Read the map data file
        If Not LoadMXT() Then
            ' The header has to be read first, because CalculateBounds inside LoadMXT replaces the
            ' bounds that LoadMXM read.
            goPublic.LogError(goPublic.Script.TypeName, goPublic.Script.CurrentMethod, "gsDataFileString", "", "", pLastError.Message, "", False)
            Return False
        End If

        ' The overlay path is the data folder followed by the header name with a .kml extension;
        ' for example, Area.mxm gives Area.kml in that folder.
        mMapLegendPath = pDataFolder + HeaderFile.Replace(_gsMapDefExt, _kmlOverlayFileExt)

        ' Creates the ImageAttributes that every tile draw receives, so DrawMap depends on this
        ' call; the palette loop has nothing to change unless bitmaps are already loaded.
        ApplyOpacity()

        'Mark Map for update
        mMapHasValidTilesForDrawing = True
        Return True
    End Function

    Public Overrides Sub LoadTilesInfoFile()

        ' Re-reads only the data file's tile index. The tiles read are added to the existing
        ' mTiles list, and a failure is logged but not reported to the caller.
        If Not LoadMXT() Then
            goPublic.LogError(goPublic.Script.TypeName, goPublic.Script.CurrentMethod, "gsDataFileString", "", "", pLastError.Message, "", False)
        End If
    End Sub

    Public Overrides Sub PopulateMapTiles(ByVal MapNode As Crownwood.DotNetMagic2005.Controls.Node)

        ' No child nodes are added when there are no tiles or exactly one tile, so a single-tile
        ' map appears as a bare map node.
        If mTiles Is Nothing Then
            Return
        ElseIf mTiles.Count = 1 Then
            Return
        End If

        Dim tmpTile As cMxRasterMapTile
        Dim i As Integer = 0
        For Each tmpTile In mTiles

            Dim lMTSubNode As New Crownwood.DotNetMagic2005.Controls.Node(tmpTile.GetName)
            ' Keys run as map key\0, map key\1 and so on, in mTiles order, matching the indexes
            ' that CenterMapTile and DrawCrossInMapTileCenter take.
            lMTSubNode.Key = Key & "\" & i.ToString
            lMTSubNode.Tag = "MmTile"

            'Check whether the tile has been activated
            If tmpTile.IsActivated Then
                'This map tile is ok
            Else

                'This map tile is not available
                lMTSubNode.ForeColor = Color.Red
                ' Inactive tiles stay in the tree but are shown in red, with a localized tooltip
                ' looked up by text id 1161.
                lMTSubNode.Tooltip = goPublic.GetLanguageValue(1161, "", "", "", "", "", "", "")

            End If

            MapNode.Nodes.Add(lMTSubNode)
            i += 1

        Next
    End Sub

    Public Overrides Sub DrawCrossInMapTileCenter(ByVal MapKey As String, ByVal mtIndx As Integer)
        ' Any index outside 0 to Count-1 is ignored; the cross is placed at the tile centre in the
        ' coordinate system pCrdSysId.
        If mtIndx < 0 Or mtIndx >= mTiles.Count Then Return
        mTiles(mtIndx).DrawCross(pCrdSysId)
    End Sub

    ''' <summary>Centre selected map MapTile</summary>
    Public Overrides Sub CenterMapTile(ByVal MapKey As String, ByVal mtIndx As Integer)
        ' Same index check as DrawCrossInMapTileCenter; the view is moved to the tile's centre.
        If mtIndx < 0 Or mtIndx >= mTiles.Count Then Return
        mTiles(mtIndx).CenterMap(pCrdSysId)
    End Sub

    Private Function LoadMXM() As Boolean

        ' lSecureStream receives the decrypted bytes and lStream the unzipped header, which the
        ' BinaryReader then parses field by field.
        Dim lSecureStream As New MemoryStream
        Dim lStream As New MemoryStream

        Try
            ' Each stage has its own catch, so a wrong password, a damaged archive or an
            ' unexpected layout all end as False with pLastError set.
            goPublic.Security.DecryptStreamFromFile(pDataFolder + pHeaderFile, pEncPass, lSecureStream)
        Catch ex As Exception
            pLastError = ex
            Return False
        End Try

        Try
            goPublic.Zip.SevenZip.UnZip(lSecureStream, lStream)
        Catch ex As Exception
            pLastError = ex
            Return False
        End Try

        Dim lReader As New BinaryReader(lStream)

        Try

            'First read the version number
            pBuild = lReader.ReadString & lReader.ReadSingle.ToString
            Dim mapSubTypeName As String = lReader.ReadString
            mCopyright = lReader.ReadString
            lReader.ReadString()

            'Coordinate system and the supported coordinate systems
            pCrdSysId = lReader.ReadInt32
            ' A count comes before the supported system ids. Each id is appended to pSuppCrdSysId,
            ' which must already hold a list, and ids from an earlier load are not cleared.
            Dim suppCount As Integer = lReader.ReadInt32
            For i = 0 To suppCount - 1
                pSuppCrdSysId.Add(lReader.ReadInt32)
            Next

            'Map bounds and navigator bounds
            mLeft = lReader.ReadDouble
            mBottom = lReader.ReadDouble
            mRight = lReader.ReadDouble
            mTop = lReader.ReadDouble
            mNavX1 = lReader.ReadDouble
            mNavY1 = lReader.ReadDouble
            mNavX2 = lReader.ReadDouble
            mNavY2 = lReader.ReadDouble

            ' A colour follows only when the flag byte equals 1; with any other value no RGB bytes
            ' are present, and the next read is the first skipped Single. The stored colour is
            ' fully opaque.
            mHasTransColour = lReader.ReadByte = &H1
            If mHasTransColour Then
                Dim red As Byte = lReader.ReadByte
                Dim green As Byte = lReader.ReadByte
                Dim blue As Byte = lReader.ReadByte
                mTransColour = Color.FromArgb(&HFF, red, green, blue)
            End If

            'Next set of Single data is to do with brightness
            'and contrast (not used by QUO - but if such data exists then it gets read)
            lReader.ReadSingle()
            lReader.ReadSingle()

            'Copyright image
            Dim imageSize As Integer = lReader.ReadInt32
            ' Each image is stored as a 32-bit length followed by that many bytes; a length of
            ' zero or less means there is no image and no bytes to skip.
            If imageSize > 0 Then
                Dim imageBytes As Object = lReader.ReadBytes(imageSize)
                mCopyrightImage = goPublic.ByteArrayToImage(imageBytes)
            End If

            'Read the embedded navigator image
            imageSize = lReader.ReadInt32
            If imageSize > 0 Then
                Dim imageBytes As Object = lReader.ReadBytes(imageSize)
                mNavigatorImage = goPublic.ByteArrayToImage(imageBytes)
                ' A navigator image is what marks the map as having a mini map; without one,
                ' mNavigatorImage stays Nothing.
                Me.mHasMiniMap = True
            End If

            Return True

        Catch ex As Exception
            pLastError = ex
            Return False

        End Try

    End Function

    Private Function LoadMXT() As Boolean
        'Read the map data file into memory, decrypt and unzip it
        'and then read the tile definitions from the XML
        Dim lReadStream As MemoryStream = Nothing
        Dim lXMLStream As MemoryStream = Nothing

        Try
            ' The whole encrypted data file is read into memory at once; its path joins the data
            ' folder, the tile folder constant and the derived data file name directly.
            Dim lAllDataFromFile As Byte() = IO.File.ReadAllBytes(pDataFolder + _mapTileFolder + gsDataFileString)
            lReadStream = New MemoryStream(lAllDataFromFile)
            lXMLStream = New MemoryStream
        Catch ex As Exception
            LastError = ex
            Return False
        End Try

        Try
            ' lReadStream is used twice: first as the encrypted input here, then as the target of
            ' the unzip below, and that unzipped XML is what the reader parses.
            goPublic.Security.DecryptStreamFromMemory(lReadStream, pEncPass, lXMLStream)
        Catch ex As Exception
            LastError = ex
            Return False
        End Try

        Try
            goPublic.Zip.SevenZip.UnZip(lXMLStream, lReadStream)
        Catch ex As Exception
            LastError = ex
            Return False
        End Try

        'Now read the XML node by node
        Dim reader As XmlReader = XmlReader.Create(lReadStream)

        Dim tmpTile As cMxRasterMapTile = Nothing
        Dim TileRead As Boolean = False

        ' reader.Name matches "Tile" on both the start tag and the end tag, so TileRead toggles:
        ' the first sighting builds a tile from the attributes, and the second adds it to mTiles.
        ' A Tile element therefore needs an explicit end tag. SubTile elements are expected to be
        ' empty elements, since an end tag with that name would be read as another subtile with
        ' all values 0.
        While (reader.Read())

            If reader.Name = _MapTileNodeName Then
                If Not TileRead Then
                    TileRead = True

                    'Read a Map Tile
                    Dim tmpTileName As String = reader.GetAttribute(_MapTileNodeName)
                    Dim tileKey As String = reader.GetAttribute(_mapGroupID)
                    ' Coordinates are parsed with the invariant culture, so 1234.5 reads the same
                    ' on systems that use a comma as decimal separator; a missing attribute
                    ' converts to 0.
                    Dim Left As Double = Convert.ToDouble(reader.GetAttribute(_mapTileNodeLeft), Globalization.CultureInfo.InvariantCulture)
                    Dim Bottom As Double = Convert.ToDouble(reader.GetAttribute(_mapTileNodeBottom), Globalization.CultureInfo.InvariantCulture)
                    Dim Right As Double = Convert.ToDouble(reader.GetAttribute(_mapTileNodeRight), Globalization.CultureInfo.InvariantCulture)
                    Dim Top As Double = Convert.ToDouble(reader.GetAttribute(_mapTileNodeTop), Globalization.CultureInfo.InvariantCulture)
                    Dim MetersPerPixelX As Double = Convert.ToDouble(reader.GetAttribute(_mapTileNodeMetersPerPixelX), Globalization.CultureInfo.InvariantCulture)
                    Dim MetersPerPixelY As Double = Convert.ToDouble(reader.GetAttribute(_mapTileNodeMetersPerPixelY), Globalization.CultureInfo.InvariantCulture)
                    Dim RotationX As Double = Convert.ToDouble(reader.GetAttribute(_mapTileNodeRotationX), Globalization.CultureInfo.InvariantCulture)
                    Dim RotationY As Double = Convert.ToDouble(reader.GetAttribute(_mapTileNodeRotationY), Globalization.CultureInfo.InvariantCulture)

                    ' Only the last backslash-separated part of GroupID keys the activation
                    ' lookups; for example, Region\Sheet7 gives Sheet7, and a value with no
                    ' backslash is used whole.
                    Dim tmpar() As String = tileKey.Split("\"c)
                    Dim OSKEy As String = tmpar(tmpar.Length - 1)

                    Dim Activated As Boolean = False

                    ' For map key M and part Sheet7, the lookups use MxRasterMap\M\Sheet7 and
                    ' MxRasterMap_M\Sheet7, and either one alone marks the tile activated.
                    If Script.ReadActVal(_gsMapTypeName & "\" & Key & "\" & OSKEy) <> _SubActivated Then
                        Activated = True
                    End If

                    If Script.ReadSubVal(_osMapRoot & Key & "\" & OSKEy).IsValid() Then
                        Activated = True
                    End If

                    ' The tile is added to mTiles only when its end tag is reached, after its
                    ' subtiles have been attached.
                    tmpTile = New cMxRasterMapTile(tmpTileName, tileKey, Left, Bottom, Right, Top, MetersPerPixelX, MetersPerPixelY, RotationX, RotationY, Activated, Me)
                Else
                    'End of the Map Tile
                    TileRead = False
                    mTiles.Add(tmpTile)
                End If
            Else
                ' Subtiles are attached to the most recently started tile, so they must appear
                ' inside a Tile element.
                If (reader.Name = _SubtileNodeName) Then
                    'Read a SubTile
                    Dim tmpSubTileName As String = reader.GetAttribute(_MapTileNodeName)
                    Dim Left As Double = Convert.ToDouble(reader.GetAttribute(_mapTileNodeLeft), Globalization.CultureInfo.InvariantCulture)
                    Dim Bottom As Double = Convert.ToDouble(reader.GetAttribute(_mapTileNodeBottom), Globalization.CultureInfo.InvariantCulture)
                    Dim Right As Double = Convert.ToDouble(reader.GetAttribute(_mapTileNodeRight), Globalization.CultureInfo.InvariantCulture)
                    Dim Top As Double = Convert.ToDouble(reader.GetAttribute(_mapTileNodeTop), Globalization.CultureInfo.InvariantCulture)
                    ' Offset and length of the subtile's encrypted image inside the tile's data
                    ' file. Both are 32-bit integers, so an offset cannot go beyond 2,147,483,647.
                    Dim StreamPosition As Integer = Convert.ToInt32(reader.GetAttribute(_subtileNodeStreamPosition))
                    Dim StreamLength As Integer = Convert.ToInt32(reader.GetAttribute(_subtileNodeStreamLength))

                    Dim tmpSubTile As New cMxRasterMapSubTile(tmpSubTileName, Left, Bottom, Right, Top, StreamPosition, StreamLength, tmpTile)

                    tmpTile.Add(tmpSubTile)
                Else
                    'Not a Map Node so no need to do anything with it
                End If
            End If
        End While

        'Work out the bounds of the map from its tiles
        CalculateBounds()

        Return True

    End Function

    ''' <summary>
    ''' Replaces the header bounds with the union of the tile rectangles. The union is seeded from
    ''' the first tile rather than from zeros, so a map far from the origin is not stretched to
    ''' include it. For example, tiles spanning 0 to 100 and 50 to 200 in X give mLeft 0 and mRight
    ''' 200.
    ''' </summary>
    Private Sub CalculateBounds()
        'ZENNOZA displays and uses Map bounds when deciding whether a
        'map should be drawn, so the map bounds are worked out
        'from the bounds of its tiles.

        mTiles(0).GetBounds(mLeft, mBottom, mRight, mTop)

        For Each tmpTile As cMxRasterMapTile In mTiles

            Dim Left As Double = 0
            Dim Bottom As Double = 0
            Dim Right As Double = 0
            Dim Top As Double = 0

            tmpTile.GetBounds(Left, Bottom, Right, Top)

            If (Left < mLeft) Then
                mLeft = Left
            End If

            If (Bottom < mBottom) Then
                mBottom = Bottom
            End If

            If (Right > mRight) Then
                mRight = Right
            End If

            If (Top > mTop) Then
                mTop = Top
            End If
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds the shared ImageAttributes and writes the alpha into every palette entry of each
    ''' loaded bitmap; later loads get the same alpha in ReadRaster. FromArgb replaces the alpha
    ''' rather than scaling it, so repeated calls do not compound.
    ''' </summary>
    Private Sub ApplyOpacity()
        pAttr = New ImageAttributes
        ' TileFlipXY mirrors edge pixels when an image is scaled, which keeps faint seams from
        ' showing between neighbouring subtiles.
        pAttr.SetWrapMode(WrapMode.TileFlipXY)
        ' The conversion to Byte rounds: opacity 0.5 gives 127.5, which rounds to the even value
        ' 128.
        Dim alpha As Byte = 255 * pOpacity
        For Each bmp As Bitmap In mLoadedImages
            Dim palette As ColorPalette = bmp.Palette
            ' Entries 0 to 255 are rewritten, so each loaded bitmap is expected to be 8-bit
            ' indexed with a full 256-entry palette. Palette returns a copy, so the edited palette
            ' must be assigned back for the change to take effect.
            For i As Integer = 0 To 255
                palette.Entries(i) = Color.FromArgb(alpha, palette.Entries(i))
            Next
            bmp.Palette = palette
        Next
    End Sub

#Region "File Tile Load"

    ''' <summary>
    ''' Disposes every subtile raster through UnloadRaster, which also removes it from the loaded
    ''' lists; open data files are closed separately by FreeHandles.
    ''' </summary>
    Public Sub UnloadTiles()

        'Go through each tile and unload its sub-tiles
        Dim tile As cMxRasterMapTile
        For Each tile In mTiles
            For Each subTile As cMxRasterMapSubTile In tile
                subTile.UnloadRaster()
            Next
        Next

    End Sub

    ''' <summary>Release resourced used by this map</summary>
    Public Overrides Function Unload() As Boolean

        Try
            If mCopyrightImage IsNot Nothing Then
                ' The images owned by the map are disposed here. The tile files are closed
                ' below, before the tiles are dropped.
                mCopyrightImage.Dispose()
                mCopyrightImage = Nothing
            End If

            If mNavigatorImage IsNot Nothing Then
                mNavigatorImage.Dispose()
                mNavigatorImage = Nothing
            End If

            'Free up memory in the various draw subs
            UnloadTiles()
            FreeHandles()

            ' Cleared last, because UnloadTiles and FreeHandles find the rasters and open files
            ' through this list.
            mTiles.Clear()

            Return True

        Catch ex As Exception

            pLastError = ex

            goPublic.LogError(goPublic.Script.TypeName, goPublic.Script.CurrentMethod, "gsDataFileString", "", "", pLastError.Message, "", False)

            Return False

        End Try

    End Function

#End Region

    ''' <summary>Return a copyright string for this map</summary>
    Public Overrides Function GetCopyright(ByRef MapSource As String, ByRef cImage As System.Drawing.Image) As Boolean

        LastError = Nothing

        Try

            MapSource = mCopyright
            cImage = CType(mCopyrightImage.Clone, Image)
            Return True

        Catch ex As Exception

            LastError = ex

            goPublic.LogError(goPublic.Script.TypeName, goPublic.Script.CurrentMethod, "gsDataFileString", "", "", LastError.Message, "", False)

            Return False

        End Try

    End Function

    ''' <summary>Provide the Navigator Image Map.  This image will be used to draw the
    ''' navigator screen in the main form.</summary>
    Public Overrides Function GetNavigator(ByRef X1 As Double, ByRef Y1 As Double, ByRef X2 As Double, ByRef Y2 As Double) As System.Drawing.Image

        X1 = mNavX1
        Y1 = mNavY1
        X2 = mNavX2
        Y2 = mNavY2
        ' Returns a new copy that the caller owns; the navigator corners come back through the
        ' ByRef arguments.
        Return CType(mNavigatorImage.Clone, Image)
    End Function

    ''' <summary>
    ''' Returns False when nothing of this map is drawn (hidden, zero opacity, outside the zoom
    ''' limits or outside the view), and True once the tiles have been updated and drawn. Update
    ''' must run before drawing, because it sets the in-view flags and loads the rasters that both
    ''' draw passes read.
    ''' </summary>
    Public Overrides Function DrawMap(ByVal Source As String, ByVal ZoomFactor As Double, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal Xpix As Integer, ByVal Ypix As Integer, ByVal g As System.Drawing.Graphics, Optional ByVal OverrideForceZoom As Boolean = False, Optional ByVal UseTileBuffer As Boolean = True, Optional ByVal IgnoreEscapeKey As Boolean = False, Optional ByRef DrawnTilesCount As Integer = 0) As Boolean

        'Make sure map is visible and has some opacity
        If pVisible = False Then
            Return False
        ElseIf pOpacity <= 0 Then
            Return False
        End If

        'Check map is within its zoom limits
        If (ZoomFactor < pZoomMinQP And Not pForceZoomIn) Then
            Return False
        ElseIf (ZoomFactor > pZoomMaxQP And Not pForceZoomOut) Then
            Return False
        End If

        ' ZoomFactor acts as map units per screen pixel, since DrawImage divides map distances by
        ' it. With pZoomMinQP 2, a factor of 1 draws only when pForceZoomIn is True. The Y factor
        ' is divided by the screen's ZoomCorrectionY.
        Dim ZoomFactorX As Double = ZoomFactor
        Dim ZoomFactorY As Double = ZoomFactor / goPublic.MapScreen.ZoomCorrectionY

        'Check if any part of the map is visible
        If mLeft > X2 Or mBottom > Y2 Or mRight < X1 Or mTop < Y1 Then
            ' Even with the map off screen, the tiles are updated so each one finds it is out of
            ' view, closes its data file and drops its subtile rasters.
            UpdateTiles(X1, Y1, X2, Y2, ZoomFactorX, ZoomFactorY, False)
            Return False
        End If

        'Update all tile sub-tile references with a new data
        'file handle if it has to be reloaded into memory
        UpdateTiles(X1, Y1, X2, Y2, ZoomFactorX, ZoomFactorY, True)

        'Initiate immediate draw to screen if the image/data is already available
        DrawVisibleTiles(Source, X1, Y1, X2, Y2, ZoomFactorX, ZoomFactorY, g)

        'Draw any required tiles still to be drawn which have not been drawn immediately.
        If (mDrawDeferred) Then
            DrawTilesDeffered(Source, X1, Y1, X2, Y2, ZoomFactorX, ZoomFactorY, g)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Tiles that are not activated are skipped, so they never open a data file or load rasters,
    ''' and DrawVisibleTiles skips them as well.
    ''' </summary>
    Private Sub UpdateTiles(ByVal left As Double, ByVal bottom As Double, ByVal right As Double, ByVal top As Double,
                             ByVal zoomFactorX As Double, ByVal zoomFactorY As Double, ByVal forDrawing As Boolean)
        'Update all tiles required to draw out map.
        For Each tile As cMxRasterMapTile In mTiles
            If Not tile.IsActivated Then Continue For
            tile.Update(left, bottom, right, top, zoomFactorX, zoomFactorY, pEncPass, pDataFolder)
        Next
    End Sub

    ''' <summary>
    ''' Draws whatever each activated tile already has in memory; a subtile without a raster is
    ''' flagged for the deferred pass instead.
    ''' </summary>
    Private Sub DrawVisibleTiles(ByVal Source As String, ByVal left As Double, ByVal bottom As Double, ByVal right As Double, ByVal top As Double,
              ByVal zoomFactorX As Double, ByVal zoomFactorY As Double, ByRef g As System.Drawing.Graphics)
        'Draw out majority of map.
        For Each tile As cMxRasterMapTile In mTiles
            If Not tile.IsActivated Then Continue For
            tile.Draw(Source, left, bottom, right, top, zoomFactorX, zoomFactorY, pAttr, g)
        Next
    End Sub

    ''' <summary>
    ''' Frees rasters from the end of the loaded list to make room: five of them, or the number of
    ''' tiles when there are fewer than five, so 3 tiles free 3 and 12 tiles free 5. It then lets
    ''' each tile read and draw its deferred subtiles one at a time. Each UnloadRaster call removes
    ''' its subtile from mLoadedSubTiles, so every pass of the loop reaches a new last entry.
    ''' </summary>
    Private Sub DrawTilesDeffered(ByVal Source As String, ByVal left As Double, ByVal bottom As Double, ByVal right As Double, ByVal top As Double,
                                   ByVal zoomFactorX As Double, ByVal zoomFactorY As Double, ByRef g As System.Drawing.Graphics)

        'Draw images not already loaded.
        Dim unloadCount As Integer = If(mTiles.Count >= 5, 5, mTiles.Count)
        For i As Integer = 0 To unloadCount - 1
            'Unload rasters so that new images can be loaded up
            mLoadedSubTiles(mLoadedSubTiles.Count - 1).UnloadRaster()
        Next

        For Each tile As cMxRasterMapTile In mTiles
            'Draw rasters not loaded.
            tile.DrawDeffered(Source, left, bottom, right, top, zoomFactorX, zoomFactorY, pAttr, g, pEncPass)
        Next

        ' Cleared after the pass, so the next DrawMap skips the deferred pass unless another load
        ' runs out of memory.
        mDrawDeferred = False

    End Sub

    ''' <summary>Draw the map tile boxes in the main form</summary>
    Public Overrides Sub DrawMapTilesAreas(ByVal g As System.Drawing.Graphics)

        ' All rectangles are collected first, then filled and outlined with one call each:
        ' semi-transparent red (alpha 100) under a 1-pixel black border.
        Dim boxes As New List(Of System.Drawing.RectangleF)

        Try

            'Go through each tile
            For Each tile As cMxRasterMapTile In mTiles

                Dim tileLeft As Double = 0
                Dim tileBottom As Double = 0
                Dim tileRight As Double = 0
                Dim tileTop As Double = 0
                tile.GetBounds(tileLeft, tileBottom, tileRight, tileTop)

                'Draw the rectangle in the main form
                Dim tlPixX As Single
                Dim tlPixY As Single
                goPublic.MapScreenXYToPix(tileLeft, tileTop, tlPixX, tlPixY)
                Dim brPixX As Single
                Dim brPixY As Single
                goPublic.MapScreenXYToPix(tileRight, tileBottom, brPixX, brPixY)

                boxes.Add(New System.Drawing.RectangleF(tlPixX, tlPixY, brPixX - tlPixX, brPixY - tlPixY))

            Next

            Dim myBrush As New SolidBrush(Color.FromArgb(100, 255, 0, 0))
            Dim myPen As New Pen(Color.Black, 1)
            g.FillRectangles(myBrush, boxes.ToArray)
            g.DrawRectangles(myPen, boxes.ToArray)
            myBrush.Dispose()
            myPen.Dispose()
            boxes.Clear()

        Catch ex As Exception
            ' An error inside the loop leaves every box undrawn, since the fill and outline happen
            ' only after the loop.
            goPublic.LogError(goPublic.Script.TypeName, goPublic.Script.CurrentMethod, "gsDataFileString", "", "", ex.Message, "", False)
        End Try
    End Sub

    ''' <summary>Draw Map Tile reference boxes in the main form</summary>
    Public Overrides Sub DrawMapTilesLabels(ByVal g As System.Drawing.Graphics)

        Dim boxes As New List(Of System.Drawing.RectangleF)
        ' The font is disposed after the Try block, so it is released whether or not the drawing
        ' fails.
        Dim labelFont As New Drawing.Font("Arial", 10)

        Try

            'Go through each tile
            For Each tile As cMxRasterMapTile In mTiles

                Dim screenRect As New Rectangle(goPublic.MapScreen.X1, goPublic.MapScreen.Y1, goPublic.MapScreen.X2, goPublic.MapScreen.Y2)

                Dim ZoomFactorX As Double = goPublic.MapScreen.ZoomFactor
                Dim ZoomFactorY As Double = ZoomFactorX / goPublic.MapScreen.ZoomCorrectionY

                'Draw the rectangle
                Dim WindowX1 As Double = 0
                Dim WindowY1 As Double = 0
                Dim WindowX2 As Double = 0
                Dim WindowY2 As Double = 0
                tile.GetBounds(WindowX1, WindowY1, WindowX2, WindowY2)

                'Need to convert these X and Y's in metres to pixels
                Dim LeftPx As Integer = 0
                Dim TopPx As Integer = 0
                ' Pixel positions of the tile's top-left corner (left, top) and bottom-right
                ' corner (right, bottom), used to centre the label and size the box.
                goPublic.MapScreenXYToPix(WindowX1, WindowY2, LeftPx, TopPx)

                Dim RightPx As Integer = 0
                Dim BottomPx As Integer = 0
                goPublic.MapScreenXYToPix(WindowX2, WindowY1, RightPx, BottomPx)

                ' The label is the last backslash-separated part of the tile name, without
                ' extension and in upper case; for example, Maps\north_01.png gives NORTH_01. The
                ' first measurement is replaced when a backslash is present.
                Dim textSize As SizeF = g.MeasureString(Path.GetFileNameWithoutExtension(tile.GetName).ToUpper, labelFont)
                Dim slashIndex As Integer = tile.GetName.LastIndexOf("\")

                If Not slashIndex = -1 Then
                    textSize = g.MeasureString(Path.GetFileNameWithoutExtension(tile.GetName.Substring(slashIndex + 1)).ToUpper, labelFont)
                End If

                ' Centres the label in the tile: LeftPx 100, RightPx 300 and a label 60 pixels
                ' wide give x = 100 + 100 - 30 = 170.
                Dim x As Single = LeftPx + ((RightPx - LeftPx) / 2) - (textSize.Width / 2)
                Dim y As Single = TopPx + ((BottomPx - TopPx) / 2) - (textSize.Height / 2)

                g.FillRectangle(Brushes.Yellow, x, y, textSize.Width, textSize.Height)

                If Not slashIndex = -1 Then
                    g.DrawString(Path.GetFileNameWithoutExtension(tile.GetName.Substring(slashIndex + 1)).ToUpper, labelFont, Brushes.Red, New Point(x, y))
                Else
                    g.DrawString(Path.GetFileNameWithoutExtension(tile.GetName).ToUpper, labelFont, Brushes.Red, New Point(x, y))
                End If

                ' Math.Abs keeps the size positive whichever way round the converted corners come
                ' out; the rectangle is still anchored at LeftPx, TopPx.
                boxes.Add(New RectangleF(LeftPx, TopPx, Math.Abs(RightPx - LeftPx), Math.Abs(BottomPx - TopPx)))

            Next

            Dim myBrush As New SolidBrush(Color.FromArgb(100, 0, 0, 0))
            Dim myPen As New Pen(Color.Yellow, 2)
            ' The boxes are painted after all the labels, so the translucent black fill (alpha
            ' 100) and the 2-pixel yellow outline lie over the yellow label backgrounds and red
            ' text.
            g.FillRectangles(myBrush, boxes.ToArray)
            g.DrawRectangles(myPen, boxes.ToArray)
            myBrush.Dispose()
            myPen.Dispose()
            boxes.Clear()

        Catch ex As Exception
            goPublic.LogError(goPublic.Script.TypeName, goPublic.Script.CurrentMethod, "gsDataFileString", "", "", ex.Message, "", False)
        End Try

        labelFont.Dispose()

    End Sub

    ''' <summary>Return the full drive path for the Map Data Files</summary>
    Public Overrides Function GetMapTileQmsPath(TileIndex As Integer) As String
        ' Every tile index gives the same result, the map's data folder.
        Return pDataFolder
    End Function

    ''' <summary>Return the full drive path for all map data files</summary>
    Public Overrides Function GetMapQmsPaths() As System.Collections.ArrayList

        Dim tmpList As New System.Collections.ArrayList

        If mTiles Is Nothing Then
            Return tmpList
        End If

        'Add the actual map FILES to the list of dependents for this map
        For Each tmpTile As cMxRasterMapTile In mTiles
            ' Only tile keys ending in .mxt, compared in lower case, count as dependent files: key
            ' Area_01.MXT adds the data folder followed by Area_01.MXT, and a key with another
            ' extension is left out.
            If System.IO.Path.GetExtension(tmpTile.GetKey).ToLower = _gsMapDataExt Then
                tmpList.Add(pDataFolder & tmpTile.GetKey)
            End If
        Next

        Return tmpList
    End Function

    ''' <summary>
    ''' Read by ReadRaster, which reaches the map through each subtile's parent tile.
    ''' </summary>
    Public Function TransColourExists() As Boolean
        Return mHasTransColour
    End Function

    Public Function TransColour() As Color
        Return mTransColour
    End Function

    ''' <summary>
    ''' Both accessors return the map's own lists, so subtiles add and remove entries in them
    ''' directly.
    ''' </summary>
    Public Function LoadedSubTiles() As List(Of cMxRasterMapSubTile)
        Return mLoadedSubTiles
    End Function

    Public Function LoadedImages() As List(Of Bitmap)
        Return mLoadedImages
    End Function

    Public Overrides ReadOnly Property Xc As Double
        Get
            ' Centre of the map bounds, which after Load are the union of the tile bounds; left 0
            ' and right 200 give 100.
            Return (mLeft + mRight) / 2
        End Get
    End Property

    Public Overrides ReadOnly Property Yc As Double
        Get
            Return (mBottom + mTop) / 2
        End Get
    End Property

    Public Overrides ReadOnly Property ZoomFactor As Double
        Get
            ' Midpoint of the zoom limits; limits 2 and 10 give 6.
            Return (pZoomMinQP + pZoomMaxQP) / 2
        End Get
    End Property

    ''' <summary>
    ''' Closes every tile's open data file. Loaded rasters stay in memory, and the next Update of an
    ''' in-view tile reopens its file.
    ''' </summary>
    Public Sub FreeHandles()
        For Each tile As cMxRasterMapTile In mTiles
            tile.FreeHandle()
        Next
    End Sub

    <LocalCategory(151, "A."), TypeConverter(GetType(YesNoTypeConverter)), LocalDisplayName(106, "01."), Bindable(False), DefaultValue(True), LocalDescription(107), [ReadOnly](False), DesignOnly(False), Browsable(True)>
    Public Overrides Property Visible As Boolean
        Get
            Return pVisible
        End Get
        Set(value As Boolean)
            pVisible = value
            ' The map's tree node is found by the map key and its check box is set to match.
            ' SuppressAfterCheckEvent is True only during that change, so code watching the flag
            ' can tell this change from a user click.
            Dim mapNode As Crownwood.DotNetMagic2005.Controls.Node = frmMain.fExplorer.treeMaps.GetNodeFromKey(Key)
            If mapNode IsNot Nothing Then
                goPublic.SuppressAfterCheckEvent = True
                mapNode.Checked = value
                goPublic.SuppressAfterCheckEvent = False
            End If
        End Set
    End Property

    <DesignOnly(False), Browsable(True), Bindable(False), LocalCategory(151, "A."), LocalDisplayName(1203, "02."), [ReadOnly](False), DefaultValue(True), LocalDescription(1204), TypeConverter(GetType(YesNoTypeConverter))>
    Public Overrides Property ForceZoomIn As Boolean
        Get
            Return pForceZoomIn
        End Get
        Set(value As Boolean)
            pForceZoomIn = value
        End Set
    End Property

    <LocalDescription(1206), [ReadOnly](False), Bindable(False), DesignOnly(False), DefaultValue(False), TypeConverter(GetType(YesNoTypeConverter)), Browsable(True), LocalDisplayName(1205, "03."), LocalCategory(151, "A.")>
    Public Overrides Property ForceZoomOut As Boolean
        Get
            Return pForceZoomOut
        End Get
        Set(value As Boolean)
            pForceZoomOut = value
        End Set
    End Property

    <LocalCategory(151, "A."), [ReadOnly](False), Browsable(True), DesignOnly(False), Bindable(False), LocalDisplayName(1277, "04."), LocalDescription(1278), DefaultValue(100)>
    Public Overrides Property Opacity As Integer
        Get
            Return CInt(pOpacity * 100)
        End Get
        Set(value As Integer)
            ' Converts the percentage to a fraction and clamps it to 0 to 1, so 150 gives 1 and
            ' -20 gives 0; the getter turns 0.5 back into 50. Loaded bitmaps get the new alpha at
            ' once, and later loads pick it up in ReadRaster.
            pOpacity = Convert.ToSingle(value) / 100
            If pOpacity < 0 Then pOpacity = 0
            If pOpacity > 1 Then pOpacity = 1
            ApplyOpacity()
        End Set
    End Property

    <Browsable(True), [ReadOnly](False), DesignOnly(False), Bindable(False), LocalCategory(115, "B."), LocalDisplayName(110, "05."), TypeConverter(GetType(YesNoTypeConverter)), LocalDescription(111), DefaultValue(False)>
    Public Overrides Property UseInPicture As Boolean
        Get
            Return pUseInPicture
        End Get
        Set(value As Boolean)
            pUseInPicture = value
        End Set
    End Property

    <[ReadOnly](True), Bindable(False), DesignOnly(False), LocalDisplayName(1440, "06."), LocalCategory(1439, "C."), TypeConverter(GetType(YesNoTypeConverter)), Browsable(True), LocalDescription(1441), DefaultValue(False)>
    Public Overrides ReadOnly Property MapHasTiles As Boolean
        Get
            Return mTiles.Count > 0
        End Get
    End Property

    <[ReadOnly](False), Bindable(False), DesignOnly(False), LocalDisplayName(1442, "07."), LocalCategory(1439, "C."), TypeConverter(GetType(YesNoTypeConverter)), Browsable(True), LocalDescription(1443), DefaultValue(False)>
    Public Overrides Property DrawTiles As Boolean
        Get
            ' With no tiles the flag reads False and writes are ignored, so a map without tiles
            ' cannot be set to draw tile boxes.
            If mTiles.Count > 0 Then
                Return pDrawTiles
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            If mTiles.Count > 0 Then pDrawTiles = value
        End Set
    End Property

    <[ReadOnly](False), Bindable(False), DesignOnly(False), LocalDisplayName(1766, "08."), LocalCategory(1439, "C."), TypeConverter(GetType(YesNoTypeConverter)), Browsable(True), LocalDescription(1767), DefaultValue(False)>
    Public Overrides Property DrawLabels As Boolean
        Get
            ' Same guard as DrawTiles, applied to the tile labels.
            If mTiles.Count > 0 Then
                Return pDrawLabels
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            If mTiles.Count > 0 Then pDrawLabels = value
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the property grid and stored as an auto-implemented property.
    ''' </summary>
    <Browsable(False)>
    Public Overrides Property OfflineMode As Boolean
End Class
#Region "GeoSetter Map Tile Definition"
'Maptile Groups

Partial Public Class cMxRasterMap
    ''' <summary>
    ''' A tile is a list of its subtiles plus its own bounds, resolution and rotation from the XML,
    ''' an activation flag, and the data file handle that its subtiles read their image bytes from
    ''' while the tile is in view.
    ''' </summary>
    Public Class cMxRasterMapTile
        Inherits List(Of cMxRasterMapSubTile)

#Region "Class Definition"

        Private mName As String
        Private mKey As String

        Private mLeft As Double             'Tile left bound
        Private mBottom As Double           'Tile bottom bound
        Private mRight As Double            'Tile right bound
        Private mTop As Double              'Tile top bound
        Private mMetersPerPixelX As Double  'Meters per pixel for X - horizontal resolution
        Private mMetersPerPixelY As Double  'Meters per pixel for Y - vertical resolution
        Private mRotationX As Double        'X Rotation
        Private mRotationY As Double        'Y Rotation

        ''' <summary>
        ''' Set by Update from the latest view rectangle and read by Draw and DrawDeffered, so
        ''' drawing always reflects the most recent Update.
        ''' </summary>
        Private mInView As Boolean
        ''' <summary>
        ''' Holds the Boolean passed to the constructor, which IsActivated returns.
        ''' </summary>
        Private mActivated As Object
        Private mSubscription As cSubscription

        ''' <summary>
        ''' Open only while the tile overlaps the view; every subtile of the tile reads from this
        ''' one stream, seeking to its own offset.
        ''' </summary>
        Private mFileStream As System.IO.FileStream = Nothing
        ''' <summary>
        ''' Back-reference through which subtiles reach the map's loaded lists, opacity and
        ''' transparent colour.
        ''' </summary>
        Private mParent As cMxRasterMap

        'Local activation states
        Enum Activation
            NOT_ACTIVATED = 0
            SUBSCRIBED = 1
            ACTIVATED = 2
        End Enum

#End Region

        Public Sub New(ByVal Name As String, ByVal Key As String, ByVal Left As Double, ByVal Bottom As Double, ByVal Right As Double, ByVal Top As Double, ByVal MetersPerPixelX As Double, ByVal MetersPerPixelY As Double, ByVal RotationX As Double, ByVal RotationY As Double, ByVal Activated As Boolean, ByRef Parent As cMxRasterMap)
            MyBase.New()
            mName = Name
            mKey = Key
            mLeft = Left
            mBottom = Bottom
            mRight = Right
            mTop = Top
            mMetersPerPixelX = MetersPerPixelX
            mMetersPerPixelY = MetersPerPixelY
            mRotationX = RotationX
            mRotationY = RotationY
            mInView = False
            mActivated = Activated
            mSubscription = Nothing
            mParent = Parent
        End Sub

        Public Function GetName() As String
            Return mName
        End Function

        Public Function GetKey() As String
            Return mKey
        End Function

        Public Sub GetBounds(ByRef Left As Double, ByRef Bottom As Double, ByRef Right As Double, ByRef Top As Double)
            Left = mLeft
            Bottom = mBottom
            Right = mRight
            Top = mTop
        End Sub

        Public Function GetMetersPerPixelX() As Double
            Return mMetersPerPixelX
        End Function

        Public Function GetMetersPerPixelY() As Double
            Return mMetersPerPixelY
        End Function

        ''' <summary>This function works out the bounds of a given Tile</summary>
        Public Sub CalculateBounds()
            'Get the bounds of each sub-tile and amalgamate to give
            'the full tile dimensions.
            For Each tmpSubTile As cMxRasterMapSubTile In Me

                ' Only ever grows the tile bounds; a subtile lying inside them changes nothing, so
                ' the result is the union of the XML bounds and every subtile's bounds.
                Dim Left As Double = 0
                Dim Bottom As Double = 0
                Dim Right As Double = 0
                Dim Top As Double = 0

                tmpSubTile.GetBounds(Left, Bottom, Right, Top)

                If (Left < mLeft) Then
                    mLeft = Left
                End If

                If (Bottom < mBottom) Then
                    mBottom = Bottom
                End If

                If (Right > mRight) Then
                    mRight = Right
                End If

                If (Top > mTop) Then
                    mTop = Top
                End If
            Next
        End Sub

        Public Function IsActivated() As Boolean
            Return mActivated
        End Function

        Public Function GetSubscription() As cSubscription
            Return mSubscription
        End Function

        ''' <summary>
        ''' Two rectangles count as overlapping unless one lies wholly to one side of the other, and
        ''' touching edges count as overlap: a tile whose right edge is 100 stays in view when the
        ''' view's left edge is 100.
        ''' </summary>
        Public Sub Update(ByVal Left As Double, ByVal Bottom As Double, ByVal Right As Double, ByVal Top As Double, ByVal ZoomFactorX As Double, ByVal ZoomFactorY As Double, ByVal EncPass As String, ByVal DataFolder As String)

            'Check if tile and map overlap
            mInView = Not (mLeft > Right Or mBottom > Top Or mRight < Left Or mTop < Bottom)

            If (mInView) Then
                'This routine is called every time the map is refreshed,
                'so only open the data file when it is not open already.

                If (mFileStream Is Nothing) Then
                    Try
                        'Open the data file if it is not open already
                        mFileStream = IO.File.OpenRead(DataFolder & _mapTileFolder & mKey)

                    Catch ex As Exception
                        ' On failure the stream stays Nothing and the open is retried on the next
                        ' redraw. The subtiles are still updated; their reads fail on the missing
                        ' stream, and each ends up with the red error placeholder.
                        goPublic.LogError(goPublic.Script.TypeName, goPublic.Script.CurrentMethod, "", "", "", "Could not open file : " + DataFolder + _mapTileFolder + mKey, ex.Message, False)

                    End Try
                End If

                ' Subtiles are updated with the shared stream, so each one that overlaps the view
                ' reads its raster once and keeps it until it leaves the view.
                For Each subTile As cMxRasterMapSubTile In Me
                    subTile.Update(Left, Bottom, Right, Top, EncPass, mFileStream)
                Next
            Else
                'Close the data file if it is open
                If (Not mFileStream Is Nothing) Then
                    ' When the tile leaves the view, its file is closed and all its rasters are
                    ' dropped, so memory is held only for tiles that overlap the view.
                    mFileStream.Close()
                    mFileStream.Dispose()
                    mFileStream = Nothing

                    For Each subTile As cMxRasterMapSubTile In Me
                        subTile.UnloadRaster()
                    Next

                End If
            End If

        End Sub

        ''' <summary>
        ''' The whole tile is skipped when the last Update found it out of view; each subtile also
        ''' checks its own in-view flag.
        ''' </summary>
        Public Sub Draw(ByVal Source As String, ByVal Left As Double, ByVal Bottom As Double, ByVal Right As Double, ByVal Top As Double, ByVal ZoomFactorX As Double, ByVal ZoomFactorY As Double, ByVal Attributes As ImageAttributes, ByRef g As System.Drawing.Graphics)

            'Draw the sub-tiles whose images are already loaded; the
            'others are drawn later by DrawDeffered.

            If mInView Then

                Dim tmpSubTile As cMxRasterMapSubTile
                For Each tmpSubTile In Me
                    tmpSubTile.Draw(Source, Left, Bottom, Right, Top, ZoomFactorX, ZoomFactorY, Attributes, g)
                Next

            End If
        End Sub

        Public Sub DrawDeffered(ByVal Source As String, ByVal Left As Double, ByVal Bottom As Double, ByVal Right As Double, ByVal Top As Double, _
                                ByVal ZoomFactorX As Double, ByVal ZoomFactorY As Double, ByRef Attributes As ImageAttributes, _
                                ByRef g As System.Drawing.Graphics, ByVal EncPass As String)

            ' Deferred subtiles are read only while the data file is open, since each read seeks
            ' within that stream.
            If mInView Then
                For Each subTile As cMxRasterMapSubTile In Me
                    'Only draw tile if file handle is not null
                    If (Not mFileStream Is Nothing) Then
                        subTile.DrawDeffered(Source, Left, Bottom, Right, Top, ZoomFactorX, ZoomFactorY,
                                             Attributes, g, EncPass, mFileStream)
                    End If
                Next
            End If
        End Sub

        Public Sub DrawCross(ByVal CrdSysId As Integer)
            ' Centre of the tile bounds; left 100, right 300, bottom 0 and top 50 give (200, 25).
            Dim lMapXCen As Double = (mRight + mLeft) / 2
            Dim lMapYCen As Double = (mTop + mBottom) / 2
            goPublic.DrawCross(CrdSysId, lMapXCen, lMapYCen)
        End Sub

        Public Sub CenterMap(ByVal CrdSysId As Integer)
            Dim lMapXCen As Double = (mRight + mLeft) / 2
            Dim lMapYCen As Double = (mTop + mBottom) / 2
            goPublic.CenterMap(CrdSysId, lMapXCen, lMapYCen, True)
        End Sub

        ''' <summary>
        ''' Does nothing when no file is open, so a second call after the file is closed has no
        ''' effect.
        ''' </summary>
        Public Sub FreeHandle()
            If Not mFileStream Is Nothing Then
                mFileStream.Close()
                mFileStream.Dispose()
                mFileStream = Nothing
            End If
        End Sub

        Public Function Parent() As cMxRasterMap
            Return mParent
        End Function

    End Class

End Class

#End Region

#Region "GeoSetter Map Data"

Partial Public Class cMxRasterMap
    ''' <summary>
    ''' A subtile knows its bounds and where its encrypted image lies in the tile's data file. It
    ''' loads that image while in view, registers it with the map, and draws it scaled into its map
    ''' rectangle; when memory runs out it falls back to a deferred read.
    ''' </summary>
    Public Class cMxRasterMapSubTile

#Region "Class Definition"

        Private mName As String 'SubTile Name
        Private mLeft As Double 'SubTile left coordinate
        Private mBottom As Double 'SubTile bottom coordinate
        Private mRight As Double 'SubTile right coordinate
        Private mTop As Double 'SubTile top coordinate
        ''' <summary>
        ''' Byte offset and length of this subtile's encrypted image within the tile's data file.
        ''' </summary>
        Private mStreamPosition As Integer
        Private mStreamLength As Integer

        'True when map is within draw area of the screen (Does not necessarily mean it is visible)
        Private mInView As Boolean
        Private mVisible As Boolean
#Region "Stream Variables"
        Private mReady As Boolean
        'Flag set to tell if the image has to be redrawn after
        'loading is complete rather than during the drawing cycle.
        Private mDeferred As Boolean
        'Reference to bitmap for drawing to screen.
        Private mRaster As Bitmap
#End Region

        ''' <summary>
        ''' Owning tile. LoadRaster, UnloadRaster and ReadRaster reach the map through it, so it
        ''' must be set for them to work.
        ''' </summary>
        Private mParent As cMxRasterMapTile

        'Set while a deferred image is being drawn.
        Private mDrawing As Boolean = False

#End Region

        ''' <summary>
        ''' Builds a subtile with only a name and no parent; loading and unloading a raster go
        ''' through the parent, so they need the other constructor.
        ''' </summary>
        Public Sub New(ByVal Name As String)
            MyBase.New()
            mName = Name
            mLeft = 0
            mBottom = 0
            mRight = 0
            mTop = 0
            mStreamPosition = 0
            mStreamLength = 0
            mInView = False
            mVisible = False
            mReady = False
            mRaster = Nothing
            mParent = Nothing
        End Sub

        Public Sub New(ByVal Name As String, ByVal Left As Double, ByVal Bottom As Double, ByVal Right As Double, ByVal Top As Double,
                       ByVal StreamPosition As Integer, ByVal StreamLength As Integer, ByRef Parent As cMxRasterMapTile)
            MyBase.New()
            mName = Name
            mLeft = Left
            mBottom = Bottom
            mRight = Right
            mTop = Top
            mStreamPosition = StreamPosition
            mStreamLength = StreamLength
            mInView = False
            mVisible = False
            mReady = False
            mRaster = Nothing
            mParent = Parent
        End Sub

        Public Function GetName() As String
            Return mName
        End Function

        Public Sub GetBounds(ByRef Left As Double, ByRef Bottom As Double, ByRef Right As Double, ByRef Top As Double)
            Left = mLeft
            Bottom = mBottom
            Right = mRight
            Top = mTop
        End Sub

        ''' <summary>
        ''' Same edge-inclusive overlap test as the tile. A subtile in view keeps any raster already
        ''' loaded, and one out of view releases its raster.
        ''' </summary>
        Public Sub Update(ByVal Left As Double, ByVal Bottom As Double, ByVal Right As Double, ByVal Top As Double,
                          ByVal EncPass As String, ByRef fs As System.IO.FileStream)

            'Check if tile and map overlap
            mInView = Not (mLeft > Right Or mBottom > Top Or mRight < Left Or mTop < Bottom)

            If (mInView) Then
                'Load up the image to be drawn.
                LoadRaster(EncPass, fs)
            Else
                UnloadRaster()
            End If
        End Sub

        Public Function IsRasterLoaded() As Boolean
            If mRaster Is Nothing Then
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Reads only when no raster is held, so repeated updates while in view cost nothing after
        ''' the first read.
        ''' </summary>
        Public Sub LoadRaster(EncPassword As String, ByRef fs As System.IO.FileStream)

            If (mRaster Is Nothing) Then
                Try
                    'Load the raster
                    mRaster = ReadRaster(EncPassword, fs)

                    'Keep a track of whats loaded to help to resize the cache correctly.
                    mParent.Parent.LoadedSubTiles.Add(Me)
                    mParent.Parent.LoadedImages.Add(mRaster)

                Catch oomEx As OutOfMemoryException

                    'Not enough memory, so draw this subtile later
                    mParent.Parent.mDrawDeferred = True
                    ' The map flag makes DrawMap run the deferred pass, and mDeferred makes this
                    ' subtile one of those the pass draws.
                    mDeferred = True

                Catch ex As Exception

                    ' Any other failure stores a 10 by 10 red bitmap as the raster, which
                    ' DrawImage stretches over the subtile's whole area; this placeholder is not
                    ' added to the loaded lists.
                    SetSubtileError()
                    goPublic.LogError(goPublic.Script.TypeName, goPublic.Script.CurrentMethod, "", "", "", "Error loading Raster File Data", ex.Message, False)

                End Try
            End If
        End Sub

        ''' <summary>
        ''' Reads, decrypts, optionally unzips and decodes one subtile image, then applies the map's
        ''' opacity and transparent colour; the caller owns the returned bitmap.
        ''' </summary>
        Private Function ReadRaster(encPassword As String, ByRef fs As FileStream) As System.Drawing.Bitmap

            ' Moves the tile's shared stream to this subtile's offset; afterwards the stream
            ' position sits just past the image bytes.
            fs.Seek(Convert.ToInt64(mStreamPosition), IO.SeekOrigin.Begin)

            ' Disposing this reader would also close the tile's shared stream, which the tile's
            ' other subtiles still read from.
            Dim reader As New IO.BinaryReader(fs)
            Dim bData As Byte() = reader.ReadBytes(mStreamLength)

            'Read the data into memory stream using decryption
            Dim encryptedStream As New IO.MemoryStream(bData)
            Dim decryptedStream As New IO.MemoryStream
            goPublic.Security.DecryptStreamFromMemory(encryptedStream, encPassword, decryptedStream)

            ' Data whose first four bytes match the LZMA signature checked below is unzipped; any
            ' other data goes straight to image decoding.
            bData = decryptedStream.ToArray

            'Check the first bytes to see if the data is compressed
            If bData(0) = &H1F And bData(1) = &H8C Then
            ElseIf bData(0) = &H5D And bData(1) = &H0 And bData(2) = &H0 And bData(3) = &H80 Then
                'This data is LZMA compressed
                bData = goPublic.Zip.SevenZip.UnZip(decryptedStream.ToArray)
            End If

            Dim tmpStream As Bitmap
            tmpStream = goPublic.ByteArrayToImage(bData)

            ' Opacity returns a percentage, so a stored fraction of 0.5 comes back here as 50 /
            ' 100 = 0.5; at full opacity the palette is left untouched.
            Dim opacity As Single = mParent.Parent.Opacity / 100

            If (Not opacity = 1) Then

                'Reload map with new opacity.
                Dim intAlpha As Byte = 255 * opacity
                ' Same palette rewrite as ApplyOpacity, so the bitmap must be 8-bit indexed with
                ' 256 entries; otherwise the exception reaches the caller, and in LoadRaster it
                ' ends as the red placeholder.
                Dim palette As ColorPalette = tmpStream.Palette

                For i As Integer = 0 To 255
                    palette.Entries(i) = Color.FromArgb(intAlpha, palette.Entries(i))
                Next

                tmpStream.Palette = palette

            End If

            ' The stored colour is rebuilt from its RGB parts, so MakeTransparent receives an
            ' opaque colour to match against the pixels.
            If mParent.Parent.TransColourExists Then

                'Look up the alpha reference colour.
                Dim colourRef As Color = mParent.Parent.TransColour

                'Set the transparent color.
                tmpStream.MakeTransparent(Color.FromArgb(colourRef.R, colourRef.G, colourRef.B))
            End If

            Return tmpStream

        End Function

        Private Sub SetSubtileError()
            Dim img As Bitmap
            ' 32-bit premultiplied ARGB, cleared to solid red below.
            img = New Bitmap(10, 10, System.Drawing.Imaging.PixelFormat.Format32bppPArgb)
            Dim gImg As Graphics
            gImg = Graphics.FromImage(img)
            gImg.Clear(System.Drawing.Color.Red)
            gImg.Dispose()
            gImg = Nothing
            mRaster = img
        End Sub

        ''' <summary>
        ''' Removes the subtile and its bitmap from the map's lists before disposing, so the lists
        ''' never hold a disposed bitmap; does nothing when no raster is held.
        ''' </summary>
        Public Sub UnloadRaster()
            If (Not mRaster Is Nothing) Then

                'Remove the tile and image from the loaded lists.
                mParent.Parent.LoadedSubTiles.Remove(Me)
                mParent.Parent.LoadedImages.Remove(mRaster)

                'Unload the raster
                mRaster.Dispose()
                mRaster = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Draws the raster only for an in-view subtile that is not deferred. A missing raster
        ''' marks the subtile deferred, but the deferred pass runs only after an out-of-memory load
        ''' has set the map's flag.
        ''' </summary>
        Public Sub Draw(ByVal Source As String, ByVal Left As Double, ByVal Bottom As Double, ByVal Right As Double, ByVal Top As Double,
                        ByVal ZoomFactorX As Double, ByVal ZoomFactorY As Double, ByRef Attributes As ImageAttributes, ByRef g As System.Drawing.Graphics)

            If mInView And Not mDeferred Then
                If mRaster IsNot Nothing Then
                    DrawImage(Source, mRaster, Left, Bottom, Right, Top, ZoomFactorX, ZoomFactorY, Attributes, g)
                Else
                    mDeferred = True
                End If
            End If

        End Sub

        Public Sub DrawDeffered(ByVal Source As String, ByVal Left As Double, ByVal Bottom As Double, ByVal Right As Double, ByVal Top As Double,
                                ByVal ZoomFactorX As Double, ByVal ZoomFactorY As Double, ByRef Attributes As ImageAttributes, ByRef g As System.Drawing.Graphics,
                                ByVal EncPassword As String, ByRef fs As System.IO.FileStream)

            ' Reads the image fresh for this one draw and disposes it straight after, so deferred
            ' images never join the loaded lists or stay in memory. On failure the error is logged
            ' and mDeferred stays True for the next deferred pass.
            If mInView And mDeferred Then
                Try

                    'Read the raster
                    Dim img As Bitmap = ReadRaster(EncPassword, fs)

                    mDrawing = True
                    DrawImage(Source, img, Left, Bottom, Right, Top, ZoomFactorX, ZoomFactorY, Attributes, g)
                    mDrawing = False

                    'Dispose of the image
                    img.Dispose()
                    img = Nothing
                    mDeferred = False

                Catch ex As Exception

                    goPublic.LogError("", "", "", "", _osMapDataFolder, "Error drawing subtile", "", False)

                End Try

            End If

        End Sub

        ''' <summary>
        ''' Maps the subtile's map rectangle to pixels relative to the view's top-left corner, with
        ''' x counted from the view's left edge and y counted down from the view's top edge.
        ''' </summary>
        Public Sub DrawImage(ByVal Source As String, ByRef img As Bitmap, ByVal Left As Double, ByVal Bottom As Double, ByVal Right As Double, ByVal Top As Double, ByVal ZoomFactorX As Double, ByVal ZoomFactorY As Double, ByRef Attributes As ImageAttributes,
                             ByRef g As System.Drawing.Graphics)

            'Will not draw if image is not loaded.
            If img Is Nothing Then Exit Sub

            Try

                'Draw the Bitmap directly onto the map screen
                Dim MapUnitScreenX1 As Single = (mLeft - Left) / ZoomFactorX
                ' For example, with view left 1000, view top 5000 and both zoom factors 2, a
                ' subtile spanning 1200 to 1400 in x and 4600 to 4800 in y lands at (100, 100)
                ' with a size of 100 by 100 pixels.
                Dim MapUnitScreenY1 As Single = (Top - mTop) / ZoomFactorY
                Dim MapUnitScreenWidth As Single = (mRight - mLeft) / ZoomFactorX
                Dim MapUnitScreenHeight As Single = (mTop - mBottom) / ZoomFactorY

                'Corners of where the image should be drawn
                Dim topLeft As New PointF(MapUnitScreenX1, MapUnitScreenY1)
                Dim topRight As New PointF(MapUnitScreenX1 + MapUnitScreenWidth, MapUnitScreenY1)
                Dim bottomLeft As New PointF(MapUnitScreenX1, MapUnitScreenY1 + MapUnitScreenHeight)

                ' The three points give the destination's top-left, top-right and bottom-left
                ' corners, the form this DrawImage overload takes; the fourth corner follows from
                ' them.
                Dim destinationPoints As PointF() = {topLeft, topRight, bottomLeft}

                ' This rectangle selects the part of the bitmap to draw, here all of it, so the
                ' whole image is stretched onto the three points.
                Dim destinationRectangle As New Rectangle(0, 0, img.Width, img.Height)

                g.DrawImage(img, destinationPoints, destinationRectangle, GraphicsUnit.Pixel, Attributes)

                'Always force screen refresh when map movement is real time and not batch
                If Source = "Dragging" And Not goPublic.MapScreen.SmoothPan Then
                    frmMain.picMap.Refresh()
                End If

            Catch ex As Exception

                Dim st As String = ""
                ' The inner exception's message, when there is one, is logged alongside the main
                ' message.
                If ex.InnerException IsNot Nothing Then
                    st = ex.InnerException.Message
                End If

                goPublic.LogError(goPublic.Script.TypeName, goPublic.Script.CurrentMethod, "", "", "", ex.Message, st, False)

            End Try

        End Sub

    End Class
End Class

#End Region
