Imports Zennoza
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Text
Imports System.Xml

Namespace Global.MapTypes

    ''' <summary>
    ''' Map layer built from three files in FolderPath, each decrypted with Password: a header, a
    ''' style list and a tile list. Each tile holds block-indexed vector primitives, which are read
    ''' from disk only while their bounds overlap the visible area. Load must succeed before
    ''' drawing. Each DrawMap first updates tile and block visibility, then paints what those
    ''' updates loaded.
    ''' </summary>
    Friend Class NestedMxt
        Inherits cMap

        ''' <summary>
        ''' One row of the style file, turned into ready-to-use GDI+ objects. Primitives look a
        ''' style up by Id and keep a copy of the structure. The Pen and brush fields are
        ''' references, so every copy shares the same drawing objects.
        ''' </summary>
        Public Structure MapStyle
            Public Id As Integer
            Public Name As String
            ''' <summary>
            ''' The descriptive text fields are private, so the grid sees them only through the
            ''' read-only Info properties below.
            ''' </summary>
            Private mTheme As String
            Private mKind As String
            Private mDescriptiveGroup As String
            Private mDescriptiveTerm As String
            Private mMake As String
            Public SymbolSize As SizeF
            Public SymbolImage As Image
            Public LineColor As Color
            Public LineWidth As Single
            ''' <summary>
            ''' Holds the parsed pattern after it is scaled by 10; the same array is assigned to
            ''' LinePen.
            ''' </summary>
            Public DashPattern() As Single
            Public LinePen As Pen
            Public FillColor As Color
            Public FillBrush As SolidBrush
            Public TextureFill As TextureBrush
            Public TextColor As Color
            Public TextBrush As SolidBrush
            Public FontStyleName As String

#Region "Properties"
            ''' <summary>
            ''' The setter discards the value. The text comes only from column 3 of the style row,
            ''' and the ReadOnly attribute keeps the grid from offering an edit.
            ''' </summary>
            <LocalCategory("Info", "A.")>
            <DisplayName("01. Type")>
            <Browsable(True)>
            <[ReadOnly](True)>
            Public Property Kind As String
                Get
                    Return mKind
                End Get
                Set(ByVal value As String)
                End Set
            End Property

            <LocalCategory("Info", "A.")>
            <DisplayName("02. Theme")>
            <Browsable(True)>
            <[ReadOnly](True)>
            Public Property Theme As String
                Get
                    Return mTheme
                End Get
                Set(ByVal value As String)
                End Set
            End Property


            <LocalCategory("Info", "A.")>
            <DisplayName("03. Descriptive Group")>
            <Browsable(True)>
            <[ReadOnly](True)>
            Public Property DescriptiveGroup As String
                Get
                    Return mDescriptiveGroup
                End Get
                Set(ByVal value As String)
                End Set
            End Property


            <LocalCategory("Info", "A.")>
            <DisplayName("04. Descriptive Term")>
            <Browsable(True)>
            <[ReadOnly](True)>
            Public Property DescriptiveTerm As String
                Get
                    Return mDescriptiveTerm
                End Get
                Set(ByVal value As String)
                End Set
            End Property


            <LocalCategory("Info", "A.")>
            <DisplayName("05. Make")>
            <Browsable(True)>
            <[ReadOnly](True)>
            Public Property Make As String
                Get
                    Return mMake
                End Get
                Set(ByVal value As String)
                End Set
            End Property

            ''' <summary>
            ''' Defaults to False, so a MapStyle made from Nothing (as FindStyle returns for an
            ''' unknown id) is never drawn. The constructor sets it True for parsed rows.
            ''' </summary>
            Private isVisible As Boolean

            <LocalDescription(1443)>
            <DisplayName("06. Visible")>
            <LocalCategory("Settings", "B.")>
            <Browsable(True)>
            <Bindable(False)>
            <DesignOnly(False)>
            <[ReadOnly](False)>
            <DefaultValue(False)>
            <TypeConverter(GetType(YesNoTypeConverter))>
            Public Property Visible As Boolean
                Get
                    Return isVisible
                End Get
                Set(ByVal value As Boolean)
                    ' Setting the flag asks for a full screen redraw straight after the new value
                    ' is stored.
                    isVisible = value
                    RedrawScreen(True, True, True, False, True)
                End Set
            End Property

#End Region

            ''' <summary>
            ''' Gives the text used when a style is listed, e.g. Id 3 and Name Roads give "3 Roads".
            ''' </summary>
            Overrides Function ToString() As String
                Return Id.ToString + " " + Name
            End Function

            ''' <summary>
            ''' Builds a style from one comma-split row. Indexes 0 to 15 are read by position, so a
            ''' shorter row throws IndexOutOfRangeException. A non-numeric Id, size or width throws
            ''' FormatException, which LoadStyles catches. Image columns hold file names relative to
            ''' qrcodefolder.
            ''' </summary>
            Public Sub New(ByRef a() As String, ByRef qrcodefolder As String)

                Id = Convert.ToInt32(a(0))
                Name = a(1)
                mTheme = a(2)
                mKind = a(3)
                mDescriptiveGroup = a(4)
                mDescriptiveTerm = a(5)
                mMake = a(6)


                ' The size column is divided by 5 and used for both sides: "25" gives a 5 x 5
                ' symbol. An empty column leaves SymbolSize at zero, and bitmap primitives then
                ' draw with zero height.
                If a(7) <> "" Then
                    Dim sc As Single = Convert.ToSingle(a(7)) / 5
                    SymbolSize = New SizeF(sc, sc)
                End If


                If a(8) <> "" Then
                    SymbolImage = Image.FromFile(qrcodefolder & "\" & a(8))
                End If

                ' A pen is built when any of the colour, width or dash columns is filled, and the
                ' width must then parse as a number. An empty colour column with a width gives a
                ' transparent pen through ParseColor.
                If a(9) <> "" Or a(10) <> "" Or a(11) <> "" Then
                    LineColor = ParseColor(a(9))
                    LineWidth = Convert.ToSingle(a(10))
                    LinePen = New Pen(New SolidBrush(LineColor), LineWidth)
                    If a(11) <> "" Then
                        DashPattern = ParseDashes(a(11))
                        ' Dash lengths are scaled by 10 before use, so "1|2" becomes 10 and 20.
                        ' GDI+ reads these as multiples of the pen width.
                        For i = 0 To DashPattern.Length - 1
                            DashPattern(i) = DashPattern(i) * 10
                        Next
                        LinePen.DashPattern = DashPattern
                    End If
                Else
                    LinePen = Nothing
                End If

                If a(12) <> "" Then
                    FillColor = ParseColor(a(12))
                    FillBrush = New SolidBrush(FillColor)
                Else
                    FillBrush = Nothing
                End If

                ' The texture file is opened, wrapped in a TextureBrush and disposed straight
                ' away. Polygons then transform this one brush on each draw.
                If a(13) <> "" Then
                    Dim imm As Image = Image.FromFile(qrcodefolder & "\" & a(13))
                    TextureFill = New TextureBrush(imm)
                    imm.Dispose()
                Else
                    TextureFill = Nothing
                End If
                ' Without a text colour, TextBrush stays Nothing and TextPrimitive.Draw skips
                ' every label of this style.
                If a(14) <> "" Then
                    TextColor = ParseColor(a(14))
                    TextBrush = New SolidBrush(TextColor)
                End If

                ' TextPrimitive.Draw compares column 15 to "Standard Italic"; any other value
                ' gives an upright font.
                FontStyleName = a(15)

                ' Only parsed styles start visible; see isVisible for the default case.
                isVisible = True

            End Sub

            Private Function LoadImageFile(ByRef w As String) As Image
                Dim fb() As Byte
                fb = System.IO.File.ReadAllBytes(w)
                Return ByteArrayToImage(fb)
            End Function

            ''' <summary>
            ''' Accepts "R|G|B" or "A|R|G|B" with components 0 to 255. "255|0|0" gives opaque red
            ''' and "128|0|0|255" half-transparent blue. Any other part count, including text with
            ''' no "|", gives Color.Transparent. Each part goes through Single and is narrowed to
            ''' Integer for Color.FromArgb.
            ''' </summary>
            Private Function ParseColor(ByRef C As String) As Color
                Dim cn As String() = C.Split("|"c)
                If cn.Length = 3 Then
                    Return Color.FromArgb(Convert.ToSingle(cn(0)), Convert.ToSingle(cn(1)), Convert.ToSingle(cn(2)))
                ElseIf cn.Length = 4 Then
                    Return Color.FromArgb(Convert.ToSingle(cn(0)), Convert.ToSingle(cn(1)), Convert.ToSingle(cn(2)), Convert.ToSingle(cn(3)))
                Else
                    Return Color.Transparent
                End If
            End Function

            ''' <summary>
            ''' Splits on "|" into one Single per part, so "3|1.5" gives {3, 1.5}. A part that is
            ''' not a number throws FormatException.
            ''' </summary>
            Private Function ParseDashes(ByRef N As String) As Single()
                Dim re() As String = N.Split("|"c)
                Dim ni(re.Length - 1) As Single
                For i = 0 To re.Length - 1
                    ni(i) = Convert.ToSingle(re(i))
                Next
                Return ni
            End Function

        End Structure



#Region "Draw Map and Draw Labels"
        ''' <summary>
        ''' Axis-aligned rectangle in map units, with Y growing upward (Top above Bottom). Width and
        ''' Height are cached and recomputed by every setter and by the constructor, so they always
        ''' equal Right - Left and Top - Bottom. New(10, 20, 30, 50) gives width 20 and height 30.
        ''' </summary>
        Private Structure MapBounds
            Private mLeft As Double
            Private mBottom As Double
            Private mRight As Double
            Private mTop As Double

            Private mWidth As Double
            Private mHeight As Double

            ''' <summary>
            ''' Arguments are left, bottom, right, top, the order in which the header, the block
            ''' table and the tile XML supply them.
            ''' </summary>
            Public Sub New(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double)
                mLeft = x1
                mBottom = y1
                mRight = x2
                mTop = y2
                UpdateWidth()
                UpdateHeight()
            End Sub

            Public Function Top() As Double
                Return mTop
            End Function

            Public Function Bottom() As Double
                Return mBottom
            End Function

            Public Function Left() As Double
                Return mLeft
            End Function

            Public Function Right() As Double
                Return mRight
            End Function

            Public Function Width() As Double
                Return mWidth
            End Function

            Public Function Height() As Double
                Return mHeight
            End Function

            Public Sub SetTop(ByVal value As Double)
                mTop = value
                UpdateHeight()
            End Sub

            Public Sub SetBottom(ByVal value As Double)
                mBottom = value
                UpdateHeight()
            End Sub

            Public Sub SetLeft(ByVal value As Double)
                mLeft = value
                UpdateWidth()
            End Sub

            Public Sub SetRight(ByVal value As Double)
                mRight = value
                UpdateWidth()
            End Sub

            Private Sub UpdateWidth()
                mWidth = mRight - mLeft
            End Sub

            Private Sub UpdateHeight()
                mHeight = mTop - mBottom
            End Sub

        End Structure

        ''' <summary>
        ''' One tile file listed in the tiles XML. Until its header is read, blocks holds a single
        ''' placeholder block carrying the XML bounds with zero offset, length and count. ReadHeader
        ''' replaces that placeholder with the file's own block table. Nothing is drawn unless the
        ''' tile is subscribed, and its file stream is open only while the tile overlaps the screen.
        ''' </summary>
        Private Class MapTile

            Private tileName As String
            Private filePath As String
            Private tileNote As String
            Private subscribed As Boolean

            Private subscription As cSubscription

            Private isInView As Boolean
            Private loaded As Boolean

            ''' <summary>
            ''' Opened lazily in Update and shared by every block of this tile for its reads. It is
            ''' closed when the tile leaves the view, or by CloseFile.
            ''' </summary>
            Private fileStream As FileStream

            Private compressed As Boolean
            Private encrypted As Boolean

            Private password As String
            Private headerRead As Boolean
            Private blockCount As Integer
            Private blocks() As DataBlock

            Public Sub New(ByVal name As String, ByVal qmsPath As String, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal note As String, ByVal hasSubscription As Boolean, Optional ByVal encPass As String = "")
                loaded = False
                compressed = False
                encrypted = False
                password = ""

                ' The placeholder block lets GetBounds, DrawCenterCross and CenterOnMap work
                ' before the file is ever opened.
                ReDim blocks(0)

                tileName = name
                filePath = qmsPath

                blocks(0) = New DataBlock(New MapBounds(x1, y1, x2, y2), 0, 0, 0)

                tileNote = note
                isInView = False
                subscribed = hasSubscription

                subscription = Nothing
                loaded = False
                headerRead = False
                fileStream = Nothing
                password = encPass
            End Sub

            Public Function GetName() As String
                Return tileName
            End Function

            Public Function GetFilePath() As String
                Return filePath
            End Function

            ''' <summary>
            ''' Returns the first block's bounds: the XML extent before ReadHeader, and the first
            ''' stored block's extent after it.
            ''' </summary>
            Public Function GetBounds() As MapBounds
                Return blocks(0).GetBounds()
            End Function

            ''' <summary>
            ''' Must run before Draw in each pass, because Draw relies on isInView and on the
            ''' primitives the blocks load here. Only ScreenBounds and EncPass are used. Blocks read
            ''' with the compressed and encrypted flags taken from this tile's header.
            ''' </summary>
            Public Sub Update(ByVal ZoomRatio As Double, ByVal ScreenBounds As MapBounds, ByVal InView As Boolean, ByVal DataFolder As String, ByVal EncPass As String)

                ' An unsubscribed tile keeps the isInView False set at construction, so it never
                ' opens a file or draws.
                If subscribed = False Then Exit Sub

                Dim myBounds As MapBounds = blocks(0).GetBounds()

                ' Overlap is tested against the placeholder's or first block's bounds, not against
                ' every block.
                isInView = Intersects(myBounds.Left(), myBounds.Bottom(), myBounds.Right(), myBounds.Top(), ScreenBounds.Left(), ScreenBounds.Bottom(), ScreenBounds.Right(), ScreenBounds.Top())
                If isInView Then
                    ' The stream must exist before ReadHeader, which reads through it.
                    If fileStream Is Nothing Then fileStream = File.OpenRead(filePath)
                    If headerRead = False Then ReadHeader()

                    ' Each block tests its own overlap and then loads or drops its primitives.
                    For Each Kr As DataBlock In blocks
                        Kr.Update(ScreenBounds, fileStream, compressed, encrypted, EncPass)
                    Next
                Else
                    ' Leaving the view releases the file handle. The blocks keep whatever
                    ' primitives they hold until a later Update with an open stream drops or
                    ' reloads them.
                    If Not (fileStream Is Nothing) Then
                        fileStream.Close()
                        fileStream.Dispose()
                        fileStream = Nothing
                    End If
                End If

            End Sub

            ''' <summary>
            ''' Reads a fixed layout. Byte 20 holds the Int32 encrypted flag and byte 24 the Int32
            ''' compressed flag; 1 means set and anything else means clear. Byte 40 holds the block
            ''' count. From byte 44 comes one 52-byte entry per block: left, bottom, right, top as
            ''' Double, then data offset and data length as Int64, then primitive count as Int32.
            ''' </summary>
            Private Function ReadHeader() As Boolean

                ' The reader wraps the tile's shared stream and is left open, since disposing a
                ' BinaryReader also closes its stream.
                Dim br As New BinaryReader(fileStream)

                br.BaseStream.Seek(20, SeekOrigin.Begin)
                encrypted = br.ReadInt32() = 1
                compressed = br.ReadInt32() = 1

                br.BaseStream.Seek(40, SeekOrigin.Begin)

                blockCount = br.ReadInt32()
                ' The count must fit in the file. A 200-byte file holds (200 - 44) \ 52 = 3
                ' entries, so a count of 4, or any negative count, throws InvalidDataException
                ' before allocation.
                If blockCount < 0 OrElse CLng(blockCount) > (br.BaseStream.Length - 44L) \ 52L Then
                    Throw New InvalidDataException()
                End If
                ' A count of zero gives an empty array.
                ReDim blocks(0 To blockCount - 1)

                For i = 0 To blocks.Length - 1
                    ' VB evaluates arguments left to right, so the four Doubles, two Int64 values
                    ' and one Int32 are consumed in file order.
                    blocks(i) = New DataBlock(New MapBounds(br.ReadDouble(), br.ReadDouble(), br.ReadDouble(), br.ReadDouble()), br.ReadInt64(), br.ReadInt64(), br.ReadInt32())
                Next

            End Function

            Private Function Load() As Boolean

            End Function

            Private Function Release() As Boolean
            End Function

            Private Function CanLoad() As Boolean
                Return True
            End Function

            Private Function CanDraw() As Boolean
                Return True
            End Function

            ''' <summary>
            ''' Skips the tile unless the last Update found it in view. Blocks with no loaded
            ''' primitives draw nothing.
            ''' </summary>
            Public Sub Draw(ByVal ScreenBounds As MapBounds, ByVal ZoomFactorX As Double, ByVal ZoomFactorY As Double, ByRef g As Graphics)
                If isInView = False Then Exit Sub
                For Each Kr As DataBlock In blocks
                    Kr.Draw(ScreenBounds, ZoomFactorX, ZoomFactorY, g)
                Next
            End Sub

            ''' <summary>
            ''' Inclusive overlap test per axis: two intervals overlap when an end of either lies
            ''' inside the other. Tile x 0..10 and screen x 5..20 overlap because 10 lies in 5..20.
            ''' A screen wholly inside the tile is caught by the screen's own ends. Shared edges
            ''' count as overlap.
            ''' </summary>
            Private Function Intersects(ByVal left1 As Double, ByVal bottom1 As Double, ByVal right1 As Double, ByVal top1 As Double, ByVal left2 As Double, ByVal bottom2 As Double, ByVal right2 As Double, ByVal top2 As Double) As Boolean
                Dim p0 As Object = InRange(left1, left2, right2) Or InRange(right1, left2, right2) Or InRange(left2, left1, right1) Or InRange(right2, left1, right1)
                Dim p1 As Object = InRange(bottom1, bottom2, top2) Or InRange(top1, bottom2, top2) Or InRange(bottom2, bottom1, top1) Or InRange(top2, bottom1, top1)

                Return (p0 And p1)
            End Function

            Private Function InRange(ByVal value As Double, ByVal low As Double, ByVal high As Double) As Boolean
                Return value >= low And value <= high
            End Function

            ''' <summary>
            ''' Marks the centre of the first block's bounds: 0..10 by 0..4 gives the point (5, 2).
            ''' </summary>
            Public Sub DrawCenterCross(ByVal crdSys As Integer)
                Dim b As MapBounds = blocks(0).GetBounds()
                DrawCross(crdSys, b.Left() + b.Width() / 2, b.Bottom() + b.Height() / 2)
            End Sub

            ''' <summary>
            ''' Centres the view on the same point that DrawCenterCross marks; the True argument is
            ''' passed straight to CenterMap.
            ''' </summary>
            Public Sub CenterOnMap(ByVal crdSys As Integer)
                Dim b As MapBounds = blocks(0).GetBounds()
                CenterMap(crdSys, b.Left() + b.Width() / 2, b.Bottom() + b.Height() / 2, True)
            End Sub

            Public Function IsSubscribed() As Boolean
                Return subscribed
            End Function

            Public Function GetSubscription() As cSubscription
                Return subscription
            End Function

            ''' <summary>
            ''' Releases the stream without touching the blocks, so the next Update that finds the
            ''' tile in view reopens the file.
            ''' </summary>
            Public Sub CloseFile()
                If fileStream IsNot Nothing Then
                    fileStream.Close()
                    fileStream.Dispose()
                    fileStream = Nothing
                End If
            End Sub

            ''' <summary>
            ''' One entry of a tile's block table: an extent plus the place where its primitive
            ''' records sit in the file. primitives acts as a cache: a non-empty list means the
            ''' block is loaded. The list is cleared whenever the block is out of view or no stream
            ''' is given.
            ''' </summary>
            Private Class DataBlock
                Private isVisible As Boolean
                Private blockBounds As MapBounds
                Private offset As Long
                Private length As Long
                Private primitiveCount As Integer
                Private primitives As New List(Of Primitive)

                Public Sub New(ByVal bounds As MapBounds, ByVal dataOffset As Long, ByVal dataLength As Long, ByVal count As Integer)
                    blockBounds = bounds
                    offset = dataOffset
                    length = dataLength
                    primitiveCount = count
                End Sub

                Public Function GetBounds() As MapBounds
                    Return blockBounds
                End Function

                ''' <summary>
                ''' Loads on demand. When the block overlaps the screen and nothing is cached, it
                ''' seeks to offset and reads primitiveCount records. Each record is an Int32 type
                ''' tag followed by data read by the matching primitive. Encrypted blocks are first
                ''' read as length bytes and decrypted in memory, and compressed data is unzipped
                ''' before parsing.
                ''' </summary>
                Public Function Update(ByRef ScreenBounds As MapBounds, ByRef fs As FileStream, ByRef Compressed As Boolean, ByRef Encrypted As Boolean, ByRef EncPass As String) As Boolean

                    If fs IsNot Nothing Then
                        isVisible = Intersects(blockBounds, ScreenBounds)
                        If isVisible Then
                            ' An empty list triggers a reload. A block whose records were all
                            ' Invalid or PluginData tags is therefore read again on every Update.
                            If primitives.Count = 0 Then
                                ' The seek is needed because the stream is shared, and the
                                ' previous block's read left the position elsewhere.
                                fs.Seek(offset, SeekOrigin.Begin)
                                Dim br As New BinaryReader(fs)

                                If Encrypted = True Then
                                    Dim bd() As Byte = br.ReadBytes(Convert.ToInt32(length))
                                    Dim ms As New MemoryStream(bd)

                                    Dim tms As New MemoryStream

                                    ' The decrypted bytes land in tms, which then serves as both
                                    ' source and target of UnZip when the header marks
                                    ' compression.
                                    goPublic.Security.DecryptStreamFromMemory(ms, EncPass, tms)
                                    If Compressed = True Then goPublic.Zip.SevenZip.UnZip(tms, tms)


                                    Dim tbr As New BinaryReader(tms)
                                    For i = 0 To primitiveCount - 1
                                        Select Case tbr.ReadInt32
                                            ' Invalid and PluginData tags add nothing and read no
                                            ' further bytes, so the next tag is read straight
                                            ' after them.
                                            Case PrimitiveType.Invalid

                                            Case PrimitiveType.RawBitmap

                                                primitives.Add(New RawBitmapPrimitive(tbr))

                                            Case PrimitiveType.LineList
                                                primitives.Add(New LinePrimitive(tbr))
                                            Case PrimitiveType.Polygon
                                                primitives.Add(New PolygonPrimitive(tbr))
                                            Case PrimitiveType.PolyPolygon
                                                primitives.Add(New PolyPolygonPrimitive(tbr))
                                            Case PrimitiveType.Text
                                                primitives.Add(New TextPrimitive(tbr))
                                            Case PrimitiveType.RAWBitmapEx
                                                primitives.Add(New RotatedBitmapPrimitive(tbr))
                                            Case PrimitiveType.PluginData

                                        End Select
                                    Next


                                Else

                                    ' Compressed but not encrypted: exactly length bytes are read
                                    ' and unzipped, and parsing switches to a reader over the
                                    ' result. Uncompressed data is parsed straight from the file
                                    ' at offset.
                                    If Compressed = True Then br = New BinaryReader(New MemoryStream(goPublic.Zip.SevenZip.UnZip(br.ReadBytes(Convert.ToInt32(length)))))
                                    For i = 0 To primitiveCount - 1

                                        Select Case br.ReadInt32
                                            Case PrimitiveType.Invalid

                                            Case PrimitiveType.RawBitmap

                                                primitives.Add(New RawBitmapPrimitive(br))

                                            Case PrimitiveType.LineList
                                                primitives.Add(New LinePrimitive(br))
                                            Case PrimitiveType.Polygon
                                                primitives.Add(New PolygonPrimitive(br))
                                            Case PrimitiveType.PolyPolygon
                                                primitives.Add(New PolyPolygonPrimitive(br))
                                            Case PrimitiveType.Text
                                                primitives.Add(New TextPrimitive(br))
                                            Case PrimitiveType.RAWBitmapEx
                                                primitives.Add(New RotatedBitmapPrimitive(br))
                                            Case PrimitiveType.PluginData

                                        End Select

                                    Next
                                End If
                            End If

                        Else
                            ' Out of view, the cached primitives are dropped and stay freed until
                            ' the block comes back.
                            primitives.Clear()
                        End If
                    Else
                        ' Without an open stream nothing can be read, so the block counts as
                        ' hidden and empty.
                        isVisible = False
                        primitives.Clear()
                    End If


                End Function

                ''' <summary>
                ''' Draws the cached primitives in file order, so later records paint over earlier
                ''' ones.
                ''' </summary>
                Public Function Draw(ByVal ScreenBounds As MapBounds, ByVal ZoomFactorX As Double, ByVal ZoomFactorY As Double, ByRef g As Graphics) As Boolean
                    If primitives.Count > 0 Then
                        For Each KH As Primitive In primitives
                            KH.Draw(ScreenBounds, ZoomFactorX, ZoomFactorY, g)
                        Next
                    End If
                End Function


                ''' <summary>
                ''' Inclusive test of the block against the screen. X and Y are checked separately,
                ''' both must hold, and edges that only touch count.
                ''' </summary>
                Protected Function Intersects(ByVal r1 As MapBounds, ByVal r2 As MapBounds) As Boolean
                    Dim p0 As Object = InRange(r1.Left(), r2.Left(), r2.Right()) Or InRange(r1.Right(), r2.Left(), r2.Right()) Or InRange(r2.Left(), r1.Left(), r2.Right()) Or InRange(r2.Right(), r1.Left(), r1.Right())
                    Dim p1 As Object = InRange(r1.Bottom(), r2.Bottom(), r2.Top()) Or InRange(r1.Top(), r2.Bottom(), r2.Top()) Or InRange(r2.Bottom(), r1.Bottom(), r1.Top()) Or InRange(r2.Top(), r1.Bottom(), r1.Top())

                    Return (p0 And p1)

                End Function

                Protected Function InRange(ByVal value As Double, ByVal low As Double, ByVal high As Double) As Object
                    Return value >= low And value <= high
                End Function
            End Class

            ''' <summary>
            ''' Base of every drawable record. Its only constructor takes the reader, so each
            ''' derived constructor must chain to it as its first statement. Every record body
            ''' therefore starts with a label string and an Int32 style id.
            ''' </summary>
            Private MustInherit Class Primitive
                Protected label As String
                Protected style As MapStyle

                ''' <summary>
                ''' Each override maps a map point to pixels as (x - screen left) / zoomX and
                ''' (screen top - y) / zoomY, so a larger y lands higher on screen.
                ''' </summary>
                MustOverride Function Draw(ByVal ScreenBounds As MapBounds, ByRef ZoomFactorX As Double, ByRef ZoomFactorY As Double, ByRef g As Graphics) As Boolean
                Sub New(ByRef a As BinaryReader)
                    label = a.ReadString
                    ' The id is turned into text, and FindStyle compares it back to the integer
                    ' Id.
                    Dim p As String = a.ReadInt32
                    style = FindStyle(p)
                End Sub

                Protected Function InRange(ByVal value As Double, ByVal low As Double, ByVal high As Double) As Object
                    Return value >= low And value <= high
                End Function

                Protected Function Intersects(ByVal r1 As MapBounds, ByVal r2 As MapBounds) As Boolean

                    Dim p0 As Object = InRange(r1.Left(), r2.Left(), r2.Right()) Or InRange(r1.Right(), r2.Left(), r2.Right()) Or InRange(r2.Left(), r1.Left(), r2.Right()) Or InRange(r2.Right(), r1.Left(), r1.Right())
                    Dim p1 As Object = InRange(r1.Bottom(), r2.Bottom(), r2.Top()) Or InRange(r1.Top(), r2.Bottom(), r2.Top()) Or InRange(r2.Bottom(), r1.Bottom(), r1.Top()) Or InRange(r2.Top(), r1.Bottom(), r1.Top())

                    Return (p0 And p1)

                End Function

                ''' <summary>
                ''' Linear search of the shared styles list; with duplicate Ids, the first match
                ''' wins. With no match it returns a default MapStyle whose Visible is False and
                ''' whose pens and brushes are Nothing, so the primitive never draws. The structure
                ''' is copied into the primitive when its block loads.
                ''' </summary>
                Protected Function FindStyle(ByRef id As String) As MapStyle
                    For Each vv As MapStyle In styles
                        If vv.Id = id Then
                            Return vv
                        End If
                    Next
                    Return Nothing
                End Function

            End Class

            Private Structure MapPoint
                Public X As Double
                Public Y As Double

                Public Sub New(ByVal px As Double, ByVal py As Double)
                    X = px
                    Y = py
                End Sub
            End Structure

            Private Partial Class RawBitmapPrimitive
                Inherits Primitive

                Private position As MapPoint
                Public Overrides Function Draw(ByVal ScreenBounds As MapBounds, ByRef ZoomFactorX As Double, ByRef ZoomFactorY As Double, ByRef g As Graphics) As Boolean
                    If style.Visible And style.SymbolImage IsNot Nothing Then

                        ' The width keeps the image's aspect ratio at the style's symbol height. A
                        ' 40 x 20 image with symbol height 5 at zoom 0.5 gives w = 40 * 5 / 20 /
                        ' 0.5 = 20 and h = 5 / 0.5 = 10 pixels.
                        Dim w As Object = (style.SymbolImage.Width * style.SymbolSize.Height / style.SymbolImage.Height) / ZoomFactorX
                        Dim h As Object = (style.SymbolSize.Height) / ZoomFactorY

                        ' Subtracting half the size centres the symbol. Position (110, 190) on a
                        ' screen with left 100 and top 200 at zoom 0.5 maps to (20, 20), so the
                        ' image spans 10..30 by 15..25.
                        Dim X1 As Single = (position.X - ScreenBounds.Left()) / ZoomFactorX - (w / 2)
                        Dim Y1 As Single = (ScreenBounds.Top() - position.Y) / ZoomFactorY - (h / 2)

                        Dim srcrect As New RectangleF(0, 0, style.SymbolImage.Size.Width, style.SymbolImage.Size.Height)
                        Dim dstrect As New RectangleF(X1, Y1, w, h)
                        g.DrawImage(style.SymbolImage, dstrect, srcrect, GraphicsUnit.Pixel)
                    End If
                End Function


            End Class


            Private Partial Class LinePrimitive
                Inherits Primitive

                Private lineBounds As MapBounds
                Private points As List(Of MapPoint)

                Public Overrides Function Draw(ByVal ScreenBounds As MapBounds, ByRef ZoomFactorX As Double, ByRef ZoomFactorY As Double, ByRef g As Graphics) As Boolean
                    If style.Visible And Intersects(lineBounds, ScreenBounds) Then
                        ' A visible style without a pen still draws nothing for lines.
                        If Not (style.LinePen Is Nothing) Then

                            Dim pf As New List(Of PointF)

                            ' Every vertex goes through the same map-to-pixel step, giving a
                            ' polyline in screen space.
                            For Each pfx As MapPoint In points
                                pf.Add(New PointF((pfx.X - ScreenBounds.Left()) / ZoomFactorX, (ScreenBounds.Top() - pfx.Y) / ZoomFactorY))
                            Next

                            g.DrawLines(style.LinePen, pf.ToArray)

                        End If
                    End If
                End Function
            End Class

            Private Partial Class PolygonPrimitive
                Inherits Primitive

                Private polygonBounds As MapBounds
                Private points As List(Of MapPoint)

                Public Overrides Function Draw(ByVal ScreenBounds As MapBounds, ByRef ZoomFactorX As Double, ByRef ZoomFactorY As Double, ByRef g As Graphics) As Boolean
                    If style.Visible And Intersects(polygonBounds, ScreenBounds) Then

                        Dim pf As New List(Of PointF)

                        For Each pfx As MapPoint In points
                            pf.Add(New PointF((pfx.X - ScreenBounds.Left()) / ZoomFactorX, (ScreenBounds.Top() - pfx.Y) / ZoomFactorY))
                        Next

                        ' Solid fill and texture fill are independent. A style with both paints
                        ' the colour first, then the texture over it.
                        If Not (style.FillBrush Is Nothing) Then
                            g.FillPolygon(style.FillBrush, pf.ToArray)
                        End If

                        If Not (style.TextureFill Is Nothing) Then
                            ' The shared texture brush is anchored at the first vertex and scaled
                            ' by 0.2 / zoom, so the pattern grows and shrinks with the map; zoom
                            ' 0.5 gives scale 0.4. ResetTransform afterwards is needed because
                            ' every primitive of this style uses this same brush, and its
                            ' transforms would otherwise pile up.
                            style.TextureFill.TranslateTransform(pf(0).X, pf(0).Y)
                            style.TextureFill.ScaleTransform(CSng(0.2 / ZoomFactorX), CSng(0.2 / ZoomFactorY))
                            g.FillPolygon(style.TextureFill, pf.ToArray)
                            style.TextureFill.ResetTransform()

                        End If
                    End If
                End Function
            End Class

            Private Partial Class PolyPolygonPrimitive
                Inherits Primitive

                Private polyBounds As MapBounds
                Private outerPoints As List(Of MapPoint)
                Private holes As List(Of List(Of MapPoint))


                Public Overrides Function Draw(ByVal ScreenBounds As MapBounds, ByRef ZoomFactorX As Double, ByRef ZoomFactorY As Double, ByRef g As Graphics) As Boolean
                    If style.Visible And Intersects(polyBounds, ScreenBounds) Then
                        Dim gp As New GraphicsPath()
                        Dim pf As New List(Of PointF)

                        For Each pfx As MapPoint In outerPoints
                            pf.Add(New PointF((pfx.X - ScreenBounds.Left()) / ZoomFactorX, (ScreenBounds.Top() - pfx.Y) / ZoomFactorY))
                        Next

                        ' The outer ring becomes a Region and each hole ring is subtracted from
                        ' it, so holes stay unfilled for both kinds of fill.
                        gp.AddPolygon(pf.ToArray)
                        Dim reg As New Region(gp)

                        For Each n2 As List(Of MapPoint) In holes
                            Dim gp2 As New GraphicsPath()
                            Dim pf2 As New List(Of PointF)
                            For Each pfx As MapPoint In n2
                                pf2.Add(New PointF((pfx.X - ScreenBounds.Left()) / ZoomFactorX, (ScreenBounds.Top() - pfx.Y) / ZoomFactorY))
                            Next
                            gp2.AddPolygon(pf2.ToArray)
                            reg.Exclude(gp2)
                        Next

                        If Not (style.FillBrush Is Nothing) Then
                            g.FillRegion(style.FillBrush, reg)
                        End If

                        If Not (style.TextureFill Is Nothing) Then
                            ' The texture is anchored at the outer ring's first vertex, with the
                            ' same scaling and reset as in PolygonPrimitive.
                            style.TextureFill.TranslateTransform(pf(0).X, pf(0).Y)
                            style.TextureFill.ScaleTransform(CSng(0.2 / ZoomFactorX), CSng(0.2 / ZoomFactorY))
                            g.FillRegion(style.TextureFill, reg)
                            style.TextureFill.ResetTransform()
                        End If

                    End If
                End Function
            End Class

            Private Partial Class TextPrimitive
                Inherits Primitive

                Private position As MapPoint
                Private alignment As Integer
                Private fontHeight As Double
                Private angle As Double
                Private text As String

                Public Overrides Function Draw(ByVal ScreenBounds As MapBounds, ByRef ZoomFactorX As Double, ByRef ZoomFactorY As Double, ByRef g As Graphics) As Boolean
                    If style.Visible And style.TextBrush IsNot Nothing Then

                        ' The font size in pixels is fontHeight / zoomX, and sizes under 3 are
                        ' skipped. fontHeight 6 at zoom 0.5 gives 12 and draws; at zoom 4 it gives
                        ' 1.5 and is skipped.
                        Dim FH As Single = CSng(fontHeight / ZoomFactorX)

                        If FH >= 3 Then

                            Dim fnt As Font
                            ' Only the exact style name "Standard Italic" selects italic.
                            If style.FontStyleName = "Standard Italic" Then
                                fnt = New Font("Microsoft Sans Serif", FH, FontStyle.Italic)
                            Else
                                fnt = New Font("Microsoft Sans Serif", FH)
                            End If

                            Dim sz As SizeF = g.MeasureString(text, fnt)

                            Dim xx As Single = (position.X - ScreenBounds.Left()) / ZoomFactorX
                            Dim yy As Single = (ScreenBounds.Top() - position.Y) / ZoomFactorY

                            Dim xo As Single = 0
                            Dim yo As Single = 0

                            ' alignment picks which point of the measured text box sits on the
                            ' anchor: 0 bottom-left, 1 middle-left, 2 top-left with no offset, 3
                            ' bottom-centre, 4 centre, 5 top-centre, 6 bottom-right, 7
                            ' middle-right, 8 top-right. Values outside 0..8 behave like 2.
                            Select Case alignment
                                Case 0
                                    xo = 0
                                    yo = -sz.Height
                                Case 1
                                    xo = 0
                                    yo = -sz.Height / 2
                                Case 2
                                Case 3
                                    xo = -sz.Width / 2
                                    yo = -sz.Height
                                Case 4
                                    xo = -sz.Width / 2
                                    yo = -sz.Height / 2
                                Case 5
                                    xo = -sz.Width / 2
                                    yo = 0
                                Case 6
                                    xo = -sz.Width
                                    yo = -sz.Height
                                Case 7
                                    xo = -sz.Width
                                    yo = -sz.Height / 2
                                Case 8
                                    xo = -sz.Width
                                    yo = 0
                            End Select

                            ' The order matters. First move to the anchor, then rotate by -angle,
                            ' so a positive angle turns counter-clockwise on screen. Last, apply
                            ' the alignment offset inside the rotated frame, so the text pivots
                            ' about its anchor.
                            g.TranslateTransform(xx, yy)
                            g.RotateTransform(-CSng(angle))
                            g.TranslateTransform(xo, yo)

                            g.DrawString(text, fnt, style.TextBrush, 0, 0)
                            ' ResetTransform leaves g with the identity transform, discarding any
                            ' transform the caller set before Draw.
                            g.ResetTransform()

                        End If

                    End If
                End Function

            End Class

            Private Partial Class RotatedBitmapPrimitive
                Inherits Primitive

                Private position As MapPoint
                Private angle As Double

                Public Overrides Function Draw(ByVal ScreenBounds As MapBounds, ByRef ZoomFactorX As Double, ByRef ZoomFactorY As Double, ByRef g As Graphics) As Boolean
                    If style.Visible And style.SymbolImage IsNot Nothing Then


                        Dim w As Object = (style.SymbolImage.Width * style.SymbolSize.Height / style.SymbolImage.Height) / ZoomFactorX
                        Dim h As Object = (style.SymbolSize.Height) / ZoomFactorY

                        Dim X1 As Single = (position.X - ScreenBounds.Left()) / ZoomFactorX
                        Dim Y1 As Single = (ScreenBounds.Top() - position.Y) / ZoomFactorY

                        Dim srcrect As New RectangleF(0, 0, style.SymbolImage.Size.Width, style.SymbolImage.Size.Height)
                        ' The destination rectangle ends at the origin. After the translate, the
                        ' image's bottom-right corner sits on the anchor, and the image rotates
                        ' about that corner at the same size RawBitmapPrimitive uses.
                        Dim dstrect As New RectangleF(-w, -h, w, h)
                        g.TranslateTransform(X1, Y1)
                        g.RotateTransform(-CSng(angle))
                        g.DrawImage(style.SymbolImage, dstrect, srcrect, GraphicsUnit.Pixel)
                        g.ResetTransform()

                    End If

                End Function

            End Class

        End Class

#End Region


        Private copyrightSource As String

        ''' <summary>
        ''' Starts as the header's extent and is replaced by the union of the tile bounds once tiles
        ''' are loaded. DrawMap, Xc and Yc read it.
        ''' </summary>
        Private fullBounds As MapBounds
        ''' <summary>
        ''' Map extent covered by navigatorImage, reported through GetNavigator.
        ''' </summary>
        Private navBounds As MapBounds
        Private hasBackColor As Boolean
        Private backColor As Color

        Private copyrightImage As Image
        Private navigatorImage As Image

        ''' <summary>
        ''' List order is the index used by CenterMapTile, DrawCrossInMapTileCenter,
        ''' GetMapTileQmsPath and the node keys built in PopulateMapTiles.
        ''' </summary>
        Private tiles As New List(Of MapTile)
        ''' <summary>
        ''' Shared by all instances. LoadStyles on any map clears and refills it, and every
        ''' primitive resolves its style id here.
        ''' </summary>
        Private Shared styles As New List(Of MapStyle)

#Region "Private Properties"
        ''' <summary>
        ''' These private properties only forward to DataFolder and the other stored settings,
        ''' giving them readable names in this class.
        ''' </summary>
        Private Property FolderPath As String
            Get
                Return DataFolder
            End Get
            Set(ByVal value As String)
                DataFolder = value
            End Set
        End Property

        Private Property BuildInfo As String
            Get
                Return Build
            End Get
            Set(ByVal value As String)
                Build = value
            End Set
        End Property

        Private Property HeaderFileName As String
            Get
                Return HeaderFile
            End Get
            Set(ByVal value As String)
                HeaderFile = value
            End Set
        End Property

        Private Property TilesFileName As String
            Get
                Return HeaderFileName.Replace("", "")
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        Private Property StylesFileName As String
            Get
                Return HeaderFileName.Replace("", "")
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        Private Property MapName As String
            Get
                Return Name
            End Get
            Set(ByVal value As String)
                Name = value
            End Set
        End Property

        Private Property MapNote As String
            Get
                Return Note
            End Get
            Set(ByVal value As String)
                Note = value
            End Set
        End Property

        Private Property Password As String
            Get
                Return EncPass
            End Get
            Set(ByVal value As String)
                EncPass = value
            End Set
        End Property

        Private Property CoordSysId As Integer
            Get
                Return CrdSysId
            End Get
            Set(ByVal value As Integer)
                CrdSysId = value
            End Set
        End Property

        Private Property SupportedCoordSysIds As ArrayList
            Get
                Return SuppCrdSysId
            End Get
            Set(ByVal value As ArrayList)
                SuppCrdSysId = value
            End Set
        End Property

        Private Property DrawTilesFlag As Boolean
            Get
                Return mDrawTiles
            End Get
            Set(ByVal value As Boolean)
                mDrawTiles = value
            End Set
        End Property

        Private Property DrawLabelsFlag As Boolean
            Get
                Return mDrawLabels
            End Get
            Set(ByVal value As Boolean)
                mDrawLabels = value
            End Set
        End Property

        Private Property VisibleFlag As Boolean
            Get
                Return mVisible
            End Get
            Set(ByVal value As Boolean)
                mVisible = value
            End Set
        End Property

        Private Property UseInPictureFlag As Boolean
            Get
                Return mUseInPicture
            End Get
            Set(ByVal value As Boolean)
                mUseInPicture = value
            End Set
        End Property

        Private Property MinZoom As Double
            Get
                Return ZoomMinQP
            End Get
            Set(ByVal value As Double)
                ZoomMinQP = value
            End Set
        End Property

        Private Property MaxZoom As Double
            Get
                Return ZoomMaxQP
            End Get
            Set(ByVal value As Double)
                ZoomMaxQP = value
            End Set
        End Property

        Private Property ForceZoomInFlag As Boolean
            Get
                Return mForceZoomIn
            End Get
            Set(ByVal value As Boolean)
                mForceZoomIn = value
            End Set
        End Property

        Private Property ForceZoomOutFlag As Boolean
            Get
                Return mForceZoomOut
            End Get
            Set(ByVal value As Boolean)
                mForceZoomOut = value
            End Set
        End Property

        Private Property OpacityValue As Single
            Get
                Return mOpacity
            End Get
            Set(ByVal value As Single)
                mOpacity = value
            End Set
        End Property

        Private Property ImageAttr As ImageAttributes
            Get
                Return attr
            End Get
            Set(ByVal value As ImageAttributes)
                attr = value
            End Set
        End Property

        Private Property LastException As Exception
            Get
                Return LastError
            End Get
            Set(ByVal value As Exception)
                LastError = value
            End Set
        End Property
#End Region

        ''' <summary>
        ''' The order is required. The header comes first for the zoom range and extent, then the
        ''' styles, then the tiles, whose UpdateMapBounds overwrites the header extent. The first
        ''' failure returns False and skips the opacity reset and the drawable flag.
        ''' </summary>
        Public Overrides Function Load() As Boolean

            LastException = Nothing

            If LoadMXM() = False Then Return False
            If LoadStyles() = False Then Return False
            If LoadMXT() = False Then Return False

            mOpacity = 1
            mMapHasValidTilesForDrawing = True

            Return True
        End Function

        Private Function LoadMXM() As Boolean

            Dim eb As New MemoryStream
            Dim db As New MemoryStream

            Try

                ' The file is decrypted with Password into eb and unzipped into db. The reader
                ' then walks db field by field, so the read order below is the file layout.
                goPublic.Security.DecryptStreamFromFile(FolderPath & "\" & HeaderFileName, Password, eb)
                goPublic.Zip.SevenZip.UnZip(eb, db)

                Dim br As New BinaryReader(db)

                ' A string followed by a Single, joined as text: "B" and 2.5 give "B2.5".
                BuildInfo = br.ReadString & br.ReadSingle.ToString
                ' Read only to move past it.
                Dim sourcename As String = br.ReadString
                copyrightSource = br.ReadString
                MapNote = br.ReadString
                CoordSysId = br.ReadInt32

                Dim cnt As Integer = br.ReadInt32

                ' Ids are appended to the list, which is not cleared here.
                For i = 0 To cnt - 1
                    SupportedCoordSysIds.Add(br.ReadInt32)
                Next

                ' Each rectangle is four Doubles: left, bottom, right, top.
                fullBounds = New MapBounds(br.ReadDouble, br.ReadDouble, br.ReadDouble, br.ReadDouble)
                navBounds = New MapBounds(br.ReadDouble, br.ReadDouble, br.ReadDouble, br.ReadDouble)

                ' A flag byte of 1 means three colour bytes follow, read as red, green, blue with
                ' full alpha. Any other byte means none follow.
                hasBackColor = br.ReadByte = 1
                If hasBackColor = True Then
                    Dim r As Byte = br.ReadByte
                    Dim g As Byte = br.ReadByte
                    Dim b As Byte = br.ReadByte
                    backColor = Color.FromArgb(255, r, g, b)
                End If

                MinZoom = br.ReadDouble
                MaxZoom = br.ReadDouble

                ' Each image is an Int32 length followed by that many bytes. A length of 0 or less
                ' leaves the image Nothing.
                cnt = br.ReadInt32
                If cnt > 0 Then
                    Dim ab() As Byte
                    ab = br.ReadBytes(cnt)
                    copyrightImage = ByteArrayToImage(ab)
                End If

                cnt = br.ReadInt32
                If cnt > 0 Then
                    Dim ab() As Byte
                    ab = br.ReadBytes(cnt)
                    navigatorImage = ByteArrayToImage(ab)
                End If

                Return True

            Catch ex As Exception
                ' Any read or decode failure, including running out of data, is kept in
                ' LastException and reported as False.
                LastException = ex
                Return False
            End Try

        End Function

        Private Function LoadMXT() As Boolean

            Dim fileBuff() As Byte
            ' The whole file is read before the Try, so a missing or unreadable file throws out of
            ' Load instead of returning False.
            fileBuff = System.IO.File.ReadAllBytes(FolderPath & "\" & TilesFileName)

            Dim ms As New MemoryStream(fileBuff)
            Dim tms As New MemoryStream
            Try
                ' A decryption failure stores the exception in LastError and returns False.
                goPublic.Security.DecryptStreamFromMemory(ms, Password, tms)
            Catch ex As Exception
                LastError = ex
                Return False
            End Try

            Dim xmlReader As XmlReader = XmlReader.Create(tms)
            ' ReadToFollowing leaves the reader on the first tile, so each element is handled before
            ' Read moves on.
            xmlReader.ReadToFollowing(NameOf(MapStyle))
            ' When no element matches, ReadToFollowing leaves the reader at end of input. Name
            ' then matches no case and Read returns False, so the loop ends with no tiles.
            Do
                Select Case xmlReader.Name
                    ' Each element named MapStyle, the NameOf text, describes one tile through its
                    ' Id, Name, Left, Bottom, Right, Top and Note attributes. Name is a file name
                    ' relative to FolderPath.
                    Case NameOf(MapStyle)
                        Dim id As String = xmlReader.GetAttribute(NameOf(MapStyle.Id))
                        Dim tilePath As String = FolderPath & "\" + xmlReader.GetAttribute(NameOf(MapStyle.Name))
                        ' Attribute text is converted to Double implicitly, using the current
                        ' culture's number format.
                        Dim startX As Double = xmlReader.GetAttribute(NameOf(MapBounds.Left))
                        Dim startY As Double = xmlReader.GetAttribute(NameOf(MapBounds.Bottom))
                        Dim endX As Double = xmlReader.GetAttribute(NameOf(MapBounds.Right))
                        Dim endY As Double = xmlReader.GetAttribute(NameOf(MapBounds.Top))
                        Dim tileNote As String = xmlReader.GetAttribute(NameOf(Note))
                        Dim subscribed As Boolean = False
                        ' Either check on its own marks the tile as subscribed.
                        If ReadActVal(ClqTeTfECWEd2ciBgun_Data & Key & ClqTeTfECWEd2ciBgun_Label & tilePath) <> "" Then subscribed = True
                        If ReadSubVal(ClqTeTfECWEd2ciBgun_Data & Key & ClqTeTfECWEd2ciBgun_Cat & tilePath).IsValid = True Then subscribed = True

                        ' Tiles whose file is absent are left out, so list indexes count only
                        ' existing files.
                        If File.Exists(tilePath) Then


                            ' The Id attribute becomes the tile's name, which PopulateMapTiles
                            ' shows and DrawMapTilesLabels prints.
                            Dim toadd As New MapTile(id, tilePath, startX, startY, endX, endY, tileNote, subscribed, Password)
                            tiles.Add(toadd)
                        End If

                End Select
            Loop While xmlReader.Read()

            ' Replaces the header extent with the union of the loaded tiles; with no tiles, the
            ' header extent stays.
            UpdateMapBounds()

            Return True
        End Function


        ''' <summary>
        ''' The first line of the style file is skipped as a header. Each further non-blank line is
        ''' one comma-separated style row, so no field may contain a comma. The file is tried first
        ''' as encrypted UTF-8 text. If that fails in any way, it is read again as plain text.
        ''' </summary>
        Private Function LoadStyles() As Boolean


            ' A missing file returns False before the shared list is cleared, keeping the styles
            ' already loaded.
            If File.Exists(FolderPath & "\" & StylesFileName) = False Then Return False
            styles.Clear()

            Try


                Dim ms As New MemoryStream(System.IO.File.ReadAllBytes(FolderPath & "\" & StylesFileName))
                Dim got As New MemoryStream

                goPublic.Security.DecryptStreamFromMemory(ms, Password, got)

                ' Lines are split on Environment.NewLine only. A text with other line endings
                ' stays one line and goes to the plain-text reading.
                Dim sl() As String = Encoding.UTF8.GetString(got.ToArray).Split(New String() {Environment.NewLine}, StringSplitOptions.None)

                If sl.Length > 1 Then

                    For ix = 1 To sl.Length - 1
                        If sl(ix) <> "" Then
                            Dim pparams() As String = sl(ix).Split(","c)
                            styles.Add(New MapStyle(pparams, FolderPath))
                        End If
                    Next

                Else
                    ' A single line counts as failure and sends control to the plain-text reading.
                    Throw New Exception
                End If

            Catch exx As Exception

                ' Styles added by the first pass before it failed stay in the list.
                Try
                    ' ReadAllLines accepts any standard line ending.
                    Dim tx() As String = System.IO.File.ReadAllLines(FolderPath & "\" & StylesFileName)


                    For ix = 1 To tx.Length - 1

                        If tx(ix) <> "" Then
                            Dim pparams() As String = tx(ix).Split(","c)
                            styles.Add(New MapStyle(pparams, FolderPath))

                        End If

                    Next

                Catch ex As Exception
                    ' Only a failure in this second pass makes LoadStyles return False.
                    Return False
                End Try


            End Try


            Return True

        End Function


        Private Function GetCodeValue(ByVal a As String) As Integer
            Dim tl As New List(Of Short)
            For Each c As Char In a
                Dim sc As Short = Convert.ToInt16(c)
                If sc >= Asc("A") And sc <= Asc("Z") Then
                    tl.Add(sc - Asc("A"))
                ElseIf sc >= Asc("a") And sc <= Asc("z") Then
                    tl.Add(sc - Asc("a") + 10)
                ElseIf sc >= Asc("0") And sc <= Asc("9") Then
                    tl.Add(sc - Asc("0") + 10)
                End If
            Next
            Return tl(0) * tl(1) + tl(1) - 1
        End Function

        ''' <summary>
        ''' Grows fullBounds to the union of all tile bounds. Tiles 0..10 by 0..5 and 8..20 by -2..3
        ''' give 0..20 by -2..5.
        ''' </summary>
        Private Sub UpdateMapBounds()


            ' With no tiles, fullBounds keeps the header's extent.
            If tiles.Count = 0 Then Exit Sub
            fullBounds = tiles(0).GetBounds()
            For Each sj As MapTile In tiles
                Dim sjb As MapBounds = sj.GetBounds()
                If fullBounds.Left() > sjb.Left() Then fullBounds.SetLeft(sjb.Left())
                If fullBounds.Bottom() > sjb.Bottom() Then fullBounds.SetBottom(sjb.Bottom())
                If fullBounds.Right() < sjb.Right() Then fullBounds.SetRight(sjb.Right())
                If fullBounds.Top() < sjb.Top() Then fullBounds.SetTop(sjb.Top())
            Next

        End Sub

        Public Overrides Sub LoadTilesInfoFile()
            Exit Sub
        End Sub

        Public Overrides Sub CenterMapTile(ByVal MapKey As String, ByVal mtIndx As Integer)
            ' mtIndx indexes tiles directly, and MapKey is not used.
            tiles(mtIndx).CenterOnMap(CrdSysId)
        End Sub

        Public Overrides Sub DrawCrossInMapTileCenter(ByVal MapKey As String, ByVal mtIndx As Integer)
            tiles(mtIndx).DrawCenterCross(MapScreen.CrdSysId)
        End Sub


        Public Overrides Function GetNavigator(ByRef X1 As Double, ByRef Y1 As Double, ByRef X2 As Double, ByRef Y2 As Double) As Image
            ' Returns the navigator extent through the ByRef arguments, along with the image,
            ' which may be Nothing.
            X1 = navBounds.Left
            Y1 = navBounds.Bottom
            X2 = navBounds.Right
            Y2 = navBounds.Top
            Return navigatorImage
        End Function

        Public Overrides Function GetCopyright(ByRef MapSource As String, ByRef cImage As Image) As Boolean

            If copyrightImage Is Nothing Then
                Return False
            Else
                MapSource = copyrightSource
                cImage = copyrightImage
                Return True
            End If

        End Function

        Public Overrides Function DrawMap(ByVal Source As String, ByVal ZoomFactor As Double, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal Xpix As Integer, ByVal Ypix As Integer, ByVal g As Graphics, Optional ByVal OverrideForceZoom As Boolean = False, Optional ByVal UseTileBuffer As Boolean = True, Optional ByVal IgnoreEscapeKey As Boolean = False, Optional ByRef DrawnTilesCount As Integer = 0) As Boolean

            ' Returns False without drawing in three cases. The layer may be hidden or fully
            ' transparent. The zoom may lie outside MinZoom..MaxZoom, where each limit can be
            ' lifted by ForceZoomIn or ForceZoomOut. Or the full extent may miss the requested
            ' rectangle.
            Dim screenBounds As MapBounds = New MapBounds(X1, Y1, X2, Y2)

            ' Exit Function here returns the default False.
            If Not (VisibleFlag And OpacityValue > 0) Then Exit Function
            ' With MinZoom 0.5 and MaxZoom 8, zoom 10 passes only when ForceZoomOutFlag is set,
            ' and zoom 0.2 only when ForceZoomInFlag is set.
            If (ZoomFactor >= MinZoom Or ForceZoomInFlag) And (ZoomFactor <= MaxZoom Or ForceZoomOutFlag) Then
                ' Interval overlap per axis, written as two cases. Either the extent's low edge
                ' lies inside the request, or the request's low edge lies inside the extent. This
                ' assumes X1 <= X2 and Y1 <= Y2.
                If (InRange(fullBounds.Left(), X1, X2) Or InRange(X1, fullBounds.Left(), fullBounds.Right())) And
                        (InRange(fullBounds.Bottom(), Y1, Y2) Or InRange(Y1, fullBounds.Bottom(), fullBounds.Top())) Then
                Else
                    Return False
                End If
            Else
                Return False
            End If

            ' Updating must come before drawing, because it sets tile and block visibility and
            ' loads the primitives the draw step paints.
            UpdateTiles(ZoomFactor, screenBounds, True)

            ' The vertical zoom is the horizontal one divided by MapScreen.ZoomCorrectionY.
            ' Primitives use ZoomFactor for x and oz for y.
            Dim oz As Double = ZoomFactor / MapScreen.ZoomCorrectionY

            DrawTileContents(screenBounds, ZoomFactor, oz, g)

            ' The picture box is refreshed only when Source equals ClqTeTfECWEd2ciBgun_Navigator
            ' and smooth panning is off.
            If Source = ClqTeTfECWEd2ciBgun_Navigator And MapScreen.SmoothPan = False Then frmMain.picMap.Refresh()

            Return True

        End Function

        Private Sub UpdateTiles(ByVal zoom As Double, ByVal bounds As MapBounds, ByVal inView As Boolean)
            ' Passes zoom / MinZoom (2 / 0.5 = 4) as the ratio and always True for inView;
            ' MapTile.Update does its own overlap test.
            Dim s2 As Object = zoom / MinZoom
            For Each item As MapTile In tiles
                item.Update(s2, bounds, inView, FolderPath, Password)
            Next
        End Sub

        Private Function InRange(ByVal value As Double, ByVal low As Double, ByVal high As Double) As Boolean
            Return (value >= low And value <= high)
        End Function

        Private Sub DrawTileContents(ByVal bounds As MapBounds, ByVal zoomX As Double, ByVal zoomY As Double, ByRef gr As Graphics)
            ' Tiles draw in list order, so later tiles paint over earlier ones where they overlap.
            For Each item As MapTile In tiles
                item.Draw(bounds, zoomX, zoomY, gr)
            Next
        End Sub

        Public Overrides Sub DrawMapTilesAreas(ByVal g As System.Drawing.Graphics)

            Try

                Dim rects As New List(Of RectangleF)

                For Each mtx As MapTile In tiles
                    Dim mm As MapBounds = mtx.GetBounds()
                    Dim X1 As Single = 0
                    Dim Y1 As Single = 0
                    Dim X2 As Single = 0
                    Dim Y2 As Single = 0
                    ' The bottom-left corner gives (X1, Y1) and the top-right corner gives (X2,
                    ' Y2). The rectangle takes Y2 as its top and Y1 - Y2 as its height, which is
                    ' positive when the top edge maps to a smaller pixel y.
                    MapScreenXYToPix(mm.Left(), mm.Bottom(), X1, Y1)
                    MapScreenXYToPix(mm.Right(), mm.Top(), X2, Y2)

                    rects.Add(New System.Drawing.RectangleF(X1, Y2, X2 - X1, Y1 - Y2))
                Next

                ' Alpha 100 of 255 lets the map show through the red overlay.
                Dim sb As New SolidBrush(Color.FromArgb(100, 255, 0, 0))
                Dim pn As New Pen(Color.Black, 1)
                g.FillRectangles(sb, rects.ToArray)
                g.DrawRectangles(pn, rects.ToArray)

                sb.Dispose()
                pn.Dispose()

                rects.Clear()

            Catch ex As Exception
                ' Drawing errors are logged rather than thrown, so a failure leaves the overlay
                ' partly drawn.
                LogError(Script.LogScriptAsError, Script.StartedByUser, ClqTeTfECWEd2ciBgun_X, ClqTeTfECWEd2ciBgun_X, ClqTeTfECWEd2ciBgun_X, ex.Message, "", False)
            End Try


        End Sub

        Public Overrides Sub DrawMapTilesLabels(ByVal g As System.Drawing.Graphics)

            Try


                Dim rects As New List(Of RectangleF)
                Dim LabelFont As New Font("Microsoft Sans Serif", 10)


                For Each mtx As MapTile In tiles
                    Dim mm As MapBounds = mtx.GetBounds()
                    Dim X1 As Single = 0
                    Dim Y1 As Single = 0
                    Dim X2 As Single = 0
                    Dim Y2 As Single = 0
                    MapScreenXYToPix(mm.Left(), mm.Bottom(), X1, Y1)
                    MapScreenXYToPix(mm.Right(), mm.Top(), X2, Y2)

                    ' The label is the tile name without extension, upper-cased and centred in the
                    ' tile rectangle. A rectangle 0..100 by 0..40 with a 30 x 12 label gives the
                    ' position (35, 14).
                    Dim size As SizeF = g.MeasureString(Path.GetFileNameWithoutExtension(mtx.GetName).ToUpper(), LabelFont)

                    Dim xx = ((X2 - X1) / 2) + X1 - (size.Width / 2)
                    Dim yy = ((Y1 - Y2) / 2) + Y2 - (size.Height / 2)

                    g.FillRectangle(Brushes.Yellow, xx, yy, size.Width, size.Height)
                    ' New Point rounds the position to whole pixels.
                    g.DrawString(Path.GetFileNameWithoutExtension(mtx.GetName).ToUpper(), LabelFont, Brushes.Red, New Point(xx, yy))

                    rects.Add(New System.Drawing.RectangleF(X1, Y2, X2 - X1, Y1 - Y2))


                Next

                ' These are filled after the labels, so the translucent black also lies over them;
                ' the yellow border is drawn last.
                Dim sb As New SolidBrush(Color.FromArgb(100, 0, 0, 0))
                Dim pn As New Pen(Color.Yellow, 2)
                g.FillRectangles(sb, rects.ToArray)
                g.DrawRectangles(pn, rects.ToArray)


                sb.Dispose()
                pn.Dispose()
                LabelFont.Dispose()

                rects.Clear()

            Catch ex As Exception
                LogError(Script.LogScriptAsError, Script.StartedByUser, ClqTeTfECWEd2ciBgun_X, ClqTeTfECWEd2ciBgun_X, ClqTeTfECWEd2ciBgun_X, ex.Message, "", False)
            End Try

        End Sub

        ''' <summary>
        ''' Collects, in tile order, the file paths of tiles whose lower-cased extension equals
        ''' ClqTeTfECWEd2ciBgun_Qxd.
        ''' </summary>
        Public Overrides Function GetMapQmsPaths() As System.Collections.ArrayList

            Dim li As New ArrayList

            If tiles Is Nothing = False Then
                For Each MM In tiles
                    Dim tp As String = MM.GetFilePath
                    If Path.GetExtension(tp).ToLower = ClqTeTfECWEd2ciBgun_Qxd Then li.Add(tp)
                Next
            End If

            Return li
        End Function

        Public Overrides Function GetMapTileQmsPath(ByVal TileIndex As Integer) As String
            Return tiles(TileIndex).GetFilePath
        End Function

        Public Overrides Sub PopulateMapTiles(ByVal MapNode As Crownwood.DotNetMagic2005.Controls.Node)

            If tiles Is Nothing Then Exit Sub

            ' h counts every tile in order, so each node key ends with the tile's list index, the
            ' same index CenterMapTile expects.
            Dim h As Integer = 0
            For Each MM In tiles

                Dim Nod As New Crownwood.DotNetMagic2005.Controls.Node(MM.GetName)
                Nod.Key = Key & ClqTeTfECWEd2ciBgun_Key & h.ToString
                Nod.Tag = ClqTeTfECWEd2ciBgun_MapTile


                Dim XNg As Boolean = MM.IsSubscribed()
                ' Unsubscribed tiles are shown in red, with language text 1161 as their tooltip.
                If XNg = False Then
                    Nod.ForeColor = Color.Red
                    Nod.Tooltip = GetLanguageValue(1161, "", "", "", "", "", "", "")
                End If

                MapNode.Nodes.Add(Nod)
                h += 1
            Next

        End Sub

        Public Sub CheckTiles()

            For Each MM As MapTile In tiles

            Next

        End Sub


        ''' <summary>
        ''' Empties the tile list without closing tile streams; call CloseTileFiles first when those
        ''' must be released. On an exception the error is stored and logged, and the function
        ''' returns its default False.
        ''' </summary>
        Public Overrides Function Unload() As Boolean
            Try
                tiles.Clear()
                Return True
            Catch ex As Exception
                LastException = ex
                LogError(Script.LogScriptAsError, Script.StartedByUser, ClqTeTfECWEd2ciBgun_X, ClqTeTfECWEd2ciBgun_X, ClqTeTfECWEd2ciBgun_X, LastException.Message, "", False)
            End Try
        End Function

        ''' <summary>
        ''' Closes every tile's stream; a later Update that finds a tile in view opens it again.
        ''' </summary>
        Public Sub CloseTileFiles()
            For Each MM As MapTile In tiles
                MM.CloseFile()
            Next
        End Sub

#Region "Properties"
        Public Overrides ReadOnly Property Xc() As Double
            Get
                ' Centre of fullBounds: left 0 and width 20 give 10.
                Return fullBounds.Left + (fullBounds.Width / 2)
            End Get
        End Property

        Public Overrides ReadOnly Property Yc() As Double
            Get
                Return fullBounds.Bottom + (fullBounds.Height / 2)
            End Get
        End Property

        Public Overrides ReadOnly Property ZoomFactor() As Double
            Get
                ' Midpoint of the zoom range: 0.5 and 8 give 4.25.
                Return (MinZoom + MaxZoom) / 2
            End Get
        End Property


        <LocalDescription(107)>
        <LocalDisplayName(106, "01.")>
        <LocalCategory(151, "A.")>
        <Browsable(True)>
        <Bindable(False)>
        <DesignOnly(False)>
        <[ReadOnly](False)>
        <DefaultValue(True)>
        <TypeConverter(GetType(YesNoTypeConverter))>
        Public Overrides Property Visible As Boolean
            Get
                Return VisibleFlag
            End Get
            Set(ByVal value As Boolean)
                VisibleFlag = value
                ' The tree node's check box mirrors the flag. SuppressAfterCheckEvent is True only
                ' while the check changes, marking that change as coming from this setter.
                Dim pNode As Crownwood.DotNetMagic2005.Controls.Node = frmMain.fExplorer.treeMaps.GetNodeFromKey(Key)
                If pNode IsNot Nothing Then
                    SuppressAfterCheckEvent = True
                    pNode.Checked = value
                    SuppressAfterCheckEvent = False
                End If
            End Set
        End Property


        <LocalDescription(1204)>
        <LocalDisplayName(1203, "02.")>
        <LocalCategory(151, "A.")>
        <Browsable(True)>
        <Bindable(False)>
        <DesignOnly(False)>
        <[ReadOnly](False)>
        <DefaultValue(True)>
        <TypeConverter(GetType(YesNoTypeConverter))>
        Public Overrides Property ForceZoomIn As Boolean
            Get
                Return ForceZoomInFlag
            End Get
            Set(ByVal value As Boolean)
                ForceZoomInFlag = value
            End Set
        End Property

        <LocalDescription(1206)>
        <LocalDisplayName(1205, "03.")>
        <LocalCategory(151, "A.")>
        <Browsable(True)>
        <Bindable(False)>
        <DesignOnly(False)>
        <[ReadOnly](False)>
        <DefaultValue(False)>
        <TypeConverter(GetType(YesNoTypeConverter))>
        Public Overrides Property ForceZoomOut As Boolean
            Get
                Return ForceZoomOutFlag
            End Get
            Set(ByVal value As Boolean)
                ForceZoomOutFlag = value
            End Set
        End Property

        <LocalDescription(1278)>
        <LocalDisplayName(1277, "04.")>
        <LocalCategory(151, "A.")>
        <Browsable(True)>
        <Bindable(False)>
        <DesignOnly(False)>
        <[ReadOnly](False)>
        <DefaultValue(100)>
        Public Overrides Property Opacity As Integer
            Get
                ' Stored as 0..1 and shown as a percentage: a stored 0.75 reads as 75.
                Return OpacityValue * 100
            End Get
            Set(ByVal value As Integer)
                ' Setting 150 gives 1.5, which is clamped to 1; setting -20 is clamped to 0.
                OpacityValue = Convert.ToSingle(value) / 100
                If OpacityValue < 0 Then OpacityValue = 0
                If OpacityValue > 1 Then OpacityValue = 1
            End Set
        End Property


        <LocalDescription(111)>
        <LocalDisplayName(110, "05.")>
        <LocalCategory(115, "B.")>
        <Browsable(True)>
        <Bindable(False)>
        <DesignOnly(False)>
        <[ReadOnly](False)>
        <DefaultValue(False)>
        <TypeConverter(GetType(YesNoTypeConverter))>
        Public Overrides Property UseInPicture As Boolean
            Get
                Return UseInPictureFlag
            End Get
            Set(ByVal value As Boolean)
                UseInPictureFlag = value
            End Set
        End Property

        <LocalDescription(1441)>
        <LocalDisplayName(1440, "06.")>
        <LocalCategory(1439, "C.")>
        <Browsable(True)>
        <Bindable(False)>
        <DesignOnly(False)>
        <[ReadOnly](True)>
        <DefaultValue(False)>
        <TypeConverter(GetType(YesNoTypeConverter))>
        Public Overrides ReadOnly Property MapHasTiles As Boolean
            Get
                ' True once LoadMXT has added at least one tile whose file exists.
                Return tiles.Count > 0
            End Get
        End Property


        <LocalDescription(1443)>
        <LocalDisplayName(1442, "07.")>
        <LocalCategory(1439, "C.")>
        <Browsable(True)>
        <Bindable(False)>
        <DesignOnly(False)>
        <[ReadOnly](False)>
        <DefaultValue(False)>
        <TypeConverter(GetType(YesNoTypeConverter))>
        Public Overrides Property DrawTiles() As Boolean
            Get
                ' Without tiles the getter reports False and the setter ignores the value, so the
                ' flag can be turned on only after tiles are loaded.
                If tiles.Count > 0 Then
                    Return DrawTilesFlag
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                If tiles.Count > 0 Then DrawTilesFlag = value
            End Set
        End Property

        <LocalDescription(1767)>
        <LocalDisplayName(1766, "08.")>
        <LocalCategory(1439, "C.")>
        <Browsable(True)>
        <Bindable(False)>
        <DesignOnly(False)>
        <[ReadOnly](False)>
        <DefaultValue(False)>
        <TypeConverter(GetType(YesNoTypeConverter))>
        Public Overrides Property DrawLabels() As Boolean
            Get
                ' Same rule as DrawTiles: meaningful only while tiles exist.
                If tiles.Count > 0 Then
                    Return DrawLabelsFlag
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                If tiles.Count > 0 Then DrawLabelsFlag = value
            End Set
        End Property


        <Browsable(True)>
        <LocalCategory("Styles", "D.")>
        <DisplayName("08. Style Settings")>
        <EditorAttribute(GetType(StyleCollectionEditor), GetType(UITypeEditor))>
        Public Property StyleSettings As List(Of MapStyle)
            Get
                ' Exposes the shared styles list to the property grid through
                ' StyleCollectionEditor. The setter ignores assignments.
                Return styles
            End Get
            Set(ByVal value As List(Of MapStyle))
            End Set
        End Property

        Private offlineModeValue As Boolean
        <Browsable(False)>
        Public Overrides Property OfflineMode As Boolean
            Get
                Return offlineModeValue
            End Get
            Set(ByVal value As Boolean)
                offlineModeValue = value
            End Set
        End Property
#End Region

        ''' <summary>
        ''' Collection editor for the style list that adjusts the stock editor form before showing
        ''' it.
        ''' </summary>
        Public Class StyleCollectionEditor
            Inherits CollectionEditor

            Public Sub New(ByVal itemType As Type)
                MyBase.New(itemType)
            End Sub

            ''' <summary>
            ''' Walks the form's controls two levels deep, hides or retitles children chosen by
            ''' Name, then turns off the help button.
            ''' </summary>
            Protected Overrides Function CreateCollectionForm() As CollectionForm
                Dim editorForm As CollectionForm = MyBase.CreateCollectionForm()
                editorForm.Text = ""
                For Each ctl As Control In editorForm.Controls
                    For Each child As Control In ctl.Controls
                        Select Case child.Name
                            Case ""
                                child.Hide()
                            Case ""
                                child.Hide()
                            Case ""
                                child.Hide()
                            Case ""
                                child.Hide()
                            Case ""
                                child.Text = ""
                        End Select
                    Next
                Next
                editorForm.HelpButton = False
                editorForm.Refresh()
                Return editorForm
            End Function
        End Class

    End Class

End Namespace
