' Handles the database window's lifetime and its toolbar actions. On load it opens the database,
' restores and applies grid settings, fills the grid and checks the window's menu entry; on close
' it shuts the connection, saves settings and unchecks that entry. Selected grid rows can become a
' new group, layer and waypoint object on the map, or be written to a text file. Both exports show
' a wait cursor and a progress bar. Search state lives in bSearchActive and sLastSQL: the search
' dialog sets them, double-clicking the search status panel resets them, and each change is
' followed by PopulateDatabase and a screen redraw.
Imports DotNetMagic = Crownwood.DotNetMagic

Imports System.Data.SQLite
Partial Public Class frmDatabase
    Inherits Form

    ''' <summary>
    ''' Read-only alias for MyConnection, shared with the rest of the partial class; FormClosed
    ''' closes and disposes it.
    ''' </summary>
    Private ReadOnly Property conn() As SQLiteConnection
        Get
            Return MyConnection
        End Get
    End Property
    ''' <summary>
    ''' Mirrors the pushed state of btnNew, set in its PushedChanged handler.
    ''' </summary>
    Private bSearch As Boolean
    ''' <summary>
    ''' True while the grid shows a search result; sLastSQL then holds the dialog's SQL, and it is
    ''' reset to "-1" when no search applies.
    ''' </summary>
    Private bSearchActive As Boolean
    Private ReadOnly Property mList() As ArrayList
        Get
            Return AttributB
        End Get
    End Property
    Private ReadOnly Property GridSet() As cGridSettings
        Get
            Return mySetting
        End Get
    End Property
    Private sLastSQL As String


    '
    'ADD SELECTED RECORDS AS WAYPOINTS
    '
    Private Sub CreateNewGroupLayerWithTracks()
        frmMain.Cursor = Cursors.WaitCursor
        goPublic.SetInfoText(goPublic.GetLanguageValue(1037), False)
        ' The maximum is count minus one because Progress.Value is set to the zero-based loop
        ' index; with 3 selected rows the range is 0 to 2.
        goPublic.SetProgressBar(0, GridData.SelectedRows.Count - 1, 0, False)

        'ADD GROUP
        Dim group As New cGroup
        ' Numbering continues from the existing count, so with 2 groups already present the new
        ' one gets the suffix " 3".
        group.Name = goPublic.GetLanguageValue(145) & " " & (goPublic.Groups.Count + 1).ToString
        Dim index As Integer = goPublic.Groups.Add(group)

        'ADD LAYER
        Dim layer As New cLayer
        layer.Name = goPublic.GetLanguageValue(158) & " " & (group.Layers.Count + 1).ToString
        Dim layerIndex As Integer = group.Layers.Add(layer)

        'ADD WAYPOINTS
        Dim newMapObjectGps As New cWpts
        newMapObjectGps.Name = Me.Text & " " & goPublic.GetLanguageValue(897)
        Dim mapObjectIndex As Integer = layer.MapObjects.Add(newMapObjectGps)

        Dim newPoint As cPoint = Nothing
        Dim lon, lat, alt As Double
        Dim s As String = ""

        ' One temporary file path is reused for every row, so the file holds only the current
        ' row's header text when cContent is built from it.
        Dim path As String = goPublic.TemporaryFolder & Me.Text & ".txt"
        For di As Integer = 0 To GridData.SelectedRows.Count - 1
            ' CDbl throws if a LON or LAT cell is empty or not numeric, which ends the loop.
            lon = CDbl(GridData.SelectedRows(di).Cells("LON").Value)
            lat = CDbl(GridData.SelectedRows(di).Cells("LAT").Value)

            alt = goPublic.GetAltitude(100, lon, lat, False)
            newPoint = New cPoint(lon, lat, alt, False)
            newPoint.Name = CStr(GridData.SelectedRows(di).Cells("ID").Value)

            ' The header is looked up by the row's grid index, not by its position di in the
            ' selection.
            s = GetContentHeader(GridData.SelectedRows(di).Index)

            'ADD ATTACHED FILE
            Try 'DELETE OLD FILE FIRST
                If IO.File.Exists(path) Then IO.File.Delete(path)
            Catch ex As Exception
            End Try
            Dim writer As New System.IO.StreamWriter(path, False)
            writer.Write(s)
            writer.Flush()
            writer.Close()

            Dim contentFile As New cContent(path)
            newPoint.Content.Add(contentFile)

            newMapObjectGps.Points.Add(newPoint)
            ' Bounds are widened one point at a time as each point is added.
            newMapObjectGps.PrepareBounds(newPoint)


            goPublic.Progress.Value = di
        Next

        ' The explorer key is built from the three indexes returned by Add; group 2, layer 0 and
        ' object 0 give "I0_2_0_0".
        frmMain.fExplorer.PopulateProject("I0_" & index.ToString & "_" & layerIndex.ToString & "_" & mapObjectIndex.ToString & "", True)

        goPublic.RedrawScreen(False, True, True, False, True)

        ' Marks the project as changed and adds an undo history entry named after this window.
        goPublic.ProjectSaved = False
        goPublic.ProjectDefault = False
        goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(1036, Me.Text))

        goPublic.SetInfoText("", True)
        goPublic.SetProgressBar(0, 0, 0, True)
        frmMain.Cursor = Cursors.Default

    End Sub


    '
    'EXPORT TO FILE
    '
    Private Sub ExportToFile()
        Dim dlgSave As New SaveFileDialog
        dlgSave.Title = goPublic.GetLanguageValue(1030)
        dlgSave.Filter = goPublic.GetLanguageValue(1039)
        dlgSave.FilterIndex = 1
        dlgSave.RestoreDirectory = True
        dlgSave.OverwritePrompt = True

        If dlgSave.ShowDialog(goPublic.GetMainForm) = DialogResult.OK Then
            goPublic.RefreshWindows()
            frmMain.Cursor = Cursors.WaitCursor
            goPublic.SetInfoText(goPublic.GetLanguageValue(1038), False)

            goPublic.SetProgressBar(0, GridData.SelectedRows.Count - 1, 0, False)

            Dim coordName, sec As String
            coordName = ""
            sec = ""
            ' The display coordinate system's names are looked up by the key "T" plus the system
            ' id, "_" and the language, and they head the first columns of the file.
            goPublic.GetCoordSysName("T" & goPublic.MapScreen.DisplayCrdSysId.ToString & "_" & goPublic.Settings.Language, coordName, sec)
            Dim s As String = ""

            ' The writer is created before the Try, so the Finally block disposes it even if a
            ' cell conversion inside the loop throws.
            Dim writer As New System.IO.StreamWriter(dlgSave.FileName, False)
            Try
            s = coordName & "  " & sec & "  " & goPublic.GetLanguageValue(970) & "  "

            Dim attribute As cDbAttribute = Nothing
            ' One header column per attribute in mList, in the same order the row loop reads them.
            For n As Integer = 0 To mList.Count - 1
                attribute = CType(mList(n), cDbAttribute)
                s = s & attribute.Name & "  "
            Next
            writer.WriteLine(s)

            Dim lon, lat As Double
            Dim dtDate As Date = Nothing
            Dim strMap1 As String = ""
            Dim strMap2 As String = ""

            For n As Integer = 0 To GridData.SelectedRows.Count - 1
                lon = CDbl(GridData.SelectedRows(n).Cells("LON").Value)
                lat = CDbl(GridData.SelectedRows(n).Cells("LAT").Value)

                dtDate = CDate(GridData.SelectedRows(n).Cells("DSAVE").Value)

                ' Converts the stored lon/lat into the two text coordinates of the current display
                ' system.
                goPublic.WorldConverter.DisplayConvert(100, goPublic.MapScreen.DisplayCrdSysId, lon, lat, strMap1, strMap2)
                s = strMap1 & ", " & strMap2 & "   " & dtDate.ToString & " "
                For k As Integer = 0 To mList.Count - 1
                    attribute = CType(mList(k), cDbAttribute)
                    ' Attribute cells are named "ATTRID_" plus the attribute id, so id 7 reads
                    ' column ATTRID_7; values are joined with " ; ".
                    s = s & GridData.SelectedRows(n).Cells("ATTRID_" & attribute.Id.ToString).Value.ToString & " ; "
                Next

                ' Only the last character is removed, so "a ; b ; " becomes "a ; b ;".
                s = s.Remove(s.Length - 1, 1)

                writer.WriteLine(s)

                goPublic.Progress.Value = n

            Next

            writer.Flush()
            writer.Close()
            Finally
                writer.Dispose()
            End Try

            goPublic.SetInfoText("", True)
            goPublic.SetProgressBar(0, 0, 0, True)
            frmMain.Cursor = Cursors.Default
        End If

        dlgSave.Dispose()

    End Sub


    Private Sub frmDatabase_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The steps run in order: open the database, restore settings, format the grid, apply the
        ' saved grid layout, then fill it with no search active.
        OpenDatabase()

        'RESTORE GRID CUSTOM SETTINGS 
        LoadSettings()

        FormatGrid()

        GridSet.LoadDataGridSettings(GridData.Name)

        bSearchActive = False
        sLastSQL = "-1"
        PopulateDatabase(GetLastId() - 1)

        UpdateLanguage()

        UpdateWidgets()

        ' Calling the selection handler directly makes the dependent widgets match the grid's
        ' first selection.
        GridData_SelectionChanged(sender, e)

        ' The redraw is skipped while the application itself is still loading.
        If goPublic.LoadingApplication = False Then
            goPublic.RedrawScreen(False, True, True, False, True)
        End If

        frmMain.AddToLoadedForms(Me)

        ' The Windows menu entry is found by the form's Tag; it stays checked while the form is
        ' open and is unchecked in FormClosed.
        Dim tMenu As DotNetMagic.Menus.MenuCommand = goPublic.FindMenuCommand(frmMain.GetWindowsMenu, CType(Me.Tag, String))
        If tMenu IsNot Nothing Then
            tMenu.Checked = True
        End If

    End Sub
    Private Sub frmDatabase_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        ' Errors from closing or disposing are swallowed so that the settings below are still
        ' saved.
        If conn IsNot Nothing Then
            Try
                If conn.State = ConnectionState.Open Then
                    conn.Close()
                End If
                conn.Dispose()
            Catch ex As Exception

            End Try
        End If

        ' SetupSearchResults runs before the grid layout and settings are saved.
        SetupSearchResults()

        'SAVE GRID CUSTOM SETTINGS 
        GridSet.SaveDataGridSettings(GridData)

        SaveSettings()

        frmMain.RemoveFromLoadedForms(CType(Me.Tag, String))

        Dim tMenu As DotNetMagic.Menus.MenuCommand = goPublic.FindMenuCommand(frmMain.GetWindowsMenu, CType(Me.Tag, String))
        If tMenu IsNot Nothing Then
            tMenu.Checked = False
        End If

    End Sub


    '
    'NEW CHECK/UNCHECK
    '
    Private Sub btnNew_PushedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.PushedChanged
        bSearch = btnNew.Pushed
        ' The status panel shows the label followed by True or False.
        sbarNew.Text = goPublic.GetLanguageValue(1034) & " " & bSearch.ToString
        sbarNew.Refresh()
    End Sub

    Private Sub sbarNew_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbarNew.DoubleClick
        ' Unpushing the button raises PushedChanged, which updates bSearch and the panel text.
        If btnNew.Pushed Then btnNew.Pushed = False
    End Sub

    'CLEAR SEARCH DOUBLE CLICK
    Private Sub sbarSearch_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbarSearch.DoubleClick
        frmMain.Cursor = Cursors.WaitCursor
        ' Reloads only when a search result is showing; otherwise the double-click does nothing
        ' but flash the cursor.
        If bSearchActive Then
            bSearchActive = False
            sLastSQL = "-1"
            PopulateDatabase(-1)
            UpdateWidgets()
            goPublic.RedrawScreen(False, True, True, False, True)
        End If
        frmMain.Cursor = Cursors.Default

    End Sub

    Private Sub btnDefine_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        DefineAttributes()
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        RefreshDatabase()
    End Sub


    'SEARCH
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click

        frmMain.Cursor = Cursors.WaitCursor
        Dim dlg As New frmDatabaseSearch
        ' The dialog works on the live connection and the current attribute list; on OK only its
        ' SQL text is kept.
        dlg.ConnDb = conn
        dlg.Attributes = GetAttributeList()
        If dlg.ShowDialog(goPublic.GetMainForm) = Windows.Forms.DialogResult.OK Then
            goPublic.RefreshWindows()

            bSearchActive = True
            sLastSQL = dlg.SQL
            PopulateDatabase(-1)
            UpdateWidgets()

 
            goPublic.RedrawScreen(False, True, True, False, True)

        End If
        dlg.Dispose()
        frmMain.Cursor = Cursors.Default
    End Sub


    Private Sub btnExport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExport.Click
        ' Ignores clicks while the button is disabled.
        If Not btnExport.Enabled Then Exit Sub

        Dim pMenu As New DotNetMagic.Menus.PopupMenu()
        pMenu.Style = DotNetMagic.Common.VisualStyle.IDE2005

        Dim mCmd As DotNetMagic.Menus.MenuCommand = Nothing

        ' Both entries share ExportCommands, which tells them apart by their Tag, "track" or
        ' "file".
        mCmd = New DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(1029), AddressOf ExportCommands)
        mCmd.Tag = "track"
        pMenu.MenuCommands.Add(mCmd)

        mCmd = New DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(1030), AddressOf ExportCommands)
        mCmd.Tag = "file"
        pMenu.MenuCommands.Add(mCmd)

        pMenu.TrackPopup(System.Windows.Forms.Control.MousePosition)

    End Sub

    'SLIDER
    Private Sub btnPanel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The second panel is hidden whenever the slider button is not pushed.
        splitMain.Panel2Collapsed = Not sldPanel.Pushed
    End Sub

    'SAVE AS
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' Save, print preview and print all use wbView's own dialogs.
        wbView.ShowSaveAsDialog()
    End Sub

    'PRINT PREVIEW
    Private Sub btnPrintPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrintPreview.Click
        wbView.ShowPrintPreviewDialog()
    End Sub

    'PRINT
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        wbView.ShowPrintDialog()
    End Sub

End Class
