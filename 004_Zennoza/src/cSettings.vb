' Keeps the program's options as public fields and moves them between memory, an XML file in the
' application data folder and, for a few of them, the current user's registry. Load reads each
' element under the root "general" and falls back to a default per missing key, while LoadDefault
' sets every field at once when the file is missing or unreadable. Save writes the same element
' names back, so a key renamed in only one of Load and Save is lost on the next start.
' PrepareFolders expects the folder fields to be filled first, and the form methods store window
' bounds and extra per-form data in their own files.
Imports System.IO
Imports System.Text
Imports System.Xml

''' <summary>
''' Every option is a plain public field that callers read and assign directly; nothing checks a
''' value on assignment, so the clamps in Load only apply to values that come from the settings
''' file, and a field set out of range stays out of range until the next Save and Load round trip.
''' </summary>
Public Class cSettings

    ''' <summary>
    ''' Name/value pair marked Serializable so BinaryFormatter can write it, and because it sits in
    ''' this assembly SettingsExBinder admits it when per-form data is read back.
    ''' </summary>
    <Serializable()> Public Structure sSetting
        Public Name As String
        Public Value As String
    End Structure

    Public CountryCode As String
    Public Language As String

    Public FormTransparencyEnabled As Boolean
    ''' <summary>
    ''' Double written by Save with the culture's decimal separator replaced by "." so that Val,
    ''' which only accepts ".", reads it back; the default is 0.5.
    ''' </summary>
    Public FormTransparencyValue As Double

    Public Quo1xMapsFolder As String
    Public UseQuo1xMaps As Boolean

    Public MapsFolder As String
    ''' <summary>
    ''' Clamped to 10..800 when read from the file, so "5" becomes 10 and "1000" becomes 800; a
    ''' missing key gives 50.
    ''' </summary>
    Public MapBuffer As Integer
    Public MapInterpolation As Integer

    Public MiniMapDynamic As Boolean
    Public MiniMapStretch As Boolean

    Public Layers1Smoothing As Integer
    Public Layers2Smoothing As Integer
    Public DrawingSmoothing As Integer
    Public RealTimeSmoothing As Integer
    Public PluginsSmoothing As Integer

    Public DisplayAltitudeId As Integer
    Public DisplayDistanceId As Integer
    Public DisplaySpeedId As Integer
    Public DisplayAreaValueId As Integer

    Public MouseMoveSensitivityPix As Single

    Public MapObjectMarkPixels As Single
    ''' <summary>
    ''' Both mark colours are stored as the signed integer from Color.ToArgb and rebuilt with
    ''' Color.FromArgb(Integer), which keeps the alpha channel as well as red, green and blue.
    ''' </summary>
    Public MapObjectNormalMarkColor As Color
    Public MapObjectDetectedMarkColor As Color

    ''' <summary>
    ''' Stored as plain text; the default is "F7".
    ''' </summary>
    Public MiniMapKey As String

    Public ShowProjectInfo As Boolean
    Public ProjectHistoryEnabled As Boolean
    Public ShowTooltipOnMap As Boolean

    Public ViewToolbar As Boolean
    Public ViewStatusBar As Boolean
    Public FormExplorerVisible As Boolean

    ''' <summary>
    ''' Clamped to 0..1000 when read; 0 is also the default.
    ''' </summary>
    Public MonitorWidthInMillimeters As Integer

    Public DataFolder As String

    Public AutoSortLoadedMaps As Boolean
    Public CToolRealTime As Boolean
    ''' <summary>
    ''' Clamped to 0..100 when read, default 100; CToolBrightness below it is read without any
    ''' clamp.
    ''' </summary>
    Public CToolRealTimeOpacity As Integer
    Public CToolBrightness As Integer

    Public AutoSetZoomLevelOnMapLoad As Boolean
    Public LockMoveToPointsOnly As Boolean

    ''' <summary>
    ''' Double clamped to 0..20 when read, default 1, and saved with "." as its decimal separator
    ''' like FormTransparencyValue.
    ''' </summary>
    Public GradeConsideredAsLevel As Double

    ''' <summary>
    ''' Clamped to 1..100 when read, so a 0 or an unreadable value that Val turns into 0 becomes 1;
    ''' default 5.
    ''' </summary>
    Public SimplifyTolerance As Integer

    Public OpenLastProjectAtStartup As Boolean
    Public LastProjectAtStartup As String

    Public DisplayNegativeBearing As Boolean

    Public ProxyEnabled As Boolean
    ''' <summary>
    ''' The four text proxy fields hold plain text in memory; Save passes each through EncryptString
    ''' and Load through DecryptString, while ProxyPort is written as a plain number.
    ''' </summary>
    Public ProxyUsername As String
    Public ProxyPassword As String
    Public ProxyDomain As String
    Public ProxyAddress As String
    Public ProxyPort As Integer

    Public FormSearchVisible As Boolean

    Public FormQBrowserVisible As Boolean
    Public FormGoogleEarthVisible As Boolean
    Public FormQuickDistanceVisible As Boolean

    Public PointNameFormat As String

    Public ProjectTreeCheckboxes As Boolean

    Public DefaultGpsIconSize As Integer

    Public CreateEmptyDatabaseFile As Boolean

    Public ShowWelcomeScreenAtStartup As Boolean
    Public ShowSpecialOffersScreenOnExit As Boolean

    Public DrawMapsTilesAreas As Boolean

    Public CheckForQuoDvdOnStart As Boolean

    Public UseQBrowser As Boolean

    Public LastImportType As String
    Public LastExportType As String
    ''' <summary>
    ''' Both filter indices are kept at 1 or more when read, so 0, a negative number or an empty
    ''' element all become 1.
    ''' </summary>
    Public LastImportFileFilterIndex As Integer
    Public LastExportFileFilterIndex As Integer

    Public ShowNoteInTooltipOnMap As Boolean
    Public GpsIconsSelectedTabIndex As Integer

    Public AutoRenamePointsAfterEdit As Boolean

    Public ShowNewWaypointWindow As Boolean

    Public PluginsFolder As String

    'Folders last used for file importing/exporting
    Public LastFolderQuoProject As String
    ''' <summary>
    ''' These folder fields are read with GetStringValue, so a missing element simply yields "" and
    ''' there is no other default.
    ''' </summary>
    Public LastFolderImportExportFile As String
    Public LastFolderImportQuo1x As String
    Public LastFolderImportMapImage As String
    Public LastFolderOpenInstallerFile As String
    Public LastFolderLoadedMapsScenario As String
    Public LastFolderQuoRule As String
    Public LastFolderBrowseImage As String
    Public LastFolderBrowseGpsIcon As String
    Public LastFolderContent As String
    Public LastFolderCalibrationTool As String
    Public LastFolderImportSrtm As String
    Public LastFolderAdvancedPrintScript As String

    ''' <summary>
    ''' Read with GetStringValue and written back unchanged; its internal format is not parsed here.
    ''' </summary>
    Public StartupPlugins As String

    Public TempDownloadFolder As String

    Public CreateProjectBakFileAfterOpen As Boolean

    Public DeleteProjectsBakFilesOnExit As Boolean

    Public GoogleEarthStartAtStartup As Boolean
    Public GoogleMapsSyncPosition As Boolean
    Public GoogleMapsSyncZoom As Boolean
    Public GoogleMapsCrossLines As Boolean

    Public DrawGradeConsideredAsLevelOnProfile As Boolean
    Public RtePtsLabelsDispTotDistOnly As Boolean

    ''' <summary>
    ''' Fills every field from the XML settings file. Each key is looked up with GetValue; a found
    ''' value is converted (Val for numbers, ConvertToBoolean for flags, DecryptString for proxy
    ''' text) and sometimes clamped, and a missing key falls back to its own default. If the file
    ''' does not exist or anything throws, LoadDefault overwrites all fields, including ones already
    ''' read.
    ''' </summary>
    Public Sub Load()
        ' ApplicationDataFolder and APPSETTINGSFILE are joined with no separator added here, so
        ' the path depends on one of them carrying the backslash.
        Dim settingsPath As String = ApplicationDataFolder() & APPSETTINGSFILE
        ' A first start with no settings file takes the defaults and returns without touching the
        ' file; the file only appears after Save.
        If Not IO.File.Exists(settingsPath) Then
            LoadDefault()
            Exit Sub
        End If

        ' GetValue and GetStringValue catch their own errors, so this handler mainly sees a
        ' malformed file, which makes the XPathDocument constructor throw, and conversion errors
        ' such as CInt overflow on a colour value.
        Try
            Dim m_xmld As XPath.XPathDocument
            Dim m_nav As XPath.XPathNavigator

            ' XPathDocument loads the whole file into a read-only tree; the navigator starts at
            ' the document root, so paths like "general/country_code" select the child element of
            ' the root element that Save writes.
            m_xmld = New XPath.XPathDocument(settingsPath)
            m_nav = m_xmld.CreateNavigator()

            ' One buffer reused for every key; GetValue overwrites it on each call, setting it to
            ' "" when a key is missing, so a value never leaks into the next key.
            Dim m_ret As String = ""

            ' CountryCode and Language fall back to the Script defaults rather than fixed text, so
            ' a file without these keys follows whatever Script picks at run time.
            If GetValue(m_nav, "general/country_code", m_ret) Then
                CountryCode = m_ret
            Else
                CountryCode = Script.DefaultCountryCode()
            End If

            If GetValue(m_nav, "general/language", m_ret) Then
                Language = m_ret
            Else
                Language = Script.DefaultLanguageCode()
            End If

            If GetValue(m_nav, "general/quo1x_maps_folder", m_ret) Then
                Quo1xMapsFolder = m_ret
            Else
                Quo1xMapsFolder = ""
            End If

            If GetValue(m_nav, "general/use_quo1x_maps", m_ret) Then
                UseQuo1xMaps = ConvertToBoolean(m_ret, False)
            Else
                UseQuo1xMaps = True
            End If

            If GetValue(m_nav, "general/maps_folder", m_ret) Then
                MapsFolder = m_ret
            Else
                MapsFolder = DocumentsFolder() & "\Quo\Maps"
            End If

            If GetValue(m_nav, "general/form_transparency_enabled", m_ret) Then
                FormTransparencyEnabled = ConvertToBoolean(m_ret, False)
            Else
                FormTransparencyEnabled = False
            End If

            ' Val parses leading digits with "." as the decimal point and ignores what follows, so
            ' "0.75" gives 0.75, "0,75" gives 0 and "abc" gives 0.
            If GetValue(m_nav, "general/form_transparency_value", m_ret) Then
                FormTransparencyValue = Val(m_ret)
            Else
                FormTransparencyValue = 0.5
            End If

            ' Val returns a Double; assigning it to an Integer field rounds to the nearest whole
            ' number with ties to even, so "2.5" becomes 2 and "3.5" becomes 4.
            If GetValue(m_nav, "general/map_interpolation", m_ret) Then
                MapInterpolation = Val(m_ret)
            Else
                MapInterpolation = 0
            End If

            ' Worked example of the clamp: an element holding "1200" is read as 1200 and set to
            ' 800, while an empty element gives Val 0 and ends as 10 rather than the missing-key
            ' default of 50.
            If GetValue(m_nav, "general/map_buffer", m_ret) Then
                MapBuffer = Val(m_ret)
                If MapBuffer < 10 Then MapBuffer = 10
                If MapBuffer > 800 Then MapBuffer = 800
            Else
                MapBuffer = 50
            End If

            If GetValue(m_nav, "general/mini_map_dynamic", m_ret) Then
                MiniMapDynamic = ConvertToBoolean(m_ret, False)
            Else
                MiniMapDynamic = False
            End If

            If GetValue(m_nav, "general/mini_map_stretch", m_ret) Then
                MiniMapStretch = ConvertToBoolean(m_ret, False)
            Else
                MiniMapStretch = False
            End If

            If GetValue(m_nav, "general/layers1_smoothing", m_ret) Then
                Layers1Smoothing = Val(m_ret)
            Else
                Layers1Smoothing = 4
            End If

            If GetValue(m_nav, "general/layers2_smoothing", m_ret) Then
                Layers2Smoothing = Val(m_ret)
            Else
                Layers2Smoothing = 4
            End If

            If GetValue(m_nav, "general/drawing_smoothing", m_ret) Then
                DrawingSmoothing = Val(m_ret)
            Else
                DrawingSmoothing = 4
            End If

            If GetValue(m_nav, "general/realtime_smoothing", m_ret) Then
                RealTimeSmoothing = Val(m_ret)
            Else
                RealTimeSmoothing = 4
            End If

            If GetValue(m_nav, "general/plugins_smoothing", m_ret) Then
                PluginsSmoothing = Val(m_ret)
            Else
                PluginsSmoothing = 4
            End If

            If GetValue(m_nav, "general/display_altitude", m_ret) Then
                DisplayAltitudeId = Val(m_ret)
            Else
                DisplayAltitudeId = 1
            End If

            If GetValue(m_nav, "general/display_distance", m_ret) Then
                DisplayDistanceId = Val(m_ret)
            Else
                DisplayDistanceId = 1
            End If

            If GetValue(m_nav, "general/display_speed", m_ret) Then
                DisplaySpeedId = Val(m_ret)
            Else
                DisplaySpeedId = 1
            End If

            If GetValue(m_nav, "general/display_area", m_ret) Then
                DisplayAreaValueId = Val(m_ret)
            Else
                DisplayAreaValueId = 1
            End If

            ' Both pixel values are read through Val and CSng, so a fraction is kept, unlike the
            ' Integer fields above that round.
            If GetValue(m_nav, "general/mouse_move_sensitivity_pix", m_ret) Then
                MouseMoveSensitivityPix = CSng(Val(m_ret))
            Else
                MouseMoveSensitivityPix = 4
            End If

            If GetValue(m_nav, "general/map_object_mark_pixels", m_ret) Then
                MapObjectMarkPixels = CSng(Val(m_ret))
            Else
                MapObjectMarkPixels = 8
            End If

            ' The saved number is the signed ARGB value; for example the default detected colour
            ' (200,255,255,0) is 0xC8FFFF00, saved as -922747136, and Val plus CInt turn that text
            ' back into the same Integer.
            If GetValue(m_nav, "general/map_object_normal_mark_color", m_ret) Then
                MapObjectNormalMarkColor = Color.FromArgb(CInt(Val(m_ret)))
            Else
                MapObjectNormalMarkColor = Color.FromArgb(50, 0, 0, 0)
            End If

            ' A number outside the Integer range makes CInt throw an OverflowException, which
            ' reaches the outer Catch and resets every setting to its default.
            If GetValue(m_nav, "general/map_object_detected_mark_color", m_ret) Then
                MapObjectDetectedMarkColor = Color.FromArgb(CInt(Val(m_ret)))
            Else
                MapObjectDetectedMarkColor = Color.FromArgb(200, 255, 255, 0)
            End If

            If GetValue(m_nav, "general/mini_map_key", m_ret) Then
                MiniMapKey = m_ret
            Else
                MiniMapKey = "F7"
            End If

            If GetValue(m_nav, "general/show_project_info", m_ret) Then
                ShowProjectInfo = ConvertToBoolean(m_ret, False)
            Else
                ShowProjectInfo = True
            End If

            If GetValue(m_nav, "general/project_history_enabled", m_ret) Then
                ProjectHistoryEnabled = ConvertToBoolean(m_ret, False)
            Else
                ProjectHistoryEnabled = True
            End If

            If GetValue(m_nav, "general/show_tooltip_on_map", m_ret) Then
                ShowTooltipOnMap = ConvertToBoolean(m_ret, False)
            Else
                ShowTooltipOnMap = True
            End If

            If GetValue(m_nav, "general/view_toolbar", m_ret) Then
                ViewToolbar = ConvertToBoolean(m_ret, False)
            Else
                ViewToolbar = True
            End If

            If GetValue(m_nav, "general/view_status_bar", m_ret) Then
                ViewStatusBar = ConvertToBoolean(m_ret, False)
            Else
                ViewStatusBar = True
            End If

            If GetValue(m_nav, "general/form_explorer_visible", m_ret) Then
                FormExplorerVisible = ConvertToBoolean(m_ret, False)
            Else
                FormExplorerVisible = True
            End If

            If GetValue(m_nav, "general/data_folder", m_ret) Then
                DataFolder = m_ret
            Else
                DataFolder = DocumentsFolder() & "\Quo\Data"
            End If

            ' Clamped to 0..1000; 0 is also what a missing key gives.
            If GetValue(m_nav, "general/monitor_width_in_millimeters", m_ret) Then
                MonitorWidthInMillimeters = Val(m_ret)
                If MonitorWidthInMillimeters < 0 Then MonitorWidthInMillimeters = 0
                If MonitorWidthInMillimeters > 1000 Then MonitorWidthInMillimeters = 1000
            Else
                MonitorWidthInMillimeters = 0
            End If

            If GetValue(m_nav, "general/auto_sort_loaded_maps", m_ret) Then
                AutoSortLoadedMaps = ConvertToBoolean(m_ret, False)
            Else
                AutoSortLoadedMaps = True
            End If

            If GetValue(m_nav, "general/ctool_realtime", m_ret) Then
                CToolRealTime = ConvertToBoolean(m_ret, False)
            Else
                CToolRealTime = True
            End If

            ' Clamped to 0..100, so "150" becomes 100 and "-5" becomes 0.
            If GetValue(m_nav, "general/ctool_realtime_opacity", m_ret) Then
                CToolRealTimeOpacity = Val(m_ret)
                If CToolRealTimeOpacity < 0 Then CToolRealTimeOpacity = 0
                If CToolRealTimeOpacity > 100 Then CToolRealTimeOpacity = 100
            Else
                CToolRealTimeOpacity = 100
            End If

            If GetValue(m_nav, "general/ctool_brightness", m_ret) Then
                CToolBrightness = Val(m_ret)
            Else
                CToolBrightness = 0
            End If

            If GetValue(m_nav, "general/auto_set_zoom_level_on_map_load", m_ret) Then
                AutoSetZoomLevelOnMapLoad = ConvertToBoolean(m_ret, False)
            Else
                AutoSetZoomLevelOnMapLoad = True
            End If

            If GetValue(m_nav, "general/lock_move_to_points_only", m_ret) Then
                LockMoveToPointsOnly = ConvertToBoolean(m_ret, False)
            Else
                LockMoveToPointsOnly = True
            End If

            ' Clamped to 0..20 after Val, so "25" becomes 20 and "0,5" (comma decimal) is read by
            ' Val as 0.
            If GetValue(m_nav, "general/grade_considered_as_level", m_ret) Then
                GradeConsideredAsLevel = Val(m_ret)
                If GradeConsideredAsLevel < 0 Then GradeConsideredAsLevel = 0
                If GradeConsideredAsLevel > 20 Then GradeConsideredAsLevel = 20
            Else
                GradeConsideredAsLevel = 1
            End If

            ' Clamped to 1..100; "0" becomes 1 and a missing key gives 5.
            If GetValue(m_nav, "general/simplify_tolerance", m_ret) Then
                SimplifyTolerance = Val(m_ret)
                If SimplifyTolerance < 1 Then SimplifyTolerance = 1
                If SimplifyTolerance > 100 Then SimplifyTolerance = 100
            Else
                SimplifyTolerance = 5
            End If

            If GetValue(m_nav, "general/open_last_project_at_startup", m_ret) Then
                OpenLastProjectAtStartup = ConvertToBoolean(m_ret, False)
            Else
                OpenLastProjectAtStartup = False
            End If

            If GetValue(m_nav, "general/last_project_at_startup", m_ret) Then
                LastProjectAtStartup = m_ret
            Else
                LastProjectAtStartup = ""
            End If

            If GetValue(m_nav, "general/display_negative_bearing", m_ret) Then
                DisplayNegativeBearing = ConvertToBoolean(m_ret, False)
            Else
                DisplayNegativeBearing = True
            End If


            'PROXY
            If GetValue(m_nav, "general/proxy_enabled", m_ret) Then
                ProxyEnabled = ConvertToBoolean(m_ret, False)
            Else
                ProxyEnabled = False
            End If

            If GetValue(m_nav, "general/proxy_username", m_ret) Then
                ProxyUsername = DecryptString(m_ret)
            Else
                ProxyUsername = ""
            End If

            If GetValue(m_nav, "general/proxy_password", m_ret) Then
                ProxyPassword = DecryptString(m_ret)
            Else
                ProxyPassword = ""
            End If

            If GetValue(m_nav, "general/proxy_domain", m_ret) Then
                ProxyDomain = DecryptString(m_ret)
            Else
                ProxyDomain = ""
            End If

            If GetValue(m_nav, "general/proxy_address", m_ret) Then
                ProxyAddress = DecryptString(m_ret)
            Else
                ProxyAddress = ""
            End If

            ' Read as a number with no clamp, so an unreadable value becomes port 0 rather than
            ' the default 80.
            If GetValue(m_nav, "general/proxy_port", m_ret) Then
                ProxyPort = Val(m_ret)
            Else
                ProxyPort = 80
            End If


            If GetValue(m_nav, "general/form_search_visible", m_ret) Then
                FormSearchVisible = ConvertToBoolean(m_ret, False)
            Else
                FormSearchVisible = True
            End If

            If GetValue(m_nav, "general/form_qbrowser_visible", m_ret) Then
                FormQBrowserVisible = ConvertToBoolean(m_ret, False)
            Else
                FormQBrowserVisible = True
            End If

            If GetValue(m_nav, "general/form_googleearth_visible", m_ret) Then
                FormGoogleEarthVisible = ConvertToBoolean(m_ret, False)
            Else
                FormGoogleEarthVisible = True
            End If


            If GetValue(m_nav, "general/point_name_format", m_ret) Then
                PointNameFormat = m_ret
            Else
                PointNameFormat = "TIME"
            End If


            If GetValue(m_nav, "general/project_tree_checkboxes", m_ret) Then
                ProjectTreeCheckboxes = ConvertToBoolean(m_ret, False)
            Else
                ProjectTreeCheckboxes = True
            End If

            If GetValue(m_nav, "general/default_gps_icon_size", m_ret) Then
                DefaultGpsIconSize = Val(m_ret)
            Else
                DefaultGpsIconSize = 16
            End If

            If GetValue(m_nav, "general/create_empty_database_file", m_ret) Then
                CreateEmptyDatabaseFile = ConvertToBoolean(m_ret, False)
            Else
                CreateEmptyDatabaseFile = True
            End If

            If GetValue(m_nav, "general/show_welcome_screen_at_startup", m_ret) Then
                ShowWelcomeScreenAtStartup = ConvertToBoolean(m_ret, False)
            Else
                ShowWelcomeScreenAtStartup = True
            End If
            If GetValue(m_nav, "general/show_special_offers_screen_on_exit", m_ret) Then
                ShowSpecialOffersScreenOnExit = ConvertToBoolean(m_ret, False)
            Else
                ShowSpecialOffersScreenOnExit = False
            End If


            If GetValue(m_nav, "general/draw_maps_tiles_areas", m_ret) Then
                DrawMapsTilesAreas = ConvertToBoolean(m_ret, False)
            Else
                DrawMapsTilesAreas = False
            End If

            If GetValue(m_nav, "general/check_for_quo_dvd_on_start", m_ret) Then
                CheckForQuoDvdOnStart = ConvertToBoolean(m_ret, False)
            Else
                CheckForQuoDvdOnStart = True
            End If

            If GetValue(m_nav, "general/use_qbrowser", m_ret) Then
                UseQBrowser = False
            Else
                UseQBrowser = False
            End If

            If GetValue(m_nav, "general/last_import_type", m_ret) Then
                LastImportType = m_ret
            Else
                LastImportType = "POI_TEXT"
            End If

            If GetValue(m_nav, "general/last_export_type", m_ret) Then
                LastExportType = m_ret
            Else
                LastExportType = "POI_TEXT"
            End If

            ' Kept at 1 or more; there is no upper bound here.
            If GetValue(m_nav, "general/last_import_file_filter_index", m_ret) Then
                LastImportFileFilterIndex = Val(m_ret)
                If LastImportFileFilterIndex < 1 Then LastImportFileFilterIndex = 1
            Else
                LastImportFileFilterIndex = 1
            End If

            If GetValue(m_nav, "general/last_export_file_filter_index", m_ret) Then
                LastExportFileFilterIndex = Val(m_ret)
                If LastExportFileFilterIndex < 1 Then LastExportFileFilterIndex = 1
            Else
                LastExportFileFilterIndex = 1
            End If


            If GetValue(m_nav, "general/show_note_in_tooltip_on_map", m_ret) Then
                ShowNoteInTooltipOnMap = ConvertToBoolean(m_ret, False)
            Else
                ShowNoteInTooltipOnMap = True
            End If

            If GetValue(m_nav, "general/gps_icons_selected_tabindex", m_ret) Then
                GpsIconsSelectedTabIndex = Val(m_ret)
            Else
                GpsIconsSelectedTabIndex = 0
            End If

            If GetValue(m_nav, "general/auto_rename_points_after_edit", m_ret) Then
                AutoRenamePointsAfterEdit = ConvertToBoolean(m_ret, False)
            Else
                AutoRenamePointsAfterEdit = False
            End If

            If GetValue(m_nav, "general/show_new_waypoint_window", m_ret) Then
                ShowNewWaypointWindow = ConvertToBoolean(m_ret, False)
            Else
                ShowNewWaypointWindow = True
            End If

            ' GetStringValue returns "" for a missing element, so each of these needs no Else
            ' branch.
            LastFolderQuoProject = GetStringValue(m_nav, "general/last_folder_quo_project")

            LastFolderImportExportFile = GetStringValue(m_nav, "general/last_folder_import_export_file")

            LastFolderImportQuo1x = GetStringValue(m_nav, "general/last_folder_import_quo1x")

            LastFolderImportMapImage = GetStringValue(m_nav, "general/last_folder_import_map_image")

            LastFolderOpenInstallerFile = GetStringValue(m_nav, "general/last_folder_open_installer_file")

            LastFolderLoadedMapsScenario = GetStringValue(m_nav, "general/last_folder_loaded_maps_scenario")

            LastFolderQuoRule = GetStringValue(m_nav, "general/last_folder_quo_rule")

            LastFolderBrowseImage = GetStringValue(m_nav, "general/last_folder_browse_image")

            LastFolderBrowseGpsIcon = GetStringValue(m_nav, "general/last_folder_browse_gpsicon")

            LastFolderContent = GetStringValue(m_nav, "general/last_folder_content")

            LastFolderCalibrationTool = GetStringValue(m_nav, "general/last_folder_calibration_tool")

            LastFolderImportSrtm = GetStringValue(m_nav, "general/last_folder_import_srtm")

            LastFolderAdvancedPrintScript = GetStringValue(m_nav, "general/last_folder_advanced_print_script")

            ' A missing plugins_folder falls back to a fixed subfolder of DocumentsFolder, and
            ' PrepareFolders may later replace it with a redirect and create it.
            If GetValue(m_nav, "general/plugins_folder", m_ret) Then
                PluginsFolder = m_ret
            Else
                PluginsFolder = DocumentsFolder() & "\Quo\Plugins"
            End If

            StartupPlugins = GetStringValue(m_nav, "general/startup_plugins")

            If GetValue(m_nav, "general/temp_download_folder", m_ret) Then
                TempDownloadFolder = m_ret
            Else
                TempDownloadFolder = DocumentsFolder() & "\Quo\Temp"
            End If

            If GetValue(m_nav, "general/create_project_bak_file_after_open", m_ret) Then
                ' These calls pass True to ConvertToBoolean where most pass False, and their
                ' missing-key defaults are True as well.
                CreateProjectBakFileAfterOpen = ConvertToBoolean(m_ret, True)
            Else
                CreateProjectBakFileAfterOpen = True
            End If

            If GetValue(m_nav, "general/delete_projects_bak_files_on_exit", m_ret) Then
                DeleteProjectsBakFilesOnExit = ConvertToBoolean(m_ret, False)
            Else
                DeleteProjectsBakFilesOnExit = False
            End If

            If GetValue(m_nav, "general/google_earth_start_at_startup", m_ret) Then
                GoogleEarthStartAtStartup = ConvertToBoolean(m_ret, False)
            Else
                GoogleEarthStartAtStartup = False
            End If

            If GetValue(m_nav, "general/google_maps_sync_position", m_ret) Then
                GoogleMapsSyncPosition = ConvertToBoolean(m_ret, True)
            Else
                GoogleMapsSyncPosition = True
            End If

            If GetValue(m_nav, "general/google_maps_sync_zoom", m_ret) Then
                GoogleMapsSyncZoom = ConvertToBoolean(m_ret, True)
            Else
                GoogleMapsSyncZoom = True
            End If

            If GetValue(m_nav, "general/google_maps_cross_lines", m_ret) Then
                GoogleMapsCrossLines = ConvertToBoolean(m_ret, True)
            Else
                GoogleMapsCrossLines = True
            End If


            If GetValue(m_nav, "general/draw_grade_considered_as_level_on_profile", m_ret) Then
                DrawGradeConsideredAsLevelOnProfile = ConvertToBoolean(m_ret, False)
            Else
                DrawGradeConsideredAsLevelOnProfile = False
            End If

            If GetValue(m_nav, "general/rte_pts_labels_disp_tot_dist_only", m_ret) Then
                RtePtsLabelsDispTotDistOnly = ConvertToBoolean(m_ret, True)
            Else
                RtePtsLabelsDispTotDistOnly = True
            End If

        Catch ex As Exception
            ' LoadDefault runs after logging, so a file that fails partway through yields an
            ' all-default state rather than a mix of read and unread values.
            LogError(Script.CurrentMethod, Script.language_code, "", "", "", ex.Message, "", True)
            LoadDefault()
        End Try

    End Sub

    ''' <summary>
    ''' Writes all fields to the XML settings file, overwriting it, then mirrors the language,
    ''' country, install folder and three data folders into the current user's registry. Each of the
    ''' two sections is wrapped in an If True block that scopes its locals, and a failure in one
    ''' section is logged without stopping the other.
    ''' </summary>
    Public Sub Save()

        'APP DATA
        If True Then
            ' Same path as Load, so the element names written here are the ones Load looks up.
            Dim settingsPath As String = ApplicationDataFolder() & APPSETTINGSFILE
            Dim fo As FileStream
            Dim w As XmlTextWriter

            Try
                ' FileMode.Create truncates an existing file, so an exception partway through
                ' leaves an incomplete file; the next Load then fails to parse it and falls back
                ' to LoadDefault.
                fo = New System.IO.FileStream(settingsPath, FileMode.Create, FileAccess.Write, FileShare.Read)
                ' Encoding.Unicode writes UTF-16 and WriteStartDocument declares that encoding,
                ' which XPathDocument in Load honours when reading.
                w = New XmlTextWriter(fo, Encoding.Unicode)

                w.Formatting = Formatting.Indented

                w.WriteStartDocument()
                ' Root element "general"; every setting is a direct child of it, matching the
                ' "general/..." paths in Load.
                w.WriteStartElement("general")

                w.WriteStartElement("country_code")
                w.WriteString(CountryCode)
                w.WriteEndElement()

                w.WriteStartElement("language")
                w.WriteString(Language)
                w.WriteEndElement()

                w.WriteStartElement("quo1x_maps_folder")
                w.WriteString(Quo1xMapsFolder)
                w.WriteEndElement()

                w.WriteStartElement("use_quo1x_maps")
                w.WriteString(UseQuo1xMaps.ToString)
                w.WriteEndElement()

                w.WriteStartElement("maps_folder")
                w.WriteString(MapsFolder)
                w.WriteEndElement()


                w.WriteStartElement("form_transparency_enabled")
                w.WriteString(FormTransparencyEnabled.ToString)
                w.WriteEndElement()

                w.WriteStartElement("form_transparency_value")
                ' The culture's decimal separator is swapped for "." so Val in Load can read it
                ' back: 0.5 under a comma culture becomes "0,5", then "0.5"; without the swap Val
                ' would read 0.
                w.WriteString(FormTransparencyValue.ToString.Replace(DecimalSeparator, "."))
                w.WriteEndElement()

                w.WriteStartElement("map_interpolation")
                w.WriteString(MapInterpolation.ToString)
                w.WriteEndElement()

                w.WriteStartElement("map_buffer")
                w.WriteString(MapBuffer.ToString)
                w.WriteEndElement()

                w.WriteStartElement("mini_map_dynamic")
                w.WriteString(MiniMapDynamic.ToString)
                w.WriteEndElement()

                w.WriteStartElement("mini_map_stretch")
                w.WriteString(MiniMapStretch.ToString)
                w.WriteEndElement()

                w.WriteStartElement("layers1_smoothing")
                w.WriteString(Layers1Smoothing.ToString)
                w.WriteEndElement()

                w.WriteStartElement("layers2_smoothing")
                w.WriteString(Layers2Smoothing.ToString)
                w.WriteEndElement()

                w.WriteStartElement("drawing_smoothing")
                w.WriteString(DrawingSmoothing.ToString)
                w.WriteEndElement()

                w.WriteStartElement("realtime_smoothing")
                w.WriteString(RealTimeSmoothing.ToString)
                w.WriteEndElement()

                w.WriteStartElement("plugins_smoothing")
                w.WriteString(PluginsSmoothing.ToString)
                w.WriteEndElement()

                w.WriteStartElement("display_altitude")
                w.WriteString(DisplayAltitudeId.ToString)
                w.WriteEndElement()

                w.WriteStartElement("display_distance")
                w.WriteString(DisplayDistanceId.ToString)
                w.WriteEndElement()

                w.WriteStartElement("display_speed")
                w.WriteString(DisplaySpeedId.ToString)
                w.WriteEndElement()

                w.WriteStartElement("display_area")
                w.WriteString(DisplayAreaValueId.ToString)
                w.WriteEndElement()


                w.WriteStartElement("mouse_move_sensitivity_pix")
                w.WriteString(MouseMoveSensitivityPix.ToString)
                w.WriteEndElement()

                w.WriteStartElement("map_object_mark_pixels")
                w.WriteString(MapObjectMarkPixels.ToString)
                w.WriteEndElement()

                w.WriteStartElement("map_object_normal_mark_color")
                ' ToArgb packs alpha into the top byte, so any colour with alpha of 128 or more is
                ' written as a negative number, for example -922747136 for the default detected
                ' colour.
                w.WriteString(MapObjectNormalMarkColor.ToArgb.ToString)
                w.WriteEndElement()

                w.WriteStartElement("map_object_detected_mark_color")
                w.WriteString(MapObjectDetectedMarkColor.ToArgb.ToString)
                w.WriteEndElement()


                w.WriteStartElement("mini_map_key")
                w.WriteString(MiniMapKey)
                w.WriteEndElement()

                w.WriteStartElement("show_project_info")
                w.WriteString(ShowProjectInfo.ToString)
                w.WriteEndElement()

                w.WriteStartElement("project_history_enabled")
                w.WriteString(ProjectHistoryEnabled.ToString)
                w.WriteEndElement()

                w.WriteStartElement("show_tooltip_on_map")
                w.WriteString(ShowTooltipOnMap.ToString)
                w.WriteEndElement()

                w.WriteStartElement("view_toolbar")
                w.WriteString(ViewToolbar.ToString)
                w.WriteEndElement()

                w.WriteStartElement("view_status_bar")
                w.WriteString(ViewStatusBar.ToString)
                w.WriteEndElement()

                w.WriteStartElement("form_explorer_visible")
                w.WriteString(FormExplorerVisible.ToString)
                w.WriteEndElement()

                w.WriteStartElement("data_folder")
                w.WriteString(DataFolder)
                w.WriteEndElement()

                w.WriteStartElement("monitor_width_in_millimeters")
                w.WriteString(MonitorWidthInMillimeters.ToString)
                w.WriteEndElement()

                w.WriteStartElement("auto_sort_loaded_maps")
                w.WriteString(AutoSortLoadedMaps.ToString)
                w.WriteEndElement()

                w.WriteStartElement("ctool_realtime")
                w.WriteString(CToolRealTime.ToString)
                w.WriteEndElement()

                w.WriteStartElement("ctool_realtime_opacity")
                w.WriteString(CToolRealTimeOpacity.ToString)
                w.WriteEndElement()

                w.WriteStartElement("ctool_brightness")
                w.WriteString(CToolBrightness.ToString)
                w.WriteEndElement()

                w.WriteStartElement("auto_set_zoom_level_on_map_load")
                w.WriteString(AutoSetZoomLevelOnMapLoad.ToString)
                w.WriteEndElement()

                w.WriteStartElement("lock_move_to_points_only")
                w.WriteString(LockMoveToPointsOnly.ToString)
                w.WriteEndElement()

                w.WriteStartElement("grade_considered_as_level")
                w.WriteString(GradeConsideredAsLevel.ToString.Replace(DecimalSeparator, "."))
                w.WriteEndElement()

                w.WriteStartElement("simplify_tolerance")
                w.WriteString(SimplifyTolerance.ToString)
                w.WriteEndElement()

                w.WriteStartElement("open_last_project_at_startup")
                w.WriteString(OpenLastProjectAtStartup.ToString)
                w.WriteEndElement()

                w.WriteStartElement("last_project_at_startup")
                w.WriteString(LastProjectAtStartup)
                w.WriteEndElement()

                w.WriteStartElement("display_negative_bearing")
                w.WriteString(DisplayNegativeBearing.ToString)
                w.WriteEndElement()

                w.WriteStartElement("proxy_enabled")
                w.WriteString(ProxyEnabled.ToString)
                w.WriteEndElement()

                w.WriteStartElement("proxy_username")
                ' Each proxy text field is written through EncryptString, which leaves an empty
                ' value empty and prefixes all others with "encrypted_".
                w.WriteString(EncryptString(ProxyUsername))
                w.WriteEndElement()

                w.WriteStartElement("proxy_password")
                w.WriteString(EncryptString(ProxyPassword))
                w.WriteEndElement()

                w.WriteStartElement("proxy_domain")
                w.WriteString(EncryptString(ProxyDomain))
                w.WriteEndElement()

                w.WriteStartElement("proxy_address")
                w.WriteString(EncryptString(ProxyAddress))
                w.WriteEndElement()

                w.WriteStartElement("proxy_port")
                w.WriteString(ProxyPort.ToString)
                w.WriteEndElement()


                w.WriteStartElement("form_search_visible")
                w.WriteString(FormSearchVisible.ToString)
                w.WriteEndElement()

                w.WriteStartElement("form_qbrowser_visible")
                w.WriteString(FormQBrowserVisible.ToString)
                w.WriteEndElement()

                w.WriteStartElement("form_googleearth_visible")
                w.WriteString(FormGoogleEarthVisible.ToString)
                w.WriteEndElement()

                w.WriteStartElement("point_name_format")
                w.WriteString(PointNameFormat.ToString)
                w.WriteEndElement()

                w.WriteStartElement("project_tree_checkboxes")
                w.WriteString(ProjectTreeCheckboxes.ToString)
                w.WriteEndElement()

                w.WriteStartElement("default_gps_icon_size")
                w.WriteString(DefaultGpsIconSize.ToString)
                w.WriteEndElement()

                w.WriteStartElement("create_empty_database_file")
                w.WriteString(CreateEmptyDatabaseFile.ToString)
                w.WriteEndElement()

                w.WriteStartElement("show_welcome_screen_at_startup")
                w.WriteString(ShowWelcomeScreenAtStartup.ToString)
                w.WriteEndElement()

                w.WriteStartElement("show_special_offers_screen_on_exit")
                w.WriteString(ShowSpecialOffersScreenOnExit.ToString)
                w.WriteEndElement()

                w.WriteStartElement("draw_maps_tiles_areas")
                w.WriteString(DrawMapsTilesAreas.ToString)
                w.WriteEndElement()

                w.WriteStartElement("check_for_quo_dvd_on_start")
                w.WriteString(CheckForQuoDvdOnStart.ToString)
                w.WriteEndElement()

                w.WriteStartElement("use_qbrowser")
                w.WriteString(UseQBrowser.ToString)
                w.WriteEndElement()

                w.WriteStartElement("last_import_type")
                w.WriteString(LastImportType)
                w.WriteEndElement()

                w.WriteStartElement("last_export_type")
                w.WriteString(LastExportType)
                w.WriteEndElement()

                w.WriteStartElement("last_import_file_filter_index")
                w.WriteString(LastImportFileFilterIndex.ToString)
                w.WriteEndElement()

                w.WriteStartElement("last_export_file_filter_index")
                w.WriteString(LastExportFileFilterIndex.ToString)
                w.WriteEndElement()

                w.WriteStartElement("show_note_in_tooltip_on_map")
                w.WriteString(ShowNoteInTooltipOnMap.ToString)
                w.WriteEndElement()

                w.WriteStartElement("gps_icons_selected_tabindex")
                w.WriteString(GpsIconsSelectedTabIndex.ToString)
                w.WriteEndElement()

                w.WriteStartElement("auto_rename_points_after_edit")
                w.WriteString(AutoRenamePointsAfterEdit.ToString)
                w.WriteEndElement()

                w.WriteStartElement("show_new_waypoint_window")
                w.WriteString(ShowNewWaypointWindow.ToString)
                w.WriteEndElement()


                w.WriteStartElement("last_folder_quo_project")
                w.WriteString(LastFolderQuoProject)
                w.WriteEndElement()

                w.WriteStartElement("last_folder_import_export_file")
                w.WriteString(LastFolderImportExportFile)
                w.WriteEndElement()

                w.WriteStartElement("last_folder_import_quo1x")
                w.WriteString(LastFolderImportQuo1x)
                w.WriteEndElement()

                w.WriteStartElement("last_folder_import_map_image")
                w.WriteString(LastFolderImportMapImage)
                w.WriteEndElement()

                w.WriteStartElement("last_folder_open_installer_file")
                w.WriteString(LastFolderOpenInstallerFile)
                w.WriteEndElement()

                w.WriteStartElement("last_folder_loaded_maps_scenario")
                w.WriteString(LastFolderLoadedMapsScenario)
                w.WriteEndElement()

                w.WriteStartElement("last_folder_quo_rule")
                w.WriteString(LastFolderQuoRule)
                w.WriteEndElement()

                w.WriteStartElement("last_folder_browse_image")
                w.WriteString(LastFolderBrowseImage)
                w.WriteEndElement()

                w.WriteStartElement("last_folder_browse_gpsicon")
                w.WriteString(LastFolderBrowseGpsIcon)
                w.WriteEndElement()

                w.WriteStartElement("last_folder_content")
                w.WriteString(LastFolderContent)
                w.WriteEndElement()

                w.WriteStartElement("last_folder_calibration_tool")
                w.WriteString(LastFolderCalibrationTool)
                w.WriteEndElement()

                w.WriteStartElement("last_folder_import_srtm")
                w.WriteString(LastFolderImportSrtm)
                w.WriteEndElement()

                w.WriteStartElement("last_folder_advanced_print_script")
                w.WriteString(LastFolderAdvancedPrintScript)
                w.WriteEndElement()


                w.WriteStartElement("plugins_folder")
                w.WriteString(PluginsFolder)
                w.WriteEndElement()

                w.WriteStartElement("startup_plugins")
                w.WriteString(StartupPlugins)
                w.WriteEndElement()


                w.WriteStartElement("temp_download_folder")
                w.WriteString(TempDownloadFolder)
                w.WriteEndElement()

                w.WriteStartElement("create_project_bak_file_after_open")
                w.WriteString(CreateProjectBakFileAfterOpen.ToString)
                w.WriteEndElement()

                w.WriteStartElement("delete_projects_bak_files_on_exit")
                w.WriteString(DeleteProjectsBakFilesOnExit.ToString)
                w.WriteEndElement()

                w.WriteStartElement("google_earth_start_at_startup")
                w.WriteString(GoogleEarthStartAtStartup.ToString)
                w.WriteEndElement()

                w.WriteStartElement("google_maps_sync_position")
                w.WriteString(GoogleMapsSyncPosition.ToString)
                w.WriteEndElement()

                w.WriteStartElement("google_maps_sync_zoom")
                w.WriteString(GoogleMapsSyncZoom.ToString)
                w.WriteEndElement()

                w.WriteStartElement("google_maps_cross_lines")
                w.WriteString(GoogleMapsCrossLines.ToString)
                w.WriteEndElement()


                w.WriteStartElement("draw_grade_considered_as_level_on_profile")
                w.WriteString(DrawGradeConsideredAsLevelOnProfile.ToString)
                w.WriteEndElement()

                w.WriteStartElement("rte_pts_labels_disp_tot_dist_only")
                w.WriteString(RtePtsLabelsDispTotDistOnly.ToString)
                w.WriteEndElement()


                ' Closes the "general" root; the element count between here and
                ' WriteStartElement("general") must stay balanced or the file will not parse.
                w.WriteEndElement()

                w.WriteEndDocument()
                ' Flush and Close push buffered text to the FileStream before fo itself is closed.
                w.Flush()
                w.Close()
                fo.Close()

            Catch ex As Exception
                LogError(Script.CurrentMethod, Script.language_code, "", "", "", ex.Message, settingsPath, True)
            End Try
        End If

        'HKEY_CURRENT_USER
        If True Then
            ' Registry keys are opened and created step by step under HKEY_CURRENT_USER; the first
            ' two blocks only ensure the keys exist, and the third opens the culture key again for
            ' writing.
            Dim keyname As String = ""
            Dim rk As Microsoft.Win32.RegistryKey = Nothing
            Try
                ' The key path is REGHKEY, then APPNAME, each followed by a backslash; the culture
                ' block below adds APPCULTURE as one more level.
                keyname = REGHKEY + "\" + Script.APPNAME + "\"
                rk = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(keyname, True)
                If rk Is Nothing Then
                    ' CreateSubKey's returned key is not kept; the key is opened again by the
                    ' later block before any value is written.
                    Microsoft.Win32.Registry.CurrentUser.CreateSubKey(keyname)
                End If
            Catch ex As Exception
                LogError(Script.CurrentMethod, Script.language_code, "", "", "", ex.Message, keyname, False)
            End Try

            Try
                ' Same path as the key written below, so this block is what makes the later
                ' OpenSubKey return a key instead of Nothing.
                keyname = REGHKEY + "\" + Script.APPNAME + "\" + Script.APPCULTURE + "\"
                rk = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(keyname, True)
                If rk Is Nothing Then
                    Microsoft.Win32.Registry.CurrentUser.CreateSubKey(keyname)
                End If
            Catch ex As Exception
                LogError(Script.CurrentMethod, Script.language_code, "", "", "", ex.Message, keyname, False)
            End Try

            Try
                keyname = REGHKEY + "\" + Script.APPNAME + "\" + Script.APPCULTURE + "\"
                rk = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(keyname, True)
                ' If the key could not be created, rk is Nothing here and SetValue throws; the
                ' Catch logs it and no registry values are written, while the XML file has already
                ' been saved.
                rk.SetValue("language_code", Script.language_code, Microsoft.Win32.RegistryValueKind.String)
                rk.SetValue("country_code", CountryCode, Microsoft.Win32.RegistryValueKind.String)
                rk.SetValue("language", Language, Microsoft.Win32.RegistryValueKind.String)

                ' Application.StartupPath is written on every Save, so the stored install folder
                ' follows wherever the program last ran from.
                rk.SetValue("install_folder", Application.StartupPath, Microsoft.Win32.RegistryValueKind.String)
                rk.SetValue("maps_folder", MapsFolder, Microsoft.Win32.RegistryValueKind.String)
                rk.SetValue("data_folder", DataFolder, Microsoft.Win32.RegistryValueKind.String)
                rk.SetValue("plugins_folder", PluginsFolder, Microsoft.Win32.RegistryValueKind.String)

            Catch ex As Exception
                LogError(Script.CurrentMethod, Script.language_code, "", "", "", ex.Message, keyname, False)
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Runs an XPath query from the navigator and copies the string value of the first matching
    ''' node into Value, returning True; no match sets Value to "" and returns False. Errors such as
    ''' an invalid XPath expression are logged, and Value becomes "" with False returned, so Load
    ''' never sees an exception from a lookup.
    ''' </summary>
    Public Function GetValue(ByVal xNav As System.Xml.XPath.XPathNavigator, ByVal xPath As String, ByRef Value As String) As Boolean
        Try
            ' Select evaluates the path relative to the navigator's current node, which for Load
            ' is the document root.
            Dim m_oNodes As System.Xml.XPath.XPathNodeIterator = xNav.Select(xPath)
            If Not m_oNodes Is Nothing Then
                If m_oNodes.Count > 0 Then
                    ' A fresh iterator sits before the first node, so MoveNext is needed before
                    ' Current; only the first match is used, so a duplicate element is ignored.
                    m_oNodes.MoveNext()
                    Value = m_oNodes.Current.Value
                    Return True
                Else
                    ' If Select returned Nothing, the function would fall through to its end and
                    ' return False with Value left as it was; the empty result is the usual case
                    ' for a missing key.
                    Value = ""
                    Return False
                End If
            End If

        Catch ex As Exception
            ' The failing XPath string is passed to LogError so the log shows which key failed.
            LogError(Script.CurrentMethod, Script.language_code, "", "", "", ex.Message, xPath, False)
            Value = ""
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Applies any redirect folders and then creates each of the four working folders if it is
    ''' missing. Load or LoadDefault must have filled the folder fields first; each folder has its
    ''' own Try, so one that cannot be created is logged and the rest are still attempted.
    ''' </summary>
    Public Sub PrepareFolders()

        ' A redirect replaces a folder only when its own value is not empty, so a partial redirect
        ' keeps the loaded paths for the others.
        If RedirectEnabled Then
            If RedirectMapsFolder <> "" Then MapsFolder = RedirectMapsFolder
            If RedirectDataFolder <> "" Then DataFolder = RedirectDataFolder
            If RedirectPluginsFolder <> "" Then PluginsFolder = RedirectPluginsFolder
            If RedirectTempDownloadFolder <> "" Then TempDownloadFolder = RedirectTempDownloadFolder
        End If

        ' Directory.CreateDirectory builds every missing parent as well; an empty path makes it
        ' throw, which is logged here and leaves the field unchanged.
        Try
            If IO.Directory.Exists(MapsFolder) = False Then
                IO.Directory.CreateDirectory(MapsFolder)
            End If
        Catch ex As Exception
            LogError(Script.CurrentMethod, Script.language_code, "", "", "", ex.Message, MapsFolder, False)
        End Try

        Try
            If IO.Directory.Exists(DataFolder) = False Then
                IO.Directory.CreateDirectory(DataFolder)
            End If
        Catch ex As Exception
            LogError(Script.CurrentMethod, Script.language_code, "", "", "", ex.Message, DataFolder, False)
        End Try

        Try
            If IO.Directory.Exists(PluginsFolder) = False Then
                IO.Directory.CreateDirectory(PluginsFolder)
            End If
        Catch ex As Exception
            LogError(Script.CurrentMethod, Script.language_code, "", "", "", ex.Message, PluginsFolder, False)
        End Try

        Try
            If IO.Directory.Exists(TempDownloadFolder) = False Then
                IO.Directory.CreateDirectory(TempDownloadFolder)
            End If
        Catch ex As Exception
            LogError(Script.CurrentMethod, Script.language_code, "", "", "", ex.Message, TempDownloadFolder, False)
        End Try

    End Sub


    ''' <summary>
    ''' Sets every field to its built-in value; Load calls it when the file is missing and again
    ''' after any exception, so a field added to Load also needs a line here or it keeps whatever
    ''' value it had before.
    ''' </summary>
    Private Sub LoadDefault()
        CountryCode = Script.DefaultCountryCode()

        Language = Script.DefaultLanguageCode()

        Quo1xMapsFolder = ""

        UseQuo1xMaps = True

        ' The four folder defaults are fixed subfolders of DocumentsFolder, and PrepareFolders can
        ' replace them with redirect paths and create them.
        MapsFolder = DocumentsFolder() & "\Quo\Maps"

        FormTransparencyEnabled = False
        FormTransparencyValue = 0.5

        MapInterpolation = 0

        MapBuffer = 50

        MiniMapDynamic = False
        MiniMapStretch = False

        Layers1Smoothing = 4
        Layers2Smoothing = 4
        DrawingSmoothing = 4
        RealTimeSmoothing = 4
        PluginsSmoothing = 4

        DisplayAltitudeId = 1
        DisplayDistanceId = 1
        DisplaySpeedId = 1
        DisplayAreaValueId = 1

        MouseMoveSensitivityPix = 4
        MapObjectMarkPixels = 8
        MapObjectNormalMarkColor = Color.FromArgb(50, 0, 0, 0)
        MapObjectDetectedMarkColor = Color.FromArgb(200, 255, 255, 0)

        MiniMapKey = "F7"

        ShowProjectInfo = True

        ProjectHistoryEnabled = True

        ShowTooltipOnMap = True

        ViewToolbar = True
        ViewStatusBar = True
        FormExplorerVisible = True

        DataFolder = DocumentsFolder() & "\Quo\Data"

        MonitorWidthInMillimeters = 0

        AutoSortLoadedMaps = True

        CToolRealTime = True

        CToolRealTimeOpacity = 100
        CToolBrightness = 0

        AutoSetZoomLevelOnMapLoad = True
        LockMoveToPointsOnly = True

        GradeConsideredAsLevel = 1

        SimplifyTolerance = 5

        OpenLastProjectAtStartup = False
        LastProjectAtStartup = ""

        DisplayNegativeBearing = True

        ProxyEnabled = False
        ProxyUsername = ""
        ProxyPassword = ""
        ProxyDomain = ""
        ProxyAddress = ""
        ProxyPort = 80

        FormSearchVisible = False
        FormQBrowserVisible = False
        FormGoogleEarthVisible = False

        PointNameFormat = "TIME"

        ProjectTreeCheckboxes = True

        DefaultGpsIconSize = 16

        CreateEmptyDatabaseFile = True

        ShowWelcomeScreenAtStartup = True
        ShowSpecialOffersScreenOnExit = False

        DrawMapsTilesAreas = False

        CheckForQuoDvdOnStart = True

        UseQBrowser = False

        LastImportType = "POI_TEXT"
        LastExportType = "POI_TEXT"
        LastImportFileFilterIndex = 1
        LastExportFileFilterIndex = 1

        ShowNoteInTooltipOnMap = True

        GpsIconsSelectedTabIndex = 0

        AutoRenamePointsAfterEdit = False

        ShowNewWaypointWindow = True

        ' All last-used folders start empty, matching what GetStringValue returns for a missing
        ' element.
        LastFolderQuoProject = ""
        LastFolderImportExportFile = ""
        LastFolderImportQuo1x = ""
        LastFolderImportMapImage = ""
        LastFolderOpenInstallerFile = ""
        LastFolderLoadedMapsScenario = ""
        LastFolderQuoRule = ""
        LastFolderBrowseImage = ""
        LastFolderBrowseGpsIcon = ""
        LastFolderContent = ""
        LastFolderCalibrationTool = ""
        LastFolderImportSrtm = ""
        LastFolderAdvancedPrintScript = ""

        PluginsFolder = DocumentsFolder() & "\Quo\Plugins"

        StartupPlugins = ""

        TempDownloadFolder = DocumentsFolder() & "\Quo\Temp"

        CreateProjectBakFileAfterOpen = True

        DeleteProjectsBakFilesOnExit = False

        GoogleEarthStartAtStartup = False
        GoogleMapsSyncPosition = True
        GoogleMapsSyncZoom = True
        GoogleMapsCrossLines = True

        DrawGradeConsideredAsLevelOnProfile = False
        RtePtsLabelsDispTotDistOnly = True
    End Sub


    ''' <summary>
    ''' Same lookup as GetValue but for callers that need no found or not-found flag: returns the
    ''' first match's string value, or "" when there is no match or the query throws.
    ''' </summary>
    Private Function GetStringValue(ByVal xNav As System.Xml.XPath.XPathNavigator, ByVal xPath As String) As String
        Try
            Dim m_oNodes As System.Xml.XPath.XPathNodeIterator = xNav.Select(xPath)
            If Not m_oNodes Is Nothing Then
                If m_oNodes.Count > 0 Then
                    m_oNodes.MoveNext()
                    Return m_oNodes.Current.Value
                End If
            End If

        Catch ex As Exception
            LogError(Script.CurrentMethod, Script.language_code, "", "", "", ex.Message, xPath, False)
        End Try
        ' Reached both when nothing matched and after a logged exception, so the result is never
        ' Nothing.
        Return ""
    End Function


    ''' <summary>
    ''' Marks a value as encrypted by prefixing "encrypted_" to the result of StringValueEncrypt; an
    ''' empty string, and under VB string comparison also Nothing, is returned as "" without being
    ''' encrypted.
    ''' </summary>
    Private Function EncryptString(ByVal a As String) As String
        If a = "" Then Return ""
        Return "encrypted_" & StringValueEncrypt(a)
    End Function

    ''' <summary>
    ''' Reverses EncryptString for values that carry the "encrypted_" prefix and returns any other
    ''' value unchanged, so plain text in the file is accepted and gets encrypted by the next Save.
    ''' </summary>
    Private Function DecryptString(ByVal a As String) As String
        ' IndexOf returning 0 means the text starts with the prefix; a value with the prefix
        ' elsewhere is treated as plain text.
        If a.IndexOf("encrypted_") = 0 Then
            a = a.Replace("encrypted_", "")
            Return StringValueDecrypt(a)
        End If
        ' Covers the empty string too, since an empty proxy field is saved as "" by EncryptString.
        Return a
    End Function


    ''' <summary>
    ''' Reads a form's saved left, top, width and height from its own XML file into the ByRef
    ''' arguments and returns True only if all four were found. The file name comes from the form's
    ''' Tag for the main form and from its Name otherwise, while the root element is always the
    ''' form's Name; sizes below 1 become 100, and on a single screen an off-screen position is
    ''' moved back near the main window.
    ''' </summary>
    Public Function LoadFormSettings(ByVal f As Form, ByRef Left As Integer, ByRef Top As Integer, ByRef Width As Integer, ByRef Height As Integer) As Boolean
        Dim settingsPath As String = ""
        ' String.Compare with True ignores case, so "FRMMAIN" also takes the Tag-based file name;
        ' f.Tag is joined with "+", so the Tag must hold text for the path to be built.
        If String.Compare(f.Name, "frmMain", True) = 0 Then
            settingsPath = ApplicationDataFolder() + "\" + f.Tag + WINFILE
        Else
            settingsPath = ApplicationDataFolder() & "\" & f.Name & WINFILE
        End If

        ' A missing file returns False without touching the arguments, so callers keep their own
        ' starting bounds.
        If Not IO.File.Exists(settingsPath) Then
            Return False
        End If

        Try
            Dim m_xmld As XPath.XPathDocument
            Dim m_nav As XPath.XPathNavigator
            m_xmld = New XPath.XPathDocument(settingsPath)
            m_nav = m_xmld.CreateNavigator()

            Dim m_ret As String = ""

            ' The arguments are filled one by one, so if a later element is missing the function
            ' returns False with the earlier arguments already changed.
            If GetValue(m_nav, f.Name & "/left", m_ret) Then
                Left = Val(m_ret)
            Else
                Return False
            End If

            If GetValue(m_nav, f.Name & "/top", m_ret) Then
                Top = Val(m_ret)
            Else
                Return False
            End If

            If GetValue(m_nav, f.Name & "/width", m_ret) Then
                Width = Val(m_ret)
            Else
                Return False
            End If

            If GetValue(m_nav, f.Name & "/height", m_ret) Then
                Height = Val(m_ret)
            Else
                Return False
            End If

            ' Guards against a zero or negative size from an empty or damaged element; for example
            ' a width read as 0 becomes 100.
            If Width < 1 Then Width = 100
            If Height < 1 Then Height = 100

            ' With more than one screen the position is trusted as saved, because a window on a
            ' second monitor may lie outside the primary screen's area.
            If Screen.AllScreens.Length = 1 Then
                ' The left edge is out of view when the whole window lies left of the working area
                ' or starts past its width; with the area starting at 0, width 1920 and a 400-wide
                ' window, Left -400 or 1920 is moved to 20 pixels right of frmMain, while -399 is
                ' kept.
                If Left <= Screen.PrimaryScreen.WorkingArea.Left - Width Or Left >= Screen.PrimaryScreen.WorkingArea.Width Then Left = frmMain.Left + 20
                ' Same test vertically, but the fallback places the window 40 pixels below the
                ' bottom of frmMain.mainBar instead of offsetting from frmMain itself.
                If Top <= Screen.PrimaryScreen.WorkingArea.Top - Height Or Top >= Screen.PrimaryScreen.WorkingArea.Height Then Top = frmMain.mainBar.Top + frmMain.mainBar.Height + 40
            End If

            Return True
        Catch ex As Exception
            LogError(Script.CurrentMethod, Script.language_code, "", "", "", ex.Message, "", False)

            Return False
        End Try

    End Function

    ''' <summary>
    ''' Writes a form's bounds to the XML file that LoadFormSettings reads, using the same
    ''' Tag-or-Name rule for the file name and the form's Name as root element, and returns False
    ''' after logging if writing fails.
    ''' </summary>
    Public Function SaveFormSettings(ByVal f As Form) As Boolean
        Dim settingsPath As String = ""
        If String.Compare(f.Name, "frmMain", True) = 0 Then
            settingsPath = ApplicationDataFolder() + "\" + f.Tag + WINFILE
        Else
            settingsPath = ApplicationDataFolder() & "\" & f.Name & WINFILE
        End If

        Try
            Dim fo As FileStream
            Dim w As XmlTextWriter

            ' FileMode.Create replaces any earlier file for this form on each call.
            fo = New System.IO.FileStream(settingsPath, FileMode.Create, FileAccess.Write, FileShare.Read)
            w = New XmlTextWriter(fo, Encoding.Unicode)

            w.Formatting = Formatting.Indented

            w.WriteStartDocument()
            ' The root element must equal the form's Name because LoadFormSettings builds its
            ' paths as Name & "/left" and so on.
            w.WriteStartElement(f.Name)

            ' Only a normal window reports its own bounds; for a minimized or maximized form
            ' RestoreBounds gives the size and position it returns to, so reopening does not start
            ' with the maximized or minimized size.
            If f.WindowState = FormWindowState.Normal Then

                w.WriteStartElement("left")
                w.WriteString(f.Left.ToString)
                w.WriteEndElement()

                w.WriteStartElement("top")
                w.WriteString(f.Top.ToString)
                w.WriteEndElement()

                w.WriteStartElement("width")
                w.WriteString(f.Width.ToString)
                w.WriteEndElement()

                w.WriteStartElement("height")
                w.WriteString(f.Height.ToString)
                w.WriteEndElement()

            Else
                ' Element names and order match the four lookups in LoadFormSettings.
                w.WriteStartElement("left")
                w.WriteString(f.RestoreBounds.Left.ToString)
                w.WriteEndElement()

                w.WriteStartElement("top")
                w.WriteString(f.RestoreBounds.Top.ToString)
                w.WriteEndElement()

                w.WriteStartElement("width")
                w.WriteString(f.RestoreBounds.Width.ToString)
                w.WriteEndElement()

                w.WriteStartElement("height")
                w.WriteString(f.RestoreBounds.Height.ToString)
                w.WriteEndElement()

            End If

            w.WriteEndElement()

            w.WriteEndDocument()
            w.Flush()
            w.Close()
            fo.Close()

            Return True
        Catch ex As Exception
            LogError(Script.CurrentMethod, Script.language_code, "", "", "", ex.Message, "", False)

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads an ArrayList of extra per-form data from the form's binary file, returning True only
    ''' if something other than Nothing was read. BinaryFormatter resolves each stored type through
    ''' SettingsExBinder, so a file naming any other type throws and is logged, and False is
    ''' returned; the Finally closes the stream on every path.
    ''' </summary>
    Public Function LoadFormSettingsEx(ByVal FormName As String, ByRef SettingsEx As ArrayList) As Boolean
        Dim settingsPath As String = ApplicationDataFolder() & "\" & FormName & WINSETTINGSEXFILE
        If Not IO.File.Exists(settingsPath) Then
            Return False
        End If

        Dim fo As FileStream = Nothing
        Try
            fo = New FileStream(settingsPath, FileMode.Open, FileAccess.Read)

            Dim sf As Runtime.Serialization.Formatters.Binary.BinaryFormatter
            sf = New Runtime.Serialization.Formatters.Binary.BinaryFormatter
            ' The binder is consulted for every type named in the stream before any instance is
            ' created, and it throws instead of returning a type outside its list.
            sf.Binder = New SettingsExBinder()
            ' Deserialize returns Object and the assignment to an ArrayList is converted at run
            ' time, so a stream holding some other allowed type fails here and is caught below.
            SettingsEx = sf.Deserialize(fo)

            ' A stream that held a serialized Nothing yields Nothing here, which callers see as no
            ' saved data.
            If SettingsEx Is Nothing Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            LogError(Script.CurrentMethod, Script.language_code, "", "", "", ex.Message, "", False)

            Return False
        Finally
            ' Runs after either Return, so the file is released whether reading succeeded or not.
            If fo IsNot Nothing Then fo.Close()
        End Try
    End Function

    ''' <summary>
    ''' Writes the ArrayList with BinaryFormatter to the file LoadFormSettingsEx reads, replacing
    ''' any earlier one, and returns False after logging on failure. Every object in the list must
    ''' be serializable, and to be read back its type must also pass SettingsExBinder.
    ''' </summary>
    Public Function SaveFormSettingsEx(ByVal FormName As String, ByVal SettingsEx As ArrayList) As Boolean
        Dim settingsPath As String = ApplicationDataFolder() & "\" & FormName & WINSETTINGSEXFILE
        Dim fo As FileStream = Nothing
        Try
            fo = New FileStream(settingsPath, FileMode.Create, FileAccess.Write)
            Dim sf As Runtime.Serialization.Formatters.Binary.BinaryFormatter
            ' No binder is needed when writing; the type check applies only in LoadFormSettingsEx.
            sf = New Runtime.Serialization.Formatters.Binary.BinaryFormatter
            sf.Serialize(fo, SettingsEx)
            ' Errors while closing are ignored so that a completed Serialize still returns True.
            Try
                fo.Close()
                fo.Dispose()
            Catch
            End Try
            Return True
        Catch ex As Exception
            LogError(Script.CurrentMethod, Script.language_code, "", "", "", ex.Message, "", False)

            Return False
        End Try
    End Function


    'Only simple values, lists and this program's own types may be read back from a settings file
    Private NotInheritable Class SettingsExBinder
        Inherits Runtime.Serialization.SerializationBinder

        ''' <summary>
        ''' Resolves the type named in the stream and throws SerializationException unless IsAllowed
        ''' accepts it; returning the type is what lets BinaryFormatter go on to build the object.
        ''' </summary>
        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            ' Passing False makes Type.GetType return Nothing for an unknown type instead of
            ' throwing, so unknown and disallowed types end in the same exception below.
            Dim t As Type = Type.GetType(typeName & ", " & assemblyName, False)
            ' OrElse stops at Nothing, so IsAllowed never receives a missing type.
            If t Is Nothing OrElse Not IsAllowed(t) Then
                Throw New Runtime.Serialization.SerializationException("Type not allowed: " & typeName)
            End If
            Return t
        End Function

        ''' <summary>
        ''' Decides whether a resolved type may be read back: arrays by their element type, then any
        ''' type from this assembly, primitives and enums, and finally a fixed list of Object,
        ''' String, Decimal, DateTime and ArrayList.
        ''' </summary>
        Private Shared Function IsAllowed(ByVal t As Type) As Boolean
            ' Recursion handles nested arrays too: String()() checks String() and then String, so
            ' both are allowed, while an array of a type not on the list is refused.
            If t.IsArray Then Return IsAllowed(t.GetElementType())
            ' Admits every type of this assembly, such as sSetting, whatever its fields hold;
            ' those fields' own types are checked when the stream names them.
            If t.Assembly Is GetType(cSettings).Assembly Then Return True
            If t.IsPrimitive OrElse t.IsEnum Then Return True
            ' Any generic collection such as List(Of String) is refused, since only ArrayList is
            ' on this list; storing one through SaveFormSettingsEx makes the later load fail.
            Return t Is GetType(Object) OrElse t Is GetType(String) OrElse t Is GetType(Decimal) OrElse
                t Is GetType(DateTime) OrElse t Is GetType(ArrayList)
        End Function
    End Class

    ''' <summary>
    ''' Names that other classes read from cSettings: the registry branch under HKEY_CURRENT_USER, the separator
    ''' of a map's menu path (cMap.FullName), the import/export code of GPX (frmBatchConverter's default), the
    ''' extension of project files (the one cPublic.RunFile opens) and the sections that LogError records.
    ''' </summary>
    Public Const REGHKEY As String = "Software"
    Public Const PathSeparator As String = "\"
    Public Const ImportExportGPXName As String = "gpx"
    Public Const ProjectFileExtension As String = ".qt2"
    Public Const ErrorLogSectionMinor As String = "Minor"
    Public Const ErrorLogSectionFormLoad As String = "FormLoad"

End Class
