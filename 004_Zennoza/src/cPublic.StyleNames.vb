' Gathers cPublic helpers that turn drawing styles, file sizes, colours and property values into
' display or stored text and back, plus a few actions on files, printers and images. The localized
' texts come from GetLanguageValue, called with an id and seven empty strings. The converters
' compare their input against those results, so they recognise only text in the form
' GetLanguageValue currently returns. HatchStyleToString hands out the texts for ids 475 to 527,
' PropertyStringToLangId stores any of those texts as "#" plus its id, and LangIdToPropertyString
' turns that back into the text.
Option Strict Off
Option Explicit On

Imports Zennoza.Shared
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Text.Encoding
Imports System.IO
Imports Microsoft.Win32
Imports VeldaRix
Imports System.Data.SQLite

Partial Public Class cPublic

    ''' <summary>
    ''' Maps a hatch style to its localized name through consecutive ids 475 to 527, in the order
    ''' the cases are listed. Any value not listed, such as an integer cast to HatchStyle, reaches
    ''' Case Else and returns NoneValue. PropertyStringToLangId searches the same id range, so a
    ''' name produced here is stored in marker form: Cross gives the text of 479, which is stored as
    ''' "#479".
    ''' </summary>
    Public Function HatchStyleToString(ByVal h As HatchStyle) As String

        ' The ids must stay consecutive and within 475 to 527, because PropertyStringToLangId
        ' finds hatch names with a loop over exactly that range; an id outside it would never be
        ' stored in marker form.
        Const HorizontalId As Integer = 475
        Const VerticalId As Integer = 476
        Const ForwardDiagonalId As Integer = 477
        Const BackwardDiagonalId As Integer = 478
        Const CrossId As Integer = 479
        Const DiagonalCrossId As Integer = 480
        Const Percent05Id As Integer = 481
        Const Percent10Id As Integer = 482
        Const Percent20Id As Integer = 483
        Const Percent25Id As Integer = 484
        Const Percent30Id As Integer = 485
        Const Percent40Id As Integer = 486
        Const Percent50Id As Integer = 487
        Const Percent60Id As Integer = 488
        Const Percent70Id As Integer = 489
        Const Percent75Id As Integer = 490
        Const Percent80Id As Integer = 491
        Const Percent90Id As Integer = 492
        Const LightDownwardDiagonalId As Integer = 493
        Const LightUpwardDiagonalId As Integer = 494
        Const DarkDownwardDiagonalId As Integer = 495
        Const DarkUpwardDiagonalId As Integer = 496
        Const WideDownwardDiagonalId As Integer = 497
        Const WideUpwardDiagonalId As Integer = 498
        Const LightVerticalId As Integer = 499
        Const LightHorizontalId As Integer = 500
        Const NarrowVerticalId As Integer = 501
        Const NarrowHorizontalId As Integer = 502
        Const DarkVerticalId As Integer = 503
        Const DarkHorizontalId As Integer = 504
        Const DashedDownwardDiagonalId As Integer = 505
        Const DashedUpwardDiagonalId As Integer = 506
        Const DashedHorizontalId As Integer = 507
        Const DashedVerticalId As Integer = 508
        Const SmallConfettiId As Integer = 509
        Const LargeConfettiId As Integer = 510
        Const ZigZagId As Integer = 511
        Const WaveId As Integer = 512
        Const DiagonalBrickId As Integer = 513
        Const HorizontalBrickId As Integer = 514
        Const WeaveId As Integer = 515
        Const PlaidId As Integer = 516
        Const DivotId As Integer = 517
        Const DottedGridId As Integer = 518
        Const DottedDiamondId As Integer = 519
        Const ShingleId As Integer = 520
        Const TrellisId As Integer = 521
        Const SphereId As Integer = 522
        Const SmallGridId As Integer = 523
        Const SmallCheckerBoardId As Integer = 524
        Const LargeCheckerBoardId As Integer = 525
        Const OutlinedDiamondId As Integer = 526
        Const SolidDiamondId As Integer = 527

        Select Case h

            Case HatchStyle.Horizontal
                HatchStyleToString = GetLanguageValue(HorizontalId, "", "", "", "", "", "", "")

            Case HatchStyle.Vertical
                HatchStyleToString = GetLanguageValue(VerticalId, "", "", "", "", "", "", "")

            Case HatchStyle.ForwardDiagonal
                HatchStyleToString = GetLanguageValue(ForwardDiagonalId, "", "", "", "", "", "", "")

            Case HatchStyle.BackwardDiagonal
                HatchStyleToString = GetLanguageValue(BackwardDiagonalId, "", "", "", "", "", "", "")

            Case HatchStyle.Cross
                HatchStyleToString = GetLanguageValue(CrossId, "", "", "", "", "", "", "")

            Case HatchStyle.DiagonalCross
                HatchStyleToString = GetLanguageValue(DiagonalCrossId, "", "", "", "", "", "", "")

            Case HatchStyle.Percent05
                HatchStyleToString = GetLanguageValue(Percent05Id, "", "", "", "", "", "", "")

            Case HatchStyle.Percent10
                HatchStyleToString = GetLanguageValue(Percent10Id, "", "", "", "", "", "", "")

            Case HatchStyle.Percent20
                HatchStyleToString = GetLanguageValue(Percent20Id, "", "", "", "", "", "", "")

            Case HatchStyle.Percent25
                HatchStyleToString = GetLanguageValue(Percent25Id, "", "", "", "", "", "", "")

            Case HatchStyle.Percent30
                HatchStyleToString = GetLanguageValue(Percent30Id, "", "", "", "", "", "", "")

            Case HatchStyle.Percent40
                HatchStyleToString = GetLanguageValue(Percent40Id, "", "", "", "", "", "", "")

            Case HatchStyle.Percent50
                HatchStyleToString = GetLanguageValue(Percent50Id, "", "", "", "", "", "", "")

            Case HatchStyle.Percent60
                HatchStyleToString = GetLanguageValue(Percent60Id, "", "", "", "", "", "", "")

            Case HatchStyle.Percent70
                HatchStyleToString = GetLanguageValue(Percent70Id, "", "", "", "", "", "", "")

            Case HatchStyle.Percent75
                HatchStyleToString = GetLanguageValue(Percent75Id, "", "", "", "", "", "", "")

            Case HatchStyle.Percent80
                HatchStyleToString = GetLanguageValue(Percent80Id, "", "", "", "", "", "", "")

            Case HatchStyle.Percent90
                HatchStyleToString = GetLanguageValue(Percent90Id, "", "", "", "", "", "", "")

            Case HatchStyle.LightDownwardDiagonal
                HatchStyleToString = GetLanguageValue(LightDownwardDiagonalId, "", "", "", "", "", "", "")

            Case HatchStyle.LightUpwardDiagonal
                HatchStyleToString = GetLanguageValue(LightUpwardDiagonalId, "", "", "", "", "", "", "")

            Case HatchStyle.DarkDownwardDiagonal
                HatchStyleToString = GetLanguageValue(DarkDownwardDiagonalId, "", "", "", "", "", "", "")

            Case HatchStyle.DarkUpwardDiagonal
                HatchStyleToString = GetLanguageValue(DarkUpwardDiagonalId, "", "", "", "", "", "", "")

            Case HatchStyle.WideDownwardDiagonal
                HatchStyleToString = GetLanguageValue(WideDownwardDiagonalId, "", "", "", "", "", "", "")

            Case HatchStyle.WideUpwardDiagonal
                HatchStyleToString = GetLanguageValue(WideUpwardDiagonalId, "", "", "", "", "", "", "")

            Case HatchStyle.LightVertical
                HatchStyleToString = GetLanguageValue(LightVerticalId, "", "", "", "", "", "", "")

            Case HatchStyle.LightHorizontal
                HatchStyleToString = GetLanguageValue(LightHorizontalId, "", "", "", "", "", "", "")

            Case HatchStyle.NarrowVertical
                HatchStyleToString = GetLanguageValue(NarrowVerticalId, "", "", "", "", "", "", "")

            Case HatchStyle.NarrowHorizontal
                HatchStyleToString = GetLanguageValue(NarrowHorizontalId, "", "", "", "", "", "", "")

            Case HatchStyle.DarkVertical
                HatchStyleToString = GetLanguageValue(DarkVerticalId, "", "", "", "", "", "", "")

            Case HatchStyle.DarkHorizontal
                HatchStyleToString = GetLanguageValue(DarkHorizontalId, "", "", "", "", "", "", "")

            Case HatchStyle.DashedDownwardDiagonal
                HatchStyleToString = GetLanguageValue(DashedDownwardDiagonalId, "", "", "", "", "", "", "")

            Case HatchStyle.DashedUpwardDiagonal
                HatchStyleToString = GetLanguageValue(DashedUpwardDiagonalId, "", "", "", "", "", "", "")

            Case HatchStyle.DashedHorizontal
                HatchStyleToString = GetLanguageValue(DashedHorizontalId, "", "", "", "", "", "", "")

            Case HatchStyle.DashedVertical
                HatchStyleToString = GetLanguageValue(DashedVerticalId, "", "", "", "", "", "", "")

            Case HatchStyle.SmallConfetti
                HatchStyleToString = GetLanguageValue(SmallConfettiId, "", "", "", "", "", "", "")

            Case HatchStyle.LargeConfetti
                HatchStyleToString = GetLanguageValue(LargeConfettiId, "", "", "", "", "", "", "")

            Case HatchStyle.ZigZag
                HatchStyleToString = GetLanguageValue(ZigZagId, "", "", "", "", "", "", "")

            Case HatchStyle.Wave
                HatchStyleToString = GetLanguageValue(WaveId, "", "", "", "", "", "", "")

            Case HatchStyle.DiagonalBrick
                HatchStyleToString = GetLanguageValue(DiagonalBrickId, "", "", "", "", "", "", "")

            Case HatchStyle.HorizontalBrick
                HatchStyleToString = GetLanguageValue(HorizontalBrickId, "", "", "", "", "", "", "")

            Case HatchStyle.Weave
                HatchStyleToString = GetLanguageValue(WeaveId, "", "", "", "", "", "", "")

            Case HatchStyle.Plaid
                HatchStyleToString = GetLanguageValue(PlaidId, "", "", "", "", "", "", "")

            Case HatchStyle.Divot
                HatchStyleToString = GetLanguageValue(DivotId, "", "", "", "", "", "", "")

            Case HatchStyle.DottedGrid
                HatchStyleToString = GetLanguageValue(DottedGridId, "", "", "", "", "", "", "")

            Case HatchStyle.DottedDiamond
                HatchStyleToString = GetLanguageValue(DottedDiamondId, "", "", "", "", "", "", "")

            Case HatchStyle.Shingle
                HatchStyleToString = GetLanguageValue(ShingleId, "", "", "", "", "", "", "")

            Case HatchStyle.Trellis
                HatchStyleToString = GetLanguageValue(TrellisId, "", "", "", "", "", "", "")

            Case HatchStyle.Sphere
                HatchStyleToString = GetLanguageValue(SphereId, "", "", "", "", "", "", "")

            Case HatchStyle.SmallGrid
                HatchStyleToString = GetLanguageValue(SmallGridId, "", "", "", "", "", "", "")

            Case HatchStyle.SmallCheckerBoard
                HatchStyleToString = GetLanguageValue(SmallCheckerBoardId, "", "", "", "", "", "", "")

            Case HatchStyle.LargeCheckerBoard
                HatchStyleToString = GetLanguageValue(LargeCheckerBoardId, "", "", "", "", "", "", "")

            Case HatchStyle.OutlinedDiamond
                HatchStyleToString = GetLanguageValue(OutlinedDiamondId, "", "", "", "", "", "", "")

            Case HatchStyle.SolidDiamond
                HatchStyleToString = GetLanguageValue(SolidDiamondId, "", "", "", "", "", "", "")

            Case Else
                HatchStyleToString = NoneValue

        End Select

    End Function

    ''' <summary>
    ''' Turns a localized direction text back into a number by comparing it with the texts of ids
    ''' 188, 189 and 190, giving -1, 1 and 2. Unknown text also gives -1, the same as id 188, so a
    ''' caller cannot tell the two apart. If two ids share the same text, the earlier case wins.
    ''' </summary>
    Public Function StringToDirectionStyle(ByVal s As String) As Integer

        Select Case s

            Case GetLanguageValue(188, "", "", "", "", "", "", "")
                StringToDirectionStyle = -1

            Case GetLanguageValue(189, "", "", "", "", "", "", "")
                StringToDirectionStyle = 1

            Case GetLanguageValue(190, "", "", "", "", "", "", "")
                StringToDirectionStyle = 2

            Case Else
                StringToDirectionStyle = -1

        End Select

    End Function

    ''' <summary>
    ''' Converts a single font style to its integer code. Only exact single values match, so a
    ''' combined style such as Bold Or Italic (3) reaches Case Else and comes back as 0, losing both
    ''' flags.
    ''' </summary>
    Public Function FontStyleToInteger(ByVal Value As FontStyle) As Integer

        ' These codes equal the numeric values of the FontStyle members, so for a single style the
        ' result is the enum's own value.
        Const RegularInteger As Integer = 0
        Const BoldInteger As Integer = 1
        Const ItalicInteger As Integer = 2
        Const UnderlineInteger As Integer = 4
        Const StrikeoutInteger As Integer = 8

        Select Case Value
            Case FontStyle.Regular
                Return RegularInteger

            Case FontStyle.Bold
                Return BoldInteger

            Case FontStyle.Italic
                Return ItalicInteger

            Case FontStyle.Underline
                Return UnderlineInteger

            Case FontStyle.Strikeout
                Return StrikeoutInteger

            Case Else
                Return RegularInteger

        End Select

    End Function

    ''' <summary>
    ''' Reverses FontStyleToInteger for the five single codes 0, 1, 2, 4 and 8. Any other integer,
    ''' including a combination such as 5, returns Regular, so a round trip keeps only single
    ''' styles.
    ''' </summary>
    Public Function IntegerToFontStyle(ByVal Value As Integer) As FontStyle

        Const RegularInteger As Integer = 0
        Const BoldInteger As Integer = 1
        Const ItalicInteger As Integer = 2
        Const UnderlineInteger As Integer = 4
        Const StrikeoutInteger As Integer = 8

        Select Case Value
            Case RegularInteger
                Return FontStyle.Regular

            Case BoldInteger
                Return FontStyle.Bold

            Case ItalicInteger
                Return FontStyle.Italic

            Case UnderlineInteger
                Return FontStyle.Underline

            Case StrikeoutInteger
                Return FontStyle.Strikeout

            Case Else
                Return FontStyle.Regular

        End Select

    End Function

    ''' <summary>
    ''' Turns Nothing into an empty string so callers can use string members on the result without a
    ''' null check; any other value, including an empty one, passes through unchanged.
    ''' </summary>
    Public Function CheckString(ByVal iValue As String) As String

        If iValue Is Nothing Then Return ""
        Return iValue

    End Function

    ''' <summary>
    ''' Rotates the image by Bearing degrees about its centre onto a transparent bitmap at least twice
    ''' as wide and twice as high, and at least as large as the image diagonal in both directions, so
    ''' any angle fits without clipping. The caller owns and must dispose
    ''' the returned bitmap. A zero-sized input makes the Bitmap constructor throw.
    ''' </summary>
    Public Function RotateImage(ByVal InputImage As Image, ByVal Bearing As Double) As Image

        Dim w As Single = InputImage.Width
        Dim h As Single = InputImage.Height

        ' Half the diagonal is the distance from the image centre to each corner. It stays the
        ' same at every bearing and sets how far the top-left corner sits from the canvas centre.
        Dim hypotenuse As Single = System.Math.Sqrt(System.Math.Pow(w, 2) + System.Math.Pow(h, 2)) / 2
        ' Angle of the diagonal from the top-left to the bottom-right corner; for 100x50 it is
        ' atan(0.5), about 0.464 radians. Adding the bearing to it gives the direction from the
        ' rotated top-left corner to the centre.
        Dim radians As Single = System.Math.Atan(h / w)

        ' The canvas uses premultiplied 32-bit ARGB and is cleared to transparent, so the area
        ' outside the rotated image stays see-through.
        Dim newImage As Bitmap = New Bitmap(System.Math.Max(InputImage.Width * 2, CInt(System.Math.Ceiling(hypotenuse * 2))), System.Math.Max(InputImage.Height * 2, CInt(System.Math.Ceiling(hypotenuse * 2))), System.Drawing.Imaging.PixelFormat.Format32bppPArgb)
        Dim g As Graphics = Graphics.FromImage(newImage)
        g.Clear(Color.Transparent)

        ' Converts degrees to radians. Positive bearings turn clockwise on screen because the y
        ' axis points down.
        Dim finalBearing As Double = Bearing / (180 / System.Math.PI)
        Dim finalRadians As Single = finalBearing + radians

        Dim cX As Single = newImage.Width / 2
        Dim cY As Single = newImage.Height / 2

        Dim aX As Single = System.Math.Cos(finalRadians) * hypotenuse
        Dim aY As Single = System.Math.Sin(finalRadians) * hypotenuse

        ' Worked example: 100x50 at bearing 0 gives a 200x112 canvas, aX=50 and aY=25, so the
        ' top-left lands at (50,31) and the image is centred at (100,56).
        cX -= aX
        cY -= aY

        ' Top-right corner: the top edge, as long as the width, runs from the top-left corner
        ' along the bearing.
        Dim bX As Single = cX + InputImage.Width * System.Math.Cos(finalBearing)
        Dim bY As Single = cY + InputImage.Width * System.Math.Sin(finalBearing)

        ' Bottom-left corner: the left edge, as long as the height, runs perpendicular to the top
        ' edge. At bearing 90 the 100x50 example gives corners (125,6), (125,106) and (75,6), so
        ' the image spans x 75 to 125 and y 6 to 106, still centred at (100,56).
        Dim dX As Single = cX - InputImage.Height * System.Math.Sin(finalBearing)
        Dim dY As Single = cY + InputImage.Height * System.Math.Cos(finalBearing)

        ' Option Strict Off lets the Single coordinates convert to Integer here, rounding each
        ' corner to a whole pixel.
        Dim p(2) As Point
        p(0) = New Point(cX, cY)
        p(1) = New Point(bX, bY)
        p(2) = New Point(dX, dY)

        ' DrawImage with three points maps the image's upper-left, upper-right and lower-left
        ' corners onto them and infers the fourth, which rotates the image without touching the
        ' Graphics transform.
        g.DrawImage(InputImage, p)
        g.Dispose()
        Return newImage

    End Function

    ''' <summary>
    ''' Opens a file according to its extension: projects go to OpenProject, print scripts to the
    ''' advanced print window, and anything else to the operating system. The extension is
    ''' upper-cased first, so ".qt2" and ".QT2" both match, and a file with no extension gets an
    ''' empty string and takes the Else branch. A Nothing path makes GetExtension return Nothing, so
    ''' ToUpper throws before any branch runs.
    ''' </summary>
    Public Function RunFile(ByVal Path As String, Optional ByVal Args As String = "") As Boolean

        Select Case IO.Path.GetExtension(Path).ToUpper

            Case cDocumentEx.Extension, cDocumentEx.ZipExtension

                ' Un project

                RunFile = OpenProject(Path, False, True)

            Case cPrintScript.Extension

                ' Un PrintScript

                PrepareAdvancedPrint()
                ' PrepareAdvancedPrint runs first so that the print form can exist. If the form is
                ' still Nothing, the script is not opened, yet this branch reports True either
                ' way.
                If AdvancedPrintForm IsNot Nothing Then AdvancedPrintForm.OpenPrintScript(Path)
                RunFile = True 'open print script returns nothing...

            Case Else

                ' Tout autre type de fichier

                Try

                    ' Args is passed as the command-line arguments. ErrorDialog asks the shell to
                    ' show its own dialog when the file cannot be started; any exception raised is
                    ' logged below and turned into False.
                    Dim i As New ProcessStartInfo(Path, Args)
                    i.ErrorDialog = True

                    Process.Start(i)
                    RunFile = True

                Catch ex As Exception

                    LogError(Script.ErrorItemText, Script.FunctionErrorText, "cPublic", "RunFile", "Error", ex.Message, Path, False)

                    Return False

                End Try

        End Select

    End Function

    ''' <summary>
    ''' Picks a unit by comparing Size divided by 1024 against 1000, 10^6 and 10^9, then formats
    ''' with one decimal in the current culture. For example, 500 gives "500 B" and 1536 gives "1.5
    ''' KB". Exactly 1,024,000 bytes (1000 KB) moves to megabytes as 1,024,000/1,048,576 = 0.98,
    ''' shown as "1.0 MB". Sizes of 1024 × 10^9 bytes or more return an empty string, and negative
    ''' sizes stay in the byte branch.
    ''' </summary>
    Public Function ConvertFileSizeToString(ByVal Size As Long) As String

        Try

            Const KbSize As Integer = 1024
            Const MbSize As Integer = KbSize * KbSize

            If Size < KbSize Then
                ' < 1Kb
                ConvertFileSizeToString = Size.ToString("0") & Constants.cByte
            ElseIf Size / KbSize < 1000 Then
                ' < 1000 Kb
                ConvertFileSizeToString = (Size / KbSize).ToString("0.0") & Constants.cKb
            ElseIf Size / KbSize < 1000000 Then
                ' < 1000 Mb
                ConvertFileSizeToString = (Size / MbSize).ToString("0.0") & Constants.cMb
            ElseIf Size / KbSize < 10 ^ 9 Then
                ' < 1000 Gb
                ConvertFileSizeToString = (Size / MbSize / KbSize).ToString("0.0") & Constants.cGb
            Else
                ConvertFileSizeToString = ""
            End If

        Catch ex As Exception

            ' If formatting throws, falls back to the plain byte count without a unit.
            ConvertFileSizeToString = Size.ToString

        End Try

    End Function

    ''' <summary>
    ''' Checks a printer name by assigning it to a fresh PrintDocument's settings and reading
    ''' IsValid, which reports whether the name matches an installed printer. Any exception is
    ''' logged and gives False.
    ''' </summary>
    Public Function IsPrinterValid(ByVal PrinterName As String) As Boolean

        Dim result As Boolean = False

        Try

            Dim pd As New System.Drawing.Printing.PrintDocument
            pd.PrinterSettings.PrinterName = PrinterName
            result = pd.PrinterSettings.IsValid
            pd.Dispose()

        Catch ex As Exception

            LogError(Script.ErrorItemText, Script.FunctionErrorText, "cPublic", "IsPrinterValid", "Error", ex.Message, PrinterName, False)

            Return False

        End Try

        IsPrinterValid = result

    End Function

    ''' <summary>
    ''' Shows HTML in a modal browser window by writing it to a file in the temporary folder and
    ''' navigating to that file; the call blocks until the user closes the window. The file stays on
    ''' disk afterwards and is replaced by the next call with the same name.
    ''' </summary>
    Public Sub ShowHtml(FormName As String, FileName As String, Html As String)

        ' FileName is appended to whatever TemporaryFolder returns, with no separator added here.
        Dim tempPath As String = TemporaryFolder() & FileName

        Try
            ' A failed delete is ignored. The StreamWriter below then overwrites the file anyway,
            ' or throws if the file is still locked.
            If File.Exists(tempPath) Then File.Delete(tempPath)
        Catch ex As Exception
        End Try

        ' StreamWriter writes UTF-8 by default. Write errors are not caught, so they reach the
        ' caller before the window opens.
        Dim SWeb As New StreamWriter(tempPath)
        SWeb.Write(Html)
        SWeb.Flush()
        SWeb.Close()

        Dim frmBrowser As New frmBrowser
        frmBrowser.Text = FormName
        frmBrowser.WebBrowser.Navigate(tempPath)
        ' With the main form as owner, the browser stays modal to it; Dispose runs only after the
        ' dialog closes.
        frmBrowser.ShowDialog(GetMainForm)
        frmBrowser.Dispose()

    End Sub

    ''' <summary>
    ''' Keeps HTML table cells from collapsing: Nothing becomes a non-breaking space and an empty
    ''' string becomes a dash, so the two cases stay distinguishable. Other text is returned as is,
    ''' without HTML escaping.
    ''' </summary>
    Public Function PrepareHtmlEmptyValue(ByVal iValue As String) As String

        If iValue Is Nothing Then
            Return cEmpty
        ElseIf iValue = "" Then
            Return "-"
        Else
            Return iValue
        End If

    End Function

    ''' <summary>
    ''' Converts a property's displayed text into its stored form, testing branches in order so the
    ''' first matching text wins. Ids 137 to 141 map to 178 to 182, and 178 to 181 map back to 137
    ''' to 140, so those texts swap; the text of 182 matches none of these branches and falls to the
    ''' final default. Hatch names become "#" plus their id. The texts of 188 to 190 stay as they
    ''' are, and 1209 to 1211 collapse onto them. Anything unmatched returns the text of 188.
    ''' </summary>
    Public Function PropertyStringToLangId(ByVal Value As String) As String

        If Value = GetLanguageValue(137, "", "", "", "", "", "", "") Then

            Return GetLanguageValue(178, "", "", "", "", "", "", "")

        ElseIf Value = GetLanguageValue(138, "", "", "", "", "", "", "") Then

            Return GetLanguageValue(179, "", "", "", "", "", "", "")

        ElseIf Value = GetLanguageValue(139, "", "", "", "", "", "", "") Then

            Return GetLanguageValue(180, "", "", "", "", "", "", "")

        ElseIf Value = GetLanguageValue(140, "", "", "", "", "", "", "") Then

            Return GetLanguageValue(181, "", "", "", "", "", "", "")

        ElseIf Value = GetLanguageValue(141, "", "", "", "", "", "", "") Then

            Return GetLanguageValue(182, "", "", "", "", "", "", "")

        ElseIf Value = GetLanguageValue(178, "", "", "", "", "", "", "") Then

            Return GetLanguageValue(137, "", "", "", "", "", "", "")

        ElseIf Value = GetLanguageValue(179, "", "", "", "", "", "", "") Then

            Return GetLanguageValue(138, "", "", "", "", "", "", "")

        ElseIf Value = GetLanguageValue(180, "", "", "", "", "", "", "") Then

            Return GetLanguageValue(139, "", "", "", "", "", "", "")

        ElseIf Value = GetLanguageValue(181, "", "", "", "", "", "", "") Then

            Return GetLanguageValue(140, "", "", "", "", "", "", "")

        ElseIf Value = GetLanguageValue(459, "", "", "", "", "", "", "") Then

            Return GetLanguageValue(528, "", "", "", "", "", "", "")

        Else

            ' Searches the hatch-name range used by HatchStyleToString, calling GetLanguageValue
            ' up to 53 times. For example, text equal to the text of id 480 returns "#480", which
            ' LangIdToPropertyString later turns back into that text.
            For Id As Integer = 475 To 527
                If Value = GetLanguageValue(Id, "", "", "", "", "", "", "") Then Return cLanguageMarker & Id.ToString
            Next

            ' Reached only when the text is not a hatch name. Several of the inputs below
            ' normalise to the texts of 188, 189 or 190, the three direction texts
            ' StringToDirectionStyle understands.
            If Value = GetLanguageValue(188, "", "", "", "", "", "", "") Then

                Return GetLanguageValue(188, "", "", "", "", "", "", "")

            ElseIf Value = GetLanguageValue(189, "", "", "", "", "", "", "") Then

                Return GetLanguageValue(189, "", "", "", "", "", "", "")

            ElseIf Value = GetLanguageValue(190, "", "", "", "", "", "", "") Then

                Return GetLanguageValue(190, "", "", "", "", "", "", "")

            ElseIf Value = GetLanguageValue(1209, "", "", "", "", "", "", "") Then

                Return GetLanguageValue(188, "", "", "", "", "", "", "")

            ElseIf Value = GetLanguageValue(1210, "", "", "", "", "", "", "") Then

                Return GetLanguageValue(189, "", "", "", "", "", "", "")

            ElseIf Value = GetLanguageValue(1211, "", "", "", "", "", "", "") Then

                Return GetLanguageValue(190, "", "", "", "", "", "", "")

            ElseIf Value = GetLanguageValue(1276, "", "", "", "", "", "", "") Then

                Return GetLanguageValue(1277, "", "", "", "", "", "", "")

            ElseIf Value = GetLanguageValue(1756, "", "", "", "", "", "", "") Then

                Return GetLanguageValue(1758, "", "", "", "", "", "", "")

            ElseIf Value = GetLanguageValue(1757, "", "", "", "", "", "", "") Then

                Return GetLanguageValue(1759, "", "", "", "", "", "", "")

            Else

                Return GetLanguageValue(188, "", "", "", "", "", "", "")

            End If

        End If

    End Function

    ''' <summary>
    ''' Reverses the marker form: a value starting with "#" is read as an id and replaced by that
    ''' id's text. Values without the marker, such as those PropertyStringToLangId returns for
    ''' non-hatch texts, pass through untouched. Nothing and empty input give an empty string.
    ''' </summary>
    Public Function LangIdToPropertyString(ByVal Value As String) As String

        Try

            Dim Id As Integer = -1

            If Value Is Nothing Then
                Return ""
            ElseIf Value.Length < 1 Then
                Return ""
            ElseIf Value.Substring(0, 1) = cLanguageMarker Then
                ' Val reads digits up to the first character it cannot parse, so "#480" gives 480,
                ' "#12abc" gives 12 and "#" alone gives 0. A value too large for Integer, such as
                ' "#1e10", makes CInt throw; the Catch logs it and returns the text of 188.
                Id = CInt(Val(Value.Substring(1)))
                ' Zero or negative ids, for instance from "#" or "#-3", fall back to the text of
                ' 188 instead of being looked up.
                If Id < 1 Then
                    Return GetLanguageValue(188, "", "", "", "", "", "", "")
                Else
                    Return GetLanguageValue(Id, "", "", "", "", "", "", "")
                End If
            Else
                Return Value
            End If

        Catch ex As Exception

            LogError(Script.ErrorItemText, Script.FunctionErrorText, "cPublic", "LangIdToPropertyString", "Error", ex.Message, Value, False)

            Return GetLanguageValue(188, "", "", "", "", "", "", "")

        End Try

    End Function

    ''' <summary>
    ''' Replaces every "&lt;%" with a backslash, and when the value starts with "&lt;%" one more
    ''' backslash is prepended, giving a double leading backslash. For example, "a&lt;%b" becomes
    ''' "a\b" and "&lt;%srv&lt;%x" becomes "\\srv\x". Nothing gives an empty string, and values
    ''' shorter than two characters cannot contain the marker, so they return unchanged.
    ''' </summary>
    Public Function PrepareFolder(ByVal Value As String) As String

        If Value Is Nothing Then

            Return ""

        ElseIf Value = "" Then

            Return Value

        ElseIf Value.Length < 2 Then

            Return Value

        Else

            If Value.Substring(0, 2) = "<%" Then
                Value = Value.Replace("<%", "\")
                Value = "\" & Value
            Else
                Value = Value.Replace("<%", "\")
            End If
            Return Value

        End If

    End Function

    ''' <summary>
    ''' Builds an eight-digit hex string in alpha, blue, green, red order, where alpha is 255 minus
    ''' iTransparency; the colour's own alpha is not used. Red (255,0,0) with transparency 0 gives
    ''' "FF0000FF", and transparency 255 gives alpha "00". The alpha part has two digits only for
    ''' transparency 0 to 255; 300 gives -45, which formats as eight hex digits.
    ''' </summary>
    Public Function ColorToGEScriptFormat(ByVal iColor As Color, ByVal iTransparency As Integer) As String
        Return (255 - iTransparency).ToString("X").PadLeft(2, "0") + iColor.B.ToString("X").PadLeft(2, "0") + iColor.G.ToString("X").PadLeft(2, "0") + iColor.R.ToString("X").PadLeft(2, "0")
    End Function


    ''' <summary>File extensions that RunFile opens (upper case, with the dot): a project (QT2) and a zipped one.</summary>
    Private NotInheritable Class cDocumentEx
        Public Const Extension As String = ".QT2"
        Public Const ZipExtension As String = ".ZIP"
    End Class

    ''' <summary>File extension of an advanced-print script, which RunFile opens in the print window.</summary>
    Private NotInheritable Class cPrintScript
        Public Const Extension As String = ".QPS"
    End Class

    ''' <summary>Unit suffixes of ConvertFileSizeToString.</summary>
    Private NotInheritable Class Constants
        Public Const [cByte] As String = " B"
        Public Const cKb As String = " KB"
        Public Const cMb As String = " MB"
        Public Const cGb As String = " GB"
    End Class

    ' What PrepareHtmlEmptyValue writes for a missing value: an empty HTML cell.
    Private Const cEmpty As String = "&nbsp;"

    ' Leads a property value stored as a language id (PropertyStringToLangId, LangIdToPropertyString).
    Private Const cLanguageMarker As String = "#"
End Class
