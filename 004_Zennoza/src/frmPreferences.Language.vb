' Fills the preferences form with text in the user's current language. One routine sets the
' captions from numbered entries looked up through goPublic.GetLanguageValue, and the others fill
' the profile, language, interpolation and map-type drop-downs. The profile and language lists are
' read from XML files in the application data folder. Each list is narrowed to the section named
' after goPublic.Settings.Language, and the entry that matches the current setting is preselected.
' The combo fillers also store the starting selection in each box's Tag.
Imports System.Xml
Imports System.Xml.Serialization
Imports Crownwood.DotNetMagic2005
Imports Crownwood.DotNetMagic2005.Controls
Imports Crownwood.DotNetMagic2005.Menus
Imports VeldaRix
Imports System.Xml.XPath

Partial Public Class frmPreferences
    Inherits System.Windows.Forms.Form

#Region "Language format"


#Region " Form properties "


    ''' <summary>
    ''' Sets each caption by text ID. The first argument picks the entry, and the seven strings
    ''' after it are passed empty except where a value has to be filled into the text.
    ''' </summary>
    Private Sub LanguageUpdate_ControlsText()
        Me.Text = goPublic.GetLanguageValue(714, "", "", "", "", "", "", "")                                    'Preferences
        btnOK.Text = goPublic.GetLanguageValue(384, "", "", "", "", "", "", "")                                 'OK
        btnCancel.Text = goPublic.GetLanguageValue(374, "", "", "", "", "", "", "")                             'Cancel

        ' Tab pages take their caption through Title rather than Text.
        Me.tabGeneral.Title = goPublic.GetLanguageValue(990, "", "", "", "", "", "", "")                        'General 
        Me.tabGraphics.Title = goPublic.GetLanguageValue(991, "", "", "", "", "", "", "")                       'Graphics
        Me.tabFolders.Title = goPublic.GetLanguageValue(992, "", "", "", "", "", "", "")                        'Folders
        Me.tabInternet.Title = goPublic.GetLanguageValue(1342, "", "", "", "", "", "", "")                      'Internet
        Me.tabStartup.Title = goPublic.GetLanguageValue(1574, "", "", "", "", "", "", "")                       'Startup

        'startup tab
        Me.lbApplicationProfile.Text = goPublic.GetLanguageValue(1576, "", "", "", "", "", "", "")              'Profile
        Me.lbApplicationLanguage.Text = goPublic.GetLanguageValue(685, "", "", "", "", "", "", "")              'Language
        Me.lbLangInfo.Text = goPublic.GetLanguageValue(690, "", "", "", "", "", "", "")                         'See options section for language updates. 
        Me.lbWindowTransparencyValue.Text = goPublic.GetLanguageValue(687, "", "", "", "", "", "", "")          'Transparency (5-100%)
        Me.lbMonitorWidth.Text = goPublic.GetLanguageValue(688, "", "", "", "", "", "", "")                     'Monitor width 
        Me.lbGradeConsideredAsLevelCap.Text = goPublic.GetLanguageValue(826, "", "", "", "", "", "", "")        'Grades below this will be considered as level (5-15%)
        Me.lbSimplifyToleranceCap.Text = goPublic.GetLanguageValue(1304, "", "", "", "", "", "", "")            'Point simplify tolerance (0-5m)
        Me.chkShowTooltipOnMap.Text = goPublic.GetLanguageValue(686, "", "", "", "", "", "", "")                'Show tooltips on map
        Me.chkAutoSortLoadedMaps.Text = goPublic.GetLanguageValue(1227, "", "", "", "", "", "", "")             'Sort loaded maps in project tree
        Me.chkAutoSetZoomLevelOnMapLoad.Text = goPublic.GetLanguageValue(1291, "", "", "", "", "", "", "")      'Set zoom level based on loaded maps after project load
        Me.chkLockMoveToPointsOnly.Text = goPublic.GetLanguageValue(937, "", "", "", "", "", "", "")            'Snap to nearby points when editing
        Me.chkOpenLastProjectAtStartup.Text = goPublic.GetLanguageValue(1305, "", "", "", "", "", "", "")       'Open last project on startup
        Me.chkDisplayNegativeBearing.Text = goPublic.GetLanguageValue(1325, "", "", "", "", "", "", "")         'Display negative bearings
        Me.chkProjectTreeCheckboxes.Text = goPublic.GetLanguageValue(1381, "", "", "", "", "", "", "")          'Show Project Tree Checkboxes
        ' This is the only call here that passes a second argument. The application name from
        ' goPublic.Script, converted with CStr, goes in for the <AppName> part shown in the
        ' trailing comment.
        Me.chkCheckForQuoDVD.Text = goPublic.GetLanguageValue(1459, CStr(goPublic.Script.AppName), "", "", "", "", "", "")  'Check for Quo map installer when starting <AppName>... 
        Me.chkShowNoteInTooltipOnMap.Text = goPublic.GetLanguageValue(1492, "", "", "", "", "", "", "")         'Show notes in point tooltips
        Me.chkAutoRenamePointsAfterEdit.Text = goPublic.GetLanguageValue(1557, "", "", "", "", "", "", "")      'Automatically rename points after edit
        Me.chkShowNewWaypointWindow.Text = goPublic.GetLanguageValue(1560, "", "", "", "", "", "", "")          'Show dialog for new points 
        Me.chkCreateProjectBakFile.Text = goPublic.GetLanguageValue(1636, "", "", "", "", "", "", "")           'Make a backup copy of projects
        Me.chkDeleteProjectsBakFiles.Text = goPublic.GetLanguageValue(1637, "", "", "", "", "", "", "")         'Delete backup copy of projects when deleting project

        Me.gbQuo1xMaps.Text = goPublic.GetLanguageValue(1075, "", "", "", "", "", "", "")                       'Quo 1.x Maps
        Me.chkUseQuo1xMaps.Text = goPublic.GetLanguageValue(1074, "", "", "", "", "", "", "")                   'Use Quo 1.x Maps

        'Drawing
        Me.gbMaps.Text = goPublic.GetLanguageValue(689, "", "", "", "", "", "", "")                             'Maps
        Me.lbMapsInterpolation.Text = goPublic.GetLanguageValue(691, "", "", "", "", "", "", "")                'Interpolation quality
        Me.lbMapBuffer.Text = goPublic.GetLanguageValue(700, "", "", "", "", "", "", "")                        'Map buffer
        Me.lbMapBufferMin.Text = goPublic.GetLanguageValue(701, "", "", "", "", "", "", "")                     '(Min: 0%)
        Me.lbMapBufferMax.Text = goPublic.GetLanguageValue(702, "", "", "", "", "", "", "")                     '(Max: 200%)
        Me.lbMapBufferInfo.Text = goPublic.GetLanguageValue(703, "", "", "", "", "", "", "")                    'How much extra of the loaded map to buffer before updating.
        Me.btnClearMapBuffer.Text = goPublic.GetLanguageValue(1331, "", "", "", "", "", "", "")                 'Clear map buffer 
        Me.gbDrawing.Text = goPublic.GetLanguageValue(706, "", "", "", "", "", "", "")                          'Drawing 
        Me.lbMapObjects.Text = goPublic.GetLanguageValue(707, "", "", "", "", "", "", "")                       'Map objects
        Me.lbRealTimeObjects.Text = goPublic.GetLanguageValue(708, "", "", "", "", "", "", "")                  'Real time objects

        'Plugins
        Me.lbPlugins.Text = goPublic.GetLanguageValue(40, "", "", "", "", "", "", "")                           'Plugins

        'Folders
        Me.lbFoldersInfo.Text = goPublic.GetLanguageValue(993, "", "", "", "", "", "", "")                       'The chosen folder must contain at least 100 MB of free space. 
        Me.gbMapsFolder.Text = goPublic.GetLanguageValue(994, "", "", "", "", "", "", "")                        'Maps
        Me.gbDataFolder.Text = goPublic.GetLanguageValue(995, "", "", "", "", "", "", "")                        'Data
        ' The plugins folder group has its own text ID, 1568.
        Me.gbPluginsFolder.Text = goPublic.GetLanguageValue(1568, "", "", "", "", "", "", "")

        ' Text 663 is shared by every Browse button on the form, including the one for the
        ' temporary download folder below, so one translation covers them all.
        Me.btnBrowseQuo1xMapsFolder.Text = goPublic.GetLanguageValue(663, "", "", "", "", "", "", "")                'Browse
        Me.btnBrowseMapsFolder.Text = goPublic.GetLanguageValue(663, "", "", "", "", "", "", "")                'Browse
        Me.btnBrowseDataFolder.Text = goPublic.GetLanguageValue(663, "", "", "", "", "", "", "")                'Browse
        Me.btnBrowsePluginsFolder.Text = goPublic.GetLanguageValue(663, "", "", "", "", "", "", "")

        'Proxy
        Me.gbProxy.Text = goPublic.GetLanguageValue(1343, "", "", "", "", "", "", "")                           'Proxy server
        Me.chkUseProxyServer.Text = goPublic.GetLanguageValue(1344, "", "", "", "", "", "", "")                 'Use proxy server 
        Me.lbProxyAddress.Text = goPublic.GetLanguageValue(1345, "", "", "", "", "", "", "")                    'Address
        Me.lbProxyPort.Text = goPublic.GetLanguageValue(1346, "", "", "", "", "", "", "")                       'Port
        Me.lbProxyUsername.Text = goPublic.GetLanguageValue(1347, "", "", "", "", "", "", "")                   'Username
        Me.lbProxyPassword.Text = goPublic.GetLanguageValue(1348, "", "", "", "", "", "", "")                   'Password
        Me.lbProxyDomain.Text = goPublic.GetLanguageValue(1349, "", "", "", "", "", "", "")                     'Domain

        'Temp download folder
        Me.gbTempDownloadFolder.Text = goPublic.GetLanguageValue(1625, "", "", "", "", "", "", "")              'Temporary download folder
        ' Reuses text 1331, the same entry shown on the Clear map buffer button.
        Me.btnClearTempDownloadFolder.Text = goPublic.GetLanguageValue(1331, "", "", "", "", "", "", "")
        Me.btnBrowseTempDownloadFolder.Text = goPublic.GetLanguageValue(663, "", "", "", "", "", "", "")        'Browse
        Me.chkGoogleEarthStartAtStartup.Text = goPublic.GetLanguageValue(1718, "", "", "", "", "", "", "")      'Start new Google Earth map when starting application

    End Sub

    ''' <summary>
    ''' Builds the profile drop-down from ApplicationProfiles.xml and preselects the profile whose
    ''' country code matches goPublic.Settings.CountryCode.
    ''' </summary>
    Private Sub LanguageUpdate_PopulateApplicationProfileComboBox()
        ' BeginUpdate holds off repainting until EndUpdate, so the box is not redrawn for every
        ' item added.
        cmbApplicationProfile.BeginUpdate()
        cmbApplicationProfile.Items.Clear()

        ' ApplicationDataFolder ends without a path separator.
        Dim profilesXmlPath As String = goPublic.ApplicationDataFolder() & "\ApplicationProfiles.xml"
        Dim xmlDoc As XPathDocument = New XPathDocument(profilesXmlPath)
        Dim xmlNav As XPathNavigator = xmlDoc.CreateNavigator
        ' This selection is used only for its Count. For a Language value of X it counts every
        ' child of /ApplicationProfiles/Language-X, whatever the children are named.
        Dim xmlNodes As XPathNodeIterator = xmlNav.Select("/ApplicationProfiles/Language-" & goPublic.Settings.Language & "/*")
        Dim xmlNode As XPathNodeIterator = Nothing
        Dim profileName, countryCode As String
        Dim iAdd, iToSelect As Integer
        iAdd = 0
        iToSelect = 0

        ' Children are fetched by name, ItemNo1 through ItemNoN, where N is the child count. The
        ' file must therefore number them from 1 with no gaps for every entry to be read, and the
        ' list order follows those numbers, not document order.
        For i As Integer = 1 To xmlNodes.Count
            xmlNode = xmlNav.Select("/ApplicationProfiles/Language-" & goPublic.Settings.Language & "/ItemNo" & i.ToString)
            xmlNode.MoveNext()
            ' The Text attribute is what the user sees, and CountryCode is the value compared
            ' against the saved setting.
            profileName = xmlNode.Current.GetAttribute("Text", "")
            countryCode = xmlNode.Current.GetAttribute("CountryCode", "")

            ' Items.Add returns the new item's index, which is kept so the match below can point
            ' at it. cListItem pairs the shown name with its country code.
            iAdd = cmbApplicationProfile.Items.Add(New cListItem(profileName, countryCode))

            ' Later matches overwrite earlier ones. With codes A, B, A and a setting of A,
            ' iToSelect ends at 2. With no match it stays 0, the first entry.
            If goPublic.Settings.CountryCode = countryCode Then
                iToSelect = iAdd
            End If
        Next

        ' Index 0 is set even when nothing matched, so the file's section needs at least one
        ' entry.
        cmbApplicationProfile.SelectedIndex = iToSelect
        cmbApplicationProfile.EndUpdate()
    End Sub

    ''' <summary>
    ''' Builds the language drop-down the same way as the profile list, but from Languages.xml,
    ''' comparing each item's Value attribute with the current language code.
    ''' </summary>
    Private Sub LanguageUpdate_PopulateLanguageCombo()
        cmbApplicationLanguage.BeginUpdate()
        cmbApplicationLanguage.Items.Clear()

        Dim languagesPath As String = goPublic.ApplicationDataFolder() & "\Languages.xml"
        Dim xmlDoc As XPathDocument = New XPathDocument(languagesPath)
        Dim xmlNav As XPathNavigator = xmlDoc.CreateNavigator

        ' The section read is itself chosen by Settings.Language, so language names appear in the
        ' current language.
        Dim xmlNodes As XPathNodeIterator = xmlNav.Select("/Languages/Language-" & goPublic.Settings.Language & "/*")  'get the items of the current languge
        Dim xmlNode As XPathNodeIterator = Nothing
        Dim text, value As String
        Dim i, i_add, i_Select As Integer
        i_add = 0
        i_Select = 0
        For i = 1 To xmlNodes.Count
            ' Element names here are lowercase itemno, unlike ItemNo in the profile file. XPath
            ' names are case-sensitive, so each file has to keep its own spelling.
            xmlNode = xmlNav.Select("/Languages/Language-" & goPublic.Settings.Language & "/itemno" & i.ToString)
            xmlNode.MoveNext()
            text = xmlNode.Current.GetAttribute("Text", "")
            value = xmlNode.Current.GetAttribute("Value", "")
            i_add = cmbApplicationLanguage.Items.Add(New cListItem(text, value))    'add item
            ' The item whose Value equals the current language code is preselected. If no item
            ' matches, the first one is chosen, and if several match, the last one wins.
            If goPublic.Settings.Language = value Then
                i_Select = i_add
            End If
        Next
        cmbApplicationLanguage.SelectedIndex = i_Select
        cmbApplicationLanguage.EndUpdate()
    End Sub
    ''' <summary>
    ''' Fills eight entries from consecutive text IDs 692 to 699, so the combo index equals the
    ''' stored setting. For example, a MapInterpolation of 3 shows the text of ID 695. The setting
    ''' must be within 0 to 7 for the selection to succeed.
    ''' </summary>
    Private Sub LanguageUpdate_Load_cmbMapsInterpolation()
        cmbMapsInterpolation.Items.Clear()

        For i As Integer = 0 To 7
            cmbMapsInterpolation.Items.Add(goPublic.GetLanguageValue(692 + i, "", "", "", "", "", "", ""))
        Next i

        cmbMapsInterpolation.SelectedIndex = goPublic.Settings.MapInterpolation
        ' Tag keeps the loaded value alongside the selection.
        cmbMapsInterpolation.Tag = goPublic.Settings.MapInterpolation
    End Sub
    ''' <summary>
    ''' Shared filler for any combo that offers the five choices with IDs 709 to 713. The caller's
    ''' iSelectedIndex is both selected and stored in Tag, and it has to be in the range 0 to 4.
    ''' </summary>
    Private Sub LanguageUpdate_Load_Combo(ByVal cmb As ComboBox, ByVal iSelectedIndex As Integer)
        cmb.Items.Clear()

        For i As Integer = 0 To 4           '709 - 713  Map, Imagery, Terrain, Historical, Open Street Map
            cmb.Items.Add(goPublic.GetLanguageValue(709 + i, "", "", "", "", "", "", ""))
        Next i

        ' Index 2, for example, selects the text of ID 711.
        cmb.SelectedIndex = iSelectedIndex
        cmb.Tag = iSelectedIndex
    End Sub
#End Region

#End Region

End Class
