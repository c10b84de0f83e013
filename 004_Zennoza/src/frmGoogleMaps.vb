' Hosts a WebView2 map page in a form and keeps it in step with the application's own map through
' the shared goPublic object. Start creates the browser environment and loads a local HTML page.
' When a navigation to a non-file address completes, the form marks the map active, starts the
' polling timer and exposes ScriptInterface, so page script can report drags, zoom bounds and
' mouse positions back. While the cursor is over the browser, the timer reads a marked position
' string from the page and then either draws a cross or re-centres the main map. The bInit flag
' keeps the event handlers idle until Load has applied the saved settings.
Imports System.IO
Imports System.Drawing.Bitmap
Imports System.Windows.Forms.Cursors
Imports System.Web.Script.Serialization

Public Class frmGoogleMaps
    ''' <summary>
    ''' True from the constructor until the end of Load. While it is set, the size, visibility and
    ''' checkbox handlers exit at once, so setting the checkboxes from saved settings does not write
    ''' them back or move the map.
    ''' </summary>
    Private bInit As Boolean = False

    Private GoogleMapsBrowserInitialized As Boolean = False
    Private dCenterLatitude As Double = 0
    Private dCenterLongitude As Double = 0
    Private dCenterAltitude As Double = 0
    ''' <summary>
    ''' Records whether the last timer tick found the cursor over the browser. The tick uses this to
    ''' clear real-time graphics only once, when the cursor leaves.
    ''' </summary>
    Private nCursorPosition As enGoogleMapsCursorPosition = Nothing

    Private scriptsToExecute As ArrayList = Nothing

    Public AllowShowAll As Boolean = True
    Public AllowHideAll As Boolean = True
    Public ReceiveMapMessages As Boolean = False
    Public ReceiveDrawMessages As Boolean = False
    Public ReceiveSystemMessages As Boolean = False

    Private previousWindowState As FormWindowState = FormWindowState.Normal

    Public Sub New()
        bInit = True

        ' Double buffering with user painting done entirely in WM_PAINT reduces flicker when the
        ' form repaints.
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)

        ' Toto volání je vyžadováno Návrhářem Windows Form(ů).
        InitializeComponent()

        ' Doplňte veškeré další informace o inicializaci po volání InitializeComponent().
        Call Init()

    End Sub

    <System.Security.Permissions.PermissionSet(Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Sub WndProc(ByRef m As Message)
        ' Every window message goes to the main form's shared handler first, then to the normal
        ' processing below.
        frmMain.ProcessWindowMessage(Me, m)

        MyBase.WndProc(m)
    End Sub

    <System.Security.Permissions.PermissionSet(Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal KeyData As System.Windows.Forms.Keys) As Boolean
        ' No return value is assigned, so the function returns False and the key is not marked as
        ' handled here.
        frmMain.ProcessKeyborad(Me, msg, KeyData)

    End Function

    Public Sub MapMessage(ByVal MouseAction As Integer, ByVal MouseButton As MouseButtons, ByVal MouseInfo As Object, ByVal g As System.Drawing.Graphics)

    End Sub

    Public Function IsDrawingActive() As Boolean
        Return False
    End Function

    Public Sub PrepareEdit()
        ' The form offers no editing, so all four edit options are switched off when it becomes
        ' the active editor.
        Call goPublic.Edit.EnableEdit(False, False, False, False)
    End Sub

    Private Sub ReinitializeResources()
        ' Captions and tooltips come from the language table by fixed text ids, so they follow the
        ' selected language.
        Me.Text = goPublic.GetLanguageValue(1716, "", "", "", "", "", "", "")
        btnStartRestart.Tooltip = goPublic.GetLanguageValue(1719, "", "", "", "", "", "", "")
        btnClearMapObjects.Tooltip = goPublic.GetLanguageValue(1725, "", "", "", "", "", "", "")
        chkSyncPosition.Text = goPublic.GetLanguageValue(1720, "", "", "", "", "", "", "")
        chkSyncZoom.Text = goPublic.GetLanguageValue(1721, "", "", "", "", "", "", "")
        chkCrossLines.Text = goPublic.GetLanguageValue(1722, "", "", "", "", "", "", "")
    End Sub

    ''' <summary>
    ''' Resets to the not-yet-loaded state. The map is marked inactive, polling stops, and the
    ''' cached centre is set to the empty marker so the next read position always counts as a
    ''' change.
    ''' </summary>
    Private Sub Init()
        goPublic.GoogleMapsActive = False

        GoogleMapsBrowserInitialized = False

        tmrGoogleMapsEvents.Enabled = False

        dCenterLatitude = goPublic.DefaultEmptyValue
        dCenterLongitude = goPublic.DefaultEmptyValue
        dCenterAltitude = goPublic.DefaultEmptyValue

        nCursorPosition = enGoogleMapsCursorPosition.Invalid
    End Sub

    Private Function IsMouseInWebBrowser() As Boolean
        ' Compares the screen cursor with the browser's screen rectangle, inclusive on every edge.
        ' Example: with the browser at screen (100,50) and size 400x300, a cursor at (500,350) is
        ' inside and one at (501,350) is outside.
        Dim p As Point = WebBrowser1.PointToScreen(New Point(0, 0))
        If Cursor.Position.X < p.X Then Return False
        If Cursor.Position.Y < p.Y Then Return False
        If Cursor.Position.X > p.X + WebBrowser1.Size.Width Then Return False
        If Cursor.Position.Y > p.Y + WebBrowser1.Size.Height Then Return False
        Return True
    End Function

    Private daEnterCursorAreaControl As Object = Nothing

    Private Sub OnEnterCursorAreaControl(ByVal sender As Object, ByVal e As EventArgs)
        daEnterCursorAreaControl = sender
    End Sub

    ''' <summary>
    ''' Recursively attaches the Enter handler to every descendant of cControl, though not to
    ''' cControl itself. The last control that received focus is then kept in
    ''' daEnterCursorAreaControl.
    ''' </summary>
    Private Sub SetMouseMove(ByVal cControl As Control)
        Dim ctlToSet As Control
        For Each ctlToSet In cControl.Controls
            AddHandler ctlToSet.Enter, AddressOf OnEnterCursorAreaControl
            SetMouseMove(ctlToSet)
        Next
    End Sub

    Private Sub frmGoogleEarth_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        If Not goPublic.GoogleMapsActive Then Exit Sub
        If Not Visible Then Exit Sub
        If bInit Then Exit Sub

        ' Unlike the visibility handler, this does not skip a minimized state. It passes the same
        ' view flags that the position checkbox uses.
        If goPublic.Settings.GoogleMapsSyncPosition Or goPublic.Settings.GoogleMapsSyncZoom Then goPublic.SetGoogleMapsView(True, False, False)

        previousWindowState = WindowState
    End Sub

    Private Sub frmGoogleEarth_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Not goPublic.GoogleMapsActive Then Exit Sub
        If Not Visible Then Exit Sub
        If WindowState = FormWindowState.Minimized Then Exit Sub
        If bInit Then Exit Sub

        If goPublic.Settings.GoogleMapsSyncPosition Or goPublic.Settings.GoogleMapsSyncZoom Then goPublic.SetGoogleMapsView(True, True, False)
    End Sub

    Private Sub frmGoogleMaps_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        frmMain.ChildClosing(sender, e)
    End Sub

    Private Sub frmGoogleMaps_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        goPublic.Settings.SaveFormSettings(Me)
    End Sub

    Private Sub btnClearMapObjects_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearMapObjects.Click
     Dim dr As DialogResult
     ' Asks for confirmation first. Only an explicit Yes runs the page's clear script, and the
     ' wait cursor stays shown until that call returns.
     dr = MessageBox.Show(goPublic.GetLanguageValue(1724, "", "", "", "", "", "", ""), goPublic.Script.GetType.FullName + goPublic.GetLanguageValue(1723, "", "", "", "", "", "", ""), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
     If dr <> DialogResult.Yes Then Exit Sub
     goPublic.SetMouseCursor(WaitCursor)
     Dim al As New ArrayList
     al.Add("cleargroup()")
     goPublic.ExecuteGoogleMapsScripts(al)
     goPublic.SetMouseCursor(Windows.Forms.Cursors.Default)
    End Sub

    Private Sub chkSyncPosition_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSyncPosition.CheckedChanged
        If bInit Then Exit Sub

        goPublic.Settings.GoogleMapsSyncPosition = chkSyncPosition.Checked
        ' Enabling position sync pushes the current view to the map at once. Disabling it only
        ' stores the setting.
        If goPublic.Settings.GoogleMapsSyncPosition Then Call goPublic.SetGoogleMapsView(True, False, False)
    End Sub

    Private Sub chkSyncZoom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSyncZoom.CheckedChanged
        If bInit Then Exit Sub

        goPublic.Settings.GoogleMapsSyncZoom = chkSyncZoom.Checked
        If goPublic.Settings.GoogleMapsSyncZoom Then Call goPublic.SetGoogleMapsView(False, True, False)
    End Sub

    Private Sub chkCrossLines_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCrossLines.CheckedChanged
        If bInit Then Exit Sub

        goPublic.Settings.GoogleMapsCrossLines = chkCrossLines.Checked
        ' Polling is needed while either position sync or cross lines is on. It changes only once
        ' the map is active, and a later completed navigation sets it again.
        If goPublic.GoogleMapsActive Then tmrGoogleMapsEvents.Enabled = goPublic.Settings.GoogleMapsSyncPosition Or goPublic.Settings.GoogleMapsCrossLines

        Dim al As New ArrayList
        If chkCrossLines.Checked Then
            al.Add("removecross()")
        Else
            al.Add("setCrossVisible(false)")
        End If
        goPublic.ExecuteGoogleMapsScripts(al)
    End Sub

  Private Sub WebBrowser1_DocumentCompleted _
  (ByVal sender As Object, ByVal e As Microsoft.Web.WebView2.Core.CoreWebView2NavigationCompletedEventArgs _
  ) Handles WebBrowser1.NavigationCompleted


    ' The WebView2 sender's address decides the branch. If it cannot be read, the error is logged
    ' and nothing else happens.
    Dim url As String
    url = ""
    Try
      url = CType(sender, Microsoft.Web.WebView2.WinForms.WebView2).Source.AbsoluteUri
    Catch ex As Exception
      goPublic.LogError(goPublic.Script.GetType.FullName, goPublic.Script.ToString, "frmGoogleMaps", _
                "WebBrowser1_DocumentCompleted", "ExecuteGoogleMapsScripts()", ex.Message, "", False)
      Exit Sub
    End Try

  If url.IndexOf("file:///") > -1 Then
   Call Init()

  Else

   GoogleMapsBrowserInitialized = True

   If GoogleMapsBrowserInitialized Then
    GoogleMapsBrowserInitialized = False
    goPublic.GoogleMapsActive = True
    tmrGoogleMapsEvents.Enabled = goPublic.Settings.GoogleMapsSyncPosition Or goPublic.Settings.GoogleMapsCrossLines

    ' Page script can then reach ScriptInterface under the name scriptObject and call its event
    ' methods.
    WebBrowser1.CoreWebView2.AddHostObjectToScript("scriptObject", New ScriptInterface())

   End If

  End If

 End Sub


 ''' <summary>
 ''' The class is COM-visible because WebView2 host objects added with AddHostObjectToScript must be
 ''' reachable through COM dispatch.
 ''' </summary>
 <System.Runtime.InteropServices.ComVisibleAttribute(True)>
 Public Class ScriptInterface

  Public Sub New()

  End Sub

  ''' <summary>
  ''' Parses a centre such as "(14.42,50.08)". The parentheses are trimmed and the text is split on
  ''' the comma, so longitude is 14.42 and latitude is 50.08. Any parse failure is silently ignored.
  ''' </summary>
  Public Sub dragEvent(ByVal center As String)
   Try
    If (goPublic.Settings.GoogleMapsSyncPosition) Then
     ' The suppression flag is raised before CenterMap runs, so it is already set while the main
     ' map re-centres.
     goPublic.SuppressGoogleMapsSyncPosition = True
     Dim s As String() = center.Trim(New Char() {"("c, ")"c}).Split(New Char() {","c})
     Dim centerLongitude As Double = Convert.ToDouble(s(0))
     Dim centerLatitude As Double = Convert.ToDouble(s(1))
     goPublic.CenterMap(100, centerLatitude, centerLongitude, False)
    End If
   Catch ex As Exception
   End Try
  End Sub

  ''' <summary>
  ''' After the parentheses are removed, the bounds are read as min latitude, min longitude, max
  ''' latitude and max longitude.
  ''' </summary>
  Public Sub zoomChangedEvent(ByVal bounds As String)
   Dim s() As String
   Dim dMapMinX As Double
   Dim dMapMinY As Double
   Dim dMapMaxX As Double
   Dim dMapMaxY As Double
   Try
    If (goPublic.Settings.GoogleMapsSyncZoom) Then
     goPublic.SuppressGoogleMapsSyncZoom = True
     s = bounds.Replace("(", "").Replace(")", "").Split(New Char() {","c})
     dMapMinY = Convert.ToDouble(s(0))
     dMapMinX = Convert.ToDouble(s(1))
     dMapMaxY = Convert.ToDouble(s(2))
     dMapMaxX = Convert.ToDouble(s(3))

     Dim x1 As Double, y1 As Double
     ' Both corners are converted into the main map's coordinate system before the centre and
     ' scale are derived.
     Call goPublic.WorldConverter.MathConvert(100, goPublic.MapScreen.CrdSysId, dMapMinX, dMapMinY, x1, y1)
     Dim x2 As Double, y2 As Double
     Call goPublic.WorldConverter.MathConvert(100, goPublic.MapScreen.CrdSysId, dMapMaxX, dMapMaxY, x2, y2)

     ' The centre is the midpoint of the corners, and the zoom factor is the map units per screen
     ' pixel across the width. Example: with x1=1000, x2=5000 and Xpix=800, xc is 3000 and the
     ' zoom factor is 5.
     Dim xc As Double = (x2 + x1) / 2
     Dim yc As Double = (y2 + y1) / 2
     Dim zoomFactor As Double = (x2 - x1) / goPublic.MapScreen.Xpix

     goPublic.MapScreen.Xc = xc
     goPublic.MapScreen.Yc = yc
     goPublic.MapScreen.ZoomFactor = zoomFactor

     ' Screen coordinates must be recalculated from the new centre and zoom before the redraw uses
     ' them.
     Call goPublic.CalculateMapScreenCoordinates()
     Call goPublic.RedrawScreen(True, True, True, True, True)
    End If
   Catch ex As Exception
   End Try
  End Sub

  ''' <summary>
  ''' Parses the mouse position the same way dragEvent parses a centre, longitude first. It draws
  ''' the cross only while cross lines are on.
  ''' </summary>
  Public Sub mouseMoveEvent(ByVal mousePos As String)
   Try
    If (goPublic.Settings.GoogleMapsCrossLines) Then
     goPublic.SuppressGoogleMapsDrawCross = True
     Dim s As String() = mousePos.Trim(New Char() {"("c, ")"c}).Split(New Char() {","c})
     Dim mouseLongitude As Double = Convert.ToDouble(s(0))
     Dim mouseLatitude As Double = Convert.ToDouble(s(1))
     goPublic.DrawCross(100, mouseLatitude, mouseLongitude)
    End If
   Catch ex As Exception
   End Try
  End Sub
 End Class

 ''' <summary>
 ''' Must finish EnsureCoreWebView2Async before Source is set. The page load then ends in the file
 ''' branch of the navigation handler. Any failure is logged and Start returns without rethrowing.
 ''' </summary>
 Public Async Function Start(Optional ByVal Script As ArrayList = Nothing) As Task

  Call Init()

  scriptsToExecute = Script
  Try
   ' The WebView2 user data goes in a Zennoza folder under the local application data folder.
   Dim userdatapath = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
   userdatapath = Path.Combine(userdatapath, "Zennoza")
   Dim webEnv = Await Microsoft.Web.WebView2.Core.CoreWebView2Environment.CreateAsync(Nothing, userdatapath, New Microsoft.Web.WebView2.Core.CoreWebView2EnvironmentOptions(Nothing, Nothing, Nothing, False))
   Await WebBrowser1.EnsureCoreWebView2Async(webEnv)
   WebBrowser1.Source = New Uri("file:///Map.html")
   Call goPublic.SetGoogleMapsView(True, False, False)
  Catch ex As Exception
   Call goPublic.LogError(goPublic.Script.GetType.FullName, goPublic.Script.ToString, "frmGoogleMaps", "Start", "New", ex.Message, "", False)
   Return
  End Try

 End Function

 Private Async Sub frmGoogleMaps_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
     ' Focus handlers are attached and the checkboxes are loaded while bInit is still True. Zoom
     ' sync is forced off on each load, whatever was saved.
     Call SetMouseMove(Me)
     Call ReinitializeResources()

     chkSyncPosition.Checked = goPublic.Settings.GoogleMapsSyncPosition
     goPublic.Settings.GoogleMapsSyncZoom = False

     chkSyncZoom.Checked = False
     chkCrossLines.Checked = goPublic.Settings.GoogleMapsCrossLines

     previousWindowState = WindowState

     bInit = False

     ' Start runs only after bInit is cleared, so the settings changes it causes reach the
     ' handlers.
     Await Me.Start()
 End Sub

 Private Async Sub btnStartRestart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartRestart.Click
  ' Restarting rebuilds the WebView2 environment and reloads the page from the beginning.
  Await Me.Start()
 End Sub

 Private Async Sub tmrGoogleEarthEvents_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrGoogleMapsEvents.Tick
  If Not goPublic.GoogleMapsActive Then Exit Sub
  If Not Visible Then Exit Sub

  If Me.WindowState = FormWindowState.Minimized Then Exit Sub

  ' The cursor state is updated every tick. Leaving the browser clears real-time graphics only if
  ' the previous tick had the cursor over the map.
  If IsMouseInWebBrowser() Then
   nCursorPosition = enGoogleMapsCursorPosition.GoogleMap
  Else
   If nCursorPosition = enGoogleMapsCursorPosition.GoogleMap Then goPublic.ClearRealTimeGraphics()
   nCursorPosition = enGoogleMapsCursorPosition.Invalid
   Exit Sub
  End If
  Dim dX As Double = goPublic.DefaultEmptyValue, dY As Double = goPublic.DefaultEmptyValue
  Dim sCrsId As String = String.Empty
  Try
   ' ExecuteScriptAsync returns a JSON-encoded result, so it is deserialized to obtain the plain
   ' text.
   Dim listOfLatLon As String = Await WebBrowser1.CoreWebView2.ExecuteScriptAsync("_getPositionDivContent")
   Dim serializer As New JavaScriptSerializer()
   Dim decodedDivText As String = serializer.Deserialize(Of String)(listOfLatLon)
   If decodedDivText IsNot Nothing Then
    Dim begin As Integer = decodedDivText.IndexOf("ScriptObject{")
    ' A marker at index 0 is accepted; -1 means it was not found.
    If begin >= 0 Then
     ' The expected text is "ScriptObject{x,y,crs}ScriptObject". Example:
     ' "ScriptObject{50.08,14.42,1}ScriptObject" gives dX 50.08, dY 14.42 and sCrsId "1".
     Dim ending As Integer = decodedDivText.IndexOf("}ScriptObject", begin)
     If ending >= 1 Then
      begin += "ScriptObject{".Length
      Dim sub_string As String = decodedDivText.Substring(begin, ending - begin)
      Dim pos_arr As String() = Split(sub_string, ",")
      If pos_arr.Length >= 3 Then
       ' Val reads only a dot as the decimal separator, so the local separator is replaced first.
       ' Fewer than three fields leaves dX and dY at the empty marker.
       dX = Val(pos_arr(0).Replace(goPublic.DecimalSeparator, "."))
       dY = Val(pos_arr(1).Replace(goPublic.DecimalSeparator, "."))
       sCrsId = pos_arr(2).Trim
      End If
     End If
    End If
   End If
  Catch ex As Exception
   Call goPublic.LogError(goPublic.Script.GetType.FullName, goPublic.Script.ToString, "frmGoogleMaps", "_getPositionDivContent", "frmGoogle.tmrGoogleEarthEvents_Tick", ex.Message, "", False)
   Exit Sub
  End Try

  If dX = goPublic.DefaultEmptyValue Or dY = goPublic.DefaultEmptyValue Then
   Exit Sub
  End If

  ' Writes the converted display coordinates into the main form's status bar. The refresh calls
  ' make them repaint at once.
  Dim b As Boolean = goPublic.WorldConverter.DisplayConvert(100, goPublic.MapScreen.DisplayCrdSysId,
                                                       dX,
                                                       dY,
                                                       frmMain.sbarX.Text,
                                                       frmMain.sbarY.Text)
  frmMain.sbarX.Refresh()
  frmMain.sbarY.Refresh()


  ' An unchanged position skips the cross and re-centring work.
  If dX = dCenterLatitude And dY = dCenterLongitude Then
   Exit Sub
  End If

  dCenterLatitude = dX
  dCenterLongitude = dY
  ' A crs id of "0" drives the cross. A crs id of "1" re-centres the main map, passing along
  ' whether cross lines are on.
  If sCrsId = "0" And goPublic.Settings.GoogleMapsCrossLines Then
   Call goPublic.DrawCross(100, dCenterLatitude, dCenterLongitude)
  End If
  If sCrsId = "1" And goPublic.Settings.GoogleMapsSyncPosition Then
   Call goPublic.CenterMap(100, dCenterLatitude, dCenterLongitude, goPublic.Settings.GoogleMapsCrossLines)
  End If
 End Sub

End Class
