Imports System.Drawing.Printing
Imports Zennoza

''' <summary>
''' Printing. Print (cPublic.PreparePrint: frmPreparePrint, frmPrintToolbar, cPrintDocument,
''' frmPrintPreview), the view area (PrintViewArea), the advanced print and the route card. The pages go to
''' Mono's print system (a CUPS printer must exist); here they are rendered to images with a
''' PreviewPrintController.
''' The map view is in the British National Grid (800), where the grid is drawn; the paper is A4.
''' </summary>
Public Class PrintTests
    Implements IDisposable

    Private Shared ReadOnly P As cPublic = Start()

    ''' <summary>
    ''' The program with its main window up. The unit table's file name is a hidden string: the table
    ''' stays as an empty file leaves it.
    ''' </summary>
    Private Shared Function Start() As cPublic
        Dim P As cPublic = BehindTheGate.Start()
        If P.Metrics Is Nothing Then P.Metrics = New cPublic.sMetricConversion(0) {}
        Dim f As Form = P.GetMainForm()
        If Not f.Visible Then f.Show()
        Application.DoEvents()
        Return P
    End Function
    Private Shared ReadOnly MapColour As Color = Color.FromArgb(0, 160, 0)
    Private Shared ReadOnly GridColour As Color = Color.FromArgb(0, 0, 255)

    ''' <summary>A PreviewPrintController that keeps the rendered pages.</summary>
    Private Class PageCounter
        Inherits PreviewPrintController
        Public Pages As Integer
        Public Overrides Function OnStartPage(document As PrintDocument, e As PrintPageEventArgs) As Graphics
            Pages += 1
            Return MyBase.OnStartPage(document, e)
        End Function
    End Class

    ''' <summary>The view: 200 x 100 pixels at 5 m a pixel about E 401000 N 302000.</summary>
    Private Shared Sub SetView(Grid As Boolean)
        With P.MapScreen
            .CrdSysId = 800 : .Xpix = 200 : .Ypix = 100 : .Xc = 401000 : .Yc = 302000 : .ZoomFactor = 5
            P.GetZoomMinMax(800, .ZoomMin, .ZoomMax)
            .ZoomStep = P.GetZoomStep(800, 5)
            .OSGridEnabled = Grid
            .OSGridLineColorL = GridColour
            .OSGridLineWidthL = 3
        End With
        P.CalculateMapScreenCoordinates()
    End Sub

    ''' <summary>A project with one red area of 2,000 x 3,000 m (E 400000..402000, N 300500..303500).</summary>
    Private Shared Function AddArea() As cArea
        Dim A As New cArea("Field", "", True, True, True, True, False, P.GetLanguageValue(1209, "", "", "", "", "", "", ""), 4, Color.Red, 0, "", 4, Color.Red, 0, Color.Red, 255, P.NoneValue, Color.Red, False, False)
        For Each xy As Double() In {New Double() {400000, 303500}, New Double() {402000, 303500}, New Double() {402000, 300500}, New Double() {400000, 300500}}
            A.Points.Add(New cPoint(xy(0), xy(1), 0, True))
        Next
        A.PrepareBounds()
        Dim L As New cLayer : L.MapObjects.Add(A)
        Dim G As New cGroup : G.Name = "h17" : G.Layers.Add(L)
        P.Groups.Add(G)
        Return A
    End Function

    Private Shared Sub RemoveProject()
        For Each G As cGroup In P.Groups.Cast(Of cGroup).Where(Function(x) x.Name = "h17").ToList
            P.Groups.Remove(G)
        Next
    End Sub

    Private Shared Function Find(Of T As Control)(Parent As Control, Name As String) As T
        Return CType(Parent.Controls.Find(Name, True)(0), T)
    End Function

    ''' <summary>Runs Show; message boxes that come up are closed and counted, each other open form goes to Other.</summary>
    Private Shared Function BoxesWhile(Show As Action, Optional Other As Action(Of Form) = Nothing) As Integer
        ' BehindTheGate answers message boxes too; those it closes count as well.
        Dim boxes As Integer = -BehindTheGate.MessageBoxTexts.Count
        Dim tm As New Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                                    If f.GetType.Name = "MessageBoxForm" Then
                                        boxes += 1
                                        f.Close()
                                    ElseIf Other IsNot Nothing AndAlso f.Visible Then
                                        Other(f)
                                    End If
                                Next
                            End Sub
        tm.Start()
        Try
            Show()
        Finally
            tm.Stop()
            tm.Dispose()
        End Try
        Return boxes + BehindTheGate.MessageBoxTexts.Count
    End Function

    ''' <summary>Runs Show and acts once on the first visible form of type T (and type name Name) that comes up meanwhile.</summary>
    Private Shared Sub WhileShown(Of T As Form)(Show As Action, Act As Action(Of T), Optional Name As String = Nothing)
        Dim done As Boolean = False
        BoxesWhile(Show, Sub(f)
                             If TypeOf f Is T AndAlso (Name Is Nothing OrElse f.GetType.Name = Name) AndAlso Not done Then
                                 done = True
                                 Act(CType(f, T))
                             End If
                         End Sub)
        Assert.True(done)
    End Sub

    ''' <summary>After each test: the map, the project and the grid go, as before it.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each T As frmPrintToolbar In Application.OpenForms.OfType(Of frmPrintToolbar).ToList
            T.Close()
        Next
        RemoveProject()
        For Each M As cMap In P.LoadedMaps.Cast(Of cMap).Where(Function(x) x.Key = "h17map").ToList
            P.LoadedMaps.Remove(M)
        Next
        Dim Tree = Find(Of Crownwood.DotNetMagic2005.Controls.TreeControl)(P.frmMain.fExplorer, "treeMaps")
        Dim Node = Tree.GetNodeFromKey("h17map")
        If Node IsNot Nothing Then Tree.Nodes.Remove(Node)
        P.MapScreen.OSGridEnabled = False
    End Sub

    ''' <summary>Loads the map as the program keeps a loaded map: in LoadedMaps, with its node in the maps tree.</summary>
    Private Shared Sub AddMap()
        If P.LoadedMaps.Cast(Of cMap).Any(Function(x) x.Key = "h17map") Then Return
        P.LoadedMaps.Add(New PlainMap With {.Colour = MapColour, .Key = "h17map", .Name = "h17 map", .Activated = True, .Subscription = New cSubscription("")})
        Find(Of Crownwood.DotNetMagic2005.Controls.TreeControl)(P.frmMain.fExplorer, "treeMaps").Nodes.Add(New Crownwood.DotNetMagic2005.Controls.Node("h17 map") With {.Key = "h17map"})
    End Sub

    ''' <summary>File > Print on the area with the map checked, at the scale, through the dialog's Next.</summary>
    Private Shared Function OpenToolbar(Scale As Integer, Optional Grid As Boolean = False, Optional Sharpen As Boolean = False) As frmPrintToolbar
        SetView(Grid)
        AddMap()
        Dim A As cArea = AddArea()
        WhileShown(Of frmPreparePrint)(Sub() P.PreparePrint(New ArrayList From {A}),
                                       Sub(f)
                                           f.PrintDocument.PrintDoc.DefaultPageSettings.PaperSize = New PaperSize("A4", 827, 1169)
                                           Find(Of NumericUpDown)(f, "numScale").Value = Scale
                                           Find(Of CheckBox)(f, "chkMapSharpenLevel").Checked = Sharpen
                                           Dim Maps = Find(Of CheckedListBox)(f, "lstMaps")
                                           For i As Integer = 0 To Maps.Items.Count - 1
                                               Maps.SetItemChecked(i, CType(Maps.Items(i), cMap).Key = "h17map")
                                           Next
                                           Find(Of Button)(f, "btnNext").PerformClick()
                                       End Sub)
        Return Application.OpenForms.OfType(Of frmPrintToolbar).Single
    End Function

    ''' <summary>Clicks a button of the print toolbar (0 Print, 1 Preview).</summary>
    Private Shared Sub ClickTool(F As frmPrintToolbar, Index As Integer)
        Find(Of ToolStrip)(F, "tbarPrint").Items(Index).PerformClick()
    End Sub

    Private Shared Function Has(B As Bitmap, C As Color, Area As Rectangle) As Boolean
        For x As Integer = Area.Left To Area.Right - 1 Step 2
            For y As Integer = Area.Top To Area.Bottom - 1 Step 2
                Dim p As Color = B.GetPixel(x, y)
                If Math.Abs(CInt(p.R) - C.R) + Math.Abs(CInt(p.G) - C.G) + Math.Abs(CInt(p.B) - C.B) < 60 Then Return True
            Next
        Next
        Return False
    End Function

    <Fact>
    Public Sub PreviewShowsThePagesOfTheAreaAtTheScaleWithMapAndObjects()
        Dim T As frmPrintToolbar = OpenToolbar(10000)
        Dim Pages As PreviewPageInfo() = Nothing
        Try
            ' Mono's page bounds leave out the 1 inch margins, and the document takes 1 inch more on
            ' each side: 4.27 x 7.69 inches of map a page, 1,085 x 1,953 m at 1:10,000. The area with
            ' 254 m (1 inch) about it takes 3 x 2 pages.
            Assert.Equal(6, Find(Of ListBox)(T, "lstPages").Items.Count)
            WhileShown(Of frmPrintPreview)(Sub() ClickTool(T, 1),
                                           Sub(f)
                                               Assert.Equal(6, f.PagesCount)
                                               Dim pc As New PreviewPrintController
                                               Dim Doc As PrintDocument = Find(Of PrintPreviewControl)(f, "ctrlPreview").Document
                                               Doc.PrintController = pc
                                               Doc.Print()
                                               Pages = pc.GetPreviewPageInfo()
                                               f.Close()
                                           End Sub)
        Finally
            If T.Visible Then T.Close()
        End Try
        Assert.Equal(6, Pages.Length)
        Dim Map As New Rectangle(100, 100, 427, 769)
        Dim Page1 As Bitmap = CType(Pages(0).Image, Bitmap)
        Assert.True(Has(Page1, MapColour, Map))
        ' The area's west and north edges cross the first (top left) page.
        Assert.True(Has(Page1, Color.Red, Map))
        Assert.False(Has(Page1, MapColour, New Rectangle(0, 0, 90, 90)))
        Assert.False(P.PrintActive)
    End Sub

    <Fact>
    Public Sub PrintWritesEveryPageOfTheLayout()
        ' The map is sharpened (PixTwix) once a page.
        Dim T As frmPrintToolbar = OpenToolbar(25000, Sharpen:=True)
        Dim pc As New PageCounter
        Try
            ' At 1:25,000 a page holds 2,711 x 4,883 m: the area takes 2 pages.
            Assert.Equal(2, Find(Of ListBox)(T, "lstPages").Items.Count)
            T.PrintDocument.PrintDoc.PrintController = pc
            ClickTool(T, 0)
        Finally
            If T.Visible Then T.Close()
        End Try
        Assert.Equal(2, pc.Pages)
        Assert.True(Has(CType(pc.GetPreviewPageInfo()(1).Image, Bitmap), MapColour, New Rectangle(100, 100, 427, 769)))
        ' Printing closes the toolbar and ends the print session.
        Assert.False(T.Visible)
        Assert.False(P.PrintActive)
    End Sub

    <Fact>
    Public Sub GridIsPrintedWithItsLinesAtTheScale()
        ' At 1:500,000 a page holds 54 x 98 km and the grid has a line each 100 km: the lines of
        ' E 400000 and N 300000 cross the one page. (The labels of the finer grids split on a hidden
        ' string.)
        Dim T As frmPrintToolbar = OpenToolbar(500000, True)
        Dim pc As New PageCounter
        Try
            T.PrintDocument.PrintDoc.PrintController = pc
            ClickTool(T, 0)
        Finally
            If T.Visible Then T.Close()
        End Try
        Assert.Equal(1, pc.Pages)
        Dim Page As Bitmap = CType(pc.GetPreviewPageInfo()(0).Image, Bitmap)
        Assert.True(Has(Page, GridColour, New Rectangle(100, 100, 427, 769)))
        Assert.True(Has(Page, MapColour, New Rectangle(100, 100, 427, 769)))
    End Sub

    <Fact>
    Public Sub ViewAreaPrintsTheMapViewOnOnePage()
        SetView(False)
        AddMap()
        P.RedrawScreen(True, True, True, False, True)
        Dim pc As New PageCounter
        ' The print dialog (Mono's own form) is accepted once the document is routed to the counter.
        WhileShown(Of Form)(Sub() P.PrintViewArea(),
                            Sub(f)
                                Dim Doc = CType(GetType(cPublic).GetProperty("PrintViewAreaDoc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(P), PrintDocument)
                                Doc.PrintController = pc
                                CType(f.AcceptButton, Button).PerformClick()
                            End Sub, "DialogForm")
        Assert.Equal(1, pc.Pages)
        ' The view (200 x 100) is scaled to the width inside the margins.
        Assert.True(Has(CType(pc.GetPreviewPageInfo()(0).Image, Bitmap), MapColour, New Rectangle(100, 100, 627, 300)))
    End Sub

    Private Shared ReadOnly Accepted As New HashSet(Of Form)

    ''' <summary>Accepts Mono's file dialog once (BehindTheGate.AcceptFileDialog). True when accepted.</summary>
    Private Shared Function AcceptFileDialog(D As Form, FileName As String) As Boolean
        If Not Accepted.Add(D) Then Return False
        BehindTheGate.AcceptFileDialog(D, FileName)
        Return True
    End Function

    ''' <summary>A print script's path in a folder of its own (the file dialogs open there).</summary>
    Private Shared Function NewScript() As String
        Dim d As String = Path.Combine(Path.GetTempPath, "h17_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(d)
        Return Path.Combine(d, "sheet.qps")
    End Function

    <Fact>
    Public Sub AdvancedPrintScriptIsSavedAndOpenedAgain()
        SetView(False)
        AddMap()
        Dim Script As String = NewScript()
        P.PrepareAdvancedPrint()
        Dim F As frmAdvancedPrint = P.AdvancedPrintForm
        Try
            Find(Of NumericUpDown)(F, "numMapScale").Value = 20000
            Find(Of CheckBox)(F, "chkMapGrid").Checked = True
            Find(Of CheckBox)(F, "chkReliefShadingIntensity").Checked = True
            Find(Of TextBox)(F, "txtHeader").Text = "North" & vbCrLf & "Sheet"
            Dim Saved As Boolean = False
            BoxesWhile(Sub() CType(Find(Of ToolStrip)(F, "barAdvancedPrint").Items(1), ToolStripSplitButton).PerformButtonClick(),
                       Sub(d)
                           If d.GetType.Name = "DialogForm" Then Saved = AcceptFileDialog(d, Script) Or Saved
                       End Sub)
            Assert.True(File.Exists(Script))
            Find(Of NumericUpDown)(F, "numMapScale").Value = 5000
            Find(Of CheckBox)(F, "chkMapGrid").Checked = False
            Find(Of CheckBox)(F, "chkReliefShadingIntensity").Checked = False
            Find(Of TextBox)(F, "txtHeader").Text = ""
            ' File > Open of a print script opens it in the advanced print window.
            Assert.Equal(0, BoxesWhile(Sub() Assert.True(P.RunFile(Script))))
            Assert.Equal(20000D, Find(Of NumericUpDown)(F, "numMapScale").Value)
            Assert.True(Find(Of CheckBox)(F, "chkMapGrid").Checked)
            Assert.True(Find(Of CheckBox)(F, "chkReliefShadingIntensity").Checked)
            Assert.Equal("North" & vbCrLf & "Sheet", Find(Of TextBox)(F, "txtHeader").Text)
        Finally
            F.Close()
            Directory.Delete(Path.GetDirectoryName(Script), True)
        End Try
    End Sub

    <Fact>
    Public Sub PrintScriptOfAnotherVersionIsRefused()
        Dim Script As String = NewScript()
        Using w As New BinaryWriter(File.Create(Script))
            w.Write("ETSE") : w.Write("2") : w.Write("Print script") : w.Write(800) : w.Write(0)
        End Using
        P.PrepareAdvancedPrint()
        Dim F As frmAdvancedPrint = P.AdvancedPrintForm
        Try
            Find(Of NumericUpDown)(F, "numMapScale").Value = 5000
            ' The window's Open: the file is refused with a message and nothing changes.
            Dim Shown As Boolean = False
            Assert.Equal(1, BoxesWhile(Sub() Find(Of ToolStrip)(F, "barAdvancedPrint").Items(0).PerformClick(),
                                       Sub(d)
                                           If d.GetType.Name = "DialogForm" Then Shown = AcceptFileDialog(d, Script) Or Shown
                                       End Sub))
            Assert.True(Shown)
            Assert.Equal(5000D, Find(Of NumericUpDown)(F, "numMapScale").Value)
        Finally
            F.Close()
            Directory.Delete(Path.GetDirectoryName(Script), True)
        End Try
    End Sub

    <Fact>
    Public Sub PrintWithoutALoadedMapIsRefused()
        Dim Maps As New ArrayList(P.LoadedMaps)
        P.LoadedMaps.Clear()
        Try
            Application.DoEvents()
            Assert.Equal(1, BoxesWhile(Sub() P.PreparePrint(New ArrayList)))
            Assert.Empty(Application.OpenForms.OfType(Of frmPrintToolbar))
        Finally
            P.LoadedMaps.AddRange(Maps)
        End Try
    End Sub

    <Fact>
    Public Sub AdvancedPrintTurnsTheOverlapBorderGray()
        ' One page at the view's centre: the map 100 x 100 mm at 20 mm from the paper's top left
        ' corner, with an overlap of 10 mm on each side, printed in black and white (PixTwix).
        SetView(False)
        AddMap()
        P.PrepareAdvancedPrint()
        Dim F As frmAdvancedPrint = P.AdvancedPrintForm
        Dim pc As New PageCounter
        Dim ZoomCorrection As Double = P.MapScreen.ZoomCorrectionY
        Dim Doc = CType(GetType(frmAdvancedPrint).GetProperty("printDoc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(F), PrintDocument)
        Try
            Doc.DefaultPageSettings.PaperSize = New PaperSize("A4", 827, 1169)
            Find(Of RadioButton)(F, "rbSourceEmpty").Checked = True
            For Each c As String In {"chkMapSharpenLevel", "chkReliefShadingIntensity", "chkMapBrightness", "chkMapRuler", "chkMapGrid", "chkTitlePageEnabled", "chkHeaderEnabled", "chkFooterEnabled", "chkPrintMapScale", "chkPrintPageNumber", "chkPrintMapCornerCoordinates", "chkPrintPunchMarks"}
                Find(Of CheckBox)(F, c).Checked = False
            Next
            Find(Of CheckBox)(F, "chkMapOverlapEnabled").Checked = True
            Find(Of CheckBox)(F, "chkMapOverlapBW").Checked = True
            For Each n As String In {"numMapOverlapLeft", "numMapOverlapRight", "numMapOverlapTop", "numMapOverlapBottom"}
                Find(Of NumericUpDown)(F, n).Value = 10
            Next
            Find(Of NumericUpDown)(F, "numPositionLeft").Value = 20
            Find(Of NumericUpDown)(F, "numPositionTop").Value = 20
            Find(Of NumericUpDown)(F, "numMapWidth").Value = 100
            Find(Of NumericUpDown)(F, "numMapHeight").Value = 100
            Find(Of NumericUpDown)(F, "numMapScale").Value = 25000
            Dim Maps = Find(Of CheckedListBox)(F, "lstMaps")
            For i As Integer = 0 To Maps.Items.Count - 1
                Maps.SetItemChecked(i, CType(Maps.Items(i), cMap).Key = "h17map")
            Next
            Dim Bar As ToolStrip = Find(Of ToolStrip)(F, "barAdvancedPrint")
            ' Generate pages, then Print (Open, Save, -, Generate, Clear, -, Preview, Print); the pages go to the counter.
            Assert.Equal(0, BoxesWhile(Sub() Bar.Items(3).PerformClick()))
            Doc.PrintController = pc
            ' The page stops once its map is drawn: the caption above the map reads the script by a
            ' hidden name.
            Assert.Throws(Of MissingMemberException)(Sub() BoxesWhile(Sub() Bar.Items(7).PerformClick()))
        Finally
            P.MapScreen.ZoomCorrectionY = ZoomCorrection
            Find(Of CheckBox)(F, "chkMapOverlapEnabled").Checked = False
            F.Close()
        End Try
        Assert.Equal(1, pc.Pages)
        ' The page is drawn from the paper's edge less the printer's hard margins; 10 mm are 39 units.
        Dim Page As Bitmap = CType(pc.GetPreviewPageInfo()(0).Image, Bitmap)
        Dim x0 As Integer = CInt(79 - Doc.DefaultPageSettings.HardMarginX), y0 As Integer = CInt(79 - Doc.DefaultPageSettings.HardMarginY)
        Dim Gray As Color = Color.FromArgb(53, 53, 53)
        Assert.True(Has(Page, MapColour, New Rectangle(x0 + 60, y0 + 60, 350, 350)))
        Assert.False(Has(Page, Gray, New Rectangle(x0 + 60, y0 + 60, 350, 350)))
        ' The left and the top overlap: gray, no green.
        For Each Border As Rectangle In {New Rectangle(x0 + 6, y0 + 100, 28, 200), New Rectangle(x0 + 100, y0 + 6, 200, 28)}
            Assert.True(Has(Page, Gray, Border))
            Assert.False(Has(Page, MapColour, Border))
        Next
    End Sub

    ''' <summary>The route's points: due north from 52.70 N 2 W, 0.01 and then 0.02 degrees.</summary>
    Private Shared ReadOnly RoutePoints As Double()() = {New Double() {-2, 52.7}, New Double() {-2, 52.71}, New Double() {-2, 52.73}}

    ''' <summary>
    ''' Opens the route card from a route's context menu (no terrain model is usable: the DMTs are not
    ''' activated) and finishes it; the card comes up in the browser window, which Act gets (it runs
    ''' outside the timer's tick, so its dialogs are answered) before it is closed. Mono's print
    ''' dialog is accepted. Returns the card.
    ''' </summary>
    Private Shared Function RouteCard(Optional Act As Action(Of frmBrowser) = Nothing) As String
        SetView(False)
        Dim R As New cRoute With {.Name = "Ridge"}
        For Each ll As Double() In RoutePoints
            R.Points.Add(New cPoint(ll(0), ll(1), 0, False) With {.Name = "P" & R.Points.Count})
        Next
        R.AfterEdit(False)
        Dim L As New cLayer : L.MapObjects.Add(R)
        Dim G As New cGroup : G.Name = "h17" : G.Layers.Add(L)
        P.Groups.Add(G)
        Dim Html As String = Nothing
        Dim Browser As frmBrowser = Nothing
        Dim Accepted As Boolean = False
        BoxesWhile(Sub() R.OnRightClickMenuClick(New ToolStripMenuItem With {.Tag = cRoute.RightClickCommandEnum.CreateRouteCard}, EventArgs.Empty),
                   Sub(f)
                       If TypeOf f Is frmRouteCard AndAlso Html Is Nothing Then
                           Html = ""
                           Find(Of Button)(f, "btnFinish").PerformClick()
                           Html = CType(f, frmRouteCard).RouteCardHtml
                           If f.Visible Then f.Close()
                       ElseIf TypeOf f Is frmBrowser AndAlso Browser Is Nothing Then
                           Browser = CType(f, frmBrowser)
                           f.BeginInvoke(Sub()
                                             Try
                                                 If Act IsNot Nothing Then Act(Browser)
                                             Finally
                                                 Browser.Close()
                                             End Try
                                         End Sub)
                       ElseIf f.GetType.Name = "DialogForm" AndAlso Not Accepted Then
                           Accepted = True
                           CType(f.AcceptButton, Button).PerformClick()
                       End If
                   End Sub)
        Assert.NotNull(Browser)
        Assert.True(Browser.IsDisposed)
        Return Html
    End Function

    <Fact>
    Public Sub RouteCardShowsTheLegsOfTheRoute()
        Dim Html As String = RouteCard()
        Dim Leg1 As Double = P.CalculateDistanceWgs(-2, 52.7, -2, 52.71)
        Dim Leg2 As Double = P.CalculateDistanceWgs(-2, 52.71, -2, 52.73)
        Dim D = Function(m As Double) P.ConvertDistanceToString(m, P.Settings.DisplayDistanceId)
        ' Each point's line: the distance so far and, in brackets, the leg to it; then the total.
        Assert.Contains(">" & D(Leg1) & " (" & D(Leg1) & ")<", Html)
        Assert.Contains(">" & D(Leg1 + Leg2) & " (" & D(Leg2) & ")<", Html)
        Assert.Contains(">" & D(Leg1 + Leg2) & "<", Html)
        Assert.InRange(Leg1 + Leg2, 3300, 3400)
    End Sub

    <Fact>
    Public Sub RouteCardFillsItsLongerTokensBeforeTheShorterOnesInThem()
        Dim Html As String = RouteCard()
        ' The phone labels, the descent header, the totals on the terrain model and the entries.
        Assert.DoesNotContain("_PHONE", Html)
        Assert.DoesNotContain("END_HEADER", Html)
        Assert.DoesNotContain("_DMT", Html)
        Assert.DoesNotContain("_DATA", Html)
    End Sub

    <Fact>
    Public Sub RouteCardIsPrintedFromTheBrowserWindow()
        Dim pc As New PageCounter
        RouteCard(Sub(b)
                      CType(b.Controls.Find("WebBrowser", True)(0), exBrowser).PrintDocument.PrintController = pc
                      ' Print (the toolbar: Refresh, -, Save, -, Print, Preview).
                      Find(Of ToolStrip)(b, "tbarBrowser").Items(4).PerformClick()
                  End Sub)
        Assert.Equal(1, pc.Pages)
        ' The card's text is on the page.
        Assert.True(Has(CType(pc.GetPreviewPageInfo()(0).Image, Bitmap), Color.Black, New Rectangle(100, 100, 627, 300)))
    End Sub

End Class
