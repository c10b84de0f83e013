' Converts positions between WGS 84 longitude/latitude in degrees and other notations:
' degree-minute and degree-minute-second text, a custom Mercator-type grid built on GpsToolsNET, a
' hand-coded ellipsoid shift, UTM, numbered library grids, and two-letter and one-letter grid
' references. ToWGS84deg is the inbound entry point. It picks a parser by a numeric type code, and
' each parser either does the arithmetic itself or fills a GpsToolsNET Position and reads
' longitude and latitude back. The public WGS84deg_to…, Wgs84_to…, Deg_to… and …_to_OSGRx/OSIGRx
' methods go the other way. The class holds no fields, so calls share no state and may come in any
' order. Most methods report success as a Boolean and, on an exception, log through LogError and
' leave DefaultEmptyValue or the text "syntax error" in their outputs.
Option Strict Off

Imports System.Math
Imports GpsToolsNET

''' <summary>
''' Instances carry no data, so one object can be created once and reused for any number of
''' conversions.
''' </summary>
Public Class cMath

    Public Sub New()


    End Sub

    ''' <summary>
    ''' Converts one input position to WGS 84 degrees, choosing the parser by InType; the codes
    ''' listed below are the only values with a branch. InX and InY are Object so the numeric
    ''' branches can take either text or numbers through ConvertToDouble, while the text branches
    ''' call ToString on them. An InType with no Case leaves ret at its default False and does not
    ''' touch WgsX or WgsY, so callers must check the return value before reading the outputs.
    ''' </summary>
    Public Function ToWGS84deg(ByVal InType As Integer, ByVal InX As Object, ByVal InY As Object, _
                        ByRef WgsX As Double, ByRef WgsY As Double) As Boolean


        '******************
        '    0 Undefined
        '  100 WGS84 deg
        '  101; InX "DD MM SS" wgs @wgs; InY "DD MM SS" (15° 25' 13.15'") 
        '  102; InX "NNdd.dddd" wgs @wgs; InY "EEEdd.dddd" (1543.258) 
        '  103; InX "NNdd mm.mmmm" wgs @wgs; InY "EEEdd mm.mmmm" (1543 25.8138) 

        '  200; InX "ZZZ XXXXXN" utm @wgs; InY "ZZZ YYYYYY" STATED UTM NORTHING IS LOWER THAN 100000 WHICH IS ALWAYS NORTH (0-100000)
        '  201; InX "ZZZ XXXXXN" utm @custom value; InY "ZZZ YYYYYY" STATED UTM NORTHING IS LOWER THAN 100000 WHICH IS ALWAYS NORTH (0-100000)
        '  202; InX "ZZZ XXXXXN" utm @geo; InY "ZZZ YYYYYY" STATED UTM NORTHING IS LOWER THAN 100000 WHICH IS ALWAYS NORTH (0-100000)
        '  300; InX XXXXX.XX gk @wgs; InY YYYYYY.YY gk (290000.00 1655000.00) 
        '  301; InX XXX XXX.XX gk @wgs; InY YYYYYY.YY gk (-4710000.00 1655000.00) 
        '  302; InX XXXXXX.XX lafi @wgs; InY YYYYYY.YY lafi (-1090000.00 5330000.00) 
        '  800; InX XXXXXX.XX grid @wgs; InY YYYYYY.YY grid (-1090000.00 5330000.00)
        '  801; N/A OSGBGR to NG; InX "SS1234512345" osgbgr @OS
        '  802; N/A OSGBGR to NG8; InX "SS12345612345678" osgbgr @OS
        '  803; N/A OSGBGR to NG10; InX "SS123456712345678" osgbgr @OS
        ' 1000; InX XXXXXX.XX irene @wgs; InY YYYYYY.YY irene  (-1090000.00 5330000.00)
        ' 1001; InX "XXXXXY11111" irg @wgs; InY "YYYYYY11111" irg (-1090000.00 5330000.00) 
        ' 1002; InX "XXXXXXXY1111111" irg @wgs; InY "YYYYYYYY1111111" irg (-1090000.00 5330000.00) 
        ' 1003; InX "XXXXXXXXXXY11111111111" irg @wgs; InY "YYYYYYYYYY11111111111" irg (-1090000.00 5330000.00) 

        Dim ret As Boolean
        ' xGk and yGk hold the parsed pair for every numeric branch, not only the GK ones; osE/osN
        ' and irE/irN receive the easting and northing decoded from lettered references.
        Dim xGk As Double
        Dim yGk As Double
        Dim zAlt As Single
        Dim osE As Double
        Dim osN As Double
        Dim irE As Double
        Dim irN As Double

        Select Case InType
            Case 100
                ' Code 100 only converts the inputs to Double and takes them as degrees with no
                ' range check, so a longitude of 200 passes through unchanged.
                ret = ConvertToDouble(InX, InY, WgsX, WgsY)
            Case 101
                ' DMS_to_Deg signals failure only by returning DefaultEmptyValue, so success is
                ' judged afterwards by comparing both results with that value.
                WgsX = DMS_to_Deg(InX.ToString)
                WgsY = DMS_to_Deg(InY.ToString)
                If Not (WgsX = DefaultEmptyValue) And Not (WgsY = DefaultEmptyValue) Then
                    ret = True
                Else
                    ret = False
                End If
            Case 102, 103
                ' Codes 102 and 103 share one parser; it splits on spaces, so the two layouts are
                ' told apart only by how many tokens each text yields.
                ret = NMEA_to_DEG(InX.ToString, InY.ToString, WgsX, WgsY)
            Case 200
                ' Both texts go to UTM_to_WGS84deg whole; it expects hemisphere letter, zone and
                ' easting as space-separated tokens in InX and the northing alone in InY.
                ret = UTM_to_WGS84deg(InX.ToString, InY.ToString, WgsX, WgsY)
            Case 201
                ' AndAlso stops the chain when parsing fails, so the custom conversion never runs
                ' on empty values; in that case WgsX and WgsY keep whatever the caller passed in.
                ' The grid is fixed to the northern UTM grid with an empty zone string.
                ret = ConvertToDouble(InX, InY, xGk, yGk) AndAlso UTM_Custom_to_WGS84deg(Grid.UTM_North, "", xGk, yGk, WgsX, WgsY)
            Case 300
                ' The remaining branches follow one pattern: decode, convert, and on a decode
                ' failure set both outputs to DefaultEmptyValue and return False.
                If ConvertToDouble(InX, InY, xGk, yGk) Then
                    ret = GK5_to_WGS84deg(xGk, yGk, WgsX, WgsY)
                Else
                    WgsX = DefaultEmptyValue
                    WgsY = DefaultEmptyValue
                    ret = False
                End If
            Case 301
                If ConvertToDouble(InX, InY, xGk, yGk) Then
                    ' Both values are shifted by 5,000,000 before the same GK5 conversion as code
                    ' 300; the header's sample value -4,710,000.00 becomes 290,000.00, the sample
                    ' given for code 300.
                    xGk += 5000000.0#
                    yGk += 5000000.0#
                    ret = GK5_to_WGS84deg(xGk, yGk, WgsX, WgsY)
                Else
                    WgsX = DefaultEmptyValue
                    WgsY = DefaultEmptyValue
                    ret = False
                End If
            Case 302
                ' zAlt is an output here: LaFi2Wgs84 is given a fixed input height of 100 and
                ' writes the shifted height into zAlt, which this method does not return. xGk goes
                ' in as longitude and yGk as latitude.
                zAlt = 0
                If ConvertToDouble(InX, InY, xGk, yGk) Then
                    ret = LaFi2Wgs84(xGk, yGk, 100, WgsX, WgsY, zAlt)
                Else
                    WgsX = DefaultEmptyValue
                    WgsY = DefaultEmptyValue
                    ret = False
                End If
            Case 800
                If ConvertToDouble(InX, InY, xGk, yGk) Then
                    ' Codes 800 to 803 all end in library grid 3, and codes 1000 to 1003 in grid
                    ' 4; the lettered codes only add a step that turns the reference into a plain
                    ' easting and northing first.
                    ret = Grid_to_WGS84deg(3, xGk, yGk, WgsX, WgsY)
                Else
                    WgsX = DefaultEmptyValue
                    WgsY = DefaultEmptyValue
                    ret = False
                End If
            Case 801, 802, 803
                ' Only InX is read for lettered references and InY is ignored; the three codes
                ' share one decoder that works out the precision from the digit count.
                If OSGBGR_to_OSGBNG(InX.ToString, osE, osN) Then
                    ret = Grid_to_WGS84deg(3, osE, osN, WgsX, WgsY)
                Else
                    WgsX = DefaultEmptyValue
                    WgsY = DefaultEmptyValue
                    ret = False
                End If
            Case 1000
                If ConvertToDouble(InX, InY, xGk, yGk) Then
                    ret = Grid_to_WGS84deg(4, xGk, yGk, WgsX, WgsY)
                Else
                    WgsX = DefaultEmptyValue
                    WgsY = DefaultEmptyValue
                    ret = False
                End If
            Case 1001, 1002, 1003
                ' The decoder accepts 3, 4 or 5 figures per axis once spaces are removed; any
                ' other length returns False, and the outputs are then set to DefaultEmptyValue
                ' here.
                If OSIGR_to_OSIreNG(InX.ToString, irE, irN) Then
                    ret = Grid_to_WGS84deg(4, irE, irN, WgsX, WgsY)
                Else
                    WgsX = DefaultEmptyValue
                    WgsY = DefaultEmptyValue
                    ret = False
                End If
        End Select

        Return ret

    End Function

#Region "WGS-84 CONVERTION"

    ''' <summary>
    ''' Parses degree-and-decimal-minute text for both axes. A leading E/W on iX or N/S on iY sets
    ''' the sign and is removed; with no letter the value is taken as positive. For example "E
    ''' 15°43.258'" becomes tokens 15 and 43.258 and gives 15 + 43.258/60 = 15.720967. Any exception
    ''' is logged and both outputs become DefaultEmptyValue.
    ''' </summary>
    Private Function NMEA_to_DEG(ByVal iX As String, _
                        ByVal iY As String, _
                        ByRef oX As Double, _
                        ByRef oY As Double) As Boolean

        'convert NMEA to WGS
        Try
            Dim xFi As Integer
            Dim yLa As Integer
            Dim sX As String
            Dim sY As String
            sX = Trim(iX).ToUpper
            sY = Trim(iY).ToUpper

            Dim xA() As String
            Dim xD As Double
            Dim xM As Double

            'check E-W
            Dim actC As String = Left(iX, 1)

            Select Case actC
                Case "E", "e"
                    xFi = 1
                    sX = Trim(Mid(sX, 2))
                Case "W", "w"
                    xFi = -1
                    sX = Trim(Mid(sX, 2))
                Case Else
                    xFi = 1
            End Select

            'check N-S
            actC = Left(iY, 1)

            Select Case actC
                Case "N", "n"
                    yLa = 1
                    sY = Trim(Mid(sY, 2))
                Case "S", "s"
                    yLa = -1
                    sY = Trim(Mid(sY, 2))
                Case Else
                    yLa = 1
            End Select

            'clear up label
            sX = Replace(sX, Chr(176), " ", _
                        1, -1, CompareMethod.Text)
            ' The degree sign becomes the separator and the minute mark is dropped; doubled spaces
            ' are merged below, so degrees and minutes come first. A single number is read as decimal
            ' degrees.
            sX = Replace(sX, "°", " ", _
                        1, -1, CompareMethod.Text)
            sX = Replace(sX, "'", "", _
                        1, -1, CompareMethod.Text)

            sY = Replace(sY, Chr(176), " ", _
                       1, -1, CompareMethod.Text)
            sY = Replace(sY, "°", " ", _
                        1, -1, CompareMethod.Text)
            sY = Replace(sY, "'", "", _
                        1, -1, CompareMethod.Text)

            ' Runs of spaces are collapsed until none remain, so Split yields exactly one token
            ' per number; both strings share one loop, and replacing in an already clean string
            ' changes nothing.
            Do While sX.Contains("  ") Or sY.Contains("  ")
                sX = sX.Replace("  ", " ")
                sY = sY.Replace("  ", " ")
            Loop

            ' Only the first two tokens count, so a third token such as seconds is ignored. Val
            ' reads a leading number, stops at the first character it cannot use and accepts only
            ' a period as decimal point, which is why the DecimalSeparator value is swapped for a
            ' period first.
            xA = Split(sX, " ", -1, CompareMethod.Binary)

            Select Case xA.Length
                Case Is < 1
                    oX = 0R
                Case 1
                    xD = Val(xA(0).Replace(DecimalSeparator, "."))
                    xM = 0R
                Case Is > 1
                    xD = Val(xA(0).Replace(DecimalSeparator, "."))
                    xM = Val(xA(1).Replace(DecimalSeparator, "."))
            End Select

            ' xFi carries the sign, so the hemisphere applies to degrees and minutes together: W
            ' 15° 30' gives -(15 + 30/60) = -15.5.
            oX = xFi * (xD + (xM / 60R))

            ' The latitude text goes through the same token rules, with yLa as its sign.
            xA = Split(sY, " ", -1, CompareMethod.Binary)
            Select Case xA.Length
                Case Is < 1
                    oY = 0R
                Case 1
                    xD = Val(xA(0).Replace(DecimalSeparator, "."))
                    xM = 0R
                Case Is > 1
                    xD = Val(xA(0).Replace(DecimalSeparator, "."))
                    xM = Val(xA(1).Replace(DecimalSeparator, "."))
            End Select
            oY = yLa * (xD + (xM / 60R))

            Return True
        Catch ex As Exception
            LogError(Script.GetCurrentClassName, Script.GetCurrentMethodName, LogAdditionalInfo.Exception, ex.Message)
            oX = DefaultEmptyValue
            oY = DefaultEmptyValue
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Formats longitude iX and latitude iY as hemisphere letter, a space, whole degrees, degree
    ''' sign and minutes with four decimals. For iX = 15.5 and iY = 46.25 the results are "E
    ''' 015°30.0000'" and "N 46°15.0000'": longitude degrees are padded to three digits, latitude
    ''' degrees to two. A zero input takes the positive letter because Sign(0) is 0.
    ''' </summary>
    Public Function Deg_to_NMEA(ByVal iX As Double, ByVal iY As Double, _
                                ByRef oX As String, ByRef oY As String) As Boolean
        Try


            ' nS is the sign of the input, xM the whole degrees and xS the minutes, all taken from
            ' the absolute value so that only the letter carries the hemisphere. Minutes above
            ' 59.9999 reset to zero and add one degree before rounding to four places.
            Dim nS As Integer = Sign(iX)
            Dim xD As Double = Abs(iX)
            Dim xM As Double = Fix(xD)
            Dim xS As Double = (xD - xM) * 60.0#
            If xS > 59.9999 Then
                xS = 0
                xM = xM + 1
            End If
            xS = Math.Round(xS, 4)

            Dim fnA As String = CStr(xM)
            Dim fnB As String = PadZeros(fnA, 3, 2)
            ' The minutes are split at the decimal point so the whole part can be padded left to
            ' two digits and the fraction right to four: 12.5 becomes "12" and "5", then
            ' "12.5000". A whole number has no point and gets ".0000" appended.
            fnA = Replace(CStr(xS), DecimalSeparator, ".", 1, -1, CompareMethod.Text)
            Dim xP As Integer = InStr(1, fnA, ".", CompareMethod.Text)
            If xP > 0 Then
                Dim xA As String = Mid(fnA, 1, xP - 1)
                Dim xB As String = Mid(fnA, xP + 1)
                xA = PadZeros(xA, 2, 2)
                xB = PadZeros(xB, 4, 1)
                fnA = xA & "." & xB
            Else
                fnA = PadZeros(fnA, 2, 2) & ".0000"
            End If
            Dim xnS As String
            If nS < 0 Then
                xnS = "W"
            Else
                xnS = "E"
            End If
            ' Chr(176) is the degree sign; NMEA_to_DEG reads this layout back, so "E 015°30.0000'"
            ' returns 15 + 30/60 = 15.5.
            oX = xnS & " " & fnB & Chr(176) & fnA & "'"

            nS = Sign(iY)
            xD = Abs(iY)
            xM = Fix(xD)
            xS = (xD - xM) * 60.0#
            If xS > 59.9999 Then
                xS = 0
                xM = xM + 1
            End If
            xS = Math.Round(xS, 4)

            fnA = CStr(xM)
            fnB = PadZeros(fnA, 2, 2)
            fnA = Replace(CStr(xS), ",", ".", 1, -1, CompareMethod.Text)
            xP = InStr(1, fnA, ".", CompareMethod.Text)
            If xP > 0 Then
                Dim xA As String = Mid(fnA, 1, xP - 1)
                Dim xB As String = Mid(fnA, xP + 1)
                xA = PadZeros(xA, 2, 2)
                xB = PadZeros(xB, 4, 1)
                fnA = xA & "." & xB
            Else
                fnA = PadZeros(fnA, 2, 2) & ".0000"
            End If
            If nS < 0 Then
                xnS = "S"
            Else
                xnS = "N"
            End If
            oY = xnS & " " & fnB & Chr(176) & fnA & "'"

            Return True
        Catch ex As Exception
            LogError(Script.GetCurrentClassName, Script.GetCurrentMethodName, LogAdditionalInfo.Exception, ex.Message)
            ' On failure both outputs hold the marker text "syntax error" rather than a
            ' coordinate.
            oX = "syntax error"
            oY = "syntax error"
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Parses one degree-minute-second text into signed decimal degrees. Degree signs, double
    ''' quotes and apostrophes all become spaces, and up to three tokens are read as degrees,
    ''' minutes and seconds; extra tokens are ignored. For "N 46° 3' 15.5"" the tokens are 46, 3 and
    ''' 15.5, giving (15.5/60 + 3)/60 + 46 = 46.054306. It returns DefaultEmptyValue on an
    ''' exception, which ToWGS84deg checks for.
    ''' </summary>
    Private Function DMS_to_Deg(ByVal InDMS As String) As Double
        Try
            Dim nS As Integer = 1
            Dim fi As String = Trim(InDMS).ToUpper
            'clear up label
            fi = Replace(fi, Chr(176), " ", _
                                    1, -1, CompareMethod.Text)
            fi = Replace(fi, "°", " ", _
                                    1, -1, CompareMethod.Text)
            fi = Replace(fi, Chr(34), " ", _
                        1, -1, CompareMethod.Text)
            fi = Replace(fi, Chr(34), " ", _
                        1, -1, CompareMethod.Text)
            fi = Replace(fi, "'", " ", _
                        1, -1, CompareMethod.Text)
            fi = Replace(fi, ChrW(39), " ", _
                        1, -1, CompareMethod.Binary)

            'check N-S-W-E
            Dim actC As String = Left(fi, 1)
            ' The text was upper-cased first, so lowercase letters are already caught by the
            ' uppercase labels. Any other first character leaves the sign positive and the text
            ' untouched, so unsigned input such as "46 3 15.5" works.
            Select Case actC
                Case "N", "n", "E"
                    nS = 1
                    'clean up
                    fi = Trim(Mid(fi, 2))
                Case "S", "s", "W"
                    nS = -1
                    'clean up
                    fi = Trim(Mid(fi, 2))

            End Select


            ' Collapsing double spaces leaves single separators, so Split gives one token per
            ' number; the Trim after it drops a space left behind by a trailing mark such as the
            ' closing quote.
            Do While fi.Contains("  ")
                fi = fi.Replace("  ", " ")
            Loop
            fi = Trim(fi)

            Dim xA() As String = Split(fi, " ", -1, CompareMethod.Binary)
            Dim xD As Double
            Dim xM As Double
            Dim xS As Double
            Select Case xA.Length
                Case Is < 1
                    fi = 0R
                    Return fi
                Case 1
                    xD = Val(xA(0).Replace(DecimalSeparator, "."))
                    xM = 0R
                    xS = 0R
                Case 2
                    xD = Val(xA(0).Replace(DecimalSeparator, "."))
                    xM = Val(xA(1).Replace(DecimalSeparator, "."))
                    xS = 0R
                Case Is > 2
                    xD = Val(xA(0).Replace(DecimalSeparator, "."))
                    xM = Val(xA(1).Replace(DecimalSeparator, "."))
                    xS = Val(xA(2).Replace(DecimalSeparator, "."))
            End Select

            ' Seconds become minutes before minutes become degrees, and the sign multiplies the
            ' whole sum, so S 46 3 15.5 gives -46.054306.
            Return nS * (((xS / 60) + xM) / 60 + xD)

        Catch ex As Exception
            LogError(Script.GetCurrentClassName, Script.GetCurrentMethodName, LogAdditionalInfo.Exception, ex.Message)
            Return DefaultEmptyValue
        End Try

    End Function

    ''' <summary>
    ''' Formats a longitude/latitude pair as DMS text and reports False when either text is the
    ''' "syntax error" marker or empty; both outputs are written before the checks, so they are
    ''' filled even on failure.
    ''' </summary>
    Public Function Deg_To_DMS_LonLat(iX As Double, iY As Double, ByRef oX As String, ByRef oY As String) As Boolean
        oX = Deg_to_DMS(iX, True)
        oY = Deg_to_DMS(iY, False)
        Dim ret = True
        If oX = "syntax error" Or oX = "" Then ret = False
        If oY = "syntax error" Or oY = "" Then ret = False
        Return ret
    End Function


    ''' <summary>
    ''' Formats one angle as hemisphere letter, two-digit degrees, degree sign, two-digit whole
    ''' minutes, apostrophe, seconds with two decimals and a double quote; Easting picks E/W instead
    ''' of N/S. For 46.0543056 the minutes are 3.258336 and the seconds 0.258336 × 60 = 15.50,
    ''' giving "N46°03'15.50"", which DMS_to_Deg reads back as 46.054306.
    ''' </summary>
    Private Function Deg_to_DMS(ByVal iDeg As Double, Easting As Boolean) As String
        Try
            Dim nS As Integer = Sign(iDeg)
            Dim xD As Double = Abs(iDeg)
            Dim xM As Double = Fix(xD)

            ' OS holds the minutes with their fraction, f that fraction alone, and OS2 the seconds
            ' made from it.
            Dim OS As Double = (xD - xM) * 60
            Dim f As Double = OS - Fix(OS)
            Dim OS2 As Double = f * 60


            ' Minutes are cut to whole numbers before the carries, because their fraction has
            ' already been turned into seconds.
            OS = Int(OS)
            OS2 = Round(OS2, 2)

            ' Seconds are carried before minutes so that a carry into the minutes can itself roll
            ' over. For example, 15.9999999 gives 59.99964 s, which pushes minutes to 60 and
            ' then degrees to 16, written 16°00'0.00".
            If OS2 > 59.9999 Then
                OS2 = 0
                OS += 1
            End If

            If OS > 59.9999 Then
                OS = 0
                xM += 1
            End If


            Dim fn1 As String = CStr(xM)
            Dim fnA As String = PadZeros(fn1, 2, 2)
            fn1 = CStr(OS)
            Dim fnC As String = PadZeros(fn1, 2, 2)
            ' ToString("F2") prints exactly two decimals with the current culture's decimal
            ' symbol; degrees and minutes are padded to two digits by PadZeros, and degrees above
            ' 99 keep all their digits.
            Dim fnB As String = OS2.ToString("F2")

            If nS < 0 Then
                If Easting Then
                    Return "W" & fnA & "°" & fnC & "'" & fnB & Chr(34)
                Else
                    Return "S" & fnA & "°" & fnC & "'" & fnB & Chr(34)
                End If
            Else
                If Easting Then
                    Return "E" & fnA & "°" & fnC & "'" & fnB & Chr(34)
                Else
                    Return "N" & fnA & "°" & fnC & "'" & fnB & Chr(34)
                End If
            End If
        Catch ex As Exception
            LogError(Script.GetCurrentClassName, Script.GetCurrentMethodName, LogAdditionalInfo.Exception, ex.Message)
            Return "syntax error"
        End Try

    End Function

#End Region
#Region "WGS-GK5"
    ''' <summary>
    ''' Converts a GK5 easting and northing to WGS 84 longitude and latitude through a GpsToolsNET
    ''' CustomGrid. The datum carries an ellipsoid (semi-major axis and E2) and seven shift,
    ''' rotation and scale values; the grid uses the library's Mercator algorithm with false easting
    ''' 5,500,000, origin longitude 15 and scale 0.9999. Wgs84_to_GK5 builds an identical datum and
    ''' grid, so any change to these values must be made in both methods to keep the two directions
    ''' matching. Here Grid is set last, after CustomGrid, Easting and Northing.
    ''' </summary>
    Private Function GK5_to_WGS84deg(ByVal iX As Double, ByVal iY As Double, _
                            ByRef oX As Double, ByRef oY As Double) As Boolean
        'convert GK5 to WGS
        Try


            Dim myDatum As CustomDatum = New CustomDatum
            myDatum.SemiMajorAxis = 6377397.155
            myDatum.E2 = 0.006674372
            myDatum.DeltaX = 426.9
            myDatum.DeltaY = 142.6
            myDatum.DeltaZ = 460.1
            myDatum.RotX = 4.91
            myDatum.RotY = 4.49
            myDatum.RotZ = -12.42
            myDatum.ScaleFactor = 0.0000171

            Dim myGrid As CustomGrid = New CustomGrid
            myGrid.Algorithm = Algorithm.Mercator
            myGrid.CustomDatum = myDatum
            myGrid.FalseEasting = 5500000.0#
            myGrid.FalseNorthing = 0
            myGrid.LongitudeOfOrigin = 15.0#
            myGrid.ScaleFactor = 0.9999

            Dim myPos As Position = New Position

            myPos.CustomGrid = myGrid
            myPos.Easting = iX
            myPos.Northing = iY

            myPos.Grid = Grid.UTM_North
            oX = myPos.Longitude
            oY = myPos.Latitude

            Return True
        Catch ex As Exception
            LogError(Script.GetCurrentClassName, Script.GetCurrentMethodName, LogAdditionalInfo.Exception, ex.Message)
            oX = DefaultEmptyValue
            oY = DefaultEmptyValue
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Inverse of GK5_to_WGS84deg: FI1 is the latitude and LA1 the longitude in degrees, and the
    ''' results are easting and northing on the same custom grid. Here Grid is set first and
    ''' CustomGrid last, the reverse of the other direction. On an exception both outputs become
    ''' DefaultEmptyValue.
    ''' </summary>
    Public Function Wgs84_to_GK5(ByVal FI1 As Double, ByVal LA1 As Double, _
                                 ByRef GkX As Double, ByRef GkY As Double, _
                                 Optional ByVal Zwgs As Single = 100, _
                                 Optional ByRef zGk As Single = 100) As Boolean
        'convert WGS to GK5
        Try


            Dim myDatum As CustomDatum = New CustomDatum
            myDatum.SemiMajorAxis = 6377397.155
            myDatum.E2 = 0.006674372
            myDatum.DeltaX = 426.9
            myDatum.DeltaY = 142.6
            myDatum.DeltaZ = 460.1
            myDatum.RotX = 4.91
            myDatum.RotY = 4.49
            myDatum.RotZ = -12.42
            myDatum.ScaleFactor = 0.0000171

            Dim myGrid As CustomGrid = New CustomGrid
            myGrid.Algorithm = Algorithm.Mercator
            myGrid.CustomDatum = myDatum
            myGrid.FalseEasting = 5500000.0#
            myGrid.FalseNorthing = 0
            myGrid.LongitudeOfOrigin = 15.0#
            myGrid.ScaleFactor = 0.9999

            Dim myPos As Position = New Position
            myPos.Grid = Grid.UTM_North
            myPos.Longitude = LA1
            myPos.Latitude = FI1
            myPos.CustomGrid = myGrid

            GkX = myPos.Easting
            GkY = myPos.Northing
            Return True
        Catch ex As Exception
            LogError(Script.GetCurrentClassName, Script.GetCurrentMethodName, LogAdditionalInfo.Exception, ex.Message)
            GkX = DefaultEmptyValue
            GkY = DefaultEmptyValue
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Shifts a WGS 84 position to another ellipsoid by hand: the point becomes earth-centred X, Y,
    ''' Z on the wa/wb ellipsoid, is moved by fixed offsets, and is turned back into latitude,
    ''' longitude and height on the fa/fb ellipsoid with a one-step Bowring formula. Inputs are in
    ''' degrees and metres; LaxOUT and FiixOUT come back in degrees and zgk in metres. The offsets
    ''' are the negatives of those in LaFi2Wgs84. There is no error trap, so an exception reaches
    ''' the caller.
    ''' </summary>
    Public Sub WGS84_to_LaFi(ByRef LA1 As Double, ByRef FI1 As Double, ByRef Zwgs As Single, ByRef LaxOUT As Double, ByRef FiixOUT As Double, ByRef zgk As Single)
        'primary output in degrees
        Dim myFi As Double
        Dim myLa As Double
        Dim bw As Double
        'Bessel 1841 axes
        Dim fa As Double
        Dim fb As Double
        'WGS 84 axes
        Dim wa As Double
        Dim wb As Double
        Dim X6 As Double
        Dim Y6 As Double
        Dim Z6 As Double
        'variables
        Dim e2 As Double
        Dim ep As Double
        Dim N As Double
        Dim X As Double
        Dim Y As Double
        Dim Z As Double
        Dim Z1N As Double
        Dim fi0 As Double
        Dim outFi As Double
        Dim outLa As Double

        'CONVERT Latitude/Longitude to Rad
        myLa = LA1 * 3.14159265358979 / 180
        myFi = FI1 * 3.14159265358979 / 180
        bw = Zwgs

        'Constants
        fa = 6377397.155
        fb = 6356078.963
        wa = 6378137
        wb = 6356752.314
        X6 = 1.00503730604008
        Y6 = 0.00504784922649075
        Z6 = 0.0000105637784299246

        ' e2 first holds the squared eccentricity of the wa/wb ellipsoid for the forward step; it
        ' is reassigned to the fa/fb value before the inverse step, and the later N must use that
        ' second value, so the order of these assignments matters.
        e2 = (wa ^ 2 - wb ^ 2) / wa ^ 2 'eccentricity squared
        N = wa / Sqrt(1 - e2 * Sin(myFi) ^ 2)
        ' b²/a² · N equals (1 − e2) · N, the usual form of the polar coordinate for a point at
        ' height bw above the ellipsoid.
        Z = (wb ^ 2 / wa ^ 2 * N + Zwgs) * Sin(myFi)
        X = (N + bw) * Cos(myFi) * Cos(myLa)
        Y = (N + bw) * Cos(myFi) * Sin(myLa)
        X -= 667.9
        Y += 204.8
        Z -= 472.2
        Z1N = Sqrt(X ^ 2 + Y ^ 2)
        ' fi0 is the parametric latitude used as the single Bowring estimate; the next line turns
        ' it into geodetic latitude without iterating.
        fi0 = Atan(Z * fa / (Z1N * fb))
        e2 = (fa ^ 2 - fb ^ 2) / fa ^ 2
        ep = (fa ^ 2 - fb ^ 2) / fb ^ 2 '2nd eccentricity squared
        myFi = Atan((Z + ep * fb * Sin(fi0) ^ 3) / (Z1N - e2 * fa * Cos(fi0) ^ 3))
        outFi = myFi * 180 / 3.14159265358979
        ' Atan(Y / X) returns angles between -90 and 90 degrees and does not look at the sign of
        ' X, so the longitude comes out in that range.
        myLa = Atan(Y / X)
        outLa = myLa * 180 / 3.14159265358979
        N = fa / Sqrt(1 - e2 * Sin(myFi) ^ 2)
        ' The height is the distance from the rotation axis divided by cos(latitude), minus the
        ' prime-vertical radius on the target ellipsoid.
        bw = Z1N / Cos(myFi) - N

        zgk = bw
        LaxOUT = outLa
        FiixOUT = outFi

    End Sub

    ''' <summary>
    ''' Converts a GK easting and northing straight to longitude and latitude in degrees with a
    ''' closed series instead of the library. The false easting 5,500,000 and the scale 0.9999 are
    ''' removed first, a footpoint latitude fi1 comes from the northing, and longitude is measured
    ''' from a central meridian of 15 degrees. With GkX = 5,500,000 the reduced easting is zero, so
    ''' the hyperbolic term is zero, LaX is exactly 15 and FiY equals the footpoint latitude.
    ''' </summary>
    Private Function GK2LaFi(ByVal GkX As Double, ByVal GkY As Double, _
                            ByRef LaX As Double, ByRef FiY As Double) As Boolean
        Try
            Dim B1 As Double = 6366742.52045
            Dim B2 As Double = 6398786.84764
            Dim dX As Double = 5500000.0#
            Const a As Double = 0.00500787553
            Const eksponc As Double = 0.0067192186624
            Const A1 As Double = 0.005829637
            Const A2 As Double = 0.0080915

            Dim yka As Double = 0.9999
            ' x124 is the northing and x123 the easting, each divided by the scale factor; GkX is
            ' the easting here, with the false easting subtracted.
            Dim x124 As Double = GkY / yka
            Dim x123 As Double = (GkX - dX) / yka
            Dim yka1 As Double = x124 / B1
            Dim yka13 As Double = cos(yka1)
            yka13 = yka13 * yka13
            Dim fi0 As Double = 1 + (1 + A2 * yka13) * A1 * yka13
            Dim fi1 As Double = yka1 + (a / 2) * Sin(2 * yka1) * fi0
            yka13 = cos(fi1)
            Dim ep As Double = Sqrt(1 + eksponc * yka13 * yka13)
            fi0 = x123 / B2
            ' (Exp(t) − Exp(−t)) / 2 is sinh(t), so this is atan(ep · sinh(t) / cos(fi1)), the
            ' angle from the central meridian in radians.
            yka1 = atan(ep * (Exp(fi0) - Exp(-fi0)) / (yka13) / 2)
            yka13 = 15 + 180 * yka1 / PI
            LaX = yka13
            yka13 = atan(tan(fi1) * Cos(ep * yka1))
            Dim fi As Double = 180 * yka13 / PI
            FiY = fi
            Return True
        Catch ex As Exception
            LogError(Script.GetCurrentClassName, Script.GetCurrentMethodName, LogAdditionalInfo.Exception, ex.Message)
            LaX = DefaultEmptyValue
            FiY = DefaultEmptyValue
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Turns longitude xLa and latitude yFi in degrees on the a/b ellipsoid, with height LaFiAlt,
    ''' into WGS 84 longitude, latitude and height: geodetic to earth-centred X, Y, Z on a/b, the
    ''' fixed offsets, then a one-step Bowring conversion on A_etr89/B_etr89. ToWGS84deg calls it
    ''' for code 302 with a height of 100. On an exception all three outputs become
    ''' DefaultEmptyValue.
    ''' </summary>
    Private Function LaFi2Wgs84(ByVal xLa As Double, ByVal yFi As Double, ByVal LaFiAlt As Single, _
                            ByRef LonDeg As Double, ByRef LatDeg As Double, ByRef WgsAlt As Single) As Boolean
        'primary output in degrees
        Try
            Dim myHW As Double
            Dim a As Double = 6377397.155 'Bessel1841
            Dim b As Double = 6356078.963 'Bessel1841

            ' WGS 84 semi-major axis in meters
            Const A_etr89 As Double = 6378137
            ' WGS 84 semi-minor axis in meters
            Const B_etr89 As Double = 6356752.314
            Dim X6 As Double
            Dim Y6 As Double
            Dim Z6 As Double
            X6 = 1.00503730604008
            Y6 = 0.00504784922649075
            Z6 = 0.0000105637784299246

            Dim X, Y, Z, X1, Y1, Z1, Z1N As Double
            Dim e2 As Double
            Dim E6 As Double
            Dim Bold As Double
            Dim Fi As Double
            Dim Fi0 As Double
            Dim hold As Double
            Dim N As Double
            Dim out_Fi, out_La As Double

            myHW = LaFiAlt
            Bold = xLa
            Fi = yFi
            Bold = Bold * PI / 180
            Fi = Fi * PI / 180

            e2 = (A_etr89 ^ 2 - B_etr89 ^ 2) / A_etr89 ^ 2          'eccentricity of reference ellipsoid, squared
            E6 = (A_etr89 ^ 2 - B_etr89 ^ 2) / B_etr89 ^ 2          '2nd eccentricity of reference ellipsoid, squared
            ' The source ellipsoid's eccentricity is written out from a and b here instead of
            ' being stored, because e2 in this method already holds the target value needed after
            ' the shift.
            N = a / Sqrt(1 - (a ^ 2 - b ^ 2) / a ^ 2 * Sin(Fi) ^ 2)
            X = (N + myHW) * Cos(Fi) * Cos(Bold)
            Y = (N + myHW) * Cos(Fi) * Sin(Bold)
            Z = (b ^ 2 / a ^ 2 * N + myHW) * Sin(Fi)

            ' These offsets are the negatives of those in WGS84_to_LaFi, so the two methods apply
            ' opposite shifts.
            X1 = X + 667.9
            Y1 = Y - 204.8
            Z1 = Z + 472.2
            Z1N = Sqrt(X1 ^ 2 + Y1 ^ 2)

            Fi0 = Atan(Z1 * A_etr89 / (Z1N * B_etr89))
            Fi = Atan((Z1 + E6 * B_etr89 * Sin(Fi0) ^ 3) / (Z1N - e2 * A_etr89 * Cos(Fi0) ^ 3))

            out_Fi = Fi * 180 / PI
            ' As in WGS84_to_LaFi, Atan(Y1 / X1) gives a longitude in the -90 to 90 degree range.
            Bold = Atan(Y1 / X1)
            out_La = Bold * 180 / PI

            N = A_etr89 / Sqrt(1 - e2 * Sin(Fi) ^ 2)
            hold = Z1N / Cos(Fi) - N
            LonDeg = out_La
            LatDeg = out_Fi
            ' The height is narrowed from Double to Single on assignment.
            WgsAlt = hold

            Return True
        Catch ex As Exception
            LogError(Script.GetCurrentClassName, Script.GetCurrentMethodName, LogAdditionalInfo.Exception, ex.Message)
            LonDeg = DefaultEmptyValue
            LatDeg = DefaultEmptyValue
            WgsAlt = DefaultEmptyValue
            Return False
        End Try

    End Function


#End Region
#Region "WGS-UTM"
    ''' <summary>
    ''' Projects WGS 84 longitude InX and latitude InY to UTM. The hemisphere comes from the
    ''' latitude sign: latitude 0 counts as north, any negative latitude as south. Easting, northing
    ''' and zone text are read back from the Position after Datum, Longitude, Latitude and Grid are
    ''' set; on an exception the zone holds "syntax error".
    ''' </summary>
    Public Function WGS84deg_to_UTM(ByVal InX As Double, _
                                    ByVal InY As Double, _
                                    ByRef OutX As Double, ByRef OutY As Double, ByRef OutZone As String _
                                    ) As Boolean

        '*************************** WGS-UTM ************************************************
        Try
            Dim SN As String = "N"
            If InY < 0 Then SN = "S"

            Dim myPos As New Position
            myPos.Datum = Datum.WGS84

            myPos.Longitude = InX
            myPos.Latitude = InY
            If SN = "N" Then
                myPos.Grid = Grid.UTM_North
            Else
                myPos.Grid = Grid.UTM_South
            End If


            OutX = myPos.Easting
            OutY = myPos.Northing
            OutZone = myPos.Zone
            Return True
        Catch ex As Exception

            LogError(Script.GetCurrentClassName, Script.GetCurrentMethodName, LogAdditionalInfo.Exception, ex.Message)
            OutX = DefaultEmptyValue
            OutY = DefaultEmptyValue
            OutZone = "syntax error"
            Return False

        End Try
        '******************************************************************************

    End Function

    ''' <summary>
    ''' Reads UTM text: InX must split on single spaces into at least three tokens (hemisphere
    ''' letter, zone, easting), and InY into exactly one token, the northing. For InX "N 33 500000"
    ''' and InY "5100000" the Position gets the northern grid, zone "33", easting 500,000 and
    ''' northing 5,100,000. Tokens past the third are ignored. Any layout that does not match
    ''' returns False with DefaultEmptyValue in both outputs.
    ''' </summary>
    Private Function UTM_to_WGS84deg(ByVal InX As String, _
                                    ByVal InY As String, _
                                    ByRef OutX As Double, ByRef OutY As Double _
                                    ) As Boolean

        '*************************** UTM = WGS ************************************************
        Try
            Dim xZ As String
            Dim xB As String
            Dim xU As Double
            Dim xV As Double
            Dim xA() As String = Split(InX, " ", -1, CompareMethod.Binary)
            Dim nArr As Integer = xA.Length
            If nArr < 3 Then

                OutX = DefaultEmptyValue
                OutY = DefaultEmptyValue
                Return False
            End If

            xB = xA(0)
            xZ = xA(1)
            xU = Val(xA(2).Replace(DecimalSeparator, "."))

            ' A single-token InY jumps to endConv, past the failure lines; any other token count
            ' falls through to them.
            xA = Split(InY, " ", -1, CompareMethod.Binary)
            nArr = xA.Length
            If nArr <> 1 Then

            Else
                xV = Val(xA(0).Replace(DecimalSeparator, "."))

                GoTo endConv
            End If

            OutX = DefaultEmptyValue
            OutY = DefaultEmptyValue
            Return False
endConv:


            Dim myPos As New Position

            ' The hemisphere token must be "N" or "S"; anything else returns False before the
            ' Position is used.
            Select Case xB
                Case "N"
                    myPos.Grid = Grid.UTM_North
                Case "S"
                    myPos.Grid = Grid.UTM_South
                Case Else

                    OutX = DefaultEmptyValue
                    OutY = DefaultEmptyValue
                    Return False
            End Select

            myPos.Zone = xZ
            myPos.Easting = xU
            myPos.Northing = xV
            myPos.Datum = Datum.WGS84


            OutX = myPos.Longitude
            OutY = myPos.Latitude

            Return True
        Catch ex As Exception
            LogError(Script.GetCurrentClassName, Script.GetCurrentMethodName, LogAdditionalInfo.Exception, ex.Message)
            OutX = DefaultEmptyValue
            OutY = DefaultEmptyValue

            Return False
        End Try

        '******************************************************************************

    End Function

    ''' <summary>
    ''' Reads a fixed-layout UTM text on the grid numbered UtmGridType: the first three characters
    ''' of InX are the zone, the text from the fifth character on is the easting with any E removed,
    ''' and InY is the northing with any N removed. For "33T 500000E" and "5100000N" this gives zone
    ''' "33T", easting 500,000 and northing 5,100,000. Replace uses a text comparison, so lowercase
    ''' e and n are removed too.
    ''' </summary>
    Private Function UTM_Grid_to_WGS84deg(ByVal UtmGridType As Integer, ByVal InX As String, _
                                        ByVal InY As String, _
                                      ByRef OutX As Double, ByRef OutY As Double _
                                    ) As Boolean
        '*************************** UTM Grid = WGS ************************************************
        Try
            Dim xZ As String
            Dim xU As String
            Dim xV As String
            Dim myPos As New Position
            myPos.Grid = UtmGridType
            xZ = Mid(InX, 1, 3)
            xU = Mid(InX, 5)
            xU = Trim(Replace(xU, "E", "", _
                           1, -1, CompareMethod.Text))
            xV = Trim(Replace(InY, "N", "", _
                                1, -1, CompareMethod.Text))
            myPos.Zone = xZ
            myPos.Easting = Val(xU.Replace(DecimalSeparator, "."))
            myPos.Northing = Val(xV.Replace(DecimalSeparator, "."))
            myPos.Datum = Datum.WGS84
            OutX = myPos.Longitude
            OutY = myPos.Latitude
            Return True
        Catch ex As Exception
            LogError(Script.GetCurrentClassName, Script.GetCurrentMethodName, LogAdditionalInfo.Exception, ex.Message)
            OutX = DefaultEmptyValue
            OutY = DefaultEmptyValue
            Return False
        End Try

        '******************************************************************************

    End Function

    ''' <summary>
    ''' Works like WGS84deg_to_UTM, but the caller passes the grid as an integer instead of having
    ''' it chosen from the latitude sign; with Option Strict Off the integer is converted to the
    ''' library's Grid value on assignment.
    ''' </summary>
    Public Function WGS84deg_to_Grid_UTM(ByVal InX As Double, _
                                    ByVal InY As Double, ByVal UtmGridType As Integer, _
                                    ByRef OutX As Double, ByRef OutY As Double, ByRef OutZone As String _
                                    ) As Boolean

        '*************************** WGS_GRID ************************************************

        Try
            Dim myPos As New Position
            myPos.Datum = Datum.WGS84
            myPos.Longitude = InX
            myPos.Latitude = InY
            myPos.Grid = UtmGridType
            OutX = myPos.Easting
            OutY = myPos.Northing
            OutZone = myPos.Zone
            Return True
        Catch ex As Exception
            LogError(Script.GetCurrentClassName, Script.GetCurrentMethodName, LogAdditionalInfo.Exception, ex.Message)
            OutX = DefaultEmptyValue
            OutY = DefaultEmptyValue
            OutZone = "syntax error"
            Return False
        End Try

        '******************************************************************************

    End Function

    ''' <summary>
    ''' Converts an easting and northing on a given library grid and zone to WGS 84 degrees;
    ''' ToWGS84deg calls it for code 201 with the northern UTM grid and an empty zone.
    ''' </summary>
    Private Function UTM_Custom_to_WGS84deg(ByVal Grid As GpsToolsNET.Grid, ByVal Zone As String, ByVal InX As Double, _
                                    ByVal InY As Double, _
                                    ByRef OutX As Double, ByRef OutY As Double) As Boolean

        '*************************** WGS_GRID ************************************************

        Try
            Dim myPos As New Position

            myPos.Grid = Grid
            myPos.Zone = Zone
            myPos.Easting = InX
            myPos.Northing = InY

            myPos.Datum = Datum.WGS84
            OutX = myPos.Longitude
            OutY = myPos.Latitude
            Return True
        Catch ex As Exception
            LogError(Script.GetCurrentClassName, Script.GetCurrentMethodName, LogAdditionalInfo.Exception, ex.Message)
            OutX = DefaultEmptyValue
            OutY = DefaultEmptyValue
            Return False
        End Try

        '******************************************************************************

    End Function

#End Region
#Region "WGS-GRID"


    ''' <summary>
    ''' Converts a plain easting and northing on the library grid numbered InGrid to WGS 84 degrees.
    ''' ToWGS84deg passes 3 for codes 800 to 803 and 4 for codes 1000 to 1003; no zone is set,
    ''' unlike the UTM readers.
    ''' </summary>
    Private Function Grid_to_WGS84deg(ByVal InGrid As Integer, ByVal InX As Double, _
                                      ByVal InY As Double, _
                                      ByRef OutX As Double, ByRef OutY As Double _
                                    ) As Boolean
        '*************************** Grid = WGS ************************************************
        Try

            Dim myPos As New Position

            myPos.Grid = InGrid
            myPos.Easting = InX
            myPos.Northing = InY

            myPos.Datum = Datum.WGS84
            OutX = myPos.Longitude
            OutY = myPos.Latitude
            Return True
        Catch ex As Exception
            LogError(Script.GetCurrentClassName, Script.GetCurrentMethodName, LogAdditionalInfo.Exception, ex.Message)
            OutX = DefaultEmptyValue
            OutY = DefaultEmptyValue
            Return False
        End Try

        '******************************************************************************

    End Function

    ''' <summary>
    ''' Reverse of Grid_to_WGS84deg: longitude InX and latitude InY go in, easting and northing on
    ''' grid ToGrid come out; unlike WGS84deg_to_Grid_UTM it returns no zone.
    ''' </summary>
    Public Function WGS84deg_to_Grid(ByVal InX As Double, _
                               ByVal InY As Double, ByVal ToGrid As Integer, _
                               ByRef OutX As Double, ByRef OutY As Double) As Boolean
        '*************************** WGS_GRID ************************************************
        Try

            Dim myPos As New Position
            myPos.Datum = Datum.WGS84

            myPos.Longitude = InX
            myPos.Latitude = InY


            myPos.Grid = ToGrid

            OutX = myPos.Easting
            OutY = myPos.Northing
            Return True
        Catch ex As Exception

            LogError(Script.GetCurrentClassName, Script.GetCurrentMethodName, LogAdditionalInfo.Exception, ex.Message)
            OutX = DefaultEmptyValue
            OutY = DefaultEmptyValue
            Return False
        End Try

        '******************************************************************************

    End Function
#End Region
#Region "OSGBGR -> OSGB NG"

    ''' <summary>
    ''' Turns an easting and northing in metres into a two-letter grid reference with digits/2
    ''' figures per axis. Both values are rounded to whole metres. The 100 km digit of each must be
    ''' 0 to 6 for the easting and 0 to 12 for the northing, otherwise the result is "out of range".
    ''' For 530,000 and 180,000 with 10 digits the result is "TQ 30000 80000", and with 6 digits "TQ
    ''' 300 800".
    ''' </summary>
    Public Function OSGBNG_to_OSGRx(ByVal EastingX As Double, ByVal NorthingY As Double, ByVal digits As Integer, ByRef OSGRx As String) As Boolean

        Try
            '========================== Grid_ref ======================================
            ' This function converts GB easting and northing to a grid reference
            ' for the 100km grid squares.
            ' Starting point is N=0,E=0 at the bottom left.
            ' columns a-z left to right,then rows Y-A bottom to top, omitting "I"

            ' varaibles
            ' eg1 contains the First digit,the easting
            ' eg2 contains the First digit,the northing
            ' ltr1 contains the First grid ref letter
            ' ltr2 contains the Second grid ref letter
            '------------------------------------------------------------------------
            Dim xEast, xNorth As Double

            xEast = EastingX
            xNorth = NorthingY

            '------ check that the reference can be found

            xEast = System.Math.Round(xEast, 0)
            xNorth = System.Math.Round(xNorth, 0)

            Dim eg1 As Double = System.Math.Floor(xEast / 100000)
            Dim eg2 As Double = System.Math.Floor(xNorth / 100000)

            If (eg1 < 0) Or (eg1 > 6) Or (eg2 < 0) Or (eg2 > 12) Then

                OSGRx = "out of range"
                Return False

            Else
                '------ Change Easting, Northing to a grid reference

                Dim ltr1, ltr2 As Double
                ' Worked for easting 530,000 (eg1 = 5) and northing 180,000 (eg2 = 1): ltr1 = 18 −
                ' 3 + Floor(15/5) = 18 and ltr2 = 90 Mod 25 + 0 = 15. Multiplication binds tighter
                ' than Mod, and Mod tighter than plus and minus.
                ltr1 = 19 - eg2 - (19 - eg2) Mod 5
                ltr1 += System.Math.Floor((eg1 + 10) / 5)
                ltr2 = (19 - eg2) * 5 Mod 25 + eg1 Mod 5

                ' correct for letter 'I'
                If ltr1 > 7 Then ltr1 += 1
                If ltr2 > 7 Then ltr2 += 1

                Const iAsc As Integer = 65 ' ASCII 'A'
                Dim OSGRletters As String = Chr(iAsc + ltr1) & Chr(iAsc + ltr2)

                ' determine the rounding factor from the number of digits
                Dim big_Grid As Double
                Dim prec_grid As Double
                Dim x_grid As String
                Dim y_grid As String

                ' Each axis keeps digits/2 figures of the remainder within its 100 km square: 10
                ' digits divides by 10^0, 8 by 10^1 and 6 by 10^2. Floor truncates rather than
                ' rounds, so 30,099 m with 6 digits gives 300.
                big_Grid = System.Math.Floor((xEast Mod 100000) / 10 ^ (5 - digits / 2))

                prec_grid = System.Math.Floor((xNorth Mod 100000) / 10 ^ (5 - digits / 2))


                ' PadLeft restores leading zeros lost in the number, so 5,000 m with 10 digits
                ' prints as 05000.
                x_grid = big_Grid.ToString.PadLeft(digits / 2, "0")


                y_grid = prec_grid.ToString.PadLeft(digits / 2, "0")


                OSGRx = OSGRletters & " " & x_grid & " " & y_grid


                Return True
            End If


        Catch ex As Exception
            LogError(Script.GetCurrentClassName, Script.GetCurrentMethodName, LogAdditionalInfo.Exception, ex.Message)
            OSGRx = "syntax error"
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Decodes a two-letter grid reference to easting and northing in metres. Spaces are removed
    ''' and the text is upper-cased; the letters give the 100 km digit of each axis, and the
    ''' remaining figures are split in half between easting and northing. For "TQ 30000 80000" the
    ''' letters give 5 and 1 and the result is 530,000 and 180,000, matching OSGBNG_to_OSGRx. An
    ''' exception, for example from a text shorter than two characters, sets both outputs to
    ''' DefaultEmptyValue.
    ''' </summary>
    Private Function OSGBGR_to_OSGBNG(ByVal OSGRx As String, ByRef EastingX As Double, ByRef NorthingY As Double) As Boolean

        Try
            Dim OSgridRef As String = Replace(UCase(OSGRx), " ", "", _
                                    1, -1, CompareMethod.Text)

            Const iAsc As Integer = 65 ' ASCII 'A'
            Dim ltr1 As Double = Asc(OSgridRef.Chars(0)) - iAsc
            Dim ltr2 As Double = Asc(OSgridRef.Chars(1)) - iAsc

            ' There is no 'I' use A to H,J to P,J to Z,
            If ltr1 > 7 Then ltr1 -= 1
            If ltr2 > 7 Then ltr2 -= 1

            ' For T and Q: tmp1 = (18 − 2) Mod 5 = 1 and tmp2 = 1 × 5 + 15 Mod 5 = 5, the easting
            ' digit; num2 = 19 − 3 × 5 − 3 = 1, the northing digit.
            Dim tmp1 As Double = (ltr1 - 2) Mod 5
            Dim tmp2 As Double = tmp1 * 5 + ltr2 Mod 5

            Dim num1 As Double = tmp2 ' grid ref numbers from second char
            Dim num2 As Double = 19 - Math.Floor(ltr1 / 5) * 5 - Math.Floor(ltr2 / 5)

            Dim OSGRnumbers As String = Mid(OSgridRef, 3)

            ' The 100 km digit is placed in front of each half as text, so "30000" with digit 5
            ' becomes "530000" before Val parses it.
            Dim numbers1 As String = num1.ToString & Mid(OSGRnumbers, 1, OSGRnumbers.Length / 2)
            Dim numbers2 As String = num2.ToString & Mid(OSGRnumbers, OSGRnumbers.Length / 2 + 1)

            ' Shorter references are padded with trailing zeros chosen by their length; 10 figures
            ' get none, and any other length is parsed as it stands.
            Select Case OSGRnumbers.Length
                Case 6  ' 100 m
                    numbers1 &= "000"
                    numbers2 &= "000"
                Case 8  ' 10 m
                    numbers1 &= "00"
                    numbers2 &= "00"
                Case 10  ' 1 m

            End Select

            EastingX = Val(numbers1.Replace(DecimalSeparator, "."))
            NorthingY = Val(numbers2.Replace(DecimalSeparator, "."))
            Return True
        Catch ex As Exception
            LogError(Script.GetCurrentClassName, Script.GetCurrentMethodName, LogAdditionalInfo.Exception, ex.Message)
            EastingX = DefaultEmptyValue
            NorthingY = DefaultEmptyValue
            Return False
        End Try

    End Function


#End Region
#Region "OSIrELAND"
    ''' <summary>
    ''' Turns an easting and northing into a one-letter grid reference. Values below 0 or at or
    ''' above 500,000 give "out of range" before any other work. The letter comes from
    ''' IrishGridLetter and the figures from the rounded, six-digit values with their first digit
    ''' dropped, because the letter already names the 100 km square. For 315,904 and 234,671 with 6
    ''' digits the letter is O and the result is "O 159 346".
    ''' </summary>
    Public Function OSIreNG_to_OSIGRx(ByVal EastingX As Double, ByVal NorthingY As Double, _
                              ByVal digits As Integer, ByRef OSIGRx As String) As Boolean

        If EastingX < 0 Or NorthingY < 0 Or EastingX >= 500000 Or NorthingY >= 500000 Then
            OSIGRx = "out of range"
            Return False
        End If

        Dim LL As String = IrishGridLetter(EastingX, NorthingY)

        If LL = "" Then
            OSIGRx = "syntax error"
            Return False
        End If

        Try

            ' Math.Round rounds halves to even, so 315,904.5 becomes 315,904. Padding to six
            ' digits gives values under 100,000 a leading 0 as their 100 km digit, so removing the
            ' first character drops that digit in every case.
            Dim SxE As String = Math.Round(EastingX, 0).ToString.PadLeft(6, "0")
            Dim SxN As String = Math.Round(NorthingY, 0).ToString.PadLeft(6, "0")

            'remove the 100 km digit
            SxE = SxE.Remove(0, 1)
            SxN = SxN.Remove(0, 1)

            ' Figures are cut from the end without rounding: 6 keeps three per axis, 8 keeps four,
            ' and 10 keeps all five; any other value is treated like 10.
            Select Case digits
                Case 6
                    SxE = SxE.Remove(3, 2)
                    SxN = SxN.Remove(3, 2)
                Case 8
                    SxE = SxE.Remove(4, 1)
                    SxN = SxN.Remove(4, 1)
                Case 10

            End Select
            OSIGRx = LL & " " & SxE & " " & SxN

            Return True
        Catch ex As Exception
            LogError(Script.GetCurrentClassName, Script.GetCurrentMethodName, LogAdditionalInfo.Exception, ex.Message)
            OSIGRx = "syntax error"
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Decodes a one-letter grid reference into easting and northing in metres. With spaces removed
    ''' the length must be 7, 9 or 11: one letter and 3, 4 or 5 figures per axis, padded with zeros
    ''' to five. The letter's offsets are placed in front as text, so "O 159 346" becomes "3" &amp;
    ''' "15900" and "2" &amp; "34600", that is 315,900 and 234,600. A wrong length or an unknown
    ''' letter is logged as a Syntax entry with the input attached.
    ''' </summary>
    Private Function OSIGR_to_OSIreNG(ByVal OSIGRx As String, ByRef EastingX As Double, ByRef NorthingY As Double) As Boolean
        Try
            Dim OSgridRef As String = Replace(UCase(OSIGRx), " ", "", _
                                    1, -1, CompareMethod.Text)

            Dim ltr As String
            Dim NumEas As String
            Dim NumNo As String

            Select Case OSgridRef.Length
                Case 7 'L 123 456
                    'Get the 100km-grid letter
                    ltr = Mid(OSgridRef, 1, 1)
                    NumEas = Mid(OSgridRef, 2, 3)
                    NumNo = Mid(OSgridRef, 5, 3)

                    NumEas &= "00"
                    NumNo &= "00"
                Case 9
                    ltr = Mid(OSgridRef, 1, 1)
                    NumEas = Mid(OSgridRef, 2, 4)
                    NumNo = Mid(OSgridRef, 6, 4)

                    NumEas &= "0"
                    NumNo &= "0"
                Case 11
                    ltr = Mid(OSgridRef, 1, 1)
                    NumEas = Mid(OSgridRef, 2, 5)
                    NumNo = Mid(OSgridRef, 7, 5)
                Case Else
                    LogError(Script.GetCurrentClassName, Script.GetCurrentMethodName, LogAdditionalInfo.Syntax, "syntax error", OSIGRx)
                    EastingX = DefaultEmptyValue
                    NorthingY = DefaultEmptyValue
                    Return False
            End Select

            Dim x100kme As String = ""
            Dim x100kmn As String = ""
            ' IrishGridOffsets signals an unknown letter by leaving both strings empty, which is
            ' tested here in place of a return value.
            IrishGridOffsets(ltr, x100kme, x100kmn)
            If x100kme = "" Or x100kmn = "" Then
                LogError(Script.GetCurrentClassName, Script.GetCurrentMethodName, LogAdditionalInfo.Syntax, "syntax error", OSIGRx)
                EastingX = DefaultEmptyValue
                NorthingY = DefaultEmptyValue
                Return False
            End If

            EastingX = Val(x100kme & NumEas)
            NorthingY = Val(x100kmn & NumNo)
            Return True
        Catch ex As Exception
            LogError(Script.GetCurrentClassName, Script.GetCurrentMethodName, LogAdditionalInfo.Exception, ex.Message)
            EastingX = DefaultEmptyValue
            NorthingY = DefaultEmptyValue
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Picks the letter of the 100 km square that holds the point, on a five-by-five layout:
    ''' columns run west to east in blocks of 100,000 m and rows run south to north. Each letter
    ''' here must match the offsets IrishGridOffsets gives for it, because the two are used as
    ''' inverses. A point outside 0 to 500,000 on either axis gets an empty string.
    ''' </summary>
    Private Function IrishGridLetter(ByVal xE As Double, ByVal yN As Double) As String
        If xE >= 0 And xE < 100000 And yN >= 0 And yN < 100000 Then Return "V"
        If xE >= 0 And xE < 100000 And yN >= 100000 And yN < 200000 Then Return "Q"
        If xE >= 0 And xE < 100000 And yN >= 200000 And yN < 300000 Then Return "L"
        If xE >= 0 And xE < 100000 And yN >= 300000 And yN < 400000 Then Return "F"
        If xE >= 0 And xE < 100000 And yN >= 400000 And yN < 500000 Then Return "A"
        If xE >= 100000 And xE < 200000 And yN >= 0 And yN < 100000 Then Return "W"
        If xE >= 100000 And xE < 200000 And yN >= 100000 And yN < 200000 Then Return "R"
        If xE >= 100000 And xE < 200000 And yN >= 200000 And yN < 300000 Then Return "M"
        If xE >= 100000 And xE < 200000 And yN >= 300000 And yN < 400000 Then Return "G"
        If xE >= 100000 And xE < 200000 And yN >= 400000 And yN < 500000 Then Return "B"
        If xE >= 200000 And xE < 300000 And yN >= 0 And yN < 100000 Then Return "X"
        If xE >= 200000 And xE < 300000 And yN >= 100000 And yN < 200000 Then Return "S"
        If xE >= 200000 And xE < 300000 And yN >= 200000 And yN < 300000 Then Return "N"
        If xE >= 200000 And xE < 300000 And yN >= 300000 And yN < 400000 Then Return "H"
        If xE >= 200000 And xE < 300000 And yN >= 400000 And yN < 500000 Then Return "C"
        If xE >= 300000 And xE < 400000 And yN >= 0 And yN < 100000 Then Return "Y"
        If xE >= 300000 And xE < 400000 And yN >= 100000 And yN < 200000 Then Return "T"
        If xE >= 300000 And xE < 400000 And yN >= 200000 And yN < 300000 Then Return "O"
        If xE >= 300000 And xE < 400000 And yN >= 300000 And yN < 400000 Then Return "J"
        If xE >= 300000 And xE < 400000 And yN >= 400000 And yN < 500000 Then Return "D"
        If xE >= 400000 And xE < 500000 And yN >= 0 And yN < 100000 Then Return "Z"
        If xE >= 400000 And xE < 500000 And yN >= 100000 And yN < 200000 Then Return "U"
        If xE >= 400000 And xE < 500000 And yN >= 200000 And yN < 300000 Then Return "P"
        If xE >= 400000 And xE < 500000 And yN >= 300000 And yN < 400000 Then Return "K"
        If xE >= 400000 And xE < 500000 And yN >= 400000 And yN < 500000 Then Return "E"
        Return ""
    End Function

    Private Sub IrishGridOffsets(ByVal letter As String, ByRef east100k As String, ByRef north100k As String)
        Select Case letter
            Case "V"
                east100k = "0"
                north100k = "0"
            Case "Q"
                east100k = "0"
                north100k = "1"
            Case "L"
                east100k = "0"
                north100k = "2"
            Case "F"
                east100k = "0"
                north100k = "3"
            Case "A"
                east100k = "0"
                north100k = "4"
            Case "W"
                east100k = "1"
                north100k = "0"
            Case "R"
                east100k = "1"
                north100k = "1"
            Case "M"
                east100k = "1"
                north100k = "2"
            Case "G"
                east100k = "1"
                north100k = "3"
            Case "B"
                east100k = "1"
                north100k = "4"
            Case "X"
                east100k = "2"
                north100k = "0"
            Case "S"
                east100k = "2"
                north100k = "1"
            Case "N"
                east100k = "2"
                north100k = "2"
            Case "H"
                east100k = "2"
                north100k = "3"
            Case "C"
                east100k = "2"
                north100k = "4"
            Case "Y"
                east100k = "3"
                north100k = "0"
            Case "T"
                east100k = "3"
                north100k = "1"
            Case "O"
                east100k = "3"
                north100k = "2"
            Case "J"
                east100k = "3"
                north100k = "3"
            Case "D"
                east100k = "3"
                north100k = "4"
            Case "Z"
                east100k = "4"
                north100k = "0"
            Case "U"
                east100k = "4"
                north100k = "1"
            Case "P"
                east100k = "4"
                north100k = "2"
            Case "K"
                east100k = "4"
                north100k = "3"
            Case "E"
                east100k = "4"
                north100k = "4"
            Case Else
                east100k = ""
                north100k = ""
        End Select

    End Sub

#End Region

#Region "Helpers"

    ''' <summary>
    ''' Turns two Object inputs into Doubles, and only InX's runtime type decides the path. For a
    ''' String both values are read with Val after the DecimalSeparator value is replaced by a
    ''' period, so with a comma separator "15,5" becomes 15.5; text such as "abc" gives 0 and still
    ''' returns True. Any other type is converted implicitly, which Option Strict Off permits. A
    ''' Nothing InX or a value that cannot convert throws, and then both outputs become
    ''' DefaultEmptyValue and the result is False.
    ''' </summary>
    Public Function ConvertToDouble(ByVal InX As Object, ByVal InY As Object, _
                                ByRef OutX As Double, ByRef OutY As Double) As Boolean
        Try
            Dim xTest As String = InX.GetType.Name
            Select Case xTest
                Case "String"
                    OutX = Val(InX.ToString.Replace(DecimalSeparator, "."))
                    OutY = Val(InY.ToString.Replace(DecimalSeparator, "."))
                Case "Double"
                    OutX = InX
                    OutY = InY
                Case Else
                    OutX = InX
                    OutY = InY
            End Select
            Return True
        Catch ex As Exception
            LogError(Script.GetCurrentClassName, Script.GetCurrentMethodName, LogAdditionalInfo.Exception, ex.Message)
            OutX = DefaultEmptyValue
            OutY = DefaultEmptyValue
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Adds zeros until the trimmed text reaches nWidth characters, on the right for nType 1 and on
    ''' the left for nType 2; any other nType returns the text unchanged. The zeros go onto the
    ''' untrimmed text, and text already at or past the width is returned as is. So PadZeros("5", 2,
    ''' 2) gives "05", PadZeros("5", 4, 1) gives "5000" and PadZeros("120", 2, 2) gives "120". A
    ''' runtime error jumps to ErrOut and returns the original text.
    ''' </summary>
    Private Function PadZeros(ByRef sText As String, ByRef nWidth As Integer, ByRef nType As Integer) As String
        On Error GoTo ErrOut
        Dim xCALC As String = sText
        Select Case nType ' 1 = pad right, 2 = pad left
            Case 1
                For n As Integer = 1 To nWidth - Len(Trim(sText))
                    xCALC = xCALC & "0"
                Next n
            Case 2
                For n As Integer = 1 To nWidth - Len(Trim(sText))
                    xCALC = "0" & xCALC
                Next n
        End Select
        Return xCALC
ErrOut:
        Return sText

    End Function

#End Region

    ' The log entries of this class: LogError(script name, build, kind of entry, message[, extra]),
    ' written to the program's log through cPublic.LogError.
    Private Enum LogAdditionalInfo
        ''' <summary>
        ''' The member's name, through ToString, is the text that reaches the log, so renaming a
        ''' member changes the log entries.
        ''' </summary>
        Exception
        Syntax
    End Enum

    ''' <summary>
    ''' Passes the entry on to goPublic.LogError with "cMath" as the class name. The calling
    ''' method's name is taken from the stack frame one level up, so callers do not pass it
    ''' themselves. Callers fill the first two parameters with Script.GetCurrentClassName and
    ''' Script.GetCurrentMethodName, and the final False is passed on unchanged.
    ''' </summary>
    Private Sub LogError(ByVal ApplicationName As String, ByVal ApplicationBuild As String, ByVal Info As LogAdditionalInfo, _
                         ByVal ErrorMessage As String, Optional ByVal ExtraDescription As String = "")
        goPublic.LogError(ApplicationName, ApplicationBuild, "cMath", New Diagnostics.StackFrame(1).GetMethod.Name, _
                          Info.ToString, ErrorMessage, ExtraDescription, False)
    End Sub

End Class
