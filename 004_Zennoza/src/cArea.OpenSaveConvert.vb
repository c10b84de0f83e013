' Serializes a polygon-like map object and converts it between formats: a versioned binary stream
' (Open and Save), an XML element (FromXml and ToXml), delimited text lines, a GpsShapeNET shape,
' and a list of script lines built from its points and styling. Every conversion walks the Points
' collection in order, so point order is preserved across formats. Coordinates are held in system
' id 100 and projected through goPublic.WorldConverter.MathConvert whenever another system is
' involved. Save always writes the newest binary layout, while Open checks Build to decide which
' fields exist. Both edit paths that add points finish with AfterEdit(False).
Imports System.IO
Imports GpsShapeNET
Imports AppGlobals
Imports EncodedStrings

Partial Public Class cArea
    Inherits cMapObject

    ''' <summary>
    ''' Fields are read in exactly the order Save writes them, except that Save's leading string is
    ''' not read back here. Build gates fields added in later layouts, so a missing field keeps its
    ''' default instead of shifting every later read.
    ''' </summary>
    Public Overrides Sub Open(ByVal BinReader As BinaryReader, ByVal Build As Integer, ByVal IsProtected As Boolean)

        'v build 120
        If IsProtected = True Then
            ' Set before any reading, so the protection flag holds even if a later read throws.
            mo_Copyright = 1
        End If
        mo_Expanded = BinReader.ReadBoolean
        mo_Tag = BinReader.ReadString
        mo_UniqueId = BinReader.ReadString

        ' These stored bounds are geographic. The local screen bounds are derived from them at the
        ' end of the method rather than being read from the stream.
        Me.Bounds.Longitude_Min = BinReader.ReadDouble
        Me.Bounds.Longitude_Max = BinReader.ReadDouble
        Me.Bounds.Latitude_Min = BinReader.ReadDouble()
        Me.Bounds.Latitude_Max = BinReader.ReadDouble()

        'v build 121
        mo_Name = BinReader.ReadString

        'v build 180
        mo_Note = BinReader.ReadString
        ' The image bytes are kept alongside the decoded image so Save can write them back
        ' unchanged through WriteBytes.
        goPublic.ReadBytes(BinReader, mo_TreeImageBytes)
        mo_TreeImage = goPublic.ByteArrayToImage(mo_TreeImageBytes)
        goPublic.ReadImageName(BinReader, Build, mo_TreeImage)
        mo_PointDefaultName = BinReader.ReadString
        mo_Visible = BinReader.ReadBoolean
        mo_Detectable = BinReader.ReadBoolean
        mo_Moveable = BinReader.ReadBoolean
        mo_ShowLine = BinReader.ReadBoolean
        mo_ShowPoints = BinReader.ReadBoolean

        '190
        Dim s_ShowLabels As String = goPublic.GetLanguageValue(1209, "", "", "", "", "", "", "")
        ' Three layouts are handled. Below 200 nothing is read and the 1209 language value stays.
        ' At exactly 200 a Boolean is read, and True switches the value to 1210. Above 200 a
        ' language-id string is read and mapped back to a property string. For example, Build 200
        ' with a stored False keeps the 1209 value.
        If Build = 200 Then
            'convert boolean values to strings
            If BinReader.ReadBoolean Then
                s_ShowLabels = goPublic.GetLanguageValue(1210, "", "", "", "", "", "", "")
            End If
        ElseIf Build > 200 Then
            s_ShowLabels = goPublic.LangIdToPropertyString(BinReader.ReadString)
        End If
        mo_ShowLabels = s_ShowLabels

        'v build 213
        If Build > 213 Then
            ' Only builds after 213 carry this flag. Build 213 reads nothing here and keeps the
            ' current value, while Build 214 consumes one Boolean.
            mo_DrawNameInCenter = BinReader.ReadBoolean()
        End If

        Dim i_Color As Integer = 0

        mo_LineWidth = BinReader.ReadInt32()
        i_Color = BinReader.ReadInt32
        ' Colors are stored as the signed 32-bit ARGB value that Save gets from ToArgb, so
        ' FromArgb restores alpha along with red, green and blue.
        mo_LineColor = System.Drawing.Color.FromArgb(i_Color)
        mo_LineTransparency = BinReader.ReadInt32()
        mo_LineStyle = goPublic.LangIdToPropertyString(BinReader.ReadString())
        mo_PointWidth = BinReader.ReadInt32()
        i_Color = BinReader.ReadInt32
        mo_PointColor = System.Drawing.Color.FromArgb(i_Color)
        mo_PointTransparency = BinReader.ReadInt32()
        i_Color = BinReader.ReadInt32
        mo_FillColor = System.Drawing.Color.FromArgb(i_Color)
        mo_FillTransparency = BinReader.ReadInt32
        mo_FillStyle = goPublic.LangIdToPropertyString(BinReader.ReadString())
        i_Color = BinReader.ReadInt32
        mo_FillStyleColor = System.Drawing.Color.FromArgb(i_Color)

        'label
        Dim s_Name As String = BinReader.ReadString()
        Dim d_Size As Single = BinReader.ReadSingle()
        Dim i_Style As Integer = BinReader.ReadInt32()
        ' The font is rebuilt from name, size and an integer style code. Save writes the same
        ' three values using FontStyleToInteger, the inverse of IntegerToFontStyle.
        mo_LabelFont = New System.Drawing.Font(s_Name, d_Size, goPublic.IntegerToFontStyle(i_Style))
        i_Color = BinReader.ReadInt32
        mo_LabelForeColor = System.Drawing.Color.FromArgb(i_Color)
        i_Color = BinReader.ReadInt32
        mo_LabelBackColor = System.Drawing.Color.FromArgb(i_Color)
        i_Color = BinReader.ReadInt32
        mo_LabelBorderColor = System.Drawing.Color.FromArgb(i_Color)
        mo_LabelBackColorTransparency = BinReader.ReadInt32
        mo_LabelPositionX = BinReader.ReadInt32
        mo_LabelPositionY = BinReader.ReadInt32

        'points
        Dim i_Count As Integer
        Dim k As Integer
        Dim Point As cPoint

        ' A count prefix followed by that many records. A count of 0 runs no iterations. Points
        ' receive Build so they can apply their own layout checks, while content records are read
        ' without it.
        i_Count = BinReader.ReadInt32
        For k = 0 To i_Count - 1
            Point = New cPoint()
            Point.Open(BinReader, Build)
            Me.Points.Add(Point)
        Next

        'content
        Dim Content As cContent
        i_Count = BinReader.ReadInt32
        For k = 0 To i_Count - 1
            Content = New cContent()
            Content.Open(BinReader)
            Me.Content.Add(Content)
        Next

        'calculate bounds
        If Me.Points.Count > 0 Then
            Dim d_X_LU As Double
            Dim d_Y_LU As Double
            Dim d_X_RU As Double
            Dim d_Y_RU As Double
            Dim d_X_LD As Double
            Dim d_Y_LD As Double
            Dim d_X_RD As Double
            Dim d_Y_RD As Double

            ' All four corners of the geographic box are projected from system 100 into the map
            ' screen's system, because a projected rectangle need not stay axis-aligned. Each
            ' local minimum or maximum is then taken from the two corners on that side.
            goPublic.WorldConverter.MathConvert(100, goPublic.MapScreen.CrdSysId, Me.Bounds.Longitude_Min, Me.Bounds.Latitude_Max, d_X_LU, d_Y_LU)
            goPublic.WorldConverter.MathConvert(100, goPublic.MapScreen.CrdSysId, Me.Bounds.Longitude_Max, Me.Bounds.Latitude_Max, d_X_RU, d_Y_RU)
            goPublic.WorldConverter.MathConvert(100, goPublic.MapScreen.CrdSysId, Me.Bounds.Longitude_Max, Me.Bounds.Latitude_Min, d_X_RD, d_Y_RD)
            goPublic.WorldConverter.MathConvert(100, goPublic.MapScreen.CrdSysId, Me.Bounds.Longitude_Min, Me.Bounds.Latitude_Min, d_X_LD, d_Y_LD)

            ' X minimum comes from the left corners and X maximum from the right corners. Y
            ' minimum comes from the lower corners and Y maximum from the upper corners.
            Me.Bounds.LocalX_Min = d_X_LU
            If d_X_LD < Me.Bounds.LocalX_Min Then Me.Bounds.LocalX_Min = d_X_LD
            Me.Bounds.LocalX_Max = d_X_RU
            If d_X_RD > Me.Bounds.LocalX_Max Then Me.Bounds.LocalX_Max = d_X_RD
            Me.Bounds.LocalY_Min = d_Y_RD
            If d_Y_LD < Me.Bounds.LocalY_Min Then Me.Bounds.LocalY_Min = d_Y_LD
            Me.Bounds.LocalY_Max = d_Y_LU
            If d_Y_RU > Me.Bounds.LocalY_Max Then Me.Bounds.LocalY_Max = d_Y_RU
        End If

    End Sub

    ''' <summary>
    ''' Writes the newest layout unconditionally: the label mode as a language id, and the
    ''' centre-name flag. A file saved here therefore reads back through the Build &gt; 213 branches
    ''' of Open.
    ''' </summary>
    Public Overrides Sub Save(ByVal BinWriter As BinaryWriter)

        ' Open does not read this leading string; its reading begins with the expanded flag that
        ' follows.
        BinWriter.Write(Decoder.Decode(-947899073 + -378560551 Xor -1326456502))
        BinWriter.Write(mo_Expanded)
        BinWriter.Write(mo_Tag)
        BinWriter.Write(mo_UniqueId)

        BinWriter.Write(Me.Bounds.Longitude_Min)
        BinWriter.Write(Me.Bounds.Longitude_Max)
        BinWriter.Write(Me.Bounds.Latitude_Min)
        BinWriter.Write(Me.Bounds.Latitude_Max)

        BinWriter.Write(mo_Name)

        BinWriter.Write(mo_Note)
        goPublic.WriteBytes(BinWriter, mo_TreeImageBytes)
        goPublic.WriteImageName(BinWriter, mo_TreeImage)
        BinWriter.Write(mo_PointDefaultName)
        BinWriter.Write(mo_Visible)
        BinWriter.Write(mo_Detectable)
        BinWriter.Write(mo_Moveable)
        BinWriter.Write(mo_ShowLine)
        BinWriter.Write(mo_ShowPoints)
        ' Property strings are stored as language ids rather than display text. Open turns them
        ' back with LangIdToPropertyString.
        BinWriter.Write(goPublic.PropertyStringToLangId(mo_ShowLabels))

        BinWriter.Write(mo_DrawNameInCenter)

        BinWriter.Write(Me.mo_LineWidth)
        BinWriter.Write(Me.mo_LineColor.ToArgb)
        BinWriter.Write(Me.mo_LineTransparency)
        BinWriter.Write(goPublic.PropertyStringToLangId(mo_LineStyle))
        BinWriter.Write(Me.mo_PointWidth)
        BinWriter.Write(Me.mo_PointColor.ToArgb)
        BinWriter.Write(Me.mo_PointTransparency)
        BinWriter.Write(Me.mo_FillColor.ToArgb)
        BinWriter.Write(Me.mo_FillTransparency)
        BinWriter.Write(goPublic.PropertyStringToLangId(mo_FillStyle))
        BinWriter.Write(Me.mo_FillStyleColor.ToArgb)
        'label
        BinWriter.Write(Me.mo_LabelFont.Name)
        BinWriter.Write(Me.mo_LabelFont.Size)
        BinWriter.Write(goPublic.FontStyleToInteger(Me.mo_LabelFont.Style))
        BinWriter.Write(Me.mo_LabelForeColor.ToArgb)
        BinWriter.Write(Me.mo_LabelBackColor.ToArgb)
        BinWriter.Write(Me.mo_LabelBorderColor.ToArgb)
        BinWriter.Write(Me.mo_LabelBackColorTransparency)
        BinWriter.Write(Me.mo_LabelPositionX)
        BinWriter.Write(Me.mo_LabelPositionY)

        'points
        BinWriter.Write(Me.Points.Count)
        Dim Point As cPoint = Nothing
        Dim k As Integer
        For k = 0 To Me.Points.Count - 1
            Point = Me.Points(k)
            Point.Save(BinWriter)
        Next

        'content
        BinWriter.Write(Me.Content.Count)
        Dim Content As cContent = Nothing
        For k = 0 To Me.Content.Count - 1
            Content = Me.Content(k)
            Content.Save(BinWriter)
        Next

    End Sub

    ''' <summary>
    ''' Reads name, note and description attributes from the element, then drawing settings, then
    ''' point children. The attributes are read through .Value, so the element is expected to carry
    ''' all three. The function returns True whether or not any point was accepted.
    ''' </summary>
    Public Function FromXml(ByVal root As System.Xml.XmlElement) As Boolean

        Me.Name = goPublic.CheckString(root.Attributes.GetNamedItem(Decoder.Decode(-1173920167 Xor -1173919253)).Value)
        Me.Note = goPublic.CheckString(root.Attributes.GetNamedItem(Decoder.Decode(-872718912 Xor -2103157798 Xor 1230978694)).Value)

        'get description
        Dim s_Description As String = goPublic.CheckString(root.Attributes.GetNamedItem(Decoder.Decode(1231725358 << 2 Xor 631944208)).Value)
        ' A non-empty description is merged into the note instead of being kept separately. It
        ' replaces an empty note, or is appended after a separator string to an existing one.
        If s_Description <> "" Then

            If Me.mo_Note = "" Then
                Me.mo_Note = s_Description
            Else
                Me.mo_Note = Me.mo_Note & Decoder.Decode(Not -91478261 Xor 91475244) & s_Description
            End If

        End If

        'read drawing
        Me.XmlToDrawing(root)

        'read points
        Dim NodeChild As System.Xml.XmlElement
        ' Only children whose name matches the point element name are used. A point whose own
        ' FromXml returns False is silently skipped, so the area may end up with fewer points than
        ' the XML holds.
        For Each NodeChild In root.ChildNodes
            Select Case NodeChild.Name
                Case Decoder.Decode(Not 1705926330 Xor -1705928201)
                    Dim Point As New cPoint()
                    If Point.FromXml(NodeChild) Then
                        Me.Points.Add(Point)
                    End If
            End Select
        Next
        ' Runs after all points are added so any recalculation sees the complete point list.
        Me.AfterEdit(False)

        Return True

    End Function

    ''' <summary>
    ''' Builds the element inside a new private XmlDocument and returns the node without attaching
    ''' it to that document. A caller placing it into another document must import it there.
    ''' </summary>
    Public Function ToXml() As System.Xml.XmlNode

        Dim Xmld As New System.Xml.XmlDocument()
        Dim NodeRoot As System.Xml.XmlNode = Xmld.CreateElement(Decoder.Decode(-805175730 Xor -805190002))
        Dim AttributeName As System.Xml.XmlAttribute = Xmld.CreateAttribute(Decoder.Decode(-1897365552 >> 1 Xor -948686758))
        'name
        AttributeName.Value = Me.mo_Name
        NodeRoot.Attributes.Append(AttributeName)
        'note
        Dim AttributeNote As System.Xml.XmlAttribute = Xmld.CreateAttribute(Decoder.Decode(319923602 << 3 Xor -1735584756))
        AttributeNote.Value = mo_Note
        NodeRoot.Attributes.Append(AttributeNote)
        'description
        Dim AttributeDescription As System.Xml.XmlAttribute = Xmld.CreateAttribute(Decoder.Decode(Not 2027695494 Xor -2027689263))
        ' The description is always written empty. Re-reading through FromXml therefore leaves the
        ' note unchanged, because the empty description is not appended.
        AttributeDescription.Value = ""
        NodeRoot.Attributes.Append(AttributeDescription)

        NodeRoot.AppendChild(Me.DrawingToXml(Xmld))

        'points
        Dim Point As cPoint
        For Each Point In Me.Points
            NodeRoot.AppendChild(Point.ToXml(Xmld))
        Next

        Return NodeRoot

    End Function

    ''' <summary>
    ''' Writes one line per point, and nothing at all when the area has no points or is a ghost.
    ''' Each line is name, note, then the point's own text fields. Delimiter occurrences are
    ''' stripped from names so they cannot split a field.
    ''' </summary>
    Public Overrides Sub ExportDelimitedText(ByVal StrWriter As System.IO.StreamWriter, ByVal Delimiter As String, ByVal GroupName As String, ByVal LayerName As String, ByVal MapObjectName As String)

        If Me.mo_IsGhost Then Return

        Dim Point As cPoint = Nothing
        Dim i_Count As Integer = Me.Points.Count - 1
        Dim k As Integer

        Dim s_Line As String = ""
        For k = 0 To i_Count
            Point = Me.Points(k)
            ' The note appears only on the first point's line; later lines leave that field empty.
            ' For example, with ";" as delimiter, name A and two points, the lines are "A;note;p1"
            ' and "A;;p2".
            If k = 0 Then
                s_Line = Me.Name.Replace(Delimiter, "") & Delimiter &
                    Me.Note.Replace(Delimiter, "").Replace(Decoder.Decode(-1981967420 + 643129703 Xor -1338842893), Decoder.Decode(-1162759663 Xor -1162769699)) & Delimiter &
                    Point.ConvertToTextLine(Delimiter)
            Else
                s_Line = Me.Name.Replace(Delimiter, "") & Delimiter & Delimiter & Point.ConvertToTextLine(Delimiter)
            End If

            ' The layer is prefixed first and the group afterwards, so the group ends up leftmost.
            ' With group G and layer L the first line becomes "G;L;A;note;p1". A name equal to the
            ' compared string adds no column.
            If LayerName <> Decoder.Decode(137536735 Xor 137534473) Then
                s_Line = LayerName.Replace(Delimiter, "") & Delimiter & s_Line
            End If

            If GroupName <> Decoder.Decode(319923602 << 3 Xor -1735584698) Then
                s_Line = GroupName.Replace(Delimiter, "") & Delimiter & s_Line
            End If

            StrWriter.WriteLine(s_Line)

        Next

    End Sub

    ''' <summary>
    ''' Appends one point per shape node to the existing points, so calling it twice duplicates the
    ''' outline. Offsets are added in the shape's own system before projecting into system 100.
    ''' </summary>
    Public Function ConvertFromShape(ByVal Shape As Shape, ByVal CrdSysId As Integer, ByVal Xoffset As Double, ByVal Yoffset As Double) As Boolean

        Try

            Dim d_X As Double
            Dim d_Y As Double
            Dim d_Z As Double
            Dim d_XW, d_YW As Double
            Dim Point As cPoint

            Dim i_Count As Integer = Shape.NodeCount - 1
            Dim k As Integer

            For k = 0 To i_Count
                'get shape node
                Shape.NodeIndex = k
                d_X = Shape.X + Xoffset
                d_Y = Shape.Y + Yoffset
                'project points
                goPublic.WorldConverter.MathConvert(CrdSysId, 100, d_X, d_Y, d_XW, d_YW)
                'check altitude
                If Shape.Z < 0.1 Then
                    d_Z = goPublic.GetAltitude(100, d_XW, d_YW, False, "")
                Else
                    d_Z = Shape.Z
                End If
                'get point
                Point = New cPoint(d_XW, d_YW, d_Z, False)
                ' Point names come from the default name with a placeholder replaced by the
                ' 1-based index, formatted with the configured point name format. The third node
                ' therefore gets "3" under that format.
                Point.Name = Replace(Me.mo_PointDefaultName, Decoder.Decode(-670180508 Xor -670175484), (k + 1).ToString(goPublic.Settings.PointNameFormat))
                Me.Points.Add(Point)
            Next
            Me.AfterEdit(False)
            Return True

        Catch ex As Exception
            goPublic.LogError(CStr(CallByName(goPublic.Script, Decoder.Decode(-1173920167 Xor -1173920521), CallType.Get)),
                             CStr(CallByName(goPublic.Script, Decoder.Decode(-310237071 Xor -310236739), CallType.Get)),
                             Decoder.Decode(-1995102117 Xor -1995105271), Decoder.Decode(1352105165 Xor 1352090661),
                             Decoder.Decode(1747482806 << 1 Xor -800001430), ex.Message, "", False)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Projects every point from system 100 into CrdSysId and writes them as a single shape,
    ''' keeping point altitude. The shape is written only after all nodes are added, so a projection
    ''' error leaves nothing written for this area.
    ''' </summary>
    Public Function ConvertToShape(ByVal SF As ShapeFile, ByVal CrdSysId As Integer) As Boolean

        Try

            Dim oShape As New GpsShapeNET.Shape()
            Dim Point As cPoint = Nothing
            Dim d_X As Double
            Dim d_Y As Double
            Dim k As Integer

            For k = 0 To Me.Points.Count - 1
                Point = Me.Points(k)
                goPublic.WorldConverter.MathConvert(100, CrdSysId, Point.Longitude, Point.Latitude, d_X, d_Y)
                oShape.AddNode(d_X, d_Y, Point.Altitude, 0)
            Next
            SF.Write(oShape)

            Return True

        Catch ex As Exception
            goPublic.LogError(CStr(CallByName(goPublic.Script, Decoder.Decode(-2041245930 >> 2 Xor -510312085), CallType.Get)),
                             CStr(CallByName(goPublic.Script, Decoder.Decode(-324537837 Xor -324537377), CallType.Get)),
                             Decoder.Decode(-2082709165 Xor 1163565243 Xor -964244038), Decoder.Decode(1215531268 Xor 1215541256),
                             Decoder.Decode(1658968879 Xor 1658968105), ex.Message, "", False)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns display text rather than a number.
    ''' </summary>
    Private Function CalculateArea() As String

        ' Fewer than three points cannot enclose an area, so a fixed string is returned without
        ' calling the engine.
        If Me.Points.Count < 3 Then Return Decoder.Decode(-305571737 - -1645559732 Xor 1339990327)

        Dim polygon As New ArrayList()
        Dim Point As cPoint

        For Each Point In Me.Points
            polygon.Add(New AreaCalculator.Coordinate(Point.Longitude, Point.Latitude))
        Next

        Dim value As Double = 0
        Dim ex_Error As Exception = Nothing

        Dim oCalc As New AreaCalculator.Engine()
        ' The engine reports success through its return value, and fills value or ex_Error through
        ' ByRef arguments.
        Dim b As Boolean = oCalc.CalculateAreaWgs84(polygon.ToArray(GetType(AreaCalculator.Coordinate)), value, ex_Error)

        If b Then
            'no error calculating polygon area
            Return goPublic.ConvertAreaValueToString(value, goPublic.Settings.DisplayAreaValueId)
        Else
            ' On failure the engine's error message is shown in place of an area value.
            Return ex_Error.Message
        End If

    End Function

    ''' <summary>
    ''' Returns the script as an ordered list of lines: six fixed opening lines, one line per point,
    ''' three fixed closing lines, then outline and fill style lines. The lines are not joined here.
    ''' </summary>
    Public Overrides Function PrepareGEScript() As System.Collections.ArrayList

        Dim sl_Script As New System.Collections.ArrayList
        sl_Script.Add(Decoder.Decode(-1296378485 Xor -1296372547))
        sl_Script.Add(Decoder.Decode(-1581006004 Xor -1580991782))
        sl_Script.Add(Decoder.Decode(-1594451299 - 35204285 Xor -1629662208))
        sl_Script.Add(Decoder.Decode(Not 31728621 Xor -31726046))
        sl_Script.Add(Decoder.Decode(372262213 Xor 372277049))
        sl_Script.Add(Decoder.Decode(Not -2139876865 Xor 2139870400))

        'points
        Dim Point As cPoint
        For Each Point In Me.Points
            ' Latitude is written before longitude. The culture's decimal separator is replaced in
            ' each number so the output does not depend on locale settings.
            sl_Script.Add(Decoder.Decode(Not -91478261 Xor 91481080) & Point.Latitude.ToString.Replace(goPublic.DecimalSeparator, Decoder.Decode(-872718912 Xor -2103157798 Xor 1230965390)) &
                          Decoder.Decode(-1581006004 Xor -1580999726) & Point.Longitude.ToString.Replace(goPublic.DecimalSeparator, Decoder.Decode(-524465759 Xor -524466891)) &
                          Decoder.Decode(1811597438 Xor 1811608388))
        Next

        sl_Script.Add(Decoder.Decode(1280030914 Xor 1280017288))
        sl_Script.Add(Decoder.Decode(725870632 Xor 725865348))
        sl_Script.Add(Decoder.Decode(663366492 Xor 663361344))

        'create outline style
        sl_Script.Add(Decoder.Decode(Not -91478261 Xor 91481170) & Me.mo_LineWidth.ToString & Decoder.Decode(-1136814687 Xor -1136809615))
        ' Outline color and its transparency are formatted together by ColorToGEScriptFormat.
        sl_Script.Add(Decoder.Decode(-1461876487 << 1 Xor 1371221290) & goPublic.ColorToGEScriptFormat(Me.mo_LineColor, Me.mo_LineTransparency) & Decoder.Decode(-1995421077 Xor -1995409541))

        'create fill style
        sl_Script.Add(Decoder.Decode(-1498535730 >> 2 Xor -374622423))
        ' The fill is given as an opacity, 255 minus the stored transparency, so a transparency of
        ' 55 becomes 200. Colour channels follow in blue, green, red order.
        sl_Script.Add(Decoder.Decode(-961009593 Xor -961014275) & (255 - Me.mo_FillTransparency).ToString & Decoder.Decode(-805175730 Xor -805191010))
        sl_Script.Add(Decoder.Decode(682968683 Xor 682982327) & Me.mo_FillColor.B.ToString & Decoder.Decode(1280030914 Xor 1280017426))
        sl_Script.Add(Decoder.Decode(-1805143192 Xor 803457205 Xor -1148959197) & Me.mo_FillColor.G.ToString & Decoder.Decode(-305571737 - -1645559732 Xor 1339991243))
        sl_Script.Add(Decoder.Decode(747371572 Xor 747356692) & Me.mo_FillColor.R.ToString & Decoder.Decode(-84399844 Xor -84404788))

        Return sl_Script

    End Function

End Class
