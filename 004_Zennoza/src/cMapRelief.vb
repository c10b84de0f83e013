' Acts as a map layer that has no tiles and paints shaded relief by handing the view rectangle,
' pixel size and graphics to goPublic.DrawShadedRelief. Load saves the screen's smooth-pan
' setting, turns it off and blocks re-enabling it; Unload lifts the block and restores the saved
' value. Load should therefore run before Unload. Most of the remaining overrides are fixed stubs
' whose getters return constants and whose setters discard the value.
Imports System.Resources
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.XML
Imports System.ComponentModel
Imports Crownwood.DotNetMagic2005.Controls

''' <summary>
''' Relief layer drawn through goPublic.DrawShadedRelief. It has no tiles, so tile, label and path
''' members do nothing or return empty values.
''' </summary>
Public Class cMapRelief
    Inherits cMap

    ''' <summary>
    ''' Smooth-pan value saved by Load for Unload to restore; it stays False if Unload runs without
    ''' a prior Load.
    ''' </summary>
    Dim SmoothPanState As Boolean

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Function Load() As Boolean
        LastError = Nothing
        ' Read before the next line forces it off, otherwise False would always be saved.
        SmoothPanState = goPublic.MapScreen.SmoothPan
        goPublic.MapScreen.SmoothPan = False
        goPublic.SetSmoothPanEnabled = False
        ' Refreshes the property grid so it shows the changed smooth-pan setting, but not during
        ' application startup or before the explorer form exists.
        If goPublic.LoadingApplication = False And frmMain.fExplorer Is Nothing = False Then
            frmMain.fExplorer.propMapScreen.Refresh()
        End If
        Return True
    End Function

    Public Overrides Function Unload() As Boolean
        ' The option is re-enabled before the saved value is written back.
        goPublic.SetSmoothPanEnabled = True
        goPublic.MapScreen.SmoothPan = SmoothPanState
        If goPublic.UnloadingApplication = False And frmMain.fExplorer Is Nothing = False Then
            frmMain.fExplorer.propMapScreen.Refresh()
        End If
        Return True
    End Function

    ''' <summary>
    ''' Only the zoom, the corner coordinates, the pixel size and g are used; Source and the
    ''' optional flags are ignored, DrawnTilesCount is left as passed, and the result is always
    ''' True.
    ''' </summary>
    Public Overrides Function DrawMap(ByVal Source As String,
                             ByVal ZoomFactor As Double,
                             ByVal X1 As Double,
                             ByVal Y1 As Double,
                             ByVal X2 As Double,
                             ByVal Y2 As Double,
                             ByVal Xpix As Integer, ByVal Ypix As Integer,
                             ByVal g As Graphics,
                             Optional ByVal OverrideForceZoom As Boolean = False,
                             Optional ByVal UseTileBuffer As Boolean = True,
                             Optional ByVal IgnoreEscapeKey As Boolean = False,
                             Optional ByRef DrawnTilesCount As Integer = 0) As Boolean
        ' DrawingMap is True only while the relief is being drawn.
        goPublic.DrawingMap = True
        LastError = Nothing
        ' The shading intensity is scaled down tenfold with floating-point division, so an
        ' intensity of 7 is passed as 0.7.
        goPublic.DrawShadedRelief(ZoomFactor, X1, Y1, X2, Y2, Xpix, Ypix, g, goPublic.MapScreen.ReliefShadingIntensity / 10)
        goPublic.DrawingMap = False
        Return True
    End Function

    Public Overrides Function GetCopyright(ByRef MapSource As String, ByRef cImage As Image) As Boolean
        MapSource = ""
        cImage = Nothing
        Return False
    End Function

    Public Overrides Function GetNavigator(ByRef X1 As Double, ByRef Y1 As Double, ByRef X2 As Double, ByRef Y2 As Double) As Image
        Return Nothing
    End Function

    <Browsable(False)>
    Public Overrides ReadOnly Property Xc() As Double
        Get
            ' The layer has no centre of its own, so both coordinates report the shared empty
            ' value.
            Return goPublic.DefaultEmptyValue
        End Get
    End Property

    <Browsable(False)>
    Public Overrides ReadOnly Property Yc() As Double
        Get
            Return goPublic.DefaultEmptyValue
        End Get
    End Property

    <Browsable(False)>
    Public Overrides ReadOnly Property ZoomFactor() As Double
        Get
            ' Zoom always follows the map screen rather than any value stored on the layer.
            Return goPublic.MapScreen.ZoomFactor
        End Get
    End Property

    <[ReadOnly](False), Bindable(False), Browsable(True), DefaultValue(True), DesignOnly(False),
    LocalDisplayName(106, "01."), LocalDescription(107),
    TypeConverter(GetType(YesNoTypeConverter)), LocalCategory(151, "A.")>
    Public Overrides Property Visible() As Boolean
        Get
            Return mVisible
        End Get
        Set(ByVal value As Boolean)
            mVisible = value
            ' The explorer tree node with this layer's Key is kept in step with the new
            ' visibility.
            Dim tnode As Node = frmMain.fExplorer.treeMaps.GetNodeFromKey(Key)
            If tnode Is Nothing = False Then
                ' The flag is raised only for the programmatic check change, so after-check
                ' handling that tests it can tell this change apart from a user click.
                goPublic.SuppressAfterCheckEvent = True
                tnode.Checked = value
                goPublic.SuppressAfterCheckEvent = False
            End If
        End Set
    End Property

    Public Overrides Sub LoadTilesInfoFile()
        'no tiles file is needed
    End Sub

    Public Overrides Sub CenterMapTile(ByVal MapKey As String, ByVal mtIndx As Integer)
    End Sub

    Public Overrides Sub DrawCrossInMapTileCenter(ByVal MapKey As String, ByVal mtIndx As Integer)
    End Sub

    Public Overrides Sub DrawMapTilesAreas(ByVal g As Graphics)
    End Sub

    Public Overrides Sub PopulateMapTiles(ByVal MapNode As Node)
    End Sub

    Public Overrides Sub DrawMapTilesLabels(ByVal g As Graphics)
    End Sub

    Public Overrides Function GetMapTileQmsPath(ByVal TileIndex As Integer) As String
        Return ""
    End Function

    ''' <summary>
    ''' Returns Nothing rather than an empty list, so callers must test for Nothing before
    ''' iterating.
    ''' </summary>
    Public Overrides Function GetMapQmsPaths() As ArrayList
        Return Nothing
    End Function

    <Browsable(False)>
    Public Overrides Property DrawTiles() As Boolean
        Get
            ' The tile, label, force-zoom, offline and picture flags always read False, and their
            ' setters discard any assignment.
            Return False
        End Get
        Set(ByVal value As Boolean)
            'ignore
        End Set
    End Property

    <Browsable(False)>
    Public Overrides Property DrawLabels() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            'ignore
        End Set
    End Property

    <Browsable(False)>
    Public Overrides Property ForceZoomIn() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            'ignore
        End Set
    End Property

    <Browsable(False)>
    Public Overrides Property ForceZoomOut() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            'ignore
        End Set
    End Property

    <Browsable(False)>
    Public Overrides Property Opacity() As Integer
        Get
            ' Opacity always reads 100 and cannot be changed.
            Return 100
        End Get
        Set(ByVal value As Integer)
            'ignore
        End Set
    End Property

    <Browsable(False)>
    Public Overrides Property UseInPicture As Boolean
        Get
            Return False
        End Get
        Set(value As Boolean)
            'ignore
        End Set
    End Property


    <Browsable(False)>
    Public Overrides ReadOnly Property MapHasTiles As Boolean
        Get
            Return False
        End Get
    End Property

    <Browsable(False)>
    Public Overrides Property OfflineMode As Boolean
        Get
            Return False
        End Get
        Set(value As Boolean)
            'ignore
        End Set
    End Property

End Class
