' Builds a route summary page and works out the geographic corners of a user map calibrated from
' two reference points. GetSummary reads an embedded text resource and replaces tokens in it with
' localized labels and with statistics gathered over the route points. It then writes the result
' to the temporary folder and loads it into a WebBrowser, showing a busy cursor and progress while
' ShowGUI is set. CalibrateUserMap checks two pixel/coordinate pairs and converts their
' coordinates into the map projection through WorldConverter. From them it derives a rotation
' angle and a separate scale per axis, applies these to the image corners and centre, and returns
' the results through ByRef arguments. On failure it returns False and sets a localized ErrorMsg.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.IO
Imports System.Text.Encoding
Imports VeldaRix

Partial Public Class cPublic

#Region "Html"

    ''' <summary>
    ''' Needs at least two points, because the last point supplies the distance totals. Each
    ''' ArrayList item is assigned to a cPoint variable without a cast, which Option Strict Off
    ''' permits.
    ''' </summary>
    Public Sub GetSummary(ByVal WB As WebBrowser, ByVal Name As String, ByVal ResultPoints As ArrayList, ByVal ShowGUI As Boolean)

        Dim Str As String
        Dim FS As StreamWriter
        Dim S As cPoint
        Dim F As cPoint
        Dim FileName As String

        ' Both early exits happen before any GUI change, so the cursor and progress bar are never
        ' left in their busy state by empty input.
        If ResultPoints Is Nothing Then Exit Sub
        If ResultPoints.Count < 2 Then Exit Sub

        If ShowGUI Then

            ' The progress maximum is the last index, so setting Progress.Value to i in the loop
            ' ends exactly at the maximum. The block at the end of the method restores the cursor
            ' and bar, but only if nothing throws in between.
            frmMain.Cursor = Cursors.WaitCursor

            SetInfoText(GetLanguageValue(825, "", "", "", "", "", "", ""), False)
            SetProgressBar(0, ResultPoints.Count - 1, 0, False)

        End If

        Str = ""
        ' The whole resource is read into Str, and every later Replace works on this one
        ' accumulated string.
        Dim ResourceStream As Stream = GetEmbeddedResource(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-1050126046 >> 6 Xor -16433776))
        Dim Reader As StreamReader = New StreamReader(ResourceStream)
        Str = Reader.ReadToEnd()
        Reader.Close()
        Reader.Dispose()
        ResourceStream.Dispose()
        ' Replacements run in sequence, so an inserted value that happens to contain a later token
        ' would be replaced again by that later call. This replacement prefixes Script.ShortPath
        ' to label 772 and Name; the next uses the same label and Name without the path.
        Str = Str.Replace(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(Not 2027695494 Xor -2027685773), Script.ShortPath + X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-1925899097 Xor 2122794588 Xor -206417545) + GetLanguageValue(772, "", "", "", "", "", "", "") + X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(592765766 Xor 592763860) + Name)

        Str = Str.Replace(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT((570404764 - -274184084) Xor 844626464), GetLanguageValue(772, "", "", "", "", "", "", "") + X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-32273091 Xor -32267181) + Name)
        ' Each of these calls swaps one token for one localized string, ids 776 to 788 in order.
        Str = Str.Replace(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-(2080093026) Xor -2080058964), GetLanguageValue(776, "", "", "", "", "", "", ""))
        Str = Str.Replace(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(1138681142 << 5 Xor 2078030726), GetLanguageValue(777, "", "", "", "", "", "", ""))
        Str = Str.Replace(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(663366492 Xor 663401990), GetLanguageValue(778, "", "", "", "", "", "", ""))
        Str = Str.Replace(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(1770562019 Xor 1770536077), GetLanguageValue(779, "", "", "", "", "", "", ""))
        Str = Str.Replace(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(137536735 Xor 137509213), GetLanguageValue(780, "", "", "", "", "", "", ""))
        Str = Str.Replace(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-1296378485 Xor -1296414691), GetLanguageValue(781, "", "", "", "", "", "", ""))
        Str = Str.Replace(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(2046449370 Xor 2046479216), GetLanguageValue(782, "", "", "", "", "", "", ""))
        Str = Str.Replace(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(747371572 Xor 747331978), GetLanguageValue(783, "", "", "", "", "", "", ""))
        Str = Str.Replace(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-(-1215531268) Xor 1215501526), GetLanguageValue(784, "", "", "", "", "", "", ""))
        Str = Str.Replace(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-(1882264493) Xor -1882295883), GetLanguageValue(785, "", "", "", "", "", "", ""))
        Str = Str.Replace(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-(1480683241) Xor -1480717075), GetLanguageValue(786, "", "", "", "", "", "", ""))
        Str = Str.Replace(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(1231725358 << 2 Xor 631902902), GetLanguageValue(787, "", "", "", "", "", "", ""))
        Str = Str.Replace(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-(1136814687) Xor -1136850045), GetLanguageValue(788, "", "", "", "", "", "", ""))

        ' The extremes start at opposite sentinels, so the first point overwrites both.
        Dim HighestAltitude As Double = -1000000000000.0

        Dim LowestAltitude As Double = 1000000000000.0

        Dim CumulativeAltitude As Double = 0

        Dim Ascent As Double = 0

        Dim Descent As Double = 0

        Dim TotalSegmentLength As Double = 0

        Dim RoadSegmentLength As Double = 0

        Dim PathSegmentLength As Double = 0

        Dim P As cPoint = Nothing
        For i As Integer = 0 To ResultPoints.Count - 1

            P = ResultPoints.Item(i)

            ' The sign of AltitudeDifference decides which total a point feeds. Descent sums
            ' negative values and so stays zero or below, and a difference of zero counts toward
            ' neither. Example: differences +5, -3, 0 give Ascent 5 and Descent -3.
            If P.AltitudeDifference > 0 Then Ascent += P.AltitudeDifference
            If P.AltitudeDifference < 0 Then Descent += P.AltitudeDifference

            If P.Altitude > HighestAltitude Then HighestAltitude = P.Altitude

            If P.Altitude < LowestAltitude Then LowestAltitude = P.Altitude

            CumulativeAltitude += P.Altitude

            ' The sign of Alpha puts each point's DmtDistance into exactly one bucket.
            ' TotalSegmentLength collects only the positive-Alpha points, not the whole route;
            ' zero goes to RoadSegmentLength and negative to PathSegmentLength.
            Select Case P.Alpha

                Case Is > 0

                    TotalSegmentLength += P.DmtDistance

                Case 0

                    RoadSegmentLength += P.DmtDistance

                Case Is < 0

                    PathSegmentLength += P.DmtDistance
            End Select

            ' Progress is updated once per point, so a long route refreshes the bar on every
            ' iteration.
            If ShowGUI Then Me.Progress.Value = i

        Next

        S = ResultPoints.Item(0)
        F = ResultPoints.Item(ResultPoints.Count - 1)

        ' The route totals are read from the last point's fields rather than summed in the loop
        ' above.
        Dim TotalAirDistance As Double = F.TotalAirDistance
        Dim TotalDmtDistance As Double = F.TotalDmtDistance

        ' Each share is its bucket divided by the route's DMT total, as a percentage rounded to
        ' one decimal with Math.Round's default to-even midpoint rule. Example: 2.5 of 10 gives
        ' 25. A zero total gives NaN or Infinity from Double division, not an exception.
        Dim TotalSegmentLengthPercent As Double = System.Math.Round(TotalSegmentLength / TotalDmtDistance * 100.0, 1)
        Dim PathSegmentLengthPercent As Double = System.Math.Round(PathSegmentLength / TotalDmtDistance * 100.0, 1)
        Dim RoadSegmentLengthPercent As Double = System.Math.Round(RoadSegmentLength / TotalDmtDistance * 100.0, 1)

        ' Average altitude
        CumulativeAltitude = CumulativeAltitude / ResultPoints.Count

        ' Distance values are formatted with the user's distance unit setting and passed through
        ' PrepareHtmlEmptyValue before insertion.
        Str = Str.Replace(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(1424417398 Xor 1424391232), PrepareHtmlEmptyValue(Me.ConvertDistanceToString(TotalAirDistance, Me.Settings.DisplayDistanceId)))
        Str = Str.Replace(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(374762524 >> 5 Xor 11676972), PrepareHtmlEmptyValue(Me.ConvertDistanceToString(TotalDmtDistance, Me.Settings.DisplayDistanceId)))

        ' Altitude values use the same converter but the altitude unit setting.
        Str = Str.Replace(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(1352105165 Xor 1352131247), PrepareHtmlEmptyValue(Me.ConvertDistanceToString(HighestAltitude, Me.Settings.DisplayAltitudeId)))
        Str = Str.Replace(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-1461876487 << 1 Xor 1371246474), PrepareHtmlEmptyValue(Me.ConvertDistanceToString(LowestAltitude, Me.Settings.DisplayAltitudeId)))

        ' CumulativeAltitude holds the mean altitude at this point, after the division above.
        Str = Str.Replace(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-738606147 >> 4 Xor -46202187), PrepareHtmlEmptyValue(Me.ConvertDistanceToString(CumulativeAltitude, Me.Settings.DisplayAltitudeId)))

        Str = Str.Replace(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-1785398705 Xor -1785436949), PrepareHtmlEmptyValue(Me.ConvertDistanceToString(Ascent, Me.Settings.DisplayAltitudeId)))
        Str = Str.Replace(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-(1480683241) Xor -1480716371), PrepareHtmlEmptyValue(Me.ConvertDistanceToString(Descent, Me.Settings.DisplayAltitudeId)))

        Str = Str.Replace(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT((-527642676 - 750678424) Xor -1278295836), PrepareHtmlEmptyValue(Me.ConvertDistanceToString(TotalSegmentLength, Me.Settings.DisplayDistanceId)))
        Str = Str.Replace(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(1315246930 Xor 1315278260), PrepareHtmlEmptyValue(Me.ConvertDistanceToString(PathSegmentLength, Me.Settings.DisplayDistanceId)))
        Str = Str.Replace(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-1086938343 Xor -1086964251), PrepareHtmlEmptyValue(Me.ConvertDistanceToString(RoadSegmentLength, Me.Settings.DisplayDistanceId)))

        ' The percentages use Double.ToString under the current culture, then a fixed suffix is
        ' appended before insertion.
        Str = Str.Replace(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-1581006004 Xor -1581032354), PrepareHtmlEmptyValue(TotalSegmentLengthPercent.ToString + X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-(914698992) Xor -914730440)))
        Str = Str.Replace(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(374762524 >> 5 Xor 11676752), PrepareHtmlEmptyValue(PathSegmentLengthPercent.ToString + X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-1374233517 Xor -1374272645)))
        Str = Str.Replace(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-1581006004 Xor -1581032438), PrepareHtmlEmptyValue(RoadSegmentLengthPercent.ToString + X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-524465759 Xor -524429687)))

        ' The file name is fixed inside the temporary folder, so each call overwrites the previous
        ' summary. A failed delete is ignored; the StreamWriter below truncates an existing file
        ' in any case.
        FileName = Me.TemporaryFolder + X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-1498535730 >> 2 Xor -374663481)
        Try
            If File.Exists(FileName) Then File.Delete(FileName)
        Catch ex As Exception
        End Try
        ' The StreamWriter(path) constructor writes UTF-8. The file is closed before Navigate so
        ' the browser reads the complete content.
        FS = New StreamWriter(FileName)
        FS.Write(Str)
        FS.Flush()
        FS.Close()
        WB.Navigate(FileName)

        ' Restores the status text, progress bar and cursor set at the start, again only when
        ' ShowGUI is set.
        If ShowGUI Then

            SetInfoText("", True)
            SetProgressBar(0, 0, 0, True)
            frmMain.Cursor = Cursors.Default

        End If

    End Sub

#End Region

    ''' <summary>
    ''' Returns True only when every step yields usable numbers. The outputs are the projected
    ''' coordinates of the image corners in pixel terms top-left, top-right, bottom-right,
    ''' bottom-left, followed by the centre. CalibrationPointsCrdSysId is ByVal, so reassigning it
    ''' below affects only this call.
    ''' </summary>
    Public Function CalibrateUserMap(ByVal MapWidthPix As Integer,
                                     ByVal MapHeightPix As Integer,
                                     ByVal MapProjectionCrdSysId As Integer,
                                     ByVal CalibrationPointsCrdSysId As Integer,
                                     ByVal Pts1Xpix As Integer,
                                     ByVal Pts1Ypix As Integer,
                                     ByVal Pts1Xcrd As String,
                                     ByVal Pts1Ycrd As String,
                                     ByVal Pts2Xpix As Integer,
                                     ByVal Pts2Ypix As Integer,
                                     ByVal Pts2Xcrd As String,
                                     ByVal Pts2Ycrd As String,
                                     ByRef outX1 As Double,
                                     ByRef outY1 As Double,
                                     ByRef outX2 As Double,
                                     ByRef outY2 As Double,
                                     ByRef outX3 As Double,
                                     ByRef outY3 As Double,
                                     ByRef outX4 As Double,
                                     ByRef outY4 As Double,
                                     ByRef outXc As Double,
                                     ByRef outYc As Double, ByRef ErrorMsg As String) As Boolean

        Dim CrdSysXPt1 As Double
        Dim CrdSysYPt1 As Double
        Dim CrdSysXPt2 As Double
        Dim CrdSysYPt2 As Double

        Dim MapProjDeltaX As Double
        Dim MapProjDeltaY As Double
        Dim DeltaX As Integer
        Dim DeltaY As Integer
        Dim LocationAngle As Double
        Dim ProjectionRotAngle As Double
        Dim Corr1X As Double
        Dim Corr1Y As Double
        Dim Corr2X As Double
        Dim Corr2Y As Double

        Dim RotCorr1X As Double
        Dim RotCorr1Y As Double
        Dim RotCorr2X As Double
        Dim RotCorr2Y As Double

        Dim DimXcrd As Double
        Dim DimYcrd As Double
        Dim DimDeltaXcrd As Double
        Dim DimDeltaYcrd As Double

        Dim P1Xpix As Double
        Dim P1Ypix As Double
        Dim P2Xpix As Double
        Dim P2Ypix As Double

        Dim P1Xcrd As Double
        Dim P1Ycrd As Double
        Dim P2Xcrd As Double
        Dim P2Ycrd As Double

        Dim TotalMapOffsetX As Double
        Dim TotalMapOffsetY As Double

        Dim OffsetMapTLX, OffsetMapTLY As Double
        Dim OffsetMapBLX, OffsetMapBLY As Double
        Dim OffsetMapBRX, OffsetMapBRY As Double
        Dim OffsetMapTRX, OffsetMapTRY As Double

        Dim TLRotX, TLRotY As Double
        Dim BLRotX, BLRotY As Double
        Dim BRRotX, BRRotY As Double
        Dim TRRotX, TRRotY As Double

        Dim CRotX, CRotY As Double

        Dim MainMapTLX, MainMapTLY As Double
        Dim MainMapBLX, MainMapBLY As Double
        Dim MainMapBRX, MainMapBRY As Double
        Dim MainMapTRX, MainMapTRY As Double

        Dim MainMapCX, MainMapCY As Double

        ' Two identical pixel points give no direction or scale, so the call stops with message
        ' 1260.
        If Pts1Xpix = Pts2Xpix And Pts1Ypix = Pts2Ypix Then

            ErrorMsg = GetLanguageValue(1260, "", "", "", "", "", "", "")

            Return False

        End If

        ' For ids 801–803 and 1001–1003 the whole coordinate is carried in the X string (Y is
        ' passed as empty at the conversion below), so only the X strings are compared. Other
        ' systems compare both parts.
        Select Case CalibrationPointsCrdSysId

            Case 801 To 803, 1001 To 1003

                If Pts1Xcrd = Pts2Xcrd Then

                    ErrorMsg = GetLanguageValue(1261, "", "", "", "", "", "", "")

                    Return False

                End If

            Case Else

                If Pts1Xcrd = Pts2Xcrd And Pts1Ycrd = Pts2Ycrd Then

                    ErrorMsg = GetLanguageValue(1261, "", "", "", "", "", "", "")

                    Return False

                End If
        End Select


        ' Pixel deltas are taken before the y-flip, so DeltaY grows downward on the image.
        DeltaX = Pts2Xpix - Pts1Xpix
        DeltaY = Pts2Ypix - Pts1Ypix

        Try
            ' Integer / Integer in VB yields a Double, so DeltaX = 0 gives ±Infinity (Atan gives
            ' ±90°) or, when both deltas are zero, NaN; neither throws. Atan rather than Atan2
            ' keeps the angle within -90° to 90°. Example: deltas 100, 100 give 45°.
            LocationAngle = System.Math.Atan(DeltaY / DeltaX) * 180 / PI
        Catch ex As Exception

            ErrorMsg = GetLanguageValue(1262, "", "", "", "", "", "", "")
            Return False

        End Try

        If Not CheckDouble(LocationAngle) Then

            ErrorMsg = GetLanguageValue(1262, "", "", "", "", "", "", "")
            Return False

        End If

        ' Each calibration coordinate is first brought into an intermediate system: 800 or 1000
        ' from a single string, or WGS84 from two strings. Other systems are parsed directly. The
        ' id is then updated so the projection step converts from that intermediate system.
        Select Case CalibrationPointsCrdSysId

            Case 801 To 803, 1001 To 1003

                Select Case CalibrationPointsCrdSysId

                    Case 801 To 803

                        WorldConverter.MathConvert(CalibrationPointsCrdSysId, 800, Pts1Xcrd, "", CrdSysXPt1, CrdSysYPt1)
                        WorldConverter.MathConvert(CalibrationPointsCrdSysId, 800, Pts2Xcrd, "", CrdSysXPt2, CrdSysYPt2)
                        CalibrationPointsCrdSysId = 800

                    Case Else

                        WorldConverter.MathConvert(CalibrationPointsCrdSysId, 1000, Pts1Xcrd, "", CrdSysXPt1, CrdSysYPt1)
                        WorldConverter.MathConvert(CalibrationPointsCrdSysId, 1000, Pts2Xcrd, "", CrdSysXPt2, CrdSysYPt2)
                        CalibrationPointsCrdSysId = 1000

                End Select

            Case 101, 102

                WorldConverter.MathConvert(CalibrationPointsCrdSysId, KoordinatniIndexi.WGS84, Pts1Xcrd, Pts1Ycrd, CrdSysXPt1, CrdSysYPt1)
                WorldConverter.MathConvert(CalibrationPointsCrdSysId, KoordinatniIndexi.WGS84, Pts2Xcrd, Pts2Ycrd, CrdSysXPt2, CrdSysYPt2)
                CalibrationPointsCrdSysId = KoordinatniIndexi.WGS84

            Case Else

                ' Val reads only culture-invariant number text, so the local DecimalSeparator is
                ' replaced with a fixed string first. Val stops at the first character it cannot
                ' read and returns 0 for non-numeric text.
                CrdSysXPt1 = Val(Pts1Xcrd.Replace(DecimalSeparator, X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-670180508 Xor -670181392)))
                CrdSysYPt1 = Val(Pts1Ycrd.Replace(DecimalSeparator, X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-1374233517 Xor -1374236473)))
                CrdSysXPt2 = Val(Pts2Xcrd.Replace(DecimalSeparator, X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT((-305571737 - -1645559732) Xor 1339987087)))
                CrdSysYPt2 = Val(Pts2Ycrd.Replace(DecimalSeparator, X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(1522908760 Xor 1522905804)))

        End Select

        ' Both points are converted into the map's own projection; every later distance is
        ' measured in these units.
        WorldConverter.MathConvert(CalibrationPointsCrdSysId, MapProjectionCrdSysId, CrdSysXPt1, CrdSysYPt1, P1Xcrd, P1Ycrd)
        WorldConverter.MathConvert(CalibrationPointsCrdSysId, MapProjectionCrdSysId, CrdSysXPt2, CrdSysYPt2, P2Xcrd, P2Ycrd)

        MapProjDeltaX = P2Xcrd - P1Xcrd
        MapProjDeltaY = P2Ycrd - P1Ycrd

        Try
            ' Uses the same Atan behaviour as the pixel angle: a zero X delta gives ±90°, and both
            ' deltas zero give NaN, which CheckDouble rejects.
            ProjectionRotAngle = System.Math.Atan(MapProjDeltaY / MapProjDeltaX) * 180 / PI
        Catch ex As Exception

            ErrorMsg = GetLanguageValue(1263, "", "", "", "", "", "", "")
            Return False

        End Try

        If Not CheckDouble(ProjectionRotAngle) Then

            ErrorMsg = GetLanguageValue(1263, "", "", "", "", "", "", "")
            Return False

        End If

        ' The image rotation combines the pixel angle and the projection angle, then is converted
        ' to radians. Example: 45° + (-10°) = 35°, about 0.611 rad.
        LocationAngle = LocationAngle + ProjectionRotAngle

        LocationAngle = LocationAngle * PI / 180

        If Not CheckDouble(LocationAngle) Then

            ErrorMsg = GetLanguageValue(1264, "", "", "", "", "", "", "")
            Return False

        End If

        ' Pixel y is flipped against the map height so it grows upward in the same sense as the
        ' rotation below.
        P1Xpix = Pts1Xpix
        P1Ypix = MapHeightPix - Pts1Ypix
        P2Xpix = Pts2Xpix
        P2Ypix = MapHeightPix - Pts2Ypix

        Try
            ' Standard 2D rotation about the origin: x' = x·cos − y·sin and y' = y·cos + x·sin. It
            ' is applied to both calibration pixels so they share a frame with the rotated
            ' corners.
            RotCorr1X = P1Xpix * System.Math.Cos(LocationAngle) - P1Ypix * System.Math.Sin(LocationAngle)
            RotCorr1Y = P1Ypix * System.Math.Cos(LocationAngle) + P1Xpix * System.Math.Sin(LocationAngle)
            RotCorr2X = P2Xpix * System.Math.Cos(LocationAngle) - P2Ypix * System.Math.Sin(LocationAngle)
            RotCorr2Y = P2Ypix * System.Math.Cos(LocationAngle) + P2Xpix * System.Math.Sin(LocationAngle)
        Catch ex As Exception

            ErrorMsg = GetLanguageValue(1264, "", "", "", "", "", "", "")
            Return False

        End Try

        ' In the flipped frame, (0,H) is image pixel (0,0) and (W,H) is pixel (W,0). (W,0) is the
        ' bottom-right pixel and (0,0) the bottom-left, whatever the variable names say.
        Corr1X = 0
        Corr1Y = MapHeightPix
        Corr2X = MapWidthPix
        Corr2Y = MapHeightPix

        Dim Corr3X As Double = MapWidthPix
        Dim Corr3Y As Double = 0

        Dim Corr4X As Double = 0
        Dim Corr4Y As Double = 0

        ' Division with / yields Double, so an odd size puts the centre on a half pixel, e.g.
        ' width 101 gives 50.5.
        Dim CorrCX As Double = MapWidthPix / 2
        Dim CorrCY As Double = MapHeightPix / 2

        Try
            TLRotX = Corr1X * System.Math.Cos(LocationAngle) - Corr1Y * System.Math.Sin(LocationAngle)
            TLRotY = Corr1Y * System.Math.Cos(LocationAngle) + Corr1X * System.Math.Sin(LocationAngle)
            BLRotX = Corr2X * System.Math.Cos(LocationAngle) - Corr2Y * System.Math.Sin(LocationAngle)
            BLRotY = Corr2Y * System.Math.Cos(LocationAngle) + Corr2X * System.Math.Sin(LocationAngle)

            BRRotX = Corr3X * System.Math.Cos(LocationAngle) - Corr3Y * System.Math.Sin(LocationAngle)
            BRRotY = Corr3Y * System.Math.Cos(LocationAngle) + Corr3X * System.Math.Sin(LocationAngle)
            TRRotX = Corr4X * System.Math.Cos(LocationAngle) - Corr4Y * System.Math.Sin(LocationAngle)
            TRRotY = Corr4Y * System.Math.Cos(LocationAngle) + Corr4X * System.Math.Sin(LocationAngle)

            CRotX = CorrCX * System.Math.Cos(LocationAngle) - CorrCY * System.Math.Sin(LocationAngle)
            CRotY = CorrCY * System.Math.Cos(LocationAngle) + CorrCX * System.Math.Sin(LocationAngle)

        Catch ex As Exception

            ErrorMsg = GetLanguageValue(1264, "", "", "", "", "", "", "")
            Return False

        End Try

        Try

            ' Scale is computed separately per axis as projected units per rotated pixel, e.g.
            ' |500| / 250 gives 2. The two calibration points must therefore differ in both
            ' rotated x and rotated y. Double division by zero yields Infinity or NaN instead of
            ' throwing, which the checks below catch.
            DimXcrd = Math.Abs(RotCorr1X - RotCorr2X)
            DimYcrd = Math.Abs(RotCorr1Y - RotCorr2Y)

            DimDeltaXcrd = System.Math.Abs(MapProjDeltaX) / DimXcrd
            DimDeltaYcrd = System.Math.Abs(MapProjDeltaY) / DimYcrd

        Catch ex As Exception

            ErrorMsg = GetLanguageValue(1265, "", "", "", "", "", "", "")
            Return False

        End Try

        If Not CheckDouble(DimXcrd) Then

            ErrorMsg = GetLanguageValue(1265, "", "", "", "", "", "", "")
            Return False

        End If

        If Not CheckDouble(DimYcrd) Then

            ErrorMsg = GetLanguageValue(1265, "", "", "", "", "", "", "")
            Return False

        End If

        ' A zero rotated span on an axis means that axis cannot be scaled, so the call stops with
        ' message 1265.
        If DimXcrd = 0 Then

            ErrorMsg = GetLanguageValue(1265, "", "", "", "", "", "", "")
            Return False

        End If

        If DimYcrd = 0 Then

            ErrorMsg = GetLanguageValue(1265, "", "", "", "", "", "", "")
            Return False

        End If

        If Not CheckDouble(DimDeltaXcrd) Then

            ErrorMsg = GetLanguageValue(1266, "", "", "", "", "", "", "")
            Return False

        End If

        If Not CheckDouble(DimDeltaYcrd) Then

            ErrorMsg = GetLanguageValue(1266, "", "", "", "", "", "", "")
            Return False

        End If

        ' A zero scale would collapse that axis onto point 1, so the call stops with message 1266.
        If DimDeltaXcrd = 0 Then

            ErrorMsg = GetLanguageValue(1266, "", "", "", "", "", "", "")
            Return False

        End If

        If DimDeltaYcrd = 0 Then

            ErrorMsg = GetLanguageValue(1266, "", "", "", "", "", "", "")
            Return False

        End If

        ' Each corner is placed relative to calibration point 1: its rotated pixel offset from
        ' point 1, times the axis scale, is added to point 1's projected coordinate. Example:
        ' offset (-100, 50) at scales (2, 2) gives (-200, 100). Scales are absolute values, so
        ' direction comes only from the pixel offset.
        TotalMapOffsetX = TLRotX - RotCorr1X
        TotalMapOffsetY = TLRotY - RotCorr1Y

        OffsetMapTLX = DimDeltaXcrd * TotalMapOffsetX
        OffsetMapTLY = DimDeltaYcrd * TotalMapOffsetY


        MainMapTLX = P1Xcrd + OffsetMapTLX
        MainMapTLY = P1Ycrd + OffsetMapTLY

        TotalMapOffsetX = BLRotX - RotCorr1X
        TotalMapOffsetY = BLRotY - RotCorr1Y

        OffsetMapBLX = DimDeltaXcrd * TotalMapOffsetX
        OffsetMapBLY = DimDeltaYcrd * TotalMapOffsetY


        MainMapBLX = P1Xcrd + OffsetMapBLX
        MainMapBLY = P1Ycrd + OffsetMapBLY

        TotalMapOffsetX = BRRotX - RotCorr1X
        TotalMapOffsetY = BRRotY - RotCorr1Y

        OffsetMapBRX = DimDeltaXcrd * TotalMapOffsetX
        OffsetMapBRY = DimDeltaYcrd * TotalMapOffsetY

        MainMapBRX = P1Xcrd + OffsetMapBRX
        MainMapBRY = P1Ycrd + OffsetMapBRY

        TotalMapOffsetX = TRRotX - RotCorr1X
        TotalMapOffsetY = TRRotY - RotCorr1Y

        OffsetMapTRX = DimDeltaXcrd * TotalMapOffsetX
        OffsetMapTRY = DimDeltaYcrd * TotalMapOffsetY


        MainMapTRX = P1Xcrd + OffsetMapTRX
        MainMapTRY = P1Ycrd + OffsetMapTRY


        ' The centre reuses the OffsetMapTR variables; the top-right result was already stored in
        ' MainMapTRX/Y, so it is not affected.
        TotalMapOffsetX = CRotX - RotCorr1X
        TotalMapOffsetY = CRotY - RotCorr1Y

        OffsetMapTRX = DimDeltaXcrd * TotalMapOffsetX
        OffsetMapTRY = DimDeltaYcrd * TotalMapOffsetY


        MainMapCX = P1Xcrd + OffsetMapTRX
        MainMapCY = P1Ycrd + OffsetMapTRY


        ' The outputs are written before the final check, so the caller's variables hold these
        ' values even when False is returned.
        outX1 = MainMapTLX
        outY1 = MainMapTLY
        outX2 = MainMapBLX
        outY2 = MainMapBLY
        outX3 = MainMapBRX
        outY3 = MainMapBRY
        outX4 = MainMapTRX
        outY4 = MainMapTRY

        outXc = MainMapCX
        outYc = MainMapCY

        ' Or evaluates every CheckDouble call. Any unusable coordinate fails the whole calibration
        ' with message 1266.
        If Not CheckDouble(outX1) Or Not CheckDouble(outY1) Or Not CheckDouble(outX2) Or Not CheckDouble(outY2) Or Not CheckDouble(outX3) Or Not CheckDouble(outY3) Or Not CheckDouble(outX4) Or Not CheckDouble(outY4) Or Not CheckDouble(outXc) Or Not CheckDouble(outYc) Then

            ErrorMsg = GetLanguageValue(1266, "", "", "", "", "", "", "")
            Return False

        End If

        ' ErrorMsg is set only on the failure paths and is left untouched on success.
        Return True

    End Function

End Class
