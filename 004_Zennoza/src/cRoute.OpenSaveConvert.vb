' Reads and writes a route's binary record and converts the route to and from GPX routes,
' delimited text and shapefile shapes. Open must read fields in exactly the order Save writes
' them, and reads some fields only for certain Build values so that older records still load. The
' GPX and shape converters fill or read the same Points collection and name new points from
' mo_PointDefaultName with the count placeholder replaced. Every converter except the text export
' catches exceptions, logs them and returns False or Nothing rather than throwing.
Imports System.IO
Imports System.Xml
Imports GpsShapeNET

Partial Public Class cRoute
    Inherits cMapObject

    ''' <summary>
    ''' Reads fields in the same order Save writes them, but Save's leading "cRoute" tag is not read
    ''' here, so the caller must consume it first. Build picks which optional fields exist: a Build
    ''' 200 record stores the label setting as a boolean, Build 201 and up store it as a string, and
    ''' only Builds above 221 store the line cap size.
    ''' </summary>
    Public Overrides Sub Open(ByVal BinReader As BinaryReader, ByVal Build As Integer, ByVal IsProtected As Boolean)
        Dim LoopTil As Integer, Dc As Integer
        'Assign a copyright number, if the file is protected.
        If IsProtected Then
            mo_Copyright = 1
        End If
        mo_Expanded = BinReader.ReadBoolean
        mo_Tag = BinReader.ReadString
        mo_UniqueId = BinReader.ReadString
        mo_RouteCardInfo = BinReader.ReadString
        Bounds.Longitude_Min = BinReader.ReadDouble
        Bounds.Longitude_Max = BinReader.ReadDouble
        Bounds.Latitude_Min = BinReader.ReadDouble
        Bounds.Latitude_Max = BinReader.ReadDouble
        mo_Name = BinReader.ReadString
        mo_Note = BinReader.ReadString
        'Image open
        goPublic.ReadBytes(BinReader, mo_TreeImageBytes)
        mo_TreeImage = goPublic.ByteArrayToImage(mo_TreeImageBytes)
        goPublic.ReadImageName(BinReader, Build, mo_TreeImage)
        mo_PointDefaultName = BinReader.ReadString
        mo_Visible = BinReader.ReadBoolean
        mo_Detectable = BinReader.ReadBoolean
        mo_Moveable = BinReader.ReadBoolean
        mo_ShowLine = BinReader.ReadBoolean
        mo_ShowDirection = goPublic.LangIdToPropertyString(BinReader.ReadString)
        mo_ShowPoints = BinReader.ReadBoolean
        'ShowLabel
        Dim SLbl As String = goPublic.GetLanguageValue(1209)
        Select Case Build
            Case 200
                Dim BoolTmp As Boolean = BinReader.ReadBoolean
                ' In a Build 200 record, True selects language value 1210 and False keeps 1209.
                If BoolTmp Then SLbl = goPublic.GetLanguageValue(1210)
            Case Is > 200
                SLbl = goPublic.LangIdToPropertyString(BinReader.ReadString)
        End Select
        mo_ShowLabels = SLbl
        mo_ShowCurve = BinReader.ReadBoolean
        Dim Argb As Integer = 0
        mo_LineWidth = BinReader.ReadInt32()
        Argb = BinReader.ReadInt32()
        mo_LineColor = Color.FromArgb(Argb)
        mo_LineTransparency = BinReader.ReadInt32()
        mo_LineStyle = goPublic.LangIdToPropertyString(BinReader.ReadString)
        If Build > 221 Then mo_LineCapSize = BinReader.ReadInt32
        mo_PointWidth = BinReader.ReadInt32()
        Argb = BinReader.ReadInt32()
        mo_PointColor = Color.FromArgb(Argb)
        mo_PointTransparency = BinReader.ReadInt32()
        Dim FontName As String = BinReader.ReadString()
        Dim FontSize As Single = BinReader.ReadSingle()
        Dim FontStyle As Integer = BinReader.ReadInt32()
        ' The style is stored as an integer and mapped back to a FontStyle.
        mo_LabelFont = New Font(FontName, FontSize, goPublic.IntegerToFontStyle(FontStyle))
        Argb = BinReader.ReadInt32()
        mo_LabelForeColor = Color.FromArgb(Argb)
        Argb = BinReader.ReadInt32()
        mo_LabelBackColor = Color.FromArgb(Argb)
        Argb = BinReader.ReadInt32()
        mo_LabelBorderColor = Color.FromArgb(Argb)
        mo_LabelBackColorTransparency = BinReader.ReadInt32()
        mo_LabelPositionX = BinReader.ReadInt32()
        mo_LabelPositionY = BinReader.ReadInt32()
        mo_ProfileLineWidth = BinReader.ReadInt32()
        Argb = BinReader.ReadInt32()
        mo_ProfileLineColor = Color.FromArgb(Argb)
        Argb = BinReader.ReadInt32()
        mo_ProfileFillColor = Color.FromArgb(Argb)
        mo_ProfileFillTransparency = BinReader.ReadInt32()
        'Profile start available, but set always to 0
        Dim ProfileStart_m As Double
        ' Records older than Build 202 carry a profile start value; it must still be read so later
        ' fields line up, but it is then discarded.
        If Build < 202 Then ProfileStart_m = BinReader.ReadDouble()
        mo_ProfileDmtInterpolation = BinReader.ReadBoolean()
        ' A count prefix tells how many points follow; each point reads its own record using the
        ' same Build.
        LoopTil = BinReader.ReadInt32
        For Dc = 0 To LoopTil - 1
            Dim tmpPoint As New cPoint
            tmpPoint.Open(BinReader, Build)
            Me.Points.Add(tmpPoint)
        Next
        ' Content items follow the points with their own count prefix and read without a Build
        ' value.
        LoopTil = BinReader.ReadInt32
        For Dc = 0 To LoopTil - 1
            Dim tmpContent As New cContent
            tmpContent.Open(BinReader)
            Me.Content.Add(tmpContent)
        Next
        ' The local bounds are set only when the route has points. Each of the four geographic
        ' corners is converted from system id 100 into the map screen's system, and the extremes
        ' are taken. For example, LocalX_Min takes the smaller X of the top-left and bottom-left
        ' corners, since a projection may not keep a meridian straight.
        If Me.Points.Count > 0 Then
            Dim toXtmp As Double
            Dim toYtmp As Double
            Dim toX2tmp As Double
            Dim toY2tmp As Double
            Dim toX3tmp As Double
            Dim toY3tmp As Double
            Dim toX4tmp As Double
            Dim toY4tmp As Double
            goPublic.WorldConverter.MathConvert(100, goPublic.MapScreen.CrdSysId, Bounds.Longitude_Min, Bounds.Latitude_Max, toXtmp, toYtmp)
            goPublic.WorldConverter.MathConvert(100, goPublic.MapScreen.CrdSysId, Bounds.Longitude_Max, Bounds.Latitude_Max, toX2tmp, toY2tmp)
            goPublic.WorldConverter.MathConvert(100, goPublic.MapScreen.CrdSysId, Bounds.Longitude_Max, Bounds.Latitude_Min, toX3tmp, toY3tmp)
            goPublic.WorldConverter.MathConvert(100, goPublic.MapScreen.CrdSysId, Bounds.Longitude_Min, Bounds.Latitude_Min, toX4tmp, toY4tmp)
            Bounds.LocalX_Min = toXtmp
            If toX4tmp < Bounds.LocalX_Min Then Bounds.LocalX_Min = toX4tmp
            Bounds.LocalX_Max = toX2tmp
            If toX3tmp > Bounds.LocalX_Max Then Bounds.LocalX_Max = toX3tmp
            Bounds.LocalY_Min = toY3tmp
            If toY4tmp < Bounds.LocalY_Min Then Bounds.LocalY_Min = toY4tmp
            Bounds.LocalY_Max = toYtmp
            If toY2tmp > Bounds.LocalY_Max Then Bounds.LocalY_Max = toY2tmp
        End If
    End Sub

    ''' <summary>
    ''' Always writes the newest layout: the label setting as a string, the cap size, and no profile
    ''' start value. A record saved here therefore loads through Open only with a Build above 221.
    ''' </summary>
    Public Overrides Sub Save(ByVal BinWriter As BinaryWriter)
        BinWriter.Write("cRoute")
        BinWriter.Write(mo_Expanded)
        BinWriter.Write(mo_Tag)
        BinWriter.Write(mo_UniqueId)
        BinWriter.Write(mo_RouteCardInfo)
        BinWriter.Write(Bounds.Longitude_Min)
        BinWriter.Write(Bounds.Longitude_Max)
        BinWriter.Write(Bounds.Latitude_Min)
        BinWriter.Write(Bounds.Latitude_Max)
        BinWriter.Write(mo_Name)
        BinWriter.Write(mo_Note)
        'Image bytes
        goPublic.WriteBytes(BinWriter, mo_TreeImageBytes)
        goPublic.WriteImageName(BinWriter, mo_TreeImage)
        BinWriter.Write(mo_PointDefaultName)
        BinWriter.Write(mo_Visible)
        BinWriter.Write(mo_Detectable)
        BinWriter.Write(mo_Moveable)
        BinWriter.Write(mo_ShowLine)
        ' Display choices are stored as language ids rather than the shown strings, and Open maps
        ' them back with LangIdToPropertyString.
        BinWriter.Write(goPublic.PropertyStringToLangId(mo_ShowDirection))
        BinWriter.Write(mo_ShowPoints)
        BinWriter.Write(goPublic.PropertyStringToLangId(mo_ShowLabels))
        BinWriter.Write(mo_ShowCurve)
        BinWriter.Write(mo_LineWidth)
        BinWriter.Write(mo_LineColor.ToArgb)
        BinWriter.Write(mo_LineTransparency)
        BinWriter.Write(goPublic.PropertyStringToLangId(mo_LineStyle))
        BinWriter.Write(mo_LineCapSize)
        BinWriter.Write(mo_PointWidth)
        BinWriter.Write(mo_PointColor.ToArgb)
        BinWriter.Write(mo_PointTransparency)
        BinWriter.Write(mo_LabelFont.Name)
        BinWriter.Write(mo_LabelFont.Size)
        BinWriter.Write(goPublic.FontStyleToInteger(mo_LabelFont.Style))
        BinWriter.Write(mo_LabelForeColor.ToArgb)
        BinWriter.Write(mo_LabelBackColor.ToArgb)
        BinWriter.Write(mo_LabelBorderColor.ToArgb)
        BinWriter.Write(mo_LabelBackColorTransparency)
        BinWriter.Write(mo_LabelPositionX)
        BinWriter.Write(mo_LabelPositionY)
        BinWriter.Write(mo_ProfileLineWidth)
        BinWriter.Write(mo_ProfileLineColor.ToArgb)
        BinWriter.Write(mo_ProfileFillColor.ToArgb)
        BinWriter.Write(mo_ProfileFillTransparency)
        BinWriter.Write(mo_ProfileDmtInterpolation)
        ' The count is written before the points so Open knows how many point records to read.
        BinWriter.Write(Me.Points.Count)
        Dim tmpPoint As cPoint = Nothing
        For Dc As Integer = 0 To Me.Points.Count - 1
            tmpPoint = CType(Me.Points.Item(Dc), cPoint)
            tmpPoint.Save(BinWriter)
        Next
        BinWriter.Write(Me.Content.Count)
        For Each tmpContent As cContent In Content
            tmpContent.Save(BinWriter)
        Next
    End Sub

    ''' <summary>
    ''' Builds the route from a GPX rte element and returns False, after logging, if any step
    ''' throws.
    ''' </summary>
    Public Function ConvertFromGpx(ByVal Rte As DravaRex.gpx11.rteType) As Boolean
        Try
            'Fix ref to basic element "name"
            mo_Name = goPublic.CheckString(Rte.name)
            ' An empty name falls back to language value 168.
            If mo_Name = "" Then mo_Name = goPublic.GetLanguageValue(168)
            mo_Note = goPublic.CheckString(Rte.desc)
            ' The comment is appended to the description on a new line. For example, desc "A" and
            ' cmt "B" give "A", a line break, then "B", while an empty desc gives just "B".
            If goPublic.CheckString(Rte.cmt) <> "" Then
                If mo_Note = "" Then
                    mo_Note = goPublic.CheckString(Rte.cmt)
                Else
                    mo_Note = mo_Note & vbNewLine & goPublic.CheckString(Rte.cmt)
                End If
            End If
            'Pick up the extensions for full route reconstruction
            XmlToDrawing(Rte.extensions)
            Dim WptTmp As DravaRex.gpx11.wptType = Nothing
            Dim pointTmp As cPoint = Nothing
            If Not Rte.rtept Is Nothing Then
                For PointCount As Integer = 0 To Rte.rtept.Length - 1
                    WptTmp = Rte.rtept(PointCount)
                    'Assign the new point
                    pointTmp = New cPoint(WptTmp, Replace(mo_PointDefaultName, cPublic.mcParamPointsCount, CStr(PointCount + 1)))
                    Me.Points.Add(pointTmp)
                Next
            End If
            AfterEdit(True)
            Return True
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.CodeName, goPublic.Script.Name, "cRoute", "ReadGPX", "Class: cRoute", ex.Message, "", False)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns Nothing, after logging, if building the element throws.
    ''' </summary>
    Public Function ConvertToGpx() As DravaRex.gpx11.rteType
        Try
            Dim Rte As New DravaRex.gpx11.rteType
            'Attributes
            Rte.name = mo_Name
            Rte.desc = mo_Note
            'Extensions
            Rte.extensions = New DravaRex.gpx11.extensionsType
            'The extension contains the all other informations, that are set with a standard out port.
            ReDim Rte.extensions.Any(0)
            ' Everything GPX has no field for is stored as one XML element in the extensions,
            ' which ConvertFromGpx reads back through XmlToDrawing.
            Rte.extensions.Any(0) = DrawingToXml(New Xml.XmlDocument)
            'Create new points
            ReDim Rte.rtept(Me.Points.Count - 1)
            Dim pointTmp As cPoint = Nothing
            Dim wptTmp As DravaRex.gpx11.wptType = Nothing
            For PointCount As Integer = 0 To Me.Points.Count - 1
                pointTmp = CType(Me.Points.Item(PointCount), cPoint)
                Rte.rtept(PointCount) = pointTmp.ConvertToGpx
            Next
            Return Rte
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.CodeName, goPublic.Script.Name, "cRoute", "WriteGPX", "Class: cRoute", ex.Message, "", False)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Writes one line per point and nothing for a route with no points. Delimiter characters are
    ''' stripped from text values so the columns stay aligned.
    ''' </summary>
    Public Overrides Sub ExportDelimitedText(ByVal StrWriter As System.IO.StreamWriter, ByVal Delimiter As String, ByVal GroupName As String, ByVal LayerName As String, ByVal MapObjectName As String)
        Dim pointTmp As cPoint = Nothing
        Dim StrTxt As String = ""
        For PointCount As Integer = 0 To Me.Points.Count - 1
            pointTmp = CType(Me.Points.Item(PointCount), cPoint)
            ' Only the first line carries the note, with line breaks turned into spaces to keep it
            ' on one line. Later lines leave the note column empty by writing two delimiters.
            If PointCount = 0 Then
                StrTxt = Me.Name.Replace(Delimiter, "") & Delimiter & Me.Note.Replace(Delimiter, "").Replace(vbNewLine, " ") & Delimiter & pointTmp.ConvertToTextLine(Delimiter)
            Else
                StrTxt = Me.Name.Replace(Delimiter, "") & Delimiter & Delimiter & pointTmp.ConvertToTextLine(Delimiter)
            End If
            ' A value of "None" leaves the column out. Layer is prepended before group, so a line
            ' reads group, layer, name, note, point.
            If LayerName <> "None" Then
                StrTxt = LayerName.Replace(Delimiter, "") & Delimiter & StrTxt
            End If

            If GroupName <> "None" Then
                StrTxt = GroupName.Replace(Delimiter, "") & Delimiter & StrTxt
            End If

            StrWriter.WriteLine(StrTxt)
        Next
    End Sub

    ''' <summary>
    ''' Offsets are added in the shape's own system before each node is converted into system id
    ''' 100.
    ''' </summary>
    Public Function ConvertFromShape(ByVal Shape As Shape, ByVal CrdSysId As Integer, ByVal Xoffset As Double, ByVal Yoffset As Double) As Boolean
        Try
            Dim C As Integer

            For C = 0 To Shape.NodeCount - 1
                ' The shape exposes one node at a time, so NodeIndex must be set before reading X,
                ' Y and Z.
                Shape.NodeIndex = C
                Dim X As Double = Shape.X + Xoffset
                Dim Y As Double = Shape.Y + Yoffset
                Dim Lon As Double, Lat As Double
                goPublic.WorldConverter.MathConvert(CrdSysId, 100, X, Y, Lon, Lat)
                Dim H As Double
                ' A Z below 0.1 counts as missing height, and the altitude is looked up at the
                ' converted position instead.
                If Shape.Z < 0.1 Then
                    H = goPublic.GetAltitude(100, Lon, Lat, False, "")
                Else
                    H = Shape.Z
                End If
                Dim Pnt As New cPoint(Lon, Lat, H, False)
                ' The 1-based node number is formatted with the PointNameFormat setting before
                ' replacing the placeholder.
                Pnt.Name = Replace(mo_PointDefaultName, cPublic.mcParamPointsCount, (C + 1).ToString(goPublic.Settings.PointNameFormat))
                Points.Add(Pnt)
            Next
            AfterEdit(False)

            Return True
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.CodeName, goPublic.Script.Name, "cRoute", "ReadQFDB", "Class: cRoute", ex.Message, "", False)
            Return False
        End Try
    End Function
    'Export
    Public Function ConvertToShape(ByVal SF As ShapeFile, ByVal CrdSysId As Integer) As Boolean
        Try
            Dim Shape As New Shape
            Dim I As Integer
            Dim Pnt As cPoint = Nothing

            For I = 0 To Points.Count - 1
                Pnt = CType(Points.Item(I), cPoint)
                Dim X As Double, Y As Double
                goPublic.WorldConverter.MathConvert(100, CrdSysId, Pnt.Longitude, Pnt.Latitude, X, Y)
                Shape.AddNode(X, Y, Pnt.Altitude, 0)
            Next

            SF.Write(Shape)

            Return True
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.CodeName, goPublic.Script.Name, "cRoute", "WriteQFDB", "Class: cRoute", ex.Message, "", False)
            Return False
        End Try
    End Function

End Class
