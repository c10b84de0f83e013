' Converts an ASCII elevation grid, one with ncols, nrows, xllcorner, yllcorner, cellsize and
' nodata_value header lines, into the program's terrain model: a raw binary grid of 16-bit cells,
' with a zip beside it that holds a signed XML description of that grid. ImportSrtmAsciiFile first
' asks whether to replace an earlier import of the same name. It then reads the whole text, writes
' the cells, and builds the DmtInfo XML in memory from the header values and the constants below.
' Security signs that XML into a second memory stream, and Zip writes it to the zip file. Each
' failing stage logs through LogError and returns -1; otherwise the result is 0 for Cancel, 1 for
' keeping the existing import and 2 after a finished import.
Imports System.IO
Imports System.Text
Imports System.Xml


Partial Public Class cPublic

    Private Function ImportSrtmAsciiFile(ByVal Path As String) As Integer

        ' The base name is the file name less its last extension, so "tile.asc" gives "tile". It
        ' is compared against the loaded dmts and written as the grid and thematic name.
        Dim vDmtBase As String = IO.Path.GetFileNameWithoutExtension(Path)
        ' Only ".asc" is removed from the name, so "tile.dmt.asc" gives the target "tile.dmt" and
        ' the zip "tile.zip", and "tile.asc" gives "tile" and "tile.zip".
        Dim vTargetName As String = Me.Settings.DataFolder & "\" & IO.Path.GetFileName(Path).Replace(".asc", "")
        Dim vZipName As String = Me.Settings.DataFolder & "\" & IO.Path.ChangeExtension(IO.Path.GetFileName(Path).Replace(".asc", ""), ".zip")

        ' The question is asked only when both the grid and the zip already exist. With just one
        ' of them present, the import goes on and FileMode.Create below overwrites the grid.
        If (File.Exists(vTargetName) And File.Exists(vZipName)) Then
            ' data already imported
            Select Case (MessageBox.Show(GetLanguageValue(1620, vDmtBase, "", "", "", "", "", ""), Me.Script.ClassName + GetLanguageValue(1621, "", "", "", "", "", "", ""), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2))
                Case DialogResult.Yes
                    ' unload the already loaded dmt of the same name
                    For Each vLoadedDmt As cQuoDmt In LoadedDmts
                        If vLoadedDmt.Name = vDmtBase Then
                            LoadedDmts.Remove(vLoadedDmt)
                            vLoadedDmt.Unload()
                            Exit For
                        End If
                    Next
                Case DialogResult.No
                    Return 1
                Case DialogResult.Cancel
                    Return 0
            End Select
        End If

        Dim vInStream As StreamReader = Nothing
        Try
            ' A missing or unreadable path is logged and gives -1 before any output file is
            ' touched.
            vInStream = New StreamReader(Path)
        Catch excp As Exception
            LogError(Me.Script.ClassName, Me.Script.ActName, _cLogClassName, "", "Could not open drainage file:", excp.Message, Path, False)
            Return -1
        End Try

        ' 6 headers
        Dim vColCount As Long = 0
        Dim vRowCount As Long = 0
        Dim vStartX As Double = 0
        Dim vStartY As Double = 0
        Dim vStep As Double = 0
        Dim vNoDataVal As Integer = 0
        Try
            ' Each header line loses its keyword, and Val reads the leading number of the rest, so
            ' "ncols 3601" gives 3601; text not starting with a number gives 0. The six lines must
            ' come in this order. A file with fewer lines makes ReadLine return Nothing, whose
            ' Replace throws into the catch.
            vColCount = Val(vInStream.ReadLine.Replace("ncols", "").Trim)
            vRowCount = Val(vInStream.ReadLine.Replace("nrows", "").Trim)
            vStartX = Val(vInStream.ReadLine.Replace("xllcorner", "").Trim)
            vStartY = Val(vInStream.ReadLine.Replace("yllcorner", "").Trim)
            vStep = Val(vInStream.ReadLine.Replace("cellsize", "").Trim)
            ' The line is lower-cased first so that both "NODATA_value" and "nodata_value" lose
            ' the keyword.
            vNoDataVal = Val(vInStream.ReadLine.ToLower.Replace("nodata_value", "").Trim)
        Catch excp As Exception
            LogError(Me.Script.ClassName, Me.Script.ActName, _cLogClassName, "", "Could not read drainage file header:", excp.Message, Path, False)
            Return -1
        End Try

        ' The bar is sized from twice the header's row count because each data line advances it
        ' once while reading and once more while writing.
        SetProgressBar(0, CInt(vRowCount * 2), 0, False)
        ' All data lines are held in memory so that the input can be closed before the binary grid
        ' is created.
        Dim vDataRows As New ArrayList

        Dim vDataRow As String = ""

        ' read data
        vDataRows.Clear()
        Try
            ' Peek returns -1 at the end of the stream, so every line after the six headers is
            ' read, however many rows nrows claims.
            While vInStream.Peek <> -1
                vDataRow = vInStream.ReadLine()
                vDataRows.Add(vDataRow)
                SetProgressBar(Progress.Value + 1)
            End While
        Catch excp As Exception
            LogError(Me.Script.ClassName, Me.Script.ActName, _cLogClassName, "", "Could not read drainage elevations:", excp.Message, Path, False)
            Return -1
        End Try
        vInStream.Close()


        vInStream = Nothing
        Dim vOutStream As FileStream = Nothing
        Dim vOutBinWriter As BinaryWriter = Nothing

        ' prepare data to binary stream
        Try
            ' FileMode.Create truncates an existing grid of the same name. The grid has no header:
            ' BinaryWriter stores each cell as two little-endian bytes, row after row in file
            ' order, so a row of 3601 written cells takes 7202 bytes.
            vOutStream = New FileStream(vTargetName, FileMode.Create, FileAccess.Write)
            vOutBinWriter = New BinaryWriter(vOutStream)

            Dim vRowCells() As String = Nothing
            Dim vRowCell As Int16 = 0

            For vRowIndex As Integer = 0 To vDataRows.Count - 1
                vDataRow = vDataRows(vRowIndex)
                ' Splitting on single spaces means two spaces in a row give an empty token.
                ' Convert.ToInt16 throws on that, or on a value outside -32768 to 32767, which
                ' ends in the catch with -1.
                vRowCells = Split(vDataRow, " ", -1, CompareMethod.Text)
                ' The loop stops one before the last token, so a row written with a trailing
                ' space, as "5 7 " splitting into "5", "7" and "", gives two cells.
                For vCellIndex As Integer = 0 To vRowCells.Length - 2
                    vRowCell = Convert.ToInt16(vRowCells(vCellIndex))
                    ' Cells equal to the header's nodata value are stored as 0, e.g. -9999 becomes
                    ' 0, so the grid keeps no separate no-data marker.
                    If vRowCell = vNoDataVal Then vRowCell = Convert.ToInt16(0)
                    vOutBinWriter.Write(vRowCell)
                Next
                ' The writer is flushed after each row, before the progress bar advances.
                vOutBinWriter.Flush()
                SetProgressBar(Progress.Value + 1)
            Next
        Catch excp As Exception
            LogError(Me.Script.ClassName, Me.Script.ActName, _cLogClassName, "", "Could not write drainage file:", excp.Message, Path, False)
            Return -1
        End Try

        Try
            ' Errors while closing are ignored, so a failure here does not stop the description
            ' from being written.
            vOutBinWriter.Close()
            vOutStream.Close()
            vOutStream.Dispose()
        Catch excp As Exception
        End Try

        SetProgressBar(0, 0, 0, True)

        ' Every import is described with this S-JTSK WKT; the header coordinates are used as they
        ' are, without conversion.
        Dim vEpsg5514Wkt As String = CoordinateSystems.CoordinateSystemsEnum.S_JTSK.WKT

        ' East and south are the start corner plus the grid's columns and rows of cells, e.g.
        ' xllcorner 100 with 2 columns of cellsize 1 gives east 102.
        Dim vEast As Double = vStartX + vColCount * vStep
        Dim vSouth As Double = vStartY + vRowCount * vStep

        ' prepare dmtinfo xml to stream
        Dim vOutXmlStream As New MemoryStream
        Dim vXmlWriter As XmlTextWriter = Nothing

        Try
            ' Indented UTF-16 XML is built in memory; only its signed form goes on to the zip.
            vXmlWriter = New XmlTextWriter(vOutXmlStream, Encoding.Unicode)
            vXmlWriter.Formatting = Formatting.Indented
            vXmlWriter.WriteStartDocument()

            vXmlWriter.WriteStartElement(_cQuoDmtInfo)

            vXmlWriter.WriteStartElement(_cDmtGUID)
            vXmlWriter.WriteValue(Guid.NewGuid.ToString)
            vXmlWriter.WriteEndElement()

            vXmlWriter.WriteStartElement(_cDmtDateTime)
            ' The "o" format writes the local time as a round-trip ISO 8601 string with its
            ' offset.
            vXmlWriter.WriteValue(Now.ToString("o"))
            vXmlWriter.WriteEndElement()

            vXmlWriter.WriteStartElement(_cDmtVersion)
            vXmlWriter.WriteValue(Application.ProductVersion)
            vXmlWriter.WriteEndElement()

            vXmlWriter.WriteStartElement(_cDmtLongName)
            ' LongName is the grid file's name without its folder, such as "tile.dmt" for
            ' "tile.dmt.asc".
            vXmlWriter.WriteValue(IO.Path.GetFileName(vTargetName))
            vXmlWriter.WriteEndElement()

            vXmlWriter.WriteStartElement(_cDmtUnits)
            vXmlWriter.WriteValue("m")
            vXmlWriter.WriteEndElement()

            vXmlWriter.WriteStartElement(_cDmtDescription)
            vXmlWriter.WriteValue("17002970176")
            vXmlWriter.WriteEndElement()

            vXmlWriter.WriteStartElement(_cDmtLoadFactor)
            vXmlWriter.WriteValue("0,969")
            vXmlWriter.WriteEndElement()

            vXmlWriter.WriteStartElement(_cDmtBounds)
            ' Bounds take West and North from the header's lower-left corner, and East and South
            ' from the sums above. Any decimal comma from the current culture is swapped for a
            ' point, so 12,5 is written as 12.5.
            vXmlWriter.WriteAttributeString(_cDmtWest, "", vStartX.ToString.Replace(",", "."))
            vXmlWriter.WriteAttributeString(_cDmtNorth, "", vStartY.ToString.Replace(",", "."))
            vXmlWriter.WriteAttributeString(_cDmtEast, "", vEast.ToString.Replace(",", "."))
            vXmlWriter.WriteAttributeString(_cDmtSouth, "", vSouth.ToString.Replace(",", "."))
            vXmlWriter.WriteEndElement()

            vXmlWriter.WriteStartElement(_cDmtGridInfo)
            vXmlWriter.WriteAttributeString(_cDmtGridChecksum, "", vColCount.ToString())
            vXmlWriter.WriteAttributeString(_cDmtGridNoDataVal, "", vRowCount.ToString())
            vXmlWriter.WriteAttributeString(_cDmtGridStep, "", vStep.ToString.Replace(",", "."))
            vXmlWriter.WriteAttributeString(_cDmtWellKnownId, "", System.Security.SecurityElement.Escape(vEpsg5514Wkt))
            vXmlWriter.WriteEndElement()

            vXmlWriter.WriteStartElement(_cDmtNames)

            vXmlWriter.WriteStartElement(_cDmtGridNames)
            vXmlWriter.WriteValue(vDmtBase)
            vXmlWriter.WriteEndElement()

            vXmlWriter.WriteStartElement(_cDmtThematicNames)
            vXmlWriter.WriteValue(vDmtBase)
            vXmlWriter.WriteEndElement()

            vXmlWriter.WriteEndElement() ' end of Names

            ' geometry info
            vXmlWriter.WriteStartElement(_cDmtGeometry)

            ' Rows and Cols come from the header values, not from the number of lines or cells
            ' actually read.
            vXmlWriter.WriteStartElement(_cDmtDataRowCount)
            vXmlWriter.WriteValue(vRowCount)
            vXmlWriter.WriteEndElement()
            vXmlWriter.WriteStartElement(_cDmtDataColCount)
            vXmlWriter.WriteValue(vColCount)
            vXmlWriter.WriteEndElement()

            vXmlWriter.WriteEndElement() ' end of Geometry

            vXmlWriter.WriteEndElement() ' end of DmtInfo

            vXmlWriter.WriteEndDocument()
            ' Flush pushes the writer's buffer into the MemoryStream so that the signer receives
            ' the complete document. The writer itself is closed only after signing, since closing
            ' an XmlTextWriter also closes the stream being signed.
            vXmlWriter.Flush()

        Catch excp As Exception
            LogError(Me.Script.ClassName, Me.Script.ActName, _cLogClassName, "", "Could not save updated Dmt:", excp.Message, Path, False)
            Return -1
        End Try

        ' sign (encrypt) dmtinfo
        Dim vSignedXmlStream As New MemoryStream
        ' Security signs the XML with the key named by _cQuoPrivatePemName into a second
        ' MemoryStream; on failure, its LastError message is logged.
        If (Not Me.Security.EncryptStreamToMemory(vOutXmlStream, _cQuoPrivatePemName, vSignedXmlStream)) Then
            LogError(Me.Script.ClassName, Me.Script.ActName, _cLogClassName, "", "Could not encrypt dmt file:", Me.Security.LastError.Message, Path, False)
            Return -1
        End If

        ' close xml writer
        Try
            vXmlWriter.Close()
            vXmlWriter = Nothing
            vOutXmlStream.Close()
            vOutXmlStream.Dispose()
            vOutXmlStream = Nothing
        Catch excp As Exception
        End Try

        ' zip block file
        If (Not Me.Zip.CompressFromStreamToFile(vSignedXmlStream, vZipName, _cQuoPublicCertificateName)) Then
            ' Reached when Zip could not write the signed stream to the zip path, using the
            ' certificate named by _cQuoPublicCertificateName; the grid written above stays on
            ' disk.
            LogError(Me.Script.ClassName, Me.Script.ActName, _cLogClassName, "", "Could not zip block file:", Me.Zip.LastError.Message, Path, False)
            Return -1
        End If

        Try
            vSignedXmlStream.Close()
            vSignedXmlStream.Dispose()
            vSignedXmlStream = Nothing
        Catch excp As Exception
        End Try

        ' 2 is returned only after both the grid and the zip have been written.
        Return 2
    End Function


    ' The class name of ImportSrtmAsciiFile's log entries.
    Private Const _cLogClassName As String = "cPublic"

    ' The elements and attributes of a terrain model's description (DmtInfo) that
    ' ImportSrtmAsciiFile writes.
    Private Const _cQuoDmtInfo As String = "DmtInfo"
    Private Const _cDmtGUID As String = "GUID"
    Private Const _cDmtDateTime As String = "DateTime"
    Private Const _cDmtVersion As String = "Version"
    Private Const _cDmtLongName As String = "LongName"
    Private Const _cDmtUnits As String = "Units"
    Private Const _cDmtDescription As String = "Description"
    Private Const _cDmtLoadFactor As String = "LoadFactor"
    Private Const _cDmtBounds As String = "Bounds"
    Private Const _cDmtWest As String = "West"
    Private Const _cDmtNorth As String = "North"
    Private Const _cDmtEast As String = "East"
    Private Const _cDmtSouth As String = "South"
    Private Const _cDmtGridInfo As String = "GridInfo"
    Private Const _cDmtGridChecksum As String = "Checksum"
    Private Const _cDmtGridNoDataVal As String = "NoDataValue"
    Private Const _cDmtGridStep As String = "Step"
    Private Const _cDmtWellKnownId As String = "WKT"
    Private Const _cDmtNames As String = "Names"
    Private Const _cDmtGridNames As String = "GridName"
    Private Const _cDmtThematicNames As String = "ThematicName"
    Private Const _cDmtGeometry As String = "Geometry"
    Private Const _cDmtDataRowCount As String = "Rows"
    Private Const _cDmtDataColCount As String = "Cols"

    ' The key names that sign the description (Security.EncryptStreamToMemory) and protect its
    ' zip (Zip.CompressFromStreamToFile).
    Private Const _cQuoPrivatePemName As String = "QuoPrivatePem"
    Private Const _cQuoPublicCertificateName As String = "QuoPublicCertificate"

    ''' <summary>Well-known texts of the coordinate systems that the imported grids are in.</summary>
    Private NotInheritable Class CoordinateSystems
        ''' <summary>
        ''' The nested classes only group constants, so ImportSrtmAsciiFile reaches the text as
        ''' CoordinateSystems.CoordinateSystemsEnum.S_JTSK.WKT.
        ''' </summary>
        Public NotInheritable Class CoordinateSystemsEnum
            ''' <summary>EPSG:5514, S-JTSK / Krovak East North.</summary>
            Public NotInheritable Class S_JTSK
                ''' <summary>
                ''' The WKT is a fixed string that ImportSrtmAsciiFile passes through
                ''' SecurityElement.Escape before writing it into GridInfo.
                ''' </summary>
                Public Const WKT As String = "PROJCS[""S-JTSK / Krovak East North"",GEOGCS[""S-JTSK"",DATUM[""System_Jednotne_Trigonometricke_Site_Katastralni""," &
                    "SPHEROID[""Bessel 1841"",6377397.155,299.1528128,AUTHORITY[""EPSG"",""7004""]],TOWGS84[589,76,480,0,0,0,0],AUTHORITY[""EPSG"",""6156""]]," &
                    "PRIMEM[""Greenwich"",0,AUTHORITY[""EPSG"",""8901""]],UNIT[""degree"",0.0174532925199433,AUTHORITY[""EPSG"",""9122""]],AUTHORITY[""EPSG"",""4156""]]," &
                    "PROJECTION[""Krovak""],PARAMETER[""latitude_of_center"",49.5],PARAMETER[""longitude_of_center"",24.83333333333333]," &
                    "PARAMETER[""azimuth"",30.28813972222222],PARAMETER[""pseudo_standard_parallel_1"",78.5],PARAMETER[""scale_factor"",0.9999]," &
                    "PARAMETER[""false_easting"",0],PARAMETER[""false_northing"",0],UNIT[""metre"",1,AUTHORITY[""EPSG"",""9001""]]," &
                    "AXIS[""X"",EAST],AXIS[""Y"",NORTH],AUTHORITY[""EPSG"",""5514""]]"
            End Class
        End Class
    End Class
End Class
