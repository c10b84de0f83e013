Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Xml.XPath
Imports Crownwood.DotNetMagic.Menus
Imports DravaRex

''' <summary>
''' The program has one cPublic instance, goPublic (created in QuoModules.modPublic as PublicVars), and one
''' splash form. The files call it goPublic, except on the licence, activation and purchase lines, which still
''' reach it under the other names in the region below; many files also call cPublic members without naming the
''' instance. Each of those names is declared here once and returns the one instance, or hands the call on to it;
''' no second instance is made.
''' </summary>
Public Module modPublicAliases

    ''' <summary>The one cPublic instance of the program.</summary>
    Public ReadOnly Property goPublic() As cPublic
        Get
            ' Reads the modPublic field on every call and keeps no copy, so every name in this
            ' module follows PublicVars. While it is Nothing, goPublic is Nothing and each call
            ' handed on below throws a NullReferenceException; if it is replaced, all the names
            ' switch to the new instance at once. The Global prefix starts the lookup at the root
            ' namespace, so nothing called QuoModules that sits nearer to this module can take the
            ' name.
            Return Global.QuoModules.modPublic.PublicVars
        End Get
    End Property

    ''' <summary>The one splash form (QuoModules.modPublic.SplashForm).</summary>
    Public Property goSplash() As frmSplash
        Get
            ' goSplash and SplashForm below both read and write the same modPublic member, so a
            ' form set through one name is the form the other returns.
            Return Global.QuoModules.modPublic.SplashForm
        End Get
        Set(ByVal value As frmSplash)
            ' The value goes straight on to modPublic's SplashForm. Nothing here checks it, so
            ' Nothing is passed on as given.
            Global.QuoModules.modPublic.SplashForm = value
        End Set
    End Property

    ''' <summary>
    ''' This property has the same name as the modPublic member it wraps. Inside its own getter or
    ''' setter, an unqualified SplashForm would mean this property again and recurse until the stack
    ''' overflows, so both bodies name the target in full.
    ''' </summary>
    Public Property SplashForm() As frmSplash
        Get
            Return Global.QuoModules.modPublic.SplashForm
        End Get
        Set(ByVal value As frmSplash)
            ' The setter needs the full name for the same reason: assigning to the bare name here
            ' would call this setter again.
            Global.QuoModules.modPublic.SplashForm = value
        End Set
    End Property

    ''' <summary>Lang(id): the language value of that id (the type converters of TypeConverters.vb).</summary>
    Public Function Lang(ByVal ID As Integer) As String
        ' Calls goPublic's GetLanguageValue with the ID alone, so the optional text, find and
        ' replace arguments take the defaults declared on cPublic. MagnifierTypeList and
        ' MouseCursorList call Lang in their field initializers, so each new converter reads its
        ' labels through goPublic while it is being constructed, and goPublic must be set by then.
        Return goPublic.GetLanguageValue(ID)
    End Function

#Region "Other names of goPublic"
    ''' <summary>
    ''' Every name in this region returns goPublic instead of reading PublicVars itself. So all of
    ''' them give the same object that goPublic gives at the moment of the call, and Quo Is Pub is
    ''' True whenever goPublic is set.
    ''' </summary>
    Public ReadOnly Property Quo() As cPublic
        Get
            Return goPublic
        End Get
    End Property
    Public ReadOnly Property Pub() As cPublic
        Get
            Return goPublic
        End Get
    End Property
    Public ReadOnly Property oPublic() As cPublic
        Get
            Return goPublic
        End Get
    End Property
    Public ReadOnly Property Main() As cPublic
        Get
            Return goPublic
        End Get
    End Property
    Public ReadOnly Property G0() As cPublic
        Get
            Return goPublic
        End Get
    End Property
    Public ReadOnly Property Ap() As cPublic
        Get
            Return goPublic
        End Get
    End Property
    ''' <summary>
    ''' Returns the cPublic instance, typed cPublic, and not a form; the main form is reached as
    ''' goPublic.frmMain, declared in the partial cPublic further down.
    ''' </summary>
    Public ReadOnly Property _MyFrmMain() As cPublic
        Get
            Return goPublic
        End Get
    End Property
    ''' <summary>
    ''' GMap also returns cPublic; maps are looked up through FindMap and the Maps and LoadedMaps
    ''' properties of the next region.
    ''' </summary>
    Public ReadOnly Property GMap() As cPublic
        Get
            Return goPublic
        End Get
    End Property
    ''' <summary>
    ''' Like every name above, it takes no argument and returns goPublic, so adding another such
    ''' name needs only the same one-line getter.
    ''' </summary>
    Public ReadOnly Property QuoControllers() As cPublic
        Get
            Return goPublic
        End Get
    End Property
#End Region

#Region "cPublic members called without the instance"
    Public Property ActiveMapObject() As cMapObject
        Get
            ' Each property of this region reads and writes goPublic's member of the same name on
            ' every access, and nothing is stored in the module. A value set through the bare name
            ' is therefore the value goPublic shows, and the other way round.
            Return goPublic.ActiveMapObject
        End Get
        Set(ByVal value As cMapObject)
            goPublic.ActiveMapObject = value
        End Set
    End Property
    ''' <summary>
    ''' The getter returns the list goPublic returns, and the setter hands the caller's list to
    ''' goPublic's setter; the same holds for every ArrayList property below.
    ''' </summary>
    Public Property AppGroups() As ArrayList
        Get
            Return goPublic.AppGroups
        End Get
        Set(ByVal value As ArrayList)
            goPublic.AppGroups = value
        End Set
    End Property
    ''' <summary>
    ''' The folder functions (ApplicationDataFolder, ApplicationFolder, DocumentsFolder,
    ''' TemporaryFolder) take no argument and call goPublic anew each time, so nothing is cached
    ''' here.
    ''' </summary>
    Public Function ApplicationDataFolder() As String
        Return goPublic.ApplicationDataFolder()
    End Function
    Public Function ApplicationFolder() As String
        Return goPublic.ApplicationFolder()
    End Function
    Public Function ApplicationLocked() As Boolean
        Return goPublic.ApplicationLocked()
    End Function
    ''' <summary>
    ''' Base64ToImage and ByteArrayToImage return the image exactly as goPublic returns it; what a
    ''' malformed string or array leads to is decided in cPublic.
    ''' </summary>
    Public Function Base64ToImage(ByVal Base64String As String) As Image
        Return goPublic.Base64ToImage(Base64String)
    End Function
    Public Function ByteArrayToImage(ByVal baImage As Byte()) As Image
        Return goPublic.ByteArrayToImage(baImage)
    End Function
    Public Sub CalculateMapScreenCoordinates()
        goPublic.CalculateMapScreenCoordinates()
    End Sub
    ''' <summary>
    ''' MetersPerPixelX and MetersPerPixelY are ByRef here and are handed on as they stand. When
    ''' cPublic's parameters are ByRef too, the values it writes reach the caller's variables along
    ''' with the Double it returns.
    ''' </summary>
    Public Function CalculateMetersPerPixel(ByVal ZoomFactor As Double, ByVal CrdSysId As Integer, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal Xpix As Integer, ByVal Ypix As Integer, ByRef MetersPerPixelX As Double, ByRef MetersPerPixelY As Double) As Double
        Return goPublic.CalculateMetersPerPixel(ZoomFactor, CrdSysId, X1, Y1, X2, Y2, Xpix, Ypix, MetersPerPixelX, MetersPerPixelY)
    End Function
    Public Sub CenterMap(ByVal CrdSysId As Integer, ByVal Xc As Double, ByVal Yc As Double, ByVal DrawSelectionCross As Boolean)
        goPublic.CenterMap(CrdSysId, Xc, Yc, DrawSelectionCross)
    End Sub
    Public Sub ClearProfile()
        goPublic.ClearProfile()
    End Sub
    Public Sub ClearRealTimeGraphics()
        goPublic.ClearRealTimeGraphics()
    End Sub
    Public Sub ClearRealTimeProfile()
        goPublic.ClearRealTimeProfile()
    End Sub
    Public Function CloneMapObjects(ByVal MapObjects As ArrayList) As ArrayList
        Return goPublic.CloneMapObjects(MapObjects)
    End Function
    Public Function ColorFromAhsb(ByVal a As Integer, ByVal h As Double, ByVal s As Double, ByVal b As Double) As System.Drawing.Color
        Return goPublic.ColorFromAhsb(a, h, s, b)
    End Function
    Public Function ColorToGEScriptFormat(ByVal iColor As Color, ByVal iTransparency As Integer) As String
        Return goPublic.ColorToGEScriptFormat(iColor, iTransparency)
    End Function
    Public Property CommonFunctionsEnabled() As Boolean
        Get
            Return goPublic.CommonFunctionsEnabled
        End Get
        Set(ByVal value As Boolean)
            goPublic.CommonFunctionsEnabled = value
        End Set
    End Property
    Public Function ConvertDistanceToString(ByVal iMeters As Double, ByVal mOutputId As Integer) As String
        Return goPublic.ConvertDistanceToString(iMeters, mOutputId)
    End Function
    ''' <summary>
    ''' Verbose defaults to True here, and that value is always passed on. A caller that leaves it
    ''' out gets this module's default even if cPublic declares another; the same holds for every
    ''' Optional parameter in this region.
    ''' </summary>
    Public Function ConvertProjectObjectsToGpxFile(ByVal ProjectObjects As ArrayList, ByVal GpxFile As String, ByVal ShowGUI As Boolean, Optional ByVal Verbose As Boolean = True) As Boolean
        Return goPublic.ConvertProjectObjectsToGpxFile(ProjectObjects, GpxFile, ShowGUI, Verbose)
    End Function
    Public Function ConvertTimeToDisplay(ByVal iSeconds As Double) As String
        Return goPublic.ConvertTimeToDisplay(iSeconds)
    End Function
    ''' <summary>
    ''' DefaultValue defaults to False here and is sent on in the same way, so ConvertToBoolean(s)
    ''' always passes False as the fallback.
    ''' </summary>
    Public Function ConvertToBoolean(ByVal Value As String, Optional ByVal DefaultValue As Boolean = False) As Boolean
        Return goPublic.ConvertToBoolean(Value, DefaultValue)
    End Function
    ''' <summary>
    ''' CustomDmtResolutionMeters defaults to -1 and ApplyGradeConsideredAsLevel to True, and both
    ''' are always sent. MinAltitude and MaxAltitude go on by reference, so cPublic can hand its
    ''' values for them back to the caller.
    ''' </summary>
    Public Function CreateAnalysisPoints(ByVal Points As ArrayList, ByVal UseDmtResolution As Boolean, ByVal ShowGUI As Boolean, ByRef MinAltitude As Double, ByRef MaxAltitude As Double, Optional ByVal CustomDmtResolutionMeters As Double = -1, Optional ByVal ApplyGradeConsideredAsLevel As Boolean = True) As ArrayList
        Return goPublic.CreateAnalysisPoints(Points, UseDmtResolution, ShowGUI, MinAltitude, MaxAltitude, CustomDmtResolutionMeters, ApplyGradeConsideredAsLevel)
    End Function
    Public Sub CreateMapObjectsRightClickMenu(ProjectObjects As ArrayList, FromMap As Boolean, sender As Object, e As MouseEventArgs)
        goPublic.CreateMapObjectsRightClickMenu(ProjectObjects, FromMap, sender, e)
    End Sub
    ''' <summary>
    ''' Each use makes a new call to goPublic, and nothing here remembers earlier ids, so whether an
    ''' id is unique depends on cPublic alone.
    ''' </summary>
    Public Function CreateUniqueId() As String
        Return goPublic.CreateUniqueId()
    End Function
    Public Property CSpeed() As cPublic.sMetricConversion()
        Get
            Return goPublic.CSpeed
        End Get
        Set(ByVal value As cPublic.sMetricConversion())
            goPublic.CSpeed = value
        End Set
    End Property
    Public Property CustomZoom() As Boolean
        Get
            Return goPublic.CustomZoom
        End Get
        Set(ByVal value As Boolean)
            goPublic.CustomZoom = value
        End Set
    End Property
    Public Property DebugMode() As Boolean
        Get
            Return goPublic.DebugMode
        End Get
        Set(ByVal value As Boolean)
            goPublic.DebugMode = value
        End Set
    End Property
    Public Property DecimalSeparator() As String
        Get
            Return goPublic.DecimalSeparator
        End Get
        Set(ByVal value As String)
            goPublic.DecimalSeparator = value
        End Set
    End Property
    Public Property DefaultEmptyValue() As Integer
        Get
            Return goPublic.DefaultEmptyValue
        End Get
        Set(ByVal value As Integer)
            goPublic.DefaultEmptyValue = value
        End Set
    End Property
    Public Property DetectableMapObjects() As ArrayList
        Get
            Return goPublic.DetectableMapObjects
        End Get
        Set(ByVal value As ArrayList)
            goPublic.DetectableMapObjects = value
        End Set
    End Property
    Public Sub DisplayActiveProfile()
        goPublic.DisplayActiveProfile()
    End Sub
    ''' <summary>
    ''' bRedrawScreen defaults to False here, so DisplayChanged(x) passes False on.
    ''' </summary>
    Public Sub DisplayChanged(DisplayType As Integer, Optional bRedrawScreen As Boolean = False)
        goPublic.DisplayChanged(DisplayType, bRedrawScreen)
    End Sub
    ''' <summary>
    ''' isX and isY are ByRef and handed on, as in CalculateMetersPerPixel, so the values cPublic
    ''' writes reach the caller's variables.
    ''' </summary>
    Public Function DistanceFromPointToLine(ByVal pX As Double, ByVal pY As Double, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByRef isX As Double, ByRef isY As Double) As Double
        Return goPublic.DistanceFromPointToLine(pX, pY, X1, Y1, X2, Y2, isX, isY)
    End Function
    Public Function DocumentsFolder() As String
        Return goPublic.DocumentsFolder()
    End Function
    Public Property DragMapActive() As Boolean
        Get
            Return goPublic.DragMapActive
        End Get
        Set(ByVal value As Boolean)
            goPublic.DragMapActive = value
        End Set
    End Property
    Public Sub DrawBrightness(ByVal g As Graphics, ByVal BrightValue As Integer, ByVal Xpix As Single, ByVal Ypix As Single)
        goPublic.DrawBrightness(g, BrightValue, Xpix, Ypix)
    End Sub
    Public Sub DrawCross(ByVal CrdSysId As Integer, ByVal Xc As Double, ByVal Yc As Double)
        goPublic.DrawCross(CrdSysId, Xc, Yc)
    End Sub
    Public Sub DrawCustomZoom(ByVal MouseAction As Integer, ByVal sX As Integer, ByVal sY As Integer, ByVal eX As Integer, ByVal eY As Integer)
        goPublic.DrawCustomZoom(MouseAction, sX, sY, eX, eY)
    End Sub
    Public Property DrawingActive() As Boolean
        Get
            Return goPublic.DrawingActive
        End Get
        Set(ByVal value As Boolean)
            goPublic.DrawingActive = value
        End Set
    End Property
    Public Sub DrawOSGrid(ByVal ZoomFactor As Double, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, Xpix As Integer, Ypix As Integer, g As Graphics)
        goPublic.DrawOSGrid(ZoomFactor, X1, Y1, X2, Y2, Xpix, Ypix, g)
    End Sub
    Public Sub DrawOSiGrid(ByVal ZoomFactor As Double, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal Xpix As Integer, ByVal Ypix As Integer, ByVal g As System.Drawing.Graphics)
        goPublic.DrawOSiGrid(ZoomFactor, X1, Y1, X2, Y2, Xpix, Ypix, g)
    End Sub
    Public Sub DrawRuler(ByVal ZoomFactor As Double, ByVal CrdSysId As Integer, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal Xpix As Integer, ByVal Ypix As Integer, ByVal g As Graphics)
        goPublic.DrawRuler(ZoomFactor, CrdSysId, X1, Y1, X2, Y2, Xpix, Ypix, g)
    End Sub
    Public Sub DrawShadedRelief(ByVal ZoomFactor As Double, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal Xpix As Integer, ByVal Ypix As Integer, ByVal g As System.Drawing.Graphics, ByVal ShadingIntensity As Double)
        goPublic.DrawShadedRelief(ZoomFactor, X1, Y1, X2, Y2, Xpix, Ypix, g, ShadingIntensity)
    End Sub
    Public Property Edit() As cEdit
        Get
            Return goPublic.Edit
        End Get
        Set(ByVal value As cEdit)
            goPublic.Edit = value
        End Set
    End Property
    Public Sub EditPointsDateTime(ByVal Name As String, ByVal Points As ArrayList)
        goPublic.EditPointsDateTime(Name, Points)
    End Sub
    Public Function ExecuteGoogleMapsScripts(ByVal Script As ArrayList) As Boolean
        Return goPublic.ExecuteGoogleMapsScripts(Script)
    End Function
    Public Sub ExportToFile(ByVal ProjectObjects As ArrayList)
        goPublic.ExportToFile(ProjectObjects)
    End Sub
    Public Sub ExportToGps(ByVal ProjectObjects As ArrayList)
        goPublic.ExportToGps(ProjectObjects)
    End Sub
    Public Sub ExportToMobile(ByVal ProjectObjects As System.Collections.ArrayList)
        goPublic.ExportToMobile(ProjectObjects)
    End Sub
    Public Function FileToProject(Path As String, Build As Integer) As ArrayList
        Return goPublic.FileToProject(Path, Build)
    End Function
    Public Function FindMap(ByVal mKey As String) As cMap
        Return goPublic.FindMap(mKey)
    End Function
    ''' <summary>
    ''' FindMenuCommand has two overloads that differ only in the first argument: a
    ''' MenuCommandCollection selects this one, and a single MenuCommand selects the next. Both
    ''' search by the Description, the kind of string the MenuConst constants hold.
    ''' </summary>
    Public Function FindMenuCommand(ByVal Commands As MenuCommandCollection, ByVal Description As String) As MenuCommand
        Return goPublic.FindMenuCommand(Commands, Description)
    End Function
    Public Function FindMenuCommand(ByVal ParentMenu As Crownwood.DotNetMagic.Menus.MenuCommand, ByVal Description As String) As Crownwood.DotNetMagic.Menus.MenuCommand
        Return goPublic.FindMenuCommand(ParentMenu, Description)
    End Function
    Public Property FontBold() As Font
        Get
            Return goPublic.FontBold
        End Get
        Set(ByVal value As Font)
            goPublic.FontBold = value
        End Set
    End Property
    Public Property FontRegular() As Font
        Get
            Return goPublic.FontRegular
        End Get
        Set(ByVal value As Font)
            goPublic.FontRegular = value
        End Set
    End Property
    Public Function FontStyleToInteger(ByVal Value As FontStyle) As Integer
        Return goPublic.FontStyleToInteger(Value)
    End Function
    Public Function GetCoordSysName(ByVal Key As String) As String
        Return goPublic.GetCoordSysName(Key)
    End Function
    ''' <summary>
    ''' The two ByRef strings are handed on as they stand, so the values cPublic writes to NameX and
    ''' NameY reach the caller; the overload above passes only the Key.
    ''' </summary>
    Public Function GetCoordSysName(ByVal Key As String, ByRef NameX As String, ByRef NameY As String) As String
        Return goPublic.GetCoordSysName(Key, NameX, NameY)
    End Function
    Public Function GetCoordSysUse(ByVal CrdSysId As Integer, ByVal UseForType As String) As Boolean
        Return goPublic.GetCoordSysUse(CrdSysId, UseForType)
    End Function
    Public Function GetCustomZoomFactor(ByVal CoordSysId As Integer, ByVal CurrFactor As Double) As Double
        Return goPublic.GetCustomZoomFactor(CoordSysId, CurrFactor)
    End Function
    Public Function GetEmbeddedResource(ByVal resName As String) As Stream
        Return goPublic.GetEmbeddedResource(resName)
    End Function
    Public Function GetEmbeddedResourceBytes(ByVal resName As String) As Byte()
        Return goPublic.GetEmbeddedResourceBytes(resName)
    End Function
    ''' <summary>
    ''' An Integer first argument selects this overload and a String selects the next:
    ''' GetLanguageValue(140) comes here, and GetLanguageValue("btnOk") goes to the ControlName
    ''' form. Lang above calls goPublic.GetLanguageValue directly and does not pass through these
    ''' wrappers.
    ''' </summary>
    Public Function GetLanguageValue(ByVal ID As Integer, Optional ByVal Text1 As String = "", Optional ByVal Text2 As String = "", Optional ByVal Text3 As String = "", Optional ByVal Text4 As String = "", Optional ByVal Text5 As String = "", Optional ByVal FindText As String = "", Optional ByVal ReplaceText As String = "") As String
        Return goPublic.GetLanguageValue(ID, Text1, Text2, Text3, Text4, Text5, FindText, ReplaceText)
    End Function
    Public Function GetLanguageValue(ByVal ControlName As String, Optional ByVal Text1 As String = "", Optional ByVal Text2 As String = "", Optional ByVal Text3 As String = "", Optional ByVal Text4 As String = "", Optional ByVal Text5 As String = "", Optional ByVal FindText As String = "", Optional ByVal ReplaceText As String = "") As String
        Return goPublic.GetLanguageValue(ControlName, Text1, Text2, Text3, Text4, Text5, FindText, ReplaceText)
    End Function
    Public Function GetMainForm() As System.Windows.Forms.Form
        Return goPublic.GetMainForm()
    End Function
    Public Sub GetSummary(ByVal WB As WebBrowser, ByVal Name As String, ByVal ResultPoints As ArrayList, ByVal ShowGUI As Boolean)
        goPublic.GetSummary(WB, Name, ResultPoints, ShowGUI)
    End Sub
    Public Function GetZoomStep(ByVal CrdSysId As Integer, ByVal CurrentZoomFactor As Double) As Double
        Return goPublic.GetZoomStep(CrdSysId, CurrentZoomFactor)
    End Function
    Public Property Groups() As ArrayList
        Get
            Return goPublic.Groups
        End Get
        Set(ByVal value As ArrayList)
            goPublic.Groups = value
        End Set
    End Property
    ''' <summary>
    ''' ImageEditor.PrepareImageBuffer writes ImageBytes and ImagePropertyTag by their bare names,
    ''' which resolve to these two properties and so set goPublic's members. It sets both to Nothing
    ''' first, so an image without a Tag leaves ImagePropertyTag at Nothing.
    ''' </summary>
    Public Property ImageBytes() As Byte()
        Get
            Return goPublic.ImageBytes
        End Get
        Set(ByVal value As Byte())
            goPublic.ImageBytes = value
        End Set
    End Property
    Public Property ImagePropertyTag() As String
        Get
            Return goPublic.ImagePropertyTag
        End Get
        Set(ByVal value As String)
            goPublic.ImagePropertyTag = value
        End Set
    End Property
    Public Property Img() As cPublic.sImages
        Get
            Return goPublic.Img
        End Get
        Set(ByVal value As cPublic.sImages)
            goPublic.Img = value
        End Set
    End Property
    Public Function IntegerToFontStyle(ByVal Value As Integer) As FontStyle
        Return goPublic.IntegerToFontStyle(Value)
    End Function
    Public Function IsPrinterValid(ByVal PrinterName As String) As Boolean
        Return goPublic.IsPrinterValid(PrinterName)
    End Function
    Public Function LangIdToPropertyString(ByVal Value As String) As String
        Return goPublic.LangIdToPropertyString(Value)
    End Function
    Public Property LoadedMaps() As ArrayList
        Get
            Return goPublic.LoadedMaps
        End Get
        Set(ByVal value As ArrayList)
            goPublic.LoadedMaps = value
        End Set
    End Property
    ''' <summary>
    ''' LoadMap and UnloadMap return the Integer cPublic gives back, without reading it here.
    ''' </summary>
    Public Function LoadMap(ByVal mKey As String, ByVal RecreateDisplayCrdSysMenu As Boolean, ByVal RedrawScr As Boolean, ByVal OverrideAutoSortLoadedMaps As Boolean, ByVal OverrideAutoSetZoomLevelOnMapLoad As Boolean) As Integer
        Return goPublic.LoadMap(mKey, RecreateDisplayCrdSysMenu, RedrawScr, OverrideAutoSortLoadedMaps, OverrideAutoSetZoomLevelOnMapLoad)
    End Function
    ''' <summary>
    ''' ExtraDescription and Verbose take the defaults declared here when left out and are then
    ''' passed on to cPublic as given.
    ''' </summary>
    Public Sub LogError(ByVal ApplicationName As String, ByVal ApplicationBuild As String, ByVal ClassName As String, ByVal ProcedureName As String, ByVal ErrorNumber As String, ByVal ErrorMessage As String, Optional ByVal ExtraDescription As String = "", Optional ByVal Verbose As Boolean = False)
        goPublic.LogError(ApplicationName, ApplicationBuild, ClassName, ProcedureName, ErrorNumber, ErrorMessage, ExtraDescription, Verbose)
    End Sub
    Public Property MapObjectProperties() As Byte()
        Get
            Return goPublic.MapObjectProperties
        End Get
        Set(ByVal value As Byte())
            goPublic.MapObjectProperties = value
        End Set
    End Property
    Public Property MapObjectsOnMouse() As ArrayList
        Get
            Return goPublic.MapObjectsOnMouse
        End Get
        Set(ByVal value As ArrayList)
            goPublic.MapObjectsOnMouse = value
        End Set
    End Property
    Public Property MapObjectTools() As cMapObjectTools
        Get
            Return goPublic.MapObjectTools
        End Get
        Set(ByVal value As cMapObjectTools)
            goPublic.MapObjectTools = value
        End Set
    End Property
    Public Property Maps() As ArrayList
        Get
            Return goPublic.Maps
        End Get
        Set(ByVal value As ArrayList)
            goPublic.Maps = value
        End Set
    End Property
    Public Property MapScreen() As cMapScreen
        Get
            Return goPublic.MapScreen
        End Get
        Set(ByVal value As cMapScreen)
            goPublic.MapScreen = value
        End Set
    End Property
    ''' <summary>
    ''' pX and pY are ByRef Singles handed on unchanged, so cPublic's pixel results reach the
    ''' caller's variables when its own parameters are ByRef.
    ''' </summary>
    Public Sub MapScreenXYToPix(ByVal lX As Double, ByVal lY As Double, ByRef pX As Single, ByRef pY As Single)
        goPublic.MapScreenXYToPix(lX, lY, pX, pY)
    End Sub
    Public Property MapToolTipText() As String
        Get
            Return goPublic.MapToolTipText
        End Get
        Set(ByVal value As String)
            goPublic.MapToolTipText = value
        End Set
    End Property
    Public Property MenuProjectObjects() As ArrayList
        Get
            Return goPublic.MenuProjectObjects
        End Get
        Set(ByVal value As ArrayList)
            goPublic.MenuProjectObjects = value
        End Set
    End Property
    Public Property Metrics() As cPublic.sMetricConversion()
        Get
            Return goPublic.Metrics
        End Get
        Set(ByVal value As cPublic.sMetricConversion())
            goPublic.Metrics = value
        End Set
    End Property
    Public Property MouseInfo() As MouseInfo
        Get
            Return goPublic.MouseInfo
        End Get
        Set(ByVal value As MouseInfo)
            goPublic.MouseInfo = value
        End Set
    End Property
    Public Property MoveActionMapObjects() As ArrayList
        Get
            Return goPublic.MoveActionMapObjects
        End Get
        Set(ByVal value As ArrayList)
            goPublic.MoveActionMapObjects = value
        End Set
    End Property
    Public Property MovingMapObjects() As Boolean
        Get
            Return goPublic.MovingMapObjects
        End Get
        Set(ByVal value As Boolean)
            goPublic.MovingMapObjects = value
        End Set
    End Property
    Public Property PickColorFromMap() As Boolean
        Get
            Return goPublic.PickColorFromMap
        End Get
        Set(ByVal value As Boolean)
            goPublic.PickColorFromMap = value
        End Set
    End Property
    Public Sub PrepareAdvancedPrint()
        goPublic.PrepareAdvancedPrint()
    End Sub
    Public Sub PrepareExport()
        goPublic.PrepareExport()
    End Sub
    Public Sub PrepareFixedSizeFormAutoScroll(f As System.Windows.Forms.Form)
        goPublic.PrepareFixedSizeFormAutoScroll(f)
    End Sub
    Public Function PrepareFolder(ByVal Value As String) As String
        Return goPublic.PrepareFolder(Value)
    End Function
    Public Function PrepareHtmlEmptyValue(ByVal iValue As String) As String
        Return goPublic.PrepareHtmlEmptyValue(iValue)
    End Function
    Public Sub PrepareImport()
        goPublic.PrepareImport()
    End Sub
    Public Sub PrepareNew(ByVal boolRedrawScreen As Boolean, ByVal boolClearHistory As Boolean)
        goPublic.PrepareNew(boolRedrawScreen, boolClearHistory)
    End Sub
    Public Sub PrepareOpen(ByVal AddToExistingProject As Boolean)
        goPublic.PrepareOpen(AddToExistingProject)
    End Sub
    Public Sub PreparePrint(ByVal ProjectObjects As System.Collections.ArrayList)
        goPublic.PreparePrint(ProjectObjects)
    End Sub
    Public Sub PrepareSave(SaveType As Integer)
        goPublic.PrepareSave(SaveType)
    End Sub
    Public Sub PrintViewArea()
        goPublic.PrintViewArea()
    End Sub
    Public Property Progress() As ProgressBar
        Get
            Return goPublic.Progress
        End Get
        Set(ByVal value As ProgressBar)
            goPublic.Progress = value
        End Set
    End Property
    Public Property ProjectDefault() As Boolean
        Get
            Return goPublic.ProjectDefault
        End Get
        Set(ByVal value As Boolean)
            goPublic.ProjectDefault = value
        End Set
    End Property
    Public Property ProjectSaved() As Boolean
        Get
            Return goPublic.ProjectSaved
        End Get
        Set(ByVal value As Boolean)
            goPublic.ProjectSaved = value
        End Set
    End Property
    Public Sub ProjectToFile(Path As String, ProjectArray As ArrayList)
        goPublic.ProjectToFile(Path, ProjectArray)
    End Sub
    Public Function PropertyStringToLangId(ByVal Value As String) As String
        Return goPublic.PropertyStringToLangId(Value)
    End Function
    Public Function ReadActVal(Key As String) As String
        Return goPublic.ReadActVal(Key)
    End Function
    Public Function ReadBooleanValueFromXml(ByVal xmlNav As XPathNavigator, ByVal xPath As String, ByVal DefaultValue As Boolean) As Boolean
        Return goPublic.ReadBooleanValueFromXml(xmlNav, xPath, DefaultValue)
    End Function
    ''' <summary>
    ''' b is ByRef, so cPublic may assign a new array to it. The caller's variable then holds that
    ''' new array, not only changed bytes in the array it passed in.
    ''' </summary>
    Public Sub ReadBytes(ByVal BinReader As BinaryReader, ByRef b As Byte())
        goPublic.ReadBytes(BinReader, b)
    End Sub
    Public Function ReadDoubleValueFromXml(ByVal xmlNav As XPathNavigator, ByVal xPath As String, ByVal DefaultValue As Double) As Double
        Return goPublic.ReadDoubleValueFromXml(xmlNav, xPath, DefaultValue)
    End Function
    ''' <summary>
    ''' Img is ByRef in the same way, so the image cPublic reads comes back in the caller's
    ''' variable; Build is passed on unchanged.
    ''' </summary>
    Public Sub ReadImageName(ByVal BinReader As BinaryReader, ByVal Build As Integer, ByRef Img As Image)
        goPublic.ReadImageName(BinReader, Build, Img)
    End Sub
    Public Function ReadSubVal(Key As String) As cSubscription
        Return goPublic.ReadSubVal(Key)
    End Function
    Public Function ReadValueFromXml(ByVal xmlNav As XPathNavigator, ByVal xPath As String) As String
        Return goPublic.ReadValueFromXml(xmlNav, xPath)
    End Function
    Public Property RedirectDataFolder() As String
        Get
            Return goPublic.RedirectDataFolder
        End Get
        Set(ByVal value As String)
            goPublic.RedirectDataFolder = value
        End Set
    End Property
    Public Property RedirectEnabled() As Boolean
        Get
            Return goPublic.RedirectEnabled
        End Get
        Set(ByVal value As Boolean)
            goPublic.RedirectEnabled = value
        End Set
    End Property
    Public Property RedirectMapsFolder() As String
        Get
            Return goPublic.RedirectMapsFolder
        End Get
        Set(ByVal value As String)
            goPublic.RedirectMapsFolder = value
        End Set
    End Property
    Public Property RedirectPluginsFolder() As String
        Get
            Return goPublic.RedirectPluginsFolder
        End Get
        Set(ByVal value As String)
            goPublic.RedirectPluginsFolder = value
        End Set
    End Property
    Public Property RedirectTempDownloadFolder() As String
        Get
            Return goPublic.RedirectTempDownloadFolder
        End Get
        Set(ByVal value As String)
            goPublic.RedirectTempDownloadFolder = value
        End Set
    End Property
    ''' <summary>
    ''' There are two RedrawProfile overloads: a leading Integer selects this form, e.g.
    ''' RedrawProfile(2, True), while RedrawProfile(True) takes the one below.
    ''' </summary>
    Public Sub RedrawProfile(ByVal ProfileIndex As Integer, ByVal RecreatePoints As Boolean)
        goPublic.RedrawProfile(ProfileIndex, RecreatePoints)
    End Sub
    Public Sub RedrawProfile(ByVal RecreatePoints As Boolean)
        goPublic.RedrawProfile(RecreatePoints)
    End Sub
    ''' <summary>
    ''' All five flags are required and have no defaults, so each caller states every one of them.
    ''' </summary>
    Public Function RedrawScreen(ByVal bDrawMaps As Boolean, ByVal bDrawLayers1 As Boolean, ByVal bDrawLayers2 As Boolean, ByVal bDrawPlugins As Boolean, ByVal bShowGUI As Boolean) As Boolean
        Return goPublic.RedrawScreen(bDrawMaps, bDrawLayers1, bDrawLayers2, bDrawPlugins, bShowGUI)
    End Function
    Public Sub RefreshWindows()
        goPublic.RefreshWindows()
    End Sub
    Public Sub RemoveFromProfile(ByVal MapObject As cMapObject, ByVal Verbose As Boolean)
        goPublic.RemoveFromProfile(MapObject, Verbose)
    End Sub
    Public Sub RunScriptFile(ByVal Path As String)
        goPublic.RunScriptFile(Path)
    End Sub
    ''' <summary>
    ''' Script is typed Object here. Inside cMxRasterMap, a class member of the same name declared
    ''' at the end of this file hides it.
    ''' </summary>
    Public Property Script() As Object
        Get
            Return goPublic.Script
        End Get
        Set(ByVal value As Object)
            goPublic.Script = value
        End Set
    End Property
    Public Property SelectionProject() As ArrayList
        Get
            Return goPublic.SelectionProject
        End Get
        Set(ByVal value As ArrayList)
            goPublic.SelectionProject = value
        End Set
    End Property
    ''' <summary>
    ''' Reset defaults to False, so SetInfoText(t) passes False on.
    ''' </summary>
    Public Sub SetInfoText(ByVal Text As String, Optional Reset As Boolean = False)
        goPublic.SetInfoText(Text, Reset)
    End Sub
    Public Sub SetMapTooltip(Value As String)
        goPublic.SetMapTooltip(Value)
    End Sub
    Public Sub SetMouseCursor(MouseCursor As Cursor)
        goPublic.SetMouseCursor(MouseCursor)
    End Sub
    Public Sub SetMouseInfo(ByVal MouseXpix As Integer, ByVal MouseYpix As Integer, ByVal MouseDown As Boolean, ByVal g As Graphics)
        goPublic.SetMouseInfo(MouseXpix, MouseYpix, MouseDown, g)
    End Sub
    ''' <summary>
    ''' SetProgressBar(5) has one argument, and Maximum has no default, so it can only match the
    ''' single-Value overload below. SetProgressBar(0, 10) matches this one and sends Value 0 and
    ''' Reset False.
    ''' </summary>
    Public Sub SetProgressBar(Minimum As Integer, Maximum As Integer, Optional Value As Integer = 0, Optional Reset As Boolean = False)
        goPublic.SetProgressBar(Minimum, Maximum, Value, Reset)
    End Sub
    Public Sub SetProgressBar(Value As Integer)
        goPublic.SetProgressBar(Value)
    End Sub
    Public Property SetSmoothPanEnabled() As Boolean
        Get
            Return goPublic.SetSmoothPanEnabled
        End Get
        Set(ByVal value As Boolean)
            goPublic.SetSmoothPanEnabled = value
        End Set
    End Property
    Public Property Settings() As cSettings
        Get
            Return goPublic.Settings
        End Get
        Set(ByVal value As cSettings)
            goPublic.Settings = value
        End Set
    End Property
    ''' <summary>
    ''' The Task from goPublic is returned as it is. This wrapper neither awaits it nor waits on it,
    ''' so the caller decides whether to wait.
    ''' </summary>
    Public Function ShowInGoogleEarth(Script As ArrayList) As Task
        Return goPublic.ShowInGoogleEarth(Script)
    End Function
    Public Sub SortProject(ByVal ProjectObjects As ArrayList, ByVal SortChildren As Boolean)
        goPublic.SortProject(ProjectObjects, SortChildren)
    End Sub
    Public Function StringValueDecrypt(ByVal Value As String) As String
        Return goPublic.StringValueDecrypt(Value)
    End Function
    Public Function StringValueEncrypt(ByVal Value As String) As String
        Return goPublic.StringValueEncrypt(Value)
    End Function
    Public Property SuppressAfterCheckEvent() As Boolean
        Get
            Return goPublic.SuppressAfterCheckEvent
        End Get
        Set(ByVal value As Boolean)
            goPublic.SuppressAfterCheckEvent = value
        End Set
    End Property
    Public Property SuppressGoogleMapsDrawCross() As Boolean
        Get
            Return goPublic.SuppressGoogleMapsDrawCross
        End Get
        Set(ByVal value As Boolean)
            goPublic.SuppressGoogleMapsDrawCross = value
        End Set
    End Property
    Public Function TemporaryFolder() As String
        Return goPublic.TemporaryFolder()
    End Function
    Public Function UnloadMap(ByVal mKey As String, ByVal RecreateDisplayCrdSysMenu As Boolean, ByVal RedrawScr As Boolean) As Integer
        Return goPublic.UnloadMap(mKey, RecreateDisplayCrdSysMenu, RedrawScr)
    End Function
    Public Sub UpdateActiveContent(ByVal PointIndex As Integer)
        goPublic.UpdateActiveContent(PointIndex)
    End Sub
    Public Property UserMaps() As ArrayList
        Get
            Return goPublic.UserMaps
        End Get
        Set(ByVal value As ArrayList)
            goPublic.UserMaps = value
        End Set
    End Property
    ''' <summary>
    ''' Four of the six parameters (CrdSysId, iX, iY, ErrMsg) are ByRef and are handed on as such,
    ''' so the values cPublic writes to them reach the caller along with the Boolean.
    ''' </summary>
    Public Function ValidateCoordinates(ByRef CrdSysId As Integer, ByRef iX As String, ByRef iY As String, ByVal LonText As String, ByVal LatText As String, ByRef ErrMsg As String) As Boolean
        Return goPublic.ValidateCoordinates(CrdSysId, iX, iY, LonText, LatText, ErrMsg)
    End Function
    Public Property WorldConverter() As cWorldConversion
        Get
            Return goPublic.WorldConverter
        End Get
        Set(ByVal value As cWorldConversion)
            goPublic.WorldConverter = value
        End Set
    End Property
    ''' <summary>
    ''' WriteBytes and WriteImageName are the write side of ReadBytes and ReadImageName. Like those,
    ''' they add nothing to the stream themselves, so the bytes and their order are entirely
    ''' cPublic's.
    ''' </summary>
    Public Sub WriteBytes(ByVal BinWriter As BinaryWriter, ByVal bytes As Byte())
        goPublic.WriteBytes(BinWriter, bytes)
    End Sub
    Public Sub WriteDebugLog(ByVal Value As String)
        goPublic.WriteDebugLog(Value)
    End Sub
    Public Sub WriteImageName(ByVal BinWriter As BinaryWriter, ByVal Img As Image)
        goPublic.WriteImageName(BinWriter, Img)
    End Sub
    ''' <summary>
    ''' Like every wrapper here, Zip holds no state. Removing a name from this region only breaks
    ''' the callers that use that name bare.
    ''' </summary>
    Public Property Zip() As cZip
        Get
            Return goPublic.Zip
        End Get
        Set(ByVal value As cZip)
            goPublic.Zip = value
        End Set
    End Property
#End Region

End Module

' Qualified name of goPublic: Zennoza.Globals.App.
Public NotInheritable Class Globals
    ''' <summary>
    ''' Shared and read-only, it returns goPublic, so Globals.App Is goPublic holds, and it is
    ''' Nothing whenever PublicVars is.
    ''' </summary>
    Public Shared ReadOnly Property App() As cPublic
        Get
            Return goPublic
        End Get
    End Property
End Class

' Callers reach the main form as goPublic.frmMain.
Partial Public Class cPublic
    ''' <summary>
    ''' My.Forms.frmMain is the project's default instance of frmMain. Reading it creates the form
    ''' when none exists or the last one was disposed, so this property can return a new main form
    ''' rather than Nothing.
    ''' </summary>
    Public ReadOnly Property frmMain() As frmMain
        Get
            Return My.Forms.frmMain
        End Get
    End Property
End Class

' goPublic.Security (cSecurity) called without the instance; a module member would hide the System.Security
' namespace from the files that name it, so each class that needs it gets its own.
Partial Public Class frmTransferMapsProgress
    ''' <summary>
    ''' Private Shared, so only code inside frmTransferMapsProgress can use it, shared members
    ''' included; each read goes to goPublic.Security.
    ''' </summary>
    Private Shared ReadOnly Property Security() As cSecurity
        Get
            Return goPublic.Security
        End Get
    End Property
End Class

Partial Public Class frmMobileExportProgress
    ''' <summary>
    ''' Same body as the member in frmTransferMapsProgress. The two must stay alike, since both
    ''' forms reach cSecurity through the bare name.
    ''' </summary>
    Private Shared ReadOnly Property Security() As cSecurity
        Get
            Return goPublic.Security
        End Get
    End Property
End Class

' In cMxRasterMap `Script` is goPublic (its tile licence checks call cPublic members through it); elsewhere the
' module's Script is the script object.

Partial Public Class cMxRasterMap
    ''' <summary>
    ''' Typed cPublic where the module's Script is Object, so calls through Script in cMxRasterMap
    ''' bind to cPublic's members. A member of the class is found before a member of a module, which
    ''' is why this one wins inside the class.
    ''' </summary>
    Private Shared ReadOnly Property Script() As cPublic
        Get
            Return goPublic
        End Get
    End Property
End Class
