Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports Crownwood.DotNetMagic.Menus
Imports DravaRex

Partial Public Class cPublic


#Region "Declarations"

#End Region


    Public Function GetProjectObjectsCount(All As Boolean) As Integer
        Dim C As Integer = 0

        For Each Group As cGroup In Groups
            If All = False And Group.Copyright > 0 Then Continue For
            C += 1
            For Each Layer As cLayer In Group.Layers
                If All = False And Layer.Copyright > 0 Then Continue For
                C += 1
                For Each MapObject As cMapObject In Layer.MapObjects
                    If All = False And MapObject.Copyright > 0 Then Continue For
                    C += 1
                Next
            Next
        Next

        Return C
    End Function

    Public Function GetProjectObjectsCount(ByVal i_Groups As ArrayList) As Integer
        Dim projectObjectsCount As Integer

        For Each Group As cGroup In i_Groups
            projectObjectsCount += 1
            For Each Layer As cLayer In Group.Layers
                projectObjectsCount += 1
                For Each MapObject As cMapObject In Layer.MapObjects
                    projectObjectsCount += 1
                Next
            Next
        Next

        Return projectObjectsCount
    End Function

    Public Function GetGroupsCount() As Integer
        Dim C As Integer = 0

        For Each Group As cGroup In Groups
            If Group.Copyright < 1 Then C += 1
        Next
        Return C
    End Function

    Public Function GetProjectObjectsCountFromSelection(All As Boolean) As Integer
        If SelectionProject.Count < 1 Then Return 0
        ' The first element alone decides whether the selection is groups; the loop then casts
        ' every element to cGroup.
        If SelectionProject(0).GetType().Name <> "cGroup" Then Return 0
        Dim C As Integer = 0

        For Each Group As cGroup In SelectionProject
            If All = False And Group.Copyright > 0 Then Continue For
            C += 1
            For Each Layer As cLayer In Group.Layers
                If All = False And Layer.Copyright > 0 Then Continue For
                C += 1
                For Each MapObject As cMapObject In Layer.MapObjects
                    If All = False And MapObject.Copyright > 0 Then Continue For
                    C += 1
                Next
            Next
        Next

        Return C
    End Function

    Public Function GetGroupsCountFromSelection() As Integer
        If SelectionProject.Count < 1 Then Return 0
        If SelectionProject(0).GetType().Name <> "cGroup" Then Return 0
        Dim C As Integer = 0

        For Each Group As cGroup In SelectionProject
            If Group.Copyright < 1 Then C += 1
        Next
        Return C
    End Function

    Public Function GetMapObjectsCountFromLayer(Layer As cLayer, MapObjectType As String) As Integer
        Dim C As Integer = 0
        For Each mapObject As cMapObject In Layer.MapObjects
            ' The runtime type name must match exactly, so subclasses of the named type are not
            ' counted.
            If mapObject.GetType().Name = MapObjectType Then C += 1
        Next
        Return C
    End Function

#Region "Save/Open/Delete Project"
    Public Function ProjectToByteArray(ProjectArray As ArrayList) As Byte()
        Dim Buffer As New MemoryStream
        Dim BinWriter As New BinaryWriter(Buffer)

        ' Count prefix, read back with ReadInt32 by ByteArrayToProject and FileToProject.
        BinWriter.Write(ProjectArray.Count)

        Dim Group As cGroup = Nothing
        For i = 0 To ProjectArray.Count - 1
            Group = ProjectArray(i)
            ' The False passed here matches the False passed as the second argument to Open when
            ' loading.
            Group.Save(BinWriter, False)
        Next

        BinWriter.Flush()
        ' Closing the writer also closes the MemoryStream, but ToArray still returns its contents
        ' afterwards.
        BinWriter.Close()

        ProjectToByteArray = Buffer.ToArray()
        Buffer.Close()
        Buffer.Dispose()
    End Function

    Public Function ByteArrayToProject(ByteArray As Byte()) As ArrayList
        Dim PArray As New ArrayList
        Dim Buffer As New MemoryStream(ByteArray)
        Dim BinReader As New BinaryReader(Buffer)

        Dim ProjectCount As Integer = BinReader.ReadInt32()
        For p = 0 To ProjectCount - 1
            Dim Group As New cGroup
            ' The build used for reading comes from Script.Build here, whereas FileToProject takes
            ' it as a parameter.
            Group.Open(BinReader, False, False, CInt(Script.Build))
            PArray.Add(Group)
        Next

        BinReader.Close()
        Buffer.Close()
        Buffer.Dispose()

        ByteArrayToProject = PArray
    End Function

    Public Sub ProjectToFile(Path As String, ProjectArray As ArrayList)
        ' FileMode.Create truncates an existing file, so its old contents are gone once this line
        ' runs.
        Dim FileStream As New FileStream(Path, FileMode.Create, FileAccess.Write)
        Dim BinWriter As New BinaryWriter(FileStream)
        Try

        BinWriter.Write(ProjectArray.Count)

        Dim Group As cGroup = Nothing
        For i = 0 To ProjectArray.Count - 1
            Group = ProjectArray(i)
            Group.Save(BinWriter, False)
        Next

        BinWriter.Flush()
        Finally
        ' Runs even when a Save throws, so the file is closed but may hold only part of the
        ' project.
        BinWriter.Close()
        FileStream.Close()
        FileStream.Dispose()
        End Try
    End Sub

    Public Function FileToProject(Path As String, Build As Integer) As ArrayList
        Dim PArray As New ArrayList
        Dim Buffer As New FileStream(Path, FileMode.Open, FileAccess.Read)
        Dim BinReader As New BinaryReader(Buffer)
        Try

        ' If the data ends before ProjectCount groups are read, the exception leaves after the
        ' Finally closes the streams, and no partial list is returned.
        Dim ProjectCount As Integer = BinReader.ReadInt32()
        For p = 0 To ProjectCount - 1
            Dim Group As New cGroup
            Group.Open(BinReader, False, False, Build)
            PArray.Add(Group)
        Next

        Finally
        BinReader.Close()
        Buffer.Close()
        Buffer.Dispose()
        End Try

        FileToProject = PArray
    End Function
#End Region

    Public Sub CreateMapObjectsRightClickMenu(ProjectObjects As ArrayList, FromMap As Boolean,
                                              sender As Object, e As MouseEventArgs)
        frmMain.Cursor = Cursors.WaitCursor
        SetInfoText(GetLanguageValue(387, "", "", "", "", "", "", ""), False)

        ' Kept in shared state so the objects the menu was built for remain reachable after this
        ' method returns.
        MenuProjectObjects = ProjectObjects

        ' Cleared so that commands from the previous popup do not pile up.
        MapPopupMenu.MenuCommands.Clear()

        Dim Group As cGroup = Nothing
        Dim Layer As cLayer = Nothing
        Dim mapObject As cMapObject = Nothing
        Dim Point As cPoint = Nothing

        For i = 0 To ProjectObjects.Count - 1
            ' Dispatch is by type name; anything that is not a group, layer or point is cast to
            ' cMapObject.
            Select Case ProjectObjects(i).GetType().Name
                Case "cGroup"
                    Group = ProjectObjects(i)
                    Group.RightClickMouseUp(MapPopupMenu)
                Case "cLayer"
                    Layer = ProjectObjects(i)
                    Layer.RightClickMouseUp(MapPopupMenu)
                Case "cPoint"
                    Point = ProjectObjects(i)
                    Point.RightClickMouseUp(MapPopupMenu)
                Case Else
                    mapObject = ProjectObjects(i)
                    ' Ghost objects add no commands of their own.
                    If mapObject.IsGhost Then Continue For
                    If mapObject.Active Then
                        mapObject.ActiveMouseUp(MapPopupMenu, Nothing, e)
                    Else
                        mapObject.RightClickMouseUp(MapPopupMenu, FromMap)
                    End If
            End Select

        Next

        Dim C As Integer = 0
        ' From the map, the popup shows only if some object added commands; otherwise it shows
        ' whenever objects were passed. Example: FromMap False with two ghosts gives C = 2, so the
        ' menu holds only the common entries.
        If FromMap Then C = MapPopupMenu.MenuCommands.Count Else C = ProjectObjects.Count

        If C > 0 Then
            Dim mc As MenuCommand = Nothing
            Dim mc2 As MenuCommand = Nothing

            ' The two empty-caption entries divide the per-object commands from the common ones
            ' and are added only when there are object commands.
            If MapPopupMenu.MenuCommands.Count > 0 Then
                mc = New MenuCommand("")
                MapPopupMenu.MenuCommands.Add(mc)

                mc = New MenuCommand("")
                MapPopupMenu.MenuCommands.Add(mc)
            End If

            If FromMap = False Then
                ' The merge entry and its following blank entry are added only when
                ' PrepareMergeMenu returns a command.
                mc = MapObjectTools.PrepareMergeMenu(ProjectObjects)
                If mc IsNot Nothing Then
                    MapPopupMenu.MenuCommands.Add(mc)
                    mc = New MenuCommand("")
                    MapPopupMenu.MenuCommands.Add(mc)
                End If

                MapPopupMenu.MenuCommands.Add(frmMain.EditMenu) 'Edit

                mc = New MenuCommand("")
                MapPopupMenu.MenuCommands.Add(mc)
            End If

            MapPopupMenu.MenuCommands.Add(frmMain.ExportMenu) 'Export

            mc = New MenuCommand("")
            MapPopupMenu.MenuCommands.Add(mc)

            MapPopupMenu.MenuCommands.Add(frmMain.PrintMenu) 'Print

            MapPopupMenu.MenuCommands.Add(frmMain.AdvancedPrintMenu) 'Print advanced

            mc = New MenuCommand("")
            MapPopupMenu.MenuCommands.Add(mc)

            mc = New MenuCommand(GetLanguageValue(215, "", "", "", "", "", "", ""))
            MapPopupMenu.MenuCommands.Add(mc)

            ' Status text and cursor are restored before the popup is shown; the lines after End
            ' If restore them again for the path where C is 0.
            SetInfoText("", True)
            frmMain.Cursor = Cursors.Default

            ' Turns the mouse position, relative to sender, into screen coordinates. Under Option
            ' Strict Off, sender is late bound and must provide PointToScreen.
            MapPopupMenu.TrackPopup(sender.PointToScreen(New System.Drawing.Point(e.X, e.Y)))
            MapPopupMenuIsShown = True
        End If

        SetInfoText("", True)
        frmMain.Cursor = Cursors.Default
    End Sub

End Class
