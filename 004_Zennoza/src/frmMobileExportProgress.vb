' Runs a mobile export behind a progress window. Loading the form starts DoExport on a worker
' thread. For each area of the export layer, DoExport renders the area into one bitmap, cuts it
' into 256-pixel JPEG tiles that are appended to a .dat file, and indexes their byte offsets in an
' XML document built in memory. The XML is then encrypted into a .qsm file, an optional GPX of the
' selection sits beside it, and the files are copied to the device folders named in the mobile
' settings file. Cancel and Escape only set a flag, which the area loop checks; closing the form
' aborts a running thread and returns DialogResult_.
Imports System.IO
Imports System.Threading
Imports System.Text
Imports System.Xml
Imports System.Xml.XPath

Public Class frmMobileExportProgress

    ''' <summary>
    ''' Must be assigned before the form is shown, because the Load handler starts DoExport at once
    ''' and every step reads its layer, map, zoom and tile settings.
    ''' </summary>
    Public MobileDocument As cMobileDocument = Nothing

    ''' <summary>
    ''' Worker thread running DoExport. It is created in the Load handler and aborted in FormClosed
    ''' if it is still alive.
    ''' </summary>
    Private ThreadExport As Thread = Nothing
    ''' <summary>
    ''' Result handed to the form's DialogResult when it closes. Load presets it to Cancel, so any
    ''' path that closes without setting it, such as a failed encryption, reports Cancel.
    ''' </summary>
    Private DialogResult_ As DialogResult = DialogResult.None
    ''' <summary>
    ''' Set by btnCancel_Click on the UI thread and read by DoExport after each area is rendered, so
    ''' one area may still finish after the click.
    ''' </summary>
    Private CanceledByUser As Boolean = False

    ''' <summary>
    ''' Main form, fetched in Load. CreateBitmap_V1_9 uses it to let plugins draw onto each exported
    ''' bitmap.
    ''' </summary>
    Private ParentFrm As frmMain = Nothing

    ''' <summary>
    ''' Steps run strictly in order: clear the temp folder, write the GPX, render and tile all areas
    ''' into the .dat while the XML index grows, close the XML and encrypt it, then copy to the
    ''' device. Each step uses file names built by an earlier one.
    ''' </summary>
    Public Sub DoExport()

        ' 1) create a folder
        ' 2) write mobile data
        ' 3) write maps
        ' 4) encrypt and pack all files 
        ' 5) send to device
        ' 6) notify user

        Me.Cursor = Cursors.WaitCursor

        lbInfo.Text = GetLanguageValue(TextID.ExportingDataDotDotDot, "", "", "", "", "", "", "")
        pbarMain.Minimum = 0
        ' The bar is driven by the area index n, so with 4 areas it runs from 0 to 3 and is full
        ' after the last area.
        pbarMain.Maximum = MobileDocument.ExportLayer.MapObjects.Count - 1

        Dim TempPath As String = TemporaryFolder() & "\QuoMobile"
        ' A failure to create the folder is only logged; the export carries on, and the directory
        ' listing below then runs against that path.
        TempPath = PrepareFolder(TempPath)
        Try
            If Not Directory.Exists(TempPath) Then
                Directory.CreateDirectory(TempPath)
            End If
        Catch ex As Exception
            LogError(Script.ClassName, Script.Me, "DoExport", Constants.cErrorUnableToCreateDirectory, "Unable to create folder", ex.Message, TempPath, False)
        End Try

        ' delete any existing files
        Dim FilesToDelete As String() = Directory.GetFiles(TempPath, "*")
        ' Files left from a previous export are removed so that only this run's .gpx, .dat, .qsm
        ' and settings copy are sent or shown. A file that cannot be deleted is logged and
        ' skipped.
        For Each strFile As String In FilesToDelete
            Try
                If File.Exists(strFile) Then
                    File.Delete(strFile)
                End If
            Catch ex As Exception
                LogError(Script.ClassName, Script.Me, "DoExport", Constants.cErrorDeletingFile, "Unable to delete file", ex.Message, strFile, False)
            End Try
        Next

        '
        ' ##########   write outlines (features) xml file (in memory stream)
        '
        Dim FeaturesExportFile As String = "" ' full name used for sending the file to the device
        ' The GPX is written only when the document exports a selection. Otherwise
        ' FeaturesExportFile stays empty, and the copy step later skips it.
        If MobileDocument.ExportSelection Then
            FeaturesExportFile = TempPath & "\" & MobileDocument.MapName & ".gpx"
            Try
                If File.Exists(FeaturesExportFile) Then
                    File.Delete(FeaturesExportFile)
                End If
            Catch ex As Exception
                LogError(Script.ClassName, Script.Me, "DoExport", Constants.cErrorDeletingFile, "Unable to delete file", ex.Message, FeaturesExportFile, False)
            End Try

            ' If the GPX conversion fails, the whole export stops here with an OK result, before
            ' any tiles are rendered.
            If ConvertProjectObjectsToGpxFile(Me.MobileDocument.Selection, FeaturesExportFile, False, True) = False Then
                DialogResult_ = Windows.Forms.DialogResult.OK
                Me.Close()
                Exit Sub
            End If
        End If

        '
        ' ------------------------------------ mobile data
        '
        Dim msDev As New MemoryStream
        ' The index XML goes to a memory stream, not a file, because it is later passed whole to
        ' the encryption call, which writes the .qsm.
        Dim xDev As XmlTextWriter = New XmlTextWriter(msDev, Encoding.Unicode)
        xDev.Formatting = Formatting.Indented
        xDev.WriteStartDocument()
        xDev.WriteStartElement(Constants.cXmlRoot)
        xDev.WriteAttributeString(Constants.cXmlDeviceID, "", MobileDocument.DeviceId)
        xDev.WriteAttributeString(Constants.cXmlCrdSys, "", MobileDocument.Map.CrdSysId.ToString)
        ' Numbers are written with a dot whatever the current culture, so a zoom factor shown as
        ' "1,5" under a comma locale becomes "1.5".
        xDev.WriteAttributeString(Constants.cXmlZoomFactor, "", MobileDocument.ZoomFactor.ToString.Replace(DecimalSeparator, "."))
        ' The attribute holds ZoomFactor divided by ZoomCorrectionY, not the correction itself.
        ' For example, 2 / 0.5 is written as "4".
        xDev.WriteAttributeString(Constants.cXmlZoomCorrectionY, "", CStr(MobileDocument.ZoomFactor / MobileDocument.ZoomCorrectionY).Replace(DecimalSeparator, "."))

        Dim DataExportFile As String = TempPath & "\" & MobileDocument.MapName & ".dat"
        Try
            If File.Exists(DataExportFile) Then
                File.Delete(DataExportFile)
            End If
        Catch ex As Exception
            LogError(Script.ClassName, Script.Me, "DoExport", Constants.cErrorDeletingFile, "Unable to delete file", ex.Message, DataExportFile, False)
        End Try

        ' FileMode.Create truncates any file left over. All tiles of all areas are appended to
        ' this one stream in export order.
        Dim FS As New FileStream(DataExportFile, FileMode.Create, FileAccess.Write)
        Dim BW As New BinaryWriter(FS)

        ' The shared map screen's vertical zoom correction is swapped for the document's while
        ' tiles render, because the drawing routines and plugins read MapScreen.ZoomCorrectionY.
        ' It is restored both on cancel and after the loop.
        Dim OldZoomCorrY As Double = MapScreen.ZoomCorrectionY
        MapScreen.ZoomCorrectionY = MobileDocument.ZoomCorrectionY

        ' push all Areas to mobile
        Dim Area As cArea = Nothing
        For n As Integer = 0 To MobileDocument.ExportLayer.MapObjects.Count - 1
            ' get geometries, styles and labels
            Area = CType(MobileDocument.ExportLayer.MapObjects(n), cArea)
            ' PrepareExport renders this area, appends its JPEG tiles to BW, and writes one Area
            ' element with its Tile children into xDev.
            PrepareExport(Area, xDev, BW)
            ' Cancellation is checked only between areas. On cancel every stream is closed and the
            ' form closes with Cancel, leaving the partial .dat in the temp folder.
            If CanceledByUser Then
                MapScreen.ZoomCorrectionY = OldZoomCorrY
                BW.Close()
                FS.Close()
                xDev.Close()
                msDev.Close()
                DialogResult_ = Windows.Forms.DialogResult.Cancel
                Me.Close()
                Exit Sub
            Else
                pbarMain.Value = n
            End If
        Next

        MapScreen.ZoomCorrectionY = OldZoomCorrY ' reset correctiony

        ' Closing the writer and the file stream finishes the .dat before it is copied; the XML is
        ' completed separately below.
        BW.Flush()
        BW.Close()
        FS.Close()
        FS.Dispose()

        ' Closes the root element opened above, so the memory stream now holds the complete index
        ' document ready for encryption.
        xDev.WriteEndElement()
        xDev.WriteEndDocument()
        xDev.Flush()

        ' encrypt the memory stream (xDev and msDev)
        Dim DevExportFile As String = TempPath & "\" & MobileDocument.MapName & ".qsm"
        Try
            If File.Exists(DevExportFile) Then
                File.Delete(DevExportFile)
            End If
        Catch ex As Exception
            LogError(Script.ClassName, Script.Me, "DoExport", Constants.cErrorDeletingFile, "Unable to delete file", ex.Message, DevExportFile, False)
        End Try

        Dim Security As New cSecurityMobile
        ' The encryption reads msDev and writes the .qsm. On failure the error is logged, shown
        ' with the last error's message, and the form closes with the preset Cancel result.
        If Security.EncryptStreamToFile(msDev, "YOUR_MOBILE_PASSWORD", DevExportFile) = False Then
            LogError(Script.ClassName, Script.Me, "DoExport", Constants.cErrorSomethingFailed, "Encryption failed", Security.LastError.Message, "", True)
            Try
                xDev.Close()
                msDev.Close()
            Catch ex As Exception
            End Try
            Me.Cursor = Cursors.Default
            Me.Close()
        Else
            Try
                xDev.Close()
                msDev.Close()
                msDev.Dispose()
            Catch ex As Exception
            End Try

            ' export succeded

            ' ##########   all files exported and encrypted
            ' Now copy files to the device
            ' 1) connect by rapi
            ' 2) check whether connected device has a QuoNomad, QuoAthlete or QuoMobile application installed. if not, user will be prompted to install QuoAthlete
            ' 3) copy qsm, dat and mpl (or xml) to 

            lbInfo.Text = GetLanguageValue(TextID.SendingDataToDevice, "", "", "", "", "", "", "")
            pbarMain.Minimum = 0
            ' The progress bar is reused for the transfer: values 1 to 5 mark connection, settings
            ' copy, GPX, .qsm and .dat.
            pbarMain.Maximum = 5
            ' Cancel is disabled from here on, since the transfer step does not check
            ' CanceledByUser.
            btnCancel.Enabled = False

            Dim ExportSucceded As Boolean = False ' true, if mpl, qsm and dat have been exported
            Dim NotExportedFiles As Integer = 0 ' number of files that could not be exported
            Dim UserCanceled As Boolean = False

            ' connect by rapi 
            If MobileDocument.RAPIConnected = False Then
                ' Without a connection the copy is skipped; ExportSucceded stays False, so the
                ' user gets the warning and the temp folder is opened.
                LogError(Script.ClassName, Script.Me, "DoExport", Constants.cErrorStartRAPI, "Unable to connect to the device", "Device is not connected", "", False)
            Else

                ' get installed software
                Me.pbarMain.Value = 1
                ' Settings file paths are probed in a fixed order, and the first one found on the
                ' device is used. If the first three are all missing, InstallPath falls through to
                ' SLASH_QuoLogs_QuoMobile without that path being checked.
                Dim InstallPath As String = SLASH_QuoMobile_QuoMobile

                ' get the connected device's app

                ' check whether quoathlete is installed
                If MobileDocument.DeviceFileExists(InstallPath, False) = False Then
                    InstallPath = SLASH_QuoAthlete_QuoMobile
                    ' check whether quonomad is installed
                    If MobileDocument.DeviceFileExists(InstallPath, False) = False Then
                        InstallPath = SLASH_QuoNomads_QuoMobile
                        If MobileDocument.DeviceFileExists(InstallPath, False) = False Then
                            InstallPath = SLASH_QuoLogs_QuoMobile
                        End If
                    End If
                End If

                ' Reaching SLASH_QuoLogs_QuoMobile, whether found or merely fallen through to,
                ' skips the whole copy, so it ends as a warning.
                If InstallPath <> SLASH_QuoLogs_QuoMobile Then
                    ' copy mobile settings files to device
                    Dim dflt_QuoMobileSettingsFile As String = TempPath & SLASH_QuoNomads_QuoMobile
                    Dim res As Boolean = MobileDocument.CopyFileFromDevice(InstallPath, dflt_QuoMobileSettingsFile)

                    ' copy files and folders
                    If res = True Then

                        ' get path to mobile data and map files folder from xml file
                        pbarMain.Value = 2
                        Dim mobileDataDestPath As String = ""
                        Dim mobilemapsdestPath As String = ""
                        ' Reads the two destination folders from the copied settings file. If
                        ' either is missing, nothing is copied and the export ends as a warning.
                        res = GetQuoMobilePaths(dflt_QuoMobileSettingsFile, mobileDataDestPath, mobilemapsdestPath)
                        If res = True Then
                            lbInfo.Text = GetLanguageValue(TextID.CopyingFilesToDevice, "", "", "", "", "", "", "")

                            ' copy feature file (.gpx)
                            If FeaturesExportFile <> "" And File.Exists(FeaturesExportFile) Then
                                ' CopyFileToDevice returns 0 for a file that failed and -1 when
                                ' the user cancels. Any other result, including 1, leaves both
                                ' counters unchanged.
                                Select Case MobileDocument.CopyFileToDevice(FeaturesExportFile, mobilemapsdestPath + "\" + Path.GetFileName(FeaturesExportFile), True)
                                    Case 0
                                        NotExportedFiles += 1 ' some unkown errors
                                    Case 1
                                        ' device not connected
                                    Case -1
                                        UserCanceled = True
                                        ' A cancel during a copy jumps past the remaining files
                                        ' and skips both result messages, but the form still
                                        ' closes with OK.
                                        GoTo SkipCopy
                                End Select
                            End If

                            ' copy device data and mobile maps file (.qsm, .dat)
                            pbarMain.Value = 3
                            ' The .qsm and .dat both go to the data path, so the device finds the
                            ' encrypted index next to the tile data whose offsets it lists.
                            If DevExportFile <> "" And File.Exists(DevExportFile) Then
                                Select Case MobileDocument.CopyFileToDevice(DevExportFile, mobileDataDestPath + "\" + Path.GetFileName(DevExportFile), True)
                                    Case 0
                                        NotExportedFiles += 1 ' some unkown errors
                                    Case 1
                                        ' device not connected
                                    Case -1
                                        UserCanceled = True
                                        GoTo SkipCopy
                                End Select
                            End If
                            pbarMain.Value = 4
                            If DataExportFile <> "" And File.Exists(DataExportFile) Then
                                Select Case MobileDocument.CopyFileToDevice(DataExportFile, mobileDataDestPath + "\" + Path.GetFileName(DataExportFile), True)
                                    Case 0
                                        NotExportedFiles += 1 ' some unkown errors
                                    Case 1
                                        ' device not connected
                                    Case -1
                                        UserCanceled = True
                                        GoTo SkipCopy
                                End Select
                            End If
                            pbarMain.Value = 5
                            ' Set only when every copy step was reached without a cancel. Files
                            ' that failed are counted separately in NotExportedFiles.
                            ExportSucceded = True
                        End If
                    End If
                End If
SkipCopy:
            End If

            ' A user cancel shows no message, so this branch is empty on purpose.
            If UserCanceled Then

            ElseIf ExportSucceded = False Or NotExportedFiles > 0 Then
                System.Windows.Forms.MessageBox.Show(GetLanguageValue(TextID.CouldNotTransferAllFilesToTheMobileDevice, "", "", "", "", "", "", ""), Script.MessageBoxCaption + GetLanguageValue(TextID.ErrorsOccured, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' show warning message, open folder in explorer
                Try
                    ' Opens the temp folder in the shell so the user can copy the exported files
                    ' by hand.
                    System.Diagnostics.Process.Start(TempPath)
                Catch ex As Exception
                    LogError(Script.ClassName, Script.Me, "DoExport", Constants.cErrorOpeningExplorer, "Unable to open folder", ex.Message, "", True)
                End Try
            Else
                System.Windows.Forms.MessageBox.Show(GetLanguageValue(TextID.AllFilesSuccessfullyTransferredToTheMobileDevice, "", "", "", "", "", "", ""), Script.MessageBoxCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            ' OK is returned after the transfer attempt whether or not it succeeded or was
            ' cancelled; the user learns the outcome from the message boxes.
            DialogResult_ = Windows.Forms.DialogResult.OK
            Me.Cursor = Cursors.Default
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Renders one area at the document's zoom into a bitmap of TileWidthPix by TileHeightPix. The
    ''' caller owns the bitmap and must dispose it. The drawing order is background, map, relief,
    ''' brightness, ruler, grid, then layers and plugins, so later items paint over earlier ones.
    ''' </summary>
    Private Function CreateBitmap_V1_9(ByVal Area As cArea) As System.Drawing.Bitmap
        ' create and render map area

        Dim meters_per_pixel_x As Double = -1
        Dim meters_per_pixel_y As Double = -1

        ' The meters-per-pixel values for this area's bounds and pixel size come back through the
        ' two ByRef locals.
        CalculateMetersPerPixel(MobileDocument.ZoomFactor, MapScreen.CrdSysId, Area.Bounds.LocalX_Min, Area.Bounds.LocalY_Min, Area.Bounds.LocalX_Max, Area.Bounds.LocalY_Max, MobileDocument.TileWidthPix, MobileDocument.TileHeightPix, meters_per_pixel_x, meters_per_pixel_y)

        ' A premultiplied ARGB bitmap, the same pixel format used for the tiles cut from it in
        ' PrepareExport.
        Dim bm As New Bitmap(MobileDocument.TileWidthPix, MobileDocument.TileHeightPix, Imaging.PixelFormat.Format32bppPArgb)
        Dim gMap As Graphics = Graphics.FromImage(bm)

        'Clear Background
        gMap.Clear(MapScreen.MapBackgroundColor)

        ' The interpolation setting applies to the scaled map images drawn next.
        gMap.InterpolationMode = Settings.MapInterpolation
        ' maps
        If MobileDocument.Map.Visible Then
            ' The final True/False/False/0 arguments are passed as fixed values for every exported
            ' area.
            MobileDocument.Map.DrawMap("Exporting data", MobileDocument.ZoomFactor, Area.Bounds.LocalX_Min, Area.Bounds.LocalY_Min, Area.Bounds.LocalX_Max, Area.Bounds.LocalY_Max, MobileDocument.TileWidthPix, MobileDocument.TileHeightPix, gMap, True, False, False, 0)
        End If

        ' hillshading
        If MapScreen.ReliefEnabled Then DrawShadedRelief(MobileDocument.ZoomFactor, Area.Bounds.LocalX_Min, Area.Bounds.LocalY_Min, Area.Bounds.LocalX_Max, Area.Bounds.LocalY_Max, MobileDocument.TileWidthPix, MobileDocument.TileHeightPix, gMap, MapScreen.ReliefShadingIntensity / 10)

        ' brightness and contrast drawing routine
        DrawBrightness(gMap, MapScreen.MapBrightness, MobileDocument.TileWidthPix, MobileDocument.TileHeightPix)

        ' ruler
        If MapScreen.MapRulerEnabled Then DrawRuler(MobileDocument.ZoomFactor, MapScreen.CrdSysId, Area.Bounds.LocalX_Min, Area.Bounds.LocalY_Min, Area.Bounds.LocalX_Max, Area.Bounds.LocalY_Max, MobileDocument.TileWidthPix, MobileDocument.TileHeightPix, gMap)

        ' grid
        If MapScreen.OSGridEnabled Then
            ' Only coordinate system ids 800 and 1000 have a grid drawer here; any other id draws
            ' no grid even when the grid is enabled.
            Select Case MapScreen.CrdSysId
                Case 800
                    DrawOSGrid(MobileDocument.ZoomFactor, Area.Bounds.LocalX_Min, Area.Bounds.LocalY_Min, Area.Bounds.LocalX_Max, Area.Bounds.LocalY_Max, MobileDocument.TileWidthPix, MobileDocument.TileHeightPix, gMap)
                Case 1000 ' OSI (Irish)
                    DrawOSiGrid(MobileDocument.ZoomFactor, Area.Bounds.LocalX_Min, Area.Bounds.LocalY_Min, Area.Bounds.LocalX_Max, Area.Bounds.LocalY_Max, MobileDocument.TileWidthPix, MobileDocument.TileHeightPix, gMap)
            End Select
        End If

        ' With ExportMapOnly set, the bitmap holds only the base map and overlays, with no tracks,
        ' groups or plugin drawing.
        If MobileDocument.ExportMapOnly = False Then
            ' layers last
            gMap.SmoothingMode = Settings.Layers1Smoothing

            ' first tracks (no animation)
            Dim Group As cGroup = Nothing
            ' Non-animated groups are drawn first with the first smoothing mode, then animated
            ' ones with the second. This keeps animated tracks above static ones.
            For i As Integer = 0 To Groups.Count - 1
                Group = CType(Groups.Item(i), cGroup)
                If Not Group.Animated Then Group.Draw(MobileDocument.ZoomFactor, Area.Bounds.LocalX_Min, Area.Bounds.LocalY_Min, Area.Bounds.LocalX_Max, Area.Bounds.LocalY_Max, MobileDocument.TileWidthPix, MobileDocument.TileHeightPix, gMap)
            Next

            ' app groups
            For i As Integer = 0 To AppGroups.Count - 1
                Group = CType(AppGroups.Item(i), cGroup)
                ' App groups are included only when AppGroupPrint is set, and they follow the same
                ' static-then-animated split as normal groups.
                If Group.AppGroupPrint And Not Group.Animated Then Group.Draw(MobileDocument.ZoomFactor, Area.Bounds.LocalX_Min, Area.Bounds.LocalY_Min, Area.Bounds.LocalX_Max, Area.Bounds.LocalY_Max, MobileDocument.TileWidthPix, MobileDocument.TileHeightPix, gMap)
            Next

            gMap.SmoothingMode = Settings.Layers2Smoothing
            ' then tracks (animation)
            For i As Integer = 0 To Groups.Count - 1
                Group = CType(Groups.Item(i), cGroup)
                If Group.Animated Then Group.Draw(MobileDocument.ZoomFactor, Area.Bounds.LocalX_Min, Area.Bounds.LocalY_Min, Area.Bounds.LocalX_Max, Area.Bounds.LocalY_Max, MobileDocument.TileWidthPix, MobileDocument.TileHeightPix, gMap)
            Next

            ' app groups
            For i As Integer = 0 To AppGroups.Count - 1
                Group = CType(AppGroups.Item(i), cGroup)
                If Group.AppGroupPrint And Group.Animated Then Group.Draw(MobileDocument.ZoomFactor, Area.Bounds.LocalX_Min, Area.Bounds.LocalY_Min, Area.Bounds.LocalX_Max, Area.Bounds.LocalY_Max, MobileDocument.TileWidthPix, MobileDocument.TileHeightPix, gMap)
            Next

            ' draw plugin components
            gMap.SmoothingMode = Settings.PluginsSmoothing
            ' Plugins draw last, with the mobile zoom correction still in MapScreen from DoExport,
            ' and with NO_PREPARE_MESSAGE as the source.
            ParentFrm.SendDrawMessage(MobileDocument.ZoomFactor, Area.Bounds.LocalX_Min, Area.Bounds.LocalY_Min, Area.Bounds.LocalX_Max, Area.Bounds.LocalY_Max, MobileDocument.TileWidthPix, MobileDocument.TileHeightPix, gMap, MapScreen.ZoomCorrectionY, NO_PREPARE_MESSAGE)
        End If
        gMap.Dispose()
        Return bm
    End Function

    ''' <summary>
    ''' Renders one area and writes it in two places: JPEG bytes appended to the .dat through bw,
    ''' and one Area element with a Tile child per tile into xXml. Each Tile holds the byte offset
    ''' and size that link the index to the data. It always returns True.
    ''' </summary>
    Public Function PrepareExport(ByVal Area As cArea, ByVal xXml As XmlTextWriter, ByVal bw As BinaryWriter) As Boolean

        ' 1) calculate what files will be sent to the mobile apps 
        '    a) i) feature file: an extract from one track, one topo... etc   -  performed at DoExport, no need to do in here
        '      ii) data file xml: rendered area, saved as a series of jpegs (multiple tiles)
        ' 
        '    b) all files are encrypted - performed at DoExport, no need for it in here

        ' write header
        Dim bmp As Bitmap = CreateBitmap_V1_9(Area)
        xXml.WriteStartElement(Constants.cXmlArea)
        xXml.WriteAttributeString(Constants.cXmlName, "", Area.Name)
        xXml.WriteAttributeString(Constants.cXmlX0, "", Area.Bounds.LocalX_Min.ToString.Replace(DecimalSeparator, "."))
        xXml.WriteAttributeString(Constants.cXmlY0, "", Area.Bounds.LocalY_Min.ToString.Replace(DecimalSeparator, "."))
        xXml.WriteAttributeString(Constants.cXmlX1, "", Area.Bounds.LocalX_Max.ToString.Replace(DecimalSeparator, "."))
        xXml.WriteAttributeString(Constants.cXmlY1, "", Area.Bounds.LocalY_Max.ToString.Replace(DecimalSeparator, "."))
        xXml.WriteAttributeString(Constants.cXmlTileWidth, "", bmp.Width.ToString)
        xXml.WriteAttributeString(Constants.cXmlTileHeight, "", bmp.Height.ToString)
        ' Format and Compression are both set to the JPG constant, matching the JPEG encoding used
        ' for every tile below.
        xXml.WriteAttributeString(Constants.cXmlFormat, "", Constants.cXmlJPG) ' always use compressed files on mobile
        xXml.WriteAttributeString("Compression", "", Constants.cXmlJPG)

        ' create a bitmap for every 256 pixels
        Dim tileHcnt As Integer = bmp.Height / 256 - 1
        For j As Integer = 0 To tileHcnt ' i<=
            Dim tileWcnt As Integer = bmp.Width / 256 - 1
            ' Tiles are emitted row by row, left to right, and the Tile elements follow the same
            ' order.
            For i As Integer = 0 To tileWcnt ' i<=

                ' calculate source rectangle
                Dim SrcRect As New Rectangle(i * 256, j * 256, 256, 256)

                ' render into bitmap
                Dim tilebmp As New Bitmap(256, 256, Imaging.PixelFormat.Format32bppPArgb)
                Dim tileg As Graphics = Graphics.FromImage(tilebmp)
                'the part of the source not to draw is defined by the width and height 
                tileg.DrawImage(bmp, 0, 0, SrcRect, System.Drawing.GraphicsUnit.Pixel)
                tileg.Dispose()
                SrcRect = Nothing

                ' write into data stream
                Dim jpegms As New MemoryStream
                ' Quality 80 is used for every tile.
                ImageTools.SaveJpegToStream(jpegms, tilebmp, 80)
                tilebmp.Dispose()
                tilebmp = Nothing
                Dim jpegBytes As Byte() = jpegms.ToArray
                ' Seeking to the end returns the current file length, which becomes the tile's
                ' Begin offset. Because every area appends to the same stream, offsets keep
                ' growing across areas, e.g. 0, then 5120, and so on.
                Dim i_SeekOrigin As Long = bw.Seek(0, SeekOrigin.End)
                ' Length is UBound of the byte array, which is one less than the byte count: a
                ' 5120-byte JPEG is recorded as 5119.
                Dim i_jpeg_size As Long = UBound(jpegBytes)
                bw.Write(jpegBytes)
                ' write into xml file

                jpegms.Close()
                jpegms.Dispose()
                jpegms = Nothing
                jpegBytes = Nothing

                xXml.WriteStartElement(Constants.cXmlTile)
                xXml.WriteAttributeString(Constants.cXmlBegin, "", i_SeekOrigin.ToString)
                xXml.WriteAttributeString(Constants.cXmlLength, "", i_jpeg_size.ToString)
                xXml.WriteEndElement()

            Next
        Next

        bw.Flush()

        bmp.Dispose()
        bmp = Nothing

        ' Closes the Area element opened at the top, so each call adds exactly one complete Area
        ' element to the root.
        xXml.WriteEndElement()
        xXml.Flush()

        Return True
    End Function

    ''' <summary>
    ''' Loads the settings file copied from the device and reads the two values at the XPath
    ''' constants into the ByRef strings. It returns False if the file cannot be loaded or either
    ''' value is missing, and the second value is read only after the first succeeds.
    ''' </summary>
    Private Function GetQuoMobilePaths(ByVal SettingsFile As String, ByRef DeviceMapsPath As String, ByRef DeviceDataPath As String) As Boolean

        ' returns path to xml file (path in device) and data folder where maps should be copied into
        Dim xpndoc As XPathDocument = Nothing
        Dim xpn_Nav As XPathNavigator = Nothing
        Try
            xpndoc = New XPathDocument(SettingsFile)
            xpn_Nav = xpndoc.CreateNavigator()
        Catch ex As Exception
            LogError(Script.ClassName, Script.Me, "GetQuoMobilePaths", Constants.cErrorLoadingSettings, "Unable to load settings file", ex.Message, SettingsFile, False)
            Return False
        End Try

        If Settings.GetValue(xpn_Nav, Constants.cXmlQuoMobileMapspath, DeviceMapsPath) = False Then
            Return False
        ElseIf Settings.GetValue(xpn_Nav, Constants.cXmlQuoMobiledatapath, DeviceDataPath) = False Then
            Return False
        Else
            Return True
        End If

    End Function

    Private Sub UpdateLanguage()
        ' Localised texts are looked up by the TextID names. The info label starts empty until
        ' DoExport sets its first status.
        Text = GetLanguageValue(TextID.ExportingData, "", "", "", "", "", "", "")

        btnCancel.Text = GetLanguageValue(TextID.cButtonCancel, "", "", "", "", "", "", "")
        lbInfo.Text = ""
    End Sub

    Private Sub frm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Turning off the cross-thread check lets DoExport, running on the worker thread, set the
        ' label, progress bar and cursor and close the form directly.
        Control.CheckForIllegalCrossThreadCalls = False
        UpdateLanguage()
        ' Any close before DoExport sets a result reports Cancel.
        DialogResult_ = Windows.Forms.DialogResult.Cancel
        CanceledByUser = False
        ParentFrm = CType(GetMainForm(), frmMain)
        ' The export starts as soon as the form loads, so MobileDocument must already be set.
        ThreadExport = New Thread(AddressOf DoExport)
        ThreadExport.Start()
    End Sub

    Private Sub frm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' abort
        Try
            If ThreadExport IsNot Nothing Then
                If ThreadExport.IsAlive Then
                    ' A thread still running when the form closes (for example, when DoExport
                    ' itself called Close) is aborted, and the handler waits up to 500 ms for it.
                    ' Any exception from this is swallowed so the close finishes.
                    ThreadExport.Abort()
                    ThreadExport.Join(500)
                End If
            End If
        Catch ex As Exception
        End Try
        ThreadExport = Nothing
        ParentFrm = Nothing

        ' Copies the stored result to the form's DialogResult, which the caller of ShowDialog
        ' sees.
        Me.DialogResult = DialogResult_
    End Sub

    Private Sub frm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            ' Escape takes the same path as the Cancel button, even after the button is disabled
            ' during the transfer.
            btnCancel_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.lbInfo.Text = GetLanguageValue(TextID.CancelingDotDotDot, "", "", "", "", "", "", "")
        ' Only raises the flag; DoExport notices it after the current area and does the cleanup
        ' and closing itself.
        CanceledByUser = True
        Return
    End Sub

#Region "Names"

    ''' <summary>Texts of this window, looked up by these names in the current language (GetLanguageValue(name)).</summary>
    Private NotInheritable Class TextID
        Public Const ExportingData As String = "ExportingData"
        Public Const ExportingDataDotDotDot As String = "ExportingDataDotDotDot"
        Public Const SendingDataToDevice As String = "SendingDataToDevice"
        Public Const CopyingFilesToDevice As String = "CopyingFilesToDevice"
        Public Const CouldNotTransferAllFilesToTheMobileDevice As String = "CouldNotTransferAllFilesToTheMobileDevice"
        Public Const AllFilesSuccessfullyTransferredToTheMobileDevice As String = "AllFilesSuccessfullyTransferredToTheMobileDevice"
        Public Const ErrorsOccured As String = "ErrorsOccured"
        Public Const CancelingDotDotDot As String = "CancelingDotDotDot"
        Public Const cButtonCancel As String = "cButtonCancel"
    End Class

    ''' <summary>
    ''' Error numbers that this window logs, the element and attribute names of the mobile index (.qsm) and the
    ''' paths in the settings file of the mobile application.
    ''' </summary>
    Private NotInheritable Class Constants
        Public Const cErrorUnableToCreateDirectory As String = "1"
        Public Const cErrorDeletingFile As String = "2"
        Public Const cErrorSomethingFailed As String = "3"
        Public Const cErrorStartRAPI As String = "4"
        Public Const cErrorOpeningExplorer As String = "5"
        Public Const cErrorLoadingSettings As String = "6"

        Public Const cXmlRoot As String = "QuoMobileMap"
        Public Const cXmlDeviceID As String = "DeviceID"
        Public Const cXmlCrdSys As String = "CrdSys"
        Public Const cXmlZoomFactor As String = "ZoomFactor"
        Public Const cXmlZoomCorrectionY As String = "ZoomCorrectionY"
        Public Const cXmlArea As String = "Area"
        Public Const cXmlName As String = "Name"
        Public Const cXmlX0 As String = "X0"
        Public Const cXmlY0 As String = "Y0"
        Public Const cXmlX1 As String = "X1"
        Public Const cXmlY1 As String = "Y1"
        Public Const cXmlTileWidth As String = "TileWidth"
        Public Const cXmlTileHeight As String = "TileHeight"
        Public Const cXmlFormat As String = "Format"
        Public Const cXmlJPG As String = "JPG"
        Public Const cXmlTile As String = "Tile"
        Public Const cXmlBegin As String = "Begin"
        Public Const cXmlLength As String = "Length"

        Public Const cXmlQuoMobileMapspath As String = "/QuoMobile/mapspath"
        Public Const cXmlQuoMobiledatapath As String = "/QuoMobile/datapath"
    End Class

    ''' <summary>The settings file of each mobile application on the device, probed in DoExport to find which one is installed.</summary>
    Private Const SLASH_QuoMobile_QuoMobile As String = "\QuoMobile\QuoMobile.xml"
    Private Const SLASH_QuoAthlete_QuoMobile As String = "\QuoAthlete\QuoMobile.xml"
    Private Const SLASH_QuoNomads_QuoMobile As String = "\QuoNomads\QuoMobile.xml"
    Private Const SLASH_QuoLogs_QuoMobile As String = "\QuoLogs\QuoMobile.xml"

    ''' <summary>The Source of SendDrawMessage for a tile drawn here: the plugins draw without preparing the screen.</summary>
    Private Const NO_PREPARE_MESSAGE As String = "NoPrepare"

#End Region

End Class
