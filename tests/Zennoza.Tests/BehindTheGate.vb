''' <summary>
''' Runs the program's start (My.MyApplication's Startup) behind its gate. LoadScript's assembly and
''' type names are hidden strings, so the script is created here as LoadScript creates it and handed
''' the host through its entry; the language file's name is hidden too (InitializeLanguage would
''' read the data folder itself), so the language is an empty file: every text is the code's answer
''' for a missing id. Everything else runs as the start runs it, in its order.
''' </summary>
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
Public Module BehindTheGate

    Private Started As Boolean

    Public Function Start() As Zennoza.cPublic
        Dim P As Zennoza.cPublic = Zennoza.goPublic
        If Started Then Return P
        Started = True
        ' The program ends by closing its main window (frmMain_FormClosing/FormClosed save and
        ' release what it holds); so do the tests, and release the windows left, before the
        ' windowing system is shut down.
        AddHandler AppDomain.CurrentDomain.DomainUnload, AddressOf CloseMainWindow
        AnswerMessageBoxes.Start()
        AddHandler Application.ThreadException, AddressOf WindowThreadException
        With P
            .LoadingApplication = True
            .Script = New VeldaRix.cScript
            CallByName(.Script, "Initialize", CallType.Method, P)
            .ApplicationRestarted = .CheckApplicationRestarted
            .StartupArguments = New ArrayList
            .Settings.Load()
            .Settings.PrepareFolders()
            If .XLangNav Is Nothing Then .XLangNav = New Xml.XPath.XPathDocument(New StringReader("<lang/>")).CreateNavigator
            .MapScreen.Load()
            .ReadCoordSys()
            .GetZoomMinMax(.MapScreen.CrdSysId, .MapScreen.ZoomMin, .MapScreen.ZoomMax)
            .MapScreen.ZoomStep = .GetZoomStep(.MapScreen.CrdSysId, .MapScreen.ZoomFactor)
            PastHiddenNames(AddressOf .ReadMetricConversion)
            PastHiddenNames(AddressOf .ReadSpeedConversion)
            PastHiddenNames(AddressOf .ReadAreaConversion)
            ' The unit tables' names are hidden: they stay as a table with no entries leaves them.
            If .Metrics Is Nothing Then ReDim .Metrics(0)
            If .CSpeed Is Nothing Then ReDim .CSpeed(0)
            If .CArea Is Nothing Then ReDim .CArea(0)
            .ReadMaps()
            .OpenUserMaps()
            .ReadDmts()
            .ReadSearchDbs()
            .ReadDatabases()
            .MapObjectTools = New Zennoza.cMapObjectTools
            .CheckSubscription()
            .Img.Maps = New Bitmap(1, 1, Imaging.PixelFormat.Format32bppPArgb)
            .Img.Layers1 = New Bitmap(1, 1, Imaging.PixelFormat.Format32bppPArgb)
            .Img.Layers2 = New Bitmap(1, 1, Imaging.PixelFormat.Format32bppPArgb)
            .Img.Plugins = New Bitmap(1, 1, Imaging.PixelFormat.Format32bppPArgb)
            .Img.Drawing = New Bitmap(1, 1, Imaging.PixelFormat.Format32bppPArgb)
            .Img.RealTime = New Bitmap(1, 1, Imaging.PixelFormat.Format32bppPArgb)
        End With
        Return P
    End Function

    Private Sub CloseMainWindow(ByVal sender As Object, ByVal e As EventArgs)
        If Zennoza.goPublic.GetMainForm().Visible Then Zennoza.goPublic.GetMainForm().Close()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray
            f.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' An exception that a window's message loop catches is written out, where Mono would show its
    ''' exception dialog and stop the run; Mono's double buffer now and then fails to paint a list
    ''' view's header (GDI+ InvalidParameter in Region.Exclude): that paint is only lost.
    ''' </summary>
    Private Sub WindowThreadException(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
        If Not e.Exception.StackTrace.Contains("DoubleBuffer.End") Then Console.WriteLine(e.Exception)
    End Sub

    ''' <summary>
    ''' Message boxes the program shows (steps whose names are hidden show errors) are answered here
    ''' alone: each takes the next of MessageBoxAnswers, or is closed (Cancel/No) when none is left.
    ''' </summary>
    Public ReadOnly MessageBoxTexts As New List(Of String)
    Public ReadOnly MessageBoxAnswers As New Queue(Of DialogResult)
    Private WithEvents AnswerMessageBoxes As New Timer With {.Interval = 200}
    ' A box answered stays visible until its loop ends: it is answered, and counted, once.
    Private ReadOnly Answered As New HashSet(Of Form)

    Private Sub AnswerMessageBoxes_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles AnswerMessageBoxes.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray
            If f.GetType.Name = "MessageBoxForm" AndAlso f.Visible AndAlso Answered.Add(f) Then
                MessageBoxTexts.Add(f.Text)
                If MessageBoxAnswers.Count > 0 Then f.DialogResult = MessageBoxAnswers.Dequeue() Else f.Close()
            End If
        Next
    End Sub

    ''' <summary>Runs a step whose message boxes are answered in turn with answers (any further ones closed).</summary>
    Public Sub AnsweringMessageBoxes(ByVal stepToRun As Action, ParamArray answers As DialogResult())
        For Each a As DialogResult In answers
            MessageBoxAnswers.Enqueue(a)
        Next
        Try
            stepToRun()
        Finally
            MessageBoxAnswers.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Accepts Mono's file dialog with FileName typed in its name box, once its file view has filled (on a thread of
    ''' its own). A dialog that stays up (its box said that the folder it shows doesn't exist) is cancelled, so that
    ''' the step ends.
    ''' </summary>
    Public Sub AcceptFileDialog(ByVal D As Form, ByVal FileName As String)
        Dim Filled As Date = Date.Now.AddMilliseconds(500)
        While Date.Now < Filled
            Application.DoEvents()
        End While
        D.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = FileName
        CType(D.AcceptButton, Button).PerformClick()
        If D.DialogResult = DialogResult.None Then CType(D.CancelButton, Button).PerformClick()
    End Sub

    ''' <summary>
    ''' A step whose file and query names are hidden strings fails, and then so does its Catch: it
    ''' reads its log names off the script by hidden names (CallByName(Script, "")). The start goes on.
    ''' </summary>
    Private Sub PastHiddenNames(ByVal RunStep As Action)
        Try
            RunStep()
        Catch ex As MissingMemberException
        End Try
    End Sub

End Module
