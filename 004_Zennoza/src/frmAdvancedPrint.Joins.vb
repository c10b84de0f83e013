Option Strict Off
Option Explicit On

Imports System.Drawing.Printing

' The advanced print window's files call the same steps under several names. Each name here hands on to the
' method that does the job (frmAdvancedPrint.PageSetupAndAreas, .PageAreasAndPrint, .LoadAndToolbar), or is the plain member that the callers need.
' The window's pages stand in one layer, ExportPagesLayer of the application group that CreateAppGroup makes;
' the files reach it as myPageLayer, m_PagesLayer, _printingLayer, m_lrMainGrid, sketchDoc and MapPrint.
Partial Public Class frmAdvancedPrint

#Region "Settings file (LoadSettings reads what SaveSettings writes)"

    ''' <summary>
    ''' The XPath of each value in PrintSettings.xml, as SaveSettings (frmAdvancedPrint.SaveSettings) writes it, for
    ''' LoadSettings (frmAdvancedPrint.LoadSettings).
    ''' </summary>
    Private Class GlobalVariables
        Public Const PrinterSettingsFileName As String = "PrintSettings.xml"
        Private Const Root As String = "/PrintSettings/"
        Public Const PrinterName As String = Root & "Printer"
        Public Const PrintPositionLeft As String = Root & "PositionLeft"
        Public Const PrintPositionTop As String = Root & "PositionTop"
        Public Const PrintMapScale As String = Root & "MapScale"
        Public Const PrintMapWidth As String = Root & "MapWidth"
        Public Const PrintMapHeight As String = Root & "MapHeight"
        Public Const SharpenEnabled As String = Root & "MapSharpen"
        Public Const SharpenIntensity As String = Root & "MapSharpenLevel"
        Public Const ShadingEnabled As String = Root & "ReliefShadingIntensity"
        Public Const ShadingIntensity As String = Root & "ReliefShadingIntensityLevel"
        Public Const BrightnessEnabled As String = Root & "MapBrightness"
        Public Const RulerEnabled As String = Root & "MapRuler"
        Public Const GridEnabled As String = Root & "MapGrid"
        Public Const OverlapEnabled As String = Root & "MapOverlapEnabled"
        Public Const OverlapLeft As String = Root & "MapOverlapLeft"
        Public Const OverlapRight As String = Root & "MapOverlapRight"
        Public Const OverlapTop As String = Root & "MapOverlapTop"
        Public Const OverlapBottom As String = Root & "MapOverlapBottom"
        Public Const OverlapBW As String = Root & "MapOverlapBW"
        Public Const OverlapColor As String = Root & "MapOverlapColor"
        Public Const OverlapOpacity As String = Root & "MapOverlapOpacity"
        Public Const PrintCornerCoordinates As String = Root & "PrintMapCornerCoordinates"
        Public Const PrintPunchmarks As String = Root & "PrintPunchMarks"
        Public Const PrintPageNumber As String = Root & "PageNumber"
        Public Const PrintScale As String = Root & "MapScaleToFooter"
        Public Const TitlePageEnabled As String = Root & "TitlePageEnabled"
        Public Const PrintTitleFont As String = Root & "TitlePageFont"
        Public Const PrintTitleText As String = Root & "TitlePageText"
        Public Const HeaderEnabled As String = Root & "HeaderEnabled"
        Public Const HeaderLeftMargin As String = Root & "HeaderLeft"
        Public Const HeaderTopMargin As String = Root & "HeaderTop"
        Public Const HeaderText As String = Root & "HeaderText"
        Public Const FooterEnabled As String = Root & "FooterEnabled"
        Public Const FooterLeftMargin As String = Root & "FooterLeft"
        Public Const FooterTopMargin As String = Root & "FooterTop"
        Public Const FooterText As String = Root & "FooterText"
        Public Const SourceEmpty As String = Root & "SourceEmpty"
        Public Const SourceSelection As String = Root & "SourceSelection"
        Public Const PagessFromBounds As String = Root & "PagesFromBounds"
        Public Const MoveAllPages As String = Root & "MoveAllPages"
        Public Const LockMovePages As String = Root & "LockMovePages"
        Public Const MovePagesSnapStep As String = Root & "MovePagesSnapStep"

        ''' <summary>The checked maps (lstMaps), which SaveSettings writes as ContourLineType.</summary>
        Public Shared Function DemonName() As String
            Return Root & "ContourLineType"
        End Function

        ''' <summary>What SaveSettings writes for a line break of the title, header and footer texts.</summary>
        Public Shared Function XMLstring0D() As String
            Return "|"
        End Function
    End Class

    ''' <summary>LoadSettings reaches the settings file name as XServer.GlobalVariables.</summary>
    Private NotInheritable Class XServer
        Public Class GlobalVariables
            Inherits frmAdvancedPrint.GlobalVariables
        End Class
    End Class

    ''' <summary>The checked maps, stored by SaveSettings in the ContourLineType element.</summary>
    Private ReadOnly Property ContourLineType() As String
        Get
            Return GetCheckedMapList()
        End Get
    End Property

    ''' <summary>SaveAdvancedPrintOptions: the window's settings file (SaveSettings).</summary>
    Private Sub SaveAdvancedPrintOptions()
        SaveSettings()
    End Sub

    ''' <summary>The class name that the LogError calls of frmAdvancedPrint.SaveSettings pass.</summary>
    Private NotInheritable Class MsgSeverity
        Public Const ERRORR As String = "frmAdvancedPrint"
    End Class

#End Region

#Region "Print script (SavePrintScript / LoadPrintScript / LoadPages)"

    ''' <summary>The checked maps, written where LoadPrintScript reads them back into lstMaps.Tag.</summary>
    Private Function GetPrintModsID() As String
        Return GetCheckedMapList()
    End Function

    ''' <summary>The description string of the print script's header (the third string LoadPrintScript reads).</summary>
    Private Const QUOCrdSysPrinter As String = "Print script"

    ''' <summary>The coordinate system of the map screen whose local coordinates the pages carry.</summary>
    Private ReadOnly Property mMapScreenCrdSysId() As Integer
        Get
            Return goPublic.MapScreen.CrdSysId
        End Get
    End Property

    ''' <summary>The pages layer, whose map objects SavePrintScript writes.</summary>
    Private ReadOnly Property MapPrint() As cLayer
        Get
            Return ExportPagesLayer
        End Get
    End Property

    ''' <summary>The element and attribute names of the pages in a print script, as SavePrintScript writes them.</summary>
    Private NotInheritable Class CoordFormat
        Public Const points As String = "/Printer/MapObjects/MapObject"
        Public Const positionType As String = "name"
        Public Const types As String = "Object_PointList/Object_Point"
        Public Const version As String = "x"
        Public Const coordSystem As String = "localx"
        Public Const coordY As String = "localy"
        ''' <summary>The tag of a page area.</summary>
        Public Const order As String = "Page"
        Public Const [error] As String = "frmAdvancedPrint"
        Public Const source As String = "LoadPages"
        Public Const readLayers As String = "Read pages"
        Public Const readAreas As String = "Read page points"
    End Class
    Private NotInheritable Class FileFormat
        Public Const baseMap As String = "visible"
    End Class
    Private NotInheritable Class Labels
        Public Const shapeName As String = "name"
        Public Const shapeType As String = "y"
    End Class
    ''' <summary>The key of a coordinate system's name for cPublic.GetCoordSysName (CoordSys.xml): system id, ".", language.</summary>
    Private NotInheritable Class QuoVersion
        Public Const coordSystems As String = "/CoordSys/Names/Sys"
    End Class
    Private Const ConcatLangID As String = "."

    ''' <summary>Before pages are read from a print script, the pages there are removed (ClearPageObjects).</summary>
    Private Sub CursorUp(ByVal ShowProgress As Boolean, ByVal Redraw As Boolean)
        ClearPageObjects(ShowProgress, Redraw)
    End Sub

    ''' <summary>After loading a print script: the page geometry from the loaded settings (SetNewCfg).</summary>
    Private Sub SetupBitmap()
        SetNewCfg()
        ApplyPageGeometry()
    End Sub

    ''' <summary>The zoom correction that the loaded pages are printed with, for the map screen's centre.</summary>
    Private Sub SetScale()
        CreateOneAreaCenter(goPublic.MapScreen.Xc, goPublic.MapScreen.Yc)
    End Sub

    ''' <summary>This window shows no properties of a page, so there is nothing to clear.</summary>
    Private Sub ClearProperties()
    End Sub

#End Region

#Region "Pages"

    ''' <summary>
    ''' The page geometry that SetNewCfg computes (frmAdvancedPrint.PageSetupAndAreas), handed to the names under which the page
    ''' grid (frmAdvancedPrint.PageAreasAndPrint) and the page drawing (frmAdvancedPrint.PrintDrawing) read it.
    ''' </summary>
    Private Sub ApplyPageGeometry()
        m_PagesLayer = ExportPagesLayer
        m_MetersPerPixel = MetersPerPixel
        m_WidthOverlapPix = WidthOverlapPix
        m_HeightOverlapPix = HeightOverlapPix
        ywSBmRcCDe = WidthPix
        LteBWEEPYG = HeightPix
        m_OverlapLeftPix = OverlapLeftPix
        m_OverlapRightPix = OverlapRightPix
        m_OverlapTopPix = OverlapTopPix
        m_OverlapBottomPix = OverlapBottomPix
        rW5BqhCkW8 = WidthCm
        midBpGn5Fh = HeightCm
        PrintMapScale = MetersPerPixel
        PrintPagesWidthPixel = WidthCm
        PrintPagesHeightPixel = HeightCm
        PrintMapOverlapLeftPix = OverlapLeftPix
        PrintMapOverlapRightPix = OverlapRightPix
        PrintMapOverlapTopPix = OverlapTopPix
        PrintMapOverlapBottomPix = OverlapBottomPix
        If m_ImageQualityScale < 1 Then m_ImageQualityScale = 1
    End Sub

    ''' <summary>The zoom correction of a page centred here, kept for printing (frmAdvancedPrint.PageAreasAndPrint).</summary>
    Private Sub CreateOneAreaCenter(ByVal CenterX As Double, ByVal CenterY As Double)
        ApplyPageGeometry()
        StorePagesZoomCorrection(CenterX, CenterY)
        _originalMapResolution = m_PagesZoomCorrectionY
    End Sub

    ''' <summary>One page of the print size centred on the given point.</summary>
    Private Function GetAreaObject(ByVal CenterX As Double, ByVal CenterY As Double, ByVal PageNumber As Integer) As cArea
        Return CreatePageArea(CenterX, CenterY, PageNumber)
    End Function

    ''' <summary>A new page centred on the given point (inserted into the pages list).</summary>
    Private Function MapScreenBoundsToMapArea(ByVal CenterX As Double, ByVal CenterY As Double, ByVal PageNumber As Integer) As cArea
        Return CreatePageArea(CenterX, CenterY, PageNumber)
    End Function

    ''' <summary>The pages that cover the given map objects, numbered from 1.</summary>
    Private Sub CreateTotalArea(ByVal RestrictionPolygon As ArrayList)
        ApplyPageGeometry()
        m_PageCounter = 0
        AddPagesForMapObjects(RestrictionPolygon)
        _originalMapResolution = m_PagesZoomCorrectionY
        RenumberPages()
    End Sub

    ''' <summary>The pages of the selection, or one page at the screen centre (CreateAreas).</summary>
    Private Sub GeneratePrintablePages(ByVal RestrictionPolygon As ArrayList)
        CreateAreas(RestrictionPolygon)
    End Sub

    ''' <summary>The pages list, with the given page selected.</summary>
    Private Sub AddContentFromPrintScript(ByVal NewSelectedItem As cMapObject)
        RefreshPagesList(NewSelectedItem)
    End Sub

    Private Sub LoadLvPages(ByVal NewSelectedItem As cMapObject)
        _loading = True
        RefreshPagesList(NewSelectedItem)
        _loading = False
    End Sub

    Private Sub RefreshPreview(ByVal NewSelectedItem As cMapObject)
        LoadLvPages(NewSelectedItem)
    End Sub

    ''' <summary>After pages were inserted, removed or moved: the pages are numbered again in list order.</summary>
    Private Sub RefreshLvPages()
        RenumberPages()
    End Sub

    Private Sub RemoveAllPages(ByVal ShowProgress As Boolean, ByVal Redraw As Boolean)
        ClearPageObjects(ShowProgress, Redraw)
    End Sub

    ''' <summary>After the printer, page or map settings changed: the page and position info and the map.</summary>
    Private Sub RefreshPagesPreview()
        ' The values that InitializeComponent sets come before Load gives the window its print document.
        If PrintDocument Is Nothing Then Exit Sub
        UpdatePrinterInfoAndPageSetupInfo()
        ShowMapPositionInfo()
        goPublic.RedrawScreen(False, True, True, False, True)
    End Sub

    ''' <summary>Shows or hides the page frames on the map, and redraws it.</summary>
    Private Sub DrawPageAsRectangle(ByVal Visible As Boolean, ByVal Redraw As Boolean)
        If ExportPagesLayer IsNot Nothing Then
            For Each Page As cArea In ExportPagesLayer.MapObjects
                Page.Visible = Visible
            Next
        End If
        If Redraw Then goPublic.RedrawScreen(False, True, True, False, True)
    End Sub

    Private Sub PrintPreview()
        ShowPrintPreview()
    End Sub

#End Region

#Region "Loading and closing"

    ''' <summary>The title that the window's message boxes start with.</summary>
    Private ReadOnly Property _Script() As String
        Get
            Return CStr(goPublic.Script.Title)
        End Get
    End Property

    ''' <summary>The activation that PrintingTestOK compares ReadActVal("") with (the standard activation).</summary>
    Private NotInheritable Class rbActivationStandard
        Public Const Name As String = "rbActivationStandard"
    End Class

    ''' <summary>
    ''' The window's events are bound by Handles clauses (and frmMain hands it the map messages), so there is
    ''' nothing to attach or detach here.
    ''' </summary>
    Private Sub AddHandlers()
    End Sub
    Private Sub RemoveHandlers()
    End Sub

    ''' <summary>The pages: the application group whose layer holds them, drawn with the map (first step of Load).</summary>
    Private Sub FormLoad_Preview(ByVal sender As Object, ByVal e As EventArgs)
        CreateAppGroup()
        myMap = ExportLayer
        myPageLayer = ExportPagesLayer
        m_PagesLayer = ExportPagesLayer
        _printingLayer = ExportPagesLayer
        m_lrMainGrid = ExportPagesLayer
        sketchDoc = ExportPagesLayer
    End Sub

    ''' <summary>The captions in the current language.</summary>
    Private Sub FormLoad_Content(ByVal sender As Object, ByVal e As EventArgs)
        LanguageRefresh()
    End Sub

    ''' <summary>The page geometry of the loaded settings.</summary>
    Private Sub FormLoad_Print(ByVal sender As Object, ByVal e As EventArgs)
        SetNewCfg()
        ApplyPageGeometry()
    End Sub

    ''' <summary>The pages list (empty at the start).</summary>
    Private Sub FormLoad_Layout(ByVal sender As Object, ByVal e As EventArgs)
        LoadLvPages(Nothing)
    End Sub

    ''' <summary>The loaded maps are listed by PopulateLoadedMaps in the Load handler; nothing more to show.</summary>
    Private Sub FormLoad_Overview(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    ''' <summary>A print script is opened by OpenPrintScript / the open button; nothing to load at the start.</summary>
    Private Sub FormLoad_Script(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    ''' <summary>The enabled states that follow the loaded check boxes and options.</summary>
    Private Sub UpdateControlStates()
        chkMapSharpenLevel_CheckedChanged(Nothing, EventArgs.Empty)
        chkReliefShadingIntensity_CheckedChanged(Nothing, EventArgs.Empty)
        chkMapOverlapEnabled_CheckedChanged(Nothing, EventArgs.Empty)
        chkTitlePageEnabled_CheckedChanged(Nothing, EventArgs.Empty)
        chkHeaderEnabled_CheckedChanged(Nothing, EventArgs.Empty)
        chkFooterEnabled_CheckedChanged(Nothing, EventArgs.Empty)
        rbSource_CheckedChanged(Nothing, EventArgs.Empty)
        chkLockMovePages_CheckedChanged(Nothing, EventArgs.Empty)
    End Sub

    ''' <summary>On closing, the pages' application group leaves the map.</summary>
    Private Sub frmAdvancedPrint_FormClosedPages(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        DisposeAppGroup()
    End Sub

#End Region

End Class
