' Turns a segment's list of points into Google Maps JavaScript commands and exposes the segment's
' settings to a property grid through attributed properties. GetGoogleMapsScripts walks Points
' once to build a coordinate array, a bounding box and an average center, and ShowInGoogleMaps
' passes those commands to goPublic to run. Nearly every setter first checks mo_Copyright and
' silently drops the new value when it is above zero; Visible has no such check. Numeric style
' setters store the value and then clamp it to a range. Several setters pass the change on to the
' project tree node, the explorer or the profile view.
Imports Microsoft.VisualBasic

Imports System.Drawing

Imports System.Drawing.Design
Imports System.ComponentModel
Imports System.Web.UI


Partial Public Class cSegment
    Inherits cMapObject


    ''' <summary>
    ''' Builds an ordered list of script strings: the points variable, the sw and ne corners, the
    ''' bounds object, fitBounds and finally setCenter. Because setCenter runs after fitBounds, the
    ''' map keeps the zoom chosen for the box but is centred on the average of the points, not on
    ''' the middle of the box. For example, with longitudes 0, 0 and 10 the middle of the box is 5,
    ''' but the average is 3.33.
    ''' </summary>
    Public Overrides Function GetGoogleMapsScripts() As System.Collections.ArrayList

        ' Minimums start at MaxValue and maximums at MinValue so the first point replaces all
        ' four. With no points they keep these extremes, and those values are written into the sw
        ' and ne corners.
        Dim minLat As Double = Double.MaxValue
        Dim minLon As Double
        Dim maxLat As Double
        Dim maxLon As Double = Double.MinValue
        maxLat = Double.MinValue
        minLon = Double.MaxValue
        Dim centerLat As Double = 0
        Dim centerLon As Double = 0

        ' The array text grows by one "{lat: ..., lon: ...}," entry per point, in list order, so
        ' the order of the drawn line follows the Points order.
        Dim pointsScript As String = "["
        For Each p As cPoint In Points
            ' Numbers use InvariantCulture so the decimal separator is always a dot, as JavaScript
            ' requires. Under a culture that uses a comma, 12.5 would become "12,5" and read as
            ' two values inside the script.
            pointsScript &= "{lat: " & p.Latitude.ToString(Globalization.CultureInfo.InvariantCulture) & ", lon: " & p.Longitude.ToString(Globalization.CultureInfo.InvariantCulture) & "},"
            minLat = Math.Min(p.Latitude, minLat)
            maxLon = Math.Max(p.Longitude, maxLon)
            maxLat = Math.Max(p.Latitude, maxLat)
            minLon = Math.Min(p.Longitude, minLon)
            ' These are running sums for the arithmetic mean. For points (10, 20) and (12, 24) the
            ' sums are 22 and 44, which gives a center of (11, 22), while sw is (10, 20) and ne is
            ' (12, 24).
            centerLat += p.Latitude
            centerLon += p.Longitude
        Next
        ' Removes the comma left after the last entry; with no points the result is "[]".
        pointsScript = pointsScript.TrimEnd(","c) & "]"
        ' Math.Max keeps the divisor at 1 or more. An empty list therefore gives a center of 0, 0
        ' instead of the NaN that a Double division of 0 by 0 would produce.
        centerLat /= Math.Max(1, Points.Count)
        centerLon /= Math.Max(1, Points.Count)
        ' The color is wrapped in single quotes so it appears in the script as a JavaScript string
        ' literal, e.g. '#FF0000' for pure red.
        Dim lineColor As String = "'" & ColorToHTML(mo_LineColor) & "'"

        Dim commands As New ArrayList
        ' Each object gets its own array variable named from mo_UniqueId, whereas sw, ne and
        ' bounds use fixed names that every call declares again. The already bracketed points
        ' array is wrapped once more and followed by a style object holding the line color and
        ' mo_LineWidth.
        commands.Add("var l_" & mo_UniqueId.ToString & " = [" & pointsScript & ", {lineColor:" & lineColor & ", linewidth: " & mo_LineWidth.ToString & "}]")
        ' sw takes the smallest latitude and longitude, and ne takes the largest, matching the
        ' south-west and north-east corner order that LatLngBounds takes.
        commands.Add("var sw = new google.maps.LatLng(" & minLat.ToString(Globalization.CultureInfo.InvariantCulture) & ", " & minLon.ToString(Globalization.CultureInfo.InvariantCulture) & ")")
        commands.Add("var ne = new google.maps.LatLng(" & maxLat.ToString(Globalization.CultureInfo.InvariantCulture) & "," & maxLon.ToString(Globalization.CultureInfo.InvariantCulture) & ")")
        commands.Add("var bounds = new google.maps.LatLngBounds(sw, ne)")
        commands.Add("map.fitBounds(bounds)")
        commands.Add("map.setCenter(new google.maps.LatLng(" & centerLat.ToString(Globalization.CultureInfo.InvariantCulture) & "," & centerLon.ToString(Globalization.CultureInfo.InvariantCulture) & "))")
        Return commands

    End Function

    Public Overrides Function ShowInGoogleMaps() As Boolean
        ' Returns whatever goPublic.ExecuteGoogleMapsScripts reports; no error handling is added
        ' around the call here.
        Dim commands As ArrayList = GetGoogleMapsScripts()
        Return goPublic.ExecuteGoogleMapsScripts(commands)
    End Function

    ''' <summary>
    ''' BitConverter.ToString on a single byte yields exactly two uppercase hex digits, so each
    ''' channel is zero-padded: R=255, G=8, B=0 gives "#FF0800". The alpha channel is dropped.
    ''' </summary>
    Private Function ColorToHTML(ByVal col As Color) As String
        Return "#" & BitConverter.ToString(New Byte() {col.R}) & BitConverter.ToString(New Byte() {col.G}) & BitConverter.ToString(New Byte() {col.B})
    End Function


#Region "Properties - GENERAL"

    ' NAME
    <LocalCategory(146, "A."), _
    LocalDisplayName(147, "01."), _
    LocalDescription(148), _
    [ReadOnly](False), _
    Browsable(True), _
    DesignOnly(False), _
    Bindable(False), _
    LocalDefaultValue(533)> _
Public Property Name() As String
        Get
            ' While mo_Copyright is above zero, the getter prefixes "C" to the stored name.
            ' mo_Name itself is not changed, so Name and mo_Name then differ by that prefix.
            If mo_Copyright > 0 Then
                Return "C" & mo_Name
            Else
                Return mo_Name
            End If
        End Get
        Set(ByVal value As String)
            If mo_Copyright > 0 Then
                Exit Property
            End If
            mo_Name = value

            ' ProjectNode can be Nothing. The node text is only kept in step with the name when
            ' the node exists.
            If ProjectNode IsNot Nothing Then
                ProjectNode.Text = value
            End If
            ' Refreshes the active profile display only when mo_ProfileIndex is not -1, so a
            ' renamed segment shows its new name there.
            If mo_ProfileIndex <> -1 Then goPublic.DisplayActiveProfile()
        End Set
    End Property

    ' NOTE
    <LocalCategory(146, "A."), _
    LocalDisplayName(149, "02."), _
    LocalDescription(150), _
    Browsable(True), _
    DesignOnly(False), _
    [ReadOnly](False), _
    Bindable(False), _
    DefaultValue(""), _
    Editor("Zennoza.NoteEditor", GetType(UITypeEditor))> _
    Public Property Note() As String
        Get
            Return mo_Note
        End Get
        Set(ByVal Value As String)
            If mo_Copyright > 0 Then
                Exit Property
            End If
            ' Note is only stored; unlike Name it is not pushed to the tree node or any other
            ' view.
            mo_Note = Value
        End Set
    End Property

    ' TREE IMAGE
    <LocalCategory(146, "A."), _
    LocalDisplayName(159, "03."), _
    LocalDescription(160), _
    Browsable(True), _
    DesignOnly(False), _
    [ReadOnly](False), _
    Bindable(False), _
    DefaultValue(GetType(Bitmap), "bitmap"), _
    TypeConverter("Zennoza.ImageExTypeConverter"), _
    Editor("Zennoza.ImageEditor", GetType(UITypeEditor))> _
    Public Property TreeImage() As Image
        Get
            Return mo_TreeImage
        End Get
        Set(ByVal value As Image)
            If mo_Copyright > 0 Then
                Exit Property
            End If
            mo_TreeImage = value
            ' The tag from goPublic.ImagePropertyTag is set on the image object itself. A Nothing
            ' value skips this step but is still stored and still passed to the tree node.
            If mo_TreeImage IsNot Nothing Then
                mo_TreeImage.Tag = goPublic.ImagePropertyTag
            End If
            ' The stored bytes come from goPublic.ImageBytes, not from the value passed in.
            mo_TreeImageBytes = goPublic.ImageBytes
            If ProjectNode IsNot Nothing Then
                ProjectNode.Image = value
            End If
        End Set
    End Property

    ' POINT DEFAULT NAME
    <LocalCategory(146, "A."), _
    LocalDisplayName(390, "04."), _
    LocalDescription(391), _
    Browsable(True), _
    DesignOnly(False), _
    [ReadOnly](False), _
    Bindable(False), _
    LocalDefaultValue(392)> _
    Public Property PointDefaultName() As String
        Get
            Return mo_PointDefaultName
        End Get
        Set(ByVal value As String)
            If mo_Copyright > 0 Then
                Exit Property
            End If
            mo_PointDefaultName = value
            Dim i As Integer = 0
            ' Every point is renamed from the pattern, numbered from 1 in list order. A pattern
            ' without the counter slot gives all points the same name.
            For Each l_point As cPoint In Points
                i += 1
                ' Each counter slot (cPublic.mcParamPointsCount) in the pattern becomes the index formatted with PointNameFormat. For
                ' example, "P@" with format "000" gives "P001", "P002".
                l_point.Name = Replace(mo_PointDefaultName, cPublic.mcParamPointsCount, i.ToString(goPublic.Settings.PointNameFormat))
            Next
            ' The explorer is refreshed once after the whole loop, not once per renamed point.
            frmMain.fExplorer.RefreshContent()
        End Set

    End Property

    ' PROPERTIES - BOOLEANS
    ' VISIBLE
    <LocalCategory(151, "B."), _
    LocalDisplayName(152, "05."), _
    LocalDescription(153), _
    Browsable(True), _
    DesignOnly(False), _
    [ReadOnly](False), _
    Bindable(False), _
    DefaultValue(True), _
    TypeConverter(GetType(YesNoTypeConverter))> _
    Public Property Visible() As Boolean
        Get
            Return mo_Visible
        End Get
        Set(ByVal value As Boolean)
            mo_Visible = value
            If ProjectNode IsNot Nothing Then
                ' SuppressAfterCheckEvent is True only while the node's Checked state is set. Code
                ' reading that flag during the check change can therefore tell that the change
                ' came from this setter. The flag is set back to False right after.
                goPublic.SuppressAfterCheckEvent = True
                ProjectNode.Checked = value
                goPublic.SuppressAfterCheckEvent = False
            End If
        End Set
    End Property

    ' DETECTABLE
    <LocalCategory(151, "B."), _
    LocalDisplayName(156, "06."), _
    LocalDescription(157), _
    Browsable(True), _
    DesignOnly(False), _
    [ReadOnly](False), _
    Bindable(False), _
    DefaultValue(True), _
    TypeConverter(GetType(YesNoTypeConverter))> _
    Public Property Detectable() As Boolean
        Get
            ' Reports False while mo_Copyright is above zero, whatever mo_Detectable holds. The
            ' setter also refuses changes in that state, so the stored value is kept but hidden.
            If mo_Copyright > 0 Then
                Return False
            Else
                Return mo_Detectable
            End If
        End Get
        Set(ByVal value As Boolean)
            If mo_Copyright > 0 Then
                Exit Property
            End If
            mo_Detectable = value
        End Set
    End Property

    ' MOVEABLE
    <LocalCategory(151, "B."), _
    LocalDisplayName(730, "07."), _
    LocalDescription(731), _
        Browsable(True), _
        DesignOnly(False), _
        [ReadOnly](False), _
        Bindable(False), _
        DefaultValue(True), _
        TypeConverter(GetType(YesNoTypeConverter))> _
        Public Property Moveable() As Boolean
        Get
            If mo_Copyright > 0 Then
                Return False
            Else
                Return mo_Moveable
            End If
        End Get
        Set(ByVal value As Boolean)
            If mo_Copyright > 0 Then
                Exit Property
            End If
            mo_Moveable = value
        End Set
    End Property

    ' SHOW POINTS
    <LocalCategory(151, "B."), _
    LocalDisplayName(191, "08."), _
    LocalDescription(192), _
    Browsable(True), _
    DesignOnly(False), _
    [ReadOnly](False), _
    Bindable(False), _
    DefaultValue(False), _
    TypeConverter(GetType(YesNoTypeConverter))> _
    Public Property ShowPoints() As Boolean
        Get
            Return mo_ShowPoints
        End Get
        Set(ByVal value As Boolean)
            If mo_Copyright > 0 Then
                Exit Property
            End If
            mo_ShowPoints = value
        End Set
    End Property

    ' SHOW LINE
    <LocalCategory(151, "B."), _
    LocalDisplayName(195, "09."), _
    LocalDescription(196), _
     Browsable(True), _
     DesignOnly(False), _
     [ReadOnly](False), _
     Bindable(False), _
    DefaultValue(True), _
    TypeConverter(GetType(YesNoTypeConverter))> _
      Public Property ShowLine() As Boolean
        Get
            Return mo_ShowLine
        End Get
        Set(ByVal value As Boolean)
            If mo_Copyright > 0 Then
                Exit Property
            End If
            mo_ShowLine = value
        End Set
    End Property

    ' SHOW DIRECTION
    <LocalCategory(151, "B."), _
    LocalDisplayName(186, "10."), _
    LocalDescription(187), _
    Browsable(True), _
    DesignOnly(False), _
    [ReadOnly](False), _
    Bindable(False), _
    LocalDefaultValue(188), _
    TypeConverter("Zennoza.DirectionStyleList")> _
      Public Property ShowDirection() As String
        Get
            Return mo_ShowDirection
        End Get
        Set(ByVal value As String)
            If mo_Copyright > 0 Then
                Exit Property
            End If
            ' The string is offered through the DirectionStyleList converter. The setter stores it
            ' as given and does not check it against that list.
            mo_ShowDirection = value
        End Set
    End Property

    ' SHOW CURVE
    <LocalCategory(151, "B."), _
    LocalDisplayName(259, "11."), _
    LocalDescription(260), _
    Browsable(True), _
    DesignOnly(False), _
    [ReadOnly](False), _
    Bindable(False), _
    DefaultValue(False), _
    TypeConverter(GetType(YesNoTypeConverter))> _
      Public Property ShowCurve() As Boolean
        Get
            Return mo_ShowCurve
        End Get
        Set(ByVal value As Boolean)
            If mo_Copyright > 0 Then
                Exit Property
            End If
            mo_ShowCurve = value
        End Set
    End Property


    ' SHOW LABELS
    <LocalCategory(151, "B."), _
    LocalDisplayName(193, "12."), _
    LocalDescription(194), _
    Browsable(True), _
    DesignOnly(False), _
    [ReadOnly](False), _
    Bindable(False), _
    LocalDefaultValue(1209), _
   TypeConverter("Zennoza.ShowLabelsList")> _
      Public Property ShowLabels() As String
        Get
            Return mo_ShowLabels
        End Get
        Set(ByVal value As String)
            If mo_Copyright > 0 Then
                Exit Property
            End If
            ' As with ShowDirection, the text from the ShowLabelsList converter is stored without
            ' checking it.
            mo_ShowLabels = value
        End Set
    End Property

#End Region

#Region "Propertybag - POINTS STYLES"


    ' WIDTH
    <LocalCategory(169, "C."), _
    LocalDisplayName(197, "13."), _
    LocalDescription(198), _
    Browsable(True), _
    DesignOnly(False), _
    [ReadOnly](False), _
    Bindable(False), _
    DefaultValue(4)> _
    Public Property PointWidth() As Integer
        Get
            Return mo_PointWidth
        End Get
        Set(ByVal value As Integer)
            If mo_Copyright > 0 Then
                Exit Property
            End If
            ' The value is stored first and then clamped to 1..50, so 0 becomes 1 and 80 becomes
            ' 50.
            mo_PointWidth = value
            If mo_PointWidth < 1 Then mo_PointWidth = 1
            If mo_PointWidth > 50 Then mo_PointWidth = 50
        End Set
    End Property

    '  POINT COLOR
    <LocalCategory(169, "C."), _
    LocalDisplayName(199, "14."), _
    LocalDescription(200), _
    Browsable(True), _
    DesignOnly(False), _
    [ReadOnly](False), _
    Bindable(False), _
    DefaultValue(GetType(Color), "White")> _
     Public Property PointColor() As Color
        Get
            Return mo_PointColor
        End Get
        Set(ByVal value As Color)
            If mo_Copyright > 0 Then
                Exit Property
            End If
            mo_PointColor = value
        End Set
    End Property

    ' Point Transparency
    <LocalCategory(169, "C."), _
    LocalDisplayName(1016, "15."), _
    LocalDescription(1017), _
    Browsable(True), _
    DesignOnly(False), _
    [ReadOnly](False), _
    Bindable(False), _
    DefaultValue(0)> _
      Public Property PointTransparency() As Integer
        Get
            Return mo_PointTransparency
        End Get
        Set(ByVal value As Integer)
            If mo_Copyright > 0 Then
                Exit Property
            End If
            ' Clamped to 0..255, the range of a color channel: -5 becomes 0 and 300 becomes 255.
            mo_PointTransparency = value
            If mo_PointTransparency < 0 Then mo_PointTransparency = 0
            If mo_PointTransparency > 255 Then mo_PointTransparency = 255
        End Set
    End Property

    '  WIDTH
    <LocalCategory(169, "C."), _
    LocalDisplayName(170, "16."), _
    LocalDescription(171), _
        Browsable(True), _
        DesignOnly(False), _
        [ReadOnly](False), _
        Bindable(False), _
        DefaultValue(4)> _
        Public Property LineWidth() As Integer
        Get
            Return mo_LineWidth
        End Get
        Set(ByVal value As Integer)
            If mo_Copyright > 0 Then
                Exit Property
            End If
            ' LineWidth is also written into the Google Maps style object by GetGoogleMapsScripts,
            ' so this 1..50 clamp also limits the value sent to the script.
            mo_LineWidth = value
            If mo_LineWidth < 1 Then mo_LineWidth = 1
            If mo_LineWidth > 50 Then mo_LineWidth = 50
        End Set
    End Property

    '  LINE COLOR
    <LocalCategory(169, "C."), _
    LocalDisplayName(172, "17."), _
    LocalDescription(173), _
        Browsable(True), _
        DesignOnly(False), _
        [ReadOnly](False), _
        Bindable(False), _
        DefaultValue(GetType(Color), "Red")> _
      Public Property LineColor() As Color
        Get
            Return mo_LineColor
        End Get
        Set(ByVal value As Color)
            If mo_Copyright > 0 Then
                Exit Property
            End If
            ' LineColor feeds ColorToHTML in GetGoogleMapsScripts, which keeps only R, G and B, so
            ' any alpha in this color does not reach the map script.
            mo_LineColor = value
        End Set
    End Property

    ' LINE TRANSPARENCY
    <LocalCategory(169, "C."), _
    LocalDisplayName(174, "18."), _
    LocalDescription(175), _
        Browsable(True), _
        DesignOnly(False), _
        [ReadOnly](False), _
        Bindable(False), _
        DefaultValue(0)> _
    Public Property LineTransparency() As Integer
        Get
            Return mo_LineTransparency
        End Get
        Set(ByVal value As Integer)
            If mo_Copyright > 0 Then
                Exit Property
            End If
            mo_LineTransparency = value
            If mo_LineTransparency < 0 Then mo_LineTransparency = 0
            If mo_LineTransparency > 255 Then mo_LineTransparency = 255
        End Set
    End Property

    '  LINE STYLE
    <LocalCategory(169, "C."), _
    LocalDisplayName(176, "19."), _
    LocalDescription(177), _
        Browsable(True), _
        DesignOnly(False), _
        [ReadOnly](False), _
        Bindable(False), _
        LocalDefaultValue(178), _
        TypeConverter("Zennoza.LineStyleList")> _
  Public Property LineStyle() As String
        Get
            Return mo_LineStyle
        End Get
        Set(ByVal value As String)
            If mo_Copyright > 0 Then
                Exit Property
            End If
            ' The line style is stored as plain text chosen through the LineStyleList converter,
            ' with no check here.
            mo_LineStyle = value
        End Set
    End Property

    ' LINE CAP SIZE
    <LocalCategory(169, "C."), _
    LocalDisplayName(1726, "20."), _
    LocalDescription(1727), _
    Browsable(True), _
    DesignOnly(False), _
    [ReadOnly](False), _
    Bindable(False), _
    DefaultValue(3)> _
    Public Property LineCapSize() As Integer
        Get
            Return mo_LineCapSize
        End Get
        Set(ByVal value As Integer)
            If mo_Copyright > 0 Then
                Exit Property
            End If
            ' Clamped to 1..5: 0 becomes 1 and 9 becomes 5.
            mo_LineCapSize = value
            If mo_LineCapSize < 1 Then mo_LineCapSize = 1
            If mo_LineCapSize > 5 Then mo_LineCapSize = 5
        End Set
    End Property

#End Region

#Region "Propertybag - LABEL STYLES"

    ' FONT
    <LocalCategory(344, "D."), _
    LocalDisplayName(351, "21."), _
    LocalDescription(352), _
        Browsable(True), _
        DesignOnly(False), _
        [ReadOnly](False), _
        Bindable(False), _
        DefaultValue(GetType(Font), "Tahoma"), _
        TypeConverter("Zennoza.FontExTypeConverter")> _
  Public Property LabelFont() As Font
        Get
            Return mo_LabelFont
        End Get
        Set(ByVal value As Font)
            If mo_Copyright > 0 Then
                Exit Property
            End If
            ' The font is stored as given; no Nothing check is made in this setter.
            mo_LabelFont = value
        End Set
    End Property

    '  LABEL FONT COLOR
    <LocalCategory(344, "D."), _
    LocalDisplayName(345, "22."), _
    LocalDescription(346), _
        Browsable(True), _
        DesignOnly(False), _
        [ReadOnly](False), _
        Bindable(False), _
        DefaultValue(GetType(Color), "Black")> _
  Public Property LabelForeColor() As Color
        Get
            Return mo_LabelForeColor
        End Get
        Set(ByVal value As Color)
            If mo_Copyright > 0 Then
                Exit Property
            End If
            mo_LabelForeColor = value
        End Set
    End Property

    '  LABEL BACK COLOR
    <LocalCategory(344, "D."), _
    LocalDisplayName(347, "23."), _
    LocalDescription(348), _
    Browsable(True), _
    DesignOnly(False), _
    [ReadOnly](False), _
    Bindable(False), _
    DefaultValue(GetType(Color), "White")> _
                                  Public Property LabelBackColor() As Color
        Get
            Return mo_LabelBackColor
        End Get
        Set(ByVal value As Color)
            If mo_Copyright > 0 Then
                Exit Property
            End If
            mo_LabelBackColor = value
        End Set
    End Property

    '  LABEL BORDER COLOR
    <LocalCategory(344, "D."), _
    LocalDisplayName(349, "24."), _
    LocalDescription(350), _
        Browsable(True), _
        DesignOnly(False), _
        [ReadOnly](False), _
        Bindable(False), _
        DefaultValue(GetType(Color), "Black")> _
      Public Property LabelBorderColor() As Color
        Get
            Return mo_LabelBorderColor
        End Get
        Set(ByVal value As Color)
            If mo_Copyright > 0 Then
                Exit Property
            End If
            mo_LabelBorderColor = value
        End Set
    End Property

    'LabelBackColorTransparency
    <LocalCategory(344, "D."), _
        LocalDisplayName(357, "25."), _
    LocalDescription(358), _
     Browsable(True), _
     DesignOnly(False), _
     [ReadOnly](False), _
     Bindable(False), _
     DefaultValue(0)> _
    Public Property LabelBackColorTransparency() As Integer
        Get
            Return mo_LabelBackColorTransparency
        End Get
        Set(ByVal value As Integer)
            If mo_Copyright > 0 Then
                Exit Property
            End If
            ' Clamped to 0..255, like the other transparency values.
            mo_LabelBackColorTransparency = value
            If mo_LabelBackColorTransparency < 0 Then mo_LabelBackColorTransparency = 0
            If mo_LabelBackColorTransparency > 255 Then mo_LabelBackColorTransparency = 255
        End Set
    End Property

    '  LABEL POSITION X
    <LocalCategory(344, "D."), _
     LocalDisplayName(353, "26."), _
    LocalDescription(354), _
     Browsable(True), _
     DesignOnly(False), _
     [ReadOnly](False), _
     Bindable(False), _
     DefaultValue(5)> _
      Public Property LabelPositionX() As Integer
        Get
            Return mo_LabelPositionX
        End Get
        Set(ByVal value As Integer)
            If mo_Copyright > 0 Then
                Exit Property
            End If
            ' The label offsets are stored without clamping, so negative values such as the
            ' default of -20 for Y are allowed.
            mo_LabelPositionX = value
        End Set
    End Property

    '  LABEL POSITION Y
    <LocalCategory(344, "D."), _
     LocalDisplayName(355, "27."), _
    LocalDescription(356), _
     Browsable(True), _
     DesignOnly(False), _
     [ReadOnly](False), _
     Bindable(False), _
     DefaultValue(-20)> _
      Public Property LabelPositionY() As Integer
        Get
            Return mo_LabelPositionY
        End Get
        Set(ByVal value As Integer)
            If mo_Copyright > 0 Then
                Exit Property
            End If
            mo_LabelPositionY = value
        End Set
    End Property

#End Region

#Region "Propertybag - PROFILE STYLES"

    ' DMT INTERPOLATION
    <LocalCategory(824, "E."), _
    LocalDisplayName(827, "28."), _
    LocalDescription(828), _
    Browsable(True), _
    DesignOnly(False), _
    [ReadOnly](False), _
    Bindable(False), _
    DefaultValue(True), _
    TypeConverter(GetType(YesNoTypeConverter))> _
    Public Property ProfileDmtInterpolation() As Boolean
        Get
            Return mo_ProfileDmtInterpolation
        End Get
        Set(ByVal value As Boolean)
            If mo_Copyright > 0 Then
                Exit Property
            End If
            ' Unlike the other profile setters, this one passes True as the second argument to
            ' RedrawProfile; the style setters below pass False.
            mo_ProfileDmtInterpolation = value
            If mo_ProfileIndex <> -1 Then
                goPublic.RedrawProfile(ProfileIndex, True)
            End If
        End Set
    End Property

    '  WIDTH
    <LocalCategory(824, "E."), _
     LocalDisplayName(829, "29."), _
    LocalDescription(830), _
    Browsable(True), _
    DesignOnly(False), _
    [ReadOnly](False), _
        Bindable(False), _
        DefaultValue(1)> _
        Public Property ProfileLineWidth() As Integer
        Get
            Return mo_ProfileLineWidth
        End Get
        Set(ByVal value As Integer)
            If mo_Copyright > 0 Then
                Exit Property
            End If
            ' The redraw runs after the value is clamped to 1..50, so the profile is drawn with
            ' the final value. It is skipped when mo_ProfileIndex is -1.
            mo_ProfileLineWidth = value
            If mo_ProfileLineWidth < 1 Then mo_ProfileLineWidth = 1
            If mo_ProfileLineWidth > 50 Then mo_ProfileLineWidth = 50
            If mo_ProfileIndex <> -1 Then
                goPublic.RedrawProfile(ProfileIndex, False)
            End If
        End Set
    End Property

    '  PROFILE LINE COLOR
    <LocalCategory(824, "E."), _
    LocalDisplayName(831, "30."), _
     LocalDescription(832), _
     Browsable(True), _
     DesignOnly(False), _
     [ReadOnly](False), _
     Bindable(False), _
     DefaultValue(GetType(Color), "Black")> _
     Public Property ProfileLineColor() As Color
        Get
            Return mo_ProfileLineColor
        End Get
        Set(ByVal value As Color)
            If mo_Copyright > 0 Then
                Exit Property
            End If
            ' Stores the color, then redraws the profile with False only when mo_ProfileIndex is
            ' not -1.
            mo_ProfileLineColor = value
            If mo_ProfileIndex <> -1 Then
                goPublic.RedrawProfile(ProfileIndex, False)
            End If
        End Set
    End Property

    '  FILL COLOR
    <LocalCategory(824, "E."), _
    LocalDisplayName(835, "31."), _
     LocalDescription(836), _
        Browsable(True), _
        DesignOnly(False), _
        [ReadOnly](False), _
        Bindable(False), _
        DefaultValue(GetType(Color), "Blue")> _
      Public Property ProfileFillColor() As Color
        Get
            Return mo_ProfileFillColor
        End Get
        Set(ByVal value As Color)
            If mo_Copyright > 0 Then
                Exit Property
            End If
            mo_ProfileFillColor = value
            If mo_ProfileIndex <> -1 Then
                goPublic.RedrawProfile(ProfileIndex, False)
            End If
        End Set
    End Property

    ' FILL TRANSPARENCY
    <LocalCategory(824, "E."), _
    LocalDisplayName(837, "32."), _
    LocalDescription(838), _
        Browsable(True), _
        DesignOnly(False), _
        [ReadOnly](False), _
        Bindable(False), _
        DefaultValue(0)> _
      Public Property ProfileFillTransparency() As Integer
        Get
            Return mo_ProfileFillTransparency
        End Get
        Set(ByVal value As Integer)
            If mo_Copyright > 0 Then
                Exit Property
            End If
            ' The value is clamped to 0..255 first, then the profile is redrawn only when
            ' mo_ProfileIndex is not -1.
            mo_ProfileFillTransparency = value
            If mo_ProfileFillTransparency < 0 Then mo_ProfileFillTransparency = 0
            If mo_ProfileFillTransparency > 255 Then mo_ProfileFillTransparency = 255
            If mo_ProfileIndex <> -1 Then
                goPublic.RedrawProfile(ProfileIndex, False)
            End If
        End Set
    End Property

#End Region


#Region "Properties - STATISTIC"

    ' POINTS COUNT
    <LocalCategory(273, "F."), _
    LocalDisplayName(1463, "33."), _
    LocalDescription(1464), _
    Browsable(True), _
    DesignOnly(False), _
    [ReadOnly](True), _
    Bindable(False)> _
    Public ReadOnly Property PointsCount() As Integer
        Get
            ' Reads the live Points list on every call. Unlike TotalAirDistance, it does not check
            ' Points for Nothing.
            Return Points.Count
        End Get
    End Property


    ' TOTAL AIR DISTANCE
    <LocalCategory(273, "F."), _
    LocalDisplayName(1465, "34."), _
    LocalDescription(1466), _
    Browsable(True), _
    DesignOnly(False), _
    [ReadOnly](True), _
    Bindable(False)> _
    Public ReadOnly Property TotalAirDistance() As String
        Get
            ' Returns an empty string when there is no list or when it is empty. Otherwise the
            ' total shown is the DisplayTotalDistance carried by the final point, so it is only as
            ' current as that point's value.
            If Points Is Nothing Then Return ""
            If Points.Count < 1 Then Return ""
            Dim lastPoint As cPoint = Points(Points.Count - 1)
            Return lastPoint.DisplayTotalDistance
        End Get
    End Property

#End Region

    ''' <summary>
    ''' A segment returns Nothing from CreateSegment, so any caller using it on a cSegment gets no
    ''' new object and must handle Nothing.
    ''' </summary>
    Public Overrides Function CreateSegment() As cMapObject
        Return Nothing
    End Function


End Class
