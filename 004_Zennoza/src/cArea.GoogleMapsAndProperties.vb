' Builds a list of script calls that draws this area on a Google map, and exposes the area's
' settings to a property grid. GetGoogleMapsScripts walks Points once to gather three things: a
' coordinate array, the bounding box and the average of the vertices. It combines them with the
' line and fill colors and transparencies, and ShowInGoogleMaps hands the resulting calls to
' goPublic. Most setters first check mo_Copyright and silently ignore the write when it is
' positive, and some getters report a different value in that case. Width and transparency setters
' clamp their input, and setters that affect the project tree update ProjectNode when one is
' attached.
Imports System
Imports System.Collections
Imports System.ComponentModel
Imports Zennoza.q
Imports Zennoza.Utils


Partial Public Class cArea
    Inherits cMapObject

    ''' <summary>
    ''' Backing store for TileExist; nothing else in this part reads or writes it.
    ''' </summary>
    Private mo_TileExist As Boolean


#Region "Interface"
    ''' <summary>
    ''' Builds the calls in a fixed sequence: the polygon, its south-west and north-east corners,
    ''' then the bound, zoom and center calls. Every double is formatted with InvariantCulture, so
    ''' the decimal separator is always a dot and does not collide with the commas that separate
    ''' arguments.
    ''' </summary>
    Public Overrides Function GetGoogleMapsScripts() As ArrayList

        ' Each extreme starts at the opposite end of the Double range so the first point replaces
        ' it. ny and ye track latitude (south and north), and nx and xe track longitude (west and
        ' east). With no points they keep these start values and are written out unchanged.
        Dim ny As Double = Double.MaxValue
        Dim xe As Double = Double.MinValue
        Dim ye As Double = Double.MinValue
        Dim nx As Double = Double.MaxValue
        ' Despite the names, these sums end up holding the mean latitude and mean longitude of the
        ' vertices, not the center of the bounding box. For points (0,0), (0,2), (2,0) the mean is
        ' (0.667, 0.667), while the box center would be (1, 1).
        Dim xs_sum As Double = 0
        Dim ys_sum As Double = 0

        'calculation of bounds
        Dim points_list As String = "[ "
        For Each Point As cPoint In Points
            ' Each vertex is written as [latitude,longitude] followed by a comma; the trailing
            ' comma is trimmed once the loop ends.
            points_list += "[" + Point.Latitude.ToString(Globalization.CultureInfo.InvariantCulture) + "," + Point.Longitude.ToString(Globalization.CultureInfo.InvariantCulture) + "]" + ","
            ny = Math.Min(Point.Latitude, ny)
            xe = Math.Max(Point.Longitude, xe)
            ye = Math.Max(Point.Latitude, ye)
            nx = Math.Min(Point.Longitude, nx)
            xs_sum += Point.Latitude
            ys_sum += Point.Longitude
        Next
        ' Math.Max(1, …) keeps an empty list from dividing by zero, which leaves the center at 0,0
        ' in that case.
        xs_sum = xs_sum / Math.Max(1, Points.Count)
        ys_sum = ys_sum / Math.Max(1, Points.Count)

        ' Colors are wrapped in single quotes so they arrive as string literals in the script,
        ' e.g. '#FF8000'.
        Dim outline As String = "'" + ColorToHex(mo_LineColor) + "'"

        ' The 0..255 transparency is inverted into an opacity between 1 and 0. Transparency 51
        ' gives (255 - 51) / 255 = 0.8, and transparency 0 gives fully opaque 1. The
        ' LineTransparency setter clamps the field to 0..255, which keeps this result in range.
        Dim line_alpha As Single = CSng((255 - Me.mo_LineTransparency) / 255)

        Dim fill As String = "'" + ColorToHex(mo_FillColor) + "'"

        Dim fill_alpha As Single = CSng((255 - Me.mo_FillTransparency) / 255)

        ' Removes the comma after the final vertex; with no points the result is "[  ]", an empty
        ' array.
        points_list = points_list.TrimEnd(","c) + " ]"

        Dim scripts As ArrayList = New ArrayList


        ' Arguments are positional: id, coordinate array, outline color, line opacity, line width,
        ' fill color, fill opacity. Reordering them here changes what each one means to the
        ' receiving function.
        scripts.Add("AddPoly(" _
                        + mo_UniqueId.ToString + "," _
                        + points_list + "," _
                        + outline + "," _
                        + line_alpha.ToString(Globalization.CultureInfo.InvariantCulture) + "," _
                        + mo_LineWidth.ToString + "," _
                        + fill + "," _
                        + fill_alpha.ToString(Globalization.CultureInfo.InvariantCulture) + ");")

        ' The south-west corner is (min latitude, min longitude) and the north-east corner is (max
        ' latitude, max longitude), both latitude first like the vertices.
        scripts.Add("SouthWest(" + ny.ToString(Globalization.CultureInfo.InvariantCulture) + "," + nx.ToString(Globalization.CultureInfo.InvariantCulture) + ");")
        scripts.Add("NorthEast(" + ye.ToString(Globalization.CultureInfo.InvariantCulture) + "," + xe.ToString(Globalization.CultureInfo.InvariantCulture) + ");")
        scripts.Add("AddBound();")
        scripts.Add("ZoomToBound();")
        ' The center sent here is the vertex mean computed above, placed after ZoomToBound in the
        ' list.
        scripts.Add("SetCenter(" + xs_sum.ToString(Globalization.CultureInfo.InvariantCulture) + "," + ys_sum.ToString(Globalization.CultureInfo.InvariantCulture) + ");")

        Return scripts
    End Function


    ''' <summary>
    ''' Runs the generated scripts through goPublic and returns its result.
    ''' </summary>
    Public Overrides Function ShowInGoogleMaps() As Boolean
        Dim scripts As ArrayList = GetGoogleMapsScripts()
        ' The scripts are regenerated on every call, so the current property values are always
        ' used; the Boolean comes straight from ExecuteGoogleMapsScripts.
        Return goPublic.ExecuteGoogleMapsScripts(scripts)
    End Function

    ''' <summary>
    ''' BitConverter.ToString on a single byte yields two uppercase hex digits, so R=255, G=128, B=0
    ''' becomes "#FF8000". The alpha channel is left out because opacity is passed as a separate
    ''' argument.
    ''' </summary>
    Private Function ColorToHex(ByVal color As System.Drawing.Color) As String
        Return "#" + BitConverter.ToString(New Byte() {color.R}) _
                + BitConverter.ToString(New Byte() {color.G}) _
                + BitConverter.ToString(New Byte() {color.B})
    End Function


#End Region


    <Browsable(False)> _
    Public Property TileExist() As Boolean
        Get
            Return Me.mo_TileExist
        End Get
        Set(ByVal value As Boolean)
            Me.mo_TileExist = value
        End Set
    End Property

    <LocalDisplayName(147, "01.")> _
    <LocalCategory(146, "A.")> _
    <LocalDescription(148)> _
    <LocalDefaultValue(371)> _
    <Browsable(True)> _
        <DesignOnly(False)> _
        <Bindable(False)> _
        <[ReadOnly](False)> _
    Public Property Name() As String
        Get
            ' While mo_Copyright is positive, the name is shown with a leading "@" and the setter
            ' refuses writes. That way the prefix never gets stored in mo_Name through this
            ' property.
            If mo_Copyright > 0 Then Return "@" + mo_Name
            Return mo_Name
        End Get
        Set(ByVal Value As String)
            If mo_Copyright > 0 Then Return
            mo_Name = Value
            ' Keeps the tree node caption in step with the name. The active profile display is
            ' refreshed only when mo_ProfileIndex is not -1.
            If ProjectNode IsNot Nothing Then ProjectNode.Text = Value
            If Not mo_ProfileIndex = -1 Then goPublic.DisplayActiveProfile()
        End Set
    End Property

    <Browsable(True)> _
        <DesignOnly(False)> _
        <Bindable(False)> _
        <[ReadOnly](False)> _
        <LocalDisplayName(149, "02.")> _
        <LocalCategory(146, "A.")> _
        <LocalDescription(150)> _
        <Editor("Zennoza.NoteEditor", GetType(System.Drawing.Design.UITypeEditor))> _
        <DefaultValue("")> _
    Public Property Note() As String
        Get
            Return mo_Note
        End Get
        Set(ByVal Value As String)
            If mo_Copyright > 0 Then Return
            mo_Note = Value
        End Set
    End Property


    <Browsable(True)> _
        <DesignOnly(False)> _
        <Bindable(False)> _
        <[ReadOnly](False)> _
        <LocalDisplayName(159, "03.")> _
        <LocalCategory(146, "A.")> _
        <LocalDescription(160)> _
        <DefaultValue(GetType(Bitmap), "bitmap")> _
        <TypeConverter("Zennoza.ImageExTypeConverter")> _
        <Editor("Zennoza.ImageEditor", GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property TreeImage() As Image
        Get
            Return mo_TreeImage
        End Get
        Set(ByVal Value As Image)
            If mo_Copyright > 0 Then Return
            mo_TreeImage = Value
            ' A non-Nothing image is tagged with goPublic.ImagePropertyTag before being stored;
            ' Nothing is stored without tagging.
            If Not mo_TreeImage Is Nothing Then mo_TreeImage.Tag = goPublic.ImagePropertyTag
            ' The stored bytes are read from goPublic.ImageBytes, not from Value, and are assigned
            ' even when Value is Nothing.
            mo_TreeImageBytes = goPublic.ImageBytes
            ' The tree node receives Value itself, so setting Nothing also passes Nothing to the
            ' node.
            If ProjectNode IsNot Nothing Then ProjectNode.Image = Value
        End Set
    End Property

    <Browsable(True)> _
        <DesignOnly(False)> _
        <Bindable(False)> _
        <[ReadOnly](False)> _
        <LocalDisplayName(390, "04.")> _
        <LocalCategory(146, "A.")> _
        <LocalDescription(391)> _
        <LocalDefaultValue(392)> _
    Public Property PointDefaultName() As String
        Get
            Return mo_PointDefaultName
        End Get
        Set(ByVal Value As String)
            If mo_Copyright > 0 Then Return
            mo_PointDefaultName = Value
            ' This renames every point and overwrites any individual names. Each counter slot (cPublic.mcParamPointsCount) in the
            ' template becomes the point's 1-based position, formatted with PointNameFormat. With
            ' template "P@" and a format of "000", the third point becomes "P003". A template
            ' without the slot gives all points the same name.
            Dim i As Integer = 0
            For Each scrap As cPoint In Points
                i = i + 1
                scrap.Name = Replace(mo_PointDefaultName, cPublic.mcParamPointsCount, i.ToString(goPublic.Settings.PointNameFormat))
            Next
            ' The explorer is refreshed once, after all points have been renamed, so it shows the
            ' new names.
            frmMain.fExplorer.RefreshContent()
        End Set
    End Property


    <Browsable(True)> _
        <DesignOnly(False)> _
        <Bindable(False)> _
        <[ReadOnly](False)> _
        <LocalDisplayName(152, "05.")> _
        <LocalCategory(151, "B.")> _
        <LocalDescription(153)> _
        <DefaultValue(True)> _
        <TypeConverter(GetType(YesNoTypeConverter))> _
    Public Property Visible() As Boolean
        Get
            Return mo_Visible
        End Get
        Set(ByVal Value As Boolean)
            mo_Visible = Value
            If ProjectNode IsNot Nothing Then
                ' The flag is raised only while the node's Checked state is assigned and lowered
                ' right after. Handlers that read SuppressAfterCheckEvent therefore see this
                ' programmatic change as suppressed.
                goPublic.SuppressAfterCheckEvent = True
                ProjectNode.Checked = Value
                goPublic.SuppressAfterCheckEvent = False
            End If
        End Set
    End Property

    <Browsable(True)> _
        <DesignOnly(False)> _
        <Bindable(False)> _
        <[ReadOnly](False)> _
      <LocalDisplayName(156, "06.")> _
      <LocalCategory(151, "B.")> _
      <LocalDescription(157)> _
      <DefaultValue(True)> _
       <TypeConverter(GetType(YesNoTypeConverter))> _
        Public Property Detectable() As Boolean
        Get
            ' A protected area reports False whatever mo_Detectable holds. The stored value is
            ' left untouched and is reported again once mo_Copyright is no longer positive.
            If mo_Copyright > 0 Then Return False
            Return mo_Detectable
        End Get
        Set(ByVal Value As Boolean)
            If mo_Copyright > 0 Then Return
            mo_Detectable = Value
        End Set
    End Property


    <Browsable(True)> _
        <DesignOnly(False)> _
        <Bindable(False)> _
        <[ReadOnly](False)> _
      <LocalDisplayName(730, "07.")> _
      <LocalCategory(151, "B.")> _
      <LocalDescription(731)> _
      <DefaultValue(True)> _
       <TypeConverter(GetType(YesNoTypeConverter))> _
        Public Property Moveable() As Boolean
        Get
            ' Same rule as Detectable: False is reported while mo_Copyright is positive, and the
            ' stored flag is kept.
            If mo_Copyright > 0 Then Return False
            Return mo_Moveable
        End Get
        Set(ByVal Value As Boolean)
            If mo_Copyright > 0 Then Return
            mo_Moveable = Value
        End Set
    End Property

    <Browsable(True)> _
      <DesignOnly(False)> _
      <Bindable(False)> _
      <[ReadOnly](False)> _
      <LocalDisplayName(191, "08.")> _
      <LocalCategory(151, "B.")> _
      <LocalDescription(192)> _
      <DefaultValue(True)> _
        <TypeConverter(GetType(YesNoTypeConverter))> _
       Public Property ShowPoints() As Boolean
        Get
            Return mo_ShowPoints
        End Get
        Set(ByVal Value As Boolean)
            If mo_Copyright > 0 Then Return
            mo_ShowPoints = Value
        End Set
    End Property


    <Browsable(True)> _
       <DesignOnly(False)> _
       <Bindable(False)> _
       <[ReadOnly](False)> _
     <LocalDisplayName(195, "09.")> _
     <LocalCategory(151, "B.")> _
     <LocalDescription(196)> _
     <DefaultValue(True)> _
       <TypeConverter(GetType(YesNoTypeConverter))> _
    Public Property ShowLine() As Boolean
        Get
            Return mo_ShowLine
        End Get
        Set(ByVal Value As Boolean)
            If mo_Copyright > 0 Then Return
            mo_ShowLine = Value
        End Set
    End Property


    <Browsable(True)> _
      <DesignOnly(False)> _
      <Bindable(False)> _
      <[ReadOnly](False)> _
      <LocalDisplayName(193, "10.")> _
      <LocalCategory(151, "B.")> _
      <LocalDescription(194)> _
      <LocalDefaultValue(1209)> _
      <TypeConverter("Zennoza.ShowLabelsList")> _
    Public Property ShowLabels() As String
        Get
            Return mo_ShowLabels
        End Get
        Set(ByVal Value As String)
            If mo_Copyright > 0 Then Return
            mo_ShowLabels = Value
        End Set
    End Property


    <Browsable(True)> _
        <DesignOnly(False)> _
        <Bindable(False)> _
        <[ReadOnly](False)> _
        <LocalDisplayName(1490, "11.")> _
       <LocalCategory(151, "B.")> _
       <LocalDescription(1491)> _
       <DefaultValue(False)> _
        <TypeConverter(GetType(YesNoTypeConverter))> _
        Public Property DrawNameInCenter() As Boolean
        Get
            Return mo_DrawNameInCenter
        End Get
        Set(ByVal Value As Boolean)
            ' This setter has no mo_Copyright check, so the value can be changed on a protected
            ' area too.
            Me.mo_DrawNameInCenter = Value
        End Set
    End Property


    <Browsable(True)> _
       <DesignOnly(False)> _
       <Bindable(False)> _
       <[ReadOnly](False)> _
      <LocalDisplayName(197, "12.")> _
      <LocalCategory(169, "C.")> _
      <LocalDescription(198)> _
      <DefaultValue(4)> _
        Public Property PointWidth() As Integer
        Get
            Return mo_PointWidth
        End Get
        Set(ByVal Value As Integer)
            If mo_Copyright > 0 Then Return
            mo_PointWidth = Value
            ' Clamped to 1..50: zero or a negative value becomes 1, and 80 becomes 50.
            If mo_PointWidth < 1 Then mo_PointWidth = 1
            If mo_PointWidth > 50 Then mo_PointWidth = 50
        End Set
    End Property


    <Browsable(True)> _
   <DesignOnly(False)> _
   <Bindable(False)> _
   <[ReadOnly](False)> _
  <LocalDisplayName(199, "13.")> _
  <LocalCategory(169, "C.")> _
  <LocalDescription(200)> _
  <DefaultValue(GetType(Color), "White")> _
    Public Property PointColor() As Color
        Get
            Return mo_PointColor
        End Get
        Set(ByVal Value As Color)
            If mo_Copyright > 0 Then Return
            mo_PointColor = Value
        End Set
    End Property


    <Browsable(True)> _
     <DesignOnly(False)> _
     <Bindable(False)> _
     <[ReadOnly](False)> _
    <LocalDisplayName(1016, "14.")> _
    <LocalCategory(169, "C.")> _
    <LocalDescription(1017)> _
    <DefaultValue(0)> _
    Public Property PointTransparency() As Integer
        Get
            Return mo_PointTransparency
        End Get
        Set(ByVal Value As Integer)
            If mo_Copyright > 0 Then Return
            mo_PointTransparency = Value
            ' Clamped to 0..255, the same range the transparency values for line and fill are kept
            ' in.
            If mo_PointTransparency < 0 Then mo_PointTransparency = 0
            If mo_PointTransparency > 255 Then mo_PointTransparency = 255
        End Set
    End Property


    <Browsable(True)> _
        <DesignOnly(False)> _
        <Bindable(False)> _
        <[ReadOnly](False)> _
       <LocalDisplayName(170, "15.")> _
       <LocalCategory(169, "C.")> _
       <LocalDescription(171)> _
      <DefaultValue(4)> _
            Public Property LineWidth() As Integer
        Get
            Return mo_LineWidth
        End Get
        Set(ByVal Value As Integer)
            If mo_Copyright > 0 Then Return
            mo_LineWidth = Value
            ' Same 1..50 clamp as PointWidth; the clamped value goes unchanged into the AddPoly
            ' call.
            If mo_LineWidth < 1 Then mo_LineWidth = 1
            If mo_LineWidth > 50 Then mo_LineWidth = 50
        End Set
    End Property


    <Browsable(True)> _
   <DesignOnly(False)> _
   <Bindable(False)> _
   <[ReadOnly](False)> _
  <LocalDisplayName(172, "16.")> _
  <LocalCategory(169, "C.")> _
  <LocalDescription(173)> _
  <DefaultValue(GetType(Color), "Blue")> _
    Public Property LineColor() As Color
        Get
            Return mo_LineColor
        End Get
        Set(ByVal Value As Color)
            If mo_Copyright > 0 Then Return
            mo_LineColor = Value
        End Set
    End Property


    <Browsable(True)> _
       <DesignOnly(False)> _
       <Bindable(False)> _
       <[ReadOnly](False)> _
      <LocalDisplayName(174, "17.")> _
      <LocalCategory(169, "C.")> _
      <LocalDescription(175)> _
     <DefaultValue(0)> _
        Public Property LineTransparency() As Integer
        Get
            Return mo_LineTransparency
        End Get
        Set(ByVal Value As Integer)
            If mo_Copyright > 0 Then Return
            mo_LineTransparency = Value
            ' Clamped to 0..255 so the line opacity computed in GetGoogleMapsScripts stays between
            ' 0 and 1. A value of 300 becomes 255, which gives opacity 0.
            If mo_LineTransparency < 0 Then mo_LineTransparency = 0
            If mo_LineTransparency > 255 Then mo_LineTransparency = 255
        End Set
    End Property


    <Browsable(True)> _
     <DesignOnly(False)> _
     <Bindable(False)> _
     <[ReadOnly](False)> _
    <LocalDisplayName(176, "18.")> _
    <LocalCategory(169, "C.")> _
    <LocalDescription(177)> _
    <LocalDefaultValue(178)> _
    <TypeConverter("Zennoza.LineStyleList")> _
        Public Property LineStyle() As String
        Get
            Return mo_LineStyle
        End Get
        Set(ByVal Value As String)
            If mo_Copyright > 0 Then Return
            mo_LineStyle = Value
        End Set
    End Property


    <Browsable(True)> _
        <DesignOnly(False)> _
        <Bindable(False)> _
        <[ReadOnly](False)> _
       <LocalDisplayName(467, "19.")> _
       <LocalCategory(169, "C.")> _
       <LocalDescription(468)> _
       <DefaultValue(GetType(Color), "White")> _
    Public Property FillColor() As Color
        Get
            Return mo_FillColor
        End Get
        Set(ByVal Value As Color)
            If mo_Copyright > 0 Then Return
            mo_FillColor = Value
        End Set
    End Property

    <Browsable(True)> _
     <DesignOnly(False)> _
     <Bindable(False)> _
     <[ReadOnly](False)> _
    <LocalDisplayName(469, "20.")> _
    <LocalCategory(169, "C.")> _
    <LocalDescription(470)> _
   <DefaultValue(0)> _
    Public Property FillTransparency() As Integer
        Get
            Return mo_FillTransparency
        End Get
        Set(ByVal Value As Integer)
            If mo_Copyright > 0 Then Return
            mo_FillTransparency = Value
            ' Same clamp as LineTransparency; this value feeds the fill opacity in the AddPoly
            ' call.
            If mo_FillTransparency < 0 Then mo_FillTransparency = 0
            If mo_FillTransparency > 255 Then mo_FillTransparency = 255
        End Set
    End Property


    <Browsable(True)> _
        <DesignOnly(False)> _
        <Bindable(False)> _
        <[ReadOnly](False)> _
       <LocalDisplayName(471, "21.")> _
       <LocalCategory(169, "C.")> _
       <LocalDescription(472)> _
       <LocalDefaultValue(459)> _
       <TypeConverter("Zennoza.FillStyleList")> _
    Public Property FillStyle() As String
        Get
            Return mo_FillStyle
        End Get
        Set(ByVal Value As String)
            If mo_Copyright > 0 Then Return
            mo_FillStyle = Value
        End Set
    End Property


    <Browsable(True)> _
        <DesignOnly(False)> _
        <Bindable(False)> _
        <[ReadOnly](False)> _
       <LocalDisplayName(473, "22.")> _
    <LocalCategory(169, "C.")> _
    <LocalDescription(474)> _
    <DefaultValue(GetType(Color), "Black")> _
    Public Property FillStyleColor() As Color
        Get
            Return mo_FillStyleColor
        End Get
        Set(ByVal Value As Color)
            If mo_Copyright > 0 Then Return
            mo_FillStyleColor = Value
        End Set
    End Property


    <Browsable(True)> _
        <DesignOnly(False)> _
        <Bindable(False)> _
        <[ReadOnly](False)> _
        <LocalDisplayName(351, "23.")> _
        <LocalCategory(344, "D.")> _
        <LocalDescription(352)> _
        <DefaultValue(GetType(Font), "Tahoma")> _
      <TypeConverter("Zennoza.FontExTypeConverter")> _
    Public Property LabelFont() As Font
        Get
            Return mo_LabelFont
        End Get
        Set(ByVal Value As Font)
            If mo_Copyright > 0 Then Return
            mo_LabelFont = Value
        End Set
    End Property


    <Browsable(True)> _
        <DesignOnly(False)> _
        <Bindable(False)> _
        <[ReadOnly](False)> _
       <LocalDisplayName(345, "24.")> _
       <LocalCategory(344, "D.")> _
       <LocalDescription(346)> _
       <DefaultValue(GetType(Color), "Black")> _
    Public Property LabelForeColor() As Color
        Get
            Return mo_LabelForeColor
        End Get
        Set(ByVal Value As Color)
            If mo_Copyright > 0 Then Return
            mo_LabelForeColor = Value
        End Set
    End Property


    <Browsable(True)> _
        <DesignOnly(False)> _
        <Bindable(False)> _
        <[ReadOnly](False)> _
       <LocalDisplayName(347, "25.")> _
       <LocalCategory(344, "D.")> _
       <LocalDescription(348)> _
          <DefaultValue(GetType(Color), "White")> _
    Public Property LabelBackColor() As Color
        Get
            Return mo_LabelBackColor
        End Get
        Set(ByVal Value As Color)
            If mo_Copyright > 0 Then Return
            mo_LabelBackColor = Value
        End Set
    End Property


    <Browsable(True)> _
        <DesignOnly(False)> _
        <Bindable(False)> _
        <[ReadOnly](False)> _
       <LocalDisplayName(349, "26.")> _
       <LocalCategory(344, "D.")> _
       <LocalDescription(350)> _
       <DefaultValue(GetType(Color), "Black")> _
    Public Property LabelBorderColor() As Color
        Get
            Return mo_LabelBorderColor
        End Get
        Set(ByVal Value As Color)
            If mo_Copyright > 0 Then Return
            mo_LabelBorderColor = Value
        End Set
    End Property


    <Browsable(True)> _
        <DesignOnly(False)> _
        <Bindable(False)> _
        <[ReadOnly](False)> _
        <LocalDisplayName(357, "27.")> _
       <LocalCategory(344, "D.")> _
       <LocalDescription(358)> _
       <DefaultValue(0)> _
    Public Property LabelBackColorTransparency() As Integer
        Get
            Return mo_LabelBackColorTransparency
        End Get
        Set(ByVal Value As Integer)
            If mo_Copyright > 0 Then Return
            mo_LabelBackColorTransparency = Value
            ' Clamped to 0..255 like the other transparency values.
            If mo_LabelBackColorTransparency < 0 Then mo_LabelBackColorTransparency = 0
            If mo_LabelBackColorTransparency > 255 Then mo_LabelBackColorTransparency = 255
        End Set
    End Property


    <Browsable(True)> _
        <DesignOnly(False)> _
        <Bindable(False)> _
        <[ReadOnly](False)> _
       <LocalDisplayName(353, "28")> _
       <LocalCategory(344, "D.")> _
       <LocalDescription(354)> _
       <DefaultValue(5)> _
    Public Property LabelPositionX() As Integer
        Get
            Return mo_LabelPositionX
        End Get
        Set(ByVal Value As Integer)
            If mo_Copyright > 0 Then Return
            ' Label offsets are stored without clamping, and negative values are allowed, as the Y
            ' default of -20 shows.
            mo_LabelPositionX = Value
        End Set
    End Property


    <Browsable(True)> _
        <DesignOnly(False)> _
        <Bindable(False)> _
        <[ReadOnly](False)> _
       <LocalDisplayName(355, "29.")> _
       <LocalCategory(344, "D.")> _
       <LocalDescription(356)> _
       <DefaultValue(-20)> _
    Public Property LabelPositionY() As Integer
        Get
            Return mo_LabelPositionY
        End Get
        Set(ByVal Value As Integer)
            If mo_Copyright > 0 Then Return
            mo_LabelPositionY = Value
        End Set
    End Property



    <Browsable(True)> _
        <DesignOnly(False)> _
        <Bindable(False)> _
        <[ReadOnly](True)> _
        <LocalDisplayName(1463, "30.")> _
        <LocalCategory(273, "E.")> _
        <LocalDescription(1464)> _
    Public ReadOnly Property PointsCount() As Integer
        Get
            ' Read-only in the grid; reports the current number of entries in Points on every
            ' read.
            Return Points.Count
        End Get
    End Property


    <Browsable(True)> _
        <DesignOnly(False)> _
        <Bindable(False)> _
        <[ReadOnly](True)> _
        <LocalDisplayName(1467, "31.")> _
        <LocalCategory(273, "E.")> _
        <LocalDescription(1468)> _
    Public ReadOnly Property TotalAirDistance() As String
        Get
            ' With Points missing or holding fewer than two points, the result is an empty string
            ' rather than zero, so the grid shows a blank.
            If Points Is Nothing Then Return ""
            If Points.Count < 2 Then Return ""
            Dim pt1, pt2 As cPoint
            pt1 = Points(0)
            pt2 = Points(Points.Count - 1)
            ' Distance of the closing segment from the last point back to the first;
            ' CalculateDistanceWgs takes longitude before latitude for each point.
            Dim seg_length As Double = goPublic.CalculateDistanceWgs(pt2.Longitude, pt2.Latitude, pt1.Longitude, pt1.Latitude)
            ' The result is the last point's TotalDistance plus this closing segment. If
            ' TotalDistance is 300 and the segment is 100, then 400 is formatted in the unit
            ' selected by DisplayDistanceId. Both values are added directly, so they must share a
            ' unit.
            Dim total_length As Double = pt2.TotalDistance + seg_length
            Return goPublic.ConvertDistanceToString(total_length, goPublic.Settings.DisplayDistanceId)
        End Get
    End Property

    <Browsable(True)> _
        <DesignOnly(False)> _
        <Bindable(False)> _
        <[ReadOnly](True)> _
        <LocalDisplayName(1473, "32.")> _
        <LocalCategory(273, "E.")> _
        <LocalDescription(1474)> _
    Public ReadOnly Property AreaValue() As String
        Get
            ' Recomputed through CalculateArea on every read; no value is cached here.
            Return Me.CalculateArea()
        End Get
    End Property

    Public Overrides Function CreateSegment() As cMapObject
        ' An area produces no segment, so callers receive Nothing from this override.
        Return Nothing
    End Function

    Public Overrides Function MiddleClick(ByVal Point As cPoint) As Boolean
        ' Middle clicks have no effect on an area: the point is ignored and False is returned.
        Return False
    End Function

End Class
