' Startup and environment helpers for the partial cPublic class. They detect a recent restart from
' a marker file's age, offer a file found on an optical drive, decide whether administrator mode
' locks the application, report machine, user and engine version, load the Script object and load
' the language XML. LoadScript must run before any method that passes CallByName(Script, ...)
' results to LogError, because those read properties of Script late-bound; InitializeLanguage must
' run before GetLanguageValue, because it sets XLangNav. Most methods log failures through
' LogError and return a neutral value ("" or False) instead of throwing.
Imports Zennoza.PixTwix.Engine
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.VisualBasic.Logging
Imports System.Reflection
Imports System.IO
Imports System.Runtime.InteropServices
Imports VeldaRix


Partial Public Class cPublic

    ''' <summary>
    ''' Returns True only when a marker file in the application data folder exists and was last
    ''' written between 0 and 120 seconds ago; the marker is removed once checked.
    ''' </summary>
    Public Function CheckApplicationRestarted() As Boolean

        ' Starts as "" so the catch below can log it even when building the path fails.
        Dim AppPath As String = ""
        Try
            AppPath = ApplicationDataFolder() & StringEncryptDecrypt.Cipher.Decrypt(-91827021 Xor -91838741)
        Catch ex As Exception
            LogError(CallByName(Script, StringEncryptDecrypt.Cipher.Decrypt(-2132169803 Xor -2132170469), CallType.Get), CallByName(Script, StringEncryptDecrypt.Cipher.Decrypt(136078176 << 1 Xor 272156428), CallType.Get), StringEncryptDecrypt.Cipher.Decrypt(-265571513 Xor -265560799), StringEncryptDecrypt.Cipher.Decrypt(862776760 Xor 862756634), StringEncryptDecrypt.Cipher.Decrypt(-1897365552 >> 1 Xor -948683538), ex.Message, AppPath, False)
            Return False
        End Try

        ' No marker means no restart, and nothing is deleted.
        If File.Exists(AppPath) = False Then Return False
        Dim Restarted As Boolean = False

        Try
            Dim FI As New FileInfo(AppPath)
            ' DateDiff counts whole seconds from the last write to now; for example, a marker
            ' written 90 seconds ago gives 90 and so True, while 300 gives False. A negative
            ' value, from a write time later than the clock, also gives False.
            Dim Seconds As Double = DateDiff(DateInterval.Second, FI.LastWriteTime, DateTime.Now)
            Select Case Seconds
                Case Is < 0
                    Restarted = False
                Case 0 To 120
                    Restarted = True
                Case Else
                    Restarted = False
            End Select

            ' The marker is deleted after it is classified, whatever the result, so a stale marker
            ' cannot make a later start look like a restart; a failed delete is ignored.
            Try
                File.Delete(AppPath)
            Catch ex As Exception
            End Try

        Catch ex As Exception
            LogError(CallByName(Script, StringEncryptDecrypt.Cipher.Decrypt(-665764126 - -1059512663 Xor 393749143), CallType.Get), CallByName(Script, StringEncryptDecrypt.Cipher.Decrypt(-1296378485 Xor -1296378809), CallType.Get), StringEncryptDecrypt.Cipher.Decrypt(-665764126 - -1059512663 Xor 393760351), StringEncryptDecrypt.Cipher.Decrypt(-1050126046 >> 6 Xor -16395322), StringEncryptDecrypt.Cipher.Decrypt(366204620 << 1 Xor 732411490), ex.Message, "", False)
            ' If reading the file information fails, the marker is not deleted and the method
            ' reports no restart.
            Restarted = False
        End Try

        Return Restarted
    End Function

    ''' <summary>
    ''' Walks the logical drives and searches each CD-ROM drive recursively for files matching a
    ''' pattern. The first path containing a given substring triggers a Yes/No prompt: Yes returns
    ''' that path, and No returns "" at once without checking the remaining files or drives. If
    ''' nothing matches, the result is "".
    ''' </summary>
    Public Function CheckForQuoDVD() As String

        Dim DriveList() As String = Nothing

        Try
            DriveList = Directory.GetLogicalDrives()
        Catch ex As Exception
            LogError(CallByName(Script, StringEncryptDecrypt.Cipher.Decrypt(-1925899097 Xor 2122794588 Xor -206415787), CallType.Get), CallByName(Script, StringEncryptDecrypt.Cipher.Decrypt(-2082709165 Xor 1163565243 Xor -964233180), CallType.Get), StringEncryptDecrypt.Cipher.Decrypt(-1897365552 >> 1 Xor -948678258), StringEncryptDecrypt.Cipher.Decrypt(1522908760 Xor 1522912406), StringEncryptDecrypt.Cipher.Decrypt(-1914604905 << 1 Xor 465757736), ex.Message, "", False)
            Return ""
        End Try

        For Each strdrive As String In DriveList

            Dim drivebuffer As DriveInfo = Nothing

            Try
                ' If DriveInfo cannot be built for this drive, the failure is logged with the
                ' drive name, drivebuffer stays Nothing and the drive is skipped.
                drivebuffer = New DriveInfo(strdrive)
            Catch ex As Exception
                LogError(CallByName(Script, StringEncryptDecrypt.Cipher.Decrypt(-1891951026 >> 2 Xor -472988355), CallType.Get), CallByName(Script, StringEncryptDecrypt.Cipher.Decrypt(1427584748 Xor 1427584800), CallType.Get), StringEncryptDecrypt.Cipher.Decrypt(-91827021 Xor -91833643), StringEncryptDecrypt.Cipher.Decrypt(-889216573 Xor -889203955), StringEncryptDecrypt.Cipher.Decrypt(319923602 << 3 Xor -1735575702), ex.Message, strdrive, False)
            End Try

            If drivebuffer Is Nothing = False Then
                If drivebuffer.DriveType = DriveType.CDRom Then
                    Dim Files() As String = Nothing
                    Try
                        Files = Directory.GetFiles(strdrive, StringEncryptDecrypt.Cipher.Decrypt(374762524 >> 5 Xor 11714958), SearchOption.AllDirectories)
                    Catch ex As Exception

                        ' Exceptions whose message contains either of two substrings are passed
                        ' over silently; all others are logged with the drive name. In every case
                        ' Files stays Nothing and the drive is skipped.
                        If ex.Message.IndexOf(StringEncryptDecrypt.Cipher.Decrypt(663366492 Xor 663378336)) > -1 Then
                        ElseIf ex.Message.IndexOf(StringEncryptDecrypt.Cipher.Decrypt(-738606147 >> 4 Xor -46141685)) > -1 Then
                        Else
                            LogError(CallByName(Script, StringEncryptDecrypt.Cipher.Decrypt(-(914698992) Xor -914698306), CallType.Get), CallByName(Script, StringEncryptDecrypt.Cipher.Decrypt(2046449370 Xor 2046449430), CallType.Get), StringEncryptDecrypt.Cipher.Decrypt(-2134653761 Xor -2134660391), StringEncryptDecrypt.Cipher.Decrypt(1424417398 Xor 1424396472), StringEncryptDecrypt.Cipher.Decrypt((Not 1281092076) Xor -1281095151), ex.Message, strdrive, False)
                        End If

                    End Try


                    If Files Is Nothing = False Then
                        ' Inside this loop, File is the string loop variable and hides
                        ' System.IO.File, so File.IndexOf is a string search on the found path.
                        For Each File As String In Files
                            If File.IndexOf(StringEncryptDecrypt.Cipher.Decrypt(185616065 Xor 185611691)) > -1 Then
                                ' The prompt text is language entry 1457 with a Script property
                                ' inserted as Text1; the caption is another Script property
                                ' followed by entry 1458.
                                Dim Answer As DialogResult = MessageBox.Show(GetLanguageValue(1457, CallByName(Script, StringEncryptDecrypt.Cipher.Decrypt(1280030914 Xor 1280031340), CallType.Get), "", "", "", "", "", ""), CStr(CallByName(Script, StringEncryptDecrypt.Cipher.Decrypt((Not 2027695494) Xor -2027695913), CallType.Get) + GetLanguageValue(1458, "", "", "", "", "", "", "")), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                                If Answer = DialogResult.Yes Then
                                    Return File
                                Else
                                    Return ""
                                End If
                            End If
                        Next
                    End If

                End If
            End If

        Next

        Return ""
    End Function

    ''' <summary>
    ''' The application is locked only when AdministratorMode is True and the current user is not an
    ''' administrator; otherwise it is never locked.
    ''' </summary>
    Public Function ApplicationLocked() As Boolean

        If AdministratorMode = True Then
            ' IsUserAdministrator returns False when it fails, so an error during the role check
            ' locks the application in administrator mode.
            Return Not IsUserAdministrator()
        End If

        Return False
    End Function

    ''' <summary>
    ''' True only for an authenticated user in the built-in Administrator role; an unauthenticated
    ''' user or any exception gives False.
    ''' </summary>
    Private Function IsUserAdministrator() As Boolean

        Try
            If My.User.IsAuthenticated Then
                If My.User.IsInRole(BuiltInRole.Administrator) Then Return True
            End If
        Catch ex As Exception
            LogError(CallByName(Script, StringEncryptDecrypt.Cipher.Decrypt(-1006058402 Xor -1006057744), CallType.Get), CallByName(Script, StringEncryptDecrypt.Cipher.Decrypt(-1594451299 - 35204285 Xor -1629656020), CallType.Get), StringEncryptDecrypt.Cipher.Decrypt(1466953537 Xor 1466925351), StringEncryptDecrypt.Cipher.Decrypt(-(1480683241) Xor -1480662421), StringEncryptDecrypt.Cipher.Decrypt(-1594451299 - 35204285 Xor -1629655322), ex.Message, "", False)
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Exiting is done only by closing the main form; no other cleanup happens here.
    ''' </summary>
    Public Sub ExitApplication()
        frmMain.Close()
    End Sub

    ''' <summary>
    ''' Returns the machine name, or "" after logging if it cannot be read.
    ''' </summary>
    Public Function GetComputerName() As String
        Try
            Return System.Environment.MachineName
        Catch ex As Exception
            LogError(CallByName(Script, StringEncryptDecrypt.Cipher.Decrypt(1466953537 Xor 1466953199), CallType.Get), CallByName(Script, StringEncryptDecrypt.Cipher.Decrypt(-91827021 Xor -91826817), CallType.Get), StringEncryptDecrypt.Cipher.Decrypt(-310237071 Xor -310229481), StringEncryptDecrypt.Cipher.Decrypt(-254043308 Xor -254023438), StringEncryptDecrypt.Cipher.Decrypt(-745575065 Xor -745574815), ex.Message, "", False)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Returns the current user name, or "" after logging if it cannot be read.
    ''' </summary>
    Public Function GetUserName() As String
        Try
            Return System.Environment.UserName
        Catch ex As Exception
            LogError(CallByName(Script, StringEncryptDecrypt.Cipher.Decrypt(1593484357 Xor 1593485035), CallType.Get), CallByName(Script, StringEncryptDecrypt.Cipher.Decrypt(1021690252 Xor 1021689920), CallType.Get), StringEncryptDecrypt.Cipher.Decrypt(1324017469 - 2146305935 Xor -822300216), StringEncryptDecrypt.Cipher.Decrypt(-1594451299 - 35204285 Xor -1629675992), StringEncryptDecrypt.Cipher.Decrypt(-1925899097 Xor 2122794588 Xor -206415363), ex.Message, "", False)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Reports the version of the assembly that contains this code.
    ''' </summary>
    Public Function GetEngineVersion() As String

        Try
            Dim AssemblyInfo As System.Reflection.AssemblyName = Assembly.GetExecutingAssembly.GetName()
            Return AssemblyInfo.Version.ToString
        Catch ex As Exception
            ' On failure the exception text is returned as if it were the version, so callers
            ' receive a string in both cases.
            Return ex.Message
        End Try

    End Function

    ''' <summary>
    ''' Forces a garbage collection; Source is used only as context in the error log.
    ''' </summary>
    Public Sub ClearMemory(ByVal Source As String)
        Try
            GC.Collect()
        Catch ex As Exception
            LogError(CallByName(Script, StringEncryptDecrypt.Cipher.Decrypt(-324537837 Xor -324538179), CallType.Get), CallByName(Script, StringEncryptDecrypt.Cipher.Decrypt(-1836118568 Xor -1836119020), CallType.Get), StringEncryptDecrypt.Cipher.Decrypt(570404764 - -274184084 Xor 844564822), StringEncryptDecrypt.Cipher.Decrypt(-1173920167 Xor -1173940805), StringEncryptDecrypt.Cipher.Decrypt(-(1480683241) Xor -1480682991), ex.Message, Source, False)
        End Try

    End Sub

    Public Function LoadScript() As Boolean
        Try
            ' The assembly is loaded from a file in the application's startup folder, and an
            ' instance of a named type in it becomes Script.
            Dim ScriptAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(System.Windows.Forms.Application.StartupPath & StringEncryptDecrypt.Cipher.Decrypt(-1162759663 Xor -1162755603))
            Script = ScriptAssembly.CreateInstance(StringEncryptDecrypt.Cipher.Decrypt(-1461876487 << 1 Xor 1371235822))
        Catch ex As Exception
            ' This log call uses literal strings instead of CallByName(Script, ...) because Script
            ' may not exist when loading fails; the final argument is True here, unlike the log
            ' calls that run after startup.
            LogError(StringEncryptDecrypt.Cipher.Decrypt(-953564965 Xor -953550345), StringEncryptDecrypt.Cipher.Decrypt(-1293498699 Xor -1293484135), StringEncryptDecrypt.Cipher.Decrypt(1522908760 Xor 1522913342), StringEncryptDecrypt.Cipher.Decrypt((Not 1281092076) Xor -1281072559), StringEncryptDecrypt.Cipher.Decrypt(-438667283 Xor -438668053), ex.Message, "", True)
            Return False
        End Try

        ' Reads a property of Script late-bound, passing this cPublic instance as its argument,
        ' and converts the returned value to Boolean as the method's result.
        Return CBool(CallByName(Script, StringEncryptDecrypt.Cipher.Decrypt(-52427457 Xor -52399771), CallType.Get, Me))
    End Function


    ''' <summary>
    ''' Makes sure the language XML file exists in the application data folder, then loads it into
    ''' XLangNav; returns True only when loading succeeds.
    ''' </summary>
    Public Function InitializeLanguage() As Boolean

        Try
            Dim XLangFile As String = ApplicationDataFolder() & StringEncryptDecrypt.Cipher.Decrypt(-1671361813 Xor -1005922720 Xor 1483450617)
            If System.IO.File.Exists(XLangFile) Then
                Try
                    Dim FI As New FileInfo(XLangFile)
                    Dim XLStream As Stream = GetEmbeddedResource(StringEncryptDecrypt.Cipher.Decrypt(-1581006004 Xor -1581008932))

                    ' The file is rewritten from the embedded resource only when their lengths
                    ' differ; a file of the same size but different content is kept.
                    If XLStream.Length <> FI.Length Then
                        Dim fs As New FileStream(XLangFile, FileMode.Create, FileAccess.Write, FileShare.Read)
                        ReadWriteStream(XLStream, fs)
                    Else
                        XLStream.Close()
                    End If

                Catch ex As Exception
                    ' A failed refresh is logged but does not stop initialization, so the existing
                    ' file is still loaded below.
                    LogError(StringEncryptDecrypt.Cipher.Decrypt(1823247849 Xor 1823257797), StringEncryptDecrypt.Cipher.Decrypt(1823247849 Xor 1823257797), StringEncryptDecrypt.Cipher.Decrypt(1280030914 Xor 1280038564), StringEncryptDecrypt.Cipher.Decrypt(-265571513 Xor -265566229), StringEncryptDecrypt.Cipher.Decrypt(1280030914 Xor 1280031684), ex.Message, "", False)
                End Try
            Else
                ' When the file is missing, it is created from a named resource before loading.
                CreateApplicationData(XLangFile, StringEncryptDecrypt.Cipher.Decrypt(1467518095 Xor 1467545631))
            End If

            Dim XLangDoc As New System.Xml.XPath.XPathDocument(XLangFile)
            ' XLangNav is set only after the document parses; on failure the outer catch logs,
            ' XLangNav keeps its earlier value and the method returns False.
            XLangNav = XLangDoc.CreateNavigator

            Return True

        Catch ex As Exception
            LogError(StringEncryptDecrypt.Cipher.Decrypt(663366492 Xor 663360112), StringEncryptDecrypt.Cipher.Decrypt(1652973735 Xor 1652971915), StringEncryptDecrypt.Cipher.Decrypt((Not 1705926330) Xor -1705914589), StringEncryptDecrypt.Cipher.Decrypt(1823247849 Xor 1823275333), StringEncryptDecrypt.Cipher.Decrypt(-654695260 Xor -654688418), ex.Message, "", True)
        End Try

        Return False
    End Function


    ''' <summary>
    ''' Looks up a text entry by ID for the current Settings.Language and fills its placeholders.
    ''' The XPath query is built from a fixed prefix, the language, a fixed middle part and the ID.
    ''' </summary>
    Public Function GetLanguageValue(ByVal ID As Integer, Optional ByVal Text1 As String = "", Optional ByVal Text2 As String = "", Optional ByVal Text3 As String = "", Optional ByVal Text4 As String = "", Optional ByVal Text5 As String = "", Optional ByVal FindText As String = "", Optional ByVal ReplaceText As String = "") As String


        Dim Value As String = ""

        Try
            Dim Query As String = StringEncryptDecrypt.Cipher.Decrypt(-273309525 Xor -273296257) & Settings.Language & StringEncryptDecrypt.Cipher.Decrypt(-1665364219 - -513011631 Xor -1152382380) & ID.ToString

            Dim NodeIter As System.Xml.XPath.XPathNodeIterator = XLangNav.Select(Query)

            ' Only the first matching node is used, even when several match.
            If NodeIter.Count > 0 Then
                NodeIter.MoveNext()
                Value = NodeIter.Current.Value

                ' The five placeholders are filled first, so the fixed replacements that follow
                ' also apply to any text supplied in Text1 to Text5.
                Value = Replace(Value, StringEncryptDecrypt.Cipher.Decrypt(-527642676 - 750678424 Xor -1278334242), Text1)
                Value = Replace(Value, StringEncryptDecrypt.Cipher.Decrypt(1770562019 Xor 1770575135), Text2)
                Value = Replace(Value, StringEncryptDecrypt.Cipher.Decrypt(1811597438 Xor 1811594608), Text3)
                Value = Replace(Value, StringEncryptDecrypt.Cipher.Decrypt(366204620 << 1 Xor 732420280), Text4)
                Value = Replace(Value, StringEncryptDecrypt.Cipher.Decrypt(1658968879 Xor 1658957341), Text5)

                Value = Replace(Value, StringEncryptDecrypt.Cipher.Decrypt(682968683 Xor 682972071), StringEncryptDecrypt.Cipher.Decrypt(151706373 << 2 Xor 606829004))
                Value = Replace(Value, StringEncryptDecrypt.Cipher.Decrypt(-654695260 Xor -654683680), StringEncryptDecrypt.Cipher.Decrypt(-84399844 Xor -84408294))
                Value = Replace(Value, StringEncryptDecrypt.Cipher.Decrypt(1466953537 Xor 1466931731), StringEncryptDecrypt.Cipher.Decrypt(-(2080093026) Xor -2080080624))

                Value = Replace(Value, StringEncryptDecrypt.Cipher.Decrypt(742169340 Xor 742190996), StringEncryptDecrypt.Cipher.Decrypt(-1050126046 >> 6 Xor -16412436))
                ' The caller's FindText/ReplaceText pair is applied last, after all built-in
                ' substitutions.
                Value = Replace(Value, FindText, ReplaceText)

            Else
                ' When no entry matches the language and ID, a fixed fallback string is returned
                ' instead of "".
                Value = StringEncryptDecrypt.Cipher.Decrypt(737970249 Xor 737971867)
            End If

            NodeIter = Nothing
        Catch ex As Exception
            LogError(CallByName(Script, StringEncryptDecrypt.Cipher.Decrypt(737970249 Xor 737970919), CallType.Get), CallByName(Script, StringEncryptDecrypt.Cipher.Decrypt(-1162759663 Xor -1162759203), CallType.Get), StringEncryptDecrypt.Cipher.Decrypt(-1484686887 - -1431389186 Xor -53292099), StringEncryptDecrypt.Cipher.Decrypt(1770562019 Xor 1770574951), StringEncryptDecrypt.Cipher.Decrypt(-1086938343 Xor -1086939105), ex.Message, ID.ToString, False)
            ' On any error, the ID is logged and a different fixed fallback string is returned.
            Value = StringEncryptDecrypt.Cipher.Decrypt(-629001093 Xor -629001575)
        End Try


        Return Value
    End Function


End Class
