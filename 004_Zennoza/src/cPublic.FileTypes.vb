' Gathers cPublic members that look up localized text, apply subscription records, pick files from
' the startup arguments and load the import/export format table. Text comes from the XLangNav
' navigator through an XPath built from the current language and a control name; placeholders are
' then filled in. Format entries are read from an XML file in the application data folder into
' import, export and GPS device lists. The import and export filter strings are then built from
' those lists in list order, so a 1-based filter position maps to list index minus one.
Imports System.Xml
Imports System.Data.SQLite
Imports System.IO
Imports AreaCalculator
Imports ChilkatDotNet2
Imports DevComponents.DotNetBar
Imports FlexCell
Imports GeoMag70
Imports System.Drawing.Imaging
Imports Microsoft.VisualBasic.FileIO
Imports OpenNETCF.IO.Serial
Imports QuoMtp
Imports VeldaRix
Imports SevenZip
Imports Brejc.Geometry

Partial Public Class cPublic

#Region "JazykX"

    ''' <summary>
    ''' Returns the first node matching the language and ControlName, with placeholders replaced by
    ''' Text1 to Text5 and then FindText by ReplaceText. Any exception is logged, and a fixed
    ''' fallback text is returned instead of being rethrown.
    ''' </summary>
    Public Function GetLanguageValue(ByVal ControlName As String, Optional ByVal Text1 As String = "",
                                     Optional ByVal Text2 As String = "", Optional ByVal Text3 As String = "",
                                     Optional ByVal Text4 As String = "", Optional ByVal Text5 As String = "",
                                     Optional ByVal FindText As String = "",
                                     Optional ByVal ReplaceText As String = "") As String

        Dim Text As String = ""

        Try
            Dim xp As String = cx("Ur5")

            xp = xp & Settings.Language & cx("Oif") & ControlName

            Dim Nodes As XPath.XPathNodeIterator = XLangNav.Select(xp)

            ' Only the first match is used when the XPath selects several nodes.
            If Nodes.Count > 0 Then
                Nodes.MoveNext()
                Text = Nodes.Current.Value

                ' The five argument placeholders are replaced before the token pairs below, so
                ' text passed in Text1 to Text5 is also subject to those pair replacements.
                Text = Replace(Text, cx("fb8"), Text1)
                Text = Replace(Text, cx("ngJ"), Text2)
                Text = Replace(Text, cx("3Be"), Text3)
                Text = Replace(Text, cx("tGX"), Text4)
                Text = Replace(Text, cx("tNM"), Text5)
                Text = Replace(Text, cx("wgl") & cx("chX"), cx("21R"))
                Text = Replace(Text, cx("ekB") & cx("1bg"), cx("ysq"))
                Text = Replace(Text, cx("Spr") & cx("blg"), cx("IiS"))
                Text = Replace(Text, cx("mj8") & cx("909"), cx("ilh"))

                ' With the default empty FindText, VB's Replace returns the text unchanged, so
                ' this step is a no-op unless a caller passes a search string.
                Text = Replace(Text, FindText, ReplaceText)
            Else
                ' A missing entry gets its own fallback value, distinct from the one returned when
                ' an exception occurs.
                Text = cx("PYA")
            End If
        Catch ex As Exception
            LogError(Script.AppName, Script.Version, cx("vDR"), cx("E8m"), cx("Dq6"), ex.Message, ControlName, False)
            Text = cx("NtE")
        End Try

        Return Text

    End Function

#End Region

#Region "ReadparforScript"

    Public Function ReadActVal(Key As String) As String
        Return Script.ReadActVal(Key)
    End Function

    ''' <summary>
    ''' Wraps the raw value Script returns for Key in a new cSubscription, so every call yields a
    ''' fresh object.
    ''' </summary>
    Public Function ReadSubVal(Key As String) As cSubscription
        Return New cSubscription(Script.ReadSubVal(Key))
    End Function

    ''' <summary>
    ''' Assigns each map, Dmt, search database and database the subscription stored under a
    ''' collection-specific prefix plus its Key. Because the prefixes differ, the same Key in two
    ''' collections reads two different entries.
    ''' </summary>
    Public Sub CheckSubscription()

        ' Parameter data with a version below 1 leaves every existing Subscription value
        ' untouched.
        If Script.ParamsVersion < 1 Then Exit Sub

        For Each Map As cMap In Maps
            Map.Subscription = ReadSubVal(cx("R8h") & Map.Key)
        Next

        For Each Dmt As cQuoDmt In Dmts
            Dmt.Subscription = ReadSubVal(cx("KOP") & Dmt.Key)
        Next

        For Each SearchDb As cQuoSearch In SearchDbs
            SearchDb.Subscription = ReadSubVal(cx("O3y") & SearchDb.Key)
        Next

        For Each Db As cDatabase In Databases
            Db.Subscription = ReadSubVal(cx("KgS") & Db.Key)
        Next

    End Sub

#End Region

#Region "StartUpArguments"

    ''' <summary>
    ''' Scans the arguments in order and returns the first one whose upper-cased last three
    ''' characters match either accepted value and that exists on disk. Otherwise it returns an
    ''' empty string.
    ''' </summary>
    Public Function GetStartupProjectFile() As String
        If StartupArguments Is Nothing Then Return ""
        If StartupArguments.Count < 1 Then Return ""

        Dim File As String = ""

        For I = 0 To StartupArguments.Count - 1

            File = StartupArguments(I)

            ' Right returns the whole string when it is shorter than three characters, so a
            ' two-character argument is compared in full.
            Select Case Right(File.ToUpper, 3)

                Case cx("jSb"), cx("uNm")

                    If System.IO.File.Exists(File) Then Return File

            End Select
        Next

        Return ""

    End Function

    ''' <summary>
    ''' Same scan as GetStartupProjectFile, but only one three-character ending is accepted.
    ''' </summary>
    Public Function GetStartupScriptFile() As String
        If StartupArguments Is Nothing Then Return ""
        If StartupArguments.Count < 1 Then Return ""

        Dim File As String = ""

        For I = 0 To StartupArguments.Count - 1

            File = StartupArguments(I)

            Select Case Right(File.ToUpper, 3)

                Case cx("Pw3")

                    If System.IO.File.Exists(File) Then Return File

            End Select
        Next

        Return ""

    End Function

#End Region

#Region "Import a Export"

    ''' <summary>
    ''' Rebuilds the three format lists from the XML file, then rebuilds ImportFilter and
    ''' ExportFilter from them. It must run before any GetImportIEType or GetExportIEType call,
    ''' since those index into the lists.
    ''' </summary>
    Public Sub PrepareImportExportFileTypes()
        'Priprava moznosti exportu a importu ze skriptu a nasetovani filtru

        ImportFileTypes = New ArrayList
        ExportFileTypes = New ArrayList
        GpsDeviceTypes = New ArrayList

        Dim fn As String = ApplicationDataFolder() & cx("aJW")
        ' Called with the file path before the XPathDocument opens it.
        CreateApplicationData(fn, cx("H6F"))

        Dim Doc As XPath.XPathDocument = Nothing
        Dim Nav As XPath.XPathNavigator = Nothing
        Dim Iter As XPath.XPathNodeIterator = Nothing
        Dim IterX As XPath.XPathNodeIterator = Nothing
        Dim Xp As String = ""
        Dim ItemIdx As Integer = 0

        Try
            Doc = New XPath.XPathDocument(fn)
            Nav = Doc.CreateNavigator

            Xp = cx("WXa")
            Iter = Nav.Select(Xp)

            ' XPath positions start at 1, so the counter runs from 1 to Count and each pass
            ' selects one element by its position.
            For i As Integer = 1 To Iter.Count
                Xp = cx("Bhb") & i.ToString & cx("jH")

                IterX = Nav.Select(Xp)
                IterX.MoveNext()

                Dim SIE As New sImportExport

                SIE.Name = IterX.Current.GetAttribute(cx("QC"), "")
                SIE.Code = IterX.Current.GetAttribute(cx("d7f"), "")
                SIE.FileType = IterX.Current.GetAttribute(cx("yp"), "")
                SIE.Import = IterX.Current.GetAttribute(cx("Sz"), "")
                SIE.Export = IterX.Current.GetAttribute(cx("MY"), "")

                SIE.CommWithGps = IterX.Current.GetAttribute(cx("v8y"), "")

                SIE.WptR = IterX.Current.GetAttribute(cx("4R"), "")
                SIE.TrkR = IterX.Current.GetAttribute(cx("rR6"), "")
                SIE.RteR = IterX.Current.GetAttribute(cx("Xkq"), "")

                SIE.WptW = IterX.Current.GetAttribute(cx("MyE"), "")
                SIE.TrkW = IterX.Current.GetAttribute(cx("2bS"), "")
                SIE.RteW = IterX.Current.GetAttribute(cx("Tbq"), "")

                ' Flags are kept only for entries that talk to a GPS device; other entries get an
                ' empty string.
                If SIE.CommWithGps Then
                    SIE.Flags = IterX.Current.GetAttribute(cx("7BP"), "")
                Else
                    SIE.Flags = ""
                End If

                ' Lists are filled independently, so one entry can sit in the import, export and
                ' GPS lists at once.
                If SIE.Import Then ItemIdx = ImportFileTypes.Add(SIE)
                If SIE.Export Then ItemIdx = ExportFileTypes.Add(SIE)

                If SIE.CommWithGps Then GpsDeviceTypes.Add(SIE)
            Next

        Catch ex As Exception
            ' If an entry fails partway, the loop stops here; entries already added stay in the
            ' lists.
            LogError(Script.AppName, Script.Version, cx("vDR"),
                         cx("Hn2"), cx("Zs7"), ex.Message, "", True)

        End Try

        ' Filters are rebuilt even after a logged failure, from whatever entries were loaded.
        ImportFilter = GetImportFilter()
        ExportFilter = GetExportFilter()

    End Sub

    ''' <summary>
    ''' Joins each entry as Name, separator, FileType and terminator, then cuts the last character.
    ''' For two entries A and B, that is A's four parts followed by B's four parts, minus the final
    ''' character.
    ''' </summary>
    Private Function GetImportFilter() As String
        Dim Filter As String = ""

        Dim IE As New sImportExport

        For I As Integer = 0 To ImportFileTypes.Count - 1
            IE = ImportFileTypes(I)

            Filter = Filter & IE.Name & cx("j9") & IE.FileType & cx("fev")
        Next

        ' Guards the Mid call below, which would be given a length of -1 for an empty string.
        If Filter = "" Then Return ""

        Return Mid(Filter, 1, Len(Filter) - 1)

    End Function

    Private Function GetExportFilter() As String
        Dim Filter As String = ""

        Dim IE As New sImportExport

        For I As Integer = 0 To ExportFileTypes.Count - 1
            IE = ExportFileTypes(I)

            Filter = Filter & IE.Name & cx("38O") & IE.FileType & cx("lJr")
        Next

        If Filter = "" Then Return ""

        Return Mid(Filter, 1, Len(Filter) - 1)

    End Function

    ''' <summary>
    ''' Index is 1-based, so 1 returns element 0. This matches an entry's position in ImportFilter,
    ''' which lists entries in the same order.
    ''' </summary>
    Private Function GetImportIEType(ByVal Index As Integer) As sImportExport
        Return ImportFileTypes(Index - 1)
    End Function

    Private Function GetExportIEType(ByVal Index As Integer) As sImportExport
        Return ExportFileTypes(Index - 1)
    End Function

    ''' <summary>
    ''' Linear search that returns True at the first entry whose Code matches. On a miss, IE keeps
    ''' the last entry examined, or its incoming value when the list is empty.
    ''' </summary>
    Public Function GetImportIEType(ByVal Code As String, ByRef IE As sImportExport) As Boolean

        For I As Integer = 0 To ImportFileTypes.Count - 1
            IE = ImportFileTypes(I)

            If IE.Code = Code Then
                Return True     'Nalezeno
            End If
        Next

        Return False    'Nenalezeno

    End Function

#End Region

#Region "Maps"

#Region "Directmaps"

#End Region

#End Region

#Region "cSearch"

#End Region

#Region "Databases"

#End Region

#Region "Settings"

#End Region

#Region "StartupArguments"

#End Region

#Region "XLangNav"

#End Region

#Region "Script"

#End Region

End Class
