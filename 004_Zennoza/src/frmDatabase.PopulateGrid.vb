' Runs the SQL text held in Sql against the SQLite connection and binds the result to GridData
' through a DataView. It then sets column headers, visibility and layout from stored grid
' settings, reapplies the last user sort, and reselects a row by its id. The grid event handlers
' save column layout changes, remember the sort for the next reload, enable buttons from the
' selection, centre the map on a double-clicked row and build a right-click column menu. IsLoading
' is shared by all of them so that events raised while the grid is being rebuilt are ignored. A
' header right-click only builds the popup menu, and the following MouseUp shows it, linked by
' PopupMenuActive.
Imports System.ComponentModel

Imports Microsoft.Win32
Imports System.Data.SQLite
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports Crownwood.DotNetMagic.Common
Imports Crownwood.DotNetMagic.Menus
Imports Crownwood.DotNetMagic.Controls

Partial Public Class frmDatabase
    Inherits Form

    Private ReadOnly Property ConnDB() As SQLiteConnection
        Get
            Return MyConnection
        End Get
    End Property

    ''' <summary>
    ''' True only while PopulateDatabase rebinds and rearranges the grid; handlers check it so their
    ''' work isn't saved or acted on as if the user had changed something.
    ''' </summary>
    Private IsLoading As Boolean

    ''' <summary>
    ''' Column name and ListSortDirection value of the last user sort; PopulateDatabase reapplies
    ''' them only when the name is non-empty and the order is above -1.
    ''' </summary>
    Private SortedCol As String
    Private SortOrder As Integer
    ''' <summary>
    ''' Both flags are only shown in the status bar here, as their Boolean text.
    ''' </summary>
    Private SearchResult As Boolean
    Private NewResult As Boolean
    Private ReadOnly Property GridSettings() As cGridSettings
        Get
            Return mySetting
        End Get
    End Property
    Private ReadOnly Property DbAttributes() As ArrayList
        Get
            Return AttributB
        End Get
    End Property
    ''' <summary>
    ''' Built on a right-click of a column header; PopupMenuActive marks it as waiting so MouseUp
    ''' shows it once.
    ''' </summary>
    Private PopupMenu As PopupMenu
    Private PopupMenuActive As Boolean
    ''' <summary>
    ''' Query text that PopulateDatabase runs; it must be set before that call.
    ''' </summary>
    Private Sql As String

#Region "Populate"

    ''' <summary>
    ''' SelectedId is compared with the first cell of each row, which is the first column the query
    ''' returns; when no row matches, the grid is left with no selection.
    ''' </summary>
    Public Sub PopulateDatabase(ByVal SelectedId As Integer)

        frmMain.Cursor = Cursors.WaitCursor

        SetInfoText(GetLanguageValue(985))

        Dim cmd As SQLiteCommand = Nothing
        Dim adapt As SQLiteDataAdapter = Nothing
        Dim ds As DataSet = Nothing
        Dim view As DataView = Nothing

        ' Each object is created in its own Try so the log entry names the failing step; on
        ' failure the code logs, warns the user and leaves the grid unchanged.
        Try
            cmd = New SQLiteCommand(Sql, ConnDB)
        Catch ex As Exception
            LogError(Script.GetMe, Script.GetMyName, Script.ExOnSql, ex.Message, Sql)
            MessageBox.Show(GetLanguageValue(CInt(Msgs.MsgErrorDb)) & vbNewLine & vbNewLine & GetLanguageValue(CInt(Msgs.MsgError)) & vbNewLine & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End Try

        Try
            adapt = New SQLiteDataAdapter(cmd)
        Catch ex As Exception
            LogError(Script.GetMe, Script.GetMyName, Script.ExOnAPI, ex.Message, Sql)
            MessageBox.Show(GetLanguageValue(CInt(Msgs.MsgErrorDb)) & vbNewLine & vbNewLine & GetLanguageValue(CInt(Msgs.MsgError)) & vbNewLine & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End Try

        Try
            ds = New DataSet("DATA")
        Catch ex As Exception
            LogError(Script.GetMe, Script.GetMyName, Script.ExOnNew, ex.Message, Sql)
            MessageBox.Show(GetLanguageValue(CInt(Msgs.MsgErrorDb)) & vbNewLine & vbNewLine & GetLanguageValue(CInt(Msgs.MsgError)) & vbNewLine & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End Try

        Try
            ' Fill is the step that actually runs the query; its failure path also disposes what
            ' was built and restores the cursor.
            adapt.Fill(ds)
        Catch ex As Exception
            LogError(Script.GetMe, Script.GetMyName, Script.ExOnAPI, ex.Message, Sql)
            MessageBox.Show(GetLanguageValue(CInt(Msgs.MsgErrorDb)) & vbNewLine & vbNewLine & GetLanguageValue(CInt(Msgs.MsgError)) & vbNewLine & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ds.Dispose()
            adapt.Dispose()
            cmd.Dispose()
            frmMain.Cursor = Cursors.Default
            Exit Sub
        End Try

        Try
            ' Only the first result table is shown.
            view = New DataView(ds.Tables(0))
        Catch ex As Exception
            LogError(Script.GetMe, Script.GetMyName, Script.ExOnNew, ex.Message, Sql)
            MessageBox.Show(GetLanguageValue(CInt(Msgs.MsgErrorDb)) & vbNewLine & vbNewLine & GetLanguageValue(CInt(Msgs.MsgError)) & vbNewLine & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End Try

        ' Set before binding because DataSource, SetupDatabase and Sort raise column and sort
        ' events that would otherwise overwrite the saved settings and sort state.
        IsLoading = True
        GridData.SuspendLayout()
        GridData.DataSource = view

        SetupDatabase()

        If SortedCol <> "" And SortOrder > -1 Then
            For i As Integer = 0 To GridData.ColumnCount - 1
                If GridData.Columns.Item(i).Name = SortedCol Then
                    ' The stored Integer is cast straight to ListSortDirection, so 0 sorts
                    ' ascending and 1 descending.
                    GridData.Sort(GridData.Columns(i), CType(SortOrder, System.ComponentModel.ListSortDirection))
                    Exit For
                End If
            Next
        End If

        GridData.ResumeLayout()
        GridData.Refresh()
        GridData.ClearSelection()

        ' A linear scan; the matching row is scrolled to the top of the view and selected, and the
        ' loop stops at the first match.
        For i As Integer = 0 To GridData.RowCount - 1
            If GridData.Rows(i).Cells.Item(0).Value = SelectedId Then
                GridData.FirstDisplayedScrollingRowIndex = i
                GridData.Rows(i).Selected = True
                Exit For
            End If
        Next

        IsLoading = False

        ds.Dispose()
        adapt.Dispose()
        cmd.Dispose()

        ' The row count is passed in as a parameter of the localized text.
        sbarInfo.Text = GetLanguageValue(971, GridData.RowCount.ToString)
        sbarInfo.Refresh()
        sbarNew.Text = GetLanguageValue(972) & " " & NewResult.ToString
        sbarNew.Refresh()
        sbarSearch.Text = GetLanguageValue(973) & " " & SearchResult.ToString
        sbarSearch.Refresh()

        SetInfoText("")

        frmMain.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' id, lat and lon are always hidden. "Text" gets a localized header, and any other column is
    ''' taken to be "att_" plus an attribute id; for example "att_12" becomes "12", and Val gives
    ''' 12, so attribute 12 supplies the header. Stored order, visibility and width are applied only
    ''' when GetColumnValues returns True.
    ''' </summary>
    Private Sub SetupDatabase()

        ' Passed to GetColumnValues for each column; they are copied onto the column only when
        ' that call returns True.
        Dim ColWidth As Integer = -1
        Dim ColVisible As Boolean = False
        Dim ColDisplayIndex As Integer = -1
        Dim col As DataGridViewColumn = Nothing

        For i As Integer = 0 To GridData.Columns.Count - 1

            col = GridData.Columns(i)
            Select Case col.Name
                Case "id", "lat", "lon"
                    col.Visible = False
                Case "Text" : col.HeaderText = GetLanguageValue(970, "", "", "", "", "", "", "")
                    If GridSettings.GetColumnValues(col.Name, ColDisplayIndex, ColVisible, ColWidth) Then
                        col.DisplayIndex = ColDisplayIndex
                        col.Visible = ColVisible
                        col.Width = ColWidth
                    End If
                Case Else
                    ' A name with no leading digits after the prefix is removed gives Val 0, so
                    ' the lookup uses id 0.
                    Dim id As Integer = CInt(Val(col.Name.Replace("att_", "")))
                    Dim att As cDbAttribute = GetDbAttribute(id)
                    If att IsNot Nothing Then
                        col.HeaderText = att.Name
                    End If
                    If GridSettings.GetColumnValues(col.Name, ColDisplayIndex, ColVisible, ColWidth) Then
                        col.DisplayIndex = ColDisplayIndex
                        col.Visible = ColVisible
                        col.Width = ColWidth
                    End If
            End Select

        Next

    End Sub

    ''' <summary>
    ''' Searches the attribute list linearly and returns the first entry with a matching Id, or
    ''' Nothing, in which case the caller keeps the header the grid already has.
    ''' </summary>
    Private Function GetDbAttribute(ByVal id As Integer) As cDbAttribute

        For i As Integer = 0 To DbAttributes.Count - 1
            Dim att As cDbAttribute = CType(DbAttributes.Item(i), cDbAttribute)
            If att.Id = id Then
                Return att
            End If
        Next

        Return Nothing

    End Function

#End Region

#Region "Database - Settings"

    ''' <summary>
    ''' Every user reorder or resize saves the layout of the whole grid at once.
    ''' </summary>
    Private Sub GridData_ColumnDisplayIndexChanged(ByVal sender As Object, ByVal e As DataGridViewColumnEventArgs) Handles GridData.ColumnDisplayIndexChanged
        If IsLoading Then Exit Sub
        GridSettings.SaveDataGridSettings(GridData)
    End Sub

    Private Sub GridData_ColumnWidthChanged(ByVal sender As Object, ByVal e As DataGridViewColumnEventArgs) Handles GridData.ColumnWidthChanged
        If IsLoading Then Exit Sub
        GridSettings.SaveDataGridSettings(GridData)
    End Sub

    Private Sub GridData_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles GridData.CellDoubleClick
        If IsLoading Then Exit Sub
        ' A header double-click gives RowIndex -1, so only data rows centre the map.
        If e.RowIndex < 0 Then Exit Sub
        ' The coordinates come from the hidden lat and lon columns, which SetupDatabase keeps in
        ' the grid.
        Dim Lat As Double = GridData.Rows(e.RowIndex).Cells("lat").Value
        Dim Lon As Double = GridData.Rows(e.RowIndex).Cells("lon").Value
        CenterMap(100, Lat, Lon, True)
    End Sub

    ''' <summary>
    ''' Edit, remove and export are enabled only while at least one row is selected, and the status
    ''' bar then shows GetGpsName for the first selected row.
    ''' </summary>
    Private Sub GridData_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles GridData.SelectionChanged
        If GridData.RowCount < 1 Then
            btnEdit.Enabled = False
            btnRemove.Enabled = False
            btnExport.Enabled = False
            SetSbarMessage("")
            Exit Sub
        End If
        If GridData.SelectedRows Is Nothing Then
            btnEdit.Enabled = False
            btnRemove.Enabled = False
            btnExport.Enabled = False
            SetSbarMessage("")
            Exit Sub
        End If
        If GridData.SelectedRows.Count > 0 Then
            btnEdit.Enabled = True
            btnRemove.Enabled = True
            btnExport.Enabled = True
            SetSbarMessage(GetGpsName(GridData.SelectedRows(0).Index))
            Exit Sub
        End If
        btnEdit.Enabled = False
        btnRemove.Enabled = False
        btnExport.Enabled = False
        SetSbarMessage("")
    End Sub

    ''' <summary>
    ''' Records the user's sort so the next PopulateDatabase can restore it; SortOrder.None matches
    ''' neither test, so the previous direction is kept.
    ''' </summary>
    Private Sub GridData_Sorted(ByVal sender As Object, ByVal e As EventArgs) Handles GridData.Sorted
        If IsLoading Then Exit Sub
        If GridData.SortedColumn IsNot Nothing Then SortedCol = GridData.SortedColumn.Name
        If GridData.SortOrder = Windows.Forms.SortOrder.Ascending Then SortOrder = ListSortDirection.Ascending
        If GridData.SortOrder = Windows.Forms.SortOrder.Descending Then SortOrder = ListSortDirection.Descending
    End Sub

    ''' <summary>
    ''' Only a right-click builds the menu, which has one entry per column except id, lat and lon.
    ''' Each entry is checked when its column is visible, and its Tag holds the column name for
    ''' PopupMenuHandler. The menu is not shown here.
    ''' </summary>
    Private Sub GridData_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles GridData.ColumnHeaderMouseClick
        If IsLoading Then Exit Sub
        If e.Button <> Windows.Forms.MouseButtons.Right Then Exit Sub
        frmMain.Cursor = Cursors.WaitCursor

        PopupMenu = New PopupMenu
        PopupMenu.Style = VisualStyle.Office2007Blue

        Dim Cmd As MenuCommand = Nothing

        For i As Integer = 0 To GridData.ColumnCount - 1
            Select Case GridData.Columns(i).Name
                Case "id", "lat", "lon" : Continue For
            End Select
            Cmd = New MenuCommand(GridData.Columns(i).HeaderText, AddressOf PopupMenuHandler)
            Cmd.Checked = GridData.Columns(i).Visible
            Cmd.Tag = GridData.Columns(i).Name
            PopupMenu.MenuCommands.Add(Cmd)
        Next

        PopupMenuActive = True

        frmMain.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Shows a built, non-empty, pending menu at the mouse position converted to screen
    ''' coordinates, then clears the flag so later mouse-ups don't open it again.
    ''' </summary>
    Private Sub GridData_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles GridData.MouseUp
        If PopupMenu Is Nothing Then Exit Sub
        If PopupMenu.MenuCommands.Count < 1 Then Exit Sub
        If Not PopupMenuActive Then Exit Sub
        PopupMenu.TrackPopup(sender.PointToScreen(New Point(e.X, e.Y)))
        PopupMenuActive = False
    End Sub

#End Region

End Class
