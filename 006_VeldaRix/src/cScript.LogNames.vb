' The first two arguments of 004's LogError calls read the script's name and build off Script under
' many names (LogError(Script.ClassName, Script.ProcedureName, ...)). Each name below hands back
' Name() or Build(), by the place 004 reads it in.
Partial Public Class cScript

    ''' <summary>
    ''' Each call runs Name() again and nothing in this file keeps the result, so every name below
    ''' returns whatever Name() or Build() gives at that moment.
    ''' </summary>
    Public Function _1() As String
        Return Name()
    End Function

    Public Function _2() As String
        Return Build()
    End Function

    ''' <summary>
    ''' Returns Build(), not Name(), so a caller that reads ActName gets the build text, the same
    ''' value that Version and AppVersion return.
    ''' </summary>
    Public Function ActName() As String
        Return Build()
    End Function

    Public Function ActualSubName() As String
        Return Build()
    End Function

    Public Function AddOn() As String
        Return Name()
    End Function

    Public Function ApplicationName() As String
        Return Name()
    End Function

    Public Function AppName() As String
        Return Name()
    End Function

    Public Function AppVersion() As String
        Return Build()
    End Function

    ''' <summary>
    ''' BeginLog gives Name() and EndLog gives Build(), so they fill the first and second log
    ''' arguments and do not mark where a log starts or stops.
    ''' </summary>
    Public Function BeginLog() As String
        Return Name()
    End Function

    Public Function CannotSaveWaypoints() As String
        Return Build()
    End Function

    ''' <summary>
    ''' No null test is made here; the Build() text comes back every time.
    ''' </summary>
    Public Function ChkNull() As String
        Return Build()
    End Function

    ''' <summary>
    ''' This is the first argument of the LogError(Script.ClassName, Script.ProcedureName, ...)
    ''' form. That pair gives Name() then Build(), the same two values as _1 and _2, so either
    ''' spelling writes the same log entry.
    ''' </summary>
    Public Function ClassName() As String
        Return Name()
    End Function

    Public Function cModuleName() As String
        Return Name()
    End Function

    Public Function CodeLocation() As String
        Return Build()
    End Function

    Public Function CodeName() As String
        Return Name()
    End Function

    Public Function CodeSource() As String
        Return Name()
    End Function

    Public Function Context() As String
        Return Name()
    End Function

    Public Function cProcName() As String
        Return Build()
    End Function

    Public Function CurrentContext() As String
        Return Name()
    End Function

    ''' <summary>
    ''' The line-number names differ. This one, GetLine, GetCodeLine and GetCodeLineNumber give
    ''' Build(), while ExceptionLinenumber gives Name(). None of them works out a number.
    ''' </summary>
    Public Function CurrentErrorLineNumber() As String
        Return Build()
    End Function

    Public Function CurrentFunction() As String
        Return Name()
    End Function

    Public Function CurrentInstruction() As String
        Return Build()
    End Function

    Public Function CurrentMethod() As String
        Return Name()
    End Function

    Public Function CurrentModule() As String
        Return Build()
    End Function

    Public Function CurrentName() As String
        Return Build()
    End Function

    Public Function CurrentProcedureName() As String
        Return Build()
    End Function

    Public Function CurrentSource() As String
        Return Build()
    End Function

    Public Function CurrentSourceFile() As String
        Return Build()
    End Function

    Public Function CurrentSub() As String
        Return Name()
    End Function

    ''' <summary>
    ''' The nine-character names here and below (GMsX1PeWe, hKPtUZzwq, Lh1sPPu0B and the rest) are
    ''' read by their exact spelling like every other name in this file and are split between Name()
    ''' and Build(). Renaming any of them breaks the caller that reads it.
    ''' </summary>
    Public Function D8vZDIzJ4() As String
        Return Name()
    End Function

    Public Function Declaration() As String
        Return Build()
    End Function

    ''' <summary>
    ''' Returns Name(), the same text that GetLocalCopyOfGpx_gpx in the import/export part puts in
    ''' the description of a written GPX file.
    ''' </summary>
    Public Function Description() As String
        Return Name()
    End Function

    Public Function EndLog() As String
        Return Build()
    End Function

    Public Function ErrDscrText() As String
        Return Build()
    End Function

    Public Function ErrorContext() As String
        Return Name()
    End Function

    Public Function ErrorHandler() As String
        Return Name()
    End Function

    Public Function ErrorItemText() As String
        Return Name()
    End Function

    Public Function ErrorModule() As String
        Return Build()
    End Function

    Public Function ErrorSource() As String
        Return Name()
    End Function

    Public Function ErrorWhileReadingXml() As String
        Return Build()
    End Function

    ''' <summary>
    ''' Returns Name(), where the other line-number names return Build(). Switching it would move
    ''' the build text into this caller's first log column.
    ''' </summary>
    Public Function ExceptionLinenumber() As String
        Return Name()
    End Function

    Public Function ExceptionMethod() As String
        Return Build()
    End Function

    Public Function ExCls() As String
        Return Build()
    End Function

    Public Function ExProc() As String
        Return Name()
    End Function

    ''' <summary>
    ''' Returns the build text, not a path. Like LogFilename, it names no file that could be opened.
    ''' </summary>
    Public Function FileName() As String
        Return Build()
    End Function

    Public Function FormName() As String
        Return Name()
    End Function

    Public Function frmRemoteControl_debug() As String
        Return Name()
    End Function

    Public Function FuncName() As String
        Return Build()
    End Function

    Public Function FunctionErrorText() As String
        Return Build()
    End Function

    ''' <summary>
    ''' Gives Build() in the second log position, as ProcedureName, FuncName and SubName do.
    ''' GetFunctionName, by contrast, returns Name().
    ''' </summary>
    Public Function FunctionName() As String
        Return Build()
    End Function

    Public Function GetActualFunction() As String
        Return Build()
    End Function

    Public Function GetActualMethod() As String
        Return Name()
    End Function

    Public Function GetClassName() As String
        Return Name()
    End Function

    Public Function GetCodeLine() As String
        Return Build()
    End Function

    Public Function GetCodeLineNumber() As String
        Return Build()
    End Function

    Public Function GetCurrentClassName() As String
        Return Name()
    End Function

    Public Function GetCurrentMethod() As String
        Return Name()
    End Function

    ''' <summary>
    ''' GetCurrentMethodName gives Build(), while GetCurrentMethod just above gives Name(). The two
    ''' are not interchangeable in a log call.
    ''' </summary>
    Public Function GetCurrentMethodName() As String
        Return Build()
    End Function

    Public Function GetCurrentModule() As String
        Return Build()
    End Function

    Public Function GetFunctionName() As String
        Return Name()
    End Function

    Public Function GetLine() As String
        Return Build()
    End Function

    Public Function GetMe() As String
        Return Name()
    End Function

    Public Function GetModuleAndProcAndLine() As String
        Return Build()
    End Function

    Public Function GetMyClassName() As String
        Return Name()
    End Function

    Public Function GetMyMethodName() As String
        Return Build()
    End Function

    Public Function GetMyName() As String
        Return Build()
    End Function

    Public Function GetSubroutineName() As String
        Return Build()
    End Function

    Public Function GMsX1PeWe() As String
        Return Build()
    End Function

    Public Function GroupControl() As String
        Return Name()
    End Function

    Public Function hKPtUZzwq() As String
        Return Build()
    End Function

    Public Function Id() As String
        Return Build()
    End Function

    Public Function iI2ukmHte() As String
        Return Name()
    End Function

    Public Function LabelQuo() As String
        Return Name()
    End Function

    ''' <summary>
    ''' Returns Build(), not a language code. The script's language code comes from
    ''' DefaultLanguageCode, which hands on DefaultLanguage().
    ''' </summary>
    Public Function language_code() As String
        Return Build()
    End Function

    Public Function Lh1sPPu0B() As String
        Return Build()
    End Function

    Public Function LJ2NMl61P() As String
        Return Name()
    End Function

    Public Function LocationArgument() As String
        Return Build()
    End Function

    ''' <summary>
    ''' No log path is built here. A caller gets the build text, so nothing here points at a real
    ''' file.
    ''' </summary>
    Public Function LogFilename() As String
        Return Build()
    End Function

    Public Function LogScriptAsError() As String
        Return Name()
    End Function

    ''' <summary>The caption of frmMobileExportProgress's closing message.</summary>
    Public Function MessageBoxCaption() As String
        Return Name()
    End Function

    ''' <summary>
    ''' MessageBoxCaption, MessageBoxTitle, MsgBoxTitle and MsgTitleMsg all read Name(), so every
    ''' caption that uses them shows the same text.
    ''' </summary>
    Public Function MessageBoxTitle() As String
        Return Name()
    End Function

    ''' <summary>The second log name of frmMobileExportProgress's LogError calls (Script.Me).</summary>
    Public Function [Me]() As String
        ' The brackets let the keyword serve as a member name. Inside cScript a bare Me still
        ' means the instance, so this member is reached only as [Me]() or through an instance, as
        ' in Script.Me.
        Return Build()
    End Function

    Public Function method() As String
        Return Name()
    End Function

    Public Function ModuleName() As String
        Return Build()
    End Function

    Public Function MSG() As String
        Return Name()
    End Function

    ''' <summary>
    ''' A string from Build(), not a MessageBoxIcon value. The dialogs in the mobile subscription
    ''' part pass their icon separately, as MessageBoxIcon.Error.
    ''' </summary>
    Public Function MsgIconError() As String
        Return Build()
    End Function

    Public Function MsgIconWarning() As String
        Return Build()
    End Function

    ''' <summary>The caption of frmDatabaseSearch's message when its query fails.</summary>
    Public Function MsgBoxTitle() As String
        Return Name()
    End Function

    Public Function MsgTitleMsg() As String
        Return Name()
    End Function

    Public Function MyMethod() As String
        Return Build()
    End Function

    Public Function NaSq3Wirf() As String
        Return Name()
    End Function

    Public Function procedure() As String
        Return Name()
    End Function

    Public Function ProcedureName() As String
        Return Build()
    End Function

    Public Function ProcHead() As String
        Return Build()
    End Function

    Public Function ProductName() As String
        Return Name()
    End Function

    Public Function ProductVersion() As String
        Return Build()
    End Function

    Public Function ProgramName() As String
        Return Name()
    End Function

    Public Function ProgramVersion() As String
        Return Build()
    End Function

    Public Function QuoScriptClass() As String
        Return Name()
    End Function

    ''' <summary>frmExportTextDelimited's log name and message caption (Script.Script.Script).</summary>
    Public Function Script() As String
        ' Returns Name(). Inside cScript an unqualified Script() call binds to this member. The
        ' Script fields that frmAbout and frmActivation receive belong to those forms.
        Return Name()
    End Function

    Public Function ScriptLine() As String
        Return Build()
    End Function

    Public Function ScriptMode() As String
        Return Build()
    End Function

    Public Function ScriptName() As String
        Return Name()
    End Function

    Public Function ScriptProcedureName() As String
        Return Build()
    End Function

    Public Function SctName() As String
        Return Name()
    End Function

    Public Function sError() As String
        Return Build()
    End Function

    Public Function sFcImportFromBrasatorMobileXtDevice() As String
        Return Name()
    End Function

    Public Function sModuleName() As String
        Return Build()
    End Function

    Public Function SP2Ox5jiD() As String
        Return Build()
    End Function

    Public Function sProgramName() As String
        Return Name()
    End Function

    ''' <summary>
    ''' Gives Build() text rather than a flag, so nothing here tells who started anything.
    ''' </summary>
    Public Function StartedByUser() As String
        Return Build()
    End Function

    Public Function strQuo() As String
        Return Name()
    End Function

    Public Function strWhere() As String
        Return Build()
    End Function

    Public Function SubName() As String
        Return Build()
    End Function

    Public Function ThisFunction() As String
        Return Build()
    End Function

    Public Function ThisModule() As String
        Return Name()
    End Function

    Public Function Title() As String
        Return Name()
    End Function

    ''' <summary>The first part of the title of 004's HTML summary (profile, summary window).</summary>
    Public Function ShortPath() As String
        ' No path is shortened. Name() is returned whole, so the summary title starts with the
        ' same text as the message captions.
        Return Name()
    End Function

    ''' <summary>
    ''' Inside cScript an unqualified TypeName now binds to this member rather than the
    ''' Microsoft.VisualBasic TypeName function. Getting a type's name there needs the qualified
    ''' Information.TypeName.
    ''' </summary>
    Public Function TypeName() As String
        Return Name()
    End Function

    Public Function UnableToSaveWaypoints() As String
        Return Name()
    End Function

    ''' <summary>
    ''' Version, ProgramVersion, ProductVersion and AppVersion all return Build(), as GetBuildNr
    ''' does in the joins part, so they always agree.
    ''' </summary>
    Public Function Version() As String
        Return Build()
    End Function

    Public Function VSP7I0ov3() As String
        Return Build()
    End Function

    Public Function WRv3IkJCy() As String
        Return Name()
    End Function

    Public Function xtQuoConnect() As String
        Return Name()
    End Function

    Public Function Y5X47eyBc() As String
        Return Name()
    End Function


    ''' <summary>The decimal separator of the user's number format (004: coordinate entry).</summary>
    Public Function DecimalSeparator() As String
        ' Read from the current thread's culture on every call, so it follows a later culture
        ' change. Under de-DE it is "," and under en-US it is ".".
        Return Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
    End Function


End Class
