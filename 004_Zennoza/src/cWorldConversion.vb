' Converts coordinates between numbered coordinate-system codes, either as numbers (MathConvert)
' or as display text (DisplayConvert). Both methods first turn the input into a longitude/latitude
' pair in degrees through MC.ToWGS84deg. They then choose the output routine by OutType: 100 keeps
' degrees, 200/201 use WGS84deg_to_UTM, 300/301 use Wgs84_to_GK5, and the 800-range and 1000-range
' codes use WGS84deg_to_Grid with variant 3 or 4. The shared cMath instance MC does all the
' arithmetic, while this class dispatches, applies offsets and formats. The constructor assigns a
' key to a new GpsToolsNET.License before any conversion runs.
Option Strict On

Imports GpsToolsNET
Imports System.Windows.Forms
Imports QuoModules

Public Class cWorldConversion

    ''' <summary>
    ''' Every conversion below goes through this single public cMath instance.
    ''' </summary>
    Public MC As New cMath
    Public Sub New()
        Dim lc As New GpsToolsNET.License
        lc.LicenseKey = "YOUR_GPSTOOLS_LICENSE_KEY"
    End Sub

    ''' <summary>
    ''' The body is empty, so calling Dispose has no effect.
    ''' </summary>
    Public Sub Dispose()

    End Sub

    ''' <summary>
    ''' Returns numeric coordinates in OutX/OutY, with True on success. When InType equals OutType,
    ''' MC.ConvertToDouble only coerces the inputs to Double and skips the trip through degrees. If
    ''' ToWGS84deg fails, both outputs become PublicVars.DefaultEmptyValue and the method returns
    ''' False, so callers should test the result rather than the outputs.
    ''' </summary>
    Public Function MathConvert(ByVal InType As Integer, ByVal OutType As Integer, ByVal InX As Object, ByVal InY As Object, ByRef OutX As Double, ByRef OutY As Double) As Boolean

        If InType = OutType Then

            Return MC.ConvertToDouble(InX, InY, OutX, OutY)

        Else

            Dim Lon, Lat As Double
            If Not MC.ToWGS84deg(InType, InX, InY, Lon, Lat) Then

                OutX = PublicVars.DefaultEmptyValue
                OutY = PublicVars.DefaultEmptyValue
                Return False

            End If

            ' WGS84deg_to_UTM fills SystemName, but this method ignores it; only DisplayConvert
            ' shows the zone label.
            Dim SystemName As String = ""
            Select Case OutType

                ' Code 100 is plain degrees, so the pair is returned unchanged, with X as
                ' longitude and Y as latitude.
                Case 100
                    OutX = Lon
                    OutY = Lat
                    Return True

                Case 200, 201
                    Return MC.WGS84deg_to_UTM(Lon, Lat, OutX, OutY, SystemName)

                Case 300
                    ' Wgs84_to_GK5 takes latitude first, unlike the other MC converters, which
                    ' take longitude first.
                    Return MC.Wgs84_to_GK5(Lat, Lon, OutX, OutY)

                Case 301 ' Gauss Krueger 5: sottrae 5,000,000.000 da entrambe le coordinate
                    Dim IsOk As Boolean = MC.Wgs84_to_GK5(Lat, Lon, OutX, OutY)
                    If IsOk Then
                        ' Example: a GK5 result of 5,432,100 / 5,612,345 becomes 432,100 /
                        ' 612,345. On failure the outputs stay as Wgs84_to_GK5 left them.
                        OutX = OutX - 5000000.0#
                        OutY = OutY - 5000000.0#
                        Return True
                    Else
                        Return False
                    End If

                Case 800
                    ' Grid variant 3 serves code 800. DisplayConvert uses the same grid for its
                    ' 801-803 letter references.
                    Return MC.WGS84deg_to_Grid(Lon, Lat, 3, OutX, OutY)

                Case 1000
                    ' Grid variant 4 serves code 1000 and mirrors 800. DisplayConvert pairs it
                    ' with the Irish reference helper for 1001-1003.
                    Return MC.WGS84deg_to_Grid(Lon, Lat, 4, OutX, OutY)

            End Select

        End If

    End Function

    ''' <summary>
    ''' Produces text rather than numbers. There is no shortcut for InType equal to OutType, so
    ''' every call goes through degrees. When the degree step or a projection step fails, the method
    ''' writes "?" to the outputs it uses (single-string references empty OutY instead) and returns
    ''' False.
    ''' </summary>
    Public Function DisplayConvert(ByVal InType As Integer, ByVal OutType As Integer, ByVal InX As Object, ByVal InY As Object, ByRef OutX As String, ByRef OutY As String) As Boolean

        Dim Lon, Lat As Double
        Dim SystemName As String = ""
        If Not MC.ToWGS84deg(InType, InX, InY, Lon, Lat) Then
            OutX = "?"
            OutY = "?"
            Return False
        End If
        Dim Oy, Ox As Double

        Select Case OutType

            Case 100
                ' The sign is prefixed by hand, so positive values gain a "+". Example: Lon
                ' -3.123456789 rounds to 8 places as -3.12345679 and is shown as "-3.12345679",
                ' while Lat 51.5 is shown as "+51.5".
                If Lon < 0 Then OutX = "-" & Math.Abs(Math.Round(Lon, 8)).ToString Else OutX = "+" & Math.Round(Lon, 8).ToString
                If Lat < 0 Then OutY = "-" & Math.Abs(Math.Round(Lat, 8)).ToString Else OutY = "+" & Math.Round(Lat, 8).ToString
                Return True

            Case 101
                Return MC.Deg_To_DMS_LonLat(Lon, Lat, OutX, OutY)

            Case 102
                Return MC.Deg_to_NMEA(Lon, Lat, OutX, OutY)

            Case 200, 201
                ' OutX holds the zone label from SystemName followed by the value rounded to whole
                ' units, and OutY starts with five spaces. Example: Ox 4649776.4 gives "<zone> N
                ' 4649776".
                If MC.WGS84deg_to_UTM(Lon, Lat, Ox, Oy, SystemName) Then
                    OutX = SystemName & " N " & Math.Round(Ox, 0).ToString
                    OutY = "     E " & Math.Round(Oy, 0).ToString
                    Return True
                Else
                    OutX = "?"
                    OutY = "?"
                    Return False
                End If

            Case 300
                If MC.Wgs84_to_GK5(Lat, Lon, Ox, Oy) Then
                    OutX = "N " & Math.Round(Ox, 0).ToString
                    OutY = "E " & Math.Round(Oy, 0).ToString
                    Return True
                Else
                    OutX = "?"
                    OutY = "?"
                    Return False
                End If

            Case 301
                ' The 5,000,000 offset is subtracted before rounding, matching MathConvert's code
                ' 301.
                If MC.Wgs84_to_GK5(Lat, Lon, Ox, Oy) Then
                    Ox = Ox - 5000000.0#
                    Oy = Oy - 5000000.0#
                    OutX = "N " & Math.Round(Ox, 0).ToString
                    OutY = "E " & Math.Round(Oy, 0).ToString
                    Return True
                Else
                    OutX = "?"
                    OutY = "?"
                    Return False
                End If

            Case 800

                If MC.WGS84deg_to_Grid(Lon, Lat, 3, Ox, Oy) Then
                    OutX = "N " & Math.Round(Ox, 0).ToString
                    OutY = "E " & Math.Round(Oy, 0).ToString
                    Return True
                Else
                    OutX = "?"
                    OutY = "?"
                    Return False
                End If

            Case 801
                ' Codes 801-803 return one combined reference string in OutX, using precision
                ' arguments 10, 8 and 6 in turn. OutY is cleared before the call, and the
                ' reference helper never receives it, so it stays empty.
                If MC.WGS84deg_to_Grid(Lon, Lat, 3, Ox, Oy) Then
                    OutY = ""
                    Return MC.OSGBNG_to_OSGRx(Ox, Oy, 10, OutX)
                Else
                    OutX = "?"
                    OutY = ""
                    Return False
                End If

            Case 802
                If MC.WGS84deg_to_Grid(Lon, Lat, 3, Ox, Oy) Then
                    OutY = ""
                    Return MC.OSGBNG_to_OSGRx(Ox, Oy, 8, OutX)
                Else
                    OutX = "?"
                    OutY = ""
                    Return False
                End If

            Case 803
                If MC.WGS84deg_to_Grid(Lon, Lat, 3, Ox, Oy) Then
                    OutY = ""
                    Return MC.OSGBNG_to_OSGRx(Ox, Oy, 6, OutX)
                Else
                    OutX = "?"
                    OutY = ""
                    Return False
                End If

            Case 1000

                If MC.WGS84deg_to_Grid(Lon, Lat, 4, Ox, Oy) Then
                    OutX = "N " & Math.Round(Ox, 0).ToString
                    OutY = "E " & Math.Round(Oy, 0).ToString
                    Return True
                Else
                    OutX = "?"
                    OutY = "?"
                    Return False
                End If

            Case 1001
                ' Codes 1001-1003 follow the 801-803 pattern, but use the variant-4 grid with
                ' OSIreNG_to_OSIGRx.
                If MC.WGS84deg_to_Grid(Lon, Lat, 4, Ox, Oy) Then
                    OutY = ""
                    Return MC.OSIreNG_to_OSIGRx(Ox, Oy, 10, OutX)
                Else
                    OutX = "?"
                    OutY = ""
                    Return False
                End If

            Case 1002
                If MC.WGS84deg_to_Grid(Lon, Lat, 4, Ox, Oy) Then
                    OutY = ""
                    Return MC.OSIreNG_to_OSIGRx(Ox, Oy, 8, OutX)
                Else
                    OutX = "?"
                    OutY = ""
                    Return False
                End If

            Case 1003
                If MC.WGS84deg_to_Grid(Lon, Lat, 4, Ox, Oy) Then
                    OutY = ""
                    Return MC.OSIreNG_to_OSIGRx(Ox, Oy, 6, OutX)
                Else
                    OutX = "?"
                    OutY = ""
                    Return False
                End If


        End Select

    End Function

End Class
