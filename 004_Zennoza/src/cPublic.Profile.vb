' Manages elevation profiles in the profile window. A map object's points are expanded into
' analysis points sampled from the loaded terrain models, carrying distances, slopes and running
' totals, and each result is stored as a structure entry in the form's ProfileData list.
' AddToProfile creates or reveals the window, appends an entry and makes it active if none is.
' RemoveFromProfile deletes an entry and renumbers every remaining map object's ProfileIndex so
' that it matches its list position again. The redraw and recreate methods rebuild stored entries
' in place, the real-time methods keep a single-entry list for a live two-point profile, and
' CreateAnalysisPoints is the shared engine, with GetDmtResolutionInMeters supplying its sampling
' step.
Imports System.Data.SQLite
Imports Crownwood.DotNetMagic.Menus
Imports DravaRex

Partial Public Class cPublic


#Region "Profile"
  ''' <summary>
  ''' Returns the new entry's position in the form's list. Callers store this value as the object's
  ''' ProfileIndex, and RemoveFromProfile depends on it being correct.
  ''' </summary>
  Public Function AddToProfile(ByVal MapObject As cMapObject) As Integer
    Dim i As Integer
    Dim ProfileData As frmProfile.sProfileData

    With ProfileData
      .MapObject = MapObject
      ' Sentinels that any real altitude replaces. CreateAnalysisPoints resets them itself, so
      ' they only survive when it returns Nothing for fewer than two points.
      .MinAltitude = 1000000000000.0#
      .MaxAltitude = -1000000000000.0#
      ' ShowGUI is True, so the status text and the progress bar follow the sampling. The altitude
      ' range comes back through the ByRef arguments.
      .Points = Me.CreateAnalysisPoints(.MapObject.Points, .MapObject.ProfileDmtInterpolationEx, True, .MinAltitude, .MaxAltitude)
    End With

    frmMain.Cursor = Cursors.WaitCursor
    Me.SetInfoText(Me.GetLanguageValue(820, "", "", "", "", "", "", ""), False) 'Pracuji
    Dim frm As frmProfile
    ' The window is found by its Tag. If it was never loaded, it is created. If it is hidden, it
    ' is shown again through its menu command; when no command is found it stays hidden but still
    ' receives the entry.
    frm = CType(frmMain.GetLoadedForm(cLS.s_frmProfile), frmProfile)
    If frm Is Nothing Then
      frm = New frmProfile
      frm.Tag = cLS.s_frmProfile
      frm.Show(frmMain)
    Else
      If Not frm.Visible Then
        Dim cmd As MenuCommand
        cmd = Me.FindMenuCommand(frmMain.MainMenu1, cLS.s_frmProfile)
        If cmd IsNot Nothing Then
          frmMain.ChildFormShowHide(cmd, frm, False)
        End If
      End If
    End If

    If frm.ProfileData Is Nothing Then
      frm.ProfileData = New ArrayList
    End If

    i = frm.ProfileData.Add(ProfileData)
    ' -1 means no profile is active. The first added profile becomes active and is displayed;
    ' later ones are only appended and drawn.
    If frm.ActiveProfileIndex = -1 Then
      frm.ActiveProfileIndex = i
      frm.DisplayActiveProfile()
    End If
    frm.RedrawProfile(False, True)

    Me.SetInfoText("", True)
    frmMain.Cursor = Cursors.Default
    AddToProfile = i
  End Function

  ''' <summary>
  ''' Wraps a bare coordinate list in a ghost route so it can be profiled like any map object. Each
  ''' cSimplePoint's X, Y and Z become a cPoint. The route is returned with its ProfileIndex already
  ''' set.
  ''' </summary>
  Public Function AddToProfileEx(ByVal Name As String, ByVal FillColor As System.Drawing.Color, ByVal FillTransparency As Integer, ByVal SimplePoints As ArrayList) As Object
    Dim Object1 As New cRoute
    Object1.IsGhost = True
    Object1.Name = Name
    Object1.ProfileDmtInterpolation = True
    Object1.ProfileLineColor = System.Drawing.Color.Black
    Object1.ProfileLineWidth = 1
    Object1.ProfileFillColor = FillColor
    Object1.ProfileFillTransparency = FillTransparency
    For Each pt As cSimplePoint In SimplePoints
      Object1.Points.Add(New cPoint(pt.X, pt.Y, pt.Z, True))
    Next
    Object1.AfterEdit(False)
    Object1.ProfileIndex = Me.AddToProfile(Object1)
    Return Object1
  End Function

  ''' <summary>
  ''' Nothing happens when the profile window is not loaded. With Verbose, any answer other than Yes
  ''' leaves the list untouched.
  ''' </summary>
  Public Sub RemoveFromProfile(ByVal MapObject As cMapObject, ByVal Verbose As Boolean)
    Dim frm As frmProfile

    frm = frmMain.GetLoadedForm(cLS.s_frmProfile)
    If frm IsNot Nothing Then

      If Verbose Then
        Dim dr As Windows.Forms.DialogResult
        dr = MessageBox.Show(Me.GetLanguageValue(822, MapObject.NameEx, "", "", "", "", "", ""), CStr(Me.Script.Title + Me.GetLanguageValue(823, "", "", "", "", "", "", "")), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
        If dr <> Windows.Forms.DialogResult.Yes Then Exit Sub
      End If

      frmMain.Cursor = Cursors.WaitCursor
      Me.SetInfoText(Me.GetLanguageValue(820, "", "", "", "", "", "", ""), False) 'Pracuji
      ' MapObject.ProfileIndex must still equal its list position here; the renumbering below
      ' keeps that true after each removal.
      frm.ProfileData.RemoveAt(MapObject.ProfileIndex)

      ' Keeps the selection on the same profile where possible. Example with three profiles: if 2
      ' is active and 1 is removed, the active index becomes 1, the same profile shifted down. If
      ' 1 is active and 1 is removed, it becomes 0. If 0 is active and 0 is removed, it drops to
      ' -1 and is raised back to 0 while profiles remain.
      Select Case frm.ActiveProfileIndex
        Case Is >= MapObject.ProfileIndex
          frm.ActiveProfileIndex -= 1
          If frm.ActiveProfileIndex < 0 And frm.ProfileData.Count > 0 Then
            frm.ActiveProfileIndex = 0
          End If
        Case Is < MapObject.ProfileIndex
          'Nevadi - nech je aktivovany ten isty v poradi
      End Select

      ' The removal shifted every later entry down by one, so each object's index is rewritten to
      ' its new position. MapObject is a reference, so setting it through the copied structure
      ' reaches the shared object.
      MapObject.ProfileIndex = -1
      Dim MapObjectEx As frmProfile.sProfileData = Nothing
      For i As Integer = 0 To frm.ProfileData.Count - 1
        MapObjectEx = frm.ProfileData(i)
        MapObjectEx.MapObject.ProfileIndex = i
      Next
      frm.DisplayActiveProfile()
      frm.RedrawProfile(False, True)
      frm.ClearProfileRT()
      Me.SetInfoText("", True)
      frmMain.Cursor = Cursors.Default
    End If
  End Sub

  ''' <summary>
  ''' Looks the form up by key in the main form's controls and removes it from LoadedForms. Any
  ''' exception is reported as False.
  ''' </summary>
  Public Function RemoveFromLoadedForms(ByVal FormTag As String) As Boolean
    Try
      frmMain.LoadedForms.Remove(CType(frmMain.Controls(FormTag), Form))
      Return True
    Catch ex As Exception
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Rebuilds only the entry at ProfileIndex, without progress UI, then redraws the whole window.
  ''' ProfileIndex must be a valid list position.
  ''' </summary>
  Public Sub RedrawProfile(ByVal ProfileIndex As Integer, ByVal RecreatePoints As Boolean)
    Dim frm As frmProfile
    Dim Profile As frmProfile.sProfileData

    frm = frmMain.GetLoadedForm(cLS.s_frmProfile)
    If frm IsNot Nothing Then
      frmMain.Cursor = Cursors.WaitCursor
      Me.SetInfoText(Me.GetLanguageValue(820, "", "", "", "", "", "", ""), False) 'Pracuji
      If RecreatePoints Then
        Profile = frm.ProfileData.Item(ProfileIndex)
        If Profile.Points IsNot Nothing Then Profile.Points.Clear()
        Profile.MinAltitude = 1000000000000.0#
        Profile.MaxAltitude = -1000000000000.0#
        Profile.Points = Me.CreateAnalysisPoints(Profile.MapObject.Points, Profile.MapObject.ProfileDmtInterpolationEx, False, Profile.MinAltitude, Profile.MaxAltitude)
        ' The entry is a structure, so the item read above is a copy. It must be stored back, or
        ' the new points and range would be lost.
        frm.ProfileData.Item(ProfileIndex) = Profile
      End If
      frm.RedrawProfile(False, True)
      Me.SetInfoText("", True)
      frmMain.Cursor = Cursors.Default
    End If
  End Sub

  ''' <summary>
  ''' Same as the indexed overload, but rebuilds every entry in turn.
  ''' </summary>
  Public Sub RedrawProfile(ByVal RecreatePoints As Boolean)
    Dim frm As frmProfile
    Dim Profile As frmProfile.sProfileData

    frm = frmMain.GetLoadedForm(cLS.s_frmProfile)
    If frm IsNot Nothing Then
      frmMain.Cursor = Cursors.WaitCursor
      Me.SetInfoText(Me.GetLanguageValue(820, "", "", "", "", "", "", ""), False) 'Pracuji
      If RecreatePoints Then
        For i As Integer = 0 To frm.ProfileData.Count - 1
          Profile = frm.ProfileData.Item(i)
          If Profile.Points IsNot Nothing Then Profile.Points.Clear()
          Profile.MinAltitude = 1000000000000.0#
          Profile.MaxAltitude = -1000000000000.0#
          Profile.Points = Me.CreateAnalysisPoints(Profile.MapObject.Points, Profile.MapObject.ProfileDmtInterpolationEx, False, Profile.MinAltitude, Profile.MaxAltitude)
          frm.ProfileData.Item(i) = Profile
        Next
      End If
      frm.RedrawProfile(False, True)
      Me.SetInfoText("", True)
      frmMain.Cursor = Cursors.Default
    End If
  End Sub

  ''' <summary>
  ''' Rebuilds one entry with progress UI. Nothing here redraws the window, so the caller has to do
  ''' that afterwards.
  ''' </summary>
  Public Sub RecreateProfilePoints(ByVal ProfileIndex As Integer)
    Dim frm As frmProfile
    Dim Profile As frmProfile.sProfileData

    frm = frmMain.GetLoadedForm(cLS.s_frmProfile)
    If frm IsNot Nothing Then
      Profile = frm.ProfileData.Item(ProfileIndex)
      If Profile.Points IsNot Nothing Then Profile.Points.Clear()
      Profile.MinAltitude = 1000000000000.0#
      Profile.MaxAltitude = -1000000000000.0#
      Profile.Points = Me.CreateAnalysisPoints(Profile.MapObject.Points, Profile.MapObject.ProfileDmtInterpolationEx, True, Profile.MinAltitude, Profile.MaxAltitude)
      frm.ProfileData.Item(ProfileIndex) = Profile
    End If
  End Sub

  Public Sub DisplayActiveProfile()
    Dim frm As frmProfile

    frm = frmMain.GetLoadedForm(cLS.s_frmProfile)
    If frm IsNot Nothing Then
      frm.DisplayActiveProfile()
    End If
  End Sub

  ''' <summary>
  ''' Does nothing when the window is missing or the split container's second panel is collapsed.
  ''' ProfileDataRT is cleared before each add, so it holds only this entry.
  ''' </summary>
  Public Sub CreateRealTimeProfile(ByVal MapObject As cMapObject, ByVal Point1 As cPoint, ByVal Point2 As cPoint, ByVal Distance As Double)
    Dim frm As frmProfile
    Dim PointList As New ArrayList
    Dim DataRT As frmProfile.sProfileData
    Dim PixelDistance As Double

    frm = frmMain.GetLoadedForm(cLS.s_frmProfile)
    If frm IsNot Nothing Then
      If frm.scProfile.Panel2Collapsed Then Exit Sub

      PointList.Add(Point1)
      PointList.Add(Point2)
      DataRT = Nothing
      DataRT.MapObject = MapObject
      DataRT.MinAltitude = 1000000000000.0#
      DataRT.MaxAltitude = -1000000000000.0#
      ' Metres per pixel of the live picture, passed as the custom step. Example: 5000 m over 250
      ' pixels gives 20 m, so a 10 m model is sampled every 20 m. Over 500 m the value is 2 m,
      ' which is finer than the model, so the 10 m step is kept.
      PixelDistance = Distance / frm.picProfileRT.Width 'Ak prepocitam, kedze dmt je v memory, kludne od najmensej moze byt presne
      DataRT.Points = Me.CreateAnalysisPoints(PointList, True, False, DataRT.MinAltitude, DataRT.MaxAltitude, PixelDistance)
      If frm.ProfileDataRT Is Nothing Then
        frm.ProfileDataRT = New ArrayList
      Else
        frm.ProfileDataRT.Clear()
      End If
      frm.ProfileDataRT.Add(DataRT)
      frm.CreateProfileRT()
    End If
  End Sub

  Public Sub ClearRealTimeProfile()
    Dim frm As frmProfile
    frm = frmMain.GetLoadedForm(cLS.s_frmProfile)
    If frm IsNot Nothing Then
      frm.ClearProfileRT()
    End If
  End Sub

  Public Sub RedrawRealTimeProfile()
    Dim frm As frmProfile
    frm = frmMain.GetLoadedForm(cLS.s_frmProfile)
    If frm IsNot Nothing Then
      frm.RedrawProfileRT()
    End If
  End Sub

  ''' <summary>
  ''' Returns Nothing when Points is Nothing or has fewer than two items, and then leaves
  ''' MinAltitude and MaxAltitude untouched. Otherwise it returns new cPoint objects; the input
  ''' points are only read.
  ''' </summary>
  Public Function CreateAnalysisPoints(ByVal Points As ArrayList, ByVal UseDmtResolution As Boolean, ByVal ShowGUI As Boolean, ByRef MinAltitude As Double, ByRef MaxAltitude As Double,
                                       Optional ByVal CustomDmtResolutionMeters As Double = -1, Optional ByVal ApplyGradeConsideredAsLevel As Boolean = True) As ArrayList
    If Points Is Nothing Then Return Nothing
    If Points.Count < 2 Then Return Nothing

    If ShowGUI Then
      frmMain.Cursor = Cursors.WaitCursor
      Me.SetInfoText(Me.GetLanguageValue(735, "", "", "", "", "", "", ""), False) 'Vytvaram rozsirene body
      Me.SetProgressBar(0, Points.Count - 1, 0, False)
    End If

    Dim ExPoints As New ArrayList
    Dim SubPoints As New ArrayList 'Split pre nalepanie textu.
    Dim Bearing As Double
    Dim FirstPoint As cPoint = Nothing
    Dim SecondPoint As cPoint = Nothing
    Dim ExPoint As cPoint = Nothing
    Dim CumulativeLength As Long = 0
    Dim KmCumulativeLength As Double
    Dim KmBearing As Double
    Dim KmLongitude As Double
    Dim KmLatitude As Double
    Dim AddedLength As Double
    Dim DmtResolution As Double
    Dim AirDistance As Double     'vydialenost bodov
    Dim DmtDistance As Double     'vydialenost bodov v reali
    Dim Altitude As Double        'prevysenie na prve
    Dim Altitude2 As Double       'prevysenie na druhe
    Dim A As Double 'alpha v rad.
    Dim AVyskaRozdiel As Double  'vyskovy rozdiel
    Dim TotalAirDistance As Double
    Dim TotalDmtDistance As Double
    Dim TotalAltitude As Double
    Dim TotalAltitudeDifference As Double

    ' With UseDmtResolution, each segment is resampled from the terrain. Otherwise the vertices
    ' and their own altitudes are copied unchanged.
    If UseDmtResolution Then
      DmtResolution = Me.GetDmtResolutionInMeters 'Zaokruhlit
      ' A custom step replaces the model resolution only when it is coarser.
      If CustomDmtResolutionMeters <> -1 And CustomDmtResolutionMeters > DmtResolution Then
        DmtResolution = CustomDmtResolutionMeters 'Ked je mensa dmt velkost aduravat... preno kludne robit v zghustene a potom aj tak zmensovat...
      End If
      ' With no usable terrain model (resolution 0) there is nothing to sample between the vertices.
      If DmtResolution <= 0 Then DmtResolution = Double.PositiveInfinity

      For i As Integer = 0 To Points.Count - 2
        FirstPoint = Points.Item(i)
        SecondPoint = Points.Item(i + 1)
        ' Each vertex gets a fresh terrain altitude, while its name, note and route-card flag are
        ' carried over.
        Altitude = Me.GetAltitude(100, FirstPoint.Longitude, FirstPoint.Latitude, False, "") 'Nemusim kontrolovat
        ExPoint = New cPoint(FirstPoint.Longitude, FirstPoint.Latitude, Altitude, False)
        ExPoint.Name = FirstPoint.Name
        ExPoint.Note = FirstPoint.Note
        ExPoint.ShowInRouteCard = FirstPoint.ShowInRouteCard
        ExPoints.Add(ExPoint)

        If ExPoint.ShowInRouteCard Then SubPoints.Add(ExPoint)

        AirDistance = Me.CalculateDistanceWgs(FirstPoint.Longitude, FirstPoint.Latitude, SecondPoint.Longitude, SecondPoint.Latitude)
        KmBearing = Me.CalculateBearingWgs(FirstPoint.Longitude, FirstPoint.Latitude, SecondPoint.Longitude, SecondPoint.Latitude, False)

        ' The number of whole steps that fit in the segment. With an infinite step this is 0, so
        ' only the vertices are added.
        CumulativeLength = CType(System.Math.Floor(AirDistance / DmtResolution), Long)
        KmCumulativeLength = 0
        For k As Integer = 1 To CumulativeLength
          KmCumulativeLength += DmtResolution
          ' Samples lie along the start bearing at multiples of the step from the first vertex.
          ' They are named after it with the step number and never appear on the route card.
          Me.CalculateLonLatFromDistBearing(FirstPoint.Longitude, FirstPoint.Latitude, KmBearing, KmCumulativeLength, KmLongitude, KmLatitude)
          Altitude = Me.GetAltitude(100, KmLongitude, KmLatitude, False, "")
          ExPoint = New cPoint(KmLongitude, KmLatitude, Altitude, False)
          ExPoint.Name = FirstPoint.Name & " " & k.ToString
          ExPoint.ShowInRouteCard = False
          ExPoints.Add(ExPoint)

          ' Stops once at most one step remains to the next vertex, so no sample lands on it.
          ' Example: a 100 m segment at 10 m allows 10 steps, but after the sample at 90 m only 10
          ' m remain and the loop ends.
          AddedLength = Me.CalculateDistanceWgs(ExPoint.Longitude, ExPoint.Latitude, SecondPoint.Longitude, SecondPoint.Latitude)
          If AddedLength <= DmtResolution Then
            Exit For
          End If
        Next

        If ShowGUI Then Me.Progress.Value = i
      Next i
      ' The loop adds only each segment's first vertex, so the final vertex, still held in
      ' SecondPoint, is added here.
      Altitude = Me.GetAltitude(100, SecondPoint.Longitude, SecondPoint.Latitude, False, "")
      ExPoint = New cPoint(SecondPoint.Longitude, SecondPoint.Latitude, Altitude, False)
      ExPoint.Name = SecondPoint.Name
      ExPoint.Note = SecondPoint.Note
      ExPoint.ShowInRouteCard = SecondPoint.ShowInRouteCard
      ExPoints.Add(ExPoint)
      If ExPoint.ShowInRouteCard Then SubPoints.Add(ExPoint)

    Else

      For i As Integer = 0 To Points.Count - 1
        FirstPoint = Points.Item(i)
        ExPoint = New cPoint(FirstPoint.Longitude, FirstPoint.Latitude, FirstPoint.Altitude, False)
        ExPoint.Name = FirstPoint.Name
        ExPoint.Note = FirstPoint.Note
        ExPoint.ShowInRouteCard = FirstPoint.ShowInRouteCard
        ExPoints.Add(ExPoint)
        If ExPoint.ShowInRouteCard Then SubPoints.Add(ExPoint)

        If ShowGUI Then Me.Progress.Value = i
      Next i

    End If

    'Vypocet azimutov
    If SubPoints.Count > 0 Then
      ' Bearings are taken only between consecutive route-card points, skipping samples. The last
      ' such point gets DefaultEmptyValue, including when it is the only one.
      For i As Integer = 0 To SubPoints.Count - 2 'Na poslednom azimut nie je
        FirstPoint = SubPoints.Item(i)
        SecondPoint = SubPoints.Item(i + 1)
        Bearing = Me.CalculateBearingWgs(FirstPoint.Longitude, FirstPoint.Latitude, SecondPoint.Longitude, SecondPoint.Latitude, True)
        FirstPoint.Bearing = Bearing
      Next i
      SecondPoint = SubPoints.Item(SubPoints.Count - 1)
      SecondPoint.Bearing = Me.DefaultEmptyValue
      SubPoints.Clear()
    End If

    'Korekcia modelovania na aspon mierny stup ak je < hodnota z konfiguracie
    If ApplyGradeConsideredAsLevel And Me.Settings.GradeConsideredAsLevel > 0 Then
      ' Runs forward, so a flattened point becomes the reference for the next pair. Example with a
      ' 2% setting and points 100 m apart at 500, 501 and 502.5: the second point is set to 500,
      ' and the third, now 2.5% above it, is kept. Points at zero distance always take the
      ' previous altitude.
      For i As Integer = 1 To ExPoints.Count - 1
        FirstPoint = ExPoints.Item(i - 1)
        SecondPoint = ExPoints.Item(i)
        AirDistance = Me.CalculateDistanceWgs(FirstPoint.Longitude, FirstPoint.Latitude, SecondPoint.Longitude, SecondPoint.Latitude)
        If AirDistance > 0 Then
          Altitude = SecondPoint.AnalysisAltitude - FirstPoint.AnalysisAltitude
          A = Math.Atan(Altitude / AirDistance) * 180.0# / Math.PI
          AVyskaRozdiel = 100 * (Altitude / AirDistance) 'Vyskovy rozdiel v %
          If Math.Abs(AVyskaRozdiel) <= Me.Settings.GradeConsideredAsLevel Then
            SecondPoint.AnalysisAltitude = FirstPoint.AnalysisAltitude
          End If
        Else
          SecondPoint.AnalysisAltitude = FirstPoint.AnalysisAltitude
        End If
      Next
    End If

    'Vypocet vydialenosti a prevyisenie
    If ShowGUI Then
      Me.SetInfoText(Me.GetLanguageValue(736, "", "", "", "", "", "", ""), False) 'Vyhladzujem vysky
      Me.SetProgressBar(0, ExPoints.Count - 1, 0, False)
    End If
    TotalAirDistance = 0.0#
    TotalDmtDistance = 0.0#
    TotalAltitude = 0.0#
    TotalAltitudeDifference = 0.0#
    ' The range is reset here, so the values the caller passed in only matter on the early Nothing
    ' return.
    MinAltitude = 1000000000000.0#
    MaxAltitude = -1000000000000.0#
    For i As Integer = 0 To ExPoints.Count - 2
      FirstPoint = ExPoints.Item(i)
      SecondPoint = ExPoints.Item(i + 1)
      AirDistance = Me.CalculateDistanceWgs(FirstPoint.Longitude, FirstPoint.Latitude, SecondPoint.Longitude, SecondPoint.Latitude)
      Altitude = FirstPoint.AnalysisAltitude
      ' Missing altitudes count as 0 for distances and slopes, but the range is taken from the raw
      ' AnalysisAltitude values.
      If FirstPoint.AnalysisAltitude = Me.DefaultEmptyValue Then Altitude = 0.0#
      Altitude2 = SecondPoint.AnalysisAltitude
      If SecondPoint.AnalysisAltitude = Me.DefaultEmptyValue Then Altitude2 = 0.0#
      If FirstPoint.AnalysisAltitude < MinAltitude Then MinAltitude = FirstPoint.AnalysisAltitude
      If FirstPoint.AnalysisAltitude > MaxAltitude Then MaxAltitude = FirstPoint.AnalysisAltitude
      ' Both unequal cases use the signed difference, which is negative when descending.
      ' DmtDistance is the slope length and A the angle in radians. Example: 30 m apart with a 40
      ' m rise gives 50 m and about 0.93.
      Select Case Altitude
        Case Altitude2
          AVyskaRozdiel = 0.0#
          DmtDistance = AirDistance
          A = 0.0#
        Case Is > Altitude2
          AVyskaRozdiel = Altitude2 - Altitude
          DmtDistance = Math.Sqrt(AirDistance ^ 2 + AVyskaRozdiel ^ 2)
          If AirDistance = 0.0# Then
            A = 0.0#
          Else
            A = Math.Atan(AVyskaRozdiel / AirDistance)
          End If
        Case Is < Altitude2
          AVyskaRozdiel = Altitude2 - Altitude
          DmtDistance = Math.Sqrt(AirDistance ^ 2 + AVyskaRozdiel ^ 2)
          If AirDistance = 0.0# Then
            A = 0.0#
          Else
            A = Math.Atan(AVyskaRozdiel / AirDistance)
          End If
      End Select
      TotalAirDistance += AirDistance
      TotalDmtDistance += DmtDistance
      TotalAltitude += A
      TotalAltitudeDifference += AVyskaRozdiel
      ' The first point starts every total at zero. Each later point holds its incoming segment
      ' and the running totals from the start, so the last point's TotalDmtDistance is the full
      ' surface length.
      If i = 0 Then
        FirstPoint.AirDistance = 0
        FirstPoint.TotalAirDistance = 0
        FirstPoint.DmtDistance = 0
        FirstPoint.TotalDmtDistance = 0
        FirstPoint.Alpha = 0
        FirstPoint.TotalAlpha = 0
        FirstPoint.AltitudeDifference = 0
        FirstPoint.TotalAltitudeDifference = 0
      End If
      SecondPoint.AirDistance = AirDistance
      SecondPoint.TotalAirDistance = TotalAirDistance
      SecondPoint.DmtDistance = DmtDistance
      SecondPoint.TotalDmtDistance = TotalDmtDistance
      SecondPoint.Alpha = A
      SecondPoint.TotalAlpha = TotalAltitude
      SecondPoint.AltitudeDifference = AVyskaRozdiel
      SecondPoint.TotalAltitudeDifference = TotalAltitudeDifference
      If ShowGUI Then Me.Progress.Value = i
    Next i
    ' The loop checks only each pair's first point, so the last point joins the range here.
    If SecondPoint.AnalysisAltitude < MinAltitude Then MinAltitude = SecondPoint.AnalysisAltitude
    If SecondPoint.AnalysisAltitude > MaxAltitude Then MaxAltitude = SecondPoint.AnalysisAltitude
    If ShowGUI Then
      Me.SetInfoText("", True)
      Me.SetProgressBar(0, 0, 0, True)
      frmMain.Cursor = Cursors.Default
    End If

    Return ExPoints
  End Function

  ''' <summary>
  ''' Shows the summary in a modal browser window and disposes it on close. Nothing is shown when
  ''' the object has fewer than two points.
  ''' </summary>
  Public Sub ShowSummary(ByVal MapObject As cMapObject)
    Dim MinAltitude As Double
    Dim MaxAltitude As Double
    Dim ExPoints As ArrayList
    Dim frm As frmBrowser

    ExPoints = Me.CreateAnalysisPoints(MapObject.Points, MapObject.ProfileDmtInterpolationEx, True, MinAltitude, MaxAltitude)
    If ExPoints IsNot Nothing Then
      frm = New frmBrowser
      frm.Size = New System.Drawing.Size(340, 470)
      frm.Text = Me.GetLanguageValue(772, "", "", "", "", "", "", "")
      Me.GetSummary(frm.WebBrowser, MapObject.NameEx, ExPoints, True)
      frm.ShowDialog()
      frm.Dispose()
      frm = Nothing
    End If
  End Sub
#End Region


  ''' <summary>
  ''' The ground spacing, in metres, of the finest usable loaded terrain model: the distance
  ''' between two neighbouring cells at its lower-left corner. 0 when no model is usable.
  ''' </summary>
  Public Function GetDmtResolutionInMeters() As Double
    Dim Best As Double = 0
    If LoadedDmts Is Nothing Then Return Best
    For Each Dmt As cQuoDmt In LoadedDmts
      ' A model counts when it is activated or its subscription is valid. The corner and the
      ' corner moved one Resolution along X are both converted to WGS84 and measured, giving
      ' metres whatever the model's coordinate system.
      If Dmt.Activated Or Dmt.Subscription.IsValid Then
        Dim Lon1, Lat1, Lon2, Lat2 As Double
        WorldConverter.MathConvert(Dmt.CrdSysId, KoordinatniIndexi.WGS84, Dmt.X1, Dmt.Y1, Lon1, Lat1)
        WorldConverter.MathConvert(Dmt.CrdSysId, KoordinatniIndexi.WGS84, Dmt.X1 + Dmt.Resolution, Dmt.Y1, Lon2, Lat2)
        Dim Meters As Double = CalculateDistanceWgs(Lon1, Lat1, Lon2, Lat2)
        ' Keeps the smallest positive distance, with 0 meaning none found yet. Example: usable
        ' models at 25 m and 10 m give 10.
        If Meters > 0 And (Best = 0 Or Meters < Best) Then Best = Meters
      End If
    Next
    Return Best
  End Function

  ''' <summary>The Tag of the profile window, the Description of the options command that opens it (frmMain.InitMenus).</summary>
  Private NotInheritable Class cLS
    Public Const s_frmProfile As String = "QuoSaves options"
  End Class
End Class
