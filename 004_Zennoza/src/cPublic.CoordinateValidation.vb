' Two helpers on the shared cPublic class deal with coordinates typed by a user.
' CalculateLonLatFromDistBearing projects a destination point on a sphere from a start lon/lat in
' degrees, a bearing in degrees and a distance in meters, and returns it through ByRef outputs.
' ValidateCoordinates takes raw X/Y texts and a coordinate system id and normalizes them in place:
' upper case, hemisphere letters for some systems, the degree sign and the decimal separator. It
' then applies that system's range or format check and, on failure, fills ErrMsg with the field
' label plus a localized message. The caller gets the normalized iX/iY texts back, so it should
' read them after a True result.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System.Math
Imports DevComponents.DotNetBar
Imports System
Imports QuareRo

Partial Public Class cPublic

    'Creates lon,lat from original lon,lat, distance in meters and bearing (in degrees)
    Public Sub CalculateLonLatFromDistBearing(ByVal Xs As Double, ByVal Ys As Double, ByVal Bearing As Double,
                                              ByVal Dist As Double, ByRef Xe As Double, ByRef Ye As Double)
        ' Great-circle destination on a sphere. Bearing 0 moves north (Ye grows) and bearing 90
        ' moves east (Xe grows). Xe ends up in (-180, 180] and Ye in -90..90, and any non-finite
        ' result is reported as 0.
        Dim Lon0 As Double
        Dim Lat As Double
        Dim Lat0 As Double
        Dim Lon As Double
        Dim Tc As Double
        Dim D As Double

        ' Angles are worked in radians. Using 360 - Bearing negates the bearing, which flips the
        ' sign of the Atan2 longitude offset, so subtracting it below moves east for a bearing of
        ' 90.
        Lon0 = Xs * (Math.PI / 180.0)
        Lat0 = Ys * (Math.PI / 180.0)
        'convert bearing
        Tc = (360 - Bearing) * (Math.PI / 180.0)
        'convert distance from meters to nautical miles, then to radians (1 nautical mile is 1 arc minute)
        D = (Math.PI / (180 * 60)) * (Dist * 0.0005399568034557)
        'latitude
        Lat = Math.Asin(Math.Sin(Lat0) * Math.Cos(D) + Math.Cos(Lat0) * Math.Sin(D) * Math.Cos(Tc))
        'longitude
        Lon = Math.Atan2(Math.Sin(Tc) * Math.Sin(D) * Math.Cos(Lat0), Math.Cos(D) - Math.Sin(Lat0) * Math.Sin(Lat))
        ' IEEERemainder rounds the quotient to the nearest integer instead of flooring, so it
        ' returns a value in -π..π and Lon lands in -2π..0. Example: Xs=0, Ys=0, Bearing=90,
        ' Dist=1852 gives D≈π/10800 and an offset of -D. IEEERemainder(π+D, 2π) is D-π, so Lon
        ' becomes D-2π and Xe becomes about -359.983, which the wrap below turns into 0.0167 (one
        ' arc minute east).
        Lon = Math.IEEERemainder(Lon0 - Lon + Math.PI, 2 * Math.PI) - Math.PI
        'convert back to degrees
        Xe = Lon * 180.0 / Math.PI
        ' Ye needs no wrap because Asin already limits Lat to ±π/2. Only Xe can fall at or below
        ' -180 after the shift above.
        Ye = Lat * 180.0 / Math.PI
        'lon is limited to -180..180, if it is -180 or less it is wrapped around
        If Xe <= -180 Then Xe = 360 + Xe
        'catch infinity and NaN exceptions, set them to "0"
        If Double.IsInfinity(Xe) Then Xe = 0
        ' Non-finite inputs propagate to NaN; for example an infinite Dist makes Sin(D) NaN. Such
        ' results are forced to 0, so the caller cannot tell them from a genuine 0 coordinate.
        If Double.IsNaN(Xe) Then Xe = 0
        If Double.IsNegativeInfinity(Xe) Then Xe = 0
        If Double.IsPositiveInfinity(Xe) Then Xe = 0
        If Double.IsInfinity(Ye) Then Ye = 0
        If Double.IsNaN(Ye) Then Ye = 0
        If Double.IsNegativeInfinity(Ye) Then Ye = 0
        If Double.IsPositiveInfinity(Ye) Then Ye = 0
    End Sub

    'Validates given coordinates in the X and Y variables
    'by looking at it's coordinate system
    Public Function ValidateCoordinates(ByRef CrdSysId As Integer, ByRef iX As String, ByRef iY As String,
                                        ByVal LonText As String, ByVal LatText As String, ByRef ErrMsg As String) As Boolean
        ' Returns True when the texts fit the system given by CrdSysId and False otherwise, with
        ' ErrMsg set. Every failure exits at once, so only the first problem is reported. An id
        ' that matches none of the cases below passes after the empty-text check alone.
        Dim DegreeDMS As Double
        Dim MinuteDMS As Double
        Dim SecondDMS As Double
        Dim DegreeDDM As Double
        Dim MinuteDDM As Double


        ' Any unexpected exception is logged and turned into a False result, with ErrMsg set to
        ' the exception text.
        Try
            'check longitude
            If iX = "" Then
                ' An empty X fails for every system.
                ErrMsg = LonText & GetLanguageValue(234, "", "", "", "", "", "", "")
                ValidateCoordinates = False
                Exit Function
            Else
                'check latitude too
                Select Case CrdSysId
                    ' In these systems X carries the whole combined value and Y may be empty.
                    ' Their cases below also clear iY.
                    Case 801 To 803, 1001 To 1003
                    Case Else
                        If iY = "" Then
                            ErrMsg = LatText & GetLanguageValue(234, "", "", "", "", "", "", "")
                            ValidateCoordinates = False
                            Exit Function
                        End If
                End Select
            End If
            'make uppercase
            iX = iX.ToUpper
            ' Upper-casing first lets the hemisphere-letter checks and the MGRS zone comparison
            ' below match input typed in lower case.
            iY = iY.ToUpper
            'if system uses EWNS, convert to +-
            Select Case CrdSysId
                Case 801 To 803, 1001 To 1003
                    ' The EWNS conversion runs only for these ids, before the degree sign and
                    ' separator are replaced.
                    iX = ConvertEWNSToPlusMinus(iX)
                    iY = ConvertEWNSToPlusMinus(iY)
            End Select
            'replace degree symbols and decimal separators
            iX = iX.Replace(mCoord.cStrDMSDegree, " ")
            iY = iY.Replace(mCoord.cStrDMSDegree, " ")
            ' Val reads only a period as the decimal point, so the configured local separator is
            ' mapped to it before any parsing.
            iX = Replace(iX, DecimalSeparator, mCoord.cDecSepDot)
            iY = Replace(iY, DecimalSeparator, mCoord.cDecSepDot)
            'check against coordinatesystem
            Select Case CrdSysId
                Case KoordinatniIndexi.WGS84 'wgs84 decimal
                    ' Val parses the leading number and ignores what follows: "12.5abc" gives
                    ' 12.5, and text with no leading number gives 0, which is in range.
                    Dim xiX As Double = Val(iX)
                    Dim xiY As Double = Val(iY)
                    If xiX < -180 Or xiX > 180 Then
                        ErrMsg = LonText & GetLanguageValue(235, "", "", "", "", "", "", "")
                        ValidateCoordinates = False
                        Exit Function
                    End If
                    If xiY < -90 Or xiY > 90 Then
                        ErrMsg = LatText & GetLanguageValue(235, "", "", "", "", "", "", "")
                        ValidateCoordinates = False
                        Exit Function
                    End If
                    ' The values are written back in parsed form, so trailing text after the
                    ' number is dropped from what the caller receives.
                    iX = xiX.ToString
                    iY = xiY.ToString
                ' Only range checking happens here. iX and iY keep their sign or hemisphere letter
                ' and are not rewritten.
                Case 101 'wgs84 DMS
                    Dim iDMSX As String
                    Dim iDMSY As String
                    Dim DMSparts() As String
                    'remove 1st letter if charrector
                    iDMSX = iX
                    ' A leading hemisphere letter or sign is stripped, so "-45 30" is checked as
                    ' 45 degrees 30 minutes. The sign never counts against the range.
                    Select Case Left(iX, 1)
                        Case "N", "S", "E", "W", "-", "+"
                            iDMSX = Trim(Mid(iDMSX, 2))
                    End Select
                    'split DMS (original code)
                    DMSparts = iDMSX.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                    ' These four cases cover every length, so all three DMS variables are always
                    ' assigned. More than three parts use the first three and ignore the rest.
                    ' Input that is only a letter, such as "N", leaves no parts and is rejected.
                    Select Case DMSparts.Length
                        Case Is < 1
                            ErrMsg = LonText & GetLanguageValue(236, "", "", "", "", "", "", "")
                            ValidateCoordinates = False
                            Exit Function
                        Case 1
                            DegreeDMS = Val(DMSparts(0))
                            MinuteDMS = 0
                            SecondDMS = 0
                        Case 2
                            DegreeDMS = Val(DMSparts(0))
                            MinuteDMS = Val(DMSparts(1))
                            SecondDMS = 0
                        Case Is > 2
                            DegreeDMS = Val(DMSparts(0))
                            MinuteDMS = Val(DMSparts(1))
                            SecondDMS = Val(DMSparts(2))
                    End Select
                    ' Longitude degrees may reach 180.
                    If DegreeDMS > 180 Then
                        ErrMsg = LonText & GetLanguageValue(237, "", "", "", "", "", "", "")
                        ValidateCoordinates = False
                        Exit Function
                    End If
                    ' The test is > 60, so exactly 60 minutes or seconds is accepted.
                    If MinuteDMS > 60 Then
                        ErrMsg = LonText & GetLanguageValue(238, "", "", "", "", "", "", "")
                        ValidateCoordinates = False
                        Exit Function
                    End If
                    If SecondDMS > 60 Then
                        ErrMsg = LonText & GetLanguageValue(239, "", "", "", "", "", "", "")
                        ValidateCoordinates = False
                        Exit Function
                    End If
                    'remove 1st letter if charrector
                    iDMSY = iY
                    ' The latitude pass reuses the same variables. Each branch below reassigns
                    ' them, so nothing from the longitude pass leaks into these checks.
                    Select Case Left(iY, 1)
                        Case "N", "S", "E", "W", "-", "+"
                            iDMSY = Trim(Mid(iDMSY, 2))
                    End Select
                    'split DMS (original code)
                    DMSparts = iDMSY.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                    Select Case DMSparts.Length
                        Case Is < 1
                            ErrMsg = LatText & GetLanguageValue(236, "", "", "", "", "", "", "")
                            ValidateCoordinates = False
                            Exit Function
                        Case 1
                            DegreeDMS = Val(DMSparts(0))
                            MinuteDMS = 0
                            SecondDMS = 0
                        Case 2
                            DegreeDMS = Val(DMSparts(0))
                            MinuteDMS = Val(DMSparts(1))
                            SecondDMS = 0
                        Case Is > 2
                            DegreeDMS = Val(DMSparts(0))
                            MinuteDMS = Val(DMSparts(1))
                            SecondDMS = Val(DMSparts(2))
                    End Select
                    ' Latitude degrees are capped at 90, unlike the 180 allowed for longitude.
                    If DegreeDMS > 90 Then
                        ErrMsg = LatText & GetLanguageValue(237, "", "", "", "", "", "", "")
                        ValidateCoordinates = False
                        Exit Function
                    End If
                    If MinuteDMS > 60 Then
                        ErrMsg = LatText & GetLanguageValue(238, "", "", "", "", "", "", "")
                        ValidateCoordinates = False
                        Exit Function
                    End If
                    If SecondDMS > 60 Then
                        ErrMsg = LatText & GetLanguageValue(239, "", "", "", "", "", "", "")
                        ValidateCoordinates = False
                        Exit Function
                    End If
                ' Degrees and decimal minutes. The same stripping and checks as DMS apply, without
                ' seconds.
                Case 102 'wgs84 DDM
                    Dim iDDMX As String
                    Dim iDDMY As String
                    Dim DDMparts() As String
                    'remove 1st letter if charrector
                    iDDMX = iX
                    Select Case Left(iX, 1)
                        Case "N", "S", "E", "W", "-", "+"
                            iDDMX = Trim(Mid(iDDMX, 2))
                    End Select
                    'split DDM (original code)
                    DDMparts = iDDMX.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                    ' A third part, if present, is ignored, so "45 30 12" passes as 45 degrees 30
                    ' minutes.
                    Select Case DDMparts.Length
                        Case Is < 1
                            ErrMsg = LonText & GetLanguageValue(236, "", "", "", "", "", "", "")
                            ValidateCoordinates = False
                            Exit Function
                        Case 1
                            DegreeDDM = Val(DDMparts(0))
                            MinuteDDM = 0
                        Case 2
                            DegreeDDM = Val(DDMparts(0))
                            MinuteDDM = Val(DDMparts(1))
                        Case Is > 2
                            DegreeDDM = Val(DDMparts(0))
                            MinuteDDM = Val(DDMparts(1))
                    End Select
                    If DegreeDDM > 180 Then
                        ErrMsg = LonText & GetLanguageValue(237, "", "", "", "", "", "", "")
                        ValidateCoordinates = False
                        Exit Function
                    End If
                    If MinuteDDM > 60 Then
                        ErrMsg = LonText & GetLanguageValue(238, "", "", "", "", "", "", "")
                        ValidateCoordinates = False
                        Exit Function
                    End If
                    'remove 1st letter if charrector
                    iDDMY = iY
                    Select Case Left(iY, 1)
                        Case "N", "S", "E", "W", "-", "+"
                            iDDMY = Trim(Mid(iDDMY, 2))
                    End Select
                    'split DDM (original code)
                    DDMparts = iDDMY.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                    Select Case DDMparts.Length
                        Case Is < 1
                            ErrMsg = LatText & GetLanguageValue(236, "", "", "", "", "", "", "")
                            ValidateCoordinates = False
                            Exit Function
                        Case 1
                            DegreeDDM = Val(DDMparts(0))
                            MinuteDDM = 0
                        Case 2
                            DegreeDDM = Val(DDMparts(0))
                            MinuteDDM = Val(DDMparts(1))
                        Case Is > 2
                            DegreeDDM = Val(DDMparts(0))
                            MinuteDDM = Val(DDMparts(1))
                    End Select
                    If DegreeDDM > 90 Then
                        ErrMsg = LatText & GetLanguageValue(237, "", "", "", "", "", "", "")
                        ValidateCoordinates = False
                        Exit Function
                    End If
                    If MinuteDDM > 60 Then
                        ErrMsg = LatText & GetLanguageValue(238, "", "", "", "", "", "", "")
                        ValidateCoordinates = False
                        Exit Function
                    End If
                ' Only the split shape and easting/northing values are checked here. The grid
                ' letters are taken as typed without validation.
                Case 200 'MGRS
                    'MGRS is in the following style 37MEL0344285899 or 37M EL 0344 2858 99 or 37M EL 03442 28589
                    'it's semantic is so like:
                    '2-digit numeric zone ID /one letter band ID (so-called GZD) / 1 km square identified by 2 letters / numbers of easting / numbers of northing
                    Dim mgrsparts() As String = Nothing
                    Dim mgrszone As String = ""
                    Dim mgrsgrid As String = ""
                    Dim mgrseasting As String = ""
                    Dim mgrsnorthing As String = ""
                    'split the X-value into zone, grid and easting
                    mgrsparts = Split(iX, " ")
                    Select Case mgrsparts.Length
                        Case Is < 2 'at least 2 parts are needed, the zone can be omitted
                            ErrMsg = LonText & GetLanguageValue(236, "", "", "", "", "", "", "")
                            ValidateCoordinates = False
                            Exit Function
                        Case 2 'zone was omitted
                            ' With two parts the first is taken as the grid and the zone defaults
                            ' to 37M.
                            mgrszone = "37M"
                            mgrsgrid = mgrsparts(0)
                            mgrseasting = mgrsparts(1)
                        Case Else 'zone, grid and easting
                            mgrszone = mgrsparts(0)
                            mgrsgrid = mgrsparts(1)
                            mgrseasting = mgrsparts(2)
                            'check the zone
                            Select Case mgrszone
                                Case "", "37M"
                                    mgrszone = "37M"
                                Case "M", "N"
                                    mgrszone = "N"
                                Case Else
                                    ErrMsg = LonText & GetLanguageValue(236, "", "", "", "", "", "", "")
                                    ValidateCoordinates = False
                                    Exit Function
                            End Select
                    End Select
                    ' The easting must parse to at least 1, so "00000" or non-numeric text is
                    ' rejected.
                    If Val(mgrseasting) < 1 Then
                        ErrMsg = LonText & GetLanguageValue(236, "", "", "", "", "", "", "")
                        ValidateCoordinates = False
                        Exit Function
                    End If
                    'Y-value holds the northing only
                    mgrsparts = Split(iY, " ")
                    ' Y must be a single token; any space inside it gives more parts and fails.
                    Select Case mgrsparts.Length
                        Case 1
                            mgrsnorthing = mgrsparts(0)
                            If Val(mgrsnorthing) < 1 Then
                                ErrMsg = LatText & GetLanguageValue(236, "", "", "", "", "", "", "")
                                ValidateCoordinates = False
                                Exit Function
                            End If
                        Case Else
                            ErrMsg = LatText & GetLanguageValue(236, "", "", "", "", "", "", "")
                            ValidateCoordinates = False
                            Exit Function
                    End Select

                    'assemble the X-value as zone, grid and easting, the Y-value keeps the northing
                    iX = mgrszone & " " & mgrsgrid & " " & mgrseasting
                    iY = mgrsnorthing

                Case KoordinatniIndexi.SIRAD_Gauss_Kruger 'gk
                    ' Both axes must fall in fixed bands: X 5340000..5640000, Y 5010000..5310000,
                    ' bounds included. Non-numeric text parses to 0 and fails.
                    If Val(iX) < 5340000 Or Val(iX) > 5640000 Then
                        ErrMsg = LonText & GetLanguageValue(235, "", "", "", "", "", "", "")
                        ValidateCoordinates = False
                        Exit Function
                    End If
                    If Val(iY) < 5010000 Or Val(iY) > 5310000 Then
                        ErrMsg = LatText & GetLanguageValue(235, "", "", "", "", "", "", "")
                        ValidateCoordinates = False
                        Exit Function
                    End If
                Case 301 'gk31
                    ' X must be in 340000..640000 and Y in 10000..310000.
                    If Val(iX) < 340000 Or Val(iX) > 640000 Then
                        ErrMsg = LonText & GetLanguageValue(235, "", "", "", "", "", "", "")
                        ValidateCoordinates = False
                        Exit Function
                    End If
                    If Val(iY) < 10000 Or Val(iY) > 310000 Then
                        ErrMsg = LatText & GetLanguageValue(235, "", "", "", "", "", "", "")
                        ValidateCoordinates = False
                        Exit Function
                    End If
                Case 800 'utm31
                    ' The lower bound is 0, so text that parses to 0 (including non-numeric text)
                    ' passes here.
                    If Val(iX) < 0 Or Val(iX) > 700000 Then
                        ErrMsg = LonText & GetLanguageValue(235, "", "", "", "", "", "", "")
                        ValidateCoordinates = False
                        Exit Function
                    End If
                    If Val(iY) < 0 Or Val(iY) > 1300000 Then
                        ErrMsg = LatText & GetLanguageValue(235, "", "", "", "", "", "", "")
                        ValidateCoordinates = False
                        Exit Function
                    End If
                Case 801 'utm31 easting northing
                    Dim iEasting As String
                    iEasting = iX
                    iEasting = Trim(Replace(iX, " ", "", 1, -1, CompareMethod.Text))
                    ' Only the length after removing spaces is checked, not whether the characters
                    ' are digits. "123456 654321" passes with 12 characters.
                    If Len(iEasting) <> 6 + 6 Then
                        ErrMsg = LonText & GetLanguageValue(240, "", "", "", "", "", "", "")
                        ValidateCoordinates = False
                        Exit Function
                    End If
                    ' Y is cleared because this combined X form holds the whole coordinate.
                    iY = ""
                Case 802 'utm33 easting northing
                    Dim iEasting As String
                    iEasting = iX
                    iEasting = Trim(Replace(iX, " ", "", 1, -1, CompareMethod.Text))
                    If Len(iEasting) <> 5 + 5 Then
                        ErrMsg = LonText & GetLanguageValue(240, "", "", "", "", "", "", "")
                        ValidateCoordinates = False
                        Exit Function
                    End If
                    iY = ""
                Case 803 'utm35 easting northing
                    Dim iEasting As String
                    iEasting = iX
                    iEasting = Trim(Replace(iX, " ", "", 1, -1, CompareMethod.Text))
                    If Len(iEasting) <> 4 + 4 Then
                        ErrMsg = LonText & GetLanguageValue(240, "", "", "", "", "", "", "")
                        ValidateCoordinates = False
                        Exit Function
                    End If
                    iY = ""
                Case 1000 'sk42gk
                    ' As with 800, non-numeric text parses to 0 and passes.
                    If Val(iX) < 0 Or Val(iX) > 500000 Then
                        ErrMsg = LonText & GetLanguageValue(235, "", "", "", "", "", "", "")
                        ValidateCoordinates = False
                        Exit Function
                    End If
                    If Val(iY) < 0 Or Val(iY) > 500000 Then
                        ErrMsg = LatText & GetLanguageValue(235, "", "", "", "", "", "", "")
                        ValidateCoordinates = False
                        Exit Function
                    End If
                Case 1001 'sk42gk easting northing
                    Dim iEasting As String
                    iEasting = iX
                    iEasting = Trim(Replace(iX, " ", "", 1, -1, CompareMethod.Text))
                    ' Combined X must be 11 characters without spaces, for example "1234 567
                    ' 8901".
                    If Len(iEasting) <> 4 + 3 + 4 Then
                        ErrMsg = LonText & GetLanguageValue(240, "", "", "", "", "", "", "")
                        ValidateCoordinates = False
                        Exit Function
                    End If
                    iY = ""
                Case 1002 'sk42gk easting northing
                    Dim iEasting As String
                    iEasting = iX
                    iEasting = Trim(Replace(iX, " ", "", 1, -1, CompareMethod.Text))
                    ' Combined X must be 9 characters without spaces, for example "1234 56 789".
                    If Len(iEasting) <> 4 + 2 + 3 Then
                        ErrMsg = LonText & GetLanguageValue(240, "", "", "", "", "", "", "")
                        ValidateCoordinates = False
                        Exit Function
                    End If
                    iY = ""
                Case 1003 'sk42gk easting northing
                    Dim iEasting As String
                    iEasting = iX
                    iEasting = Trim(Replace(iX, " ", "", 1, -1, CompareMethod.Text))
                    ' Combined X must be 7 characters without spaces, for example "1 23 4567".
                    If Len(iEasting) <> 1 + 2 + 4 Then
                        ErrMsg = LonText & GetLanguageValue(240, "", "", "", "", "", "", "")
                        ValidateCoordinates = False
                        Exit Function
                    End If
                    iY = ""
            End Select

            'if we are still here, coordinate passed every check
            ValidateCoordinates = True
        Catch ex As Exception
            ' The partly normalized iX and iY are included in the log, so the entry shows the text
            ' after the replacements made before the failure.
            LogError(Script.ExceptionLinenumber, Script.ExceptionMethod, Reflection.MethodBase.GetCurrentMethod.Name, System.Reflection.Assembly.GetEntryAssembly.GetName.Name, 10, ex.Message, iX & "," & iY, False)
            ErrMsg = ex.Message
            ValidateCoordinates = False
        End Try
    End Function


    ''' <summary>The degree sign and the decimal point that the coordinate parsing above replaces.</summary>
    Private NotInheritable Class mCoord
        ''' <summary>
        ''' Replaced by a space, not removed, so the numbers on either side stay separate parts.
        ''' </summary>
        Public Const cStrDMSDegree As String = "°"
        ''' <summary>
        ''' The one decimal point Val understands; the local separator is mapped to it before
        ''' parsing.
        ''' </summary>
        Public Const cDecSepDot As String = "."
    End Class
End Class
