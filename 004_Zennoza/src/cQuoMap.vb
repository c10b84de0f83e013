' Loads a tiled raster map from a zipped, encrypted header plus a zipped tiles info XML file, and
' draws the visible tiles onto a Graphics surface. Load reads the header into qMap and the tile
' list into mTiles, then settles the zoom range and opens the tile index. DrawMap then walks the
' screen one tile step at a time. For each cell it reads a fixed-size record from the index, reads
' the image bytes from the tile file, puts the shared image header in front and caches the decoded
' bitmap in the shared TileBufferQMS list. The other overrides expose tile lists, paths, tree
' nodes, outlines and labels from mTiles, and the properties hold per-layer display settings. Load
' must run before DrawMap, and Unload releases the index stream, navigator image and image
' attributes.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.ComponentModel

Imports Crownwood.DotNetMagic2005.Controls

''' <summary>
''' Tiled map read from an encrypted header file, a tiles info file and tile image files.
''' </summary>
Public Class cQuoMap : Inherits cMap

    ''' <summary>
    ''' The files of one map share the header's name: header (QP), index (QP2), tiles info (QT), legend (QML),
    ''' compressed tiles (QMS) and the older uncompressed tiles (QMS2). Activation values of its tiles stand
    ''' under CP_QUO_MAPS\map key\tile file name.
    ''' </summary>
    Private Const QPFileExtension As String = ".qp"
    ''' <summary>
    ''' The .qpi file holds the tile index when the header carries none; Load opens it as a
    ''' read-only file stream.
    ''' </summary>
    Private Const QPFileExtension2 As String = ".qpi"
    Private Const QTFileExtension As String = ".qt"
    Private Const QMLFileExtension As String = ".qml"
    Private Const QMSFileExtension As String = ".qms"
    ''' <summary>
    ''' A .qmu tile file is used only when the matching .qms file is absent, and DrawMap draws it
    ''' with a watermark or replaces it with an outdated notice.
    ''' </summary>
    Private Const QMSFileExtension2 As String = ".qmu"
    Private Const CP_QUO_MAPS As String = "QuoMaps"

#Region "Type declarations"

    ''' <summary>
    ''' X and Y coordinates of map rectangle.
    ''' </summary>
    ''' <remarks></remarks>
    Private Structure msRectangle
        Dim Xmin As Double 'left x
        Dim Ymin As Double 'bottom y
        Dim Xmax As Double 'right x
        Dim Ymax As Double 'top y
    End Structure

    ''' <summary>
    ''' Main params of map.
    ''' </summary>
    ''' <remarks></remarks>
    Private Structure mMap
        Dim mSource As String 'map source
        Dim Drive As String 'e.g. C:\, E:\,...
        Dim Dir As String 'directory where the map is stored
        Dim ClockWise As Integer
        ''' <summary>
        ''' Stored in the header with its upper bound as the count, so ReadMapFile reads one more
        ''' value than the stored number.
        ''' </summary>
        Dim mBMapPoints() As Integer
        Dim mQuoArray As msRectangle 'map extent
        Dim mGrayArray As msRectangle 'navigator extent
        Dim mNodes As sAttributes 'tile size and tile grid
        Dim mBytesPerPixel As Integer
        Dim qmMinZoom As Single 'map is drawn from this zoom factor
        Dim qmMaxZoom As Single 'up to this zoom factor
        ''' <summary>
        ''' When longer than one byte, Load wraps these bytes in a memory stream and uses them as
        ''' the index; otherwise the .qpi file is used.
        ''' </summary>
        Dim qTiles() As Byte 'tile index
        ''' <summary>
        ''' Each index record holds three equal text fields of ImageLength / 3 bytes: byte offset,
        ''' image length and tile file name.
        ''' </summary>
        Dim ImageLength As Integer 'length of one tile index record
        ''' <summary>
        ''' DrawMap puts these bytes in front of each tile's bytes to form an image that
        ''' Image.FromStream can decode.
        ''' </summary>
        Dim ImageHeader() As Byte 'image header shared by all tiles
        Dim qmMiniMap() As Byte 'navigator image
        Dim qmCopyright() As Byte 'copyright image
    End Structure

    ''' <summary>
    ''' One map tile information.
    ''' </summary>
    ''' <remarks></remarks>
    Private Structure sTileInfo
        Public Name As String 'name of map tile
        Public CenterX As Double 'tile centre x
        Public CenterY As Double 'tile centre y
        Public Xmin As Double 'left x
        Public Ymin As Double 'bottom y
        Public Xmax As Double 'right x
        Public Ymax As Double 'top y
        Public FileName As String 'file name including extension
        Public Purchased As Boolean 'set to true if tile is activated
        Public Subscription As cSubscription 'tile subscription status
    End Structure

    ''' <summary>
    ''' Information about map tiles.
    ''' </summary>
    ''' <remarks></remarks>
    Private Structure sTiles
        Dim Name As String
        Dim Version As String
        ''' <summary>
        ''' Passed to DrawCross and CenterMap so tile centres are placed in the right coordinate
        ''' system; -1 means none was read.
        ''' </summary>
        Dim Code As Integer 'coordinate system code
        ''' <summary>
        ''' Both Cols and Rows must be positive for ReadTilesInfo to mark the map's tiles valid for
        ''' drawing.
        ''' </summary>
        Dim Cols As Double 'number of columns
        Dim Rows As Double 'number of rows
        Dim Tiles As ArrayList 'all tiles
    End Structure

    ''' <summary>
    ''' Tile size and tile grid of map.
    ''' </summary>
    ''' <remarks></remarks>
    Private Structure sAttributes
        ''' <summary>
        ''' XStep times Xnum is the map width in tile pixels, which Load divides into the extent
        ''' width to get mXRes.
        ''' </summary>
        Public XStep As Integer 'tile width in pixels
        Public YStep As Integer 'tile height in pixels
        Public Xnum As Integer 'number of tile columns
        Public Ynum As Integer 'number of tile rows
    End Structure

    ''' <summary>
    ''' Tile image kept in the tile buffer.
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure sTileQMS
        ''' <summary>
        ''' FS and FL are the tile's byte offset and length inside its file, and QMS is the file
        ''' name. DrawMap matches a buffered tile on all three together.
        ''' </summary>
        Public FS As Long
        Public FL As Long
        Public QMS As String
        Public Tile As Bitmap
    End Structure

#End Region

#Region "Private variables"

    ''' <summary>
    ''' ReadMapFile rejects a header whose first string or version differs from these values;
    ''' WriteMapFile writes the same pair.
    ''' </summary>
    Private mFileHeader As String = "QuoVectMap"
    Private mFileVersion As Single = 1.0!

    ''' <summary>
    ''' Defines different parameters for map.
    ''' </summary>
    ''' <remarks></remarks>
    Private qMap As mMap
    Private mTiles As sTiles

    ''' <summary>
    ''' Either a memory stream over qMap.qTiles or a read-only file stream on the .qpi file. Load
    ''' does not assign it when neither exists.
    ''' </summary>
    Private mIndexStream As Stream
    ''' <summary>
    ''' Map units per tile pixel on each axis, set in Load from the map extent and the tile grid.
    ''' </summary>
    Private mXRes As Double
    Private mYRes As Double
    Private mNavigator As Image 'navigation map
    ''' <summary>
    ''' The zoom range DrawMap enforces. Load takes it from the header, then from
    ''' ZoomMinQP/ZoomMaxQP, then from the configured range, each later source overriding the
    ''' earlier one when it applies.
    ''' </summary>
    Private mMinZoom As Double
    Private mMaxZoom As Double
    ''' <summary>
    ''' Offsets added to every map and tile coordinate as it is read. Load sets them before any file
    ''' is read.
    ''' </summary>
    Private mCorrX As Double = 0
    Private mCorrY As Double = 0
    ''' <summary>
    ''' Separate offsets for the navigator extent.
    ''' </summary>
    Private mGrayCorrX As Double = 0
    Private mGrayCorrY As Double = 0

#End Region

#Region "Private functions"

    ''' <summary>
    ''' Reads map header file into map struct.
    ''' </summary>
    ''' <param name="FileName">map file name including path</param>
    ''' <param name="ZipPassword">password for reading archive file</param>
    ''' <param name="EncryptionPassword">password for decrypting map file into map struct.</param>
    ''' <returns>True for success.</returns>
    Private Function ReadMapFile(ByVal FileName As String, ByVal ZipPassword As String, ByVal EncryptionPassword As String) As Boolean
        ' LastError carries the failure cause whenever False is returned, so it is cleared first.
        LastError = Nothing

        ' The header is zipped after being encrypted. It is unzipped into msArchive, decrypted
        ' into msDecrypted and parsed from there, the reverse of the order in WriteMapFile.
        Dim msArchive As New MemoryStream()
        Dim msDecrypted As New MemoryStream()

        'read map file from archive
        If Not goPublic.Zip.UncompressFromFileToStream(FileName, ZipPassword, msArchive) Then
            LastError = goPublic.Zip.LastError
            Return False
        End If

        'decrypt file
        If Not goPublic.Security.DecryptStreamFromMemory(msArchive, EncryptionPassword, msDecrypted) Then
            LastError = goPublic.Security.LastError
            Return False
        End If

        'read file into memory
        Try
            ' Fields are read in exactly the order WriteMapFile writes them, so any change to one
            ' layout must be mirrored in the other.
            Dim reader As BinaryReader = New BinaryReader(msDecrypted)

            'read file header
            If reader.ReadString() <> mFileHeader Then
                ' A wrong header text or version fails the load with an exception that has an
                ' empty message.
                LastError = New System.Exception("")
                Return False
            End If

            'read file version
            If Not (reader.ReadSingle() = mFileVersion) Then
                LastError = New System.Exception("")
                Return False
            End If

            'read map params
            qMap.mSource = reader.ReadString()
            qMap.Drive = reader.ReadString()
            qMap.Dir = reader.ReadString()

            qMap.ClockWise = reader.ReadInt32()
            ' The stored count is the array's upper bound, not its length, so the loop reads
            ' real_len + 1 integers. For example, a stored 5 means 6 values.
            Dim real_len As Integer = reader.ReadInt32()

            ReDim qMap.mBMapPoints(real_len)
            For i As Integer = 0 To real_len
                qMap.mBMapPoints(i) = reader.ReadInt32()
            Next

            ' The correction offsets set by Load are added here, so the extent kept in qMap is
            ' already shifted.
            qMap.mQuoArray.Xmin = reader.ReadDouble() + mCorrX
            qMap.mQuoArray.Ymin = reader.ReadDouble() + mCorrY
            qMap.mQuoArray.Xmax = reader.ReadDouble() + mCorrX
            qMap.mQuoArray.Ymax = reader.ReadDouble() + mCorrY

            ' The navigator extent uses its own pair of correction offsets.
            qMap.mGrayArray.Xmin = reader.ReadDouble() + mGrayCorrX
            qMap.mGrayArray.Ymin = reader.ReadDouble() + mGrayCorrY
            qMap.mGrayArray.Xmax = reader.ReadDouble() + mGrayCorrX
            qMap.mGrayArray.Ymax = reader.ReadDouble() + mGrayCorrY

            qMap.mNodes.XStep = reader.ReadInt32()
            qMap.mNodes.YStep = reader.ReadInt32()
            qMap.mNodes.Xnum = reader.ReadInt32()
            qMap.mNodes.Ynum = reader.ReadInt32()
            qMap.mBytesPerPixel = reader.ReadInt32()
            qMap.qmMinZoom = reader.ReadSingle()
            qMap.qmMaxZoom = reader.ReadSingle()

            'read tile index
            real_len = reader.ReadInt32()
            ' Each byte block is a length prefix followed by that many bytes. ReadBytes returns a
            ' new array that replaces the ReDim result, and that array is shorter only when the
            ' stream ends early.
            ReDim qMap.qTiles(real_len)
            qMap.qTiles = reader.ReadBytes(real_len)
            qMap.ImageLength = reader.ReadInt32()

            'read image header
            real_len = reader.ReadInt32()
            ReDim qMap.ImageHeader(real_len)
            qMap.ImageHeader = reader.ReadBytes(real_len)

            'read mini map
            real_len = reader.ReadInt32()
            ReDim qMap.qmMiniMap(real_len)
            qMap.qmMiniMap = reader.ReadBytes(real_len)

            'read copyright image
            real_len = reader.ReadInt32()
            ReDim qMap.qmCopyright(real_len)
            qMap.qmCopyright = reader.ReadBytes(real_len)

            msArchive.Close()
            msDecrypted.Close()
            msArchive.Dispose()
            msDecrypted.Dispose()

            Return True
        Catch ex As System.Exception
            ' Exceptions from the reader, including reading past the end of the decrypted data,
            ' end up in LastError.
            LastError = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes map struct into map header file.
    ''' </summary>
    ''' <param name="Map">map params</param>
    ''' <param name="FileName">map file name</param>
    ''' <param name="EncryptionPassword">password for file encryption</param>
    ''' <param name="ZipPassword">password for file archive</param>
    ''' <returns>True for success</returns>
    Private Function WriteMapFile(ByVal Map As mMap, ByVal FileName As String, ByVal EncryptionPassword As String, ByVal ZipPassword As String) As Boolean
        ' The output layout mirrors ReadMapFile: header text and version, three strings, the
        ' rotation value, the point count as upper bound followed by the points, both extents, the
        ' grid, the zoom range, then each byte block as a length followed by its bytes.
        Try
            Dim HeaderTxt As String = "QuoVectMap"
            Dim HeaderVer As Single = 1.0!

            'write file
            Dim ms As New MemoryStream()
            Dim writer As BinaryWriter = New BinaryWriter(ms)

            'write header
            writer.Write(HeaderTxt)
            writer.Write(HeaderVer)

            'write map params
            writer.Write(Map.mSource)
            writer.Write(Map.Drive)
            writer.Write(Map.Dir)

            writer.Write(Map.ClockWise)
            ' Length - 1 is written so that ReadMapFile's 0-to-count loop restores the same number
            ' of points.
            writer.Write(Map.mBMapPoints.Length - 1)
            For i As Integer = 0 To Map.mBMapPoints.Length - 1
                writer.Write(Map.mBMapPoints(i))
            Next

            writer.Write(Map.mQuoArray.Xmin)
            writer.Write(Map.mQuoArray.Ymin)
            writer.Write(Map.mQuoArray.Xmax)
            writer.Write(Map.mQuoArray.Ymax)

            writer.Write(Map.mGrayArray.Xmin)
            writer.Write(Map.mGrayArray.Ymin)
            writer.Write(Map.mGrayArray.Xmax)
            writer.Write(Map.mGrayArray.Ymax)

            writer.Write(Map.mNodes.XStep)
            writer.Write(Map.mNodes.YStep)
            writer.Write(Map.mNodes.Xnum)
            writer.Write(Map.mNodes.Ynum)
            writer.Write(Map.mBytesPerPixel)
            writer.Write(Map.qmMinZoom)
            writer.Write(Map.qmMaxZoom)
            ' BinaryWriter writes a byte array raw, without a length, so the explicit Length
            ' written just before it is the only size marker ReadMapFile gets.
            writer.Write(Map.qTiles.Length)
            writer.Write(Map.qTiles)
            writer.Write(Map.ImageLength)

            'write image header
            writer.Write(Map.ImageHeader.Length)
            writer.Write(Map.ImageHeader)

            'write mini map
            writer.Write(Map.qmMiniMap.Length)
            writer.Write(Map.qmMiniMap)

            'write copyright
            writer.Write(Map.qmCopyright.Length)
            writer.Write(Map.qmCopyright)

            'encrypt file
            Dim msEncrypted As New MemoryStream()
            ' Encryption comes before compression, the inverse of ReadMapFile's
            ' unzip-then-decrypt. Coordinates are written as held in Map, so any correction
            ' offsets already added stay in them.
            If Not goPublic.Security.EncryptStreamToMemory(ms, EncryptionPassword, msEncrypted) Then
                LastError = goPublic.Security.LastError
                Return False
            End If

            'compress file
            If Not goPublic.Zip.CompressFromStreamToFile(msEncrypted, FileName, ZipPassword) Then
                LastError = goPublic.Zip.LastError
                Return False
            End If

            Return True
        Catch ex As System.Exception
            LastError = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads map tiles info into Tiles struct.
    ''' </summary>
    ''' <param name="FileName">path and file name of xml file that contains map tiles info, i.e. centre and extent
    ''' of each tile as well as all tiles names</param>
    ''' <returns>True for success.</returns>
    Private Function ReadTilesInfo(ByVal FileName As String) As Boolean
        ' The tile list and names are reset first. A missing info file therefore leaves an empty
        ' list and still returns True, and Code -1 marks that no coordinate system was read.
        LastError = Nothing
        mTiles.Name = ""
        mTiles.Version = ""
        mTiles.Code = -1
        mTiles.Cols = 0
        mTiles.Rows = 0
        mTiles.Tiles = New ArrayList

        If Not IO.File.Exists(FileName) Then Return True

        'read file info in memory stream
        Dim ms As New MemoryStream()
        ' The info file is zipped with an empty password.
        If Not goPublic.Zip.UncompressFromFileToStream(FileName, "", ms) Then
            LastError = goPublic.Zip.LastError
            Return False
        End If
        Dim doc As System.Xml.XPath.XPathDocument = Nothing
        Dim nav As System.Xml.XPath.XPathNavigator = Nothing
        Dim iter As System.Xml.XPath.XPathNodeIterator = Nothing
        Dim node_iter As System.Xml.XPath.XPathNodeIterator = Nothing

        Try
            doc = New System.Xml.XPath.XPathDocument(ms)
            nav = doc.CreateNavigator()
        Catch exc As System.Exception
            LastError = exc
            Return False
        End Try

        'read MapsInfo
        Try
            ' Only the first /QuoArray element is read. Val turns the empty string that
            ' GetAttribute returns for a missing attribute into 0.
            iter = nav.Select("/QuoArray")
            iter.MoveNext()

            mTiles.Name = iter.Current.GetAttribute("name", "")
            mTiles.Version = iter.Current.GetAttribute("version", "")
            mTiles.Code = CInt(Val(iter.Current.GetAttribute("code", "")))
            Try
                mTiles.Cols = Val(iter.Current.GetAttribute("Cols", ""))
                mTiles.Rows = Val(iter.Current.GetAttribute("Rows", ""))

            Catch ex As System.Exception
                'older xml files do not have those entries
            End Try
        Catch exc As System.Exception
            LastError = exc
            Return False
        End Try

        ' Tile drawing is flagged valid only when the grid size is positive in both directions.
        ' For example, Cols 4 with Rows 0 gives False.
        If (mTiles.Cols > 0) And (mTiles.Rows > 0) Then
            mMapHasValidTilesForDrawing = True
        Else
            mMapHasValidTilesForDrawing = False
        End If

        'read individual maps
        Dim tmpFile As String = ""
        Dim tmpFileUncomp As String = ""

        'read all tile files
        Try
            iter = nav.Select("/QuoArray/map")

            ' XPath positions start at 1, so each map element is selected again by its 1-based
            ' position.
            For i As Integer = 1 To iter.Count
                node_iter = nav.Select("/QuoArray/map[position()=" + i.ToString() + "]")
                If node_iter.Count > 0 Then

                    'both files might be present
                    node_iter.MoveNext()
                    ' The file attribute is relative to DataFolder. The name of the uncompressed
                    ' variant is derived by swapping the .qms extension for .qmu.
                    tmpFile = DataFolder + node_iter.Current.GetAttribute("file", "")
                    tmpFileUncomp = tmpFile.Replace(QMSFileExtension, QMSFileExtension2)
                    If IO.File.Exists(tmpFile) Or IO.File.Exists(tmpFileUncomp) Then
                        Dim uncompfile As Boolean = False

                        ' The compressed .qms file wins when both files exist. The .qmu file is
                        ' used only when .qms is missing, and a tile with neither file is skipped
                        ' without error.
                        If Not IO.File.Exists(tmpFile) And IO.File.Exists(tmpFileUncomp) Then
                            uncompfile = True
                        End If

                        Dim TInfo As New sTileInfo

                        If uncompfile Then
                            'old fashion, uncompressed style
                            TInfo.Name = node_iter.Current.GetAttribute("name", "") + QMSFileExtension2
                            TInfo.FileName = node_iter.Current.GetAttribute("file", "").Replace(QMSFileExtension, QMSFileExtension2)
                        Else
                            'Modern compressed style
                            TInfo.Name = node_iter.Current.GetAttribute("name", "")
                            TInfo.FileName = node_iter.Current.GetAttribute("file", "")
                        End If

                        ' Tile centres and extents get the same correction offsets as the map
                        ' extent, so they stay aligned with it.
                        TInfo.CenterX = Val(node_iter.Current.GetAttribute("x", "")) + mCorrX
                        TInfo.CenterY = Val(node_iter.Current.GetAttribute("y", "")) + mCorrY
                        Try
                            TInfo.Xmin = Val(node_iter.Current.GetAttribute("xmin", "")) + mCorrX
                            TInfo.Ymin = Val(node_iter.Current.GetAttribute("ymin", "")) + mCorrY
                            TInfo.Xmax = Val(node_iter.Current.GetAttribute("xmax", "")) + mCorrX
                            TInfo.Ymax = Val(node_iter.Current.GetAttribute("ymax", "")) + mCorrY

                        Catch ex As System.Exception
                            ' A failed extent read marks the whole map invalid for tile drawing,
                            ' but the tile is still added to the list.
                            mMapHasValidTilesForDrawing = False
                        End Try

                        ' Purchased depends only on a non-empty activation value under the tile's
                        ' file name. The subscription is kept separately for PopulateMapTiles.
                        If oPublic.ReadActVal(CP_QUO_MAPS & "\" & Key & "\" & TInfo.FileName) <> "" Then
                            TInfo.Purchased = True
                        Else
                            TInfo.Purchased = False
                        End If
                        TInfo.Subscription = oPublic.ReadSubVal(CP_QUO_MAPS & "\" & Key & "\" & TInfo.FileName)

                        mTiles.Tiles.Add(TInfo)
                    End If
                End If

            Next

            nav = Nothing
            doc = Nothing
            ms.Close()
            ms.Dispose()
            ms = Nothing

        Catch exc As System.Exception
            ' Any failure while reading tiles discards all tiles read so far, leaving an empty
            ' list.
            LastError = exc
            mTiles.Tiles.Clear()
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Returns true if tile with the given name is activated or has a valid subscription.
    ''' </summary>
    ''' <param name="TileName">tile name</param>
    ''' <returns>True if tile is purchased.</returns>
    ''' <remarks></remarks>
    Private Function IsTilePurchased(ByVal TileName As String) As Boolean
        ' Unlike the Purchased flag set in ReadTilesInfo, a valid subscription also counts here.
        ' DrawMap calls this for every tile it does not find in the buffer, passing the file name
        ' with its extension.
        If oPublic.ReadActVal(CP_QUO_MAPS & "\" & Key & "\" & TileName) <> "" Then Return True
        If oPublic.ReadSubVal(CP_QUO_MAPS & "\" & Key & "\" & TileName).IsValid() Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Returns the workaround file paths for old maps.
    ''' </summary>
    ''' <returns>list of file paths</returns>
    Private Function GetOldMapFiles() As ArrayList
        ' The search pattern is the header's base name plus C and .qms, with no wildcard. For
        ' example, header map1.qp gives map1C.qms in DataFolder.
        Dim ss() As String = IO.Directory.GetFiles(DataFolder, IO.Path.GetFileNameWithoutExtension(HeaderFile) + "C" + QMSFileExtension)
        Dim res As New ArrayList

        For Each s As String In ss
            If IO.File.Exists(s) Then res.Add(s)
        Next

        Return res
    End Function

#End Region

    Public Overrides Sub LoadTilesInfoFile()
        ' Rebuilds only the tile list from the .qt file named after the header, without reloading
        ' the header or the index. A failure is logged but not returned.
        If Not ReadTilesInfo(DataFolder & Replace(HeaderFile, QPFileExtension, QTFileExtension)) Then
            goPublic.LogError(CStr(goPublic.Script.Name), CStr(goPublic.Script.Version), "World files", "", "Load of vector map failed.", LastError.Message, "", False)
        End If
    End Sub

    Public Overrides Sub PopulateMapTiles(ByVal MapNode As Node)
        ' No nodes are added before tile info has been read or when the list is empty.
        If mTiles.Tiles Is Nothing Then Return
        If mTiles.Tiles.Count < 1 Then Return

        Dim n As Node = Nothing
        Dim ti As sTileInfo

        For i As Integer = 0 To mTiles.Tiles.Count - 1
            ti = CType(mTiles.Tiles(i), sTileInfo)
            n = New Node(ti.Name)
            ' The node key is the map key followed by the tile's list index. For example, key M
            ' and index 3 give M3.
            n.Key = Key & "" & i.ToString()
            n.Tag = ""
            ' Purchased tiles keep the default colour. Otherwise a valid subscription shows blue
            ' and an invalid one red, both with the subscription text as tooltip. A tile with no
            ' subscription shows red with language text 1161.
            If Not ti.Purchased Then
                If ti.Subscription.Exists Then
                    If ti.Subscription.IsValid() Then
                        n.ForeColor = Color.Blue
                    Else
                        n.ForeColor = Color.Red
                    End If
                    n.Tooltip = ti.Subscription.ToString()
                Else
                    n.ForeColor = Color.Red
                    n.Tooltip = goPublic.GetLanguageValue(1161, "", "", "", "", "", "", "")
                End If
            End If
            MapNode.Nodes.Add(n)
        Next
    End Sub

    Public Overrides Sub DrawCrossInMapTileCenter(ByVal MapKey As String, ByVal mtIndx As Integer)
        ' Indices outside the tile list are ignored. The cross goes at the tile centre in the
        ' coordinate system given by mTiles.Code.
        If mtIndx < 0 Or mtIndx > mTiles.Tiles.Count - 1 Then Return

        Dim ti As sTileInfo = CType(mTiles.Tiles(mtIndx), sTileInfo)
        goPublic.DrawCross(mTiles.Code, ti.CenterX, ti.CenterY)
    End Sub

    Public Overrides Sub CenterMapTile(ByVal MapKey As String, ByVal mtIndx As Integer)
        ' Indices outside the tile list are ignored. The map is centred on the tile centre in the
        ' mTiles.Code coordinate system.
        If mtIndx < 0 Or mtIndx > mTiles.Tiles.Count - 1 Then Return

        Dim ti As sTileInfo = CType(mTiles.Tiles(mtIndx), sTileInfo)
        goPublic.CenterMap(mTiles.Code, ti.CenterX, ti.CenterY, True)
    End Sub

    ''' <summary>
    ''' Only tiles stored as compressed .qms files give a full path. A .qmu tile, an empty list or
    ''' an index out of range gives an empty string. The extension test ignores case.
    ''' </summary>
    Public Overrides Function GetMapTileQmsPath(ByVal TileIndex As Integer) As String
        If mTiles.Tiles Is Nothing Then
            Return ""
        ElseIf mTiles.Tiles.Count < 1 Then
            Return ""
        Else
            If TileIndex >= 0 And TileIndex <= mTiles.Tiles.Count - 1 Then
                Dim ti As sTileInfo = CType(mTiles.Tiles(TileIndex), sTileInfo)
                If Path.GetExtension(ti.FileName).ToLower() = QMSFileExtension Then Return DataFolder & ti.FileName
            End If
            Return ""
        End If
    End Function

    ''' <summary>
    ''' When no tile info was loaded, the method falls back to GetOldMapFiles, so a map without a
    ''' .qt file still reports its single tile file.
    ''' </summary>
    Public Overrides Function GetMapQmsPaths() As ArrayList
        Dim res As New ArrayList

        If mTiles.Tiles Is Nothing Then
            Return GetOldMapFiles()
        Else
            If mTiles.Tiles.Count < 1 Then
                Return GetOldMapFiles()
            Else
                Dim ti As sTileInfo
                For i As Integer = 0 To mTiles.Tiles.Count - 1
                    ti = CType(mTiles.Tiles(i), sTileInfo)
                    If Path.GetExtension(ti.FileName).ToLower() = QMSFileExtension Then res.Add(DataFolder & ti.FileName)
                Next
                Return res
            End If
        End If
    End Function

    ''' <summary>
    ''' QPFilePath is always added first. The header, tiles info and index files follow only when
    ''' they exist, each derived from the header name by swapping the extension.
    ''' </summary>
    Public Overrides Function GetMapHeaderFiles() As ArrayList
        Dim res As New ArrayList
        res.Add(QPFilePath)

        ' hFile is an Object, so the Replace calls below are late-bound, which Option Strict Off
        ' allows.
        Dim hFile As Object = DataFolder & HeaderFile
        If File.Exists(CStr(hFile)) Then res.Add(hFile)

        Dim tFile As Object = hFile.Replace(QPFileExtension, QTFileExtension)
        If File.Exists(CStr(tFile)) Then res.Add(tFile)

        Dim iFile As Object = hFile.Replace(QPFileExtension, QPFileExtension2)
        If File.Exists(CStr(iFile)) Then res.Add(iFile)

        Return res
    End Function

    ''' <summary>
    ''' Same filter as GetMapTileQmsPath, but returns the file name relative to DataFolder instead
    ''' of a full path.
    ''' </summary>
    Public Overrides Function GetMapTileKey(ByVal TileIndex As Integer) As String
        If mTiles.Tiles Is Nothing Then
            Return ""
        ElseIf mTiles.Tiles.Count < 1 Then
            Return ""
        Else
            If TileIndex >= 0 And TileIndex <= mTiles.Tiles.Count - 1 Then
                Dim ti As sTileInfo = CType(mTiles.Tiles(TileIndex), sTileInfo)
                If Path.GetExtension(ti.FileName).ToLower() = QMSFileExtension Then Return ti.FileName
            End If
            Return ""
        End If
    End Function

    ''' <summary>
    ''' With no tile info, the fallback returns full paths from GetOldMapFiles, not bare file names
    ''' as the loop below does.
    ''' </summary>
    Public Overrides Function GetMapTileKeys() As ArrayList
        Dim res As New ArrayList

        If mTiles.Tiles Is Nothing Then
            Return GetOldMapFiles()
        Else
            If mTiles.Tiles.Count < 1 Then
                Return GetOldMapFiles()
            Else
                Dim ti As sTileInfo
                For i As Integer = 0 To mTiles.Tiles.Count - 1
                    ti = CType(mTiles.Tiles(i), sTileInfo)
                    If Path.GetExtension(ti.FileName).ToLower() = QMSFileExtension Then res.Add(ti.FileName)
                Next
                Return res
            End If
        End If
    End Function

    Public Overrides Function Load() As Boolean
        LastError = Nothing

        'init potential map correction
        mCorrX = 0
        mCorrY = 0
        mGrayCorrX = 0
        mGrayCorrY = 0

        If Not goPublic.GetMapCorrection(Key, mCorrX, mCorrY, mGrayCorrX, mGrayCorrY) Then
            mCorrX = 0
            mCorrY = 0
            mGrayCorrX = 0
            mGrayCorrY = 0
        End If

        Dim ZMIN As Double
        Dim ZMAX As Double

        'read header file into memory variable
        If Not ReadMapFile(DataFolder & HeaderFile, ZipPass, EncPass) Then
            ' A header failure stops the load before the tile info is read.
            goPublic.LogError(CStr(goPublic.Script.Name), CStr(goPublic.Script.Version), "World files", "", "Load of vector map failed.", LastError.Message, "", False)
            Return False
        End If

        'read Tiles info
        If Not ReadTilesInfo(DataFolder & Replace(HeaderFile, QPFileExtension, QTFileExtension)) Then
            ' Unlike in LoadTilesInfoFile, a tile info failure here fails the whole load.
            goPublic.LogError(CStr(goPublic.Script.Name), CStr(goPublic.Script.Version), "World files", "", "Load of vector map tiles failed.", LastError.Message, "", False)
            Return False
        End If

        ' The legend path is kept only when the .qml file exists; otherwise it is set to an empty
        ' string.
        mMapLegendPath = DataFolder & Replace(HeaderFile, QPFileExtension, QMLFileExtension)
        If Not IO.File.Exists(mMapLegendPath) Then mMapLegendPath = ""

        'both Q & P contains zoom values, treated the same
        mMinZoom = qMap.qmMinZoom
        mMaxZoom = qMap.qmMaxZoom

        ' Zoom precedence starts with the header range. ZoomMinQP/ZoomMaxQP replace it when both
        ' are positive. The configured range replaces it again when GetMapZoomRange succeeds with
        ' nonzero values and ZMIN below ZMAX, so a configured 0 and 5 is ignored.
        If (ZoomMinQP > 0) And (ZoomMaxQP > 0) Then
            mMinZoom = ZoomMinQP
            mMaxZoom = ZoomMaxQP
        End If

        'check if map zoom is correctly defined
        If goPublic.GetMapZoomRange(Key, ZMIN, ZMAX) Then
            If ((ZMIN < ZMAX) And (ZMIN <> 0) And (ZMAX <> 0)) Then
                mMinZoom = ZMIN
                mMaxZoom = ZMAX
            End If
        End If

        'init tile index and mini picture
        Try
            ' A tile index embedded in the header, longer than one byte, is read from memory.
            ' Otherwise the .qpi file beside the header is opened read-only, while still letting
            ' other readers and writers open it.
            If qMap.qTiles.Length > 1 Then
                mIndexStream = New MemoryStream(qMap.qTiles)
            Else
                Dim tmpF As String = DataFolder + HeaderFile.Replace(QPFileExtension, QPFileExtension2)
                If IO.File.Exists(tmpF) Then
                    mIndexStream = New FileStream(tmpF, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                End If
            End If

            'set important variables
            mXRes = (qMap.mQuoArray.Xmax - qMap.mQuoArray.Xmin) / (qMap.mNodes.XStep * qMap.mNodes.Xnum)
            ' Resolution is map units per tile pixel: extent width over total pixel width. For
            ' example, Xmin 0, Xmax 1000, XStep 256 and Xnum 4 give 1000 / 1024, about 0.977. The
            ' Y value above is computed the same way.
            mYRes = (qMap.mQuoArray.Ymax - qMap.mQuoArray.Ymin) / (qMap.mNodes.YStep * qMap.mNodes.Ynum)

            ' An empty navigator block, with an upper bound below 1, gives a blank 200 by 200
            ' bitmap and sets mHasMiniMap to False.
            If UBound(qMap.qmMiniMap) < 1 Then
                mNavigator = New Bitmap(200, 200, Imaging.PixelFormat.Format32bppPArgb)
                mHasMiniMap = False
            Else
                mNavigator = New Bitmap(New IO.MemoryStream(qMap.qmMiniMap))
                mHasMiniMap = True
            End If

            ' TileFlipXY makes scaled drawing sample mirrored pixels beyond a tile's edge, which
            ' avoids faded borders between neighbouring tiles.
            attr = New System.Drawing.Imaging.ImageAttributes
            attr.SetWrapMode(Drawing.Drawing2D.WrapMode.TileFlipXY)

        Catch ex As System.Exception
            LastError = ex
            goPublic.LogError(CStr(goPublic.Script.Name), CStr(goPublic.Script.Version), "World files", "", "Load of vector map failed.", LastError.Message, "", False)
            Return False
        End Try

        Return True
    End Function

    Public Overrides Function Unload() As Boolean
        LastError = Nothing

        Try
            ' The index stream closes first when it was opened. If any other object here was
            ' never created, the failure is logged and False is returned.
            If mIndexStream IsNot Nothing Then mIndexStream.Close()
            mNavigator.Dispose()
            attr.Dispose()
            Return True
        Catch ex As System.Exception
            LastError = ex
            goPublic.LogError(CStr(goPublic.Script.Name), CStr(goPublic.Script.Version), "World files", "", "Unload of vector map failed.", LastError.Message, "", False)
            Return False
        End Try
    End Function

    Public Overrides Function DrawMap(ByVal Source As String, _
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

        Dim LeftXTile As Integer
        Dim UpYTile As Integer
        Dim LeftXScreen As Integer
        Dim UpYScreen As Integer
        Dim StartAddress As Long
        Dim SeekImageAddress As Long
        Dim ImageLength As Long
        Dim Xdim As Double
        Dim Ydim As Double
        Dim wx As Integer
        Dim wy As Integer
        Dim OverlapX As Double
        Dim OverlapY As Double
        Dim ImageArray() As Byte

        ' DrawingMap stays True for the whole call, and every return path sets it back to False.
        goPublic.DrawingMap = True
        LastError = Nothing
        'Don't draw the map if zoom is unreasonable.
        If Not OverrideForceZoom Then
            ' Without OverrideForceZoom, the zoom gate depends on the force flags. Neither set
            ' checks both limits, ForceZoomIn alone checks only the maximum, ForceZoomOut alone
            ' only the minimum, and both set checks nothing.
            If (Not mForceZoomIn) And (Not mForceZoomOut) Then
                If (ZoomFactor < mMinZoom) Or (ZoomFactor > mMaxZoom) Then
                    goPublic.DrawingMap = False
                    Return False
                End If
            End If

            'If zoom in is forced we only check for maximum zoom factor.
            If (mForceZoomIn) And (Not mForceZoomOut) Then
                If (ZoomFactor > mMaxZoom) Then
                    goPublic.DrawingMap = False
                    Return False
                End If
            End If

            'If zoom out is forced we only check for minimum zoom factor.
            If (Not mForceZoomIn) And (mForceZoomOut) Then
                If (ZoomFactor < mMinZoom) Then
                    goPublic.DrawingMap = False
                    Return False
                End If
            End If
        End If

        'Check if whole map (rectangle) is outside of the screen rectangle.
        'Do not draw it.
        If qMap.mQuoArray.Xmin > X2 Or _
           qMap.mQuoArray.Ymax < Y1 Or _
           qMap.mQuoArray.Xmax < X1 Or _
           qMap.mQuoArray.Ymin > Y2 Then
            goPublic.DrawingMap = False
            Return False
        End If

        ' mOpacity 0 draws nothing and returns False, and 1 clears any colour matrix. Values in
        ' between keep red, green and blue, and the matrix's last row sets alpha from mOpacity.
        Select Case mOpacity
            Case 0
                goPublic.DrawingMap = False
                Return False
            Case 1
                attr.ClearColorMatrix()
            Case Else
                attr.SetColorMatrix(New System.Drawing.Imaging.ColorMatrix(New Single()() _
                {
                    New Single() {1, 0, 0, 0, 0},
                    New Single() {0, 1, 0, 0, 0},
                    New Single() {0, 0, 1, 0, 0},
                    New Single(4) {}, New Single() {0, 0, 0, mOpacity, 1}
                }))
        End Select

        Try
            'Calculation of the tile block fitting into drawing rectangle
            Dim PixX As Double = (X1 - qMap.mQuoArray.Xmin) / mXRes
            Dim PixY As Double = (qMap.mQuoArray.Ymax - Y2) / mYRes
            LeftXTile = CInt(CLng(PixX) \ qMap.mNodes.XStep)
            UpYTile = CInt(CLng(PixY) \ qMap.mNodes.YStep)

            'Calculation of the upper left corner of the first tile.
            'Coordinates are converted to the screen coordinate system (zoom related).
            Dim FirstTileRefPointX As Double
            Dim FirstTileRefPointY As Double

            ' Map coordinates of that tile's upper-left corner. For example, column 1 gives 0 + 1
            ' * 256 * 0.977, about 250.
            FirstTileRefPointX = qMap.mQuoArray.Xmin + LeftXTile * qMap.mNodes.XStep * mXRes
            FirstTileRefPointY = qMap.mQuoArray.Ymax - UpYTile * qMap.mNodes.YStep * mYRes

            ' Screen position of that corner, at or left of and above the view's edge. For
            ' example, (250 - 300) / ZoomFactor 0.5 gives -100. The Y direction is also scaled by
            ' ZoomCorrectionY.
            LeftXScreen = CInt(Math.Round((FirstTileRefPointX - X1) / ZoomFactor, 0))
            UpYScreen = CInt(Math.Round((Y2 - FirstTileRefPointY) / (ZoomFactor / goPublic.MapScreen.ZoomCorrectionY), 0))

        Catch ex As System.Exception
            LastError = ex
            goPublic.LogError(CStr(goPublic.Script.Name), CStr(goPublic.Script.Version), "World files", "", "Calculating tile first pixel failed.", LastError.Message, "", False)
            goPublic.DrawingMap = False
            Return False
        End Try

        Dim f As New System.Text.ASCIIEncoding()
        Dim ImageID As String = ""
        Dim Zoom_x_Centre As Integer = LeftXTile
        Dim Zoom_y_Centre As Integer = UpYTile
        Dim SourceX As Double = LeftXScreen
        Dim SourceY As Double = UpYScreen
        Dim ScreenX As Integer = LeftXScreen
        Dim ScreenY As Integer = UpYScreen
        Dim picture As Image = Nothing
        ' tmprt adds one pixel to each drawn tile's width and height, so neighbouring tiles
        ' overlap instead of leaving gaps.
        Dim tmprt As Integer = 1

        'Calculate image block dimensions in screen (zoom related) coordinate system
        Try
            ' Tile size on screen. For example, 256 * 0.977 / 0.5 gives about 500.2 pixels, so wx
            ' is 500 and the 0.2 remainder becomes OverlapX.
            Xdim = qMap.mNodes.XStep * mXRes / ZoomFactor
            Ydim = qMap.mNodes.YStep * mYRes / ZoomFactor * goPublic.MapScreen.ZoomCorrectionY

            wx = CInt(Math.Floor(Xdim))
            wy = CInt(Math.Floor(Ydim))

        Catch ex As System.Exception
            LastError = ex
            goPublic.LogError(CStr(goPublic.Script.Name), CStr(goPublic.Script.Version), "World files", "", "Calculating tile dimensions failed.", LastError.Message, "", False)
            goPublic.DrawingMap = False
            Return False
        End Try

        ' The fractional remainders are added to SourceX and SourceY at each step, so rounding
        ' errors do not build up across many tiles.
        OverlapX = Xdim - wx
        OverlapY = Ydim - wy

        'Main Tiles drawing loop starts. One tile by each loop.
        While True

            ' Holding Escape stops drawing early, and the call still returns True with the tiles
            ' drawn so far.
            If Not IgnoreEscapeKey Then
                If GetAsyncKeyState(Keys.Escape) < 0 Then
                    Exit While
                End If
            End If

            'Tile index address
            Try
                ' Index records are stored row by row, ImageLength bytes each. For example, Xnum
                ' 4, ImageLength 30, column 2 and row 1 give 1 * 4 * 30 + 2 * 30 = 180.
                StartAddress = Zoom_y_Centre * qMap.mNodes.Xnum * qMap.ImageLength + Zoom_x_Centre * qMap.ImageLength
            Catch ex As System.Exception
                LastError = ex
                goPublic.LogError(CStr(goPublic.Script.Name), CStr(goPublic.Script.Version), "World files", "", "Computing tile address failed.", LastError.Message, "", False)
                goPublic.DrawingMap = False
                Return False
            End Try

            'Checking if within boundaries.
            If (StartAddress > -1) And (Zoom_x_Centre > -1 And Zoom_x_Centre < qMap.mNodes.Xnum) And (Zoom_y_Centre > -1 And Zoom_y_Centre < qMap.mNodes.Ynum) Then
                'Read the image position, length and file from the tile index.

                Try
                    ' Reached only for cells inside the grid. Cells outside it, including negative
                    ' ones left of or above the map, are skipped but still advance the screen
                    ' position.
                    mIndexStream.Seek(StartAddress, SeekOrigin.Begin)

                    ' Each record holds three text fields of ImageLength / 3 bytes: the byte
                    ' offset in the tile file, the image length, and the file name without
                    ' extension. Val reads the two numbers and stops at the first character that
                    ' is not part of a number.
                    Dim yarray(CInt(qMap.ImageLength / 3)) As Byte

                    mIndexStream.Read(yarray, 0, CInt(qMap.ImageLength / 3))
                    SeekImageAddress = CLng(Val(f.GetString(yarray)))

                    mIndexStream.Read(yarray, 0, CInt(qMap.ImageLength / 3))
                    ImageLength = CLng(Val(f.GetString(yarray)))

                    mIndexStream.Read(yarray, 0, CInt(qMap.ImageLength / 3))
                    ImageID = Trim(f.GetString(yarray, 0, CInt(qMap.ImageLength / 3)))

                    'small workaround for old (8bit) jpg-s
                    If SeekImageAddress > 0 Then SeekImageAddress = SeekImageAddress - 28
                    ' Like the offset above, a positive length is reduced, here by 7. A zero
                    ' length stays zero, so an empty cell is still recognised by ImageLength 0
                    ' below.
                    If ImageLength > 0 Then ImageLength = ImageLength - 7

                    ' The name gets .qms and switches to .qmu only when the .qms file is missing
                    ' and the .qmu file exists, the same preference as in ReadTilesInfo.
                    ImageID = ImageID & QMSFileExtension
                    If Not IO.File.Exists(DataFolder & ImageID) And IO.File.Exists(DataFolder & ImageID.Replace(QMSFileExtension, QMSFileExtension2)) Then
                        ImageID = ImageID.Replace(QMSFileExtension, QMSFileExtension2)
                    End If
                Catch ex As System.Exception
                    LastError = ex
                    goPublic.LogError(CStr(goPublic.Script.Name), CStr(goPublic.Script.Version), "World files", "", "Computing tile info failed.", LastError.Message, "", False)
                    goPublic.DrawingMap = False
                    Return False
                End Try

                Dim ve As New sTileQMS

                'If Tile is in buffer draw it directly.
                If UseTileBuffer Then
                    ' The buffer is searched linearly and matched on offset, length and file name.
                    ' A hit is drawn and control jumps to the next cell without moving the entry
                    ' within the buffer.
                    For i As Integer = 0 To goPublic.TileBufferQMS.Count - 1
                        Dim TileP As sTileQMS = CType(goPublic.TileBufferQMS(i), sTileQMS)
                        If SeekImageAddress = TileP.FS And ImageLength = TileP.FL And ImageID = TileP.QMS Then
                            Try
                                g.DrawImage(TileP.Tile, New System.Drawing.Rectangle(ScreenX, ScreenY, wx + tmprt, wy + tmprt), 0, 0, TileP.Tile.Width, TileP.Tile.Height, GraphicsUnit.Pixel, attr)
                                DrawnTilesCount += 1

                            Catch ex As System.Exception
                                LastError = ex
                                goPublic.LogError(CStr(goPublic.Script.Name), CStr(goPublic.Script.Version), "World files", "", "Drawing tile failed.", LastError.Message, "", False)
                                goPublic.DrawingMap = False
                                Return False
                            End Try

                            ' While panning with the mouse with smooth pan off, the main map
                            ' picture box is refreshed after each tile, so the map appears as it
                            ' is drawn.
                            If Source = "MouseMove" And Not goPublic.MapScreen.SmoothPan Then My.Forms.frmMain.picMap.Refresh()
                            GoTo NextTile
                        End If
                    Next
                End If

                'Tile is not in a memory buffer for fast screen redraw.
                'First check if the tile is purchased.
                If IsTilePurchased(ImageID) Then
                    ' A purchased tile with length zero or a missing file leaves its cell undrawn,
                    ' as does a tile that is not purchased. Only read or decode failures draw a
                    ' red tile.
                    Dim TileFile As String = DataFolder & ImageID
                    If ImageLength > 0 And IO.File.Exists(TileFile) Then

                        Dim TileLoaded As Boolean = False
                        Dim b() As Byte = Nothing
                        ve = New sTileQMS

                        'Load images into buffer first. Read Image from file.
                        Try
                            ' The file is opened again for every tile not in the buffer. b gets
                            ' ImageLength + 1 elements, of which the first ImageLength are read.
                            Dim OpenFile As New FileStream(TileFile, FileMode.Open, FileAccess.Read, FileShare.Read)
                            OpenFile.Seek(SeekImageAddress, SeekOrigin.Begin)
                            ReDim b(CInt(ImageLength))
                            OpenFile.Read(b, 0, CInt(ImageLength))
                            OpenFile.Flush()
                            OpenFile.Close()
                            TileLoaded = True
                        Catch ex As System.Exception
                            LastError = ex
                            goPublic.LogError(CStr(goPublic.Script.Name), CStr(goPublic.Script.Version), "World files", "", "Loading tile image failed.", LastError.Message, "", False)
                            TileLoaded = False
                        End Try

                        If TileLoaded Then
                            Try
                                ' The image is the shared header followed by the tile bytes, which
                                ' start at the header's last index. For example, a 10-byte header
                                ' and ImageLength 100 give b 101 bytes and an array of 9 + 100 + 1
                                ' = 110 bytes, header at 0 to 9 and tile at 9 to 109.
                                ImageArray = New Byte(UBound(qMap.ImageHeader) + UBound(b)) {}

                                qMap.ImageHeader.CopyTo(ImageArray, 0)
                                b.CopyTo(ImageArray, UBound(qMap.ImageHeader))

                                Dim tmp As New MemoryStream(ImageArray)
                                picture = Image.FromStream(tmp, True)
                                ve.FS = SeekImageAddress
                                ve.FL = ImageLength
                                ve.QMS = ImageID

                                ' The decoded picture is copied onto a new 32-bit premultiplied
                                ' ARGB bitmap, so the buffered tile no longer depends on the
                                ' stream and picture disposed below.
                                ve.Tile = New Bitmap(picture.Width, picture.Height, Imaging.PixelFormat.Format32bppPArgb)
                                Dim gr As Graphics = Graphics.FromImage(ve.Tile)

                                ' The extension decides what is drawn. A .qms tile is copied as
                                ' is. A .qmu file created within 30 days of now gets a translucent
                                ' test watermark, and an older one is replaced by white with
                                ' outdated text. The watermark becomes part of the buffered
                                ' bitmap.
                                Select Case Path.GetExtension(ImageID)
                                    Case QMSFileExtension
                                        gr.DrawImage(picture, 0, 0, picture.Width, picture.Height)

                                    Case QMSFileExtension2
                                        Dim fInfo As FileInfo = New FileInfo(TileFile)
                                        If Math.Abs(DateDiff(DateInterval.Day, fInfo.CreationTime, DateTime.Now)) < 30 Then
                                            gr.DrawImage(picture, 0, 0, picture.Width, picture.Height)
                                            Dim Font As New Font("Arial", 40, FontStyle.Bold)
                                            Dim aBrush As New SolidBrush(Color.FromArgb(120, 0, 0, 0))
                                            Dim aRectangle As Rectangle = New Rectangle(0, 0, picture.Width, picture.Height)
                                            gr.DrawString("test", Font, aBrush, aRectangle)
                                            Font.Dispose()
                                            aBrush.Dispose()
                                        Else
                                            Dim Font As New Font("Arial", 20, FontStyle.Bold)
                                            Dim aBrush As New SolidBrush(Color.FromArgb(120, 0, 0, 0))
                                            Dim aRectangle As Rectangle = New Rectangle(0, 0, picture.Width, picture.Height)
                                            gr.FillRectangle(Brushes.White, aRectangle)
                                            gr.DrawString("outdated", Font, aBrush, aRectangle)
                                            Font.Dispose()
                                            aBrush.Dispose()
                                        End If
                                End Select

                                gr.Dispose()
                                picture.Dispose()
                                tmp.Flush()
                                tmp.Close()

                                'Insert image in the internal buffer.
                                If UseTileBuffer Then
                                    ' Tiles are appended until the buffer holds Settings.MapBuffer
                                    ' entries. After that, the last entry is disposed and removed
                                    ' and the new tile goes to the front, so the entry at the end
                                    ' is the one evicted.
                                    If goPublic.TileBufferQMS.Count < goPublic.Settings.MapBuffer Then
                                        goPublic.TileBufferQMS.Add(ve)

                                    Else
                                        Dim sz As sTileQMS = CType(goPublic.TileBufferQMS(goPublic.TileBufferQMS.Count - 1), sTileQMS)
                                        If sz.Tile IsNot Nothing Then
                                            sz.Tile.Dispose()
                                        End If

                                        goPublic.TileBufferQMS.RemoveAt(goPublic.TileBufferQMS.Count - 1)
                                        goPublic.TileBufferQMS.Insert(0, ve)
                                    End If
                                End If

                            Catch ex As System.Exception
                                LastError = ex
                                goPublic.LogError(CStr(goPublic.Script.Name), CStr(goPublic.Script.Version), "World files", "", "Loading tile into buffer failed.", LastError.Message, "", False)
                                TileLoaded = False
                            End Try
                        End If

                        If TileLoaded Then
                            Try
                                ' The cached bitmap is stretched into the cell, one pixel wider
                                ' and taller than the tile step, using the opacity matrix in attr.
                                g.DrawImage(ve.Tile, New System.Drawing.Rectangle(ScreenX, ScreenY, wx + tmprt, wy + tmprt), 0, 0, ve.Tile.Width, ve.Tile.Height, GraphicsUnit.Pixel, attr)
                                DrawnTilesCount += 1
                            Catch ex As System.Exception
                                LastError = ex
                                goPublic.LogError(CStr(goPublic.Script.Name), CStr(goPublic.Script.Version), "World files", "", "Drawing tile failed.", LastError.Message, "", False)
                                goPublic.DrawingMap = False
                                Return False
                            End Try
                        Else
                            Try
                                'Draw a red tile indicating that loading has failed.
                                Dim FailedTile As New Bitmap(10, 10, Imaging.PixelFormat.Format32bppPArgb)
                                ' The 10 by 10 red bitmap is stretched over the whole cell to mark
                                ' a tile that could not be read or decoded.
                                Dim gfaildemod As Graphics = Graphics.FromImage(FailedTile)
                                gfaildemod.Clear(Color.Red)
                                gfaildemod.Dispose()
                                g.DrawImage(FailedTile, New System.Drawing.Rectangle(ScreenX, ScreenY, wx + tmprt, wy + tmprt), 0, 0, FailedTile.Width, FailedTile.Height, GraphicsUnit.Pixel, attr)
                                FailedTile.Dispose()
                            Catch ex As System.Exception
                                LastError = ex
                                goPublic.LogError(CStr(goPublic.Script.Name), CStr(goPublic.Script.Version), "World files", "", "Drawing failed tile area failed.", LastError.Message, "", False)
                                goPublic.DrawingMap = False
                                Return False
                            End Try
                        End If

                        ' Without the buffer, the tile bitmap is disposed once drawn. With the
                        ' buffer, the buffer keeps and later disposes it.
                        If Not UseTileBuffer Then
                            If ve.Tile IsNot Nothing Then ve.Tile.Dispose()
                            ve = Nothing
                        End If

                        If Source = "MouseMove" And Not goPublic.MapScreen.SmoothPan Then My.Forms.frmMain.picMap.Refresh()

                    End If
                End If

NextTile:
            End If

            'Go to next image block
            Try
                ' Columns advance by the whole tile width plus its fraction. Once ScreenX passes
                ' Xpix, column and screen X return to their start values and the next row begins,
                ' and the loop ends when that row would start below Ypix.
                SourceX = SourceX + wx + OverlapX
                ScreenX = CInt(Math.Round(SourceX, 0))
                Zoom_x_Centre += 1

                If ScreenX > Xpix Then
                    SourceX = LeftXScreen
                    ScreenX = LeftXScreen
                    Zoom_x_Centre = LeftXTile
                    SourceY = SourceY + wy + OverlapY
                    ScreenY = CInt(SourceY)
                    Zoom_y_Centre += 1
                    If ScreenY > Ypix Then
                        Exit While
                    End If
                End If

            Catch ex As System.Exception
                LastError = ex
                goPublic.LogError(CStr(goPublic.Script.Name), CStr(goPublic.Script.Version), "World files", "", "Going to next tile failed.", LastError.Message, "", False)
                goPublic.DrawingMap = False
                Return False
            End Try

        End While

        goPublic.DrawingMap = False
        Return True
    End Function

    Public Overrides Sub DrawMapTilesAreas(ByVal g As Graphics)
        Try
            Dim Ap() As RectangleF
            ' One rectangle per tile, spanning the screen pixels of its top-left (Xmin, Ymax) and
            ' bottom-right (Xmax, Ymin) corners. Abs keeps width and height positive whichever way
            ' the conversion runs.
            ReDim Ap(mTiles.Tiles.Count - 1)
            Dim ti As sTileInfo

            For i As Integer = 0 To mTiles.Tiles.Count - 1
                ti = CType(mTiles.Tiles(i), sTileInfo)

                Dim x1 As Integer
                Dim y1 As Integer
                Dim x2 As Integer
                Dim y2 As Integer

                goPublic.MapScreenXYToPix(ti.Xmin, ti.Ymax, x1, y1)
                goPublic.MapScreenXYToPix(ti.Xmax, ti.Ymin, x2, y2)
                Ap(i) = New RectangleF(x1, y1, Math.Abs(x2 - x1), Math.Abs(y2 - y1))
            Next

            ' Alpha 100 out of 255 keeps the map visible under the red fill.
            Dim fb As New SolidBrush(Color.FromArgb(100, 255, 0, 0))
            Dim bp As New Pen(Color.Black, 1)
            g.FillRectangles(fb, Ap)
            g.DrawRectangles(bp, Ap)
            fb.Dispose()
            bp.Dispose()
        Catch ex As System.Exception
            ' Errors are only logged, and LastError is not set.
            goPublic.LogError(CStr(goPublic.Script.Name), CStr(goPublic.Script.Version), "World files", "", "", ex.Message, "", False)
        End Try
    End Sub

    Public Overrides Sub DrawMapTilesLabels(ByVal g As Graphics)
        Try
            Dim Ap() As RectangleF
            Dim lblFont As New Font("Arial", 10)
            ReDim Ap(mTiles.Tiles.Count - 1)
            Dim ti As sTileInfo

            For i As Integer = 0 To mTiles.Tiles.Count - 1
                ti = CType(mTiles.Tiles(i), sTileInfo)

                Dim x1 As Integer
                Dim y1 As Integer
                Dim x2 As Integer
                Dim y2 As Integer

                goPublic.MapScreenXYToPix(ti.Xmin, ti.Ymax, x1, y1)
                goPublic.MapScreenXYToPix(ti.Xmax, ti.Ymin, x2, y2)
                Ap(i) = New RectangleF(x1, y1, Math.Abs(x2 - x1), Math.Abs(y2 - y1))

                Dim sz As SizeF = g.MeasureString(Path.GetFileNameWithoutExtension(ti.Name).ToUpper, lblFont)
                'always break on last dot
                Dim j As Integer = ti.Name.LastIndexOf(".")
                ' The label is the text after the last dot, with any extension dropped,
                ' upper-cased. For example, name region.n12 gives N12, and a name without a dot is
                ' used whole.
                If j <> -1 Then
                    sz = g.MeasureString(Path.GetFileNameWithoutExtension(ti.Name.Substring(j + 1)).ToUpper, lblFont)
                End If
                ' The label box is centred in the tile rectangle and filled yellow behind the red
                ' text.
                Dim xt As Single = x1 + (x2 - x1) / 2 - sz.Width / 2
                Dim yt As Single = y1 + (y2 - y1) / 2 - sz.Height / 2
                g.FillRectangle(Brushes.Yellow, xt, yt, sz.Width, sz.Height)
                If j <> -1 Then
                    g.DrawString(Path.GetFileNameWithoutExtension(ti.Name.Substring(j + 1)).ToUpper, lblFont, Brushes.Red, New Point(xt, yt))
                Else
                    g.DrawString(Path.GetFileNameWithoutExtension(ti.Name).ToUpper, lblFont, Brushes.Red, New Point(xt, yt))
                End If

            Next
            lblFont.Dispose()

            ' The translucent dark fill and yellow outline are drawn after all labels, so they
            ' cover the labels as well as the tiles.
            Dim fb As New SolidBrush(Color.FromArgb(100, 0, 0, 0))
            Dim bp As New Pen(Color.Yellow, 2)
            g.FillRectangles(fb, Ap)
            g.DrawRectangles(bp, Ap)
            fb.Dispose()
            bp.Dispose()
        Catch ex As System.Exception
            goPublic.LogError(CStr(goPublic.Script.Name), CStr(goPublic.Script.Version), "World files", "", "", ex.Message, "", False)
        End Try
    End Sub

    Public Overrides Function GetCopyright(ByRef MapSource As String, ByRef cImage As Image) As Boolean
        LastError = Nothing

        Try
            MapSource = qMap.mSource
            cImage = goPublic.ByteArrayToImage(qMap.qmCopyright)
            Return True
        Catch ex As System.Exception
            LastError = ex
            goPublic.LogError(CStr(goPublic.Script.Name), CStr(goPublic.Script.Version), "World files", "", "", LastError.Message, "", False)
            Return False
        End Try
    End Function

    Public Overrides Function GetNavigator(ByRef X1 As Double, ByRef Y1 As Double, ByRef X2 As Double, ByRef Y2 As Double) As Image
        ' The navigator extent comes back through the ByRef arguments. The image is a clone, so
        ' the caller owns it and may dispose it without affecting mNavigator.
        X1 = qMap.mGrayArray.Xmin
        Y1 = qMap.mGrayArray.Ymin
        X2 = qMap.mGrayArray.Xmax
        Y2 = qMap.mGrayArray.Ymax

        If mNavigator IsNot Nothing Then
            Return CType(mNavigator.Clone(), Image)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns the map extent as loaded, with the correction offsets already added.
    ''' </summary>
    Public Sub GetMapRect(ByRef X1 As Double, ByRef Y1 As Double, ByRef X2 As Double, ByRef Y2 As Double)
        X1 = qMap.mQuoArray.Xmin
        Y1 = qMap.mQuoArray.Ymin
        X2 = qMap.mQuoArray.Xmax
        Y2 = qMap.mQuoArray.Ymax
    End Sub

#Region "Properties"

    Public Overrides ReadOnly Property Xc() As Double
        Get
            ' Centre of the corrected map extent on the X axis.
            Return (qMap.mQuoArray.Xmin + qMap.mQuoArray.Xmax) / 2
        End Get
    End Property
    Public Overrides ReadOnly Property Yc() As Double
        Get
            Return (qMap.mQuoArray.Ymin + qMap.mQuoArray.Ymax) / 2
        End Get
    End Property
    ''' <summary>
    ''' Midpoint of the header's zoom range, not of mMinZoom and mMaxZoom as Load may have
    ''' overridden them. For example, 0.5 and 4 give 2.25.
    ''' </summary>
    Public Overrides ReadOnly Property ZoomFactor() As Double
        Get
            Return (qMap.qmMinZoom + qMap.qmMaxZoom) / 2.0F
        End Get
    End Property

#End Region

    <Browsable(False)> _
    Public ReadOnly Property MapTilesCount() As Integer
        Get
            ' Counts the tiles read from the info file, including those that are not purchased.
            Return mTiles.Tiles.Count
        End Get
    End Property
    <LocalDescription(107)> _
    <Browsable(True)> _
    <DesignOnly(False)> _
    <Bindable(False)> _
    <TypeConverter(GetType(YesNoTypeConverter))> _
    <[ReadOnly](False)> _
    <LocalCategory(151, "A.")> _
    <DefaultValue(True)> _
    <LocalDisplayName(106, "01.")> _
    Public Overrides Property Visible() As Boolean
        Get
            Return mVisible
        End Get
        Set(value As Boolean)
            mVisible = value

            'next lines are required in order to connect tree node with layers
            Dim n As Node = My.Forms.frmMain.fExplorer.treeMaps.GetNodeFromKey(Key)
            If n IsNot Nothing Then
                ' SuppressAfterCheckEvent is True only while the node's Checked value is being
                ' set, and is reset right after.
                goPublic.SuppressAfterCheckEvent = True
                n.Checked = value
                goPublic.SuppressAfterCheckEvent = False
            End If
        End Set
    End Property
    <[ReadOnly](False)> _
    <Browsable(True)> _
    <DesignOnly(False)> _
    <Bindable(False)> _
    <TypeConverter(GetType(YesNoTypeConverter))> _
    <DefaultValue(True)> _
    <LocalDescription(1204)> _
    <LocalCategory(151, "A.")> _
    <LocalDisplayName(1203, "02.")> _
    Public Overrides Property ForceZoomIn() As Boolean
        Get
            Return mForceZoomIn
        End Get
        Set(value As Boolean)
            ' Read by DrawMap's zoom gate together with ForceZoomOut.
            mForceZoomIn = value
        End Set
    End Property
    <LocalDescription(1206)> _
    <DesignOnly(False)> _
    <[ReadOnly](False)> _
    <Browsable(True)> _
    <Bindable(False)> _
    <LocalDisplayName(1205, "03.")> _
    <LocalCategory(151, "A.")> _
    <TypeConverter(GetType(YesNoTypeConverter))> _
    <DefaultValue(False)> _
    Public Overrides Property ForceZoomOut() As Boolean
        Get
            Return mForceZoomOut
        End Get
        Set(value As Boolean)
            mForceZoomOut = value
        End Set
    End Property
    <[ReadOnly](False)> _
    <Bindable(False)> _
    <DesignOnly(False)> _
    <LocalCategory(151, "A.")> _
    <LocalDescription(1278)> _
    <DefaultValue(100)> _
    <Browsable(True)> _
    <LocalDisplayName(1277, "04.")> _
    Public Overrides Property Opacity() As Integer
        Get
            ' Kept as a fraction from 0 to 1 and shown as a percentage. For example, 45 stores
            ' 0.45, 150 is clamped to 1 and reads back as 100, and -10 is clamped to 0, which
            ' makes DrawMap draw nothing.
            Return CInt(mOpacity * 100)
        End Get
        Set(value As Integer)
            mOpacity = CSng(value / 100)
            If mOpacity < 0 Then mOpacity = 0
            If mOpacity > 1 Then mOpacity = 1
        End Set
    End Property
    <[ReadOnly](False)> _
    <Browsable(True)> _
    <DesignOnly(False)> _
    <Bindable(False)> _
    <LocalCategory(115, "B.")> _
    <TypeConverter(GetType(YesNoTypeConverter))> _
    <LocalDisplayName(110, "05.")> _
    <LocalDescription(111)> _
    <DefaultValue(False)> _
    Public Overrides Property UseInPicture() As Boolean
        Get
            Return mUseInPicture
        End Get
        Set(value As Boolean)
            mUseInPicture = value
        End Set
    End Property
    <[ReadOnly](True)> _
    <Browsable(True)> _
    <DesignOnly(False)> _
    <Bindable(False)> _
    <LocalDescription(1441)> _
    <LocalCategory(1439, "C.")> _
    <TypeConverter(GetType(YesNoTypeConverter))> _
    <DefaultValue(False)> _
    <LocalDisplayName(1440, "06.")> _
    Public Overrides ReadOnly Property MapHasTiles() As Boolean
        Get
            ' True once at least one tile has been read from the info file.
            If mTiles.Tiles.Count > 0 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    <LocalDisplayName(1442, "07.")> _
    <DefaultValue(False)> _
    <TypeConverter(GetType(YesNoTypeConverter))> _
    <LocalCategory(1439, "C.")> _
    <LocalDescription(1443)> _
    <Bindable(False)> _
    <DesignOnly(False)> _
    <Browsable(True)> _
    <[ReadOnly](False)> _
    Public Overrides Property DrawTiles() As Boolean
        Get
            ' Tile outlines can be switched on only when tiles were read. With none, the setter
            ' ignores the value and the getter reports False.
            If mTiles.Tiles.Count > 0 Then
                Return mDrawTiles
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            If mTiles.Tiles.Count > 0 Then
                mDrawTiles = value
            End If
        End Set
    End Property
    <[ReadOnly](False)> _
    <Browsable(True)> _
    <DesignOnly(False)> _
    <Bindable(False)> _
    <LocalDescription(1767)> _
    <LocalCategory(1439, "C.")> _
    <TypeConverter(GetType(YesNoTypeConverter))> _
    <DefaultValue(False)> _
    <LocalDisplayName(1766, "08.")> _
    Public Overrides Property DrawLabels() As Boolean
        Get
            ' Same rule as DrawTiles: labels stay off and the setter has no effect while the tile
            ' list is empty.
            If mTiles.Tiles.Count > 0 Then
                Return mDrawLabels
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            If mTiles.Tiles.Count > 0 Then
                mDrawLabels = value
            End If
        End Set
    End Property
    <Browsable(False)> _
    Public Overrides Property OfflineMode() As Boolean
        Get
            ' Always reports False, and the setter discards the value.
            Return False
        End Get
        Set(value As Boolean)

        End Set
    End Property
End Class
