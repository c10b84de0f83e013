' Shows profile charts for one or more map objects, with a second real-time chart and an HTML
' summary of the active profile. Each profile is an sProfileData entry in ProfileData. The map
' object's ProfileIndex holds the entry's position in that list, and ActiveProfileIndex picks the
' entry that drives the mouse readouts and the summary pane. SummaryProfile and RealTimeProfile
' are cProfile objects that render into images. The paint handlers copy those images to the screen
' and draw the crosshair and drag zone from the mouse fields on top. PS is loaded from profile.xml
' on Load, saved on FormClosed, and every accepted settings change rebuilds the summary chart.
Imports System.ComponentModel
Imports Crownwood.DotNetMagic.Common
Imports Crownwood.DotNetMagic.Controls
Imports Crownwood.DotNetMagic.Forms
Imports Crownwood.DotNetMagic.Menus
Imports System.IO
Imports System.Xml.Serialization

Public Class frmProfile
    ''' <summary>
    ''' One entry per profiled map object. MinAltitude and MaxAltitude are seeded with plus and
    ''' minus 1e12 before they go to CreateAnalysisPoints together with the points.
    ''' </summary>
    Public Structure sProfileData
        Dim MapObject As cMapObject
        Dim Points As ArrayList
        Dim MinAltitude As Double
        Dim MaxAltitude As Double
    End Structure

    ''' <summary>
    ''' Written to and read from profile.xml with XmlSerializer. The X and Y range, step and dynamic
    ''' flags are passed to the cProfile constructor. ProfileRT and SplitterDistance keep the panel
    ''' layout between sessions.
    ''' </summary>
    <Serializable()>
    Public Structure sProfileSettings
        Dim DynamicX As Boolean
        Dim StartX As Double
        Dim EndX As Double
        Dim StepX As Integer

        Dim DynamicY As Boolean
        Dim StartY As Double
        Dim EndY As Double
        Dim StepY As Integer

        Dim ProfileRT As Boolean
        Dim SplitterDistance As Integer
    End Structure

    ''' <summary>
    ''' Holds boxed sProfileData structures. DirectCast on an element returns a copy, so any change
    ''' to an entry must be stored back by index, as RedrawProfile does.
    ''' </summary>
    Public ProfileData As ArrayList
    ''' <summary>
    ''' Passed unchanged to RealTimeProfile.Redraw by CreateProfileRT and RedrawProfileRT.
    ''' </summary>
    Public ProfileDataRT As ArrayList
    ''' <summary>
    ''' A value of -1 means no profile is active. AddProfile sets it to the first profile added, and
    ''' OnClickZoomToProfile changes it.
    ''' </summary>
    Public ActiveProfileIndex As Integer = -1
    Private SummaryProfile As cProfile = Nothing
    Private RealTimeProfile As cProfile = Nothing
    Private WithEvents PrintDoc As Drawing.Printing.PrintDocument
    ''' <summary>
    ''' Set to 1 just before PrintDoc.Print. PrintPage re-renders the chart at page size only while
    ''' the stage is 1, then increments it.
    ''' </summary>
    Private m_PrintStage As Integer = 0
    ''' <summary>
    ''' MouseZoneX1 and MouseZoneX2 are the pixel ends of the left-button drag zone, clamped to the
    ''' plot area, with -1 meaning unset. The Tmp and _RT doubles are handed to MouseAction for the
    ''' start and current positions and are compared with DefaultEmptyValue before use.
    ''' </summary>
    Private MouseZoneX1 As Integer = -1
    Private TmpMouseZoneX1 As Double = DefaultEmptyValue
    Private TmpMouseZoneY1 As Double = DefaultEmptyValue
    Private MouseZoneX2 As Integer = -1
    Private MouseZoneX1_RT As Double = DefaultEmptyValue
    Private MouseZoneY1_RT As Double = DefaultEmptyValue
    ''' <summary>
    ''' Crosshair position in pixels. While MouseY is -1, Paint draws no crosshair.
    ''' </summary>
    Private MouseX As Integer = -1
    Private MouseY As Integer = -1
    ''' <summary>
    ''' Set by a multi-click MouseDown. MouseMove and MouseUp do nothing until the next single-click
    ''' MouseDown clears it.
    ''' </summary>
    Private DblCLick As Boolean = False
    Private LastMouseMapCommand As String = ""

    Public AllowShowAll As Boolean = True
    Public AllowHideAll As Boolean = True
    Public ReceiveMapMessages As Boolean = False
    Public ReceiveDrawMessages As Boolean = False
    Public ReceiveSystemMessages As Boolean = False
    Public PS As sProfileSettings
    ''' <summary>
    ''' The styles are set before InitializeComponent so that the form paints double-buffered and
    ''' only in WM_PAINT.
    ''' </summary>
    Public Sub New()
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True) ' This setting stops the infernal flickering.

        'This call is required by the designer.
        InitializeComponent()
    End Sub

    <Security.Permissions.PermissionSet(Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        frmMain.ProcessWindowMessage(Me, m)
        MyBase.WndProc(m)
    End Sub

    <Security.Permissions.PermissionSet(Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal KeyData As System.Windows.Forms.Keys) As Boolean
        frmMain.ProcessKeyborad(Me, msg, KeyData)
    End Function

    Public Sub PrepareEdit()
        Edit.EnableEdit(False, False, False, False)
    End Sub

    ''' <summary>
    ''' Captions come from the language table by numeric id. The real-time tab and its toolbar
    ''' button share id 853.
    ''' </summary>
    Private Sub ApplyLanguage()
        Me.Text = GetLanguageValue(818, "", "", "", "", "", "", "")
        tabRTProfile.Title = GetLanguageValue(853, "", "", "", "", "", "", "")
        tabSummary.Title = GetLanguageValue(772, "", "", "", "", "", "", "")

        btnSave.Tooltip = GetLanguageValue(797, "", "", "", "", "", "", "")
        btnPrint.Tooltip = GetLanguageValue(799, "", "", "", "", "", "", "")
        btnSettings.Tooltip = GetLanguageValue(656, "", "", "", "", "", "", "")
        btnProfileRT.Tooltip = GetLanguageValue(853, "", "", "", "", "", "", "")
        btnClearProfile.Tooltip = GetLanguageValue(1593, "", "", "", "", "", "", "")

        ttMain.SetToolTip(sbarActiveProfile, GetLanguageValue(854, "", "", "", "", "", "", ""))
        ttMain.SetToolTip(sbarMouseX, GetLanguageValue(855, "", "", "", "", "", "", ""))
        ttMain.SetToolTip(sbarMouseY, GetLanguageValue(856, "", "", "", "", "", "", ""))
        ttMain.SetToolTip(sbarMouseZoneX, GetLanguageValue(1760, "", "", "", "", "", "", ""))
        ttMain.SetToolTip(sbarMouseZoneY, GetLanguageValue(1761, "", "", "", "", "", "", ""))
    End Sub

    ''' <summary>
    ''' The form bounds come from Settings.LoadFormSettings when it returns True; otherwise only the
    ''' position is set, to 100,100. PS is then read from profile.xml, and the defaults below are
    ''' used when the file is absent or fails to deserialize.
    ''' </summary>
    Private Sub LoadSettings()
        ' Look for it in the template
        Dim TypeLeft As Integer
        Dim TypeTop As Integer
        Dim TypeWidth As Integer
        Dim TypeHeight As Integer
        If Settings.LoadFormSettings(Me, TypeLeft, TypeTop, TypeWidth, TypeHeight) Then
            Me.Left = TypeLeft
            Me.Top = TypeTop
            Me.Width = TypeWidth
            Me.Height = TypeHeight

            GoTo LoadProfileSettings
        End If

        Me.Left = 100
        Me.Top = 100

LoadProfileSettings:
        ' Load profile settings
        Dim L_FileName As String = ApplicationDataFolder() & "profile.xml"
        If IO.File.Exists(L_FileName) Then
            Dim L_FileStream As FileStream = Nothing
            Try
                L_FileStream = New FileStream(L_FileName, FileMode.Open, FileAccess.Read)
                Dim L_Serializer As New XmlSerializer(GetType(sProfileSettings))
                ' If Deserialize throws, PS is not assigned, and the catch block below jumps to
                ' the defaults.
                PS = DirectCast(L_Serializer.Deserialize(L_FileStream), sProfileSettings)
            Catch ex As Exception
                LogError(Script.ApplicationTitle, Script.ChkNull, "frmProfile", "LoadSettings", "Load profile settings", ex.Message, "", False)
                If L_FileStream IsNot Nothing Then L_FileStream.Dispose()
                GoTo LoadDefaults
            End Try

            Try
                L_FileStream.Close()
                L_FileStream.Dispose()
            Catch L_Exception As Exception

            End Try

            ' A successful load returns here so the defaults below do not overwrite PS.
            Exit Sub

        End If

' Default settings: both axes dynamic, X from 0 to 10000 with step 10, Y from 0 to 3000 with step
' 5, real-time panel shown and splitter at 400.
LoadDefaults:
        PS.DynamicX = True
        PS.StartX = 0
        PS.EndX = 10000
        PS.StepX = 10

        PS.DynamicY = True
        PS.StartY = 0
        PS.EndY = 3000
        PS.StepY = 5

        PS.ProfileRT = True
        PS.SplitterDistance = 400
    End Sub

    ''' <summary>
    ''' UI state is copied into PS before it is serialized. The old file is deleted first and any
    ''' delete error is ignored. FileMode.Create would also truncate an existing file.
    ''' </summary>
    Private Sub SaveSettings()
        Settings.SaveFormSettings(Me)

        PS.ProfileRT = btnProfileRT.Pushed
        PS.SplitterDistance = scProfile.SplitterDistance

        ' Save profile settings
        Dim L_FileName As String = ApplicationDataFolder() & "profile.xml"

        ' Delete an existing file
        Try
            If IO.File.Exists(L_FileName) Then IO.File.Delete(L_FileName)
        Catch L_Ex As Exception

        End Try

        ' Save new data
        Dim L_FileStream As FileStream = Nothing
        Try
            L_FileStream = New FileStream(L_FileName, FileMode.Create, FileAccess.Write)
            Dim L_Serializer As New XmlSerializer(GetType(sProfileSettings))
            L_Serializer.Serialize(L_FileStream, PS)

        Catch ex As Exception
            LogError(Script.ApplicationTitle, Script.ChkNull, "frmProfile", "SaveSettings", "Save profile settings", ex.Message, "", False)
        End Try

        ' If the FileStream constructor threw, L_FileStream is still Nothing here, and the
        ' resulting exception is swallowed by this empty catch.
        Try
            L_FileStream.Close()
            L_FileStream.Dispose()
        Catch L_Exception As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Disposes any previous chart and builds a new one from the current PS. It renders the chart
    ''' at picProfile's client size, repaints, and then either fills the summary for the active
    ''' profile or shows a blank page. It is called on Load and after the settings dialog is
    ''' accepted.
    ''' </summary>
    Private Sub CreateSummaryProfile()
        If SummaryProfile IsNot Nothing Then SummaryProfile.Dispose()
        SummaryProfile = New cProfile(PS.StartX, PS.EndX, PS.StartY, PS.EndY, PS.StepX, PS.StepY, PS.DynamicX, PS.DynamicY)
        SummaryProfile.Redraw(picProfile.ClientSize.Width, picProfile.ClientSize.Height, ProfileData)
        picProfile.Refresh()

        Dim L_ProfileData As New sProfileData
        If GetActiveProfile(L_ProfileData) Then
            GetSummary(wbSummary, L_ProfileData.MapObject.NameEx, L_ProfileData.Points, False)
        Else
            wbSummary.Navigate("about:blank")
        End If
    End Sub

    ''' <summary>
    ''' Does nothing until CreateSummaryProfile has produced an image. With FromHistory set, each
    ''' entry's map object is looked up again by UniqueId, its ProfileIndex is reset to its list
    ''' position, and its points are recomputed. An entry whose object is not found keeps its old
    ''' MapObject but gets Points Nothing. Pass CalculateSummary False to skip rebuilding the HTML
    ''' summary, as the resize handler does.
    ''' </summary>
    Public Sub RedrawProfile(Optional ByVal FromHistory As Boolean = False, Optional ByVal CalculateSummary As Boolean = True)
        If SummaryProfile Is Nothing Then Exit Sub
        If SummaryProfile.Image Is Nothing Then Exit Sub

        If FromHistory And (ProfileData IsNot Nothing) Then
            ' Recalculate the points of profiles restored from history
            Dim L_ProfileData As New sProfileData
            Dim L_MapObject As cMapObject = Nothing
            For I As Integer = 0 To ProfileData.Count - 1
                L_ProfileData = DirectCast(ProfileData(I), sProfileData)

                L_MapObject = MapObjectTools.FindUniqueMapObject(L_ProfileData.MapObject.UniqueId)

                If L_MapObject IsNot Nothing Then
                    L_ProfileData.MapObject = L_MapObject
                    L_ProfileData.MapObject.ProfileIndex = I
                    ' Seeds the altitude range so that CreateAnalysisPoints starts from extremes
                    ' for this entry.
                    L_ProfileData.MinAltitude = 1000000000000.0#
                    L_ProfileData.MaxAltitude = -1000000000000.0#

                    L_ProfileData.Points = CreateAnalysisPoints(L_ProfileData.MapObject.Points, L_ProfileData.MapObject.ProfileDmtInterpolationEx, True, L_ProfileData.MinAltitude, L_ProfileData.MaxAltitude, -1, True)

                    ' The entry is a copied structure, so it must be written back for the list to
                    ' see the new points.
                    ProfileData(I) = L_ProfileData
                Else
                    L_ProfileData.Points = Nothing
                    ProfileData(I) = L_ProfileData

                End If
            Next

            ' The active entry's map object may have been replaced, so the status bar name is
            ' refreshed.
            DisplayActiveProfile()
        End If

        SummaryProfile.Redraw(picProfile.ClientSize.Width, picProfile.ClientSize.Height, ProfileData)
        picProfile.Refresh()

        If CalculateSummary Then
            Dim L_ProfileData As New sProfileData
            If GetActiveProfile(L_ProfileData) Then
                GetSummary(wbSummary, L_ProfileData.MapObject.NameEx, L_ProfileData.Points, False)
            Else
                wbSummary.Navigate("about:blank")
            End If
        End If
    End Sub

    Private Sub picProfile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles picProfile.Click
        picProfile.Focus()
    End Sub

    ''' <summary>
    ''' Needs a rendered chart, an active profile and a profile list. A left press starts the drag
    ''' zone at e.X clamped to X1Pix..X2Pix; for example, with a plot from 50 to 600, a press at 20
    ''' stores 50.
    ''' </summary>
    Private Sub picProfile_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picProfile.MouseDown
        If SummaryProfile Is Nothing Then Exit Sub
        If SummaryProfile.Image Is Nothing Then Exit Sub
        If ActiveProfileIndex = -1 Then Exit Sub
        If ProfileData Is Nothing Then Exit Sub

        If e.Button = MouseButtons.Left Then
            MouseZoneX1 = e.X

            If MouseZoneX1 < SummaryProfile.X1Pix Then MouseZoneX1 = SummaryProfile.X1Pix
            If MouseZoneX1 > SummaryProfile.X2Pix Then MouseZoneX1 = SummaryProfile.X2Pix
        End If

        Dim L_ProfileData As sProfileData = DirectCast(ProfileData(ActiveProfileIndex), sProfileData)

        MouseX = e.X
        ' Mode 1 of MouseAction receives the active profile's points and the Tmp start values. It
        ' returns the crosshair Y pixel and also updates the X and Y status texts.
        MouseY = SummaryProfile.MouseAction(1, e, L_ProfileData.Points, TmpMouseZoneX1, TmpMouseZoneY1, sbarMouseX.Text, sbarMouseY.Text)
        DblCLick = False
        If e.Clicks > 1 Then DblCLick = True
        ' The zone readouts show zero, in the chart's decimals and units, until the mouse moves
        ' with the button held.
        sbarMouseZoneX.Text = Math.Round(CDec(0), SummaryProfile.DecimalPlacesX).ToString("#,##0.########") & " " & CStr(SummaryProfile.DisplayUnitsX)
        sbarMouseZoneY.Text = ConvertDistanceToString(0, Settings.DisplayAltitudeId)

        sbarMouseX.Refresh()
        sbarMouseY.Refresh()
        sbarMouseZoneX.Refresh()
        sbarMouseZoneY.Refresh()

        picProfile.Refresh()
    End Sub

    ''' <summary>
    ''' The crosshair follows the mouse even with no button held. With the left button held, the
    ''' zone's far end follows e.X, clamped like the start.
    ''' </summary>
    Private Sub picProfile_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picProfile.MouseMove
        If SummaryProfile Is Nothing Then Exit Sub
        If SummaryProfile.Image Is Nothing Then Exit Sub
        If ActiveProfileIndex = -1 Then Exit Sub
        If ProfileData Is Nothing Then Exit Sub
        If DblCLick Then Exit Sub

        If e.Button = MouseButtons.Left Then
            MouseZoneX2 = e.X

            If MouseZoneX2 < SummaryProfile.X1Pix Then MouseZoneX2 = SummaryProfile.X1Pix
            If MouseZoneX2 > SummaryProfile.X2Pix Then MouseZoneX2 = SummaryProfile.X2Pix
        End If

        Dim L_ProfileData As sProfileData = DirectCast(ProfileData(ActiveProfileIndex), sProfileData)

        MouseX = e.X
        ' Mode 2 of MouseAction uses the _RT pair for the current position, to be compared with
        ' the values captured at MouseDown.
        MouseY = SummaryProfile.MouseAction(2, e, L_ProfileData.Points, MouseZoneX1_RT, MouseZoneY1_RT, sbarMouseX.Text, sbarMouseY.Text)

        ' The zone readout needs both pixel ends set and all four values filled. X shows the
        ' absolute difference and Y the signed one. For example, from 1200 at altitude 450 to 1500
        ' at altitude 420, X shows 300 and Y shows -30 converted for display.
        If (MouseZoneX1 <> -1) And (MouseZoneX2 <> -1) Then
            If (TmpMouseZoneX1 <> DefaultEmptyValue) And (TmpMouseZoneY1 <> DefaultEmptyValue) And (MouseZoneX1_RT <> DefaultEmptyValue) And (MouseZoneY1_RT <> DefaultEmptyValue) Then
                sbarMouseZoneX.Text = Math.Round(Math.Abs(MouseZoneX1_RT - TmpMouseZoneX1), SummaryProfile.DecimalPlacesX).ToString("#,##0.########") & " " & CStr(SummaryProfile.DisplayUnitsX)
                sbarMouseZoneY.Text = ConvertDistanceToString(MouseZoneY1_RT - TmpMouseZoneY1, Settings.DisplayAltitudeId)
            End If
        End If

        sbarMouseX.Refresh()
        sbarMouseY.Refresh()
        sbarMouseZoneX.Refresh()
        sbarMouseZoneY.Refresh()

        ' Redraw image
        picProfile.Refresh()
    End Sub

    ''' <summary>
    ''' Releasing the left button ends the zone and clears the real-time graphics. A right click
    ''' offers a context menu for every non-ghost map object in the profile list. A left release
    ''' with no active profile returns before the zone is reset.
    ''' </summary>
    Private Sub picProfile_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picProfile.MouseUp
        If SummaryProfile Is Nothing Then Exit Sub
        If SummaryProfile.Image Is Nothing Then Exit Sub
        If ProfileData Is Nothing Then Exit Sub
        If DblCLick Then Exit Sub

        Select Case e.Button
            Case MouseButtons.Left

                If ActiveProfileIndex = -1 Then Exit Sub
                ClearRealTimeGraphics()

            Case MouseButtons.Right
                Dim L_MapObjects As New ArrayList
                Dim L_ProfileData As New sProfileData
                For I As Integer = 0 To ProfileData.Count - 1
                    L_ProfileData = DirectCast(ProfileData(I), sProfileData)

                    If Not L_ProfileData.MapObject.IsGhost Then L_MapObjects.Add(L_ProfileData.MapObject)
                Next

                If L_MapObjects.Count > 0 Then
                    CreateMapObjectsRightClickMenu(L_MapObjects, True, sender, e)
                End If
        End Select

        MouseZoneX1 = -1
        MouseZoneX2 = -1

        sbarMouseZoneX.Text = ""
        sbarMouseZoneY.Text = ""

        sbarMouseZoneX.Refresh()
        sbarMouseZoneY.Refresh()
    End Sub

    ''' <summary>
    ''' Hides the crosshair and the drag zone once the pointer leaves the chart.
    ''' </summary>
    Private Sub picProfile_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles picProfile.MouseLeave
        MouseZoneX1 = -1
        MouseZoneX2 = -1
        MouseY = -1

        picProfile.Refresh()

        sbarMouseZoneX.Text = ""
        sbarMouseZoneY.Text = ""

        sbarMouseZoneX.Refresh()
        sbarMouseZoneY.Refresh()
    End Sub

    ''' <summary>
    ''' Copies the cached chart image and then draws the overlays on it. If DrawImage throws, the
    ''' overlays are skipped.
    ''' </summary>
    Private Sub picProfile_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles picProfile.Paint
        If SummaryProfile Is Nothing Then Exit Sub
        If SummaryProfile.Image Is Nothing Then Exit Sub

        Try
            e.Graphics.DrawImage(SummaryProfile.Image, 0, 0)
        Catch ex As Exception
            Exit Sub
        End Try


        ' Draw the MouseFrom - MouseTo rectangle
        If (MouseZoneX1 <> -1) And (MouseZoneX2 <> -1) Then
            ' The zone may be dragged in either direction, so the rectangle starts at the smaller
            ' X. For example, X1 300 and X2 200 give left 200 and width 100. It spans the plot
            ' from Y1Pix to Y2Pix in translucent black.
            Dim L_Distance1 As Integer = CInt(IIf(MouseZoneX1 < MouseZoneX2, MouseZoneX1, MouseZoneX2))

            Dim L_Distance2 As Integer = Math.Abs(MouseZoneX2 - MouseZoneX1)

            Dim L_Distance3 As Integer = CInt(SummaryProfile.Y1Pix)
            Dim L_Distance4 As Integer = CInt(Math.Abs(SummaryProfile.Y2Pix - SummaryProfile.Y1Pix))

            Dim B As New SolidBrush(Color.FromArgb(50, 0, 0, 0))

            e.Graphics.FillRectangle(B, New Rectangle(L_Distance1, L_Distance3, L_Distance2, L_Distance4))
            B.Dispose()
        End If

        If MouseY <> -1 Then
            Dim L_MousePen As New Pen(Color.Red, 1)
            L_MousePen.DashStyle = Drawing2D.DashStyle.Dash

            ' Dashed red crosshair lines that extend 5 pixels beyond each edge of the plot.
            e.Graphics.DrawLine(L_MousePen, MouseX, SummaryProfile.Y1Pix - 5, MouseX, SummaryProfile.Y2Pix + 5)
            e.Graphics.DrawLine(L_MousePen, SummaryProfile.X1Pix - 5, MouseY, SummaryProfile.X2Pix + 5, MouseY)

            L_MousePen.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Stored pixel positions no longer match the resized chart, so the mouse state is cleared. The
    ''' chart is then redrawn at the new size without rebuilding the summary.
    ''' </summary>
    Private Sub picProfile_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles picProfile.Resize
        MouseZoneX1 = -1
        MouseZoneX2 = -1
        MouseY = -1

        RedrawProfile(False, False)

        sbarMouseZoneX.Text = ""
        sbarMouseZoneY.Text = ""

        sbarMouseZoneX.Refresh()
        sbarMouseZoneY.Refresh()
    End Sub

    Private Sub picProfile_DragOver(ByVal sender As Object, ByVal e As DragEventArgs) Handles picProfile.DragOver

    End Sub

    Private Sub picProfile_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles picProfile.DragDrop

    End Sub

    ''' <summary>
    ''' Computes the analysis points for the object and appends the entry. ArrayList.Add returns the
    ''' new index, which becomes the object's ProfileIndex. The first profile added becomes the
    ''' active one.
    ''' </summary>
    Private Sub AddProfile(ByVal MapObject As cMapObject)
        Dim L_ProfileData As New sProfileData
        L_ProfileData.MapObject = MapObject

        L_ProfileData.MinAltitude = 1000000000000.0#
        L_ProfileData.MaxAltitude = -1000000000000.0#

        L_ProfileData.Points = CreateAnalysisPoints(L_ProfileData.MapObject.Points, L_ProfileData.MapObject.ProfileDmtInterpolationEx, True, L_ProfileData.MinAltitude, L_ProfileData.MaxAltitude, -1, True)

        ' Add Points to profile
        If ProfileData Is Nothing Then ProfileData = New ArrayList
        MapObject.ProfileIndex = ProfileData.Add(L_ProfileData)
        If ActiveProfileIndex = -1 Then ActiveProfileIndex = MapObject.ProfileIndex
    End Sub

    ''' <summary>
    ''' With RealTimeProfile set to Nothing, the real-time paint handler draws nothing.
    ''' </summary>
    Public Sub ClearProfileRT()
        If RealTimeProfile IsNot Nothing Then RealTimeProfile.Dispose()
        RealTimeProfile = Nothing

        picProfileRT.Refresh()
    End Sub

    ''' <summary>
    ''' Uses the PS ranges and the PS Y mode, but fixed steps of 2 and an always-dynamic X axis.
    ''' </summary>
    Public Sub CreateProfileRT()
        If RealTimeProfile IsNot Nothing Then RealTimeProfile.Dispose()
        RealTimeProfile = New cProfile(PS.StartX, PS.EndX, PS.StartY, PS.EndY, 2, 2, True, PS.DynamicY)
        RealTimeProfile.Redraw(picProfileRT.ClientSize.Width, picProfileRT.ClientSize.Height, ProfileDataRT)
        picProfileRT.Refresh()
    End Sub

    ''' <summary>
    ''' Does nothing until CreateProfileRT has run. It also runs on every resize of the real-time
    ''' box.
    ''' </summary>
    Public Sub RedrawProfileRT()
        If RealTimeProfile Is Nothing Then Exit Sub

        RealTimeProfile.Redraw(picProfileRT.ClientSize.Width, picProfileRT.ClientSize.Height, ProfileDataRT)
        picProfileRT.Refresh()
    End Sub

    Private Sub picProfileRT_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles picProfileRT.Paint
        If RealTimeProfile Is Nothing Then Exit Sub
        If RealTimeProfile.Image Is Nothing Then Exit Sub

        e.Graphics.DrawImage(RealTimeProfile.Image, 0, 0)
    End Sub

    Private Sub picProfileRT_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles picProfileRT.Resize
        RedrawProfileRT()
    End Sub

    ''' <summary>
    ''' Settings must be loaded before the toggle button and splitter are set from PS. The profile
    ''' list is then reset, and the empty chart is built so that later redraws have an image.
    ''' </summary>
    Private Sub frmProfile_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ApplyLanguage()
        LoadSettings()

        btnProfileRT.Pushed = PS.ProfileRT
        scProfile.SplitterDistance = PS.SplitterDistance

        frmMain.AddToLoadedForms(Me)

        Dim L_MenuCommand As MenuCommand = FindMenuCommand(frmMain.mnuMain, "ILButtonProfile")
        If L_MenuCommand IsNot Nothing Then
            L_MenuCommand.Checked = True
        End If

        ProfileData = New ArrayList
        ActiveProfileIndex = -1

        CreateSummaryProfile()

        picProfile.AllowDrop = True
    End Sub

    ''' <summary>
    ''' Each map object's ProfileIndex is set to -1 and the points lists are emptied before both
    ''' charts are disposed. SaveSettings then still reads the toggle button and splitter to store
    ''' them. Finally the form is removed from frmMain's list by its Tag and the menu item is
    ''' unchecked.
    ''' </summary>
    Private Sub frmProfile_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim L_ProfileData As New sProfileData

        If ProfileData IsNot Nothing Then
            For I As Integer = 0 To ProfileData.Count - 1
                L_ProfileData = DirectCast(ProfileData(I), sProfileData)

                L_ProfileData.MapObject.ProfileIndex = -1
                If L_ProfileData.Points IsNot Nothing Then
                    L_ProfileData.Points.Clear()
                    L_ProfileData.Points = Nothing
                End If
            Next

            ProfileData.Clear()
            ProfileData = Nothing
        End If

        ActiveProfileIndex = -1

        If SummaryProfile IsNot Nothing Then SummaryProfile.Dispose()
        SummaryProfile = Nothing
        If RealTimeProfile IsNot Nothing Then RealTimeProfile.Dispose()
        RealTimeProfile = Nothing

        SaveSettings()

        frmMain.RemoveFromLoadedForms(CStr(Me.Tag))

        ' Update the menu
        Dim L_MenuCommand As MenuCommand = FindMenuCommand(frmMain.mnuMain, "ILButtonProfile")
        If L_MenuCommand IsNot Nothing Then
            L_MenuCommand.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Warns and returns when there is no chart image. Otherwise it saves a copy of the chart with
    ''' the map name stamped 10 pixels in from the top-right corner.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        If SummaryProfile Is Nothing Then
            MessageBox.Show(GetLanguageValue(841, "", "", "", "", "", "", ""), Script.ApplicationTitle + GetLanguageValue(842, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        If SummaryProfile.Image Is Nothing Then
            MessageBox.Show(GetLanguageValue(841, "", "", "", "", "", "", ""), Script.ApplicationTitle + GetLanguageValue(842, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        Dim L_SaveFileDialogMap As New SaveFileDialog
        L_SaveFileDialogMap.Title = GetLanguageValue(839, "", "", "", "", "", "", "")
        L_SaveFileDialogMap.Filter = GetLanguageValue(840, "", "", "", "", "", "", "")
        L_SaveFileDialogMap.FilterIndex = 1
        L_SaveFileDialogMap.RestoreDirectory = True

        If L_SaveFileDialogMap.ShowDialog(GetMainForm) <> Windows.Forms.DialogResult.OK Then
            L_SaveFileDialogMap.Dispose()
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor
        RefreshWindows()

        Dim L_ImageFormat As System.Drawing.Imaging.ImageFormat = Drawing.Imaging.ImageFormat.Bmp
        ' The filter position picks the format: 1 Bmp, 2 Jpeg, 3 Gif, 4 Png, 5 Tiff, and anything
        ' else Bmp. This order has to match the filter string from language id 840.
        Select Case L_SaveFileDialogMap.FilterIndex

            Case 1 : L_ImageFormat = Drawing.Imaging.ImageFormat.Bmp
            Case 2 : L_ImageFormat = Drawing.Imaging.ImageFormat.Jpeg
            Case 3 : L_ImageFormat = Drawing.Imaging.ImageFormat.Gif
            Case 4 : L_ImageFormat = Drawing.Imaging.ImageFormat.Png
            Case 5 : L_ImageFormat = Drawing.Imaging.ImageFormat.Tiff
            Case Else : L_ImageFormat = Drawing.Imaging.ImageFormat.Bmp
        End Select


        ' Draw the map name
        Dim L_Bmp As Bitmap = CType(SummaryProfile.Image.Clone, Bitmap)
        Dim L_Graphics As Graphics = Graphics.FromImage(L_Bmp)

        Dim L_Font As New Font("Arial", 8, FontStyle.Regular)
        Dim L_MeasureString As SizeF = L_Graphics.MeasureString(CStr(Script.MapName), L_Font)

        L_Graphics.DrawString(CStr(Script.MapName), L_Font, Brushes.Black, L_Bmp.Width - (L_MeasureString.Width + 10), 10)

        L_Graphics.Dispose()
        L_Font.Dispose()

        L_Bmp.Save(L_SaveFileDialogMap.FileName, L_ImageFormat)
        L_Bmp.Dispose()

        Me.Cursor = Cursors.Default

        L_SaveFileDialogMap.Dispose()
    End Sub

    ''' <summary>
    ''' Builds a new PrintDocument for each print and sets m_PrintStage to 1 before printing.
    ''' Printing re-renders the chart at page size, so RedrawProfile runs afterwards to restore it
    ''' to picProfile's size and refresh the summary.
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPrint.Click
        If SummaryProfile Is Nothing Then
            MessageBox.Show(GetLanguageValue(841, "", "", "", "", "", "", ""), Script.ApplicationTitle + GetLanguageValue(843, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        If SummaryProfile.Image Is Nothing Then
            MessageBox.Show(GetLanguageValue(841, "", "", "", "", "", "", ""), Script.ApplicationTitle + GetLanguageValue(843, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        PrintDoc = New Drawing.Printing.PrintDocument
        PrintDoc.DocumentName = Script.ApplicationTitle + ": " + GetLanguageValue(818, "", "", "", "", "", "", "")
        Dim L_PrintDialog As New System.Windows.Forms.PrintDialog

        L_PrintDialog.Document = PrintDoc

        L_PrintDialog.AllowCurrentPage = False
        L_PrintDialog.AllowPrintToFile = True
        L_PrintDialog.AllowSelection = False
        L_PrintDialog.AllowSomePages = False
        L_PrintDialog.PrintToFile = False
        L_PrintDialog.UseEXDialog = True

        If L_PrintDialog.ShowDialog(GetMainForm) = Windows.Forms.DialogResult.OK Then
            Me.Cursor = Cursors.WaitCursor
            RefreshWindows()

            m_PrintStage = 1

            PrintDoc.Print()
            RedrawProfile(False, True)
            Me.Cursor = Cursors.Default
        End If

        L_PrintDialog.Dispose()
        PrintDoc.Dispose()
    End Sub

    ''' <summary>
    ''' PS is a structure, so the dialog edits its own copy, and the form's settings change only
    ''' when the dialog returns OK.
    ''' </summary>
    Private Sub btnSettings_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSettings.Click
        Dim L_frmProfileSettings As New frmProfileSettings
        L_frmProfileSettings.PS = Me.PS

        If L_frmProfileSettings.ShowDialog(GetMainForm) = Windows.Forms.DialogResult.OK Then
            PS = L_frmProfileSettings.PS
            CreateSummaryProfile()
        End If

        L_frmProfileSettings.Dispose()
    End Sub

    Private Sub btnProfileRT_PushedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles btnProfileRT.PushedChanged
        ' The real-time panel is collapsed whenever the toggle is not pushed.
        scProfile.Panel2Collapsed = (Not btnProfileRT.Pushed)
    End Sub

    Private Sub btnClearProfile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClearProfile.Click
        Dim L_DialogResult As DialogResult

        ' ClearProfile runs only on a Yes answer.
        L_DialogResult = MessageBox.Show(GetLanguageValue(1594, "", "", "", "", "", "", ""), Script.ApplicationTitle + GetLanguageValue(1595, "", "", "", "", "", "", ""), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
        If L_DialogResult <> Windows.Forms.DialogResult.Yes Then Exit Sub

        ClearProfile()
    End Sub

    ''' <summary>
    ''' At stage 1 the chart is re-rendered to fit the page: the full margin width, and a quarter of
    ''' the margin height in portrait or half in landscape. For example, 650 by 900 margins in
    ''' portrait give 650 by 225. The document name goes at the top left, the map name at the top
    ''' right, and the image 100 units below the top margin. HasMorePages is never set, so one page
    ''' is printed.
    ''' </summary>
    Private Sub PrintDoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDoc.PrintPage
        If m_PrintStage = 1 Then
            Dim L_Width As Single = 0
            Dim L_Height As Single = 0

            If Not PrintDoc.DefaultPageSettings.Landscape = True Then
                L_Width = e.MarginBounds.Width
                L_Height = e.MarginBounds.Height / 4

                SummaryProfile.Redraw(L_Width, L_Height, ProfileData)
            Else
                L_Width = e.MarginBounds.Width
                L_Height = e.MarginBounds.Height / 2

                SummaryProfile.Redraw(L_Width, L_Height, ProfileData)
            End If

        End If

        Dim L_Font As New Font("Arial", 8, FontStyle.Regular)
        e.Graphics.DrawString(PrintDoc.DocumentName, L_Font, System.Drawing.Brushes.Black, e.MarginBounds.Left, e.MarginBounds.Top)

        Dim L_MeasureString As SizeF = e.Graphics.MeasureString(CStr(Script.MapName), L_Font)
        e.Graphics.DrawString(CStr(Script.MapName), L_Font, Brushes.Black, e.MarginBounds.Right - L_MeasureString.Width, e.MarginBounds.Top)

        L_Font.Dispose()

        ' Draw the profile image
        Dim L_Rectangle As New RectangleF

        If Not PrintDoc.DefaultPageSettings.Landscape = True Then
            L_Rectangle = New RectangleF(e.MarginBounds.Left, e.MarginBounds.Top + 100, e.MarginBounds.Width, e.MarginBounds.Height / 4)
        Else
            L_Rectangle = New RectangleF(e.MarginBounds.Left, e.MarginBounds.Top + 100, e.MarginBounds.Width, e.MarginBounds.Height / 2)
        End If

        e.Graphics.DrawImage(SummaryProfile.Image, L_Rectangle)
        m_PrintStage += 1
    End Sub

    ''' <summary>
    ''' Returns False when no profile is active, the list is missing or the index is past its end.
    ''' Otherwise PD receives a copy of the entry. Callers check the result before using
    ''' PD.MapObject.
    ''' </summary>
    Public Function GetActiveProfile(ByRef PD As sProfileData) As Boolean
        If ActiveProfileIndex = -1 Then Return False
        If ProfileData Is Nothing Then Return False
        If ActiveProfileIndex >= ProfileData.Count Then Return False

        PD = DirectCast(ProfileData(ActiveProfileIndex), sProfileData)
        Return True
    End Function

    ''' <summary>
    ''' The status bar shows an empty name when there is no active profile.
    ''' </summary>
    Public Sub DisplayActiveProfile()
        Dim Name As String = ""
        Dim L_ProfileData As New sProfileData
        If GetActiveProfile(L_ProfileData) Then
            Name = L_ProfileData.MapObject.NameEx
        End If

        sbarActiveProfile.Text = Name
        sbarActiveProfile.Refresh()
    End Sub

    ''' <summary>
    ''' The menu appears only when there are two or more profiles. Each item's Description holds its
    ''' list index as text, and the active profile is checked.
    ''' </summary>
    Private Sub sbarActiveProfile_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles sbarActiveProfile.MouseUp
        If ProfileData Is Nothing Then Exit Sub
        If ProfileData.Count < 2 Then Exit Sub

        Select Case e.Button
            Case MouseButtons.Right
                Dim L_PopupMenu As New PopupMenu
                Dim L_MenuCommand As MenuCommand = Nothing
                Dim L_ProfileData As New sProfileData
                For I As Integer = 0 To ProfileData.Count - 1
                    L_ProfileData = DirectCast(ProfileData(I), sProfileData)

                    L_MenuCommand = New MenuCommand(L_ProfileData.MapObject.NameEx, AddressOf OnClickZoomToProfile)
                    L_MenuCommand.Description = I.ToString
                    If I = ActiveProfileIndex Then L_MenuCommand.Checked = True
                    L_PopupMenu.MenuCommands.Add(L_MenuCommand)
                Next

                If L_PopupMenu.MenuCommands.Count > 0 Then
                    L_PopupMenu.TrackPopup(sender.PointToScreen(New Point(e.X, e.Y)))
                End If
        End Select
    End Sub

    ''' <summary>
    ''' sender is read late-bound for Checked and Description. Choosing the already active profile
    ''' does nothing. Otherwise Val turns the stored index text back into ActiveProfileIndex, and
    ''' the status bar and summary are updated.
    ''' </summary>
    Private Sub OnClickZoomToProfile(ByVal sender As Object, ByVal e As EventArgs)
        If sender.Checked = True Then Exit Sub

        ActiveProfileIndex = CInt(Val(sender.Description))
        DisplayActiveProfile()

        Dim L_ProfileData As New sProfileData
        If GetActiveProfile(L_ProfileData) Then
            GetSummary(wbSummary, L_ProfileData.MapObject.NameEx, L_ProfileData.Points, False)
        Else
            wbSummary.Navigate("about:blank")
        End If
    End Sub
End Class
