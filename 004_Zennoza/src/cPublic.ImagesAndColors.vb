' Gathers helper routines of cPublic for images, colors, XML values and binary streams. Byte
' arrays are decoded into GDI+ images, and hue, saturation and brightness components become a
' Color. Line and hatch styles are converted to and from the text that GetLanguageValue returns,
' so each style is matched by its name in the current language. WriteBytes and ReadBytes, and
' WriteImageName and ReadImageName, form matched pairs over one binary stream. Each reader must be
' called in the same order as its writer, because the data carries nothing beyond length prefixes
' to tell fields apart. An image's name travels in its Tag, and ReadImageName consumes it from the
' stream only when the Build passed in is 210 or more.
Option Strict Off
Option Explicit On
Imports System.Xml.XPath
Imports System.IO

Partial Public Class cPublic

    'Scripting


    'Immagini

#Region "Xml"
    'estrae un valore direttamente da un file Xml
    Public Function ReadDoubleValueFromXml(ByVal xmlNav As XPathNavigator, ByVal xPath As String, ByVal DefaultValue As Double) As Double
        ' Any failure inside returns DefaultValue instead of raising, such as an XPath expression
        ' that does not compile or a node that cannot be read.
        Try
            ' Only the first matching node is used; any further matches are ignored.
            Dim ni As XPathNodeIterator = xmlNav.Select(xPath)

            ' Count does not move the iterator, so MoveNext is still needed to position it on the
            ' first node.
            If ni.Count > 0 Then
                ni.MoveNext()
                ' Val only understands a period as decimal separator, so the configured
                ' DecimalSeparator is swapped for a period first; with a comma separator, "3,75"
                ' becomes "3.75" and yields 3.75. Val stops at the first character it cannot parse
                ' and gives 0 for text with no leading number, so a non-numeric node returns 0,
                ' not DefaultValue.
                Return Val(ni.Current.Value.Replace(DecimalSeparator, "."))
            Else
                Return DefaultValue
            End If
        Catch ex As Exception
            Return DefaultValue
        End Try

    End Function
#End Region

#Region "Varie"

#Region "Img"

    ''' <summary>
    ''' Arrays that are Nothing or shorter than 2 bytes give Nothing. Bytes that fail to decode are
    ''' logged and replaced by a 1x1 32-bit premultiplied ARGB bitmap, so callers never get Nothing
    ''' for a decode failure here.
    ''' </summary>
    Public Function ByteArrayToImage(ByVal baImage As Byte()) As Image
        Dim objStream As MemoryStream
        Dim objImg As Image

        If baImage Is Nothing Then Return Nothing
        If baImage.Length < 2 Then Return Nothing

        Try
            objStream = New MemoryStream(baImage)
            ' The second argument turns on embedded color management, so color profile data stored
            ' in the image is applied on load. The stream is not closed, because an Image created
            ' from a stream keeps reading from it.
            objImg = Image.FromStream(objStream, True)
            objStream = Nothing
            Return objImg
        Catch ex As Exception
            LogError(Script.AppName, Script.AppVersion, "cPublic", "ByteArrayToImage", "Error converting bytes in Image", ex.Message, "", False)
            Return New System.Drawing.Bitmap(1, 1, Imaging.PixelFormat.Format32bppPArgb)
        End Try

    End Function

    'Carica un'immagine da un ByteArray, restituisce Nothing in caso di errore
    Public Function ByteArrayToImageEx(ByVal baImage As Byte()) As Image
        Dim objStream As MemoryStream
        Dim objImg As Image

        If baImage Is Nothing Then Return Nothing
        If baImage.Length < 2 Then Return Nothing

        Try
            objStream = New MemoryStream(baImage)
            objImg = Image.FromStream(objStream, True)
            objStream = Nothing
            Return objImg
        Catch ex As Exception
            LogError(Script.AppName, Script.AppVersion, "cPublic", "ByteArrayToImageEx", "Error converting bytes in Image", ex.Message, "", False)
            ' Unlike ByteArrayToImage, a decode failure returns Nothing, so callers can tell bad
            ' data from a valid image; input that is Nothing or shorter than 2 bytes gives Nothing
            ' in both.
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Scans only the direct children of ParentMenu, not nested submenus, and returns the first
    ''' whose Description equals the given text, or Nothing when none does; ParentMenu itself must
    ''' not be Nothing.
    ''' </summary>
    Public Function FindMenuCommand(ByVal ParentMenu As Crownwood.DotNetMagic.Menus.MenuCommand, ByVal Description As String) As Crownwood.DotNetMagic.Menus.MenuCommand
        Dim i As Integer

        For i = 0 To ParentMenu.MenuCommands.Count - 1
            ' Returning from inside the loop means that with duplicate descriptions the lowest
            ' index wins.
            If ParentMenu.MenuCommands.Item(i).Description = Description Then Return ParentMenu.MenuCommands.Item(i)
        Next i
        Return Nothing

    End Function

    ''' <summary>
    ''' True only for finite values: 1.0 / 0.0 gives PositiveInfinity and 0.0 / 0.0 gives NaN, and
    ''' both return False.
    ''' </summary>
    Public Function CheckDouble(ByVal iVal As Double) As Boolean
        If Double.IsInfinity(iVal) Then Return False
        If Double.IsNaN(iVal) Then Return False
        If Double.IsNegativeInfinity(iVal) Then Return False
        If Double.IsPositiveInfinity(iVal) Then Return False
        Return True
    End Function

#End Region

#Region "Colori"
    ''' <summary>Provides a method to create a new Color based upon the given 
    ''' Alpha, Hue, Saturation and Brightness components it contains.</summary>
    ''' <param name="a">The new color's Alpha component.</param>
    ''' <param name="h">The new color's Hue component.</param>
    ''' <param name="s">The new color's Saturation component.</param>
    ''' <param name="b">The new color's Brightness component.</param>
    ''' <returns>The new color.</returns>
    ''' <exception cref="ArgumentOutOfRangeException">Thrown if any of the 
    ''' Alpha, Hue, Saturation or Brightness components lie outside the 
    ''' valid range.</exception>
    Public Function ColorFromAhsb(ByVal a As Integer, ByVal h As Double, _
       ByVal s As Double, ByVal b As Double) As System.Drawing.Color
        'check for a from 0 to 255
        If 0 > a Or 255 < a Then Throw New _
           System.ArgumentOutOfRangeException("a", a, "The value is not valid.")
        'check for H as degrees from 0 to 360
        If 0.0 > h Or 360.0 < h Then Throw New _
           System.ArgumentOutOfRangeException("h", h, "The value is not valid.")
        'check for S and V as fractions from 0 to 1
        If 0.0 > s Or 1.0 < s Then Throw New _
           System.ArgumentOutOfRangeException("s", s, "The value is not valid.")
        ' All four range checks run before any work, so bad input throws
        ' ArgumentOutOfRangeException naming the offending parameter. Hue 360 is accepted and ends
        ' up in Case Else, like 0.
        If 0.0 > b Or 1.0 < b Then Throw New _
           System.ArgumentOutOfRangeException("b", b, "The value is not valid.")
        'if we have a gray then construct a corresponding Color
        Dim c As Color
        ' With zero saturation every channel is brightness scaled to 0–255; for b = 0.5,
        ' CInt(127.5) rounds half to even, so the result is (a, 128, 128, 128).
        If 0.0 = s Then
            c = System.Drawing.Color.FromArgb(a, CInt(b * &HFF), _
               CInt(b * &HFF), CInt(b * &HFF))
            Return c
        End If
        'compute the p, q and t values used to set up RGB components
        Dim fMax, fMid, fMin As Double
        ' fMax and fMin are the largest and smallest channel values as fractions, from the HSL
        ' lightness formulas, so b acts as lightness. For example, b = 0.5 with s = 1 gives fMax =
        ' 1 and fMin = 0 (pure hue), while b = 0.75 with s = 1 gives fMax = 1 and fMin = 0.5 (a
        ' pastel).
        If 0.5 < b Then
            fMax = b - (b * s) + s
            fMin = b + (b * s) - s
        Else
            fMax = b + (b * s)
            fMin = b - (b * s)
        End If
        'get the hue sector
        Dim iSector As Integer = Int32.Parse(CStr(Math.Floor(h / 60.0)))
        ' iSector is already fixed from the unwrapped hue; wrapping hues of 300 and above to
        ' negative values lets sector 5 be measured backwards from red at 0, so h = 330 becomes
        ' -30.
        If 300.0 <= h Then
            h -= 360.0
        End If
        h /= 60.0
        ' The subtraction re-measures h from the primary that owns the sector (red at 0, green at
        ' 2, blue at 4), giving h in [0, 1) for even sectors and [-1, 0) for odd ones. For h = 90:
        ' iSector = 1, h = 1.5, offset 2 * Floor(2 / 2) = 2, so h = -0.5. For h = 330: iSector =
        ' 5, h = -0.5, offset 2 * Floor(0 / 2) = 0, so h stays -0.5.
        h -= 2.0 * Double.Parse(CStr(Math.Floor(((iSector + 1.0F) Mod 6.0F) / 2.0F)))
        'compute the middle RGB component value for this sector
        If 0 = iSector Mod 2 Then
            'we have an even sector
            fMid = h * (fMax - fMin) + fMin
        Else
            'we have an odd sector
            fMid = fMin - h * (fMax - fMin)
        End If
        'sort the vlues
        Dim iMax, iMid, iMin As Integer
        ' CInt rounds halves to even. Continuing h = 90 with s = 1 and b = 0.5, the odd sector
        ' gives fMid = 0 - (-0.5) * 1 = 0.5, so iMax = 255, iMid = 128 and iMin = 0.
        iMax = CInt(fMax * &HFFI)
        iMid = CInt(fMid * &HFFI)
        iMin = CInt(fMin * &HFFI)
        'now, depending on sector, we can put the RGB components in the 
        'right order, asnd return a new Color
        Select Case iSector
            ' Each case places max, mid and min into red, green and blue for one 60-degree sector.
            ' With s = 1 and b = 0.5, h = 90 hits Case 1 and returns (a, 128, 255, 0), and h = 330
            ' hits Case 5 and returns (a, 255, 0, 128).
            Case 1
                Return System.Drawing.Color.FromArgb(a, iMid, iMax, iMin)
            Case 2
                Return System.Drawing.Color.FromArgb(a, iMin, iMax, iMid)
            Case 3
                Return System.Drawing.Color.FromArgb(a, iMin, iMid, iMax)
            Case 4
                Return System.Drawing.Color.FromArgb(a, iMid, iMin, iMax)
            Case 5
                Return System.Drawing.Color.FromArgb(a, iMax, iMin, iMid)
            ' Covers sector 0 and also sector 6, which only h = 360 reaches; that hue wraps to h =
            ' 0, so fMid equals fMin and the color matches h = 0.
            Case Else
                Return System.Drawing.Color.FromArgb(a, iMax, iMid, iMin)
        End Select
    End Function
#End Region

#Region "Shared Methods"
    ''' <summary>
    ''' An empty array is written as length 0 with no data, so ReadBytes can restore Nothing and
    ''' empty arrays as distinct values.
    ''' </summary>
    Public Sub WriteBytes(ByVal BinWriter As BinaryWriter, ByVal bytes As Byte())
        If bytes Is Nothing Then
            ' The literal -1 is an Integer, so this overload writes 4 bytes, matching ReadInt32 in
            ' ReadBytes.
            BinWriter.Write(-1)
        Else
            BinWriter.Write(bytes.Length)
            BinWriter.Write(bytes)
        End If
    End Sub

    ''' <summary>
    ''' The Int32 prefix decides the result: -1 sets b to Nothing, 0 gives an empty array, and any
    ''' other count reads that many bytes. BinaryReader.ReadBytes throws for other negative counts
    ''' and returns a shorter array if the stream ends early.
    ''' </summary>
    Public Sub ReadBytes(ByVal BinReader As BinaryReader, ByRef b As Byte())
        Dim BytesToRead As Int32

        BytesToRead = BinReader.ReadInt32
        If BytesToRead = -1 Then
            b = Nothing
        Else
            b = BinReader.ReadBytes(BytesToRead)
        End If

    End Sub

    ''' <summary>
    ''' Always writes exactly one string, even when the image is Nothing or has no Tag, so the
    ''' stream layout never depends on the image.
    ''' </summary>
    Public Sub WriteImageName(ByVal BinWriter As BinaryWriter, ByVal Img As Image)
        Dim sImgName As String = ""

        Try
            If Not Img Is Nothing Then
                ' With Option Strict Off, Tag is converted to String at run time; a Tag that
                ' cannot be converted throws, and the Catch falls back to an empty name.
                sImgName = Img.Tag
            End If

            If sImgName Is Nothing Then
                sImgName = ""
            End If
        Catch ex As Exception
            sImgName = ""
        End Try

        ' BinaryWriter writes the string with a length prefix, which is what ReadString in
        ' ReadImageName expects.
        BinWriter.Write(sImgName)

    End Sub

    ''' <summary>
    ''' Build selects the stream layout: below 210 no name was stored and nothing is read, otherwise
    ''' one string is read. The string is consumed even when Img is Nothing, so later reads stay
    ''' aligned, and Img is only changed through its Tag, never replaced.
    ''' </summary>
    Public Sub ReadImageName(ByVal BinReader As BinaryReader, ByVal Build As Integer, ByRef Img As Image)
        Dim sImgName As String = ""

        Select Case Build
            Case Is < 210
                sImgName = ""
            Case Else
                sImgName = BinReader.ReadString
        End Select

        If Not Img Is Nothing Then
            Img.Tag = sImgName
        End If


    End Sub

    'converte una stringa in uno stile di tratto
    'usata per farlo tradurre da librerie esterne
    Public Function StringToDashStyle(s As String) As Drawing2D.DashStyle
        ' Each Case calls GetLanguageValue in turn until one matches, so s is compared with text
        ' in the current language, and unmatched text falls to Solid. DashStyleToString uses the
        ' same indices, so text produced there converts back to the same style for the four listed
        ' styles.
        Select Case s
            Case GetLanguageValue(178, "", "", "", "", "", "", "")
                Return Drawing2D.DashStyle.Solid
            Case GetLanguageValue(179, "", "", "", "", "", "", "")
                Return Drawing2D.DashStyle.Dash
            Case GetLanguageValue(180, "", "", "", "", "", "", "")
                Return Drawing2D.DashStyle.Dot
            Case GetLanguageValue(181, "", "", "", "", "", "", "")
                Return Drawing2D.DashStyle.DashDot
            Case Else
                Return Drawing2D.DashStyle.Solid
        End Select
    End Function
    'converte uno stile di tratto in una stringa
    'usata per farlo tradurre da librerie esterne
    Public Function DashStyleToString(d As Drawing2D.DashStyle) As String
        ' Styles without a listed entry, such as DashDotDot or Custom, become the Solid text and
        ' therefore come back as Solid from StringToDashStyle.
        Select Case d
            Case Drawing2D.DashStyle.Solid
                Return GetLanguageValue(178, "", "", "", "", "", "", "")
            Case Drawing2D.DashStyle.Dash
                Return GetLanguageValue(179, "", "", "", "", "", "", "")
            Case Drawing2D.DashStyle.Dot
                Return GetLanguageValue(180, "", "", "", "", "", "", "")
            Case Drawing2D.DashStyle.DashDot
                Return GetLanguageValue(181, "", "", "", "", "", "", "")
            Case Else
                Return GetLanguageValue(178, "", "", "", "", "", "", "")
        End Select
    End Function


    ''' <summary>
    ''' Uses the same lookup scheme as StringToDashStyle, with one index per HatchStyle from 475 to
    ''' 527, and text matching none gives Horizontal. If two indices returned the same text, the
    ''' earlier Case wins, since Select Case stops at the first match.
    ''' </summary>
    Public Function StringToHatchStyle(s As String) As Drawing2D.HatchStyle
        Select Case s
            Case GetLanguageValue(475, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.Horizontal
            Case GetLanguageValue(476, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.Vertical
            Case GetLanguageValue(477, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.ForwardDiagonal
            Case GetLanguageValue(478, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.BackwardDiagonal
            Case GetLanguageValue(479, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.Cross
            Case GetLanguageValue(480, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.DiagonalCross
            Case GetLanguageValue(481, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.Percent05
            Case GetLanguageValue(482, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.Percent10
            Case GetLanguageValue(483, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.Percent20
            Case GetLanguageValue(484, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.Percent25
            Case GetLanguageValue(485, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.Percent30
            Case GetLanguageValue(486, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.Percent40
            Case GetLanguageValue(487, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.Percent50
            Case GetLanguageValue(488, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.Percent60
            Case GetLanguageValue(489, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.Percent70
            Case GetLanguageValue(490, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.Percent75
            Case GetLanguageValue(491, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.Percent80
            Case GetLanguageValue(492, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.Percent90
            Case GetLanguageValue(493, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.LightDownwardDiagonal
            Case GetLanguageValue(494, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.LightUpwardDiagonal
            Case GetLanguageValue(495, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.DarkDownwardDiagonal
            Case GetLanguageValue(496, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.DarkUpwardDiagonal
            Case GetLanguageValue(497, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.WideDownwardDiagonal
            Case GetLanguageValue(498, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.WideUpwardDiagonal
            Case GetLanguageValue(499, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.LightVertical
            Case GetLanguageValue(500, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.LightHorizontal
            Case GetLanguageValue(501, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.NarrowVertical
            Case GetLanguageValue(502, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.NarrowHorizontal
            Case GetLanguageValue(503, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.DarkVertical
            Case GetLanguageValue(504, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.DarkHorizontal
            Case GetLanguageValue(505, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.DashedDownwardDiagonal
            Case GetLanguageValue(506, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.DashedUpwardDiagonal
            Case GetLanguageValue(507, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.DashedHorizontal
            Case GetLanguageValue(508, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.DashedVertical
            Case GetLanguageValue(509, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.SmallConfetti
            Case GetLanguageValue(510, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.LargeConfetti
            Case GetLanguageValue(511, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.ZigZag
            Case GetLanguageValue(512, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.Wave
            Case GetLanguageValue(513, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.DiagonalBrick
            Case GetLanguageValue(514, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.HorizontalBrick
            Case GetLanguageValue(515, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.Weave
            Case GetLanguageValue(516, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.Plaid
            Case GetLanguageValue(517, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.Divot
            Case GetLanguageValue(518, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.DottedGrid
            Case GetLanguageValue(519, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.DottedDiamond
            Case GetLanguageValue(520, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.Shingle
            Case GetLanguageValue(521, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.Trellis
            Case GetLanguageValue(522, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.Sphere
            Case GetLanguageValue(523, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.SmallGrid
            Case GetLanguageValue(524, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.SmallCheckerBoard
            Case GetLanguageValue(525, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.LargeCheckerBoard
            Case GetLanguageValue(526, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.OutlinedDiamond
            Case GetLanguageValue(527, "", "", "", "", "", "", "")
                Return Drawing2D.HatchStyle.SolidDiamond
            Case Else
                Return Drawing2D.HatchStyle.Horizontal
        End Select
    End Function


#End Region

#End Region

End Class
