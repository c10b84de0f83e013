Imports System.Reflection
Imports Crownwood.DotNetMagic.Menus
Imports Zennoza

''' <summary>
''' Preferences, live GPS, mobile export, plug-ins, help and account, and the web exchange of GPX files; the tile shop.
''' </summary>
Public Class ToolsTests

    Private Shared Function P() As cPublic
        Dim app As cPublic = BehindTheGate.Start()
        If Not app.GetMainForm.Visible Then app.GetMainForm.Show()
        Application.DoEvents()
        Return app
    End Function

    Private Shared Function Main() As frmMain
        Return CType(P.GetMainForm, frmMain)
    End Function

    Private Shared Function Find(Of T)(parent As Control, name As String) As T
        Return CType(CObj(parent.Controls.Find(name, True)(0)), T)
    End Function

    Private Shared Sub Click(parent As Control, name As String)
        Find(Of Button)(parent, name).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>Clicks a toolbar item (a tool window's command or a bar's button) as its button does.</summary>
    Private Shared Sub Raise(item As Object)
        item.GetType.GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(item, {EventArgs.Empty})
        Application.DoEvents()
    End Sub

    ''' <summary>The live GPS window's commands: 0 start/stop, 2 settings.</summary>
    Private Shared Function Tool(f As Form, index As Integer) As Object
        Dim bar As Object = f.Controls.Find("toolLiveGps", True)(0)
        Return bar.Commands(index)
    End Function

    Private Shared Function Command(description As String) As MenuCommand
        Return P.FindMenuCommand(Find(Of MenuControl)(Main, "mnuMain"), description)
    End Function

    ''' <summary>
    ''' Runs act; each modal window that opens meanwhile is handed to answer (which may press its buttons)
    ''' and closed. Returns each one's type name, title and (for a message box) text; a message box that
    ''' BehindTheGate answered first is there with its title.
    ''' </summary>
    Private Shared Function Dialogs(act As Action, Optional answer As Action(Of Form) = Nothing) As List(Of String)
        Dim seen As New List(Of String), boxes As Integer = BehindTheGate.MessageBoxTexts.Count
        Dim t As New Timer With {.Interval = 100}
        Dim busy As Boolean = False
        AddHandler t.Tick, Sub()
                               ' An answer's own message box (closed by BehindTheGate) runs a loop that ticks again.
                               If busy Then Return
                               busy = True
                               For Each f As Form In Application.OpenForms
                                   If Not f.Modal Then Continue For
                                   Dim msg As FieldInfo = f.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                   seen.Add(f.GetType.Name & "|" & f.Text & "|" & If(msg Is Nothing, "", CStr(msg.GetValue(f))))
                                   If answer IsNot Nothing Then answer(f)
                                   If f.Visible Then f.Close()
                                   Exit For
                               Next
                               busy = False
                           End Sub
        t.Start()
        Try
            act()
        Finally
            t.Dispose()
        End Try
        seen.AddRange(BehindTheGate.MessageBoxTexts.Skip(boxes).Select(Function(title) "MessageBoxForm|" & title & "|"))
        Return seen
    End Function

    Private Shared Sub WaitFor(done As Func(Of Boolean))
        Dim until As Date = Now.AddSeconds(10)
        Do While Not done() AndAlso Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>The data files that the installer puts into the application data folder.</summary>
    Private Shared Sub Install(name As String)
        Dim target As String = P.ApplicationDataFolder & "\" & name
        If Not File.Exists(target) Then File.Copy(Path.Combine(Path.GetDirectoryName(GetType(ToolsTests).Assembly.Location), "AppData", name), target)
    End Sub

    <Fact>
    Public Sub PreferencesAreSavedOnOkAndLoadedBack()
        Install("ApplicationProfiles.xml")
        Install("Languages.xml")
        Dim f As New frmPreferences
        f.Show(Main)
        Find(Of NumericUpDown)(f, "numMonitorWidth").Value = 345
        Find(Of TextBox)(f, "txtProxyPort").Text = ""
        Click(f, "btnOK")
        P.Settings.MonitorWidthInMillimeters = 0
        P.Settings.ProxyPort = 8080
        P.Settings.Load()
        Assert.Equal(345, P.Settings.MonitorWidthInMillimeters)
        ' The empty port is taken as Val("") = 0.
        Assert.Equal(0, P.Settings.ProxyPort)
    End Sub

    <Fact>
    Public Sub PreferencesListEveryProfileAndLanguageOfTheirFiles()
        Dim section As String = "Language-" & P.Settings.Language
        Dim files As New Dictionary(Of String, String) From {
            {P.ApplicationDataFolder & "\ApplicationProfiles.xml", "<ApplicationProfiles><" & section & "><ItemNo1 Text=""A"" CountryCode=""AA"" /><ItemNo2 Text=""B"" CountryCode=""BB"" /></" & section & "></ApplicationProfiles>"},
            {P.ApplicationDataFolder & "\Languages.xml", "<Languages><" & section & "><itemno1 Text=""A"" Value=""aa"" /><itemno2 Text=""B"" Value=""bb"" /></" & section & "></Languages>"}}
        Dim given As New Dictionary(Of String, String)
        For Each file As String In files.Keys
            given(file) = If(IO.File.Exists(file), IO.File.ReadAllText(file), Nothing)
            IO.File.WriteAllText(file, files(file))
        Next
        Dim f As New frmPreferences
        Try
            f.Show(Main)
            Assert.Equal(2, Find(Of ComboBox)(f, "cmbApplicationProfile").Items.Count)
            Assert.Equal(2, Find(Of ComboBox)(f, "cmbApplicationLanguage").Items.Count)
        Finally
            f.Close()
            For Each file As String In given.Keys
                If given(file) Is Nothing Then IO.File.Delete(file) Else IO.File.WriteAllText(file, given(file))
            Next
        End Try
    End Sub

    <Fact>
    Public Sub LiveGpsRecordsTheSerialPortsSentencesAsATrack()
        Dim nmea As String = Path.GetTempFileName
        File.WriteAllLines(nmea, {"$GPGGA,120000.00,4603.0000,N,01430.0000,E,1,08,0.9,300.0,M,47.0,M,,*69",
                                  "$GPRMC,120000.00,A,4603.0000,N,01430.0000,E,10.0,90.0,151226,,,A*51"})
        Environment.SetEnvironmentVariable("SERIAL_COM7", nmea)
        Dim layer As cLayer = P.Groups(0).Layers(0)
        Find(Of Crownwood.DotNetMagic2005.Controls.TreeControl)(Main.fExplorer, "treeProject").SelectedNode = layer.ProjectNode
        Dim count As Integer = layer.MapObjects.Count
        Command("QuoTrails options").OnClick(EventArgs.Empty)
        Dim f As frmLiveGps = Application.OpenForms.OfType(Of frmLiveGps).Single
        ' Settings: the port that SERIAL_COM7 names, one point a second.
        Dialogs(Sub() Raise(Tool(f, 2)),
                Sub(s)
                    Dim port As ComboBox = Find(Of ComboBox)(s, "cmbPort")
                    port.SelectedIndex = port.FindStringExact("COM7")
                    Find(Of NumericUpDown)(s, "numTime").Value = 1
                    Click(s, "btnOK")
                End Sub)
        Raise(Tool(f, 0))
        Assert.Equal(count + 1, layer.MapObjects.Count)
        Dim segment As cSegment = CType(CType(layer.MapObjects(count), cTrack).Segments(0), cSegment)
        WaitFor(Function() segment.Points.Count > 0)
        Raise(Tool(f, 0))
        f.Close()
        Dim pt As cPoint = CType(segment.Points(0), cPoint)
        Assert.Equal(14.5, pt.Longitude, 6)
        Assert.Equal(46.05, pt.Latitude, 6)
        Assert.Equal(10 * 1852 / 3600.0, pt.Speed, 3)
        Assert.Equal(90.0, pt.Bearing, 3)
    End Sub

    <Fact>
    Public Sub LiveGpsWithoutAPortStaysStopped()
        Dim f As New frmLiveGps
        f.Show(Main)
        Dim seen As List(Of String) = Dialogs(Sub()
                                                  Raise(Tool(f, 2))
                                                  Raise(Tool(f, 0))
                                              End Sub,
                                              Sub(s)
                                                  If Not TypeOf s Is frmLiveGpsSettings Then Return
                                                  Find(Of ComboBox)(s, "cmbPort").SelectedIndex = 0
                                                  Click(s, "btnOK")
                                              End Sub)
        ' The port cannot be opened: the form says so (a message box) and stays ready to start.
        Assert.Equal(1, seen.FindAll(Function(x) x.StartsWith("MessageBoxForm")).Count)
        Assert.Equal("start", CStr(Tool(f, 0).Tag))
        f.Close()
    End Sub

    <Fact>
    Public Sub PlugInIsFoundListedAndStartedWithTheHost()
        Dim folder As String = Path.Combine(Path.GetTempPath, "h19plugins" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(folder)
        Dim old As String = P.Settings.PluginsFolder
        P.Settings.PluginsFolder = folder
        File.Copy(Path.Combine(Path.GetDirectoryName(GetType(ToolsTests).Assembly.Location), "ExamplePlugin.dll"), folder & "\ExamplePlugin.dll")
        ' The package: the plug-in's description, encrypted and zipped as FindPlugins reads it.
        ' Its menu text differs from its key, which the click hands on.
        Dim xml As New MemoryStream(Text.Encoding.UTF8.GetBytes("<AVAILABLE_PLUGIN><ASSEMBLY_PATH>$PluginsDir\ExamplePlugin.dll</ASSEMBLY_PATH>" &
            "<MenuTextEN>Example plug-in</MenuTextEN><Key>ExamplePlugin</Key><ActKey>Example</ActKey></AVAILABLE_PLUGIN>"))
        Dim encrypted As New MemoryStream
        Assert.True(P.Security.EncryptStreamToMemory(xml, "<DECRYPT_PASSWORD>", encrypted))
        Assert.True(P.Zip.CompressFromStreamToFile(New MemoryStream(encrypted.ToArray), Path.Combine(folder, "Example.qpf"), "<ZIP_PASSWORD>"))
        ' The main menu's builder lists the plug-ins (frmMain's first Shown runs it).
        GetType(frmMain).GetMethod("m_InitAvailablePlugins", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Main, Nothing)
        P.Settings.PluginsFolder = old
        Command("Example plug-in").OnClick(EventArgs.Empty)
        Dim plugin As Form = Application.OpenForms.Cast(Of Form).Single(Function(x) x.GetType.FullName = "ExamplePlugin.frm1")
        Assert.True(plugin.Visible)
        ' Run asked the host, through its cWrapper, for the data folder.
        Assert.Equal(P.ApplicationDataFolder, plugin.Text)
        plugin.Close()
    End Sub

    <Fact>
    Public Sub PlugInIsLoadedHiddenWhenAScriptAsksTheHostForIt()
        Dim List As FieldInfo = GetType(frmMain).GetField("PluginArray", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim old As Object = List.GetValue(Main)
        Dim dll As String = Path.Combine(Path.GetDirectoryName(GetType(ToolsTests).Assembly.Location), "ExamplePlugin.dll")
        List.SetValue(Main, New Plugin.AvailablePlugin() {New Plugin.AvailablePlugin With {.Key = "ExamplePlugin", .AssemblyPath = dll}})
        Try
            ' A script's cWrapper.LoadPlugin: the plug-in's window is made, Run is done, and the window is kept hidden.
            Assert.True(P.LoadPlugin("ExamplePlugin"))
            Dim plugin As Form = CType(CType(List.GetValue(Main), Plugin.AvailablePlugin())(0).Instance, Form)
            Assert.False(plugin.Visible)
            Assert.Equal(P.ApplicationDataFolder, plugin.Text)
            plugin.Close()
        Finally
            List.SetValue(Main, old)
        End Try
    End Sub

    <Fact>
    Public Sub LogFileWindowShowsTheLoggedErrors()
        P.LogError("ToolsTests", "", "", "", "", "logged by the test", "", False)
        Dim log As String = Nothing
        Dialogs(Sub() Command("View logfile").OnClick(EventArgs.Empty), Sub(f) log = Find(Of TextBox)(f, "txtLog").Text)
        Assert.Contains("logged by the test", log)
    End Sub

    <Fact>
    Public Sub MyQuoIsNotOfferedToAnUnactivatedCopyAndItsButtonsAnswerTheirCodes()
        Assert.Null(Command("Select MyQuo"))
        Dim f As New frmMyQuo
        f.Show(Main)
        Click(f, "btnViewLogFile")
        Assert.Equal(7, f.Result)
        Assert.False(f.Visible)
    End Sub

    ''' <summary>Runs act against the exchange stand-in (which refuses sign-in); returns the requests it logged.</summary>
    Private Shared Function Exchange(act As Action) As String
        Using Server As New ExchangeServer.Server(18739, "")
            Server.Start()
            Dim Settings As Configuration.ApplicationSettingsBase = CType(GetType(VeldaRix.cScript).Assembly.GetType("VeldaRix.My.MySettings").GetProperty("Default").GetValue(Nothing), Configuration.ApplicationSettingsBase)
            Settings("QuoScript_com_braririo_exchange_QuoExchangeService") = Server.BaseUrl & "QuoExchangeService/QuoExchangeService.asmx"
            Dim requests As New StringWriter
            Dim out As TextWriter = Console.Out
            Console.SetOut(TextWriter.Synchronized(requests))
            Try
                act()
            Finally
                Console.SetOut(out)
            End Try
            Return requests.ToString
        End Using
    End Function

    Private Shared Function BarItem(bar As String, name As String) As Object
        Dim b As Object = Main.fExplorer.Controls.Find(bar, True)(0)
        Return CType(b.Items, IEnumerable).Cast(Of Object).First(Function(i) i.Name = name)
    End Function

    <Fact>
    Public Sub ExchangeOfGpxStopsAtTheRefusedSignIn()
        Dim requests As String = Exchange(Sub() Dialogs(Sub() Raise(BarItem("barProject", "btnExportMXMobileData"))))
        ' The device list is refused, so no device is chosen and nothing is pushed.
        Assert.Contains("GetDevicesForUser", requests)
        Assert.DoesNotContain("PushGpx", requests)
    End Sub

    <Fact>
    Public Sub MobileExportWithoutAMapForMobilesPreparesNothing()
        For Each m As cMap In P.LoadedMaps
            m.ExportToMobile = False
        Next
        Dim seen As List(Of String) = Dialogs(Sub() P.ExportToMobile(New ArrayList))
        Assert.Single(seen)
        Assert.False(P.MobileActive)
    End Sub

    <Fact>
    Public Sub MobileExportWritesThePackageOfTheMapsTiles()
        For Each m As cMap In P.LoadedMaps
            m.ExportToMobile = False
        Next
        ' A map not for mobiles ahead of it: the window preselects the map of its last run in its own list.
        Dim other As New PlainMap With {.Key = "h19other", .ExportToMobile = False}
        Dim map As New PlainMap
        map.Key = "h19mobile" : map.Name = "h19 mobile" : map.Activated = True : map.Subscription = New cSubscription("")
        P.Maps.Add(map)
        P.LoadedMaps.AddRange({other, map})
        Dim name As String = "h19" & Guid.NewGuid.ToString("N")
        Try
            Dialogs(Sub() P.ExportToMobile(New ArrayList),
                    Sub(f)
                        If Not TypeOf f Is frmPrepareMobile Then Return
                        ' Characters a map name may not hold are taken out again, after a warning.
                        Find(Of TextBox)(f, "txtMapName").Text = name & "[:]"
                        Find(Of TextBox)(f, "txtDeviceId").Text = "device 7"
                        Find(Of CheckBox)(f, "chkExportMapOnly").Checked = False
                        Click(f, "btnNext")
                    End Sub)
            Dim bar As frmMobileToolbar = Application.OpenForms.OfType(Of frmMobileToolbar).Single
            Assert.True(P.MobileActive)
            ' One tile round the view's centre; Export renders it (progress window) and sends it to no device.
            Assert.Equal(1, bar.MobileDocument.ExportLayer.MapObjects.Count)
            Raise(Find(Of Object)(bar, "tbarMobile").Commands(0))
            WaitFor(Function() Not bar.Visible)
            Assert.False(P.MobileActive)
        Finally
            P.LoadedMaps.Remove(other)
            P.LoadedMaps.Remove(map)
            P.Maps.Remove(map)
        End Try
        Dim folder As String = Path.Combine(Path.GetTempPath, "QuoMobile")
        Dim tiles As Byte() = File.ReadAllBytes(Path.Combine(folder, name & ".dat"))
        Assert.Equal({&HFF, &HD8}, tiles.Take(2).Select(Function(b) CInt(b)))
        Dim index As New MemoryStream
        Assert.True(New cSecurityMobile().DecryptStreamFromFile(Path.Combine(folder, name & ".qsm"), "YOUR_MOBILE_PASSWORD", index))
        Dim xml As String = Text.Encoding.Unicode.GetString(index.ToArray)
        Assert.Contains("DeviceID=""device 7""", xml)
        ' The tile of 2048 pixels is cut into 8 x 8 JPEGs, one after the other in the .dat.
        Assert.Equal(64, xml.Split({"<Tile "}, StringSplitOptions.None).Length - 1)
        Assert.Contains("Begin=""0""", xml)
    End Sub

    <Fact>
    Public Sub MapTransfersToAMobileFindNoDevice()
        ' To a storage card: no removable drive holds the mobile's folder.
        Assert.Single(Dialogs(Sub() Raise(BarItem("barLoadedMaps", "btnLMapsTransferMaps"))))
        ' To a device of the account: the refused device list ends it before the transfer window.
        Dim seen As List(Of String) = Nothing
        Dim requests As String = Exchange(Sub() seen = Dialogs(Sub() Raise(BarItem("barLoadedMaps", "btnTransferMXMobileMaps"))))
        Assert.Contains("GetDevicesForUser", requests)
        Assert.DoesNotContain(seen, Function(s) s.StartsWith("frmMXMapMobileTransfer|"))
    End Sub

    <Fact>
    Public Sub MapTransferShowsAMapWithoutTilesThatTheDeviceHoldsAsOnIt()
        ' The device's list holds the map under the name the sync sends for a map without tiles.
        Dim ms As New MemoryStream
        Using w As New BinaryWriter(New IO.Compression.GZipStream(ms, IO.Compression.CompressionMode.Compress))
            w.Write(1) : w.Write("mobrep[h33map") : w.Write("1") : w.Write("h33.qms")
        End Using
        Dim Soap As Byte() = Text.Encoding.UTF8.GetBytes("<Envelope xmlns='http://schemas.xmlsoap.org/soap/envelope/'><Body><PullSyncFileResponse xmlns='https://exchange.braririo.com/'><PullSyncFileResult>true</PullSyncFileResult><error/><data>" & Convert.ToBase64String(ms.ToArray) & "</data></PullSyncFileResponse></Body></Envelope>")
        Dim Listener As New Net.HttpListener
        Listener.Prefixes.Add("http://127.0.0.1:18741/")
        Listener.Start()
        Listener.BeginGetContext(Sub(r)
                                     Dim c As Net.HttpListenerContext = Listener.EndGetContext(r)
                                     c.Response.ContentType = "text/xml"
                                     c.Response.OutputStream.Write(Soap, 0, Soap.Length)
                                     c.Response.Close()
                                 End Sub, Nothing)
        Dim Settings As Configuration.ApplicationSettingsBase = CType(GetType(VeldaRix.cScript).Assembly.GetType("VeldaRix.My.MySettings").GetProperty("Default").GetValue(Nothing), Configuration.ApplicationSettingsBase)
        Dim OldUrl As Object = Settings("QuoScript_com_braririo_exchange_QuoExchangeService")
        Settings("QuoScript_com_braririo_exchange_QuoExchangeService") = "http://127.0.0.1:18741/"
        Dim map As New cQuoMap With {.Key = "h33map", .Name = "h33", .Activated = True}
        P.Maps.Add(map) : P.LoadedMaps.Add(map)
        Try
            Using f As New frmMXMapMobileTransfer("device 7", "device 7")
                f.Show(Main)
                Assert.Contains(CType(Find(Of Object)(f, "TreeMapsOnDevice").Nodes, IEnumerable).Cast(Of Object), Function(n) n.Key = "h33map")
            End Using
        Finally
            Listener.Close()
            P.LoadedMaps.Remove(map) : P.Maps.Remove(map)
            Settings("QuoScript_com_braririo_exchange_QuoExchangeService") = OldUrl
        End Try
    End Sub

    <Fact>
    Public Sub MapTransferOfAPackageThatCannotBeReadEndsWithAWarning()
        ' A mapset's package (.wpn) that does not unpack, and one of its maps (.gpn), for a storage card.
        Dim dir As String = Path.Combine(Path.GetTempPath, "h31_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        Dim files As New ArrayList
        For Each name As String In {"alps.wpn", "alps.gpn"}
            File.WriteAllBytes(Path.Combine(dir, name), {1, 2, 3})
            files.Add(New cTransferFile(Path.Combine(dir, name), Path.Combine(dir, "card"), "alps", "pass"))
        Next
        Dim owner As frmMain = Main()
        Dim boxes As Integer = BehindTheGate.MessageBoxTexts.Count
        Dim dlg As New frmTransferMapsProgress With {.TransferFiles = files}
        dlg.Show(owner)
        WaitFor(Function() dlg.IsDisposed)
        ' The transfer runs to its end and its closing message.
        Assert.True(dlg.IsDisposed)
        Assert.Equal(DialogResult.OK, dlg.DialogResult)
        Assert.Equal(1, BehindTheGate.MessageBoxTexts.Count - boxes)
    End Sub

    <Fact>
    Public Sub MobileMapTransferToADeviceWithoutItsMapFolderIsLoggedAsFailed()
        ' A rendered map straight in the maps folder goes to the device's map folder, which this device
        ' (no phone is connected) does not hold.
        Dim old As String = P.Settings.MapsFolder
        P.Settings.MapsFolder = Path.Combine(Path.GetTempPath, "h35maps")
        Dim file As String = Path.Combine(P.Settings.MapsFolder, "h35_" & Guid.NewGuid.ToString("N") & ".mj")
        Try
            Dim dlg As New frmTransferMobileMapsProgress(New QuoMtp.PortableDevice("device 7"), New List(Of String) From {file}, True)
            ' The transfer runs on a thread of its own; the window's label is set on the window's thread.
            Dim threads As New HashSet(Of Integer)
            AddHandler Find(Of Label)(dlg, "lbInfo").TextChanged, Sub() threads.Add(Threading.Thread.CurrentThread.ManagedThreadId)
            dlg.Show(Main())
            WaitFor(Function() dlg.IsDisposed)
            Assert.True(dlg.IsDisposed)
            Assert.Equal({Threading.Thread.CurrentThread.ManagedThreadId}, threads)
        Finally
            P.Settings.MapsFolder = old
        End Try
        Assert.Contains("Folder not found: " & file, System.IO.File.ReadAllText(P.ApplicationDataFolder & "\log.txt"))
    End Sub

    <Fact>
    Public Sub DeactivationListsThisDeviceAsNotActivated()
        Dim f As New frmMyQuo
        f.Show(Main)
        Dim items As String() = Nothing, remaining As String = Nothing, enabled As Boolean = True
        Dialogs(Sub() Click(f, "btnDeactivation"),
                Sub(d)
                    If Not TypeOf d Is frmDeactivation Then Return
                    Dim list As ListBox = Find(Of ListBox)(d, "lstDiskIDs")
                    items = list.Items.Cast(Of Object).Select(Function(i) i.ToString).ToArray
                    If list.Items.Count > 0 Then list.SelectedIndex = 0
                    enabled = Find(Of Button)(d, "btnDeactivate").Enabled
                    remaining = Find(Of Label)(d, "lblRemaining").Text
                End Sub)
        f.Close()
        Assert.Equal({"This Device (current) (deactivated)"}, items)
        Assert.Equal("Remaining Licenses: 0 of 0", remaining)
        Assert.False(enabled)
    End Sub

    <Fact>
    Public Sub ProfileSettingsTakeTheAxesAndRefuseAnEmptyRange()
        Command("QuoSaves options").OnClick(EventArgs.Empty)
        Dim f As frmProfile = Application.OpenForms.OfType(Of frmProfile).Single
        Dim boxes As Integer = BehindTheGate.MessageBoxTexts.Count
        Dialogs(Sub() Raise(Find(Of Object)(f, "toolProfile").Commands(6)),
                Sub(s)
                    If Not TypeOf s Is frmProfileSettings Then Return
                    Find(Of CheckBox)(s, "chkDynamicY").Checked = False
                    Find(Of NumericUpDown)(s, "numStartY").Value = 500
                    Find(Of NumericUpDown)(s, "numEndY").Value = 500
                    Click(s, "btnOK")
                    ' Start = end is refused with a message and the window stays.
                    Assert.True(s.Visible)
                    Find(Of NumericUpDown)(s, "numEndY").Value = 1500
                    Click(s, "btnOK")
                End Sub)
        Dim ps As frmProfile.sProfileSettings = f.PS
        f.Close()
        Assert.Equal(boxes + 1, BehindTheGate.MessageBoxTexts.Count)
        Assert.False(ps.DynamicY)
        Assert.Equal(500.0, ps.StartY)
        Assert.Equal(1500.0, ps.EndY)
    End Sub

    ''' <summary>The SRTM import zips the terrain model's description with a password.</summary>
    <Fact>
    Public Sub SrtmImportZipsTheTerrainDescriptionWithAPassword()
        Dim folder As String = Path.Combine(Path.GetTempPath, "h11srtm" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(folder)
        ' The grid is written under the file's name less ".asc", and its description zipped beside it
        ' as .zip, also where the name holds no ".dmt".
        Dim old As String = P.Settings.DataFolder
        P.Settings.DataFolder = folder
        Try
            For Each name As String In {"h11.dmt", "h12"}
                Dim grid As String = Path.Combine(folder, name & ".asc")
                File.WriteAllLines(grid, {"ncols 2", "nrows 2", "xllcorner 100", "yllcorner 200", "cellsize 1", "NODATA_value -9999", "1 2 ", "3 -9999 "})
                Dialogs(Sub() P.ImportSrtm(),
                        Sub(d)
                            If d.GetType.Name = "DialogForm" Then AcceptFileDialog(d, grid)
                        End Sub)
                Assert.Equal(8, New FileInfo(Path.Combine(folder, name)).Length)
                ' The no-data cell, its keyword spelled as grids commonly spell it, is written as 0.
                Assert.Equal(0S, BitConverter.ToInt16(File.ReadAllBytes(Path.Combine(folder, name)), 6))
            Next
        Finally
            P.Settings.DataFolder = old
        End Try
        Assert.True(File.Exists(Path.Combine(folder, "h12.zip")))
        Dim zip As String = Path.Combine(folder, "h11.zip")
        Dim packed As New MemoryStream, info As New MemoryStream
        Assert.True(P.Zip.UncompressFromFileToStream(zip, "QuoPublicCertificate", packed))
        Assert.True(P.Security.DecryptStreamFromMemory(packed, "QuoPrivatePem", info))
        Dim description As String = Text.Encoding.Unicode.GetString(info.ToArray)
        Assert.Contains("<Rows>2</Rows>", description)
        ' The bounds reach 2 cells of 1 past the corner.
        Assert.Contains("East=""102"" South=""202""", description)
        ' A wrong password fails the unzip, and LastError says why (its callers log that message).
        Assert.False(P.Zip.UncompressFromFileToStream(zip, "QuoPrivatePem", New MemoryStream))
        Assert.NotEmpty(P.Zip.LastError.Message)
    End Sub

    <Fact>
    Public Sub TileShopListsTheServersMapsAndOpensTheChosenMapsTilesBesideTheMap()
        Dim bar As Object = Find(Of Control)(Main, "mainBar")
        Dim maps As New List(Of String), chosen As VeldaRix.cListItem = Nothing, failure As Exception = Nothing
        Exchange(Sub() Dialogs(Sub()
                                   Try
                                       Raise(CType(bar.Items, IEnumerable).Cast(Of Object).First(Function(i) i.Name = "btnTileShop"))
                                   Catch ex As TargetInvocationException
                                       failure = ex.InnerException
                                   End Try
                               End Sub,
                               Sub(f)
                                   If Not TypeOf f Is VeldaRix.frmTileShopMapSelector Then Return
                                   Dim list As ComboBox = Find(Of ComboBox)(f, "cmbTileShopMap")
                                   maps.AddRange(list.Items.Cast(Of Object).Select(Function(m) m.ToString))
                                   list.SelectedIndex = 1
                                   chosen = CType(list.SelectedItem, VeldaRix.cListItem)
                                   Find(Of Button)(f, "btnOK").PerformClick()
                               End Sub))
        Assert.Equal({"Spain", "Portugal", "United Kingdom", "Ireland", "Greece"}, maps)
        ' The chosen map goes on to its prices, which the script asks the exchange service for through
        ' CreateWebService: that names its host member in a hidden string, and the shop stops there.
        Assert.IsType(Of MissingMemberException)(failure)
        ' The chosen map's tiles as RunTileShop opens them beside the map window, at least and at most 2.
        Dim tiles As New VeldaRix.frmTileShopTileSelector
        Assert.True(tiles.Init(chosen.Name, chosen.Key, P.CacheFolder & P.Settings.TileShop.Id & "\" & chosen.TileFile, 2.0F, 2, 2, "EUR", chosen.TileFolder))
        tiles.Show(P.OwnerWindow)
        Dim orderable As New List(Of Boolean)
        BehindTheGate.AnsweringMessageBoxes(Sub()
                                                For n As Integer = 1 To 3
                                                    Find(Of ListBox)(tiles, "lstTileList").SelectedIndex = 0
                                                    Click(tiles, "btnAdd")
                                                    orderable.Add(Find(Of Button)(tiles, "btnContinueToEShop").Enabled)
                                                Next
                                            End Sub, DialogResult.Yes, DialogResult.Yes, DialogResult.Yes)
        tiles.Close()
        Assert.Equal({False, True, False}, orderable)
    End Sub

End Class
