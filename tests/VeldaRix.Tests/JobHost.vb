Imports System.IO
Imports System.IO.Compression
Imports System.Windows.Forms
Imports Xunit

' Windows open one at a time: the tests that show forms do not run side by side.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The host that 004 hands the script (cPublic), as far as the script's jobs read it late-bound:
''' texts are "T" and their id, log calls are kept in Logged, packed data is gzip (the test's plain
''' stand-in for 004's zip and encryption) and the map window members do nothing.
''' </summary>
Public Class JobHost
    ''' <summary>
    ''' Each host gets a folder of its own under the temp folder, named by a fresh GUID in 32-digit
    ''' "N" form, so tests never see each other's files; nothing here deletes it.
    ''' </summary>
    Public ReadOnly AppDataFolder As String = Path.Combine(Path.GetTempPath(), "VeldaRixJobs", Guid.NewGuid().ToString("N"))
    Public ReadOnly DataFolder As String = AppDataFolder
    ''' <summary>
    ''' The constructor does not create this folder; a test that needs it, as the network activation
    ''' test does, creates it first.
    ''' </summary>
    Public ReadOnly sFilesFolder As String = Path.Combine(AppDataFolder, "files")
    Public ReadOnly sNetActToken As String = "token"
    ''' <summary>
    ''' Left writable so a test can switch network activation on before Initialize;
    ''' ReadNetworkActivation hands it back.
    ''' </summary>
    Public NetworkActivation As Boolean = False
    ''' <summary>
    ''' One entry per log-style call; the tests search it with Contains.
    ''' </summary>
    Public ReadOnly Logged As New List(Of String)
    Public ReadOnly Packing As New PackedData
    ''' <summary>
    ''' Every packing member name points at the one Packing instance, so whichever name the script
    ''' reads, it gets the same gzip behaviour and shares one LastError.
    ''' </summary>
    Public ReadOnly Compression As PackedData = Packing, Files As PackedData = Packing, DataControl As PackedData = Packing
    Public ReadOnly DataReader As PackedData = Packing, Decompress As PackedData = Packing, TempStream As PackedData = Packing
    ''' <summary>
    ''' Separate instances with identical defaults, so a test can change one (InstallTests sets
    ''' Settings.DataFolder) without touching the others.
    ''' </summary>
    Public ReadOnly LongProjectValue As New ProjectValue
    Public ReadOnly Registration As New ProjectValue
    Public ReadOnly Language As New ProjectValue
    Public ReadOnly Info As New ProjectValue
    Public ReadOnly Settings As New ProjectValue
    Public ReadOnly PluginHost As New MapWindow
    Public ReadOnly WindowManager As New MapWindow
    Public ReadOnly ActiveMap As New MapWindow
    Public ActiveShop As Object = Nothing
    ''' <summary>
    ''' Stays None until the script calls OnInstallResult.
    ''' </summary>
    Public InstallResult As DialogResult = DialogResult.None
    Public ReadOnly AppForm As Form = Nothing
    Public ReadOnly MainForm As Form = Nothing
    Public ReadOnly DebugMode As Boolean = False
    Public ReadOnly ProductName As String = "Test product"
    Public ReadOnly TempFolder As String = AppDataFolder
    Public ReadOnly ProfileFolder As String = AppDataFolder
    Public ReadOnly AppFolder As String = AppDataFolder

    ''' <summary>
    ''' CreateDirectory also makes the intermediate VeldaRixJobs folder and does nothing if the
    ''' folder already exists.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(AppDataFolder)
    End Sub

    Public Function ReadNetworkActivation() As Boolean
        Return NetworkActivation
    End Function

    ' Texts.
    Public Function GetText(ByVal ID As Integer, Optional ByVal Text1 As String = "", Optional ByVal Text2 As String = "", Optional ByVal Text3 As String = "", Optional ByVal Text4 As String = "", Optional ByVal Text5 As String = "", Optional ByVal FindText As String = "", Optional ByVal ReplaceText As String = "") As String
        ' Only ID and Text1 are used: GetText(1051) gives "T1051" and GetText(1059, "x") gives
        ' "T1059x", which is why answers test for a prefix such as "T1059".
        Return "T" & ID & Text1
    End Function
    ''' <summary>
    ''' These aliases pass on only the ID and the first text, so they give the same strings as
    ''' GetText.
    ''' </summary>
    Public Function LangString(ByVal ID As Integer, Optional ByVal Text1 As String = "", Optional ByVal Text2 As String = "", Optional ByVal Text3 As String = "", Optional ByVal Text4 As String = "", Optional ByVal Text5 As String = "", Optional ByVal FindText As String = "", Optional ByVal ReplaceText As String = "") As String
        Return GetText(ID, Text1)
    End Function
    Public Function [CLng](ByVal ID As Integer) As String
        Return GetText(ID)
    End Function
    Public Function translate(ByVal ID As Integer) As String
        Return GetText(ID)
    End Function
    Public Function LNG(ByVal ID As Integer, Optional ByVal Text1 As String = "") As String
        Return GetText(ID, Text1)
    End Function
    Public Function mGetLanguageString(ByVal ID As Integer, Optional ByVal Text1 As String = "") As String
        Return GetText(ID, Text1)
    End Function
    ''' <summary>
    ''' Unlike GetText, this takes any object and converts it with CStr, so a string id comes back
    ''' as "T" plus that string.
    ''' </summary>
    Public Function GetString(ByVal ID As Object) As String
        Return "T" & CStr(ID)
    End Function
    Public Function Branch(ByVal ID As Integer) As String
        Return "B" & ID
    End Function

    ' Logs and errors.
    Public Sub Log(ParamArray Items As Object())
        ' The items are joined with "|"; for example, Log("MSG_IMPORTINGACT", "not an activation
        ' file") stores "MSG_IMPORTINGACT|not an activation file".
        Logged.Add(String.Join("|", Items))
    End Sub
    Public Sub HandleError(ParamArray Items As Object())
        ' Items is already an Object array, so it is passed on as the ParamArray itself rather
        ' than wrapped, and the entry reads the same as a direct Log call.
        Log(Items)
    End Sub
    Public Sub LogAction(ParamArray Items As Object())
        Log(Items)
    End Sub
    Public Sub SendLogMessage(ParamArray Items As Object())
        Log(Items)
    End Sub
    Public Sub WriteLog(ParamArray Items As Object())
        Log(Items)
    End Sub
    Public Sub LogMessage(ParamArray Items As Object())
        Log(Items)
    End Sub
    Public Sub WriteToDebugLog(ParamArray Items As Object())
        Log(Items)
    End Sub
    Public Sub PrintException(ParamArray Items As Object())
        Log(Items)
    End Sub
    Public Sub Trace(ParamArray Items As Object())
        Log(Items)
    End Sub
    Public ReadOnly Property ErrorLog As ProjectValue
        Get
            ' The error log is the Info instance itself, so a change made through either name
            ' shows through both.
            Return Info
        End Get
    End Property

    ' Cursor, status and window calls: nothing to show.
    Public Sub SetCursor(ParamArray Items As Object()) : End Sub
    Public Sub ChangeCursorIcon(ParamArray Items As Object()) : End Sub
    Public Sub SetMouseCursor(ParamArray Items As Object()) : End Sub
    Public Sub UpdateStatus(ParamArray Items As Object()) : End Sub
    Public Sub ResetStatus() : End Sub
    Public Sub Repaint(ParamArray Items As Object()) : End Sub
    Public Sub frmDarkForm(ParamArray Items As Object()) : End Sub
    Public Sub Make(ParamArray Items As Object()) : End Sub
    Public Sub Disconnect(ParamArray Items As Object()) : End Sub
    Public Sub LogEvent(ParamArray Items As Object()) : End Sub
    Public Sub SetText(ParamArray Items As Object()) : End Sub
    Public Sub ActivatePluginWindow(ParamArray Items As Object()) : End Sub
    Public Sub RefreshMap(ParamArray Items As Object()) : End Sub
    Public Sub ShowMapLocation(ParamArray Items As Object()) : End Sub
    Public Function MTP_is_running() As Boolean
        Return False
    End Function
    Public Sub OnInstallResult(ByVal Result As DialogResult)
        ' Kept for the install tests, which expect OK after a finished install.
        InstallResult = Result
    End Sub

    ' Folders of the installer script.
    Public Function DirectoryExpand(ByVal Folder As String) As String
        ' Folders come back unchanged; no placeholder is expanded here.
        Return Folder
    End Function
    Public Function GetQuoMobileXTPath() As String
        Return ""
    End Function

    ''' <summary>
    ''' Settings, registration, language, product info and project values read under one name each.
    ''' </summary>
    Public Class ProjectValue
        ''' <summary>
        ''' Every instance starts with these defaults; scriptid "4" picks the edition whose address
        ''' the about box test expects.
        ''' </summary>
        Public scriptid As String = "4"
        Public OrderId As String = "0"
        Public Code As String = "en"
        Public NodeName As String = "en"
        Public Name As String = "Test product"
        Public Version As String = "1"
        Public Source As String = ""
        Public Target As String = ""
        Public InifoldeR As String = ""
        Public InstallFolder As String = ""
        Public DataFolder As String = ""
    End Class

    ''' <summary>The map window and plug-in host: the tile selector's messages go nowhere.</summary>
    Public Class MapWindow
        ''' <summary>
        ''' Messages and keys handed to these members are dropped, and the ByRef Message is left as
        ''' it came.
        ''' </summary>
        Public ReadOnly Window As Object = Nothing
        Public Sub WndProc(ByVal Sender As Object, ByRef m As Message)
        End Sub
        Public Sub ProcessCmdKey(ByVal Sender As Object, ByRef m As Message, ByVal KeyData As Keys)
        End Sub
        Public Sub Release(ByVal Item As Object)
        End Sub
    End Class

    ''' <summary>Packed data as gzip; "decrypting" hands the bytes on.</summary>
    Public Class PackedData
        ''' <summary>
        ''' Set by a failed Unzip and never cleared on success, so it can still hold an error from
        ''' an earlier call.
        ''' </summary>
        Public LastError As Exception = Nothing

        Private Function Unzip(ByVal Data As Byte(), ByVal Target As Stream) As Boolean
            Try
                ' Decompresses into Target from its current position, then rewinds it so the
                ' caller reads from the start; bytes already in Target come before the unpacked
                ' ones.
                Using z As New GZipStream(New MemoryStream(Data), CompressionMode.Decompress)
                    z.CopyTo(Target)
                End Using
                Target.Position = 0
                Return True
            Catch ex As Exception
                LastError = ex
                Return False
            End Try
        End Function

        Public Shared Function Zip(ByVal Data As Byte()) As Byte()
            Dim ms As New MemoryStream
            ' leaveOpen True keeps ms usable after the Using block, whose end writes the gzip
            ' trailer; ToArray must come after it or the packed data would be cut short.
            Using z As New GZipStream(ms, CompressionMode.Compress, True)
                z.Write(Data, 0, Data.Length)
            End Using
            Return ms.ToArray()
        End Function

        ''' <summary>
        ''' The key is ignored: the source's whole buffer is packed, appended to Target, and Target
        ''' is rewound.
        ''' </summary>
        Public Function Compress(ByVal Source As MemoryStream, ByVal Key As String, ByRef Target As MemoryStream) As Boolean
            Dim Data As Byte() = Zip(Source.ToArray())
            Target.Write(Data, 0, Data.Length)
            Target.Position = 0
            Return True
        End Function
        Public Function SaveToFile(ByVal Source As MemoryStream, ByVal Path As String, ByVal Key As String) As Boolean
            ' Writes the bytes as given, without packing.
            File.WriteAllBytes(Path, Source.ToArray())
            Return True
        End Function
        Public Function Write(ByVal Data As Byte(), ByVal Key As String, ByRef Target As MemoryStream) As Boolean
            ' Despite its name, this unpacks, so the data must be gzip.
            Return Unzip(Data, Target)
        End Function
        Public Function Read(ByVal Source As MemoryStream, ByVal Key As String, ByRef Target As MemoryStream) As Boolean
            Source.WriteTo(Target)
            Target.Position = 0
            Return True
        End Function
        Public Function ReadDataFromTempStream(ByVal Source As MemoryStream, ByVal Key As String, ByRef Target As MemoryStream) As Boolean
            Return Read(Source, Key, Target)
        End Function
        Public Function decomp(ByVal Path As String, ByVal Key As String, ByRef Target As MemoryStream) As Boolean
            ' The file is read raw, not unpacked, unlike Decompress.
            Dim Data As Byte() = File.ReadAllBytes(Path)
            Target.Write(Data, 0, Data.Length)
            Target.Position = 0
            Return True
        End Function
        Public Function Decompress(ByVal Source As MemoryStream, ByVal Key As String, ByRef Target As MemoryStream) As Boolean
            ' ToArray takes the whole buffer regardless of Source's position.
            Return Unzip(Source.ToArray(), Target)
        End Function
        Public Function DecompressGzip(ByVal Data As Byte(), ByVal Key As String, ByRef Target As MemoryStream) As Boolean
            Return Unzip(Data, Target)
        End Function
    End Class

End Class

''' <summary>
''' Runs a job on a window thread and answers each window it opens, as a user would.
''' </summary>
Friend Module Dialogs

    ''' <summary>
    ''' Runs Work on a new STA thread; while it runs, Answer gets each form once it is shown
    ''' (message boxes too). Exceptions of Work and Answer reach the caller.
    ''' </summary>
    Friend Sub Drive(ByVal Work As Action, ByVal Answer As Action(Of Form))
        ' Written on the job's thread and read here after Join, which makes the write visible;
        ' only the first failure is kept.
        Dim Failure As Exception = Nothing
        Dim T As New Threading.Thread(
            Sub()
                ' Windows left open by earlier jobs are not this job's.
                Dim Seen As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form))
                ' A Windows Forms timer ticks only while the thread pumps messages, so every 150
                ' ms it fires inside the modal loops of the dialogs and message boxes that Work
                ' opens.
                Dim Tick As New Timer With {.Interval = 150}
                AddHandler Tick.Tick,
                    Sub()
                        ' A copy is taken because answering or opening forms changes OpenForms
                        ' during the loop; Seen.Add is False for a form already handled, so each
                        ' visible form is answered once.
                        For Each F As Form In Application.OpenForms.Cast(Of Form).ToList()
                            ' Answered after the tick, so that a window it opens gets answered too.
                            If F.Visible AndAlso Seen.Add(F) Then F.BeginInvoke(New MethodInvoker(
                                Sub()
                                    Try
                                        Answer(F)
                                    Catch ex As Exception
                                        ' The form is closed so its modal loop ends and Work can
                                        ' go on to fail or finish, rather than waiting for the
                                        ' timeout.
                                        If Failure Is Nothing Then Failure = ex
                                        F.Close()
                                    End Try
                                End Sub))
                        Next
                    End Sub
                ' Mono's double buffer now and then fails to paint a list view's header (GDI+
                ' InvalidParameter in Region.Exclude): that paint is lost, not the job.
                Dim OnError As Threading.ThreadExceptionEventHandler =
                    Sub(s, e)
                        ' Exceptions in the message loop come here instead of ending the thread;
                        ' all but the double-buffer paint error count as failures.
                        If Failure Is Nothing AndAlso Not e.Exception.StackTrace.Contains("DoubleBuffer.End") Then Failure = e.Exception
                    End Sub
                AddHandler Application.ThreadException, OnError
                Tick.Start()
                Try
                    ' Work runs on this thread, so its windows and the timer share one message
                    ' loop.
                    Work()
                Catch ex As Exception
                    If Failure Is Nothing Then Failure = ex
                Finally
                    ' The timer and the handler are stopped and removed however Work ends.
                    Tick.Stop()
                    Tick.Dispose()
                    RemoveHandler Application.ThreadException, OnError
                End Try
            End Sub)
        ' This must be set before Start; Windows Forms dialogs expect a single-threaded apartment.
        T.SetApartmentState(Threading.ApartmentState.STA)
        T.Start()
        ' A job still running after 60 seconds fails the test, and its thread is left running.
        Assert.True(T.Join(60000), "The job did not end.")
        ' Rethrown on the test's thread with the original as InnerException, so its stack trace is
        ' kept.
        If Failure IsNot Nothing Then Throw New Exception(Failure.Message, Failure)
    End Sub

    ''' <summary>The text of a message box (Mono keeps it in msgbox_text) or a form's caption.</summary>
    Friend Function MessageText(ByVal F As Form) As String
        ' The private field is looked up on the form's own type; a form without it gives Nothing,
        ' and the caption is used instead.
        Dim Field = F.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If Field Is Nothing Then Return F.Text
        Return CStr(Field.GetValue(F))
    End Function

    Friend Function Find(Of T As Control)(ByVal F As Form, ByVal Name As String) As T
        ' Single throws when no control or more than one has the name, and CType throws for a
        ' control of another type, so a renamed control fails the test at once.
        Return CType(F.Controls.Find(Name, True).Single(), T)
    End Function

End Module
