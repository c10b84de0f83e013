' Turns a route's points, line width and line colour into script text for two map outputs, and
' exposes the route's editable display settings. PrepareGEScript returns an ordered list of text
' lines. GetGoogleMapsScripts returns a list of script strings, which ShowInGoogleMaps passes to
' ExecuteGoogleMapsScripts. Both builders read the shared Points list and the mo_LineWidth and
' mo_LineColor fields that the LineWidth and LineColor setters maintain. Every setter except
' Visible returns without change while mo_Copyright is above zero, and in that state the Name,
' Detectable and Moveable getters report something other than the stored field.
Imports System.Drawing.Drawing2D
Imports Microsoft.Web.WebView2.Core
Imports Engine3D


Partial Public Class cRoute
    Inherits cMapObject

    ''' <summary>
    ''' Builds the output as a list of separate text lines, and the order of the Add calls is the
    ''' order of the lines. Fixed header lines come first, then one line per point, then closing
    ''' lines that carry the line width and colour. Fixed text comes from StringDecoder.Decode, and
    ''' only the numbers and colour are taken from the route.
    ''' </summary>
    Public Overrides Function PrepareGEScript() As System.Collections.ArrayList
        Dim sList As New ArrayList
        sList.Add(StringDecoder.Decode(1467518095 Xor 1467533667))
        sList.Add(StringDecoder.Decode(-524465759 Xor -524480525))
        sList.Add(StringDecoder.Decode(-1613261981 Xor -1613244981))
        ' mo_ProfileDmtInterpolation chooses the header and the point format together: one extra
        ' header line and two-coordinate points when set, or two extra header lines and
        ' three-coordinate points when clear. The header and the point lines must therefore be
        ' changed as a pair.
        If mo_ProfileDmtInterpolation Then
            sList.Add(StringDecoder.Decode((-1891951026 >> 2) Xor -473005929))
        Else
            sList.Add(StringDecoder.Decode(838990043 Xor 838975389))
            sList.Add(StringDecoder.Decode(-324537837 Xor -324553321))
        End If

        ' Points are written in list order with no filtering, so an empty Points list gives only
        ' the header and closing lines.
        For Each p As cPoint In Points
            If mo_ProfileDmtInterpolation Then
                ' Latitude is formatted with the current culture and its DecimalSeparator is then
                ' replaced, so the written number does not depend on the user's regional settings.
                ' For example, under a culture whose separator is a comma, 48.5 is first rendered
                ' as "48,5" before the comma is substituted.
                sList.Add(StringDecoder.Decode(-2080093026 Xor -2080109708) & p.Latitude.ToString.Replace(DecimalSeparator, StringDecoder.Decode((1747482806 << 1) Xor -799998472)) & StringDecoder.Decode((Not -845135527) Xor 845129272) & p.Longitude.ToString.Replace(DecimalSeparator, StringDecoder.Decode(-2080093026 Xor -2080096246)) & StringDecoder.Decode(663366492 Xor 663380766))
            Else
                ' Without interpolation the altitude is written as well, and it goes through the
                ' same separator replacement as latitude and longitude.
                sList.Add(StringDecoder.Decode((Not -899029922) Xor 899046475) & p.Latitude.ToString.Replace(DecimalSeparator, StringDecoder.Decode(1467518095 Xor 1467514907)) & StringDecoder.Decode((-1914604905 << 1) Xor 465763760) & p.Longitude.ToString.Replace(DecimalSeparator, StringDecoder.Decode(742169340 Xor 742168168)) & StringDecoder.Decode(1215531268 Xor 1215533466) & p.Altitude.ToString.Replace(DecimalSeparator, StringDecoder.Decode(1467518095 Xor 1467514907)) & StringDecoder.Decode((-1914604905 << 1) Xor 465754622))
            End If
        Next
        ' These closing lines must follow the point loop, because every coordinate line has to
        ' come before the style lines.
        sList.Add(StringDecoder.Decode(663366492 Xor 663380748))
        sList.Add(StringDecoder.Decode(1069552775 Xor 876777661 Xor 193121410))
        sList.Add(StringDecoder.Decode((Not 1030269934) Xor -1030283969))
        ' mo_LineWidth is written as a plain integer. The LineWidth setter keeps every value it
        ' stores between 1 and 50.
        sList.Add(StringDecoder.Decode((356697411 + 724045407) Xor 1080749828) & mo_LineWidth.ToString & StringDecoder.Decode((151706373 << 2) Xor 606818500))
        ' ColorToGEScriptFormat receives the line transparency along with the colour, so this
        ' output reflects LineTransparency, which the setter keeps within 0 to 255.
        sList.Add(StringDecoder.Decode(-730638514 Xor -730633322) & ColorToGEScriptFormat(mo_LineColor, mo_LineTransparency) & StringDecoder.Decode(1467518095 Xor 1467527583))
        Return sList
    End Function

    ''' <summary>
    ''' Builds six script strings. The first draws the route keyed by mo_UniqueId. The next two
    ''' carry two corner coordinates of the points' extent. Two are fixed. The last carries the mean
    ''' position of all points. A single pass over Points gathers the coordinate text, the extremes
    ''' and the sums at the same time.
    ''' </summary>
    Public Overrides Function GetGoogleMapsScripts() As ArrayList
        ' Each tracker starts at the opposite extreme of what it collects, so the first point
        ' replaces it. llMinLat and llMaxLon start at MaxValue and collect minima, while llMinLon
        ' and llMaxLat start at MinValue and collect maxima. With no points they stay at these
        ' sentinels and are written out unchanged.
        Dim llMinLat As Double = Double.MaxValue
        Dim llMinLon As Double = Double.MinValue
        Dim llMaxLat As Double = Double.MinValue
        Dim llMaxLon As Double = Double.MaxValue
        Dim llAverLat As Double = 0
        Dim llAverLon As Double = 0


        ' lsPoints accumulates every point's text, starting from a fixed opening fragment and
        ' ending with a closing fragment added after the loop.
        Dim lsPoints As String = StringDecoder.Decode(-1086938343 Xor -1086939813)
        For Each p As cPoint In Points
            ' InvariantCulture guarantees a dot as the decimal mark in script text.
            ' PrepareGEScript uses separator replacement instead.
            lsPoints &= StringDecoder.Decode(-889216573 Xor -889217141) & p.Latitude.ToString(Globalization.CultureInfo.InvariantCulture) & StringDecoder.Decode((1138681142 << 5) Xor 2078054550) & p.Longitude.ToString(Globalization.CultureInfo.InvariantCulture) & StringDecoder.Decode(1315246930 Xor 1315253558)
            llMinLat = Math.Min(p.Latitude, llMinLat)
            ' By the code, llMinLon ends up holding the largest longitude and llMaxLon the
            ' smallest. For points (10, 30) and (20, 40) the loop yields llMinLat 10, llMinLon 40,
            ' llMaxLat 20 and llMaxLon 30.
            llMinLon = Math.Max(p.Longitude, llMinLon)
            llMaxLat = Math.Max(p.Latitude, llMaxLat)
            llMaxLon = Math.Min(p.Longitude, llMaxLon)
            llAverLat += p.Latitude
            llAverLon += p.Longitude
        Next

        ' Dividing by at least 1 keeps an empty route from producing NaN, so the average stays 0.
        ' With latitudes 10 and 20 the sum is 30 and the average is 30 / 2 = 15.
        llAverLat /= Math.Max(1, Points.Count)
        llAverLon /= Math.Max(1, Points.Count)

        ' TrimEnd strips any commas at the end of the accumulated text before the closing fragment
        ' is appended, so the list does not end with a separator.
        lsPoints = lsPoints.TrimEnd(","c) & StringDecoder.Decode((151706373 << 2) Xor 606818936)
        ' ColorToHex gives a hex RGB string, so this output ignores LineTransparency.
        Dim lsLineColor As String = StringDecoder.Decode((Not -845135527) Xor 845126324) & ColorToHex(mo_LineColor) & StringDecoder.Decode(-629001093 Xor -629010327)

        Dim scripts As New ArrayList
        ' The route script places mo_UniqueId, the full point list, the colour and the width
        ' between fixed fragments, and mo_LineWidth is again written as an integer.
        scripts.Add(StringDecoder.Decode(-310237071 Xor -310222105) & mo_UniqueId.ToString & StringDecoder.Decode(1021690252 Xor 1021699476) & lsPoints & StringDecoder.Decode(185616065 Xor 185617161) & lsLineColor & StringDecoder.Decode((Not -2139876865) Xor 2139859664) & mo_LineWidth.ToString & StringDecoder.Decode((Not 1705926330) Xor -1705927275))
        ' Pairs the smallest latitude with the smallest longitude, since llMaxLon holds the
        ' minimum. For the example above this writes 10 and 30.
        scripts.Add(StringDecoder.Decode(-1836118568 Xor -1836108990) & llMinLat.ToString(Globalization.CultureInfo.InvariantCulture) & StringDecoder.Decode((1138681142 << 5) Xor 2078064222) & llMaxLon.ToString(Globalization.CultureInfo.InvariantCulture) & StringDecoder.Decode(-524465759 Xor -524454543))
        ' Pairs the largest latitude with the largest longitude, since llMinLon holds the maximum.
        ' For the example above this writes 20 and 40.
        scripts.Add(StringDecoder.Decode(-1581006004 Xor -1580991104) & llMaxLat.ToString(Globalization.CultureInfo.InvariantCulture) & StringDecoder.Decode(-424492486 Xor -424486236) & llMinLon.ToString(Globalization.CultureInfo.InvariantCulture) & StringDecoder.Decode(-889216573 Xor -889217773))
        scripts.Add(StringDecoder.Decode((Not 31728621) Xor -31726868))
        scripts.Add(StringDecoder.Decode(1941811202 Xor 1941802838))
        ' The averaged latitude and longitude are written last, after the extent scripts, and are
        ' formatted invariantly like the other coordinates.
        scripts.Add(StringDecoder.Decode(-1671361813 Xor -1005922720 Xor 1483465487) & llAverLat.ToString(Globalization.CultureInfo.InvariantCulture) & StringDecoder.Decode(-1805143192 Xor 803457205 Xor -1148946923) & llAverLon.ToString(Globalization.CultureInfo.InvariantCulture) & StringDecoder.Decode(-1805143192 Xor 803457205 Xor -1148958963))

        Return scripts
    End Function

    ''' <summary>
    ''' Always rebuilds the scripts from the current points and settings, then returns whatever
    ''' ExecuteGoogleMapsScripts reports.
    ''' </summary>
    Public Overrides Function ShowInGoogleMaps() As Boolean
        Dim scripts As ArrayList = GetGoogleMapsScripts()
        Return ExecuteGoogleMapsScripts(scripts)
    End Function

    ''' <summary>
    ''' Each channel goes through BitConverter.ToString on a single byte, which yields exactly two
    ''' uppercase hex digits. For R=255, G=128, B=0 the part after the prefix is "FF8000". The alpha
    ''' channel is not used.
    ''' </summary>
    Private Function ColorToHex(ByVal aColor As Color) As String
        Return StringDecoder.Decode(-120100254 Xor -120105532) & System.BitConverter.ToString(New Byte() {aColor.R}) & System.BitConverter.ToString(New Byte() {aColor.G}) & System.BitConverter.ToString(New Byte() {aColor.B})
    End Function

#Region "Properties and defaults"

#Region "A. Description Props"

    ''' <summary>
    ''' Name is the label shown on the project tree node. Setting it keeps that node and any active
    ''' profile display in step.
    ''' </summary>
    <System.ComponentModel.DesignOnly(False)> _
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.ReadOnly(False)> _
    <LocalDisplayName(147, "01.")> _
    <LocalCategory(146, "A.")> _
    <System.ComponentModel.Browsable(True)> _
    <LocalDescription(148)> _
    <LocalDefaultValue(168)> _
    Public Property Name() As String
        Get
            ' While mo_Copyright is above zero the getter returns a fixed prefix before mo_Name,
            ' so the stored name itself is unchanged.
            If mo_Copyright > 0 Then
                Return StringDecoder.Decode((-1050126046 >> 6) Xor -16408888) & mo_Name
            Else
                Return mo_Name
            End If
        End Get
        Set(ByVal value As String)
            ' Edits are ignored while mo_Copyright is above zero, and the exit happens before the
            ' tree node or profile display is touched.
            If mo_Copyright > 0 Then Exit Property
            mo_Name = value

            ' ProjectNode may be Nothing, for example before the route has a tree node, and only
            ' the stored field changes then.
            If Not ProjectNode Is Nothing Then
                ProjectNode.Text = value
            End If

            ' A mo_ProfileIndex of -1 skips the profile redisplay. Any other value redraws it so
            ' the new name appears there.
            If mo_ProfileIndex <> -1 Then
                DisplayActiveProfile()
            End If

        End Set
    End Property

    ''' <summary>
    ''' Note is free text edited through a custom editor, and it is also locked while mo_Copyright
    ''' is above zero.
    ''' </summary>
    <System.ComponentModel.DesignOnly(False)> _
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.ReadOnly(False)> _
    <LocalDisplayName(149, "02.")> _
    <LocalCategory(146, "A.")> _
    <System.ComponentModel.Browsable(True)> _
    <LocalDescription(150)> _
    <System.ComponentModel.Editor("Zennoza.NoteEditor", GetType(System.Drawing.Design.UITypeEditor))> _
    <System.ComponentModel.DefaultValue("")> _
    Public Property Note() As String
        Get
            Return mo_Note
        End Get
        Set(ByVal value As String)
            If mo_Copyright > 0 Then Exit Property
            mo_Note = value
        End Set
    End Property

    ''' <summary>
    ''' TreeImage sets the icon for the route's tree node and also refreshes the cached image bytes.
    ''' </summary>
    <System.ComponentModel.DesignOnly(False)> _
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.ReadOnly(False)> _
    <LocalDisplayName(159, "03.")> _
    <LocalCategory(146, "A.")> _
    <System.ComponentModel.Browsable(True)> _
    <LocalDescription(160)> _
    <System.ComponentModel.TypeConverter("Zennoza.ImageExTypeConverter")> _
    <System.ComponentModel.Editor("Zennoza.ImageEditor", GetType(System.Drawing.Design.UITypeEditor))> _
    <System.ComponentModel.DefaultValue(GetType(Bitmap), "bitmap")> _
    Public Property TreeImage() As Image
        Get
            Return mo_TreeImage
        End Get
        Set(ByVal value As Image)

            If mo_Copyright > 0 Then Exit Property

            mo_TreeImage = value

            ' The tag is set only on a non-null image, so assigning Nothing clears the icon
            ' without error.
            If Not mo_TreeImage Is Nothing Then
                mo_TreeImage.Tag = ImagePropertyTag
            End If

            ' ImageBytes is read only after the new image is stored and tagged.
            mo_TreeImageBytes = ImageBytes

            If Not ProjectNode Is Nothing Then
                ProjectNode.Image = value
            End If

        End Set
    End Property

    ''' <summary>
    ''' PointDefaultName is a name template. Setting it renames every point in the route at once,
    ''' overwriting any names given to individual points.
    ''' </summary>
    <System.ComponentModel.DesignOnly(False)> _
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.ReadOnly(False)> _
    <LocalDisplayName(390, "04.")> _
    <LocalCategory(146, "A.")> _
    <System.ComponentModel.Browsable(True)> _
    <LocalDescription(391)> _
    <LocalDefaultValue(392)> _
    Public Property PointDefaultName() As String
        Get
            Return mo_PointDefaultName
        End Get
        Set(ByVal value As String)
            If mo_Copyright > 0 Then Exit Property
            mo_PointDefaultName = value
            ' The counter starts at 0 and is incremented before use, so points are numbered from 1
            ' in list order. The third point receives 3, formatted with Settings.PointNameFormat
            ' and substituted for the template's placeholder.
            Dim lCount As Integer = 0
            For Each p As cPoint In Points
                lCount += 1
                p.Name = Replace(mo_PointDefaultName, StringDecoder.Decode((-1461876487 << 1) Xor 1371219346), lCount.ToString(Settings.PointNameFormat))
            Next
            ' The explorer is refreshed once after all points are renamed, not once per point.
            frmMain.fExplorer.RefreshContent()
        End Set
    End Property

    ''' <summary>
    ''' Visible is mirrored by the check state of the route's tree node. Unlike the other setters,
    ''' this one still applies while mo_Copyright is above zero.
    ''' </summary>
    <System.ComponentModel.DesignOnly(False)> _
        <System.ComponentModel.Bindable(False)> _
        <System.ComponentModel.ReadOnly(False)> _
        <System.ComponentModel.TypeConverter(GetType(YesNoTypeConverter))> _
        <LocalDisplayName(152, "05.")> _
        <LocalCategory(151, "B.")> _
        <System.ComponentModel.Browsable(True)> _
        <LocalDescription(153)> _
        <System.ComponentModel.DefaultValue(True)> _
        Public Property Visible() As Boolean
        Get
            Return mo_Visible
        End Get
        Set(ByVal value As Boolean)

            mo_Visible = value

            If Not ProjectNode Is Nothing Then
                ' SuppressAfterCheckEvent is true only while Checked is assigned and is reset
                ' immediately afterwards.
                SuppressAfterCheckEvent = True
                ProjectNode.Checked = value
                SuppressAfterCheckEvent = False
            End If

        End Set
    End Property

    ''' <summary>
    ''' While mo_Copyright is above zero, Detectable reads as False whatever the stored value, and
    ''' setting it has no effect.
    ''' </summary>
    <System.ComponentModel.DesignOnly(False)> _
        <System.ComponentModel.Bindable(False)> _
        <System.ComponentModel.ReadOnly(False)> _
        <System.ComponentModel.TypeConverter(GetType(YesNoTypeConverter))> _
        <LocalDisplayName(156, "06.")> _
        <LocalCategory(151, "B.")> _
        <System.ComponentModel.Browsable(True)> _
        <LocalDescription(157)> _
        <System.ComponentModel.DefaultValue(True)> _
        Public Property Detectable() As Boolean
        Get
            If mo_Copyright > 0 Then
                Return False
            Else
                Return mo_Detectable
            End If
        End Get
        Set(ByVal value As Boolean)
            If mo_Copyright > 0 Then Exit Property
            mo_Detectable = value
        End Set
    End Property

    ''' <summary>
    ''' Moveable follows the same rule as Detectable: it reads False and cannot be changed while
    ''' mo_Copyright is above zero.
    ''' </summary>
    <System.ComponentModel.DesignOnly(False)> _
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.ReadOnly(False)> _
    <LocalDisplayName(730, "07.")> _
    <LocalCategory(151, "B.")> _
    <System.ComponentModel.Browsable(True)> _
    <LocalDescription(731)> _
    <System.ComponentModel.TypeConverter(GetType(YesNoTypeConverter))> _
    <System.ComponentModel.DefaultValue(True)> _
    Public Property Moveable() As Boolean
        Get
            If mo_Copyright > 0 Then
                Return False
            Else
                Return mo_Moveable
            End If
        End Get
        Set(ByVal value As Boolean)
            If mo_Copyright > 0 Then Exit Property
            mo_Moveable = value
        End Set
    End Property

    ''' <summary>
    ''' ShowPoints, like ShowLine and ShowCurve below, only stores a flag, and the flag is locked
    ''' while mo_Copyright is above zero.
    ''' </summary>
    <System.ComponentModel.DesignOnly(False)> _
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.ReadOnly(False)> _
    <System.ComponentModel.TypeConverter(GetType(YesNoTypeConverter))> _
    <LocalDisplayName(191, "08.")> _
    <LocalCategory(151, "B.")> _
    <System.ComponentModel.Browsable(True)> _
    <LocalDescription(192)> _
    <System.ComponentModel.DefaultValue(True)> _
    Public Property ShowPoints() As Boolean
        Get
            Return mo_ShowPoints
        End Get
        Set(ByVal value As Boolean)
            If mo_Copyright > 0 Then Exit Property
            mo_ShowPoints = value
        End Set
    End Property

    <System.ComponentModel.DesignOnly(False)> _
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.ReadOnly(False)> _
    <LocalDisplayName(195, "09.")> _
    <LocalCategory(151, "B.")> _
    <System.ComponentModel.Browsable(True)> _
    <LocalDescription(196)> _
    <System.ComponentModel.TypeConverter(GetType(YesNoTypeConverter))> _
    <System.ComponentModel.DefaultValue(True)> _
    Public Property ShowLine() As Boolean
        Get
            Return mo_ShowLine
        End Get
        Set(ByVal value As Boolean)
            If mo_Copyright > 0 Then Exit Property
            mo_ShowLine = value
        End Set
    End Property

    ''' <summary>
    ''' ShowDirection is a string whose allowed values come from the attached list type converter,
    ''' and the setter itself does not validate it.
    ''' </summary>
    <System.ComponentModel.DesignOnly(False)> _
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.ReadOnly(False)> _
    <LocalDisplayName(186, "10.")> _
    <LocalCategory(151, "B.")> _
    <System.ComponentModel.Browsable(True)> _
    <LocalDescription(187)> _
    <System.ComponentModel.TypeConverter("Zennoza.DirectionStyleList")> _
    <LocalDefaultValue(188)> _
    Public Property ShowDirection() As String
        Get
            Return mo_ShowDirection
        End Get
        Set(ByVal value As String)
            If mo_Copyright > 0 Then Exit Property
            mo_ShowDirection = value
        End Set
    End Property

    <System.ComponentModel.DesignOnly(False)> _
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.ReadOnly(False)> _
    <LocalDisplayName(259, "11.")> _
    <LocalCategory(151, "B.")> _
    <System.ComponentModel.Browsable(True)> _
    <LocalDescription(260)> _
    <System.ComponentModel.TypeConverter(GetType(YesNoTypeConverter))> _
    <System.ComponentModel.DefaultValue(False)> _
    Public Property ShowCurve() As Boolean
        Get
            Return mo_ShowCurve
        End Get
        Set(ByVal value As Boolean)
            If mo_Copyright > 0 Then Exit Property
            mo_ShowCurve = value
        End Set
    End Property

    ''' <summary>
    ''' ShowLabels is also a string limited only by its list type converter, with no check in the
    ''' setter.
    ''' </summary>
    <System.ComponentModel.DesignOnly(False)> _
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.ReadOnly(False)> _
    <LocalDisplayName(193, "12.")> _
    <LocalCategory(151, "B.")> _
    <System.ComponentModel.Browsable(True)> _
    <LocalDescription(194)> _
    <System.ComponentModel.TypeConverter("Zennoza.ShowLabelsListEx")> _
    <LocalDefaultValue(1209)> _
    Public Property ShowLabels() As String
        Get
            Return mo_ShowLabels
        End Get
        Set(ByVal value As String)
            If mo_Copyright > 0 Then Exit Property
            mo_ShowLabels = value
        End Set
    End Property

    ''' <summary>
    ''' PointWidth is clamped to 1 through 50 after it is stored, so 0 becomes 1 and 70 becomes 50.
    ''' </summary>
    <System.ComponentModel.DesignOnly(False)> _
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.ReadOnly(False)> _
    <LocalDisplayName(197, "13.")> _
    <LocalCategory(169, "C.")> _
    <System.ComponentModel.Browsable(True)> _
    <LocalDescription(198)> _
    <System.ComponentModel.DefaultValue(4)> _
    Public Property PointWidth() As Integer
        Get
            Return mo_PointWidth
        End Get
        Set(ByVal value As Integer)
            If mo_Copyright > 0 Then Exit Property
            mo_PointWidth = value
            If mo_PointWidth < 1 Then mo_PointWidth = 1
            If mo_PointWidth > 50 Then mo_PointWidth = 50
        End Set
    End Property

    <System.ComponentModel.DesignOnly(False)> _
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.ReadOnly(False)> _
    <LocalDisplayName(199, "14.")> _
    <LocalCategory(169, "C.")> _
    <System.ComponentModel.Browsable(True)> _
    <LocalDescription(200)> _
    <System.ComponentModel.DefaultValue(GetType(Color), "White")> _
    Public Property PointColor() As Color
        Get
            Return mo_PointColor
        End Get
        Set(ByVal value As Color)
            If mo_Copyright > 0 Then Exit Property
            mo_PointColor = value
        End Set
    End Property

    ''' <summary>
    ''' PointTransparency is clamped to the byte range 0 through 255. For example, -5 becomes 0 and
    ''' 300 becomes 255.
    ''' </summary>
    <System.ComponentModel.DesignOnly(False)> _
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.ReadOnly(False)> _
    <LocalDisplayName(1016, "15.")> _
    <LocalCategory(169, "C.")> _
    <System.ComponentModel.Browsable(True)> _
    <LocalDescription(1017)> _
    <System.ComponentModel.DefaultValue(0)> _
    Public Property PointTransparency() As Integer
        Get
            Return mo_PointTransparency
        End Get
        Set(ByVal value As Integer)
            If mo_Copyright > 0 Then Exit Property
            mo_PointTransparency = value
            If mo_PointTransparency < 0 Then mo_PointTransparency = 0
            If mo_PointTransparency > 255 Then mo_PointTransparency = 255
        End Set
    End Property

    ''' <summary>
    ''' LineWidth uses the same 1 to 50 clamp as PointWidth, and both map outputs write it directly.
    ''' </summary>
    <System.ComponentModel.DesignOnly(False)> _
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.ReadOnly(False)> _
    <LocalDisplayName(170, "16.")> _
    <LocalCategory(169, "C.")> _
    <System.ComponentModel.Browsable(True)> _
    <LocalDescription(171)> _
    <System.ComponentModel.DefaultValue(4)> _
    Public Property LineWidth() As Integer
        Get
            Return mo_LineWidth
        End Get
        Set(ByVal value As Integer)
            If mo_Copyright > 0 Then Exit Property
            mo_LineWidth = value
            If mo_LineWidth < 1 Then mo_LineWidth = 1
            If mo_LineWidth > 50 Then mo_LineWidth = 50
        End Set
    End Property

    ''' <summary>
    ''' LineColor feeds both outputs: ColorToGEScriptFormat together with transparency, and
    ''' ColorToHex with RGB only.
    ''' </summary>
    <System.ComponentModel.DesignOnly(False)> _
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.ReadOnly(False)> _
    <LocalDisplayName(172, "17.")> _
    <LocalCategory(169, "C.")> _
    <System.ComponentModel.Browsable(True)> _
    <LocalDescription(173)> _
    <System.ComponentModel.DefaultValue(GetType(Color), "Blue")> _
    Public Property LineColor() As Color
        Get
            Return mo_LineColor
        End Get
        Set(ByVal value As Color)
            If mo_Copyright > 0 Then Exit Property
            mo_LineColor = value
        End Set
    End Property

    ''' <summary>
    ''' LineTransparency is clamped to 0 through 255. Of the two script builders, only
    ''' PrepareGEScript uses it.
    ''' </summary>
    <System.ComponentModel.DesignOnly(False)> _
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.ReadOnly(False)> _
    <LocalDisplayName(174, "18.")> _
    <LocalCategory(169, "C.")> _
    <System.ComponentModel.Browsable(True)> _
    <LocalDescription(175)> _
    <System.ComponentModel.DefaultValue(0)> _
    Public Property LineTransparency() As Integer
        Get
            Return mo_LineTransparency
        End Get
        Set(ByVal value As Integer)
            If mo_Copyright > 0 Then Exit Property
            mo_LineTransparency = value
            If mo_LineTransparency < 0 Then mo_LineTransparency = 0
            If mo_LineTransparency > 255 Then mo_LineTransparency = 255
        End Set
    End Property

    ''' <summary>
    ''' LineStyle is a string chosen through its list type converter and stored without validation.
    ''' </summary>
    <System.ComponentModel.DesignOnly(False)> _
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.ReadOnly(False)> _
    <LocalDisplayName(176, "19.")> _
    <LocalCategory(169, "C.")> _
    <System.ComponentModel.Browsable(True)> _
    <LocalDescription(177)> _
    <System.ComponentModel.TypeConverter("Zennoza.LineStyleList")> _
    <LocalDefaultValue(178)> _
    Public Property LineStyle() As String
        Get
            Return mo_LineStyle
        End Get
        Set(ByVal value As String)
            If mo_Copyright > 0 Then Exit Property
            mo_LineStyle = value
        End Set
    End Property

    ''' <summary>
    ''' LineCapSize is clamped to 1 through 5, so 0 becomes 1 and 9 becomes 5.
    ''' </summary>
    <System.ComponentModel.DesignOnly(False)> _
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.ReadOnly(False)> _
    <LocalDisplayName(1726, "20.")> _
    <LocalCategory(169, "C.")> _
    <System.ComponentModel.Browsable(True)> _
    <LocalDescription(1727)> _
    <System.ComponentModel.DefaultValue(3)> _
    Public Property LineCapSize() As Integer
        Get
            Return mo_LineCapSize
        End Get
        Set(ByVal value As Integer)
            If mo_Copyright > 0 Then Exit Property
            mo_LineCapSize = value
            If mo_LineCapSize < 1 Then mo_LineCapSize = 1
            If mo_LineCapSize > 5 Then mo_LineCapSize = 5
        End Set
    End Property

    ''' <summary>
    ''' LabelFont stores the given Font object as is, and no copy is made in this setter.
    ''' </summary>
    <System.ComponentModel.DesignOnly(False)> _
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.ReadOnly(False)> _
    <LocalDisplayName(351, "21.")> _
    <LocalCategory(344, "D.")> _
    <System.ComponentModel.Browsable(True)> _
    <LocalDescription(352)> _
    <System.ComponentModel.TypeConverter("Zennoza.FontExTypeConverter")> _
    <System.ComponentModel.DefaultValue(GetType(Font), "Tahoma")> _
    Public Property LabelFont() As Font
        Get
            Return mo_LabelFont
        End Get
        Set(ByVal value As Font)
            If mo_Copyright > 0 Then Exit Property
            mo_LabelFont = value
        End Set
    End Property

    <System.ComponentModel.DesignOnly(False)> _
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.ReadOnly(False)> _
    <LocalDisplayName(345, "22.")> _
    <LocalCategory(344, "D.")> _
    <System.ComponentModel.Browsable(True)> _
    <LocalDescription(346)> _
    <System.ComponentModel.DefaultValue(GetType(Color), "Black")> _
    Public Property LabelForeColor() As Color
        Get
            Return mo_LabelForeColor
        End Get
        Set(ByVal value As Color)
            If mo_Copyright > 0 Then Exit Property
            mo_LabelForeColor = value
        End Set
    End Property

    <System.ComponentModel.DesignOnly(False)> _
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.ReadOnly(False)> _
    <LocalDisplayName(347, "23.")> _
    <LocalCategory(344, "D.")> _
    <System.ComponentModel.Browsable(True)> _
    <LocalDescription(348)> _
    <System.ComponentModel.DefaultValue(GetType(Color), "White")> _
    Public Property LabelBackColor() As Color
        Get
            Return mo_LabelBackColor
        End Get
        Set(ByVal value As Color)
            If mo_Copyright > 0 Then Exit Property
            mo_LabelBackColor = value
        End Set
    End Property

    <System.ComponentModel.DesignOnly(False)> _
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.ReadOnly(False)> _
    <LocalDisplayName(349, "24.")> _
    <LocalCategory(344, "D.")> _
    <System.ComponentModel.Browsable(True)> _
    <LocalDescription(350)> _
    <System.ComponentModel.DefaultValue(GetType(Color), "Black")> _
    Public Property LabelBorderColor() As Color
        Get
            Return mo_LabelBorderColor
        End Get
        Set(ByVal value As Color)
            If mo_Copyright > 0 Then Exit Property
            mo_LabelBorderColor = value
        End Set
    End Property

    ''' <summary>
    ''' LabelBackColorTransparency uses the same 0 to 255 clamp as the other transparency
    ''' properties.
    ''' </summary>
    <System.ComponentModel.DesignOnly(False)> _
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.ReadOnly(False)> _
    <LocalDisplayName(357, "25.")> _
    <LocalCategory(344, "D.")> _
    <System.ComponentModel.Browsable(True)> _
    <LocalDescription(358)> _
    <System.ComponentModel.DefaultValue(0)> _
    Public Property LabelBackColorTransparency() As Integer
        Get
            Return mo_LabelBackColorTransparency
        End Get
        Set(ByVal value As Integer)
            If mo_Copyright > 0 Then Exit Property
            mo_LabelBackColorTransparency = value
            If mo_LabelBackColorTransparency < 0 Then mo_LabelBackColorTransparency = 0
            If mo_LabelBackColorTransparency > 255 Then mo_LabelBackColorTransparency = 255
        End Set
    End Property

    ''' <summary>
    ''' LabelPositionX is stored without clamping, so negative and large offsets are kept as
    ''' entered.
    ''' </summary>
    <LocalDisplayName(353, "26.")> _
    <LocalCategory(344, "D.")> _
    <System.ComponentModel.Browsable(True)> _
    <LocalDescription(354)> _
    <System.ComponentModel.ReadOnly(False)> _
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.DesignOnly(False)> _
    <System.ComponentModel.DefaultValue(5)> _
    Public Property LabelPositionX() As Integer
        Get
            Return mo_LabelPositionX
        End Get
        Set(ByVal value As Integer)
            If mo_Copyright > 0 Then Exit Property
            mo_LabelPositionX = value
        End Set
    End Property

    ''' <summary>
    ''' LabelPositionY is also unclamped, and its default is -20.
    ''' </summary>
    <LocalDisplayName(355, "27.")> _
    <LocalCategory(344, "D.")> _
    <System.ComponentModel.Browsable(True)> _
    <LocalDescription(356)> _
    <System.ComponentModel.ReadOnly(False)> _
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.DesignOnly(False)> _
    <System.ComponentModel.DefaultValue(-20)> _
    Public Property LabelPositionY() As Integer
        Get
            Return mo_LabelPositionY
        End Get
        Set(ByVal value As Integer)
            If mo_Copyright > 0 Then Exit Property
            mo_LabelPositionY = value
        End Set
    End Property
#End Region

#End Region

End Class
