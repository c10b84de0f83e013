Imports System.IO

Partial Public Class cPublic



    ' ##### MAIN FUNCTIONS #####

    ' ##### SETTINGS #####


#Region "PROJECT"


    ''' <summary>
    ''' Saves the current project
    ''' </summary>
    Public Function SaveProject(ByVal SaveFile As String, _
                                ByVal SelectionOnly As Boolean, _
                                ByVal AsProtected As Boolean) As Boolean

        'Set cursor
        frmMain.Cursor = Cursors.WaitCursor

        'Show info text
        SetInfoText(GetLanguageValue(316, "", "", "", "", "", "", ""), False)

        'Result
        Dim Result As Boolean = False

        'Objects count
        Dim ObjectsCount As Integer = 0

        'Groups count
        Dim GroupsCount As Integer = 0

        'Groups
        Dim NewGroups As ArrayList

        ' A selection save takes its groups from SelectionProject, so whatever sits in that list
        ' is what gets written, whether or not it is selected elsewhere.
        If SelectionOnly Then

            'Get objects count
            ObjectsCount = GetProjectObjectsCountFromSelection(False)

            'Get groups count
            GroupsCount = GetGroupsCountFromSelection()

            'Groups from selection
            NewGroups = SelectionProject

        Else

            'Get objects count
            ObjectsCount = GetProjectObjectsCount(False)

            'Get groups count
            GroupsCount = GetGroupsCount()

            'Groups from all project
            NewGroups = Groups

        End If

        'Set progress bar
        SetProgressBar(0, ObjectsCount, 0, False)

        'Memory stream
        Dim MemoryStream As New IO.MemoryStream

        'Writer
        Dim sWriter As New IO.BinaryWriter(MemoryStream)

        'Byte package
        Dim BytePackage() As Byte

        Try

            'Write data
            sWriter.Write(GroupsCount)

            Dim Group As cGroup = Nothing
            ' Every item must be a cGroup. Any other item makes DirectCast throw, and the Catch
            ' below turns that into a logged failed save.
            For i = 0 To NewGroups.Count - 1
                Group = DirectCast(NewGroups.Item(i), cGroup)
                If Group.Copyright < 1 Then
                    Group.Save(sWriter, True)
                    ' The bar's maximum is ObjectsCount, but it steps once per saved group.
                    Progress.Value += 1
                End If
            Next

        Catch ex As Exception
            LogError(Script.strQuo, Script.strWhere, "cPublic", "SaveProject", "Error_Save", ex.Message, "", True)
            Result = False
            GoTo ExitFunction 'Error, exit
        End Try

        'Flush
        sWriter.Flush()

        'Close
        sWriter.Close()

        'Destroy
        sWriter = Nothing

        'Destroy package
        BytePackage = Nothing

        'Compress
        If Zip.CompressFromStreamToByteArray(MemoryStream, "", BytePackage) Then
            Result = True
        Else
            LogError(Script.strQuo, Script.strWhere, "cPublic", "SaveProject", "Zip.CompressFromStreamToByteArray", Zip.LastError.Message, "", True)
            Result = False
        End If

        'Close stream
        Try

            ' A failure while closing the memory stream is ignored, because the compressed bytes
            ' are already held in BytePackage.
            MemoryStream.Close()
            MemoryStream.Dispose()

        Catch ex As Exception
            'Error
        End Try

        'Destroy stream
        MemoryStream = Nothing

        'On error
        If Result = False Then GoTo ExitFunction

        'Write the files
        Dim FileStream As FileStream = Nothing
        Try
            FileStream = New FileStream(SaveFile, FileMode.Create, FileAccess.Write, FileShare.Read)
        Catch ex As Exception
            LogError(Script.strQuo, Script.strWhere, "cPublic", "SaveProject", "Error_Save", ex.Message, "", True)
            Result = False
            GoTo ExitFunction 'Error, exit
        End Try

        'Binary writer
        Dim Writer As New BinaryWriter(FileStream)

        'Write data
        Try

            'Signature and version
            Writer.Write(Script.strSignature)
            ' The header fields must be read back in exactly this order and with the same types.
            ' Moving or retyping one makes existing project files unreadable.
            Writer.Write(Script.strVersion)

            'Protected with password
            Writer.Write(AsProtected)

            'Write objects count
            Writer.Write(ObjectsCount)

            'Write project type
            Writer.Write("Quo")

            'Write language
            Writer.Write("English")

            'Write project id
            Writer.Write("Project")

            'Write reserved
            Writer.Write("Reserved")

            'Write ticks now
            Writer.Write(Now.Ticks)

            'Write Bytes
            WriteBytes(Writer, Nothing) 'No more data to write

        Catch ex As Exception
            LogError(Script.strQuo, Script.strWhere, "cPublic", "SaveProject", "Error_SaveHeader", ex.Message, "", True)
            CloseProjectWriter(Writer)
            Result = False
            GoTo ExitFunction 'Error, exit
        End Try

        'Write the zip bytes
        Try

            'Write bytes count followed by the package's bytes
            Writer.Write(BytePackage.Length)
            ' The length prefix tells a reader how many compressed bytes follow the header.
            Writer.Write(BytePackage)

        Catch ex As Exception
            LogError(Script.strQuo, Script.strWhere, "cPublic", "SaveProject", "Error_SavePackage", ex.Message, "", True)
            CloseProjectWriter(Writer)
            Result = False
            GoTo ExitFunction 'Error, exit
        End Try

        'Flush and close
        Writer.Flush()
        Writer.Close()

        'Close file stream
        FileStream.Close()
        FileStream.Dispose()

        'Destroy
        Writer = Nothing
        FileStream = Nothing

        'Destroy
        BytePackage = Nothing

        'if not selection only project default project name only if not password protected
        If SelectionOnly = False And AsProtected = False Then

            ' Only a full, unprotected save becomes the current project. Selection and protected
            ' saves leave ProjectFile and the title as they were, so a later plain save does not
            ' overwrite those copies.
            ProjectSaved = True
            ProjectDefault = False
            ProjectFile = SaveFile

            'Set title
            frmMain.Text = Script.strQuo + " - " + IO.Path.GetFileName(SaveFile) + " "

        End If

' Every exit path comes here, so the cursor, info text and progress bar are always reset.
ExitFunction:

        'Add to recent projects list
        If Result And SelectionOnly = False And AsProtected = False Then
            ' This runs only for a full, unprotected save, so selection and protected copies do
            ' not become the recent entry or the project opened at startup.
            AddToRecentFilesList(SaveFile)
            Settings.LastProjectAtStartup = SaveFile
        End If

        'Hide info
        SetInfoText("", True)

        'Hide progress bar
        SetProgressBar(0, 0, 0, True)

        'Cursor
        frmMain.Cursor = Cursors.Default

        'Return the result
        Return Result

    End Function

    ''' <summary>
    ''' Save project "as protected" to a file
    ''' </summary>
    ''' <param name="SaveFile">File</param>
    ''' <param name="i_Groups">Groups</param>
    ''' <returns>Result</returns>
    Public Function SaveProjectEx(ByVal SaveFile As String, ByVal i_Groups As ArrayList) As Boolean

        'Result
        Dim Result As Boolean = False

        'Not protected with password
        Dim AsProtected As Boolean = False

        'Objects count
        Dim ObjectsCount As Integer = 0

        'Groups count
        Dim GroupsCount As Integer = 0

        'Save the project into a stream/package
        ObjectsCount = GetProjectObjectsCount(i_Groups)
        For Each Item As Object In i_Groups
            Dim CountGroup As cGroup = TryCast(Item, cGroup)
            If CountGroup IsNot Nothing AndAlso CountGroup.Copyright < 1 Then GroupsCount += 1
        Next

        'Groups
        Dim NewGroups As ArrayList = i_Groups

        'Memory stream
        Dim MemoryStream As New IO.MemoryStream

        'Writer
        Dim sWriter As New IO.BinaryWriter(MemoryStream)

        'Byte package
        Dim BytePackage() As Byte

        Try

            'Write data
            sWriter.Write(GroupsCount)

            Dim Group As cGroup = Nothing
            For i = 0 To NewGroups.Count - 1
                Group = DirectCast(NewGroups.Item(i), cGroup)
                ' Groups are saved with False here where SaveProject passes True, so the two files
                ' may differ in content.
                If Group.Copyright < 1 Then Group.Save(sWriter, False)
            Next

        Catch ex As Exception
            LogError(Script.strQuo, Script.strWhere, "cPublic", "SaveProjectEx", "Error_Save", ex.Message, "", False)
            Return False 'Error, exit
        End Try

        'Flush
        sWriter.Flush()

        'Close
        sWriter.Close()

        'Destroy
        sWriter = Nothing

        'Destroy package
        BytePackage = Nothing

        'Compress
        If Zip.CompressFromStreamToByteArray(MemoryStream, "", BytePackage) Then
            Result = True
        Else
            LogError(Script.strQuo, Script.strWhere, "cPublic", "SaveProjectEx", "Zip.CompressFromStreamToByteArray", Zip.LastError.Message, "", False)
            Result = False
        End If

        'Close stream
        Try

            MemoryStream.Close()
            MemoryStream.Dispose()

        Catch ex As Exception
            'Error
        End Try

        'Destroy stream
        MemoryStream = Nothing

        'On error
        If Result = False Then GoTo ExitFunction

        'Write the files
        Dim FileStream As FileStream = Nothing
        Try
            FileStream = New FileStream(SaveFile, FileMode.Create, FileAccess.Write, FileShare.Read)
        Catch ex As Exception
            LogError(Script.strQuo, Script.strWhere, "cPublic", "SaveProjectEx", "Error_Save", ex.Message, "", False)
            Return False 'Error, exit
        End Try

        'Binary writer
        Dim Writer As New BinaryWriter(FileStream)

        'Write data
        Try

            'Signature and version
            Writer.Write(Script.strSignature)
            ' The header layout matches SaveProject so that both files can be read the same way.
            ' The protected flag is always False here.
            Writer.Write(Script.strVersion)

            'Not protected with password and objects count
            Writer.Write(AsProtected)
            Writer.Write(ObjectsCount)

            'Write project type
            Writer.Write("Quo")

            'Write language
            Writer.Write("English")

            'Write project id
            Writer.Write("Project")

            'Write reserved
            Writer.Write("Reserved")

            'Write ticks now
            Writer.Write(Now.Ticks)

            'Write Bytes
            WriteBytes(Writer, Nothing) 'No more data to write

        Catch ex As Exception
            LogError(Script.strQuo, Script.strWhere, "cPublic", "SaveProjectEx", "Error_SaveHeader", ex.Message, "", False)
            CloseProjectWriter(Writer)
            Return False 'Error, exit
        End Try

        'Write the zip bytes
        Try

            'Write bytes count followed by the package's bytes
            Writer.Write(BytePackage.Length)
            Writer.Write(BytePackage)

        Catch ex As Exception
            LogError(Script.strQuo, Script.strWhere, "cPublic", "SaveProjectEx", "Error_SavePackage", ex.Message, "", False)
            CloseProjectWriter(Writer)
            Return False 'Error, exit
        End Try

        'Flush and close
        Writer.Flush()
        Writer.Close()

        'Close file stream
        FileStream.Close()
        FileStream.Dispose()

        'Destroy
        Writer = Nothing
        FileStream = Nothing

        'Destroy
        BytePackage = Nothing

' SaveProjectEx never touches ProjectSaved, the title, the progress bar or the recent files list.
ExitFunction:

        'Return the result
        Return Result

    End Function


    ''' <summary>
    ''' Closes a project file writer and its stream, ignoring errors
    ''' </summary>
    Private Sub CloseProjectWriter(ByVal Writer As BinaryWriter)
        Try
            Writer.Close()
        Catch ex As Exception
            'Error
        End Try
    End Sub

    ''' <summary>
    ''' Prepare for import
    ''' </summary>
    Public Sub PrepareImport()

        'Dialog
        Dim Dialog As New frmImport

        'Show dialog
        If Dialog.ShowDialog(GetMainForm()) = Windows.Forms.DialogResult.OK Then

            'Depending on tag
            Select Case Dialog.Tag

                ' Tag is matched as a string, so it must equal exactly what frmImport sets. An
                ' unmatched tag or a cancelled dialog imports nothing, but the windows are still
                ' refreshed.
                Case "file" 'From file
                    ImportFromFile()

                Case "gps" 'GPS device
                    ImportFromGps()

                Case "quo1x" 'From old Quo1.x file
                    ImportFromQuo1x()

                Case "mapImage" 'Map from image file
                    ImportMapImage()

                ' The SRTM case takes the HGT elevation tiles downloaded from that service.
                Case "srtm" 'From HGT files downloaded from SRTM

                    ImportSrtm()

            End Select

        End If

        'Dispose
        Dialog.Dispose()

        'Refresh
        RefreshWindows()

    End Sub

    ''' <summary>
    ''' Import from file
    ''' </summary>
    Public Sub ImportFromFile()

        'Create a new open file dialog
        Dim Dialog As New OpenFileDialog

        'Initialize
        Dialog.Title = GetLanguageValue(396, "", "", "", "", "", "", "")
        ' FilterIndex is 1-based and is also passed to GetImportExportStructure, so its entries
        ' must line up with the filter list.
        Dialog.Filter = ImportFilter
        Dialog.FilterIndex = Settings.LastImportFileFilterIndex
        Dialog.InitialDirectory = Settings.LastFolderImportExportFile
        ' RestoreDirectory is True only when the remembered folder no longer exists.
        Dialog.RestoreDirectory = IO.Directory.Exists(Settings.LastFolderImportExportFile) = False

        'Show dialog
        If Dialog.ShowDialog(GetMainForm()) = Windows.Forms.DialogResult.OK Then

            'Remember last folder and filter
            Settings.LastFolderImportExportFile = IO.Path.GetDirectoryName(Dialog.FileName)
            ' The folder and filter are stored before the import runs, so they are kept even if
            ' the import fails.
            Settings.LastImportFileFilterIndex = Dialog.FilterIndex

            'Get import export
            Dim ie As sImportExport = GetImportIEType(Dialog.FilterIndex)

            'Import
            ImportFromFile(Dialog.FileName, ie)

        End If

        'Dispose
        Dialog.Dispose()

    End Sub

#End Region

End Class
