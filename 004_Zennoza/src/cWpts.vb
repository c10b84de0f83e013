Public Class cWpts
    Inherits cMapObject

    ''' <summary>
    ''' The texts around the object's name in its menus (as cRoute's: "Waypoints name ..."), and the type tag that
    ''' Save writes first, by which cLayer.Open makes the object again (MapObjectTools.CreateMapObjectEx).
    ''' </summary>
    Private NotInheritable Class c_Public
        Public Const MENU_ITEM_PREFIX As String = " "
        Public Const MENU_ITEM_SUFFIX As String = " ..."
        Public Const MAP_OBJECT_SEPARATOR As String = "cWpts"
    End Class

    ''' <summary>The Window menu's command that shows the explorer (frmMain.m_InitWindowsMenu).</summary>
    Private Const MENU_DOCKWINDOWS_PROJECTEXPLORER As String = "Shows or hides explorer tool window"

#Region " Constructors "

    Public Sub New()
        MyBase.New()
        Me.mo_HasActiveDrawing = True
        Me.mo_SplitActionText = goPublic.GetLanguageValue(1261, "", "", "", "", "", "", "")
        ' The bytes are loaded before the image is built from them. Clone and Save use the bytes.
        Me.mo_TreeImageBytes = goPublic.GetEmbeddedResourceBytes(My.Resources.WptsIcon_Filename)
        Me.mo_Name = goPublic.GetLanguageValue(450, "", "", "", "", "", "", "")
        Me.mo_TreeImage = goPublic.ByteArrayToImage(Me.mo_TreeImageBytes)
        Me.mo_PointWidth = 8
        Me.mo_PointColor = Color.Red
        ' Stored defaults, loaded last, take precedence over the width and colour set just above.
        Me.LoadDefaultProperties(Enums.MapObjectType.Wpts)
    End Sub

    ''' <summary>
    ''' Creates a new instance.
    ''' </summary>
    Public Sub New(ByVal wName As String, ByVal wTag As String, ByVal wVisible As Boolean, ByVal wDetectable As Boolean, ByVal wMoveable As Boolean, _
                   ByVal wShowLabels As String, ByVal wPointWidth As Integer, ByVal wPointColor As Color, ByVal wPointTransparency As Integer, ByVal wIsGhost As Boolean)
        ' Unlike the default constructor, this one loads no stored defaults and sets no tree
        ' image.
        MyBase.New()
        Me.mo_Name = wName
        Me.mo_Tag = wTag
        Me.mo_IsGhost = wIsGhost
        Me.mo_TreeImage = Nothing
        Me.mo_Visible = wVisible
        Me.mo_Detectable = wDetectable
        Me.mo_Moveable = wMoveable
        Me.mo_ShowLabels = wShowLabels
        Me.mo_PointWidth = wPointWidth
        Me.mo_PointColor = wPointColor
        Me.mo_PointTransparency = wPointTransparency
    End Sub

#End Region

#Region " MapObjects functions "

    ''' <summary>
    ''' Creates a clone of this instance.
    ''' </summary>
    ''' <returns>Clone of this instance</returns>
    ''' <remarks>The UniqueId remains the same.</remarks>
    Public Overrides Function Clone() As Object
        ' The copy starts from the default constructor, so defaults are loaded first and then
        ' overwritten below. The local bounds are copied too, so the clone can be drawn without
        ' recomputing them.
        Dim tWpts As New cWpts
        'Collections
        tWpts.Points = goPublic.ClonePoints(Me.Points)
        tWpts.Segments = goPublic.CloneMapObjects(Me.Segments)
        tWpts.Content = goPublic.CloneContent(Me.Content)
        'Public 
        tWpts.mo_UniqueId = Me.mo_UniqueId
        tWpts.mo_Expanded = Me.mo_Expanded
        tWpts.mo_Tag = Me.mo_Tag
        tWpts.mo_IsGhost = Me.mo_IsGhost
        tWpts.mo_RouteCardInfo = Me.mo_RouteCardInfo
        tWpts.mo_HasActiveDrawing = Me.mo_HasActiveDrawing
        tWpts.mo_SplitActionText = Me.mo_SplitActionText
        tWpts.mo_DrawNameInCenter = Me.mo_DrawNameInCenter
        tWpts.Bounds.Longitude_Min = Me.Bounds.Longitude_Min
        tWpts.Bounds.Longitude_Max = Me.Bounds.Longitude_Max
        tWpts.Bounds.Latitude_Min = Me.Bounds.Latitude_Min
        tWpts.Bounds.Latitude_Max = Me.Bounds.Latitude_Max
        tWpts.Bounds.LocalX_Min = Me.Bounds.LocalX_Min
        tWpts.Bounds.LocalX_Max = Me.Bounds.LocalX_Max
        tWpts.Bounds.LocalY_Min = Me.Bounds.LocalY_Min
        tWpts.Bounds.LocalY_Max = Me.Bounds.LocalY_Max
        If Me.mo_TreeImageBytes IsNot Nothing Then
            tWpts.mo_TreeImageBytes = CType(Me.mo_TreeImageBytes.Clone, Byte())
        End If
        tWpts.mo_Name = Me.mo_Name
        tWpts.mo_Note = Me.mo_Note
        If Me.mo_TreeImage IsNot Nothing Then
            tWpts.mo_TreeImage = CType(Me.mo_TreeImage.Clone, System.Drawing.Image)
        End If
        tWpts.mo_PointDefaultName = Me.mo_PointDefaultName
        tWpts.mo_Visible = Me.mo_Visible
        tWpts.mo_Detectable = Me.mo_Detectable
        tWpts.mo_Moveable = Me.mo_Moveable
        tWpts.mo_ShowLine = Me.mo_ShowLine
        tWpts.mo_ShowDirection = Me.mo_ShowDirection
        tWpts.mo_ShowPoints = Me.mo_ShowPoints
        tWpts.mo_ShowLabels = Me.mo_ShowLabels
        tWpts.mo_ShowCurve = Me.mo_ShowCurve
        tWpts.mo_LineWidth = Me.mo_LineWidth
        tWpts.mo_LineColor = Me.mo_LineColor
        tWpts.mo_LineTransparency = Me.mo_LineTransparency
        tWpts.mo_LineStyle = Me.mo_LineStyle
        tWpts.mo_LineCapSize = Me.mo_LineCapSize
        tWpts.mo_PointWidth = Me.mo_PointWidth
        tWpts.mo_PointColor = Me.mo_PointColor
        tWpts.mo_PointTransparency = Me.mo_PointTransparency
        tWpts.mo_FillColor = Me.mo_FillColor
        tWpts.mo_FillTransparency = Me.mo_FillTransparency
        tWpts.mo_FillStyle = Me.mo_FillStyle
        tWpts.mo_FillStyleColor = Me.mo_FillStyleColor
        ' The font is cloned so the copy does not share a Font with this instance. The image bytes
        ' and the tree image are cloned only when present.
        tWpts.mo_LabelFont = CType(Me.mo_LabelFont.Clone, Font)
        tWpts.mo_LabelForeColor = Me.mo_LabelForeColor
        tWpts.mo_LabelBackColor = Me.mo_LabelBackColor
        tWpts.mo_LabelBorderColor = Me.mo_LabelBorderColor
        tWpts.mo_LabelPositionX = Me.mo_LabelPositionX
        tWpts.mo_LabelPositionY = Me.mo_LabelPositionY
        tWpts.mo_LabelBackColorTransparency = Me.mo_LabelBackColorTransparency
        tWpts.mo_ProfileLineWidth = Me.mo_ProfileLineWidth
        tWpts.mo_ProfileLineColor = Me.mo_ProfileLineColor
        tWpts.mo_ProfileFillColor = Me.mo_ProfileFillColor
        tWpts.mo_ProfileFillTransparency = Me.mo_ProfileFillTransparency
        tWpts.mo_ProfileDmtInterpolation = Me.mo_ProfileDmtInterpolation
        Return tWpts
    End Function

    ''' <summary>
    ''' Draws points
    ''' </summary>
    ''' <param name="ZoomFactor">Zoomfactor</param>
    ''' <param name="X1">Left X coordinate of the MapObject to draw</param>
    ''' <param name="Y1">Bottom Y coordinate of the MapObject to draw</param>
    ''' <param name="X2">Right X coordinate of the MapObject to draw</param>
    ''' <param name="Y2">Top Y coordinate of the MapObject to draw</param>
    ''' <param name="Xpix">Width of drawing pane in pixels</param>
    ''' <param name="Ypix">Height of drawing pane in pixels</param>
    ''' <param name="g">Graphics to draw on</param>
    ''' <remarks>This routine draws only points that are inside (X1,Y1)-(X2,Y2) square</remarks>
    Public Overrides Sub Draw(ByVal ZoomFactor As Double, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, _
                              ByVal Xpix As Integer, ByVal Ypix As Integer, ByVal g As Graphics)
        If Me.mo_Visible = False Then Return
        If Me.Points.Count < 1 Then Return
        ' Whole-object culling against the cached local bounds comes first. This is why those
        ' bounds must be kept current after points change and after Open or Clone.
        If Me.Bounds.LocalX_Min > X2 Then Return
        If Me.Bounds.LocalX_Max < X1 Then Return
        If Me.Bounds.LocalY_Min > Y2 Then Return
        If Me.Bounds.LocalY_Max < Y1 Then Return
        'Draw points
        Dim Pt As cPoint = Nothing
        ' Only points inside the pane are collected, so the arrays sized below cover just the
        ' visible points. Point i of these arrays is point i of Pts, not of Me.Points.
        Dim Pts As New ArrayList 'List of points to draw ('PointsToDraw')
        'Add points to ArrayList that are inside drawing pane
        For i As Integer = 0 To Me.Points.Count - 1
            Pt = CType(Me.Points.Item(i), cPoint)
            If Pt.LocalX < X1 Then Continue For
            If Pt.LocalX > X2 Then Continue For
            If Pt.LocalY < Y1 Then Continue For
            If Pt.LocalY > Y2 Then Continue For
            'Add point to 'PointsToDraw'
            Pts.Add(Pt)
        Next
        ' Nothing is drawn when every point lies outside the pane, even if the object bounds
        ' overlap it.
        If Pts.Count < 1 Then Return
        'Begin drawing points
        Dim mPts(Pts.Count - 1) As PointF 'Point coordinates
        Dim PtsBoundsF(Pts.Count - 1) As RectangleF 'Point bounds
        Dim LabelBoundsF(Pts.Count - 1) As RectangleF 'Label bounds
        Dim PtHalfWidthF As Single = CType(Me.mo_PointWidth / 2, Single)
        Dim PtImage As New ArrayList 'Points with custom images
        Dim SizeF As New SizeF
        'Prepare arrays for drawing commands
        For i As Integer = 0 To Pts.Count - 1
            Pt = CType(Pts.Item(i), cPoint)
            'Point coordinates
            mPts(i).X = CType((Pt.LocalX - X1) / ZoomFactor, Single)
            mPts(i).Y = CType((Y2 - Pt.LocalY) / (ZoomFactor / goPublic.MapScreen.ZoomCorrectionY), Single)
            'Point bounds
            If Pt.PointImage IsNot Nothing Then
                PtImage.Add(Pt)
                PtsBoundsF(i).X = mPts(i).X
                PtsBoundsF(i).Y = mPts(i).Y
                PtsBoundsF(i).Width = 0
                PtsBoundsF(i).Height = 0
            Else
                ' The square is centred on the point. Example: PointWidth 8 at pixel (50, 30)
                ' gives a rectangle from (46, 26) to (54, 34).
                PtsBoundsF(i).X = mPts(i).X - PtHalfWidthF
                PtsBoundsF(i).Y = mPts(i).Y - PtHalfWidthF
                PtsBoundsF(i).Width = CType(Me.mo_PointWidth, Single)
                PtsBoundsF(i).Height = CType(Me.mo_PointWidth, Single)
            End If
            'Point label bounds
            If Me.mo_ShowLabels <> goPublic.GetLanguageValue(1209, "", "", "", "", "", "", "") Then
                Select Case Me.mo_ShowLabels
                    Case goPublic.GetLanguageValue(1210, "", "", "", "", "", "", "")
                        'Only if point has a name to display
                        If Pt.Name <> "" Then
                            SizeF = g.MeasureString(Pt.Name, Me.mo_LabelFont)
                            LabelBoundsF(i).X = mPts(i).X + Me.mo_LabelPositionX
                            LabelBoundsF(i).Y = mPts(i).Y + Me.mo_LabelPositionY
                            ' The label box is the measured text plus one pixel on each side. The
                            ' text is drawn at +1, +1 inside it, so it sits inside the border.
                            ' Points without text for the current mode keep an empty default
                            ' rectangle in LabelBoundsF.
                            LabelBoundsF(i).Width = SizeF.Width + 2 'Add margin of 1 to every border
                            LabelBoundsF(i).Height = SizeF.Height + 2
                        End If
                    Case goPublic.GetLanguageValue(1211, "", "", "", "", "", "", "")
                        'Only if point has a note to display
                        If Pt.Note <> "" Then
                            SizeF = g.MeasureString(Pt.Note, Me.mo_LabelFont)
                            LabelBoundsF(i).X = mPts(i).X + Me.mo_LabelPositionX
                            LabelBoundsF(i).Y = mPts(i).Y + Me.mo_LabelPositionY
                            LabelBoundsF(i).Width = SizeF.Width + 2 'Add margin of 1 to every border
                            LabelBoundsF(i).Height = SizeF.Height + 2
                        End If
                    Case goPublic.GetLanguageValue(1276, "", "", "", "", "", "", "")
                        'Only if point has a XY to display
                        If Pt.DisplayXY <> "" Then
                            SizeF = g.MeasureString(Pt.DisplayXY, Me.mo_LabelFont)
                            LabelBoundsF(i).X = mPts(i).X + Me.mo_LabelPositionX
                            LabelBoundsF(i).Y = mPts(i).Y + Me.mo_LabelPositionY
                            LabelBoundsF(i).Width = SizeF.Width + 2 'Add margin of 1 to every border
                            LabelBoundsF(i).Height = SizeF.Height + 2
                        End If
                End Select
            End If
        Next
        'Create brush for points
        Dim PtCol As Color = Color.FromArgb(CType(255 - Me.mo_PointTransparency, Integer), CType(Me.mo_PointColor.R, Integer), CType(Me.mo_PointColor.G, Integer), CType(Me.mo_PointColor.B, Integer))
        Dim PtBrush As New SolidBrush(PtCol)
        Dim PtPen As New Pen(Color.Black, 1)
        'Draw all points at once
        g.FillRectangles(PtBrush, PtsBoundsF)
        g.DrawRectangles(PtPen, PtsBoundsF)
        PtPen.Dispose()
        PtBrush.Dispose()
        'Draw points with custom images
        Dim PtI As cPoint = Nothing
        For i As Integer = 0 To PtImage.Count - 1
            PtI = CType(PtImage.Item(i), cPoint)
            PtI.Draw(ZoomFactor, X1, Y1, X2, Y2, Xpix, Ypix, g, Me.mo_PointWidth, Me.mo_PointColor, Me.mo_PointTransparency)
        Next
        PtImage.Clear()
        'Draw point labels
        If Me.mo_ShowLabels <> goPublic.GetLanguageValue(1209, "", "", "", "", "", "", "") Then
            ' Label backgrounds use the same inverted transparency as the points. Example:
            ' LabelBackColorTransparency 55 gives alpha 200.
            Dim LabelBackColorP As Color = Color.FromArgb(CType(255 - Me.mo_LabelBackColorTransparency, Integer), CType(Me.mo_LabelBackColor.R, Integer), CType(Me.mo_LabelBackColor.G, Integer), CType(Me.mo_LabelBackColor.B, Integer))
            Dim LabelBackColorBrushP As New SolidBrush(LabelBackColorP)
            Dim LabelBackColorPenP As New Pen(Me.mo_LabelBorderColor, 1)
            'Draw label with background color
            g.FillRectangles(LabelBackColorBrushP, LabelBoundsF)
            g.DrawRectangles(LabelBackColorPenP, LabelBoundsF)
            'Dispose temporary pens and brushes
            LabelBackColorPenP.Dispose()
            LabelBackColorBrushP.Dispose()
            Dim LabelForeColorBrushP As New SolidBrush(Me.mo_LabelForeColor)
            'Draw labels using specified font and color -- if there is a name to display
            For i As Integer = 0 To Pts.Count - 1
                Pt = CType(Pts.Item(i), cPoint)
                Select Case Me.mo_ShowLabels
                    Case goPublic.GetLanguageValue(1210, "", "", "", "", "", "", "")
                        'Only if point has a name to display
                        If Pt.Name <> "" Then
                            g.DrawString(Pt.Name, Me.mo_LabelFont, LabelForeColorBrushP, LabelBoundsF(i).X + 1, LabelBoundsF(i).Y + 1)
                        End If
                    Case goPublic.GetLanguageValue(1211, "", "", "", "", "", "", "")
                        'Only if point has a note to display
                        If Pt.Note <> "" Then
                            g.DrawString(Pt.Note, Me.mo_LabelFont, LabelForeColorBrushP, LabelBoundsF(i).X + 1, LabelBoundsF(i).Y + 1)
                        End If
                    Case goPublic.GetLanguageValue(1276, "", "", "", "", "", "", "")
                        'Only if point has a XY to display
                        If Pt.DisplayXY <> "" Then
                            g.DrawString(Pt.DisplayXY, Me.mo_LabelFont, LabelForeColorBrushP, LabelBoundsF(i).X + 1, LabelBoundsF(i).Y + 1)
                        End If
                End Select
            Next
            LabelForeColorBrushP.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Adds the specified point to this instance.
    ''' </summary>
    ''' <param name="Point">Point to add</param>
    ''' <param name="FromMap">Determines whether the operation is requested from map or not</param>
    ''' <param name="FromDialog">Indicates that new point is going to be added from the new point dialog (to void the settings check for showing)</param>
    ''' <returns>Index on success, -1 when canceled</returns>
    ''' <remarks>This function records history</remarks>
    Public Overrides Function ActiveMouseDown(ByVal Point As cPoint, ByVal FromMap As Boolean, ByVal FromDialog As Boolean) As Integer
        Dim PrevPoint As cPoint = Nothing
        ' The counter slot (cPublic.mcParamPointsCount) in the default name is replaced by the new point's
        ' 1-based position, formatted with PointNameFormat. Example: with 4 existing points the
        ' new point gets 5. With no default name the point stays unnamed.
        If Me.mo_PointDefaultName <> "" Then
            Point.Name = Replace(Me.mo_PointDefaultName, cPublic.mcParamPointsCount, (Me.Points.Count + 1).ToString(goPublic.Settings.PointNameFormat))
        Else
            Point.Name = ""
        End If
        Point.Note = ""
        Point.DateTime = Date.Now
        Point.Speed = 0
        Point.Distance = 0
        Point.TotalDistance = 0
        ' The new point becomes the last one and gets -9999 as its bearing. Only the previous last
        ' point receives a computed bearing, toward this point.
        Point.Bearing = -9999
        ' Distance is measured from the current last point in list order, and TotalDistance
        ' accumulates from it. For the first point both stay 0. Example: previous TotalDistance
        ' 1200 plus a Distance of 300 gives 1500.
        If Me.Points.Count > 0 Then
            PrevPoint = CType(Me.Points.Item(Me.Points.Count - 1), cPoint)
            Point.Distance = goPublic.CalculateDistanceWgs(PrevPoint.Longitude, PrevPoint.Latitude, Point.Longitude, Point.Latitude)
            Point.TotalDistance = PrevPoint.TotalDistance + Point.Distance
            PrevPoint.Bearing = goPublic.CalculateBearingWgs(PrevPoint.Longitude, PrevPoint.Latitude, Point.Longitude, Point.Latitude, True)
        End If

        ' The new point is drawn straight onto the drawing image so the user can see where it goes
        ' before the dialog asks about it.
        Dim g As Graphics = Graphics.FromImage(goPublic.Img.Drawing)
        g.SmoothingMode = CType(goPublic.Settings.DrawingSmoothing, System.Drawing.Drawing2D.SmoothingMode)
        g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit 'Applies to all label drawings
        Point.Draw(goPublic.MapScreen.ZoomFactor, goPublic.MapScreen.X1, goPublic.MapScreen.Y1, _
                   goPublic.MapScreen.X2, goPublic.MapScreen.Y2, CInt(goPublic.MapScreen.Xpix), _
                   CInt(goPublic.MapScreen.Ypix), g, Me.mo_PointWidth, Me.mo_PointColor, Me.mo_PointTransparency)
        g.Dispose()

        'Ask user about the new waypoint
        If goPublic.Settings.ShowNewWaypointWindow = True And FromDialog = False Then
            Dim doWnd As New frmNewWaypoint
            doWnd.Wpts = Me
            doWnd.Point = Point
            ' On cancel the screen is redrawn to remove the preview, and -1 is returned before the
            ' bounds, the flags or the list are touched. A cancelled point leaves no trace.
            If doWnd.ShowDialog <> System.Windows.Forms.DialogResult.OK Then
                goPublic.RedrawScreen(False, True, True, False, True)
                Return -1
            End If
        End If

        'Prepare Bounds for objects, groups, layers and project
        Me.PrepareBounds(Point)
        goPublic.ProjectSaved = False : goPublic.ProjectDefault = False
        Dim count As Integer 'Index of the newly added point
        'Add point            
        count = Me.Points.Add(Point)
        'Save to history
        goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(336, "", "", "", "", "", "", ""))
        'Return the index of the new point
        Return count
    End Function

    ''' <summary>
    ''' Not used for waypoints.
    ''' </summary>
    ''' <param name="g">Graphics object to draw on</param>
    ''' <param name="e">Arguments as raised by the event</param>
    ''' <param name="MouseXpix">Current MouseX pixel coordinate on the drawing</param>
    ''' <param name="MouseYpix">Current MouseY pixel coordinate on the drawing</param>
    ''' <param name="MouseLocalX">Current MouseX coordinate in 'Local' system on the map</param>
    ''' <param name="MouseLocalY">Current MouseY coordinate in 'Local' system on the map</param>
    Public Overrides Sub ActiveMouseMove(ByVal g As System.Drawing.Graphics, ByVal e As System.Windows.Forms.MouseEventArgs, ByVal MouseXpix As Single, ByVal MouseYpix As Single, ByVal MouseLocalX As Double, ByVal MouseLocalY As Double)
        'Nothing at present
    End Sub

    ''' <summary>
    ''' Adds the menu commands of the active MapObject to the popup menu.
    ''' </summary>
    ''' <param name="PopupMenu">The Popup menu for the active MapObject</param>
    ''' <param name="Point">Nothing when called from MapScreen, otherwise a cPoint object</param>
    ''' <param name="e">MapScreen mouseup event args</param>
    Public Overrides Sub ActiveMouseUp(ByVal PopupMenu As Crownwood.DotNetMagic.Menus.PopupMenu, ByVal Point As cPoint, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The menu is built only for non-left buttons.
        If e.Button = System.Windows.Forms.MouseButtons.Left Then Return
        Dim Menu As Object = Nothing
        If Point IsNot Nothing Then
            Menu = PopupMenu
        Else
            ' With more than one project object under the mouse, this object's commands go into a
            ' submenu named after it. Otherwise they go straight into the popup. Menu is
            ' late-bound because it can be either type, and both expose MenuCommands.
            If goPublic.MenuProjectObjects.Count > 1 Then
                Menu = New Crownwood.DotNetMagic.Menus.MenuCommand(c_Public.MENU_ITEM_PREFIX & Me.mo_Name)
                PopupMenu.MenuCommands.Add(CType(Menu, Crownwood.DotNetMagic.Menus.MenuCommand))
            Else
                Menu = PopupMenu
            End If
        End If

        Dim MenuCommand As Crownwood.DotNetMagic.Menus.MenuCommand = Nothing

        'Deactivate
        MenuCommand = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(451, "", "", "", "", "", "", ""), New EventHandler(AddressOf Me.OnPopupMenuClick))
        MenuCommand.Description = goPublic.GetLanguageValue(646, "", "", "", "", "", "", "")
        Menu.MenuCommands.Add(MenuCommand)

        'Create point
        If Point IsNot Nothing Then
            MenuCommand = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(529, "", "", "", "", "", "", ""), New EventHandler(AddressOf Me.OnPopupMenuClick))
            MenuCommand.Description = goPublic.GetLanguageValue(1079, "", "", "", "", "", "", "")
            ' The clicked point travels in Tag and is passed to ActiveMouseDown when the command
            ' is chosen.
            MenuCommand.Tag = Point
            Menu.MenuCommands.Add(MenuCommand)
        End If

        'Separator
        MenuCommand = New Crownwood.DotNetMagic.Menus.MenuCommand(Nothing)
        Menu.MenuCommands.Add(MenuCommand)

        'Add wpt
        MenuCommand = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(228, "", "", "", "", "", "", ""), New EventHandler(AddressOf Me.OnPopupMenuClick))
        MenuCommand.Description = goPublic.GetLanguageValue(418, "", "", "", "", "", "", "")
        Menu.MenuCommands.Add(MenuCommand)

        'Add wpt by distance and bearing
        MenuCommand = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(229, "", "", "", "", "", "", ""), New EventHandler(AddressOf Me.OnPopupMenuClick))
        MenuCommand.Description = goPublic.GetLanguageValue(460, "", "", "", "", "", "", "")
        ' This command is disabled for an empty list because its handler reads the last point.
        If Me.Points.Count < 1 Then MenuCommand.Enabled = False
        Menu.MenuCommands.Add(MenuCommand)

        'Separator
        MenuCommand = New Crownwood.DotNetMagic.Menus.MenuCommand(Nothing)
        Menu.MenuCommands.Add(MenuCommand)

        'Delete last wpt
        MenuCommand = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(1275, "", "", "", "", "", "", ""), New EventHandler(AddressOf Me.OnPopupMenuClick))
        MenuCommand.Description = goPublic.GetLanguageValue(459, "", "", "", "", "", "", "")
        ' This command is disabled for an empty list because its handler removes the last point.
        If Me.Points.Count < 1 Then MenuCommand.Enabled = False
        Menu.MenuCommands.Add(MenuCommand)

        If Point IsNot Nothing Then
            'Separator
            MenuCommand = New Crownwood.DotNetMagic.Menus.MenuCommand(Nothing)
            Menu.MenuCommands.Add(MenuCommand)

            MenuCommand = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(215, "", "", "", "", "", "", ""), New EventHandler(AddressOf Me.OnPopupMenuClick))
            MenuCommand.Description = goPublic.GetLanguageValue(370, "", "", "", "", "", "", "")
            Menu.MenuCommands.Add(MenuCommand)
        End If
    End Sub

    ''' <summary>
    ''' Defines what to do when menu item is clicked on waypoint
    ''' </summary>
    ''' <param name="sender">Sender of this event</param>
    ''' <param name="e">Arguments as raised by the event</param>
    ''' <remarks>Application specific</remarks>
    Public Overrides Sub OnPopupMenuClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Dispatch is by the Description text set in ActiveMouseUp, compared in the current
        ' language.
        Dim SenderDescription As Object = sender.Description
        Select Case SenderDescription
            Case goPublic.GetLanguageValue(646, "", "", "", "", "", "", "") 'Deactivate
                Me.Deactivate() : goPublic.DrawingActive = False : goPublic.ActiveMapObject = Nothing
                goPublic.RedrawScreen(False, True, True, False, True)
            Case goPublic.GetLanguageValue(1079, "", "", "", "", "", "", "") 'Create point
                Dim Index As Integer = Me.ActiveMouseDown(CType(sender.Tag, cPoint), False, False)
                ' -1 means the user cancelled the new waypoint dialog. In that case the object
                ' stays active and nothing is redrawn here.
                If Index <> -1 Then
                    goPublic.UpdateActiveContent(Index)
                    Me.Deactivate() : goPublic.DrawingActive = False : goPublic.ActiveMapObject = Nothing
                    goPublic.RedrawScreen(False, True, True, False, True)
                End If
            Case goPublic.GetLanguageValue(418, "", "", "", "", "", "", "")
                'Add waypoint
                goPublic.UserCreatePointXY()
            Case goPublic.GetLanguageValue(460, "", "", "", "", "", "", "")
                'Add waypoint by distance and bearing
                Dim LastPt As cPoint = CType(Me.Points.Item(Me.Points.Count - 1), cPoint)
                goPublic.UserCreatePointDistBearing(LastPt)
            Case goPublic.GetLanguageValue(459, "", "", "", "", "", "", "")
                'Delete last waypoint
                frmMain.Cursor = Cursors.WaitCursor
                goPublic.SetInfoText(goPublic.GetLanguageValue(297, "", "", "", "", "", "", ""), False)
                ' Reached only when the list is not empty, because the menu disables this command
                ' for an empty list.
                Me.Points.RemoveAt(Me.Points.Count - 1)
                Me.AfterEdit(False)
                If goPublic.SelectionProject.Count > 0 Then If goPublic.SelectionProject.Item(0) Is Me Then frmMain.fExplorer.PopulateContent(-1, True)
                ' After deleting, the map centres on the new last point. When no point remains it
                ' simply redraws.
                If Me.Points.Count > 0 Then
                    Dim Pt As cPoint = CType(Me.Points(Me.Points.Count - 1), cPoint)
                    goPublic.CenterMap(100, Pt.Longitude, Pt.Latitude, False)
                Else
                    goPublic.RedrawScreen(False, True, True, False, True)
                End If
                goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(339, "", "", "", "", "", "", ""))
                goPublic.SetInfoText("", True)
                frmMain.Cursor = Cursors.Default
            Case goPublic.GetLanguageValue(370, "", "", "", "", "", "", "")
        End Select
    End Sub

    ''' <summary>
    ''' Determines whether the specified location (and the specified sensitivity)
    ''' is on the active MapObject.
    ''' Sets the properties 'PointOnPosition'/'PointOnPositionIndex'
    ''' </summary>
    ''' <param name="LocalX">X coordinate of checked position</param>
    ''' <param name="LocalY">Y coordinate of checked position</param>
    ''' <param name="SensitivePixels">Sensitivity expressed in pixels</param>
    ''' <returns>True if specified position is on MapObject, otherwise False</returns>
    Public Overrides Function IsOnPosition(ByVal LocalX As Double, ByVal LocalY As Double, ByVal SensitivePixels As Single, Optional ByVal SensitiveWholeObject As Boolean = False) As Boolean
        ' The hit result is reset first, so a miss always leaves PointOnPosition Nothing and the
        ' index at -1. CanMove, MoveMouseDown and the right-click menu read these fields.
        Me.mo_PointOnPosition = Nothing : Me.mo_PointOnPositionIndex = -1
        'Check whether position is in the object bounds
        If LocalX < Me.Bounds.LocalX_Min - SensitivePixels * goPublic.MapScreen.ZoomFactor Then Return False
        If LocalX > Me.Bounds.LocalX_Max + SensitivePixels * goPublic.MapScreen.ZoomFactor Then Return False
        If LocalY < Me.Bounds.LocalY_Min - SensitivePixels * (goPublic.MapScreen.ZoomFactor / goPublic.MapScreen.ZoomCorrectionY) Then Return False
        If LocalY > Me.Bounds.LocalY_Max + SensitivePixels * (goPublic.MapScreen.ZoomFactor / goPublic.MapScreen.ZoomCorrectionY) Then Return False
        'Walk through waypoints
        Dim BtP As cPoint = Nothing
        ' Points are tested in list order and the first hit wins, so with overlapping points the
        ' earliest one is picked.
        For i As Integer = 0 To Me.Points.Count - 1
            BtP = CType(Me.Points.Item(i), cPoint)
            If BtP.IsOnPosition(LocalX, LocalY, SensitivePixels, Me.mo_PointWidth) Then
                Me.mo_PointOnPosition = BtP
                Me.mo_PointOnPositionIndex = i
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Marks a MapObject on the given position using the specified Graphics
    ''' </summary>
    ''' <param name="g">Graphics object to use to mark MapObject</param>
    ''' <remarks>Does NOT draw on the drawingpane (only on Gc)</remarks>
    Public Overrides Function MarkOnMap(ByVal g As System.Drawing.Graphics) As String
        ' With a point under the mouse only that point is marked, and the tooltip names the object
        ' and the point. Otherwise every point is marked and the tooltip names the object. A note
        ' is appended only when the setting allows it and the note is not empty.
        If Me.mo_PointOnPosition IsNot Nothing Then
            Me.mo_PointOnPosition.MarkOnMap(g, Me.mo_PointWidth)
            Dim info As String = Me.mo_Name & goPublic.GetLanguageValue(372, "", "", "", "", "", "", "") & Me.mo_PointOnPosition.Name
            If goPublic.Settings.ShowNoteInTooltipOnMap = True And Me.mo_PointOnPosition.Note <> "" Then
                info &= goPublic.GetLanguageValue(694, "", "", "", "", "", "", "") & Me.mo_PointOnPosition.Note
            End If
            Return info
        Else
            For Each Pt As cPoint In Me.Points
                Pt.MarkOnMap(g, Me.mo_PointWidth)
            Next
            Dim info As String = Me.mo_Name
            If goPublic.Settings.ShowNoteInTooltipOnMap = True And Me.mo_Note <> "" Then
                info &= goPublic.GetLanguageValue(1184, "", "", "", "", "", "", "") & Me.mo_Note
            End If
            Return info
        End If
    End Function

    ''' <summary>
    ''' Determines whether the specified MapObject can move.
    ''' </summary>
    ''' <returns>True if MapObject can move, otherwise False</returns>
    Public Overrides Function CanMove() As Boolean
        If Me.mo_Moveable = False Then Return False
        ' A ghost skips the move-lock setting; only Moveable decides.
        If Me.mo_IsGhost = True Then Return True 'Ghosts can move if moveable
        'Give user the settings he has selected (he might not want to move anything but points)
        If goPublic.Settings.LockMoveToPointsOnly = False Then Return True
        'User wants to move only points but only those that belong to this MapObject
        If Me.mo_PointOnPositionIndex <> -1 Then
            Return True '(because mo_PointOnPosition is a cPoint already checked to belong to the active MapObject)
        Else
            'MAY NOT move if mo_PointOnPositionIndex = -1 (because then, either no point is on position, or 
            'a point from the active MapObject is not underneath SmallCross!)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Sets the Start- (and current End-) positions of the MapObject that is to be moved
    ''' </summary>
    ''' <param name="MouseLocalX">X coordinate on mouse down position</param>
    ''' <param name="MouseLocalY">Y coordinate on mouse down position</param>
    Public Overrides Sub MoveMouseDown(ByVal MouseLocalX As Double, ByVal MouseLocalY As Double)
        Me.StartMoveLocalX = CType(MouseLocalX, Single)
        Me.StartMoveLocalY = CType(MouseLocalY, Single)
        ' The index is captured at mouse down, so later hit tests during the drag cannot change
        ' which point is moved.
        Me.mo_MoveActionPointIndex = Me.mo_PointOnPositionIndex
    End Sub

    ''' <summary>
    ''' Draws an indication of the movement
    ''' </summary>
    ''' <param name="g">Graphics object to draw on</param>
    ''' <param name="MouseLocalX">Current MouseX position of the mouse</param>
    ''' <param name="MouseLocalY">Current MouseY position of the mouse</param>
    Public Overrides Sub MoveMouseMove(ByVal g As Graphics, ByVal MouseLocalX As Double, ByVal MouseLocalY As Double)
        Me.EndMoveLocalX = CType(MouseLocalX, Single)
        Me.EndMoveLocalY = CType(MouseLocalY, Single)
        'Draw a small square on the mouse position
        Dim X As Single = 0
        Dim Y As Single = 0
        goPublic.MapScreenXYToPix(MouseLocalX, MouseLocalY, X, Y)
        ' Only a 2 by 2 pixel marker is drawn at the cursor; the point itself is not redrawn
        ' during the drag.
        Dim SourceRect As New Rectangle(CInt(X - 1), CInt(Y - 1), 2, 2)
        g.DrawRectangle(Pens.Black, SourceRect)
    End Sub

    ''' <summary>
    ''' Does the move operation when all requirements are met.
    ''' Handles the actual changes.
    ''' </summary>
    ''' <param name="MouseLocalX">X local coordinate on mouse up position</param>
    ''' <param name="MouseLocalY">Y local coordinate on mouse up position</param>
    Public Overrides Sub MoveMouseUp(ByVal MouseLocalX As Double, ByVal MouseLocalY As Double)
        Me.EndMoveLocalX = CType(MouseLocalX, Single)
        Me.EndMoveLocalY = CType(MouseLocalY, Single)
        ' With no captured point index, the mouse-up changes nothing.
        If Me.mo_MoveActionPointIndex <> -1 Then
            Dim Pt As cPoint = CType(Me.Points(Me.mo_MoveActionPointIndex), cPoint)
            Pt.Update(MouseLocalX, MouseLocalY, True, False) : Me.AfterEdit(False)
        End If
    End Sub

    ''' <summary>
    ''' Prepares the Popup menu that could appear at a certain mouse position
    ''' </summary>
    ''' <param name="PopupMenu">Popup menu to prepare/plot</param>
    ''' <param name="FromMap">Determines whether the right-click is from map or somewhere else</param>
    ''' <remarks>Added is the MenuCommand that is to be assigned the action of this right click</remarks>
    Public Overrides Sub RightClickMouseUp(ByVal PopupMenu As Object, ByVal FromMap As Boolean)
        Dim MenuCommand As Crownwood.DotNetMagic.Menus.MenuCommand = Nothing 'Create an empty MenuItem
        Dim ParentMenu As Object = Nothing
        ' Same nesting rule as the popup menu: a submenu named after this object when several
        ' project objects share the click.
        If goPublic.MenuProjectObjects.Count > 1 Then
            ParentMenu = New Crownwood.DotNetMagic.Menus.MenuCommand(Me.mo_Name)
            PopupMenu.MenuCommands.Add(ParentMenu)
        Else
            ParentMenu = PopupMenu
        End If

        'Header (used only as a label)
        MenuCommand = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(450, "", "", "", "", "", "", "") & c_Public.MENU_ITEM_PREFIX & Me.mo_Name & c_Public.MENU_ITEM_SUFFIX, New EventHandler(AddressOf Me.OnRightClickMenuClick))
        ' The header has no description, so even if it fired it would match no branch in
        ' OnRightClickMenuClick.
        MenuCommand.Enabled = False 'Disable menu (Used only as Header/Label!)
        ParentMenu.MenuCommands.Add(MenuCommand)

        'Separator
        MenuCommand = New Crownwood.DotNetMagic.Menus.MenuCommand(Nothing)
        ParentMenu.MenuCommands.Add(MenuCommand)

        'Activate
        MenuCommand = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(452, "", "", "", "", "", "", ""), New EventHandler(AddressOf Me.OnRightClickMenuClick))
        MenuCommand.Description = goPublic.GetLanguageValue(419, "", "", "", "", "", "", "")
        ParentMenu.MenuCommands.Add(MenuCommand)

        If FromMap Then
            'Delete
            MenuCommand = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(453, "", "", "", "", "", "", ""), New EventHandler(AddressOf Me.OnRightClickMenuClick))
            MenuCommand.Description = goPublic.GetLanguageValue(1172, "", "", "", "", "", "", "")
            ParentMenu.MenuCommands.Add(MenuCommand)
            'Show in explorer
            MenuCommand = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(454, "", "", "", "", "", "", ""), New EventHandler(AddressOf Me.OnRightClickMenuClick))
            MenuCommand.Description = goPublic.GetLanguageValue(962, "", "", "", "", "", "", "")
            ParentMenu.MenuCommands.Add(MenuCommand)
        Else 'From ProjectExplorer
            If Me.Points.Count > 0 Then
                'Find on map
                MenuCommand = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(388, "", "", "", "", "", "", ""), New EventHandler(AddressOf Me.OnRightClickMenuClick))
                MenuCommand.Description = goPublic.GetLanguageValue(1174, "", "", "", "", "", "", "")
                ParentMenu.MenuCommands.Add(MenuCommand)
            End If
        End If

        'Properties
        MenuCommand = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(659, "", "", "", "", "", "", ""), New EventHandler(AddressOf Me.OnRightClickMenuClick))
        MenuCommand.Description = goPublic.GetLanguageValue(1405, "", "", "", "", "", "", "")
        ParentMenu.MenuCommands.Add(MenuCommand)

        ' The sub-items below attach to MenuCommand, which still refers to the Properties command
        ' at this point. Reassigning MenuCommand before these lines would move them under another
        ' item.
        Dim MiSettings As Crownwood.DotNetMagic.Menus.MenuCommand = Nothing
        'Copy properties
        MiSettings = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(54, "", "", "", "", "", "", ""), New EventHandler(AddressOf Me.OnRightClickMenuClick))
        MiSettings.Description = goPublic.GetLanguageValue(57, "", "", "", "", "", "", "")
        MenuCommand.MenuCommands.Add(MiSettings)
        'Paste properties
        MiSettings = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(55, "", "", "", "", "", "", ""), New EventHandler(AddressOf Me.OnRightClickMenuClick))
        MiSettings.Description = goPublic.GetLanguageValue(58, "", "", "", "", "", "", "")
        If goPublic.MapObjectProperties Is Nothing Then MiSettings.Enabled = False
        MenuCommand.MenuCommands.Add(MiSettings)
        'Separator
        MiSettings = New Crownwood.DotNetMagic.Menus.MenuCommand(Nothing)
        MenuCommand.MenuCommands.Add(MiSettings)
        'Save default properties
        MiSettings = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(672, "", "", "", "", "", "", ""), New EventHandler(AddressOf Me.OnRightClickMenuClick))
        MiSettings.Description = goPublic.GetLanguageValue(394, "", "", "", "", "", "", "")
        MenuCommand.MenuCommands.Add(MiSettings)
        'End Properties

        If Me.Points.Count > 0 Then
            'Convert to
            MenuCommand = goPublic.MapObjectTools.PrepareConvertToMenu(Me)
            ParentMenu.MenuCommands.Add(MenuCommand)
        End If

        'Content
        MenuCommand = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(861, "", "", "", "", "", "", ""), New EventHandler(AddressOf Me.OnRightClickMenuClick))
        MenuCommand.Description = goPublic.GetLanguageValue(1254, "", "", "", "", "", "", "")
        ParentMenu.MenuCommands.Add(MenuCommand)

        If Me.Points.Count > 0 Then
            'Edit date and time of the points
            MenuCommand = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(1730, "", "", "", "", "", "", ""), New EventHandler(AddressOf Me.OnRightClickMenuClick))
            MenuCommand.Description = goPublic.GetLanguageValue(1113, "", "", "", "", "", "", "")
            ParentMenu.MenuCommands.Add(MenuCommand)
        End If

        'Show in Google Maps
        If goPublic.Script.Enabled = True And Me.Points.Count > 0 Then
            MenuCommand = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(1410, "", "", "", "", "", "", ""), New EventHandler(AddressOf Me.OnRightClickMenuClick))
            MenuCommand.Description = goPublic.GetLanguageValue(426, "", "", "", "", "", "", "")
            ParentMenu.MenuCommands.Add(MenuCommand)
        End If
        'Open Url in browser
        If goPublic.IsUrlValid(Me.mo_Note, False) Then
            MenuCommand = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(1462, "", "", "", "", "", "", ""), New EventHandler(AddressOf Me.OnRightClickMenuClick))
            MenuCommand.Description = goPublic.GetLanguageValue(1255, "", "", "", "", "", "", "")
            ParentMenu.MenuCommands.Add(MenuCommand)
        End If

        ' Point commands are offered only for a right-click on the map with a point under the
        ' cursor. Their handlers read mo_PointOnPositionIndex, so it must still point at the same
        ' point when the command is clicked.
        If FromMap = True And Me.mo_PointOnPositionIndex <> -1 Then
            Dim PtOnPos As cPoint = CType(Me.Points.Item(Me.mo_PointOnPositionIndex), cPoint)
            'Separator
            MenuCommand = New Crownwood.DotNetMagic.Menus.MenuCommand(Nothing)
            ParentMenu.MenuCommands.Add(MenuCommand)
            'Point header
            MenuCommand = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(139, "", "", "", "", "", "", "") & c_Public.MENU_ITEM_PREFIX & PtOnPos.Name & c_Public.MENU_ITEM_SUFFIX, New EventHandler(AddressOf Me.OnRightClickMenuClick))
            MenuCommand.Enabled = False 'Disable menu (Used only as Header/Label!)
            ParentMenu.MenuCommands.Add(MenuCommand)
            'Separator
            MenuCommand = New Crownwood.DotNetMagic.Menus.MenuCommand(Nothing)
            ParentMenu.MenuCommands.Add(MenuCommand)

            'Delete point
            MenuCommand = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(291, "", "", "", "", "", "", ""), New EventHandler(AddressOf Me.OnRightClickMenuClick))
            MenuCommand.Description = goPublic.GetLanguageValue(321, "", "", "", "", "", "", "")
            ParentMenu.MenuCommands.Add(MenuCommand)

            'Show point in explorer
            MenuCommand = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(531, "", "", "", "", "", "", ""), New EventHandler(AddressOf Me.OnRightClickMenuClick))
            MenuCommand.Description = goPublic.GetLanguageValue(971, "", "", "", "", "", "", "")
            ParentMenu.MenuCommands.Add(MenuCommand)
            'Copy coordinate to clipboard
            MenuCommand = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(1273, "", "", "", "", "", "", ""), New EventHandler(AddressOf Me.OnRightClickMenuClick))
            MenuCommand.Description = goPublic.GetLanguageValue(1302, "", "", "", "", "", "", "")
            ParentMenu.MenuCommands.Add(MenuCommand)
            'Change coordinate
            MenuCommand = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(383, "", "", "", "", "", "", ""), New EventHandler(AddressOf Me.OnRightClickMenuClick))
            MenuCommand.Description = goPublic.GetLanguageValue(477, "", "", "", "", "", "", "")
            ParentMenu.MenuCommands.Add(MenuCommand)
            'Point content
            MenuCommand = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(874, "", "", "", "", "", "", ""), New EventHandler(AddressOf Me.OnRightClickMenuClick))
            MenuCommand.Description = goPublic.GetLanguageValue(862, "", "", "", "", "", "", "")
            ParentMenu.MenuCommands.Add(MenuCommand)
            'Show point in Google Maps
            If goPublic.Script.Enabled = True Then
                MenuCommand = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(1410, "", "", "", "", "", "", ""), New EventHandler(AddressOf Me.OnRightClickMenuClick))
                MenuCommand.Description = goPublic.GetLanguageValue(478, "", "", "", "", "", "", "")
                ParentMenu.MenuCommands.Add(MenuCommand)
            End If
            'Open point Url in browser
            If goPublic.IsUrlValid(PtOnPos.Url, False) Then
                MenuCommand = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(1462, "", "", "", "", "", "", ""), New EventHandler(AddressOf Me.OnRightClickMenuClick))
                MenuCommand.Description = goPublic.GetLanguageValue(1504, "", "", "", "", "", "", "")
                ParentMenu.MenuCommands.Add(MenuCommand)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Defines what to do when menu item is clicked on right-clickmenu
    ''' </summary>
    ''' <param name="sender">Sender of this event</param>
    ''' <param name="e">Arguments as raised by the event</param>
    ''' <remarks>Application specific</remarks>
    Public Overrides Sub OnRightClickMenuClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Dispatch is by Description. The point commands use mo_PointOnPositionIndex as set by the
        ' last hit test.
        Dim SenderDescription As Object = sender.Description
        Select Case SenderDescription
            Case goPublic.GetLanguageValue(419, "", "", "", "", "", "", "") 'Activate
                goPublic.MapObjectTools.DeactiveActiveMapObject(True, False)
                goPublic.ActiveMapObject = Me
                goPublic.DrawingActive = Me.HasActiveDrawing
                Me.Activate()
            Case goPublic.GetLanguageValue(1172, "", "", "", "", "", "", "") 'Delete
                Dim doRes As DialogResult = MessageBox.Show(goPublic.GetLanguageValue(754, Me.Name, "", "", "", "", "", ""), CStr(goPublic.Script.Title + goPublic.GetLanguageValue(755, "", "", "", "", "", "", "")), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                If doRes = System.Windows.Forms.DialogResult.Yes Then
                    frmMain.Cursor = Cursors.WaitCursor
                    goPublic.SetInfoText(goPublic.GetLanguageValue(455, "", "", "", "", "", "", ""), False)
                    'Delete MapObject
                    Dim ObjInfo As frmExplorer.sObjectInfo = frmMain.fExplorer.GetProjectObjectInfo(Me.ProjectNode.Key)
                    Dim gO As cGroup = CType(goPublic.Groups.Item(ObjInfo.GroupIndex), cGroup)
                    Dim lO As cLayer = CType(gO.Layers.Item(ObjInfo.LayerIndex), cLayer)
                    lO.MapObjects.RemoveAt(ObjInfo.MapObjectIndex)
                    'Repopulate Project
                    frmMain.fExplorer.PopulateProject("", True)
                    goPublic.RedrawScreen(False, True, True, False, True)
                    'Prepare project flags for saving
                    goPublic.ProjectSaved = False : goPublic.ProjectDefault = False
                    goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(456, "", "", "", "", "", "", ""))
                    goPublic.SetInfoText("", True)
                    frmMain.Cursor = Cursors.Default
                End If
            Case goPublic.GetLanguageValue(962, "", "", "", "", "", "", "")
                'Explorer: Show the object
                frmMain.Cursor = Cursors.WaitCursor
                'Show the explorer if it is not visible
                If frmMain.fExplorer.Visible = False Then
                    Dim ExplorerMenuCommand As Crownwood.DotNetMagic.Menus.MenuCommand = goPublic.FindMenuCommand(frmMain.GetDockWindowsMenu(), MENU_DOCKWINDOWS_PROJECTEXPLORER)
                    If ExplorerMenuCommand IsNot Nothing Then
                        frmMain.ChildFormShowHide(ExplorerMenuCommand, frmMain.fExplorer, False)
                        goPublic.Settings.FormExplorerVisible = ExplorerMenuCommand.Checked
                    End If
                End If
                'Explorer: Activate Tab
                frmMain.fExplorer.treeProject.SelectSameLevel = False
                frmMain.fExplorer.treeProject.SelectedNode = Me.ProjectNode
                frmMain.fExplorer.treeProject.EnsureDisplayed(Me.ProjectNode)
                frmMain.fExplorer.treeProject.SelectSameLevel = True
                If frmMain.fExplorer.tabProject.Selected = False Then frmMain.fExplorer.tabProject.Selected = True
                frmMain.Cursor = Cursors.Default
            Case goPublic.GetLanguageValue(1174, "", "", "", "", "", "", "")
                'Find on map
                Me.FindOnMap()
            Case goPublic.GetLanguageValue(57, "", "", "", "", "", "", "")
                'Copy properties
                Me.SavePropertiesToMemory(Enums.MapObjectType.Wpts)
            Case goPublic.GetLanguageValue(58, "", "", "", "", "", "", "")
                'Paste properties
                Me.LoadPropertiesFromMemory(Enums.MapObjectType.Wpts, False)
            Case goPublic.GetLanguageValue(394, "", "", "", "", "", "", "")
                'Save default properties
                Me.SaveDefaultProperties(Enums.MapObjectType.Wpts)
            Case goPublic.GetLanguageValue(1254, "", "", "", "", "", "", "")
                'Content
                goPublic.ManageContent(Me, Me.Name, Me.Content)
            Case goPublic.GetLanguageValue(1113, "", "", "", "", "", "", "")
                'Edit date and time of the points
                goPublic.EditPointsDateTime(Me.Name, Me.Points)
            Case goPublic.GetLanguageValue(426, "", "", "", "", "", "", "")
                'Show in Google Maps
                goPublic.SetMouseCursor(Cursors.WaitCursor)
                goPublic.SetInfoText(goPublic.GetLanguageValue(1411, "", "", "", "", "", "", ""), False)
                Dim PtScripts As ArrayList
                Dim PtLatLng As String
                ' One marker script is sent per point. Name and note are JavaScript-encoded
                ' because they are placed inside a single-quoted string. ShowInGoogleMaps then
                ' fits the view to all points.
                For Each Pt As cPoint In Me.Points
                    PtScripts = New ArrayList
                    PtLatLng = "new google.maps.LatLng(" & Pt.Latitude.ToString(Globalization.CultureInfo.InvariantCulture) & ", " & Pt.Longitude.ToString(Globalization.CultureInfo.InvariantCulture) & ")"
                    PtScripts.Add("new google.maps.Marker({position: " & PtLatLng & ", map: map, title: '" & System.Web.HttpUtility.JavaScriptStringEncode(Pt.DisplayName) & " - " & System.Web.HttpUtility.JavaScriptStringEncode(Pt.DisplayNote) & "'});")
                    goPublic.ExecuteGoogleMapsScripts(PtScripts)
                Next
                Me.ShowInGoogleMaps()
                goPublic.SetInfoText("", True)
                goPublic.SetMouseCursor(Cursors.Default)
            Case goPublic.GetLanguageValue(1255, "", "", "", "", "", "", "")
                'Open Url in browser
                goPublic.OpenUrl(Me.mo_Note)
            Case goPublic.GetLanguageValue(321, "", "", "", "", "", "", "")
                'Delete point
                frmMain.Cursor = Cursors.WaitCursor
                goPublic.SetInfoText(goPublic.GetLanguageValue(297, "", "", "", "", "", "", ""), False)
                Me.Points.RemoveAt(Me.mo_PointOnPositionIndex)
                Me.AfterEdit(False)
                If goPublic.SelectionProject.Count > 0 Then If goPublic.SelectionProject.Item(0) Is Me Then frmMain.fExplorer.PopulateContent(-1, True)
                goPublic.RedrawScreen(False, True, True, False, True)
                goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(339, "", "", "", "", "", "", ""))
                goPublic.SetInfoText("", True)
                frmMain.Cursor = Cursors.Default
            Case goPublic.GetLanguageValue(971, "", "", "", "", "", "", "")
                'Explorer: Show the point
                frmMain.Cursor = Cursors.WaitCursor
                'Show the explorer if it is not visible
                If frmMain.fExplorer.Visible = False Then
                    Dim ExplorerMenuCommand As Crownwood.DotNetMagic.Menus.MenuCommand = goPublic.FindMenuCommand(frmMain.GetDockWindowsMenu(), MENU_DOCKWINDOWS_PROJECTEXPLORER)
                    If ExplorerMenuCommand IsNot Nothing Then
                        frmMain.ChildFormShowHide(ExplorerMenuCommand, frmMain.fExplorer, False)
                        goPublic.Settings.FormExplorerVisible = ExplorerMenuCommand.Checked
                    End If
                End If

                'Explorer: Activate Tab
                frmMain.fExplorer.treeProject.SelectSameLevel = False
                frmMain.fExplorer.treeProject.SelectedNode = Me.ProjectNode
                frmMain.fExplorer.treeProject.EnsureDisplayed(Me.ProjectNode)
                frmMain.fExplorer.treeProject.SelectSameLevel = True

                If frmMain.fExplorer.tabProject.Selected = False Then frmMain.fExplorer.tabProject.Selected = True

                'Select correct row
                If Me.mo_PointOnPositionIndex > -1 And Me.mo_PointOnPositionIndex < frmMain.fExplorer.DataGridPoints.Rows.Count Then
                    frmMain.fExplorer.DataGridPoints.SuspendLayout() 'This avoids flickering
                    frmMain.fExplorer.DataGridPoints.ClearSelection()
                    frmMain.fExplorer.DataGridPoints.FirstDisplayedScrollingRowIndex = Me.mo_PointOnPositionIndex
                    frmMain.fExplorer.DataGridPoints.Rows(Me.mo_PointOnPositionIndex).Selected = True
                    frmMain.fExplorer.DataGridPoints.ResumeLayout()
                    frmMain.fExplorer.DataGridPoints.Refresh()
                End If
                frmMain.Cursor = Cursors.Default
            Case goPublic.GetLanguageValue(1302, "", "", "", "", "", "", "")
                'Copy coordinate to clipboard
                Dim Pt As cPoint = CType(Me.Points(Me.mo_PointOnPositionIndex), cPoint)
                goPublic.CopyCoordinateToClipboard(Pt.DisplayX, Pt.DisplayY)
            Case goPublic.GetLanguageValue(477, "", "", "", "", "", "", "")
                'Change coordinate
                Dim Pt As cPoint = CType(Me.Points(Me.mo_PointOnPositionIndex), cPoint)
                Dim dbCh As New frmChangeCoordinate
                dbCh.Longitude = Pt.Longitude
                dbCh.Latitude = Pt.Latitude
                ' The point is updated only when the dialog returns OK. The dialog is disposed
                ' either way.
                If dbCh.ShowDialog(goPublic.GetMainForm()) = System.Windows.Forms.DialogResult.OK Then
                    frmMain.Cursor = Cursors.WaitCursor
                    goPublic.SetInfoText(goPublic.GetLanguageValue(386, "", "", "", "", "", "", ""), False)
                    'Update coordinate
                    Pt.Update(dbCh.Longitude, dbCh.Latitude, False, False) : Me.AfterEdit(False)
                    If goPublic.SelectionProject.Count > 0 Then If goPublic.SelectionProject.Item(0) Is Me Then frmMain.fExplorer.PopulateContent(Me.mo_PointOnPositionIndex, True)
                    goPublic.RedrawScreen(False, True, True, False, True)
                    goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(385, "", "", "", "", "", "", ""))
                    goPublic.SetInfoText("", True)
                    frmMain.Cursor = Cursors.Default
                End If
                dbCh.Dispose()
            Case goPublic.GetLanguageValue(862, "", "", "", "", "", "", "")
                'Point content
                Dim Pt As cPoint = CType(Me.Points(Me.mo_PointOnPositionIndex), cPoint)
                goPublic.ManageContent(Pt, Pt.Name, Pt.Content)
            Case goPublic.GetLanguageValue(478, "", "", "", "", "", "", "")
                'Show point in Google Maps
                Dim Pt As cPoint = CType(Me.Points(Me.mo_PointOnPositionIndex), cPoint)
                goPublic.SetMouseCursor(Cursors.WaitCursor)
                goPublic.SetInfoText(goPublic.GetLanguageValue(1411, "", "", "", "", "", "", ""), False)
                Pt.ShowInGoogleMaps()
                goPublic.SetInfoText("", True)
                goPublic.SetMouseCursor(Cursors.Default)
            Case goPublic.GetLanguageValue(1504, "", "", "", "", "", "", "")
                'Open point Url in browser
                Dim Pt As cPoint = CType(Me.Points(Me.mo_PointOnPositionIndex), cPoint)
                goPublic.OpenUrl(Pt.Url)
        End Select
    End Sub

    ''' <summary>
    ''' Opens this MapObject
    ''' </summary>
    ''' <param name="BinReader">BinaryReader to fetch data from</param>
    Public Overrides Sub Open(ByVal BinReader As System.IO.BinaryReader, ByVal Build As Integer, ByVal IsProtected As Boolean)

        If IsProtected = True Then Me.mo_Copyright = 1

        'MapObject
        '---------
        'System.Array       Points
        'System.ArrayList   Content     (contains cContent objects)

        'Public
        '------
        'System.Boolean     mo_Expanded 
        'System.String      mo_Tag
        'System.String      mo_UniqueId
        'cBounds            Bounds

        'System.String      mo_Name
        'System.String      mo_Note
        'System.Byte()      mo_TreeImageBytes
        'System.Drawing.Image 
        '                   mo_TreeImage

        'System.String      mo_PointDefaultName
        'System.Boolean     mo_Visible
        'System.Boolean     mo_Detectable
        'System.Boolean     mo_Moveable
        'System.String      mo_ShowLabels
        'System.Integer     mo_PointWidth
        'System.Integer     mo_PointColor
        'System.Integer     mo_PointTransparency
        'System.String      mo_LabelFont (name)
        'System.Single      mo_LabelFont (size)
        'System.Integer     mo_LabelFont (style)
        'System.Integer     mo_LabelForeColor
        'System.Integer     mo_LabelBackColor
        'System.Integer     mo_LabelBorderColor
        'System.Integer     mo_LabelBackColorTransparency
        'System.Integer     mo_LabelPositionX
        'System.Integer     mo_LabelPositionY

        Me.mo_Expanded = BinReader.ReadBoolean
        Me.mo_Tag = BinReader.ReadString
        Me.mo_UniqueId = BinReader.ReadString

        Me.Bounds.Longitude_Min = BinReader.ReadDouble
        Me.Bounds.Longitude_Max = BinReader.ReadDouble
        Me.Bounds.Latitude_Min = BinReader.ReadDouble
        Me.Bounds.Latitude_Max = BinReader.ReadDouble

        Me.mo_Name = BinReader.ReadString
        Me.mo_Note = BinReader.ReadString
        goPublic.ReadBytes(BinReader, Me.mo_TreeImageBytes)
        Me.mo_TreeImage = goPublic.ByteArrayToImage(Me.mo_TreeImageBytes)
        goPublic.ReadImageName(BinReader, Build, Me.mo_TreeImage)

        Me.mo_PointDefaultName = BinReader.ReadString
        Me.mo_Visible = BinReader.ReadBoolean
        Me.mo_Detectable = BinReader.ReadBoolean
        Me.mo_Moveable = BinReader.ReadBoolean

        'Build 200 stores the labels as a boolean, later builds as a language id
        Dim ShowLabels As String = goPublic.GetLanguageValue(1209, "", "", "", "", "", "", "")
        Dim tBool As Boolean = Nothing
        ' Files from builds before 200 hold no labels field at all and keep the default read
        ' above. Build 200 holds a Boolean, where True means show names. Builds after 200 hold a
        ' language id string. Save always writes the language id form, so anything saved by this
        ' code is read by the Build > 200 branch.
        Select Case Build
            Case 200
                tBool = BinReader.ReadBoolean
                If tBool = True Then ShowLabels = goPublic.GetLanguageValue(1210, "", "", "", "", "", "", "")
        End Select
        If Build > 200 Then ShowLabels = goPublic.LangIdToPropertyString(BinReader.ReadString)
        Me.mo_ShowLabels = ShowLabels

        Dim tInt As Integer = 0
        Dim tStr As String = Nothing
        Dim tSng As Single = 0.0
        Dim tFSt As Integer = 0

        Me.mo_PointWidth = BinReader.ReadInt32
        ' Colours are stored as 32-bit ARGB values and restored with FromArgb. Transparency is
        ' stored separately.
        tInt = BinReader.ReadInt32 'Convert from Integer to Color
        Me.mo_PointColor = Color.FromArgb(tInt)
        Me.mo_PointTransparency = BinReader.ReadInt32

        'GDI font from familyName, emSize and Style
        tStr = BinReader.ReadString
        tSng = BinReader.ReadSingle
        tFSt = BinReader.ReadInt32
        Me.mo_LabelFont = New Font(tStr, tSng, goPublic.IntegerToFontStyle(tFSt))
        tInt = BinReader.ReadInt32 'Convert from Integer to Color
        Me.mo_LabelForeColor = Color.FromArgb(tInt)
        tInt = BinReader.ReadInt32 'Convert from Integer to Color
        Me.mo_LabelBackColor = Color.FromArgb(tInt)
        tInt = BinReader.ReadInt32 'Convert from Integer to Color
        Me.mo_LabelBorderColor = Color.FromArgb(tInt)

        Me.mo_LabelBackColorTransparency = BinReader.ReadInt32
        Me.mo_LabelPositionX = BinReader.ReadInt32
        Me.mo_LabelPositionY = BinReader.ReadInt32

        'Collections
        '-----------
        Dim tPtsCnt As Integer = BinReader.ReadInt32
        Dim ThisPt As cPoint = Nothing
        For i As Integer = 0 To tPtsCnt - 1
            ThisPt = New cPoint
            ThisPt.Open(BinReader, Build)
            Me.Points.Add(ThisPt)
        Next

        Dim tConCnt As Integer = BinReader.ReadInt32
        Dim ThisC As cContent = Nothing
        For i As Integer = 0 To tConCnt - 1
            ThisC = New cContent
            ThisC.Open(BinReader)
            Me.Content.Add(ThisC)
        Next

        'Recreate the Bounds.LocalX/Y/Min/Max
        Dim TopLeftX, TopLeftY, TopRightX, TopRightY, BottomRightX, BottomRightY, BottomLeftX, BottomLeftY As Double
        ' Only the longitude/latitude bounds are stored in the file. The local bounds are rebuilt
        ' here from the four corners, converted into the current map grid. In a projected grid the
        ' corners need not line up with the axes, so each local min and max is taken over the two
        ' corners that can hold it. With no points the local bounds are left untouched; Draw
        ' returns early for an empty list anyway.
        If Me.Points.Count > 0 Then

            'Convert the corners to the LocalX/Y system
            goPublic.WorldConverter.MathConvert(100, goPublic.MapScreen.CrdSysId, _
                                                Me.Bounds.Longitude_Min, Me.Bounds.Latitude_Max, TopLeftX, TopLeftY)
            goPublic.WorldConverter.MathConvert(100, goPublic.MapScreen.CrdSysId, _
                                                Me.Bounds.Longitude_Max, Me.Bounds.Latitude_Max, TopRightX, TopRightY)
            goPublic.WorldConverter.MathConvert(100, goPublic.MapScreen.CrdSysId, _
                                                Me.Bounds.Longitude_Max, Me.Bounds.Latitude_Min, BottomRightX, BottomRightY)
            goPublic.WorldConverter.MathConvert(100, goPublic.MapScreen.CrdSysId, _
                                                Me.Bounds.Longitude_Min, Me.Bounds.Latitude_Min, BottomLeftX, BottomLeftY)

            'Determine XMin & XMax Local from the corners
            Me.Bounds.LocalX_Min = TopLeftX : If BottomLeftX < Me.Bounds.LocalX_Min Then Me.Bounds.LocalX_Min = BottomLeftX
            Me.Bounds.LocalX_Max = TopRightX : If BottomRightX > Me.Bounds.LocalX_Max Then Me.Bounds.LocalX_Max = BottomRightX
            Me.Bounds.LocalY_Min = BottomRightY : If BottomLeftY < Me.Bounds.LocalY_Min Then Me.Bounds.LocalY_Min = BottomLeftY
            Me.Bounds.LocalY_Max = TopLeftY : If TopRightY > Me.Bounds.LocalY_Max Then Me.Bounds.LocalY_Max = TopRightY

        End If

    End Sub

    ''' <summary>
    ''' Saves the active MapObject
    ''' </summary>
    ''' <param name="BinWriter">BinaryWriter to write data to</param>
    Public Overrides Sub Save(ByVal BinWriter As System.IO.BinaryWriter)
        ' This separator is written ahead of the object's data; Open does not read it.
        BinWriter.Write(c_Public.MAP_OBJECT_SEPARATOR)
        BinWriter.Write(Me.mo_Expanded)
        BinWriter.Write(Me.mo_Tag)
        BinWriter.Write(Me.mo_UniqueId)

        BinWriter.Write(Me.Bounds.Longitude_Min)
        BinWriter.Write(Me.Bounds.Longitude_Max)
        BinWriter.Write(Me.Bounds.Latitude_Min)
        BinWriter.Write(Me.Bounds.Latitude_Max)

        BinWriter.Write(Me.mo_Name)
        BinWriter.Write(Me.mo_Note)
        goPublic.WriteBytes(BinWriter, Me.mo_TreeImageBytes)
        goPublic.WriteImageName(BinWriter, Me.mo_TreeImage)

        BinWriter.Write(Me.mo_PointDefaultName)
        BinWriter.Write(Me.mo_Visible)
        BinWriter.Write(Me.mo_Detectable)
        BinWriter.Write(Me.mo_Moveable)

        'Labels are written as a language id
        BinWriter.Write(goPublic.PropertyStringToLangId(Me.mo_ShowLabels))

        'Convert all color objects to Int32
        BinWriter.Write(Me.mo_PointWidth)
        BinWriter.Write(Me.mo_PointColor.ToArgb)
        BinWriter.Write(Me.mo_PointTransparency)
        BinWriter.Write(Me.mo_LabelFont.Name) 'GDI font from family name
        BinWriter.Write(Me.mo_LabelFont.Size) 'emSize
        BinWriter.Write(goPublic.FontStyleToInteger(Me.mo_LabelFont.Style)) 'Save as integer
        BinWriter.Write(Me.mo_LabelForeColor.ToArgb)
        BinWriter.Write(Me.mo_LabelBackColor.ToArgb)
        BinWriter.Write(Me.mo_LabelBorderColor.ToArgb)
        BinWriter.Write(Me.mo_LabelBackColorTransparency)
        BinWriter.Write(Me.mo_LabelPositionX)
        BinWriter.Write(Me.mo_LabelPositionY)

        BinWriter.Write(Me.Points.Count)
        Dim ThisPt As cPoint = Nothing
        For i As Integer = 0 To Me.Points.Count - 1
            ThisPt = CType(Me.Points(i), cPoint)
            ThisPt.Save(BinWriter)
        Next

        BinWriter.Write(Me.Content.Count)
        Dim ThisC As cContent = Nothing
        For i As Integer = 0 To Me.Content.Count - 1
            ThisC = CType(Me.Content.Item(i), cContent)
            ThisC.Save(BinWriter)
        Next
    End Sub

    ''' <summary>
    ''' Converts points read from gpx file to points and adds them to cWpts
    ''' </summary>
    ''' <param name="Wpt">Array of points read from file as GpxWptType objects</param>
    ''' <param name="ShowProgress">Determines whether the calling process has initialized the progress bar</param>
    ''' <returns>True on success, otherwise False</returns>
    Public Function ConvertFromGpx(ByVal Wpt() As DravaRex.gpx11.wptType, ByVal ShowProgress As Boolean) As Boolean
        Try
            Dim doPoint As cPoint = Nothing
            ' When an exception is caught, the points added before the failure stay in the list
            ' and False is returned.
            For i As Integer = 0 To Wpt.Length - 1
                ' GPX points are numbered by their 1-based position in the input array, without
                ' PointNameFormat.
                doPoint = New cPoint(Wpt(i), Replace(Me.mo_PointDefaultName, cPublic.mcParamPointsCount, CStr(i + 1)))
                Me.Points.Add(doPoint)
                ' Progress advances once per point, so a caller that shows progress must include
                ' these points in its maximum.
                If ShowProgress = True Then goPublic.Progress.Value += 1
            Next

            Me.AfterEdit(True) : Return True
        Catch ex As Exception
            goPublic.LogError(CStr(goPublic.Script.Title), CStr(goPublic.Script.Version), Enums.MapObjectType.Wpts, goPublic.GetLanguageValue(202, "", "", "", "", "", "", ""), goPublic.GetLanguageValue(457, "", "", "", "", "", "", ""), ex.Message, "", False) : Return False
        End Try
    End Function

    ''' <summary>
    ''' Exports all points as lines of text to the given StreamWriter
    ''' </summary>
    ''' <param name="StrWriter">Reference to the File to export to</param>
    ''' <param name="Delimiter">Delimiter between values</param>
    ''' <param name="GroupName">Name of the Group this mapobject belongs to</param>
    ''' <param name="LayerName">Name of the Layer this mapobject belongs to</param>
    ''' <param name="MapObjectName">Name to be used for the name of this MapObject</param>
    Public Overrides Sub ExportDelimitedText(ByVal StrWriter As System.IO.StreamWriter, ByVal Delimiter As String, ByVal GroupName As String, ByVal LayerName As String, ByVal MapObjectName As String)
        Dim Pt As cPoint = Nothing
        Dim PtText As String = ""
        For i As Integer = 0 To Me.Points.Count - 1
            Pt = CType(Me.Points.Item(i), cPoint)
            ' The delimiter is stripped from names and from the note so each field stays in its
            ' own column. The note is written only on the first row of this object; later rows
            ' keep an empty note column, hence two delimiters. Layer, then group, are prepended,
            ' so a row reads group, layer, object, note, then the point fields.
            If i = 0 Then
                'The note is only exported for the first point of each MapObject
                PtText = Me.Name.Replace(Delimiter, "") & Delimiter & Me.Note.Replace(Delimiter, "").Replace(vbCrLf, " ") & Delimiter & Pt.ConvertToTextLine(Delimiter)
            Else
                PtText = Me.Name.Replace(Delimiter, "") & Delimiter & Delimiter & Pt.ConvertToTextLine(Delimiter)
            End If
            If LayerName <> Nothing Then PtText = LayerName.Replace(Delimiter, "") & Delimiter & PtText
            If GroupName <> Nothing Then PtText = GroupName.Replace(Delimiter, "") & Delimiter & PtText
            StrWriter.WriteLine(PtText)
        Next
    End Sub

    ''' <summary>
    ''' Converts points read from a shapefile file to points and adds them to cWpts
    ''' </summary>
    ''' <param name="ShapePoints">ArrayList containing GpsShapeNET.Shape objects with the shape information</param>
    ''' <param name="CrdSysId">The ShapeFile grid</param>
    ''' <param name="Xoffset">The Xoffset to shift the wpts </param>
    ''' <param name="Yoffset">The Yoffset to shift the wpts</param>
    ''' <param name="ShowProgress">Determines whether the calling process has initialized the progress bar</param>
    ''' <param name="NameIndex">Index of the column from the DBF to be used as the Point name</param>
    ''' <param name="NoteIndex">Index of the column from the DBF to be used as the Point note</param>
    ''' <returns>True on success, otherwise False</returns>
    Public Function ConvertFromShape(ByVal ShapePoints As ArrayList, ByVal CrdSysId As Integer, ByVal Xoffset As Double, ByVal Yoffset As Double, ByVal ShowProgress As Boolean, _
                                     ByVal NameIndex As Integer, ByVal NoteIndex As Integer) As Boolean
        Dim shp As GpsShapeNET.Shape = Nothing
        Try
            Dim CrdX As Double = 0.0, CrdY As Double = 0.0, MapX As Double, MapY As Double, MapZ As Double
            ' Points added before an exception stay in the list, and the function then returns
            ' False.
            For i As Integer = 0 To ShapePoints.Count - 1
                shp = CType(ShapePoints(i), GpsShapeNET.Shape)
                ' The offsets are applied in the shapefile's own grid, before conversion into grid
                ' 100.
                CrdX = shp.X + Xoffset
                CrdY = shp.Y + Yoffset
                goPublic.WorldConverter.MathConvert(CrdSysId, 100, CrdX, CrdY, MapX, MapY)
                ' A Z below 0.1 is treated as missing, and the altitude is looked up at the
                ' converted position instead.
                If shp.Z < 0.1 Then
                    MapZ = goPublic.GetAltitude(100, MapX, MapY, False, "")
                Else
                    MapZ = shp.Z
                End If

                Dim doPt As cPoint = New cPoint(MapX, MapY, MapZ, False)
                Dim PName As String = ""
                ' Only an index above 0 selects a DBF column. 0 or less falls back to the default
                ' name with the 1-based input position, and to an empty note.
                If NameIndex > 0 Then
                    PName = frmImportShape.AttributeToString(shp, NameIndex)
                Else
                    PName = Replace(Me.mo_PointDefaultName, cPublic.mcParamPointsCount, (i + 1).ToString(goPublic.Settings.PointNameFormat))
                End If
                doPt.Name = PName
                Dim PNote As String = ""
                If NoteIndex > 0 Then
                    PNote = frmImportShape.AttributeToString(shp, NoteIndex)
                End If
                doPt.Note = PNote
                Me.Points.Add(doPt)
                If ShowProgress = True Then goPublic.Progress.Value += 1
            Next

            Me.AfterEdit(False) : Return True
        Catch ex As Exception
            goPublic.LogError(CStr(goPublic.Script.Title), CStr(goPublic.Script.Version), Enums.MapObjectType.Wpts, goPublic.GetLanguageValue(202, "", "", "", "", "", "", ""), goPublic.GetLanguageValue(457, "", "", "", "", "", "", ""), ex.Message, "", False) : Return False
        End Try
    End Function

    ''' <summary>
    ''' All points become nodes of a single shape, written as one record in the given grid, each
    ''' node carrying its altitude.
    ''' </summary>
    Public Function ConvertToShape(ByVal SF As GpsShapeNET.ShapeFile, ByVal CrdSysId As Integer) As Boolean
        Try
            Dim shp As New GpsShapeNET.Shape
            Dim Pt As cPoint = Nothing
            Dim CrdX As Double = 0.0, CrdY As Double = 0.0
            For i As Integer = 0 To Me.Points.Count - 1
                Pt = CType(Me.Points(i), cPoint)
                goPublic.WorldConverter.MathConvert(100, CrdSysId, Pt.Longitude, Pt.Latitude, CrdX, CrdY)
                shp.AddNode(CrdX, CrdY, Pt.Altitude, 0)
            Next

            SF.Write(shp) : Return True
        Catch ex As Exception
            goPublic.LogError(CStr(goPublic.Script.Title), CStr(goPublic.Script.Version), Enums.MapObjectType.Wpts, goPublic.GetLanguageValue(202, "", "", "", "", "", "", ""), goPublic.GetLanguageValue(457, "", "", "", "", "", "", ""), ex.Message, "", False) : Return False
        End Try
    End Function

#End Region

#Region " Google Earth Related Functions "

    ''' <summary>
    ''' Returns an ArrayList with the JavaScripts for this Geometry.
    ''' </summary>
    ''' <returns>List of statements for this geometry</returns>
    Public Overrides Function PrepareGEScript() As System.Collections.ArrayList
        ' The script is the concatenation of every point's own script, in list order.
        Dim sList As New ArrayList
        For Each Pt As cPoint In Me.Points
            sList.AddRange(Pt.PrepareGEScript)
        Next
        Return sList
    End Function

    Public Overrides Function GetGoogleMapsScripts() As System.Collections.ArrayList
        ' The extremes start at the opposite limits so the first point sets all four. For an empty
        ' list they stay at those limits.
        Dim MinLatitude As Double = Double.MaxValue, MaxLatitude As Double = Double.MinValue
        Dim MinLongitude As Double = Double.MaxValue, MaxLongitude As Double = Double.MinValue
        Dim AvgLatitude As Double = 0, AvgLongitude As Double = 0
        Dim sList As New ArrayList
        For Each Pt As cPoint In Me.Points
            MinLatitude = Math.Min(Pt.Latitude, MinLatitude)
            MaxLongitude = Math.Max(Pt.Longitude, MaxLongitude)
            MaxLatitude = Math.Max(Pt.Latitude, MaxLatitude)
            MinLongitude = Math.Min(Pt.Longitude, MinLongitude)
            AvgLatitude += Pt.Latitude
            AvgLongitude += Pt.Longitude
        Next
        ' The count is floored at 1 so an empty list yields a centre of 0, 0 instead of dividing
        ' by zero. Example: points at latitude 10 and 20 give 15.
        AvgLatitude /= Math.Max(1, Me.Points.Count)
        AvgLongitude /= Math.Max(1, Me.Points.Count)

        sList.Add("var southWest = new google.maps.LatLng(" & MinLatitude.ToString(Globalization.CultureInfo.InvariantCulture) & ", " & MinLongitude.ToString(Globalization.CultureInfo.InvariantCulture) & ");")
        sList.Add("var northEast = new google.maps.LatLng(" & MaxLatitude.ToString(Globalization.CultureInfo.InvariantCulture) & ", " & MaxLongitude.ToString(Globalization.CultureInfo.InvariantCulture) & ");")
        sList.Add("var bounds = new google.maps.LatLngBounds(southWest, northEast);")
        sList.Add("map.fitBounds(bounds);")
        sList.Add("var center = new google.maps.LatLng(" & AvgLatitude.ToString(Globalization.CultureInfo.InvariantCulture) & "," & AvgLongitude.ToString(Globalization.CultureInfo.InvariantCulture) & ");")
        Return sList
    End Function

    Public Overrides Function ShowInGoogleMaps() As Boolean
        Dim sList As ArrayList = Me.GetGoogleMapsScripts
        Return goPublic.ExecuteGoogleMapsScripts(sList)
    End Function

#End Region

#Region " MapObject Properties "

    ''' <summary>
    ''' Name property
    ''' </summary>
    <LocalCategory(146, "A."), _
     LocalDisplayName(147, "01."), _
     LocalDescription(148), _
     LocalDefaultValue(450), _
     System.ComponentModel.Bindable(False), System.ComponentModel.DesignOnly(False), _
     System.ComponentModel.Browsable(True), System.ComponentModel.ReadOnly(False)> _
    Public Property Name() As String
        Get
            ' A protected object shows a leading "*" in its name. Every setter below ignores
            ' writes while mo_Copyright > 0, and Open sets it to 1 when the file is protected.
            If Me.mo_Copyright > 0 Then
                Return "*" & Me.mo_Name
            Else
                Return Me.mo_Name
            End If
        End Get
        Set(ByVal Value As String)
            If Me.mo_Copyright > 0 Then Return
            Me.mo_Name = Value
            ' The tree node text follows the name, and an open profile for this object is
            ' refreshed.
            If Me.ProjectNode IsNot Nothing Then
                Me.ProjectNode.Text = Value
            End If
            If Me.mo_ProfileIndex <> -1 Then goPublic.DisplayActiveProfile()
        End Set
    End Property

    ''' <summary>
    ''' Note property
    ''' </summary>
    <LocalCategory(146, "A."), _
     LocalDisplayName(149, "02."), _
     LocalDescription(150), _
     System.ComponentModel.Editor("Zennoza.NoteEditor", GetType(System.Drawing.Design.UITypeEditor)), _
     System.ComponentModel.DefaultValue(""), _
     System.ComponentModel.Bindable(False), System.ComponentModel.DesignOnly(False), _
     System.ComponentModel.Browsable(True), System.ComponentModel.ReadOnly(False)> _
    Public Property Note() As String
        Get
            Return Me.mo_Note
        End Get
        Set(ByVal Value As String)
            If Me.mo_Copyright > 0 Then Return
            Me.mo_Note = Value
        End Set
    End Property

    ''' <summary>
    ''' TreeImage property
    ''' </summary>
    <LocalCategory(146, "A."), _
     LocalDisplayName(159, "03."), _
     LocalDescription(160), _
     System.ComponentModel.TypeConverter("Zennoza.ImageExTypeConverter"), _
     System.ComponentModel.Editor("Zennoza.ImageEditor", GetType(System.Drawing.Design.UITypeEditor)), _
     System.ComponentModel.DefaultValue(GetType(Bitmap), "bitmap"), _
     System.ComponentModel.Bindable(False), System.ComponentModel.DesignOnly(False), _
     System.ComponentModel.Browsable(True), System.ComponentModel.ReadOnly(False)> _
    Public Property TreeImage() As System.Drawing.Image
        Get
            Return Me.mo_TreeImage
        End Get
        Set(ByVal Value As System.Drawing.Image)
            If Me.mo_Copyright > 0 Then Return
            Me.mo_TreeImage = Value
            If Me.mo_TreeImage IsNot Nothing Then Me.mo_TreeImage.Tag = goPublic.ImagePropertyTag
            ' The stored bytes come from goPublic.ImageBytes rather than from Value, so that must
            ' hold the bytes of the same image when this runs. Save writes these bytes, not the
            ' image.
            Me.mo_TreeImageBytes = goPublic.ImageBytes
            If Me.ProjectNode IsNot Nothing Then
                Me.ProjectNode.Image = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' PointDefaultName property
    ''' </summary>
    <LocalCategory(146, "A."), _
     LocalDisplayName(390, "04."), _
     LocalDescription(391), _
     LocalDefaultValue(392), _
     System.ComponentModel.Bindable(False), System.ComponentModel.DesignOnly(False), _
     System.ComponentModel.Browsable(True), System.ComponentModel.ReadOnly(False)> _
    Public Property PointDefaultName() As String
        Get
            Return Me.mo_PointDefaultName
        End Get
        Set(ByVal Value As String)
            If Me.mo_Copyright > 0 Then Return
            Me.mo_PointDefaultName = Value
            Dim cnt As Integer = 0
            ' Changing the template renames every point by its 1-based position, overwriting any
            ' names already set.
            For Each Pt As cPoint In Me.Points
                cnt += 1
                Pt.Name = Replace(Me.mo_PointDefaultName, cPublic.mcParamPointsCount, cnt.ToString(goPublic.Settings.PointNameFormat))
            Next
            frmMain.fExplorer.RefreshContent()
        End Set
    End Property

    ''' <summary>
    ''' Visible property
    ''' </summary>
    <LocalCategory(151, "B."), _
     LocalDisplayName(152, "05."), _
     LocalDescription(153), _
     System.ComponentModel.TypeConverter(GetType(YesNoTypeConverter)), _
     System.ComponentModel.DefaultValue(True), _
     System.ComponentModel.Bindable(False), System.ComponentModel.DesignOnly(False), _
     System.ComponentModel.Browsable(True), System.ComponentModel.ReadOnly(False)> _
    Public Property Visible() As Boolean
        Get
            Return Me.mo_Visible
        End Get
        Set(ByVal Value As Boolean)
            Me.mo_Visible = Value
            If Me.ProjectNode IsNot Nothing Then
                ' The after-check event is suppressed while the tree checkbox is synced, so
                ' setting the check does not trigger that event's handling.
                goPublic.SuppressAfterCheckEvent = True
                Me.ProjectNode.Checked = Value
                goPublic.SuppressAfterCheckEvent = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' Detectable property
    ''' </summary>
    <LocalCategory(151, "B."), _
     LocalDisplayName(156, "06."), _
     LocalDescription(157), _
     System.ComponentModel.TypeConverter(GetType(YesNoTypeConverter)), _
     System.ComponentModel.DefaultValue(True), _
     System.ComponentModel.Bindable(False), System.ComponentModel.DesignOnly(False), _
     System.ComponentModel.Browsable(True), System.ComponentModel.ReadOnly(False)> _
    Public Property Detectable() As Boolean
        Get
            ' A protected object always reports False, whatever was stored.
            If Me.mo_Copyright > 0 Then
                Return False
            Else
                Return Me.mo_Detectable
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Me.mo_Copyright > 0 Then Return
            Me.mo_Detectable = Value
        End Set
    End Property

    ''' <summary>
    ''' Moveable property
    ''' </summary>
    <LocalCategory(151, "B."), _
     LocalDisplayName(730, "07."), _
     LocalDescription(731), _
     System.ComponentModel.TypeConverter(GetType(YesNoTypeConverter)), _
     System.ComponentModel.DefaultValue(True), _
     System.ComponentModel.Bindable(False), System.ComponentModel.DesignOnly(False), _
     System.ComponentModel.Browsable(True), System.ComponentModel.ReadOnly(False)> _
    Public Property Moveable() As Boolean
        Get
            ' A protected object always reports False, so it never offers to move.
            If Me.mo_Copyright > 0 Then
                Return False
            Else
                Return Me.mo_Moveable
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Me.mo_Copyright > 0 Then Return
            Me.mo_Moveable = Value
        End Set
    End Property

    ''' <summary>
    ''' ShowLabels property
    ''' </summary>
    <LocalCategory(151, "B."), _
     LocalDisplayName(193, "08."), _
     LocalDescription(194), _
     System.ComponentModel.TypeConverter("Zennoza.ShowLabelsList"), _
     LocalDefaultValue(1209), _
     System.ComponentModel.Bindable(False), System.ComponentModel.DesignOnly(False), _
     System.ComponentModel.Browsable(True), System.ComponentModel.ReadOnly(False)> _
    Public Property ShowLabels() As String
        Get
            Return Me.mo_ShowLabels
        End Get
        Set(ByVal Value As String)
            If Me.mo_Copyright > 0 Then Return
            Me.mo_ShowLabels = Value
        End Set
    End Property

    ''' <summary>
    ''' PointWidth property
    ''' </summary>
    <LocalCategory(169, "C."), _
     LocalDisplayName(197, "09."), _
     LocalDescription(198), _
     System.ComponentModel.DefaultValue(4), _
     System.ComponentModel.Bindable(False), System.ComponentModel.DesignOnly(False), _
     System.ComponentModel.Browsable(True), System.ComponentModel.ReadOnly(False)> _
    Public Property PointWidth() As Integer
        Get
            Return Me.mo_PointWidth
        End Get
        Set(ByVal Value As Integer)
            If Me.mo_Copyright > 0 Then Return
            Me.mo_PointWidth = Value
            ' The width is clamped to 1..50 pixels.
            If Me.mo_PointWidth < 1 Then Me.mo_PointWidth = 1
            If Me.mo_PointWidth > 50 Then Me.mo_PointWidth = 50
        End Set
    End Property

    ''' <summary>
    ''' PointColor property
    ''' </summary>
    <LocalCategory(169, "C."), _
     LocalDisplayName(199, "10."), _
     LocalDescription(200), _
     System.ComponentModel.DefaultValue(GetType(Color), "White"), _
     System.ComponentModel.Bindable(False), System.ComponentModel.DesignOnly(False), _
     System.ComponentModel.Browsable(True), System.ComponentModel.ReadOnly(False)> _
    Public Property PointColor() As System.Drawing.Color
        Get
            Return Me.mo_PointColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If Me.mo_Copyright > 0 Then Return
            Me.mo_PointColor = Value
        End Set
    End Property

    ''' <summary>
    ''' PointTransparency property
    ''' </summary>
    <LocalCategory(169, "C."), _
     LocalDisplayName(1016, "11."), _
     LocalDescription(1017), _
     System.ComponentModel.DefaultValue(0), _
     System.ComponentModel.Bindable(False), System.ComponentModel.DesignOnly(False), _
     System.ComponentModel.Browsable(True), System.ComponentModel.ReadOnly(False)> _
    Public Property PointTransparency() As Integer
        Get
            Return Me.mo_PointTransparency
        End Get
        Set(ByVal Value As Integer)
            If Me.mo_Copyright > 0 Then Return
            Me.mo_PointTransparency = Value
            ' The value is clamped to 0..255 because Draw turns it into alpha 255 - value.
            If Me.mo_PointTransparency < 0 Then Me.mo_PointTransparency = 0
            If Me.mo_PointTransparency > 255 Then Me.mo_PointTransparency = 255
        End Set
    End Property

    ''' <summary>
    ''' LabelFont property
    ''' </summary>
    <LocalCategory(344, "D."), _
     LocalDisplayName(351, "12."), _
     LocalDescription(352), _
     System.ComponentModel.TypeConverter("Zennoza.FontExTypeConverter"), _
     System.ComponentModel.DefaultValue(GetType(Font), "Tahoma"), _
     System.ComponentModel.Bindable(False), System.ComponentModel.DesignOnly(False), _
     System.ComponentModel.Browsable(True), System.ComponentModel.ReadOnly(False)> _
    Public Property LabelFont() As System.Drawing.Font
        Get
            Return Me.mo_LabelFont
        End Get
        Set(ByVal Value As System.Drawing.Font)
            If Me.mo_Copyright > 0 Then Return
            Me.mo_LabelFont = Value
        End Set
    End Property

    ''' <summary>
    ''' LabelForeColor property
    ''' </summary>
    <LocalCategory(344, "D."), _
     LocalDisplayName(345, "13."), _
     LocalDescription(346), _
     System.ComponentModel.DefaultValue(GetType(Color), "Black"), _
     System.ComponentModel.Bindable(False), System.ComponentModel.DesignOnly(False), _
     System.ComponentModel.Browsable(True), System.ComponentModel.ReadOnly(False)> _
    Public Property LabelForeColor() As System.Drawing.Color
        Get
            Return Me.mo_LabelForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If Me.mo_Copyright > 0 Then Return
            Me.mo_LabelForeColor = Value
        End Set
    End Property

    ''' <summary>
    ''' LabelBackColor property
    ''' </summary>
    <LocalCategory(344, "D."), _
     LocalDisplayName(347, "14."), _
     LocalDescription(348), _
     System.ComponentModel.DefaultValue(GetType(Color), "White"), _
     System.ComponentModel.Bindable(False), System.ComponentModel.DesignOnly(False), _
     System.ComponentModel.Browsable(True), System.ComponentModel.ReadOnly(False)> _
    Public Property LabelBackColor() As System.Drawing.Color
        Get
            Return Me.mo_LabelBackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If Me.mo_Copyright > 0 Then Return
            Me.mo_LabelBackColor = Value
        End Set
    End Property

    ''' <summary>
    ''' LabelBorderColor property
    ''' </summary>
    <LocalCategory(344, "D."), _
     LocalDisplayName(349, "15."), _
     LocalDescription(350), _
     System.ComponentModel.DefaultValue(GetType(Color), "Black"), _
     System.ComponentModel.Bindable(False), System.ComponentModel.DesignOnly(False), _
     System.ComponentModel.Browsable(True), System.ComponentModel.ReadOnly(False)> _
    Public Property LabelBorderColor() As System.Drawing.Color
        Get
            Return Me.mo_LabelBorderColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If Me.mo_Copyright > 0 Then Return
            Me.mo_LabelBorderColor = Value
        End Set
    End Property

    ''' <summary>
    ''' LabelBackColorTransparency property
    ''' </summary>
    <LocalCategory(344, "D."), _
     LocalDisplayName(357, "16."), _
     LocalDescription(358), _
     System.ComponentModel.DefaultValue(0), _
     System.ComponentModel.Bindable(False), System.ComponentModel.DesignOnly(False), _
     System.ComponentModel.Browsable(True), System.ComponentModel.ReadOnly(False)> _
    Public Property LabelBackColorTransparency() As Integer
        Get
            Return Me.mo_LabelBackColorTransparency
        End Get
        Set(ByVal Value As Integer)
            If Me.mo_Copyright > 0 Then Return
            Me.mo_LabelBackColorTransparency = Value
            ' The value is clamped to 0..255 because Draw turns it into alpha 255 - value.
            If Me.mo_LabelBackColorTransparency < 0 Then Me.mo_LabelBackColorTransparency = 0
            If Me.mo_LabelBackColorTransparency > 255 Then Me.mo_LabelBackColorTransparency = 255
        End Set
    End Property

    ''' <summary>
    ''' LabelPositionX property
    ''' </summary>
    <LocalCategory(344, "D."), _
     LocalDisplayName(353, "17."), _
     LocalDescription(354), _
     System.ComponentModel.DefaultValue(5), _
     System.ComponentModel.Bindable(False), System.ComponentModel.DesignOnly(False), _
     System.ComponentModel.Browsable(True), System.ComponentModel.ReadOnly(False)> _
    Public Property LabelPositionX() As Integer
        Get
            Return Me.mo_LabelPositionX
        End Get
        Set(ByVal Value As Integer)
            If Me.mo_Copyright > 0 Then Return
            Me.mo_LabelPositionX = Value
        End Set
    End Property

    ''' <summary>
    ''' LabelPositionY property
    ''' </summary>
    <LocalCategory(344, "D."), _
     LocalDisplayName(355, "18."), _
     LocalDescription(356), _
     System.ComponentModel.DefaultValue(-20), _
     System.ComponentModel.Bindable(False), System.ComponentModel.DesignOnly(False), _
     System.ComponentModel.Browsable(True), System.ComponentModel.ReadOnly(False)> _
    Public Property LabelPositionY() As Integer
        Get
            Return Me.mo_LabelPositionY
        End Get
        Set(ByVal Value As Integer)
            If Me.mo_Copyright > 0 Then Return
            Me.mo_LabelPositionY = Value
        End Set
    End Property

    ''' <summary>
    ''' PointsCount property
    ''' </summary>
    <LocalCategory(273, "E."), _
     LocalDisplayName(1463, "19."), _
     LocalDescription(1464), _
     System.ComponentModel.Bindable(False), System.ComponentModel.DesignOnly(False), _
     System.ComponentModel.Browsable(True), System.ComponentModel.ReadOnly(True)> _
    Public ReadOnly Property PointsCount() As Integer
        Get
            Return Me.Points.Count
        End Get
    End Property

#End Region

#Region " MapObjects functions "

    ''' <summary>
    ''' Creates a segment from this instance.
    ''' </summary>
    ''' <returns>Nothing for waypoints</returns>
    Public Overrides Function CreateSegment() As cMapObject
        Return Nothing
    End Function

    ''' <summary>
    ''' Defines what to do when Middle button is clicked.
    ''' </summary>
    ''' <param name="Point">Clicked point (just added to temporary mapobject) (Nothing from group, layer or project explorer)</param>
    ''' <returns>True, if MapObject is to be kept, otherwise False</returns>
    Public Overrides Function MiddleClick(ByVal Point As cPoint) As Boolean
        'Nothing for the waypoints
        Return False
    End Function

#End Region

End Class
