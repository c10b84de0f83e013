' Hosts an interactive 3D terrain view next to the main map. Create3DView fetches a Dmt around a
' map point, paints the surrounding 2D map layers into a bitmap, and hands both to the
' TheDisplay3D engine as terrain and texture. Keyboard, mouse, wheel and toolbar handlers move the
' camera and then call RenderView, which sets lighting, optionally locks the altitude, renders,
' refreshes the status bar and rebuilds a marker on the main map. The flags SettingView,
' AdjustWindowSize and SettingsLoaded are shared by most input paths and block camera calls while
' a view is being built, while the window is being dragged, or before any view exists. Init3D must
' succeed before Create3DView; view settings persist as XML in 3d.dat between LoadSettings on load
' and SaveSettings on close, and printing or saving captures the rendered frame through a
' temporary bitmap file.
Imports QuoScript9
Imports Braririo.Run3D

Public Class frm3DView

#Region "Declarations"

    ''' <summary>
    ''' Assigned in Init3D and disposed in FormClosed; the methods below use it without a null
    ''' check, so Init3D must run first.
    ''' </summary>
    Private TheDisplay3D As Main = Nothing 'Is Nothing if 3D-functions have not been loaded and created
    Private fDMT As cQuoDmt = Nothing 'the current Dmt
    ''' <summary>
    ''' True only while Create3DView runs; input handlers and Resize return early so the camera is
    ''' not moved against a half-built view.
    ''' </summary>
    Private SettingView As Boolean = False
    ''' <summary>
    ''' Becomes True only after Create3DView has loaded terrain and reset the engine; it gates the
    ''' toolbar through RefreshMenus, the status bar, rendering and all camera input.
    ''' </summary>
    Private SettingsLoaded As Boolean = False
    ''' <summary>
    ''' Raised by ResizeBegin and lowered by ResizeEnd, so during an interactive drag the timer does
    ''' not render and ResizeEnd renders once at the end.
    ''' </summary>
    Private AdjustWindowSize As Boolean = False
    ''' <summary>
    ''' Aspect value passed to Reset and Render; Nothing leaves it at 0 until the first Resize
    ''' computes it from pic3DView and WantedRatio.
    ''' </summary>
    Private ActualRatio As Single = Nothing
    Private WantedRatio As Single = 0.8 '2 meters wide and 2.5 hight = 0.8
    ''' <summary>
    ''' Set by the GotFocus and LostFocus handlers of pic3DView; ProcessCmdKey treats keys as camera
    ''' commands only while it is True and otherwise forwards them to frmMain.
    ''' </summary>
    Private KeyPressed As Boolean = False 'True if the view has the focus
    ''' <summary>
    ''' Updated after every MouseMove, so the next move gives a delta since the previous event
    ''' rather than since the press.
    ''' </summary>
    Private pmousex As Integer 'Vorige muispositie
    Private pmousey As Integer
    Private cmousex As Integer 'Huidige muispositie
    Private cmousey As Integer
    Private startx As Integer 'Startposition van waaruit mouse is ingedrukt
    Private starty As Integer
    Private Cursor3D As New System.Windows.Forms.Cursor(goPublic.GetEmbeddedResource("3dview.cur"))
    ''' <summary>
    ''' Last button state seen by MouseDown or MouseMove, cleared on MouseUp; OnMouseWheel reads it
    ''' to switch zooming into its Rotate mode while the left button is held.
    ''' </summary>
    Private MButton As MouseButtons = MouseButtons.None
    ''' <summary>
    ''' Created in Load, added to goPublic.AppGroups and removed again in FormClosed; Layer belongs
    ''' to this group and carries the marker objects.
    ''' </summary>
    Private Group As cGroup = Nothing 'Group that has to be removed
    Private Layer As cLayer = Nothing
    ''' <summary>
    ''' Filled by Create3DView: rvw_x and rvw_y hold the centre snapped to the Dmt grid, and the VW_
    ''' fields hold the square range around it used for the map image, the terrain and the outline
    ''' drawn by CreateViewObject.
    ''' </summary>
    Private View3D As s3DViewRange = Nothing 'Used to keep track of the area to display
    Public AllowShowAll As Boolean = True 'geeft aan waarvoor het scherm gebruikt mag worden
    Public AllowHideAll As Boolean = True
    Public ReceiveMapMessages As Boolean = False
    Public ReceiveDrawMessages As Boolean = False
    Public ReceiveSystemMessages As Boolean = False
    Private Structure s3DViewRange
        Public VW_X1 As Double
        Public VW_Y1 As Double
        Public VW_X2 As Double
        Public VW_Y2 As Double
        Public rvw_x As Double
        Public rvw_y As Double
    End Structure
    ''' <summary>
    ''' Written and read with XmlSerializer, which handles public fields; an element that is absent
    ''' from an older 3d.dat leaves that field at its default value.
    ''' </summary>
    <Serializable()> _
    Public Structure s3DViewSettings
        Public ViewArea As Double 'size of area to display (meters)
        Public BackgroundColor As Integer
        Public LockAltitudeView As Boolean
        Public LockAltitudeMeters As Double
        Public LightsOn As Boolean
        Public LightsInView As Boolean
        Public LightX As Single
        Public LightZ As Single
        Public DirectionLightXpix As Integer
        Public DirectionLightYpix As Integer
        Public AltitudeScale As Single
        ''' <summary>
        ''' 0 keeps the camera as the engine sets it, 1 looks east and 2 looks north; both
        ''' Create3DView and btnResetView apply it.
        ''' </summary>
        Public StartupPosition As Integer
        ''' <summary>
        ''' When False, CreateRouteObject leaves the layer empty, so no marker appears on the main
        ''' map.
        ''' </summary>
        Public DrawOnMap As Boolean
    End Structure
    ''' <summary>
    ''' Loaded by LoadSettings, edited through frm3DViewSettings in btnSettings_Click and written
    ''' back by SaveSettings.
    ''' </summary>
    Public VS As s3DViewSettings
    ''' <summary>
    ''' Outline of the 3D range built by CreateViewObject; CreateRouteObject adds it again after
    ''' clearing the layer.
    ''' </summary>
    Dim m_Area As cArea = Nothing
    Dim m_Route As cRoute = Nothing
    ''' <summary>
    ''' The styles are set before InitializeComponent; double buffering with AllPaintingInWmPaint
    ''' keeps all painting inside WM_PAINT and skips a separate background erase.
    ''' </summary>
    Public Sub New()

        'Enables 3D and double buffering
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
    <Security.Permissions.PermissionSet(Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        'listens for windows messages
        frmMain.ProcessWindowMessage(Me, m)
        MyBase.WndProc(m)
    End Sub
#End Region

#Region "Menu, button, key and mouse handlers"
    <Security.Permissions.PermissionSet(Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal KeyData As System.Windows.Forms.Keys) As Boolean
        If KeyPressed Then 'allow for keyboard control, but prevent doubling the action
            If SettingView Then Exit Function 'do nothing if busy setting a new view
            If AdjustWindowSize Then Exit Function 'do nothing if busy adjusting to new windowsize
            If SettingsLoaded = False Then Exit Function 'do nothing if SetViewProperties hasn't been called yet
            ' Keys.ToString gives a bare name such as "A" or "Left" only without modifiers;
            ' Shift+A becomes "A, Shift" and falls into Case Else.
            Dim Key As String = KeyData.ToString
            Select Case Key
                Case "A", "D", "W", "S", "Q", "Z", "Y"
                    ' Letters go to MoveCameraPosition unchanged with step 1; the toolbar buttons
                    ' send the same letters with step 2.
                    TheDisplay3D.MoveCameraPosition(Key, 1)
                    RenderView()
                Case "Left"
                    ' Arrow keys turn the view by 10 units horizontally or vertically; Up passes a
                    ' negative vertical value and Down a positive one.
                    TheDisplay3D.MoveCameraView(-10, 0)
                    RenderView()
                Case "Right"
                    TheDisplay3D.MoveCameraView(10, 0)
                    RenderView()
                Case "Up"
                    TheDisplay3D.MoveCameraView(0, -10)
                    RenderView()
                Case "Down"
                    TheDisplay3D.MoveCameraView(0, 10)
                    RenderView()
                Case Else
            End Select
        Else
            frmMain.ProcessKeyborad(Me, msg, KeyData) 'Call ProcessKeyMessage for each key-press not used
        End If
    End Function
    <Security.Permissions.PermissionSet(Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)
        If SettingView Then Exit Sub
        If AdjustWindowSize Then Exit Sub
        If SettingsLoaded = False Then Exit Sub
        Dim Rotate As Integer = 0
        If MButton = Windows.Forms.MouseButtons.Left Then Rotate = 1
        If e.Delta <> 0 Then
            TheDisplay3D.ZoomCameraView(CSng(e.Delta / 100), Rotate)
            RenderView()
        End If
    End Sub

    Public Sub PrepareEdit()
        goPublic.Edit.EnableEdit(False, False, False, False)
    End Sub
    ''' <summary>
    ''' Every caption and tooltip comes from goPublic.GetLanguageValue by numeric key; Load calls
    ''' this before anything is shown.
    ''' </summary>
    Private Sub SetLanguageStrings()

        Me.Text = goPublic.GetLanguageValue(203)
        btnCreate3DView.Text = goPublic.GetLanguageValue(266)
        btnCreate3DView.Tooltip = goPublic.GetLanguageValue(266)
        btnResetView.Tooltip = goPublic.GetLanguageValue(1212)
        btnMoveLeft.Tooltip = goPublic.GetLanguageValue(267)
        btnMoveRight.Tooltip = goPublic.GetLanguageValue(268)
        btnMoveForward.Tooltip = goPublic.GetLanguageValue(270)
        btnMoveBackward.Tooltip = goPublic.GetLanguageValue(271)
        btnRotateLeft.Tooltip = goPublic.GetLanguageValue(380)
        btnRotateRight.Tooltip = goPublic.GetLanguageValue(381)
        btnRotateUp.Tooltip = goPublic.GetLanguageValue(1127)
        btnRotateDown.Tooltip = goPublic.GetLanguageValue(1128)
        btnCameraUp.Tooltip = goPublic.GetLanguageValue(1129)
        btnCameraDown.Tooltip = goPublic.GetLanguageValue(1130)
        btnZoomIn.Tooltip = goPublic.GetLanguageValue(68)
        btnZoomOut.Tooltip = goPublic.GetLanguageValue(69)
        btnSave.Tooltip = goPublic.GetLanguageValue(1177)
        btnPrint.Tooltip = goPublic.GetLanguageValue(1208)
        btnSettings.Tooltip = goPublic.GetLanguageValue(656)

        Me.ttMain.SetToolTip(sbarZ, goPublic.GetLanguageValue(282))
        Me.ttMain.SetToolTip(sbarBearing, goPublic.GetLanguageValue(321))


    End Sub

    ''' <summary>
    ''' Restores the form bounds, falling back to position 100,100 when none are stored, then reads
    ''' VS from 3d.dat in the application data folder. A missing file and a failed read both end at
    ''' SetDefaults; a successful read exits before it, so stored values are never overwritten by
    ''' the defaults.
    ''' </summary>
    Private Sub LoadSettings()
        Dim Left As Integer
        Dim Top As Integer
        Dim Width As Integer
        Dim Height As Integer

        If goPublic.Settings.LoadFormSettings(Me, Left, Top, Width, Height) Then
            Me.Left = Left
            Me.Top = Top
            Me.Width = Width
            Me.Height = Height
        Else 'No previous settings
            Me.Left = 100
            Me.Top = 100
        End If

        ' The view settings file sits in the application data folder, separate from the form
        ' bounds kept by goPublic.Settings.
        Dim Fname As String = goPublic.ApplicationDataFolder() & "\3d.dat"

        If System.IO.File.Exists(Fname) Then 'previous settings available

            Dim fs As System.IO.FileStream = Nothing

            Try
                fs = New System.IO.FileStream(Fname, IO.FileMode.Open, IO.FileAccess.Read)
                Dim x As New System.Xml.Serialization.XmlSerializer(GetType(s3DViewSettings))
                VS = CType(x.Deserialize(fs), s3DViewSettings)
            Catch ex As Exception
                goPublic.LogError(goPublic.Script.ProductName, goPublic.Script.CurrentModule, "frm3DView", "LoadSettings", "Settings for 3d-view could not be loaded", ex.Message, "", False)
                ' Disposed here because the GoTo leaves this path before the normal close below.
                If fs IsNot Nothing Then fs.Dispose()
                GoTo SetDefaults
            End Try

            Try
                fs.Close() : fs.Dispose()
            Catch ex As Exception
            End Try

            Exit Sub
        End If

' Reached on first run and after a read error; only the fields listed here are set, and
' Create3DView uses ViewArea 5000 to size the view.
SetDefaults:
        'create initial settings
        VS.ViewArea = 5000 'Meters
        VS.LightsOn = True
        VS.LightsInView = True
        VS.LockAltitudeView = False
        VS.LockAltitudeMeters = 500 'Meters
        VS.LightX = 0.0F 'default light direction x
        VS.LightZ = 0.0F 'default light direction z
        VS.DirectionLightXpix = 35 'pixel value as from left of screen
        VS.DirectionLightYpix = 35 'pixel value as from top of screen
        VS.BackgroundColor = System.Drawing.Color.Black.ToArgb 'Default when first initialized
        ' Negative by default; Create3DView passes Math.Abs of it to the engine, so -60 and 60
        ' render alike.
        VS.AltitudeScale = -60 '1.0 = normal
        VS.StartupPosition = 0
        VS.DrawOnMap = True

    End Sub

    ''' <summary>
    ''' Saves the form bounds, then rewrites 3d.dat from scratch: the old file is deleted first,
    ''' ignoring failure, and FileMode.Create truncates any file that is still there.
    ''' </summary>
    Private Sub SaveSettings()
        Dim Fname As String = ""
        Dim fs As System.IO.FileStream

        'Save position,size and visible
        goPublic.Settings.SaveFormSettings(Me)

        'Save extensive settings
        Fname = goPublic.ApplicationDataFolder() & "\" & "3d.dat"
        Try
            If System.IO.File.Exists(Fname) Then
                System.IO.File.Delete(Fname)
            End If
        Catch ex As Exception
        End Try
        fs = Nothing
        Try
            fs = New System.IO.FileStream(Fname, IO.FileMode.Create, IO.FileAccess.Write)
            Dim x As New System.Xml.Serialization.XmlSerializer(GetType(s3DViewSettings))
            x.Serialize(fs, VS)
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.ProductName, goPublic.Script.CurrentModule, "frm3DView", "SaveSettings", "Settings for 3d-view could not be saved", ex.Message, "", False)
        End Try

        ' Close runs outside the write Try, so the stream is released whether serialization
        ' succeeded or not; any error here is swallowed by the empty Catch.
        Try
            fs.Close() : fs.Dispose()
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Replaces the layer contents with a closed outline through the four corners of View3D, taken
    ''' in order around the rectangle. Create3DView calls it after the range is set and before the
    ''' map image is painted.
    ''' </summary>
    Private Sub CreateViewObject()
        Layer.MapObjects.Clear()

        m_Area = New cArea(goPublic.GetLanguageValue(203), "3DView", _
                            True, False, False, True, False, goPublic.GetLanguageValue(1209), 1, Color.Black, _
                             0, "", 1, System.Drawing.Color.White, 0, Color.Black, 220, "", Color.Black, True, False)

        Dim p As New cPoint(View3D.VW_X1, View3D.VW_Y2, True) : m_Area.Points.Add(p)
        p = New cPoint(View3D.VW_X2, View3D.VW_Y2, True) : m_Area.Points.Add(p)
        p = New cPoint(View3D.VW_X2, View3D.VW_Y1, True) : m_Area.Points.Add(p)
        p = New cPoint(View3D.VW_X1, View3D.VW_Y1, True) : m_Area.Points.Add(p)

        ' Runs after all four points are added, so the bounds cover the whole rectangle.
        m_Area.PrepareBounds()
        Layer.MapObjects.Add(m_Area)

    End Sub
    ''' <summary>
    ''' Rebuilds the map marker after every render. The layer is cleared first and stays empty when
    ''' no view is loaded or DrawOnMap is False; otherwise it gets m_Area plus a two-point red route
    ''' from the camera position along its bearing for ViewArea / 4, which is 1250 for the default
    ''' 5000, and the main map is redrawn.
    ''' </summary>
    Private Sub CreateRouteObject()

        Layer.MapObjects.Clear()

        If Me.SettingsLoaded = False Then Exit Sub
        If Me.VS.DrawOnMap = False Then Exit Sub

        m_Route = New cRoute
        m_Route.Name = goPublic.GetLanguageValue(203)
        m_Route.Visible = True
        m_Route.Detectable = False
        m_Route.Moveable = False
        m_Route.ShowLine = True
        m_Route.ShowPoints = False
        m_Route.ShowLabels = goPublic.GetLanguageValue(1209)
        m_Route.ShowCurve = False
        m_Route.ShowDirection = goPublic.GetLanguageValue(189)
        m_Route.LineWidth = 14
        m_Route.LineColor = System.Drawing.Color.Red
        m_Route.LineTransparency = 170
        m_Route.LineStyle = ""
        m_Route.IsGhost = True

        Dim x As Double, y As Double
        TheDisplay3D.Get2dCameraPosition(x, y) 'x,y are in Mappoint crdSys
        Dim bearing As Double = TheDisplay3D.Get2dCameraDirection(True) 'bearing as of origin-point and in rad

        Dim _X As Double, _Y As Double 'local screen crdSys
        ' MathConvert turns the camera point into _X,_Y, which serve both as the route start and
        ' as the origin of the bearing projection below.
        goPublic.WorldConverter.MathConvert(goPublic.MapScreen.CrdSysId, 100, x, y, _X, _Y)

        Dim X2 As Double, Y2 As Double 'world crdSys
        goPublic.CalculateLonLatFromDistBearing(_X, _Y, bearing, VS.ViewArea / 4, X2, Y2)

        Dim p As New cPoint(_X, _Y, False) : m_Route.Points.Add(p)
        p = New cPoint(X2, Y2, False) : m_Route.Points.Add(p)

        m_Route.PrepareBounds()
        Layer.MapObjects.Add(m_Area)
        Layer.MapObjects.Add(m_Route)

        'Redraw the screen
        goPublic.RedrawScreen(False, False, True, False, False)

    End Sub
    ''' <summary>
    ''' Creates the engine bound to the window handle of pic3DView; on failure it logs, shows a
    ''' message and returns False. TheDisplay3D is assigned before Init is called, so it is not
    ''' Nothing even when Init fails.
    ''' </summary>
    Public Function Init3D() As Boolean
        'load 3D-functions and create object
        'Returns true if succesfull

        'Displays error message otherwise

        Dim ErrorString As String = ""

        TheDisplay3D = New Braririo.Run3D.Main

        If TheDisplay3D.Init(Me.pic3DView.Handle, ErrorString) = False Then
            goPublic.LogError(goPublic.Script.ProductName, goPublic.Script.CurrentModule, "frm3DView", "Init3D", "Call to mainclass's .Init failed.", ErrorString, "", False)
            MessageBox.Show(goPublic.GetLanguageValue(204), goPublic.Script.ProductName + goPublic.GetLanguageValue(205), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Else
            Return True
        End If

    End Function
    ''' <summary>
    ''' Builds a view centred on Xc,Yc in stages, each of which runs only if the one before it
    ''' succeeded: Dmt lookup, LoadDmt, range and 2D image, SetViewProperties, LoadTerrain, Reset.
    ''' SettingsLoaded becomes True only after Reset succeeds, and SettingView blocks input for the
    ''' whole call. Passing RenderView False lets btnSettings_Click restore its own camera before
    ''' the first render.
    ''' </summary>
    Public Sub Create3DView(ByVal Xc As Double, ByVal Yc As Double, ByVal RenderView As Boolean)
        'Creates a 3D view, rendering is done when "RenderView" is true
        frmMain.Cursor = Cursors.WaitCursor 'Creating a 3d view could take a while, given the parameters

        goPublic.SetInfoText(goPublic.GetLanguageValue(263), False)

        Dim ErrStr As String = ""
        SettingsLoaded = False
        Me.SettingView = True
        If Me.WindowState = FormWindowState.Minimized Then Me.WindowState = FormWindowState.Normal

        ' Asks for a Dmt covering the centre in the map screen's coordinate system; Nothing means
        ' the view is not built and only the message is shown.
        fDMT = goPublic.GetDmt(goPublic.MapScreen.CrdSysId, Xc, Yc, True)

        If fDMT Is Nothing Then
            'Initial cQuoDMT object creation failed.
            goPublic.LogError(goPublic.Script.ProductName, goPublic.Script.CurrentModule, "frm3DView", "Create3DView", "No DMT is available for this area.", "Try to download World DTM.", "", False)
            MessageBox.Show(goPublic.GetLanguageValue(206), goPublic.Script.ProductName + goPublic.GetLanguageValue(205), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            'Close a previous dmt
            ErrStr = ""
            ' A failed CloseDmt is only logged, and loading continues.
            If TheDisplay3D.CloseDmt(ErrStr) = False Then goPublic.LogError(goPublic.Script.ProductName, goPublic.Script.CurrentModule, "frm3DView", "Create3DView", "Call to Mainclass's .CloseDMT failed.", ErrStr, "", False)
            'Open map-area of the DMT using the new class. (self updating between DMT-Class and 3DLib)

            ErrStr = ""
            ' The engine receives the extent, grid size, resolution, altitude type and path
            ' straight from fDMT.
            If TheDisplay3D.LoadDmt(fDMT.X1, fDMT.Y1, fDMT.X2, fDMT.Y2, fDMT.Cols, fDMT.Rows, fDMT.Resolution, fDMT.AltType, fDMT.Path, ErrStr) = False Then
                goPublic.LogError(goPublic.Script.ProductName, goPublic.Script.CurrentModule, "frm3DView", "Create3DView", "Call to Mainclass's .OpenDMT failed.", ErrStr, "", False)
                MessageBox.Show(goPublic.GetLanguageValue(255), goPublic.Script.ProductName + goPublic.GetLanguageValue(205), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                'Create the new view, resize it for best perspective
                Dim ScreenMetX As Double = -1 : Dim ScreenMetY As Double = -1
                Dim mpp As Double = goPublic.CalculateMetersPerPixel(goPublic.MapScreen.ZoomFactor, _
                                goPublic.MapScreen.CrdSysId, goPublic.MapScreen.X1, goPublic.MapScreen.Y1, _
                                goPublic.MapScreen.X2, goPublic.MapScreen.Y2, CInt(goPublic.MapScreen.Xpix), CInt(goPublic.MapScreen.Ypix), ScreenMetX, ScreenMetY)

                'Get origin of current view
                View3D.rvw_x = CInt(Int(Xc / Me.fDMT.Resolution)) * Me.fDMT.Resolution 'view starts at ...
                View3D.rvw_y = CInt(Int(Yc / Me.fDMT.Resolution)) * Me.fDMT.Resolution 'view ends at ...

                ' Half the view width in main-map pixels: ViewArea 5000 at mpp 10 gives W = 250,
                ' so the bitmap is 500x500 and the range spans 250 * ZoomFactor on each side of
                ' the centre.
                Dim W As Integer = CInt(VS.ViewArea / 2 / mpp) 'Size of view in pixels
                Dim KeepZoomCorrectionY As Double = goPublic.MapScreen.ZoomCorrectionY
                ' Forced to 1 so the Y extent below equals the X extent and the map image is drawn
                ' square; the old value is restored only after the image exists.
                goPublic.MapScreen.ZoomCorrectionY = 1
                View3D.VW_X1 = View3D.rvw_x - W * goPublic.MapScreen.ZoomFactor
                View3D.VW_Y1 = View3D.rvw_y - W * (goPublic.MapScreen.ZoomFactor / goPublic.MapScreen.ZoomCorrectionY)
                View3D.VW_X2 = View3D.rvw_x + W * goPublic.MapScreen.ZoomFactor
                View3D.VW_Y2 = View3D.rvw_y + W * (goPublic.MapScreen.ZoomFactor / goPublic.MapScreen.ZoomCorrectionY)
                CreateViewObject() 'draw a symbol on the map
                ' Both sides are 2 * W; when that exceeds 10000 Create2DMapImage refuses and
                ' returns Nothing, which ends the build with SettingsLoaded still False.
                Dim a As Bitmap = Me.Create2DMapImage(W * 2, W * 2)
                goPublic.MapScreen.ZoomCorrectionY = KeepZoomCorrectionY
                If a Is Nothing = False Then 'Succes 2d maps

                    Dim MS As New System.IO.MemoryStream
                    a.Save(MS, System.Drawing.Imaging.ImageFormat.Bmp)
                    a.Dispose()
                    ' Rewound so LoadTerrain reads the bitmap from its first byte.
                    MS.Seek(0, IO.SeekOrigin.Begin)

                    TheDisplay3D.alt_scale = Math.Abs(VS.AltitudeScale)
                    ErrStr = ""
                    If TheDisplay3D.SetViewProperties(3, 2, ErrStr) = True Then 'Update the DirecX Device

                        If TheDisplay3D.LoadTerrain(View3D.VW_X1, View3D.VW_Y1, View3D.VW_X2, View3D.VW_Y2, MS, ErrStr) = True Then
                            If TheDisplay3D.Reset(ActualRatio, ErrStr) = True Then
                                ' From here on camera calls are allowed; lights and background
                                ' colour come from VS before any render.
                                SettingsLoaded = True
                                SetLightsFromVS()
                                Me.TheDisplay3D.bgndColor = System.Drawing.Color.FromArgb(VS.BackgroundColor)
                                ' StartupPosition 0 keeps the camera as Reset left it.
                                If RenderView Then
                                    Select Case VS.StartupPosition
                                        Case 0 'Normal
                                        Case 1 'look east
                                            TheDisplay3D.LookMap(Braririo.GraphicsDX.Camera.CardinalDirections.East, False)
                                        Case 2 'Look north
                                            TheDisplay3D.LookMap(Braririo.GraphicsDX.Camera.CardinalDirections.North, False)
                                    End Select

                                    Me.RenderView()
                                End If
                            Else
                                SettingsLoaded = False
                                goPublic.LogError(goPublic.Script.ProductName, goPublic.Script.CurrentModule, "frm3DView", "Create3DView", "Call to MainClass's .Reset failed.", ErrStr, "", False)
                                MessageBox.Show(goPublic.GetLanguageValue(264), goPublic.Script.ProductName + goPublic.GetLanguageValue(205), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End If
                        Else
                            SettingsLoaded = False
                            goPublic.LogError(goPublic.Script.ProductName, goPublic.Script.CurrentModule, "frm3DView", "Create3DView", "Call to MainClass's .LoadTerrain failed.", ErrStr, "", False)
                            MessageBox.Show(goPublic.GetLanguageValue(264), goPublic.Script.ProductName + goPublic.GetLanguageValue(205), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                    Else
                        SettingsLoaded = False
                        goPublic.LogError(goPublic.Script.ProductName, goPublic.Script.CurrentModule, "frm3DView", "Create3DView", "Call to MainClass's .SetViewProperties failed.", ErrStr, "", False)
                        MessageBox.Show(goPublic.GetLanguageValue(264), goPublic.Script.ProductName + goPublic.GetLanguageValue(205), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                    ' Closed in this branch on every outcome, after all engine calls that could
                    ' read it.
                    MS.Close() : MS.Dispose() : MS = Nothing

                End If
            End If

        End If
        ' Reached on every path, so the input block is lifted and the toolbar matches
        ' SettingsLoaded even after a failure.
        Me.SettingView = False
        Me.RefreshMenus()
        goPublic.SetInfoText("", True)
        frmMain.Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Order matters: lighting and the optional altitude lock adjust the engine before Render
    ''' draws, then the status bar and map marker read the new camera. Every camera-changing handler
    ''' ends by calling this.
    ''' </summary>
    Private Sub RenderView()
        'Updates the 3D-view to screen
        'This also updates the map with positioning info

        'Exit if minimized
        If Me.pic3DView.Width < 2 Or Me.pic3DView.Height < 2 Then Exit Sub

        ' With the light following the view, its direction comes from the camera direction d: d =
        ' 0 gives (0, -1, -1) and d = pi/2 gives (-1, -1, 0). Otherwise the fixed LightX and
        ' LightZ set by SetLightsFromVS stay in effect.
        If VS.LightsOn = True And VS.LightsInView = True Then
            Dim d As Double
            d = TheDisplay3D.Get2dCameraDirection(False)
            TheDisplay3D.light_x = CSng(-Math.Sin(d))
            TheDisplay3D.light_y = -1
            TheDisplay3D.light_z = CSng(-Math.Cos(d))
            TheDisplay3D.SetLights()
        End If

        'Determine if "locking" the altitude of the view is required
        If VS.LockAltitudeView = True Then
            Dim gx As Double, gy As Double 'Mappoint crdsys
            TheDisplay3D.Get2dCameraPosition(gx, gy)

            ' A result of -9999 means no height is known, and the camera altitude is left alone;
            ' otherwise a ground height of 120 plus LockAltitudeMeters 500 puts the camera at 620.
            Dim h As Double = goPublic.GetAltitude(goPublic.MapScreen.CrdSysId, gx, gy, False) '3d-crdsys is world
            If h <> -9999 Then
                h = h + VS.LockAltitudeMeters
                TheDisplay3D.Set2dCameraAltitude(CSng(h))
            End If
        End If

        Dim ErrStr As String = ""

        ' A failed render is logged, but the status bar and marker are still refreshed.
        If TheDisplay3D.Render(ActualRatio, ErrStr) = False Then goPublic.LogError(goPublic.Script.ProductName, goPublic.Script.CurrentModule, "frm3DView", "RenderView", "mainclass's render failed.", ErrStr, "", False)

        RefreshStatusBar()
        Me.CreateRouteObject()
    End Sub

    ''' <summary>
    ''' Paints the main map's content for the View3D range into a Width x Height bitmap: visible
    ''' maps that are activated or have a valid subscription, then brightness, non-animated groups,
    ''' animated groups and finally plugin drawing through frmMain.SendDrawMessage. It returns
    ''' Nothing after a message if a side exceeds 10000 or the bitmap cannot be allocated; the
    ''' caller owns the returned bitmap.
    ''' </summary>
    Private Function Create2DMapImage(ByVal Width As Integer, ByVal Height As Integer) As Bitmap 'Used for REAL-TIME map update

        If Width > 10000 Or Height > 10000 Then
            MessageBox.Show(goPublic.GetLanguageValue(1131), goPublic.Script.ProductName + goPublic.GetLanguageValue(205), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return Nothing
        End If

        Dim Canvas As Bitmap = Nothing

        Try
            ' Allocating a large bitmap can throw; that case is shown, logged with the requested
            ' size, and Nothing is returned.
            Canvas = New Bitmap(Width, Height, Imaging.PixelFormat.Format32bppPArgb)
        Catch ex As Exception
            MessageBox.Show(goPublic.GetLanguageValue(1132), goPublic.Script.ProductName + goPublic.GetLanguageValue(205), MessageBoxButtons.OK, MessageBoxIcon.Error)
            goPublic.LogError(goPublic.Script.ProductName, goPublic.Script.CurrentModule, "frm3DView", "Create2DMapImage", "", ex.Message, Width.ToString & "x" & Height.ToString, False)
            Return Nothing
        End Try

        Dim g As Graphics = Graphics.FromImage(Canvas)
        g.Clear(goPublic.MapScreen.MapBackgroundColor)
        g.InterpolationMode = goPublic.Settings.MapInterpolation 'Use global setting

        Dim Map As cMap = Nothing

        For k As Integer = 0 To goPublic.LoadedMaps.Count - 1
            Map = CType(goPublic.LoadedMaps.Item(k), cMap)

            If (Map.Activated Or Map.Subscription.IsValid) And Map.Visible Then
                Map.DrawMap("", goPublic.MapScreen.ZoomFactor, Me.View3D.VW_X1, Me.View3D.VW_Y1, _
                           Me.View3D.VW_X2, Me.View3D.VW_Y2, Width, Height, g, False, True, False, 0)
            End If
        Next
        ' Brightness is applied after the maps but before the groups, so overlays keep their own
        ' colours.
        goPublic.DrawBrightness(g, goPublic.MapScreen.MapBrightness, Width, Height)

        g.SmoothingMode = goPublic.Settings.Layers1Smoothing
        Dim Group As cGroup = Nothing

        ' AppGroups draw only with AppGroupPrint set; this form's own group has it False, so its
        ' outline and marker never end up in the terrain texture.
        For i As Integer = 0 To goPublic.Groups.Count - 1 Step 1
            Group = CType(goPublic.Groups.Item(i), cGroup)
            If Group.Animated = False Then Group.Draw(goPublic.MapScreen.ZoomFactor, Me.View3D.VW_X1, Me.View3D.VW_Y1, _
                Me.View3D.VW_X2, Me.View3D.VW_Y2, Width, Height, g)
        Next
        For i As Integer = 0 To goPublic.AppGroups.Count - 1 Step 1
            Group = CType(goPublic.AppGroups.Item(i), cGroup)
            If Group.AppGroupPrint And Group.Animated = False Then Group.Draw(goPublic.MapScreen.ZoomFactor, Me.View3D.VW_X1, Me.View3D.VW_Y1, _
                Me.View3D.VW_X2, Me.View3D.VW_Y2, Width, Height, g)
        Next


        ' Animated groups are drawn in a second pass with their own smoothing setting, so they lie
        ' above the static ones.
        g.SmoothingMode = goPublic.Settings.Layers2Smoothing
        For i As Integer = 0 To goPublic.Groups.Count - 1 Step 1
            Group = CType(goPublic.Groups.Item(i), cGroup)
            If Group.Animated Then Group.Draw(goPublic.MapScreen.ZoomFactor, Me.View3D.VW_X1, Me.View3D.VW_Y1, _
                Me.View3D.VW_X2, Me.View3D.VW_Y2, Width, Height, g)
        Next
        For i As Integer = 0 To goPublic.AppGroups.Count - 1 Step 1
            Group = CType(goPublic.AppGroups.Item(i), cGroup)
            If Group.AppGroupPrint And Group.Animated Then Group.Draw(goPublic.MapScreen.ZoomFactor, Me.View3D.VW_X1, Me.View3D.VW_Y1, _
                Me.View3D.VW_X2, Me.View3D.VW_Y2, Width, Height, g)
        Next

        g.SmoothingMode = goPublic.Settings.PluginsSmoothing

        frmMain.SendDrawMessage(goPublic.MapScreen.ZoomFactor, Me.View3D.VW_X1, Me.View3D.VW_Y1, _
            Me.View3D.VW_X2, Me.View3D.VW_Y2, Width, Height, g, goPublic.MapScreen.ZoomCorrectionY, "frm3DView") 'Don't draw on screen

        g.Dispose() : g = Nothing

        'Change the format
        Dim Canvas_2 As New Bitmap(Width, Height, Imaging.PixelFormat.Format24bppRgb)
        ' The premultiplied 32-bit canvas is copied into a 24-bit RGB bitmap, which drops alpha;
        ' Create3DView saves this copy as BMP for LoadTerrain.
        g = Graphics.FromImage(Canvas_2)
        g.DrawImage(Canvas, 0, 0, Width, Height)
        g.Dispose() : g = Nothing

        Canvas.Dispose() : Canvas = Nothing
        Return Canvas_2

    End Function
    ''' <summary>
    ''' Applies the stored light direction; when both LightsOn and LightsInView are True, RenderView
    ''' overrides x and z on every render.
    ''' </summary>
    Private Sub SetLightsFromVS()

        TheDisplay3D.light_x = VS.LightX 'Mouse is used to determine direction
        TheDisplay3D.light_y = -1 'camera is above scene (sun is partially behind you)
        TheDisplay3D.light_z = VS.LightZ
        TheDisplay3D.SetLights()

    End Sub
    ''' <summary>
    ''' Shows the camera x,y in the display coordinate system, the altitude in the chosen unit, the
    ''' bearing and the Dmt name; every panel is blanked while no view is loaded.
    ''' </summary>
    Public Sub RefreshStatusBar()
        'according to options selected in plugin made change to displayed items/info

        If SettingsLoaded = True Then
            Dim x As Double, y As Double
            TheDisplay3D.Get2dCameraPosition(x, y)

            Dim x_string As String = "", y_string As String = ""
            goPublic.WorldConverter.DisplayConvert(goPublic.MapScreen.CrdSysId, goPublic.MapScreen.DisplayCrdSysId, x, y, x_string, y_string)

            Dim XIdent As String = "", YIdent As String = ""
            XIdent = "" : YIdent = ""
            ' The axis names of the display coordinate system become the tooltips of the X and Y
            ' panels.
            goPublic.GetCoordSysName(goPublic.CoordSysNameKey(goPublic.MapScreen.DisplayCrdSysId), XIdent, YIdent)
            Me.ttMain.SetToolTip(Me.sbarX, XIdent)
            Me.ttMain.SetToolTip(Me.sbarY, YIdent)

            Me.sbarX.Text = x_string
            Me.sbarY.Text = y_string
            Dim h As Double = TheDisplay3D.Get2dCameraAltitude()
            Me.sbarZ.Text = goPublic.ConvertDistanceToString(h, goPublic.Settings.DisplayAltitudeId)
            Me.sbarBearing.Text = goPublic.ConvertBearingToString(TheDisplay3D.Get2dCameraDirection(True), 0)

            If Me.fDMT Is Nothing = False Then
                Me.sbarDMT.Text = fDMT.Name
            Else
                Me.sbarDMT.Text = ""
            End If
        Else
            Me.sbarX.Text = ""
            Me.sbarY.Text = ""
            Me.sbarZ.Text = ""
            Me.sbarBearing.Text = ""
            Me.sbarDMT.Text = ""
        End If

        Me.sbar3D.Refresh()

    End Sub

#End Region

#Region "Print"

    ''' <summary>
    ''' Recreated on each PrintViewArea call; because it is declared WithEvents, the Handles clause
    ''' on PrintPage attaches to each new instance.
    ''' </summary>
    Private WithEvents PrintViewAreaDoc As System.Drawing.Printing.PrintDocument = Nothing 'Event PrintPage
    Private TmpFileInfo As Integer = Nothing
    ''' <summary>
    ''' Frame captured by SaveViewToTmpFile and drawn by PrintViewAreaDoc_PrintPage.
    ''' </summary>
    Private TmpImage As System.Drawing.Image = Nothing
    ''' <summary>
    ''' Shows the print dialog; on OK it captures the current frame, then Print raises PrintPage,
    ''' which draws a single page because HasMorePages stays False.
    ''' </summary>
    Private Sub PrintViewArea()
        'Prints the current view

        Me.PrintViewAreaDoc = New System.Drawing.Printing.PrintDocument
        PrintViewAreaDoc.DocumentName = goPublic.Script.ProductName + " - " + goPublic.GetLanguageValue(203)

        Dim DlgSettings As New System.Windows.Forms.PrintDialog()
        DlgSettings.Document = PrintViewAreaDoc

        DlgSettings.AllowCurrentPage = False 'We'll keep that one out of the list here
        DlgSettings.AllowPrintToFile = True
        DlgSettings.AllowSelection = False
        DlgSettings.AllowSomePages = False
        DlgSettings.PrintToFile = False
        DlgSettings.UseEXDialog = True 'This ACTUALLY works, but doesn't remember settings

        'Open the dialog, if user presses OK then start printing
        If DlgSettings.ShowDialog(goPublic.GetMainForm) = Windows.Forms.DialogResult.OK Then '(Probably) blocks here until the Job is complete

            'Show waitcursor
            frmMain.Cursor = Cursors.WaitCursor
            goPublic.RefreshWindows()

            'Save the view into a temporary file
            Me.SaveViewToTmpFile()
            Me.TmpFileInfo = 1 'Indicate file to PrintPage is not (yet) used

            ' Print runs synchronously and raises PrintPage before returning, so TmpImage is set
            ' beforehand and the cursor reset follows the job.
            Me.PrintViewAreaDoc.Print() 'MAIN ROUTINE -- THE REAL PRINT !!!!

            'Turn off and clean up
            frmMain.Cursor = Cursors.Default
        End If

        DlgSettings.Dispose() : DlgSettings = Nothing
        PrintViewAreaDoc.Dispose()

        goPublic.RefreshWindows()

    End Sub

    ''' <summary>
    ''' Asks the engine to write the frame to a new temp file, loads it into TmpImage, then tries to
    ''' delete the file and ignores any failure.
    ''' </summary>
    Private Sub SaveViewToTmpFile()
        'saves the current 3D-view to a tmp bmp file

        Dim Tmp As String = System.IO.Path.GetTempFileName()
        TheDisplay3D.SaveToBmpFile(Tmp)
        TmpImage = System.Drawing.Image.FromFile(Tmp)

        Try 'Delete file
            If System.IO.File.Exists(Tmp) Then
                System.IO.File.Delete(Tmp)
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Draws the title and date above the image, then the image scaled to fit inside the margins,
    ''' with a black border.
    ''' </summary>
    Private Sub PrintViewAreaDoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintViewAreaDoc.PrintPage

        'Draw the image on each page

        'Points given are "inside the borders" of a page: WxH 765x940 for a1 (66x100 and marginx,y 6,5)
        'If the margins are not transparent to the writing it is clipped-off.


        Dim Left_ As Single = e.MarginBounds.Left - e.PageSettings.HardMarginX
        ' Subtracting the hard margins turns margin bounds into coordinates relative to the
        ' printable area, where the Graphics origin sits; negative results are clamped to 0.
        Dim Top_ As Single = e.MarginBounds.Top - e.PageSettings.HardMarginY
        If Left_ < 0 Then Left_ = 0
        If Top_ < 0 Then Top_ = 0

        'Image Title at the top
        Dim TitleFont As New System.Drawing.Font("Arial", 8.0, FontStyle.Regular)
        e.Graphics.DrawString(PrintViewAreaDoc.DocumentName, TitleFont, Brushes.Black, Left_, Top_ - 40)

        'Date to the top-right
        Dim DateWidth As SizeF = e.Graphics.MeasureString(goPublic.Script.Date, TitleFont)
        ' The date is right-aligned by subtracting its measured width from the margin width.
        e.Graphics.DrawString(goPublic.Script.Date, TitleFont, Brushes.Black, Left_ + e.MarginBounds.Width - DateWidth.Width, Top_ - 40)

        'Cleanup
        TitleFont.Dispose()

        'We need to now decide if we show the preview of picture fit to width or fit to height
        Dim FitWidth As Integer = e.MarginBounds.Width
        ' Fits to width first: margins of 700x900 with an 800x600 image give 700x525. A 600x1200
        ' image would need a height of 1400, so it fits to height instead and becomes 450x900.
        Dim FitHeight As Integer = CInt((e.MarginBounds.Width / TmpImage.Width) * TmpImage.Height)
        If FitHeight > e.MarginBounds.Height Then 'This means the fit height
            FitWidth = CInt((e.MarginBounds.Height / TmpImage.Height) * TmpImage.Width)
            FitHeight = e.MarginBounds.Height
        End If

        'Now draw the image to the upper left at fit width (or height, which ever fits)
        Dim Rectangle_ As New Rectangle(CInt(Left_), CInt(Top_), FitWidth, FitHeight) 'starting point and size
        e.Graphics.DrawImage(TmpImage, Rectangle_)
        e.Graphics.DrawRectangle(Pens.Black, Rectangle_) 'Outside border
        Me.TmpFileInfo += 1
    End Sub

#End Region

#Region "Form Load, Actions and closing (Resize,Form Closed)"

    ''' <summary>
    ''' Enables the camera, save and print buttons exactly when a view is loaded; btnCreate3DView
    ''' and btnSettings are not touched here.
    ''' </summary>
    Private Sub RefreshMenus()
        btnResetView.Enabled = SettingsLoaded
        btnMoveForward.Enabled = SettingsLoaded
        btnMoveBackward.Enabled = SettingsLoaded
        btnRotateLeft.Enabled = SettingsLoaded
        btnRotateRight.Enabled = SettingsLoaded
        btnRotateUp.Enabled = SettingsLoaded
        btnRotateDown.Enabled = SettingsLoaded
        btnCameraUp.Enabled = SettingsLoaded
        btnCameraDown.Enabled = SettingsLoaded
        btnZoomIn.Enabled = SettingsLoaded
        btnZoomOut.Enabled = SettingsLoaded

        'File management
        btnSave.Enabled = SettingsLoaded
        btnPrint.Enabled = SettingsLoaded

    End Sub
#End Region

    ''' <summary>
    ''' Runs in this order: captions, stored settings, registration with frmMain, then the Tag
    ''' values that the shared click handlers pass to the engine, and finally this form's group and
    ''' layer.
    ''' </summary>
    Private Sub frm3DView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.AllowTransparency = False 'This reduces the flickering
        SetLanguageStrings()
        Me.LoadSettings() 'Loads the default location, size and visible attribute of the current form

        'Set as active in form list
        frmMain.AddToLoadedForms(Me)

        'Check menu as part of file
        Dim mc As Crownwood.DotNetMagic.Menus.MenuCommand = goPublic.FindMenuCommand(frmMain.View3DMenuCommandName, "Map tile options")
        ' The menu entry's check mark follows the form: it is set here and cleared in FormClosed.
        If mc Is Nothing = False Then mc.Checked = True

        Me.SettingView = False
        SettingsLoaded = False
        RefreshMenus()

        ' The move tags reuse the keyboard letters, so btnControlClick can pass them straight to
        ' MoveCameraPosition.
        Me.btnMoveLeft.Tag = "A"
        Me.btnMoveRight.Tag = "D"
        Me.btnMoveForward.Tag = "W"
        Me.btnMoveBackward.Tag = "S"

        ' Rotate and zoom tags are parsed with Val; zoom divides by 100, so "100" becomes 1 and
        ' "-100" becomes -1.
        Me.btnRotateLeft.Tag = "-10"
        Me.btnRotateRight.Tag = "10"

        Me.btnRotateUp.Tag = "10"
        Me.btnRotateDown.Tag = "-10"

        Me.btnCameraUp.Tag = "Q"
        Me.btnCameraDown.Tag = "Y"

        Me.btnZoomIn.Tag = "100"
        Me.btnZoomOut.Tag = "-100"

        Me.RefreshStatusBar()

        'Create groups and layer
        Group = New cGroup
        ' The group is added to goPublic.AppGroups so the objects that CreateViewObject and
        ' CreateRouteObject place in Layer belong to the application's groups; FormClosed removes
        ' it.
        Group.Name = goPublic.GetLanguageValue(203)
        Group.Tag = "3DView"
        Group.Animated = True 'Must be set before adding to collection
        Group.AppGroupPrint = False
        goPublic.AppGroups.Add(Group)

        Layer = New cLayer
        Layer.Name = goPublic.GetLanguageValue(203)
        Layer.Tag = "3DView" : Group.Layers.Add(Layer)

    End Sub

    ''' <summary>
    ''' Closes and disposes the engine if it was created, removes the group, redraws the main map
    ''' after the group is gone unless the application is unloading, then saves settings and
    ''' unregisters from frmMain.
    ''' </summary>
    Private Sub frm3DView_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim ErrorString As String = ""

        If Not IsNothing(TheDisplay3D) Then 'Display3d was loaded
            If TheDisplay3D.CloseDmt(ErrorString) = False Then goPublic.LogError(goPublic.Script.ProductName, goPublic.Script.CurrentModule, "frm3DView", "frm3DView_FormClosed", "Call to mainclass's .CloseDMT failed.", ErrorString, "", False)
            TheDisplay3D.Dispose()
        End If

        goPublic.AppGroups.Remove(Group)
        If VS.DrawOnMap = True And goPublic.UnloadingApplication = False Then goPublic.RedrawScreen(False, False, True, False, True)
        Me.SaveSettings() 'Save currsettings for next showing of form

        frmMain.RemoveFromLoadedForms(CStr(Me.Tag))

        'check menu as part of file
        Dim mc As Crownwood.DotNetMagic.Menus.MenuCommand = goPublic.FindMenuCommand(frmMain.View3DMenuCommandName, "Map tile options")
        If mc Is Nothing = False Then mc.Checked = False
    End Sub

    Private Sub frm3DView_ResizeBegin(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeBegin
        Me.AdjustWindowSize = True
    End Sub

    Private Sub frm3DView_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Computed on every resize, even while other steps are blocked, so the next Reset or
        ' Render uses the current shape: 800x600 gives 800 / 600 * 0.8, about 1.067.
        ActualRatio = CSng((pic3DView.Width / pic3DView.Height) * WantedRatio)

        If SettingView = True Then Exit Sub 'Dynamic view
        If SettingsLoaded = False Then Exit Sub 'Dynamic view
        If Me.WindowState = FormWindowState.Minimized Then Exit Sub

        Dim ErrorString As String = ""

        ' Resets with the new ratio, then arms the one-shot timer, which renders once
        ' AdjustWindowSize is cleared.
        If TheDisplay3D.Reset(ActualRatio, ErrorString) = False Then goPublic.LogError(goPublic.Script.ProductName, goPublic.Script.CurrentModule, "frm3DView", "frm3DView_Resize", "Call to mainclass's .Reset failed.", ErrorString, "", False)
        tmrRender.Enabled = True 'Forces update after a certain timespans

    End Sub

    Private Sub frm3DView_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd

        ' Cleared before the other checks, so the timer and input work again even when no view is
        ' loaded.
        If AdjustWindowSize Then AdjustWindowSize = False
        If SettingView = True Then Exit Sub
        If SettingsLoaded = False Then Exit Sub

        RenderView()

    End Sub

    ''' <summary>
    ''' Works as a one-shot render: the timer disables itself only when it actually renders, so
    ''' while blocked it keeps ticking and tries again.
    ''' </summary>
    Private Sub tmrRender_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrRender.Tick
        If AdjustWindowSize = True Then Exit Sub
        If SettingView Then Exit Sub
        If SettingsLoaded = False Then Exit Sub
        tmrRender.Enabled = False
        RenderView()
    End Sub

    ''' <summary>
    ''' Centres the new view on the main map's current centre and renders it.
    ''' </summary>
    Private Sub btnCreate3DView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCreate3DView.Click
        'Create a 3d-view
        Create3DView(goPublic.MapScreen.Xc, goPublic.MapScreen.Yc, True)
    End Sub

    Private Sub btnResetView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResetView.Click
        'Resets the view to the default view
        If SettingView = True Then Exit Sub
        If AdjustWindowSize = True Then Exit Sub
        If SettingsLoaded = False Then Exit Sub

        ' Calls SetDefaultView and then makes the same StartupPosition choice as Create3DView, so
        ' a reset lands where a new view would start.
        Me.TheDisplay3D.SetDefaultView()

        Select Case VS.StartupPosition
            Case 0 'Normal
            Case 1 'look east
                TheDisplay3D.LookMap(Braririo.GraphicsDX.Camera.CardinalDirections.East, False)
            Case 2 'Look north
                TheDisplay3D.LookMap(Braririo.GraphicsDX.Camera.CardinalDirections.North, False)
        End Select

        RenderView()

    End Sub

    ''' <summary>
    ''' Shared by the four move buttons; each passes its Tag letter with step 2, twice the keyboard
    ''' step.
    ''' </summary>
    Private Sub btnControlClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveForward.Click, btnMoveBackward.Click, btnMoveLeft.Click, btnMoveRight.Click
        If SettingView = True Then Exit Sub
        If AdjustWindowSize = True Then Exit Sub
        If SettingsLoaded = False Then Exit Sub
        TheDisplay3D.MoveCameraPosition(CStr(sender.Tag), 2)
        RenderView()
    End Sub

    ''' <summary>
    ''' Tags of -10 and 10 turn the view horizontally, as the Left and Right keys do.
    ''' </summary>
    Private Sub btnRotateCLick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRotateLeft.Click, btnRotateRight.Click
        If SettingView = True Then Exit Sub
        If AdjustWindowSize = True Then Exit Sub
        If SettingsLoaded = False Then Exit Sub
        TheDisplay3D.MoveCameraView(CSng(Val(sender.Tag)), 0)
        RenderView()
    End Sub

    ''' <summary>
    ''' Tags of 10 and -10 tilt the view vertically.
    ''' </summary>
    Private Sub btnRotateUpDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRotateUp.Click, btnRotateDown.Click
        If SettingView = True Then Exit Sub
        If AdjustWindowSize = True Then Exit Sub
        If SettingsLoaded = False Then Exit Sub
        TheDisplay3D.MoveCameraView(0, CSng(Val(sender.Tag)))
        RenderView()
    End Sub

    ''' <summary>
    ''' Q and Y are letters that ProcessCmdKey also passes to MoveCameraPosition, here with the
    ''' button step of 2.
    ''' </summary>
    Private Sub btnCamUpDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCameraUp.Click, btnCameraDown.Click
        If SettingView = True Then Exit Sub
        If AdjustWindowSize = True Then Exit Sub
        If SettingsLoaded = False Then Exit Sub
        TheDisplay3D.MoveCameraPosition(CStr(sender.Tag), 2)
        RenderView()
    End Sub

    ''' <summary>
    ''' A tag of plus or minus 100 divided by 100 gives a zoom step of plus or minus 1 with Rotate
    ''' 0, a little less than one wheel notch (1.2).
    ''' </summary>
    Private Sub btnZoomClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnZoomIn.Click, btnZoomOut.Click
        If SettingView = True Then Exit Sub
        If AdjustWindowSize = True Then Exit Sub
        If SettingsLoaded = False Then Exit Sub
        TheDisplay3D.ZoomCameraView(CSng(Val(sender.Tag) / 100), 0)
        RenderView()
    End Sub

    ''' <summary>
    ''' Copies the engine's BMP output into the user's file in the format picked by the 1-based
    ''' FilterIndex; any other index falls back to BMP. The temp file is deleted after the bitmap
    ''' and stream are released, and the timer then re-renders the view.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        'Captures the 3D-view to file
        If SettingView = True Then Exit Sub
        If AdjustWindowSize = True Then Exit Sub
        If SettingsLoaded = False Then Exit Sub
        Dim dlg As New System.Windows.Forms.SaveFileDialog
        dlg.Title = goPublic.GetLanguageValue(1177)
        dlg.Filter = goPublic.GetLanguageValue(1178)
        dlg.FilterIndex = 1
        dlg.RestoreDirectory = True 'allows to change current directory
        If dlg.ShowDialog() = DialogResult.OK Then

            Me.Cursor = Cursors.WaitCursor
            goPublic.SetInfoText(goPublic.GetLanguageValue(1179), False)

            Dim ImgFormat As System.Drawing.Imaging.ImageFormat = Nothing
            Select Case dlg.FilterIndex
                Case 1 'bmp
                    ImgFormat = System.Drawing.Imaging.ImageFormat.Bmp
                Case 2 'jpg
                    ImgFormat = System.Drawing.Imaging.ImageFormat.Jpeg
                Case 3 'png
                    ImgFormat = System.Drawing.Imaging.ImageFormat.Png
                Case Else
                    ImgFormat = System.Drawing.Imaging.ImageFormat.Bmp
            End Select

            Dim Tmp As String = System.IO.Path.GetTempFileName()
            TheDisplay3D.SaveToBmpFile(Tmp)

            ' The bitmap reads from this stream, so the stream is closed only after b has been
            ' disposed.
            Dim fs As New System.IO.FileStream(Tmp, IO.FileMode.Open)
            Dim b As New System.Drawing.Bitmap(fs)
            Try
                b.Save(dlg.FileName, ImgFormat)
            Catch ex As Exception
                MessageBox.Show(ex.Message, goPublic.Script.ProductName + goPublic.GetLanguageValue(205), MessageBoxButtons.OK, MessageBoxIcon.Error)
                goPublic.LogError(goPublic.Script.ProductName, goPublic.Script.CurrentModule, "frm3DView", "btnSave_Click", "", ex.Message, dlg.FileName, False)
            End Try
            b.Dispose() : b = Nothing
            fs.Close() : fs.Dispose() : fs = Nothing

            Try 'Delete file
                If System.IO.File.Exists(Tmp) Then
                    System.IO.File.Delete(Tmp)
                End If
            Catch ex As Exception
            End Try

            tmrRender.Enabled = True

            goPublic.SetInfoText("", True)
            Me.Cursor = Cursors.Default

        End If
        dlg.Dispose()

    End Sub

    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        If SettingView = True Then Exit Sub
        If AdjustWindowSize = True Then Exit Sub
        If SettingsLoaded = False Then Exit Sub
        Me.PrintViewArea()
    End Sub

    ''' <summary>
    ''' On OK the view is rebuilt around the same snapped centre with RenderView False, then the
    ''' saved altitude, bearing, pitch and position are put back before a single render. When
    ''' DrawOnMap is now False, the main map is redrawn, since CreateRouteObject left the layer
    ''' empty.
    ''' </summary>
    Private Sub btnSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSettings.Click

        Dim frm As New frm3DViewSettings
        frm.VS = Me.VS
        If frm.ShowDialog(goPublic.GetMainForm) = Windows.Forms.DialogResult.OK Then
            Me.VS = frm.VS
            If Me.SettingsLoaded = True Then 'recreate the view
                Dim va As Double = TheDisplay3D.Get2dCameraAltitude 'get current alt, direction and pitch (if changed by user, fine)
                Dim bear As Double = TheDisplay3D.Get2dCameraDirection(True)
                Dim pitch As Double = TheDisplay3D.Get2dCameraPitch
                Dim x As Double, y As Double
                TheDisplay3D.Get2dCameraPosition(x, y) 'get current camera pos

                ' rvw_x and rvw_y are already on the grid, so snapping them again inside
                ' Create3DView keeps them: 1225 with Resolution 25 stays 1225.
                Me.Create3DView(View3D.rvw_x, View3D.rvw_y, False)
                ' Create3DView can fail and leave SettingsLoaded False; the camera is restored
                ' only after a successful rebuild.
                If Me.SettingsLoaded = True Then
                    TheDisplay3D.Set2dCameraAltitude(CSng(va)) 'set alt, dir, pitch
                    TheDisplay3D.Set2dCameraDirection(CSng(bear))
                    TheDisplay3D.Set2dCameraPitch(CSng(pitch))
                    TheDisplay3D.Set2dCameraPosition(x, y) 'set camera pos
                    Me.RenderView() 'show the 3d-view to the user
                    If Me.VS.DrawOnMap = False Then goPublic.RedrawScreen(False, False, True, False, False)
                End If
            End If
        End If
        frm.Dispose() : frm = Nothing

    End Sub
#Region "Mouse"
    ''' <summary>
    ''' Clicking gives pic3DView focus, which turns on keyboard control through KeyPressed.
    ''' </summary>
    Private Sub pic3dview_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic3DView.Click
        pic3DView.Focus()
    End Sub
    ''' <summary>
    ''' Centres the main map on the camera position without changing the 3D view.
    ''' </summary>
    Private Sub pic3dview_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic3DView.DoubleClick
        If AdjustWindowSize Then Exit Sub
        If SettingView Then Exit Sub
        If SettingsLoaded = False Then Exit Sub
        Dim mx As Double, my As Double
        TheDisplay3D.Get2dCameraPosition(mx, my)
        goPublic.CenterMap(goPublic.MapScreen.CrdSysId, mx, my, False)
    End Sub

    Private Sub pic3dview_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic3DView.GotFocus
        KeyPressed = True
    End Sub
    Private Sub pic3dview_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic3DView.LostFocus
        KeyPressed = False
    End Sub
    ''' <summary>
    ''' Seeds the previous and current positions with the press point, so the first MouseMove delta
    ''' starts from zero.
    ''' </summary>
    Private Sub pic3DView_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles pic3DView.MouseDown
        If AdjustWindowSize Then Exit Sub
        If SettingView Then Exit Sub
        If SettingsLoaded = False Then Exit Sub
        pmousex = e.X
        pmousey = e.Y
        cmousex = e.X
        cmousey = e.Y
        startx = e.X
        starty = e.Y
        MButton = e.Button
    End Sub
    Private Sub pic3DView_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pic3DView.MouseMove
        If AdjustWindowSize Then Exit Sub
        If SettingView Then Exit Sub
        If SettingsLoaded = False Then Exit Sub

        cmousex = e.X
        cmousey = e.Y
        ' Only a left drag rotates: moving 5 px right gives dx = 5, and moving 5 px up gives dy =
        ' 5 because y is inverted.
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left 'rotate
                Dim dx As Single = cmousex - pmousex
                Dim dy As Single = pmousey - cmousey
                TheDisplay3D.MoveCameraView(dx, dy)
                RenderView()
        End Select

        ' Stored after the move, so each event uses only the motion since the previous one.
        pmousex = e.X : pmousey = e.Y
        MButton = e.Button
    End Sub
    Private Sub pic3DView_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles pic3DView.MouseUp
        MButton = MouseButtons.None
    End Sub
#End Region

    ''' <summary>
    ''' Shows a hint until a view is loaded; unless a resize is under way, every paint arms
    ''' tmrRender so the engine output is redrawn after the control repaints.
    ''' </summary>
    Private Sub pic3DView_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pic3DView.Paint
        'Draw something on the control if no dmt is loaded yet
        If SettingsLoaded = False Then
            Dim Msg As String = goPublic.GetLanguageValue(265)
            Dim MyFont As New Font("Arial", 8, FontStyle.Regular)
            Dim MyBrush As New SolidBrush(Color.Red)
            e.Graphics.DrawString(Msg, MyFont, MyBrush, 10, 10)
            MyFont.Dispose() : MyFont = Nothing
            MyBrush.Dispose() : MyBrush = Nothing
        End If
        If AdjustWindowSize = True Then Exit Sub 'avoid stack-overflow
        tmrRender.Enabled = True
    End Sub


End Class
