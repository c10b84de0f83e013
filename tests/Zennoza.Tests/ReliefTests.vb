Imports System.Reflection
Imports System.Xml.XPath

''' <summary>
''' Shaded relief and the 3D view on an elevation grid made as MapTests makes it (a 3 x 3 grid of
''' heights 100..320 m, nodes 100 m apart at E 400000..400200, N 300100..300300, British National
''' Grid). The program uses a model only when it is activated or subscribed, which can't be had here:
''' the tests begin behind that check and hold the model as activated.
''' </summary>
Public Class ReliefTests
    Implements IDisposable

    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "h16relief_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly SettingsFile As String
    Private ReadOnly Dmt As Zennoza.cQuoDmt

    Public Sub New()
        Dim P = BehindTheGate.Start()
        If Not P.GetMainForm().Visible Then P.GetMainForm().Show()
        Directory.CreateDirectory(Folder)
        ' The 3D view keeps its settings here; each test starts from none.
        SettingsFile = P.ApplicationDataFolder() & "\3d.dat"
        If File.Exists(SettingsFile) Then File.Delete(SettingsFile)
        MapTests.SetView(P, 400150.0, 300150.0, 5.0)
        Dmt = MapTests.MakeDmt(Folder)
        Assert.True(Dmt.Load())
        Dmt.Subscription = P.ReadSubVal(Dmt.Key)
        Dmt.Activated = True
        P.LoadedDmts.Add(Dmt)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dim P = BehindTheGate.Start()
        P.LoadedDmts.Remove(Dmt)
        Dmt.Unload()
        If File.Exists(SettingsFile) Then File.Delete(SettingsFile)
        Directory.Delete(Folder, True)
    End Sub

    Private Shared Function Member(ByVal Target As Object, ByVal Name As String) As Object
        Dim Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        Dim Prop As PropertyInfo = Target.GetType.GetProperty(Name, Flags)
        If Prop IsNot Nothing Then Return Prop.GetValue(Target)
        Return Target.GetType.GetField(Name, Flags).GetValue(Target)
    End Function

    <Fact>
    Public Sub ReliefSwitchedOnFromTheStatusBarStopsAtItsHiddenConfiguration()
        Dim P = BehindTheGate.Start()
        Dim Panel As Control = P.frmMain.Controls.Find("sbarRF", True)(0)
        Dim Keep As Boolean = P.MapScreen.ReliefEnabled
        P.MapScreen.ReliefEnabled = False
        Try
            ' The program has the heights that the relief is made from.
            Assert.Equal(165, P.GetAltitude(800, 400150, 300150, True), 6)
            MapTests.Raise(Panel, "OnClick", EventArgs.Empty)
            Assert.True(P.MapScreen.ReliefEnabled)
            Assert.Equal(SystemColors.ControlText.ToArgb, Panel.ForeColor.ToArgb)
            ' The grid step for the view comes from the relief's configuration, whose file, resource
            ' and query names are hidden strings: there is none, and the map view stays unshaded.
            Assert.Equal(-1, P.GetDmtResolutionForShadedRelief(800, 5))
            Dim B As Bitmap = P.Img.Maps
            Dim First As Integer = B.GetPixel(0, 0).ToArgb
            For x As Integer = 0 To B.Width - 1 Step 7
                For y As Integer = 0 To B.Height - 1 Step 7
                    Assert.Equal(First, B.GetPixel(x, y).ToArgb)
                Next
            Next
            MapTests.Raise(Panel, "OnClick", EventArgs.Empty)
            Assert.False(P.MapScreen.ReliefEnabled)
        Finally
            P.MapScreen.ReliefEnabled = Keep
        End Try
    End Sub

    ''' <summary>The options menu's command that opens and closes the 3D view.</summary>
    Private Shared Function ViewCommand() As Crownwood.DotNetMagic.Menus.MenuCommand
        Dim P = BehindTheGate.Start()
        Return P.FindMenuCommand(P.frmMain.MainMenu1, "Map tile options")
    End Function

    Private Shared Function Open3DView() As Zennoza.frm3DView
        ViewCommand().OnClick(EventArgs.Empty)
        Application.DoEvents()
        Return Application.OpenForms.OfType(Of Zennoza.frm3DView).Single
    End Function

    ''' <summary>A second click closes it (the view checks its command while open).</summary>
    Private Shared Sub Close3DView()
        If ViewCommand().Checked Then ViewCommand().OnClick(EventArgs.Empty)
        For Each F As Form In Application.OpenForms.OfType(Of Zennoza.frm3DView).ToArray
            F.Close()
        Next
    End Sub

    <Fact>
    Public Sub ThreeDViewOpensFromTheOptionsMenuOnTheElevationGrid()
        Dim P = BehindTheGate.Start()
        Dim F = Open3DView()
        Try
            Assert.True(ViewCommand().Checked)
            ' Its Create button builds the view about the map view's centre.
            Dim Told As Integer = BehindTheGate.MessageBoxTexts.Count
            MapTests.Raise(Member(F, "btnCreate3DView"), "OnClick", EventArgs.Empty)
            Assert.Equal(Told, BehindTheGate.MessageBoxTexts.Count)
            Assert.True(Member(F, "btnResetView").Enabled)
            Dim R As Object = Member(F, "TheDisplay3D")
            ' 5 km about the centre snapped to the grid (400100, 300100), heights read from the grid file.
            Assert.Equal(400100 - 2500, CDbl(R.v2d_x1), 6)
            Assert.Equal(400100 + 2500, CDbl(R.v2d_x2), 6)
            Assert.Equal(300100 + 2500, CDbl(R.v2d_y2), 6)
            Assert.Equal(50, CInt(R.rawX))
            Assert.Equal(320, CSng(R.max_alt))
            Assert.Equal("h16", Member(F, "sbarDMT").Text)
            ViewCommand().OnClick(EventArgs.Empty)
            Assert.False(F.Visible)
            Assert.False(ViewCommand().Checked)
        Finally
            Close3DView()
        End Try
    End Sub

    <Fact>
    Public Sub ReliefMapFromTheMapsMenuHoldsSmoothPanOffWhileOpen()
        Dim P = BehindTheGate.Start()
        Dim L As String = P.Settings.Language
        Dim Doc As New XPathDocument(New StringReader("<Map><Version>QUO</Version><Name" & L & ">h16 relief</Name" & L & ">" &
            "<Key>h16relief</Key><CrdSysId>800</CrdSysId><SuppCrdSysId>800</SuppCrdSysId></Map>"))
        Dim Nav As XPathNavigator = Doc.CreateNavigator()
        Nav.MoveToFirstChild()
        Dim M As New Zennoza.cMapRelief
        M.ReadQPFile("", Folder, Doc, Nav)
        Dim CreateMapsMenu As MethodInfo = GetType(Zennoza.frmMain).GetMethod("CreateMapsMenu", BindingFlags.NonPublic Or BindingFlags.Instance)
        CreateMapsMenu.Invoke(P.frmMain, Nothing)
        Dim Item As Crownwood.DotNetMagic.Menus.MenuCommand = P.frmMain.GetMapMenuCommand("h16relief")
        Dim Keep As Boolean = P.MapScreen.SmoothPan
        P.MapScreen.SmoothPan = True
        Try
            Item.OnClick(EventArgs.Empty)
            Assert.True(P.IsMapLoaded("h16relief"))
            ' While the relief is open smooth pan is off and can't be switched on.
            Assert.False(P.MapScreen.SmoothPan)
            P.MapScreen.SmoothPan = True
            Assert.False(P.MapScreen.SmoothPan)
            Item.OnClick(EventArgs.Empty)
            Assert.False(P.IsMapLoaded("h16relief"))
            Assert.True(P.MapScreen.SmoothPan)
        Finally
            If P.IsMapLoaded("h16relief") Then P.UnloadMap("h16relief", True, False)
            P.Maps.Remove(M)
            CreateMapsMenu.Invoke(P.frmMain, Nothing)
            P.MapScreen.SmoothPan = Keep
        End Try
    End Sub

    <Fact>
    Public Sub SettingsChosenReachThe3DView()
        Dim P = BehindTheGate.Start()
        Dim F = Open3DView()
        Dim Answer As New Timer With {.Interval = 100}
        AddHandler Answer.Tick, Sub()
                                    Dim S = Application.OpenForms.OfType(Of Zennoza.frm3DViewSettings).FirstOrDefault
                                    If S Is Nothing OrElse Not S.Visible Then Return
                                    Answer.Stop()
                                    Try
                                        Dim C = Function(Name As String) S.Controls.Find(Name, True)(0)
                                        CType(C("numViewArea"), NumericUpDown).Value = 2
                                        C("lbBgndClr").BackColor = Color.Navy
                                        CType(C("trkAltScale"), TrackBar).Value = -30
                                        CType(C("chkLockAlt"), CheckBox).Checked = True
                                        CType(C("numLockAlt"), NumericUpDown).Value = 400
                                        CType(C("chkDrawOnMap"), CheckBox).Checked = False
                                        CType(C("rbLightsFromDirection"), RadioButton).Checked = True
                                        ' The light from the east: a click on the right edge of the light box.
                                        Dim Pic As Control = C("picLight")
                                        MapTests.Raise(Pic, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, Pic.Width, Pic.Height \ 2, 0))
                                        CType(C("btnOK"), Button).PerformClick()
                                    Finally
                                        If S.Visible Then S.Close()
                                    End Try
                                End Sub
        Try
            F.Create3DView(400150, 300150, True)
            ' The view is marked on the map (its area and the camera's line of sight).
            Dim Marks As Zennoza.cLayer = P.AppGroups.Cast(Of Zennoza.cGroup).Single(Function(g) CStr(g.Tag) = "3DView").Layers(0)
            Assert.Equal(2, Marks.MapObjects.Count)
            Answer.Start()
            MapTests.Raise(Member(F, "btnSettings"), "OnClick", EventArgs.Empty)
            Answer.Stop()
            Assert.Equal(2000, F.VS.ViewArea)
            ' The view is built again with them.
            Dim R As Object = Member(F, "TheDisplay3D")
            Assert.Equal(2000, CDbl(R.v2d_x2) - CDbl(R.v2d_x1), 6)
            Assert.Equal(30, CSng(R.alt_scale))
            Assert.Equal(1, CSng(R.light_x), 3)
            Assert.Equal(0, CSng(R.light_z), 3)
            Assert.Equal(Color.Navy.ToArgb, CType(R.bgndColor, Color).ToArgb)
            ' The camera is held 400 m above the ground under it.
            Dim X, Y As Double
            R.Get2dCameraPosition(X, Y)
            Assert.Equal(P.GetAltitude(800, X, Y, False) + 400, CDbl(R.Get2dCameraAltitude()), 3)
            ' And no longer marked on the map.
            Assert.Empty(Marks.MapObjects)
            ' The picture it renders has the chosen background.
            Dim Shot As String = Path.Combine(Folder, "3d.bmp")
            R.SaveToBmpFile(Shot)
            Using B As New Bitmap(Shot)
                Assert.Equal(Color.Navy.ToArgb, B.GetPixel(1, 1).ToArgb)
            End Using
        Finally
            Answer.Dispose()
            Close3DView()
        End Try
    End Sub

    <Fact>
    Public Sub ThreeDViewOfAModelWhoseGridFileIsGoneIsNotBuilt()
        Dim P = BehindTheGate.Start()
        Dim F = Open3DView()
        Try
            ' The model is open (its heights are read), but the 3D engine opens its grid file itself.
            File.Delete(Dmt.Path)
            Dim Told As Integer = BehindTheGate.MessageBoxTexts.Count
            F.Create3DView(400150, 300150, True)
            Assert.Equal(Told + 1, BehindTheGate.MessageBoxTexts.Count)
            Assert.False(Member(F, "btnResetView").Enabled)
        Finally
            Close3DView()
        End Try
    End Sub

    <Fact>
    Public Sub ThreeDViewSavedWhereNoFileCanBeWrittenSaysSoAndGoesOn()
        Dim F = Open3DView()
        Dim Answer As New Timer With {.Interval = 100}
        AddHandler Answer.Tick, Sub()
                                    Dim D = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.GetType.Name = "DialogForm" AndAlso x.Visible)
                                    If D Is Nothing Then Return
                                    Answer.Stop()
                                    ' /proc takes no new file, not even from root.
                                    BehindTheGate.AcceptFileDialog(D, "/proc/h56.bmp")
                                End Sub
        Try
            F.Create3DView(400150, 300150, True)
            Dim Told As Integer = BehindTheGate.MessageBoxTexts.Count
            Answer.Start()
            MapTests.Raise(Member(F, "btnSave"), "OnClick", EventArgs.Empty)
            Assert.Equal(Told + 1, BehindTheGate.MessageBoxTexts.Count)
            Assert.Equal(Cursors.Default, F.Cursor)
        Finally
            Answer.Dispose()
            Close3DView()
        End Try
    End Sub

    <Fact>
    Public Sub ThreeDSettingsAreKeptForTheNextOpeningAndADamagedFileGivesTheDefaults()
        Try
            Dim F = Open3DView()
            Assert.Equal(5000, F.VS.ViewArea)
            F.VS.ViewArea = 2000
            Close3DView()
            Assert.Equal(2000, Open3DView().VS.ViewArea)
            Close3DView()
            File.WriteAllText(SettingsFile, "<s3DViewSettings><ViewArea>")
            Assert.Equal(5000, Open3DView().VS.ViewArea)
        Finally
            Close3DView()
        End Try
    End Sub

End Class
