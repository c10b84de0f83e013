' Draws a tiled raster map layer for the cMap framework, taking each tile from an in-memory
' buffer, then a disk cache under the temp download folder, then the web, in that order. Load must
' run before DrawMap, since it creates the cache folder, the WebClient and the ImageAttributes
' that every draw uses, and it turns smooth panning off. Unload disposes these and restores the
' saved setting. DrawMap picks a zoom level from the zoom factor, has CreateTileList build the
' grid of tiles covering the view, and maps each visible tile onto the Graphics. Tiles are shared
' through goPublic.TileBufferOSOS, whose size is capped by the MapBuffer setting.
Imports System.IO
Imports System.Net
Imports System.Windows.Forms
Imports System.Drawing
Imports Microsoft.Win32
Imports Crownwood.DotNetMagic2005.Controls
Imports QuoScript.MiscFunctions
Imports System.Drawing.Drawing2D
Imports System.Math
Imports System.ComponentModel
Imports QResources.cLocalization
Imports QResources.cFlags

Public Class cMapOSOS
    Inherits cMap


    ''' <summary>
    ''' Root folder of the disk tile cache, set in Load; tile files sit in subfolders named by zoom
    ''' and coordinates.
    ''' </summary>
    Private downloadPath As String = ""
    ''' <summary>
    ''' Created in Load with the application proxy and disposed in Unload, so GetTileFromWeb works
    ''' only between those two calls.
    ''' </summary>
    Private client As Net.WebClient = Nothing

    ''' <summary>
    ''' Holds the map screen's SmoothPan value from before Load turned it off, so Unload can put it
    ''' back.
    ''' </summary>
    Private prevSmoothPanSetting As Boolean = False


    Public Sub New()


    End Sub

    ''' <summary>
    ''' Returns False with LastError set if the cache folder cannot be created, and in that case
    ''' leaves client and attr unset.
    ''' </summary>
    Public Overrides Function Load() As Boolean
        LastError = Nothing

        downloadPath = goPublic.Settings.TempDownloadFolder & "\osos"

        If Not System.IO.Directory.Exists(downloadPath) Then
            Try
                System.IO.Directory.CreateDirectory(downloadPath)
            Catch ex As Exception
                goPublic.LogError(goPublic.Script.GetFunctionName, goPublic.Script.GetCodeLine, "", "", "", ex.Message, downloadPath, False)
                LastError = ex
                Return False
            End Try
        End If

        client = New Net.WebClient
        Dim proxy As Net.WebProxy = goPublic.GetProxy()
        If Not proxy Is Nothing Then client.Proxy = proxy

        attr = New System.Drawing.Imaging.ImageAttributes()
        ' TileFlipXY mirrors edge pixels when tiles are scaled, which keeps seams from showing
        ' along tile borders.
        attr.SetWrapMode(System.Drawing.Drawing2D.WrapMode.TileFlipXY)

        prevSmoothPanSetting = goPublic.MapScreen.SmoothPan
        goPublic.MapScreen.SmoothPan = False
        goPublic.SetSmoothPanEnabled = False


        ' The property grid is refreshed only after startup, so that the disabled smooth-pan
        ' option shows without touching the explorer while the application is still loading.
        If Not goPublic.LoadingApplication And My.Forms.frmMain.fExplorer IsNot Nothing Then My.Forms.frmMain.fExplorer.propMapScreen.Refresh()

        Return True
    End Function

    Public Overrides Function Unload() As Boolean

        ' attr is created only in Load, so Unload must not be called on a layer that never loaded
        ' successfully.
        attr.Dispose()

        If client IsNot Nothing Then client.Dispose()
        client = Nothing

        goPublic.SetSmoothPanEnabled = True
        goPublic.MapScreen.SmoothPan = prevSmoothPanSetting

        If Not goPublic.UnloadingApplication And My.Forms.frmMain.fExplorer IsNot Nothing Then My.Forms.frmMain.fExplorer.propMapScreen.Refresh()

        Return True

    End Function

    ''' <summary>
    ''' Returns False without drawing when opacity is zero and True otherwise, even if some tiles
    ''' failed to load; DrawnTilesCount is ByRef and grows by one for each tile actually drawn.
    ''' </summary>
    Public Overrides Function DrawMap(ByVal Source As String, ByVal ZoomFactor As Double, ByVal X1 As Double, ByVal Y1 As Double, _
                                      ByVal X2 As Double, ByVal Y2 As Double, ByVal Xpix As Integer, ByVal Ypix As Integer, ByVal g As Drawing.Graphics, _
                                      Optional ByVal OverrideForceZoom As Boolean = False, Optional ByVal UseTileBuffer As Boolean = True, _
                                      Optional ByVal IgnoreEscapeKey As Boolean = False, Optional ByRef DrawnTilesCount As Integer = 0 _
                                      ) As Boolean


        goPublic.DrawingMap = True

        LastError = Nothing


        ' mOpacity works as a fraction: 0 skips drawing, 1 draws plain, and any other value gets a
        ' color matrix.
        Select Case mOpacity
            Case 0
                goPublic.DrawingMap = False
                Return False
            Case 1
                attr.ClearColorMatrix()
            Case Else
                Dim colorMatr As Imaging.ColorMatrix

                ' The alpha input row is all zeros and the translation row adds mOpacity, so every
                ' drawn pixel's alpha becomes mOpacity whatever the tile's own alpha; for example
                ' 0.5 draws every tile at half transparency.
                colorMatr = New Imaging.ColorMatrix(New Single()() {New Single() {1, 0, 0, 0, 0}, _
                                                            New Single() {0, 1, 0, 0, 0}, _
                                                            New Single() {0, 0, 1, 0, 0}, _
                                                            New Single(4) {}, _
                                                            New Single() {0, 0, 0, mOpacity, 1}})

                attr.SetColorMatrix(colorMatr)

        End Select

        Dim z As Integer = GetZoom(ZoomFactor)
        Dim TileList As ArrayList = CreateTileList(X1, Y1, X2, Y2, z)

        Dim t As cTileOSOS


        'check every tile if intersects the screen area
        For Each t In TileList

            ' A negative GetAsyncKeyState result means Escape is held, so a long redraw can be cut
            ' short and leave the remaining tiles undrawn.
            If Not IgnoreEscapeKey Then If GetAsyncKeyState(Keys.Escape) < 0 Then Exit For

            Dim DrawTile As Boolean = True
            Dim ReDrawNeeded As Boolean = False

            ' CreateTileList returns one extra row and column, so these bounds checks drop tiles
            ' that lie wholly outside the X1..X2, Y1..Y2 view.
            If t.X2 < X1 Then DrawTile = False
            If t.X1 > X2 Then DrawTile = False
            If t.Y2 < Y1 Then DrawTile = False
            If t.Y1 > Y2 Then DrawTile = False

            If DrawTile Then


                Dim TileImage As Bitmap
                TileImage = GetTileFromBuffer(t.FileName)
                If TileImage Is Nothing Then
                    ' The disk check rejects files older than the expiry, so a stale tile falls
                    ' through to a new download unless offline mode is on.
                    TileImage = GetTileFromFile(downloadPath, t.FileName, True)
                    If TileImage Is Nothing And Not mOfflineMode Then
                        If Source <> "WMS" Then goPublic.SetInfoText(goPublic.GetLanguageValue(1578, "", "", "", "", "", "", ""), False)
                        TileImage = GetTileFromWeb(downloadPath, t.Url, t.FileName)
                        ' A bottom-left map view is refreshed on the main form after drawing each
                        ' downloaded tile, so newly fetched tiles appear at once.
                        If Source = "MAPVIEWBOTTOMLEFT" Then ReDrawNeeded = True
                        If Source <> "WMS" Then goPublic.SetInfoText("", True)
                    End If
                End If

                If TileImage IsNot Nothing Then


                    If UseTileBuffer Then
                        ' AddTileToBuffer stores its own clone, so disposing TileImage after
                        ' drawing leaves the buffered copy usable.
                        AddTileToBuffer(t.Url, t.FileName, t.Zoom, t.X1, t.Y1, t.X2, t.Y2, TileImage)
                    End If

                    ' Map X rises to the right and Y rises upward, so X is measured from X1 and Y
                    ' from Y2 downward, both scaled to pixels by ZoomFactor with the map screen's
                    ' Y correction; for example t.X1 = 11000, X1 = 10000 and ZoomFactor 5 give 200
                    ' px.
                    Dim X11 As Single = (t.X1 - X1) / ZoomFactor
                    Dim Y11 As Single = (Y2 - t.Y2) / (ZoomFactor / goPublic.MapScreen.ZoomCorrectionY)
                    Dim X12 As Single = (t.X2 - X1) / ZoomFactor
                    Dim Y12 As Single = (Y2 - t.Y2) / (ZoomFactor / goPublic.MapScreen.ZoomCorrectionY)
                    Dim X13 As Single = (t.X1 - X1) / ZoomFactor
                    Dim Y13 As Single = (Y2 - t.Y1) / (ZoomFactor / goPublic.MapScreen.ZoomCorrectionY)

                    ' DrawImage takes three destination points as upper-left, upper-right and
                    ' lower-left, and stretches the whole tile bitmap into the parallelogram they
                    ' define.
                    Dim MapPoints(2) As PointF
                    MapPoints(0) = New PointF(X11, Y11)
                    MapPoints(1) = New PointF(X12, Y12)
                    MapPoints(2) = New PointF(X13, Y13)


                    g.DrawImage(TileImage, MapPoints, New Rectangle(0, 0, TileImage.Width, TileImage.Height), GraphicsUnit.Pixel, attr)
                    DrawnTilesCount += 1

                    TileImage.Dispose()
                    TileImage = Nothing

                    If ReDrawNeeded Then My.Forms.frmMain.Refresh()


                End If

            End If

        Next

        goPublic.DrawingMap = False

        Return True

    End Function


    ''' <summary>
    ''' Uses the Web Mercator tile formula: x = floor((lon + 180) / 360 * 2^z), so longitude 0 at z
    ''' = 1 gives column 1, while y comes from the Mercator projection of the latitude.
    ''' </summary>
    Private Function LatLongToTile2Point(ByVal Latitude As Single, ByVal Longitude As Single, ByVal z As Long) As Point

        Dim OSOSPoint As Point
        OSOSPoint.X = CLng(Floor((Longitude + 180) / 360 * (2 ^ z)))
        OSOSPoint.Y = CLng(Floor((1 - Math.Log(Math.Tan(Latitude * PI / 180) + 1 / Cos(Latitude * PI / 180)) / PI) / 2 * (2 ^ z)))

        Return OSOSPoint

    End Function

    Public Overrides Function GetCopyright(ByRef MapSource As String, ByRef cImage As Drawing.Image) As Boolean
        MapSource = ""
        cImage = Nothing
        Return False

    End Function

    Public Overrides Function GetNavigator(ByRef X1 As Double, ByRef Y1 As Double, ByRef X2 As Double, ByRef Y2 As Double) As System.Drawing.Image
        Return Nothing

    End Function

    ''' <summary>
    ''' The view center is a fixed pair of map coordinates and does not depend on any loaded tile.
    ''' </summary>
    <Browsable(False)> _
    Public Overrides ReadOnly Property Xc() As Double
        Get
            Return 350000
        End Get
    End Property

    <Browsable(False)> _
    Public Overrides ReadOnly Property Yc() As Double
        Get
            Return 650000
        End Get
    End Property


    <Browsable(False)> _
    Public Overrides ReadOnly Property ZoomFactor() As Double
        Get
            ' Snaps the screen zoom to the lower bound of its band, for example 7.3 becomes 5,
            ' using the same band limits as GetZoom.
            Return MapIntervalTo10m(goPublic.MapScreen.ZoomFactor)
        End Get
    End Property


    <Browsable(True)> _
    <LocalCategory(151, "A."), LocalDisplayName(106, "01.")> _
    <[ReadOnly](False), DefaultValue(True)> _
    <TypeConverter(GetType(YesNoTypeConverter))> _
    <LocalDescription(107)> _
    <Bindable(False), DesignOnly(False)> _
    Public Overrides Property Visible() As Boolean
        Get
            Return mVisible

        End Get
        Set(ByVal value As Boolean)

            mVisible = value
            Dim MapNode As Node = My.Forms.frmMain.fExplorer.treeMaps.GetNodeFromKey(Key)
            If MapNode IsNot Nothing Then
                ' The flag is set only while Checked changes, so code reading it can tell the tree
                ' update came from this setter and not from the user.
                goPublic.SuppressAfterCheckEvent = True
                MapNode.Checked = value
                goPublic.SuppressAfterCheckEvent = False
            End If

        End Set
    End Property

    <Browsable(True)> _
    <LocalCategory(115, "B."), LocalDisplayName(1579, "02.")> _
    <[ReadOnly](False), DefaultValue(False)> _
    <TypeConverter(GetType(YesNoTypeConverter))> _
    <LocalDescription(1580)> _
    <Bindable(False), DesignOnly(False)> _
    Public Overrides Property OfflineMode() As Boolean
        Get
            Return mOfflineMode
        End Get
        Set(ByVal value As Boolean)
            mOfflineMode = value
        End Set
    End Property


    ''' <summary>
    ''' L, B, R and T are the view's left, bottom, right and top map coordinates; tiles are square,
    ''' TileSize wide, and aligned to whole multiples of TileSize.
    ''' </summary>
    Private Function CreateTileList(ByVal L As Double, ByVal B As Double, ByVal R As Double, ByVal T As Double, ByVal z As Integer) As ArrayList


        Dim TileList As New ArrayList

        Dim DataFolders() As String = Split("", "`")
        Dim TileSources() As String = Split("", "`")
        Dim TileExtensions() As String = Split("", "`")
        Dim QmsZoomLevel() As String = Split("", "`")
        Dim TileFolder As String
        Dim TileUrl As String
        Dim TileFileName As String
        Dim X1, X2, Y1, Y2 As Long
        Dim OriginX, OriginY As Long
        Dim xCount, yCount As Integer

        ' TileSize, the folder, the server and the extension are all read from per-zoom tables
        ' indexed by z.
        Dim TileSize As Double = Val(QmsZoomLevel(z))

        ' Snaps the left edge down to a tile boundary, for example L = 12345 with TileSize 1000
        ' gives OriginX = 12000.
        OriginX = Floor(L / TileSize) * TileSize
        X2 = OriginX + TileSize

        OriginY = Floor(B / TileSize) * TileSize
        Y2 = OriginY + TileSize

        ' Assigning to Integer rounds the quotient; with R = 15500, OriginX = 12000 and TileSize
        ' 1000, 3.5 + 1 = 4.5 rounds to 4, and the loop's 0..4 then spans 12000 to 17000.
        xCount = (R - OriginX) / TileSize + 1
        yCount = (T - OriginY) / TileSize + 1

        ' DataFolder is a URL template whose {ZOOM} and {SERVER} placeholders are filled in for
        ' this zoom level.
        TileFolder = DataFolder
        TileFolder = TileFolder.Replace("{ZOOM}", DataFolders(z))
        TileFolder = TileFolder.Replace("{SERVER}", TileSources(z))

        ' Rows run from the top down and both loops include their upper counts, so the list covers
        ' the view with a margin that DrawMap's intersection test trims.
        For j As Long = yCount To 0 Step -1
            For i As Integer = 0 To xCount

                X1 = OriginX + i * TileSize
                X2 = X1 + TileSize
                Y1 = OriginY + j * TileSize
                Y2 = Y1 + TileSize

                Dim DownLoadTile As Boolean = True

                ' Tiles with a corner outside the fixed range from 0 to 700000 in X and 0 to
                ' 1300000 in Y are never requested.
                If X1 < 0 Then DownLoadTile = False
                If Y1 < 0 Then DownLoadTile = False

                If X1 > 700000 Then DownLoadTile = False
                If Y1 > 1300000 Then DownLoadTile = False


                If DownLoadTile Then

                    TileUrl = TileFolder & "/" & X1.ToString & "/" & Y1.ToString & "/" & X2.ToString & "/" & Y2.ToString & "/" & TileExtensions(z) & "/" & TileExtensions(z)
                    ' The cache name is zoom/X1/Y1/X2/Y2, which makes each tile's name unique per
                    ' zoom and gives the folder structure that GetTileFromWeb creates.
                    TileFileName = z.ToString & "/" & X1.ToString & "/" & Y1.ToString & "/" & X2.ToString & "/" & Y2.ToString & ""
                    Dim tile As New cTileOSOS(TileUrl, TileFileName, z, X1, Y1, X2, Y2)
                    TileList.Add(tile)

                End If


            Next

        Next

        Return TileList

    End Function


    ''' <summary>
    ''' Keeps the shared buffer free of duplicate file names and evicts first-in first-out: when the
    ''' buffer is full, the tile at index 0, the oldest added, is disposed and removed before the
    ''' new one is appended.
    ''' </summary>
    Public Sub AddTileToBuffer(ByVal tUrl As String, ByVal tFileName As String, ByVal tZoom As Integer, ByVal tX1 As Double, ByVal tY1 As Double, ByVal tX2 As Double, ByVal tY2 As Double, ByVal tTileImage As Bitmap)

        Dim t As cTileOSOS
        For Each t In goPublic.TileBufferOSOS
            If t.FileName = tFileName Then Return
        Next

        If goPublic.TileBufferOSOS.Count >= goPublic.Settings.MapBuffer Then
            t = goPublic.TileBufferOSOS(0)
            t.Dispose()
            t = Nothing
            goPublic.TileBufferOSOS.RemoveAt(0)
        End If

        t = New cTileOSOS(tUrl, tFileName, tZoom, tX1, tY1, tX2, tY2)
        ' A clone is stored so the caller can dispose its own bitmap after drawing.
        t.TileImage = tTileImage.Clone
        goPublic.TileBufferOSOS.Add(t)

    End Sub


    ''' <summary>
    ''' Matches by file name only and returns a clone, so callers may dispose the result without
    ''' harming the buffered tile.
    ''' </summary>
    Public Function GetTileFromBuffer(ByVal FileName As String) As Bitmap

        Dim t As cTileOSOS
        For Each t In goPublic.TileBufferOSOS
            If t.FileName = FileName Then
                Return t.TileImage.Clone
            End If
        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' Returns Nothing for a missing file, an unreadable file or, when CheckExpireDays is set, a
    ''' file more than 90 days from now; read errors are logged and never rethrown.
    ''' </summary>
    Private Function GetTileFromFile(ByVal TempPath As String, ByVal FileName As String, ByVal CheckExpireDays As Boolean) As System.Drawing.Bitmap

        Dim TileFileName As String = TempPath & "\" & FileName
        Dim ExpireDays As Integer = 90
        If File.Exists(TileFileName) Then

            Dim pI As Image
            Dim pN As Bitmap
            Dim G As Graphics

            Try

                If CheckExpireDays And ExpireDays > 0 Then
                    Dim fileInfo As New FileInfo(TileFileName)
                    ' Abs also treats a file time more than 90 days in the future as expired.
                    If System.Math.Abs(DateDiff(DateInterval.Day, fileInfo.LastWriteTime, Date.Now)) > ExpireDays Then Return Nothing
                End If

                pI = Image.FromFile(TileFileName)
                ' Redrawing into a new premultiplied 32-bit bitmap and disposing the loaded Image
                ' releases the file lock, so the cached file can later be overwritten by a new
                ' download.
                pN = New Bitmap(pI.Width, pI.Height, Imaging.PixelFormat.Format32bppPArgb)
                G = Graphics.FromImage(pN)
                G.DrawImage(pI, 0, 0, pN.Width, pN.Height)
                G.Dispose()
                G = Nothing
                pI.Dispose()
                pI = Nothing


                Return pN


            Catch ex As Exception
                goPublic.LogError(goPublic.Script.GetFunctionName, goPublic.Script.GetCodeLine, "", "", "", ex.Message, TileFileName, False)

                Return Nothing

            End Try

        Else
            Return Nothing

        End If

    End Function

    Private Function GetTileFromWeb(ByVal TempPath As String, ByVal Url As String, ByVal FileName As String) As System.Drawing.Bitmap

        Dim TileFileName As String = TempPath & "\" & FileName
        Dim pI As Bitmap

        Try
            ' FileName holds "/" separated segments, so its folder chain has to exist before
            ' DownloadFile can write the file.
            System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(TileFileName))
            client.DownloadFile(Url, TileFileName)
            ' The expiry check is skipped because the file was just written.
            pI = GetTileFromFile(TempPath, FileName, False)


        Catch ex As Exception
            ' Both the URL and the local path are logged, because the failure may come from either
            ' the download or the write.
            goPublic.LogError(goPublic.Script.GetFunctionName, goPublic.Script.GetCodeLine, "", "", "", ex.Message, Url, False)
            goPublic.LogError(goPublic.Script.GetFunctionName, goPublic.Script.GetCodeLine, "", "", "", ex.Message, TileFileName, False)
            pI = Nothing

        End Try

        Return pI

    End Function

    ''' <summary>
    ''' Maps zoom-factor bands to tile zoom levels, from 11 for factors under 2 down to 0 at 1000
    ''' and above; for example 3 falls in [2.5, 4) and gives 9.
    ''' </summary>
    Private Function GetZoom(ByVal a As Double) As Integer

        If a < 2 Then Return 11
        If a >= 2 And a < 2.5 Then Return 10
        If a >= 2.5 And a < 4 Then Return 9
        If a >= 4 And a < 5 Then Return 8
        If a >= 5 And a < 10 Then Return 7
        If a >= 10 And a < 25 Then Return 6
        If a >= 25 And a < 50 Then Return 5
        If a >= 50 And a < 100 Then Return 4
        If a >= 100 And a < 200 Then Return 3
        If a >= 200 And a < 500 Then Return 2
        If a >= 500 And a < 1000 Then Return 1
        If a >= 1000 Then Return 0

    End Function

    ''' <summary>
    ''' Returns the lower bound of the same bands GetZoom uses, so a snapped factor always maps back
    ''' to the same zoom level.
    ''' </summary>
    Private Function MapIntervalTo10m(ByVal a As Double) As Double
        If a < 2 Then Return 1
        If a >= 2 And a < 2.5 Then Return 2
        If a >= 2.5 And a < 4 Then Return 2.5
        If a >= 4 And a < 5 Then Return 4
        If a >= 5 And a < 10 Then Return 5
        If a >= 10 And a < 25 Then Return 10
        If a >= 25 And a < 50 Then Return 25
        If a >= 50 And a < 100 Then Return 50
        If a >= 100 And a < 200 Then Return 100
        If a >= 200 And a < 500 Then Return 200
        If a >= 500 And a < 1000 Then Return 500
        If a >= 1000 Then Return 1000

    End Function

    ''' <summary>
    ''' The tile-index, label and path overrides below do nothing or return empty results, so this
    ''' layer exposes no per-tile data through the cMap contract.
    ''' </summary>
    Public Overrides Sub LoadTilesInfoFile()

    End Sub

    Public Overrides Sub CenterMapTile(ByVal MapKey As String, ByVal mtIndx As Integer)

    End Sub

    Public Overrides Sub DrawCrossInMapTileCenter(ByVal MapKey As String, ByVal mtIndx As Integer)

    End Sub

    Public Overrides Sub DrawMapTilesAreas(ByVal g As System.Drawing.Graphics)

    End Sub


    Public Overrides Sub DrawMapTilesLabels(ByVal g As System.Drawing.Graphics)

    End Sub

    Public Overrides Sub PopulateMapTiles(ByVal MapNode As Crownwood.DotNetMagic2005.Controls.Node)

    End Sub

    Public Overrides Function GetMapTileQmsPath(ByVal TileIndex As Integer) As String
        Return ""

    End Function

    Public Overrides Function GetMapQmsPaths() As System.Collections.ArrayList

        Return Nothing

    End Function

    ''' <summary>
    ''' The properties below are hidden from the property grid, return fixed values and ignore any
    ''' value assigned to them.
    ''' </summary>
    <Browsable(False)> _
     Public Overrides Property DrawTiles() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    <Browsable(False)> _
     Public Overrides Property DrawLabels() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    <Browsable(False)> _
     Public Overrides Property ForceZoomIn() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    <Browsable(False)> _
     Public Overrides Property ForceZoomOut() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    <Browsable(False)> _
       Public Overrides Property Opacity() As Integer
        Get
            Return 100
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

    <Browsable(False)> _
     Public Overrides Property UseInPicture() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

    <Browsable(False)> _
     Public Overrides ReadOnly Property MapHasTiles() As Boolean
        Get
            Return False
        End Get
    End Property

    End Class
