' Reads and writes a track segment (display settings, bounds, points and attached content) as a
' binary record, and converts it to GPX track segments, delimited text rows, shapefile shapes and
' a list of KML line-string tags. Save writes a header string and then every field in the order
' Open reads them back. Open branches on the Build number to skip fields that older layouts lack.
' Both methods hand each point to cPoint and each content item to cContent on the same stream.
' After loading, Open projects the geographic bounds into the map's coordinate system so later
' drawing code has local extents.
Imports System.IO
Imports System.Xml
Imports DravaRex.gpx11
Imports GpsShapeNET
Imports DravaRex
Imports Zennoza.Shared

Partial Public Class cSegment
    Inherits cMapObject

#Region "Interface"

    ''' <summary>
    ''' Reads fields strictly in the order Save writes them, so adding or moving a field means
    ''' changing both methods together. Build gates four parts: the ShowLabels encoding, LineCapSize
    ''' (builds above 221), the five profile fields (builds above 201) and the Build passed on to
    ''' each cPoint. Fields a given build does not carry keep whatever value they held before Open
    ''' ran.
    ''' </summary>
    Public Overrides Sub Open(ByVal BinReader As System.IO.BinaryReader, ByVal Build As Integer, ByVal IsProtected As Boolean)

        If IsProtected Then mo_Copyright = 1 'Plna verzia zaregistrovana
        'mo_Expanded
        Dim ExpandedValue As String = BinReader.ReadString
        mo_Expanded = BinReader.ReadBoolean
        'mo_Tag
        mo_Tag = BinReader.ReadString
        'mo_UniqueID
        mo_UniqueId = BinReader.ReadString
        'Bounds
        Bounds.Longitude_Min = BinReader.ReadDouble
        Bounds.Longitude_Max = BinReader.ReadDouble
        Bounds.Latitude_Min = BinReader.ReadDouble
        Bounds.Latitude_Max = BinReader.ReadDouble
        'mo_Name
        mo_Name = BinReader.ReadString
        'mo_Note
        mo_Note = BinReader.ReadString
        ReadBytes(BinReader, mo_TreeImageBytes)
        mo_TreeImage = ByteArrayToImage(mo_TreeImageBytes) 'In case we don't header with build info, we already have image here
        ' The image decoded just above is passed in together with Build, so this call works from
        ' an image that already exists.
        ReadImageName(BinReader, Build, mo_TreeImage)
        'mo_PointDefaultName
        mo_PointDefaultName = BinReader.ReadString
        'mo_Visible
        mo_Visible = BinReader.ReadBoolean
        'mo_Detectable
        mo_Detectable = BinReader.ReadBoolean
        'mo_Moveable
        mo_Moveable = BinReader.ReadBoolean
        'mo_ShowLine
        mo_ShowLine = BinReader.ReadBoolean
        'mo_ShowDirection
        mo_ShowDirection = LangIdToPropertyString(BinReader.ReadString) 'was Integer)
        'mo_ShowPoints
        mo_ShowPoints = BinReader.ReadBoolean
        'mo_ShowLabels
        Dim ShowLabels As String = GetLanguageValue(1209, "", "", "", "", "", "", "") 'Never
        ' Build 200 stored ShowLabels as a Boolean: True gives the text for language id 1210 and
        ' False keeps the 1209 default. Builds above 200 store a language id string instead.
        ' Builds below 200 read nothing here, so a Build 199 file always ends up with the 1209
        ' text.
        Select Case Build
            Case 200
                Dim ShowLabelsInt As Boolean = BinReader.ReadBoolean
                If ShowLabelsInt Then ShowLabels = GetLanguageValue(1210, "", "", "", "", "", "", "") 'Always
            Case Is > 200
                ShowLabels = LangIdToPropertyString(BinReader.ReadString) 'was integer
        End Select
        mo_ShowLabels = ShowLabels
        'mo_ShowCurve
        mo_ShowCurve = BinReader.ReadBoolean
        'mo_LineWidth
        Dim argb As Integer
        argb = 0
        mo_LineWidth = BinReader.ReadInt32
        'mo_LineColor
        argb = BinReader.ReadInt32
        ' FromArgb unpacks the packed 32-bit value with alpha in the high byte, the exact inverse
        ' of ToArgb in Save, so colours and their alpha round-trip unchanged.
        mo_LineColor = Color.FromArgb(argb)
        'mo_LineTransparency
        mo_LineTransparency = BinReader.ReadInt32
        'mo_LineStyle
        mo_LineStyle = LangIdToPropertyString(BinReader.ReadString) 'was Integer)
        'mo_LineCapSize
        Select Case Build
            ' Only builds above 221 carry a cap size; for builds 200 to 221 this read is skipped
            ' and no bytes are consumed.
            Case Is > 221
                mo_LineCapSize = BinReader.ReadInt32
        End Select
        'mo_PointWidth
        mo_PointWidth = BinReader.ReadInt32
        'mo_PointColor
        argb = BinReader.ReadInt32
        mo_PointColor = Color.FromArgb(argb)
        'mo_PointTransparency
        mo_PointTransparency = BinReader.ReadInt32
        'mo_LabelFont
        Dim font_value As String = BinReader.ReadString
        Dim font_size As Single = BinReader.ReadSingle
        Dim font_sytle As Integer = BinReader.ReadInt32
        ' Rebuilds the label font from name, size and a style integer; IntegerToFontStyle must
        ' stay the inverse of FontStyleToInteger used by Save.
        mo_LabelFont = New Font(font_value, font_size, IntegerToFontStyle(font_sytle))
        'mo_LabelForeColor
        argb = BinReader.ReadInt32
        mo_LabelForeColor = Color.FromArgb(argb)
        'mo_LabelBackColor
        argb = BinReader.ReadInt32
        mo_LabelBackColor = Color.FromArgb(argb)
        'mo_LabelBorderColor
        argb = BinReader.ReadInt32
        mo_LabelBorderColor = Color.FromArgb(argb)
        'mo_LabelBackColorTransparency
        mo_LabelBackColorTransparency = BinReader.ReadInt32
        'mo_LabelPositionX
        mo_LabelPositionX = BinReader.ReadInt32
        'mo_LabelPositionY
        mo_LabelPositionY = BinReader.ReadInt32
        ' The profile block exists only in builds above 201, so at 200 or 201 the stream goes
        ' straight on to the point count.
        Select Case Build
            Case Is > 201
                'mo_ProfileLineWidth
                mo_ProfileLineWidth = BinReader.ReadInt32
                'mo_ProfileLineColor
                argb = BinReader.ReadInt32
                mo_ProfileLineColor = Color.FromArgb(argb)
                'mo_ProfileFillColor
                argb = BinReader.ReadInt32
                mo_ProfileFillColor = Color.FromArgb(argb)
                'mo_ProfileFillTransparency
                mo_ProfileFillTransparency = BinReader.ReadInt32
                'mo_ProfileDmtInterpolation
                mo_ProfileDmtInterpolation = BinReader.ReadBoolean
        End Select
        'Points
        Dim PointsCount As Integer
        Dim i As Integer
        Dim MapObject As cPoint
        ' A count prefix is followed by that many point records. A count of zero or less skips the
        ' loop. Points are appended to the existing collection, not replacing it.
        PointsCount = BinReader.ReadInt32
        For i = 0 To PointsCount - 1
            MapObject = New cPoint
            MapObject.Open(BinReader, Build)
            Points.Add(MapObject)
        Next
        'Content
        Dim ContentCount As Integer
        Dim Content As cContent
        ContentCount = BinReader.ReadInt32
        ' Content records are read without Build, so their layout does not vary with the file
        ' version.
        For i = 0 To ContentCount - 1
            Content = New cContent
            Content.Open(BinReader)
            Me.Content.Add(Content)
        Next

        'Calculate bounds
        If (Points.Count > 0) Then
            Dim x_min As Double
            Dim y_min As Double
            Dim x_max As Double
            Dim y_max As Double
            Dim x_min2 As Double
            Dim y_min2 As Double
            Dim x_max2 As Double
            Dim y_max2 As Double
            ' Each of the four geographic corners is converted from system id 100 into the map's
            ' CrdSysId. Because a projected rectangle need not stay axis-aligned, each local
            ' extreme is the more extreme of the two corners on that side. For example, if the
            ' top-left corner gives x 10.5 and the bottom-left gives 10.2, LocalX_Min becomes
            ' 10.2.
            Call WorldConverter.MathConvert(100, MapScreen.CrdSysId, Bounds.Longitude_Min, Bounds.Latitude_Max, x_min, y_max)
            Call WorldConverter.MathConvert(100, MapScreen.CrdSysId, Bounds.Longitude_Max, Bounds.Latitude_Max, x_max, y_max2)
            Call WorldConverter.MathConvert(100, MapScreen.CrdSysId, Bounds.Longitude_Max, Bounds.Latitude_Min, x_max2, y_min)
            Call WorldConverter.MathConvert(100, MapScreen.CrdSysId, Bounds.Longitude_Min, Bounds.Latitude_Min, x_min2, y_min2)
            Bounds.LocalX_Min = x_min
            If x_min2 < Bounds.LocalX_Min Then Bounds.LocalX_Min = x_min2
            Bounds.LocalX_Max = x_max
            If x_max2 > Bounds.LocalX_Max Then Bounds.LocalX_Max = x_max2
            Bounds.LocalY_Min = y_min
            If y_min2 < Bounds.LocalY_Min Then Bounds.LocalY_Min = y_min2
            Bounds.LocalY_Max = y_max
            If y_max2 > Bounds.LocalY_Max Then Bounds.LocalY_Max = y_max2
        End If

    End Sub

    ''' <summary>
    ''' Writes every versioned field unconditionally: the string-encoded ShowLabels, LineCapSize and
    ''' all profile fields. A record written here therefore only lines up when Open reads it with a
    ''' Build above 221. The first string written is what Open reads into ExpandedValue.
    ''' </summary>
    Public Overrides Sub Save(ByVal BinWriter As System.IO.BinaryWriter)

        'Header - app + version
        BinWriter.Write("Zennoza.022")
        'mo_Expanded
        BinWriter.Write(mo_Expanded)
        'mo_Tag
        BinWriter.Write(mo_Tag)
        'mo_UniqueID
        BinWriter.Write(mo_UniqueId)
        'Bounds
        BinWriter.Write(Bounds.Longitude_Min)
        BinWriter.Write(Bounds.Longitude_Max)
        BinWriter.Write(Bounds.Latitude_Min)
        BinWriter.Write(Bounds.Latitude_Max)
        'mo_Name
        BinWriter.Write(mo_Name)
        'mo_Note
        BinWriter.Write(mo_Note)
        ' Image bytes followed by the image name must match the ReadBytes then ReadImageName order
        ' in Open.
        WriteBytes(BinWriter, mo_TreeImageBytes)
        WriteImageName(BinWriter, mo_TreeImage)
        'mo_PointDefaultName
        BinWriter.Write(mo_PointDefaultName)
        'mo_Visible
        BinWriter.Write(mo_Visible)
        'mo_Detectable
        BinWriter.Write(mo_Detectable)
        'mo_Moveable
        BinWriter.Write(mo_Moveable)
        'mo_ShowLine
        BinWriter.Write(mo_ShowLine)
        'mo_ShowDirection
        BinWriter.Write(PropertyStringToLangId(mo_ShowDirection)) 'was String, not Integer)
        'mo_ShowPoints
        BinWriter.Write(mo_ShowPoints)
        'mo_ShowLabels
        BinWriter.Write(PropertyStringToLangId(mo_ShowLabels)) 'was boolean
        'mo_ShowCurve
        BinWriter.Write(mo_ShowCurve)
        'mo_LineWidth
        BinWriter.Write(mo_LineWidth)
        'mo_LineColor
        BinWriter.Write(mo_LineColor.ToArgb)
        'mo_LineTransparency
        BinWriter.Write(mo_LineTransparency)
        'mo_LineStyle
        BinWriter.Write(PropertyStringToLangId(mo_LineStyle)) 'was String, not Integer)
        'mo_LineCapSize
        BinWriter.Write(mo_LineCapSize)
        'mo_PointWidth
        BinWriter.Write(mo_PointWidth)
        'mo_PointColor
        BinWriter.Write(mo_PointColor.ToArgb)
        'mo_PointTransparency
        BinWriter.Write(mo_PointTransparency)
        'mo_LabelFont
        BinWriter.Write(mo_LabelFont.Name)
        ' Size is a Single, which matches the ReadSingle in Open; changing the font size type
        ' would shift every later field.
        BinWriter.Write(mo_LabelFont.Size)
        BinWriter.Write(FontStyleToInteger(mo_LabelFont.Style))
        'mo_LabelForeColor
        BinWriter.Write(mo_LabelForeColor.ToArgb)
        'mo_LabelBackColor
        BinWriter.Write(mo_LabelBackColor.ToArgb)
        'mo_LabelBorderColor
        BinWriter.Write(mo_LabelBorderColor.ToArgb)
        'mo_LabelBackColorTransparency
        BinWriter.Write(mo_LabelBackColorTransparency)
        'mo_LabelPositionX
        BinWriter.Write(mo_LabelPositionX)
        'mo_LabelPositionY
        BinWriter.Write(mo_LabelPositionY)
        'mo_ProfileLineWidth
        BinWriter.Write(mo_ProfileLineWidth)
        'mo_ProfileLineColor
        BinWriter.Write(mo_ProfileLineColor.ToArgb)
        'mo_ProfileFillColor
        BinWriter.Write(mo_ProfileFillColor.ToArgb)
        'mo_ProfileFillTransparency
        BinWriter.Write(mo_ProfileFillTransparency)
        'mo_ProfileDMTInterpolation
        BinWriter.Write(mo_ProfileDmtInterpolation)
        'Points
        BinWriter.Write(Points.Count)
        Dim MapObject As cPoint = Nothing
        Dim i As Integer
        For i = 0 To Points.Count - 1
            ' Every item in Points must be a cPoint, or the cast throws and the stream is left
            ' partly written.
            MapObject = CType(Points(i), cPoint)
            MapObject.Save(BinWriter)
        Next
        'Content
        BinWriter.Write(Me.Content.Count)
        Dim Content As cContent = Nothing
        For i = 0 To Me.Content.Count - 1
            Content = CType(Me.Content(i), cContent)
            Content.Save(BinWriter)
        Next

    End Sub

#End Region

#Region "GPX"

    ''' <summary>
    ''' Applies the drawing settings from the GPX extensions first, then appends one point per
    ''' trkpt. Each point is named from mo_PointDefaultName with the counter slot replaced by its
    ''' 1-based index, so the fifth trkpt (i = 4) gets "5". A trkpt array of Nothing adds no points.
    ''' Any exception is logged and returns False, but points added before the failure stay in the
    ''' collection.
    ''' </summary>
    Public Function ConvertFromGpx(ByVal TrkSeg As trksegType) As Boolean

        Try
            XmlToDrawing(TrkSeg.extensions)
            Dim trkpt As wptType = Nothing
            Dim Point As cPoint = Nothing
            If Not TrkSeg.trkpt Is Nothing Then     'Add line points
                For i As Integer = 0 To TrkSeg.trkpt.Length - 1
                    trkpt = TrkSeg.trkpt(i)
                    Point = New cPoint(trkpt, Replace(mo_PointDefaultName, SEGMENT_POINT_COUNTER, CStr(i + 1)))
                    Points.Add(Point)
                Next
            End If
            ' Runs the post-edit step once, after the whole batch of points has been added.
            AfterEdit(True)
            Return True
        Catch ex As Exception
            LogError(Script.Script, Script.[Function], "Zennoza.022", "ConvertFromGpx", ": ", ex.Message, "", False)
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Packs all drawing settings into a single extension element and converts each point in order.
    ''' Returns Nothing if any step throws.
    ''' </summary>
    Public Function ConvertToGpx() As DravaRex.gpx11.trksegType

        Try
            Dim OutTrkSeg As New trksegType
            OutTrkSeg.extensions = New extensionsType
            OutTrkSeg.extensions.Any = New XmlElement(0) {}
            OutTrkSeg.extensions.Any(0) = DrawingToXml(New XmlDocument)
            ' VB array bounds are upper bounds, so Count - 1 gives exactly Count slots; with no
            ' points this is (-1), which is an empty array.
            OutTrkSeg.trkpt = New wptType(Points.Count - 1) {}
            Dim Point As cPoint = Nothing
            Dim wpt As wptType = Nothing
            For i As Integer = 0 To Points.Count - 1
                Point = CType(Points(i), Zennoza.cPoint)
                OutTrkSeg.trkpt(i) = Point.ConvertToGpx
            Next
            Return OutTrkSeg
        Catch ex As Exception
            LogError(Script.Script, Script.[Function], "Zennoza.022", "ConvertToGpx", ": ", ex.Message, "", False)
            Return Nothing
        End Try

    End Function

#End Region

#Region "Text export"

    ''' <summary>
    ''' Writes one row per point, and a segment with no points writes nothing. Only the first row
    ''' carries the note; later rows keep an empty note column so every row has the same number of
    ''' columns. The delimiter is stripped from each name and the note so it cannot split a field,
    ''' and CRLF in the note becomes a space so each row stays on one line.
    ''' </summary>
    Public Overrides Sub ExportDelimitedText(ByVal StrWriter As System.IO.StreamWriter, ByVal Delimiter As String, ByVal GroupName As String, ByVal LayerName As String, ByVal MapObjectName As String)

        Dim Point As cPoint = Nothing
        Dim Value As String = ""
        For i As Integer = 0 To Points.Count - 1
            Point = CType(Points(i), cPoint)
            If i = 0 Then
                Value = Name.Replace(Delimiter, "") & Delimiter & _
                        Note.Replace(Delimiter, "").Replace(vbCrLf, " ") & Delimiter & _
                        Point.ConvertToTextLine(Delimiter)
            Else
                Value = Name.Replace(Delimiter, "") & Delimiter & _
                        Delimiter & _
                        Point.ConvertToTextLine(Delimiter)
            End If
            ' Prefixes are added innermost first, so with ";" and all three names given, a row
            ' reads "Group;Layer;Object;Segment;note;point fields". An empty name adds no column
            ' at all.
            If MapObjectName <> Empty Then Value = MapObjectName.Replace(Delimiter, "") & Delimiter & Value
            If LayerName <> Empty Then Value = LayerName.Replace(Delimiter, "") & Delimiter & Value
            If GroupName <> Empty Then Value = GroupName.Replace(Delimiter, "") & Delimiter & Value
            StrWriter.WriteLine(Value)
        Next

    End Sub

#End Region

#Region "Shape"

    ''' <summary>
    ''' Builds one shape per segment. Each point is converted from system id 100 into the requested
    ''' CrdSysId and added as a node with its altitude and 0 as the last argument. The shape is
    ''' written to SF only after every node has been added. Errors are logged and give False.
    ''' </summary>
    Public Function ConvertToShape(ByVal SF As ShapeFile, ByVal CrdSysId As Integer) As Boolean

        Dim shp As Shape
        Dim Point As cPoint
        Dim x As Double
        Dim y As Double
        Try
            shp = New Shape
            Point = Nothing
            For i As Integer = 0 To Points.Count - 1
                Point = CType(Points(i), cPoint)
                Call WorldConverter.MathConvert(100, CrdSysId, Point.Longitude, Point.Latitude, x, y)
                shp.AddNode(x, y, Point.Altitude, 0)
            Next i
            SF.Write(shp)
            Return True
        Catch Ex As Exception
            LogError(Script.Script, Script.[Function], "Zennoza.022", "ConvertToShape", ": ", Ex.Message, "", False)
            Return False
        End Try

    End Function

#End Region

    ''' <summary>
    ''' Produces KML tags as a list of lines. With profile DMT interpolation on, the line is placed
    ''' relative to ground at a fixed 500.0. Otherwise it is clamped to ground, hidden with
    ''' visibility 0, and each point keeps its own altitude. Each point becomes its own coordinates
    ''' element.
    ''' </summary>
    Public Overrides Function PrepareGEScript() As System.Collections.ArrayList

        Dim Script As New ArrayList
        Script.Add("<Folder>")
        Script.Add("<visibility>1</visibility>")
        Script.Add("<LineString>")


        If mo_ProfileDmtInterpolation Then
            Script.Add("<altitudeMode>relativeToGround</altitudeMode>")
        Else
            Script.Add("<altitudeMode>clampToGround</altitudeMode>")
            Script.Add("<visibility>0</visibility>")
        End If
        For Each Point As cPoint In Points
            If mo_ProfileDmtInterpolation Then
                ' ToString follows the current culture, so the culture's decimal separator is
                ' swapped for "." as KML coordinates expect, for example "17,1" becomes "17.1".
                Script.Add("<coordinates>" & Point.Longitude.ToString.Replace(DecimalSeparator, ".") & "," & Point.Latitude.ToString.Replace(DecimalSeparator, ".") & "," & "500.0" & "</coordinates>")
            Else
                Script.Add("<coordinates>" & Point.Longitude.ToString.Replace(DecimalSeparator, ".") & "," & Point.Latitude.ToString.Replace(DecimalSeparator, ".") & "," & Point.Altitude.ToString.Replace(DecimalSeparator, ".") & "</coordinates>")
            End If
        Next
        Script.Add("</LineString>")

        Script.Add("<Style>")
        Script.Add("<LineStyle>")
        Script.Add("<width>" & mo_LineWidth.ToString & "</width>")
        ' Colour and transparency are combined by ColorToGEScriptFormat into the single value
        ' KML's color element takes.
        Script.Add("<color>" & ColorToGEScriptFormat(mo_LineColor, mo_LineTransparency) & "</color>")
        Return Script
    End Function

    ''' <summary>The counter slot of the default point name (as cMapObject.AfterEdit replaces it).</summary>
    Private Const SEGMENT_POINT_COUNTER As String = cPublic.mcParamPointsCount
    ''' <summary>VB6's Empty, compared here with strings: the empty string.</summary>
    Private Const Empty As String = ""
End Class
