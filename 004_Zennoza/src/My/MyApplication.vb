' Startup loads the application in stages through the shared Zennoza.goPublic object: it reads the
' first command-line switch, runs environment checks, then loads script, settings, language, map
' screen, coordinate systems, units, maps, databases and subscription while writing progress to
' the goSplash form. Startup is cancelled when LoadScript or InitializeLanguage fails or when the
' first argument is CLEARFILES. StartupNextInstance handles a second launch by restoring the main
' form and replacing StartupArguments with the new command line. It then opens the project and
' runs the script named by GetStartupProjectFile and GetStartupScriptFile.
Namespace My
Partial Friend Class MyApplication

    Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup

        ' LoadingApplication is set to True here and is not reset anywhere in this method.
        With Zennoza.goPublic
            .LoadingApplication = True
            .DebugMode = False
            .InstallMode = False

            ' Only the first argument is tested for the switches, upper-cased before comparing, so
            ' "debug:on" also turns on DebugMode; that argument is still copied into
            ' StartupArguments later.
            If e.CommandLine.Count > 0 Then
                If e.CommandLine.Item(0).ToUpper = "DEBUG:ON" Then .DebugMode = True
                If e.CommandLine.Item(0).ToUpper = "INSTALL:ON" Then .InstallMode = True
            End If

            If .DebugMode = True Then
                .WriteDebugLog("")
                .WriteDebugLog("->START APPLICATION")
            End If

            ' The administrator, activation and redirect checks run only when CheckNetworkMode
            ' returns False, and the activation check is also skipped in install mode.
            If Not .CheckNetworkMode Then
                .CheckAdministratorMode()
                If Not .InstallMode Then .CheckNetworkActivationMode()
                .CheckRedirect()
            End If

            If .DebugMode Then .WriteDebugLog("APPLICATION: LoadScript")
            ' A failed LoadScript cancels startup before settings, language or forms are touched.
            If Not .LoadScript Then
                e.Cancel = True
            Else
                If .DebugMode Then .WriteDebugLog("APPLICATION: CheckApplicationRestarted")
                .ApplicationRestarted = .CheckApplicationRestarted

                .StartupArguments = New ArrayList
                ' After a detected restart StartupArguments stays empty, so command-line actions
                ' such as CLEANSTART or CLEARFILES are not run a second time.
                If Not .ApplicationRestarted Then
                    For n As Integer = 0 To e.CommandLine.Count - 1
                        .StartupArguments.Add(e.CommandLine.Item(n))
                    Next
                End If

                If .DebugMode Then .WriteDebugLog("StartupArguments: ")
                If .StartupArguments.Count > 0 Then
                    ' Only the first argument picks an action; CLEARFILES clears application data
                    ' with the "*" pattern and cancels startup, while ADDIN and any other value
                    ' fall through to the normal load.
                    Select Case .StartupArguments.Item(0).ToString.ToUpper
                        Case "CLEANSTART"
                            .CleanStart()
                        Case "CLEARFILES"
                            .ClearApplicationDataFiles("*")
                            e.Cancel = True
                            Exit Sub
                        Case "ADDIN"
                    End Select
                End If

                If .DebugMode Then .WriteDebugLog("APPLICATION: Settings.Load")
                ' Settings.Load and PrepareFolders run before InitializeLanguage, so a language
                ' failure cancels startup after the folders are already prepared.
                .Settings.Load()

                If .DebugMode Then .WriteDebugLog("APPLICATION: Settings.PrepareFolders")
                .Settings.PrepareFolders()

                If .DebugMode Then .WriteDebugLog("APPLICATION: InitializeLanguage")
                If Not .InitializeLanguage Then
                    e.Cancel = True
                Else
                    If .DebugMode Then .WriteDebugLog("APPLICATION: SplashScreen")
                    ' The splash image is taken from the loaded script, so the splash can only
                    ' appear after LoadScript has succeeded.
                    goSplash.pnlImage.BackgroundImage = CType(.Script.GetImage, Global.System.Drawing.Image)
                    goSplash.Show()
                    goSplash.Refresh()

                    ' GetLanguageValue is called with a numeric key and seven empty extra
                    ' arguments; keys 1, 2, 3, 1745 and 4 give the status text for each loading
                    ' phase.
                    goSplash.lbInfo.Text = .GetLanguageValue(1, "", "", "", "", "", "", "")
                    goSplash.lbInfo.Refresh()
                    goSplash.lbBuild.Text = "Build " + .Script.GetBuildNr
                    ' In administrator mode the build label gets an "A" suffix, so build number
                    ' 512 would read "Build 512A".
                    If .AdministratorMode Then goSplash.lbBuild.Text = goSplash.lbBuild.Text & "A"
                    goSplash.lbBuild.Refresh()
                    goSplash.Refresh()

                    If .DebugMode Then .WriteDebugLog("APPLICATION: MapScreen.Load")
                    .MapScreen.Load()
                    goSplash.Refresh()

                    'Misc settings
                    If .DebugMode Then .WriteDebugLog("APPLICATION: Misc settings")
                    goSplash.lbInfo.Text = .GetLanguageValue(2, "", "", "", "", "", "", "")
                    goSplash.lbInfo.Refresh()
                    .ReadCoordSys()
                    ' The zoom limits and step use the map screen's CrdSysId and ZoomFactor, so
                    ' they are computed only after MapScreen.Load and ReadCoordSys.
                    .GetZoomMinMax(.MapScreen.CrdSysId, .MapScreen.ZoomMin, .MapScreen.ZoomMax)
                    .MapScreen.ZoomStep = .GetZoomStep(.MapScreen.CrdSysId, .MapScreen.ZoomFactor)
                    goSplash.Refresh()

                    'Units
                    If .DebugMode Then .WriteDebugLog("APPLICATION: Units")
                    .ReadMetricConversion()
                    .ReadSpeedConversion()
                    .ReadAreaConversion()
                    goSplash.Refresh()

                    'Maps and Layers
                    If .DebugMode Then .WriteDebugLog("APPLICATION: Maps and Layers")
                    goSplash.lbInfo.Text = .GetLanguageValue(3, "", "", "", "", "", "", "")
                    goSplash.lbInfo.Refresh()
                    goSplash.Refresh()
                    .ReadMaps()
                    .OpenUserMaps()
                    .ReadDmts()

                    'Databases
                    .ReadSearchDbs()
                    .ReadDatabases()

                    'Objects, Tools, Toolbars
                    .MapObjectTools = New Zennoza.cMapObjectTools
                    goSplash.Refresh()

                    If .DebugMode Then .WriteDebugLog("APPLICATION: CheckSubscription")
                    goSplash.lbInfo.Text = .GetLanguageValue(1745, "", "", "", "", "", "", "")
                    goSplash.lbInfo.Refresh()
                    goSplash.Refresh()
                    .CheckSubscription()
                    goSplash.Refresh()

                    If .DebugMode Then .WriteDebugLog("APPLICATION: Setting up screenobjects")
                    goSplash.lbInfo.Text = .GetLanguageValue(4, "", "", "", "", "", "", "")
                    goSplash.lbInfo.Refresh()
                    goSplash.Refresh()

                    Try
                        ' Each drawing layer starts as a 1x1 premultiplied ARGB bitmap; if
                        ' creating one throws, the error is logged and startup continues instead
                        ' of being cancelled.
                        .Img.Maps = New Global.System.Drawing.Bitmap(1, 1, System.Drawing.Imaging.PixelFormat.Format32bppPArgb)
                        .Img.Layers1 = New Global.System.Drawing.Bitmap(1, 1, System.Drawing.Imaging.PixelFormat.Format32bppPArgb)
                        .Img.Layers2 = New Global.System.Drawing.Bitmap(1, 1, System.Drawing.Imaging.PixelFormat.Format32bppPArgb)
                        .Img.Plugins = New Global.System.Drawing.Bitmap(1, 1, System.Drawing.Imaging.PixelFormat.Format32bppPArgb)
                        .Img.Drawing = New Global.System.Drawing.Bitmap(1, 1, System.Drawing.Imaging.PixelFormat.Format32bppPArgb)
                        .Img.RealTime = New Global.System.Drawing.Bitmap(1, 1, System.Drawing.Imaging.PixelFormat.Format32bppPArgb)
                    Catch ex As Exception
                        .LogError(.Script.getName, .Script.GetBuildNr, "", "", "", ex.Message, "", False)
                    End Try
                    goSplash.Refresh()

                    If .DebugMode Then .WriteDebugLog("APPLICATION: Setting up screenobjects ok")
                End If
            End If

        End With

    End Sub

    Private Sub MyApplication_StartupNextInstance(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance

        ' A minimized main form is restored to the state kept in MapScreen.FormState before it is
        ' brought to the foreground.
        If My.Forms.frmMain.WindowState = FormWindowState.Minimized Then
            My.Forms.frmMain.WindowState = goPublic.MapScreen.FormState
            goPublic.RefreshWindows()
        End If

        e.BringToForeground = True
        ' The new instance's arguments replace the earlier list, so the project and script lookups
        ' below see only the latest command line.
        goPublic.StartupArguments = New ArrayList
        For n As Integer = 0 To e.CommandLine.Count - 1
            goPublic.StartupArguments.Add(e.CommandLine.Item(n))
        Next

        'Open project!
        Dim s1 As String = goPublic.GetStartupProjectFile
        ' An empty result means no project was given; the project is opened before any startup
        ' script runs.
        If s1 <> "" Then goPublic.OpenProject(s1, True, False)

        'Run script!
        Dim s2 As String = goPublic.GetStartupScriptFile
        If s2 <> "" Then goPublic.RunScriptFile(s2)

    End Sub

    ''' <summary>
    ''' The Shutdown handler is empty, so no cleanup runs when the application exits.
    ''' </summary>
    Private Sub MyApplication_Shutdown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shutdown

    End Sub

End Class
End Namespace
