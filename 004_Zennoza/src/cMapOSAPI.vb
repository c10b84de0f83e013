' Draws a tiled web map layer. DrawMap turns the screen zoom into a tile level, GetTilesInArea
' lists the tiles covering the view, and each visible tile is looked up in three places in turn:
' the shared in-memory buffer, then the disk cache, then a download into the disk cache that is
' read back. The download step is skipped in offline mode. Load must run before drawing, because
' it creates the cache folder, the WebClient and the image attributes. Unload disposes those and
' restores the smooth-pan setting that Load saved and switched off. The buffer is
' goPublic.TileBufferOSAPI, which holds cloned bitmaps keyed by tile file name.
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports System.Drawing
Imports System.IO

Imports Crownwood.DotNetMagic2005.Controls


Public Class cMapOSAPI
  Inherits cMap
  ''' <summary>
  ''' Set by Load to a folder under the temp download folder, ending in a backslash. GetTileFromFile
  ''' and GetTileFromWeb append another "\" and the tile's file name.
  ''' </summary>
  Private DiskCache As String = ""
  ''' <summary>
  ''' The second list of GetTilesInArea: per zoom level (comma-separated, as DataFolder's), the text that stands
  ''' for the level's resolution in the tiles' URL. Read from the map's definition (DiskDataFolder).
  ''' </summary>
  Public DiskDataFolder As String = ""
  ''' <summary>
  ''' Created in Load and disposed in Unload. If it is Nothing, a download fails inside
  ''' GetTileFromWeb's Try, which logs the error and returns Nothing.
  ''' </summary>
  Private WebClient As Net.WebClient = Nothing

  ''' <summary>
  ''' The map screen's smooth-pan value as it was when Load ran, put back by Unload.
  ''' </summary>
  Private QualitySmoothPan As Boolean = False

  Public Sub New()
    MyBase.New()

  End Sub
#Region "cMap Base Methods"

  ''' <summary>
  ''' The base reads its values first, then DiskDataFolder is read from the same navigator.
  ''' </summary>
  Public Overrides Sub ReadQPFile(ByVal QPFilePath As String, ByVal MapFolder As String, ByVal xpathDoc As System.Xml.XPath.XPathDocument, ByVal xmlNav As System.Xml.XPath.XPathNavigator)
    MyBase.ReadQPFile(QPFilePath, MapFolder, xpathDoc, xmlNav)
    DiskDataFolder = ReadValueFromXml(xmlNav, "DiskDataFolder")
  End Sub



  ''' <summary>
  ''' Returns False, with LastError set, only when the cache folder cannot be created. Otherwise it
  ''' prepares the web client and drawing state and returns True.
  ''' </summary>
  Public Overrides Function Load() As Boolean
    LastError = Nothing

    DiskCache = goPublic.Settings.TempDownloadFolder & "\OSAPI\"
    If IO.Directory.Exists(DiskCache) = False Then
      Try
        IO.Directory.CreateDirectory(DiskCache)
      Catch ex As Exception
        goPublic.LogError(CStr(goPublic.Script.ProductName), CStr(goPublic.Script.ProductVersion), "cMapOSAPI", "Load", "Error", ex.Message, DiskCache, False)
        LastError = ex
        Return False
      End Try
    End If

    WebClient = New Net.WebClient

    ' These ServicePointManager settings apply to every connection in the process, not only this
    ' map's. Assigning Tls12 replaces the protocol set rather than adding to it.
    Net.ServicePointManager.Expect100Continue = True
    Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12
    Net.ServicePointManager.DefaultConnectionLimit = 9999

    Dim Proxy As Net.WebProxy = goPublic.GetProxy()
    If Proxy IsNot Nothing Then
      WebClient.Proxy = Proxy
    End If

    ' TileFlipXY makes scaled edge pixels sample mirrored tile pixels instead of transparent ones,
    ' which keeps seams from showing between adjacent tiles.
    attr = New ImageAttributes
    attr.SetWrapMode(WrapMode.TileFlipXY)

    ' Smooth panning is saved, turned off and then locked through SetSmoothPanEnabled. Unload
    ' unlocks it first and then restores the saved value.
    QualitySmoothPan = goPublic.MapScreen.SmoothPan
    goPublic.MapScreen.SmoothPan = False
    goPublic.SetSmoothPanEnabled = False

    ' Refreshes the explorer's map-screen property grid, whose smooth-pan value just changed. This
    ' is skipped while the application is loading or when there is no explorer.
    If goPublic.LoadingApplication = False And frmMain.fExplorer IsNot Nothing Then frmMain.fExplorer.propMapScreen.Refresh()

    Return True
  End Function

  ''' <summary>
  ''' Expects Load to have run, since attr is disposed without a check.
  ''' </summary>
  Public Overrides Function Unload() As Boolean
    attr.Dispose()

    If WebClient IsNot Nothing Then WebClient.Dispose()
    WebClient = Nothing

    goPublic.SetSmoothPanEnabled = True
    goPublic.MapScreen.SmoothPan = QualitySmoothPan

    If goPublic.UnloadingApplication = False And frmMain.fExplorer IsNot Nothing Then frmMain.fExplorer.propMapScreen.Refresh()

    Return True
  End Function

  ''' <summary>
  ''' Returns False only when opacity is 0 and nothing is drawn. It returns True even if tiles fail
  ''' or Escape stops the loop. DrawnTilesCount is ByRef and is only incremented here, never reset.
  ''' </summary>
  Public Overrides Function DrawMap(ByVal Source As String, ByVal ZoomFactor As Double, _
                          ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, _
                          ByVal Xpix As Integer, ByVal Ypix As Integer, ByVal g As Graphics, _
                           Optional ByVal OverrideForceZoom As Boolean = False, Optional ByVal UseTileBuffer As Boolean = True, Optional ByVal IgnoreEscapeKey As Boolean = False, _
                          Optional ByRef DrawnTilesCount As Integer = 0) As Boolean

    ' DrawingMap is cleared again on both return paths.
    goPublic.DrawingMap = True
    LastError = Nothing

    Select Case mOpacity
      Case 0
        goPublic.DrawingMap = False
        Return False

      Case 1
        attr.ClearColorMatrix()

      ' Row 3 is all zeros and row 4 puts mOpacity in the alpha column, so every drawn pixel gets
      ' alpha equal to mOpacity whatever its own alpha. For example, 0.5 draws even fully
      ' transparent tile pixels at half alpha.
      Case Else
        Dim ptsArray As Single()() = _
             {New Single() {1, 0, 0, 0, 0}, _
          New Single() {0, 1, 0, 0, 0}, _
          New Single() {0, 0, 1, 0, 0}, _
          New Single(4) {}, _
          New Single() {0, 0, 0, mOpacity, 1}}

        Dim clrMatrix As New ColorMatrix(ptsArray)
        attr.SetColorMatrix(clrMatrix)
    End Select

    ' For example, a ZoomFactor of 30 selects level 5.
    Dim zl As Integer = GetZoomLevel(ZoomFactor)
    Dim TileList As ArrayList = GetTilesInArea(X1, Y1, X2, Y2, zl)
    Dim Tile As cTileOSAPI

    For Each Tile In TileList
      If IgnoreEscapeKey = False Then
        ' A negative GetAsyncKeyState value means Escape is held down. The remaining tiles are
        ' then skipped.
        If GetAsyncKeyState(Keys.Escape) < 0 Then Exit For
      End If
      Dim IsVisible As Boolean = True
      Dim IsInRedCache As Boolean = False
      ' A tile that only touches the view edge still counts as visible, because the comparisons
      ' are strict.
      If Tile.X2 < X1 Then IsVisible = False
      If Tile.X1 > X2 Then IsVisible = False
      If Tile.Y2 < Y1 Then IsVisible = False
      If Tile.Y1 > Y2 Then IsVisible = False

      If IsVisible Then
        Dim TileImage As Bitmap = GetTileFromBuffer(Tile.FileName)
        If TileImage Is Nothing Then
          TileImage = GetTileFromFile(DiskCache, Tile.FileName, True)
          ' The web is tried only after both the buffer and the disk cache miss, and only when
          ' online.
          If TileImage Is Nothing And mOfflineMode = False Then
            ' The caller passes "DONTSET" to leave the status text untouched.
            If Source <> "DONTSET" Then
              goPublic.SetInfoText(goPublic.GetLanguageValue(1578, "", "", "", "", "", "", ""), False)
            End If
            goPublic.LogError(CStr(goPublic.Script.ProductName), CStr(goPublic.Script.ProductVersion), "cMapOSAPI", "DrawMap", "Error", Tile.Zoom.ToString & "," & Tile.X1.ToString & "," & Tile.Y1.ToString & "," & Tile.X2.ToString & "," & Tile.Y2.ToString, Tile.FileName, False)
            TileImage = GetTileFromWeb(DiskCache, Tile.Url, Tile.FileName)
            ' With "APPLYCHANGES", the main form is refreshed after each downloaded tile is drawn
            ' (see the end of the loop).
            If Source = "APPLYCHANGES" Then
              IsInRedCache = True
            End If
            If Source <> "DONTSET" Then
              goPublic.SetInfoText("", True)
            End If
          End If
        End If

        If TileImage Is Nothing = False Then
          ' The buffer keeps its own clone and ignores a duplicate file name, so re-adding a tile
          ' that came from the buffer is harmless.
          If UseTileBuffer Then
            AddTileToBuffer(Tile.Url, Tile.FileName, Tile.Zoom, Tile.X1, Tile.Y1, Tile.X2, Tile.Y2, TileImage)
          End If
          ' The x offset from X1 is divided by ZoomFactor. The y offset is measured downward from
          ' Y2 and divided by ZoomFactor / ZoomCorrectionY. For example, with ZoomFactor 10,
          ' correction 1, X1 1000 and Tile.X1 1500, x is 50 px; with Y2 5000 and Tile.Y2 4800, y
          ' is 20 px.
          Dim p1x1 As Single = (Tile.X1 - X1) / ZoomFactor
          Dim p1y1 As Single = (Y2 - Tile.Y2) / (ZoomFactor / goPublic.MapScreen.ZoomCorrectionY)

          Dim p2x1 As Single = (Tile.X2 - X1) / ZoomFactor
          Dim p2y1 As Single = (Y2 - Tile.Y2) / (ZoomFactor / goPublic.MapScreen.ZoomCorrectionY)

          Dim p3x1 As Single = (Tile.X1 - X1) / ZoomFactor
          Dim p3y1 As Single = (Y2 - Tile.Y1) / (ZoomFactor / goPublic.MapScreen.ZoomCorrectionY)

          ' The three points are the destination's upper-left, upper-right and lower-left corners.
          ' The tile's top-left corner therefore lands at (Tile.X1, Tile.Y2).
          Dim DestRect() As PointF = {New PointF(p1x1, p1y1), New PointF(p2x1, p2y1), New PointF(p3x1, p3y1)}
          g.DrawImage(TileImage, DestRect, New RectangleF(0, 0, TileImage.Width, TileImage.Height), _
                                          GraphicsUnit.Pixel, attr)
          DrawnTilesCount += 1
          ' The drawn bitmap belongs to this method. The buffer holds a separate clone, so
          ' disposing this one is fine.
          TileImage.Dispose() : TileImage = Nothing
          If IsInRedCache = True Then frmMain.Refresh()
        End If
      End If
    Next

    goPublic.DrawingMap = False
    Return True
  End Function

  ''' <summary>
  ''' Gives map units per tile pixel for levels 0 to 9, halving at each level. Any other level,
  ''' including 10 and 11 from GetZoomLevel, gets 1.75.
  ''' </summary>
  Private Function GetZoom(ByVal a As Integer) As Double
    Select Case a
      Case 0 : Return 896
      Case 1 : Return 448
      Case 2 : Return 224
      Case 3 : Return 112
      Case 4 : Return 56
      Case 5 : Return 28
      Case 6 : Return 14
      Case 7 : Return 7
      Case 8 : Return 3.5
      Case 9 : Return 1.75
    End Select
    Return 1.75
  End Function

  ''' <summary>
  ''' Uses the standard slippy-map tile formula: the column comes from longitude and the row from
  ''' the Mercator latitude. For example, lat 0, lon 0 and z 1 give X 1 and Y 1. The results are
  ''' stored in Point's Integer fields.
  ''' </summary>
  Private Function xGetTileXY(ByVal lat As Single, ByVal lon As Single, ByVal z As Long) As Point
    Dim ij As New Point
    ij.X = CLng(Math.Floor((lon + 180) / 360 * Math.Pow(2, z)))
    ij.Y = CLng(Math.Floor((1 - Math.Log(Math.Tan(lat * Math.PI / 180) + 1 / Math.Cos(lat * Math.PI / 180)) / Math.PI) / 2 * Math.Pow(2, z)))
    Return ij
  End Function
#End Region

  Public Overrides Function GetCopyright(ByRef MapSource As String, ByRef cImage As Image) As Boolean
    MapSource = ""
    cImage = Nothing
    Return (False)
  End Function

  Public Overrides Function GetNavigator(ByRef X1 As Double, ByRef Y1 As Double, ByRef X2 As Double, ByRef Y2 As Double) As Image
    Return Nothing
  End Function

#Region "Overrides Properties"

  ''' <summary>
  ''' Xc and Yc are fixed constants, not derived from tiles or settings.
  ''' </summary>
  <Browsable(False)> _
  Overrides ReadOnly Property Xc() As Double
    Get
      Return 350000
    End Get
  End Property
  <Browsable(False)> _
  Overrides ReadOnly Property Yc() As Double
    Get
      Return 650000
    End Get
  End Property
  ''' <summary>
  ''' Snaps the screen zoom down to its step. For example, 30 gives 25.
  ''' </summary>
  <Browsable(False)> _
  Overrides ReadOnly Property ZoomFactor() As Double
    Get
      Return GetZoomValue(goPublic.MapScreen.ZoomFactor)
    End Get
  End Property
  ''' <summary>
  ''' The setter also updates the map's tree-node checkbox when a node with this Key exists.
  ''' SuppressAfterCheckEvent is raised around that change so handlers that check the flag can
  ''' ignore it.
  ''' </summary>
  <LocalDisplayName(106, "01."), TypeConverter(GetType(YesNoTypeConverter)), DefaultValue(True), LocalCategory(151, "A."), LocalDescription(107), Bindable(False), DesignOnly(False), Browsable(True), [ReadOnly](False)> _
  Overrides Property Visible() As Boolean
    Get
      Return mVisible
    End Get
    Set(ByVal Value As Boolean)
      mVisible = Value
      Dim n As Node = frmMain.fExplorer.treeMaps.GetNodeFromKey(Key)
      If n Is Nothing = False Then
        goPublic.SuppressAfterCheckEvent = True
        n.Checked = Value
        goPublic.SuppressAfterCheckEvent = False
      End If
    End Set
  End Property
  ''' <summary>
  ''' When True, DrawMap never downloads. Tiles come only from the buffer and the disk cache, where
  ''' an expired file counts as a miss.
  ''' </summary>
  <LocalCategory(115, "B."), LocalDescription(1580), DefaultValue(False), [ReadOnly](False), Browsable(True), TypeConverter(GetType(YesNoTypeConverter)), Bindable(False), LocalDisplayName(1579, "02."), DesignOnly(False)> _
  Overrides Property OfflineMode() As Boolean
    Get
      Return mOfflineMode
    End Get
    Set(ByVal Value As Boolean)
      mOfflineMode = Value
    End Set
  End Property

#End Region


  ''' <summary>
  ''' The tile side is l1 = 256 * GetZoom(level). Rows S count downward from 1376256, and columns r
  ''' count from -238375. For example, at level 0 l1 is 229376, so X1 0 gives r1 =
  ''' floor(238375/229376) = 1 and Y2 1000000 gives S1 = 1. The outer loop walks columns and the
  ''' inner loop walks rows.
  ''' </summary>
  Private Function GetTilesInArea(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal ZoomLevel As Integer) As ArrayList
    Dim l As New ArrayList
    ' DataFolder is both the URL template and a comma list. Both lists are indexed by ZoomLevel,
    ' so each needs an entry for every level in use.
    Dim sList() As String = Split(DataFolder, ",")
    Dim fList() As String = Split(DiskDataFolder, ",")
    Dim d As Integer = 256
    ' f holds a Double, so f.ToString gives text such as "896" or "3.5".
    Dim f As Object = GetZoom(ZoomLevel)

    Dim l1 As Double = CDbl(d * f)

    Dim S1 As Integer = Math.Floor((Math.Abs(1376256.0) - Y2) / l1)
    Dim S2 As Integer = Math.Floor((Math.Abs(1376256.0) - Y1) / l1)
    Dim r1 As Integer = Math.Floor((Math.Abs(-238375.0) + X1) / l1)
    Dim r2 As Integer = Math.Floor((Math.Abs(-238375.0) + X2) / l1)


    Dim Dfolder As String = DataFolder
    ' Swaps the text "256" in the template for the level's DataFolder entry, and f's text for its
    ' DiskDataFolder entry.
    Dfolder = Dfolder.Replace(d.ToString, sList(ZoomLevel))
    Dfolder = Dfolder.Replace(f.ToString, fList(ZoomLevel))

    Dim ttx1, tty1, ttx2, tty2 As Long


    For yy As Integer = r1 To r2
      For xx As Integer = S1 To S2

        ' The tile's left edge is -238375 + col * l1, and its bottom edge is 1376256 - (row + 1) *
        ' l1. For example, level 0, column 1, row 1 gives ttx1 -8999, so the tile is dropped
        ' below, and tty1 917504.
        ttx1 = CLng((-238375 + yy * l1))
        tty1 = CLng((1376256 - (xx + 1) * l1))
        ttx2 = CLng((ttx1 + l1))
        tty2 = CLng((tty1 + l1))

        Dim inarea As Boolean = True
        ' Only tiles lying wholly within 0 to 700000 in x and 0 to 1300000 in y are listed.
        If ttx1 < 0 Then inarea = False
        If tty1 < 0 Then inarea = False
        If ttx2 > 700000 Then inarea = False
        If tty2 > 1300000 Then inarea = False

        If inarea Then
          ' The URL is the template plus "FID-", the four bounds and "-256-256", with .z., .x. and
          ' .y. replaced by level, column and row. DiskUrl, built from level and bounds, is the
          ' cache file name and the buffer key.
          Dim Url As String = Dfolder & "FID-" & ttx1.ToString & "-" & tty1.ToString & "-" & ttx2.ToString & "-" & tty2.ToString & "-" & d.ToString & "-" & d.ToString
          Url = Url.Replace(".z.", ZoomLevel.ToString)
          Url = Url.Replace(".x.", CStr(yy))
          Url = Url.Replace(".y.", CStr(xx))
          Dim DiskUrl As String = ZoomLevel.ToString & "-" & ttx1.ToString & "-" & tty1.ToString & "-" & ttx2.ToString & "-" & tty2.ToString & ".png"
          Dim ti As New cTileOSAPI(Url, DiskUrl, ZoomLevel, ttx1, tty1, ttx2, tty2)
          l.Add(ti)
        End If

      Next
    Next

    Return l
  End Function

  ''' <summary>
  ''' Works as a first-in, first-out list. A duplicate file name is ignored. When the buffer is
  ''' full, the oldest entry at index 0 is disposed and removed, one per add. The stored bitmap is a
  ''' clone, so the caller keeps its own.
  ''' </summary>
  Public Sub AddTileToBuffer(ByVal tUrl As String, ByVal tFileName As String, ByVal tZoom As Integer, ByVal tX1 As Double, ByVal tY1 As Double, ByVal tX2 As Double, ByVal tY2 As Double, ByVal tTileImage As Bitmap)
    For Each t As cTileOSAPI In goPublic.TileBufferOSAPI
      If t.FileName = tFileName Then Return
    Next

    If goPublic.TileBufferOSAPI.Count >= goPublic.Settings.MapBuffer Then
      Dim rt As cTileOSAPI = goPublic.TileBufferOSAPI(0)
      rt.Dispose() : rt = Nothing
      goPublic.TileBufferOSAPI.RemoveAt(0)
    End If

    Dim t1 As New cTileOSAPI(tUrl, tFileName, tZoom, tX1, tY1, tX2, tY2)
    t1.TileImage = tTileImage.Clone
    goPublic.TileBufferOSAPI.Add(t1)
  End Sub

  ''' <summary>
  ''' Searches linearly and returns a clone so the caller can dispose it. Returns Nothing on a miss.
  ''' </summary>
  Public Function GetTileFromBuffer(ByVal FileName As String) As Bitmap
    For Each t As cTileOSAPI In goPublic.TileBufferOSAPI
      If t.FileName = FileName Then
        Return t.TileImage.Clone
      End If
    Next
    Return Nothing
  End Function

  ''' <summary>
  ''' A missing, unreadable or expired file returns Nothing, and read errors are logged.
  ''' GetTileFromWeb passes False so a fresh download is always read back. The result is 32bpp
  ''' premultiplied ARGB, the format GDI+ draws fastest.
  ''' </summary>
  Private Function GetTileFromFile(ByVal TempPath As String, ByVal FileName As String, ByVal CheckExpireDays As Boolean) As Bitmap
    Dim DiskCacheFile As String = TempPath & "\" & FileName
    Dim ExpireDays As Integer = 90
    If IO.File.Exists(DiskCacheFile) = True Then
      Try
        If CheckExpireDays And ExpireDays > 0 Then
          Dim fi As New IO.FileInfo(DiskCacheFile)
          ' Math.Abs makes future timestamps expire too. For example, a file written 100 days ago
          ' gives 100 > 90, so the tile is treated as a miss and downloaded again when online,
          ' overwriting the file.
          If Math.Abs(DateDiff(DateInterval.Day, fi.LastWriteTime, Date.Now)) > ExpireDays Then Return (Nothing)
        End If

        ' Copying into a new bitmap lets tmp be disposed. The file is read through the file system's own
        ' paths (as DownloadFile wrote it), so the path's separators are those of the file system.
        Dim tmp As Image = Image.FromStream(New IO.MemoryStream(IO.File.ReadAllBytes(DiskCacheFile)))
        Dim bmp As New Bitmap(tmp.Width, tmp.Height, PixelFormat.Format32bppPArgb)
        Dim g2 As Graphics = Graphics.FromImage(bmp)
        g2.DrawImage(tmp, 0, 0, bmp.Width, bmp.Height)
        g2.Dispose() : g2 = Nothing
        tmp.Dispose() : tmp = Nothing
        Return (bmp)
      Catch ex As Exception
        goPublic.LogError(CStr(goPublic.Script.ProductName), CStr(goPublic.Script.ProductVersion), "cMapOSAPI", "GetTileFromFile", "Error", ex.Message, DiskCacheFile, False)
        Return (Nothing)
      End Try
    Else
      Return (Nothing)
    End If
  End Function

  ''' <summary>
  ''' DownloadFile overwrites any existing cache file. On failure both the URL and the path are
  ''' logged and Nothing is returned, so DrawMap skips the tile.
  ''' </summary>
  Private Function GetTileFromWeb(ByVal TempPath As String, ByVal Url As String, ByVal FileName As String) As Bitmap
    Dim DiskCacheFile As String = TempPath & "\" & FileName
    Try
      WebClient.DownloadFile(Url, DiskCacheFile)
      goPublic.LogError(CStr(goPublic.Script.ProductName), CStr(goPublic.Script.ProductVersion), "cMapOSAPI", "GetTileFromWeb", "Info", Url, DiskCacheFile, False)
      Return (GetTileFromFile(TempPath, FileName, False))
    Catch ex As Exception
      goPublic.LogError(CStr(goPublic.Script.ProductName), CStr(goPublic.Script.ProductVersion), "cMapOSAPI", "GetTileFromWeb", "Error", ex.Message, Url, False)
      goPublic.LogError(CStr(goPublic.Script.ProductName), CStr(goPublic.Script.ProductVersion), "cMapOSAPI", "GetTileFromWeb", "Error", ex.Message, DiskCacheFile, False)
      Return (Nothing)
    End Try
  End Function

  ''' <summary>
  ''' Larger zooms give lower levels: below 2 gives 11, and 1000 or more gives 0. NaN fails every
  ''' test and reaches the final Return 0.
  ''' </summary>
  Private Function GetZoomLevel(ByVal Zoom As Double) As Integer
    If Zoom < 2 Then Return (11)
    If Zoom >= 2 And Zoom < 2.5 Then Return (10)
    If Zoom >= 2.5 And Zoom < 4 Then Return (9)
    If Zoom >= 4 And Zoom < 5 Then Return (8)
    If Zoom >= 5 And Zoom < 10 Then Return (7)
    If Zoom >= 10 And Zoom < 25 Then Return (6)
    If Zoom >= 25 And Zoom < 50 Then Return (5)
    If Zoom >= 50 And Zoom < 100 Then Return (4)
    If Zoom >= 100 And Zoom < 200 Then Return (3)
    If Zoom >= 200 And Zoom < 500 Then Return (2)
    If Zoom >= 500 And Zoom < 1000 Then Return (1)
    If Zoom >= 1000 Then Return (0)
    Return 0
  End Function

  ''' <summary>
  ''' Uses the same thresholds as GetZoomLevel but returns each range's lower bound, with 1 below 2.
  ''' NaN returns 0.
  ''' </summary>
  Private Function GetZoomValue(ByVal Zoom As Double) As Double
    If Zoom < 2 Then Return (1)
    If Zoom >= 2 And Zoom < 2.5 Then Return (2)
    If Zoom >= 2.5 And Zoom < 4 Then Return (2.5)
    If Zoom >= 4 And Zoom < 5 Then Return (4)
    If Zoom >= 5 And Zoom < 10 Then Return (5)
    If Zoom >= 10 And Zoom < 25 Then Return (10)
    If Zoom >= 25 And Zoom < 50 Then Return (25)
    If Zoom >= 50 And Zoom < 100 Then Return (50)
    If Zoom >= 100 And Zoom < 200 Then Return (100)
    If Zoom >= 200 And Zoom < 500 Then Return (200)
    If Zoom >= 500 And Zoom < 1000 Then Return (500)
    If Zoom >= 1000 Then Return (1000)
    Return 0
  End Function

#Region "cMap overloaded methods"
  ''' <summary>
  ''' The cMap members in this region do nothing or report fixed values, and their setters ignore
  ''' what they are given.
  ''' </summary>
  Public Overrides Sub LoadTilesInfoFile()
  End Sub

  Public Overrides Sub CenterMapTile(ByVal MapKey As String, ByVal mtIndx As Integer)
  End Sub

  Public Overrides Sub DrawCrossInMapTileCenter(ByVal MapKey As String, ByVal mtIndx As Integer)
  End Sub

  Public Overrides Sub DrawMapTilesAreas(ByVal g As Graphics)
  End Sub

  Public Overrides Sub DrawMapTilesLabels(ByVal g As Graphics)
  End Sub

  Public Overrides Sub PopulateMapTiles(ByVal MapNode As Crownwood.DotNetMagic2005.Controls.Node)
  End Sub

  Public Overrides Function GetMapTileQmsPath(ByVal TileIndex As Integer) As String
    Return ""
  End Function

  Public Overrides Function GetMapQmsPaths() As ArrayList
    Return Nothing
  End Function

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

  ''' <summary>
  ''' Always reports 100. DrawMap uses mOpacity, not this property.
  ''' </summary>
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

#End Region
End Class
