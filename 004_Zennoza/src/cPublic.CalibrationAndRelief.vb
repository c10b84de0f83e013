' Reads and writes a small XML calibration file that pairs two image pixels with map coordinates,
' and uses it to register a user map image. LoadUserMapQCT finds the calibration file beside the
' image and calls LoadCalibrationFile. It then calls CalibrateUserMap, converts the resulting
' corners to WGS84 and adds a cUserMap to UserMaps. SaveCalibrationFile writes exactly the element
' and attribute layout that LoadCalibrationFile reads back. DrawShadedRelief samples altitudes
' over the visible window into a temporary tab-separated grid file, has ReliefShading shade it,
' and draws the shaded image onto the given Graphics. Two small subs open point-entry dialogs.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Data
Imports System.Xml
Imports VeldaRix
Imports QuareRo
Imports System.Timers
Imports QuoMtp
Imports System.Runtime.InteropServices
Imports Brejc.Geometry
Imports Brejc.DemLibrary
Imports Brejc.DemLibrary.Surfaces
Imports Brejc.DemLibrary.Shading
Imports System.Windows.Forms
Imports DravaRex
Imports Microsoft.VisualBasic.FileIO
Imports ChilkatDotNet2
Imports System.Xml.XPath
Imports System.Web
Imports ReliefShading

Partial Public Class cPublic

    ''' <summary>
    ''' Returns True only when every required node was read; any other failure is logged with the
    ''' file name and gives False. A missing "_" attribute reads as 0 through Val, and missing
    ''' coordinate attributes come back as empty strings. Coordinates are returned exactly as
    ''' stored, with '.' as the decimal point.
    ''' </summary>
    Public Function LoadCalibrationFile(ByVal QCTFile As String, ByRef MapProjectionCrdSysId As Integer, ByRef CalibrationPointsCrdSysId As Integer, ByRef Pts1Xpix As Integer, ByRef Pts1Ypix As Integer, ByRef Pts1Xcrd As String, ByRef Pts1Ycrd As String, ByRef Pts2Xpix As Integer, ByRef Pts2Ypix As Integer, ByRef Pts2Xcrd As String, ByRef Pts2Ycrd As String, ByRef bConvertTo32bitImage As Boolean) As Boolean
        Try
            Dim settings As New XmlReaderSettings()
            ' DTDs are ignored and no resolver is set, so the reader loads no DTD or external
            ' resource while parsing.
            settings.DtdProcessing = DtdProcessing.Ignore
            settings.XmlResolver = Nothing
            Dim doc As XPathDocument
            Using reader As XmlReader = XmlReader.Create(QCTFile, settings)
                doc = New XPathDocument(reader)
            End Using
            Dim nav As XPathNavigator = doc.CreateNavigator()
            Dim iter As XPathNodeIterator
            Dim xpathQuery As String
            Try
                xpathQuery = "/QuoCalibrationInfo"
                iter = nav.Select(xpathQuery)
                iter.MoveNext()
                ' With Option Strict Off, the attribute text ("True" or "False", as
                ' SaveCalibrationFile writes it) is converted implicitly. Empty or unrecognised
                ' text throws here, and the inner Catch then defaults the flag to True.
                bConvertTo32bitImage = iter.Current.GetAttribute("_32_Bit_Image", "")
            Catch ex As Exception
                bConvertTo32bitImage = True
            End Try
            xpathQuery = "/QuoCalibrationInfo/MapProjectionCrdSysId"
            iter = nav.Select(xpathQuery)
            iter.MoveNext()
            ' Val reads leading numeric text and gives 0 for an empty attribute, e.g. "31" gives
            ' 31.
            MapProjectionCrdSysId = Val(iter.Current.GetAttribute("_", ""))
            xpathQuery = "/QuoCalibrationInfo/CalibrationPointsCrdSysId"
            iter = nav.Select(xpathQuery)
            iter.MoveNext()
            CalibrationPointsCrdSysId = Val(iter.Current.GetAttribute("_", ""))
            xpathQuery = "/QuoCalibrationInfo/CalibrationPoints/Primary"
            iter = nav.Select(xpathQuery)
            iter.MoveNext()
            ' Pixel positions go through Val, while the geographic values stay strings and are
            ' parsed later by CalibrateUserMap.
            Pts1Xpix = Val(iter.Current.GetAttribute("X", ""))
            Pts1Ypix = Val(iter.Current.GetAttribute("Y", ""))
            Pts1Xcrd = iter.Current.GetAttribute("LaInLaIn", "")
            Pts1Ycrd = iter.Current.GetAttribute("LoInLoIn", "")
            xpathQuery = "/QuoCalibrationInfo/CalibrationPoints/Secondary"
            iter = nav.Select(xpathQuery)
            iter.MoveNext()
            Pts2Xpix = Val(iter.Current.GetAttribute("X", ""))
            Pts2Ypix = Val(iter.Current.GetAttribute("Y", ""))
            Pts2Xcrd = iter.Current.GetAttribute("LaInLaIn", "")
            Pts2Ycrd = iter.Current.GetAttribute("LoInLoIn", "")
        Catch ex As Exception
            LogError(Script._1, Script._2, "Map Image Calibration File", "", "", ex.Message, QCTFile, False)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' FileMode.Create truncates any existing file. The XML is written as UTF-16
    ''' (Encoding.Unicode), and the boolean is written with Boolean.ToString so that
    ''' LoadCalibrationFile can convert it back.
    ''' </summary>
    Public Function SaveCalibrationFile(ByVal QCTFile As String, ByVal MapProjectionCrdSysId As Integer, ByVal CalibrationPointsCrdSysId As Integer, _
          ByVal Pts1Xpix As Integer, ByVal Pts1Ypix As Integer, ByVal Pts1Xcrd As String, ByVal Pts1Ycrd As String, _
          ByVal Pts2Xpix As Integer, ByVal Pts2Ypix As Integer, ByVal Pts2Xcrd As String, ByVal Pts2Ycrd As String, _
          ByVal bConvertTo32bitImage As Boolean) As Boolean
        ' Null coordinate strings become empty ones, since the Replace calls below would otherwise
        ' throw before anything is written.
        If Pts1Xcrd Is Nothing Then Pts1Xcrd = ""
        If Pts1Ycrd Is Nothing Then Pts1Ycrd = ""
        If Pts2Xcrd Is Nothing Then Pts2Xcrd = ""
        If Pts2Ycrd Is Nothing Then Pts2Ycrd = ""
        Try

            Dim objFile As New FileStream(QCTFile, FileMode.Create, FileAccess.Write, FileShare.Read)
            Dim XMLW As New XmlTextWriter(objFile, System.Text.Encoding.Unicode) 'Creates a new xml textwriter
            XMLW.Formatting = Formatting.Indented

            XMLW.WriteStartDocument() 'write header information to file
            XMLW.WriteStartElement("QuoCalibrationInfo")
            XMLW.WriteAttributeString("_32_Bit_Image", "", bConvertTo32bitImage.ToString())
            XMLW.WriteStartElement("MapProjectionCrdSysId")
            XMLW.WriteAttributeString("_", "", MapProjectionCrdSysId.ToString())
            XMLW.WriteEndElement()
            XMLW.WriteStartElement("CalibrationPointsCrdSysId")
            XMLW.WriteAttributeString("_", "", CalibrationPointsCrdSysId.ToString())
            XMLW.WriteEndElement()
            XMLW.WriteStartElement("CalibrationPoints")
            XMLW.WriteStartElement("Primary")
            XMLW.WriteAttributeString("X", "", Pts1Xpix.ToString())
            XMLW.WriteAttributeString("Y", "", Pts1Ypix.ToString())
            ' The locale decimal separator is swapped for '.', so the file reads the same under
            ' any culture, e.g. "46,05" becomes "46.05" when the separator is ",".
            XMLW.WriteAttributeString("LaInLaIn", "", Pts1Xcrd.Replace(DecimalSeparator, "."))
            XMLW.WriteAttributeString("LoInLoIn", "", Pts1Ycrd.Replace(DecimalSeparator, "."))
            XMLW.WriteEndElement()
            XMLW.WriteStartElement("Secondary")
            XMLW.WriteAttributeString("X", "", Pts2Xpix.ToString())
            XMLW.WriteAttributeString("Y", "", Pts2Ypix.ToString())
            XMLW.WriteAttributeString("LaInLaIn", "", Pts2Xcrd.Replace(DecimalSeparator, "."))
            XMLW.WriteAttributeString("LoInLoIn", "", Pts2Ycrd.Replace(DecimalSeparator, "."))
            XMLW.WriteEndElement()
            XMLW.WriteEndElement()
            XMLW.WriteEndElement()
            XMLW.WriteEndDocument()

            XMLW.Flush()
            ' Closing the writer also closes the FileStream it was built on.
            XMLW.Close()
        Catch ex As Exception
            LogError(Script._1, Script._2, "Map Image Calibration File", "", "", ex.Message, QCTFile, False)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Returns True only when the calibration file, the image and the calibration are all valid and
    ''' cUserMap.Initialize accepts them. Each earlier failure is logged and returns False without
    ''' touching UserMaps.
    ''' </summary>
    Public Function LoadUserMapQCT(ByVal MapImageFile As String, ByVal Redraw As Boolean) As Boolean
        ' ----------------------------------------------------
        ' Loads User-defined-Map File (QCT + Image File)
        ' ----------------------------------------------------
        'Map Projection Information for User Maps

        Dim MapProjectionCrdSysId, CalibrationPointsCrdSysId, Pts1Xpix, Pts1Ypix, Pts2Xpix, Pts2Ypix As Integer

        Dim Pts1Xcrd, Pts1Ycrd, Pts2Xcrd, Pts2Ycrd As String


        Dim bConvertTo32bitImage As Boolean

        ' The calibration file shares the image's folder and base name, e.g. "maps/area.png" maps
        ' to "maps/area.qct".
        Dim QCTFile As String = Path.GetDirectoryName(MapImageFile) & gDirectorySeparatorChar & _
              Path.GetFileNameWithoutExtension(MapImageFile) & ".qct"
        QCTFile = PrepareFolder(QCTFile)

        ' A missing calibration file is logged with an empty message and the file path as detail.
        If File.Exists(QCTFile) = False Then
            LogError(Script._1, Script._2, "Map Image Calibration File", "", "", "", QCTFile, False)
            Return False
        End If

        ' --------------------------------------------------
        ' initialises the map Parameters
        ' --------------------------------------------------
        Pts1Xcrd = ""
        Pts1Ycrd = ""
        Pts2Xcrd = ""
        Pts2Ycrd = ""

        ' The coordinate strings start empty, so they hold a defined value even if the load fails
        ' partway.
        If LoadCalibrationFile(QCTFile, MapProjectionCrdSysId, CalibrationPointsCrdSysId, Pts1Xpix, Pts1Ypix, Pts1Xcrd, Pts1Ycrd, Pts2Xpix, Pts2Ypix, Pts2Xcrd, Pts2Ycrd, bConvertTo32bitImage) = False Then Return False

        Dim MapImage As System.Drawing.Image = Nothing
        Try
            MapImage = System.Drawing.Image.FromFile(MapImageFile)
        Catch ex As Exception
            LogError(Script._1, Script._2, "Map Image Calibration File", "", "", ex.Message, MapImageFile, False)
            Return False
        End Try

        Dim ErrorMessage As String = ""
        Dim LaTopLe, LoTopLe, LaBotRi, LoBotRi, LaTopRi, LoTopRi, LaBotLe, LoBotLe, Extra1, Extra2 As Double

        ' The image's pixel size lets CalibrateUserMap place all four image corners from the two
        ' calibration points. Its own error text is logged when it fails.
        If Not CalibrateUserMap(MapImage.Width, MapImage.Height, MapProjectionCrdSysId, CalibrationPointsCrdSysId, Pts1Xpix, Pts1Ypix, Pts1Xcrd, Pts1Ycrd, Pts2Xpix, Pts2Ypix, Pts2Xcrd, Pts2Ycrd, LaTopLe, LoTopLe, LaBotRi, LoBotRi, LaTopRi, LoTopRi, LaBotLe, LoBotLe, Extra1, Extra2, ErrorMessage) Then
            LogError(Script._1, Script._2, "Map Image Calibration File", "", "", ErrorMessage, "", False)
            Return False
        End If
        Dim TopLeX, TopLeY, BotRiX, BotRiY, TopRiX, TopRiY, BotLeX, BotLeY As Double
        ' Each of the four corners is converted separately from the map projection to WGS84, so
        ' the converted outline need not stay axis-aligned.
        WorldConverter.MathConvert(MapProjectionCrdSysId, KoordinatniIndexi.WGS84, LaTopLe, LoTopLe, TopLeX, TopLeY)
        WorldConverter.MathConvert(MapProjectionCrdSysId, KoordinatniIndexi.WGS84, LaBotRi, LoBotRi, BotRiX, BotRiY)
        WorldConverter.MathConvert(MapProjectionCrdSysId, KoordinatniIndexi.WGS84, LaTopRi, LoTopRi, TopRiX, TopRiY)
        WorldConverter.MathConvert(MapProjectionCrdSysId, KoordinatniIndexi.WGS84, LaBotLe, LoBotLe, BotLeX, BotLeY)

        'set result to true if we still have a user map or if we add a new one
        Dim res As Boolean = False
        Dim UserMap As New cUserMap()
        ' The map is added only when Initialize succeeds. The screen is redrawn only if the caller
        ' asked for it.
        If (UserMap.Initialize(MapImage, MapImageFile, TopLeX, TopLeY, BotRiX, BotRiY, TopRiX, TopRiY, BotLeX, BotLeY, bConvertTo32bitImage) = True) Then
            Dim x As Integer = UserMaps.Add(UserMap)
            If Redraw = True Then RedrawScreen(True, False, False, False, True)
            res = True
        Else
            res = False
        End If

        ' The loaded image is disposed on both the success and failure paths, and errors from
        ' Dispose are swallowed.
        Try
            If MapImage IsNot Nothing Then MapImage.Dispose()
        Catch ex As Exception

        End Try

        ' Needed for Bitmap Exceptions!!!
        Return res

    End Function

    Public Sub UserCreatePointXY()
        ' ----------------------------------------------------
        ' Creates a User-defined-Point with a coordinate input textbox
        ' ----------------------------------------------------
        Dim frmUserPointXY As New frmUserPointXY
        ' The dialog is modal and owned by the main form. It is disposed as soon as it closes.
        frmUserPointXY.ShowDialog(GetMainForm())
        frmUserPointXY.Dispose()
    End Sub

    Public Sub UserCreatePointDistBearing(ByVal StartPoint As cPoint)
        ' ----------------------------------------------------
        ' Creates a User-defined-Point with a coordinate input textbox
        ' ----------------------------------------------------
        Dim frmUserPointDistBearing As New frmUserPointDistBearing
        ' The start point travels to the dialog through its Tag.
        frmUserPointDistBearing.Tag = StartPoint
        frmUserPointDistBearing.ShowDialog(GetMainForm())
        frmUserPointDistBearing.Dispose()
    End Sub

    ''' <summary>
    ''' Draws nothing when no DEM resolution applies at this zoom. Otherwise it builds a grid
    ''' aligned to the resolution around the view window (X1..X2, Y1..Y2), shades it and stretches
    ''' the result onto g.
    ''' </summary>
    Public Sub DrawShadedRelief(ByVal ZoomFactor As Double, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal Xpix As Integer, ByVal Ypix As Integer, ByVal g As System.Drawing.Graphics, ByVal ShadingIntensity As Double)

        Dim roundPrecision As Integer = -1

        ' roundPrecision is filled by reference. A positive value means grid coordinates must be
        ' rounded to that many decimals.
        Dim demResolution As Double = GetDmtResolutionForShadedRelief(MapScreen.CrdSysId, ZoomFactor, roundPrecision)


        If demResolution = -1 Then
            Exit Sub
        End If


        ' The window is snapped outward to the grid, e.g. resolution 25 with X1=1010 and X2=1090
        ' gives XBeg=1000 and XEnd=1075+25=1100.
        Dim XBeg As Double = Math.Floor(X1 / demResolution) * demResolution
        Dim YBeg As Double = Math.Floor(Y1 / demResolution) * demResolution
        Dim XEnd As Double = Math.Floor(X2 / demResolution) * demResolution + demResolution
        Dim YEnd As Double = Math.Floor(Y2 / demResolution) * demResolution + demResolution

        ' One extra cell is added on every side (975..1125 in that example), so the cells at the
        ' edges of the view still have neighbours when shaded.
        XBeg -= demResolution
        YBeg -= demResolution
        XEnd += demResolution
        YEnd += demResolution


        ' Rounding removes floating error that Floor and multiplication leave on fractional
        ' resolutions.
        If roundPrecision > 0 Then
            XBeg = Math.Round(XBeg, roundPrecision)
            YBeg = Math.Round(YBeg, roundPrecision)
            XEnd = Math.Round(XEnd, roundPrecision)
            YEnd = Math.Round(YEnd, roundPrecision)
        End If


        ' The tick count gives each call a distinct temporary file name.
        Dim TempDemFileName As String = TemporaryFolder() & gDirectorySeparatorChar & DateTime.Now.Ticks.ToString & ".txt"
        Dim w As New StreamWriter(TempDemFileName, False)
        Dim Y As Double
        Dim X As Double
        Dim Altitude As Double
        'note the minuses in the for-loops below because we have to write values from top down to bottom and from left right to write the TempDemFileName
        For Y = YEnd To YBeg Step -demResolution
            For X = XBeg To XEnd Step demResolution
                ' Rounding the loop variables also stops the repeated step additions from drifting
                ' away from the grid.
                If roundPrecision > 0 Then
                    X = Math.Round(X, roundPrecision)
                    Y = Math.Round(Y, roundPrecision)
                End If
                Altitude = GetAltitude(MapScreen.CrdSysId, X, Y, True, "")
                ' Points with no altitude are written as 0, so the grid has no gaps.
                If Altitude = DefaultEmptyValue Then Altitude = 0
                ' Fields are separated by tabs, as ReliefShading's loader reads them, and always use
                ' '.' as the decimal point, whatever the locale, e.g. "1200<tab>5000<tab>312.5".
                w.WriteLine(X.ToString.Replace(DecimalSeparator, ".") & vbTab & Y.ToString.Replace(DecimalSeparator, ".") & vbTab & Altitude.ToString.Replace(DecimalSeparator, "."))
            Next
        Next
        w.Flush()
        w.Close()
        w.Dispose()
        w = Nothing

        ' The shading method and intensity are fixed here. The result carries the shaded bitmap
        ' plus the map coordinates of its corners.
        Dim shader As DefaultReliefShader = New DefaultReliefShader(New IgorShadingMethod(), ShadingIntensity)
        Dim shade As ReliefShadingResult = shader.GenerateReliefShading(TempDemFileName)

        Dim pt1 As PointF
        Dim pt2 As PointF
        Dim pt3 As PointF
        Dim bordersPoints As PointF()

        'we need values from topleft bottomright
        pt1 = New PointF((shade.LbPixelCoords.X - X1) / ZoomFactor, _
                          CDbl((Y2 - shade.RtPixelCoords.Y) / (ZoomFactor / MapScreen.ZoomCorrectionY)))
        pt2 = New PointF((shade.RtPixelCoords.X - X1) / ZoomFactor, _
                          CDbl((Y2 - shade.RtPixelCoords.Y) / (ZoomFactor / MapScreen.ZoomCorrectionY)))
        pt3 = New PointF((shade.LbPixelCoords.X - X1) / ZoomFactor, _
                          CDbl((Y2 - shade.LbPixelCoords.Y) / (ZoomFactor / MapScreen.ZoomCorrectionY)))


        ' DrawImage with three points maps the source rectangle onto the parallelogram given by
        ' the upper-left, upper-right and lower-left corners.
        bordersPoints = New PointF() {pt1, pt2, pt3}

        Dim imageAttr As New System.Drawing.Imaging.ImageAttributes()
        ' Mirrored tiling keeps bicubic sampling at the bitmap's borders from blending in
        ' transparent pixels.
        imageAttr.SetWrapMode(Drawing2D.WrapMode.TileFlipXY)
        ' The caller's interpolation mode is saved here and restored after drawing, so g is left
        ' as it was received.
        Dim previousInterpolationMode As Drawing2D.InterpolationMode = g.InterpolationMode
        g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic

        g.DrawImage(shade.ShadedImage, bordersPoints, CType(New Rectangle(0, 0, shade.ShadedImage.Width, shade.ShadedImage.Height), RectangleF), System.Drawing.GraphicsUnit.Pixel, imageAttr)
        imageAttr.Dispose()
        imageAttr = Nothing
        ' The shaded bitmap is disposed explicitly before the result object.
        shade.ShadedImage.Dispose()
        shade.ShadedImage = Nothing
        shade.Dispose()
        shade = Nothing

        g.InterpolationMode = previousInterpolationMode

        ' Deleting the temporary grid is best-effort, and failures are ignored.
        Try
            If File.Exists(TempDemFileName) Then File.Delete(TempDemFileName)
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Cached once per type and used to build the calibration and temporary file paths.
    ''' </summary>
    Private Shared ReadOnly gDirectorySeparatorChar As Char = Path.DirectorySeparatorChar
End Class
