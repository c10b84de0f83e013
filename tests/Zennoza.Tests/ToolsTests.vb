Imports System.Reflection
Imports Crownwood.DotNetMagic.Menus
Imports Zennoza

''' <summary>
''' Issue 19: preferences, live GPS, mobile export, plug-ins, help and account, and the web exchange of GPX files.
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
    ''' and closed. Returns each one's type name, title and (for a message box) text.
    ''' </summary>
    Private Shared Function Dialogs(act As Action, Optional answer As Action(Of Form) = Nothing) As List(Of String)
        Dim seen As New List(Of String)
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If Not f.Modal Then Continue For
                                   Dim msg As FieldInfo = f.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                   seen.Add(f.GetType.Name & "|" & f.Text & "|" & If(msg Is Nothing, "", CStr(msg.GetValue(f))))
                                   If answer IsNot Nothing Then answer(f)
                                   If f.Visible Then f.Close()
                                   Exit For
                               Next
                           End Sub
        t.Start()
        Try
            act()
        Finally
            t.Dispose()
        End Try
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
        ' The port cannot be opened: the form says so and stays ready to start.
        Assert.StartsWith("MessageBoxForm", seen.Last)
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
        Dim xml As New MemoryStream(Text.Encoding.UTF8.GetBytes("<AVAILABLE_PLUGIN><ASSEMBLY_PATH>$PluginsDir\ExamplePlugin.dll</ASSEMBLY_PATH>" &
            "<MenuTextEN>ExamplePlugin</MenuTextEN><Key>ExamplePlugin</Key><ActKey>Example</ActKey></AVAILABLE_PLUGIN>"))
        Dim encrypted As New MemoryStream
        Assert.True(P.Security.EncryptStreamToMemory(xml, "<DECRYPT_PASSWORD>", encrypted))
        Assert.True(P.Zip.CompressFromStreamToFile(New MemoryStream(encrypted.ToArray), Path.Combine(folder, "Example.qpf"), "<ZIP_PASSWORD>"))
        ' The main menu's builder lists the plug-ins (frmMain's first Shown runs it).
        GetType(frmMain).GetMethod("m_InitAvailablePlugins", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Main, Nothing)
        P.Settings.PluginsFolder = old
        Command("ExamplePlugin").OnClick(EventArgs.Empty)
        Dim plugin As Form = Application.OpenForms.Cast(Of Form).Single(Function(x) x.GetType.FullName = "ExamplePlugin.frm1")
        Assert.True(plugin.Visible)
        ' Run asked the host, through its cWrapper, for the data folder.
        Assert.Equal(P.ApplicationDataFolder, plugin.Text)
        plugin.Close()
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

    <Fact>
    Public Sub ExchangeOfGpxStopsAtTheRefusedSignIn()
        Using Server As New ExchangeServer.Server(18739, "")
            Server.Start()
            Dim Settings As Configuration.ApplicationSettingsBase = CType(GetType(VeldaRix.cScript).Assembly.GetType("VeldaRix.My.MySettings").GetProperty("Default").GetValue(Nothing), Configuration.ApplicationSettingsBase)
            Settings("QuoScript_com_braririo_exchange_QuoExchangeService") = Server.BaseUrl & "QuoExchangeService/QuoExchangeService.asmx"
            Dim requests As New StringWriter
            Dim out As TextWriter = Console.Out
            Console.SetOut(TextWriter.Synchronized(requests))
            Try
                Dim bar As Object = Main.fExplorer.Controls.Find("barProject", True)(0)
                Dim export As Object = CType(bar.Items, IEnumerable).Cast(Of Object).First(Function(i) i.Name = "btnExportMXMobileData")
                Dialogs(Sub() Raise(export))
            Finally
                Console.SetOut(out)
            End Try
            ' The device list is refused, so no device is chosen and nothing is pushed.
            Assert.Contains("GetDevicesForUser", requests.ToString)
            Assert.DoesNotContain("PushGpx", requests.ToString)
        End Using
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

End Class
