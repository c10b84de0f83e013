' Handles map-screen interaction for zooming, coordinate system data, altitude lookup and mouse
' tracking. DrawCustomZoom draws the rubber-band zoom rectangle while the mouse moves. On mouse-up
' it snaps the zoom with GetCustomZoomFactor and GetZoomStep, which both search the zoom ranges in
' Coord.Sys. The GetCoordSys* lookups read attributes from an XML definitions file in the
' application data folder. SetMouseInfo fills the shared MouseInfo on each mouse event; it may
' first snap the cursor to matching pixels through SyncMouseToColor and CheckPixel, and then asks
' GetAltitude for the height. Everything works on the shared MapScreen, MouseInfo, Img and Coord
' state.
Imports System.Drawing.Drawing2D
Imports System.Xml.XPath
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Web
Imports DravaRex.CustomStructures
Imports Zennoza.RubberbandShapes
Imports QuareRo

Partial Public Class cPublic

    'Misc
    Public Sub DrawCustomZoom(ByVal MouseAction As Integer, ByVal sX As Integer, ByVal sY As Integer, ByVal eX As Integer, ByVal eY As Integer)
        'MouseActions: 1 = Mousedown; 2 = Mousemove; 3 = Mouseup 
        'Draw custom zoom factor on mapscreen
        Dim rx As Single
        Dim ry As Single
        Dim rx2 As Single
        Dim ry2 As Single
        Dim rw As Single
        Dim rh As Single
        Dim tx As Double
        Dim ty As Double
        Dim tx2 As Double
        Dim ty2 As Double
        Dim twidth As Double
        Dim theight As Double
        Dim tmpFactor As Double
        ' A selection with zero width or height is ignored for every mouse action, so nothing is
        ' drawn and the view is not changed.
        If sX = eX Or sY = eY Then Exit Sub
        ' Puts the corners in order so that rx,ry is the top-left and rx2,ry2 the bottom-right,
        ' whatever the drag direction. For example, a drag from (200,150) to (100,50) gives
        ' rx=100, rx2=200, ry=50, ry2=150 and rw=rh=100.
        If eX < sX Then
            rx = eX
            rx2 = sX
        Else
            rx = sX
            rx2 = eX
        End If
        If eY < sY Then
            ry = eY
            ry2 = sY
        Else
            ry = sY
            ry2 = eY
        End If
        rw = Math.Abs(eX - sX)
        rh = Math.Abs(eY - sY)

        ' Both corners are converted to map coordinates. The height is taken as ty - ty2, so the
        ' code expects the map Y of the top pixel row to be larger than that of the bottom row.
        MapScreenPixToXY(rx, ry, tx, ty)
        MapScreenPixToXY(rx2, ry2, tx2, ty2)
        tmpFactor = 0
        ' Gives the map distance per screen pixel that each axis needs to fill the screen, and
        ' keeps the larger one so the whole selection fits. For example, a selection 500 map units
        ' wide and 200 high on a 1000x800 pixel screen gives 0.5 and 0.25, so the factor is 0.5.
        twidth = (tx2 - tx) / MapScreen.Xpix
        theight = (ty - ty2) / MapScreen.Ypix
        If twidth >= theight Then
            tmpFactor = twidth
        Else
            tmpFactor = theight
        End If

        ' Mouse-down needs no action, because the start point comes in again with every later
        ' call.
        Select Case MouseAction
        Case 1 'Mousedown
        Case 2 'Mousemove
            Dim mColor As Color = New Color
            ' The fill is translucent black when the factor lies inside ZoomMin..ZoomMax (bounds
            ' included), and translucent red otherwise, to show the user the zoom would be
            ' rejected on release.
            If tmpFactor >= MapScreen.ZoomMin Then
                If tmpFactor <= MapScreen.ZoomMax Then
                    mColor = Color.FromArgb(40, 0, 0, 0)
                Else
                    mColor = Color.FromArgb(20, 255, 0, 0)
                End If
            Else
                mColor = Color.FromArgb(20, 255, 0, 0)
            End If
            Dim mRectangle As New Rectangle(rx, ry, rw, rh)
            Dim solidBrush As SolidBrush = New SolidBrush(mColor)
            Dim pen As New Pen(Color.Black, 1)
            pen.DashStyle = Drawing2D.DashStyle.Dash


            ' Draws onto the real-time overlay image: first a dashed outline, then a translucent
            ' fill. The graphics object, brush and pen are disposed on every move, because a new
            ' set is made each call.
            Dim g As Graphics = Graphics.FromImage(Img.RealTime)
            g.SmoothingMode = Settings.RealTimeSmoothing
            g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit
            g.DrawRectangle(pen, mRectangle)
            g.FillRectangle(solidBrush, mRectangle)
            g.Dispose()
            solidBrush.Dispose()
            pen.Dispose()


        Case 3 'Mouse up
            'Set custom zoom factor and center
            Dim xc As Double
            Dim yc As Double
            ' Uses the same limits as the colour test, so a red rectangle returns on release and
            ' leaves the view unchanged.
            If tmpFactor >= MapScreen.ZoomMin And tmpFactor <= MapScreen.ZoomMax Then
                ' Called before any of the view values below change.
                MapScreen.SetPreviousMapView()
                ' The raw factor is snapped to a step of its zoom range. The new centre is the
                ' middle of the selection in map coordinates.
                tmpFactor = GetCustomZoomFactor(MapScreen.CrdSysId, tmpFactor)
                xc = (tx + tx2) / 2
                yc = (ty + ty2) / 2
                MapScreen.Xc = xc
                MapScreen.Yc = yc
                MapScreen.ZoomFactor = tmpFactor
                ' The order matters: screen coordinates are recalculated from the new centre and
                ' factor first, then the zoom step comes from the snapped factor, and only then is
                ' the screen redrawn.
                CalculateMapScreenCoordinates()
                MapScreen.ZoomStep = GetZoomStep(MapScreen.CrdSysId, MapScreen.ZoomFactor)
                RedrawScreen(True, True, True, True, True)
                ' Zoom-in is disabled at or below the minimum factor and zoom-out at or above the
                ' maximum, because a smaller factor means closer in.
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
                frmMain.SendSystemMessage(GetLanguageValue(1), "", Nothing)
            Else
                Exit Sub
            End If
        End Select
    End Sub
    ''' <summary>
    ''' Scans the coordinate systems for the matching Id and returns the Factor of the first zoom
    ''' range that holds the value, bounds included. Arrays are walked from index 1, so element 0 is
    ''' never read. If nothing matches, the current MapScreen.ZoomStep is returned unchanged.
    ''' </summary>
    Public Function GetZoomStep(ByVal CrdSysId As Integer, ByVal CurrentZoomFactor As Double) As Double
        'Get the zoom-step of the provided zoomfactor
        For i = 1 To UBound(Coord.Sys)
            If Coord.Sys(i).Id = CrdSysId Then
                For r = 1 To UBound(Coord.Sys(i).ZoomRange)
                    If CurrentZoomFactor >= Coord.Sys(i).ZoomRange(r).Min And CurrentZoomFactor <= Coord.Sys(i).ZoomRange(r).Max Then
                        Return Coord.Sys(i).ZoomRange(r).Factor
                    End If
                Next
            End If
        Next
        Return MapScreen.ZoomStep
    End Function
    ''' <summary>
    ''' If no coordinate system has this Id, the ByRef arguments keep whatever values the caller
    ''' passed in.
    ''' </summary>
    Public Sub GetZoomMinMax(ByVal CoordSysId As Integer, ByRef ZoomMin As Double, ByRef ZoomMax As Double)
        'Get the minimum and maximum zoom factors of the specified coordinate system
        For i = 1 To UBound(Coord.Sys)
            If Coord.Sys(i).Id = CoordSysId Then
                ZoomMin = Coord.Sys(i).ZoomMin
                ZoomMax = Coord.Sys(i).ZoomMax
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Finds the zoom range that holds CurrFactor and snaps it to the nearest multiple of that
    ''' range's Factor, counted from the range minimum. If no range holds it, the value is returned
    ''' as given.
    ''' </summary>
    Public Function GetCustomZoomFactor(ByVal CoordSysId As Integer, ByVal CurrFactor As Double) As Double
        'Get the closest zoomfactor  
        Dim newFactor As Double = CurrFactor
        Dim minRange As Double = -1
        Dim maxRange As Double = -1
        Dim Factor As Double = -1
        For i = 1 To UBound(Coord.Sys)
            If Coord.Sys(i).Id = CoordSysId Then
                For r = 1 To UBound(Coord.Sys(i).ZoomRange)
                    If CurrFactor >= Coord.Sys(i).ZoomRange(r).Min And CurrFactor <= Coord.Sys(i).ZoomRange(r).Max Then
                        minRange = Coord.Sys(i).ZoomRange(r).Min
                        maxRange = Coord.Sys(i).ZoomRange(r).Max
                        Factor = Coord.Sys(i).ZoomRange(r).Factor
                        ' Leaves both loops at the first matching range and jumps past the
                        ' not-found check below.
                        GoTo FoundRange
                    End If
                Next
            End If
        Next
        If minRange < 0 Or maxRange < 0 Or Factor < 0 Then
            'Not found any minimum or maximum range | return no zoomfactor
            Return CurrFactor
        End If
' Walks the steps min, min+Factor and so on, and picks the nearer end of the step that holds
' CurrFactor; a tie goes to the lower end. For example, with min 1, max 10, Factor 0.5 and
' CurrFactor 2.3, the step is 2.0..2.5, currDiff is 0.3 and nextDiff is 0.2, so the result is 2.5.
' If no step holds the value, it is returned unchanged.
FoundRange:
        Dim currDiff As Double = 0
        Dim nextDiff As Double = 0
        For i = minRange To maxRange - Factor Step Factor
            If CurrFactor >= i And CurrFactor <= i + Factor Then
                currDiff = CurrFactor - i
                nextDiff = (i + Factor) - CurrFactor
                If currDiff > nextDiff Then
                    newFactor = i + Factor
                Else
                    newFactor = i
                End If
                Exit For
            End If
        Next
        Return newFactor
    End Function
    ''' <summary>
    ''' Key is an XPath expression run against the definitions file, which CreateApplicationData
    ''' prepares from its embedded resource before every read. The trimmed text of the first match
    ''' is returned. Any exception is logged and gives an empty string.
    ''' </summary>
    Public Function GetCoordSysName(ByVal Key As String) As String
        'Returns the name of the specified coordinate system 
        'Used in gps application
        Try
            Dim TempFilePath As String = ApplicationDataFolder() & "\" & CoordSysDefinitionName
            CreateApplicationData(TempFilePath, CoordSysDefinitionFile)
            Dim doc As New XPathDocument(TempFilePath)
            Dim nav As XPathNavigator = doc.CreateNavigator()
            Dim it As XPathNodeIterator = nav.Select(Key)
            it.MoveNext()
            Return Trim(it.Current.Value)
        Catch ex As Exception
            LogError(Script.GetName, Script.GetLine, "cPublic", "GetCoordSysName", "", ex.Message, "", False)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Same lookup, but it also returns the namex and namey attributes of the matched node. On
    ''' failure the names fall back to language texts 61 and 62.
    ''' </summary>
    Public Function GetCoordSysName(ByVal Key As String, ByRef NameX As String, ByRef NameY As String) As String
        'Get the name of the specified coordinate system including the X and Y names including the unit of the values
        'Used in quo
        Try
            Dim TempFilePath As String = ApplicationDataFolder() & "\" & CoordSysDefinitionName
            CreateApplicationData(TempFilePath, CoordSysDefinitionFile)
            Dim doc As New XPathDocument(TempFilePath)
            Dim nav As XPathNavigator = doc.CreateNavigator()
            Dim it As XPathNodeIterator = nav.Select(Key)
            it.MoveNext()
            NameX = it.Current.GetAttribute("namex", "")
            NameY = it.Current.GetAttribute("namey", "")
            Return Trim(it.Current.Value)
        Catch ex As Exception
            LogError(Script.GetName, Script.GetLine, "cPublic", "GetCoordSysName", "", ex.Message, "", False)
            NameX = GetLanguageValue(61)
            NameY = GetLanguageValue(62)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Returns the unit attribute trimmed and upper-cased, so callers can compare it without caring
    ''' about case.
    ''' </summary>
    Public Function GetCoordSysUnit(ByVal Key As String) As String
        'Get the unit of the specified coordinate system
        Try
            Dim TempFilePath As String = ApplicationDataFolder() & "\" & CoordSysDefinitionName
            CreateApplicationData(TempFilePath, CoordSysDefinitionFile)
            Dim doc As New XPathDocument(TempFilePath)
            Dim nav As XPathNavigator = doc.CreateNavigator()
            Dim it As XPathNodeIterator = nav.Select(Key)
            it.MoveNext()
            Return Trim(it.Current.GetAttribute("unit", "")).ToUpper
        Catch ex As Exception
            LogError(Script.GetName, Script.GetLine, "cPublic", "GetCoordSysUnit", "", ex.Message, "", False)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' The XPath is built from the numeric Id against the nr attribute. The format and example
    ''' elements are optional, and a missing one leaves its two outputs empty. On any error all four
    ''' outputs are cleared.
    ''' </summary>
    Public Sub GetCoordSysExample(ByVal CrdSysId As Integer, ByRef FormatX As String, ByRef FormatY As String, ByRef ExampleX As String, ByRef ExampleY As String)
        Try
            Dim tmpFile As String = ApplicationDataFolder() & "\" & CoordSysDefinitionName
            CreateApplicationData(tmpFile, CoordSysDefinitionFile)
            Dim doc As New XPathDocument(tmpFile)
            Dim nav As XPathNavigator = doc.CreateNavigator()
            Dim it As XPathNodeIterator = nav.Select("/CoordSys[@nr='" & CrdSysId.ToString & "']/format")
            If it.Count > 0 Then
                it.MoveNext()
                FormatX = it.Current.GetAttribute("x", "")
                FormatY = it.Current.GetAttribute("y", "")
            Else
                FormatX = ""
                FormatY = ""
            End If
            it = nav.Select("/CoordSys[@nr='" & CrdSysId.ToString & "']/example")
            If it.Count > 0 Then
                it.MoveNext()
                ExampleX = it.Current.GetAttribute("x", "")
                ExampleY = it.Current.GetAttribute("y", "")
            Else
                ExampleX = ""
                ExampleY = ""
            End If
        Catch ex As Exception
            LogError(Script.GetName, Script.GetLine, "cPublic", "GetCoordSysExample", "", ex.Message, "", False)
            FormatX = ""
            FormatY = ""
            ExampleX = ""
            ExampleY = ""
        End Try
    End Sub
    ''' <summary>
    ''' ret starts as True, so a missing use entry, a read error or text that CBool cannot convert
    ''' all leave the system usable. Only an explicit false value returns False.
    ''' </summary>
    Public Function GetCoordSysUse(ByVal CrdSysId As Integer, ByVal UseForType As String) As Boolean
        'Returns True or False depending on whether for the specified type the coordinate system can be used
        'Used in gps application
        Dim ret As Boolean = True
        Try
            Dim tmpFile As String = ApplicationDataFolder() & "\" & CoordSysDefinitionName
            CreateApplicationData(tmpFile, CoordSysDefinitionFile)
            Dim doc As New XPathDocument(tmpFile)
            Dim nav As XPathNavigator = doc.CreateNavigator()
            Dim it As XPathNodeIterator = nav.Select("/CoordSys[@nr='" & CrdSysId.ToString & "']/use/" & UseForType)
            If it.Count > 0 Then
                it.MoveNext()
                ret = CBool(it.Current.Value)
            End If
        Catch ex As Exception
            LogError(Script.GetName, Script.GetLine, "cPublic", "GetCoordSysUse", "", ex.Message, "", False)
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Converts the map centre into the display coordinate system as text and copies it to the
    ''' clipboard. The return value is always an empty string.
    ''' </summary>
    Public Function GetMapCentreCoords() As String
        Dim mX As Double
        Dim mY As Double
        Dim X As String = ""
        Dim Y As String = ""
        mX = MapScreen.Xc
        mY = MapScreen.Yc
        WorldConverter.DisplayConvert(MapScreen.CrdSysId, MapScreen.DisplayCrdSysId, mX, mY, X, Y)
        CalculateMapScreenCoordinates()
        CopyCoordinateToClipboard(X, Y)
        Return ""
    End Function

    'Dmt --------------------------------------------------------------------------------------------------------------
    Public Function GetAltitude(ByVal PointCrdSysId As Integer, ByVal X As Double, ByVal Y As Double, ByVal bOnlySameCrdSysId As Boolean, Optional ByRef DmtInfo As String = "") As Double
        'Returns the altitude at the specified coordinates | Zero is returned if no altitude is found
        For Each dmt As cQuoDmt In LoadedDmts
            If (dmt.Activated Or dmt.Subscription.IsValid) And dmt.CrdSysId = MapScreen.CrdSysId Then
                Dim alt As Double = dmt.GiveMeAlt(PointCrdSysId, X, Y)
                If alt <> DefaultEmptyValue Then
                    DmtInfo = dmt.Name
                    Return alt
                End If
            End If
        Next
        If Not bOnlySameCrdSysId Then
            For Each dmt As cQuoDmt In LoadedDmts
                If (dmt.Activated Or dmt.Subscription.IsValid) And dmt.CrdSysId <> MapScreen.CrdSysId Then
                    Dim alt As Double = dmt.GiveMeAlt(PointCrdSysId, X, Y)
                    If alt <> DefaultEmptyValue Then
                        DmtInfo = dmt.Name
                        Return alt
                    End If
                End If
            Next
        End If
        DmtInfo = ""
        Return DefaultEmptyValue
    End Function

    'MouseInfo
    Public Sub SetMouseInfo(ByVal MouseXpix As Integer, ByVal MouseYpix As Integer, ByVal MouseDown As Boolean, ByVal g As Graphics)
        'Matches the colors on the screen with the mouse position | The new X and Y pixels are set
        MouseInfo.CKey = CInt(Control.ModifierKeys / &H10000)
        If MapScreen.SyncMouseToColor Then
            Dim precentage As Single = 0
            ' Snapping runs only when no Shift, Ctrl or Alt key is held and no map drag, drag
            ' request or custom zoom is in progress. In every other case the snap state is
            ' cleared.
            If MouseInfo.CKey < 1 And Not DragMapActive And Not CustomZoom And Not frmMain.DragMapRequest Then 'ctrl-key is not pressed
                ' The Integer parameters are passed into ByRef Single arguments, so Visual Basic
                ' copies the snapped position back into MouseXpix and MouseYpix. Everything stored
                ' below therefore uses the snapped pixel.
                If SyncMouseToColor(g, MouseXpix, MouseYpix, precentage) Then
                    SyncMouseToColorActive = True
                Else
                    SyncMouseToColorActive = False
                End If
            Else
                SyncMouseToColorActive = False
            End If
            frmMain.SetMapScreenMouseCursor()
        End If
        ' The down position is updated only on mouse-down, so during a drag it keeps the start
        ' point.
        If MouseDown Then
            MouseInfo.DownXpix = MouseXpix
            MouseInfo.DownYpix = MouseYpix
        End If
        MouseInfo.Xpix = MouseXpix
        MouseInfo.Ypix = MouseYpix
        ' The Org fields keep the cursor pixel and its map position before a Ctrl-selected point
        ' below may replace LocalX, LocalY, Xpix and Ypix.
        MouseInfo.OrgXpix = MouseXpix
        MouseInfo.OrgYpix = MouseYpix
        MapScreenPixToXY(MouseXpix, MouseYpix, MouseInfo.LocalX, MouseInfo.LocalY)
        MouseInfo.OrgLocalX = MouseInfo.LocalX
        MouseInfo.OrgLocalY = MouseInfo.LocalY
        MouseInfo.Altitude = GetAltitude(MapScreen.CrdSysId, MouseInfo.LocalX, MouseInfo.LocalY, False, MouseInfo.DmtInfo)
        ' -9999 marks that no point lies under the mouse.
        MouseInfo.PointOnPosWgsX = -9999
        MouseInfo.PointOnPosWgsY = -9999
        ' Only Ctrl on its own (CKey 2) makes the point under the mouse take over the position,
        ' the altitude and the pixel location.
        If MouseInfo.CKey = 2 Then
            Dim Pt As cPoint = MapObjectTools.GetPointOnMousePosition
            If Pt IsNot Nothing Then
                MouseInfo.PointOnPosWgsX = Pt.Longitude
                MouseInfo.PointOnPosWgsY = Pt.Latitude
                MouseInfo.LocalX = Pt.LocalX
                MouseInfo.LocalY = Pt.LocalY
                MouseInfo.Altitude = Pt.Altitude
                MapScreenXYToPix(Pt.LocalX, Pt.LocalY, MouseInfo.Xpix, MouseInfo.Ypix)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Looks at a 21x21 pixel window centred on the mouse. Each row with matching pixels adds its
    ''' mean x, and the average of these row means gives the new x. The columns give the new y in
    ''' the same way. For example, a matching vertical line at x=105 that fills the window around
    ''' (100,100) snaps the cursor to (105,100).
    ''' </summary>
    Public Function SyncMouseToColor(ByVal g As Graphics, ByRef Xpix As Single, ByRef Ypix As Single, ByRef Percentage As Single) As Boolean
        'Matches the colors on the screen with the mouse position | The new X and Y pixels are set
        Dim rx As Integer = CInt(Xpix) - 10
        Dim ry As Integer = CInt(Ypix) - 10
        Dim rw As Integer = 20
        Dim rh As Integer = 20
        If g IsNot Nothing Then
            ' da1 and da2 are the same rectangle, so the area around the cursor is copied 1:1 from
            ' Img.All. It gets a white frame and a black frame one pixel further out.
            Dim da1 As New Rectangle(rx, ry, rw, rh)
            Dim da2 As New Rectangle(rx, ry, rw, rh)
            Dim da3 As New Rectangle(rx - 1, ry - 1, rw + 2, rh + 2)
            g.DrawImage(Img.All, da2, da1, GraphicsUnit.Pixel)
            g.DrawRectangle(Pens.White, da2)
            g.DrawRectangle(Pens.Black, da3)
        End If

        Dim pix As New Pixel32
        Dim xTmp As Single = 0
        Dim xc As Single = 0
        Dim xcnt As Integer = 0
        Dim yc As Integer = 0
        Dim pc As Integer = 0
        For y = Ypix - 10 To Ypix + 10
            xTmp = 0
            xcnt = 0
            For x = Xpix - 10 To Xpix + 10
                ' Pixels outside the image are skipped, so near the edges fewer pixels count.
                If x > -1 And y > -1 And x < Img.MapsDib.Width And y < Img.Maps.Height Then
                    pix = Img.MapsDib.Pixel(x, y)
                    If CheckPixel(pix) Then
                        xTmp += x
                        xcnt += 1
                    End If
                End If
            Next
            pc += xcnt
            If xcnt > 0 Then
                'Going from left to right on the y-as, record the first x-as value for every row found
                xc += (xTmp / xcnt)
                yc += 1
            End If
        Next
        ' If no row matched, this is zero divided by zero in Single arithmetic and gives NaN
        ' instead of throwing. The CheckDouble test below decides whether the result is used.
        xc = xc / yc

        Dim yTmp As Single = 0
        Dim ny As Single = 0
        Dim ycnt As Integer = 0
        Dim nx As Integer = 0
        For x = Xpix - 10 To Xpix + 10
            yTmp = 0
            ycnt = 0
            For y = Ypix - 10 To Ypix + 10
                If x > -1 And y > -1 And x < Img.MapsDib.Width And y < Img.Maps.Height Then
                    pix = Img.MapsDib.Pixel(x, y)
                    If CheckPixel(pix) Then
                        yTmp += y
                        ycnt += 1
                    End If
                End If
            Next
            If ycnt > 0 Then
                'Going from top to bottom, record the first y-as for every column found
                ny += (yTmp / ycnt)
                nx += 1
            End If
        Next
        ny = ny / nx
        ' The share of matching pixels in the 441-pixel window. For example, 44 matches give about
        ' 9.98.
        Percentage = (pc / ((rw + 1) * (rh + 1))) * 100
        Dim newvalues As Boolean = False
        If CheckDouble(xc) And CheckDouble(ny) Then
            newvalues = True
        Else
            ' When the result is rejected, the original position is kept and False tells the
            ' caller that no snap took place.
            xc = Xpix
            ny = Ypix
            newvalues = False
        End If
        If g IsNot Nothing Then
            g.DrawRectangle(Pens.White, New Rectangle(CInt(xc), CInt(ny), 1, 1))
            g.DrawRectangle(Pens.Black, New Rectangle(CInt(xc - 1), CInt(ny - 1), 3, 3))
        End If
        ' CInt rounds to the nearest whole number, and halves go to the even number.
        Xpix = CInt(xc)
        Ypix = CInt(ny)
        Return newvalues
    End Function
    ''' <summary>
    ''' SyncType 1 matches hues inside SyncHueMin..SyncHueMax. Type 2 matches dark pixels with a
    ''' brightness up to 0.2. Type 3 matches light, nearly grey pixels. Any other type matches
    ''' nothing, so snapping never moves the cursor.
    ''' </summary>
    Public Function CheckPixel(ByVal pix As Pixel32) As Boolean
        'Checks whether the pixel color is between the acceptable RBG range
        Select Case MapScreen.SyncType
        Case 1
            If pix.GetHue >= MapScreen.SyncHueMin And pix.GetHue <= MapScreen.SyncHueMax Then
                Return True
            Else
                Return False
            End If
        Case 2
            If pix.GetBrightness >= 0S And pix.GetBrightness <= 0.2 Then 'Black
                Return True
            Else
                Return False
            End If
        Case 3
            If pix.GetBrightness >= 0.8 And pix.GetBrightness <= 1 Then 'White
                If pix.GetSaturation >= 0S And pix.GetSaturation <= 0.2 Then 'No color
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Case Else
            Return False
        End Select
    End Function

    'MapScreen
    Public Function GetMapWindowSizePix() As SizeF
        'Returns the width and height pixels of the mapscreen
        Return (New SizeF(MapScreen.Xpix, MapScreen.Ypix))
    End Function

    ' The coordinate system definitions: the file in the application data folder and the embedded
    ' resource it is made from (the same file that cPublic.MapScale reads).
    Private Const CoordSysDefinitionName As String = "CoordSys.xml"
    ''' <summary>
    ''' Every lookup in this file re-prepares and re-reads this file on each call, so changes to the
    ''' file show up without a restart.
    ''' </summary>
    Private Const CoordSysDefinitionFile As String = "CoordSys.xml"
End Class
