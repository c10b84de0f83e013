' Records a live GPS track into the open project. Each Start creates a track under the layer
' selected in the project tree, or reuses the existing one, and adds a fresh segment to it. It
' then opens the NMEA parser on the configured serial port and starts tmrGps. Each timer tick
' reads one fix, either from the parser or from a Garmin USB device through
' goPublic.GpsBabelGpsDeviceToGpx. The tick appends the fix as a point to TmpSegment, records an
' undo-history step and draws the new line piece and point straight onto the map image. The
' settings structure LGS is loaded from livegps.xml when the form loads, can be edited only while
' recording is stopped, and is written back when the form closes; btnStartStop.Tag holds the
' start/stop state that decides what a click does.
Option Strict Off
Option Explicit On
Imports GpsToolsNET
Imports DravaRex.Common

Public Class frmLiveGps
    Inherits System.Windows.Forms.Form

    Public AllowShowAll As Boolean = True
    Public AllowHideAll As Boolean = True
    Public ReceiveMapMessages As Boolean = False
    Public ReceiveDrawMessages As Boolean = False
    Public ReceiveSystemMessages As Boolean = False

    ''' <summary>
    ''' These are the track and segment that live points are appended to. TmpTrack persists across
    ''' Start/Stop, so later starts add new segments to the same track. TmpSegment stays Nothing
    ''' until the first successful start, and the tick handler checks for that.
    ''' </summary>
    Private TmpTrack As cTrack = Nothing
    Private TmpSegment As cSegment = Nothing

    ''' <summary>
    ''' A single NMEA parser serves the whole life of the form. OpenParser reconfigures it on each
    ''' start, and it is disposed only when the form closes.
    ''' </summary>
    Private Parser As New GpsToolsNET.NmeaParser()

    ''' <summary>
    ''' These settings are persisted as XML in livegps.xml through XmlSerializer, so every field
    ''' must stay serializable. Because this is a structure, assigning it copies all fields, which
    ''' lets the settings dialog work on a copy.
    ''' </summary>
    <Serializable()> _
    Public Structure sLiveGpsSettings
        ''' <summary>
        ''' GarminUsb selects the device path in tmrGps_Tick: True reads through the GPX conversion,
        ''' False reads through the NMEA parser.
        ''' </summary>
        Dim GarminUsb As Boolean
        Dim SerialPort As Short
        Dim PortBaudRate As Integer
        Dim TimeInterval As Boolean
        Dim DistanceInterval As Boolean
        Dim IntervalSeconds As Integer
        Dim IntervalMeters As Integer
        ''' <summary>
        ''' When LocalDate is True, points are stamped with the PC clock instead of the time
        ''' reported by the device.
        ''' </summary>
        Dim LocalDate As Boolean
        ''' <summary>
        ''' CenterMapType chooses how the map follows the track in tmrGps_Tick: 1 recentres on every
        ''' point, 2 recentres only near the window edge, and any other value never recentres.
        ''' </summary>
        Dim CenterMapType As Integer
    End Structure
    Public LGS As frmLiveGps.sLiveGpsSettings

    Public Sub New()

        ' Double buffering with user painting reduces flicker on repaint. These styles are set
        ' before InitializeComponent builds the controls.
        Me.SetStyle(System.Windows.Forms.ControlStyles.DoubleBuffer, True)
        Me.SetStyle(System.Windows.Forms.ControlStyles.UserPaint, True)
        Me.SetStyle(System.Windows.Forms.ControlStyles.AllPaintingInWmPaint, True)

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    <System.Security.Permissions.PermissionSetAttribute(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

        ' Each window message goes first to frmMain.ProcessWindowMessage and then to the base
        ' class, so the main form sees it without replacing normal handling.
        frmMain.ProcessWindowMessage(Me, m)

        MyBase.WndProc(m)

    End Sub

    <System.Security.Permissions.PermissionSetAttribute(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal KeyData As System.Windows.Forms.Keys) As Boolean
        ' Keys are passed to frmMain.ProcessKeyborad. With no Return statement the function yields
        ' False, so the key is reported as not handled here.
        frmMain.ProcessKeyborad(Me, msg, KeyData)


    End Function

    ''' <summary>
    ''' All editing is switched off (four False flags) while this window is the target, because new
    ''' objects are created from other windows.
    ''' </summary>
    Public Sub PrepareEdit()
        ' if new objects are created they are usualy created outside of this window even if opened (created) from it

        goPublic.Edit.EnableEdit(False, False, False, False)

    End Sub

    Private Sub BuildLanguage()

        Me.Text = goPublic.GetLanguageValue(597)

        Me.btnStartStop.Text = goPublic.GetLanguageValue(598)
        ' The Tag value "start" initialises the state flag that Button1_Click tests, so it must be
        ' set before the first click.
        Me.btnStartStop.Tag = "start"

        Me.btnSettings.Text = goPublic.GetLanguageValue(656)

    End Sub

    Private Sub LoadSettings()
        Dim Left, Top, Width, Height As Integer

        ' Only the stored position is applied. Without stored form settings the form opens at
        ' 100,100.
        If goPublic.Settings.LoadFormSettings(Me, Left, Top, Width, Height) = True Then
            Me.Left = Left
            Me.Top = Top
        Else
            Me.Left = 100
            Me.Top = 100
        End If

        'load customer settings
        Dim FileName As String = goPublic.ApplicationDataFolder() & "\livegps.xml"
        ' A missing file goes straight to the defaults. A file that fails to open or deserialize
        ' is logged, its stream is disposed, and loading also falls back to the defaults.
        If System.IO.File.Exists(FileName) Then
            Dim fs As System.IO.FileStream = Nothing
            Try
                fs = New System.IO.FileStream(FileName, IO.FileMode.Open, IO.FileAccess.Read)
                Dim xser As New Xml.Serialization.XmlSerializer(GetType(sLiveGpsSettings))
                Dim xrs As New Xml.XmlReaderSettings()
                ' DTD processing is prohibited and no resolver is set, so the reader rejects DTDs
                ' and fetches no external resources while reading the file.
                xrs.DtdProcessing = Xml.DtdProcessing.Prohibit
                xrs.XmlResolver = Nothing
                ' Deserialize returns Object. With Option Strict Off it is converted to the
                ' structure on assignment, and a mismatch lands in the Catch.
                Me.LGS = xser.Deserialize(Xml.XmlReader.Create(fs, xrs))
            Catch ex As Exception
                goPublic.LogError(goPublic.Script.Title, goPublic.Script.Version, "frmLiveGps", "LoadSettings", "Error", ex.Message, "", False)
                If fs IsNot Nothing Then fs.Dispose()
                GoTo DefaultSettings
            End Try
            ' Closing after a successful read is best-effort. Errors here are ignored and loading
            ' continues.
            Try
                fs.Close()
                fs.Dispose()
            Catch ex As Exception
            End Try
            GoTo SettingsLoaded
        End If

' The defaults are port 0, baud 0, a point every 5 seconds in time mode, 50 for distance mode,
' device time stamps, and CenterMapType 2.
DefaultSettings:
        Me.LGS.GarminUsb = False
        Me.LGS.SerialPort = 0
        Me.LGS.PortBaudRate = 0
        Me.LGS.IntervalSeconds = 5
        Me.LGS.IntervalMeters = 50
        Me.LGS.TimeInterval = True
        Me.LGS.DistanceInterval = False
        Me.LGS.LocalDate = False
        Me.LGS.CenterMapType = 2

SettingsLoaded:
        ' Both paths end here, so the timer interval always matches whichever settings ended up in
        ' LGS.
        SetTimer()

    End Sub

    Private Sub SaveSettings()

        ' The form position is saved through the shared settings store, separately from the XML
        ' file.
        goPublic.Settings.SaveFormSettings(Me)

        Dim FileName As String = goPublic.ApplicationDataFolder() & "\livegps.xml"
        Try
            ' The old file is removed first. Deletion errors are ignored, and FileMode.Create
            ' overwrites an existing file anyway.
            If System.IO.File.Exists(FileName) Then
                System.IO.File.Delete(FileName)
            End If
        Catch ex As Exception
        End Try

        Dim fs As System.IO.FileStream = Nothing
        Try
            fs = New System.IO.FileStream(FileName, IO.FileMode.Create, IO.FileAccess.Write)
            Dim xser As New Xml.Serialization.XmlSerializer(GetType(sLiveGpsSettings))
            xser.Serialize(fs, Me.LGS)
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.Title, goPublic.Script.Version, "frmLiveGps", "SaveSettings", "Error", ex.Message, "", False)
        End Try
        ' If the stream never opened, fs is Nothing and calling Close on it raises an exception.
        ' That exception, like any other close error, is swallowed here.
        Try
            fs.Close()
            fs.Dispose()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' In time mode, IntervalSeconds 5 gives 5000 ms. Distance mode polls every second and lets
    ''' tmrGps_Tick drop points that are too close. Distance mode is applied second, so it wins when
    ''' both flags are set. With neither flag set, the interval keeps its previous value.
    ''' </summary>
    Private Sub SetTimer()

        If Me.LGS.TimeInterval = True Then
            Me.tmrGps.Interval = Me.LGS.IntervalSeconds * 1000
        End If
        If Me.LGS.DistanceInterval = True Then
            Me.tmrGps.Interval = 1000
        End If

    End Sub

    Private Function AddTrackAndSegment() As Boolean
        Dim dinfo As frmExplorer.sObjectInfo
        Dim NodeDesc As String
        Dim Segment As cSegment

AddTrack:
        ' prepare new track
        dinfo = New frmExplorer.sObjectInfo
        NodeDesc = ""
        If TmpTrack Is Nothing Then

            'Add Track to project
            Dim Node As Crownwood.DotNetMagic2005.Controls.Node = frmMain.fExplorer.treeProject.SelectedNode
            If Node Is Nothing Then
                MessageBox.Show(goPublic.GetLanguageValue(184), goPublic.Script.Title + goPublic.GetLanguageValue(600), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
            dinfo = frmMain.fExplorer.GetProjectObjectInfo(Node.Key)
            'Do we have a layer or group selected?
            If dinfo.LayerIndex < 0 Then
                MessageBox.Show(goPublic.GetLanguageValue(184), goPublic.Script.Title + goPublic.GetLanguageValue(600), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
            Dim group As cGroup = goPublic.Groups(dinfo.GroupIndex)
            If group.Copyright > 0 Then
                MessageBox.Show(goPublic.GetLanguageValue(301), goPublic.Script.Title + goPublic.GetLanguageValue(600), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
            Dim layer As cLayer = group.Layers(dinfo.LayerIndex)
            If layer.Copyright > 0 Then
                MessageBox.Show(goPublic.GetLanguageValue(302), goPublic.Script.Title + goPublic.GetLanguageValue(600), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If

            TmpTrack = New cTrack
            TmpTrack.Name = goPublic.GetLanguageValue(597) & " " & DateTime.Now.ToString()
            TmpTrack.Copyright = 0
            ' The index returned by the layer collection becomes the O part of the node key; for
            ' example, group 0, layer 2, object 5 gives "G0L2O5". Later lookups by key, such as
            ' GetNodeFromKey, depend on this format.
            dinfo.MapObjectIndex = layer.MapObjects.Add(TmpTrack)
            TmpTrack.ProjectNode = New Crownwood.DotNetMagic2005.Controls.Node(TmpTrack.Name)
            TmpTrack.ProjectNode.Image = TmpTrack.TreeImage
            TmpTrack.ProjectNode.Key = "G" & dinfo.GroupIndex.ToString & "L" & dinfo.LayerIndex.ToString & "O" & dinfo.MapObjectIndex.ToString
            TmpTrack.ProjectNode.Expanded = TmpTrack.Expanded
            TmpTrack.ProjectNode.Checked = TmpTrack.Visible
            layer.ProjectNode.Nodes.Add(TmpTrack.ProjectNode)

            'select new track in project tree
            frmMain.fExplorer.treeProject.SelectSameLevel = False
            frmMain.fExplorer.treeProject.SelectedNode = TmpTrack.ProjectNode
            frmMain.fExplorer.treeProject.EnsureDisplayed(TmpTrack.ProjectNode)
            frmMain.fExplorer.treeProject.SelectSameLevel = True

            NodeDesc = goPublic.GetLanguageValue(547, TmpTrack.Name)
        End If

        'Do we still have selected track???
        dinfo = frmMain.fExplorer.GetProjectObjectInfo(TmpTrack.ProjectNode.Key)
        Dim BaseNode As Crownwood.DotNetMagic2005.Controls.Node = frmMain.fExplorer.treeProject.GetNodeFromKey(TmpTrack.ProjectNode.Key)
        ' If the track's node is no longer in the tree, it is discarded and the code jumps back to
        ' create a new track from the current selection. That new attempt can still fail on the
        ' selection checks.
        If BaseNode Is Nothing Then
            TmpTrack.ProjectNode.Dispose()
            TmpTrack.ProjectNode = Nothing
            TmpTrack = Nothing
            GoTo AddTrack
        End If

        'Now add new segment
        Segment = New cSegment
        Segment.Name = "Segment " & DateTime.Now.ToString
        Segment.Copyright = 0
        ' A segment key extends the track key with S and the segment index; for example,
        ' "G0L2O5S1".
        dinfo.SegmentIndex = TmpTrack.Segments.Add(Segment)
        Segment.ProjectNode = New Crownwood.DotNetMagic2005.Controls.Node(Segment.Name)
        Segment.ProjectNode.Image = Segment.TreeImage
        Segment.ProjectNode.Key = "G" & dinfo.GroupIndex.ToString & "L" & dinfo.LayerIndex.ToString & "O" & dinfo.MapObjectIndex.ToString & "S" & dinfo.SegmentIndex.ToString
        Segment.ProjectNode.Expanded = Segment.Expanded
        Segment.ProjectNode.Checked = Segment.Visible
        TmpTrack.ProjectNode.Nodes.Add(Segment.ProjectNode)

        'select new segment in project tree
        frmMain.fExplorer.treeProject.SelectSameLevel = False
        frmMain.fExplorer.treeProject.SelectedNode = Segment.ProjectNode
        frmMain.fExplorer.treeProject.EnsureDisplayed(Segment.ProjectNode)
        frmMain.fExplorer.treeProject.SelectSameLevel = True

        ' Marks the project as changed and records one undo step. The step uses text 547 with the
        ' track name when a track was created, otherwise text 557.
        goPublic.ProjectSaved = False
        goPublic.ProjectDefault = False

        If NodeDesc = "" Then NodeDesc = goPublic.GetLanguageValue(557)

        goPublic.Edit.RecordHistory(NodeDesc)
        ' TmpSegment is assigned last, so the timer only sees a segment that is already fully
        ' attached to the tree.
        TmpSegment = Segment
        Return True

    End Function

    ''' <summary>
    ''' The order matters: captions come first because they set the start state, then settings,
    ''' which also set the timer interval, then registration with the main form and checking of the
    ''' matching main-menu entry.
    ''' </summary>
    Private Sub frmCreateMask_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        BuildLanguage()

        LoadSettings()

        frmMain.AddToLoadedForms(Me)

        Dim Item As Crownwood.DotNetMagic.Menus.MenuCommand = goPublic.FindMenuCommand(frmMain.MainMenu1, "QuoTrails options")
        If Not Item Is Nothing Then
            Item.Checked = True
        End If

    End Sub

    ''' <summary>
    ''' Teardown stops the timer so no tick runs against a disposed parser, then closes the port and
    ''' disposes the parser. Failures in those first steps are ignored so that settings are still
    ''' saved and the form is still unregistered.
    ''' </summary>
    Private Sub frmCreateMask_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            If tmrGps.Enabled = True Then
                tmrGps.Stop()
            End If
        Catch ex As Exception
        End Try
        Try
            Parser.PortEnabled = False
            Parser.Dispose()
        Catch ex As Exception
        End Try

        SaveSettings()

        frmMain.RemoveFromLoadedForms(Me.Tag)

        Dim Item As Crownwood.DotNetMagic.Menus.MenuCommand = goPublic.FindMenuCommand(frmMain.MainMenu1, "QuoTrails options")
        If Not Item Is Nothing Then
            Item.Checked = False
        End If

    End Sub

    ''' <summary>
    ''' btnStartStop.Tag holds the recording state: "start" means idle and "stop" means recording.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartStop.Click
        ' Start Stop
        ttMain.SetToolTip(sbarInfo, "")
        If Me.btnStartStop.Tag = "start" Then

            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            sbarInfo.Text = goPublic.GetLanguageValue(602)
            Me.Refresh()
            ' Recording begins only if the port opens and a segment is created. Otherwise the
            ' status text is cleared and the button stays in its start state.
            If OpenParser() = True Then
                If AddTrackAndSegment() = True Then
                    btnStartStop.Text = goPublic.GetLanguageValue(599)
                    btnStartStop.Tag = "stop"
                    btnStartStop.Image = goPublic.ImageStop
                    ' Settings are locked during recording so that LGS and the timer interval
                    ' cannot change in the middle of a segment.
                    btnSettings.Enabled = False
                    Me.tmrGps.Start()
                    ' An immediate tick records the first point without waiting a full interval.
                    tmrGps_Tick(sender, e)
                Else
                    sbarInfo.Text = ""
                    Me.Refresh()
                End If
            Else
                sbarInfo.Text = ""
                Me.Refresh()
            End If

            Me.Cursor = System.Windows.Forms.Cursors.Default

        Else
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            sbarInfo.Text = goPublic.GetLanguageValue(604)
            Me.Refresh()

            ' The UI returns to idle only if the port closed. If closing fails, the timer keeps
            ' running and the button still shows stop.
            If CloseParser() = True Then
                btnStartStop.Text = goPublic.GetLanguageValue(598)
                btnStartStop.Tag = "start"
                btnStartStop.Image = goPublic.ImagePlay
                btnSettings.Enabled = True
                Me.tmrGps.Stop()
            End If
            sbarInfo.Text = ""
            Me.Refresh()
            Me.Cursor = System.Windows.Forms.Cursors.Default

        End If

    End Sub

    ''' <summary>
    ''' The dialog receives a copy of LGS, because it is a structure. Only OK copies the edited
    ''' values back and reapplies the timer interval.
    ''' </summary>
    Private Sub btnSettings_Click(sender As Object, e As EventArgs) Handles btnSettings.Click

        Dim fls As New frmLiveGpsSettings
        fls.LGS = Me.LGS
        If fls.ShowDialog(goPublic.GetMainForm) = Windows.Forms.DialogResult.OK Then
            Me.LGS = fls.LGS
            SetTimer()
        End If
        fls.Dispose()

    End Sub

    ''' <summary>
    ''' The port is disabled first, so ComPort and BaudRate are changed while it is closed; enabling
    ''' it last starts reading with the new values. Each step has its own handler, so the message
    ''' and log carry that step's exception. Any failure returns False.
    ''' </summary>
    Private Function OpenParser() As Boolean

        'Make sure the port is closed
        Try
            Parser.PortEnabled = False
        Catch ex As Exception
        End Try

        'Set up the Parser
        Try
            Parser.NoEvents = True
        Catch ex As System.Exception
            MessageBox.Show(goPublic.GetLanguageValue(603, ex.Message), goPublic.Script.Title + goPublic.GetLanguageValue(600), MessageBoxButtons.OK, MessageBoxIcon.Error)
            goPublic.LogError(goPublic.Script.Title, goPublic.Script.Version, "frmLiveGps", "OpenParser", "Error", ex.Message, "", False)
            Return False
        End Try

        'most handhelds use LL84 as the default Datum
        Try
            Parser.GpsDatum = GpsToolsNET.Datum.LL84
        Catch ex As Exception
            MessageBox.Show(goPublic.GetLanguageValue(603, ex.Message), goPublic.Script.Title + goPublic.GetLanguageValue(600), MessageBoxButtons.OK, MessageBoxIcon.Error)
            goPublic.LogError(goPublic.Script.Title, goPublic.Script.Version, "frmLiveGps", "OpenParser", "Error", ex.Message, "", False)
            Return False
        End Try

        Try
            Parser.ComPort = LGS.SerialPort
        Catch ex As Exception
            MessageBox.Show(goPublic.GetLanguageValue(603, ex.Message), goPublic.Script.Title + goPublic.GetLanguageValue(600), MessageBoxButtons.OK, MessageBoxIcon.Error)
            goPublic.LogError(goPublic.Script.Title, goPublic.Script.Version, "frmLiveGps", "OpenParser", "Error", ex.Message, "", False)
            Return False
        End Try

        Try
            Parser.BaudRate = LGS.PortBaudRate
        Catch ex As System.Exception
            MessageBox.Show(goPublic.GetLanguageValue(603, ex.Message), goPublic.Script.Title + goPublic.GetLanguageValue(600), MessageBoxButtons.OK, MessageBoxIcon.Error)
            goPublic.LogError(goPublic.Script.Title, goPublic.Script.Version, "frmLiveGps", "OpenParser", "Error", ex.Message, "", False)
            Return False
        End Try

        'Start the Serial Port processing
        Try

            Parser.PortEnabled = True

        Catch ex As Exception

            MessageBox.Show(goPublic.GetLanguageValue(603, ex.Message), goPublic.Script.Title + goPublic.GetLanguageValue(600), MessageBoxButtons.OK, MessageBoxIcon.Error)
            goPublic.LogError(goPublic.Script.Title, goPublic.Script.Version, "frmLiveGps", "OpenParser", "Error", ex.Message, "", False)
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Returns False if disabling the port throws, after showing and logging the error.
    ''' Button1_Click then stays in the recording state.
    ''' </summary>
    Private Function CloseParser() As Boolean

        Try
            Parser.PortEnabled = False
        Catch ex As System.Exception
            MessageBox.Show(goPublic.GetLanguageValue(605, ex.Message), goPublic.Script.Title + goPublic.GetLanguageValue(600), MessageBoxButtons.OK, MessageBoxIcon.Error)
            goPublic.LogError(goPublic.Script.Title, goPublic.Script.Version, "frmLiveGps", "CloseParser", "Error", ex.Message, "", False)
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Maps an averaged DOP to a quality label using half-open bands: below 2, 2–4, 4–7, 7–9, 9–21,
    ''' 21–51, and 51 or more. For example, 3.3 matches Case Is &lt; 4 and returns text 611.
    ''' </summary>
    Private Function GetQualityText(ByVal Precision As Double) As String

        Select Case Precision
            Case Is < 2
                Return goPublic.GetLanguageValue(610)
            Case Is < 4
                Return goPublic.GetLanguageValue(611)
            Case Is < 7
                Return goPublic.GetLanguageValue(612)
            Case Is < 9
                Return goPublic.GetLanguageValue(613)
            Case Is < 21
                Return goPublic.GetLanguageValue(614)
            Case Is < 51
                Return goPublic.GetLanguageValue(615)
            Case Else
                Return goPublic.GetLanguageValue(616)
        End Select

    End Function

    ''' <summary>
    ''' Each tick adds at most one point. The early exits leave the segment unchanged and show a
    ''' status: no segment (601), no COM status or no valid NMEA (606), no fix (609), Garmin read
    ''' failure (629), or, in distance mode, a fix too close to the last point.
    ''' </summary>
    Private Sub tmrGps_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrGps.Tick

        If Me.TmpSegment Is Nothing Then
            sbarInfo.Text = goPublic.GetLanguageValue(601)
            ttMain.SetToolTip(sbarInfo, "")
            Me.Refresh()
            Exit Sub
        End If

        Dim m_X As Double = 0
        Dim m_Y As Double = 0
        Dim m_Z As Double = 0
        ' Assigning Nothing to a DateTime gives DateTime.MinValue, which the Garmin branch later
        ' replaces with the current time.
        Dim m_UtcDate As DateTime = Nothing
        Dim m_Speed As Double = 0
        Dim m_Bearing As Double = 0

        If LGS.GarminUsb = False Then

            Dim comstat As GpsToolsNET.ComStatus = Parser.GetComStatus()
            If comstat Is Nothing Then
                sbarInfo.Text = goPublic.GetLanguageValue(606)
                ttMain.SetToolTip(sbarInfo, "")
                Me.Refresh()
                Exit Sub
            End If

            If comstat.ValidNmea = False Then
                sbarInfo.Text = goPublic.GetLanguageValue(606)
                Me.Refresh()
                ttMain.SetToolTip(sbarInfo, "")
                Exit Sub
            End If

            ' A ComPort of -1 shows text 607; otherwise the status shows the port and baud rate
            ' reported by the parser.
            If comstat.ComPort = -1 Then
                sbarInfo.Text = goPublic.GetLanguageValue(607)
                Me.Refresh()
            Else
                sbarInfo.Text = goPublic.GetLanguageValue(608, comstat.ComPort.ToString, comstat.BaudRate.ToString)
                Me.Refresh()
            End If

            Dim TmpGpsFix As GpsFix = Parser.GetGpsFix(0, 2)
            If TmpGpsFix Is Nothing Then
                sbarInfo.Text = goPublic.GetLanguageValue(609)
                ttMain.SetToolTip(sbarInfo, "")
                Me.Refresh()
                Exit Sub
            End If

            ' The parser gives radians, which are converted to degrees; for example, 0.25 rad ×
            ' 180 / π ≈ 14.32°.
            m_X = TmpGpsFix.Position.LongitudeRads * 180.0 / Math.PI
            m_Y = TmpGpsFix.Position.LatitudeRads * 180.0 / Math.PI
            m_Z = TmpGpsFix.Position.Altitude(0)

            'Validate Distance
            If Me.LGS.DistanceInterval = True Then
                If Me.TmpSegment.Points.Count > 0 Then
                    Dim TmpPoint As cPoint = Me.TmpSegment.Points(Me.TmpSegment.Points.Count - 1)
                    Dim Distance As Double = goPublic.CalculateDistanceWgs(TmpPoint.Longitude, TmpPoint.Latitude, m_X, m_Y)
                    If Distance < Me.LGS.IntervalMeters Then
                        ttMain.SetToolTip(sbarInfo, "")
                        Me.Refresh()
                        Exit Sub
                    End If
                End If
            End If

            m_UtcDate = TmpGpsFix.UTC
            ' When LocalDate is set, the UTC time from the fix is replaced with the PC's local
            ' time.
            If Me.LGS.LocalDate = True Then m_UtcDate = DateTime.Now

            Dim Movement As GpsToolsNET.Movement = Parser.GetMovement(0)
            ' Without movement data, speed and bearing stay 0.
            If Not Movement Is Nothing Then
                m_Speed = Movement.Speed(1)
                m_Bearing = Movement.Heading
            End If

            Dim Quality As GpsToolsNET.Quality = Parser.GetQuality(0)
            Dim VDOP As Double
            Dim PDOP As Double
            Dim HDOP As Double
            ' Missing quality sets all three DOPs to 60, which averages 60 and gives the last
            ' label. Otherwise each DOP outside 1–50 is clamped to 50, so the average stays at
            ' most 50. For example, VDOP 0.5 becomes 50, and with PDOP 2 and HDOP 1.4 the average
            ' is 17.8, giving text 614.
            If Quality Is Nothing Then
                VDOP = 60
                PDOP = 60
                HDOP = 60
            Else
                VDOP = Quality.VDOP
                If VDOP < 1 Or VDOP > 50 Then VDOP = 50
                PDOP = Quality.PDOP
                If PDOP < 1 Or PDOP > 50 Then PDOP = 50
                HDOP = Quality.HDOP
                If HDOP < 1 Or HDOP > 50 Then HDOP = 50
            End If
            Dim AVG As Double = (VDOP + PDOP + HDOP) / 3
            ttMain.SetToolTip(sbarInfo, Me.GetQualityText(AVG))

        Else

            ' The Garmin path supplies only position and time. Altitude, speed and bearing stay 0,
            ' and no quality tooltip is set.
            If GetPositionFromGarminUsb(m_X, m_Y, m_UtcDate) = True Then
                If Me.LGS.LocalDate = True Then m_UtcDate = DateTime.Now
                ' A missing device time arrives as MinValue and is replaced by the current time.
                If m_UtcDate = DateTime.MinValue Then m_UtcDate = DateTime.Now
                sbarInfo.Text = goPublic.GetLanguageValue(631)
                Me.Refresh()
            Else
                sbarInfo.Text = goPublic.GetLanguageValue(629)
                ttMain.SetToolTip(sbarInfo, "")
                Me.Refresh()
                Exit Sub
            End If

        End If

        Dim Point As New cPoint(m_X, m_Y, m_Z, False)
        ' A "#" in PointDefaultName becomes the new point's 1-based number formatted with
        ' PointNameFormat. For example, "P#" with 4 existing points gives "P5" under a plain
        ' format.
        If Not Me.TmpSegment.PointDefaultName = "" Then
            Point.Name = Replace(Me.TmpSegment.PointDefaultName, "#", (Me.TmpSegment.Points.Count + 1).ToString(goPublic.Settings.PointNameFormat))
        Else
            Point.Name = ""
        End If
        Point.DateTime = m_UtcDate
        Point.Speed = m_Speed
        Point.Bearing = m_Bearing

        ' Distance is measured from the previous point, and is 0 for the first point. It is
        ' computed before the point is added, so Count-1 still refers to the previous point.
        If Me.TmpSegment.Points.Count > 0 Then
            Dim TmpPoint As cPoint = Me.TmpSegment.Points(Me.TmpSegment.Points.Count - 1)
            Point.Distance = goPublic.CalculateDistanceWgs(TmpPoint.Longitude, TmpPoint.Latitude, Point.Longitude, Point.Latitude)
        Else
            Point.Distance = 0
        End If

        Dim Index As Integer = Me.TmpSegment.Points.Add(Point)
        ' The segment's bounds are extended to include the new point.
        Me.TmpSegment.PrepareBounds(Point)

        ' Explorer content is refreshed only when the live segment is the first selected project
        ' object.
        If goPublic.SelectionProject.Count > 0 Then
            If goPublic.SelectionProject(0) Is Me.TmpSegment Then
                frmMain.fExplorer.PopulateContent(Index, True)
            End If
        End If

        goPublic.ProjectSaved = False
        goPublic.ProjectDefault = False
        ' Every stored point becomes its own undo-history step, labelled with text 336.
        goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(336))

        ' Case 1 recentres on every point. Case 2 recentres only when the point lies within 50
        ' pixels of a window edge; for example, x 770 in an 800-pixel-wide window is past 750.
        ' Case 3 and any other value never recentre. After a recentre the method exits without the
        ' incremental drawing below.
        Select Case LGS.CenterMapType

            Case 1
                goPublic.CenterMap(100, Point.Longitude, Point.Latitude, False)
                Exit Sub

            Case 2
                Dim xpix As Single = 0
                Dim ypix As Single = 0
                goPublic.MapScreenXYToPix(Point.LocalX, Point.Localy, xpix, ypix)
                Dim Size As System.Drawing.SizeF = goPublic.GetMapWindowSizePix()
                Dim OutOfTheFrame As Boolean = False
                Dim fray As Integer = 50
                If xpix < fray Then OutOfTheFrame = True
                If ypix < fray Then OutOfTheFrame = True
                If xpix > Size.Width - fray Then OutOfTheFrame = True
                If ypix > Size.Height - fray Then OutOfTheFrame = True
                If OutOfTheFrame = True Then
                    goPublic.CenterMap(100, Point.Longitude, Point.Latitude, False)
                    Exit Sub
                End If

            Case 3

        End Select

        ' Only the new piece is drawn onto the shared map image, and then picMap is refreshed to
        ' show it.
        Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(goPublic.Img.Drawing)
        g.SmoothingMode = goPublic.Settings.DrawingSmoothing
        g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit

        ' The line runs from the previous point to the new one. The previous point sits at Count-2
        ' because the new point has already been added.
        If Me.TmpSegment.ShowLine = True And Me.TmpSegment.Points.Count > 1 Then
            Dim TmpPoint As Zennoza.cPoint = Me.TmpSegment.Points(Me.TmpSegment.Points.Count - 2)
            Dim X1 As Single = 0
            Dim Y1 As Single = 0
            goPublic.MapScreenXYToPix(TmpPoint.LocalX, TmpPoint.Localy, X1, Y1)
            Dim X2 As Single = 0
            Dim Y2 As Single = 0
            goPublic.MapScreenXYToPix(Point.LocalX, Point.Localy, X2, Y2)

            Dim style As Integer = goPublic.StringToDirectionStyle(Me.TmpSegment.ShowDirection)
            ' Alpha is 255 minus LineTransparency; for example, a transparency of 55 gives alpha
            ' 200.
            Dim c3 As Color = Color.FromArgb(255 - Me.TmpSegment.LineTransparency, CInt(Me.TmpSegment.LineColor.R), CInt(Me.TmpSegment.LineColor.G), CInt(Me.TmpSegment.LineColor.B))
            Dim Pen As New Pen(c3, CSng(Me.TmpSegment.LineWidth))
            Pen.DashStyle = goPublic.StringToDashStyle(Me.TmpSegment.LineStyle)
            Pen.LineJoin = Drawing.Drawing2D.LineJoin.Bevel
            ' A custom end cap is set only when the direction style is positive.
            If style > 0 Then Pen.CustomEndCap = goPublic.GetCustomLineCap(Me.TmpSegment.LineCapSize)
            g.DrawLine(Pen, X1, Y1, X2, Y2)
            Pen.Dispose()
        End If

        If Me.TmpSegment.ShowPoints = True Then Point.Draw(goPublic.MapScreen.ZoomFactor, goPublic.MapScreen.X1, goPublic.MapScreen.Y1, goPublic.MapScreen.X2, goPublic.MapScreen.Y2, CInt(goPublic.MapScreen.Xpix), CInt(goPublic.MapScreen.Ypix), g, Me.TmpSegment.PointWidth, Me.TmpSegment.PointColor, Me.TmpSegment.PointTransparency)
        g.Dispose()

        frmMain.picMap.Refresh()

    End Sub

    ''' <summary>
    ''' Reads one position from the device, converted to GPX with the temporary name tmpintf.xml.
    ''' The first waypoint's lon and lat become X and Y. The metadata time becomes UtcDate when it
    ''' is marked as specified; otherwise UtcDate is MinValue. Returns False when there is no GPX or
    ''' no waypoint, or when an exception is thrown, which is logged.
    ''' </summary>
    Private Function GetPositionFromGarminUsb(ByRef X As Double, ByRef Y As Double, ByRef UtcDate As DateTime) As Boolean
        Dim ret As Boolean = False

        Dim Tmp As String = "tmpintf.xml"

        Dim gpx As DravaRex.gpx11.gpxType = goPublic.GpsBabelGpsDeviceToGpx(Tmp, False)

        Try
            If Not gpx Is Nothing Then
                If Not gpx.wpt Is Nothing Then
                    If gpx.wpt.Length > 0 Then
                        Dim wpt As DravaRex.gpx11.wptType = gpx.wpt(0)
                        X = System.Convert.ToDouble(wpt.lon)
                        Y = System.Convert.ToDouble(wpt.lat)
                        UtcDate = Nothing
                        If Not gpx.metadata Is Nothing Then
                            If gpx.metadata.timeSpecified = True Then
                                UtcDate = gpx.metadata.time
                            End If
                        End If
                        ret = True
                    End If
                End If
            End If

        Catch ex As Exception
            goPublic.LogError(goPublic.Script.Title, goPublic.Script.Version, "frmLiveGps", "GetPositionFromGarminUsb", "Error", ex.Message, "", False)
            ret = False
        End Try

        Return ret

    End Function

    Private Sub toolLiveGps_Load(sender As Object, e As EventArgs) Handles toolLiveGps.Load

    End Sub
End Class
