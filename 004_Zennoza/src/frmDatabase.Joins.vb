Option Strict Off
Option Explicit On

Imports Crownwood.DotNetMagic.Controls.Command

' Names under which frmDatabase's files reach the form's own members, and the few members they call
' that the form did not have.
Partial Public Class frmDatabase

    ' The toolbar's buttons under the names that changeLang and the selection handler use.
    Private ReadOnly Property btnRemove() As ButtonCommand
        Get
            Return btnDelete
        End Get
    End Property

    Private ReadOnly Property btnFind() As ButtonCommand
        Get
            Return btnSearch
        End Get
    End Property

    Private ReadOnly Property btnGoto() As ButtonCommand
        Get
            Return btnEdit
        End Get
    End Property

    ''' <summary>The info button shows and hides the record's panel (LoadSettings sets its Pushed).</summary>
    Private ReadOnly Property sldPanel() As ButtonCommand
        Get
            Return btnInfo
        End Get
    End Property

    ''' <summary>The language texts of PopulateDatabase's error message.</summary>
    Private Enum Msgs
        MsgErrorDb = 976
        MsgError = 972
    End Enum

    ''' <summary>PopulateDatabase's log entries: the step that failed (ErrorNumber), the message and the SQL.</summary>
    Private Sub LogError(ByVal ApplicationName As String, ByVal ApplicationBuild As String, ByVal ErrorNumber As String, ByVal ErrorMessage As String, ByVal ExtraDescription As String)
        goPublic.LogError(ApplicationName, ApplicationBuild, "frmDatabase", "PopulateDatabase", ErrorNumber, ErrorMessage, ExtraDescription, False)
    End Sub

    ''' <summary>The selected record's text in the main status bar.</summary>
    Private Sub SetSbarMessage(ByVal Text As String)
        goPublic.SetInfoText(Text, False)
    End Sub

    ''' <summary>The text of the record in that row ("" where the table has no Text column).</summary>
    Private Function GetGpsName(ByVal RowIndex As Integer) As String
        If Not GridData.Columns.Contains("Text") Then Return ""
        Dim Value As Object = GridData.Rows(RowIndex).Cells("Text").Value
        If Value Is Nothing OrElse IsDBNull(Value) Then Return ""
        Return CStr(Value)
    End Function

    ''' <summary>A column command of the header's menu shows or hides the column named in its Tag.</summary>
    Private Sub PopupMenuHandler(ByVal sender As Object, ByVal e As EventArgs)
        sender.Checked = Not sender.Checked
        GridData.Columns(CStr(sender.Tag)).Visible = sender.Checked
        GridSettings.SaveDataGridSettings(GridData)
    End Sub

    ''' <summary>A click on the map while drawing adds a record there.</summary>
    Private Sub ProcessMapClick(ByVal MouseInfo As DravaRex.MouseInfo)
        AddPoint(MouseInfo)
    End Sub

    ''' <summary>The attributes of the database, as copies whose values the caller may set.</summary>
    Private Function GetUserAttributes() As ArrayList
        Return GetAttributes()
    End Function

    Private Function GetAttributeList() As ArrayList
        Return GetAttributes()
    End Function

    ''' <summary>The record shown in the browser, saved as an HTML file.</summary>
    Private Sub ExportToHtml()
        wbView.ShowSaveAsDialog()
    End Sub

    ''' <summary>The content file of a record: its HTML page.</summary>
    Private Function GetContentHeader(ByVal RowIndex As Integer) As String
        Return PrepareHtmlData(RowIndex)
    End Function

    ''' <summary>The export menu's commands: "track" makes a track of the selected records, "file" writes them to a file.</summary>
    Private Sub ExportCommands(ByVal sender As Object, ByVal e As EventArgs)
        Select Case CStr(sender.Tag)
            Case "track" : CreateNewGroupLayerWithTracks()
            Case "file" : ExportToFile()
        End Select
    End Sub

    ''' <summary>The database is opened by InitDatabase before the form is shown; a form shown without it opens it here.</summary>
    Private Sub OpenDatabase()
        If MyConnection Is Nothing Then InitDatabase()
    End Sub

    ''' <summary>The grid's columns: headers, and the widths, order and visibility saved for them.</summary>
    Private Sub FormatGrid()
        SetupDatabase()
    End Sub

    Private Sub UpdateLanguage()
        changeLang()
    End Sub

    ''' <summary>The status bar's new-record and search states, and the buttons that follow the selection.</summary>
    Private Sub UpdateWidgets()
        NewResult = bSearch
        SearchResult = bSearchActive
        sbarNew.Text = GetLanguageValue(972) & " " & NewResult.ToString
        sbarSearch.Text = GetLanguageValue(973) & " " & SearchResult.ToString
        GridData_SelectionChanged(GridData, EventArgs.Empty)
    End Sub

    ''' <summary>On closing the search is cleared, so the form opens the next time with all records.</summary>
    Private Sub SetupSearchResults()
        bSearchActive = False
        sLastSQL = "-1"
    End Sub

    ''' <summary>The attributes are read again from the database, and the records with them.</summary>
    Private Sub DefineAttributes()
        If LoadAttributes() Then RefreshDatabase()
    End Sub

    Private Sub RefreshDatabase()
        PopulateDatabase(-1)
        UpdateWidgets()
    End Sub

End Class
