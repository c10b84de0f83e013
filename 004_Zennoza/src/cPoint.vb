' Models one map point. It stores a longitude/latitude pair and derives its local map coordinates
' and display strings from that pair through goPublic.WorldConverter. It also keeps distance,
' bearing, speed, time and analysis values that other code assigns. A point is built from raw
' coordinates, a GPX waypoint, an XML element or the binary project stream (Open reads fields in
' exactly the order Save writes them), and it exports back to GPX, XML, delimited text and map
' scripts. Draw, IsOnPosition and MarkOnMap render and hit-test it, and RightClickMouseUp builds
' tagged menu commands that OnRightClickMenuClick dispatches.
Imports System.ComponentModel
Imports System.Drawing.Design

''' <summary>
''' Name is the default property, so a property grid selects it first; ToString also returns the
''' name, so lists show points by their name.
''' </summary>
<DefaultProperty("Name")> Public Class cPoint
    Implements ICloneable

    Private mTag As String
    Private mSelected As Boolean
    ''' <summary>
    ''' Longitude and latitude are the only position values that Save and Open persist. Every local
    ''' and display coordinate is recomputed from them.
    ''' </summary>
    Private mLongitude As Double
    Private mLatitude As Double
    Private mAltitude As Double
    Private mBearing As Double
    Private mSpeed As Double
    Private mDistance As Double
    Private mTotalDistance As Double
    Private mDateTime As Date
    ''' <summary>
    ''' Local map coordinates in goPublic.MapScreen.CrdSysId. Draw and the hit tests read them, so
    ''' they are stale after that id changes until LocalCrdSysChanged runs.
    ''' </summary>
    Private mLocalX As Double
    Private mLocalY As Double
    ''' <summary>
    ''' Save writes these bytes, not mPointImage. The two must therefore describe the same icon, and
    ''' every path that sets one also sets the other.
    ''' </summary>
    Private mPointImageBytes As Byte()
    Private mName As String
    Private mNote As String
    Private mUrl As String
    Private mShowInRouteCard As Boolean
    Private mPointImage As Image
    ''' <summary>
    ''' Cached formatted strings. They are rebuilt only by the constructors, Open, the value
    ''' setters, DisplayChanged and DisplayCrdSysChanged, never on read, so a unit or system change
    ''' leaves them stale until one of those runs.
    ''' </summary>
    Private mDisplayX As String
    Private mDisplayY As String
    Private mDisplayAltitude As String
    Private mDisplayDistance As String
    Private mDisplayTotalDistance As String
    Private mDisplayBearing As String
    Private mDisplaySpeed As String
    Private mDisplayDateTime As String
    ''' <summary>
    ''' Plain stores for other code. AnalysisAltitude is reset to Altitude whenever Altitude is
    ''' assigned; these fields are cloned but Save does not write them.
    ''' </summary>
    Private mAnalysisAltitude As Double
    Private mAirDistance As Double
    Private mTotalAirDistance As Double
    Private mDmtDistance As Double
    Private mTotalDmtDistance As Double
    Private mAlpha As Double
    Private mTotalAlpha As Double
    Private mAltitudeDifference As Double
    Private mTotalAltitudeDifference As Double
    Private mTimeMiliseconds As Double
    Private mTimeMilisecondsTotal As Double


    ''' <summary>
    ''' Gives every field a neutral value, and the other constructors chain here first. Strings
    ''' start empty rather than Nothing, the time starts at the current clock, ShowInRouteCard
    ''' starts True, and Content starts as an empty list.
    ''' </summary>
    Public Sub New()
        Content = New ArrayList
        mTag = ""
        mSelected = False
        mLongitude = 0
        mLatitude = 0
        mAltitude = 0
        mBearing = 0
        mSpeed = 0
        mDistance = 0
        mTotalDistance = 0
        mDateTime = Date.Now
        mLocalX = 0
        mLocalY = 0
        mPointImageBytes = Nothing
        mName = ""
        mNote = ""
        mUrl = ""
        mShowInRouteCard = True
        mPointImage = Nothing
        mDisplayX = ""
        mDisplayY = ""
        mDisplayAltitude = ""
        mDisplayDistance = ""
        mDisplayTotalDistance = ""
        mDisplayBearing = ""
        mDisplaySpeed = ""
        mDisplayDateTime = ""
        mAnalysisAltitude = 0
        mAirDistance = 0
        mTotalAirDistance = 0
        mDmtDistance = 0
        mTotalDmtDistance = 0
        mAlpha = 0
        mTotalAlpha = 0
        mAltitudeDifference = 0
        mTotalAltitudeDifference = 0
        mTimeMiliseconds = 0
        mTimeMilisecondsTotal = 0
    End Sub

    ''' <summary>
    ''' With Local True, X and Y are local map coordinates and longitude/latitude are derived from
    ''' them; otherwise the reverse. Both pairs therefore always match on exit. Distance, bearing,
    ''' speed and time strings stay empty.
    ''' </summary>
    Public Sub New(ByVal X As Double, ByVal Y As Double, ByVal Altitude As Double, ByVal Local As Boolean)
        Me.New()

        If Local Then
            mLocalX = X
            mLocalY = Y
            ' The first two ids are the source and target systems. Here the conversion runs from
            ' the map's system to id 100, and the last two arguments receive the result.
            goPublic.WorldConverter.MathConvert(goPublic.MapScreen.CrdSysId, 100, mLocalX, mLocalY, mLongitude, mLatitude)
        Else
            mLongitude = X
            mLatitude = Y
            goPublic.WorldConverter.MathConvert(100, goPublic.MapScreen.CrdSysId, mLongitude, mLatitude, mLocalX, mLocalY)
        End If
        mAltitude = Altitude
        ' The analysis altitude starts equal to the real altitude, so analysis code that later
        ' overwrites it begins from the measured value.
        mAnalysisAltitude = mAltitude

        goPublic.WorldConverter.DisplayConvert(100, goPublic.MapScreen.DisplayCrdSysId, mLongitude, mLatitude, mDisplayX, mDisplayY)
        mDisplayAltitude = goPublic.ConvertDistanceToString(mAltitude, goPublic.Settings.DisplayAltitudeId)
    End Sub

    ''' <summary>
    ''' Converts between the pairs like the four-argument overload but sets no altitude and no
    ''' display strings. Altitude stays 0, and DisplayX, DisplayY and DisplayAltitude stay empty
    ''' until DisplayCrdSysChanged or DisplayChanged(1) runs.
    ''' </summary>
    Public Sub New(ByVal X As Double, ByVal Y As Double, Optional ByVal Local As Boolean = False)
        Me.New()

        If Not Local Then
            mLongitude = X
            mLatitude = Y
            goPublic.WorldConverter.MathConvert(100, goPublic.MapScreen.CrdSysId, mLongitude, mLatitude, mLocalX, mLocalY)
        Else
            mLocalX = X
            mLocalY = Y
            goPublic.WorldConverter.MathConvert(goPublic.MapScreen.CrdSysId, 100, mLocalX, mLocalY, mLongitude, mLatitude)
        End If
    End Sub

    ''' <summary>
    ''' Takes both coordinate pairs exactly as given and runs no conversion between them. The caller
    ''' must pass a matching pair, or the point draws from the local pair but saves the
    ''' longitude/latitude pair.
    ''' </summary>
    Public Sub New(ByVal Longitude As Double, ByVal Latitude As Double, ByVal LocalX As Double, ByVal LocalY As Double, ByVal Altitude As Double)
        Me.New()

        mLongitude = Longitude
        mLatitude = Latitude
        mLocalX = LocalX
        mLocalY = LocalY
        mAltitude = Altitude

        mAnalysisAltitude = mAltitude
        goPublic.WorldConverter.DisplayConvert(100, goPublic.MapScreen.DisplayCrdSysId, mLongitude, mLatitude, mDisplayX, mDisplayY)
        mDisplayAltitude = goPublic.ConvertDistanceToString(mAltitude, goPublic.Settings.DisplayAltitudeId)
    End Sub

    ''' <summary>
    ''' Builds a point from a GPX waypoint. Position comes from lon/lat, elevation and time come
    ''' from the waypoint when it flags them as specified, and name, note and icon are taken from
    ''' its text fields.
    ''' </summary>
    Public Sub New(ByVal Wpt As DravaRex.gpx11.wptType, ByVal Name As String)
        Me.New()

        mLongitude = Wpt.lon
        mLatitude = Wpt.lat

        goPublic.WorldConverter.MathConvert(100, goPublic.MapScreen.CrdSysId, mLongitude, mLatitude, mLocalX, mLocalY)
        ' A waypoint without elevation gets an altitude looked up at its longitude/latitude
        ' instead of keeping the 0 set in New().
        If Wpt.eleSpecified Then
            mAltitude = Wpt.ele
        Else
            mAltitude = goPublic.GetAltitude(100, mLongitude, mLatitude, False, "")
        End If
        If Wpt.timeSpecified Then
            mDateTime = Wpt.time
        Else
            ' A waypoint without a time gets the current clock. Imported points without time
            ' therefore carry the import moment, not an empty date.
            mDateTime = Date.Now
        End If
        mAnalysisAltitude = mAltitude
        mName = goPublic.CheckString(Wpt.name)
        ' The waypoint's own name wins. The Name argument is only a fallback when the GPX name is
        ' empty after CheckString.
        If mName = "" Then
            If Name <> "" Then
                mName = Name
            End If
        End If
        mNote = goPublic.CheckString(Wpt.desc)
        ' Comment text is joined to the description behind a new line and a "~" marker, unless it
        ' duplicates the description. Example: desc "Spring" and cmt "Water" give "Spring", a line
        ' break, then "~Water". With an empty desc, the note is just "Water".
        If goPublic.CheckString(Wpt.cmt) <> "" Then
            If mNote = "" Then
                mNote = goPublic.CheckString(Wpt.cmt)
            Else
                If goPublic.CheckString(Wpt.cmt) <> goPublic.CheckString(Wpt.desc) Then
                    mNote = mNote & vbNewLine & "~" & goPublic.CheckString(Wpt.cmt)
                End If
            End If
        End If

        ' Must run before the display strings are built only in the sense that it replaces
        ' mPointImage and mPointImageBytes together; see SetPointImageFromSymbol for the fallback
        ' order.
        SetPointImageFromSymbol(Wpt.sym)

        goPublic.WorldConverter.DisplayConvert(100, goPublic.MapScreen.DisplayCrdSysId, mLongitude, mLatitude, mDisplayX, mDisplayY)
        mDisplayAltitude = goPublic.ConvertDistanceToString(mAltitude, goPublic.Settings.DisplayAltitudeId)
        ' mSpeed is still the default 0 here, so the speed string shows zero in the configured
        ' unit.
        mDisplaySpeed = goPublic.ConvertSpeedToString(mSpeed, goPublic.Settings.DisplaySpeedId)
        mDisplayDateTime = mDateTime.ToShortDateString & " " & mDateTime.ToLongTimeString

    End Sub

#Region "Dispose"
    ''' <summary>
    ''' Disposes each content item and the icon, then clears the fields. Content ends as Nothing, so
    ''' any later call that loops over Content (Save, Clone) fails on a disposed point.
    ''' </summary>
    Public Sub Dispose()
        Dim oContent As cContent
        For Each oContent In Content
            oContent.Dispose()
            oContent = Nothing
        Next

        Content.Clear()
        Content = Nothing
        mTag = Nothing
        mSelected = False
        mLongitude = CDbl(0)
        mLatitude = CDbl(0)
        mAltitude = CDbl(0)
        mBearing = CDbl(0)
        mSpeed = CDbl(0)
        mDistance = CDbl(0)
        mTotalDistance = CDbl(0)
        mDateTime = Nothing
        mLocalX = CDbl(0)
        mLocalY = CDbl(0)
        mPointImageBytes = Nothing
        mName = Nothing
        mNote = Nothing
        mUrl = Nothing
        mShowInRouteCard = False
        If mPointImage IsNot Nothing Then
            mPointImage.Dispose()
            mPointImage = Nothing
        End If
        mDisplayX = Nothing
        mDisplayY = Nothing
        mDisplayAltitude = Nothing
        mDisplayDistance = Nothing
        mDisplayTotalDistance = Nothing
        mDisplayBearing = Nothing
        mDisplaySpeed = Nothing
        mDisplayDateTime = Nothing
        mAnalysisAltitude = CDbl(0)
        mAirDistance = CDbl(0)
        mTotalAirDistance = CDbl(0)
        mDmtDistance = CDbl(0)
        mTotalDmtDistance = CDbl(0)
        mAlpha = CDbl(0)
        mTotalAlpha = CDbl(0)
        mAltitudeDifference = CDbl(0)
        mTotalAltitudeDifference = CDbl(0)
        mTimeMiliseconds = CDbl(0)
        mTimeMilisecondsTotal = CDbl(0)
    End Sub
#End Region

#Region "ToString"
    Public Overrides Function ToString() As String
        Return mName
    End Function
#End Region


#Region "ICloneable"
    ''' <summary>
    ''' Returns a new cPoint with its content list passed through goPublic.CloneContent. The icon
    ''' bytes get their own array copy and the image is cloned. mSelected is not copied, so a clone
    ''' always starts unselected.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim oPoint As New cPoint
        oPoint.Content = goPublic.CloneContent(Content)
        oPoint.mTag = mTag
        oPoint.mLongitude = mLongitude
        oPoint.mLatitude = mLatitude
        oPoint.mAltitude = mAltitude
        oPoint.mBearing = mBearing
        oPoint.mSpeed = mSpeed
        oPoint.mDistance = mDistance
        oPoint.mTotalDistance = mTotalDistance
        oPoint.mDateTime = mDateTime
        oPoint.mLocalX = mLocalX
        oPoint.mLocalY = mLocalY
        If mPointImageBytes IsNot Nothing Then
            ' Array.Clone copies the byte values into a new array, so later edits to one point's
            ' icon bytes do not reach the other.
            oPoint.mPointImageBytes = mPointImageBytes.Clone
        End If
        oPoint.mName = mName
        oPoint.mNote = mNote
        oPoint.mUrl = mUrl
        oPoint.mShowInRouteCard = mShowInRouteCard
        If mPointImage IsNot Nothing Then
            oPoint.mPointImage = mPointImage.Clone
        End If
        oPoint.mDisplayX = mDisplayX
        oPoint.mDisplayY = mDisplayY
        oPoint.mDisplayAltitude = mDisplayAltitude
        oPoint.mDisplayDistance = mDisplayDistance
        oPoint.mDisplayTotalDistance = mDisplayTotalDistance
        oPoint.mDisplayBearing = mDisplayBearing
        oPoint.mDisplaySpeed = mDisplaySpeed
        oPoint.mDisplayDateTime = mDisplayDateTime
        oPoint.mAnalysisAltitude = mAnalysisAltitude
        oPoint.mAirDistance = mAirDistance
        oPoint.mTotalAirDistance = mTotalAirDistance
        oPoint.mDmtDistance = mDmtDistance
        oPoint.mTotalDmtDistance = mTotalDmtDistance
        oPoint.mAlpha = mAlpha
        oPoint.mTotalAlpha = mTotalAlpha
        oPoint.mAltitudeDifference = mAltitudeDifference
        oPoint.mTotalAltitudeDifference = mTotalAltitudeDifference
        oPoint.mTimeMiliseconds = mTimeMiliseconds
        oPoint.mTimeMilisecondsTotal = mTimeMilisecondsTotal
        Return oPoint
    End Function
#End Region

#Region "Update"
    ''' <summary>
    ''' Moves the point. It stores the input pair, derives the other pair, and then replaces the
    ''' altitude with a lookup at the new position. Any altitude the point had before is lost, even
    ''' one imported from GPX.
    ''' </summary>
    Public Sub Update(ByVal X As Double, ByVal Y As Double, ByVal Local As Boolean, Optional ByVal MapObjectIsGhost As Boolean = False)
        If Local Then
            mLocalX = X
            mLocalY = Y
            goPublic.WorldConverter.MathConvert(goPublic.MapScreen.CrdSysId, 100, mLocalX, mLocalY, mLongitude, mLatitude)
        Else
            mLongitude = X
            mLatitude = Y
            goPublic.WorldConverter.MathConvert(100, goPublic.MapScreen.CrdSysId, mLongitude, mLatitude, mLocalX, mLocalY)
        End If
        ' The lookup uses the local system id and local coordinates. The GPX and XML import paths
        ' look up with id 100 and longitude/latitude instead.
        mAltitude = goPublic.GetAltitude(goPublic.MapScreen.CrdSysId, mLocalX, mLocalY, False, "")
        mAnalysisAltitude = mAltitude
        goPublic.WorldConverter.DisplayConvert(100, goPublic.MapScreen.DisplayCrdSysId, mLongitude, mLatitude, mDisplayX, mDisplayY)
        mDisplayAltitude = goPublic.ConvertDistanceToString(mAltitude, goPublic.Settings.DisplayAltitudeId)

        've slucaju map objekta koji je ghost (ucitan iz backup projekta) ne smije se promijeniti 
        'status snimanja projekta na 'promijenjen'
        If MapObjectIsGhost = False Then
            goPublic.ProjectSaved = False
            goPublic.ProjectDefault = False
        End If
    End Sub
#End Region

#Region "Draw"
    ''' <summary>
    ''' Paints the point at its local position scaled into the drawing surface. A point with an icon
    ''' draws that image centered; otherwise it draws a filled square PointWidth pixels wide with a
    ''' black one-pixel outline.
    ''' </summary>
    Public Sub Draw(ByVal ZoomFactor As Double, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal Xpix As Integer, ByVal Ypix As Integer, ByVal g As Graphics, ByVal PointWidth As Integer, _
                    ByVal PointColor As Color, ByVal PointTransparency As Integer)


        ' Pixel X grows with local X from the left edge X1, while pixel Y is measured down from
        ' the top edge Y2, so larger local Y draws higher. Example: X1 = 1000, local X 1500,
        ' ZoomFactor 2 give X = 250; Y2 = 2000, local Y 1800, ZoomCorrectionY 1 give Y = 100.
        Dim Xint As Single = ((mLocalX - X1) / ZoomFactor)
        Dim Yint As Single = ((Y2 - mLocalY) / (ZoomFactor / goPublic.MapScreen.ZoomCorrectionY))

        If Not (mPointImage Is Nothing) Then
            ' Subtracting half the image size centers the icon on the point instead of hanging it
            ' from its top-left corner.
            g.DrawImage(mPointImage, CSng((Xint - (mPointImage.Width / 2))), CSng((Yint - (mPointImage.Height / 2))))
        Else

            Dim oRect As New Rectangle(CInt(Xint - (PointWidth / 2)), CInt(Yint - (PointWidth / 2)), PointWidth, PointWidth)

            ' Transparency is inverted into alpha: 0 gives an opaque square, 55 gives alpha 200.
            ' Color.FromArgb rejects alpha outside 0 to 255, so PointTransparency must stay within
            ' that range.
            Dim oColor4 As Color = Color.FromArgb(255 - PointTransparency, PointColor.R, PointColor.G, PointColor.B)

            Dim oSolidBrush As New SolidBrush(oColor4)
            Dim oPen As New Pen(System.Drawing.Color.Black, 1)

            g.FillRectangle(oSolidBrush, oRect)
            g.DrawRectangle(oPen, oRect)
            oPen.Dispose()
            oSolidBrush.Dispose()
            oRect = Nothing
            oColor4 = Nothing
            oSolidBrush = Nothing
            oPen = Nothing

        End If
    End Sub
#End Region

#Region "IsOnPosition"
    ''' <summary>
    ''' Hit test in screen pixels. Both the probe position and the point are converted with
    ''' MapScreenXYToPix, and the probe counts as inside when it lies within half the point width
    ''' plus SensitivePixels on both axes, edges included.
    ''' </summary>
    Public Function IsOnPosition(ByVal LocalX As Double, ByVal LocalY As Double, ByVal SensitivePixels As Single, ByVal PointWidth As Integer) As Boolean
        Dim Xp As Single, Yp As Single
        goPublic.MapScreenXYToPix(LocalX, LocalY, Xp, Yp)
        Dim Xpt As Single, Ypt As Single
        goPublic.MapScreenXYToPix(mLocalX, mLocalY, Xpt, Ypt)
        ' Each Exit Function leaves the return value at its default False. Example: PointWidth 8
        ' and SensitivePixels 3 accept a probe up to 7 pixels off in X and in Y, a 14 by 14 box.
        If Xp < Xpt - (PointWidth / 2) - SensitivePixels Then Exit Function
        If Xp > Xpt + (PointWidth / 2) + SensitivePixels Then Exit Function
        If Yp < Ypt - (PointWidth / 2) - SensitivePixels Then Exit Function
        If Yp > Ypt + (PointWidth / 2) + SensitivePixels Then Exit Function
        IsOnPosition = True
    End Function
#End Region

#Region "MarkOnMap"
    ''' <summary>
    ''' Fills a highlight square under the point, larger than the point by
    ''' goPublic.Settings.MapObjectMarkPixels, in the shared mark color. It draws no outline.
    ''' </summary>
    Public Sub MarkOnMap(ByVal g As Graphics, ByVal PointWidth As Integer)
        Dim Xp As Single, Yp As Single
        goPublic.MapScreenXYToPix(mLocalX, mLocalY, Xp, Yp)
        ' Example: PointWidth 8 with 4 mark pixels gives a 12-pixel square whose corner sits 6
        ' pixels left of and above the point's pixel position.
        Dim MarkWidth As Single = PointWidth + (goPublic.Settings.MapObjectMarkPixels)
        Dim oRect As New Rectangle(CInt(Xp - (MarkWidth / 2)), CInt(Yp - (MarkWidth / 2)), MarkWidth, MarkWidth)

        Dim oColor4 As Color = goPublic.MapObjectTools.GetMapObjectMarkColor()

        Dim oSolidBrush As New SolidBrush(oColor4)
        g.FillRectangle(oSolidBrush, oRect)
        oSolidBrush.Dispose()

        oRect = Nothing
        oColor4 = Nothing
        oSolidBrush = Nothing

    End Sub
#End Region


    ''' <summary>
    ''' Recomputes local coordinates from the stored longitude/latitude. It must run after
    ''' goPublic.MapScreen.CrdSysId changes, or Draw and IsOnPosition keep using the old system.
    ''' </summary>
    Public Sub LocalCrdSysChanged()
        goPublic.WorldConverter.MathConvert(100, goPublic.MapScreen.CrdSysId, mLongitude, mLatitude, mLocalX, mLocalY)
    End Sub

    ''' <summary>
    ''' Rebuilds only DisplayX and DisplayY for the current display system; altitude and distance
    ''' strings need DisplayChanged.
    ''' </summary>
    Public Sub DisplayCrdSysChanged()
        goPublic.WorldConverter.DisplayConvert(100, goPublic.MapScreen.DisplayCrdSysId, mLongitude, mLatitude, mDisplayX, mDisplayY)
    End Sub

    ''' <summary>
    ''' Reformats one group of cached strings after a unit setting changes. 1 is altitude, 2 is both
    ''' distances, 3 is speed and 4 is bearing; 5 and any other value change nothing.
    ''' </summary>
    Public Sub DisplayChanged(ByVal DisplayType As Integer)
        Select Case DisplayType
            Case 1
                mDisplayAltitude = goPublic.ConvertDistanceToString(mAltitude, goPublic.Settings.DisplayAltitudeId)
            Case 2 'changed distance
                mDisplayDistance = goPublic.ConvertDistanceToString(mDistance, goPublic.Settings.DisplayDistanceId)
                mDisplayTotalDistance = goPublic.ConvertDistanceToString(mTotalDistance, goPublic.Settings.DisplayDistanceId)
            Case 3 'changed speed
                mDisplaySpeed = goPublic.ConvertSpeedToString(mSpeed, goPublic.Settings.DisplaySpeedId)
            Case 4 'changed angle 
                mDisplayBearing = goPublic.ConvertBearingToString(mBearing, 0)
            Case 5 'changed temperature
        End Select
    End Sub

#Region "Popup menu"
    ''' <summary>
    ''' Adds this point's commands to a popup menu. Each command carries a Tag string that
    ''' OnRightClickMenuClick switches on, so a new command needs a matching Case there.
    ''' </summary>
    Public Sub RightClickMouseUp(ByVal PopupMenu As Crownwood.DotNetMagic.Menus.PopupMenu)
        Dim oMenu As Object = Nothing
        ' With more than one project object under the cursor, this point's commands go into a
        ' submenu titled with its name. With only one, they go straight into the popup. oMenu is
        ' typed Object, so MenuCommands is resolved late.
        If goPublic.MenuProjectObjects.Count > 1 Then
            oMenu = New Crownwood.DotNetMagic.Menus.MenuCommand(mName)
            PopupMenu.MenuCommands.Add(oMenu)
        Else
            oMenu = PopupMenu
        End If


        Dim MenuCommand1 As Crownwood.DotNetMagic.Menus.MenuCommand = Nothing

        'Show Point
        MenuCommand1 = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(139, "", "", "", "", "", "", "") & " """ & mName & """")
        ' The first entry is a disabled header that only names the point.
        MenuCommand1.Enabled = False
        oMenu.MenuCommands.Add(MenuCommand1)

        MenuCommand1 = New Crownwood.DotNetMagic.Menus.MenuCommand("MenuItem_19")
        oMenu.MenuCommands.Add(MenuCommand1)

        ' Reads SelectionProject(0) without a count check, so this menu expects at least one
        ' selected project.
        Dim sProjectName As String = goPublic.SelectionProject(0).Name


        ' The split command (Tag "1") is offered only for a named, non-"Measurement" project and
        ' only for an inner point. Example: with 5 points, indexes 1 to 3 get it, while index 0
        ' and index 4 do not. A 2-point project never gets it.
        If sProjectName <> "" And sProjectName <> "Measurement" Then

            Dim iNodeIndex As Integer = goPublic.SelectionProject(0).GetPointIndex(Me)
            Dim iNodesCount As Integer = goPublic.SelectionProject(0).Points.Count

            If iNodesCount > 1 Then
                Select Case iNodeIndex
                    Case 0  'prvi si

                    Case iNodesCount - 1


                    Case Else

                        MenuCommand1 = New Crownwood.DotNetMagic.Menus.MenuCommand(sProjectName, AddressOf OnRightClickMenuClick)
                        MenuCommand1.Description = "mLVci8S3J2tjf"
                        MenuCommand1.Tag = "1"
                        oMenu.MenuCommands.Add(MenuCommand1)

                End Select
            End If
        End If

        'Add as Node
        MenuCommand1 = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(388, "", "", "", "", "", "", ""), AddressOf OnRightClickMenuClick)
        ' Tags "2", "3", "4" and "7" are always added. "11" depends on Script.Enabled and "13" on
        ' a valid Url, so those cases in OnRightClickMenuClick are reachable only under the same
        ' conditions.
        MenuCommand1.Description = "mLVcI8cKYTn9g"
        MenuCommand1.Tag = "2"
        oMenu.MenuCommands.Add(MenuCommand1)

        'Add Waypoint to Project
        MenuCommand1 = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(1273, "", "", "", "", "", "", ""), AddressOf OnRightClickMenuClick)
        MenuCommand1.Description = "mLVci1xfvSNkM"
        MenuCommand1.Tag = "3"
        oMenu.MenuCommands.Add(MenuCommand1)

        'Change coordinate
        MenuCommand1 = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(383, "", "", "", "", "", "", ""), AddressOf OnRightClickMenuClick)
        MenuCommand1.Description = "mLVc8AC77qPQx"
        MenuCommand1.Tag = "4"
        oMenu.MenuCommands.Add(MenuCommand1)

        'Edit.........
        MenuCommand1 = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(874, "", "", "", "", "", "", ""), AddressOf OnRightClickMenuClick)
        MenuCommand1.Description = "mLVcI8svvdn6o"
        MenuCommand1.Tag = "7"
        oMenu.MenuCommands.Add(MenuCommand1)

        'Manage Content
        If goPublic.Script.Enabled = True Then

            ' Only added when scripting is enabled; Tag "11" opens the point in the map script
            ' view through ShowInGoogleMaps.
            MenuCommand1 = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(1410, "", "", "", "", "", "", ""), AddressOf OnRightClickMenuClick)
            MenuCommand1.Description = "mLVcI8cGVghqr"
            MenuCommand1.Tag = "11"
            oMenu.MenuCommands.Add(MenuCommand1)

        End If

        ' The open-link command appears only when goPublic.IsUrlValid accepts the stored Url, so
        ' an empty Url never produces it.
        If goPublic.IsUrlValid(mUrl, False) Then

            MenuCommand1 = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(1462, "", "", "", "", "", "", ""), AddressOf OnRightClickMenuClick)
            MenuCommand1.Description = "mLVcI8fuuES29"
            MenuCommand1.Tag = "13"
            oMenu.MenuCommands.Add(MenuCommand1)

        End If
    End Sub

    ''' <summary>
    ''' Dispatches on the Tag of the clicked menu command. sender is Object, so sender.Tag is late
    ''' bound and must be one of the strings set in RightClickMouseUp. An unknown tag does nothing.
    ''' </summary>
    Public Sub OnRightClickMenuClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Select Case sender.Tag
            Case "1"
                ' Splits the selected project at this point; RightClickMouseUp only offers this
                ' for inner points.
                goPublic.SelectionProject(0).Split(Me)

            Case "2"    'C center point
                ' Tag "2" centers the map on this point, passing its longitude/latitude with
                ' system id 100.
                goPublic.CenterMap(100, mLongitude, mLatitude, True)

            Case "3"    'copy to clipboard

                ' Tag "3" copies the formatted display coordinates, not the raw
                ' longitude/latitude.
                goPublic.CopyCoordinateToClipboard(DisplayX, DisplayY)
            Case "4" 'change coordinate
                Dim oFrmChangeCoordinate As New frmChangeCoordinate

                oFrmChangeCoordinate.Longitude = mLongitude
                oFrmChangeCoordinate.Latitude = mLatitude

                ' Nothing changes unless the dialog returns OK. The form is disposed after the If
                ' either way.
                If oFrmChangeCoordinate.ShowDialog(goPublic.GetMainForm()) = System.Windows.Forms.DialogResult.OK Then
                    My.Forms.frmMain.Cursor = Cursors.WaitCursor
                    goPublic.SetInfoText(goPublic.GetLanguageValue(386, "", "", "", "", "", "", ""), False)

                    ' Passing ghost False marks the project unsaved. The project's AfterEdit, the
                    ' explorer refresh, any profile redraw and the screen redraw then follow, and
                    ' the history entry is recorded only after all of them.
                    Update(oFrmChangeCoordinate.Longitude, oFrmChangeCoordinate.Latitude, False, False)
                    goPublic.SelectionProject(0).AfterEdit()
                    My.Forms.frmMain.fExplorer.RefreshContent()

                    Dim oMapObject As cMapObject
                    oMapObject = goPublic.SelectionProject(0)
                    ' A ProfileIndex of -1 means the project has no profile to redraw.
                    If oMapObject.ProfileIndex <> -1 Then
                        goPublic.RedrawProfile(oMapObject.ProfileIndex, True)
                    End If
                    goPublic.RedrawScreen(False, True, True, False, True)
                    goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(385, "", "", "", "", "", "", ""))

                    goPublic.SetInfoText("", True)
                    My.Forms.frmMain.Cursor = Cursors.Default
                End If
                oFrmChangeCoordinate.Dispose()

            Case "7" 'edit project content
                ' Tag "7" hands this point, its name and its Content list to
                ' goPublic.ManageContent.
                goPublic.ManageContent(Me, Name, Content)

            Case "11" 'show in GE

                goPublic.SetMouseCursor(Cursors.WaitCursor)
                goPublic.SetInfoText(goPublic.GetLanguageValue(1411, "", "", "", "", "", "", ""), False)

                ' The wait cursor and info text wrap the script call and are reset afterwards.
                ShowInGoogleMaps()

                goPublic.SetInfoText("", True)
                goPublic.SetMouseCursor(Cursors.Default)

            Case "13"
                goPublic.OpenUrl(mUrl)

        End Select
    End Sub
#End Region

#Region "Open"
    ''' <summary>
    ''' Reads one point in exactly the field order Save writes, so both methods must change
    ''' together. The leading string is the type marker Save writes first. Local, display and
    ''' analysis values are not stored and are recomputed at the end.
    ''' </summary>
    Public Sub Open(ByVal BinReader As System.IO.BinaryReader, ByVal Build As Integer)
        Dim sObjectType As String = BinReader.ReadString
        mTag = BinReader.ReadString 'tag
        mLongitude = BinReader.ReadDouble
        mLatitude = BinReader.ReadDouble
        mDistance = BinReader.ReadDouble 'dis from previous
        mTotalDistance = BinReader.ReadDouble 'total dis from begin
        mBearing = BinReader.ReadDouble 'bearing
        mName = BinReader.ReadString 'name
        mNote = BinReader.ReadString 'note

        Select Case Build
            ' Streams with Build 221 or lower have no url string. mUrl then keeps the value set
            ' before Open, which is "" for a point created with New().
            Case Is > 221
                mUrl = BinReader.ReadString 'url
        End Select

        mShowInRouteCard = BinReader.ReadBoolean 'show in route card
        mAltitude = BinReader.ReadDouble 'altitude
        mSpeed = BinReader.ReadDouble 'speed
        ' The date is stored as ticks; Save writes mDateTime.Ticks, so the round trip keeps the
        ' exact value.
        Dim ticks As Long = BinReader.ReadInt64 ' datetime
        mDateTime = New Date(ticks)

        ' The image is rebuilt from the stored bytes, and then its name is read into that image.
        ' Save writes the bytes and then the name, in the same order.
        goPublic.ReadBytes(BinReader, mPointImageBytes)
        mPointImage = goPublic.ByteArrayToImage(mPointImageBytes)
        goPublic.ReadImageName(BinReader, Build, mPointImage)

        ' A count is followed by that many cContent records, each reading itself from the stream.
        Dim iContentCount As Integer = BinReader.ReadInt32
        For i As Integer = 0 To iContentCount - 1
            Dim oContent As New cContent
            oContent.Open(BinReader)
            Content.Add(oContent)
        Next

        ' Derived values are rebuilt with the current map and display settings, not the ones in
        ' force when the file was written.
        goPublic.WorldConverter.MathConvert(100, goPublic.MapScreen.CrdSysId, mLongitude, mLatitude, mLocalX, mLocalY)
        goPublic.WorldConverter.DisplayConvert(100, goPublic.MapScreen.DisplayCrdSysId, mLongitude, mLatitude, mDisplayX, mDisplayY)
        mDisplayAltitude = goPublic.ConvertDistanceToString(mAltitude, goPublic.Settings.DisplayAltitudeId)
        mDisplayDistance = goPublic.ConvertDistanceToString(mDistance, goPublic.Settings.DisplayDistanceId)
        mDisplayTotalDistance = goPublic.ConvertDistanceToString(mTotalDistance, goPublic.Settings.DisplayDistanceId)
        mDisplayBearing = goPublic.ConvertBearingToString(mBearing, 0)
        mDisplaySpeed = goPublic.ConvertSpeedToString(mSpeed, goPublic.Settings.DisplaySpeedId)
        mDisplayDateTime = mDateTime.ToShortDateString & " " & mDateTime.ToLongTimeString
        mAnalysisAltitude = mAltitude
    End Sub
#End Region

#Region "Save"
    ''' <summary>
    ''' Writes the "MapPoi" marker and then the fields in the order Open reads them. Selection,
    ''' local coordinates, display strings and analysis values are not written.
    ''' </summary>
    Public Sub Save(ByVal BinWriter As System.IO.BinaryWriter)
        BinWriter.Write("MapPoi")
        BinWriter.Write(mTag)
        BinWriter.Write(mLongitude)
        BinWriter.Write(mLatitude)
        BinWriter.Write(mDistance)
        BinWriter.Write(mTotalDistance)
        BinWriter.Write(mBearing)
        BinWriter.Write(mName)
        BinWriter.Write(mNote)
        BinWriter.Write(mUrl)
        BinWriter.Write(mShowInRouteCard)
        BinWriter.Write(mAltitude)
        BinWriter.Write(mSpeed)
        ' Ticks keep the full DateTime precision, and Open rebuilds the value with New
        ' Date(ticks).
        BinWriter.Write(mDateTime.Ticks)
        goPublic.WriteBytes(BinWriter, mPointImageBytes)
        goPublic.WriteImageName(BinWriter, mPointImage)
        ' The content count comes first so Open knows how many cContent records follow.
        BinWriter.Write(Content.Count)
        For Each item As cContent In Content
            item.Save(BinWriter)
        Next
 
    End Sub
#End Region

#Region "ConvertToGpx"
    ''' <summary>
    ''' Builds a GPX waypoint from this point. Any exception is logged and Nothing is returned, so
    ''' callers must handle a Nothing result.
    ''' </summary>
    Public Function ConvertToGpx() As DravaRex.gpx11.wptType
        Try
            Dim Wpt As DravaRex.gpx11.wptType = Nothing
            Wpt = New DravaRex.gpx11.wptType
            Wpt.name = mName
            Wpt.desc = mNote
            Wpt.lon = CDec(mLongitude)
            Wpt.lat = CDec(mLatitude)
            ' An altitude of exactly -9999 is exported with eleSpecified False, so the GPX carries
            ' no elevation. Any other value, including 0, is written as elevation.
            If mAltitude = -9999 Then
                Wpt.ele = CDec(0)
                Wpt.eleSpecified = False
            Else
                Wpt.ele = CDec(mAltitude)
                Wpt.eleSpecified = True
            End If
            ' The time is always flagged as specified, even for points whose time came from the
            ' clock at creation.
            Wpt.time = mDateTime
            Wpt.timeSpecified = True
            ' The GPX sym is the image Tag, the same symbol name that SetPointImageFromSymbol
            ' stores when importing.
            If Not mPointImage Is Nothing Then
                If Not mPointImage.Tag Is Nothing Then
                    Wpt.sym = CStr(mPointImage.Tag)
                End If
            End If
            Return Wpt
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.FuncName, goPublic.Script.ErrDscrText, "", "", "", ex.Message, "", False)
            Return Nothing
        End Try

    End Function
#End Region

#Region "FromXml"
    ''' <summary>
    ''' Reads a point from an element with name, desc, cmt, sym, lon and lat attributes. A missing
    ''' attribute makes .Value throw; the catch logs it and returns False, and fields already
    ''' assigned before that point stay changed.
    ''' </summary>
    Public Function FromXml(ByVal x As System.Xml.XmlElement) As Boolean
        Try
            mName = goPublic.CheckString(x.Attributes("name").Value)
            mNote = goPublic.CheckString(x.Attributes("desc").Value)
            Dim ocmt As String = goPublic.CheckString(x.Attributes("cmt").Value)
            ' Unlike the GPX constructor, cmt is appended even when it equals desc. ToXml always
            ' writes an empty cmt, so points exported here come back with just desc.
            If ocmt <> "" Then
                If mNote = "" Then
                    mNote = ocmt
                Else
                    mNote += vbNewLine & "~" & ocmt
                End If
            End If
            ' Val parses with "." as the decimal point regardless of culture. That matches ToXml,
            ' which replaces the culture separator with ".".
            mLongitude = Val(x.Attributes("lon").Value)
            mLatitude = Val(x.Attributes("lat").Value)

            goPublic.WorldConverter.MathConvert(100, goPublic.MapScreen.CrdSysId, mLongitude, mLatitude, mLocalX, mLocalY)
            ' The XML carries no altitude or time, so altitude is looked up at the position and
            ' the time is the current clock.
            mAltitude = goPublic.GetAltitude(100, mLongitude, mLatitude, False, "")
            mDateTime = Date.Now
            Dim sym As String = goPublic.CheckString(x.Attributes("sym").Value)
            SetPointImageFromSymbol(sym)
            mAnalysisAltitude = mAltitude
            goPublic.WorldConverter.DisplayConvert(100, goPublic.MapScreen.DisplayCrdSysId, mLongitude, mLatitude, mDisplayX, mDisplayY)
            mDisplayAltitude = goPublic.ConvertDistanceToString(mAltitude, goPublic.Settings.DisplayAltitudeId)
            mDisplaySpeed = goPublic.ConvertSpeedToString(mSpeed, goPublic.Settings.DisplaySpeedId)
            mDisplayDateTime = mDateTime.ToShortDateString & " " & mDateTime.ToLongTimeString

            Return True
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.FuncName, goPublic.Script.ErrDscrText, "", "", "", ex.Message, "", False)
            Return False
        End Try
    End Function
#End Region

#Region "ToXml"
    ''' <summary>
    ''' Creates an "mpoint" element owned by xdoc but does not append it anywhere; the caller
    ''' inserts it. Altitude, time and url are not written, so FromXml cannot restore them.
    ''' </summary>
    Public Function ToXml(ByVal xdoc As System.Xml.XmlDocument) As System.Xml.XmlNode
        Dim x As System.Xml.XmlNode
        x = xdoc.CreateElement("mpoint")

        Dim ex1 As System.Xml.XmlAttribute
        ex1 = xdoc.CreateAttribute("name")
        ex1.Value = mName
        x.Attributes.Append(ex1)

        Dim ex2 As System.Xml.XmlAttribute
        ex2 = xdoc.CreateAttribute("desc")
        ex2.Value = mNote
        x.Attributes.Append(ex2)

        Dim ex3 As System.Xml.XmlAttribute
        ex3 = xdoc.CreateAttribute("cmt")
        ' cmt is always written empty, because the note already goes into desc.
        ex3.Value = ""
        x.Attributes.Append(ex3)

        Dim ex4 As System.Xml.XmlAttribute
        ex4 = xdoc.CreateAttribute("sym")
        ex4.Value = GetSymbolName()
        x.Attributes.Append(ex4)

        Dim ex5 As System.Xml.XmlAttribute
        ex5 = xdoc.CreateAttribute("lon")
        ' Replacing the culture decimal separator with "." keeps the value readable by Val in
        ' FromXml. Example: with "," as separator, 15,5 becomes "15.5".
        ex5.Value = mLongitude.ToString.Replace(goPublic.DecimalSeparator, ".")
        x.Attributes.Append(ex5)

        Dim ex6 As System.Xml.XmlAttribute
        ex6 = xdoc.CreateAttribute("lat")
        ex6.Value = mLatitude.ToString.Replace(goPublic.DecimalSeparator, ".")
        x.Attributes.Append(ex6)


        Return x
    End Function
#End Region

    ''' <summary>
    ''' Builds one text row of 13 fields. Each field has the delimiter removed so it cannot split
    ''' the row, and the note's "~" markers become ", ".
    ''' </summary>
    Public Function ConvertToTextLine(ByVal Delimiter As String) As String
        ConvertToTextLine = mName.Replace(Delimiter, "") & Delimiter _
                         & mNote.Replace("~", ", ").Replace(Delimiter, "") & Delimiter _
                         & mUrl.Replace(Delimiter, "") & Delimiter _
                         & mLongitude.ToString.Replace(Delimiter, "") & Delimiter _
                         & mLatitude.ToString.Replace(Delimiter, "") & Delimiter _
                         & mDisplayX.Replace(Delimiter, "") & Delimiter _
                         & mDisplayY.Replace(Delimiter, "") & Delimiter _
                         & mDisplayAltitude.Replace(Delimiter, "") & Delimiter _
                         & mDisplayDistance.Replace(Delimiter, "") & Delimiter _
                         & mDisplayTotalDistance.Replace(Delimiter, "") & Delimiter _
                         & mDisplayBearing.Replace(Delimiter, "") & Delimiter _
                         & mDisplaySpeed.Replace(Delimiter, "") & Delimiter _
                         & mDisplayDateTime.Replace(Delimiter, "")


    End Function

    ''' <summary>
    ''' Builds a six-field row: name, note, url, longitude, latitude and altitude, with numbers
    ''' using "." as the decimal point.
    ''' </summary>
    Public Function ConvertToTextLineEx(ByVal Delimiter As String) As String
        ' The decimal separator is normalized before the delimiter is stripped, so a "," delimiter
        ' does not eat the decimal point. In the note, the delimiter is removed before "~" becomes
        ' " | ", so a "|" delimiter still leaves those separators in place.
        ConvertToTextLineEx = mName.Replace(Delimiter, "") & Delimiter _
                   & mNote.Replace(Delimiter, "").Replace("~", " | ") & Delimiter _
                   & mUrl.Replace(Delimiter, "") & Delimiter _
                   & mLongitude.ToString.Replace(goPublic.DecimalSeparator, ".").Replace(Delimiter, "") & Delimiter _
                   & mLatitude.ToString.Replace(goPublic.DecimalSeparator, ".").Replace(Delimiter, "") & Delimiter _
                   & mAltitude.ToString.Replace(goPublic.DecimalSeparator, ".").Replace(Delimiter, "")

    End Function

#Region "Point image"
    ''' <summary>
    ''' Returns the symbol name stored in the image Tag, or "" when there is no image or no tag.
    ''' </summary>
    Private Function GetSymbolName() As String
        If mPointImage IsNot Nothing Then
            If mPointImage.Tag IsNot Nothing Then
                Return CStr(mPointImage.Tag)
            End If
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Resolves a symbol name to an icon. A custom icon is tried first, then a built-in one at the
    ''' default size. On success the image Tag holds the symbol name and mPointImageBytes holds the
    ''' encoded icon.
    ''' </summary>
    Private Sub SetPointImageFromSymbol(ByVal SymbolName As String)
        'point image
        mPointImageBytes = goPublic.QResources.GetCustomIconBytesFromSymbolName(SymbolName)
        ' Custom bytes that do not decode to an image are dropped, so the built-in lookup below
        ' runs instead.
        If Not mPointImageBytes Is Nothing Then
            mPointImage = goPublic.ByteArrayToImageEx(mPointImageBytes)
            If Not mPointImage Is Nothing Then
                mPointImage.Tag = SymbolName
            Else
                mPointImageBytes = Nothing
            End If
        End If
        ' When neither lookup succeeds, mPointImage is set to Nothing and the bytes stay Nothing,
        ' so Draw falls back to the filled square.
        If mPointImageBytes Is Nothing Then
            mPointImage = goPublic.QResources.GetInternalIconFromSymbolName(goPublic.Settings.DefaultGpsIconSize, SymbolName)
            If Not mPointImage Is Nothing Then
                mPointImage.Tag = SymbolName
                Dim ms As New System.IO.MemoryStream
                ' A built-in icon has no stored bytes, so it is encoded as PNG here to give Save
                ' something to write.
                mPointImage.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
                mPointImageBytes = ms.ToArray
                ms.Close()
                ms.Dispose()
                ms = Nothing
            End If
        End If
    End Sub
#End Region

#Region "PrepareGEScript"
    ''' <summary>
    ''' Returns JavaScript statements, one per list item, that create a placemark with this point's
    ''' name, note and position and append it to the ge features.
    ''' </summary>
    Public Function PrepareGEScript() As ArrayList
        Dim oArrayList As New ArrayList

        oArrayList.Add("skinnyPlacemark = ge.createPlacemark('');")

        ' Double quotes become single quotes and underscores and percent signs are removed before
        ' escaping; EscapeJs then escapes those quotes for the single-quoted literal.
        oArrayList.Add("skinnyPlacemark.setName('" & EscapeJs(mName.Replace("""", "'").Replace("_", "").Replace("%", "")) & "');")
        ' Note markers "~" become "<br>" so merged comments show on separate lines in the
        ' description.
        oArrayList.Add("skinnyPlacemark.setDescription('" & EscapeJs(mNote.Replace("""", "'").Replace("~", "<br>").Replace("%", "")) & "');")
        oArrayList.Add("skinnyPoint = ge.createPoint('');")
        ' The altitude mode is absolute, but the altitude is always set to 0, not to mAltitude.
        oArrayList.Add("skinnyPoint.setAltitudeMode(ge.ALTITUDE_ABSOLUTE);")
        oArrayList.Add("skinnyPoint.setLatitude(" & mLatitude.ToString.Replace(goPublic.DecimalSeparator, ".") & ");")
        oArrayList.Add("skinnyPoint.setLongitude(" & mLongitude.ToString.Replace(goPublic.DecimalSeparator, ".") & ");")
        oArrayList.Add("skinnyPoint.setAltitude(0);")
        oArrayList.Add("skinnyPlacemark.setGeometry(skinnyPoint);")
        oArrayList.Add("ge.getFeatures().appendChild(skinnyPlacemark);")

        Return oArrayList
    End Function
#End Region

#Region "GetGoogleMapScript"
    ''' <summary>
    ''' Returns two items. The first is the bare "lat,lon" text and the second is a script that
    ''' places a marker titled with the name followed directly by the note.
    ''' </summary>
    Public Function GetGoogleMapScripts() As ArrayList
        ' Numbers use "." as the decimal point so the script parses them in any culture. Example:
        ' 45,81 in a comma culture becomes 45.81.
        Dim LatLong As String = "" & Latitude.ToString.Replace(oPublic.DecimalSeparator, ".") & "," & Longitude.ToString.Replace(oPublic.DecimalSeparator, ".") & ""

        Dim oScripts As New ArrayList


        oScripts.Add("" & Latitude.ToString.Replace(oPublic.DecimalSeparator, ".") & "," & Longitude.ToString.Replace(oPublic.DecimalSeparator, ".") & "")
        oScripts.Add("var LatLng = new google.maps.LatLng(" & LatLong & ");var Marker = new google.maps.Marker({position:LatLng,title:'" & EscapeJs(DisplayName) & "" & EscapeJs(DisplayNote) & "'});Marker.setMap(Map);")
        Return oScripts
    End Function
    ''' <summary>
    ''' Makes text safe inside a single-quoted JavaScript literal; Nothing becomes "". Backslashes
    ''' are escaped first so the backslashes added for quotes and line breaks are not doubled.
    ''' </summary>
    Private Function EscapeJs(ByVal Text As String) As String
        If Text Is Nothing Then Return ""
        ' Example: O'Neil\x becomes O\'Neil\\x, and a CR LF pair becomes the four characters \r\n.
        Return Text.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n")
    End Function
    ''' <summary>
    ''' Sends this point's marker scripts to goPublic.ExecuteGoogleMapsScripts and returns its
    ''' result.
    ''' </summary>
    Public Function ShowInGoogleMaps() As Boolean


        Dim oGoogleMapsScript As ArrayList = GetGoogleMapScripts()
        Return goPublic.ExecuteGoogleMapsScripts(oGoogleMapsScript)
    End Function
#End Region

#Region "cPoint Public Properites"

    <Browsable(False)> _
    Public Property Tag() As String
        Get
            Return mTag
        End Get
        Set(ByVal value As String)
            mTag = value
        End Set
    End Property

    ''' <summary>
    ''' The point's attached cContent items. Dispose, Clone and Save iterate or cast it as cContent,
    ''' so every entry must be a cContent.
    ''' </summary>
    Public Content As ArrayList

    <Browsable(False)> _
    Public Property Selected() As Boolean
        Get
            Return mSelected
        End Get
        Set(ByVal Value As Boolean)
            mSelected = Value
        End Set
    End Property
    <Browsable(False)> _
    Public ReadOnly Property Longitude() As Double
        Get
            Return mLongitude
        End Get
    End Property
    <Browsable(False)> _
    Public ReadOnly Property Latitude() As Double
        Get
            Return mLatitude
        End Get
    End Property
    <Browsable(False)> _
    Public ReadOnly Property LocalX() As Double
        Get
            Return mLocalX
        End Get
    End Property
    <Browsable(False)> _
    Public ReadOnly Property LocalY() As Double
        Get
            Return mLocalY
        End Get
    End Property
    <Browsable(False)> _
    Public ReadOnly Property PointImageName() As String
        Get
            If mPointImage Is Nothing Then
                Return ""
            Else
                If mPointImage.Tag Is Nothing Then
                    Return ""
                Else
                    Return CStr(mPointImage.Tag)
                End If
            End If
        End Get
    End Property
    <Browsable(False)> _
    Public ReadOnly Property PointImageBytes() As Byte()
        Get
            Return mPointImageBytes
        End Get
    End Property
    ''' <summary>
    ''' Setting the altitude also resets the analysis altitude and the altitude string. When a
    ''' selection exists, it may redraw the selected project's profile.
    ''' </summary>
    <Browsable(False)> _
    Public Property Altitude() As Double
        Get
            Return mAltitude
        End Get
        Set(ByVal value As Double)
            mAltitude = value
            
            mAnalysisAltitude = mAltitude
            mDisplayAltitude = goPublic.ConvertDistanceToString(mAltitude, goPublic.Settings.DisplayAltitudeId)
            ' For a first selection whose type is cMapObject or cProfileObject nothing is redrawn.
            ' For any other type, it is assigned to a cMapObject variable and its profile is
            ' redrawn when ProfileIndex is not -1.
            If goPublic.SelectionProject.Count > 0 Then
                Select Case goPublic.SelectionProject(0).GetType.Name
                    Case "cMapObject", "cProfileObject"

                    Case Else
                        Dim oMapObject As cMapObject
                        oMapObject = goPublic.SelectionProject(0)
                        If oMapObject.ProfileIndex <> -1 Then
                            goPublic.RedrawProfile(oMapObject.ProfileIndex, True)
                        End If

                End Select
            End If
        End Set
    End Property
    ''' <summary>
    ''' Distance, Bearing and TotalDistance reformat their display strings on every assignment, so
    ''' the strings match the values as long as the values go through these setters.
    ''' </summary>
    <Browsable(False)> _
    Public Property Distance() As Double
        Get
            Return mDistance
        End Get
        Set(ByVal Value As Double)
            mDistance = Value
            mDisplayDistance = goPublic.ConvertDistanceToString(mDistance, goPublic.Settings.DisplayDistanceId)
        End Set
    End Property
    <Browsable(False)> _
    Public Property Bearing() As Double
        Get
            Return mBearing
        End Get
        Set(ByVal Value As Double)
            mBearing = Value
            mDisplayBearing = goPublic.ConvertBearingToString(mBearing, 0)
        End Set
    End Property
    <Browsable(False)> _
    Public Property TotalDistance() As Double
        Get
            Return mTotalDistance
        End Get
        Set(ByVal Value As Double)
            mTotalDistance = Value
            mDisplayTotalDistance = goPublic.ConvertDistanceToString(mTotalDistance, goPublic.Settings.DisplayDistanceId)
        End Set
    End Property
    ''' <summary>
    ''' Unlike Altitude, these analysis setters only store the value; they format nothing and
    ''' trigger no redraw.
    ''' </summary>
    <Browsable(False)> _
    Public Property AnalysisAltitude() As Double
        Get
            Return mAnalysisAltitude
        End Get
        Set(ByVal value As Double)
            mAnalysisAltitude = value
        End Set
    End Property
    <Browsable(False)> _
    Public Property AirDistance() As Double
        Get
            Return mAirDistance
        End Get
        Set(ByVal value As Double)
            mAirDistance = value
        End Set
    End Property
    <Browsable(False)> _
    Public Property TotalAirDistance() As Double
        Get
            Return mTotalAirDistance
        End Get
        Set(ByVal value As Double)
            mTotalAirDistance = value
        End Set
    End Property
    <Browsable(False)> _
    Public Property DmtDistance() As Double
        Get
            Return mDmtDistance
        End Get
        Set(ByVal value As Double)
            mDmtDistance = value
        End Set
    End Property
    <Browsable(False)> _
    Public Property TotalDmtDistance() As Double
        Get
            Return mTotalDmtDistance
        End Get
        Set(ByVal value As Double)
            mTotalDmtDistance = value
        End Set
    End Property
    <Browsable(False)> _
    Public Property Alpha() As Double
        Get
            Return mAlpha
        End Get
        Set(ByVal value As Double)
            mAlpha = value
        End Set
    End Property
    <Browsable(False)> _
    Public Property TotalAlpha() As Double
        Get
            Return mTotalAlpha
        End Get
        Set(ByVal value As Double)
            mTotalAlpha = value
        End Set
    End Property
    <Browsable(False)> _
    Public Property AltitudeDifference() As Double
        Get
            Return mAltitudeDifference
        End Get
        Set(ByVal value As Double)
            mAltitudeDifference = value
        End Set
    End Property
    <Browsable(False)> _
    Public Property TotalAltitudeDifference() As Double
        Get
            Return mTotalAltitudeDifference
        End Get
        Set(ByVal value As Double)
            mTotalAltitudeDifference = value
        End Set
    End Property
    ''' <summary>
    ''' Joins the display coordinates with a single space.
    ''' </summary>
    <Browsable(False)> _
    Public ReadOnly Property DisplayXY() As String
        Get
            Return DisplayXY(" ")
        End Get
    End Property
    <Browsable(False)> _
    Public ReadOnly Property DisplayXY(ByVal Delimiter As String) As String
        Get
            Dim Result As String = ""
            ' Empty parts are skipped, so no stray delimiter appears. Example: X "45.1" and Y ""
            ' give "45.1", while both set give "45.1 15.9".
            If mDisplayX <> "" Then
                Result = mDisplayX
            End If
            If mDisplayY <> "" Then
                If Result <> "" Then
                    Result = Result & Delimiter & mDisplayY
                Else
                    Result = mDisplayY
                End If
            End If
            Return Result
        End Get
    End Property
    <Browsable(False)> _
    Public Property TimeMiliseconds() As Double
        Get
            Return mTimeMiliseconds
        End Get
        Set(ByVal value As Double)
            mTimeMiliseconds = value
        End Set
    End Property
    <Browsable(False)> _
    Public Property TimeMilisecondsTotal() As Double
        Get
            Return mTimeMilisecondsTotal
        End Get
        Set(ByVal value As Double)
            mTimeMilisecondsTotal = value
        End Set
    End Property

#End Region

#Region "cPoint Public Defalut Properties"

    ''' <summary>
    ''' Name is the first editable property in the grid. A Nothing assignment is stored as "", which
    ''' keeps ToString, Save and the text exports from receiving Nothing.
    ''' </summary>
    <LocalCategory(146, "A.")> _
    <System.ComponentModel.ReadOnly(False)> _
    <DesignOnly(False)> _
    <Bindable(False)> _
    <LocalDefaultValue(158)> _
    <LocalDisplayName(147, "01.")> _
    <LocalDescription(148)> _
    <Browsable(True)> _
    Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal Value As String)

            If Value Is Nothing Then
                mName = ""
            Else
                mName = Value
            End If

        End Set
    End Property

    <LocalDescription(150)> _
    <System.ComponentModel.DefaultValue("")> _
    <System.ComponentModel.ReadOnly(False)> _
    <Browsable(True)> _
    <LocalDisplayName(149, "02.")> _
    <Bindable(False)> _
    <DesignOnly(False)> _
    <LocalCategory(146, "A.")> _
    <System.ComponentModel.Editor("Zennoza.NoteEditor", GetType(UITypeEditor))> _
    Public Property Note() As String
        Get
            Return mNote
        End Get
        Set(ByVal Value As String)
            mNote = Value
        End Set
    End Property

    <LocalDescription(1729)> _
    <Browsable(True)> _
    <LocalDefaultValue(158)> _
    <LocalCategory(146, "A.")> _
    <LocalDisplayName(1728, "03.")> _
    <DesignOnly(False)> _
    <Bindable(False)> _
    <System.ComponentModel.ReadOnly(False)> _
    Public Property Url() As String

        Get
            Return mUrl
        End Get
        Set(ByVal value As String)
            ' Nothing is stored as "", which keeps IsUrlValid, Save and the text exports working
            ' with a string.
            If value Is Nothing Then
                mUrl = ""
            Else
                mUrl = value
            End If
        End Set
    End Property

    <Bindable(False)> _
    <Browsable(True)> _
    <System.ComponentModel.DefaultValue(True)> _
    <System.ComponentModel.ReadOnly(False)> _
    <LocalDescription(733)> _
    <LocalDisplayName(732, "04.")> _
    <TypeConverter(GetType(YesNoTypeConverter))> _
    <LocalCategory(146, "A.")> _
    <DesignOnly(False)> _
    Public Property ShowInRouteCard() As Boolean
        Get
            Return mShowInRouteCard
        End Get
        Set(ByVal Value As Boolean)
            mShowInRouteCard = Value
        End Set
    End Property

    <Browsable(True)> _
    <LocalDescription(262)> _
    <System.ComponentModel.ReadOnly(False)> _
    <DesignOnly(False)> _
    <Bindable(False)> _
    <System.ComponentModel.Editor("Zennoza.GpsIconsImageEditor", GetType(UITypeEditor))> _
    <TypeConverter("Zennoza.ImageExTypeConverter")> _
    <LocalCategory(169, "B.")> _
    <System.ComponentModel.DefaultValue(GetType(System.Drawing.Bitmap), "bitmap")> _
    <LocalDisplayName(261, "05.")> _
    Public Property PointImage() As System.Drawing.Image
        Get
            Return mPointImage
        End Get
        Set(ByVal value As System.Drawing.Image)
            ' A Nothing value skips the tag, and Draw then falls back to the filled square.
            mPointImage = value
            If Not mPointImage Is Nothing Then
                mPointImage.Tag = goPublic.ImagePropertyTag
            End If
            ' The bytes and the tag come from goPublic.ImageBytes and goPublic.ImagePropertyTag, not
            ' from value. Those must already describe the new image before this assignment,
            ' because Save writes mPointImageBytes and the GPX sym comes from the tag.
            mPointImageBytes = goPublic.ImageBytes
        End Set
    End Property


    <Bindable(False)> _
    <System.ComponentModel.ReadOnly(False)> _
    <DesignOnly(False)> _
    <LocalDescription(208)> _
    <System.ComponentModel.DefaultValue(0)> _
    <LocalDisplayName(641, "06.")> _
    <LocalCategory(202, "C.")> _
    <Browsable(True)> _
    Public Property AltitudeEx() As Double
        Get
            ' The grid shows altitude rounded to one decimal (312.46 shows as 312.5). The setter
            ' goes through Altitude, so editing here also updates the analysis altitude, the
            ' display string and the profile.
            Return Math.Round(mAltitude, 1)
        End Get
        Set(ByVal value As Double)
            Altitude = value
        End Set
    End Property

    <System.ComponentModel.DefaultValue(0)> _
    <LocalDescription(210)> _
    <LocalCategory(202, "C.")> _
    <LocalDisplayName(642, "07.")> _
    <Browsable(True)> _
    <DesignOnly(False)> _
    <Bindable(False)> _
    <System.ComponentModel.ReadOnly(False)> _
    Public Property Speed() As Double
        Get
            Return mSpeed
        End Get
        Set(ByVal Value As Double)
            ' Assigning speed reformats the speed string with the current speed unit.
            mSpeed = Value
            mDisplaySpeed = goPublic.ConvertSpeedToString(mSpeed, goPublic.Settings.DisplaySpeedId)
        End Set
    End Property

    <DesignOnly(False)> _
    <LocalDescription(212)> _
    <Bindable(False)> _
    <LocalDisplayName(272, "08.")> _
    <LocalCategory(202, "C.")> _
    <System.ComponentModel.DefaultValue(GetType(System.DateTime), "1.1.2000 00:00:00")> _
    <System.ComponentModel.ReadOnly(False)> _
    <Browsable(True)> _
    Public Property DateTime() As System.DateTime
        Get
            Return mDateTime
        End Get
        Set(ByVal Value As System.DateTime)
            ' The display string joins the short date and the long time in the current culture.
            mDateTime = Value
            mDisplayDateTime = mDateTime.ToShortDateString & " " & mDateTime.ToLongTimeString
        End Set
    End Property

#End Region

#Region "cPoint Public ReadOnly Properites Hidden"
    ''' <summary>
    ''' Read-only mirrors of the stored name, note, url and cached display strings, shown together
    ''' in the grid's read-only category so the formatted values can be viewed but not edited.
    ''' </summary>
    <Browsable(True), _
     System.ComponentModel.ReadOnly(True), _
     LocalDisplayName(274, ""), _
     LocalCategory(273, "D.")> _
    Public ReadOnly Property DisplayName() As String
        Get
            Return mName
        End Get
    End Property
    <LocalDisplayName(149, ""), _
     LocalCategory(273, "D."), _
     Browsable(True), _
     System.ComponentModel.ReadOnly(True)> _
    Public ReadOnly Property DisplayNote() As String
        Get
            Return mNote
        End Get
    End Property
    <LocalCategory(273, "D."), _
     System.ComponentModel.ReadOnly(True), _
     LocalDisplayName(1728, ""), _
     Browsable(True)> _
   Public ReadOnly Property DisplayUrl() As String
        Get
            Return mUrl
        End Get
    End Property

    <LocalDisplayNameCoord(False), _
     Browsable(True), _
     System.ComponentModel.ReadOnly(True), _
     LocalCategory(273, "D.")> _
    Public ReadOnly Property DisplayX() As String
        Get
            Return mDisplayX
        End Get
    End Property
    <System.ComponentModel.ReadOnly(True), _
     LocalDisplayNameCoord(True), _
     LocalCategory(273, "D."), _
     Browsable(True)> _
    Public ReadOnly Property DisplayY() As String
        Get
            Return mDisplayY
        End Get
    End Property


    <Browsable(True), _
     System.ComponentModel.ReadOnly(True), _
     LocalCategory(273, "D."), _
     LocalDisplayName(275, "")> _
    Public ReadOnly Property DisplayAltitude() As String
        Get
            Return mDisplayAltitude
        End Get
    End Property
    <Browsable(True), _
     System.ComponentModel.ReadOnly(True), _
     LocalCategory(273, "D."), _
     LocalDisplayName(276, "")> _
    Public ReadOnly Property DisplayDistance() As String
        Get
            Return mDisplayDistance
        End Get
    End Property
    <Browsable(True), _
     System.ComponentModel.ReadOnly(True), _
     LocalCategory(273, "D."), _
     LocalDisplayName(729, "")> _
    Public ReadOnly Property DisplayTotalDistance() As String
        Get
            Return mDisplayTotalDistance
        End Get
    End Property
    <Browsable(True), _
     System.ComponentModel.ReadOnly(True), _
     LocalCategory(273, "D."), _
     LocalDisplayName(277, "")> _
    Public ReadOnly Property DisplayBearing() As String
        Get
            Return mDisplayBearing
        End Get
    End Property
    <Browsable(True), _
     System.ComponentModel.ReadOnly(True), _
     LocalCategory(273, "D."), _
     LocalDisplayName(278, "")> _
    Public ReadOnly Property DisplaySpeed() As String
        Get
            Return mDisplaySpeed
        End Get
    End Property
    <Browsable(True), _
     System.ComponentModel.ReadOnly(True), _
     LocalCategory(273, "D."), _
     LocalDisplayName(279, "")> _
    Public ReadOnly Property DisplayDateTime() As String
        Get
            Return mDisplayDateTime
        End Get
    End Property

#End Region
End Class
