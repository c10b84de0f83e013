Imports System.IO

' The script (VeldaRix.cScript) reaches this object, its host, late-bound under the names below.
' Each name hands the call on to the cPublic member (or the settings, zip or security object) that
' does that work in this program.
Partial Public Class cPublic

#Region "Script host: texts"

    ' The script reads language texts under these names; all go to GetLanguageValue.

    Public Function GetString(ByVal ID As Integer, Optional ByVal Text1 As String = "", Optional ByVal Text2 As String = "", Optional ByVal Text3 As String = "", Optional ByVal Text4 As String = "", Optional ByVal Text5 As String = "", Optional ByVal FindText As String = "", Optional ByVal ReplaceText As String = "") As String
        ' Each language name below hands its eight arguments, in the same order, to
        ' GetLanguageValue and returns its result unchanged. The optional texts and the
        ' find/replace pair default to "", so a call with only an ID reaches GetLanguageValue with
        ' six empty strings. Because the script binds by name at run time, the names and parameter
        ' lists here are the contract: renaming one, or reordering its parameters, breaks the
        ' calls made under it without any build error.
        Return GetLanguageValue(ID, Text1, Text2, Text3, Text4, Text5, FindText, ReplaceText)
    End Function

    Public Function GetText(ByVal ID As Integer, Optional ByVal Text1 As String = "", Optional ByVal Text2 As String = "", Optional ByVal Text3 As String = "", Optional ByVal Text4 As String = "", Optional ByVal Text5 As String = "", Optional ByVal FindText As String = "", Optional ByVal ReplaceText As String = "") As String
        ' Same forwarding as GetString; GetText, Text, Message and the names after them differ
        ' only in the name the script calls.
        Return GetLanguageValue(ID, Text1, Text2, Text3, Text4, Text5, FindText, ReplaceText)
    End Function

    Public Function Text(ByVal ID As Integer, Optional ByVal Text1 As String = "", Optional ByVal Text2 As String = "", Optional ByVal Text3 As String = "", Optional ByVal Text4 As String = "", Optional ByVal Text5 As String = "", Optional ByVal FindText As String = "", Optional ByVal ReplaceText As String = "") As String
        Return GetLanguageValue(ID, Text1, Text2, Text3, Text4, Text5, FindText, ReplaceText)
    End Function

    Public Function Message(ByVal ID As Integer, Optional ByVal Text1 As String = "", Optional ByVal Text2 As String = "", Optional ByVal Text3 As String = "", Optional ByVal Text4 As String = "", Optional ByVal Text5 As String = "", Optional ByVal FindText As String = "", Optional ByVal ReplaceText As String = "") As String
        Return GetLanguageValue(ID, Text1, Text2, Text3, Text4, Text5, FindText, ReplaceText)
    End Function

    ''' <summary>
    ''' The lower-case name matters only to late binding: Visual Basic resolves member names without
    ''' regard to case, so a call to "Translate" also lands here.
    ''' </summary>
    Public Function translate(ByVal ID As Integer, Optional ByVal Text1 As String = "", Optional ByVal Text2 As String = "", Optional ByVal Text3 As String = "", Optional ByVal Text4 As String = "", Optional ByVal Text5 As String = "", Optional ByVal FindText As String = "", Optional ByVal ReplaceText As String = "") As String
        Return GetLanguageValue(ID, Text1, Text2, Text3, Text4, Text5, FindText, ReplaceText)
    End Function

    Public Function i18n(ByVal ID As Integer, Optional ByVal Text1 As String = "", Optional ByVal Text2 As String = "", Optional ByVal Text3 As String = "", Optional ByVal Text4 As String = "", Optional ByVal Text5 As String = "", Optional ByVal FindText As String = "", Optional ByVal ReplaceText As String = "") As String
        Return GetLanguageValue(ID, Text1, Text2, Text3, Text4, Text5, FindText, ReplaceText)
    End Function

    Public Function LangText(ByVal ID As Integer, Optional ByVal Text1 As String = "", Optional ByVal Text2 As String = "", Optional ByVal Text3 As String = "", Optional ByVal Text4 As String = "", Optional ByVal Text5 As String = "", Optional ByVal FindText As String = "", Optional ByVal ReplaceText As String = "") As String
        Return GetLanguageValue(ID, Text1, Text2, Text3, Text4, Text5, FindText, ReplaceText)
    End Function

    Public Function LangString(ByVal ID As Integer, Optional ByVal Text1 As String = "", Optional ByVal Text2 As String = "", Optional ByVal Text3 As String = "", Optional ByVal Text4 As String = "", Optional ByVal Text5 As String = "", Optional ByVal FindText As String = "", Optional ByVal ReplaceText As String = "") As String
        Return GetLanguageValue(ID, Text1, Text2, Text3, Text4, Text5, FindText, ReplaceText)
    End Function

    Public Function Languages(ByVal ID As Integer, Optional ByVal Text1 As String = "", Optional ByVal Text2 As String = "", Optional ByVal Text3 As String = "", Optional ByVal Text4 As String = "", Optional ByVal Text5 As String = "", Optional ByVal FindText As String = "", Optional ByVal ReplaceText As String = "") As String
        Return GetLanguageValue(ID, Text1, Text2, Text3, Text4, Text5, FindText, ReplaceText)
    End Function

    Public Function GetPhrase(ByVal ID As Integer, Optional ByVal Text1 As String = "", Optional ByVal Text2 As String = "", Optional ByVal Text3 As String = "", Optional ByVal Text4 As String = "", Optional ByVal Text5 As String = "", Optional ByVal FindText As String = "", Optional ByVal ReplaceText As String = "") As String
        Return GetLanguageValue(ID, Text1, Text2, Text3, Text4, Text5, FindText, ReplaceText)
    End Function

    ''' <summary>
    ''' Branch and V_Msg are language lookups as well, however their names read; they return the
    ''' text of the given ID.
    ''' </summary>
    Public Function Branch(ByVal ID As Integer, Optional ByVal Text1 As String = "", Optional ByVal Text2 As String = "", Optional ByVal Text3 As String = "", Optional ByVal Text4 As String = "", Optional ByVal Text5 As String = "", Optional ByVal FindText As String = "", Optional ByVal ReplaceText As String = "") As String
        Return GetLanguageValue(ID, Text1, Text2, Text3, Text4, Text5, FindText, ReplaceText)
    End Function

    Public Function V_Msg(ByVal ID As Integer, Optional ByVal Text1 As String = "", Optional ByVal Text2 As String = "", Optional ByVal Text3 As String = "", Optional ByVal Text4 As String = "", Optional ByVal Text5 As String = "", Optional ByVal FindText As String = "", Optional ByVal ReplaceText As String = "") As String
        Return GetLanguageValue(ID, Text1, Text2, Text3, Text4, Text5, FindText, ReplaceText)
    End Function

    ''' <summary>The text of a subscription error code (the codes are language text ids).</summary>
    Public Function SubV_Err(ByVal ID As Integer, Optional ByVal Text1 As String = "", Optional ByVal Text2 As String = "", Optional ByVal Text3 As String = "", Optional ByVal Text4 As String = "", Optional ByVal Text5 As String = "", Optional ByVal FindText As String = "", Optional ByVal ReplaceText As String = "") As String
        Return GetLanguageValue(ID, Text1, Text2, Text3, Text4, Text5, FindText, ReplaceText)
    End Function

    Public Function LNG(ByVal ID As Integer, Optional ByVal Text1 As String = "", Optional ByVal Text2 As String = "", Optional ByVal Text3 As String = "", Optional ByVal Text4 As String = "", Optional ByVal Text5 As String = "", Optional ByVal FindText As String = "", Optional ByVal ReplaceText As String = "") As String
        Return GetLanguageValue(ID, Text1, Text2, Text3, Text4, Text5, FindText, ReplaceText)
    End Function

    ''' <summary>
    ''' CLng is a Visual Basic conversion keyword, so the brackets are what let it serve as a member
    ''' name; callers reach it as LangHost.CLng(ID) without brackets.
    ''' </summary>
    Public Function [CLng](ByVal ID As Integer, Optional ByVal Text1 As String = "", Optional ByVal Text2 As String = "", Optional ByVal Text3 As String = "", Optional ByVal Text4 As String = "", Optional ByVal Text5 As String = "", Optional ByVal FindText As String = "", Optional ByVal ReplaceText As String = "") As String
        Return GetLanguageValue(ID, Text1, Text2, Text3, Text4, Text5, FindText, ReplaceText)
    End Function

    Public Function mGetLanguageString(ByVal ID As Integer, Optional ByVal Text1 As String = "", Optional ByVal Text2 As String = "", Optional ByVal Text3 As String = "", Optional ByVal Text4 As String = "", Optional ByVal Text5 As String = "", Optional ByVal FindText As String = "", Optional ByVal ReplaceText As String = "") As String
        Return GetLanguageValue(ID, Text1, Text2, Text3, Text4, Text5, FindText, ReplaceText)
    End Function

    ''' <summary>GetLanguageValue under an unreadable name (frmSpecialOffers).</summary>
    Public Function LSxV4VH2(ByVal ID As Integer, Optional ByVal Text1 As String = "", Optional ByVal Text2 As String = "", Optional ByVal Text3 As String = "", Optional ByVal Text4 As String = "", Optional ByVal Text5 As String = "", Optional ByVal FindText As String = "", Optional ByVal ReplaceText As String = "") As String
        ' Forwards to GetLanguageValue exactly as the readable names above do.
        Return GetLanguageValue(ID, Text1, Text2, Text3, Text4, Text5, FindText, ReplaceText)
    End Function

    ''' <summary>The current language (Settings.Language), as the script reads it.</summary>
    Public ReadOnly Property Language() As cScriptLanguage
        Get
            ' A new wrapper on each read, so a language change in Settings shows on the next read
            ' without any refresh here.
            Return New cScriptLanguage(Settings.Language)
        End Get
    End Property

    ''' <summary>
    ''' The language code: Code names the script's embedded texts, NodeName the element that holds a
    ''' name in this language.
    ''' </summary>
    Public Class cScriptLanguage
        ''' <summary>
        ''' Code and NodeName are kept as two fields, but the constructor sets both from the same
        ''' code, e.g. "en" gives Code "en" and NodeName "en".
        ''' </summary>
        Public ReadOnly Code As String
        Public ReadOnly NodeName As String
        Public Sub New(ByVal LanguageCode As String)
            Code = LanguageCode
            NodeName = LanguageCode
        End Sub
    End Class

#End Region

#Region "Script host: log"

    ' The script logs under these names with LogError's eight arguments.

    ''' <summary>ErrorNumber may be a VeldaRix LogType value; it is logged by its name.</summary>
    Public Sub Log(ByVal ApplicationName As String, ByVal ApplicationBuild As String, ByVal ClassName As String, ByVal ProcedureName As String, ByVal ErrorNumber As Object, ByVal ErrorMessage As String, ByVal ExtraDescription As String, ByVal Verbose As Boolean)
        ' ErrorNumber is taken as Object so the script can pass an enum: Convert.ToString gives an
        ' enum value's name, a number's digits (5 gives "5") and "" for Nothing before LogError
        ' sees it.
        LogError(ApplicationName, ApplicationBuild, ClassName, ProcedureName, Convert.ToString(ErrorNumber), ErrorMessage, ExtraDescription, Verbose)
    End Sub

    Public Sub WriteLog(ByVal ApplicationName As String, ByVal ApplicationBuild As String, ByVal ClassName As String, ByVal ProcedureName As String, ByVal ErrorNumber As String, ByVal ErrorMessage As String, ByVal ExtraDescription As String, ByVal Verbose As Boolean)
        ' Every name from here to Trace, and MsgBoxEx, is a straight pass-through of all eight
        ' arguments to LogError; only Log converts its ErrorNumber.
        LogError(ApplicationName, ApplicationBuild, ClassName, ProcedureName, ErrorNumber, ErrorMessage, ExtraDescription, Verbose)
    End Sub

    Public Sub LogMessage(ByVal ApplicationName As String, ByVal ApplicationBuild As String, ByVal ClassName As String, ByVal ProcedureName As String, ByVal ErrorNumber As String, ByVal ErrorMessage As String, ByVal ExtraDescription As String, ByVal Verbose As Boolean)
        LogError(ApplicationName, ApplicationBuild, ClassName, ProcedureName, ErrorNumber, ErrorMessage, ExtraDescription, Verbose)
    End Sub

    Public Sub LogAction(ByVal ApplicationName As String, ByVal ApplicationBuild As String, ByVal ClassName As String, ByVal ProcedureName As String, ByVal ErrorNumber As String, ByVal ErrorMessage As String, ByVal ExtraDescription As String, ByVal Verbose As Boolean)
        LogError(ApplicationName, ApplicationBuild, ClassName, ProcedureName, ErrorNumber, ErrorMessage, ExtraDescription, Verbose)
    End Sub

    Public Sub QuoLogError(ByVal ApplicationName As String, ByVal ApplicationBuild As String, ByVal ClassName As String, ByVal ProcedureName As String, ByVal ErrorNumber As String, ByVal ErrorMessage As String, ByVal ExtraDescription As String, ByVal Verbose As Boolean)
        LogError(ApplicationName, ApplicationBuild, ClassName, ProcedureName, ErrorNumber, ErrorMessage, ExtraDescription, Verbose)
    End Sub

    Public Sub ReportError(ByVal ApplicationName As String, ByVal ApplicationBuild As String, ByVal ClassName As String, ByVal ProcedureName As String, ByVal ErrorNumber As String, ByVal ErrorMessage As String, ByVal ExtraDescription As String, ByVal Verbose As Boolean)
        LogError(ApplicationName, ApplicationBuild, ClassName, ProcedureName, ErrorNumber, ErrorMessage, ExtraDescription, Verbose)
    End Sub

    Public Sub ErrorLog(ByVal ApplicationName As String, ByVal ApplicationBuild As String, ByVal ClassName As String, ByVal ProcedureName As String, ByVal ErrorNumber As String, ByVal ErrorMessage As String, ByVal ExtraDescription As String, ByVal Verbose As Boolean)
        ' This Sub and the parameterless ErrorLog function below share a name; Visual Basic picks
        ' between them by argument count, eight arguments logging and none returning the product
        ' info.
        LogError(ApplicationName, ApplicationBuild, ClassName, ProcedureName, ErrorNumber, ErrorMessage, ExtraDescription, Verbose)
    End Sub

    ''' <summary>Without arguments, what the script's forms file their log lines under: the script's name and build.</summary>
    Public Function ErrorLog() As cProductInfo
        ' Goes through Info, which builds a new cProductInfo from the script's Name and Build, so
        ' it needs Script to be loaded when it is called.
        Return Info
    End Function

    Public Sub ErrorString(ByVal ApplicationName As String, ByVal ApplicationBuild As String, ByVal ClassName As String, ByVal ProcedureName As String, ByVal ErrorNumber As String, ByVal ErrorMessage As String, ByVal ExtraDescription As String, ByVal Verbose As Boolean)
        LogError(ApplicationName, ApplicationBuild, ClassName, ProcedureName, ErrorNumber, ErrorMessage, ExtraDescription, Verbose)
    End Sub

    Public Sub PrintException(ByVal ApplicationName As String, ByVal ApplicationBuild As String, ByVal ClassName As String, ByVal ProcedureName As String, ByVal ErrorNumber As String, ByVal ErrorMessage As String, ByVal ExtraDescription As String, ByVal Verbose As Boolean)
        LogError(ApplicationName, ApplicationBuild, ClassName, ProcedureName, ErrorNumber, ErrorMessage, ExtraDescription, Verbose)
    End Sub

    Public Sub SendLogMessage(ByVal ApplicationName As String, ByVal ApplicationBuild As String, ByVal ClassName As String, ByVal ProcedureName As String, ByVal ErrorNumber As String, ByVal ErrorMessage As String, ByVal ExtraDescription As String, ByVal Verbose As Boolean)
        LogError(ApplicationName, ApplicationBuild, ClassName, ProcedureName, ErrorNumber, ErrorMessage, ExtraDescription, Verbose)
    End Sub

    Public Sub UpdateLogger(ByVal ApplicationName As String, ByVal ApplicationBuild As String, ByVal ClassName As String, ByVal ProcedureName As String, ByVal ErrorNumber As String, ByVal ErrorMessage As String, ByVal ExtraDescription As String, ByVal Verbose As Boolean)
        LogError(ApplicationName, ApplicationBuild, ClassName, ProcedureName, ErrorNumber, ErrorMessage, ExtraDescription, Verbose)
    End Sub

    Public Sub WriteToDebugLog(ByVal ApplicationName As String, ByVal ApplicationBuild As String, ByVal ClassName As String, ByVal ProcedureName As String, ByVal ErrorNumber As String, ByVal ErrorMessage As String, ByVal ExtraDescription As String, ByVal Verbose As Boolean)
        LogError(ApplicationName, ApplicationBuild, ClassName, ProcedureName, ErrorNumber, ErrorMessage, ExtraDescription, Verbose)
    End Sub

    Public Sub Trace(ByVal ApplicationName As String, ByVal ApplicationBuild As String, ByVal ClassName As String, ByVal ProcedureName As String, ByVal ErrorNumber As String, ByVal ErrorMessage As String, ByVal ExtraDescription As String, ByVal Verbose As Boolean)
        LogError(ApplicationName, ApplicationBuild, ClassName, ProcedureName, ErrorNumber, ErrorMessage, ExtraDescription, Verbose)
    End Sub

    ''' <summary>An error the user is shown: LogError with Verbose set.</summary>
    Public Sub MsgBoxEx(ByVal ApplicationName As String, ByVal ApplicationBuild As String, ByVal ClassName As String, ByVal ProcedureName As String, ByVal ErrorNumber As String, ByVal ErrorMessage As String, ByVal ExtraDescription As String, ByVal Verbose As Boolean)
        ' Verbose is passed through as the caller gives it; any dialog comes from LogError's own
        ' handling of that flag.
        LogError(ApplicationName, ApplicationBuild, ClassName, ProcedureName, ErrorNumber, ErrorMessage, ExtraDescription, Verbose)
    End Sub

#End Region

#Region "Script host: cursor, status bar and progress bar"

    Public Sub SetCursor(ByVal MouseCursor As Cursor)
        ' SetCursor, ChangeCursorIcon and the one-argument Cursor all end in SetMouseCursor with
        ' the caller's cursor.
        SetMouseCursor(MouseCursor)
    End Sub

    Public Sub ChangeCursorIcon(ByVal MouseCursor As Cursor)
        SetMouseCursor(MouseCursor)
    End Sub

    Public Overloads Sub Cursor(ByVal MouseCursor As Cursor)
        ' Overloads is required because the name Cursor also has the parameterless function below;
        ' both must carry the keyword.
        SetMouseCursor(MouseCursor)
    End Sub

    ''' <summary>
    ''' Without an argument Cursor stands for the system cursor, so that Cursor.Current in this class
    ''' (SetMouseCursor) keeps its meaning beside the script's Cursor(MouseCursor).
    ''' </summary>
    Public Overloads Function Cursor() As cSystemCursor
        ' A new cSystemCursor each time; it holds no state, so instances are interchangeable and
        ' the one-argument call and this one never clash.
        Return New cSystemCursor
    End Function

    Public Class cSystemCursor
        Public Property Current() As Cursor
            Get
                ' Written in full so the name binds to the Forms Cursor type and not to cPublic's
                ' own Cursor members; a shortened form would pick up the members instead.
                Return System.Windows.Forms.Cursor.Current
            End Get
            Set(ByVal value As Cursor)
                ' Setting Current changes the cursor shown for the application, the same value
                ' that SetMouseCursor works with.
                System.Windows.Forms.Cursor.Current = value
            End Set
        End Property
    End Class

    Public Sub SetText(ByVal Text As String, Optional ByVal Reset As Boolean = False)
        ' SetText, SetStatus, Status, Show, StatusBusy, DisplayMessage, UpdateStatus and LogEvent
        ' all put their text on the status line through SetInfoText, passing Reset as given (False
        ' when omitted).
        SetInfoText(Text, Reset)
    End Sub

    Public Sub SetStatus(ByVal Text As String, Optional ByVal Reset As Boolean = False)
        SetInfoText(Text, Reset)
    End Sub

    Public Sub Status(ByVal Text As String, Optional ByVal Reset As Boolean = False)
        SetInfoText(Text, Reset)
    End Sub

    Public Sub Show(ByVal Text As String, Optional ByVal Reset As Boolean = False)
        SetInfoText(Text, Reset)
    End Sub

    Public Sub StatusBusy(ByVal Text As String, Optional ByVal Reset As Boolean = False)
        SetInfoText(Text, Reset)
    End Sub

    Public Sub DisplayMessage(ByVal Text As String, Optional ByVal Reset As Boolean = False)
        SetInfoText(Text, Reset)
    End Sub

    Public Sub UpdateStatus(ByVal Text As String, Optional ByVal Reset As Boolean = False)
        SetInfoText(Text, Reset)
    End Sub

    Public Sub LogEvent(ByVal Text As String, Optional ByVal Reset As Boolean = False)
        ' Despite its name, LogEvent writes nothing to the log; it only sets the status text.
        SetInfoText(Text, Reset)
    End Sub

    Public Sub ResetStatus()
        ' Clearing the status line is SetInfoText with an empty text and Reset True; the script
        ' has no argument to pass here.
        SetInfoText("", True)
    End Sub

    Public Sub SetProgress(ByVal Minimum As Integer, ByVal Maximum As Integer, ByVal Value As Integer, Optional ByVal Reset As Boolean = False)
        ' SetProgress, ProgressReset and WaitOptions forward minimum, maximum, value and Reset
        ' unchanged; ProgressReset resets only when its Reset argument is True.
        SetProgressBar(Minimum, Maximum, Value, Reset)
    End Sub

    Public Sub ProgressReset(ByVal Minimum As Integer, ByVal Maximum As Integer, ByVal Value As Integer, Optional ByVal Reset As Boolean = False)
        SetProgressBar(Minimum, Maximum, Value, Reset)
    End Sub

    Public Sub WaitOptions(ByVal Minimum As Integer, ByVal Maximum As Integer, ByVal Value As Integer, Optional ByVal Reset As Boolean = False)
        SetProgressBar(Minimum, Maximum, Value, Reset)
    End Sub

    Public ReadOnly Property ProgressBar() As ProgressBar
        Get
            ' Hands out the program's own Progress control, so whatever the script does to it
            ' changes the bar the user sees.
            Return Progress
        End Get
    End Property

    Public Sub Refresh()
        ' Refresh and RefreshUI both call RefreshWindows; neither takes arguments.
        RefreshWindows()
    End Sub

    Public Sub RefreshUI()
        RefreshWindows()
    End Sub

#End Region

#Region "Script host: forms"

    Public ReadOnly Property MainForm() As Form
        Get
            ' MainForm, OwnerWindow and AppForm are the same window from GetMainForm, read anew on
            ' each access.
            Return GetMainForm()
        End Get
    End Property

    Public ReadOnly Property OwnerWindow() As Form
        Get
            Return GetMainForm()
        End Get
    End Property

    Public ReadOnly Property AppForm() As Form
        Get
            Return GetMainForm()
        End Get
    End Property

    ' The script's forms call one of these at the end of Load, as this program's own forms call
    ' PrepareFixedSizeFormAutoScroll.

    Public Sub Repaint(ByVal f As Form)
        ' Repaint, frmDarkForm, Make, CallItem and the unreadable name below all run
        ' PrepareFixedSizeFormAutoScroll on the given form, whatever their names suggest.
        PrepareFixedSizeFormAutoScroll(f)
    End Sub

    Public Sub frmDarkForm(ByVal f As Form)
        PrepareFixedSizeFormAutoScroll(f)
    End Sub

    Public Sub Make(ByVal f As Form)
        PrepareFixedSizeFormAutoScroll(f)
    End Sub

    Public Sub CallItem(ByVal f As Form)
        PrepareFixedSizeFormAutoScroll(f)
    End Sub

    ''' <summary>PrepareFixedSizeFormAutoScroll under an unreadable name (frmSpecialOffers).</summary>
    Public Sub UpVa4VYVamMe1V9FdH8(ByVal f As Form)
        ' Same call as Repaint; only the name differs.
        PrepareFixedSizeFormAutoScroll(f)
    End Sub

    ''' <summary>The help file (or page) of the given name in the program folder.</summary>
    Public Sub ShowApplicationHelp(ByVal HelpFile As String)
        ' The path is the program folder, a backslash and HelpFile, e.g. folder C:\Prog and
        ' "help.chm" give C:\Prog\help.chm; the main form is the help window's parent.
        Help.ShowHelp(GetMainForm(), ApplicationFolder() & "\" & HelpFile)
    End Sub

    ''' <summary>Shows the folder that holds the activation request file just saved.</summary>
    Public Sub LoadDataPath(ByVal Folder As String)
        ' The folder is handed to RunFile, which opens it as the system opens a path.
        RunFile(Folder)
    End Sub

    Public Sub Application_Exit()
        ' The script's way to close the program; it ends in ExitApplication with no arguments.
        ExitApplication()
    End Sub

    ''' <summary>Whether a transfer to or from a mobile device is running (one of its forms is open).</summary>
    Public Function MTP_is_running() As Boolean
        ' Scans every open form and stops at the first one of the four transfer progress types,
        ' returning True; it returns False when none of them is open.
        For Each f As Form In System.Windows.Forms.Application.OpenForms
            If TypeOf f Is frmTransferMapsProgress OrElse TypeOf f Is frmTransferMobileMapsProgress OrElse
               TypeOf f Is frmTransferMXMapMobileProgress OrElse TypeOf f Is frmMXMapMobileTransferInProgress Then Return True
        Next
        Return False
    End Function

#End Region

#Region "Script host: folders"

    Public ReadOnly Property AppDataFolder() As String
        Get
            ' AppDataFolder, DataFolder, MyUserPath and AppFolder all return the user's
            ' application data folder, the same folder UserAppPath gives.
            Return ApplicationDataFolder()
        End Get
    End Property

    Public ReadOnly Property DataFolder() As String
        Get
            Return ApplicationDataFolder()
        End Get
    End Property

    Public ReadOnly Property MyUserPath() As String
        Get
            Return ApplicationDataFolder()
        End Get
    End Property

    Public ReadOnly Property AppFolder() As String
        Get
            ' AppFolder is the data folder, not the program folder; ScriptsPath and InstallFolder
            ' are the ones that give ApplicationFolder.
            Return ApplicationDataFolder()
        End Get
    End Property

    Public ReadOnly Property ProfileFolder() As String
        Get
            ' The one folder name here that maps to the documents folder rather than application
            ' data.
            Return DocumentsFolder()
        End Get
    End Property

    ''' <summary>The folder the script is loaded from (LoadScript).</summary>
    Public ReadOnly Property ScriptsPath() As String
        Get
            ' The script is loaded from the program folder, so its own folder is
            ' ApplicationFolder.
            Return ApplicationFolder()
        End Get
    End Property

    Public ReadOnly Property TempFolder() As String
        Get
            ' TempFolder, TempPath, CacheFolder and GetCacheFolder all return TemporaryFolder; the
            ' script's cache and temporary files share one folder.
            Return TemporaryFolder()
        End Get
    End Property

    Public ReadOnly Property TempPath() As String
        Get
            Return TemporaryFolder()
        End Get
    End Property

    Public ReadOnly Property CacheFolder() As String
        Get
            Return TemporaryFolder()
        End Get
    End Property

    Public Function GetCacheFolder() As String
        Return TemporaryFolder()
    End Function

    Public Function DirectoryExpand(ByVal Folder As String) As String
        ' The folder goes through PrepareFolder, and its result is returned as the expanded path.
        Return PrepareFolder(Folder)
    End Function

    ''' <summary>The Quo Mobile XT folder on a connected card ("" without one).</summary>
    Public ReadOnly Property QuoMobileXT() As String
        Get
            ' Read on each access, so a card plugged in after startup shows up here.
            Return GetQuoMobileXTPath()
        End Get
    End Property

#End Region

#Region "Script host: program and script"

    Public ReadOnly Property CurrentScript() As Object
        Get
            ' The script object itself, typed Object so its members stay late-bound.
            Return Script
        End Get
    End Property

    ''' <summary>The name and build of the program (the script's), for titles and log lines.</summary>
    Public ReadOnly Property Info() As cProductInfo
        Get
            ' Built anew each time from the script's Name() and Build(), each turned into a string
            ' by CStr; Script must not be Nothing here.
            Return New cProductInfo(CStr(Script.Name()), CStr(Script.Build()))
        End Get
    End Property

    Public ReadOnly Property Product() As cProductInfo
        Get
            ' Product is the same as Info.
            Return Info
        End Get
    End Property

    ''' <summary>
    ''' Name and Version are set once in the constructor and read-only after that.
    ''' </summary>
    Public Class cProductInfo
        Public ReadOnly Name As String
        Public ReadOnly Version As String
        Public Sub New(ByVal ProductName As String, ByVal ProductVersion As String)
            Name = ProductName
            Version = ProductVersion
        End Sub

        ''' <summary>The name and build again, as ErrorLog's callers read them.</summary>
        Public ReadOnly Property Source() As String
            Get
                ' Source repeats Name and Target repeats Version, so ErrorLog().Source and
                ' ErrorLog().Target give the script's name and build.
                Return Name
            End Get
        End Property

        Public ReadOnly Property Target() As String
            Get
                Return Version
            End Get
        End Property
    End Class

    Public ReadOnly Property ProductName() As String
        Get
            ' This is the application's product name from the Forms Application class, unlike
            ' Info, which comes from the script.
            Return System.Windows.Forms.Application.ProductName
        End Get
    End Property

    Public ReadOnly Property ThousandSeparator() As String
        Get
            ' Taken from the current culture at each read, e.g. "," under en-US and "." under
            ' de-DE.
            Return Globalization.NumberFormatInfo.CurrentInfo.NumberGroupSeparator
        End Get
    End Property

    ''' <summary>The password of the activated account (the script's own).</summary>
    Public ReadOnly Property Password() As String
        Get
            ' The script's own Password() value, passed back to it as a string.
            Return CStr(Script.Password())
        End Get
    End Property

    ''' <summary>An evaluation copy is one that the script does not hold as activated.</summary>
    Public ReadOnly Property IsEvaluationCopy() As Boolean
        Get
            ' Admin() is converted with CBool, so anything that converts to False makes this an
            ' evaluation copy.
            Return Not CBool(Script.Admin())
        End Get
    End Property

    ''' <summary>What a manual activation is filed under: this computer's id, as in the request file.</summary>
    Public ReadOnly Property Registration() As cRegistration
        Get
            ' The script's DiskID() becomes the OrderId of a new cRegistration on each read.
            Return New cRegistration(CStr(Script.DiskID()))
        End Get
    End Property

    Public Class cRegistration
        Public ReadOnly OrderId As String
        Public Sub New(ByVal Id As String)
            OrderId = Id
        End Sub
    End Class

    ''' <summary>Loads the script again, so that it reads the new activation.</summary>
    Public Function LoadQuoScript() As Boolean
        ' LoadScript's Boolean is passed straight back, so the script learns whether the reload
        ' worked.
        Return LoadScript()
    End Function

    Public Sub UpdateActivationState()
        ' Both UpdateActivationState and ScriptDeactivated redraw the licences drawn on the map,
        ' so a change of activation shows without a full redraw.
        RedrawLicensesOnMap()
    End Sub

    Public Sub ScriptDeactivated()
        RedrawLicensesOnMap()
    End Sub

    Public Function GetValue(ByVal Key As String) As Object
        ' A global variable by key, returned as Object; what comes back for an unknown key is
        ' GetGlobalVariable's rule.
        Return GetGlobalVariable(Key)
    End Function

    Public Function GetCryptRandomInt(ByVal MinVal As Integer, ByVal MaxVal As Integer) As Integer
        ' The bounds go to GetRandomNumber as given; whether MaxVal can be returned depends on
        ' that function.
        Return GetRandomNumber(MinVal, MaxVal)
    End Function

    ''' <summary>The settings under the script's other name for them.</summary>
    Public ReadOnly Property _Settings() As cSettings
        Get
            ' The same cSettings object as Settings, not a copy, so writes made through either
            ' name are seen through both.
            Return Settings
        End Get
    End Property

#End Region

#Region "Script host: installer scripts"

    ''' <summary>The install dialog opens: the files it replaces are let go (BeginInstall).</summary>
    Public Sub Disconnect(ByVal InstallForm As Form)
        ' Must come before the install runs, so the files it replaces are no longer held open;
        ' OnInstallResult closes the pair.
        BeginInstall()
    End Sub

    Public Sub OnInstallResult(ByVal Result As DialogResult)
        ' Finishes the install with its dialog result; ReadDmts calls EndInstall with OK the same
        ' way at startup to load the terrain models.
        EndInstall(Result)
    End Sub

#End Region

#Region "Script host: network activation"

    ''' <summary>The network activation file (CheckNetworkActivationMode); requests are put beside it.</summary>
    Public ReadOnly Property sFilesFolder() As String
        Get
            ' Both sFilesFolder and TraceFolder return the activation file path itself; the script
            ' works out the folder beside it.
            Return NetworkActivationFile
        End Get
    End Property

    Public ReadOnly Property TraceFolder() As String
        Get
            Return NetworkActivationFile
        End Get
    End Property

    ''' <summary>This client in network activation requests: computer and user.</summary>
    Public ReadOnly Property sNetActToken() As String
        Get
            Return GetComputerName() & "\" & GetUserName()
        End Get
    End Property

    Public Property SendAlive() As String
        Get
            ' The script reads and writes NetworkActivationStatus through this property; the
            ' program's value is the one that changes.
            Return NetworkActivationStatus
        End Get
        Set(ByVal value As String)
            NetworkActivationStatus = value
        End Set
    End Property

    ''' <summary>The keep-alive of the network activation runs until the program unloads.</summary>
    Public ReadOnly Property IsActivated() As Boolean
        Get
            ' Returns UnloadingApplication as it stands: False while the program runs and True
            ' once it is unloading, which ends the keep-alive.
            Return UnloadingApplication
        End Get
    End Property

    Public Sub TraceRequest(ByVal Request As String)
        ' Requests reach the debug log only in DebugMode; otherwise the call does nothing.
        If DebugMode Then WriteDebugLog(Request)
    End Sub

#End Region

#Region "Script host: tile shop"

    ''' <summary>
    ''' A file of the shop's server, which lies beside the exchange service (its address in the settings),
    ''' downloaded to the temporary folder: the path there, or "" when the download fails.
    ''' </summary>
    Public Function GetString(ByVal ServerFile As String) As String
        ' One String argument chooses this overload, an Integer chooses the language GetString. A
        ' new service object gives the exchange address, and ServerFile is resolved against it by
        ' Uri rules: the address's last path segment is replaced, and a ServerFile starting with
        ' "/" replaces the whole path. DownloadFile returns the local path, or "" on failure.
        Return DownloadFile(New Uri(New Uri(New VeldaRix.com.braririo.exchange.QuoExchangeService().Url), ServerFile).ToString)
    End Function

    ''' <summary>The script, whose shop is open: the tile selector reports to it (ExitCurrentState, FinishTileOrder).</summary>
    Public ReadOnly Property ActiveShop() As Object
        Get
            ' The same Script object as CurrentScript, under the name the tile selector uses.
            Return Script
        End Get
    End Property

    Public ReadOnly Property PluginHost() As cScriptWindowHost
        Get
            ' PluginHost, WindowManager and ActiveMap each return a new cScriptWindowHost; it
            ' holds no fields, so every one behaves the same.
            Return New cScriptWindowHost
        End Get
    End Property

    Public ReadOnly Property WindowManager() As cScriptWindowHost
        Get
            Return New cScriptWindowHost
        End Get
    End Property

    Public ReadOnly Property ActiveMap() As cScriptWindowHost
        Get
            Return New cScriptWindowHost
        End Get
    End Property

    ''' <summary>
    ''' The main window as the script's windows reach it: their messages and keys go where this
    ''' program's own tool windows send theirs, and Window is the coordinate system of the map that
    ''' SetMapLocation and ShowMapLocation place points on.
    ''' </summary>
    Public Class cScriptWindowHost
        Public Sub WndProc(ByVal SenderForm As Form, ByRef m As Message)
            ' The message is passed ByRef, so any change frmMain makes to it, such as its result,
            ' reaches the script's window.
            goPublic.frmMain.ProcessWindowMessage(SenderForm, m)
        End Sub

        Public Sub ProcessCmdKey(ByVal SenderForm As Form, ByRef msg As Message, ByVal KeyData As Keys)
            ' Keys go to frmMain's keyboard handler with the sender form, so the script's windows
            ' get the main window's shortcuts.
            goPublic.frmMain.ProcessKeyborad(SenderForm, msg, KeyData)
        End Sub

        ''' <summary>The program hands the script's windows no map provider, so there is none to let go.</summary>
        Public Sub Release(ByVal MapProvider As Object)
        End Sub

        Public ReadOnly Property Window() As Integer
            Get
                ' Read from MapScreen at each access, so it follows the map's current coordinate
                ' system.
                Return goPublic.MapScreen.CrdSysId
            End Get
        End Property
    End Class

    ''' <summary>A plug-in window that opens becomes the active window, as the program's own do.</summary>
    Public Sub ActivatePluginWindow(ByVal f As Form)
        ' Tells frmMain the plug-in form is now the active one, as its own tool windows do when
        ' they open.
        frmMain.ActiveFormChanged(f)
    End Sub

    Public Sub RefreshMap(ByVal bDrawMaps As Boolean, ByVal bDrawLayers1 As Boolean, ByVal bDrawLayers2 As Boolean, ByVal bDrawPlugins As Boolean, ByVal bShowGUI As Boolean)
        ' The five flags go to RedrawScreen unchanged and choose which layers are drawn and
        ' whether the interface is shown.
        RedrawScreen(bDrawMaps, bDrawLayers1, bDrawLayers2, bDrawPlugins, bShowGUI)
    End Sub

    Public Sub SetMapLocation(ByVal CrdSysId As Integer, ByVal X As Double, ByVal Y As Double, ByVal DrawSelectionCross As Boolean)
        ' Centres the map on the point, given in CrdSysId's coordinates, and draws the selection
        ' cross only when asked to.
        CenterMap(CrdSysId, X, Y, DrawSelectionCross)
    End Sub

    Public Sub ShowMapLocation(ByVal CrdSysId As Integer, ByVal X As Double, ByVal Y As Double)
        ' Draws the cross at the point without moving the map.
        DrawCross(CrdSysId, X, Y)
    End Sub

#End Region

#Region "Script host: packed and encrypted data"

    ''' <summary>
    ''' Created on first use by ScriptData below and kept for the life of this object.
    ''' </summary>
    Private mScriptData As cScriptData = Nothing

    ''' <summary>The one object that packs and encrypts the script's data, under each of its names.</summary>
    Private ReadOnly Property ScriptData() As cScriptData
        Get
            ' Lazy creation: the first access under any name builds the object, and later ones
            ' reuse it, so LastError set under Crypto is also seen under Licensing.
            If mScriptData Is Nothing Then mScriptData = New cScriptData(Me)
            Return mScriptData
        End Get
    End Property

    Public ReadOnly Property Compression() As cScriptData
        Get
            Return ScriptData
        End Get
    End Property

    Public ReadOnly Property Files() As cScriptData
        Get
            Return ScriptData
        End Get
    End Property

    Public ReadOnly Property Crypto() As cScriptData
        Get
            Return ScriptData
        End Get
    End Property

    Public ReadOnly Property Decompress() As cScriptData
        Get
            Return ScriptData
        End Get
    End Property

    Public ReadOnly Property TempStream() As cScriptData
        Get
            Return ScriptData
        End Get
    End Property

    Public ReadOnly Property DataControl() As cScriptData
        Get
            Return ScriptData
        End Get
    End Property

    Public ReadOnly Property DataReader() As cScriptData
        Get
            Return ScriptData
        End Get
    End Property

    Public ReadOnly Property Licensing() As cScriptData
        Get
            Return ScriptData
        End Get
    End Property

    Public ReadOnly Property Activation() As cScriptData
        Get
            Return ScriptData
        End Get
    End Property

    ''' <summary>
    ''' The script's data packed with Zip (cZip) and encrypted with Security (cSecurity) under a key,
    ''' in this program's layout: a file or block is the zip of the encrypted data (as cQuoMap's map
    ''' files), and the script's own .properties and .signature files are the encryption of the zip.
    ''' Each call returns False on failure and leaves the reason in LastError.
    ''' </summary>
    Public Class cScriptData

        Private ReadOnly mOwner As cPublic
        ''' <summary>
        ''' Public and writable; each call below sets it through Done, so it holds only the outcome
        ''' of the most recent call made under any name.
        ''' </summary>
        Public LastError As Exception = Nothing

        Public Sub New(ByVal Owner As cPublic)
            mOwner = Owner
        End Sub

        Public ReadOnly Property ErrorMessage() As String
            Get
                ' "" when the last call worked, else the exception's message.
                If LastError Is Nothing Then Return ""
                Return LastError.Message
            End Get
        End Property

        ''' <summary>The failure of the last licence file read (Nothing after a good one).</summary>
        Public ReadOnly Property LastActivation() As Exception
            Get
                Return LastError
            End Get
        End Property

        Public ReadOnly Property ActivationResult() As cScriptData
            Get
                ' Returns this same object, so ActivationResult.ErrorMessage reads the same error
                ' as ErrorMessage.
                Return Me
            End Get
        End Property

        Public ReadOnly Property ActivationErrMessage() As String
            Get
                Return ErrorMessage
            End Get
        End Property

        Private Function Done(ByVal Success As Boolean, ByVal Failure As Exception) As Boolean
            ' On success the old error is cleared, so a failure from an earlier call never
            ' lingers; on failure the given exception is kept even when it is Nothing.
            LastError = If(Success, Nothing, Failure)
            Return Success
        End Function

        Public Function Compress(ByVal Source As MemoryStream, ByVal Key As String, ByRef Target As MemoryStream) As Boolean
            Dim Data As Byte() = Nothing
            ' Zip packs the whole Source under Key into a byte array; on failure Zip's own
            ' LastError is kept and Target is left untouched.
            If Not mOwner.Zip.CompressFromStreamToByteArray(Source, Key, Data) Then Return Done(False, mOwner.Zip.LastError)
            ' The bytes are written at Target's current position, so Target must be a writable
            ' stream that the caller supplies.
            Target.Write(Data, 0, Data.Length)
            ' Rewound so the caller can read the packed data from the start without seeking.
            Target.Seek(0, SeekOrigin.Begin)
            Return Done(True, Nothing)
        End Function

        Public Function Decompress(ByVal Source As MemoryStream, ByVal Key As String, ByRef Target As MemoryStream) As Boolean
            ' ToArray copies the stream's whole contents whatever its Position, so a Source that
            ' was just written need not be rewound first.
            Return Done(mOwner.Zip.UncompressFromByteArrayToStream(Source.ToArray, Key, Target), mOwner.Zip.LastError)
        End Function

        Public Function DecompressGzip(ByVal Data As Byte(), ByVal Key As String, ByRef Target As MemoryStream) As Boolean
            ' Same unpacking as Write, for a byte array, but without the Nothing check.
            Return Done(mOwner.Zip.UncompressFromByteArrayToStream(Data, Key, Target), mOwner.Zip.LastError)
        End Function

        ''' <summary>DataControl.Write: the block as it came (from the server) unpacked into Target.</summary>
        Public Function Write(ByVal Data As Byte(), ByVal Key As String, ByRef Target As MemoryStream) As Boolean
            ' A Nothing block is turned away before Zip sees it, leaving an ArgumentNullException
            ' in LastError.
            If Data Is Nothing Then Return Done(False, New ArgumentNullException("Data"))
            Return Done(mOwner.Zip.UncompressFromByteArrayToStream(Data, Key, Target), mOwner.Zip.LastError)
        End Function

        Public Function ReadLicenseFile(ByVal Path As String, ByVal Key As String, ByRef Target As MemoryStream) As Boolean
            ' Unpacks the licence file at Path straight into Target; Zip reads the file itself.
            Return Done(mOwner.Zip.UncompressFromFileToStream(Path, Key, Target), mOwner.Zip.LastError)
        End Function

        ''' <summary>DataReader.Read: the unpacked block decrypted into Target.</summary>
        Public Function Read(ByVal Source As MemoryStream, ByVal Key As String, ByRef Target As MemoryStream) As Boolean
            ' Read, ReadDataFromTempStream and ReadTraceEnv all decrypt Source under Key into
            ' Target with Security, keeping Security's LastError on failure.
            Return Done(mOwner.Security.DecryptStreamFromMemory(Source, Key, Target), mOwner.Security.LastError)
        End Function

        Public Function ReadDataFromTempStream(ByVal Source As MemoryStream, ByVal Key As String, ByRef Target As MemoryStream) As Boolean
            Return Done(mOwner.Security.DecryptStreamFromMemory(Source, Key, Target), mOwner.Security.LastError)
        End Function

        Public Function ReadTraceEnv(ByVal Source As MemoryStream, ByVal Key As String, ByRef Target As MemoryStream) As Boolean
            Return Done(mOwner.Security.DecryptStreamFromMemory(Source, Key, Target), mOwner.Security.LastError)
        End Function

        Public Function Decrypt(ByVal Path As String, ByVal Key As String, ByRef Target As MemoryStream) As Boolean
            ' Decrypts a file on disk; Zip takes no part here.
            Return Done(mOwner.Security.DecryptStreamFromFile(Path, Key, Target), mOwner.Security.LastError)
        End Function

        Public Function decomp(ByVal Path As String, ByVal Key As String, ByRef Target As MemoryStream) As Boolean
            ' decomp calls Decrypt with the same arguments, so it decrypts only and unpacks
            ' nothing.
            Return Decrypt(Path, Key, Target)
        End Function

        Public Function Encrypt(ByVal Source As MemoryStream, ByVal Key As String, ByRef Data As Byte()) As Boolean
            ' Security encrypts into a fresh stream; its bytes are copied out only on success, so
            ' Data keeps its old value on failure.
            Dim ms As New MemoryStream
            If Not mOwner.Security.EncryptStreamToMemory(Source, Key, ms) Then Return Done(False, mOwner.Security.LastError)
            Data = ms.ToArray
            Return Done(True, Nothing)
        End Function

        Public Function SaveToFile(ByVal Source As MemoryStream, ByVal Path As String, ByVal Key As String) As Boolean
            ' The caller passes Path before Key, but Security takes Key before Path, hence the
            ' swapped order in this call.
            Return Done(mOwner.Security.EncryptStreamToFile(Source, Key, Path), mOwner.Security.LastError)
        End Function

    End Class

#End Region

End Class

' Members the script reads on the settings (Settings, _Settings) under other names.
Partial Public Class cSettings

    ''' <summary>The folder of the settings file (APPSETTINGSFILE).</summary>
    Public ReadOnly Property InifoldeR() As String
        Get
            ' Both names of the settings folder resolve through goPublic, so they follow the same
            ' folders as cPublic's folder properties.
            Return goPublic.ApplicationDataFolder()
        End Get
    End Property

    Public ReadOnly Property InstallFolder() As String
        Get
            ' The program folder, which is also where ScriptsPath points.
            Return goPublic.ApplicationFolder()
        End Get
    End Property

    ''' <summary>Which help ShowHelp opens ("Local", "Online", "Default"); help.chm when empty.</summary>
    Public ShowContextSensitiveInfo As String = ""

    Public Property ShowingWelcomeScreen() As Boolean
        Get
            ' ShowingWelcomeScreen reads and writes ShowWelcomeScreenAtStartup directly; neither
            ' name keeps a value of its own.
            Return ShowWelcomeScreenAtStartup
        End Get
        Set(ByVal value As Boolean)
            ShowWelcomeScreenAtStartup = value
        End Set
    End Property

    ''' <summary>The tile shop of this edition: its data lies on the shop's server under the edition's id.</summary>
    Public ReadOnly Property TileShop() As cTileShop
        Get
            ' The shop id is LongProjectValue's scriptid, which is "" while no script is loaded,
            ' so the shop then has an empty Id.
            Return New cTileShop(goPublic.LongProjectValue.scriptid)
        End Get
    End Property

    Public Class cTileShop
        Public ReadOnly Id As String
        Public Sub New(ByVal ShopId As String)
            Id = ShopId
        End Sub
    End Class

    Public Property SHOW_SPECIAL_OFFERS() As Boolean
        Get
            ' The script's name for ShowSpecialOffersScreenOnExit; setting it changes that setting
            ' itself.
            Return ShowSpecialOffersScreenOnExit
        End Get
        Set(ByVal value As Boolean)
            ShowSpecialOffersScreenOnExit = value
        End Set
    End Property

End Class

' The script decrypts its licence data with Security (cSecurity) under this name.
Partial Public Class cSecurity

    Public Function DecryptLicense(ByVal Source As System.IO.MemoryStream, ByVal Key As String, ByRef Target As System.IO.MemoryStream) As Boolean
        ' Same decryption as DecryptStreamFromMemory with the same arguments; on failure the
        ' reason is read back through ErrorMessage below.
        Return DecryptStreamFromMemory(Source, Key, Target)
    End Function

    Public ReadOnly Property ActivationResult() As cSecurity
        Get
            ' Returns this object, so ActivationResult.ErrorMessage is GetLastError of the same
            ' Security object.
            Return Me
        End Get
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ' Reads GetLastError at each access, so it reports the most recent failure of this
            ' Security object.
            Return GetLastError()
        End Get
    End Property

End Class
