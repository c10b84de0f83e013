' Gives the shared application object its links to the web, the embedded map browser, the tool
' windows, the error and debug logs, and installer scripts. GetProxy supplies the optional proxy
' that DownloadFile uses. SetGoogleMapsView converts the map screen's centre and corners to WGS84,
' builds JavaScript lines, and passes them to ExecuteGoogleMapsScripts, which runs them in the
' WebView2 of the maps form. Most caught exceptions go to LogError, which appends a tab-separated
' line to log.txt and can show a message box. BeginInstall unloads the DMTs and closes the search
' database, and EndInstall reloads them.
Imports DotNetMagic2005.Core
Imports Crownwood
Imports SerialNet
Imports System.Text.RegularExpressions
Imports Brejc.Win32
Imports Zennoza.QuoGraphicsShared
Imports System.IO
Imports System.Data.Odbc
Imports System.Xml.XPath
Imports System.Net.Sockets
Imports GeoMag70.GeoMagChilkat
Imports System.Net
Imports System.Xml.Serialization
Imports Microsoft.VisualBasic.Devices
Imports System.Web.Script.Serialization
Imports System.Runtime.InteropServices
Imports OpenNETCF.Desktop.Communication

Partial Public Class cPublic

    ''' <summary>
    ''' Builds a mailto URI and lets the shell open it in the default mail client. Only Message is
    ''' percent-encoded; Recipient and Subject go into the URI unchanged. It returns False when the
    ''' launch throws, after LogError has shown the message box because Verbose is True.
    ''' </summary>
    Public Function OpenDefaultEmailClient(ByVal Recipient As String, ByVal Subject As String, ByVal Message As String) As Boolean

        Try
            Dim psi As New System.Diagnostics.ProcessStartInfo()
            psi.UseShellExecute = True
            psi.FileName = "mailto:" & Recipient & "?Subject=" & Subject & "&Body=" & System.Uri.EscapeDataString(Message)
            System.Diagnostics.Process.Start(psi)
            Return True
        Catch ex As Exception
            Me.LogError(Me.Script.FileName, Me.Script.Title, "cPublic", "OpenDefaultEmailClient", Err.Number, ex.Message, "", True)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns Nothing when the proxy is disabled or building it throws, so callers must treat
    ''' Nothing as "use the default". A non-empty ProxyDomain selects the three-argument credential.
    ''' </summary>
    Public Function GetProxy() As System.Net.WebProxy

        If Me.Settings.ProxyEnabled Then

            Try

                Dim oNetworkCredential As System.Net.NetworkCredential = Nothing
                If Me.Settings.ProxyDomain <> "" Then
                    oNetworkCredential = New System.Net.NetworkCredential(Me.Settings.ProxyUsername, Me.Settings.ProxyPassword, Me.Settings.ProxyDomain)
                Else
                    oNetworkCredential = New System.Net.NetworkCredential(Me.Settings.ProxyUsername, Me.Settings.ProxyPassword)
                End If

                Dim oWebProxy As New System.Net.WebProxy(Me.Settings.ProxyAddress, Me.Settings.ProxyPort)
                oWebProxy.Credentials = oNetworkCredential

                Return oWebProxy

            Catch ex As Exception
                Me.LogError(Me.Script.FileName, Me.Script.Title, "cPublic", "GetProxy", Err.Number, ex.Message, "", False)
                Return Nothing
            End Try

        Else
            Return Nothing
        End If

    End Function

    Public Function DownloadFile(ByVal Url As String) As String

        Try

            ' Splitting on '?' and '#' and taking element 0 removes the query and fragment before
            ' GetFileName takes the segment.
            Dim FileName As String = Me.TemporaryFolder & IO.Path.GetFileName(Url.Split("?"c, "#"c)(0))
            ' An existing file of the same name is deleted first, so an old copy cannot be
            ' mistaken for the new download.
            If IO.File.Exists(FileName) Then IO.File.Delete(FileName)
            Dim oWebClient As New System.Net.WebClient()
            Try

                Dim ProxySettings As System.Net.WebProxy = Me.GetProxy
                ' The proxy is only assigned when GetProxy returned one; otherwise WebClient keeps
                ' its own default proxy.
                If Not ProxySettings Is Nothing Then oWebClient.Proxy = ProxySettings

                oWebClient.DownloadFile(Url, FileName)
            Finally
                ' Finally disposes the client even when DownloadFile throws; the exception then
                ' reaches the outer Catch, which logs it without a message box.
                oWebClient.Dispose()
            End Try
            oWebClient = Nothing
            Return FileName

        Catch ex As Exception
            Me.LogError(Me.Script.FileName, Me.Script.Title, "cPublic", "DownloadFile", Err.Number, ex.Message, "", False)
            Return ""
        End Try

    End Function

    Public Function IsUrlValid(ByVal Url As String, Optional ByVal CheckWebResponse As Boolean = False) As Boolean

        If Url.Trim = "" Then
            Return False
        ElseIf Url.ToLower.IndexOf("http://") < 0 And Url.ToLower.IndexOf("https://") < 0 Then
            Return False
        End If

        Dim bRes As Boolean = False

        If Url.ToLower.StartsWith("http://") Or Url.ToLower.StartsWith("https://") Then
            ' A URL that is only the scheme leaves bRes False through the empty Case.
            Select Case Url.ToLower.Trim
                Case "http://", "https://"
                Case Else
                    bRes = True
            End Select
        End If
        If bRes And CheckWebResponse Then

            bRes = False

            If Url.ToLower.StartsWith("www.") Then Url = "http://" & Url

            Dim oResponse As System.Net.HttpWebResponse = Nothing
            Try

                Dim oRequest As System.Net.HttpWebRequest = System.Net.WebRequest.Create(Url)
                ' HttpWebRequest throws WebException for error status codes, so a 404 or 500 ends
                ' in the Catch and gives False, just like a failed connection.
                oResponse = oRequest.GetResponse()
                bRes = True

            Catch ex As Exception
                bRes = False
            Finally
                ' The response is closed so its connection is released whether or not the request
                ' succeeded.
                If oResponse IsNot Nothing Then
                    oResponse.Close()
                End If
            End Try

        End If

        Return bRes

    End Function

    ''' <summary>
    ''' Returns False while the application is loading or maps are inactive. Each item has runs of
    ''' whitespace, including embedded line breaks, collapsed to one space and is followed by a
    ''' newline. ExecuteScriptAsync is not awaited, so True means the script was sent, not that it
    ''' finished. If the menu command is not found, execution reaches End Function and the result is
    ''' False.
    ''' </summary>
    Public Function ExecuteGoogleMapsScripts(ByVal Script As ArrayList) As Boolean

        If Me.LoadingApplication Then
            Return False
        ElseIf Not Me.GoogleMapsActive Then
            Return False
        End If

        Dim Text As String = ""

        For Each line As String In Script
            line = Regex.Replace(line, "\s+", " ")
            Text = Text & line & vbNewLine
        Next

        Try
            ' The command is looked up by its description text, so changing that text in the main
            ' menu breaks this lookup here and in the Show and Hide methods.
            Dim vMenuCommand As Crownwood.DotNetMagic.Menus.MenuCommand = goPublic.FindMenuCommand(frmMain.GetMainMenu, "Shows or hides the Google Earth tool")
            If vMenuCommand IsNot Nothing Then
                ' The form is shown before the script runs, so the WebView2 is on screen when it
                ' executes.
                frmMain.ChildFormShowHide(vMenuCommand, frmMain.fGoogleMaps, True)
                frmMain.fGoogleMaps.WebBrowser1.CoreWebView2.ExecuteScriptAsync(Text)
                Return True
            End If
        Catch ex As Exception
            Me.LogError(Me.Script.FileName, Me.Script.Title, "cPublic", "ExecuteGoogleMapsScripts", Err.Number, ex.Message, Text, False)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Runs only when the application is idle and the maps form exists, is visible, and is not
    ''' minimized. The Position and Zoom arguments each need their matching setting on and their
    ''' suppress flag off.
    ''' </summary>
    Public Sub SetGoogleMapsView(ByVal Position As Boolean, ByVal Zoom As Boolean, Optional ByVal bGoogleEarthLoaded As Boolean = False)

        If Me.LoadingApplication Then Exit Sub
        If Me.UnloadingApplication Then Exit Sub
        If Not Me.GoogleMapsActive Then Exit Sub
        If Me.Settings Is Nothing Then Exit Sub
        ' Exits only when both sync settings are off.
        If Not Me.Settings.GoogleMapsSyncPosition And Not Me.Settings.GoogleMapsSyncZoom Then Exit Sub

        If frmMain.fGoogleMaps Is Nothing Then Exit Sub
        If Not frmMain.fGoogleMaps.Visible Then Exit Sub
        If frmMain.fGoogleMaps.WindowState = FormWindowState.Minimized Then Exit Sub

        Dim aScripts As New ArrayList

        Dim Latitude, Longitude As Double
        If Position And Not Me.SuppressGoogleMapsSyncPosition And Me.Settings.GoogleMapsSyncPosition Then
            ' MathConvert writes longitude before latitude, while google.maps.LatLng takes
            ' latitude first, which is why the arguments swap order below.
            Me.WorldConverter.MathConvert(Me.MapScreen.CrdSysId, KoordinatniIndexi.WGS84, Me.MapScreen.Xc, Me.MapScreen.Yc, Longitude, Latitude)
            ' InvariantCulture keeps a dot as the decimal separator; under a comma-decimal
            ' culture, 46.5 would otherwise become "46,5" and break the JavaScript argument list.
            aScripts.Add("MapsContainer.clearOverlays();drawCircle(maps,new google.maps.LatLng(" & Latitude.ToString(Globalization.CultureInfo.InvariantCulture) & "," & Longitude.ToString(Globalization.CultureInfo.InvariantCulture) & "),5);")
            aScripts.Add("maps.setCenter(MapsContainer.circleCenter);")
            aScripts.Add("maps.mapsCenter=maps.getCenter();")
            aScripts.Add("MapsContainer.centerChanged();")
            aScripts.Add("MapsContainer.refresh();")
        End If

        Dim Latitude1, Longitude1, Latitude2, Longitude2 As Double
        If Zoom And Not Me.SuppressGoogleMapsSyncZoom And Me.Settings.GoogleMapsSyncZoom Then
            Me.WorldConverter.MathConvert(Me.MapScreen.CrdSysId, KoordinatniIndexi.WGS84, Me.MapScreen.X1, Me.MapScreen.Y1, Longitude1, Latitude1)
            Me.WorldConverter.MathConvert(Me.MapScreen.CrdSysId, KoordinatniIndexi.WGS84, Me.MapScreen.X2, Me.MapScreen.Y2, Longitude2, Latitude2)
            ' The screen corners (X1,Y1) and (X2,Y2) become the south-west and north-east pair
            ' handed to fitBounds.
            aScripts.Add("maps.mapsCenter=maps.getCenter();MapsContainer.fitBounds(new google.maps.LatLngBounds(new google.maps.LatLng(" & Latitude1.ToString(Globalization.CultureInfo.InvariantCulture) & "," & Longitude1.ToString(Globalization.CultureInfo.InvariantCulture) & "),new google.maps.LatLng(" & Latitude2.ToString(Globalization.CultureInfo.InvariantCulture) & "," & Longitude2.ToString(Globalization.CultureInfo.InvariantCulture) & ")));")
        End If

        ' The suppress flags are one-shot: they are cleared after every call, whether or not they
        ' blocked anything.
        Me.SuppressGoogleMapsSyncPosition = False
        Me.SuppressGoogleMapsSyncZoom = False

        Me.ExecuteGoogleMapsScripts(aScripts)

    End Sub

    Public Function GetGoogleEarthForm() As Form
        Return frmMain.fGoogleMaps
    End Function

    ''' <summary>
    ''' Does nothing if the form is already visible. After ChildFormShowHide, the menu command's
    ''' Checked state is stored as the saved visibility.
    ''' </summary>
    Public Sub ShowQuickDistanceForm()

        If frmMain.fQuickDistance.Visible Then Exit Sub
        Dim vMenuCommand As Crownwood.DotNetMagic.Menus.MenuCommand = Me.FindMenuCommand(frmMain.GetQuickToolsmenu, "cmdQuickDistance")
        If vMenuCommand Is Nothing Then Exit Sub
        frmMain.ChildFormShowHide(vMenuCommand, frmMain.fQuickDistance, False)
        Me.Settings.FormQuickDistanceVisible = vMenuCommand.Checked

    End Sub

    Public Sub ShowGoogleEarthForm()

        If frmMain.fGoogleMaps.Visible Then Exit Sub
        Dim vMenuCommand As Crownwood.DotNetMagic.Menus.MenuCommand = Me.FindMenuCommand(frmMain.GetMainMenu, "Shows or hides the Google Earth tool")
        If vMenuCommand Is Nothing Then Exit Sub
        frmMain.ChildFormShowHide(vMenuCommand, frmMain.fGoogleMaps, False)
        Me.Settings.FormGoogleEarthVisible = vMenuCommand.Checked

    End Sub

    ''' <summary>
    ''' Makes the same ChildFormShowHide call as ShowGoogleEarthForm; only the Visible check decides
    ''' which way the call is meant to go.
    ''' </summary>
    Public Sub HideGoogleEarthForm()

        If frmMain.fGoogleMaps.Visible Then

            Dim vMenuCommand As Crownwood.DotNetMagic.Menus.MenuCommand = Me.FindMenuCommand(frmMain.GetMainMenu, "Shows or hides the Google Earth tool")
            If vMenuCommand Is Nothing Then Exit Sub

            frmMain.ChildFormShowHide(vMenuCommand, frmMain.fGoogleMaps, False)
            Me.Settings.FormGoogleEarthVisible = vMenuCommand.Checked
        End If

    End Sub

    ''' <summary>
    ''' Appends one tab-separated line: date, time, Name-Build, Class:Procedure, Number - Message,
    ''' then the extra text. Callers pass Script.FileName and Script.Title as the name and build.
    ''' FileMode.Append creates log.txt if needed, and the folder is created first.
    ''' </summary>
    Public Overloads Sub LogError(ByVal ApplicationName As String, _
                                  ByVal ApplicationBuild As String, _
                                  ByVal ClassName As String, _
                                  ByVal ProcedureName As String, _
                                  ByVal ErrorNumber As String, _
                                  ByVal ErrorMessage As String, _
                                  Optional ByVal ExtraDescription As String = "", _
                                  Optional ByVal Verbose As Boolean = False)

        Dim fFilePath As String = Me.ApplicationDataFolder & "\log.txt"
        Dim fFolderPath As String = IO.Path.GetDirectoryName(fFilePath)
        If Not Directory.Exists(fFolderPath) Then Directory.CreateDirectory(fFolderPath)
        Dim fStream As FileStream = New FileStream(fFilePath, FileMode.Append)
        Dim sReader As StreamWriter = New StreamWriter(fStream)

        sReader.WriteLine(DateTime.Now.ToShortDateString & vbTab & _
                          DateTime.Now.ToLongTimeString & vbTab & _
                          ApplicationName & "-" & _
                          ApplicationBuild & vbTab & _
                          ClassName & ":" & _
                          ProcedureName & vbTab & _
                          ErrorNumber & " - " & _
                          ErrorMessage & vbTab & _
                          ExtraDescription)

        sReader.Flush()
        sReader.Close()
        fStream.Close()

        ' With Verbose, the message box title is the script file name followed by language string
        ' 102.
        If Verbose Then _
              MessageBox.Show(ErrorMessage, _
                            Me.Script.FileName + Me.GetLanguageValue(102, "", "", "", "", "", "", ""), _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error)

    End Sub

    ''' <summary>
    ''' Appends a timestamped line to debug.txt in the user's Documents folder, using the same
    ''' format as LogError's first two columns.
    ''' </summary>
    Public Sub WriteDebugLog(ByVal Value As String)

        Dim fFilePath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\debug.txt"
        Dim fStream As FileStream = New FileStream(fFilePath, FileMode.Append)
        Dim sReader As StreamWriter = New StreamWriter(fStream)
        sReader.WriteLine(DateTime.Now.ToShortDateString & vbTab & DateTime.Now.ToLongTimeString & vbTab & Value)
        sReader.Flush()
        sReader.Close()
        fStream.Close()

    End Sub

    Public Sub ViewLogFile()

        ' The log viewer is shown modally with the main form as owner and disposed after it
        ' closes.
        Dim oFrmLogFile As New frmLogFile
        oFrmLogFile.ShowDialog(Me.GetMainForm)
        oFrmLogFile.Dispose()

    End Sub

    ''' <summary>
    ''' The filter comes from language string 1168, filled with the script's file extension.
    ''' RestoreDirectory is set only when the remembered folder no longer exists. The chosen folder
    ''' is saved and the windows refreshed before the script runs.
    ''' </summary>
    Public Sub OpenInstallerFile()

        Dim oOpenFileDialog As New OpenFileDialog
        oOpenFileDialog.Title = Me.GetLanguageValue(1167, "", "", "", "", "", "Open installer file", "")
        oOpenFileDialog.Filter = Me.GetLanguageValue(1168, Me.Script.FileExtension, "", "", "", "", "", "")
        oOpenFileDialog.InitialDirectory = Me.Settings.LastFolderOpenInstallerFile
        oOpenFileDialog.RestoreDirectory = Not Directory.Exists(Me.Settings.LastFolderOpenInstallerFile)
        If oOpenFileDialog.ShowDialog(Me.GetMainForm) = DialogResult.OK Then
            Me.Settings.LastFolderOpenInstallerFile = Path.GetDirectoryName(oOpenFileDialog.FileName)
            Me.RefreshWindows()
            RunScriptFile(oOpenFileDialog.FileName)
        End If
        oOpenFileDialog.Dispose()

    End Sub

    ''' <summary>
    ''' Skips the dialog and leaves the remembered folder unchanged.
    ''' </summary>
    Public Sub OpenInstallerFile(ByVal Path As String)
        Me.RunScriptFile(Path)
    End Sub

    Public Sub RunScriptFile(ByVal Path As String)

        ' Map handles are released before the script file is opened.
        Me.FreeMxMapHandles()
        Me.Script.OpenFile(Path)

    End Sub

    ''' <summary>
    ''' Unloads every loaded DMT and sets LoadedDmts to Nothing, so any use of the list before
    ''' EndInstall finds Nothing. This call must be paired with EndInstall.
    ''' </summary>
    Public Sub BeginInstall()

        For Each QuoDmt As cQuoDmt In LoadedDmts
            QuoDmt.Unload()
        Next
        Me.LoadedDmts.Clear()
        Me.LoadedDmts = Nothing

        frmMain.fSearch.CloseDatabase()

    End Sub

    Public Sub EndInstall(ByVal Result As System.Windows.Forms.DialogResult)

        ' Rebuilds the list from Dmts, keeping only those whose Load returns True.
        Me.LoadedDmts = New ArrayList
        For Each Dmt As cQuoDmt In Me.Dmts
            If Dmt.Load Then Me.LoadedDmts.Add(Dmt)
        Next

        If Me.LoadedDmts.Count > 0 Then
            Try
                ' If sorting fails, the error is logged and the list stays in load order.
                Me.LoadedDmts.Sort(New SortByResolution)
            Catch ex As Exception
                Me.LogError(Me.Script.FileName, Me.Script.Title, "cPublic", "EndInstall", Err.Number, ex.Message, "", False)
            End Try
        End If

        ' The search database is reopened here only on Cancel.
        If Result = Windows.Forms.DialogResult.Cancel Then frmMain.fSearch.OpenDatabase()

    End Sub

    Public Function GetLoadedMaps() As ArrayList

        ' Returns new cMapInfo snapshots of name, key and visibility, so changes to the list do
        ' not touch LoadedMaps.
        Dim aMaps As New ArrayList

        For Each m As cMap In Me.LoadedMaps
            aMaps.Add(New DravaRex.cMapInfo(m.Name, m.Key, m.Visible))
        Next

        Return aMaps

    End Function

    Public Function GetLoadedMaps(ByVal MapType As String) As ArrayList

        Dim aMaps As New ArrayList

        For Each m As cMap In LoadedMaps
            ' Compares the short runtime class name exactly, so "cMap" matches only objects whose
            ' class is cMap itself, not derived classes.
            If m.GetType.Name = MapType Then
                aMaps.Add(New DravaRex.cMapInfo(m.Name, m.Key, m.Visible))
            End If
        Next

        Return aMaps

    End Function

End Class
