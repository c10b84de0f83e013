' Holds the map screen's view state and display settings, and stores them on disk. Load reads
' MapScreen.xml from the application data folder through XPath and falls back to
' LoadDefaultMapScreenCFG's values when the file is absent or cannot be read. Save writes the same
' elements back. The browsable properties, with their localized attributes, let a property grid
' edit the settings, and several setters clamp the value they receive. SetPreviousMapView and
' GetPreviousMapView keep a one-step snapshot of the view that can be swapped back and forth. The
' Loaded Maps region works on the shared Maps, LoadedMaps and UserMaps collections: it records the
' loaded maps and their flags in LoadedMaps.xml in the same way, and it writes and reads a binary
' scenario file that also carries user maps.
Option Strict Off
Option Explicit On

Imports Crownwood.DotNetMagic.Menus
Imports Crownwood.DotNetMagic.Common
Imports Crownwood.DotNetMagic.Controls
Imports System.ComponentModel
Imports System.Xml

''' <summary>
''' DefaultProperty makes a PropertyGrid select MapBrightness first when an instance of this class
''' is shown in it.
''' </summary>
<DefaultProperty("MapBrightness")>
Public Class cMapScreen
    Private _FormState As FormWindowState
    Private _CrdSysId As Integer
    Private _DisplayCrdSysId As Integer
    ''' <summary>
    ''' _X1, _Y1, _X2, _Y2, _Xpix, _Ypix, _ZoomMin, _ZoomMax and _ZoomStep are neither loaded nor
    ''' saved here. They start at zero on every run and change only through their properties, or
    ''' through GetPreviousMapView in the case of _ZoomStep.
    ''' </summary>
    Private _X1 As Double
    Private _Y1 As Double
    Private _X2 As Double
    Private _Y2 As Double
    ''' <summary>
    ''' _Xc, _Yc, _ZoomFactor and _ZoomCorrectionY are the Double settings that Save writes with "."
    ''' as the decimal separator, so that Val can read them back under any culture.
    ''' </summary>
    Private _Xc As Double
    Private _Yc As Double
    Private _Xpix As Single
    Private _Ypix As Single
    Private _ZoomMin As Double
    Private _ZoomMax As Double
    Private _ZoomFactor As Double
    Private _ZoomStep As Double
    Private _ZoomCorrectionY As Double
    Private _SyncType As Integer
    Private _SmoothPan As Boolean
    Private _SyncHueMin As Integer
    Private _SyncHueMax As Integer
    Private _MapBrightness As Integer
    Private _MapBackgroundColor As Color
    ''' <summary>
    ''' Set to True only by SetPreviousMapView or by the PreviousMapView setter. Until
    ''' SetPreviousMapView first runs, the four _Prev fields below are zero, and GetPreviousMapView
    ''' would copy those zeros straight into the view fields.
    ''' </summary>
    Private _PreviousMapView As Boolean = False
    Private _PrevXc As Double
    Private _PrevYc As Double
    Private _PrevZoomFactor As Double
    Private _PrevZoomStep As Double
    ''' <summary>
    ''' _MouseCursor and _MagnifierType hold display text. Save stores them through
    ''' PropertyStringToLangId, and Load turns the stored form back into text with
    ''' LangIdToPropertyString.
    ''' </summary>
    Private _MouseCursor As String
    Private _CrossLines As Boolean
    Private _CrossLinesColor As Color
    Private _UseMagnifier As Boolean
    Private _MagnifierType As String
    Private _UseInPicture As Boolean
    Private _SyncMouseToColor As Boolean
    Private _MapRulerEnabled As Boolean
    Private _MapRulerValue As Integer
    Private _MapRulerColor As Color
    Private _MapRulerTransparency As Integer
    Private _ReliefShadingEnabled As Boolean
    Private _ReliefShadingIntensity As Integer
    Private _OSGridEnabled As Boolean
    Private _OSGridLineWidthL As Integer
    Private _OSGridLineColorL As Color
    Private _OSGridLineWidthS As Integer
    Private _OSGridLineColorS As Color
    ''' <summary>
    ''' Load builds this Font again from three separately stored parts: the family name, the size
    ''' and the style integer.
    ''' </summary>
    Private _OSGridTextFont As Font
    Private _OSGridTextColor As Color
    Private _OSGridTextBgndColor As Color
    ''' <summary>
    ''' Load clamps this value to 0..255. The OSGridTextBgndTransparency setter stores it unchanged.
    ''' </summary>
    Private _OSGridTextBgndTransparency As Integer

    ' Names of the settings files and of their XML elements (Load's XPaths: /Quo/MapScreen/...).
    Private Const msModuleName As String = "Quo"
    ''' <summary>
    ''' Each file name starts with a backslash because it is appended directly to
    ''' ApplicationDataFolder(), which gives the folder followed by "\MapScreen.xml".
    ''' </summary>
    Private Const msCfgFileMapScreen As String = "\MapScreen.xml"
    Private Const msCfgFileLoadedMaps As String = "\LoadedMaps.xml"
    ''' <summary>
    ''' Save uses these constants for the element names, but Load spells the same names out in
    ''' literal XPath strings. Renaming one element therefore needs a matching edit in both methods,
    ''' or Load silently falls back to that setting's default.
    ''' </summary>
    Private Const msCfgEleMapScreen As String = "MapScreen"
    Private Const msCfgEleScreenXc As String = "Xc"
    Private Const msCfgEleScreenYc As String = "Yc"
    Private Const msCfgEleScreenZoomFactor As String = "ZoomFactor"
    Private Const msCfgEleScreenZoomCorrectionY As String = "ZoomCorrectionY"
    Private Const msCfgEleScreenCrdSysId As String = "CrdSysId"
    Private Const msCfgEleScreenDisplayCrdSysId As String = "DisplayCrdSysId"
    Private Const msCfgEleMiscSmoothPan As String = "SmoothPan"
    Private Const msCfgEleMouseAndCursorMouseCursor As String = "MouseCursor"
    Private Const msCfgEleMouseAndCursorCrossLines As String = "CrossLines"
    Private Const msCfgEleMouseAndCursorCrossLinesColor As String = "CrossLinesColor"
    Private Const msCfgEleMagnifierUseMagnifier As String = "UseMagnifier"
    Private Const msCfgEleMagnifierMagnifierType As String = "MagnifierType"
    Private Const msCfgEleMagnifierUseInPicture As String = "UseInPicture"
    Private Const msCfgEleMiscMapBackgroundColor As String = "MapBackgroundColor"
    Private Const msCfgEleMiscMapBrightness As String = "MapBrightness"
    Private Const msCfgEleSyncSyncMouseToColor As String = "SyncMouseToColor"
    Private Const msCfgEleSyncSyncType As String = "SyncType"
    Private Const msCfgEleSyncSyncHueMin As String = "SyncHueMin"
    Private Const msCfgEleSyncSyncHueMax As String = "SyncHueMax"
    Private Const msCfgEleMapRulerEnabled As String = "MapRulerEnabled"
    Private Const msCfgEleMapRulerValue As String = "MapRulerValue"
    Private Const msCfgEleMapRulerColor As String = "MapRulerColor"
    Private Const msCfgEleMapRulerTransparency As String = "MapRulerTransparency"
    Private Const msCfgEleReliefShadingEnabled As String = "ReliefShadingEnabled"
    Private Const msCfgEleReliefShadingIntensity As String = "ReliefShadingIntensity"
    Private Const msCfgEleOSGridEnabled As String = "OSGridEnabled"
    Private Const msCfgEleOSGridLineWidthL As String = "OSGridLineWidthL"
    Private Const msCfgEleOSGridLineColorL As String = "OSGridLineColorL"
    Private Const msCfgEleOSGridLineWidthS As String = "OSGridLineWidthS"
    Private Const msCfgEleOSGridLineColorS As String = "OSGridLineColorS"
    Private Const msCfgEleOSGridTextFontName As String = "OSGridTextFontName"
    Private Const msCfgEleOSGridTextFontSize As String = "OSGridTextFontSize"
    Private Const msCfgEleOSGridTextFontStyle As String = "OSGridTextFontStyle"
    Private Const msCfgEleOSGridTextColor As String = "OSGridTextColor"
    Private Const msCfgEleOSGridTextBgndColor As String = "OSGridTextBgndColor"
    Private Const msCfgEleOSGridTextBgndTransparency As String = "OSGridTextBgndTransparency"
    ''' <summary>
    ''' In LoadedMaps.xml each loaded map is one Map element under the Quo root. Its settings are
    ''' the attributes named below, which both SaveLoadedMaps and LoadLoadedMaps use.
    ''' </summary>
    Private Const msCfgEleLoadedMapsRoot As String = "Map"
    Private Const msCfgEleLoadedMapsMapKey As String = "Key"
    Private Const msCfgEleLoadedMapsVisible As String = "Visible"
    Private Const msCfgEleLoadedMapsUseInPicture As String = "UseInPicture"
    Private Const msCfgEleLoadedMapsForceZoomIn As String = "ForceZoomIn"
    Private Const msCfgEleLoadedMapsForceZoomOut As String = "ForceZoomOut"
    Private Const msCfgEleLoadedMapsOpacity As String = "Opacity"
    Private Const msCfgEleLoadedMapsDrawTiles As String = "DrawTiles"
    Private Const msCfgEleLoadedMapsOfflineMode As String = "OfflineMode"
    ' The first string of a loaded-maps scenario file (*.mps), and the log text for another one.
    Private Const mnQuoVersion As String = "QUOMAPSCENARIO35"
    Private Const gnScript_Err204_Txt As String = "Not a loaded maps scenario file of this version"

    Public Sub Dispose()
    End Sub

#Region "Load Settings"
    ''' <summary>
    ''' Each setting is read separately, so a missing element only puts that one setting back to its
    ''' default. Any exception inside the Try resets every setting through LoadDefaultMapScreenCFG
    ''' and discards the values already read. Causes include a malformed file, a DTD, or Boolean
    ''' text that cannot be converted.
    ''' </summary>
    Public Sub Load()
        Dim sPath As String = ApplicationDataFolder() & msCfgFileMapScreen
        ' When the file is missing (for example on the first run), the defaults are applied
        ' without writing a log entry.
        If Not System.IO.File.Exists(sPath) Then
            LoadDefaultMapScreenCfg()
        Else
            Try
                Dim xSettings As New XmlReaderSettings()
                ' With DTDs prohibited, a file that contains one throws an XmlException, and the
                ' Catch below turns that into the defaults. With no XmlResolver, no external
                ' references are fetched while parsing.
                xSettings.DtdProcessing = DtdProcessing.Prohibit
                xSettings.XmlResolver = Nothing
                Dim xDoc As XPath.XPathDocument
                ' The XPathDocument loads the whole file into memory, so the Using block can close
                ' the reader at once and the navigator still works afterwards.
                Using xReader As XmlReader = XmlReader.Create(sPath, xSettings)
                    xDoc = New XPath.XPathDocument(xReader)
                End Using
                Dim xNav As XPath.XPathNavigator = xDoc.CreateNavigator()
                Dim sValue As String = ""
                If GetValue(xNav, "/Quo/MapScreen/Xc", sValue) = True Then
                    ' Val reads the leading number and always treats "." as the decimal separator,
                    ' which matches how Save writes Doubles. "12.5" gives 12.5, and text that does
                    ' not start with a number gives 0 instead of throwing.
                    _Xc = Val(sValue)
                Else
                    _Xc = 0
                End If
                If GetValue(xNav, "/Quo/MapScreen/Yc", sValue) = True Then
                    _Yc = Val(sValue)
                Else
                    _Yc = 0
                End If
                If GetValue(xNav, "/Quo/MapScreen/ZoomFactor", sValue) = True Then
                    _ZoomFactor = Val(sValue)
                Else
                    ' Every Else default in this method repeats the value set in
                    ' LoadDefaultMapScreenCFG, so a changed default has to be changed in both
                    ' places.
                    _ZoomFactor = 0.0001
                End If
                If GetValue(xNav, "/Quo/MapScreen/ZoomCorrectionY", sValue) = True Then
                    _ZoomCorrectionY = Val(sValue)
                Else
                    _ZoomCorrectionY = 1
                End If
                If GetValue(xNav, "/Quo/MapScreen/CrdSysId", sValue) = True Then
                    ' CInt rounds to the nearest integer and sends halves to the even neighbour,
                    ' so "2.5" gives 2 and "3.5" gives 4.
                    _CrdSysId = CInt(Val(sValue))
                Else
                    _CrdSysId = 100
                End If
                If GetValue(xNav, "/Quo/MapScreen/DisplayCrdSysId", sValue) = True Then
                    _DisplayCrdSysId = CInt(Val(sValue))
                Else
                    _DisplayCrdSysId = 100
                End If
                If GetValue(xNav, "/Quo/MapScreen/SmoothPan", sValue) = True Then
                    ' Option Strict Off lets the string be converted to Boolean implicitly. "True"
                    ' and "False", as Save writes them, convert cleanly. Any other text throws,
                    ' and the Catch then resets all settings.
                    _SmoothPan = sValue
                Else
                    _SmoothPan = True
                End If
                If GetValue(xNav, "/Quo/MapScreen/MouseCursor", sValue) = True Then
                    ' The stored value is whatever PropertyStringToLangId produced in Save, and
                    ' this call turns it back into the property's display text.
                    _MouseCursor = LangIdToPropertyString(sValue)
                Else
                    _MouseCursor = GetLanguageValue(137, "", "", "", "", "", "", "")
                End If
                If GetValue(xNav, "/Quo/MapScreen/CrossLines", sValue) = True Then
                    _CrossLines = sValue
                Else
                    _CrossLines = False
                End If
                If GetValue(xNav, "/Quo/MapScreen/CrossLinesColor", sValue) = True Then
                    ' ToArgb writes a signed Integer; Color.Red, for example, is saved as -65536.
                    ' Val reads "-65536", CInt keeps that value, and FromArgb rebuilds an opaque
                    ' red.
                    _CrossLinesColor = Color.FromArgb(CInt(Val(sValue)))
                Else
                    _CrossLinesColor = Color.Red
                End If
                If GetValue(xNav, "/Quo/MapScreen/UseMagnifier", sValue) = True Then
                    _UseMagnifier = sValue
                Else
                    _UseMagnifier = False
                End If
                If GetValue(xNav, "/Quo/MapScreen/MagnifierType", sValue) = True Then
                    _MagnifierType = LangIdToPropertyString(sValue)
                Else
                    _MagnifierType = GetLanguageValue(141, "", "", "", "", "", "", "")
                End If
                If GetValue(xNav, "/Quo/MapScreen/UseInPicture", sValue) = True Then
                    _UseInPicture = sValue
                Else
                    _UseInPicture = False
                End If
                If GetValue(xNav, "/Quo/MapScreen/MapBackgroundColor", sValue) = True Then
                    _MapBackgroundColor = Color.FromArgb(CInt(Val(sValue)))
                Else
                    ' The Window system color is only the default. Once saved, it comes back as a
                    ' fixed ARGB value, so after a round trip it no longer follows later changes
                    ' to the system color.
                    _MapBackgroundColor = Color.FromKnownColor(KnownColor.Window)
                End If
                If GetValue(xNav, "/Quo/MapScreen/MapBrightness", sValue) = True Then
                    ' This value is not clamped here. Only the MapBrightness setter limits it to
                    ' -200..200.
                    _MapBrightness = CInt(Val(sValue))
                Else
                    _MapBrightness = 0
                End If
                If GetValue(xNav, "/Quo/MapScreen/SyncMouseToColor", sValue) = True Then
                    _SyncMouseToColor = sValue
                Else
                    _SyncMouseToColor = False
                End If
                If GetValue(xNav, "/Quo/MapScreen/SyncType", sValue) = True Then
                    _SyncType = CInt(Val(sValue))
                Else
                    ' SyncType, SyncHueMin and SyncHueMax are saved and loaded but hidden from the
                    ' grid, and they are stored as read with no range check.
                    _SyncType = 1
                End If
                If GetValue(xNav, "/Quo/MapScreen/SyncHueMin", sValue) = True Then
                    _SyncHueMin = CInt(Val(sValue))
                Else
                    _SyncHueMin = 0
                End If
                If GetValue(xNav, "/Quo/MapScreen/SyncHueMax", sValue) = True Then
                    _SyncHueMax = CInt(Val(sValue))
                Else
                    _SyncHueMax = 0
                End If
                If GetValue(xNav, "/Quo/MapScreen/MapRulerEnabled", sValue) = True Then
                    _MapRulerEnabled = sValue
                Else
                    _MapRulerEnabled = False
                End If
                If GetValue(xNav, "/Quo/MapScreen/MapRulerValue", sValue) = True Then
                    ' This value is not clamped here. The MapRulerValue setter limits it to
                    ' 1..10000.
                    _MapRulerValue = CInt(Val(sValue))
                Else
                    _MapRulerValue = 1000
                End If
                If GetValue(xNav, "/Quo/MapScreen/MapRulerColor", sValue) = True Then
                    _MapRulerColor = Color.FromArgb(CInt(Val(sValue)))
                Else
                    _MapRulerColor = Color.Black
                End If
                If GetValue(xNav, "/Quo/MapScreen/MapRulerTransparency", sValue) = True Then
                    _MapRulerTransparency = CInt(Val(sValue))
                Else
                    _MapRulerTransparency = 150
                End If
                If GetValue(xNav, "/Quo/MapScreen/ReliefShadingEnabled", sValue) = True Then
                    _ReliefShadingEnabled = sValue
                Else
                    _ReliefShadingEnabled = False
                End If
                If GetValue(xNav, "/Quo/MapScreen/ReliefShadingIntensity", sValue) = True Then
                    ' The same 1..10 limits as the setter apply here: "15" becomes 10 and "0"
                    ' becomes 1.
                    _ReliefShadingIntensity = CInt(Val(sValue))
                    If _ReliefShadingIntensity < 1 Then _ReliefShadingIntensity = 1
                    If _ReliefShadingIntensity > 10 Then _ReliefShadingIntensity = 10
                Else
                    _ReliefShadingIntensity = 4
                End If
                If GetValue(xNav, "/Quo/MapScreen/OSGridEnabled", sValue) = True Then
                    _OSGridEnabled = sValue
                Else
                    _OSGridEnabled = False
                End If
                If GetValue(xNav, "/Quo/MapScreen/OSGridLineWidthL", sValue) = True Then
                    ' Line widths are not clamped on load. Only the setters limit them to 0..50.
                    _OSGridLineWidthL = CInt(Val(sValue))
                Else
                    _OSGridLineWidthL = 1
                End If
                If GetValue(xNav, "/Quo/MapScreen/OSGridLineColorL", sValue) = True Then
                    _OSGridLineColorL = Color.FromArgb(CInt(Val(sValue)))
                Else
                    _OSGridLineColorL = Color.Black
                End If
                If GetValue(xNav, "/Quo/MapScreen/OSGridLineWidthS", sValue) = True Then
                    _OSGridLineWidthS = CInt(Val(sValue))
                Else
                    _OSGridLineWidthS = 1
                End If
                If GetValue(xNav, "/Quo/MapScreen/OSGridLineColorS", sValue) = True Then
                    _OSGridLineColorS = Color.FromArgb(CInt(Val(sValue)))
                Else
                    _OSGridLineColorS = Color.Black
                End If
                ' Each part of the font falls back on its own. A file that holds only an
                ' OSGridTextFontSize of "9.5" gives Tahoma, 9.5, Bold.
                Dim sFontName As String = "Tahoma"
                Dim nFontSize As Single = 12
                Dim nFontStyle As FontStyle = FontStyle.Bold
                If GetValue(xNav, "/Quo/MapScreen/OSGridTextFontName", sValue) = True Then
                    sFontName = sValue
                End If
                If GetValue(xNav, "/Quo/MapScreen/OSGridTextFontSize", sValue) = True Then
                    nFontSize = CSng(Val(sValue))
                End If
                If GetValue(xNav, "/Quo/MapScreen/OSGridTextFontStyle", sValue) = True Then
                    ' IntegerToFontStyle reverses the FontStyleToInteger conversion that Save uses
                    ' for this element.
                    nFontStyle = IntegerToFontStyle(CInt(Val(sValue)))
                End If
                _OSGridTextFont = New Font(sFontName, nFontSize, nFontStyle)
                If GetValue(xNav, "/Quo/MapScreen/OSGridTextColor", sValue) = True Then
                    _OSGridTextColor = Color.FromArgb(CInt(Val(sValue)))
                Else
                    _OSGridTextColor = Color.Black
                End If
                If GetValue(xNav, "/Quo/MapScreen/OSGridTextBgndColor", sValue) = True Then
                    _OSGridTextBgndColor = Color.FromArgb(CInt(Val(sValue)))
                Else
                    _OSGridTextBgndColor = Color.White
                End If
                If GetValue(xNav, "/Quo/MapScreen/OSGridTextBgndTransparency", sValue) = True Then
                    ' Clamped to the byte range, so "300" becomes 255 and "-4" becomes 0.
                    _OSGridTextBgndTransparency = CInt(Val(sValue))
                    If _OSGridTextBgndTransparency < 0 Then _OSGridTextBgndTransparency = 0
                    If _OSGridTextBgndTransparency > 255 Then _OSGridTextBgndTransparency = 255
                Else
                    _OSGridTextBgndTransparency = 50
                End If
            Catch ex As Exception
                ' The error is logged first. The defaults are then applied to every setting,
                ' including those already read successfully.
                LogError(Script.Name, Script.CodeLocation, msModuleName, "Load(1)", "", ex.Message, "", True)
                LoadDefaultMapScreenCfg()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Returns True and the string value of the first node that matches the XPath. An element that
    ''' exists but is empty still returns True with an empty Value, which Val turns into 0 and a
    ''' Boolean conversion rejects. An invalid XPath is caught, logged together with the path, and
    ''' returns False.
    ''' </summary>
    Private Function GetValue(xNav As XPath.XPathNavigator, xPath As String, ByRef Value As String) As Boolean
        Try
            Dim xIter As XPath.XPathNodeIterator = xNav.Select(xPath)
            If xIter Is Nothing = False Then
                ' Reading Count evaluates the expression. MoveNext then moves to the first match,
                ' so any duplicate elements after it are ignored.
                If xIter.Count > 0 Then
                    xIter.MoveNext()
                    Value = xIter.Current.Value
                    Return True
                Else
                    Value = ""
                    Return False
                End If
            End If
        Catch ex As Exception
            LogError(Script.Name, Script.ScriptMode, msModuleName, "GetValue(2)", "", ex.Message, xPath, False)
            Value = ""
            Return False
        End Try
    End Function
#End Region

#Region "Save Settings"
    ''' <summary>
    ''' FileMode.Create replaces any existing file, and FileShare.Read lets other readers open it
    ''' during the write. The output is a Quo root holding one MapScreen element with one child per
    ''' setting. The order of the children does not matter to Load, which finds each one by XPath.
    ''' </summary>
    Public Sub Save()
        Dim sPath As String = ApplicationDataFolder() & msCfgFileMapScreen
        Try
            Dim xStream As New System.IO.FileStream(sPath, System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.Read)
            ' Encoding.Unicode writes UTF-16, which the declaration from WriteStartDocument names,
            ' and XmlReader.Create in Load detects that encoding when it reads the file.
            Dim xTextWriter As New XmlTextWriter(xStream, System.Text.Encoding.Unicode)
            xTextWriter.Formatting = Xml.Formatting.Indented
            xTextWriter.WriteStartDocument()
            xTextWriter.WriteStartElement(msModuleName)
            xTextWriter.WriteStartElement(msCfgEleMapScreen)

            'AutoSave Section 
            xTextWriter.WriteStartElement(msCfgEleScreenXc)
            ' The current culture's separator is replaced with "." so Val can read the value back.
            ' Under a comma locale, 1234.5 is written as "1234,5" and saved as "1234.5".
            xTextWriter.WriteString(_Xc.ToString.Replace(DecimalSeparator, "."))
            xTextWriter.WriteEndElement()
            xTextWriter.WriteStartElement(msCfgEleScreenYc)
            xTextWriter.WriteString(_Yc.ToString.Replace(DecimalSeparator, "."))
            xTextWriter.WriteEndElement()
            xTextWriter.WriteStartElement(msCfgEleScreenZoomFactor)
            xTextWriter.WriteString(_ZoomFactor.ToString.Replace(DecimalSeparator, "."))
            xTextWriter.WriteEndElement()
            xTextWriter.WriteStartElement(msCfgEleScreenZoomCorrectionY)
            xTextWriter.WriteString(_ZoomCorrectionY.ToString.Replace(DecimalSeparator, "."))
            xTextWriter.WriteEndElement()
            xTextWriter.WriteStartElement(msCfgEleScreenCrdSysId)
            xTextWriter.WriteString(_CrdSysId.ToString)
            xTextWriter.WriteEndElement()
            xTextWriter.WriteStartElement(msCfgEleScreenDisplayCrdSysId)
            xTextWriter.WriteString(_DisplayCrdSysId.ToString)
            xTextWriter.WriteEndElement()

            'Misc Section 
            xTextWriter.WriteStartElement(msCfgEleMiscSmoothPan)
            xTextWriter.WriteString(_SmoothPan.ToString)
            xTextWriter.WriteEndElement()

            'Mouse & Cursor Section 
            xTextWriter.WriteStartElement(msCfgEleMouseAndCursorMouseCursor)
            ' The display text is converted to the stored form that LangIdToPropertyString turns
            ' back into text in Load.
            xTextWriter.WriteString(PropertyStringToLangId(_MouseCursor))
            xTextWriter.WriteEndElement()
            xTextWriter.WriteStartElement(msCfgEleMouseAndCursorCrossLines)
            xTextWriter.WriteString(_CrossLines.ToString)
            xTextWriter.WriteEndElement()
            xTextWriter.WriteStartElement(msCfgEleMouseAndCursorCrossLinesColor)
            xTextWriter.WriteString(_CrossLinesColor.ToArgb.ToString)
            xTextWriter.WriteEndElement()

            'Magnifier Section
            xTextWriter.WriteStartElement(msCfgEleMagnifierUseMagnifier)
            xTextWriter.WriteString(_UseMagnifier.ToString)
            xTextWriter.WriteEndElement()
            xTextWriter.WriteStartElement(msCfgEleMagnifierMagnifierType)
            xTextWriter.WriteString(PropertyStringToLangId(_MagnifierType))
            xTextWriter.WriteEndElement()
            xTextWriter.WriteStartElement(msCfgEleMagnifierUseInPicture)
            xTextWriter.WriteString(_UseInPicture.ToString)
            xTextWriter.WriteEndElement()

            'Misc Section 
            xTextWriter.WriteStartElement(msCfgEleMiscMapBackgroundColor)
            ' Colors are stored as the signed Integer from ToArgb, the form
            ' Color.FromArgb(CInt(Val(...))) in Load expects.
            xTextWriter.WriteString(_MapBackgroundColor.ToArgb.ToString)
            xTextWriter.WriteEndElement()
            xTextWriter.WriteStartElement(msCfgEleMiscMapBrightness)
            xTextWriter.WriteString(_MapBrightness.ToString)
            xTextWriter.WriteEndElement()

            'Sync. Settings Section
            xTextWriter.WriteStartElement(msCfgEleSyncSyncMouseToColor)
            xTextWriter.WriteString(_SyncMouseToColor.ToString)
            xTextWriter.WriteEndElement()
            xTextWriter.WriteStartElement(msCfgEleSyncSyncType)
            xTextWriter.WriteString(_SyncType.ToString)
            xTextWriter.WriteEndElement()
            xTextWriter.WriteStartElement(msCfgEleSyncSyncHueMin)
            xTextWriter.WriteString(_SyncHueMin.ToString)
            xTextWriter.WriteEndElement()
            xTextWriter.WriteStartElement(msCfgEleSyncSyncHueMax)
            xTextWriter.WriteString(_SyncHueMax.ToString)
            xTextWriter.WriteEndElement()

            'Map Ruler Section
            xTextWriter.WriteStartElement(msCfgEleMapRulerEnabled)
            xTextWriter.WriteString(_MapRulerEnabled.ToString)
            xTextWriter.WriteEndElement()
            xTextWriter.WriteStartElement(msCfgEleMapRulerValue)
            xTextWriter.WriteString(_MapRulerValue.ToString)
            xTextWriter.WriteEndElement()
            xTextWriter.WriteStartElement(msCfgEleMapRulerColor)
            xTextWriter.WriteString(_MapRulerColor.ToArgb.ToString)
            xTextWriter.WriteEndElement()
            xTextWriter.WriteStartElement(msCfgEleMapRulerTransparency)
            xTextWriter.WriteString(_MapRulerTransparency.ToString)
            xTextWriter.WriteEndElement()

            'Relief Shading
            xTextWriter.WriteStartElement(msCfgEleReliefShadingEnabled)
            xTextWriter.WriteString(_ReliefShadingEnabled.ToString)
            xTextWriter.WriteEndElement()
            xTextWriter.WriteStartElement(msCfgEleReliefShadingIntensity)
            xTextWriter.WriteString(_ReliefShadingIntensity.ToString)
            xTextWriter.WriteEndElement()

            'OS Grid Section
            xTextWriter.WriteStartElement(msCfgEleOSGridEnabled)
            xTextWriter.WriteString(_OSGridEnabled.ToString)
            xTextWriter.WriteEndElement()
            xTextWriter.WriteStartElement(msCfgEleOSGridLineWidthL)
            xTextWriter.WriteString(_OSGridLineWidthL.ToString)
            xTextWriter.WriteEndElement()
            xTextWriter.WriteStartElement(msCfgEleOSGridLineColorL)
            xTextWriter.WriteString(_OSGridLineColorL.ToArgb.ToString)
            xTextWriter.WriteEndElement()
            xTextWriter.WriteStartElement(msCfgEleOSGridLineWidthS)
            xTextWriter.WriteString(_OSGridLineWidthS.ToString)
            xTextWriter.WriteEndElement()
            xTextWriter.WriteStartElement(msCfgEleOSGridLineColorS)
            xTextWriter.WriteString(_OSGridLineColorS.ToArgb.ToString)
            xTextWriter.WriteEndElement()
            xTextWriter.WriteStartElement(msCfgEleOSGridTextFontName)
            ' Only the font's name, size and style are stored. Any other Font property comes back
            ' as the Font constructor's default after Load.
            xTextWriter.WriteString(_OSGridTextFont.Name)
            xTextWriter.WriteEndElement()
            xTextWriter.WriteStartElement(msCfgEleOSGridTextFontSize)
            xTextWriter.WriteString(_OSGridTextFont.Size.ToString.Replace(DecimalSeparator, "."))
            xTextWriter.WriteEndElement()
            xTextWriter.WriteStartElement(msCfgEleOSGridTextFontStyle)
            xTextWriter.WriteString(FontStyleToInteger(_OSGridTextFont.Style).ToString)
            xTextWriter.WriteEndElement()
            xTextWriter.WriteStartElement(msCfgEleOSGridTextColor)
            xTextWriter.WriteString(_OSGridTextColor.ToArgb.ToString)
            xTextWriter.WriteEndElement()
            xTextWriter.WriteStartElement(msCfgEleOSGridTextBgndColor)
            xTextWriter.WriteString(_OSGridTextBgndColor.ToArgb.ToString)
            xTextWriter.WriteEndElement()
            xTextWriter.WriteStartElement(msCfgEleOSGridTextBgndTransparency)
            xTextWriter.WriteString(_OSGridTextBgndTransparency.ToString)
            xTextWriter.WriteEndElement()

            'End of XML File 
            xTextWriter.WriteEndElement()
            xTextWriter.WriteEndElement()
            xTextWriter.WriteEndDocument()
            xTextWriter.Flush()
            xTextWriter.Close()
            xStream.Close()
        Catch ex As Exception
            ' The file was already truncated by FileMode.Create, so when the write fails part way,
            ' the log entry is the only trace and the file may hold a partial document.
            LogError(Script.Name, Script.CodeLocation, msModuleName, "Save", "", ex.Message, "", True)
        End Try
    End Sub
    ''' <summary>
    ''' The values set here must match the Else branches in Load. Fields that are never saved, such
    ''' as _FormState, _X1 and _ZoomStep, are left unchanged.
    ''' </summary>
    Private Sub LoadDefaultMapScreenCFG()
        _Xc = 0
        _Yc = 0
        _ZoomFactor = 0.0001
        _ZoomCorrectionY = 1
        _CrdSysId = 100
        _DisplayCrdSysId = 100
        _SmoothPan = True
        ' Language id 137 is the same id that LocalDefaultValue gives on MouseCursor, so this
        ' default text agrees with the grid's default. The same holds for 141 and MagnifierType.
        _MouseCursor = GetLanguageValue(137, "", "", "", "", "", "", "")
        _CrossLines = False
        _CrossLinesColor = Color.Red
        _UseMagnifier = False
        _MagnifierType = GetLanguageValue(141, "", "", "", "", "", "", "")
        _UseInPicture = False
        _MapBackgroundColor = Color.FromKnownColor(KnownColor.Window)
        _MapBrightness = 0
        _SyncMouseToColor = False
        _SyncType = 1
        _SyncHueMin = 0
        _SyncHueMax = 0
        _MapRulerEnabled = False
        _MapRulerValue = 1000
        _MapRulerColor = Color.Black
        _MapRulerTransparency = 150
        _ReliefShadingEnabled = False
        _ReliefShadingIntensity = 4
        _OSGridEnabled = False
        _OSGridLineWidthL = 1
        _OSGridLineColorL = Color.Black
        _OSGridLineWidthS = 1
        _OSGridLineColorS = Color.Black
        _OSGridTextFont = New Font("Tahoma", 12, FontStyle.Bold)
        _OSGridTextColor = Color.Black
        _OSGridTextBgndColor = Color.White
        _OSGridTextBgndTransparency = 50
    End Sub
#End Region

#Region "Previous Map View"
    ''' <summary>
    ''' Copies the four view values into the _Prev fields and marks the snapshot as available. A
    ''' second call overwrites the earlier snapshot.
    ''' </summary>
    Public Sub SetPreviousMapView()
        _PrevXc = _Xc
        _PrevYc = _Yc
        _PrevZoomFactor = _ZoomFactor
        _PrevZoomStep = _ZoomStep
        _PreviousMapView = True
    End Sub
    ''' <summary>
    ''' Swaps the current view with the snapshot, so calling it twice returns to where it started.
    ''' For example, with a snapshot of (100, 200, 0.5, 2) and a current view of (300, 400, 0.25,
    ''' 3), the snapshot is held in the temporaries, SetPreviousMapView saves (300, 400, 0.25, 3),
    ''' and (100, 200, 0.5, 2) is applied.
    ''' </summary>
    Public Sub GetPreviousMapView()
        Dim nTmpX1 As Double = _PrevXc
        Dim nTmpY1 As Double = _PrevYc
        Dim nTmpX2 As Double = _PrevZoomFactor
        Dim nTmpY2 As Double = _PrevZoomStep
        ' This call must run after the temporaries are filled and before the fields are written.
        ' Otherwise the snapshot would be overwritten before it could be applied.
        SetPreviousMapView()
        _Xc = nTmpX1
        _Yc = nTmpY1
        ' The field is written directly, so the ZoomFactor setter's check for values greater than
        ' zero does not apply here.
        _ZoomFactor = nTmpX2
        _ZoomStep = nTmpY2
        ' After the fields change, CalculateMapScreenCoordinates runs first and RedrawScreen
        ' second, so the redraw uses the recomputed values.
        CalculateMapScreenCoordinates()
        RedrawScreen(True, True, True, True, True)
    End Sub
#End Region

#Region "Screen Properites"
    'Section [Configuration]
    <Browsable(False)> Public Property FormState() As FormWindowState
        Get
            Return _FormState
        End Get
        Set(value As FormWindowState)
            _FormState = value
        End Set
    End Property
    ''' <summary>
    ''' Properties marked Browsable(False) do not appear in a PropertyGrid. Apart from ZoomFactor,
    ''' their setters store the value with no check and trigger no recalculation or redraw.
    ''' </summary>
    <Browsable(False)> Public Property CrdSysId() As Integer
        Get
            Return _CrdSysId
        End Get
        Set(value As Integer)
            _CrdSysId = value
        End Set
    End Property
    <Browsable(False)> Public Property DisplayCrdSysId() As Integer
        Get
            Return _DisplayCrdSysId
        End Get
        Set(value As Integer)
            _DisplayCrdSysId = value
        End Set
    End Property
    <Browsable(False)> Public Property X1() As Double
        Get
            Return _X1
        End Get
        Set(value As Double)
            _X1 = value
        End Set
    End Property
    <Browsable(False)> Public Property Y1() As Double
        Get
            Return _Y1
        End Get
        Set(value As Double)
            _Y1 = value
        End Set
    End Property
    <Browsable(False)> Public Property X2() As Double
        Get
            Return _X2
        End Get
        Set(value As Double)
            _X2 = value
        End Set
    End Property
    <Browsable(False)> Public Property Y2() As Double
        Get
            Return _Y2
        End Get
        Set(value As Double)
            _Y2 = value
        End Set
    End Property
    ''' <summary>
    ''' Assigning Xc or Yc only stores the number. GetPreviousMapView shows the calls that follow
    ''' such a change there.
    ''' </summary>
    <Browsable(False)> Public Property Xc() As Double
        Get
            Return _Xc
        End Get
        Set(value As Double)
            _Xc = value
        End Set
    End Property
    <Browsable(False)> Public Property Yc() As Double
        Get
            Return _Yc
        End Get
        Set(value As Double)
            _Yc = value
        End Set
    End Property
    <Browsable(False)> Public Property Xpix() As Single
        Get
            Return _Xpix
        End Get
        Set(value As Single)
            _Xpix = value
        End Set
    End Property
    <Browsable(False)> Public Property Ypix() As Single
        Get
            Return _Ypix
        End Get
        Set(value As Single)
            _Ypix = value
        End Set
    End Property
    <Browsable(False)> Public Property ZoomMin() As Double
        Get
            Return _ZoomMin
        End Get
        Set(value As Double)
            _ZoomMin = value
        End Set
    End Property
    <Browsable(False)> Public Property ZoomMax() As Double
        Get
            Return _ZoomMax
        End Get
        Set(value As Double)
            _ZoomMax = value
        End Set
    End Property
    <Browsable(False)> Public Property ZoomFactor() As Double
        Get
            Return _ZoomFactor
        End Get
        Set(value As Double)
            ' Zero, negative and NaN values are ignored, and the previous factor stays. Setting 0
            ' or -0.5 leaves the factor unchanged.
            If (value > 0) Then _ZoomFactor = value
        End Set
    End Property
    <Browsable(False)> Public Property ZoomStep() As Double
        Get
            Return _ZoomStep
        End Get
        Set(value As Double)
            _ZoomStep = value
        End Set
    End Property
    <Browsable(False)> Public Property ZoomCorrectionY() As Double
        Get
            Return _ZoomCorrectionY
        End Get
        Set(value As Double)
            _ZoomCorrectionY = value
        End Set
    End Property
    <Browsable(False)> Public Property SyncType() As Integer
        Get
            Return _SyncType
        End Get
        Set(value As Integer)
            _SyncType = value
        End Set
    End Property
    <Browsable(False)> Public Property SyncHueMin() As Integer
        Get
            Return _SyncHueMin
        End Get
        Set(value As Integer)
            _SyncHueMin = value
        End Set
    End Property
    <Browsable(False)> Public Property SyncHueMax() As Integer
        Get
            Return _SyncHueMax
        End Get
        Set(value As Integer)
            _SyncHueMax = value
        End Set
    End Property
    ''' <summary>
    ''' SetPreviousMapView is what sets this flag to True, while the setter here allows it to be
    ''' cleared or set directly.
    ''' </summary>
    <Browsable(False)> Public Property PreviousMapView() As Boolean
        Get
            Return _PreviousMapView
        End Get
        Set(value As Boolean)
            _PreviousMapView = value
        End Set
    End Property

    'Section [Misc]
    <LocalCategory(116, "A.")>
    <LocalDisplayName(117, "01.")>
    <LocalDescription(118)>
    <TypeConverter(GetType(YesNoTypeConverter))>
    <Bindable(False), Browsable(True), [ReadOnly](False), DesignOnly(False)>
    <DefaultValue(True)>
    Public Property SmoothPan() As Boolean
        Get
            ' The setter stores a new value only when SetSmoothPanEnabled returns True. Otherwise
            ' the assignment is dropped without notice and this getter keeps returning the old
            ' value.
            Return _SmoothPan
        End Get
        Set(value As Boolean)
            'It is necessary to check if property can be set
            If SetSmoothPanEnabled() = True Then _SmoothPan = value
        End Set
    End Property
    ''' <summary>
    ''' The declared default is the Window system color, matching LoadDefaultMapScreenCFG. The
    ''' setter accepts any color unchanged.
    ''' </summary>
    <LocalCategory(116, "A.")>
    <LocalDisplayName(119, "02.")>
    <LocalDescription(120)>
    <Bindable(False), Browsable(True), [ReadOnly](False), DesignOnly(False)>
    <DefaultValue(GetType(Color), "Window")>
    Public Property MapBackgroundColor() As Color
        Get
            Return _MapBackgroundColor
        End Get
        Set(value As Color)
            _MapBackgroundColor = value
        End Set
    End Property
    ''' <summary>
    ''' The editor type is named by string, so it is resolved when the property is edited. The
    ''' setter clamps values, but Load stores the file's value unclamped.
    ''' </summary>
    <LocalCategory(116, "A.")>
    <LocalDisplayName(121, "03.")>
    <LocalDescription(122)>
    <Editor("Zennoza.BrightnessEditor", GetType(System.Drawing.Design.UITypeEditor))>
    <Bindable(False), Browsable(True), [ReadOnly](False), DesignOnly(False)>
    <DefaultValue(0)>
    Public Property MapBrightness() As Integer
        Get
            Return _MapBrightness
        End Get
        Set(value As Integer)
            ' Clamping happens before the field is stored, so 250 becomes 200 and -300 becomes
            ' -200.
            If value < -200 Then value = -200
            If value > 200 Then value = 200
            _MapBrightness = value
        End Set
    End Property

    'Section [Mouse and Cursor]
    <LocalCategory(123, "B.")>
    <LocalDisplayName(124, "04.")>
    <LocalDescription(125)>
    <TypeConverter("Zennoza.MouseCursorList")>
    <Bindable(False), Browsable(True), [ReadOnly](False), DesignOnly(False)>
    <LocalDefaultValue(137)>
    Public Property MouseCursor() As String
        Get
            ' The getter returns the stored display text. The text given to the setter is later
            ' turned into the stored form by PropertyStringToLangId in Save.
            Return _MouseCursor
        End Get
        Set(value As String)
            _MouseCursor = value
        End Set
    End Property
    <LocalCategory(123, "B.")>
    <LocalDisplayName(126, "05.")>
    <LocalDescription(127)>
    <TypeConverter(GetType(YesNoTypeConverter))>
    <Bindable(False), Browsable(True), [ReadOnly](False), DesignOnly(False)>
    <DefaultValue(False)>
    Public Property CrossLines() As Boolean
        Get
            Return _CrossLines
        End Get
        Set(value As Boolean)
            _CrossLines = value
        End Set
    End Property
    <LocalCategory(123, "B.")>
    <LocalDisplayName(128, "06.")>
    <LocalDescription(129)>
    <Bindable(False), Browsable(True), [ReadOnly](False), DesignOnly(False)>
    <DefaultValue(GetType(Color), "Red")>
    Public Property CrossLinesColor() As Color
        Get
            Return _CrossLinesColor
        End Get
        Set(value As Color)
            _CrossLinesColor = value
        End Set
    End Property

    'Section [Magnifier]
    <LocalCategory(130, "C.")>
    <LocalDisplayName(131, "07.")>
    <LocalDescription(132)>
    <TypeConverter(GetType(YesNoTypeConverter))>
    <Bindable(False), Browsable(True), [ReadOnly](False), DesignOnly(False)>
    <DefaultValue(False)>
    Public Property UseMagnifier() As Boolean
        Get
            Return _UseMagnifier
        End Get
        Set(value As Boolean)
            _UseMagnifier = value
        End Set
    End Property
    <LocalCategory(130, "C.")>
    <LocalDisplayName(133, "08.")>
    <LocalDescription(134)>
    <TypeConverter("Zennoza.MagnifierTypeList")>
    <Bindable(False), Browsable(True), [ReadOnly](False), DesignOnly(False)>
    <LocalDefaultValue(141)>
    Public Property MagnifierType() As String
        Get
            ' As with MouseCursor, the setter takes any string, and LocalDefaultValue(141) matches
            ' the GetLanguageValue(141) default used by Load.
            Return _MagnifierType
        End Get
        Set(value As String)
            _MagnifierType = value
        End Set
    End Property
    <LocalCategory(130, "C.")>
    <LocalDisplayName(135, "09.")>
    <LocalDescription(136)>
    <TypeConverter(GetType(YesNoTypeConverter))>
    <Bindable(False), Browsable(True), [ReadOnly](False), DesignOnly(False)>
    <DefaultValue(False)>
    Public Property UseInPicture() As Boolean
        Get
            Return _UseInPicture
        End Get
        Set(value As Boolean)
            _UseInPicture = value
        End Set
    End Property

    'Section [Sync. Settings]
    <LocalCategory(130, "C.")>
    <LocalDisplayName(245, "10.")>
    <LocalDescription(246)>
    <TypeConverter(GetType(YesNoTypeConverter))>
    <Bindable(False), Browsable(True), [ReadOnly](False), DesignOnly(False)>
    <DefaultValue(False)>
    Public Property SyncMouseToColor() As Boolean
        Get
            ' This property shares category 130 with the magnifier properties above it. SyncType
            ' and the hue bounds it relates to are hidden from the grid.
            Return _SyncMouseToColor
        End Get
        Set(value As Boolean)
            _SyncMouseToColor = value
        End Set
    End Property

    'Section [Map Ruler]
    <LocalCategory(715, "D.")>
    <LocalDisplayName(716, "11.")>
    <LocalDescription(717)>
    <TypeConverter(GetType(YesNoTypeConverter))>
    <Bindable(False), Browsable(True), [ReadOnly](False), DesignOnly(False)>
    <DefaultValue(False)>
    Public Property MapRulerEnabled() As Boolean
        Get
            Return _MapRulerEnabled
        End Get
        Set(value As Boolean)
            _MapRulerEnabled = value
        End Set
    End Property
    <LocalCategory(715, "D.")>
    <LocalDisplayName(718, "12.")>
    <LocalDescription(719)>
    <Bindable(False), Browsable(True), [ReadOnly](False), DesignOnly(False)>
    <DefaultValue(1000)>
    Public Property MapRulerValue() As Integer
        Get
            Return _MapRulerValue
        End Get
        Set(value As Integer)
            ' The value is stored first and then clamped, so 0 becomes 1 and 20000 becomes 10000.
            _MapRulerValue = value
            If _MapRulerValue < 1 Then _MapRulerValue = 1
            If _MapRulerValue > 10000 Then _MapRulerValue = 10000
        End Set
    End Property
    <LocalCategory(715, "D.")>
    <LocalDisplayName(720, "13.")>
    <LocalDescription(721)>
    <Bindable(False), Browsable(True), [ReadOnly](False), DesignOnly(False)>
    <DefaultValue(GetType(Color), "Black")>
    Public Property MapRulerColor() As Color
        Get
            Return _MapRulerColor
        End Get
        Set(value As Color)
            _MapRulerColor = value
        End Set
    End Property
    <LocalCategory(715, "D.")>
    <LocalDisplayName(722, "14.")>
    <LocalDescription(723)>
    <Bindable(False), Browsable(True), [ReadOnly](False), DesignOnly(False)>
    <DefaultValue(150)>
    Public Property MapRulerTransparency() As Integer
        Get
            Return _MapRulerTransparency
        End Get
        Set(value As Integer)
            ' Clamped to 0..255: -5 becomes 0 and 300 becomes 255.
            _MapRulerTransparency = value
            If _MapRulerTransparency < 0 Then _MapRulerTransparency = 0
            If _MapRulerTransparency > 255 Then _MapRulerTransparency = 255
        End Set
    End Property

    'Section [Relief Shading]
    <LocalCategory(1532, "E.")>
    <LocalDisplayName(1533, "15.")>
    <LocalDescription(1534)>
    <TypeConverter(GetType(YesNoTypeConverter))>
    <Bindable(False), Browsable(True), [ReadOnly](False), DesignOnly(False)>
    <DefaultValue(False)>
    Public Property ReliefEnabled() As Boolean
        Get
            ' The property is named ReliefEnabled, but it reads and writes _ReliefShadingEnabled,
            ' which is saved under the element ReliefShadingEnabled.
            Return _ReliefShadingEnabled
        End Get
        Set(value As Boolean)
            _ReliefShadingEnabled = value
        End Set
    End Property
    <LocalCategory(1532, "E.")>
    <LocalDisplayName(1535, "16.")>
    <LocalDescription(1536)>
    <Bindable(False), Browsable(True), [ReadOnly](False), DesignOnly(False)>
    <DefaultValue(4)>
    Public Property ReliefShadingIntensity() As Integer
        Get
            Return _ReliefShadingIntensity
        End Get
        Set(value As Integer)
            ' The limits here are the same 1..10 that Load applies, so both paths keep the
            ' intensity in that range.
            _ReliefShadingIntensity = value
            If _ReliefShadingIntensity < 1 Then _ReliefShadingIntensity = 1
            If _ReliefShadingIntensity > 10 Then _ReliefShadingIntensity = 10
        End Set
    End Property

    'Section [OS Grid]
    <LocalCategory(1537, "F.")>
    <LocalDisplayName(1538, "17.")>
    <LocalDescription(1539)>
    <TypeConverter(GetType(YesNoTypeConverter))>
    <Bindable(False), Browsable(True), [ReadOnly](False), DesignOnly(False)>
    <DefaultValue(False)>
    Public Property OSGridEnabled() As Boolean
        Get
            Return _OSGridEnabled
        End Get
        Set(value As Boolean)
            _OSGridEnabled = value
        End Set
    End Property
    <LocalCategory(1537, "F.")>
    <LocalDisplayName(1540, "18.")>
    <LocalDescription(1541)>
    <Bindable(False), Browsable(True), [ReadOnly](False), DesignOnly(False)>
    <DefaultValue(1)>
    Public Property OSGridLineWidthL() As Integer
        Get
            Return _OSGridLineWidthL
        End Get
        Set(value As Integer)
            ' Widths are limited to 0..50 here, so 0 is allowed. Load does not apply this clamp to
            ' values read from the file.
            _OSGridLineWidthL = value
            If _OSGridLineWidthL < 0 Then _OSGridLineWidthL = 0
            If _OSGridLineWidthL > 50 Then _OSGridLineWidthL = 50
        End Set
    End Property
    <LocalCategory(1537, "F.")>
    <LocalDisplayName(1542, "19.")>
    <LocalDescription(1543)>
    <Bindable(False), Browsable(True), [ReadOnly](False), DesignOnly(False)>
    <DefaultValue(GetType(Color), "Black")>
    Public Property OSGridLineColorL() As Color
        Get
            Return _OSGridLineColorL
        End Get
        Set(value As Color)
            _OSGridLineColorL = value
        End Set
    End Property
    <LocalCategory(1537, "F.")>
    <LocalDisplayName(1735, "20.")>
    <LocalDescription(1736)>
    <Bindable(False), Browsable(True), [ReadOnly](False), DesignOnly(False)>
    <DefaultValue(1)>
    Public Property OSGridLineWidthS() As Integer
        Get
            Return _OSGridLineWidthS
        End Get
        Set(value As Integer)
            ' The same 0..50 clamp as OSGridLineWidthL: 60 becomes 50.
            _OSGridLineWidthS = value
            If _OSGridLineWidthS < 0 Then _OSGridLineWidthS = 0
            If _OSGridLineWidthS > 50 Then _OSGridLineWidthS = 50
        End Set
    End Property
    <LocalCategory(1537, "F.")>
    <LocalDisplayName(1737, "21.")>
    <LocalDescription(1738)>
    <Bindable(False), Browsable(True), [ReadOnly](False), DesignOnly(False)>
    <DefaultValue(GetType(Color), "Black")>
    Public Property OSGridLineColorS() As Color
        Get
            Return _OSGridLineColorS
        End Get
        Set(value As Color)
            _OSGridLineColorS = value
        End Set
    End Property
    <LocalCategory(1537, "F.")>
    <LocalDisplayName(1544, "22.")>
    <LocalDescription(1545)>
    <TypeConverter("Zennoza.FontExTypeConverter")>
    <Bindable(False), Browsable(True), [ReadOnly](False), DesignOnly(False)>
    <DefaultValue(GetType(Font), "Tahoma")>
    Public Property OSGridTextFont() As Font
        Get
            Return _OSGridTextFont
        End Get
        Set(value As Font)
            ' Save reads Name, Size and Style from the font assigned here.
            _OSGridTextFont = value
        End Set
    End Property
    <LocalCategory(1537, "F.")>
    <LocalDisplayName(1546, "23.")>
    <LocalDescription(1547)>
    <Bindable(False), Browsable(True), [ReadOnly](False), DesignOnly(False)>
    <DefaultValue(GetType(Color), "Black")>
    Public Property OSGridTextColor() As Color
        Get
            Return _OSGridTextColor
        End Get
        Set(value As Color)
            _OSGridTextColor = value
        End Set
    End Property
    <LocalCategory(1537, "F.")>
    <LocalDisplayName(1548, "24.")>
    <LocalDescription(1549)>
    <Bindable(False), Browsable(True), [ReadOnly](False), DesignOnly(False)>
    <DefaultValue(GetType(Color), "White")>
    Public Property OSGridTextBgndColor() As Color
        Get
            Return _OSGridTextBgndColor
        End Get
        Set(value As Color)
            _OSGridTextBgndColor = value
        End Set
    End Property
    <LocalCategory(1537, "F.")>
    <LocalDisplayName(1550, "25.")>
    <LocalDescription(1551)>
    <Bindable(False), Browsable(True), [ReadOnly](False), DesignOnly(False)>
    <DefaultValue(150)>
    Public Property OSGridTextBgndTransparency() As Integer
        Get
            Return _OSGridTextBgndTransparency
        End Get
        Set(value As Integer)
            ' The value is stored as given. Only Load clamps it to 0..255.
            _OSGridTextBgndTransparency = value
        End Set
    End Property
#End Region

#Region "Loaded Maps"
    ''' <summary>
    ''' When LoadedMaps.xml exists, each Map record is applied to the cMap found by its key and the
    ''' map is loaded. When the file is absent, the maps in Script.DefaultMaps are loaded instead.
    ''' An empty but existing file loads nothing and does not fall back to the defaults.
    ''' </summary>
    Public Sub LoadLoadedMaps()
        Dim sPath As String = ApplicationDataFolder() & msCfgFileLoadedMaps
        If System.IO.File.Exists(sPath) = True Then
            Dim oXSettings As New XmlReaderSettings()
            oXSettings.DtdProcessing = DtdProcessing.Prohibit
            oXSettings.XmlResolver = Nothing
            Dim oXDoc As XPath.XPathDocument
            Using oXReader As XmlReader = XmlReader.Create(sPath, oXSettings)
                oXDoc = New XPath.XPathDocument(oXReader)
            End Using
            Dim oXNav As XPath.XPathNavigator = oXDoc.CreateNavigator()
            ' This selects every /Quo/Map element, but only its Count is used. Each record is
            ' selected again by position inside the loop.
            Dim oXIter1 As XPath.XPathNodeIterator = oXNav.Select("/" & msModuleName & "/" & msCfgEleLoadedMapsRoot)
            Dim oXIter2 As XPath.XPathNodeIterator = Nothing
            Dim sMapKey As String = ""
            Dim oMap As cMap = Nothing
            Dim oItem As MenuCommand = Nothing
            If oXIter1 Is Nothing = False Then
                Dim nCount As Integer = oXIter1.Count
                Dim i As Integer
                For i = 1 To nCount
                    Try
                        ' XPath positions start at 1, which is why the loop runs from 1 to nCount.
                        ' "/Quo/Map[1]" is the first record.
                        oXIter2 = oXNav.Select("/" & msModuleName & "/" & msCfgEleLoadedMapsRoot & "[" & i.ToString & "]")
                        If oXIter2 Is Nothing = False Then
                            If oXIter2.Count > 0 Then
                                oXIter2.MoveNext()
                                ' GetAttribute returns an empty string when the attribute is
                                ' absent. A key that FindMap does not resolve skips the record
                                ' without a log entry.
                                oMap = FindMap(oXIter2.Current.GetAttribute(msCfgEleLoadedMapsMapKey, ""))
                                If oMap Is Nothing = False Then
                                    ' CBool reads the "True" or "False" written by SaveLoadedMaps.
                                    ' A missing or other value throws, and the per-record Catch
                                    ' logs it, so that map is not loaded while later records are
                                    ' still processed.
                                    oMap.Visible = CBool(oXIter2.Current.GetAttribute(msCfgEleLoadedMapsVisible, ""))
                                    oMap.UseInPicture = CBool(oXIter2.Current.GetAttribute(msCfgEleLoadedMapsUseInPicture, ""))
                                    Try
                                        ' Both flags share one Try. If ForceZoomIn converts but
                                        ' ForceZoomOut fails, ForceZoomIn is overwritten with True
                                        ' by the fallback.
                                        oMap.ForceZoomIn = CBool(oXIter2.Current.GetAttribute(msCfgEleLoadedMapsForceZoomIn, ""))
                                        oMap.ForceZoomOut = CBool(oXIter2.Current.GetAttribute(msCfgEleLoadedMapsForceZoomOut, ""))
                                    Catch exp As Exception
                                        oMap.ForceZoomIn = True
                                        oMap.ForceZoomOut = False
                                    End Try
                                    Try
                                        ' A missing attribute means 100. Otherwise Val is used, so
                                        ' "75" gives 75 and non-numeric text gives 0. The Catch
                                        ' only applies when CInt overflows.
                                        If oXIter2.Current.GetAttribute(msCfgEleLoadedMapsOpacity, "") = "" Then
                                            oMap.Opacity = 100
                                        Else
                                            oMap.Opacity = CInt(Val(oXIter2.Current.GetAttribute(msCfgEleLoadedMapsOpacity, "")))
                                        End If
                                    Catch exp As Exception
                                        oMap.Opacity = 100 '100% Opacity
                                    End Try
                                    Try
                                        ' Records without OfflineMode get False.
                                        If oXIter2.Current.GetAttribute(msCfgEleLoadedMapsOfflineMode, "") = "" Then
                                            oMap.OfflineMode = False
                                        Else
                                            oMap.OfflineMode = CBool(oXIter2.Current.GetAttribute(msCfgEleLoadedMapsOfflineMode, ""))
                                        End If
                                    Catch exp As Exception
                                        oMap.OfflineMode = False
                                    End Try
                                    ' Visibility, picture use, zoom flags, opacity and offline
                                    ' mode are set before LoadMap is called. The menu item is
                                    ' checked only when LoadMap returns 1.
                                    If LoadMap(oMap.Key, False, False, False, True) = 1 Then
                                        oItem = frmMain.GetMapMenuCommand(oMap.Key)
                                        If oItem Is Nothing = False Then oItem.Checked = True
                                    End If
                                    Try
                                        ' DrawTiles is assigned after LoadMap. It defaults to True
                                        ' when the attribute is absent or cannot be converted.
                                        If oXIter2.Current.GetAttribute(msCfgEleLoadedMapsDrawTiles, "") = "" Then oMap.DrawTiles = True Else oMap.DrawTiles = CBool(oXIter2.Current.GetAttribute(msCfgEleLoadedMapsDrawTiles, ""))
                                    Catch exp As Exception
                                        oMap.DrawTiles = True
                                    End Try
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        LogError(Script.Name, Script.CodeLocation, msModuleName, "LoadLoadedMaps(1)", "", ex.Message, "", False)
                    End Try
                Next
            End If
        Else
            ' This branch runs only when no LoadedMaps.xml exists and at least one map is known.
            ' Default keys that FindMap cannot resolve are skipped.
            If Maps.Count > 0 Then
                For Each sDefaultMapKey As String In Script.DefaultMaps
                    If FindMap(sDefaultMapKey) Is Nothing = False Then
                        Dim oDefaultItem As MenuCommand = Nothing
                        If LoadMap(sDefaultMapKey, False, False, False, True) = 1 Then
                            oDefaultItem = frmMain.GetMapMenuCommand(sDefaultMapKey)
                            If oDefaultItem Is Nothing = False Then oDefaultItem.Checked = True
                        End If
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns without touching the existing file when Maps is empty. Otherwise it writes one Map
    ''' element per LoadedMaps entry, in list order, which is the order LoadLoadedMaps loads them
    ''' in. An empty LoadedMaps writes a Quo root with no records, so the next start loads nothing
    ''' rather than the defaults.
    ''' </summary>
    Public Sub SaveLoadedMaps()
        If Maps.Count < 1 Then Exit Sub
        Dim sPath As String = ApplicationDataFolder() & msCfgFileLoadedMaps
        Try
            Dim xStream As New System.IO.FileStream(sPath, System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.Read)
            Dim xTextWriter As New XmlTextWriter(xStream, System.Text.Encoding.Unicode)
            xTextWriter.Formatting = Xml.Formatting.Indented
            xTextWriter.WriteStartDocument()
            xTextWriter.WriteStartElement(msModuleName)
            Dim oMap As cMap = Nothing
            Dim I As Integer
            For I = 0 To LoadedMaps.Count - 1
                ' Every entry of LoadedMaps must be a cMap, or CType throws and the Catch below
                ' logs it.
                oMap = CType(LoadedMaps(I), cMap)
                xTextWriter.WriteStartElement(msCfgEleLoadedMapsRoot)
                xTextWriter.WriteAttributeString(msCfgEleLoadedMapsMapKey, "", oMap.Key)
                ' Booleans are written with ToString as "True" or "False", the form CBool in
                ' LoadLoadedMaps reads back.
                xTextWriter.WriteAttributeString(msCfgEleLoadedMapsVisible, "", oMap.Visible.ToString)
                xTextWriter.WriteAttributeString(msCfgEleLoadedMapsUseInPicture, "", oMap.UseInPicture.ToString)
                xTextWriter.WriteAttributeString(msCfgEleLoadedMapsForceZoomIn, "", oMap.ForceZoomIn.ToString)
                xTextWriter.WriteAttributeString(msCfgEleLoadedMapsForceZoomOut, "", oMap.ForceZoomOut.ToString)
                ' Opacity is written as its integer text, which LoadLoadedMaps reads with Val.
                xTextWriter.WriteAttributeString(msCfgEleLoadedMapsOpacity, "", oMap.Opacity.ToString)
                xTextWriter.WriteAttributeString(msCfgEleLoadedMapsDrawTiles, "", oMap.DrawTiles.ToString)
                xTextWriter.WriteAttributeString(msCfgEleLoadedMapsOfflineMode, "", oMap.OfflineMode.ToString)
                xTextWriter.WriteEndElement()
            Next
            xTextWriter.WriteEndElement()
            xTextWriter.WriteEndDocument()
            xTextWriter.Flush()
            xTextWriter.Close()
            xStream.Close()
        Catch ex As Exception
            LogError(Script.Name, Script.CodeLocation, msModuleName, "SaveLoadedMaps", "", ex.Message, "", True)
        End Try
    End Sub
    ''' <summary>
    ''' Walks LoadedMaps from the end. If UnloadMap removes the entry from the list, the indices
    ''' still to be visited stay valid.
    ''' </summary>
    Public Sub UnloadLoadedMaps()
        Dim oMap As cMap = Nothing
        Dim I As Integer
        For I = LoadedMaps.Count - 1 To 0 Step -1
            oMap = CType(LoadedMaps(I), cMap)
            UnloadMap(oMap.Key, False, False)
        Next
        ' Clear leaves the list empty whatever UnloadMap did to it.
        LoadedMaps.Clear()
    End Sub
    ''' <summary>
    ''' Reads a file in the layout SaveLoadedMapsScenario writes: a version string, three Int32
    ''' values (CrdSysId, loaded-map count, user-map count), one record per loaded map, then the
    ''' user maps. It returns False after logging on any failure. A bad header leaves the current
    ''' maps untouched, while a later failure happens after they were unloaded.
    ''' </summary>
    Public Function OpenLoadedMapsScenario(Path As String) As Boolean
        Dim fsLoadedMapsScenario As System.IO.FileStream = Nothing
        Dim brLoadedMapsScenario As System.IO.BinaryReader = Nothing
        Dim nCrdSysId As Integer = 0
        Dim nNumOfLoadedMaps As Integer = 0
        Dim nNumOfUserMaps As Integer = 0
        Try
            fsLoadedMapsScenario = New System.IO.FileStream(Path, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
            brLoadedMapsScenario = New System.IO.BinaryReader(fsLoadedMapsScenario)
            ' BinaryReader.ReadString reads the length-prefixed string that
            ' BinaryWriter.Write(String) produced. The comparison is exact, and on a mismatch the
            ' string that was found is logged.
            Dim sVersion As String = brLoadedMapsScenario.ReadString()
            If sVersion <> mnQuoVersion Then
                LogError(Script.Name, Script.CodeLocation, msModuleName, "OpenLoadedMapsScenario", "", gnScript_Err204_Txt, sVersion, False)
                OpenLoadedMapsScenario = False
                If fsLoadedMapsScenario IsNot Nothing Then fsLoadedMapsScenario.Close()
                Exit Function
            End If
            ' The three Int32 values are read in the order SaveLoadedMapsScenario writes them. The
            ' two counts bound the loops below.
            nCrdSysId = brLoadedMapsScenario.ReadInt32
            nNumOfLoadedMaps = brLoadedMapsScenario.ReadInt32
            nNumOfUserMaps = brLoadedMapsScenario.ReadInt32
        Catch ex As Exception
            LogError(Script.Name, Script.CodeLocation, msModuleName, "OpenLoadedMapsScenario", "", ex.Message, "", False)
            OpenLoadedMapsScenario = False
            If fsLoadedMapsScenario IsNot Nothing Then fsLoadedMapsScenario.Close()
            Exit Function
        End Try
        ' From this point the current loaded maps and user maps are gone. A failure while reading
        ' records leaves only the maps read so far.
        UnloadLoadedMaps()
        goPublic.UnloadUserMaps()
        Try
            Dim oMap As cMap = Nothing
            Dim oMenuCommand As MenuCommand = Nothing
            Dim sLoadedMapKey As String = Nothing
            Dim bVisible As Boolean = Nothing
            Dim bUseInPicture As Boolean = Nothing
            Dim bForceZoomIn As Boolean = Nothing
            Dim bForceZoomOut As Boolean = Nothing
            Dim nOpacity As Integer = Nothing
            Dim i As Integer = Nothing
            For i = 0 To nNumOfLoadedMaps - 1
                ' All fields of a record are read before FindMap is called. A key that cannot be
                ' resolved still consumes its whole record, which keeps the stream aligned with
                ' the next one.
                sLoadedMapKey = brLoadedMapsScenario.ReadString()
                bVisible = brLoadedMapsScenario.ReadBoolean()
                bUseInPicture = brLoadedMapsScenario.ReadBoolean()
                bForceZoomIn = brLoadedMapsScenario.ReadBoolean()
                bForceZoomOut = brLoadedMapsScenario.ReadBoolean()
                nOpacity = brLoadedMapsScenario.ReadInt32()
                oMap = FindMap(sLoadedMapKey)
                If oMap Is Nothing = False Then
                    oMap.Visible = bVisible
                    oMap.UseInPicture = bUseInPicture
                    oMap.ForceZoomIn = bForceZoomIn
                    oMap.ForceZoomOut = bForceZoomOut
                    oMap.Opacity = nOpacity
                    ' The flags passed to LoadMap here differ from those used in LoadLoadedMaps.
                    ' As there, only a result of 1 checks the menu item.
                    If LoadMap(oMap.Key, False, False, True, False) = 1 Then
                        oMenuCommand = frmMain.GetMapMenuCommand(oMap.Key)
                        If oMenuCommand Is Nothing = False Then oMenuCommand.Checked = True
                    End If
                Else
                    'The selected Loaded Map is not loaded! Select another Loaded Map Scenario file (*.mps).
                End If
            Next
            ' The user maps follow the loaded-map records (SaveLoadedMapsScenario).
            For i = 0 To nNumOfUserMaps - 1
                ' Each cUserMap reads itself from the same reader. The loop relies on Open
                ' consuming exactly what cUserMap.Save wrote, and only user maps whose Open
                ' returns True are added.
                Dim oUserMap As New cUserMap
                If oUserMap.Open(brLoadedMapsScenario) Then UserMaps.Add(oUserMap)
            Next
        Catch ex As Exception
            LogError(Script.Name, Script.CodeLocation, msModuleName, "OpenLoadedMapsScenario", "", ex.Message, "", False)
            OpenLoadedMapsScenario = False
            If fsLoadedMapsScenario IsNot Nothing Then fsLoadedMapsScenario.Close()
            Exit Function
        End Try
        ' Closing the BinaryReader also closes the stream it wraps. The stream's own Close and
        ' Dispose calls that follow have no further effect.
        brLoadedMapsScenario.Close()
        fsLoadedMapsScenario.Close()
        fsLoadedMapsScenario.Dispose()
        OpenLoadedMapsScenario = True
    End Function
    ''' <summary>
    ''' Writes the binary layout that OpenLoadedMapsScenario reads back field by field. DrawTiles
    ''' and OfflineMode are not part of the layout, so opening a scenario leaves them as the cMap
    ''' objects already hold them.
    ''' </summary>
    Public Function SaveLoadedMapsScenario(Path As String) As Boolean
        Try
            Dim fsLoadedMapsScenario As New System.IO.FileStream(Path, System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.Read)
            Dim bwLoadedMapsScenario As New System.IO.BinaryWriter(fsLoadedMapsScenario)
            ' The version string is written length-prefixed, so ReadString can read it back
            ' exactly.
            bwLoadedMapsScenario.Write(mnQuoVersion)
            ' CrdSysId is read through the MapScreen object rather than Me.
            bwLoadedMapsScenario.Write(MapScreen.CrdSysId)
            ' The counts come before the records because the reader uses them as loop bounds. They
            ' must equal the number of records written below.
            bwLoadedMapsScenario.Write(LoadedMaps.Count) 'Number of Loaded Maps
            bwLoadedMapsScenario.Write(UserMaps.Count) 'Number of User Maps
            Dim oMap As cMap = Nothing
            Dim i As Integer
            For i = 0 To LoadedMaps.Count - 1
                oMap = CType(LoadedMaps(i), cMap)
                bwLoadedMapsScenario.Write(oMap.Key)
                bwLoadedMapsScenario.Write(oMap.Visible)
                bwLoadedMapsScenario.Write(oMap.UseInPicture)
                bwLoadedMapsScenario.Write(oMap.ForceZoomIn)
                bwLoadedMapsScenario.Write(oMap.ForceZoomOut)
                ' Opacity is the last field of each record, and OpenLoadedMapsScenario reads it
                ' with ReadInt32.
                bwLoadedMapsScenario.Write(oMap.Opacity)
            Next
            Dim oUserMap As cUserMap = Nothing
            For i = 0 To UserMaps.Count - 1
                oUserMap = CType(UserMaps(i), cUserMap)
                ' Each user map writes its own fields, which cUserMap.Open must read back in the
                ' same order.
                oUserMap.Save(bwLoadedMapsScenario)
            Next
            bwLoadedMapsScenario.Flush()
            bwLoadedMapsScenario.Close()
            fsLoadedMapsScenario.Close()
            fsLoadedMapsScenario.Dispose()
            SaveLoadedMapsScenario = True
        Catch ex As Exception
            ' FileMode.Create has already truncated the target, so after a failure the file may
            ' hold a partial scenario. The False return is the only signal to the caller.
            LogError(Script.Name, Script.CodeLocation, msModuleName, "SaveLoadedMapsScenario", "", ex.Message, "", False)
            SaveLoadedMapsScenario = False
        End Try
    End Function
#End Region

End Class
