''' <summary>
''' Holds the shared state and behaviour of objects drawn on the map: an ordered Points list of
''' cPoint, child map objects in Segments, Content items and many drawing-style fields, while
''' subclasses supply drawing, mouse handling, file I/O and export. After Points change, AfterEdit
''' must run so point distances, bearings and the object's Bounds match the list; FindOnMap and
''' TotalDistance read those derived values. Style travels as a per-type preset file, an in-memory
''' byte buffer and a 15-value drawing subset in delimited text or XML, each read back in its write
''' order. Dispose leaves any profile first, then disposes points, segments and content.
''' </summary>
<System.ComponentModel.DefaultProperty("Name")>
Public MustInherit Class cMapObject
    Implements IComparable
    Implements ICloneable

    ''' <summary>
    ''' Extents of the object's points on both the geographic axes and the local X/Y axes.
    ''' ResetBounds sets every minimum to 1e9 and every maximum to -1e9, so the first point compared
    ''' replaces both ends; an object with no points keeps each minimum greater than its maximum.
    ''' </summary>
    Structure sBounds
        Dim Longitude_Min As Double
        Dim Latitude_Min As Double
        Dim Longitude_Max As Double
        Dim Latitude_Max As Double
        Dim LocalX_Min As Double
        Dim LocalY_Min As Double
        Dim LocalX_Max As Double
        Dim LocalY_Max As Double
    End Structure

    ''' <summary>
    ''' Assigned a fresh value by goPublic.CreateUniqueId in both constructors and replaceable
    ''' afterwards through the UniqueId property.
    ''' </summary>
    Protected mo_UniqueId As String
    Protected mo_Copyright As Integer
    Protected mo_Expanded As Boolean
    Protected mo_Tag As String
    Protected mo_Selected As Boolean
    Protected mo_Active As Boolean
    Protected mo_IsGhost As Boolean
    Protected mo_RouteCardInfo As String

    ''' <summary>
    ''' Position and move indexes use -1 for none; both constructors reset them to -1 instead of
    ''' copying them, so a copy starts with nothing under the mouse.
    ''' </summary>
    Protected mo_PointOnPosition As cPoint
    Protected mo_PointOnPositionIndex As Integer
    Protected mo_MoveActionPointIndex As Integer
    Protected mo_SegmentIndexOnPosition As Integer
    Protected mo_MoveActionSegmentIndex As Integer
    ''' <summary>
    ''' -1 means the object is not in a profile; any other value makes Dispose remove it from the
    ''' profile, Deactivate clear the real-time profile and InsertPointHere redraw that profile.
    ''' </summary>
    Protected mo_ProfileIndex As Integer
    ''' <summary>The error number that this class's LogError calls pass.</summary>
    Private Const c1 As String = "Error"
    ''' <summary>
    ''' Tree node of this object in the project explorer. Activate and Deactivate switch its font,
    ''' Dispose disposes it, and Simplify reads its Key to find the object's group, layer and index,
    ''' so Simplify needs it set.
    ''' </summary>
    Public ProjectNode As Crownwood.DotNetMagic2005.Controls.Node
    Protected mo_HasActiveDrawing As Boolean
    Protected mo_SplitActionText As String
    ''' <summary>
    ''' cPoint items in path order; AfterEdit derives each point's distance and bearing from its
    ''' predecessor, so the order is meaningful and InsertPointHere inserts between neighbours
    ''' rather than appending.
    ''' </summary>
    Public Points As ArrayList
    ''' <summary>
    ''' Child map objects. TotalDistance casts each entry to cSegment, so anything else placed here
    ''' makes that property throw; FindOnMap uses their Bounds instead of this object's when
    ''' mo_HasSegments is set.
    ''' </summary>
    Public Segments As ArrayList
    Public Content As ArrayList
    Protected mo_DrawNameInCenter As Boolean
    ''' <summary>
    ''' A structure held by value, so reading another object's Bounds yields a copy; changes go
    ''' through the owning object's ResetBounds and PrepareBounds.
    ''' </summary>
    Public Bounds As sBounds
    ''' <summary>
    ''' mo_HasSegments makes FindOnMap frame the union of segment bounds, and mo_IsSegment makes
    ''' Simplify insert its copy into the parent's Segments instead of the layer.
    ''' </summary>
    Protected mo_HasSegments As Boolean
    Protected mo_IsSegment As Boolean
    Protected mo_ParentChildType As String

    Protected mo_TreeImageBytes As Byte()
    Protected mo_Name As String
    Protected mo_Note As String
    Protected mo_TreeImage As Image
    Protected mo_PointDefaultName As String
    Protected mo_Visible As Boolean
    Protected mo_Detectable As Boolean
    Protected mo_Moveable As Boolean
    Protected mo_ShowLine As Boolean
    ''' <summary>
    ''' mo_ShowDirection, mo_ShowLabels, mo_LineStyle and mo_FillStyle hold language text rather
    ''' than codes; the binary writers store them as language ids through
    ''' goPublic.PropertyStringToLangId and the readers turn them back with
    ''' goPublic.LangIdToPropertyString, while the delimited and XML forms carry line and fill style
    ''' as numeric dash and hatch styles.
    ''' </summary>
    Protected mo_ShowDirection As String
    Protected mo_ShowPoints As Boolean
    Protected mo_ShowLabels As String
    Protected mo_ShowCurve As Boolean
    Protected mo_LineWidth As Integer
    Protected mo_LineColor As Color
    ''' <summary>
    ''' Transparency values are clamped to 0..255 by ValidateProperties after text or XML imports;
    ''' the binary readers keep whatever was saved.
    ''' </summary>
    Protected mo_LineTransparency As Integer
    Protected mo_LineStyle As String
    Protected mo_LineCapSize As Integer

    Protected mo_PointWidth As Integer
    Protected mo_PointColor As Color
    Protected mo_PointTransparency As Integer
    Protected mo_FillColor As Color
    Protected mo_FillTransparency As Integer
    Protected mo_FillStyle As String
    Protected mo_FillStyleColor As Color
    ''' <summary>
    ''' Owned by the instance: each constructor and reader creates or clones its own Font and
    ''' Dispose disposes it, so it must not be shared with another object.
    ''' </summary>
    Protected mo_LabelFont As Font
    Protected mo_LabelForeColor As Color
    Protected mo_LabelBackColor As Color
    Protected mo_LabelBorderColor As Color
    Protected mo_LabelPositionX As Integer
    Protected mo_LabelPositionY As Integer
    Protected mo_LabelBackColorTransparency As Integer
    Protected mo_ProfileLineWidth As Integer
    Protected mo_ProfileLineColor As Color
    Protected mo_ProfileFillColor As Color
    Protected mo_ProfileFillTransparency As Integer
    Protected mo_ProfileDmtInterpolation As Boolean

    Protected StartMoveLocalX As Single
    Protected StartMoveLocalY As Single
    Protected EndMoveLocalX As Single
    Protected EndMoveLocalY As Single

    ''' <summary>
    ''' Clone is used by Simplify to build the simplified copy, Save by SaveToBinaryFile, and
    ''' MarkOnMap by FindOnMap to highlight the object on the real-time image.
    ''' </summary>
    Public MustOverride Function Clone() As Object Implements System.ICloneable.Clone
    Public MustOverride Sub Draw(ByVal ZoomFactor As Double, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal Xpix As Integer, ByVal Ypix As Integer, ByVal g As Graphics)
    Public MustOverride Function ActiveMouseDown(ByVal Point As cPoint, ByVal FromMap As Boolean, ByVal FromDialog As Boolean) As Integer
    Public MustOverride Sub ActiveMouseMove(ByVal g As Graphics, ByVal e As MouseEventArgs, ByVal MouseXpix As Single, ByVal MouseYpix As Single, ByVal MouseLocalX As Double, ByVal MouseLocalY As Double)
    Public MustOverride Sub ActiveMouseUp(ByVal PopupMenu As Crownwood.DotNetMagic.Menus.PopupMenu, ByVal Point As cPoint, ByVal e As MouseEventArgs)
    Public MustOverride Sub OnPopupMenuClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Public MustOverride Function IsOnPosition(ByVal LocalX As Double, ByVal LocalY As Double, ByVal SensitivePixels As Single, Optional ByVal SensitiveWholeObject As Boolean = False) As Boolean
    Public MustOverride Function MarkOnMap(ByVal g As System.Drawing.Graphics) As String
    Public MustOverride Function CanMove() As Boolean
    Public MustOverride Sub MoveMouseDown(ByVal MouseLocalX As Double, ByVal MouseLocalY As Double)
    Public MustOverride Sub MoveMouseMove(ByVal g As Graphics, ByVal MouseLocalX As Double, ByVal MouseLocalY As Double)
    Public MustOverride Sub MoveMouseUp(ByVal MouseLocalX As Double, ByVal MouseLocalY As Double)
    Public MustOverride Function MiddleClick(ByVal Point As cPoint) As Boolean
    Public MustOverride Sub RightClickMouseUp(ByVal PopupMenu As Object, ByVal FromMap As Boolean)
    Public MustOverride Sub OnRightClickMenuClick(ByVal sender As Object, ByVal e As EventArgs)
    Public MustOverride Function CreateSegment() As cMapObject
    Public MustOverride Sub Open(ByVal BinReader As System.IO.BinaryReader, ByVal Build As Integer, ByVal IsProtected As Boolean)
    Public MustOverride Sub Save(ByVal BinWriter As System.IO.BinaryWriter)
    Public MustOverride Sub ExportDelimitedText(ByVal StrWriter As System.IO.StreamWriter, ByVal Delimiter As String, ByVal GroupName As String, ByVal LayerName As String, ByVal MapObjectName As String)
    Public MustOverride Function PrepareGEScript() As ArrayList
    Public MustOverride Function GetGoogleMapsScripts() As ArrayList
    Public MustOverride Function ShowInGoogleMaps() As Boolean

    ''' <summary>
    ''' Creates an empty object with default style; the point, segment and content lists start empty
    ''' and Bounds start inverted until points are added and AfterEdit or PrepareBounds runs.
    ''' </summary>
    Public Sub New()

        ProjectNode = Nothing
        Points = New ArrayList
        Segments = New ArrayList
        Content = New ArrayList
        ' Every instance gets its own id; a copy made by cWpts.Clone then takes its source's.
        mo_UniqueId = goPublic.CreateUniqueId
        mo_Expanded = True
        mo_Tag = ""
        mo_Selected = False
        mo_Active = False
        mo_IsGhost = False
        mo_RouteCardInfo = ""

        mo_PointOnPosition = Nothing
        mo_PointOnPositionIndex = -1
        mo_MoveActionPointIndex = -1
        mo_SegmentIndexOnPosition = -1
        mo_MoveActionSegmentIndex = -1
        mo_ProfileIndex = -1
        mo_HasActiveDrawing = False
        mo_SplitActionText = ""
        mo_DrawNameInCenter = False
        mo_HasSegments = False
        mo_IsSegment = False
        mo_ParentChildType = ""

        mo_TreeImageBytes = Nothing
        ResetBounds()
        mo_Name = ""
        mo_Note = ""
        mo_TreeImage = Nothing
        ' The default point name is a localized abbreviation followed by the
        ' goPublic.mcParamPointsCount placeholder, which AfterEdit replaces with each point's
        ' position when automatic renaming is on.
        mo_PointDefaultName = goPublic.GetLanguageValue(goPublic.mcLanguage_LabelPointAbbreviation) & goPublic.mcParamPointsCount & goPublic.mcEmptyString
        mo_Visible = True
        mo_Detectable = True
        mo_Moveable = True
        mo_ShowLine = True
        mo_ShowDirection = goPublic.GetLanguageValue(goPublic.mcLanguage_ValueNo)
        mo_ShowPoints = True
        mo_ShowLabels = goPublic.GetLanguageValue(goPublic.mcLanguage_ValueNone)
        mo_ShowCurve = False
        mo_LineWidth = 4
        mo_LineColor = Color.Blue
        mo_LineTransparency = 0
        mo_LineStyle = goPublic.GetLanguageValue(goPublic.mcLanguage_ValueSolid)
        mo_LineCapSize = 3
        mo_PointWidth = 4
        mo_PointColor = Color.White
        mo_PointTransparency = 0
        mo_FillColor = Color.White
        mo_FillTransparency = 120
        mo_FillStyle = goPublic.GetLanguageValue(goPublic.mcLanguage_ValueSolid)
        mo_FillStyleColor = Color.Black
        mo_LabelFont = New Font(goPublic.mcFont_MicrosoftSansSerif, 8, FontStyle.Regular)
        mo_LabelForeColor = Color.Black
        mo_LabelBackColor = Color.White
        mo_LabelBorderColor = Color.Black
        mo_LabelPositionX = 5
        mo_LabelPositionY = -20
        mo_LabelBackColorTransparency = 0
        mo_ProfileLineWidth = 1
        mo_ProfileLineColor = Color.Black
        mo_ProfileFillColor = Color.Blue
        mo_ProfileFillTransparency = 200
        mo_ProfileDmtInterpolation = True

    End Sub

    Public Sub New(ByVal MapObject As cMapObject)

        ProjectNode = Nothing
        Points = New ArrayList
        Segments = New ArrayList
        Content = New ArrayList
        mo_UniqueId = goPublic.CreateUniqueId
        mo_Expanded = MapObject.Expanded
        mo_Tag = MapObject.Tag
        mo_Selected = False
        mo_Active = False
        mo_IsGhost = False
        mo_RouteCardInfo = ""

        mo_PointOnPosition = Nothing
        mo_PointOnPositionIndex = -1
        mo_MoveActionPointIndex = -1
        mo_SegmentIndexOnPosition = -1
        mo_MoveActionSegmentIndex = -1
        mo_ProfileIndex = -1
        mo_HasActiveDrawing = MapObject.mo_HasActiveDrawing
        mo_SplitActionText = MapObject.mo_SplitActionText
        mo_DrawNameInCenter = MapObject.mo_DrawNameInCenter
        mo_HasSegments = MapObject.mo_HasSegments
        mo_IsSegment = MapObject.mo_IsSegment
        mo_ParentChildType = MapObject.mo_ParentChildType

        ' The tree image bytes, image and label font are cloned, not shared, because Dispose
        ' disposes mo_TreeImage and mo_LabelFont; disposing the source would otherwise break the
        ' copy. The images are checked for Nothing but the label font is cloned unchecked, so
        ' MapObject.mo_LabelFont must be set.
        If MapObject.mo_TreeImageBytes IsNot Nothing Then
            mo_TreeImageBytes = CType(MapObject.mo_TreeImageBytes.Clone, Byte())
        End If

        ResetBounds()
        mo_Name = MapObject.mo_Name
        mo_Note = MapObject.mo_Note
        If MapObject.mo_TreeImage IsNot Nothing Then
            mo_TreeImage = CType(MapObject.mo_TreeImage.Clone, Image)
        End If
        mo_PointDefaultName = MapObject.mo_PointDefaultName
        mo_Visible = MapObject.mo_Visible
        mo_Detectable = MapObject.mo_Detectable
        mo_Moveable = MapObject.mo_Moveable
        mo_ShowLine = MapObject.mo_ShowLine
        mo_ShowDirection = MapObject.mo_ShowDirection
        mo_ShowPoints = MapObject.mo_ShowPoints
        mo_ShowLabels = MapObject.mo_ShowLabels
        mo_ShowCurve = MapObject.mo_ShowCurve
        mo_LineWidth = MapObject.mo_LineWidth
        mo_LineColor = MapObject.mo_LineColor
        mo_LineTransparency = MapObject.mo_LineTransparency
        mo_LineStyle = MapObject.mo_LineStyle
        mo_LineCapSize = MapObject.mo_LineCapSize
        mo_PointWidth = MapObject.mo_PointWidth
        mo_PointColor = MapObject.mo_PointColor
        mo_PointTransparency = MapObject.mo_PointTransparency
        mo_FillColor = MapObject.mo_FillColor
        mo_FillTransparency = MapObject.mo_FillTransparency
        mo_FillStyle = MapObject.mo_FillStyle
        mo_FillStyleColor = MapObject.mo_FillStyleColor
        mo_LabelFont = CType(MapObject.mo_LabelFont.Clone, Font)
        mo_LabelForeColor = MapObject.mo_LabelForeColor
        mo_LabelBackColor = MapObject.mo_LabelBackColor
        mo_LabelBorderColor = MapObject.mo_LabelBorderColor
        mo_LabelPositionX = MapObject.mo_LabelPositionX
        mo_LabelPositionY = MapObject.mo_LabelPositionY
        mo_LabelBackColorTransparency = MapObject.mo_LabelBackColorTransparency
        mo_ProfileLineWidth = MapObject.mo_ProfileLineWidth
        mo_ProfileLineColor = MapObject.mo_ProfileLineColor
        mo_ProfileFillColor = MapObject.mo_ProfileFillColor
        mo_ProfileFillTransparency = MapObject.mo_ProfileFillTransparency
        mo_ProfileDmtInterpolation = MapObject.mo_ProfileDmtInterpolation

    End Sub

    ''' <summary>
    ''' Profile removal comes first, while Segments still exists and each segment still carries its
    ''' ProfileIndex; once the segments are disposed below, those values are gone.
    ''' </summary>
    Public Sub Dispose()

        'najprv z profilu
        If mo_ProfileIndex <> -1 Then RemoveFromProfile(Me, False)
        For Each MapObject As cMapObject In Segments
            If MapObject.ProfileIndex <> -1 Then RemoveFromProfile(MapObject, False)
        Next

        If Not ProjectNode Is Nothing Then
            ProjectNode.Dispose()
            ProjectNode = Nothing
        End If

        For Each Point As cPoint In Points
            Point.Dispose()
            Point = Nothing
        Next
        ' After Dispose, Points, Segments and Content are Nothing, so AfterEdit, PrepareBounds or
        ' the coordinate-change methods throw on a disposed object; TotalDistance checks for
        ' Nothing and returns 0 instead.
        Points.Clear()
        Points = Nothing

        For Each MapObject As cMapObject In Segments
            MapObject.Dispose()
            MapObject = Nothing
        Next
        Segments.Clear()
        Segments = Nothing

        For Each ContentItem As cContent In Content
            ContentItem.Dispose()
            ContentItem = Nothing
        Next
        Content.Clear()
        Content = Nothing

        ' Assigning Nothing to a value type in Visual Basic stores its default, so from here on
        ' Booleans read False, Integers 0 and Colors Color.Empty; in particular ProfileIndex reads
        ' 0, not the -1 that means no profile.
        mo_UniqueId = Nothing
        mo_Expanded = Nothing
        mo_Tag = Nothing
        mo_Selected = Nothing
        mo_Active = Nothing
        mo_IsGhost = Nothing
        mo_RouteCardInfo = Nothing

        mo_PointOnPosition = Nothing
        mo_PointOnPositionIndex = Nothing
        mo_MoveActionPointIndex = Nothing
        mo_SegmentIndexOnPosition = Nothing
        mo_MoveActionSegmentIndex = Nothing
        mo_ProfileIndex = Nothing
        mo_HasActiveDrawing = Nothing
        mo_SplitActionText = Nothing
        mo_DrawNameInCenter = Nothing
        mo_HasSegments = Nothing
        mo_IsSegment = Nothing
        mo_ParentChildType = Nothing

        mo_TreeImageBytes = Nothing
        ResetBounds()
        mo_Name = Nothing
        mo_Note = Nothing
        ' Unlike the plain fields, the tree image and label font are disposed before being
        ' dropped, since they hold GDI+ resources.
        If Not mo_TreeImage Is Nothing Then
            mo_TreeImage.Dispose()
            mo_TreeImage = Nothing
        End If
        mo_PointDefaultName = Nothing
        mo_Visible = Nothing
        mo_Detectable = Nothing
        mo_Moveable = Nothing
        mo_ShowLine = Nothing
        mo_ShowDirection = Nothing
        mo_ShowPoints = Nothing
        mo_ShowLabels = Nothing
        mo_ShowCurve = Nothing
        mo_LineWidth = Nothing
        mo_LineColor = Nothing
        mo_LineTransparency = Nothing
        mo_LineStyle = Nothing
        mo_LineCapSize = Nothing
        mo_PointWidth = Nothing
        mo_PointColor = Nothing
        mo_PointTransparency = Nothing
        mo_FillColor = Nothing
        mo_FillTransparency = Nothing
        mo_FillStyle = Nothing
        mo_FillStyleColor = Nothing
        If Not mo_LabelFont Is Nothing Then
            mo_LabelFont.Dispose()
            mo_LabelFont = Nothing
        End If
        mo_LabelForeColor = Nothing
        mo_LabelBackColor = Nothing
        mo_LabelBorderColor = Nothing
        mo_LabelPositionX = Nothing
        mo_LabelPositionY = Nothing
        mo_LabelBackColorTransparency = Nothing
        mo_ProfileLineWidth = Nothing
        mo_ProfileLineColor = Nothing
        mo_ProfileFillColor = Nothing
        mo_ProfileFillTransparency = Nothing
        mo_ProfileDmtInterpolation = Nothing

    End Sub

    ''' <summary>
    ''' Returns the object's name, which is Nothing after Dispose.
    ''' </summary>
    Public Overrides Function ToString() As String

        ToString = mo_Name

    End Function

    ''' <summary>
    ''' Orders by name with String.CompareTo, which is culture-sensitive. obj must be a non-Nothing
    ''' cMapObject and this object's name must be set; the other object's name may be Nothing, which
    ''' sorts first.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo

        Dim MapObject As cMapObject = CType(obj, cMapObject)
        Return mo_Name.CompareTo(MapObject.mo_Name)

    End Function

    ''' <summary>
    ''' The sentinels let PrepareBounds compare without a first-point special case: a first point
    ''' with LocalX 250 is below 1e9 and above -1e9, so it becomes both LocalX_Min and LocalX_Max.
    ''' Coordinates beyond plus or minus 1e9 would never be taken.
    ''' </summary>
    Public Sub ResetBounds()

        Bounds.Longitude_Min = 1000000000
        Bounds.Longitude_Max = -1000000000
        Bounds.Latitude_Min = 1000000000
        Bounds.Latitude_Max = -1000000000
        Bounds.LocalX_Min = 1000000000
        Bounds.LocalX_Max = -1000000000
        Bounds.LocalY_Min = 1000000000
        Bounds.LocalY_Max = -1000000000

    End Sub

    ''' <summary>
    ''' Rebuilds Bounds from all points; each axis is tracked on its own, so the minimum longitude
    ''' and the minimum latitude can come from different points. With no points, Bounds keep the
    ''' sentinels.
    ''' </summary>
    Public Sub PrepareBounds()

        Dim Point As cPoint

        ResetBounds()

        For Each Point In Points
            If Point.Longitude < Bounds.Longitude_Min Then Bounds.Longitude_Min = Point.Longitude
            If Point.Longitude > Bounds.Longitude_Max Then Bounds.Longitude_Max = Point.Longitude
            If Point.Latitude < Bounds.Latitude_Min Then Bounds.Latitude_Min = Point.Latitude
            If Point.Latitude > Bounds.Latitude_Max Then Bounds.Latitude_Max = Point.Latitude
            If Point.LocalX < Bounds.LocalX_Min Then Bounds.LocalX_Min = Point.LocalX
            If Point.LocalX > Bounds.LocalX_Max Then Bounds.LocalX_Max = Point.LocalX
            If Point.LocalY < Bounds.LocalY_Min Then Bounds.LocalY_Min = Point.LocalY
            If Point.LocalY > Bounds.LocalY_Max Then Bounds.LocalY_Max = Point.LocalY
        Next

    End Sub

    ''' <summary>
    ''' Widens Bounds to include one point without resetting; it can only grow the box, so after a
    ''' point is removed or moved Bounds must be rebuilt with ResetBounds and a full pass.
    ''' </summary>
    Public Sub PrepareBounds(ByVal Point As cPoint)

        If Point.Longitude < Bounds.Longitude_Min Then Bounds.Longitude_Min = Point.Longitude
        If Point.Longitude > Bounds.Longitude_Max Then Bounds.Longitude_Max = Point.Longitude
        If Point.Latitude < Bounds.Latitude_Min Then Bounds.Latitude_Min = Point.Latitude
        If Point.Latitude > Bounds.Latitude_Max Then Bounds.Latitude_Max = Point.Latitude
        If Point.LocalX < Bounds.LocalX_Min Then Bounds.LocalX_Min = Point.LocalX
        If Point.LocalX > Bounds.LocalX_Max Then Bounds.LocalX_Max = Point.LocalX
        If Point.LocalY < Bounds.LocalY_Min Then Bounds.LocalY_Min = Point.LocalY
        If Point.LocalY > Bounds.LocalY_Max Then Bounds.LocalY_Max = Point.LocalY

    End Sub

    ''' <summary>
    ''' Recomputes every per-point value from the list order: Distance from the previous point,
    ''' TotalDistance as a running sum, Bearing toward the next point, optional Speed, Bounds and
    ''' automatic names. Call it after any change to Points, passing True only when point times
    ''' should yield speeds.
    ''' </summary>
    Public Sub AfterEdit(Optional ByVal CalculateSpeed As Boolean = False)

        ResetBounds()

        Dim Point As cPoint = Nothing

        For i As Integer = 0 To Points.Count - 1
            Point = CType(Points(i), cPoint)
            ' Values are reset before the previous point is looked at, so the first point ends
            ' with Distance 0 and TotalDistance 0, and the last point keeps Bearing -9999 because
            ' no later pass sets it.
            Point.Distance = 0
            Point.TotalDistance = 0
            Point.Bearing = -9999

            If i > 0 Then
                Dim PrevPoint As cPoint = CType(Points(i - 1), cPoint)

                ' A point's bearing is written one step late, when its successor is processed: the
                ' bearing from point i-1 toward point i is stored on point i-1. Distances go the
                ' other way and land on point i. With legs of 100 and 250, TotalDistance runs 0,
                ' 100, 350.
                PrevPoint.Bearing = goPublic.CalculateBearingWgs(PrevPoint.Longitude, PrevPoint.Latitude, Point.Longitude, Point.Latitude, True)
                Point.Distance = goPublic.CalculateDistanceWgs(PrevPoint.Longitude, PrevPoint.Latitude, Point.Longitude, Point.Latitude)
                Point.TotalDistance = PrevPoint.TotalDistance + Point.Distance

                If CalculateSpeed = True Then
                    ' Speed is distance over whole seconds between the two timestamps, so 100 over
                    ' a 20-second gap gives 5 per second. When the gap is zero or negative the
                    ' point's earlier Speed is left as it was, not cleared.
                    Dim Difference As Double = DateDiff(DateInterval.Second, PrevPoint.DateTime, Point.DateTime)
                    If Difference > 0 Then Point.Speed = Point.Distance / Difference
                End If
            End If

            ' Bounds were reset at the top, so adding each point here rebuilds them in the same
            ' pass.
            PrepareBounds(Point)

            ' goPublic.mcParamPointsCount in the default name is replaced by the 1-based position
            ' formatted with settings.PointNameFormat; with format "000" the third point gets 003.
            ' Names follow position, so inserting a point renumbers every point after it.
            If settings.AutoRenamePointsAfterEdit And mo_PointDefaultName <> "" Then
                Point.Name = Replace(mo_PointDefaultName, goPublic.mcParamPointsCount, (i + 1).ToString(settings.PointNameFormat))
            End If
        Next

        ' Ghost objects leave the project's saved and default flags alone, so editing them does
        ' not mark the project as modified.
        If mo_IsGhost = False Then
            ProjectSaved = False
            ProjectDefault = False
        End If

    End Sub

    ''' <summary>
    ''' Marks the object active and shows its tree node in bold; when the node is Nothing only the
    ''' flag changes.
    ''' </summary>
    Public Sub Activate()

        mo_Active = True

        If Not ProjectNode Is Nothing Then ProjectNode.NodeFont = FontBold

    End Sub

    ''' <summary>
    ''' Reverses Activate; in addition, when the object is in a profile its real-time profile data
    ''' is cleared, which Activate does not restore.
    ''' </summary>
    Public Sub Deactivate()

        mo_Active = False

        If Not ProjectNode Is Nothing Then ProjectNode.NodeFont = FontRegular

        'ak objekt poskytoval RealTime data, bolo prerusene
        If Not mo_ProfileIndex = -1 Then ClearRealTimeProfile()

    End Sub

    ''' <summary>
    ''' Each point recomputes its local coordinates before being added to the fresh Bounds; the
    ''' reverse order would store the old local values. Longitude and latitude bounds are rebuilt
    ''' too, from unchanged values, and segments recurse to rebuild their own.
    ''' </summary>
    Public Sub LocalCrdSysChanged()

        Dim Point As cPoint

        ResetBounds()

        For Each Point In Points
            Point.LocalCrdSysChanged()
            PrepareBounds(Point)
        Next
        For Each Seg As cMapObject In Segments
            Seg.LocalCrdSysChanged()
        Next

    End Sub

    ''' <summary>
    ''' Passes the change to every point and, recursively, every segment; unlike LocalCrdSysChanged
    ''' it leaves Bounds untouched.
    ''' </summary>
    Public Sub DisplayCrdSysChanged()

        Dim Point As cPoint

        For Each Point In Points
            Point.DisplayCrdSysChanged()
        Next
        For Each Seg As cMapObject In Segments
            Seg.DisplayCrdSysChanged()
        Next

    End Sub

    ''' <summary>
    ''' Forwards DisplayType unchanged to all points and segments, recursing through nested
    ''' segments.
    ''' </summary>
    Public Sub DisplayChanged(ByVal DisplayType As Integer)

        Dim Point As cPoint

        For Each Point In Points
            Point.DisplayChanged(DisplayType)
        Next
        For Each Seg As cMapObject In Segments
            Seg.DisplayChanged(DisplayType)
        Next

    End Sub

    ''' <summary>
    ''' Position in this object's own Points through ArrayList.IndexOf, which compares with Equals;
    ''' -1 when the point is not there, and segment points are not searched.
    ''' </summary>
    Public Function GetPointIndex(ByVal Point As cPoint) As Integer

        GetPointIndex = Points.IndexOf(Point)

    End Function

    ''' <summary>
    ''' Loads the saved preset for MapObjectType from the application data folder. Returns False
    ''' when no file exists or any read fails, True otherwise. Fields are untagged and must be read
    ''' in exactly the order SaveDefaultProperties writes them; a read that fails halfway leaves the
    ''' fields read so far already changed.
    ''' </summary>
    Public Overridable Function LoadDefaultProperties(ByVal MapObjectType As String) As Boolean

        Dim ConfigFileName As String = goPublic.ApplicationDataFolder & goPublic.mcFolder_MapObjects & MapObjectType & goPublic.mcExtension_PreConfigFile
        If Not System.IO.File.Exists(ConfigFileName) Then Return False

        Try
            ' The local named Color hides the System.Drawing.Color type inside this block, which
            ' is why the conversions below spell out System.Drawing.Color.FromArgb.
            Dim Color As Integer = Nothing

            Dim MapObjectPropertiesFile As New System.IO.FileStream(ConfigFileName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
            Dim BinReader As New System.IO.BinaryReader(MapObjectPropertiesFile)

            mo_Expanded = BinReader.ReadBoolean
            mo_DrawNameInCenter = BinReader.ReadBoolean
            ' The tree image bytes are read and turned into an Image; the ReadImageName call that
            ' follows matches the WriteImageName record that SaveDefaultProperties writes right
            ' after the bytes.
            goPublic.ReadBytes(BinReader, mo_TreeImageBytes)
            mo_TreeImage = goPublic.ByteArrayToImage(mo_TreeImageBytes)
            goPublic.ReadImageName(BinReader, CInt(Script.ApplicationImageCount), mo_TreeImage)
            mo_PointDefaultName = BinReader.ReadString
            mo_Visible = BinReader.ReadBoolean
            mo_Detectable = BinReader.ReadBoolean
            mo_Moveable = BinReader.ReadBoolean
            mo_ShowLine = BinReader.ReadBoolean
            ' Style strings come from the file as language ids and are turned back into property
            ' text here, matching PropertyStringToLangId on save.
            mo_ShowDirection = goPublic.LangIdToPropertyString(BinReader.ReadString)
            mo_ShowPoints = BinReader.ReadBoolean
            mo_ShowLabels = goPublic.LangIdToPropertyString(BinReader.ReadString)
            mo_ShowCurve = BinReader.ReadBoolean
            mo_LineWidth = BinReader.ReadInt32
            Color = BinReader.ReadInt32
            ' Colors are stored as 32-bit ARGB integers via ToArgb, so FromArgb restores alpha
            ' together with red, green and blue.
            mo_LineColor = System.Drawing.Color.FromArgb(Color)
            mo_LineTransparency = BinReader.ReadInt32
            mo_LineStyle = goPublic.LangIdToPropertyString(BinReader.ReadString)
            mo_LineCapSize = BinReader.ReadInt32
            mo_PointWidth = BinReader.ReadInt32
            Color = BinReader.ReadInt32
            mo_PointColor = System.Drawing.Color.FromArgb(Color)
            mo_PointTransparency = BinReader.ReadInt32
            Color = BinReader.ReadInt32
            mo_FillColor = System.Drawing.Color.FromArgb(Color)
            mo_FillTransparency = BinReader.ReadInt32
            mo_FillStyle = goPublic.LangIdToPropertyString(BinReader.ReadString)
            Color = BinReader.ReadInt32
            mo_FillStyleColor = System.Drawing.Color.FromArgb(Color)
            Dim FontName As String = BinReader.ReadString
            Dim FontSize As Single = BinReader.ReadSingle
            Dim FontStyle As Integer = BinReader.ReadInt32
            ' The style is stored as an integer through goPublic.FontStyleToInteger and restored
            ' through goPublic.IntegerToFontStyle.
            mo_LabelFont = New Font(FontName, FontSize, goPublic.IntegerToFontStyle(FontStyle))
            Color = BinReader.ReadInt32
            mo_LabelForeColor = System.Drawing.Color.FromArgb(Color)
            Color = BinReader.ReadInt32
            mo_LabelBackColor = System.Drawing.Color.FromArgb(Color)
            Color = BinReader.ReadInt32
            mo_LabelBorderColor = System.Drawing.Color.FromArgb(Color)
            mo_LabelPositionX = BinReader.ReadInt32
            mo_LabelPositionY = BinReader.ReadInt32
            mo_LabelBackColorTransparency = BinReader.ReadInt32
            mo_ProfileLineWidth = BinReader.ReadInt32
            Color = BinReader.ReadInt32
            mo_ProfileLineColor = System.Drawing.Color.FromArgb(Color)
            Color = BinReader.ReadInt32
            mo_ProfileFillColor = System.Drawing.Color.FromArgb(Color)
            mo_ProfileFillTransparency = BinReader.ReadInt32
            mo_ProfileDmtInterpolation = BinReader.ReadBoolean

            BinReader.Close()
            MapObjectPropertiesFile.Close()
            MapObjectPropertiesFile.Dispose()

            BinReader = Nothing
            MapObjectPropertiesFile = Nothing

        Catch ex As Exception
            ' Any read failure, including a file shorter than the expected layout, is logged and
            ' reported as False.
            LogError(Script.CurrentSub, Script.CurrentSource, "cMapObject", "LoadDefaultProperties", c1, ex.Message, "", False)
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Asks for confirmation, then overwrites the preset file for MapObjectType with this object's
    ''' current style. Write order must stay identical to the read order in LoadDefaultProperties.
    ''' </summary>
    Public Overridable Sub SaveDefaultProperties(ByVal MapObjectType As String)

        Dim r As DialogResult = MessageBox.Show(GetLanguageValue(673, "", "", "", "", "", "", ""), _
                                                Script.WindowTitle + GetLanguageValue(674, "", "", "", "", "", "", ""), _
                                                MessageBoxButtons.YesNo, _
                                                MessageBoxIcon.Question, _
                                                MessageBoxDefaultButton.Button1)
        ' Any answer but Yes returns before the cursor or status text change, so nothing needs
        ' restoring.
        If r <> Windows.Forms.DialogResult.Yes Then Exit Sub

        frmMain.Cursor = Cursors.WaitCursor
        SetInfoText(GetLanguageValue(675, "", "", "", "", "", "", ""), False)

        Try

            Dim ConfigFileName As String = goPublic.ApplicationDataFolder & goPublic.mcFolder_MapObjects & MapObjectType & goPublic.mcExtension_PreConfigFile
            ' FileMode.Create truncates an existing preset, so a failure during writing can leave
            ' a partial file, which makes LoadDefaultProperties fail and return False.
            Dim MapObjectPropertiesFile As New System.IO.FileStream(ConfigFileName, System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.Read)
            Dim BinWriter As New System.IO.BinaryWriter(MapObjectPropertiesFile)

            BinWriter.Write(mo_Expanded)
            BinWriter.Write(mo_DrawNameInCenter)
            goPublic.WriteBytes(BinWriter, mo_TreeImageBytes)
            goPublic.WriteImageName(BinWriter, mo_TreeImage)
            BinWriter.Write(mo_PointDefaultName)
            BinWriter.Write(mo_Visible)
            BinWriter.Write(mo_Detectable)
            BinWriter.Write(mo_Moveable)
            BinWriter.Write(mo_ShowLine)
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
            BinWriter.Write(mo_FillColor.ToArgb)
            BinWriter.Write(mo_FillTransparency)
            BinWriter.Write(goPublic.PropertyStringToLangId(mo_FillStyle))
            BinWriter.Write(mo_FillStyleColor.ToArgb)
            ' The font is stored as name, size and an integer style from
            ' goPublic.FontStyleToInteger; the loaders rebuild it as a new Font from those three
            ' values.
            BinWriter.Write(mo_LabelFont.Name)
            BinWriter.Write(mo_LabelFont.Size)
            BinWriter.Write(goPublic.FontStyleToInteger(mo_LabelFont.Style))
            BinWriter.Write(mo_LabelForeColor.ToArgb)
            BinWriter.Write(mo_LabelBackColor.ToArgb)
            BinWriter.Write(mo_LabelBorderColor.ToArgb)
            BinWriter.Write(mo_LabelPositionX)
            BinWriter.Write(mo_LabelPositionY)
            BinWriter.Write(mo_LabelBackColorTransparency)
            BinWriter.Write(mo_ProfileLineWidth)
            BinWriter.Write(mo_ProfileLineColor.ToArgb)
            BinWriter.Write(mo_ProfileFillColor.ToArgb)
            BinWriter.Write(mo_ProfileFillTransparency)
            BinWriter.Write(mo_ProfileDmtInterpolation)

            BinWriter.Flush()
            BinWriter.Close()

            MapObjectPropertiesFile.Close()
            MapObjectPropertiesFile.Dispose()

            BinWriter = Nothing
            MapObjectPropertiesFile = Nothing

        Catch ex As Exception
            LogError(Script.CurrentSub, Script.CurrentSource, "cMapObject", "SaveDefaultProperties", c1, ex.Message, "", True)
        End Try

        ' Status text and cursor are restored after the Try, so they reset whether the save
        ' succeeded or failed.
        SetInfoText(goPublic.mcEmptyString, True)
        frmMain.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Adds a simplified copy of the object to the project. The copy comes from the subclass Clone,
    ''' gets a name built from text 1302 and this object's name, and its points are reduced by
    ''' MapObjectTools.DouglasPeuckerReduction with Settings.SimplifyTolerance.
    ''' </summary>
    Public Sub Simplify()

        frmMain.Cursor = Cursors.WaitCursor
        SetInfoText(GetLanguageValue(1301, "", "", "", "", "", "", ""), False)

        Dim Temp As cMapObject = CType(Me.Clone, cMapObject)
        Temp.mo_Name = GetLanguageValue(1302, mo_Name, "", "", "", "", "", "")

        Temp.Points = MapObjectTools.DouglasPeuckerReduction(Temp.Points, Settings.SimplifyTolerance)
        ' AfterEdit on the copy recomputes distances, bearings and bounds for the reduced point
        ' list and, when automatic renaming is on, renumbers its points.
        Temp.AfterEdit(False)

        ' The object's place in the project comes from its tree node key, so ProjectNode must be
        ' set; the group, layer and object indexes address where the copy goes.
        Dim ObjectInfo As frmExplorer.sObjectInfo = frmMain.fExplorer.GetProjectObjectInfo(ProjectNode.Key)
        Dim Group As cGroup = CType(Groups(ObjectInfo.GroupIndex), cGroup)
        Dim Layer As cLayer = CType(Group.Layers(ObjectInfo.LayerIndex), cLayer)

        Dim ObjectPath As String = goPublic.mcEmptyString
        ' A segment copy goes into the parent's Segments right after this segment, otherwise into
        ' the layer right after this object. With the object at index 3 the copy lands at 4 and
        ' later items shift by one; the object path carries the copy's new index for
        ' PopulateProject.
        If Temp.mo_IsSegment Then
            Dim MapObject As cMapObject = CType(Layer.MapObjects(ObjectInfo.MapObjectIndex), cMapObject)
            MapObject.Segments.Insert(ObjectInfo.SegmentIndex + 1, Temp)
            ObjectPath = Temp.GetType.Name & goPublic.ptGroupIndex & ObjectInfo.GroupIndex.ToString & goPublic.ptLayerIndex & ObjectInfo.LayerIndex.ToString & goPublic.ptObjectIndex & ObjectInfo.MapObjectIndex.ToString & goPublic.ptSegmentIndex & (ObjectInfo.SegmentIndex + 1).ToString
        Else
            Layer.MapObjects.Insert(ObjectInfo.MapObjectIndex + 1, Temp)
            ObjectPath = Temp.GetType.Name & goPublic.ptGroupIndex & ObjectInfo.GroupIndex.ToString & goPublic.ptLayerIndex & ObjectInfo.LayerIndex.ToString & goPublic.ptObjectIndex & (ObjectInfo.MapObjectIndex + 1).ToString & goPublic.ptSegmentIndex & ObjectInfo.SegmentIndex.ToString
        End If

        frmMain.fExplorer.PopulateProject(ObjectPath, True)
        RedrawScreen(False, True, True, False, True)
        ' Records a history entry named from text 1303 after the tree and map have been refreshed.
        Edit.RecordHistory(GetLanguageValue(1303, mo_Name, "", "", "", "", "", ""))

        SetInfoText(goPublic.mcEmptyString, True)
        frmMain.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Inserts Point into the first pair of neighbouring points whose connecting line passes near
    ''' it on screen, names it after both neighbours, then runs AfterEdit. For a middle click, the
    ''' cursor, status text, map redraw and history entry are left out.
    ''' </summary>
    Public Sub InsertPointHere(ByVal Point As cPoint, ByVal bFromMiddleClick As Boolean)

        If bFromMiddleClick = False Then
            frmMain.Cursor = Cursors.WaitCursor
            SetInfoText(GetLanguageValue(1555, "", "", "", "", "", "", ""), False)
        End If

        Dim PointA As cPoint = Nothing
        Dim PointB As cPoint = Nothing
        Dim Distance, Bearing, BearingOp As Double
        Dim Index As Integer = -1

        'prepocitanie suradnic gpx bodu do obrazovkych policiek (AfterActiveMouseDown)
        Dim xPnt As Single
        Dim yPnt As Single
        ' Hit-testing is done in screen pixels, not local units, so the tolerance below stays the
        ' same size at every zoom.
        MapScreenXYToPix(Point.LocalX, Point.LocalY, xPnt, yPnt)

        'prepocitanie suradnic 2 body z prehladaneho zoznamu
        Dim xPnt1 As Single
        Dim yPnt1 As Single
        Dim xPnt2 As Single
        Dim yPnt2 As Single

        ' The loop starts at 1 because each pass tests the line from point i-1 to point i; with
        ' fewer than two points nothing is inserted.
        For i As Integer = 1 To Points.Count - 1

            PointA = CType(Points.Item(i - 1), cPoint)
            PointB = CType(Points.Item(i), cPoint)

            'prepocitanie suradnic
            MapScreenXYToPix(PointA.LocalX, PointA.LocalY, xPnt1, yPnt1)
            MapScreenXYToPix(PointB.LocalX, PointB.LocalY, xPnt2, yPnt2)

            Distance = DistanceFromPointToLine(xPnt, yPnt, xPnt1, yPnt1, xPnt2, yPnt2, Bearing, BearingOp)

            ' A line counts as hit when the distance is not negative and within half the line
            ' width plus the mouse sensitivity; LineWidth 4 with sensitivity 3 accepts up to 5
            ' pixels. The first hit wins, and inserting at i puts the new point between PointA and
            ' PointB.
            If Distance >= 0 And Distance <= mo_LineWidth / 2 + settings.MouseMoveSensitivityPix Then

                Index = i
                ' This joined name is set before AfterEdit, so with automatic renaming on
                ' AfterEdit replaces it with the positional name.
                Point.Name = PointA.Name & goPublic.mcPointNameSeparator & PointB.Name
                Points.Insert(Index, Point)

                Exit For

            End If

        Next

        ' AfterEdit runs even when no line was hit and nothing was inserted; Index then stays -1
        ' and is passed on to PopulateContent.
        AfterEdit(False)

        ' The explorer content list is refreshed only when this object is the first selected
        ' project object.
        If SelectionProject.Count > 0 Then
            If SelectionProject(0) Is Me Then
                'projektovy objekt je aktivny a oznaceny
                frmMain.fExplorer.PopulateContent(Index, True)
            End If
        End If

        If bFromMiddleClick = False Then RedrawScreen(False, True, True, False, True)
        'Nove nakreslenie profilu
        If Not mo_ProfileIndex = -1 Then RedrawProfile(mo_ProfileIndex, True)
        If bFromMiddleClick = False Then Edit.RecordHistory(GetLanguageValue(1556, "", "", "", "", "", "", ""))
        If bFromMiddleClick = False Then
            SetInfoText(goPublic.mcEmptyString, True)
            frmMain.Cursor = Cursors.Default
        End If

    End Sub

    ''' <summary>
    ''' Centers the map on the object and zooms so its local extent fits, stores the previous view
    ''' first, redraws, updates the zoom buttons and finally highlights the object on the real-time
    ''' image.
    ''' </summary>
    Public Sub FindOnMap()

        Dim LocalX_Min As Double
        Dim LocalY_Min As Double
        Dim LocalX_Max As Double
        Dim LocalY_Max As Double

        'Zmeranie rozsahu objektu v ramci lokalnych suradnic a urcenie hrani objektu

        If mo_HasSegments = True Then
            Dim Seg As cMapObject

            ' For objects with segments the frame is the union of the segments' Bounds, so the
            ' object's own Points are ignored; a segment with no points contributes only its
            ' sentinels, which never win.
            LocalX_Min = 1000000000
            LocalX_Max = -1000000000
            LocalY_Min = 1000000000
            LocalY_Max = -1000000000

            'pre vsetky segmenty objektu
            For Each Seg In Segments
                If Seg.Bounds.LocalX_Min < LocalX_Min Then LocalX_Min = Seg.Bounds.LocalX_Min
                If Seg.Bounds.LocalX_Max > LocalX_Max Then LocalX_Max = Seg.Bounds.LocalX_Max
                If Seg.Bounds.LocalY_Min < LocalY_Min Then LocalY_Min = Seg.Bounds.LocalY_Min
                If Seg.Bounds.LocalY_Max > LocalY_Max Then LocalY_Max = Seg.Bounds.LocalY_Max
            Next

        Else

            LocalX_Min = Bounds.LocalX_Min
            LocalY_Min = Bounds.LocalY_Min
            LocalX_Max = Bounds.LocalX_Max
            LocalY_Max = Bounds.LocalY_Max

        End If

        'Vypocet zoomfaktora
        'Vezmeme vacsiu hodnotu a to ustrani situacie, ked se jedna o vysoky objekt a mapka je siroka, alebo naopak.
        'Bude sa dat viac listov na obrazovku naraz

        Dim ZoomFactor As Double = 0
        ' Dividing the extent by half the screen size makes the object span about half the view. A
        ' 2000 by 600 extent on an 800 by 600 screen gives 2000/400 = 5 and 600/300 = 2; the
        ' larger, 5, is chosen so both directions fit.
        Dim ZoomFactorX As Double = (LocalX_Max - LocalX_Min) / (MapScreen.Xpix / 2)
        Dim ZoomFactorY As Double = (LocalY_Max - LocalY_Min) / (MapScreen.Ypix / 2)

        If ZoomFactorX >= ZoomFactorY Then
            ZoomFactor = ZoomFactorX
        Else
            ZoomFactor = ZoomFactorY
        End If

        ' An object with no points keeps inverted bounds, giving a negative extent that is clamped
        ' to ZoomMin and a center of (1e9 + -1e9) / 2 = 0.
        If ZoomFactor < MapScreen.ZoomMin Then ZoomFactor = MapScreen.ZoomMin
        If ZoomFactor > MapScreen.ZoomMax Then ZoomFactor = MapScreen.ZoomMax

        ' The current view is stored before the center and zoom are overwritten below, so the
        ' stored view is the one on screen before the jump.
        MapScreen.SetPreviousMapView()

        ' The clamped factor then passes through GetCustomZoomFactor for the map's coordinate
        ' system, and that result is the one applied.
        ZoomFactor = GetCustomZoomFactor(MapScreen.CrdSysId, ZoomFactor)

        MapScreen.Xc = (LocalX_Min + LocalX_Max) / 2
        MapScreen.Yc = (LocalY_Min + LocalY_Max) / 2
        MapScreen.ZoomFactor = ZoomFactor
        ' Screen coordinates are recalculated only after center and zoom are both set, and the
        ' zoom step is derived from the new factor.
        CalculateMapScreenCoordinates()
        MapScreen.ZoomStep = GetZoomStep(MapScreen.CrdSysId, MapScreen.ZoomFactor)

        RedrawScreen(True, True, True, True, True)
        ' The zoom buttons are checked against the final factor, after GetCustomZoomFactor, and
        ' disabled at the limits.
        If MapScreen.ZoomFactor <= MapScreen.ZoomMin Then
            frmMain.btnZoomIn.Enabled = False
        Else
            frmMain.btnZoomIn.Enabled = True
        End If
        If MapScreen.ZoomFactor >= MapScreen.ZoomMax Then
            frmMain.btnZoomOut.Enabled = False
        Else
            frmMain.btnZoomOut.Enabled = True
        End If
        frmMain.SendSystemMessage(goPublic.mcEventFindOnMap, "", Nothing)

        ' The highlight is drawn on the separate real-time image after the full redraw; clearing
        ' it to transparent first leaves only this object's mark on it.
        Dim g As Graphics = Graphics.FromImage(Img.RealTime)
        g.Clear(Color.Transparent)
        g.SmoothingMode = CType(Settings.RealTimeSmoothing, System.Drawing.Drawing2D.SmoothingMode)
        g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit

        MarkOnMap(g)

        g.Dispose()
        RefreshWindows()

    End Sub

    ''' <summary>
    ''' Writes this object alone to Path through the subclass Save, overwriting any existing file;
    ''' returns False and logs the path if any step throws.
    ''' </summary>
    Public Function SaveToBinaryFile(ByVal Path As String) As Boolean

        Try
            'Ulozenie MapObject objektu do pomocneho suboru v pamati
            'Overwrite existujuceho suboru aj bez potvrdenia
            Dim MapObjectFile As New System.IO.FileStream(Path, System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.Read)

            'Otvorenie Binary Writeru
            Dim BinWriter As New System.IO.BinaryWriter(MapObjectFile)

            'Ulozenie objektu
            Save(BinWriter)

            'Uzatvorenie a Disposenie Writeru
            BinWriter.Flush()
            BinWriter.Close()

            'Disposenie suboru a uzatvorenie streamu
            MapObjectFile.Close()
            MapObjectFile.Dispose()

            BinWriter = Nothing
            MapObjectFile = Nothing

            Return True

        Catch ex As Exception

            LogError(Script.CurrentSub, Script.CurrentSource, "cMapObject", "SaveToBinaryFile", c1, ex.Message, Path, False)
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Applies the style stored by SavePropertiesToMemory. Returns 0 when nothing is stored, 1 on
    ''' success and -1 when reading fails. MultiMode serves applying to many objects in a row: it
    ''' skips the cursor, message boxes, refresh, modified flags and history so the caller can do
    ''' them once.
    ''' </summary>
    Public Function LoadPropertiesFromMemory(ByVal MapObjectType As String, Optional ByVal MultiMode As Boolean = False) As Integer

        If Not MultiMode Then
            SetMouseCursor(Cursors.WaitCursor)
            SetInfoText(GetLanguageValue(1446, "", "", "", "", "", "", ""), False)
        End If

        LoadPropertiesFromMemory = -1

        ' MapObjectProperties is Nothing before the first copy and after a failed one, since
        ' SavePropertiesToMemory clears it on error.
        If MapObjectProperties Is Nothing Then

            If MultiMode = False Then

                MessageBox.Show(GetLanguageValue(1451, "", "", "", "", "", "", ""), _
                                Script.WindowTitle + GetLanguageValue(1448, "", "", "", "", "", "", ""), _
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)

            End If

            LoadPropertiesFromMemory = 0

        Else

            Try
                ' The buffer has a shorter layout than the preset file: it starts at mo_Visible
                ' and omits the expanded flag, name-in-center flag, tree image and point default
                ' name, so the two byte forms are not interchangeable and each is read in its own
                ' write order.
                Dim Color As Integer = Nothing

                'Ulozenie MapObject objektu v pamati do pomocneho streamu
                Dim MapObjectPropertiesMemSteam As New System.IO.MemoryStream(MapObjectProperties)

                'Otvorenie Binary Readera
                Dim BinReader As New System.IO.BinaryReader(MapObjectPropertiesMemSteam)

                'Nacitanie objektu
                mo_Visible = BinReader.ReadBoolean
                mo_Detectable = BinReader.ReadBoolean
                mo_Moveable = BinReader.ReadBoolean
                mo_ShowLine = BinReader.ReadBoolean
                mo_ShowDirection = goPublic.LangIdToPropertyString(BinReader.ReadString)
                mo_ShowPoints = BinReader.ReadBoolean
                mo_ShowLabels = goPublic.LangIdToPropertyString(BinReader.ReadString)
                mo_ShowCurve = BinReader.ReadBoolean
                mo_LineWidth = BinReader.ReadInt32
                Color = BinReader.ReadInt32
                mo_LineColor = System.Drawing.Color.FromArgb(Color)
                mo_LineTransparency = BinReader.ReadInt32
                mo_LineStyle = goPublic.LangIdToPropertyString(BinReader.ReadString)
                mo_LineCapSize = BinReader.ReadInt32
                mo_PointWidth = BinReader.ReadInt32
                Color = BinReader.ReadInt32
                mo_PointColor = System.Drawing.Color.FromArgb(Color)
                mo_PointTransparency = BinReader.ReadInt32
                Color = BinReader.ReadInt32
                mo_FillColor = System.Drawing.Color.FromArgb(Color)
                mo_FillTransparency = BinReader.ReadInt32
                mo_FillStyle = goPublic.LangIdToPropertyString(BinReader.ReadString)
                Color = BinReader.ReadInt32
                mo_FillStyleColor = System.Drawing.Color.FromArgb(Color)
                Dim FontName As String = BinReader.ReadString
                Dim FontSize As Single = BinReader.ReadSingle
                Dim FontStyle As Integer = BinReader.ReadInt32
                mo_LabelFont = New Font(FontName, FontSize, goPublic.IntegerToFontStyle(FontStyle))
                Color = BinReader.ReadInt32
                mo_LabelForeColor = System.Drawing.Color.FromArgb(Color)
                Color = BinReader.ReadInt32
                mo_LabelBackColor = System.Drawing.Color.FromArgb(Color)
                Color = BinReader.ReadInt32
                mo_LabelBorderColor = System.Drawing.Color.FromArgb(Color)
                mo_LabelPositionX = BinReader.ReadInt32
                mo_LabelPositionY = BinReader.ReadInt32
                mo_LabelBackColorTransparency = BinReader.ReadInt32
                mo_ProfileLineWidth = BinReader.ReadInt32
                Color = BinReader.ReadInt32
                mo_ProfileLineColor = System.Drawing.Color.FromArgb(Color)
                Color = BinReader.ReadInt32
                mo_ProfileFillColor = System.Drawing.Color.FromArgb(Color)
                mo_ProfileFillTransparency = BinReader.ReadInt32
                mo_ProfileDmtInterpolation = BinReader.ReadBoolean

                'Uzavretie a disposenie Readera
                BinReader.Close()
                MapObjectPropertiesMemSteam.Close()
                MapObjectPropertiesMemSteam.Dispose()
                BinReader = Nothing
                MapObjectPropertiesMemSteam = Nothing

                ' Reached only when every field was read; a failure midway returns -1 with the
                ' fields read so far already applied.
                LoadPropertiesFromMemory = 1

            Catch ex As Exception

                LogError(Script.CurrentSub, Script.CurrentSource, "cMapObject", "LoadPropertiesFromMemory", c1, ex.Message, "", False)

                If MultiMode = False Then
                    MessageBox.Show(GetLanguageValue(1450, "", "", "", "", "", "", ""), _
                                    Script.WindowTitle + GetLanguageValue(1448, "", "", "", "", "", "", ""), _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Error)

                End If
                LoadPropertiesFromMemory = -1

            End Try

            ' The tree, property grid and map are refreshed and the project marked modified only
            ' after a successful single-object load.
            If MultiMode = False And LoadPropertiesFromMemory = 1 Then

                'Vykreslenie
                frmMain.fExplorer.treeProject.Refresh()
                frmMain.fExplorer.propProject.Refresh()
                RedrawScreen(False, True, True, False, True)

                'Zmena priznaku modifikacie
                ProjectSaved = False
                ProjectDefault = False

                Edit.RecordHistory(GetLanguageValue(1452, mo_Name, "", "", "", "", "", ""))

            End If

        End If

        If MultiMode = False Then
            SetInfoText(goPublic.mcEmptyString, True)
            SetMouseCursor(Cursors.Default)
        End If

    End Function

    ''' <summary>
    ''' Captures this object's style into the MapObjectProperties byte buffer for a later
    ''' LoadPropertiesFromMemory on any object; MapObjectType is not written into the buffer.
    ''' </summary>
    Public Sub SavePropertiesToMemory(ByVal MapObjectType As String)

        SetMouseCursor(Cursors.WaitCursor)
        SetInfoText(GetLanguageValue(1445, "", "", "", "", "", "", ""), False)

        Try

            'Ulozenie properties objektu do pomocneho streamu v pamati
            Dim MapObjectPropertiesMemSteam As New System.IO.MemoryStream

            'Otvorenie Binary Writeru
            Dim BinWriter As New System.IO.BinaryWriter(MapObjectPropertiesMemSteam)

            'Ulozenie Propeties
            BinWriter.Write(mo_Visible)
            BinWriter.Write(mo_Detectable)
            BinWriter.Write(mo_Moveable)
            BinWriter.Write(mo_ShowLine)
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
            BinWriter.Write(mo_FillColor.ToArgb)
            BinWriter.Write(mo_FillTransparency)
            BinWriter.Write(goPublic.PropertyStringToLangId(mo_FillStyle))
            BinWriter.Write(mo_FillStyleColor.ToArgb)
            BinWriter.Write(mo_LabelFont.Name)
            BinWriter.Write(mo_LabelFont.Size)
            BinWriter.Write(goPublic.FontStyleToInteger(mo_LabelFont.Style))
            BinWriter.Write(mo_LabelForeColor.ToArgb)
            BinWriter.Write(mo_LabelBackColor.ToArgb)
            BinWriter.Write(mo_LabelBorderColor.ToArgb)
            BinWriter.Write(mo_LabelPositionX)
            BinWriter.Write(mo_LabelPositionY)
            BinWriter.Write(mo_LabelBackColorTransparency)
            BinWriter.Write(mo_ProfileLineWidth)
            BinWriter.Write(mo_ProfileLineColor.ToArgb)
            BinWriter.Write(mo_ProfileFillColor.ToArgb)
            BinWriter.Write(mo_ProfileFillTransparency)
            BinWriter.Write(mo_ProfileDmtInterpolation)

            BinWriter.Flush()
            BinWriter.Close()

            'Ulozenie v pamati
            MapObjectProperties = Nothing
            ' ToArray is read after BinWriter.Close has closed the memory stream;
            ' MemoryStream.ToArray still returns the contents of a closed stream.
            MapObjectProperties = MapObjectPropertiesMemSteam.ToArray

            MapObjectPropertiesMemSteam.Close()
            MapObjectPropertiesMemSteam.Dispose()

            BinWriter = Nothing
            MapObjectPropertiesMemSteam = Nothing

        Catch ex As Exception
            ' Clearing the buffer on failure makes the next LoadPropertiesFromMemory report
            ' nothing stored (0) instead of applying a half-written style.
            MapObjectProperties = Nothing
            LogError(Script.CurrentSub, Script.CurrentSource, "cMapObject", "SavePropertiesToMemory", c1, ex.Message, "", True)
            MessageBox.Show(GetLanguageValue(1449, "", "", "", "", "", "", ""), _
                            Script.WindowTitle + GetLanguageValue(1447, "", "", "", "", "", "", ""), _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error)
        End Try

        SetInfoText(goPublic.mcEmptyString, True)
        SetMouseCursor(Cursors.Default)

    End Sub

    Public Sub SetVisible(ByVal bValue As Boolean)

        mo_Visible = bValue

    End Sub

    ''' <summary>
    ''' One longitude and latitude pair per point, longitude first. The local decimal separator is
    ''' swapped for goPublic.mcDecimalPoint so the text is the same on every culture. No points give an
    ''' empty string.
    ''' </summary>
    Public Function PointsToString() As String

        Dim Result As String = ""

        For Each Point As cPoint In Points
            Result = Result & Point.Longitude.ToString.Replace(DecimalSeparator, goPublic.mcDecimalPoint) & goPublic.mcValueSeparator & Point.Latitude.ToString.Replace(DecimalSeparator, goPublic.mcDecimalPoint) & goPublic.mcItemSeparator
        Next

        ' TrimEnd strips trailing '#' characters, so it removes the final item separator only
        ' while goPublic.mcItemSeparator is "#".
        Return Result.TrimEnd("#"c)

    End Function

    ''' <summary>
    ''' One name and note pair per point, in the same order as PointsToString. Separators in names
    ''' and notes, and line breaks in notes, become goPublic.mcSeparatorReplacement, so splitting the
    ''' result cannot break a pair apart.
    ''' </summary>
    Public Function PointsToInfo() As String

        Dim Result As String = ""

        For Each Point As cPoint In Points
            Result = Result & Point.Name.Replace(goPublic.mcItemSeparator, goPublic.mcSeparatorReplacement).Replace(goPublic.mcValueSeparator, goPublic.mcSeparatorReplacement) & goPublic.mcValueSeparator & Point.Note.Replace(goPublic.mcLineBreak, goPublic.mcSeparatorReplacement).Replace(goPublic.mcItemSeparator, goPublic.mcSeparatorReplacement).Replace(goPublic.mcValueSeparator, goPublic.mcSeparatorReplacement) & goPublic.mcItemSeparator
        Next

        Return Result.TrimEnd("#"c)

    End Function

#Region "----------------------------------------------------------------------------------------------------------- Properties"

    ''' <summary>
    ''' Browsable(False) keeps these properties out of the PropertyGrid. The UniqueId setter
    ''' replaces the id assigned at construction.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> Public Property UniqueId() As String
        Get
            Return mo_UniqueId
        End Get
        Set(ByVal Value As String)
            mo_UniqueId = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> Public Property Copyright() As Integer
        Get
            Return mo_Copyright
        End Get
        Set(ByVal Value As Integer)
            mo_Copyright = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> Public Property Expanded() As Boolean
        Get
            Return mo_Expanded
        End Get
        Set(ByVal Value As Boolean)
            mo_Expanded = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> Public Property Tag() As String
        Get
            Return mo_Tag
        End Get
        Set(ByVal Value As String)
            mo_Tag = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> Public Property Selected() As Boolean
        Get
            Return mo_Selected
        End Get
        Set(ByVal Value As Boolean)
            mo_Selected = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> Public Property Active() As Boolean
        Get
            Return mo_Active
        End Get
        Set(ByVal Value As Boolean)
            mo_Active = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> Public Property IsGhost() As Boolean
        Get
            Return mo_IsGhost
        End Get
        Set(ByVal Value As Boolean)
            mo_IsGhost = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> Public Property PointOnPosition() As cPoint
        Get
            Return mo_PointOnPosition
        End Get
        Set(ByVal Value As cPoint)
            mo_PointOnPosition = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> Public Property PointOnPositionIndex() As Integer
        Get
            Return mo_PointOnPositionIndex
        End Get
        Set(ByVal Value As Integer)
            mo_PointOnPositionIndex = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> Public Property SegmentIndexOnPosition() As Integer
        Get
            Return mo_SegmentIndexOnPosition
        End Get
        Set(ByVal Value As Integer)
            mo_SegmentIndexOnPosition = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> Public Property ProfileIndex() As Integer
        Get
            Return mo_ProfileIndex
        End Get
        Set(ByVal Value As Integer)
            mo_ProfileIndex = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> Public Property RouteCardInfo() As String
        Get
            Return mo_RouteCardInfo
        End Get
        Set(ByVal Value As String)
            mo_RouteCardInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' These read-only flags have no setters; they change only through the protected fields, which
    ''' the copy constructor copies from its source.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> Public ReadOnly Property HasActiveDrawing() As Boolean
        Get
            Return mo_HasActiveDrawing
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> Public ReadOnly Property SplitActionText() As String
        Get
            Return mo_SplitActionText
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> Public ReadOnly Property HasSegments() As Boolean
        Get
            Return mo_HasSegments
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> Public ReadOnly Property IsSegment() As Boolean
        Get
            Return mo_IsSegment
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> Public ReadOnly Property ParentChildType() As String
        Get
            Return mo_ParentChildType
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> Public Property NameEx() As String
        Get
            Return mo_Name
        End Get
        Set(ByVal Value As String)
            mo_Name = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> Public Property NoteEx() As String
        Get
            Return mo_Note
        End Get
        Set(ByVal Value As String)
            mo_Note = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> Public Property MoveableEx() As Boolean
        Get
            Return mo_Moveable
        End Get
        Set(ByVal Value As Boolean)
            mo_Moveable = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> Public Property ShowLabelsEx() As String
        Get
            Return mo_ShowLabels
        End Get
        Set(ByVal Value As String)
            mo_ShowLabels = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> Public ReadOnly Property TreeImageEx() As Image
        Get
            Return mo_TreeImage
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> Public ReadOnly Property VisibleEx() As Boolean
        Get
            Return mo_Visible
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> Public ReadOnly Property DetectableEx() As Boolean
        Get
            Return mo_Detectable
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> Public ReadOnly Property ProfileLineWidthEx() As Integer
        Get
            Return mo_ProfileLineWidth
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> Public ReadOnly Property ProfileLineColorEx() As Color
        Get
            Return mo_ProfileLineColor
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> Public ReadOnly Property ProfileDmtInterpolationEx() As Boolean
        Get
            Return mo_ProfileDmtInterpolation
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> Public ReadOnly Property ProfileFillColorEx() As Color
        Get
            Return mo_ProfileFillColor
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> Public ReadOnly Property ProfileFillTransparencyEx() As Integer
        Get
            Return mo_ProfileFillTransparency
        End Get
    End Property

    ''' <summary>
    ''' Sum of each segment's TotalDistance and the TotalDistance of this object's last point, which
    ''' AfterEdit sets to the cumulative path length; segments of 1200 and 800 plus own points
    ''' ending at 0 give 2000. The value is only as current as the last AfterEdit, and after Dispose
    ''' both lists are Nothing and it returns 0.
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    Public ReadOnly Property TotalDistance() As Double
        Get
            TotalDistance = 0

            If Not Segments Is Nothing Then
                For Each Seg As cSegment In Segments
                    TotalDistance += Seg.TotalDistance
                Next
            End If

            If Not Points Is Nothing Then
                If Points.Count > 0 Then
                    Dim Point As cPoint = CType(Points.Item(Points.Count - 1), cPoint)
                    TotalDistance += Point.TotalDistance
                End If
            End If
        End Get
    End Property

#End Region

#Region "----------------------------------------------------------------------------------------------------------- Drawing Conversion"

    ''' <summary>
    ''' Writes 15 drawing values in the order DelimitedStringToDrawing reads them by index 0 to 14.
    ''' Booleans become True or False text, colors go through goPublic.ColorToRgbString, line style
    ''' becomes its numeric dash style, and fill style is "False" for goPublic.NoneValue or its
    ''' numeric hatch style otherwise.
    ''' </summary>
    Public Function DrawingToDelimitedString(ByVal Delimiter As String) As String

        DrawingToDelimitedString = ""
        DrawingToDelimitedString &= mo_Visible.ToString & Delimiter
        DrawingToDelimitedString &= mo_ShowPoints.ToString & Delimiter
        DrawingToDelimitedString &= mo_PointWidth.ToString & Delimiter
        DrawingToDelimitedString &= goPublic.ColorToRgbString(mo_PointColor) & Delimiter
        DrawingToDelimitedString &= mo_PointTransparency.ToString & Delimiter
        DrawingToDelimitedString &= mo_ShowLine.ToString & Delimiter
        DrawingToDelimitedString &= mo_LineWidth.ToString & Delimiter
        DrawingToDelimitedString &= goPublic.ColorToRgbString(mo_LineColor) & Delimiter
        DrawingToDelimitedString &= mo_LineTransparency.ToString & Delimiter
        DrawingToDelimitedString &= Val(goPublic.StringToDashStyle(mo_LineStyle)).ToString & Delimiter
        DrawingToDelimitedString &= mo_LineCapSize.ToString & Delimiter
        DrawingToDelimitedString &= goPublic.ColorToRgbString(mo_FillColor) & Delimiter
        DrawingToDelimitedString &= mo_FillTransparency.ToString & Delimiter
        ' IIf evaluates both branches, so StringToHatchStyle is called even when the fill style is
        ' goPublic.NoneValue.
        DrawingToDelimitedString = DrawingToDelimitedString + IIf(mo_FillStyle = goPublic.NoneValue, "False", Val(goPublic.StringToHatchStyle(mo_FillStyle)).ToString) + Delimiter
        DrawingToDelimitedString &= goPublic.ColorToRgbString(mo_FillStyleColor)

    End Function

    ''' <summary>
    ''' Reads the 15-value form; an empty string or a count other than 15 returns without touching
    ''' any field and without ValidateProperties. Delimiters match case-insensitively, and a
    ''' delimiter that also occurs inside a value changes the count, so the whole string is ignored.
    ''' </summary>
    Public Sub DelimitedStringToDrawing(ByVal Value As String, ByVal Delimiter As String)

        If Value = "" Then Exit Sub

        Try
            Dim Properties As String() = Split(Value, Delimiter, , CompareMethod.Text)
            If Not Properties.Length = 15 Then Exit Sub

            mo_Visible = goPublic.ConvertToBoolean(Properties(0), True)
            mo_ShowPoints = goPublic.ConvertToBoolean(Properties(1), True)
            ' Val takes the leading number and gives 0 for non-numeric text; ValidateProperties
            ' then raises widths of 0 to 1, so a width of "abc" ends as 1.
            mo_PointWidth = CInt(Val(Properties(2)))
            mo_PointColor = goPublic.RgbStringToColor(Properties(3))
            mo_PointTransparency = CInt(Val(Properties(4)))
            mo_ShowLine = goPublic.ConvertToBoolean(Properties(5), True)
            mo_LineWidth = CInt(Val(Properties(6)))
            mo_LineColor = goPublic.RgbStringToColor(Properties(7))
            mo_LineTransparency = CInt(Val(Properties(8)))
            mo_LineStyle = goPublic.DashStyleToString(CInt(Val(Properties(9))))
            mo_LineCapSize = CInt(Val(Properties(10)))
            mo_FillColor = goPublic.RgbStringToColor(Properties(11))
            mo_FillTransparency = CInt(Val(Properties(12)))
            ' "False" restores goPublic.NoneValue and any other value is read as a hatch style
            ' number; both IIf branches run, so HatchStyleToString(0) is also called for "False".
            mo_FillStyle = CStr(IIf(Properties(13) = "False", goPublic.NoneValue, goPublic.HatchStyleToString(CInt(Val(Properties(13))))))
            mo_FillStyleColor = goPublic.RgbStringToColor(Properties(14))

        Catch ex As Exception
            ' A conversion failure partway keeps the values assigned before it, and
            ' ValidateProperties still runs afterwards.
            LogError(Script.CurrentSub, Script.CurrentSource, "cMapObject", "DelimitedStringToDrawing", c1, ex.Message, Value & goPublic.mcValueSeparator & Delimiter, False)
        End Try

        ValidateProperties()

    End Sub

    ''' <summary>
    ''' Builds an element named goPublic.mcXmlDrawing carrying the same 15 values and encodings as
    ''' DrawingToDelimitedString, one attribute each. The element is created by xdoc but not
    ''' inserted anywhere; the caller must append it.
    ''' </summary>
    Public Function DrawingToXml(ByVal xdoc As System.Xml.XmlDocument) As System.Xml.XmlNode

        DrawingToXml = xdoc.CreateElement(goPublic.mcXmlDrawing)

        XmlAppendAttribute(xdoc, DrawingToXml, goPublic.mcXmlAttributeVisible, mo_Visible.ToString)
        XmlAppendAttribute(xdoc, DrawingToXml, goPublic.mcXmlAttributeShowPoints, mo_ShowPoints.ToString)
        XmlAppendAttribute(xdoc, DrawingToXml, goPublic.mcXmlAttributePointWidth, mo_PointWidth.ToString)
        XmlAppendAttribute(xdoc, DrawingToXml, goPublic.mcXmlAttributePointColor, goPublic.ColorToRgbString(mo_PointColor))
        XmlAppendAttribute(xdoc, DrawingToXml, goPublic.mcXmlAttributePointTransparency, mo_PointTransparency.ToString)
        XmlAppendAttribute(xdoc, DrawingToXml, goPublic.mcXmlAttributeShowLine, mo_ShowLine.ToString)
        XmlAppendAttribute(xdoc, DrawingToXml, goPublic.mcXmlAttributeLineWidth, mo_LineWidth.ToString)
        XmlAppendAttribute(xdoc, DrawingToXml, goPublic.mcXmlAttributeLineColor, goPublic.ColorToRgbString(mo_LineColor))
        XmlAppendAttribute(xdoc, DrawingToXml, goPublic.mcXmlAttributeLineTransparency, mo_LineTransparency.ToString)
        XmlAppendAttribute(xdoc, DrawingToXml, goPublic.mcXmlAttributeLineStyle, Val(goPublic.StringToDashStyle(mo_LineStyle)).ToString)
        XmlAppendAttribute(xdoc, DrawingToXml, goPublic.mcXmlAttributeLineCapSize, mo_LineCapSize.ToString)
        XmlAppendAttribute(xdoc, DrawingToXml, goPublic.mcXmlAttributeFillColor, goPublic.ColorToRgbString(mo_FillColor))
        XmlAppendAttribute(xdoc, DrawingToXml, goPublic.mcXmlAttributeFillTransparency, mo_FillTransparency.ToString)
        XmlAppendAttribute(xdoc, DrawingToXml, goPublic.mcXmlAttributeFillStyle, CStr(IIf(mo_FillStyle = goPublic.NoneValue, "False", Val(goPublic.StringToHatchStyle(mo_FillStyle)).ToString)))
        XmlAppendAttribute(xdoc, DrawingToXml, goPublic.mcXmlAttributeFillStyleColor, goPublic.ColorToRgbString(mo_FillStyleColor))

    End Function

    ''' <summary>
    ''' Only the first element named goPublic.mcXmlDrawing among the GPX extensions is read; the rest are
    ''' ignored. Missing attributes read as empty, so booleans fall back to True and numbers to 0
    ''' before clamping.
    ''' </summary>
    Public Sub XmlToDrawing(ByVal ext As DravaRex.gpx11.extensionsType)

        ' These early exits come before ValidateProperties, so a missing or empty extension leaves
        ' the style exactly as it was, unclamped.
        If ext Is Nothing Then Exit Sub
        If ext.Any Is Nothing Then Exit Sub
        If ext.Any.Length < 1 Then Exit Sub

        Try

            For Each x As System.Xml.XmlElement In ext.Any

                Select Case x.Name

                    Case goPublic.mcXmlDrawing
                        mo_Visible = goPublic.ConvertToBoolean(XmlAttributeToString(x, goPublic.mcXmlAttributeVisible), True)
                        mo_ShowPoints = goPublic.ConvertToBoolean(XmlAttributeToString(x, goPublic.mcXmlAttributeShowPoints), True)
                        mo_PointWidth = CInt(Val(XmlAttributeToString(x, goPublic.mcXmlAttributePointWidth)))
                        mo_PointColor = goPublic.RgbStringToColor(XmlAttributeToString(x, goPublic.mcXmlAttributePointColor))
                        mo_PointTransparency = CInt(Val(XmlAttributeToString(x, goPublic.mcXmlAttributePointTransparency)))
                        mo_ShowLine = goPublic.ConvertToBoolean(XmlAttributeToString(x, goPublic.mcXmlAttributeShowLine), True)
                        mo_LineWidth = CInt(Val(XmlAttributeToString(x, goPublic.mcXmlAttributeLineWidth)))
                        mo_LineColor = goPublic.RgbStringToColor(XmlAttributeToString(x, goPublic.mcXmlAttributeLineColor))
                        mo_LineTransparency = CInt(Val(XmlAttributeToString(x, goPublic.mcXmlAttributeLineTransparency)))
                        mo_LineStyle = goPublic.DashStyleToString(CInt(Val(XmlAttributeToString(x, goPublic.mcXmlAttributeLineStyle))))
                        mo_LineCapSize = CInt(Val(XmlAttributeToString(x, goPublic.mcXmlAttributeLineCapSize)))
                        mo_FillColor = goPublic.RgbStringToColor(XmlAttributeToString(x, goPublic.mcXmlAttributeFillColor))
                        mo_FillTransparency = CInt(Val(XmlAttributeToString(x, goPublic.mcXmlAttributeFillTransparency)))
                        mo_FillStyle = CStr(IIf(XmlAttributeToString(x, goPublic.mcXmlAttributeFillStyle) = "False", goPublic.NoneValue, goPublic.HatchStyleToString(CInt(Val(XmlAttributeToString(x, goPublic.mcXmlAttributeFillStyle))))))
                        mo_FillStyleColor = goPublic.RgbStringToColor(XmlAttributeToString(x, goPublic.mcXmlAttributeFillStyleColor))
                        Exit For

                End Select

            Next

        Catch ex As Exception
            LogError(Script.CurrentSub, Script.CurrentSource, "cMapObject", "XmlToDrawing", c1, ex.Message, "", False)
        End Try

        ' ValidateProperties runs whenever extensions exist, even if none was a drawing element,
        ' so it can also clamp values already on the object.
        ValidateProperties()

    End Sub

    ''' <summary>
    ''' Same reading as the GPX overload, over the child nodes of root. Each child is cast to
    ''' XmlElement, so a comment or text node before the drawing element throws; the error is
    ''' logged, the style stays as it was, and ValidateProperties still runs.
    ''' </summary>
    Public Sub XmlToDrawing(ByVal root As System.Xml.XmlElement)

        If root Is Nothing Then Exit Sub
        If root.ChildNodes Is Nothing Then Exit Sub
        If root.ChildNodes.Count < 1 Then Exit Sub

        Try

            For Each x As System.Xml.XmlElement In root.ChildNodes

                Select Case x.Name

                    Case goPublic.mcXmlDrawing
                        mo_Visible = goPublic.ConvertToBoolean(XmlAttributeToString(x, goPublic.mcXmlAttributeVisible), True)
                        mo_ShowPoints = goPublic.ConvertToBoolean(XmlAttributeToString(x, goPublic.mcXmlAttributeShowPoints), True)
                        mo_PointWidth = CInt(Val(XmlAttributeToString(x, goPublic.mcXmlAttributePointWidth)))
                        mo_PointColor = goPublic.RgbStringToColor(XmlAttributeToString(x, goPublic.mcXmlAttributePointColor))
                        mo_PointTransparency = CInt(Val(XmlAttributeToString(x, goPublic.mcXmlAttributePointTransparency)))
                        mo_ShowLine = goPublic.ConvertToBoolean(XmlAttributeToString(x, goPublic.mcXmlAttributeShowLine), True)
                        mo_LineWidth = CInt(Val(XmlAttributeToString(x, goPublic.mcXmlAttributeLineWidth)))
                        mo_LineColor = goPublic.RgbStringToColor(XmlAttributeToString(x, goPublic.mcXmlAttributeLineColor))
                        mo_LineTransparency = CInt(Val(XmlAttributeToString(x, goPublic.mcXmlAttributeLineTransparency)))
                        mo_LineStyle = goPublic.DashStyleToString(CInt(Val(XmlAttributeToString(x, goPublic.mcXmlAttributeLineStyle))))
                        mo_LineCapSize = CInt(Val(XmlAttributeToString(x, goPublic.mcXmlAttributeLineCapSize)))
                        mo_FillColor = goPublic.RgbStringToColor(XmlAttributeToString(x, goPublic.mcXmlAttributeFillColor))
                        mo_FillTransparency = CInt(Val(XmlAttributeToString(x, goPublic.mcXmlAttributeFillTransparency)))
                        mo_FillStyle = CStr(IIf(XmlAttributeToString(x, goPublic.mcXmlAttributeFillStyle) = "False", goPublic.NoneValue, goPublic.HatchStyleToString(CInt(Val(XmlAttributeToString(x, goPublic.mcXmlAttributeFillStyle))))))
                        mo_FillStyleColor = goPublic.RgbStringToColor(XmlAttributeToString(x, goPublic.mcXmlAttributeFillStyleColor))
                        Exit For

                End Select

            Next

        Catch ex As Exception
            LogError(Script.CurrentSub, Script.CurrentSource, "cMapObject", "XmlToDrawing", c1, ex.Message, "", False)
        End Try

        ValidateProperties()

    End Sub

    ''' <summary>
    ''' Node.Attributes.Append replaces an existing attribute of the same name, so calling this
    ''' twice with one name keeps only the last value; Node must be an element, since Attributes is
    ''' Nothing for most other node types.
    ''' </summary>
    Private Sub XmlAppendAttribute(ByVal Document As System.Xml.XmlDocument, ByVal Node As System.Xml.XmlNode, ByVal Name As String, ByVal Value As String)
        Dim Attribute As System.Xml.XmlAttribute = Document.CreateAttribute(Name)
        Attribute.Value = Value
        Node.Attributes.Append(Attribute)
    End Sub

    ''' <summary>
    ''' A missing attribute or value gives goPublic.mcEmptyString, never Nothing.
    ''' </summary>
    Private Function XmlAttributeToString(ByVal x As System.Xml.XmlElement, ByVal Name As String) As String

        If x.Attributes(Name) Is Nothing Then Return goPublic.mcEmptyString
        If x.Attributes(Name).Value Is Nothing Then Return goPublic.mcEmptyString

        Try
            Return x.Attributes(Name).Value
        Catch ex As Exception
            LogError(Script.CurrentSub, Script.CurrentSource, "cMapObject", "XmlAttributeToString", c1, ex.Message, Name, False)
            Return goPublic.mcEmptyString
        End Try

    End Function

    ''' <summary>
    ''' Clamps the drawing values that the text and XML imports set: point and line width to 1..50,
    ''' the three transparencies to 0..255 and cap size to 1..5, so transparency 300 becomes 255 and
    ''' width 0 becomes 1. Label and profile values are not clamped, and the binary loaders do not
    ''' call this.
    ''' </summary>
    Public Sub ValidateProperties()

        If mo_PointWidth < 1 Then mo_PointWidth = 1
        If mo_PointWidth > 50 Then mo_PointWidth = 50
        If mo_PointTransparency < 0 Then mo_PointTransparency = 0
        If mo_PointTransparency > 255 Then mo_PointTransparency = 255

        If mo_LineWidth < 1 Then mo_LineWidth = 1
        If mo_LineWidth > 50 Then mo_LineWidth = 50
        If mo_LineTransparency < 0 Then mo_LineTransparency = 0
        If mo_LineTransparency > 255 Then mo_LineTransparency = 255
        If mo_LineCapSize < 1 Then mo_LineCapSize = 1
        If mo_LineCapSize > 5 Then mo_LineCapSize = 5

        If mo_FillTransparency < 0 Then mo_FillTransparency = 0
        If mo_FillTransparency > 255 Then mo_FillTransparency = 255

    End Sub

#End Region

End Class
