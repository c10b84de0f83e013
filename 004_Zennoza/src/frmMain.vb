' Defines the main window form's state and the constructor that prepares it. The fields hold
' menus, child forms, cursors, drawing bitmaps and redraw bookkeeping. The constructor runs in a
' fixed order. It first gives each field its starting value. It then turns on double-buffered user
' painting. Next it calls the designer's InitializeComponent, and finally InitializeDeclaredParts.
' When DebugMode is set, the whole sequence is bracketed by debug log entries.
#Region "A frmMain"
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmMain
Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Starts as False in the constructor.
    ''' </summary>
    Private bInitDone As Boolean
    ''' <summary>
    ''' The constructor never assigns this, so it holds Nothing until it is filled.
    ''' </summary>
    Private alPlugins As Plugin.AvailablePlugin()
    ''' <summary>
    ''' The constructor does not create this list, so it stays Nothing until assigned.
    ''' </summary>
    Public RealTimeMapsMenu As ArrayList
    ''' <summary>
    ''' The constructor creates each of these five popup menus empty.
    ''' </summary>
    Public mnuDispCrdSys As Crownwood.DotNetMagic.Menus.PopupMenu
    Public mnuDisplayAltitude As Crownwood.DotNetMagic.Menus.PopupMenu
    Public mnuDisplayDistance As Crownwood.DotNetMagic.Menus.PopupMenu
    Public mnuDisplaySpeed As Crownwood.DotNetMagic.Menus.PopupMenu
    Public mnuDisplayAreaValue As Crownwood.DotNetMagic.Menus.PopupMenu
    ''' <summary>
    ''' The constructor explicitly sets these menu commands to Nothing, so code using them must
    ''' expect Nothing.
    ''' </summary>
    Public ExportMenu As Crownwood.DotNetMagic.Menus.MenuCommand
    Public PrintMenu As Crownwood.DotNetMagic.Menus.MenuCommand
    Public AdvancedPrintMenu As Crownwood.DotNetMagic.Menus.MenuCommand
    ''' <summary>
    ''' The constructor creates each of these child forms eagerly, so the objects exist as soon as
    ''' the main form is built.
    ''' </summary>
    Public fExplorer As frmExplorer
    Public fSearch As frmSearch
    Public fGoogleMaps As frmGoogleMaps
    Public fQuickDistance As frmQuickDistance
    Public fSyncMouseToColor As frmSyncMouseToColor
    ''' <summary>
    ''' Starts as an empty list.
    ''' </summary>
    Public LoadedForms As ArrayList
    Private bBusy As Boolean
    Private sLastStatus As String
    Public DragMapRequest As Boolean
    Public MoveMapObjectsRequest As Boolean
    ''' <summary>
    ''' Each of these cursors is built from an embedded resource in the constructor.
    ''' </summary>
    Public CursorDragMap As Cursor
    Private curTool1 As Cursor
    Private curTool2 As Cursor
    Private curTool3 As Cursor
    Private curTool4 As Cursor
    Private curTool5 As Cursor
    Private curTool6 As Cursor
    Private curTool7 As Cursor
    Private curTool8 As Cursor
    Private curTool9 As Cursor
    ''' <summary>
    ''' Both bitmaps start as Nothing until something allocates them.
    ''' </summary>
    Private bmpBuffer As Bitmap
    Private bmpBackBuffer As Bitmap
    ''' <summary>
    ''' The constructor does not set these coordinates, so they start at the Single default of 0.
    ''' </summary>
    Private sngX1 As Single
    Private sngY1 As Single
    Private sngX2 As Single
    Private sngY2 As Single
    ''' <summary>
    ''' The constructor sets both margins to 2 and the tolerance to 15.
    ''' </summary>
    Private iMarginX As Integer
    Private iMarginY As Integer
    Private iTolerance As Integer
    ''' <summary>
    ''' The redraw counter starts at 0 and the pending flag at False.
    ''' </summary>
    Private iRedrawCount As Integer
    Private bRedrawPending As Boolean

    Friend WithEvents mnuFile As Crownwood.DotNetMagic.Menus.MenuCommand
    Friend WithEvents mnuEdit As Crownwood.DotNetMagic.Menus.MenuCommand
    Friend WithEvents mnuView As Crownwood.DotNetMagic.Menus.MenuCommand
    Friend WithEvents mnuTools As Crownwood.DotNetMagic.Menus.MenuCommand
    Friend WithEvents mnuPlugins As Crownwood.DotNetMagic.Menus.MenuCommand
    Friend WithEvents mnuWindow As Crownwood.DotNetMagic.Menus.MenuCommand
    Friend WithEvents mnuHelp As Crownwood.DotNetMagic.Menus.MenuCommand
    Friend WithEvents mnuMaps As Crownwood.DotNetMagic.Menus.MenuCommand
    Friend WithEvents ttMain As System.Windows.Forms.ToolTip
    Friend WithEvents ilstMain As System.Windows.Forms.ImageList
    Friend WithEvents mnuDatabases As Crownwood.DotNetMagic.Menus.MenuCommand
    Friend WithEvents btnMyQuo As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents tmrRunScriptFile As System.Windows.Forms.Timer
    Friend WithEvents tmrRedrawScreen As System.Windows.Forms.Timer
    Friend WithEvents tmrAutoActivation As System.Windows.Forms.Timer

#Region "Constructor"
''' <summary>
''' Field setup comes before InitializeComponent, so those fields already hold their starting values
''' while the designer builds the controls.
''' </summary>
Public Sub New() 

'**********************************************************************************************************************************

        bInitDone = False
        mnuDispCrdSys = New Crownwood.DotNetMagic.Menus.PopupMenu()
        mnuDisplayAltitude = New Crownwood.DotNetMagic.Menus.PopupMenu()
        mnuDisplayDistance = New Crownwood.DotNetMagic.Menus.PopupMenu()
        mnuDisplaySpeed = New Crownwood.DotNetMagic.Menus.PopupMenu()
        mnuDisplayAreaValue = New Crownwood.DotNetMagic.Menus.PopupMenu()
        ExportMenu = Nothing
        EditMenu = Nothing
        PrintMenu = Nothing
        AdvancedPrintMenu = Nothing
        fExplorer = New frmExplorer()
        fSearch = New frmSearch()
        fGoogleMaps = New frmGoogleMaps()
        fQuickDistance = New frmQuickDistance()
        fSyncMouseToColor = New frmSyncMouseToColor()
        LoadedForms = New ArrayList()
        bBusy = False
        sLastStatus = ""
        DragMapRequest = False
        MoveMapObjectsRequest = False
        CursorDragMap = New Cursor(GetEmbeddedResource(""))
        curTool1 = New Cursor(GetEmbeddedResource(""))
        curTool2 = New Cursor(GetEmbeddedResource(""))
        curTool3 = New Cursor(GetEmbeddedResource(""))
        curTool4 = New Cursor(GetEmbeddedResource(""))
        curTool5 = New Cursor(GetEmbeddedResource(""))
        curTool6 = New Cursor(GetEmbeddedResource(""))
        curTool7 = New Cursor(GetEmbeddedResource(""))
        curTool8 = New Cursor(GetEmbeddedResource(""))
        curTool9 = New Cursor(GetEmbeddedResource(""))
        bmpBuffer = Nothing
        bmpBackBuffer = Nothing
        iMarginX = 2
        iMarginY = 2
        iTolerance = 15
        iRedrawCount = 0
        bRedrawPending = False
        'debug
        If (DebugMode) Then
            WriteDebugLog("Constructor")
        End If ' DebugMode
        ' With all three styles set, Windows Forms paints everything inside the paint message from
        ' an off-screen buffer. This reduces flicker, and DoubleBuffer takes effect only together
        ' with UserPaint and AllPaintingInWmPaint.
        SetStyle(ControlStyles.DoubleBuffer, True)
        SetStyle(ControlStyles.[UserPaint], True)
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        InitializeComponent()
        ' Runs only after the designer has built the controls, so any parts it adds can rely on
        ' those controls existing.
        InitializeDeclaredParts()


        'debug
        If (DebugMode) Then
            WriteDebugLog("Constructor END")
        End If ' DebugMode
    End Sub
#End Region

End Class
#End Region
