' Handles several project-level tasks: editing an object's content list in a dialog, passing
' coordinate-system and display changes on to user maps and groups, keeping backup copies of
' opened project files, and importing a delimited text file as new groups. The import checks a
' header line for a version number, then reads data lines whose leading fields name a group,
' layer, map object and segment. Consecutive lines with the same names reuse the same containers,
' and a changed name starts a new one. Groups are built in a local list and appended to the
' project only after the whole file has been read and each object finalized. ImportQT2ToProjectEx
' wraps the import with the explorer refresh, redraw, modified flags and history entry that
' ImportQT2ToProject leaves out.
Partial Public Class cPublic

    'The default value for empty numerical value

#Region "Properties"

#End Region

#Region "Methods"

#Region "Project functions"
    ''' <summary>
    ''' Opens the content dialog modally over the main form. The explorer refresh, modified flags
    ''' and history step happen only when the dialog reports a change.
    ''' </summary>
    Public Sub ManageContent(ProjectObject As Object, Name As String, Content As ArrayList)
        Dim fContent As New frmContent
        fContent.Text = GetLanguageValue(862, Name, "", "", "", "", "", "")
        fContent.Content = Content
        fContent.ShowDialog(GetMainForm)

        If fContent.ContentChanged Then
            ' The runtime type name picks the selection list to check: one type is checked against
            ' SelectionPoints, every other type against SelectionProject. The explorer is
            ' repopulated only when the edited object is the first selected item.
            Select Case ProjectObject.GetType.Name

                Case s240(56203)
                    If SelectionPoints.Count > 0 Then
                        If SelectionPoints(0) Is ProjectObject Then
                            My.Forms.frmMain.fExplorer.PopulateFileContent(ProjectObject)
                        End If
                    End If

                Case Else
                    If SelectionProject.Count > 0 Then
                        If SelectionProject(0) Is ProjectObject Then
                            My.Forms.frmMain.fExplorer.PopulateFileContent(ProjectObject)
                        End If
                    End If

            End Select

            ' Clearing both flags marks the project as modified and no longer the default project.
            Me.ProjectSaved = False
            Me.ProjectDefault = False

            Me.Edit.RecordHistory(GetLanguageValue(863, "", "", "", "", "", "", ""))
        End If

        ' The dialog is disposed whether or not the content changed.
        fContent.Dispose()
        fContent = Nothing
    End Sub
    ''' <summary>
    ''' A local coordinate-system change goes to every user map and then to every group in Groups
    ''' and AppGroups, before the system message is sent.
    ''' </summary>
    Public Sub LocalCrdSysChanged()
        Dim oUserMap As cUserMap = Nothing
        Dim iGroup As Integer
        Dim vGroup As cGroup = Nothing
        For iGroup = 0 To Me.UserMaps.Count - 1
            oUserMap = UserMaps(iGroup)
            oUserMap.LocalCrdSysChanged()
        Next

        For iGroup = 0 To Groups.Count - 1
            vGroup = Groups.Item(iGroup)
            vGroup.LocalCrdSysChanged()
        Next

        For iGroup = 0 To AppGroups.Count - 1
            vGroup = AppGroups.Item(iGroup)
            vGroup.LocalCrdSysChanged()
        Next

        My.Forms.frmMain.SendSystemMessage(s240(56244), "", Nothing)

        Me.MapScreen.PreviousMapView = False
    End Sub
    ''' <summary>
    ''' Unlike LocalCrdSysChanged, user maps are not notified here. The explorer and the search
    ''' form's coordinate jump are refreshed every time, but the screen is redrawn only when
    ''' RedrawScr is True.
    ''' </summary>
    Public Sub DisplayCrdSysChanged(RedrawScr As Boolean)
        Dim iGroup As Integer
        Dim vGroup As cGroup = Nothing
        For iGroup = 0 To Groups.Count - 1
            vGroup = Groups.Item(iGroup)
            vGroup.DisplayCrdSysChanged()
        Next

        For iGroup = 0 To AppGroups.Count - 1
            vGroup = AppGroups.Item(iGroup)
            vGroup.DisplayCrdSysChanged()
        Next

        My.Forms.frmMain.SendSystemMessage(s240(56248), "", Nothing)

        My.Forms.frmMain.fExplorer.RefreshContent()
        My.Forms.frmMain.fSearch.PrepareJumpToCoordinate()

        If RedrawScr Then
            Me.RedrawScreen(False, True, True, True, True)
        End If
    End Sub
    ''' <summary>
    ''' DisplayType is passed unchanged to each group and in the system message. Only values 1 and 2
    ''' also redraw the profile and real-time profile. For example, DisplayType 3 refreshes the
    ''' explorer but skips both profile redraws.
    ''' </summary>
    Public Sub DisplayChanged(DisplayType As Integer, Optional bRedrawScreen As Boolean = False)
        Dim iGroup As Integer
        Dim vGroup As cGroup = Nothing
        For iGroup = 0 To Groups.Count - 1
            vGroup = Groups.Item(iGroup)
            vGroup.DisplayChanged(DisplayType)
        Next

        For iGroup = 0 To AppGroups.Count - 1
            vGroup = AppGroups.Item(iGroup)
            vGroup.DisplayChanged(DisplayType)
        Next

        My.Forms.frmMain.SendSystemMessage(s240(56266), "", DisplayType)

        My.Forms.frmMain.fExplorer.RefreshContent()

        Select Case DisplayType
            Case 1 To 2
                Me.RedrawProfile(-1, False)
                Me.RedrawRealTimeProfile()

        End Select

        If bRedrawScreen Then
            Me.RedrawScreen(False, True, True, True, True)
        End If
    End Sub

#End Region
#Region "Project backup functions"
    ''' <summary>
    ''' The backup path is the project path plus a fixed suffix, and the True argument overwrites an
    ''' older backup. The path is remembered only if the copy succeeded. A failure is logged, not
    ''' thrown.
    ''' </summary>
    Public Sub CreateProjectBackupFile(ProjectFile As String)
        If Me.Settings.CreateProjectBakFileAfterOpen = False Then
            Exit Sub
        End If

        Dim BackUpFile As String = ProjectFile & s240(56289)

        Try
            System.IO.File.Copy(ProjectFile, BackUpFile, True)
            ' Opening the same file twice adds the same path twice. The Exists check in
            ' DeleteProjectsBackupFiles makes the second delete do nothing.
            Me.ProjectBackupFiles.Add(BackUpFile)

        Catch ex As Exception
            LogError(Me.Script.sProgramName, Me.Script.sModuleName, s240(56289), s240(56307), s240(34959), ex.Message, ProjectFile & s240(61467) & BackUpFile, False)

        End Try
    End Sub
    Public Sub DeleteProjectsBackupFiles(Source As String)
        ' Deletion is skipped only for one particular Source value combined with the
        ' delete-on-exit setting being off. Any other Source deletes regardless of the setting.
        If Source = s240(56134) And Settings.DeleteProjectsBakFilesOnExit = False Then
            Exit Sub
        End If

        For Each BackUpFile As String In ProjectBackupFiles
            ' Each file has its own Try, so one failed delete is logged and the loop goes on to
            ' the rest. The list itself is not cleared.
            Try
                If System.IO.File.Exists(BackUpFile) Then
                    System.IO.File.Delete(BackUpFile)
                End If

            Catch ex As Exception
                LogError(Me.Script.sProgramName, Me.Script.sModuleName, s240(56333), s240(56355), s240(23406), ex.Message, BackUpFile, False)

            End Try
        Next
    End Sub

#End Region
#Region "Import QT file"
    ''' <summary>
    ''' Returns True only when every line parsed and the new groups were appended to the project.
    ''' The wait cursor and info text set here are reset at loc_Exit on every path.
    ''' </summary>
    Public Function ImportQT2ToProject(Path As String) As Boolean
        Me.SetMouseCursor(Cursors.WaitCursor)
        Me.SetInfoText(GetLanguageValue(432, "", "", "", "", "", "", ""), False)

        Dim bResult As Boolean = False

        Dim sLineDelimiter As String = s240(5261)
        Dim sValueDelimiter As String = s240(28551)
        Dim sCurrentLine As String = ""
        Dim iLineNum As Integer = 0

        Dim FS As System.IO.FileStream = Nothing
        Dim SR As System.IO.StreamReader = Nothing

        Try
            ' FileShare.ReadWrite lets the file be opened even while another process has it open
            ' for writing.
            FS = New System.IO.FileStream(Path, IO.FileMode.Open, System.IO.FileAccess.Read, IO.FileShare.ReadWrite)
            SR = New System.IO.StreamReader(FS)
        Catch ex As Exception
            LogError(Me.Script.sProgramName, Me.Script.sModuleName, s240(56371), s240(56393), s240(29027), ex.Message, Path, False)
            GoTo loc_Exit
        End Try

        Dim iLibVersion As Integer = -1
        Try
            ' The first field of the header must equal a fixed tag, and the second must start with
            ' a fixed character, which is removed before Val parses the rest. A header with fewer
            ' than two fields throws and ends the import.
            Dim sHead() As String = Split(SR.ReadLine, s240(56405), -1, CompareMethod.Text)

            If sHead(0) = s240(56420) And sHead(1).Substring(0, 1) = s240(56433) Then
                iLibVersion = Val(sHead(1).Replace(s240(56455), ""))
            End If
        Catch ex As Exception
            LogError(Me.Script.sProgramName, Me.Script.sModuleName, s240(56391), s240(56467), s240(34859), ex.Message, Path, False)
            GoTo loc_Exit
        End Try

        ' A header that did not match leaves iLibVersion at -1, so it is rejected here too.
        ' Version 99 is refused and 100 is accepted.
        If iLibVersion < 100 Then
            LogError(Me.Script.sProgramName, Me.Script.sModuleName, s240(56336), s240(56489), s240(56512), s240(56578), Path, False)

        Else
            ' This local list hides the class's Groups, so Me.Groups grows only after a complete
            ' read.
            Dim Groups As New ArrayList

            Dim vGroup As cGroup = Nothing
            Dim vLayer As cLayer = Nothing
            Dim vMapObject As cMapObject = Nothing
            Dim vSegment As cSegment = Nothing

            Try
                Do While SR.EndOfStream = False
                    sCurrentLine = SR.ReadLine()

                    ' Empty lines and lines starting with a fixed marker character are skipped.
                    If sCurrentLine <> "" AndAlso sCurrentLine.Substring(0, 1) <> s240(56617) Then
                        ' Field layout: 0-1 group name and note, 2-3 layer, 4-7 object type name,
                        ' name, note and drawing, 8-10 segment name, note and drawing, 11-14 point
                        ' name, note, URL and image, 15-17 numbers, 18 speed, 19 date. A line with
                        ' fewer than 18 fields throws and aborts the import.
                        Dim sLine() As String = Split(sCurrentLine, sLineDelimiter, -1, CompareMethod.Text)
                        'Create group if not exists
                        If CheckAndCreateGroup(Groups, sLine(0), sLine(1), vGroup) Then
                            vLayer = Nothing
                        End If

                        'Create layer if not exists
                        If CheckAndCreateLayer(vGroup, sLine(2), sLine(3), vLayer) Then
                            vMapObject = Nothing
                        End If

                        'Create object if not exists
                        If CheckAndCreateObject(vLayer, sLine(4), sLine(5), sLine(6), sLine(7), sValueDelimiter, vMapObject) Then
                            vSegment = Nothing
                        End If

                        'Create segment if not exists
                        CheckAndCreateSegment(vMapObject, sLine(8), sLine(9), sLine(10), sValueDelimiter, vSegment)

                        ' Val returns 0 for non-numeric text instead of throwing.
                        Dim vPoint = New cPoint(Val(sLine(15)), Val(sLine(16)), Val(sLine(17)), False)
                        vPoint.Name = sLine(11)
                        vPoint.Note = sLine(12)
                        vPoint.Url = sLine(13)
                        vPoint.PointImage = PreparePointImageForImport(System.IO.Path.GetDirectoryName(Path), sLine(14))
                        ' An altitude equal to the project's empty marker is looked up from the
                        ' point's longitude and latitude.
                        If vPoint.Altitude = Me.DefaultEmptyValue Then
                            vPoint.Altitude = GetAltitude(100, vPoint.Longitude, vPoint.Latitude, False, "")
                        End If

                        ' A point goes into the current segment only when the object supports
                        ' segments and a segment exists. Lines with an empty segment name leave
                        ' vSegment as it was, so leading points of a segmented object go to the
                        ' object itself.
                        If vMapObject.HasSegments = True And vSegment IsNot Nothing Then
                            vSegment.Points.Add(vPoint)
                        Else
                            vMapObject.Points.Add(vPoint)
                        End If

                        ' The bare Catch tolerates a missing or malformed speed and leaves the
                        ' point's value unchanged. The date below is handled the same way.
                        Try
                            vPoint.Speed = Convert.ToDouble(sLine(18))
                        Catch

                        End Try

                        Try
                            ' Convert.ToDateTime parses the text with the current culture.
                            vPoint.DateTime = Convert.ToDateTime(sLine(19))
                        Catch

                        End Try

                    End If
                Loop

            Catch ex As Exception
                ' Any error in a line abandons the whole import, and the offending line is logged.
                LogError(Me.Script.sProgramName, Me.Script.sModuleName, s240(56619), s240(56689), s240(56512), ex.Message, sCurrentLine, False)
                GoTo loc_Exit

            End Try

            ' The reader and stream are closed before post-processing. Disposing them again at
            ' loc_Exit is allowed for these types.
            Try
                SR.Close()
                SR.Dispose()

                FS.Close()
                FS.Dispose()
            Catch ex As Exception
                LogError(Me.Script.sProgramName, Me.Script.sModuleName, s240(56713), s240(56741), s240(34808), ex.Message, Path, False)
                GoTo loc_Exit
            End Try

            ' AfterEdit(True) runs on each imported object and each of its segments, only once all
            ' their points are loaded.
            For Each oGroup As cGroup In Groups
                For Each oLayer As Zennoza.cLayer In oGroup.Layers
                    For Each oMapObject As Zennoza.cMapObject In oLayer.MapObjects
                        oMapObject.AfterEdit(True)

                        For Each oSegment As cMapObject In oMapObject.Segments
                            oSegment.AfterEdit(True)
                        Next

                    Next
                Next
            Next

            Me.Groups.AddRange(Groups)

            Groups.Clear()
            Groups = Nothing
            bResult = True
        End If

' Reached both by falling through and by every GoTo on failure. A warning is shown whenever
' bResult is False.
loc_Exit:
        If SR IsNot Nothing Then SR.Dispose()
        If FS IsNot Nothing Then FS.Dispose()
        If bResult = False Or iLineNum > 0 Then
            MessageBox.Show(GetLanguageValue(426, "", "", "", "", "", "", ""), Me.Script.sProgramName + GetLanguageValue(422, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

        Me.SetInfoText("", True)
        Me.SetMouseCursor(Cursors.Default)

        Return bResult
    End Function
    Public Function ImportQT2ToProjectEx(Path As String) As Boolean
        Dim bResult As Boolean = Me.ImportQT2ToProject(Path)

        If bResult Then
            ' Runs only after a successful import: the explorer is repopulated, the screen
            ' redrawn, the project marked modified and one history step recorded.
            My.Forms.frmMain.fExplorer.PopulateProject(s240(40352), True)
            Me.RedrawScreen(False, True, True, False, True)

            Me.ProjectSaved = False
            Me.ProjectDefault = False

            Me.Edit.RecordHistory(GetLanguageValue(430, "", "", "", "", "", "", ""))
        End If

        Return bResult
    End Function
    ''' <summary>
    ''' Only the name is compared, not the note, and only against the most recent group. Names A, B,
    ''' A on successive lines therefore give three groups. The function returns True whenever it
    ''' appends a new group to the list.
    ''' </summary>
    Private Function CheckAndCreateGroup(Groups As ArrayList, GroupName As String, GroupNote As String, ByRef FoundGroup As cGroup) As Boolean
        If FoundGroup Is Nothing Then
            'Does not exist => create new
            Dim newGroup = Me.MapObjectTools.CreateGroupEx()

            newGroup.Name = GroupName
            newGroup.Note = GroupNote

            Groups.Add(newGroup)

            FoundGroup = newGroup

            Return True
        Else
            'Exists
            If FoundGroup.Name <> GroupName Then
                'Group changed => Create new 
                Dim newGroup = Me.MapObjectTools.CreateGroupEx()

                newGroup.Name = GroupName
                newGroup.Note = GroupNote

                Groups.Add(newGroup)

                FoundGroup = newGroup

                Return True
            Else
                'Group is the same
            End If
        End If

        Return False
    End Function
    ''' <summary>
    ''' Same rule as CheckAndCreateGroup: a new layer is added to FoundGroup when none is current or
    ''' the name differs.
    ''' </summary>
    Private Function CheckAndCreateLayer(FoundGroup As cGroup, LayerName As String, LayerNote As String, ByRef FoundLayer As cLayer) As Boolean
        If FoundLayer Is Nothing Then
            'Does not exist => create new
            Dim newLayer = Me.MapObjectTools.CreateLayerEx()

            newLayer.Name = LayerName
            newLayer.Note = LayerNote

            FoundGroup.Layers.Add(newLayer)

            FoundLayer = newLayer

            Return True
        Else
            'Exists
            If FoundLayer.Name <> LayerName Then
                'Layer changed => Create new 
                Dim newLayer = Me.MapObjectTools.CreateLayerEx()

                newLayer.Name = LayerName
                newLayer.Note = LayerNote

                FoundGroup.Layers.Add(newLayer)

                FoundLayer = newLayer

                Return True
            Else
                'Layer is the same
            End If
        End If

        Return False
    End Function
    ''' <summary>
    ''' The object's runtime type name and NameEx are compared with the line. A difference in either
    ''' creates a new object of the named type. Its drawing is parsed with the value delimiter,
    ''' which is passed in as LineDelimiter.
    ''' </summary>
    Private Function CheckAndCreateObject(FoundLayer As cLayer, MapObjectName As String, MapObjectNameEx As String, MapObjectNote As String, MapObjectDrawingString As String, LineDelimiter As String, ByRef FoundMapObject As cMapObject) As Boolean
        If FoundMapObject Is Nothing Then
            'Does not exist => create new
            Dim newMapObject = Me.MapObjectTools.CreateMapObjectEx(MapObjectName)
            newMapObject.NameEx = MapObjectNameEx
            newMapObject.NoteEx = MapObjectNote
            newMapObject.DelimitedStringToDrawing(MapObjectDrawingString, LineDelimiter)

            FoundLayer.MapObjects.Add(newMapObject)

            FoundMapObject = newMapObject

            Return True
        Else
            'Exists
            If FoundMapObject.GetType().Name <> MapObjectName Or FoundMapObject.NameEx <> MapObjectNameEx Then
                'Object changed => Create new 
                Dim newMapObject = Me.MapObjectTools.CreateMapObjectEx(MapObjectName)
                newMapObject.NameEx = MapObjectNameEx
                newMapObject.NoteEx = MapObjectNote
                newMapObject.DelimitedStringToDrawing(MapObjectDrawingString, LineDelimiter)

                FoundLayer.MapObjects.Add(newMapObject)

                FoundMapObject = newMapObject

                Return True
            Else
                'Object is the same
            End If
        End If

        Return False
    End Function
    ''' <summary>
    ''' No segment is made when the object has no segments or the segment name is empty. The caller
    ''' ignores the return value.
    ''' </summary>
    Private Function CheckAndCreateSegment(FoundMapObject As cMapObject, SegmentName As String, SegmentNote As String, SegmentDrawingString As String, LineDelimiter As String, ByRef FoundSegment As cMapObject) As Boolean
        If FoundMapObject.HasSegments = False Then
            Return False

        ElseIf SegmentName = "" Then
            Return False

        ElseIf FoundSegment Is Nothing Then
            ' Every segment is a map object created from one fixed type name.
            Dim newSegment = Me.MapObjectTools.CreateMapObjectEx(s240(52684))
            newSegment.NameEx = SegmentName
            newSegment.NoteEx = SegmentNote
            newSegment.DelimitedStringToDrawing(SegmentDrawingString, LineDelimiter)

            FoundMapObject.Segments.Add(newSegment)

            FoundSegment = newSegment

            Return True
        Else
            If FoundSegment.NameEx <> SegmentName Then
                Dim newSegment = Me.MapObjectTools.CreateMapObjectEx(s240(52684))
                newSegment.NameEx = SegmentName
                newSegment.NoteEx = SegmentNote
                newSegment.DelimitedStringToDrawing(SegmentDrawingString, LineDelimiter)

                FoundMapObject.Segments.Add(newSegment)

                FoundSegment = newSegment

                Return True
            Else
                Return False
            End If
        End If
    End Function

#End Region

#End Region

End Class
