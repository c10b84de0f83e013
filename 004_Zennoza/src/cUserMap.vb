' Holds a user-supplied raster map image that is placed by four WGS84 corner points and drawn onto
' the map screen in its current local coordinate system. Initialize (from an image in memory) or
' Open (from a binary stream plus the image file) loads the bitmap and stores the corners, then
' Prepare converts them to local corners and a bounding box. Draw uses those cached values to skip
' off-screen maps and to map the bitmap onto a parallelogram, with optional opacity. Save writes
' fields in exactly the order Open reads them. LocalCrdSysChanged must run whenever the screen's
' coordinate system changes, and Dispose must be called explicitly to free the bitmap.
Imports System.ComponentModel
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D


<DefaultProperty("Name")> Public Class cUserMap

    ''' <summary>The corners are stored in WGS84 (coordinate system 100).</summary>
    Private Enum GlblCrdSys
        Wgs84NoOffset = 100
    End Enum

    Dim mName As String = ""    ' Name
    Dim mNote As String = ""    ' Note
    Dim mVisible As Boolean = True  ' Visible
    ''' <summary>
    ''' Kept as a fraction 0..1; the Opacity property exposes it as a whole percentage 0..100.
    ''' </summary>
    Dim mOpacity As Single = 1      ' Opacity
    Dim mMapBitmap As Bitmap = Nothing    ' Map image
    Dim mMapImageFile As String = ""        ' MapImageFile
    ''' <summary>
    ''' Corner order, as Prepare and Draw use it: 1 top-left, 2 top-right, 3 bottom-right, 4
    ''' bottom-left, with Y growing upward.
    ''' </summary>
    Dim mCoordinateX1 As Double = 0       '  CoordinateX1
    Dim mCoordinateY1 As Double = 0       '  CoordinateY1
    Dim mCoordinateX2 As Double = 0       '  CoordinateX2
    Dim mCoordinateY2 As Double = 0       '  CoordinateY2
    Dim mCoordinateX3 As Double = 0       '  CoordinateX3
    Dim mCoordinateY3 As Double = 0       '  CoordinateY3
    Dim mCoordinateX4 As Double = 0       '  CoordinateX4
    Dim mCoordinateY4 As Double = 0       '  CoordinateY4
    ''' <summary>
    ''' Cached results of Prepare in MapScreen.CrdSysId units; they are stale until Prepare runs
    ''' again.
    ''' </summary>
    Dim mLocalX1 As Double = 0       ' local X1
    Dim mLocalY1 As Double = 0       ' local Y1
    Dim mLocalX2 As Double = 0       ' local X2
    Dim mLocalY2 As Double = 0       ' local Y2
    Dim mLocalX3 As Double = 0       ' local X3
    Dim mLocalY3 As Double = 0       ' local Y3
    Dim mLocalX4 As Double = 0       ' local X4
    Dim mLocalY4 As Double = 0       ' local Y4
    ''' <summary>
    ''' Bounding box of the local corners, used by Draw for culling and by LocalXc and LocalYc.
    ''' </summary>
    Dim mLocalMinX As Double = 0       ' local minimum X
    Dim mLocalMaxX As Double = 0       ' local maximum X
    Dim mLocalMinY As Double = 0       ' local minimum Y
    Dim mLocalMaxY As Double = 0       ' local maximum Y
    ''' <summary>
    ''' Stored so that Save and Open reload the image the same way.
    ''' </summary>
    Dim mConvertTo32bitImage As Boolean = False    ' bConvertTo32bitImage
    ''' <summary>
    ''' One instance is shared by all Draw calls, so each call must set or clear the color matrix
    ''' itself.
    ''' </summary>
    Dim mImgAttributes As ImageAttributes = Nothing    ' imgAttributes


    Public Sub New()

        MyBase.New()

        mImgAttributes = New ImageAttributes()
        ' Mirrored wrapping makes interpolation at the bitmap border sample edge pixels rather
        ' than transparent ones, which keeps scaled edges from fading.
        mImgAttributes.SetWrapMode(WrapMode.TileFlipXY)

    End Sub


    ''' <summary>
    ''' On the conversion path the passed image is disposed, so the caller must not use it
    ''' afterwards; otherwise a clone is kept and the caller still owns its image.
    ''' </summary>
    Public Function Initialize(MapImage As Image, MapImageFile As String, WgsX1 As Double, WgsY1 As Double, WgsX2 As Double, WgsY2 As Double, WgsX3 As Double, WgsY3 As Double, WgsX4 As Double, WgsY4 As Double, bConvertTo32bitImage As Boolean) As Boolean

        If Not LoadMapImage(MapImage, bConvertTo32bitImage) Then Return False

        ' Only the file part is used, e.g. "C:\maps\a.png" gives "a.png".
        mName = Path.GetFileName(MapImageFile)
        mNote = ""
        mVisible = True
        mOpacity = 1.0
        mMapImageFile = MapImageFile
        mCoordinateX1 = WgsX1
        mCoordinateY1 = WgsY1
        mCoordinateX2 = WgsX2
        mCoordinateY2 = WgsY2
        mCoordinateX3 = WgsX3
        mCoordinateY3 = WgsY3
        mCoordinateX4 = WgsX4
        mCoordinateY4 = WgsY4
        mConvertTo32bitImage = bConvertTo32bitImage

        ' Must follow the corner assignments, because Prepare converts those fields.
        If Not Prepare() Then Return False
        Return True

    End Function


    ''' <summary>
    ''' Each release has its own Try, so a failure on the attributes does not leave the bitmap
    ''' undisposed.
    ''' </summary>
    Public Sub Dispose()

        Try
            mImgAttributes.Dispose()
        Catch ex As Exception
        End Try

        Try
            If Not mMapBitmap Is Nothing Then
                mMapBitmap.Dispose()
            End If
        Catch ex As Exception
        End Try

    End Sub


    Public Overrides Function ToString() As String
        Return mName
    End Function


    ''' <summary>
    ''' X1..Y2 is the visible area in local units, and ZoomFactor is local units per screen pixel.
    ''' </summary>
    Public Sub Draw(ZoomFactor As Double, X1 As Double, Y1 As Double, X2 As Double, Y2 As Double, Xpix As Integer, Ypix As Integer, g As Graphics)

        If Not mVisible Then Exit Sub
        ' Culling: with mLocalMinX 500 and a view ending at X2 400, the map lies wholly to the
        ' right and nothing is drawn.
        If mLocalMinX > X2 Then Exit Sub
        If mLocalMaxX < X1 Then Exit Sub
        If mLocalMinY > Y2 Then Exit Sub
        If mLocalMaxY < Y1 Then Exit Sub

        ' Exact comparisons on the Single value: 0 skips drawing, 1 draws without a color
        ' transform.
        Select Case mOpacity
            Case 0.0
                Exit Sub
            Case 1.0
                ' Clearing is needed because a matrix set by an earlier call would otherwise still
                ' apply.
                mImgAttributes.ClearColorMatrix()
            Case Else
                ' Alpha is scaled by mOpacity, so each pixel keeps its own alpha multiplied by
                ' mOpacity; at 0.4 an opaque pixel is 40 % opaque.
                Dim matrix As ColorMatrix = New ColorMatrix(New Single()() {New Single() {1, 0, 0, 0, 0},
                                                                             New Single() {0, 1, 0, 0, 0},
                                                                             New Single() {0, 0, 1, 0, 0},
                                                                             New Single() {0, 0, 0, mOpacity, 0},
                                                                             New Single() {0, 0, 0, 0, 1}})
                mImgAttributes.SetColorMatrix(matrix)
        End Select

        Try
            Dim p1 As PointF
            ' Screen X counts from the left edge X1; e.g. local X 1200, X1 1000, zoom 2 gives 100
            ' px.
            p1.X = (mLocalX1 - X1) / ZoomFactor
            ' Screen Y counts down from the top edge Y2, and the vertical scale is multiplied by
            ' ZoomCorrectionY; e.g. Y2 2000, local Y 1800, zoom 2, correction 1 gives 100 px.
            p1.Y = (Y2 - mLocalY1) / (ZoomFactor / MapScreen.ZoomCorrectionY)

            Dim p2 As PointF
            p2.X = (mLocalX2 - X1) / ZoomFactor
            p2.Y = (Y2 - mLocalY2) / (ZoomFactor / MapScreen.ZoomCorrectionY)

            Dim p4 As PointF
            p4.X = (mLocalX4 - X1) / ZoomFactor
            p4.Y = (Y2 - mLocalY4) / (ZoomFactor / MapScreen.ZoomCorrectionY)

            ' GDI+ takes upper-left, upper-right and lower-left points and infers the fourth, so
            ' corner 3 affects only the bounding box, and the image is drawn as a parallelogram.
            Dim destPara As PointF() = {p1, p2, p4}

            g.DrawImage(mMapBitmap, destPara, New Rectangle(0, 0, mMapBitmap.Width, mMapBitmap.Height), GraphicsUnit.Pixel, mImgAttributes)

        Catch ex As Exception
            ' The error is logged and not rethrown, so a failing layer does not stop the rest of
            ' the painting.
            LogError(Script.MyClass, Script.MyMethod, "", "", "", ex.Message, "", False)
        End Try

    End Sub


    ''' <summary>
    ''' The field order must match Save exactly; the image itself is not in the stream but reloaded
    ''' from the stored path.
    ''' </summary>
    Public Function Open(BinReader As BinaryReader) As Boolean

        Try
            mName = BinReader.ReadString()   ' Name
            mNote = BinReader.ReadString()   ' Note
            mVisible = BinReader.ReadBoolean()  ' Visible
            mMapImageFile = BinReader.ReadString()   ' MapImageFile
            mCoordinateX1 = BinReader.ReadDouble()   '  CoordinateX1
            mCoordinateY1 = BinReader.ReadDouble()   '  CoordinateY1
            mCoordinateX2 = BinReader.ReadDouble()   '  CoordinateX2
            mCoordinateY2 = BinReader.ReadDouble()   '  CoordinateY2
            mCoordinateX3 = BinReader.ReadDouble()   '  CoordinateX3
            mCoordinateY3 = BinReader.ReadDouble()   '  CoordinateY3
            mCoordinateX4 = BinReader.ReadDouble()   '  CoordinateX4
            mCoordinateY4 = BinReader.ReadDouble()   '  CoordinateY4

            ' Opacity and the conversion flag have their own Try blocks, so a stream that ends
            ' before them still loads, using 1.0 and True.
            Try
                mOpacity = BinReader.ReadSingle()
            Catch ex As Exception
                mOpacity = 1.0
            End Try

            Try
                mConvertTo32bitImage = BinReader.ReadBoolean()
            Catch ex As Exception
                mConvertTo32bitImage = True
            End Try

        Catch ex As Exception
            LogError(Script.MyClass, Script.MyMethod, "", "", "", ex.Message, "", False)
            Return False
        End Try

        ' A missing or unreadable image file makes the whole load return False, even though all
        ' fields were read.
        If Not LoadMapImage(mMapImageFile, mConvertTo32bitImage) Then Return False
        If Not Prepare() Then Return False
        Return True

    End Function


    ''' <summary>
    ''' Every field Open reads is written here in the same order; errors are logged and rethrown so
    ''' the caller can abandon the save.
    ''' </summary>
    Public Sub Save(BinWriter As BinaryWriter)

        Try
            BinWriter.Write(mName)  ' Name
            BinWriter.Write(mNote)  ' Note
            BinWriter.Write(mVisible)  ' Visible
            BinWriter.Write(mMapImageFile)   ' MapImageFile
            BinWriter.Write(mCoordinateX1)   '  CoordinateX1
            BinWriter.Write(mCoordinateY1)   '  CoordinateY1
            BinWriter.Write(mCoordinateX2)   '  CoordinateX2
            BinWriter.Write(mCoordinateY2)   '  CoordinateY2
            BinWriter.Write(mCoordinateX3)   '  CoordinateX3
            BinWriter.Write(mCoordinateY3)   '  CoordinateY3
            BinWriter.Write(mCoordinateX4)   '  CoordinateX4
            BinWriter.Write(mCoordinateY4)   '  CoordinateY4
            BinWriter.Write(mOpacity)   ' Opacity
            BinWriter.Write(mConvertTo32bitImage)   ' bConvertTo32bitImage
        Catch ex As Exception
            LogError(Script.MyClass, Script.MyMethod, "", "", "", ex.Message, "", False)
            Throw
        End Try

    End Sub


    ''' <summary>
    ''' Recomputes the cached local corners and bounding box for the new MapScreen.CrdSysId; the
    ''' result of Prepare is ignored.
    ''' </summary>
    Public Sub LocalCrdSysChanged()
        Prepare()
    End Sub


    ''' <summary>
    ''' Either redraws the source into a new 32-bit premultiplied ARGB bitmap of the same size or
    ''' keeps a clone; a source that is not a Bitmap makes the cast fail, which is logged and
    ''' returns False.
    ''' </summary>
    Private Function LoadMapImage(MapImage As Image, bConvertTo32bitImage As Boolean) As Boolean

        If bConvertTo32bitImage Then

            Try
                mMapBitmap = New Bitmap(MapImage.Width, MapImage.Height, PixelFormat.Format32bppPArgb)

                Dim g As Graphics = Graphics.FromImage(mMapBitmap)
                g.DrawImage(MapImage, 0, 0, mMapBitmap.Width, mMapBitmap.Height)
                g.Dispose()

            Catch ex As Exception
                LogError(Script.MyClass, Script.MyMethod, "", "", "", ex.Message, "", False)
                mMapBitmap = Nothing
                Return False
            End Try

            ' The source is disposed only after a successful copy; a failure while disposing it is
            ' ignored.
            Try
                MapImage.Dispose()
            Catch ex As Exception
            End Try

            Return True
        Else

            Try
                mMapBitmap = CType(MapImage.Clone(), Bitmap)
            Catch ex As Exception
                LogError(Script.MyClass, Script.MyMethod, "", "", "", ex.Message, "", False)
                mMapBitmap = Nothing
                Return False
            End Try

            Return True

        End If

    End Function


    ''' <summary>
    ''' Image.FromFile keeps the file open while the image lives, so without conversion the file
    ''' stays locked until Dispose, whereas the conversion path releases it by disposing the loaded
    ''' image.
    ''' </summary>
    Private Function LoadMapImage(MapImageFile As String, bConvertTo32bitImage As Boolean) As Boolean

        mMapImageFile = MapImageFile

        ' A missing file returns False without logging.
        If Not File.Exists(mMapImageFile) Then Return False

        Dim image As Image = Nothing
        Try
            image = Image.FromFile(mMapImageFile)
        Catch ex As Exception
            LogError(Script.MyClass, Script.MyMethod, "", "", "", ex.Message, "", False)
            Return False
        End Try

        If bConvertTo32bitImage Then

            Try
                mMapBitmap = New Bitmap(image.Width, image.Height, PixelFormat.Format32bppPArgb)

                Dim g As Graphics = Graphics.FromImage(mMapBitmap)
                g.DrawImage(image, 0, 0, mMapBitmap.Width, mMapBitmap.Height)
                g.Dispose()
            Catch ex As Exception
                LogError(Script.MyClass, Script.MyMethod, "", "", "", ex.Message, "", False)
                image.Dispose()
                mMapBitmap = Nothing
                Return False
            End Try

            Try
                image.Dispose()
            Catch ex As Exception
            End Try

            Return True
        Else

            ' The loaded image becomes the map bitmap itself, so it must not be disposed here.
            mMapBitmap = CType(image, Bitmap)

            Return True

        End If

    End Function


    ''' <summary>
    ''' Converts all four corners into MapScreen.CrdSysId and rebuilds the bounding box; any
    ''' conversion error is logged and returns False.
    ''' </summary>
    Private Function Prepare() As Boolean

        Try
            WorldConverter.MathConvert(GlblCrdSys.Wgs84NoOffset, MapScreen.CrdSysId, mCoordinateX1, mCoordinateY1, mLocalX1, mLocalY1)
            WorldConverter.MathConvert(GlblCrdSys.Wgs84NoOffset, MapScreen.CrdSysId, mCoordinateX2, mCoordinateY2, mLocalX2, mLocalY2)
            WorldConverter.MathConvert(GlblCrdSys.Wgs84NoOffset, MapScreen.CrdSysId, mCoordinateX3, mCoordinateY3, mLocalX3, mLocalY3)
            WorldConverter.MathConvert(GlblCrdSys.Wgs84NoOffset, MapScreen.CrdSysId, mCoordinateX4, mCoordinateY4, mLocalX4, mLocalY4)

            ' Each bound compares only the two corners on that side; e.g. X1 100 and X4 90 give a
            ' minimum X of 90.
            mLocalMinX = mLocalX1
            If mLocalX4 < mLocalMinX Then mLocalMinX = mLocalX4
            mLocalMaxX = mLocalX2
            If mLocalX3 > mLocalMaxX Then mLocalMaxX = mLocalX3
            mLocalMinY = mLocalY3
            If mLocalY4 < mLocalMinY Then mLocalMinY = mLocalY4
            mLocalMaxY = mLocalY1
            If mLocalY2 > mLocalMaxY Then mLocalMaxY = mLocalY2
            Return True
        Catch ex As Exception
            LogError(Script.MyClass, Script.MyMethod, "", "", "", ex.Message, "", False)
            Return False
        End Try

    End Function


    <Browsable(False)>
    Public ReadOnly Property LocalXc() As Double
        Get
            ' Centre of the bounding box; e.g. minimum 0 and maximum 200 give 100.
            Return (mLocalMinX + mLocalMaxX) / 2.0
        End Get
    End Property


    <Browsable(False)>
    Public ReadOnly Property LocalYc() As Double
        Get
            Return (mLocalMinY + mLocalMaxY) / 2.0
        End Get
    End Property


    <DesignOnly(False)>
    <[ReadOnly](False)>
    <Bindable(False)>
    <Browsable(True)>
    <LocalDefaultValue(145)> <LocalCategory(146, "A.")> <LocalDescription(148)> <LocalDisplayName(147, "01.")>
    Public Property Name() As String
        Get
            Return mName
        End Get
        Set(Value As String)
            mName = Value
        End Set
    End Property


    <DesignOnly(False)>
    <[ReadOnly](False)>
    <Bindable(False)>
    <Browsable(True)>
    <Editor("Zennoza.NoteEditor", GetType(System.Drawing.Design.UITypeEditor))>
    <DefaultValue("")>
    <LocalDescription(150)> <LocalCategory(146, "A.")> <LocalDisplayName(149, "02.")>
    Public Property Note() As String
        Get
            Return mNote
        End Get
        Set(Value As String)
            mNote = Value
        End Set
    End Property


    <DesignOnly(False)>
    <[ReadOnly](False)>
    <Bindable(False)>
    <Browsable(True)>
    <TypeConverter(GetType(YesNoTypeConverter))>
    <DefaultValue(True)>
    <LocalDescription(107)> <LocalCategory(151, "B.")> <LocalDisplayName(106, "03.")>
    Public Property Visible() As Boolean
        Get
            Return mVisible
        End Get
        Set(Value As Boolean)
            mVisible = Value
        End Set
    End Property


    <DesignOnly(False)>
    <[ReadOnly](False)>
    <Bindable(False)>
    <Browsable(True)>
    <DefaultValue(100)>
    <LocalDescription(1278)> <LocalCategory(151, "B.")> <LocalDisplayName(1277, "04.")>
    Public Property Opacity() As Integer
        Get
            ' CInt rounds to the nearest whole number, so a stored 0.4 reads back as 40.
            Return CInt(mOpacity * 100)
        End Get
        Set(value As Integer)
            ' Out-of-range input is clamped, e.g. 150 becomes 1.0 and -10 becomes 0.
            mOpacity = value / 100.0
            If mOpacity < 0 Then mOpacity = 0
            If mOpacity > 1 Then mOpacity = 1
        End Set
    End Property

End Class
