' Combines several cQuoMap child maps into one map layer. Most overrides loop over ChildMaps and
' forward the call, while tile-specific calls go only to the child whose Key matches. Load must
' run before members that read CurChildMap (Xc, Yc, ZoomFactor, GetCopyright, GetNavigator),
' because Load picks the child named by DefaultChildMapKey. Load also loads every child, can sort
' the children by ZoomFactor, and derives the combined tile, minimap and legend flags. That order
' matters later, because ForceZoomIn and ForceZoomOut in multi-zoom mode touch only the last or
' first child.
Imports System.ComponentModel

Public Class cQuoMultiMap
    Inherits Zennoza.cMap

    Private CurChildMap As Zennoza.cQuoMap = Nothing

    Public Overrides Sub LoadTilesInfoFile()
        For Each cm As cQuoMap In Me.ChildMaps
            cm.LoadTilesInfoFile()
        Next
    End Sub

    Public Overrides Sub PopulateMapTiles(ByVal MapNode As Crownwood.DotNetMagic2005.Controls.Node)
        For Each cm As cQuoMap In Me.ChildMaps
            cm.PopulateMapTiles(MapNode)
        Next
    End Sub

    Public Overrides Sub DrawCrossInMapTileCenter(ByVal MapKey As String, _
        ByVal mtIndx As Integer)
        ' Only the first child whose Key equals MapKey gets the call; if no child matches, nothing
        ' is drawn.
        For Each cm As Zennoza.cQuoMap In Me.ChildMaps
            If cm.Key = MapKey Then
                cm.DrawCrossInMapTileCenter(MapKey, mtIndx)
                Exit For
            End If
        Next
    End Sub

    Public Overrides Sub CenterMapTile(ByVal MapKey As String, _
        ByVal mtIndx As Integer)
        For Each cm As Zennoza.cQuoMap In Me.ChildMaps
            If cm.Key = MapKey Then
                cm.CenterMapTile(MapKey, mtIndx)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the first non-empty path found in child order, or "" if no child knows TileIndex.
    ''' </summary>
    Public Overrides Function GetMapTileQmsPath(ByVal TileIndex As Integer) As String
        For Each cm As Zennoza.cQuoMap In Me.ChildMaps
            Dim s As String = cm.GetMapTileQmsPath(TileIndex)
            If s <> "" Then Return s
        Next
        Return ""
    End Function

    Public Overrides Function GetMapQmsPaths() As System.Collections.ArrayList
        Dim l As New ArrayList
        For Each cm As Zennoza.cQuoMap In Me.ChildMaps
            l.AddRange(cm.GetMapQmsPaths)
        Next
        Return l
    End Function

    Public Overrides Function Load() As Boolean
        ' Reset first so that a failed lookup leaves no child from an earlier Load in place.
        CurChildMap = Nothing
        For Each cm As Zennoza.cQuoMap In Me.ChildMaps
            If cm.Key = DefaultChildMapKey Then
                CurChildMap = cm
                Exit For
            End If
        Next
        If CurChildMap Is Nothing Then
            ' Without the default child the group has no centre or zoom, so the error is logged
            ' and Load fails before any child is loaded.
            goPublic.LogError(goPublic.Script.GetName, _
                goPublic.Script.Version, _
                "Err1279", _
                "Err1277", _
                "Err1278", _
                "Err1276", _
                DefaultChildMapKey, _
                False)
            Return False
        End If
        For Each cm As Zennoza.cQuoMap In Me.ChildMaps
            ' Stops at the first child that fails; children earlier in the list stay loaded and
            ' later ones are not attempted.
            If Not cm.Load() Then Return False
        Next
        If Me.SortChildMapsByZoomFactor Then
            ' With descending order, ChildMaps(0) has the largest ZoomFactor and the last entry
            ' the smallest, which ForceZoomIn and ForceZoomOut depend on.
            Me.ChildMaps.Sort(New cComparer("ZoomFactor", SortOrder.Descending))
        End If
        'set mMapHasValidTilesForDrawing
        mMapHasValidTilesForDrawing = False
        ' The group counts as drawable if any child has valid tiles, and as having a minimap if
        ' any child has one.
        For Each cm As Zennoza.cQuoMap In Me.ChildMaps
            If cm.MapHasValidTilesForDrawing Then
                mMapHasValidTilesForDrawing = True
                Exit For
            End If
        Next
        'set mHasMiniMap
        mHasMiniMap = False
        For Each cm As Zennoza.cQuoMap In Me.ChildMaps
            If cm.HasMiniMap Then
                mHasMiniMap = True
                Exit For
            End If
        Next
        mMapLegendPath = ""
        ' The legend comes from the first child, in the possibly sorted order, that has a
        ' non-empty legend path.
        For Each cm As Zennoza.cQuoMap In Me.ChildMaps
            If cm.MapLegendPath <> "" Then
                mMapLegendPath = cm.MapLegendPath
                Exit For
            End If
        Next
        Return True
    End Function

    Public Overrides Function Unload() As Boolean
        For Each cm As Zennoza.cQuoMap In Me.ChildMaps
            If Not cm.Unload Then Return False
        Next
        Return True
    End Function

    Public Overrides Function DrawMap(ByVal Source As String, ByVal ZoomFactor As Double, _
    ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, _
    ByVal Xpix As Integer, ByVal Ypix As Integer, ByVal g As System.Drawing.Graphics, _
    Optional ByVal OverrideForceZoom As Boolean = False, _
    Optional UseTileBuffer As Boolean = True, _
    Optional IgnoreEscapeKey As Boolean = False, Optional ByRef DrawnTilesCount As Integer = 0) As Boolean
        Dim res As Boolean = False
        ' Every child is asked to draw even after one succeeds, and the same ByRef DrawnTilesCount
        ' is passed to each in turn; the result is True if any child drew.
        For Each cm As Zennoza.cQuoMap In Me.ChildMaps
            If cm.DrawMap(Source, ZoomFactor, X1, Y1, X2, Y2, Xpix, Ypix, g, _
            OverrideForceZoom, UseTileBuffer, IgnoreEscapeKey, DrawnTilesCount) Then
                res = True
            End If
        Next
        Return res
    End Function

    Public Overrides Sub DrawMapTilesAreas(ByVal g As System.Drawing.Graphics)
        For Each cm As Zennoza.cQuoMap In Me.ChildMaps
            cm.DrawMapTilesAreas(g)
        Next
    End Sub

    Public Overrides Sub DrawMapTilesLabels(ByVal g As System.Drawing.Graphics)
        For Each cm As Zennoza.cQuoMap In Me.ChildMaps
            cm.DrawMapTilesLabels(g)
        Next
    End Sub

    Public Overrides Function GetCopyright(ByRef MapSource As String, ByRef cImage As System.Drawing.Image) As Boolean
        If CurChildMap Is Nothing Then Return False
        Return CurChildMap.GetCopyright(MapSource, cImage)
    End Function

    Public Overrides Function GetNavigator(ByRef X1 As Double, ByRef Y1 As Double, ByRef X2 As Double, ByRef Y2 As Double) As System.Drawing.Image
        If CurChildMap Is Nothing Then
            Return Nothing
        End If
        If Me.MarkChildMapsOnMiniMap Then
            Dim Img As System.Drawing.Image = Me.CurChildMap.GetNavigator(X1, Y1, X2, Y2)
            If Img IsNot Nothing Then
                ' Map units per navigator pixel on each axis; for example, X1=0, X2=100 on a
                ' 200-pixel-wide image gives 0.5.
                Dim ZoomFactorX As Double = (X2 - X1) / Img.Width
                Dim ZoomFactorY As Double = (Y2 - Y1) / Img.Height
                Dim g As Graphics = Graphics.FromImage(Img)
                For Each cm As cQuoMap In Me.ChildMaps
                    Dim xI1 As Double
                    Dim yI1 As Double
                    Dim xI2 As Double
                    Dim yI2 As Double
                    cm.GetMapRect(xI1, yI1, xI2, yI2)
                    ' rX and rY are the child's left and right pixel columns, and rX2 and rY2 its
                    ' bottom and top pixel rows. Y is measured down from Y2 because image rows
                    ' grow downward. For example, with Y2=50 and 0.5 units per pixel, yI1=5 and
                    ' yI2=25 give rows 90 and 50, so the height is 40.
                    Dim rX As Double = (xI1 - X1) / ZoomFactorX
                    Dim rX2 As Double = (Y2 - yI1) / ZoomFactorY
                    Dim rY As Double = (xI2 - X1) / ZoomFactorX
                    Dim rY2 As Double = (Y2 - yI2) / ZoomFactorY
                    Dim r As New Rectangle
                    ' Double values are converted to Integer here, so the rectangle is rounded to
                    ' whole pixels.
                    r.X = rX
                    r.Y = rY2
                    r.Width = rY - rX
                    r.Height = rX2 - rY2
                    Dim alpha As Integer = 70
                    ' Children smaller than 5x5 pixels are filled fully opaque so they stay
                    ' visible; larger ones get a translucent red wash.
                    If r.Width < 5 And r.Height < 5 Then alpha = 255
                    Dim br As New SolidBrush(Color.FromArgb(alpha, 255, 0, 0))
                    g.FillRectangle(br, r)
                    br.Dispose()
                Next
                g.Dispose()
            End If
            Return Img
        Else
            Return CurChildMap.GetNavigator(X1, Y1, X2, Y2)
        End If
    End Function

    ''' <summary>
    ''' Xc, Yc and ZoomFactor read CurChildMap directly, so they need a successful Load first.
    ''' </summary>
    Public Overrides ReadOnly Property Xc() As Double
        Get
            Return CurChildMap.Xc
        End Get
    End Property

    Public Overrides ReadOnly Property Yc() As Double
        Get
            Return CurChildMap.Yc
        End Get
    End Property

    Public Overrides ReadOnly Property ZoomFactor() As Double
        Get
            Return CurChildMap.ZoomFactor
        End Get
    End Property

    <LocalCategory(151, "A."), LocalDisplayName(106, "01."), _
   LocalDescription(107), [ReadOnly](False), DefaultValue(True), _
   Browsable(True), DesignOnly(False), _
   Bindable(False), TypeConverter(GetType(YesNoTypeConverter))> _
    Public Overrides Property Visible() As Boolean
        Get
            Return MyBase.mVisible
        End Get
        Set(ByVal Value As Boolean)
            MyBase.mVisible = Value
            Dim Node As Crownwood.DotNetMagic2005.Controls.Node = _
            frmMain.fExplorer.treeMaps.GetNodeFromKey(Me.Key)
            If Node IsNot Nothing Then
                ' The flag is raised only while the tree node's check state is set from code, so
                ' after-check handlers can tell that the change did not come from the user.
                goPublic.SuppressAfterCheckEvent = True
                Node.Checked = Value
                goPublic.SuppressAfterCheckEvent = False
            End If
        End Set
    End Property

    <LocalCategory(151, "A."), LocalDisplayName(1203, "02."), _
    LocalDescription(1204), [ReadOnly](False), DefaultValue(True), _
    Browsable(True), DesignOnly(False), _
    Bindable(False), TypeConverter(GetType(YesNoTypeConverter))> _
    Public Overrides Property ForceZoomIn() As Boolean
        Get
            Return MyBase.mForceZoomIn
        End Get
        Set(ByVal Value As Boolean)
            MyBase.mForceZoomIn = Value
            If Me.ChildMaps.Count > 0 Then
                ' In multi-zoom mode, only the last child in list order takes ForceZoomIn;
                ' otherwise every child does.
                If Me.ChildMapsMultiZoom Then
                    Dim cm As cQuoMap
                    cm = Me.ChildMaps(Me.ChildMaps.Count - 1)
                    cm.ForceZoomIn = Value
                Else
                    For Each cm As cQuoMap In Me.ChildMaps
                        cm.ForceZoomIn = Value
                    Next
                End If
            End If
        End Set
    End Property
    <LocalCategory(151, "A."), LocalDisplayName(1205, "03."), _
    LocalDescription(1206), [ReadOnly](False), DefaultValue(False), _
    Browsable(True), DesignOnly(False), _
    Bindable(False), TypeConverter(GetType(YesNoTypeConverter))> _
    Public Overrides Property ForceZoomOut() As Boolean
        Get
            Return MyBase.mForceZoomOut
        End Get
        Set(ByVal Value As Boolean)
            MyBase.mForceZoomOut = Value
            If Me.ChildMaps.Count > 0 Then
                If Me.ChildMapsMultiZoom Then
                    Dim cm As cQuoMap
                    ' In multi-zoom mode, only the first child in list order takes ForceZoomOut.
                    cm = Me.ChildMaps(0)
                    cm.ForceZoomOut = Value
                Else
                    For Each cm As cQuoMap In Me.ChildMaps
                        cm.ForceZoomOut = Value
                    Next
                End If
            End If
        End Set
    End Property

    <LocalCategory(151, "A."), LocalDisplayName(1277, "04."), _
     LocalDescription(1278), [ReadOnly](False), DefaultValue(100), _
     Browsable(True), DesignOnly(False), _
     Bindable(False)> _
    Public Overrides Property Opacity() As Integer
        Get
            ' Stored as a fraction from 0 to 1 but exposed as a percent; for example, setting 70
            ' stores 0.7, and setting 150 is clamped to 1, so the getter returns 100.
            Return MyBase.mOpacity * 100
        End Get
        Set(ByVal Value As Integer)
            MyBase.mOpacity = Value / 100
            If MyBase.mOpacity < 0 Then MyBase.mOpacity = 0
            If MyBase.mOpacity > 1 Then MyBase.mOpacity = 1
            For Each cm As cQuoMap In Me.ChildMaps
                ' Each child receives the unclamped percent as given, not the clamped value stored
                ' here.
                cm.Opacity = Value
            Next
        End Set
    End Property

    <LocalCategory(115, "B."), LocalDisplayName(110, "05."), _
 LocalDescription(111), [ReadOnly](False), DefaultValue(False), _
 Browsable(True), DesignOnly(False), _
 Bindable(False), TypeConverter(GetType(YesNoTypeConverter))> _
    Public Overrides Property UseInPicture() As Boolean
        Get
            Return MyBase.mUseInPicture
        End Get
        Set(ByVal Value As Boolean)
            MyBase.mUseInPicture = Value
        End Set
    End Property

    <LocalCategory(1439, "C."), LocalDisplayName(1440, "06."), _
    LocalDescription(1441), [ReadOnly](True), DefaultValue(False), _
    Browsable(True), DesignOnly(False), _
    Bindable(False), TypeConverter(GetType(YesNoTypeConverter))> _
    Public Overrides ReadOnly Property MapHasTiles() As Boolean
        Get
            ' True as soon as any child has at least one tile; with no children, the result is
            ' False.
            For Each cm As cQuoMap In Me.ChildMaps
                If cm.MapTilesCount > 0 Then Return True
            Next
            Return False
        End Get
    End Property

    <LocalCategory(1439, "C."), LocalDisplayName(1442, "07."), _
    LocalDescription(1443), [ReadOnly](False), DefaultValue(False), _
    Browsable(True), DesignOnly(False), _
    Bindable(False), TypeConverter(GetType(YesNoTypeConverter))> _
    Public Overrides Property DrawTiles() As Boolean
        Get
            ' DrawTiles and DrawLabels read as False unless some child has tiles, and their
            ' setters ignore the value when no child has any.
            For Each cm As cQuoMap In Me.ChildMaps
                If cm.MapTilesCount > 0 Then
                    Return mDrawTiles
                End If
            Next
            Return False
        End Get
        Set(ByVal value As Boolean)
            For Each cm As cQuoMap In Me.ChildMaps
                If cm.MapTilesCount > 0 Then
                    mDrawTiles = value
                    Exit For
                End If
            Next
        End Set
    End Property

    <LocalCategory(1439, "C."), LocalDisplayName(1766, "08."), _
    LocalDescription(1767), [ReadOnly](False), DefaultValue(False), _
    Browsable(True), DesignOnly(False), _
    Bindable(False), TypeConverter(GetType(YesNoTypeConverter))> _
     Public Overrides Property DrawLabels() As Boolean
        Get
            For Each cm As cQuoMap In Me.ChildMaps
                If cm.MapTilesCount > 0 Then
                    Return mDrawLabels
                End If
            Next
            Return False
        End Get
        Set(ByVal value As Boolean)
            For Each cm As cQuoMap In Me.ChildMaps
                If cm.MapTilesCount > 0 Then
                    mDrawLabels = value
                    Exit For
                End If
            Next
        End Set
    End Property

    <Browsable(False)> _
    Public Overrides Property OfflineMode() As Boolean
        Get
            ' Always reports online mode; assigned values are discarded.
            Return False
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

End Class
