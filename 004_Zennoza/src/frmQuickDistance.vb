' Implements a map tool window that measures the distance and bearing between two clicked points.
' On load it builds its own group, layer and ghost route and adds the group to goPublic.AppGroups;
' on close it removes the group and empties all three. The map passes mouse actions to MapMessage.
' Clicks add up to two route points, and action 2 draws a preview line from the first point with a
' live distance and bearing label. Once two points exist, the start and end are written to the
' result box and copied to the clipboard, and the next click starts a new measurement.
Imports System.Math
Imports System.Windows.Forms
Imports DravaRex

Public Class frmQuickDistance

  ''' <summary>
  ''' Owned by this form: created in frmQuickDistance_LoadEditControls, with pGroup registered in
  ''' goPublic.AppGroups, and emptied in frmQuickDistance_ClearEditor. MapMessage and the refresh
  ''' routine use pRoute directly, so they rely on Load having run.
  ''' </summary>
  Private pGroup As cGroup
  Private pLayer As cLayer
  ''' <summary>
  ''' pRoute never holds more than two points: MapMessage clears it before adding whenever it
  ''' already has two, so Points(0) is the start and Points(1) the end.
  ''' </summary>
  Private pRoute As cRoute
  'component communication
  Public AllowShowAll As Boolean
  Public AllowHideAll As Boolean
  Public ReceiveMapMessages As Boolean
  Public ReceiveDrawMessages As Boolean
  Public ReceiveSystemMessages As Boolean


#Region "Form Standard Routines"

  Sub New()

    pGroup = Nothing
    pLayer = Nothing
    pRoute = Nothing
    'component communication
    AllowShowAll = True
    AllowHideAll = True
    ReceiveMapMessages = True
    ReceiveDrawMessages = False 'default no sending
    ReceiveSystemMessages = True

    'reduce flickering
    Me.SetStyle(ControlStyles.DoubleBuffer, True)
    Me.SetStyle(ControlStyles.UserPaint, True)
    Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)

    ' Dieser Aufruf ist für den Designer erforderlich.
    InitializeComponent()

  End Sub

  <System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")>
  Protected Overrides Sub WndProc(ByRef m As Message)
    ' Every window message goes to frmMain.ProcessWindowMessage first and is then handled normally
    ' by the base class.
    frmMain.ProcessWindowMessage(Me, m)
    MyBase.WndProc(m)
  End Sub

  <System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")>
  Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal KeyData As System.Windows.Forms.Keys) As Boolean
    ' Command keys are passed to frmMain.ProcessKeyborad together with this form.
    frmMain.ProcessKeyborad(Me, msg, KeyData)
  End Function

  ''' <summary>
  ''' MouseAction selects the handling: 1 with the left button adds a point, 2 paints a preview onto
  ''' the supplied Graphics g, and 3 does nothing. Both active cases do nothing unless chkActive is
  ''' checked.
  ''' </summary>
  Public Sub MapMessage(ByVal MouseAction As Integer, ByVal MouseButton As MouseButtons, ByVal MouseInfo As MouseInfo, ByVal g As Graphics)
    Select Case MouseAction
      Case 1
        If MouseButton = MouseButtons.Left Then
          If chkActive.Checked Then
            Dim EP As cPoint = GetMousePoint(MouseInfo)
            ' True when this click starts a new measurement, which needs a full map redraw to
            ' erase the previous line.
            Dim MultipleVisbilty As Boolean = False
            ' Trace: the first click goes from 0 to 1 point and only the point is drawn. The
            ' second goes from 1 to 2 points and shows the line and results. The third finds 2
            ' points, clears them and keeps only the new one as the next start.
            If pRoute.Points.Count > 1 Then
              pRoute.Points.Clear()
              MultipleVisbilty = True
            End If
            pRoute.Points.Add(EP)
            pRoute.PrepareBounds(EP)

            pRoute.AfterEdit(False)
            'Draw Route (only first/last line part)
            If MultipleVisbilty = False Then

              ' Incremental path: draws straight onto the cached drawing image instead of
              ' redrawing the map, adding only the new point and, on the second click, the single
              ' segment.
              Dim g2 As Graphics = Graphics.FromImage(goPublic.Img.Drawing)
              g2.SmoothingMode = goPublic.Settings.DrawingSmoothing

              g2.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit

              If pRoute.Points.Count > 1 Then
                Dim Frompix As cPoint = pRoute.Points(0)
                Dim ToPix As cPoint = pRoute.Points(1)
                '(on map screen)
                Dim tox1 As Single, toy1 As Single, tox2 As Single, toy2 As Single
                goPublic.MapScreenXYToPix(Frompix.LocalX, Frompix.LocalY, tox1, toy1)
                goPublic.MapScreenXYToPix(ToPix.LocalX, ToPix.LocalY, tox2, toy2)

                'cut off the change line cap
                Dim dir As Integer = goPublic.StringToDirectionStyle(pRoute.ShowDirection)
                ' Alpha is the inverse of the transparency setting; for example, LineTransparency
                ' 55 gives alpha 200. The colour channels are copied from pRoute.LineColor.
                Dim col As Color = Drawing.Color.FromArgb(255 - pRoute.LineTransparency, CInt(pRoute.LineColor.R), CInt(pRoute.LineColor.G), CInt(pRoute.LineColor.B))
                Dim LinePen As New Pen(col, CSng(pRoute.LineWidth))
                LinePen.DashStyle = goPublic.StringToDashStyle(pRoute.LineStyle)
                LinePen.LineJoin = Drawing.Drawing2D.LineJoin.Bevel
                ' An end cap is set only when the direction style resolves to a positive value.
                If dir > 0 Then LinePen.CustomEndCap = goPublic.GetCustomLineCap(pRoute.LineCapSize)
                'draw
                g2.DrawLine(LinePen, tox1, toy1, tox2, toy2)
                LinePen.Dispose()
              End If

              ' The new point is placed using the current map screen extents, zoom and pixel size,
              ' in the route's point width, colour and transparency.
              EP.Draw(goPublic.MapScreen.ZoomFactor, goPublic.MapScreen.X1, goPublic.MapScreen.Y1, goPublic.MapScreen.X2, goPublic.MapScreen.Y2,
              CInt(goPublic.MapScreen.Xpix), CInt(goPublic.MapScreen.Ypix), g2, pRoute.PointWidth, pRoute.PointColor, pRoute.PointTransparency)

              g2.Dispose()
              'display results
              frmQuickDistance_RefreshEditControls()
            Else
              'full draw
              goPublic.RedrawScreen(False, True, True, False, True)
              ' The result box is emptied because the route now holds only the new start point.
              frmQuickDistance_ClearEditControls()
            End If
          End If
        End If
      Case 2
        If chkActive.Checked Then
          'draw only points and not the points in between
          If pRoute.Points.Count = 1 Then
            ' The preview appears only while exactly one point is fixed; with zero or two points
            ' only the label below is drawn.
            Dim EP As cPoint = GetMousePoint(MouseInfo)
            Dim FP As cPoint = pRoute.Points(0)

            ' Distance and bearing come from the WGS longitude and latitude of both points, not
            ' from screen pixels.
            Dim dist As Double = goPublic.CalculateDistanceWgs(FP.Longitude, FP.Latitude, EP.Longitude, EP.Latitude)
            Dim bear As Double = goPublic.CalculateBearingWgs(FP.Longitude, FP.Latitude, EP.Longitude, EP.Latitude, True)

            'cut off change line cap
            Dim Direction As Integer = goPublic.StringToDirectionStyle(pRoute.ShowDirection)
            ' The preview uses a thin solid black pen instead of the route's own style, but keeps
            ' its end cap setting.
            Dim LinePen As New Pen(Color.Black, 1)
            LinePen.DashStyle = Drawing2D.DashStyle.Solid
            LinePen.LineJoin = Drawing2D.LineJoin.Bevel
            If Direction > 0 Then LinePen.CustomEndCap = goPublic.GetCustomLineCap(pRoute.LineCapSize)
            'midlle points
            Dim tofp As Single, tofy As Single, toep As Single, toey As Single
            goPublic.MapScreenXYToPix(FP.LocalX, FP.LocalY, tofp, tofy)
            goPublic.MapScreenXYToPix(EP.LocalX, EP.LocalY, toep, toey)
            'draw
            g.DrawLine(LinePen, tofp, tofy, toep, toey)
            LinePen.Dispose()

            'show cursor movement distance and bearing when creating a route
            Dim txt As String = goPublic.Ln3038 + goPublic.ConvertDistanceToString(dist, goPublic.Settings.DisplayDistanceId) + " " + goPublic.ConvertBearingToString(bear, 0)
            Dim txts As Drawing.SizeF = g.MeasureString(txt, goPublic.FontRegular)
            Dim cb As New SolidBrush(Color.White)
            ' The box starts 14 pixels right and below the cursor end point, one pixel before the
            ' text drawn at offset 15, and is one pixel larger than the measured text.
            g.FillRectangle(Brushes.Black, toep + 14, toey + 14, txts.Width + 1, txts.Height + 1)
            g.DrawString(txt, goPublic.FontRegular, cb, toep + 15, toey + 15)
            cb.Dispose()
          End If
          'draw routes text (always visible, start point)
          g.DrawString(goPublic.Ln3037, goPublic.FontRegular, Brushes.Black, MouseInfo.OrgXpix + 10, MouseInfo.OrgYpix - 5)
        End If
      ' Action 3 is accepted but has no effect here.
      Case 3

    End Select
  End Sub

  ''' <summary>
  ''' Reports the same chkActive state that gates both MapMessage cases.
  ''' </summary>
  Public Function IsDrawingActive() As Boolean
    Return chkActive.Checked
  End Function

  Private Function GetMousePoint(ByVal a As MouseInfo) As cPoint
    ' A value of -9999 in either coordinate marks a position without WGS values. In that case the
    ' point is built only from local coordinates and altitude, through the overload with the
    ' trailing True.
    If a.PointOnPosWgsX <> -9999 And a.PointOnPosWgsY <> -9999 Then
      Return New cPoint(a.PointOnPosWgsX, a.PointOnPosWgsY, a.LocalX, a.LocalY, a.Altitude)
    Else
      Return New cPoint(a.LocalX, a.LocalY, a.Altitude, True)
    End If
  End Function

  ''' <summary>
  ''' Only application-group messages refresh the results: accepted messages always, and rejected
  ''' ones only when ValueObject converts to 2 or 4. Language changes and other codes are ignored.
  ''' </summary>
  Public Sub SystemMessage(ByVal MsgType As String, Optional ByVal ValueString As String = "", Optional ByVal ValueObject As Object = Nothing)
    Select Case MsgType
      Case SystemMessages.SystemLanguageChanged
      Case SystemMessages.SystemAppGroupAccepted
        frmQuickDistance_RefreshEditControls()
      Case SystemMessages.SystemAppGroupRejected
        Select Case CInt(ValueObject)
          Case 1
          Case 2
            'get result from the appgroup load routine
            frmQuickDistance_RefreshEditControls()
          Case 3
          Case 4
            frmQuickDistance_RefreshEditControls()
          Case 5
        End Select
    End Select
  End Sub

  Public Sub PrepareEdit()
    ' Passes False for all four edit options of goPublic.Edit.
    goPublic.Edit.EnableEdit(False, False, False, False)
  End Sub

  'application defined finctions and subs
  Private Sub MyLanguageChanged()

#Region "TEXTS"
    Me.Text = goPublic.GetLanguageValue(1563, "", "", "", "", "", "", "")
    chkActive.Text = goPublic.GetLanguageValue(1614, "", "", "", "", "", "", "")
#End Region

  End Sub

  Private Sub LoadSettings()
    Dim x As Integer, y As Integer, w As Integer, h As Integer
    ' Restores only the saved position; if no settings are found, the form opens at 100,100.
    If goPublic.Settings.LoadFormSettings(Me, x, y, w, h) Then
      Me.Left = x
      Me.Top = y
    Else
      Me.Left = 100
      Me.Top = 100
    End If
  End Sub

  Private Sub SaveSettings()
    goPublic.Settings.SaveFormSettings(Me)
  End Sub

  Private Sub frmQuickDistance_LoadEditControls()

    ' The group is not animated and is marked for printing before it joins the shared
    ' goPublic.AppGroups list.
    pGroup = New cGroup
    pGroup.Animated = False
    pGroup.AppGroupPrint = True
    goPublic.AppGroups.Add(pGroup)

    pLayer = New cLayer
    pGroup.Layers.Add(pLayer)

    pRoute = New cRoute
    pRoute.Name = Me.Text
    ' The route is opaque green and flagged IsGhost. Its name is the form caption already set by
    ' MyLanguageChanged.
    pRoute.LineColor = Color.FromArgb(255, 0, 255, 0)
    pRoute.IsGhost = True
    pLayer.MapObjects.Add(pRoute)

  End Sub

  Private Sub frmQuickDistance_ClearEditor()
    ' The group is unregistered first, and then the route points, layer objects and layers are
    ' emptied.
    goPublic.AppGroups.Remove(pGroup)
    pRoute.Points.Clear()
    pLayer.MapObjects.Clear()
    pGroup.Layers.Clear()
    'redraw map only when the application is not unloading
    If Not goPublic.UnloadingApplication Then
      goPublic.RedrawScreen(False, True, True, False, True)
    End If
  End Sub

  Private Sub frmQuickDistance_RefreshEditControls()
    'load bearing and distance here
    If pRoute.Points.Count > 1 Then
      Dim FP As cPoint = pRoute.Points(0)
      Dim EP As cPoint = pRoute.Points(1)


      ' Builds two blocks: a caption with the start point's location and bearing, then a caption
      ' with the end point's location and total distance, all taken from cPoint display
      ' properties.
      txtResult.Text = goPublic.GetLanguageValue(1564, "", "", "", "", "", "", "") + vbNewLine + FP.DisplayXY + ", " +
      FP.DisplayBearing + vbNewLine

      txtResult.Text = txtResult.Text +
      goPublic.GetLanguageValue(1565, "", "", "", "", "", "", "") + vbNewLine + EP.DisplayXY + ", " +
      EP.DisplayTotalDistance
      txtResult.Refresh()
      ' The finished text is placed on the clipboard each time the results are rebuilt, including
      ' refreshes caused by group messages.
      Clipboard.SetText(txtResult.Text)
    End If
  End Sub

  Private Sub frmQuickDistance_ClearEditControls()
    txtResult.Text = ""
    txtResult.Refresh()
  End Sub

#End Region

  Private Sub frmQuickDistance_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    ' Language texts load first because frmQuickDistance_LoadEditControls names the route after
    ' Me.Text.
    MyLanguageChanged()

    LoadSettings()
    frmQuickDistance_LoadEditControls()

    ' The redraw is skipped while the application itself is still loading.
    If Not goPublic.LoadingApplication Then goPublic.RedrawScreen(False, True, True, False, True)

    frmMain.AddToLoadedForms(Me)

    'set the checked status of the menu
    Dim c As Crownwood.DotNetMagic.Menus.MenuCommand = goPublic.FindMenuCommand(frmMain.QuoQuickExtrasCommand, clsMenuName.QuoQuickExtras_QuickDistance)
    ' The menu command may not be found, so it is checked only when the lookup returns one.
    If Not (c Is Nothing) Then
      c.Checked = True
    End If

    'check it
    goPublic.PrepareFixedSizeFormAutoScroll(Me)
    ' Called once directly so the result box is sized before any real resize event.
    frmQuickDistance_Resize(sender, e)
  End Sub

  Private Sub frmQuickDistance_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    ' Removes the tool's group and redraws unless the application is unloading. Then the position
    ' is saved and the form is deregistered by its Tag.
    frmQuickDistance_ClearEditor()

    SaveSettings()

    frmMain.RemoveFromLoadedForms(Me.Tag)

    'set the checked status of the menu
    Dim c As Crownwood.DotNetMagic.Menus.MenuCommand = goPublic.FindMenuCommand(frmMain.QuoQuickExtrasCommand, clsMenuName.QuoQuickExtras_QuickDistance)
    If Not (c Is Nothing) Then
      c.Checked = False
    End If
  End Sub

  Private Sub frmQuickDistance_Resize(sender As Object, e As EventArgs) Handles Me.Resize
    ' Stretches the result box down to 8 pixels above the checkbox. For example, txtResult.Top 40
    ' and chkActive.Top 200 give a height of 152. Abs keeps the value non-negative if the checkbox
    ' lies higher.
    txtResult.Height = Abs(chkActive.Top - txtResult.Top - 8)
  End Sub

  ''' <summary>Description of this tool's command in frmMain's tool and loaded-forms menus (RunQuickDistanceTool).</summary>
  Private NotInheritable Class clsMenuName
    ''' <summary>
    ''' Load checks, and FormClosed unchecks, the menu command found with this key.
    ''' </summary>
    Public Const QuoQuickExtras_QuickDistance As String = "frmQuickDistance"
  End Class

End Class
