' Builds square export tiles on a layer of its own and wraps a RAPI link for copying files to and
' from a mobile device. The constructor registers an app group with one layer. Prepare fills that
' layer with either one tile at the screen centre or a grid over the selection's bounds. AddTile,
' RemoveTile and RenameTile edit the layer afterwards, and Export passes the whole object to a
' progress dialog. The zoom correction found during Prepare is kept in m_ZoomCorrectionY and
' swapped back into MapScreen by AddTile. CreateRapi must run before the connect and file methods,
' since they all use m_RAPIComm.
Imports Zennoza.Common
Imports Microsoft.VisualBasic.ControlChars
Public Class cMobileDocument

    ''' <summary>The class name that this class's LogError calls pass.</summary>
    Private Const ClassName As String = "cMobileDocument"

    ''' <summary>
    ''' Tile size in screen pixels. MakeTile turns it into map units by multiplying by m_ZoomFactor
    ''' across and by m_ZoomFactor / ZoomCorrectionY up and down.
    ''' </summary>
    Public TileWidthPix As Integer = 2048
    Public TileHeightPix As Integer = 2048

    ''' <summary>
    ''' Declared WithEvents so the RAPIConnected and RAPIDisconnected handlers keep m_RAPIConnected
    ''' in step with the link. It stays Nothing until CreateRapi succeeds.
    ''' </summary>
    Private WithEvents m_RAPIComm As OpenNETCF.Desktop.Communication.RAPI
    Private m_RAPIConnected As Boolean = False

    Private m_MapName As String = ""
    Private m_DeviceId As String = ""
    Private m_MapKey As String = ""

    Private m_ExportSelection As Boolean = False
    Private m_Selection As ArrayList = Nothing

    Private m_AppGroup As cGroup = Nothing
    Private m_Layer As cLayer = Nothing
    ''' <summary>
    ''' Map units per pixel, copied in Prepare from the map found by MapKey. If no map matches, it
    ''' keeps its earlier value, which is 0 on a new instance.
    ''' </summary>
    Private m_ZoomFactor As Double = 0
    ''' <summary>
    ''' Correction from the last CalculateZoomCorrectionY call. AddTile puts it back into MapScreen
    ''' so that later tiles get the same height as those built in Prepare.
    ''' </summary>
    Private m_ZoomCorrectionY As Double = 0
    Private m_Map As cMap = Nothing

    Private m_MoveAllTiles As Boolean = False
    ''' <summary>
    ''' Running counter for the number in each new tile's name. Prepare resets it to 0, so a
    ''' single-tile export names its tile with " 1".
    ''' </summary>
    Private m_UnpricisionMultiplier As Integer = 0

    Private m_ExportMapOnly As Boolean = False

    ''' <summary>
    ''' Creates the MOBILEDOC app group holding one layer and adds it to goPublic.AppGroups, so
    ''' normal redraws paint the tiles. Dispose removes the group again.
    ''' </summary>
    Public Sub New()

        m_RAPIConnected = False
        m_AppGroup = New cGroup
        m_AppGroup.Name = goPublic.GetLanguageValue(935, "", "", "", "", "", "", "")
        m_AppGroup.Tag = "MOBILEDOC"
        m_AppGroup.Animated = False
        m_AppGroup.AppGroupPrint = False
        goPublic.AppGroups.Add(m_AppGroup)

        m_Layer = New cLayer()
        m_Layer.Name = goPublic.GetLanguageValue(935, "", "", "", "", "", "", "")
        m_Layer.Tag = "MOBILEDOC_LAYER"
        m_AppGroup.Layers.Add(m_Layer)

    End Sub

    ''' <summary>
    ''' Only creates the RAPI object and clears the connected flag. If construction throws, the
    ''' error is logged and False is returned, leaving m_RAPIComm Nothing.
    ''' </summary>
    Public Function CreateRapi() As Boolean
        m_RAPIConnected = False

        Try
            m_RAPIComm = New OpenNETCF.Desktop.Communication.RAPI
            Return True
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.ModuleName, goPublic.Script.ProcedureName, ClassName, goPublic.Script.GetCurrentMethod.Name, "", ex.Message, "", False)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Errors from Disconnect and Dispose are swallowed, so the app group is always removed.
    ''' RedrawScr lets the caller skip the repaint.
    ''' </summary>
    Public Sub Dispose(ByVal RedrawScr As Boolean)

        If (m_RAPIConnected = True) Then
            Try
                m_RAPIComm.Disconnect()
            Catch ex As Exception

            End Try
        End If

        Try
            If Not m_RAPIComm Is Nothing Then
                m_RAPIComm.Dispose()
            End If

        Catch ex As Exception

        End Try
        m_RAPIComm = Nothing

        goPublic.AppGroups.Remove(m_AppGroup)
        If RedrawScr = True Then
            goPublic.RedrawScreen(False, True, True, False, True)
        End If


    End Sub

    ''' <summary>
    ''' Tiles are built even when MapKey matches no map, using whatever m_ZoomFactor then holds. The
    ''' return value tells the caller only whether a map and its zoom were found.
    ''' </summary>
    Public Function Prepare() As Boolean

        frmMain.Cursor = Cursors.WaitCursor
        goPublic.SetInfoText(goPublic.GetLanguageValue(948, "", "", "", "", "", "", ""), False)

        Dim zoomExists As Boolean = False
        m_Map = goPublic.FindMap(m_MapKey)
        If Not m_Map Is Nothing Then
            m_ZoomFactor = m_Map.ZoomFactor
            zoomExists = True
        End If

        m_UnpricisionMultiplier = 0
        If (m_ExportSelection = False) Then 'single
            CalculateZoomCorrectionY(goPublic.MapScreen.Xc, goPublic.MapScreen.Yc)
            m_UnpricisionMultiplier += 1
            Dim ar As cArea = MakeTile(goPublic.MapScreen.Xc, goPublic.MapScreen.Yc, m_UnpricisionMultiplier)
            m_Layer.MapObjects.Add(ar)
        Else 'selection
            CreateFromSelection()
        End If

        ' CalculateZoomCorrectionY overwrote the global MapScreen value. It is reset here, while
        ' m_ZoomCorrectionY keeps the computed value for AddTile.
        goPublic.ResetZoomCorrectionY()

        goPublic.RedrawScreen(False, True, True, False, True)
        goPublic.SetInfoText("", True)
        frmMain.Cursor = Cursors.Default

        Return zoomExists 'return TRUE if zoom exists

    End Function

    ''' <summary>
    ''' Adds corners "0" to "3" around the centre in this order: (−x,+y), (+x,+y), (+x,−y), (−x,−y).
    ''' For example, with width 2048, zoom 0.5 and correction 1, the half width is 2048/2*0.5 = 512.
    ''' A centre at X 1000 then gives corners at 488 and 1512. The height uses the current
    ''' MapScreen.ZoomCorrectionY, so callers must set it first.
    ''' </summary>
    Private Function MakeTile(ByVal Xc1 As Double, ByVal Yc1 As Double, ByVal TileIndex As Integer) As cArea

        Dim ar As New cArea(goPublic.GetLanguageValue(947, "", "", "", "", "", "", "") & " " & TileIndex.ToString, "", True, True, True, True, False, _
                               goPublic.GetLanguageValue(1209, "", "", "", "", "", "", ""), 1, Color.Black, 0, _
                               "", 4, Color.White, 0, Color.Black, 220, _
                               "", Color.Black, True, True)

        Dim pt As cPoint = Nothing
        Dim wX As Double
        Dim wY As Double

        wX = Xc1 - TileWidthPix / 2 * m_ZoomFactor
        wY = Yc1 + TileHeightPix / 2 * (m_ZoomFactor / goPublic.MapScreen.ZoomCorrectionY)
        pt = New cPoint(wX, wY, 0, True)
        pt.Name = "0"
        ar.Points.Add(pt)

        wX = Xc1 + TileWidthPix / 2 * m_ZoomFactor
        wY = Yc1 + TileHeightPix / 2 * (m_ZoomFactor / goPublic.MapScreen.ZoomCorrectionY)
        pt = New cPoint(wX, wY, 0, True)
        pt.Name = "1"
        ar.Points.Add(pt)

        wX = Xc1 + TileWidthPix / 2 * m_ZoomFactor
        wY = Yc1 - TileHeightPix / 2 * (m_ZoomFactor / goPublic.MapScreen.ZoomCorrectionY)
        pt = New cPoint(wX, wY, 0, True)
        pt.Name = "2"
        ar.Points.Add(pt)

        wX = Xc1 - TileWidthPix / 2 * m_ZoomFactor
        wY = Yc1 - TileHeightPix / 2 * (m_ZoomFactor / goPublic.MapScreen.ZoomCorrectionY)
        pt = New cPoint(wX, wY, 0, True)
        pt.Name = "3"
        ar.Points.Add(pt)
        ar.PrepareBounds()
        Return ar

    End Function

    ''' <summary>
    ''' Expects m_Selection to be set whenever ExportSelection is True. An empty selection adds no
    ''' tiles. For non-text objects, the points of each object without segments, plus the points of
    ''' every segment, are merged into one bounding box.
    ''' </summary>
    Private Sub CreateFromSelection()

        If m_Selection.Count < 1 Then Exit Sub
        Dim bnd As New cMapObject.sBounds

        'Reset
        goPublic.MapObjectTools.ResetBounds(bnd)
        ' Only the first item's type is checked, so a mixed selection follows that item's branch.
        Select Case (m_Selection.Item(0).GetType.Name)

            Case "cText"
                '           Score! (Avoid second 'For...' loop)
                goPublic.MapObjectTools.PrepareBounds(bnd, m_Selection)

            Case Else
                For Each ob As cMapObject In m_Selection
                    If Not ob.HasSegments Then goPublic.MapObjectTools.PrepareBounds(bnd, ob.Points)
                    For Each OB2 As cMapObject In ob.Segments
                        goPublic.MapObjectTools.PrepareBounds(bnd, OB2.Points)
                    Next
                Next
        End Select

        CreateFromBounds(bnd.LocalX_Min, bnd.LocalX_Max, bnd.LocalY_Min, bnd.LocalY_Max)

    End Sub

    ''' <summary>
    ''' Covers the bounds with a grid of tiles after adding a 100-pixel margin (100 * zoom in map
    ''' units) on each side. Each loop value is a tile's top-left corner, so the centre passed to
    ''' MakeTile is offset by half a tile. Example with zoom 1 and correction 1, for X from 0 to
    ''' 3000: the range becomes −100 to 3100, and x takes the values −100 and 1948 (3996 is past the
    ''' end). That gives two columns with centres at 924 and 2972, whose right edge at 3996 covers
    ''' 3100.
    ''' </summary>
    Private Sub CreateFromBounds(ByVal X_Min As Double, ByVal X_Max As Double, ByVal Y_Min As Double, ByVal Y_Max As Double)

        CalculateZoomCorrectionY((X_Min + X_Max) / 2, (Y_Min + Y_Max) / 2)

        Dim tileWidthLocal As Double = (TileWidthPix * m_ZoomFactor)
        Dim tileHeightLocal As Double = (TileHeightPix * (m_ZoomFactor / goPublic.MapScreen.ZoomCorrectionY))

        Dim tilesToRound As Integer = 100
        Dim startleft As Double = X_Min - (m_ZoomFactor * tilesToRound)
        Dim endright As Double = X_Max + (m_ZoomFactor * tilesToRound)

        Dim bottom As Double = Y_Min - (m_ZoomFactor / goPublic.MapScreen.ZoomCorrectionY * tilesToRound)
        Dim starttop As Double = Y_Max + (m_ZoomFactor / goPublic.MapScreen.ZoomCorrectionY * tilesToRound)

        Dim ar As cArea = Nothing

        ' Rows run from the top downward. The last row begins at or above bottom, so its lower
        ' part covers the margin. Even zero-size bounds give at least one row and one column.
        For y As Double = starttop To bottom Step -tileHeightLocal
            For x As Double = startleft To endright Step tileWidthLocal
                m_UnpricisionMultiplier += 1
                ar = MakeTile(x + tileWidthLocal / 2, y - tileHeightLocal / 2, m_UnpricisionMultiplier)
                m_Layer.MapObjects.Add(ar)
            Next
        Next

    End Sub

    ''' <summary>
    ''' MakeTile reads MapScreen.ZoomCorrectionY, so the value saved in Prepare is swapped in for
    ''' this call and the global one restored afterwards. The name uses Count + 1 rather than the
    ''' counter, so names can repeat after removals. Returns the list index from Add.
    ''' </summary>
    Public Function AddTile() As Integer

        Dim zco As Double = goPublic.MapScreen.ZoomCorrectionY
        goPublic.MapScreen.ZoomCorrectionY = m_ZoomCorrectionY
        Dim ar As cArea = MakeTile(goPublic.MapScreen.Xc, goPublic.MapScreen.Yc, m_Layer.MapObjects.Count + 1)

        Dim index As Integer = m_Layer.MapObjects.Add(ar)

        goPublic.MapScreen.ZoomCorrectionY = zco
        goPublic.RedrawScreen(False, True, True, False, True)
        Return index

    End Function

    ''' <summary>
    ''' Index is a position in the layer's MapObjects, so removing a tile shifts the indices of
    ''' every tile after it.
    ''' </summary>
    Public Sub RemoveTile(ByVal Index As Integer)

        m_Layer.MapObjects.RemoveAt(Index)
        goPublic.RedrawScreen(False, True, True, False, True)

    End Sub

    Public Sub RenameTile(ByVal Index As Integer, ByVal NewName As String)

        ' The cast relies on the layer holding only cArea objects, which is all this class adds to
        ' it.
        Dim ar As cArea = CType(m_Layer.MapObjects.Item(Index), cArea)
        ar.Name = NewName
        goPublic.RedrawScreen(False, True, True, False, True)

    End Sub

    Public Function GetTileName(ByVal Index As Integer) As String

        Dim ar As cArea = CType(m_Layer.MapObjects.Item(Index), cArea)
        Return ar.Name

    End Function

    ''' <summary>
    ''' Computes the global correction for this centre and tile size, then copies it into
    ''' m_ZoomCorrectionY. The global value stays changed until Prepare resets it.
    ''' </summary>
    Private Sub CalculateZoomCorrectionY(ByVal Xc As Double, ByVal Yc As Double)

        goPublic.CalculateZoomCorrectionY(goPublic.MapScreen.CrdSysId, _
                                             m_ZoomFactor, Xc, Yc, _
                                             TileWidthPix, TileHeightPix)
        m_ZoomCorrectionY = goPublic.MapScreen.ZoomCorrectionY

    End Sub

    ''' <summary>
    ''' The progress dialog receives this document and does the export. Returns True only when the
    ''' dialog closes with OK.
    ''' </summary>
    Public Function Export() As Boolean

        Dim frm As New frmMobileExportProgress
        frm.MobileDocument = Me
        If frm.ShowDialog(goPublic.GetMainForm()) = DialogResult.OK Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Normally adds only the visible, detectable tiles under the point, and appends one tooltip
    ''' line per hit from MarkOnMap. With MoveAllTiles set, every tile is added and marked
    ''' regardless of position or visibility, and no tooltip text is added.
    ''' </summary>
    Public Sub FindMapObjectsOnPosition(ByVal LocalX As Double, ByVal LocalY As Double, ByVal SensitivePixels As Single, ByVal mg As Graphics, ByRef result As ArrayList, ByRef MapToolTipText As String)

        'visible and detectable
        Dim Ar As cArea = Nothing
        If m_MoveAllTiles = False Then
            For i As Integer = 0 To m_Layer.MapObjects.Count - 1
                Ar = CType(m_Layer.MapObjects(i), cArea)
                If Ar.Visible = True And Ar.Detectable = True Then
                    If Ar.IsOnPosition(LocalX, LocalY, SensitivePixels, True) = True Then
                        result.Add(Ar)
                        MapToolTipText &= Ar.MarkOnMap(mg) & NewLine
                    End If
                End If
            Next
        Else
            For i As Integer = 0 To m_Layer.MapObjects.Count - 1
                Ar = CType(m_Layer.MapObjects(i), cArea)
                result.Add(Ar)
                Ar.MarkOnMap(mg)
            Next
        End If

    End Sub

#Region "RAPI Devices Connect"
    ''' <summary>
    ''' Returns True when Connect raises no exception; otherwise it logs the error and returns
    ''' False.
    ''' </summary>
    Public Function RAPIConnectSync() As Boolean
        Try
            m_RAPIComm.Connect(True)
            Return True
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.ModuleName, goPublic.Script.ProcedureName, ClassName, goPublic.Script.GetCurrentMethod.Name, "", ex.Message, "", False)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns right away. A successful connection is signalled later by the RAPIConnected event,
    ''' which sets m_RAPIConnected.
    ''' </summary>
    Public Sub RAPIConnectAsync()
        Try
            m_RAPIComm.Connect(False, -1)
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.ModuleName, goPublic.Script.ProcedureName, ClassName, goPublic.Script.GetCurrentMethod.Name, "", ex.Message, "", False)
        End Try
    End Sub

    Private Sub m_RAPIComm_RAPIConnected() Handles m_RAPIComm.RAPIConnected
        m_RAPIConnected = True
    End Sub

    Private Sub m_RAPIComm_RAPIDisconnected() Handles m_RAPIComm.RAPIDisconnected
        m_RAPIConnected = False
    End Sub


#End Region

#Region "RAPI Method Wrappers"

    ''' <summary>
    ''' An exception counts as not existing. A missing file is logged with its path only when
    ''' ErrorIfNotExists is set.
    ''' </summary>
    Public Function DeviceFileExists(ByVal Path As String, ByVal ErrorIfNotExists As Boolean) As Boolean

        Dim result As Boolean = False
        Try
            result = m_RAPIComm.DeviceFileExists(Path)
            If result = False And ErrorIfNotExists = True Then
                goPublic.LogError(goPublic.Script.ModuleName, goPublic.Script.ProcedureName, ClassName, goPublic.Script.GetCurrentMethod.Name, "", "", Path, False)
            End If
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.ModuleName, goPublic.Script.ProcedureName, ClassName, goPublic.Script.GetCurrentMethod.Name, "", ex.Message, "", False)
            result = False
        End Try
        Return result

    End Function

    ''' <summary>
    ''' Returns 1 when the file is copied or when the user answers No, which skips it; −1 on Cancel;
    ''' and 0 when the copy throws. Yes falls through to an overwriting copy. The prompt appears
    ''' only when CheckIfExist is set and Dest already exists.
    ''' </summary>
    Public Function CopyFileToDevice(ByVal Src As String, ByVal Dest As String, ByVal CheckIfExist As Boolean) As Integer

        If CheckIfExist = True Then
            If DeviceFileExists(Dest, False) = True Then
                Select Case MessageBox.Show(goPublic.GetLanguageValue(1294, Dest, "", "", "", "", "", ""), goPublic.Script.ModuleName + goPublic.GetLanguageValue(941, "", "", "", "", "", "", ""), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                    Case Windows.Forms.DialogResult.Yes
                    Case Windows.Forms.DialogResult.No
                        Return 1
                    Case Windows.Forms.DialogResult.Cancel
                        Return -1
                End Select
            End If
        End If
        Try
            m_RAPIComm.CopyFileToDevice(Src, Dest, True)
            Return 1
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.ModuleName, goPublic.Script.ProcedureName, ClassName, goPublic.Script.GetCurrentMethod.Name, "", ex.Message, "", False)
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Returns True when the copy raises no exception. On failure, it logs the message together
    ''' with Src.
    ''' </summary>
    Public Function CopyFileFromDevice(ByVal Src As String, ByVal Dest As String) As Boolean
        Try
            m_RAPIComm.CopyFileFromDevice(Dest, Src, True)
            Return True
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.ModuleName, goPublic.Script.ProcedureName, ClassName, goPublic.Script.GetCurrentMethod.Name, "", ex.Message, Src, False)
            Return False
        End Try

    End Function


#End Region

    Public Property MapName() As String
        Get
            Return m_MapName
        End Get
        Set(ByVal value As String)
            m_MapName = value
        End Set
    End Property
    Public Property DeviceId() As String
        Get
            Return m_DeviceId
        End Get
        Set(ByVal value As String)
            m_DeviceId = value
        End Set
    End Property
    Public Property MapKey() As String
        Get
            Return m_MapKey
        End Get
        Set(ByVal value As String)
            m_MapKey = value
        End Set
    End Property
    Public Property ExportSelection() As Boolean
        Get
            Return m_ExportSelection
        End Get
        Set(ByVal value As Boolean)
            m_ExportSelection = value
        End Set
    End Property
    Public Property Selection() As ArrayList
        Get
            Return m_Selection
        End Get
        Set(ByVal value As ArrayList)
            m_Selection = value
        End Set
    End Property
    Public Property MoveAllTiles() As Boolean
        Get
            Return m_MoveAllTiles
        End Get
        Set(ByVal value As Boolean)
            m_MoveAllTiles = value
        End Set
    End Property
    Public Property ExportMapOnly() As Boolean
        Get
            Return m_ExportMapOnly
        End Get
        Set(ByVal value As Boolean)
            m_ExportMapOnly = value
        End Set
    End Property
    ''' <summary>
    ''' Exposes the tile layer itself, so changes made through it also shift the indices used by
    ''' RemoveTile, RenameTile and GetTileName.
    ''' </summary>
    Public ReadOnly Property ExportLayer() As cLayer
        Get
            Return m_Layer
        End Get
    End Property
    Public ReadOnly Property Map() As cMap
        Get
            Return m_Map
        End Get
    End Property
    Public ReadOnly Property ZoomFactor() As Double
        Get
            Return m_ZoomFactor
        End Get
    End Property

    ''' <summary>
    ''' 0 until Prepare runs, then the correction from the last CalculateZoomCorrectionY call.
    ''' </summary>
    Public ReadOnly Property ZoomCorrectionY() As Double
        Get
            Return m_ZoomCorrectionY
        End Get
    End Property

    ''' <summary>
    ''' Set only by CreateRapi, which clears it, and by the two RAPI event handlers.
    ''' </summary>
    Public ReadOnly Property RAPIConnected() As Boolean
        Get
            Return m_RAPIConnected
        End Get
    End Property
End Class
