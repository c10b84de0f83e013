' Loads a binary project file into the shared Groups collection, and decides whether and where the
' current project gets saved. OpenProject reads a fixed-order header, checks the signature prefix
' against Script.QuoPrefix and the file version against the running version, then decompresses a
' length-prefixed blob and rebuilds each group through cGroup.Open. ProjectSaved, ProjectDefault
' and ProjectFile are shared state: OpenProject sets them, CheckSave reads them to decide whether
' to prompt, and PrepareSave reads them to decide between saving in place and showing a dialog.
' Answering Yes in CheckSave runs PrepareSave(1).
Imports System.IO

Partial Public Class cPublic

    ''' <summary>
    ''' Returns True only when every read, check and group load succeeds; with AddToExisting the
    ''' file's groups are appended instead of replacing the current ones.
    ''' </summary>
    Public Function OpenProject(OpenFile As String, boolClearHistory As Boolean, Optional AddToExisting As Boolean = False) As Boolean
        frmMain.Cursor = Cursors.WaitCursor
        SetInfoText(GetLanguageValue(315, "", "", "", "", "", "", ""), False)

        MapObjectTools.DeactiveActiveMapObject(False, False)

        Dim bValue As Boolean = True
        Dim f As New FileStream(OpenFile, FileMode.Open, FileAccess.Read, FileShare.Read)
        Dim rdr As New BinaryReader(f)
        Dim sSignature As String = ""
        Dim sVersion As String = ""
        Dim bIsCopyRight As Boolean = False
        Dim iCountGroup As Integer = 0
        Dim sProjectName As String = ""
        Dim sAuthor As String = ""
        Dim sCompany As String = ""
        Dim sDescription As String = ""
        Dim dtCreatedOn As Long = 0
        Dim imgPreviewImage As Image = Nothing
        Dim blob1 As Byte()

        ' The fields must be read in exactly this order, because each read advances the stream; a
        ' truncated or foreign file throws here and jumps to the cleanup at Ready1.
        Try
            sSignature = rdr.ReadString
            sVersion = rdr.ReadString
            bIsCopyRight = rdr.ReadBoolean
            iCountGroup = rdr.ReadInt32
            sProjectName = rdr.ReadString
            sAuthor = rdr.ReadString
            sCompany = rdr.ReadString
            sDescription = rdr.ReadString
            dtCreatedOn = rdr.ReadInt64
            ' The preview image blob is read through the ReadBytes helper so the stream moves past
            ' it to the compressed header that follows.
            ReadBytes(rdr, blob1)
            imgPreviewImage = ByteArrayToImage(blob1)
        Catch ex As Exception
            LogError(Script.GroupControl, Script.LocationArgument, "", "", "", ex.Message, "", True)
            bValue = False
            GoTo Ready1
        End Try

        Dim QuoId As String = ""
        Dim QuoText As String = ""
        Try
            ' Substring(0, 3) throws when either string is shorter than three characters, which is
            ' caught as a failed open; ToUpper on both sides makes the prefix match
            ' case-insensitive.
            QuoId = sSignature.Substring(0, 3).ToUpper
            QuoText = Script.QuoPrefix.Substring(0, 3).ToUpper
        Catch ex As Exception
            LogError(Script.GroupControl, Script.LocationArgument, "", "", "", ex.Message, "", True)
            bValue = False
            GoTo Ready1
        End Try

        If QuoId = "" Then
            LogError(Script.GroupControl, Script.LocationArgument, "", "", "", "", "", True)
            bValue = False
        Else
            If QuoId <> QuoText Then
                LogError(Script.GroupControl, Script.LocationArgument, "", "", "", "", "", True)
                bValue = False
            Else


                ' Versions are compared as integers with the dots removed, e.g. file "2.1.0" gives
                ' 210 and program "2.0.5" gives 205, so 210 > 205 rejects the file as too new; hx
                ' is also passed to cGroup.Open so groups can be read by the file's version.
                Dim hx As Integer = CInt(Val(sVersion.Replace(".", "")))
                Dim hk As Integer = CInt(Val(Script.Version.Replace(".", "")))
                If hx > hk Then

                    MessageBox.Show(GetLanguageValue(1170, Script.ProductName, "", "", "", "", "", ""), Script.GroupControl + GetLanguageValue(1171, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    LogError(Script.GroupControl, Script.LocationArgument, "", "", "", "", "", False)
                    bValue = False
                Else

                    Dim iHeaderBlobSize As Integer = -1
                    Dim blobHeader As Byte() = Nothing

                    Try
                        ' The compressed header is length-prefixed; a negative length makes
                        ' ReadBytes throw, while a short file simply returns fewer bytes, and
                        ' decompression then fails.
                        iHeaderBlobSize = rdr.ReadInt32
                        blobHeader = rdr.ReadBytes(iHeaderBlobSize)
                    Catch ex As Exception
                        LogError(Script.GroupControl, Script.LocationArgument, "", "", "", ex.Message, "", True)
                        bValue = False
                        GoTo Ready1
                    End Try

                    ' The progress maximum comes from the outer header count, while the loop below
                    ' counts with the value stored inside the decompressed data.
                    SetProgressBar(0, iCountGroup, 0, False)

                    Dim g As MemoryStream = New MemoryStream
                    ' The whole group data is decompressed into memory first; on failure the
                    ' message from Zip.LastError is logged and nothing in Groups has been touched
                    ' yet.
                    If Not Zip.UncompressFromByteArrayToStream(blobHeader, "", g) Then
                        LogError(Script.GroupControl, Script.LocationArgument, "", "", "", Zip.LastError.Message, "", True)
                        bValue = False
                    Else

                        If Not AddToExisting Then

                            ' Clearing happens only after decompression succeeded, so a corrupt
                            ' blob keeps the current project; an error while reading groups below
                            ' still leaves the list partly filled.
                            Groups.Clear()


                        End If


                        Dim brHeader As BinaryReader = New BinaryReader(g)
                        Dim iCountHeader As Integer = 0

                        Try

                            iCountHeader = brHeader.ReadInt32

                            For i = 0 To iCountHeader - 1

                                Dim cGroup As cGroup = New cGroup
                                Call cGroup.Open(brHeader, True, bIsCopyRight, hx)
                                If bIsCopyRight Then cGroup.Copyright = 1
                                Groups.Add(cGroup)

                                Progress.Value = Progress.Value + 1

                            Next

                        Catch ex As Exception
                            LogError(Script.GroupControl, Script.LocationArgument, "", "", "", ex.Message, "", True)
                            bValue = False
                            GoTo Ready1
                        End Try


                        frmMain.fExplorer.PopulateProject("", True)

                        RedrawScreen(False, True, True, False, True)

                        If Not AddToExisting Then

                            If bIsCopyRight = False Then

                                ProjectSaved = True
                                ProjectDefault = False
                                ProjectFile = OpenFile

                                frmMain.Text = Script.GroupControl + "" + Path.GetFileName(OpenFile) + ""

                            Else

                                ProjectSaved = True
                                ProjectDefault = False
                                ProjectFile = ""

                                frmMain.Text = Script.GroupControl + "" + "" + Path.GetFileName(OpenFile) + ""

                            End If

                            ClearProfile()

                        Else

                            If bIsCopyRight = False Then

                                ProjectSaved = False
                                ProjectDefault = False

                            Else

                                ProjectDefault = False

                            End If

                        End If

                    End If

                End If
            End If
        End If

' Every path, including each GoTo on error, ends here so the reader and file stream are always
' closed.
Ready1:

        rdr.Close()
        f.Close()
        f.Dispose()

        ' History is cleared on request even when the open failed.
        If boolClearHistory Then Call Edit.ClearHistory()

        ' Only a successful load is added to recent files, remembered for startup and backed up.
        If bValue Then


            AddToRecentFilesList(OpenFile)

            Settings.LastProjectAtStartup = OpenFile

            CreateProjectBackupFile(OpenFile)


        End If


        ' Resets status text, progress bar and cursor whatever the outcome.
        SetInfoText("", True)
        SetProgressBar(0, 0, 0, True)
        frmMain.Cursor = Cursors.Default

        Return bValue


    End Function

    ''' <summary>
    ''' Returns False only when the user cancels, meaning the caller must abort; a default project,
    ''' an empty project or an already saved one passes with no prompt.
    ''' </summary>
    Public Function CheckSave() As Boolean

        If ProjectDefault Then

            Return True

        Else

            If GetGroupsCount() > 0 And ProjectSaved = False Then

                Select Case MessageBox.Show(GetLanguageValue(313, "", "", "", "", "", "", ""), Script.GroupControl + GetLanguageValue(310, "", "", "", "", "", "", ""), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

                    Case DialogResult.Yes

                        ' Returns True after the save attempt even if the user then cancels the
                        ' save dialog.
                        PrepareSave(1)

                        Return True

                    Case DialogResult.No

                        Return True


                    Case DialogResult.Cancel

                        Return False

                End Select

                Exit Function

            End If

            Return True

        End If

    End Function

    Public Sub PrepareSave(SaveType As Integer)

        If GetGroupsCount() < 1 Then
            System.Windows.Forms.MessageBox.Show(GetLanguageValue(309, "", "", "", "", "", "", ""), Script.GroupControl + GetLanguageValue(310, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        Dim boolCopyright As Boolean = False
        Dim boolCopyrightPath As Boolean = False
        Dim sTitle As String = ""
        Dim sFilter As String = GetLanguageValue(257, Script.ProductName, "", "", "", "", "", "")


        Select Case SaveType

            ' An already saved project is left alone, and one with a known file is written in
            ' place without a dialog.
            Case 1
                ' project save

                If ProjectSaved Then Exit Sub


                If ProjectFile <> "" Then
                    SaveProject(ProjectFile, False, False)

                    Exit Sub

                End If
                boolCopyright = False
                boolCopyrightPath = False
                sTitle = GetLanguageValue(10, "", "", "", "", "", ",", "")


            Case 2
                'copyright project
                boolCopyright = False
                boolCopyrightPath = False
                sTitle = GetLanguageValue(10, "", "", "", "", "", ",", "")


            Case 3
                ' export project

                If SelectionProject.Count < 1 Then
                    System.Windows.Forms.MessageBox.Show(GetLanguageValue(311, "", "", "", "", "", "", ""), Script.GroupControl + GetLanguageValue(310, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If

                ' Export works only when the first selected item is a cGroup.
                If SelectionProject.Item(0).GetType.Name <> "cGroup" Then
                    System.Windows.Forms.MessageBox.Show(GetLanguageValue(311, "", "", "", "", "", "", ""), Script.GroupControl + GetLanguageValue(310, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If

                boolCopyright = True
                boolCopyrightPath = False
                sTitle = GetLanguageValue(11, "", "", "", "", "", ",", "")


            Case 4
                'copyright project c2
                boolCopyright = False
                boolCopyrightPath = True
                sTitle = GetLanguageValue(15, "", "", "", "", "", ",", "")
                sFilter = GetLanguageValue(16, Script.ProductName, "", "", "", "", "", "")

        End Select

        Dim sfd As New SaveFileDialog

        sfd.Title = sTitle
        sfd.Filter = sFilter
        sfd.OverwritePrompt = True
        ' RestoreDirectory is turned on when the remembered folder no longer exists.
        sfd.InitialDirectory = Settings.LastFolderQuoProject
        sfd.RestoreDirectory = Not (Directory.Exists(Settings.LastFolderQuoProject))
        sfd.ShowHelp = False
        If sfd.ShowDialog(GetMainForm) = DialogResult.OK Then

            ' The chosen folder is stored before saving so the next dialog opens there.
            Settings.LastFolderQuoProject = Path.GetDirectoryName(sfd.FileName)
            RefreshWindows()
            SaveProject(sfd.FileName, boolCopyright, boolCopyrightPath)

        End If
        sfd.Dispose()

        RefreshWindows()

    End Sub

End Class
