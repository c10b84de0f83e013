' Turns clicks on the main popup menu into map actions and declares the value structures shared
' across the class. The click handler first checks whether the menu item names a map object type
' and, if so, starts drawing it. Otherwise the item's Description picks a command: switch map, go
' back to the previous view, print, jump to a coordinate, copy a coordinate or distance, fill the
' calibration form, or open the view in Google Earth. The Google Earth path builds script strings
' and passes them to ShowInGoogleEarth, which shows the viewer form if needed and then runs the
' scripts there.
Partial Public Class cPublic


#Region "Form Events"

   ''' <summary>
   ''' Declared Async Sub so it can be an event handler, which lets the Google Earth branch await
   ''' its scripts without blocking the UI thread.
   ''' </summary>
   Public Async Sub OnMainPopupMenuClick(sender As Object, e As EventArgs)
      Dim MapObject As cMapObjectInfo
      Dim Script As String
      Dim Map As cMap
      Dim m As MouseEventArgs

      ' A menu item whose Description matches a map object type starts drawing that object and ends here,
      ' so such names take precedence over every command below.
      For Each MapObject In MapObjectTools.MapObjectsInfo
         If MapObject.Type = sender.Description.ToString Then
            MapObjectTools.ActivateDrawing(MapObject.Type)
            Exit Sub
         End If
      Next

      ' sender is late-bound: its Description selects the command and its Tag carries that command's
      ' payload (a map name, a MouseEventArgs, or an ArrayList).
      Script = sender.Description.ToString
      Select Case Script

            'Navigation
         Case "SetMapByName"
            ' The wait cursor stays on until the new map's zoom settings are applied, the screen
            ' coordinates are recalculated and the screen is redrawn.
            SetMouseCursor(Cursors.WaitCursor)
            Map = FindMap(sender.Tag)
            MapScreen.ZoomFactor = Map.ZoomFactor
            MapScreen.ZoomStep = GetZoomStep(Map.CrdSysId, Map.ZoomFactor)
            CalculateMapScreenCoordinates()
            RedrawScreen(True, True, True, True, True)
            frmMain.btnZoomIn.Enabled = True
            frmMain.btnZoomOut.Enabled = True
            SetMouseCursor(Cursors.Default)
            frmMain.SendSystemMessage("Map changed.")
         Case "PreviousMapView"
            MapScreen.GetPreviousMapView()
         Case "PrintViewArea"
            PrintViewArea()
         Case "JumpToCoordinate"
            ShowJumpToCoordinateForm()

            'Copy to Clipboard
         Case "CoordinateToClipboard"
            ' Tag holds the mouse position of the right-click; the pixel is converted to map
            ' coordinates and then to text in the display coordinate system.
            m = sender.Tag
            Dim x, y As String
            Dim px, py As Double
            x = ""
            y = ""
            MapScreenPixToXY(m.X, m.Y, px, py)
            WorldConverter.DisplayConvert(MapScreen.CrdSysId, MapScreen.DisplayCrdSysId, px, py, x, y)
            CopyCoordinateToClipboard(x, y)

            'Calibration Tool
         Case "CalCoordinateFromPoint"
            m = sender.Tag
            Dim lat, lon As String
            Dim px, py As Double
            lat = ""
            lon = ""
            MapScreenPixToXY(m.X, m.Y, px, py)
            WorldConverter.DisplayConvert(MapScreen.CrdSysId, MapScreen.DisplayCrdSysId, px, py, lat, lon)
            ' The point goes into whichever calibration slot's radio button is checked, as "lat /
            ' lon"; if neither is checked, nothing is written.
            If CalibrationToolForm.rbPts1.Checked Then CalibrationToolForm.txtPts1X.Text = lat & " / " & lon
            If CalibrationToolForm.rbPts2.Checked Then CalibrationToolForm.txtPts2X.Text = lat & " / " & lon

            'Link to Google Earth
         Case "DistanceToClipboard"
            SetMouseCursor(Cursors.WaitCursor)
            ' Tag is an ArrayList: item 0 is the click position and item 1 is a template with
            ' ***LAT***, ***LON***, ***DIS*** and ***CRDSYS*** placeholders.
            Dim arr As ArrayList : arr = sender.Tag
            Dim m1 As MouseEventArgs = arr(0)
            Dim txt As String = arr(1)
            Dim lat1, lon1, lat2, lon2 As Double
            ' Both ends of the distance share Yc, so the distance runs from the screen centre to
            ' the right edge, which is half the view width, measured in WGS84.
            WorldConverter.MathConvert(MapScreen.CrdSysId, KoordinatniIndexi.WGS84, MapScreen.Xc, MapScreen.Yc, lat1, lon1)
            WorldConverter.MathConvert(MapScreen.CrdSysId, KoordinatniIndexi.WGS84, MapScreen.X2, MapScreen.Yc, lat2, lon2)
            Dim dis As Double = CalculateDistanceWgs(lat1, lon1, lat2, lon2)
            Dim x, y As Double
            Dim lat3, lon3 As Double
            MapScreenPixToXY(m1.X, m1.Y, x, y)
            WorldConverter.MathConvert(MapScreen.CrdSysId, KoordinatniIndexi.WGS84, x, y, lat3, lon3)
            ' The distance is converted from metres to kilometres, so 1234.5 becomes 1.23.
            lat3 = Math.Round(lat3, 8) : lon3 = Math.Round(lon3, 8) : dis = Math.Round(dis / 1000, 2)
            ' The culture's decimal separator is forced to ".", so a value shown as "45,123" is
            ' pasted as "45.123".
            txt = txt.Replace("***LAT***", lat3.ToString.Replace(DecimalSeparator, ".").Replace(",", "."))
            txt = txt.Replace("***LON***", lon3.ToString.Replace(DecimalSeparator, ".").Replace(",", "."))
            txt = txt.Replace("***DIS***", dis.ToString.Replace(DecimalSeparator, "."))
            txt = txt.Replace("***CRDSYS***", MapScreen.DisplayCrdSysId.ToString)
            Clipboard.SetText(txt)
            SetMouseCursor(Cursors.Default)
         Case "ViewAreaToGoogleEarth"
            SetMouseCursor(Cursors.WaitCursor)
            SetInfoText(GetLanguageValue(1411), False)
            Dim m2 As MouseEventArgs = sender.Tag
            Dim lat1, lon1, w, h, lat2, lon2, lat3, lon3 As Double
            MapScreenPixToXY(m2.X, m2.Y, lat1, lon1)
            ' Despite their names, lat1 and lon1 hold map x and y here; w and h are the view size
            ' in map units, so the box has the view's size and is centred on the click.
            w = MapScreen.X2 - MapScreen.X1
            h = MapScreen.Y2 - MapScreen.Y1
            WorldConverter.MathConvert(MapScreen.CrdSysId, KoordinatniIndexi.WGS84, lat1 - (w / 2), lon1 - (h / 2), lat2, lon2)
            WorldConverter.MathConvert(MapScreen.CrdSysId, KoordinatniIndexi.WGS84, lat1 + (w / 2), lon1 + (h / 2), lat3, lon3)
            Dim s As New ArrayList
            Dim inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
            ' Invariant culture keeps "." as the decimal point in the script; each corner is
            ' passed longitude first.
            s.Add("ZoomToArea(" & lon2.ToString(inv) & ", " & lat2.ToString(inv) & ", " & lon3.ToString(inv) & ", " & lat3.ToString(inv) & ")")
            ' A marker is added only when the Google Maps form is already visible.
            If frmMain.fGoogleMaps.Visible Then
               Dim xx, yy, lat, lon As Double
               ' The click pixel is converted to map units by hand; y is taken down from Y2
               ' because pixel rows grow downward, and ZoomCorrectionY scales the vertical step.
               xx = m2.X * goPublic.MapScreen.ZoomFactor + goPublic.MapScreen.X1
               yy = goPublic.MapScreen.Y2 - m2.Y * (goPublic.MapScreen.ZoomFactor / goPublic.MapScreen.ZoomCorrectionY)
               lat = 0 : lon = 0
               goPublic.WorldConverter.MathConvert(goPublic.MapScreen.CrdSysId, KoordinatniIndexi.WGS84, xx, yy, lon, lat)
               s.Add("SetMarker(" & lat.ToString(inv) & ", " & lon.ToString(inv) & ")")
            End If
            Await ShowInGoogleEarth(s)
            SetInfoText("", True)
            SetMouseCursor(Cursors.Default)

      End Select

   End Sub

   ''' <summary>
   ''' Opens or focuses the viewer and then runs the script lines, either directly when the viewer
   ''' is already active or by starting it with them.
   ''' </summary>
   Public Async Function ShowInGoogleEarth(Script As ArrayList) As Task
      ' Me.Script is a class member, not the Script parameter; when it is disabled, nothing is
      ' shown or run.
      If Me.Script.Enabled = False Then Exit Function
      If frmMain.fGoogleMaps.Visible = False Then
         ' Toggling through the menu command looked up by its description keeps the menu check
         ' mark and the saved visibility setting in step with the form.
         Dim mc As Crownwood.DotNetMagic.Menus.MenuCommand = FindMenuCommand(frmMain.GetMainMenu(), "Shows or hides the Google Earth tool")
         If Not mc Is Nothing Then
            frmMain.ChildFormShowHide(mc, frmMain.fGoogleMaps, False)
            Settings.FormGoogleEarthVisible = mc.Checked
         End If
      Else
         frmMain.fGoogleMaps.Focus()
      End If
      If GoogleMapsActive = True Then
         ExecuteGoogleMapsScripts(Script)
      Else
         Await frmMain.fGoogleMaps.Start(Script)
      End If


   End Function

#End Region

#Region "Bitmaps Structure"

   ''' <summary>
   ''' One entry per coordinate system, holding its zoom limits, its zoom ranges with their factors,
   ''' and its view altitude per zoom.
   ''' </summary>
   Public Structure sCoordSysData
      Dim Id As Integer
      Dim ZoomMin, ZoomMax As Double
      Dim ZoomRange() As sCoordSysRangeData
      Dim ViewAltitude() As sViewAltitudeData
   End Structure

   Public Structure sCoordSysRangeData
      Dim Min, Max, Factor As Double
   End Structure

   Public Structure sCoordSys
      Dim Sys() As sCoordSysData
   End Structure

   ''' <summary>
   ''' Keeps a separate bitmap for each screen layer, with a DIB copy of the map image.
   ''' </summary>
   Public Structure sImages
      Dim Maps As Bitmap
      Dim MapsDib As DIBitmap32
      Dim Layers1 As Bitmap
      Dim Layers2 As Bitmap
      Dim Plugins As Bitmap
      Dim Drawing As Bitmap
      Dim RealTime As Bitmap
      Dim All As Bitmap
   End Structure

#End Region

#Region "Import - Export Structure"

   Public Structure sImportExport
      Dim Name, Code, FileType As String
      ''' <summary>
      ''' Flags for the format: whether it imports, exports or talks to a GPS, and whether it writes
      ''' or reads waypoints, tracks and routes.
      ''' </summary>
      Dim Import, Export, CommWithGps, WptW, WptR, TrkW, TrkR, RteW, RteR As Boolean
      Dim Flags As String
   End Structure

#End Region

#Region "Metric Conversions Structure"

   ''' <summary>
   ''' A display unit: Factor scales a base value and DecPlaces sets how many decimals are shown.
   ''' </summary>
   Public Structure sMetricConversion
      Dim Id As Integer
      Dim Name As String
      Dim LangId As Integer
      Dim Factor As Double
      Dim Unit As String
      Dim DecPlaces As Integer
      Dim DisplayName As String
   End Structure

#End Region

#Region "View Altitude Structure"

   Public Structure sViewAltitudeData
      Dim Zoom As Double
      Dim Value As Double
   End Structure

#End Region

End Class
