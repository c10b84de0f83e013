' Copies a prepared GPX file onto the first removable drive that holds an Edb folder, and keeps a
' most-recent-files list in step with its menu and its file on disk. The list lives in the shared
' RecentFiles ArrayList: LoadRecentFiles fills it from disk, while AddToRecentFilesList and
' OnRecentFileClick reorder or trim it. Each change ends in CreateRecentFilesMenu, which rebuilds
' the menu and then calls SaveRecentFiles. Other helpers sort project objects, clone lists element
' by element, refresh the content view for the selected object and search menus by Description.
Option Strict Off
Option Explicit On

Imports System.IO
Imports Crownwood.DotNetMagic.Menus

Partial Public Class cPublic


    '### project properties ###


#Region "Drag and drop"


#End Region

#Region "Export formats"

    ''' <summary>
    ''' Returns True only when the copy succeeds. Every failure path jumps to exitfunction, so the
    ''' progress bar, info text and cursor are reset on failure as well as on success. Wpts, Routes
    ''' and Tracks are not read here.
    ''' </summary>
    Public Function ConvertToGarminColoradoUSB(ByVal TempGpxFile As String, ByVal Wpts As Boolean, ByVal Routes As Boolean, ByVal Tracks As Boolean) As Boolean
        frmMain.Cursor = Cursors.WaitCursor

        ' The bar runs from 0 to 4, and the steps below set it to 1, 2 and 3 as the work goes on.
        SetProgressBar(0, 4, 0, False)
        SetInfoText(GetLanguageValue(582, "", "", "", "", "", "", ""), False)
        ' Starting at False means any jump to exitfunction returns failure unless the copy step
        ' has been reached and passed.
        ConvertToGarminColoradoUSB = False

        Dim Drives() As String = Nothing

        Try
            ' GetLogicalDrives can throw, for example on a permissions or I/O error, so the error
            ' is logged and the method gives up.
            Drives = System.IO.Directory.GetLogicalDrives
        Catch ex As Exception
            LogError(Script.GetCurrentMethod, Script.GetCurrentModule, "", "", "", ex.Message, "", True)
            ConvertToGarminColoradoUSB = False
            GoTo exitfunction
        End Try

        Progress.Value = 1

        ' A missing drive list, an empty one and a list with no drive that qualifies all show the
        ' same message.
        If Drives Is Nothing Then
            MessageBox.Show(GetLanguageValue(596, "", "", "", "", "", "", ""), Script.GetCurrentMethod + GetLanguageValue(436, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Error)
            LogError(Script.GetCurrentMethod, Script.GetCurrentModule, "", "", "", "", "", False)
            ConvertToGarminColoradoUSB = False
            GoTo exitfunction
        End If

        If Drives.Length < 1 Then
            MessageBox.Show(GetLanguageValue(596, "", "", "", "", "", "", ""), Script.GetCurrentMethod + GetLanguageValue(436, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Error)
            LogError(Script.GetCurrentMethod, Script.GetCurrentModule, "", "", "", "", "", False)
            ConvertToGarminColoradoUSB = False
            GoTo exitfunction
        End If

        Dim StoragePath As String = ""
        ' Drives are checked in the order the system lists them. The first removable drive that
        ' has the Edb folder wins, and later ones are ignored.
        For i As Integer = 0 To Drives.Length - 1
            Dim TempDrive As System.IO.DriveInfo = Nothing
            ' If DriveInfo rejects an entry, the error is swallowed and TempDrive stays Nothing,
            ' so that drive is skipped instead of ending the search.
            Try
                TempDrive = New System.IO.DriveInfo(Drives(i))
            Catch ex As Exception
            End Try
            If Not TempDrive Is Nothing Then
                If TempDrive.DriveType = DriveType.Removable Then
                    If Directory.Exists(Drives(i) + "\Edb") Then
                        StoragePath = Drives(i)
                        Exit For
                    End If
                End If
            End If
        Next

        If StoragePath = "" Then
            MessageBox.Show(GetLanguageValue(596, "", "", "", "", "", "", ""), Script.GetCurrentMethod + GetLanguageValue(436, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Error)
            LogError(Script.GetCurrentMethod, Script.GetCurrentModule, "", "", "", "", "", False)
            ConvertToGarminColoradoUSB = False
            GoTo exitfunction
        End If

        Dim DateString As String
        Dim GpxFile As String

        Progress.Value = 2

        ' The target name is built from StoragePath and the current time.
        DateString = System.DateTime.Now.ToString("")

        GpxFile = StoragePath + "" + DateString + ""

        Progress.Value = 3
        Try
            ' File.Copy without the overwrite flag throws if the target already exists. That case
            ' is logged here and returns False.
            File.Copy(TempGpxFile, GpxFile)
        Catch ex As Exception
            LogError(Script.GetCurrentMethod, Script.GetCurrentModule, "", "", "", ex.Message, "", True)
            ConvertToGarminColoradoUSB = False
            GoTo exitfunction
        End Try

        ConvertToGarminColoradoUSB = True

exitfunction:

        SetProgressBar(0, 0, 0, True)
        SetInfoText("", True)
        frmMain.Cursor = Cursors.Default
    End Function
#End Region

#Region "Recent files"

    ''' <summary>
    ''' Rebuilds the list from scratch. It reads one path per line and keeps only lines that are not
    ''' blank and that name a file that still exists. If reading fails, the entries read so far are
    ''' kept. The menu rebuild at the end also saves, so dropped entries disappear from the file.
    ''' </summary>
    Public Sub LoadRecentFiles()
        RecentFiles = New ArrayList
        RecentFiles.Clear()
        Try
            Dim FileName As String = ApplicationDataFolder() + ""
            Dim Record As String = ""
            If File.Exists(FileName) Then
                Using rdr As StreamReader = New StreamReader(FileName)
                Do While rdr.Peek <> -1
                    Record = Trim(rdr.ReadLine)
                    If Record <> "" And File.Exists(Record) Then
                        RecentFiles.Add(Record)
                    End If
                Loop
                rdr.Close()
                rdr.Dispose()
                End Using
            End If
        Catch ex As Exception
            LogError(Script.GetCurrentMethod, Script.GetCurrentModule, "", "", "", ex.Message, "", False)
        End Try
        CreateRecentFilesMenu()
    End Sub

    ''' <summary>
    ''' FileMode.Create truncates any earlier file, so the file always matches the list's current
    ''' order. FileShare.Read lets other readers open it while it is being written.
    ''' </summary>
    Public Sub SaveRecentFiles()
        Try
            Dim FileName As String = ApplicationDataFolder() + ""
            Using fs As FileStream = New FileStream(FileName, FileMode.Create, FileAccess.Write, FileShare.Read)
            Using wrtr As StreamWriter = New StreamWriter(fs)
            For i As Integer = 0 To RecentFiles.Count - 1
                wrtr.WriteLine(RecentFiles(i))
            Next i
            wrtr.Flush()
            wrtr.Close()
            wrtr.Dispose()
            fs.Close()
            fs.Dispose()
            End Using
            End Using
        Catch ex As Exception
            LogError(Script.GetCurrentMethod, Script.GetCurrentModule, "", "", "", ex.Message, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' A path already in the list is not moved; the list stays unchanged. The comparison is exact
    ''' and case-sensitive. A new path goes to the front, and at most one entry is trimmed from the
    ''' end. For example, with RecentFilesMax = 4 and four entries, adding a fifth makes five, then
    ''' the oldest is removed, leaving four.
    ''' </summary>
    Public Sub AddToRecentFilesList(ByVal Path As String)
        For i As Integer = 0 To RecentFiles.Count - 1
            If RecentFiles(i) = Path Then
                Exit Sub
            End If
        Next i
        RecentFiles.Insert(0, Path)
        If RecentFiles.Count > RecentFilesMax Then
            RecentFiles.RemoveAt(RecentFiles.Count - 1)
        End If
        CreateRecentFilesMenu()
    End Sub

    ''' <summary>
    ''' Each entry's menu text is its 1-based number plus the path, as in "1 C:\a.prj". Its
    ''' Description holds the 0-based index as text, which OnRecentFileClick uses to find the entry
    ''' again. Because this ends by calling SaveRecentFiles, every rebuild also rewrites the file,
    ''' unless the menu is Nothing.
    ''' </summary>
    Public Sub CreateRecentFilesMenu()
        Dim mnuFile As MenuCommand = frmMain.mnuLastRecentFile
        If mnuFile Is Nothing Then Exit Sub
        mnuFile.MenuCommands.Clear()
        Dim mnuNewMenuItem As MenuCommand = Nothing
        Try
            For i As Integer = 0 To RecentFiles.Count - 1
                mnuNewMenuItem = New MenuCommand((i + 1).ToString + " " + RecentFiles(i), AddressOf OnRecentFileClick)
                mnuNewMenuItem.Description = i.ToString
                mnuFile.MenuCommands.Add(mnuNewMenuItem)
            Next i
        Catch ex As Exception
            LogError(Script.GetCurrentMethod, Script.GetCurrentModule, "", "", "", ex.Message, "", False)
        End Try
        ' The separator and clear command are added after any entries, including when the loop
        ' stopped partway through on an error.
        If mnuFile.MenuCommands.Count > 0 Then
            mnuNewMenuItem = New MenuCommand("")
            mnuFile.MenuCommands.Add(mnuNewMenuItem)
            mnuNewMenuItem = New MenuCommand(GetLanguageValue(1194, "", "", "", "", "", "", ""), AddressOf OnRecentFileClick)
            mnuNewMenuItem.Description = "l-e-a-r"
            mnuFile.MenuCommands.Add(mnuNewMenuItem)
        End If
        ' The count includes the separator and the clear command, so the menu is enabled exactly
        ' when at least one entry was added.
        If mnuFile.MenuCommands.Count > 0 Then
            mnuFile.Enabled = True
        Else
            mnuFile.Enabled = False
        End If
        SaveRecentFiles()
    End Sub

    Public Sub OnRecentFileClick(ByVal sender As Object, ByVal e As EventArgs)
        ' Description is read through late binding on Object, which Option Strict Off allows. The
        ' clear command is told apart from the entries by its marker text.
        If sender.Description = "l-e-a-r" Then
            Dim Answer As DialogResult = MessageBox.Show(GetLanguageValue(1195, "", "", "", "", "", "", ""), Script.GetCurrentMethod + GetLanguageValue(1196, "", "", "", "", "", "", ""), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If Answer = DialogResult.Yes Then
                RecentFiles.Clear()
                SaveRecentFiles()
                CreateRecentFilesMenu()
            End If
            Exit Sub
        End If

        ' Val reads the leading number, and text that is not numeric gives 0. The range check
        ' stops a stale menu from indexing past the current list.
        Dim i As Integer = CInt(Val(sender.Description.ToString))
        If i < 0 Or i > RecentFiles.Count - 1 Then Exit Sub

        Dim FileName As String = RecentFiles(i)
        ' When the file is missing, the user can drop the entry. The file is not opened either
        ' way.
        If Not System.IO.File.Exists(FileName) Then
            Dim Answer As DialogResult = MessageBox.Show(GetLanguageValue(393, FileName, "", "", "", "", "", ""), Script.GetCurrentMethod + GetLanguageValue(394, "", "", "", "", "", "", ""), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
            If Answer = DialogResult.Yes Then
                RecentFiles.RemoveAt(i)
                CreateRecentFilesMenu()
            End If
            Exit Sub
        End If

        ' The clicked entry moves to the front before the project opens. For example, clicking
        ' index 2 in [A, B, C] gives [C, A, B].
        RecentFiles.RemoveAt(i)
        RecentFiles.Insert(0, FileName)
        CreateRecentFilesMenu()

        OpenProject(FileName, True, False)
    End Sub

#End Region

    ''' <summary>
    ''' Sorts the top-level list in place, so the caller's list is reordered. When SortChildren is
    ''' set, it also sorts each group's layers and each layer's map objects. It then refreshes the
    ''' explorer and the view, marks the project unsaved and not default, and records an undo
    ''' history entry.
    ''' </summary>
    Public Sub SortProject(ByVal ProjectObjects As ArrayList, ByVal SortChildren As Boolean)
        frmMain.Cursor = Cursors.WaitCursor
        SetInfoText(GetLanguageValue(1182, "", "", "", "", "", "", ""), False)

        Dim tmpGroup As cGroup = Nothing
        Dim tmpLayer As cLayer = Nothing
        ' ArrayList.Sort compares the elements through IComparable, so the objects in the list
        ' must be comparable with each other.
        ProjectObjects.Sort()

        If SortChildren Then
            For i As Integer = 0 To ProjectObjects.Count - 1
                Select Case ProjectObjects(i).GetType.Name
                    Case ""
                        tmpGroup = ProjectObjects(i)
                        tmpGroup.Layers.Sort()
                        For j As Integer = 0 To tmpGroup.Layers.Count - 1
                            tmpLayer = tmpGroup.Layers(j)
                            tmpLayer.MapObjects.Sort()
                        Next j
                    Case ""
                        tmpLayer = ProjectObjects(i)
                        tmpLayer.MapObjects.Sort()
                End Select
            Next i
        End If
        frmMain.fExplorer.PopulateProject("", True)
        RedrawScreen(False, True, True, False, True)
        ProjectSaved = False
        ProjectDefault = False

        Edit.RecordHistory(GetLanguageValue(1183, "", "", "", "", "", "", ""))

        SetInfoText("", True)
        frmMain.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Returns a new list holding each group's Clone result in the same order. How deep the copy
    ''' goes depends on Clone. The typed For Each throws if an element cannot be cast to cGroup, and
    ''' the helpers below work the same way for their own types.
    ''' </summary>
    Public Function CloneGroups(ByVal Groups As ArrayList) As ArrayList
        CloneGroups = New ArrayList
        For Each clonetarget As cGroup In Groups
            CloneGroups.Add(clonetarget.Clone)
        Next
    End Function

    Public Function CloneLayers(ByVal Layers As ArrayList) As ArrayList
        CloneLayers = New ArrayList
        For Each clonetarget As cLayer In Layers
            CloneLayers.Add(clonetarget.Clone)
        Next
    End Function

    Public Function CloneMapObjects(ByVal MapObjects As ArrayList) As ArrayList
        CloneMapObjects = New ArrayList
        For Each clonetarget As cMapObject In MapObjects
            CloneMapObjects.Add(clonetarget.Clone)
        Next
    End Function

    Public Function ClonePoints(ByVal Points As ArrayList) As ArrayList
        ClonePoints = New ArrayList
        For Each clonetarget As cPoint In Points
            ClonePoints.Add(clonetarget.Clone)
        Next
    End Function

    Public Function CloneContent(ByVal Content As ArrayList) As ArrayList
        CloneContent = New ArrayList
        For Each clonetarget As cContent In Content
            CloneContent.Add(clonetarget.Clone)
        Next
    End Function

    ''' <summary>
    ''' The content view is refreshed only when the active map object is the same instance as the
    ''' first selected item, so selection changes elsewhere leave it untouched.
    ''' </summary>
    Public Sub UpdateActiveContent(ByVal PointIndex As Integer)
        If SelectionProject.Count < 1 Then Exit Sub
        If Not ActiveMapObject Is SelectionProject(0) Then Exit Sub
        frmMain.fExplorer.PopulateContent(PointIndex, True)
    End Sub


    ''' <summary>
    ''' FindMenuCommand for a menu bar or a list of commands: the first command whose Description
    ''' matches, searched depth first through the submenus. Nothing when none does.
    ''' </summary>
    Public Function FindMenuCommand(ByVal MenuBar As MenuControl, ByVal Description As String) As MenuCommand
        If MenuBar Is Nothing Then Return Nothing
        Return FindMenuCommand(MenuBar.MenuCommands, Description)
    End Function

    Public Function FindMenuCommand(ByVal Commands As MenuCommandCollection, ByVal Description As String) As MenuCommand
        If Commands Is Nothing Then Return Nothing
        For Each mc As MenuCommand In Commands
            If mc.Description = Description Then Return mc
            ' A match inside a command's submenu is returned before any later sibling is checked.
            ' For example, if the first top-level command's submenu and the second top-level
            ' command both match, the submenu command is returned.
            Dim found As MenuCommand = FindMenuCommand(mc.MenuCommands, Description)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function
End Class
