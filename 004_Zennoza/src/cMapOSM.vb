' Draws a layer of web map tiles in the standard z/x/y scheme onto a Graphics. DrawMap snaps the
' screen zoom to a tile level with GetOsmZoom and asks GetTiles for the tiles covering the view's
' longitude/latitude rectangle. For each visible tile it tries the shared in-memory buffer, then
' the temp folder, then the web, and draws the tile stretched into place. Load must run first: it
' creates the tile folder, the WebClient and the ImageAttributes used for opacity, and turns
' smooth panning off; Unload restores smooth panning and disposes those objects. The buffer is
' goPublic.TileBufferOSM, keyed by tile file name and capped at Settings.MapBuffer entries, with
' the oldest entry removed first. Members of cMap this layer does not use are overridden as no-ops
' or fixed values.
Imports System.ComponentModel

Public Class cMapOSM
    Inherits Zennoza.cMap

    ''' <summary>
    ''' Folder that tiles are read from and downloaded into; Load sets it, so it stays empty until
    ''' Load runs.
    ''' </summary>
    Dim TempPath As String = ""
    ''' <summary>
    ''' Shared downloader for every tile fetch. Load creates it with the application's proxy when
    ''' one is configured, and Unload disposes it.
    ''' </summary>
    Dim WC As Net.WebClient = Nothing
    ''' <summary>
    ''' Holds the map screen's smooth-pan setting from Load, so Unload can put it back after this
    ''' layer forced it off.
    ''' </summary>
    Dim ForceSmoothPanValue As Boolean = False
    '---------------------------------------------------

    ' The tiles' folder under the temporary download folder.
    Private Const GC_OSM_Subfolder As String = "\OSM"
    ' DrawMap's Source values (as cMapOSAPI's): no status text while tiles are fetched, and a refresh of the
    ' map once a fetched tile is drawn.
    Private Const LNG_FROM_BUFFER_ONLY As String = "DONTSET"
    Private Const LNG_FROM_FILES_ONLY_AND_SAVE_EXTERNALLY As String = "APPLYCHANGES"
    ' The texts of the log entries.
    Private Const LNG_FOLDER_NOT_CREATED As String = "Folder not created"
    Private Const LNG_ERROR_CREATING_TEMP_FOLDER As String = "Error creating the temporary folder"
    Private Const LNG_FILE_CORRUPTED As String = "File corrupted"
    Private Const LNG_NOT_POSSIBLE_TO_OPEN_THIS_FILE As String = "This file cannot be opened"
    Private Const LNG_CANT_DOWNLOAD_FILE_FROM_WEB As String = "The file cannot be downloaded"
    Private Const LNG_CHECK_INTERNET_CONNECTION As String = "Check the internet connection"

    Public Sub New()
        MyBase.New()
    End Sub

#Region "LoadUnload"
    ''' <summary>
    ''' Must succeed before DrawMap is used, since DrawMap reads TempPath, WC and attr. If the
    ''' folder cannot be created, it logs the error, keeps the exception in LastError and returns
    ''' False without creating the downloader or the image attributes.
    ''' </summary>
    Public Overloads Overrides Function Load() As Boolean
        LastError = Nothing

        'Controllo che esista la cartella temporanea
        TempPath = goPublic.Settings.TempDownloadFolder & GC_OSM_Subfolder
        If Not IO.Directory.Exists(TempPath) Then
            Try
                Call IO.Directory.CreateDirectory(TempPath)
            Catch ex As Exception
                goPublic.LogError(goPublic.Script.CurrentFunction, goPublic.Script.CurrentName, LNG_FOLDER_NOT_CREATED, LNG_ERROR_CREATING_TEMP_FOLDER, "", ex.Message, TempPath, False)
                LastError = ex
                Return False
            End Try
        End If

        'Inizializzo
        WC = New Net.WebClient
        Dim _WProxy As Net.WebProxy = goPublic.GetProxy
        If _WProxy IsNot Nothing Then WC.Proxy = _WProxy
        ' attr carries the opacity matrix that DrawMap applies. Mirrored wrapping makes GDI+
        ' sample reflected edge pixels when a tile is scaled, instead of blending the border with
        ' transparency, which avoids faint seams between neighbouring tiles.
        attr = New Imaging.ImageAttributes
        attr.SetWrapMode(Drawing2D.WrapMode.TileFlipXY)
        ' The current smooth-pan choice is saved before being forced off and its toggle disabled;
        ' Unload reverses both steps in the opposite order.
        ForceSmoothPanValue = goPublic.MapScreen.SmoothPan
        goPublic.MapScreen.SmoothPan = False
        goPublic.SetSmoothPanEnabled = False
        ' The explorer's map-screen property grid is refreshed after the change. This is skipped
        ' during start-up or when the explorer form does not exist.
        If goPublic.LoadingApplication = False And frmMain.fExplorer IsNot Nothing Then
            Call frmMain.fExplorer.propMapScreen.Refresh()
        End If
        Return True
    End Function
    ''' <summary>
    ''' Assumes Load has run, because attr is disposed with no null check. WC is checked and then
    ''' cleared, so a later fetch cannot reach a disposed client.
    ''' </summary>
    Public Overloads Overrides Function Unload() As Boolean
        Call attr.Dispose()
        If WC IsNot Nothing Then Call WC.Dispose()
        WC = Nothing
        goPublic.SetSmoothPanEnabled = True
        goPublic.MapScreen.SmoothPan = ForceSmoothPanValue
        If goPublic.UnloadingApplication = False And frmMain.fExplorer IsNot Nothing Then
            Call frmMain.fExplorer.propMapScreen.Refresh()
        End If
        Return True
    End Function
#End Region

#Region "Public methods"
    ''' <summary>
    ''' Returns False only when opacity is zero and nothing is drawn. Otherwise it returns True,
    ''' even if the Escape key cut the loop short or some tiles failed. goPublic.DrawingMap is True
    ''' for the whole pass and reset on both exits. DrawnTilesCount is only incremented, so callers
    ''' pass in their running total.
    ''' </summary>
    Public Overloads Overrides Function DrawMap(ByVal Source As String, ByVal ZoomFactor As Double, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal Xpix As Integer, ByVal Ypix As Integer, ByVal g As Graphics, Optional ByVal OverrideForceZoom As Boolean = False, Optional ByVal UseTileBuffer As Boolean = True, Optional ByVal IgnoreEscapeKey As Boolean = False, Optional ByRef DrawnTilesCount As Integer = 0) As Boolean
        'Inizializzo
        goPublic.DrawingMap = True
        LastError = Nothing
        ' mOpacity is treated as a 0..1 fraction: 1 draws tiles unchanged, and any value in
        ' between builds a matrix.
        If mOpacity = 0 Then
            goPublic.DrawingMap = False
            Return False
        ElseIf mOpacity = 1 Then
            attr.ClearColorMatrix()
        Else
            ' The row for source alpha is all zeros and the last (translation) row adds mOpacity,
            ' so every output pixel's alpha becomes mOpacity whatever the tile's own alpha was;
            ' for example, 0.4 draws the tile at 40 percent.
            Dim ColorMatrix As New System.Drawing.Imaging.ColorMatrix(New Single()() {New Single() {1, 0, 0, 0, 0}, New Single() {0, 1, 0, 0, 0}, New Single() {0, 0, 1, 0, 0}, New Single(4) {}, New Single() {0, 0, 0, mOpacity, 1}})
            attr.SetColorMatrix(ColorMatrix)

        End If

        'Ottengo i Tasselli da visualizzare
        Dim Zoom As Integer = GetOsmZoom(ZoomFactor)
        Dim TilesArray As ArrayList = GetTiles(X1, Y1, X2, Y2, Zoom)


        'Ciclo per ogni tassello
        For Each SingleTile As cTileOSM In TilesArray
            If IgnoreEscapeKey = False Then
                ' GetAsyncKeyState sets its high bit while the key is down, which makes the value
                ' negative. The loop then stops and the tiles drawn so far remain on screen.
                If GetAsyncKeyState(Keys.Escape) < 0 Then Exit For
            End If
            Dim TileVisible As Boolean = True
            Dim CheckRefreshMap As Boolean = False
            ' Tiles whose bounds lie wholly outside the view are skipped; a tile that only touches
            ' an edge still counts as visible. Y1 is the tile's south edge and Y2 its north edge,
            ' as GetTiles builds them.
            If SingleTile.X2 < X1 Then TileVisible = False
            If SingleTile.X1 > X2 Then TileVisible = False
            If SingleTile.Y2 < Y1 Then TileVisible = False
            If SingleTile.Y1 > Y2 Then TileVisible = False
            If TileVisible Then
                'Provo a caricare il tassello dalla Buffer e, se non esiste, dalla cartella temporanea
                '****************************************************************************
                Dim TileImage As Bitmap = GetTileFromBuffer(SingleTile.FileName)
                If TileImage Is Nothing Then
                    TileImage = GetTileFromFile(TempPath, SingleTile.FileName, True)

                    ' In offline mode, a tile missing from both the buffer and the folder is
                    ' simply not drawn.
                    If TileImage Is Nothing And mOfflineMode = False Then
                        If Source <> LNG_FROM_BUFFER_ONLY Then
                            'Mostro la scritta "Scarico su Web >>>"
                            Call goPublic.SetInfoText(goPublic.GetLanguageValue(1578, "Downloading from Web..."), False)
                        End If
                        'Ancora non presente, vado a scaricarmi da web nella cartella Temp
                        '****************************************************************************
                        TileImage = GetTileFromWeb(TempPath, SingleTile.Url, SingleTile.FileName)
                        ' Set whether or not the download succeeded, but the form refresh below
                        ' only happens when an image was obtained.
                        If Source = LNG_FROM_FILES_ONLY_AND_SAVE_EXTERNALLY Then
                            CheckRefreshMap = True
                        End If
                        If Source <> LNG_FROM_BUFFER_ONLY Then
                            'Tolgo la scritta
                            Call goPublic.SetInfoText("", True)
                        End If
                    End If

                End If
                If Not TileImage Is Nothing Then
                    ' A tile that came from the buffer is passed in again, but AddTileToBuffer
                    ' returns early on a matching file name, so no duplicate entry is created.
                    If UseTileBuffer Then
                        Call AddTileToBuffer(SingleTile.Url, SingleTile.FileName, SingleTile.Zoom, SingleTile.X1, SingleTile.Y1, SingleTile.X2, SingleTile.Y2, TileImage)
                    End If
                    'Disegno il Tassello mappa
                    Dim Param1 As Single = (SingleTile.X1 - X1) / ZoomFactor
                    Dim Param2 As Single = (Y2 - SingleTile.Y2) / (ZoomFactor / goPublic.MapScreen.ZoomCorrectionY)

                    Dim Param3 As Single = (SingleTile.X2 - X1) / ZoomFactor
                    Dim Param4 As Single = (Y2 - SingleTile.Y2) / (ZoomFactor / goPublic.MapScreen.ZoomCorrectionY)

                    Dim Param5 As Single = (SingleTile.X1 - X1) / ZoomFactor
                    Dim Param6 As Single = (Y2 - SingleTile.Y1) / (ZoomFactor / goPublic.MapScreen.ZoomCorrectionY)

                    Dim TileCorners() As Drawing.PointF = {New PointF(Param1, Param2), New PointF(Param3, Param4), New PointF(Param5, Param6)}
                    'Disegno il tassello 
                    '------------------------------------------------------
                    g.DrawImage(TileImage, TileCorners, New Rectangle(0, 0, TileImage.Width, TileImage.Height), GraphicsUnit.Pixel, attr)
                    DrawnTilesCount += 1

                    'Pulisco
                    '------------------------------------------------------
                    TileImage.Dispose()
                    TileImage = Nothing
                    If CheckRefreshMap Then
                        frmMain.Refresh()
                    End If
                End If
            End If
        Next

        goPublic.DrawingMap = False
        Return True
    End Function
    Public Overloads Overrides Function GetCopyright(ByRef MapSource As String, ByRef cImage As Image) As Boolean
        MapSource = ""
        cImage = Nothing
        Return False
    End Function
    ''' <summary>
    ''' No overview image is offered, so callers get Nothing and the ByRef bounds stay as they were
    ''' passed.
    ''' </summary>
    Public Overloads Overrides Function GetNavigator(ByRef X1 As Double, ByRef Y1 As Double, ByRef X2 As Double, ByRef Y2 As Double) As Image
        Return Nothing
    End Function

    ''' <summary>
    ''' The layer has no fixed centre; both coordinates report the application's empty marker.
    ''' </summary>
    <Browsable(False)> Public Overrides ReadOnly Property Xc As Double
        Get
            Return goPublic.DefaultEmptyValue
        End Get
    End Property
    <Browsable(False)> Public Overrides ReadOnly Property Yc As Double
        Get
            Return goPublic.DefaultEmptyValue
        End Get
    End Property
    ''' <summary>
    ''' Reports the snapped degrees-per-pixel of the band that the map screen's current zoom falls
    ''' into, which is the same band DrawMap uses for its tile level.
    ''' </summary>
    <Browsable(False)> Public Overrides ReadOnly Property ZoomFactor As Double
        Get
            Return GetOsmzoomFactor(goPublic.MapScreen.ZoomFactor)
        End Get
    End Property

    <LocalCategory(151, "A."), _
    LocalDescription(107), LocalDisplayName(106, "01."), _
    Bindable(False), _
    [ReadOnly](False), _
    DefaultValue(True), _
    TypeConverter(GetType(YesNoTypeConverter)), _
    DesignOnly(False), _
    Browsable(True)> _
    Public Overloads Overrides Property Visible() As Boolean
        Get
            Return mVisible
        End Get
        Set(ByVal value As Boolean)
            ' The field is always updated. The map tree's check box is synced only if a node with
            ' this layer's Key exists, and SuppressAfterCheckEvent is raised just for that
            ' assignment.
            mVisible = value
            Dim MapNode As Crownwood.DotNetMagic2005.Controls.Node = frmMain.fExplorer.treeMaps.GetNodeFromKey(Key)
            If Not MapNode Is Nothing Then
                goPublic.SuppressAfterCheckEvent = True
                MapNode.Checked = value
                goPublic.SuppressAfterCheckEvent = False
            End If
        End Set
    End Property

    <LocalCategory(115, "B."), _
    LocalDescription(1580), LocalDisplayName(1579, "02."), _
    Bindable(False), _
    [ReadOnly](False), _
    DefaultValue(False), _
    TypeConverter(GetType(YesNoTypeConverter)), _
    DesignOnly(False), _
    Browsable(True)> _
    Public Overloads Overrides Property OfflineMode() As Boolean
        Get
            Return mOfflineMode
        End Get
        Set(ByVal value As Boolean)
            ' DrawMap reads this on every pass, so a change applies to the next draw. When
            ' offline, buffered tiles and saved files younger than 90 days are still drawn.
            mOfflineMode = value
        End Set
    End Property
#End Region

#Region "Private methods"
    ''' <summary>
    ''' Returns every tile of the given level that intersects the rectangle, with X as longitude and
    ''' Y as latitude in degrees. Inputs are clamped to ±179 and ±84 so the Mercator formulas below
    ''' stay finite and the indices stay inside the 2^Zoom grid.
    ''' </summary>
    Public Function GetTiles(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal Zoom As Integer) As ArrayList
        Dim ReturnArray As New ArrayList
        If X1 < -179 Then X1 = -179
        If X1 > 179 Then X1 = 179
        If X2 < -179 Then X2 = -179
        If X2 > 179 Then X2 = 179
        If Y1 < -84 Then Y1 = -84
        If Y1 > 84 Then Y1 = 84
        If Y2 < -84 Then Y2 = -84
        If Y2 > 84 Then Y2 = 84


        ' Column from longitude: with Zoom 2, X1 = -179 gives floor(1/360 × 4) = 0, and X2 = 179
        ' gives floor(359/360 × 4) = 3.
        Dim xMin As Integer = Math.Floor((X1 + 180.0) / 360.0 * (2 ^ Zoom))
        ' Tile rows count from the north, so the minimum row comes from the top latitude Y2 and
        ' the maximum from Y1. At latitude 0, tan 0 + 1/cos 0 = 1 and log 1 = 0, so with Zoom 2
        ' the row is floor(0.5 × 4) = 2.
        Dim yMin As Integer = (Math.Floor((1.0 - Math.Log(Math.Tan((Y2 * Math.PI) / 180.0) + 1.0 / Math.Cos((Y2 * Math.PI) / 180.0)) / Math.PI) / 2.0 * (2 ^ Zoom)))

        Dim xMax As Integer = Math.Floor((X2 + 180.0) / 360.0 * (2 ^ Zoom))
        Dim yMax As Integer = (Math.Floor((1.0 - Math.Log(Math.Tan((Y1 * Math.PI) / 180.0) + 1.0 / Math.Cos((Y1 * Math.PI) / 180.0)) / Math.PI) / 2.0 * (2 ^ Zoom)))

        Dim LeftLongitude As Double
        Dim RightLongitude As Double
        Dim TopLatitude As Double
        Dim BottomLatitude As Double
        Dim TileUrl As String
        Dim ServerName As String
        Dim ServerIndex As Integer = 0
        ' Grid width in tiles. Both loops include their ends, so the tile count is (xMax - xMin +
        ' 1) × (yMax - yMin + 1).
        Dim n As Long = 2 ^ Zoom
        Dim LatitudeRadians As Double
        For x As Integer = xMin To xMax
            For y As Integer = yMin To yMax

                ' Inverse of the formulas above, giving each tile's edges in degrees. With Zoom 2,
                ' x = 1 spans -90 to 0 longitude, and y = 2 spans 0 down to about -66.5 latitude.
                LeftLongitude = x / n * 360.0 - 180.0
                LatitudeRadians = Math.Atan(Math.Sinh(Math.PI * (1.0 - (2 * y) / n)))
                TopLatitude = LatitudeRadians * 180.0 / Math.PI

                RightLongitude = (x + 1) / n * 360.0 - 180.0
                LatitudeRadians = Math.Atan(Math.Sinh(Math.PI * (1.0 - (2 * (y + 1)) / n)))
                BottomLatitude = LatitudeRadians * 180.0 / Math.PI

                ' Rotates requests across three host prefixes in the order a, b, c, a, b, c. After
                ' 3 the index wraps to 0, which the Else branch maps to a and resets to 1.
                ServerIndex += 1
                If ServerIndex > 3 Then ServerIndex = 0
                Select Case ServerIndex
                    Case 1
                        ServerName = "a"
                    Case 2
                        ServerName = "b"
                    Case 3
                        ServerName = "c"
                    Case Else
                        ServerName = "a"
                        ServerIndex = 1
                End Select
                ' Builds the z/x/y tile path under DataFolder from the base class. The file name
                ' built next is the key for both the in-memory buffer and the temp folder, so
                ' tiles with the same HeaderFile, level and position share one cache entry.
                TileUrl = "http://" & ServerName & DataFolder & Zoom & "/" & x & "/" & y & ".png"
                ' The constructor takes west, south, east and north in that order, so the tile's
                ' Y1 is its bottom edge and Y2 its top edge.
                ReturnArray.Add(New cTileOSM(TileUrl, _
                                             HeaderFile & "_" & Zoom & "_" & x & "_" & y & ".png", _
                                             Zoom, LeftLongitude, BottomLatitude, RightLongitude, TopLatitude))


            Next
        Next
        Return ReturnArray
    End Function
    ''' <summary>
    ''' Keeps the buffer unique by file name and bounded by Settings.MapBuffer. At capacity, the
    ''' entry at index 0, the oldest one added, is disposed and removed before the new one is
    ''' appended. Looking up a tile does not move it, so eviction follows insertion order, not use.
    ''' The caller's bitmap is cloned, so the caller keeps its own copy.
    ''' </summary>
    Public Sub AddTileToBuffer(ByVal tUrl As String, ByVal tFileName As String, ByVal tZoom As Integer, ByVal tX1 As Double, ByVal tY1 As Double, ByVal tX2 As Double, ByVal tY2 As Double, ByVal tTileImage As Bitmap)
        For Each cTile As cTileOSM In goPublic.TileBufferOSM
            If cTile.FileName = tFileName Then
                Return 'Già presente
            End If
        Next
        If Not goPublic.TileBufferOSM.Count < goPublic.Settings.MapBuffer Then
            Dim cTile As cTileOSM = goPublic.TileBufferOSM.Item(0)
            Call cTile.Dispose()
            cTile = Nothing
            Call goPublic.TileBufferOSM.RemoveAt(0)
        End If

        Dim NewTile As New cTileOSM(tUrl, tFileName, tZoom, tX1, tY1, tX2, tY2)
        NewTile.TileImage = CType(tTileImage.Clone, Bitmap)
        Call goPublic.TileBufferOSM.Add(NewTile)

    End Sub
    ''' <summary>
    ''' Searches by file name in list order. Returns a clone that the caller must dispose, or
    ''' Nothing when the tile is absent.
    ''' </summary>
    Public Function GetTileFromBuffer(ByVal FileName As String) As Bitmap
        For Each cTile As cTileOSM In goPublic.TileBufferOSM
            If cTile.FileName = FileName Then
                Return CType(cTile.TileImage.Clone, Bitmap)
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns Nothing for a missing, expired or unreadable file, and also logs unreadable files.
    ''' The result is a new bitmap owned by the caller.
    ''' </summary>
    Private Function GetTileFromFile(ByVal TempPath As String, ByVal FileName As String, ByVal CheckExpireDays As Boolean) As Bitmap
        Dim cImageFile As String = TempPath & "\" & FileName
        Dim ExpireDays As Integer = 90
        If IO.File.Exists(cImageFile) Then
            Try
                If CheckExpireDays And ExpireDays > 0 Then
                    'Controllo il tempo di permanenza di questo tassello immagine
                    Dim file As New IO.FileInfo(cImageFile)
                    ' Age is counted in whole days since the last write, in either direction, so a
                    ' file with a future timestamp also expires once it is more than 90 days away.
                    If Math.Abs(DateAndTime.DateDiff(DateInterval.Day, file.LastWriteTime, Now)) > ExpireDays Then
                        Return Nothing
                    End If
                End If

                ' ReadAllBytes closes the file before decoding, so no handle stays open on the
                ' tile and a later download can overwrite it.
                Dim _gif As Bitmap
                ' The file is read through the file system's own paths (as DownloadFile wrote it), so
                ' the path's separators are those of the file system; its image is copied into a new bitmap.
                Dim cImage As Image = Image.FromStream(New IO.MemoryStream(IO.File.ReadAllBytes(cImageFile)))
                ' Redrawing into a premultiplied 32-bit ARGB bitmap gives every tile the same
                ' pixel format, whatever the source PNG held, and GDI+ generally draws that format
                ' fastest.
                _gif = New Bitmap(cImage.Width, cImage.Height, Imaging.PixelFormat.Format32bppPArgb)
                Dim _whiteBmpGr As Graphics
                _whiteBmpGr = Graphics.FromImage(_gif)
                _whiteBmpGr.DrawImage(cImage, 0, 0, _gif.Width, _gif.Height)
                _whiteBmpGr.Dispose()
                _whiteBmpGr = Nothing
                cImage.Dispose()
                cImage = Nothing
                Return _gif
            Catch ex As Exception
                goPublic.LogError(goPublic.Script.CurrentFunction, goPublic.Script.CurrentName, LNG_FILE_CORRUPTED, LNG_NOT_POSSIBLE_TO_OPEN_THIS_FILE, "", ex.Message, cImageFile, False)
                Return Nothing
            End Try
        Else
            'Il tassello immagine non esiste
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' The downloaded file is read back without the age check, since it was just written. Any
    ''' failure, including WC still being Nothing before Load, is logged with the URL and target
    ''' path and yields Nothing, so DrawMap skips the tile.
    ''' </summary>
    Private Function GetTileFromWeb(ByVal TempPath As String, ByVal Url As String, ByVal FileName As String) As Bitmap
        Dim cImageFile As String = TempPath & "\" & FileName
        Try
            Call WC.DownloadFile(Url, cImageFile)
            Return GetTileFromFile(TempPath, FileName, False)
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.CurrentFunction, goPublic.Script.CurrentName, LNG_CANT_DOWNLOAD_FILE_FROM_WEB, LNG_CHECK_INTERNET_CONNECTION, "", ex.Message, Url & " -> " & cImageFile, False)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps degrees per pixel to a tile level from 5 to 17. Each band's upper threshold is about
    ''' twice its lower one, so halving the zoom factor moves one level deeper. Example: 0.003 lies
    ''' in [0.002745, 0.00549) and gives 9. A value that passes no test, which only NaN does,
    ''' reaches End Function and yields 0.
    ''' </summary>
    Private Function GetOsmZoom(ByVal ZoomFactorValue As Double) As Integer
        If ZoomFactorValue < 0.0000214843750000 Then Return 17
        If ZoomFactorValue >= 0.0000214843750000 And ZoomFactorValue < 0.0000428906250000 Then Return 16
        If ZoomFactorValue >= 0.0000428906250000 And ZoomFactorValue < 0.0000857812500000 Then Return 15
        If ZoomFactorValue >= 0.0000857812500000 And ZoomFactorValue < 0.0001715625000000 Then Return 14
        If ZoomFactorValue >= 0.0001715625000000 And ZoomFactorValue < 0.0003431250000000 Then Return 13
        If ZoomFactorValue >= 0.0003431250000000 And ZoomFactorValue < 0.0006862500000000 Then Return 12
        If ZoomFactorValue >= 0.0006862500000000 And ZoomFactorValue < 0.0013725000000000 Then Return 11
        If ZoomFactorValue >= 0.0013725000000000 And ZoomFactorValue < 0.0027450000000000 Then Return 10
        If ZoomFactorValue >= 0.0027450000000000 And ZoomFactorValue < 0.0054900000000000 Then Return 9
        If ZoomFactorValue >= 0.0054900000000000 And ZoomFactorValue < 0.0109800000000000 Then Return 8
        If ZoomFactorValue >= 0.0109800000000000 And ZoomFactorValue < 0.0219600000000000 Then Return 7
        If ZoomFactorValue >= 0.0219600000000000 And ZoomFactorValue < 0.0439200000000000 Then Return 6
        If ZoomFactorValue >= 0.0439200000000000 Then Return 5

    End Function
    ''' <summary>
    ''' Uses the same bands as GetOsmZoom but returns each band's lower threshold; below the
    ''' smallest threshold it returns half of it. Example: 0.003 returns 0.002745.
    ''' </summary>
    Private Function GetOsmzoomFactor(ByVal ZoomFactorValue As Double) As Double
        If ZoomFactorValue < 0.0000214843750000 Then Return 0.0000107421875
        If ZoomFactorValue >= 0.0000214843750000 And ZoomFactorValue < 0.0000428906250000 Then Return 0.0000214843750000
        If ZoomFactorValue >= 0.0000428906250000 And ZoomFactorValue < 0.0000857812500000 Then Return 0.0000428906250000
        If ZoomFactorValue >= 0.0000857812500000 And ZoomFactorValue < 0.0001715625000000 Then Return 0.0000857812500000
        If ZoomFactorValue >= 0.0001715625000000 And ZoomFactorValue < 0.0003431250000000 Then Return 0.0001715625000000
        If ZoomFactorValue >= 0.0003431250000000 And ZoomFactorValue < 0.0006862500000000 Then Return 0.0003431250000000
        If ZoomFactorValue >= 0.0006862500000000 And ZoomFactorValue < 0.0013725000000000 Then Return 0.0006862500000000
        If ZoomFactorValue >= 0.0013725000000000 And ZoomFactorValue < 0.0027450000000000 Then Return 0.0013725000000000
        If ZoomFactorValue >= 0.0027450000000000 And ZoomFactorValue < 0.0054900000000000 Then Return 0.0027450000000000
        If ZoomFactorValue >= 0.0054900000000000 And ZoomFactorValue < 0.0109800000000000 Then Return 0.0054900000000000
        If ZoomFactorValue >= 0.0109800000000000 And ZoomFactorValue < 0.0219600000000000 Then Return 0.0109800000000000
        If ZoomFactorValue >= 0.0219600000000000 And ZoomFactorValue < 0.0439200000000000 Then Return 0.0219600000000000
        If ZoomFactorValue >= 0.0439200000000000 Then Return 0.0439200000000000

    End Function
#End Region

#Region "NOT SUPPORTED CLASS METHODS"
    ''' <summary>
    ''' Below this point, the methods do nothing, setters discard their values and getters return
    ''' fixed answers. The properties carry Browsable(False), which keeps them out of property
    ''' grids.
    ''' </summary>
    Public Overrides Sub LoadTilesInfoFile()
        'Depreached function
    End Sub
    Public Overrides Sub CenterMapTile(ByVal MapKey As String, ByVal mtIndx As Integer)
        'Depreached function
    End Sub
    Public Overrides Sub DrawCrossInMapTileCenter(ByVal MapKey As String, ByVal mtIndx As Integer)
        'Depreached function
    End Sub
    Public Overrides Sub DrawMapTilesAreas(ByVal g As Graphics)
        'Depreached function
    End Sub
    Public Overrides Sub PopulateMapTiles(ByVal MapNode As Crownwood.DotNetMagic2005.Controls.Node)
        'Depreached function
    End Sub
    Public Overrides Sub DrawMapTilesLabels(ByVal g As Graphics)
        'Depreached function
    End Sub
    Public Overrides Function GetMapTileQmsPath(ByVal TileIndex As Integer) As String
        'Depreached function
        Return ""
    End Function
    Public Overrides Function GetMapQmsPaths() As ArrayList
        'Depreached function
        Return Nothing
    End Function
    <Browsable(False)> Public Overrides Property DrawTiles As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property
    <Browsable(False)> Public Overrides Property DrawLabels As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property
    <Browsable(False)> Public Overrides Property ForceZoomIn As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property
    <Browsable(False)> Public Overrides Property ForceZoomOut As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property
    <Browsable(False)> Public Overrides Property Opacity As Integer
        Get
            Return 100
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property
    <Browsable(False)> Public Overrides Property UseInPicture As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property
    <Browsable(False)> Public Overrides ReadOnly Property MapHasTiles As Boolean
        Get
            Return False
        End Get
    End Property
#End Region



End Class
