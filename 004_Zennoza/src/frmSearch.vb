' Provides a tool window with three tabs: a name search over a SQLite search database, an extended
' search tab that stays only when scripting is enabled, and a jump that centers the map on typed
' coordinates. On load the form restores its settings, builds a map group with a result layer and
' a jump layer, and fills the database list. Choosing a database reopens the single shared
' connection, reloads the data types and per-database limits, and enables the search button only
' on success. SearchAction then queries by name prefix, optional type and optional visible area,
' filling the result list and, when drawing is on, the result layer through CreateMapObject.
' Window messages, command keys and closing go to frmMain, and on dispose the chosen database key
' and check box states are saved in the fixed order LoadSettingsEx reads back.
Imports System.Math
Imports QuoData

Public Class frmSearch
    Public AllowShowAll As Boolean = True
    Public AllowHideAll As Boolean = True

    ''' <summary>
    ''' Public flags for the map, draw and system message kinds: this form sets map and system to
    ''' True and draw to False, and MapMessage and SystemMessage are its entry points for those
    ''' kinds.
    ''' </summary>
    Public ReceiveMapMessages As Boolean = True
    Public ReceiveDrawMessages As Boolean = False
    Public ReceiveSystemMessages As Boolean = True

    ''' <summary>
    ''' The one connection shared by LoadSearchDatabase and SearchAction; CloseDatabase releases it
    ''' and sets it to Nothing before each new open.
    ''' </summary>
    Private mSearchConnection As System.Data.SQLite.SQLiteConnection = Nothing


    ''' <summary>
    ''' Group created in Prepare and added to goPublic.AppGroups; it owns the result layer and the
    ''' jump layer.
    ''' </summary>
    Private mSearchGroup As cGroup

    ''' <summary>
    ''' Holds the map objects of the last search. Its visibility follows chkDrawSearchResult, and
    ''' SearchAction builds objects only while it is visible.
    ''' </summary>
    Private mSearchLayer As cLayer
    ''' <summary>
    ''' Holds jump markers; its visibility follows JumpDrawOnMapCheckBox.
    ''' </summary>
    Private mJumpLayer As cLayer
    ''' <summary>
    ''' Key from settings slot 0; LoadQuoSearchDatabase compares it with each database Key to
    ''' reselect the saved database.
    ''' </summary>
    Private mSearchDatabaseKey As String

    ''' <summary>
    ''' Per-database values read from the Settings table: the row cap for one search and the
    ''' background colour and size given to area objects. LoadSearchDatabase resets them to these
    ''' same defaults before each read, so values from a previously opened database never carry
    ''' over.
    ''' </summary>
    Private mMaxResult As Integer = 1000
    Private mSymbolBgColor As Color = Color.Green
    Private mSymbolBgSize As Integer = 200

    Private mESearchGroup As cGroup = Nothing
    Private mESearchLayer As cLayer = Nothing
    Private mESearchLayerEx As cLayer = Nothing

    ''' <summary>
    ''' Double buffering and user painting are switched on before the designer builds the controls,
    ''' which reduces flicker when the form repaints.
    ''' </summary>
    Sub New()
        SetStyle(ControlStyles.DoubleBuffer, True)
        SetStyle(ControlStyles.UserPaint, True)
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Each window message goes first to the main form's shared handler, then through normal
    ''' base-class processing.
    ''' </summary>
    <System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
        Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        frmMain.ProcessWindowMessage(Me, m)
        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' Command keys are passed to the main form's keyboard handler, so it sees them while this
    ''' window has focus.
    ''' </summary>
    <System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal KeyData As System.Windows.Forms.Keys) As Boolean
        frmMain.ProcessKeyborad(Me, msg, KeyData)
    End Function

#Region "MAP messages"
    ''' <summary>
    ''' Receives map mouse events; this form acts on none of them.
    ''' </summary>
    Public Sub MapMessage(ByVal MouseAction As Integer, ByVal MouseButton As System.Windows.Forms.MouseButtons, _
        ByVal MouseInfo As Object, ByVal g As Graphics)
    End Sub

    ''' <summary>
    ''' Reports no drawing in progress, so a caller asking this form never finds an active drawing
    ''' tool.
    ''' </summary>
    Public Function IsDrawingActive() As Boolean
        Return False
    End Function

#End Region

#Region "SYSTEM messages"
    Public Sub SystemMessage(ByVal MsgType As String, Optional ByVal ValueString As String = "", Optional ByVal ValueObject As Object = Nothing)
        Select Case MsgType
            Case "ACTIVE_MAP"
            Case "CENTER_MAP"
            Case "ACTIVE_CRDSYS"
                Select Case CInt(ValueObject)
                    Case 1
                    Case 2
                    Case 3
                    Case 4
                    Case 5
                End Select
        End Select
    End Sub
#End Region

    ''' <summary>
    ''' Passes False for all four flags of EnableEdit.
    ''' </summary>
    Public Sub PrepareEdit()
        goPublic.Edit.EnableEdit(False, False, False, False)
    End Sub

    ''' <summary>
    ''' Fills captions, tab titles and tooltips from the language table by numeric key; both search
    ''' tabs share the keys for the search button and the check box captions. LoadSearchDatabase may
    ''' later replace the data type and name captions with text from the open database, so this must
    ''' run before a database is loaded.
    ''' </summary>
    Private Sub SetLanguage()
        Text = goPublic.GetLanguageValue(921)
        tabSearch.Title = goPublic.GetLanguageValue(921)
        tabESearch.Title = goPublic.GetLanguageValue(1334)
        tabJumpToCoordinate.Title = goPublic.GetLanguageValue(571)

        lbSearchDatabase.Text = goPublic.GetLanguageValue(1000)
        lbSearchDataType.Text = goPublic.GetLanguageValue(1001)
        lbSearchName.Text = goPublic.GetLanguageValue(1002)
        lbSearchResult.Text = goPublic.GetLanguageValue(1003)

        btnSearch.Text = goPublic.GetLanguageValue(1004)
        chkSearchVisibleAreaOnly.Text = goPublic.GetLanguageValue(1010)
        chkDrawSearchResult.Text = goPublic.GetLanguageValue(1014)
        chkDrawLabels.Text = goPublic.GetLanguageValue(1172)

        lbESearchInfo.Text = goPublic.GetLanguageValue(1340)
        lbESearchTables.Text = goPublic.GetLanguageValue(1367)
        lbESearchCategories.Text = goPublic.GetLanguageValue(1368)
        lbESearchValue.Text = goPublic.GetLanguageValue(1369)
        lbESearchResult.Text = goPublic.GetLanguageValue(1370)
        btnESearch.Text = goPublic.GetLanguageValue(1004)

        ttMain.SetToolTip(btnGeometry, goPublic.GetLanguageValue(1364))
        ttMain.SetToolTip(btnContent, goPublic.GetLanguageValue(1365))
        ttMain.SetToolTip(btnAddToProject, goPublic.GetLanguageValue(1366))

        chkESearchVisibleAreaOnly.Text = goPublic.GetLanguageValue(1010)
        chkDrawESearchResult.Text = goPublic.GetLanguageValue(1014)
        chkESearchDrawLabels.Text = goPublic.GetLanguageValue(1172)
        lbESearchResultInfo.Text = goPublic.GetLanguageValue(1363)


        lbCrdSys.Text = goPublic.GetLanguageValue(232)
        btnJump.Text = goPublic.GetLanguageValue(1335)
    End Sub


#Region "SETTINGS"
    ''' <summary>
    ''' Reads back the list written by SaveSettingsEx by position rather than by Name: slot 0 is the
    ''' database key, 1 to 3 are the search tab check boxes and 4 to 6 the extended tab ones. A
    ''' shorter list leaves later controls at their designer values, a Nothing entry becomes an
    ''' empty setting, and stored text such as "True" converts to Boolean on assignment. Any failure
    ''' is logged and skips the remaining slots.
    ''' </summary>
    Private Sub LoadSettingsEx()
        Dim s As New cSettings.sSetting
        Dim nS As Object

        Dim sArray As ArrayList = Nothing
        If (goPublic.Settings.LoadFormSettingsEx(Me.Name, sArray)) Then
            Try
                If (sArray.Count > 0) Then
                    nS = sArray(0)
                    If (IsNothing(nS)) Then
                        nS = New cSettings.sSetting
                    End If

                    s = nS
                    mSearchDatabaseKey = s.Value
                End If
                If (sArray.Count > 1) Then
                    nS = sArray(1)
                    If (IsNothing(nS)) Then
                        nS = New cSettings.sSetting
                    End If

                    s = nS
                    chkSearchVisibleAreaOnly.Checked = s.Value
                End If
                If (sArray.Count > 2) Then
                    nS = sArray(2)
                    If (IsNothing(nS)) Then
                        nS = New cSettings.sSetting
                    End If

                    s = nS
                    chkDrawSearchResult.Checked = s.Value
                End If
                If (sArray.Count > 3) Then
                    nS = sArray(3)
                    If (IsNothing(nS)) Then
                        nS = New cSettings.sSetting
                    End If

                    s = nS
                    chkDrawLabels.Checked = s.Value
                End If

                If (sArray.Count > 4) Then
                    nS = sArray(4)
                    If (IsNothing(nS)) Then
                        nS = New cSettings.sSetting
                    End If

                    s = nS
                    chkESearchVisibleAreaOnly.Checked = s.Value
                End If
                If (sArray.Count > 5) Then
                    nS = sArray(5)
                    If (IsNothing(nS)) Then
                        nS = New cSettings.sSetting
                    End If

                    s = nS
                    chkDrawESearchResult.Checked = s.Value
                End If
                If (sArray.Count > 6) Then
                    nS = sArray(6)
                    If (IsNothing(nS)) Then
                        nS = New cSettings.sSetting
                    End If

                    s = nS
                    chkESearchDrawLabels.Checked = s.Value
                End If
            Catch ex As Exception
                goPublic.LogError(goPublic.Script.GetActualMethod, goPublic.Script.GetActualFunction, "", "", "", ex.Message, "", False)
            End Try

            ' Set here as well as in the CheckedChanged handlers, because assigning an unchanged
            ' Checked value raises no event.
            chkDrawLabels.Enabled = chkDrawSearchResult.Checked
            chkESearchDrawLabels.Enabled = chkDrawESearchResult.Checked
        End If
    End Sub

    ''' <summary>
    ''' Writes seven settings in the fixed order LoadSettingsEx reads by position, so adding or
    ''' moving an entry here needs the same change there. Booleans are stored through ToString, and
    ''' with no database selected an empty key is saved.
    ''' </summary>
    Private Sub SaveSettingsEx()
        Dim s As New cSettings.sSetting
        Dim sArray As New ArrayList

        Dim cds As cQuoSearch
        cds = cmbSearchDatabase.SelectedItem
        If Not (cds Is Nothing) Then
            s.Name = "Search_Database"
            s.Value = cds.Key
            sArray.Add(s)
        Else
            s.Name = "Search_Database"
            s.Value = ""
            sArray.Add(s)
        End If
        s.Name = "Search_VisibleAreaOnly"
        s.Value = chkSearchVisibleAreaOnly.Checked.ToString
        sArray.Add(s)
        s.Name = "Search_DrawResult"
        s.Value = chkDrawSearchResult.Checked.ToString
        sArray.Add(s)
        s.Name = "Search_DrawLabels"
        s.Value = chkDrawLabels.Checked.ToString
        sArray.Add(s)

        s.Name = "Search_EVisibleAreaOnly"
        s.Value = chkESearchVisibleAreaOnly.Checked.ToString
        sArray.Add(s)
        s.Name = "Search_EDrawResult"
        s.Value = chkDrawESearchResult.Checked.ToString
        sArray.Add(s)
        s.Name = "Search_EDrawLabels"
        s.Value = chkESearchDrawLabels.Checked.ToString
        sArray.Add(s)

        goPublic.Settings.SaveFormSettingsEx(Me.Name, sArray)
    End Sub
#End Region

    ''' <summary>
    ''' Order matters: settings come first so the saved key and the draw check boxes are known, then
    ''' captions, then Prepare, which takes layer visibility from those boxes and reselects the
    ''' saved database. Coordinate systems are filled last.
    ''' </summary>
    Private Sub myFormLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        pnlESearchInfo.Dock = DockStyle.Fill
        pnlESearchInfo.Visible = True
        lbESearchInfo.Dock = DockStyle.Fill

        ' The extended search tab is removed when scripting is off.
        If (goPublic.Script.Enabled = False) Then
            tabSearchMain.TabPages.Remove(tabESearch)
        End If

        LoadSettingsEx()

        SetLanguage()

        tabSearchMain.TabPages(0).Selected = True
        Prepare()

        PrepareJumpToCoordinate()
    End Sub

    ''' <summary>
    ''' Lays out all three tabs by hand with an 11-pixel margin. On the search tab the three check
    ''' boxes stack upward from the bottom edge, 6 pixels apart, and the result list takes the
    ''' height left above them; a box whose top would fall above the list's top is hidden instead of
    ''' overlapping it.
    ''' </summary>
    Private Sub mySizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        lbSearchDatabase.Left = 11
        lbSearchDataType.Left = 11
        lbSearchName.Left = 11
        lbSearchResult.Left = 11

        cmbSearchDatabase.Left = 11
        cmbSearchDatabase.Width = tabSearch.ClientSize.Width - cmbSearchDatabase.Left * 2
        cmbSearchDataType.Left = 11
        cmbSearchDataType.Width = tabSearch.ClientSize.Width - cmbSearchDataType.Left * 2

        btnSearch.Left = tabSearch.ClientSize.Width - (btnSearch.Width + 11)

        txtSearchName.Left = 11
        ' The text box starts at the margin and ends 6 pixels left of the search button.
        txtSearchName.Width = btnSearch.Left - 17

        lbSearchCount.Left = tabSearch.ClientSize.Width - (lbSearchCount.Width + 11)
        lstSearchResult.Width = tabSearch.ClientSize.Width - lstSearchResult.Left * 2

        chkDrawLabels.Top = tabSearch.ClientSize.Height - (chkDrawLabels.Height + 6)
        chkDrawSearchResult.Top = chkDrawLabels.Top - (chkDrawSearchResult.Height + 6)
        chkSearchVisibleAreaOnly.Top = chkDrawSearchResult.Top - (chkSearchVisibleAreaOnly.Height + 6)

        ' For example, with a client height of 400, boxes 17 high and the list at top 120, the
        ' boxes sit at 377, 354 and 331, and the list becomes 331 - 126 = 205 high.
        lstSearchResult.Height = chkSearchVisibleAreaOnly.Top - (lstSearchResult.Top + 6)
        If (chkSearchVisibleAreaOnly.Top < lstSearchResult.Top) Then
            chkSearchVisibleAreaOnly.Visible = False
        Else
            chkSearchVisibleAreaOnly.Visible = True
        End If

        If (chkDrawSearchResult.Top < lstSearchResult.Top) Then
            chkDrawSearchResult.Visible = False
        Else
            chkDrawSearchResult.Visible = True
        End If

        If (chkDrawLabels.Top < lstSearchResult.Top) Then
            chkDrawLabels.Visible = False
        Else
            chkDrawLabels.Visible = True
        End If

        lbESearchTables.Left = 11
        lbESearchCategories.Left = 11
        lbESearchValue.Left = 11
        lbESearchResult.Left = 11
        lbESearchResultInfo.Left = 11
        ' On the extended tab the info label sits 11 pixels above the bottom, the three buttons
        ' stack upward from it, and the result list reaches down to the bottom of the lowest
        ' button; captions stay at 11 while inputs start at 80.
        lbESearchResultInfo.Top = tabESearch.ClientSize.Height - (lbESearchResultInfo.Height + 11)


        btnAddToProject.Left = 11
        btnAddToProject.Top = lbESearchResultInfo.Top - btnAddToProject.Height - 11
        btnContent.Left = 11
        btnContent.Top = btnAddToProject.Top - btnContent.Height - 11
        btnGeometry.Left = 11
        btnGeometry.Top = btnContent.Top - btnGeometry.Height - 11

        cmbSearchTables.Left = 80
        cmbSearchTables.Width = tabESearch.ClientSize.Width - (cmbSearchTables.Left + 11)
        lbSerachTableInfo.Left = 80
        lbSerachTableInfo.Width = cmbSearchTables.Width
        lbSearchTableUrl.Left = 80
        cmbSearchCategories.Left = 80
        cmbSearchCategories.Width = cmbSearchTables.Width
        txtSearchValue.Left = 80
        txtSearchValue.Width = cmbSearchTables.Width

        chkESearchVisibleAreaOnly.Left = 80
        chkDrawESearchResult.Left = 80
        chkESearchDrawLabels.Left = 80
        btnESearch.Left = tabESearch.ClientSize.Width - (btnESearch.Width + 11)
        btnESearchClear.Left = btnESearch.Left - (btnESearchClear.Width + 11)

        lstESearchResult.Left = 80
        lstESearchResult.Width = cmbSearchCategories.Width
        lstESearchResult.Height = btnAddToProject.Bottom - lstESearchResult.Top


        lbCrdSys.Left = 11
        cmbCrdSys.Left = 11
        cmbCrdSys.Width = tabJumpToCoordinate.ClientSize.Width - cmbCrdSys.Left * 2

        lbX.Left = 11
        lbFormatX.Left = lbX.Left
        txtX.Left = 11
        ' Half the tab width minus one and a half margins leaves room for both boxes and the gap:
        ' at a client width of 300 this is 150 - 16.5 = 133.5, stored as 134 in the Integer Width,
        ' and txtY then starts at 11 + 134 + 11 = 156.
        txtX.Width = tabJumpToCoordinate.ClientSize.Width / 2 - txtX.Left * 1.5
        lbY.Left = txtX.Left + txtX.Width + 11
        lbFormatY.Left = lbY.Left
        txtY.Left = lbY.Left
        txtY.Width = txtX.Width

        btnJump.Left = 11
    End Sub

    ''' <summary>
    ''' Closing is handed to the main form together with its FormClosingEventArgs.
    ''' </summary>
    Private Sub myClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        frmMain.ChildClosing(sender, e)
    End Sub

    Private Sub myClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    End Sub


    ''' <summary>
    ''' Settings are written on Disposed, covering both the generic form settings and the seven
    ''' search entries.
    ''' </summary>
    Private Sub myDisposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        goPublic.Settings.SaveFormSettings(Me)

        SaveSettingsEx()
    End Sub

    ''' <summary>
    ''' Public entry that reloads the selected database; the search button is enabled only when
    ''' loading succeeded.
    ''' </summary>
    Public Sub OpenDatabase()
        btnSearch.Enabled = LoadSearchDatabase(cmbSearchDatabase.SelectedItem)
    End Sub

    ''' <summary>
    ''' With no connection open only the field is cleared; errors from Close or Dispose are logged
    ''' rather than raised.
    ''' </summary>
    Public Sub CloseDatabase()
        Try
            If mSearchConnection IsNot Nothing Then
                mSearchConnection.Close()
                mSearchConnection.Dispose()
            End If
            mSearchConnection = Nothing
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.GetActualMethod, goPublic.Script.GetActualFunction, "", "", "", ex.Message, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the group and both layers before LoadQuoSearchDatabase, because selecting a database
    ''' there raises SelectedIndexChanged, and LoadSearchDatabase then calls RefreshSearchResult,
    ''' which reads mSearchLayer.
    ''' </summary>
    Private Sub Prepare()
        mSearchGroup = New cGroup
        mSearchGroup.Animated = False
        mSearchGroup.AppGroupPrint = True
        ' The group is registered with goPublic.AppGroups so the map draws both layers.
        goPublic.AppGroups.Add(mSearchGroup)

        mSearchLayer = New cLayer
        ' Initial visibility comes from the check box states restored by LoadSettingsEx.
        mSearchLayer.Visible = chkDrawSearchResult.Checked
        mSearchGroup.Layers.Add(mSearchLayer)

        mJumpLayer = New cLayer
        mJumpLayer.Visible = JumpDrawOnMapCheckBox.Checked
        mSearchGroup.Layers.Add(mJumpLayer)

        LoadQuoSearchDatabase()
    End Sub

    ''' <summary>
    ''' Lists every database in goPublic.SearchDbs and selects the one whose Key equals the saved
    ''' key; if several match, the last wins. With no match nothing is selected and no database load
    ''' runs.
    ''' </summary>
    Private Sub LoadQuoSearchDatabase()
        Dim iIndex As Integer = -1
        cmbSearchDatabase.BeginUpdate()
        cmbSearchDatabase.Items.Clear()

        Dim cd As cQuoSearch = Nothing
        For i As Integer = 0 To goPublic.SearchDbs.Count - 1
            cd = goPublic.SearchDbs(i)
            cmbSearchDatabase.Items.Add(cd)
            If cd.Key = mSearchDatabaseKey Then
                iIndex = i
            End If
        Next

        cmbSearchDatabase.EndUpdate()
        If (cmbSearchDatabase.Items.Count > 0 And iIndex > -1) Then
            cmbSearchDatabase.SelectedIndex = iIndex
        End If
    End Sub

    ''' <summary>
    ''' Resets the search controls, closes any open connection, opens the database file with SQLite
    ''' and reads two tables. Returns True only when the open and both reads succeed; a Nothing
    ''' argument or any failure returns False, and failures are logged and shown in a message box.
    ''' Every path leaves through EndOfFunction, which restores the cursor and info text.
    ''' </summary>
    Private Function LoadSearchDatabase(ByVal cd As cQuoSearch) As Boolean
        frmMain.Cursor = Cursors.WaitCursor
        goPublic.SetInfoText(goPublic.GetLanguageValue(1008), False)

        LoadSearchDatabase = False
        cmbSearchDataType.Items.Clear()
        txtSearchName.Text = ""
        ' True lets the clear redraw the map when the visible layer still holds objects from the
        ' previous database.
        RefreshSearchResult(True)

        CloseDatabase()

        If (cd Is Nothing) Then
            GoTo EndOfFunction
        End If

        Try
            mSearchConnection = New System.Data.SQLite.SQLiteConnection
            ' The file is DataFolder plus the database name with ".dat" added, e.g. a Database of
            ' "places" opens "places.dat" in that folder.
            mSearchConnection.ConnectionString = "Data Source=" + goPublic.Settings.DataFolder + "\" + cd.Database + ".dat"
            mSearchConnection.Open()
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.GetActualMethod, goPublic.Script.GetActualFunction, "", "", "", ex.Message, cd.Database, False)
            MessageBox.Show(goPublic.GetLanguageValue(1005, cd.Name), goPublic.Script.GetActualMethod + goPublic.GetLanguageValue(1006), MessageBoxButtons.OK, MessageBoxIcon.Error)
            LoadSearchDatabase = False
            GoTo EndOfFunction
        End Try

        Dim sSelect As String = ""
        Dim sCom As System.Data.SQLite.SQLiteCommand = Nothing
        Dim sDR As System.Data.SQLite.SQLiteDataReader = Nothing
        Try
            'relation table
            sSelect = "Select * From OUTP_DataType_" + goPublic.Settings.Language
            sCom = New System.Data.SQLite.SQLiteCommand(sSelect, mSearchConnection)
            cmbSearchDataType.BeginUpdate()
            sDR = sCom.ExecuteReader()
            cmbSearchDataType.Items.Clear()
            ' The first entry is an any-type choice with ItemData -1; SearchAction filters on
            ' DATATYPEID only for values above 0, so this entry searches every type.
            cmbSearchDataType.Items.Add(New cListItem(goPublic.GetLanguageValue(1007), -1))
            While sDR.Read
                ' Each row gives a caption from the VALUE_ column for the current language, e.g.
                ' VALUE_EN for language EN, and keeps DATATYPEID as ItemData.
                cmbSearchDataType.Items.Add(New cListItem(sDR.GetString(sDR.GetOrdinal("VALUE_" + goPublic.Settings.Language)), sDR.GetInt32(sDR.GetOrdinal("DATATYPEID"))))
            End While
            sDR.Close()
            sDR.Dispose()
            sCom.Dispose()
            cmbSearchDataType.SelectedIndex = 0
            cmbSearchDataType.EndUpdate()
        Catch ex As Exception
            If sDR IsNot Nothing Then
                sDR.Close()
                sDR.Dispose()
            End If
            If sCom IsNot Nothing Then
                sCom.Dispose()
            End If
            cmbSearchDataType.EndUpdate()
            goPublic.LogError(goPublic.Script.GetActualMethod, goPublic.Script.GetActualFunction, "", "", "", ex.Message, cd.Database, False)
            MessageBox.Show(goPublic.GetLanguageValue(1005, cd.Name), goPublic.Script.GetActualMethod + goPublic.GetLanguageValue(1006), MessageBoxButtons.OK, MessageBoxIcon.Error)
            LoadSearchDatabase = False
            GoTo EndOfFunction
        End Try

        'settings table
        mMaxResult = 1000
        mSymbolBgColor = Color.Green
        mSymbolBgSize = 200

        Try
            sSelect = "Select * From Settings"
            sCom = New System.Data.SQLite.SQLiteCommand(sSelect, mSearchConnection)
            sDR = sCom.ExecuteReader()

            ' Rows are matched by NAME; unknown names are ignored and missing ones keep the
            ' defaults set above. Each value is read from the column of the current language.
            While sDR.Read
                Select Case sDR.GetString(sDR.GetOrdinal("NAME"))
                    Case "Column_Data_Type"
                        lbSearchDataType.Text = sDR.GetString(sDR.GetOrdinal("VALUE" + "_" + goPublic.Settings.Language))
                    Case "Column_Name"
                        lbSearchName.Text = sDR.GetString(sDR.GetOrdinal("VALUE" + "_" + goPublic.Settings.Language))
                    Case "MaxResult"
                        Try
                            ' Val takes the leading number of the text, so "500" gives 500, while
                            ' text without leading digits gives 0, which the check below turns
                            ' back into 1000.
                            mMaxResult = Val(sDR.GetString(sDR.GetOrdinal("VALUE" + "_" + goPublic.Settings.Language)))
                        Catch ex As Exception
                            mMaxResult = 1000
                        End Try
                        If (mMaxResult < 1) Then
                            mMaxResult = 1000
                        End If
                    Case "Result_Symbol_Bg_Color"
                        Try
                            ' The number is passed to FromArgb as a packed ARGB integer; a failed
                            ' conversion falls back to green.
                            mSymbolBgColor = System.Drawing.Color.FromArgb(Val(sDR.GetString(sDR.GetOrdinal("VALUE" + "_" + goPublic.Settings.Language))))
                        Catch ex As Exception
                            mSymbolBgColor = Color.Green
                        End Try
                    Case "Result_Symbol_Bg_Size"
                        Try
                            ' A failed conversion keeps the default of 200.
                            mSymbolBgSize = Val(sDR.GetString(sDR.GetOrdinal("VALUE" + "_" + goPublic.Settings.Language)))
                        Catch ex As Exception
                            mSymbolBgSize = 200
                        End Try
                End Select
            End While

            sDR.Close()
            sDR.Dispose()
            sCom.Dispose()
        Catch ex As Exception
            If sDR IsNot Nothing Then
                sDR.Close()
                sDR.Dispose()
            End If
            If sCom IsNot Nothing Then
                sCom.Dispose()
            End If
            goPublic.LogError(goPublic.Script.GetActualMethod, goPublic.Script.GetActualFunction, "", "", "", ex.Message, cd.Database, False)
            MessageBox.Show(goPublic.GetLanguageValue(1005, cd.Name), goPublic.Script.GetActualMethod + goPublic.GetLanguageValue(1006), MessageBoxButtons.OK, MessageBoxIcon.Error)
            LoadSearchDatabase = False
            GoTo EndOfFunction
        End Try

        LoadSearchDatabase = True

EndOfFunction:
        goPublic.SetInfoText("", True)
        frmMain.Cursor = Cursors.Default
    End Function

    ''' <summary>
    ''' Runs one search on the open connection, filling the result list and, when visible, the
    ''' result layer. btnSearch doubles as a guard: it is disabled when no database loaded and while
    ''' this method runs, so calls from Enter, the button or typing are ignored then. Reading stops
    ''' at mMaxResult rows, after one row when the database is neither activated nor subscribed, or
    ''' when Escape is held, which discards everything read so far.
    ''' </summary>
    Private Sub SearchAction()
        If (btnSearch.Enabled = False) Then
            Exit Sub
        End If
        frmMain.Cursor = Cursors.WaitCursor
        goPublic.SetInfoText(goPublic.GetLanguageValue(1009), False)

        btnSearch.Enabled = False
        Dim iKey As Short = GetAsyncKeyState(Keys.Escape)

        ' Clears the previous list and layer without a redraw, because the map is redrawn once at
        ' the end.
        RefreshSearchResult(False)

        Dim iMax As Integer = 0
        Dim cds As cQuoSearch = cmbSearchDatabase.SelectedItem
        Dim iDataType As Integer = Val(CType(cmbSearchDataType.SelectedItem, cListItem).ItemData)
        ' The trailing % turns LIKE into a prefix match and commas are removed: "  Sa,n " becomes
        ' "San%".
        Dim sName As String = Trim(txtSearchName.Text) + "%"
        sName = sName.Replace(",", "")

        Dim X1 As Double, Y1 As Double, X2 As Double, Y2 As Double
        If (chkSearchVisibleAreaOnly.Checked = True) Then
            ' Both screen corners are converted from the map's current system to system 100 and
            ' shifted by the database's CoordValue, so they compare directly with the stored X and
            ' Y columns; results are shifted back by the same amount below.
            goPublic.WorldConverter.MathConvert(goPublic.MapScreen.CrdSysId, 100, goPublic.MapScreen.X1, goPublic.MapScreen.Y1, X1, Y1)
            goPublic.WorldConverter.MathConvert(goPublic.MapScreen.CrdSysId, 100, goPublic.MapScreen.X2, goPublic.MapScreen.Y2, X2, Y2)

            X1 += cds.CoordValue
            Y1 += cds.CoordValue
            X2 += cds.CoordValue
            Y2 += cds.CoordValue
        End If

        ' The name is always matched against VALUE_HR, whatever goPublic.Settings.Language is.
        Dim sSelect As String = "SELECT * FROM Data WHERE VALUE_HR Like @Name"

        ' With a data type of 7 the query becomes "SELECT * FROM Data WHERE DATATYPEID=7 And
        ' VALUE_HR Like @Name".
        If (iDataType > 0) Then
            sSelect = Replace(sSelect, "WHERE ", "WHERE DATATYPEID=" + iDataType.ToString + " And ")
        End If

        If (chkSearchVisibleAreaOnly.Checked = True) Then
            ' The numbers go into the SQL text, so the local decimal separator is replaced by a
            ' dot: with a comma separator 15,5 becomes 15.5.
            Dim sX1 As String = X1.ToString.Replace(goPublic.DecimalSeparator, ".")
            Dim sY1 As String = Y1.ToString.Replace(goPublic.DecimalSeparator, ".")
            Dim sX2 As String = X2.ToString.Replace(goPublic.DecimalSeparator, ".")
            Dim sY2 As String = Y2.ToString.Replace(goPublic.DecimalSeparator, ".")

            ' X must lie between X1 and X2 and Y between Y2 and Y1, so X1,Y1 is taken as the left,
            ' upper corner and X2,Y2 as the right, lower one.
            Dim sArea As String = " AND X >= " + sX1 + " AND X <= " + sX2 + " AND Y <= " + sY1 + " AND Y >= " + sY2
            sSelect = sSelect + sArea
        End If

        Dim no As Boolean = False
        ' A database that is neither activated nor has a valid subscription yields only its first
        ' row.
        If (cds.Activated = False And cds.Subscription.IsValid() = False) Then
            no = True
        End If

        Dim sHrName As String = ""
        Dim sType As String = ""
        Dim sCom As System.Data.SQLite.SQLiteCommand = Nothing
        Dim sDR As System.Data.SQLite.SQLiteDataReader = Nothing
        Dim ID As Integer
        Dim X As Double
        Dim Y As Double
        Dim pt As cPoint = Nothing
        Dim mo As Object = Nothing
        Dim nole As ArrayList = Nothing
        Dim br As Boolean = False

        ' BeginUpdate is matched by EndUpdate on both the normal exit and the EndOfProcedure exit.
        lstSearchResult.BeginUpdate()

        sCom = Nothing
        sDR = Nothing
        Try
            sCom = New System.Data.SQLite.SQLiteCommand(sSelect, mSearchConnection)
            ' Only the name is a parameter; the type and area filters are already part of the
            ' text.
            sCom.Parameters.AddWithValue("@Name", sName)
            sDR = sCom.ExecuteReader()
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.GetActualMethod, goPublic.Script.GetActualFunction, "", "", "", ex.Message, sSelect, False)
            MessageBox.Show(goPublic.GetLanguageValue(1011), goPublic.Script.GetActualMethod + goPublic.GetLanguageValue(1012), MessageBoxButtons.OK, MessageBoxIcon.Error)
            GoTo EndOfProcedure
        End Try

        Try
            While sDR.Read
                ID = sDR.GetInt32(sDR.GetOrdinal("DATAID"))
                sHrName = sDR.GetString(sDR.GetOrdinal("VALUE_HR"))

                ' Stored coordinates carry the CoordValue offset, so subtracting it gives system
                ' 100 values: stored 1015.5 with CoordValue 1000 gives 15.5.
                X = sDR.GetDouble(sDR.GetOrdinal("X")) - cds.CoordValue
                Y = sDR.GetDouble(sDR.GetOrdinal("Y")) - cds.CoordValue
                sName = sDR.GetString(sDR.GetOrdinal("NOTICE"))
                sType = sDR.GetString(sDR.GetOrdinal("VALUE_TYPE"))

                ' The list holds cPoint items named after the place; the list handlers read their
                ' Longitude and Latitude for the cross and for centering.
                pt = New cPoint(X, Y, 0, False)
                pt.Name = sHrName
                lstSearchResult.Items.Add(pt)

                ' Map objects are built only while the layer is visible, so switching drawing on
                ' later shows nothing until the next search.
                If (mSearchLayer.Visible = True) Then
                    br = False
                    mo = CreateMapObject(ID, sHrName, X, Y, sName, sType, cds.CoordValue, br)
                    ' CreateMapObject sets br when Escape was held while it read vertices; the
                    ' search is then cancelled as for Escape here.
                    If (br = True) Then
                        GoTo EndOfProcedure
                    End If
                    If Not (mo Is Nothing) Then
                        mSearchLayer.MapObjects.Add(mo)
                    End If
                End If

                If GetAsyncKeyState(Keys.Escape) < 0 Then
                    GoTo EndOfProcedure
                End If

                If no = True Then
                    Exit While
                End If

                ' The counter rises after the row is added, so at the limit exactly mMaxResult
                ' rows are listed.
                iMax += 1
                If iMax >= mMaxResult Then
                    Exit While
                End If
            End While
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.GetActualMethod, goPublic.Script.GetActualFunction, "", "", "", ex.Message, sSelect, False)
            MessageBox.Show(goPublic.GetLanguageValue(1011), goPublic.Script.GetActualMethod + goPublic.GetLanguageValue(1012), MessageBoxButtons.OK, MessageBoxIcon.Error)
            GoTo EndOfProcedure
        End Try

        sDR.Close()
        sDR.Dispose()
        sCom.Dispose()

        lstSearchResult.EndUpdate()

        lstSearchResult.Refresh()
        lbSearchCount.Text = iMax.ToString
        ' A trailing * shows the cap was reached and more rows may exist, e.g. "1000*".
        If iMax >= mMaxResult Then
            lbSearchCount.Text = lbSearchCount.Text + "*"
        End If
        lbSearchCount.Refresh()
        btnSearch.Enabled = True
        goPublic.SetProgressBar(0, 0, 0, True)
        goPublic.SetInfoText("", True)
        frmMain.Cursor = Cursors.Default

        If (mSearchLayer.Visible = True) Then
            goPublic.RedrawScreen(False, True, True, False, True)
        End If

        Exit Sub
' Cancel and error exit: the reader and command are released and RefreshSearchResult empties the
' list and layer, so no partial results remain; the same cursor, button and info text restore as
' the normal path follows.
EndOfProcedure:
        If sDR IsNot Nothing Then
            sDR.Close()
            sDR.Dispose()
        End If
        If sCom IsNot Nothing Then
            sCom.Dispose()
        End If

        RefreshSearchResult(False)


        lstSearchResult.EndUpdate()
        lstSearchResult.Refresh()
        btnSearch.Enabled = True
        goPublic.SetProgressBar(0, 0, 0, True)
        goPublic.SetInfoText("", True)
        frmMain.Cursor = Cursors.Default

        If (mSearchLayer.Visible = True) Then
            goPublic.RedrawScreen(False, True, True, False, True)
        End If
    End Sub

    ''' <summary>
    ''' Empties the result list and layer and sets the count to 0. A redraw is requested only when
    ''' bInvalidate is True and the layer was visible with objects in it, so a hidden or empty layer
    ''' causes no repaint.
    ''' </summary>
    Private Sub RefreshSearchResult(ByVal bInvalidate As Boolean)
        lstSearchResult.Items.Clear()

        If mSearchLayer.MapObjects.Count > 0 And mSearchLayer.Visible = True Then
            mSearchLayer.MapObjects.Clear()
            If bInvalidate = True Then
                goPublic.RedrawScreen(False, True, True, False, True)
            End If
        Else
            mSearchLayer.MapObjects.Clear()
        End If

        lbSearchCount.Text = "0"
    End Sub


    ''' <summary>
    ''' Builds the map object for one result from a type code: the point type gives a cWpts with one
    ''' point, and the two area types give a cArea built from a geometry string. Returns Nothing for
    ''' a missing, empty or unlisted type, for an area without geometry, and on Escape; only the
    ''' Escape case sets BreakProcedure.
    ''' </summary>
    Private Function CreateMapObject(ByVal ID As Integer, ByVal Name As String, ByVal X As Double, ByVal Y As Double, ByVal Typ As String, ByVal Geometry As String, ByVal CoordValue As Double, ByRef BreakProcedure As Boolean) As Object
        BreakProcedure = False
        If Typ Is Nothing Then
            Return Nothing
        ElseIf Typ = "" Then
            Return Nothing
        End If

        Select Case Typ
            Case "LÈP"
                Dim sNP As String = goPublic.GetLanguageValue(1209)
                ' The label option is taken from chkDrawLabels now; chkDrawLabels_CheckedChanged
                ' later changes it through ShowLabels.
                If (chkDrawLabels.Checked = True) Then
                    sNP = goPublic.GetLanguageValue(1210)
                End If
                Dim pt As New cWpts(Name, ID.ToString, True, False, False, sNP, 6, Color.Red, 0, True)
                Dim p As New cPoint(X, Y, False)
                p.Name = Name
                pt.Points.Add(p)
                pt.PrepareBounds(p)
                Return pt
            Case "VODA", "WATER"
                If Geometry Is Nothing Then
                    Return Nothing
                ElseIf Geometry = "" Then
                    Return Nothing
                End If

                Dim ar As New cArea(Name, ID.ToString, True, False, False, True, False, goPublic.GetLanguageValue(1209), _
                    1, Color.Black, 0, "", _
                    4, Color.White, 0, mSymbolBgColor, mSymbolBgSize, "", _
                    Color.Green, True, chkDrawLabels.Checked)

                Dim p As cPoint = Nothing
                ' Geometry is a comma list of alternating x and y values, each shifted back by
                ' CoordValue. The loop ends at Length - 2, so a lone trailing value or the empty
                ' item after a final comma is ignored: "10,20,30,40," splits into five items and
                ' yields the points (10,20) and (30,40) minus the offset.
                Dim pa As String() = Split(Geometry, ",")
                Dim newx As Double
                Dim newy As Double

                For i As Integer = 0 To pa.Length - 2 Step 2
                    newx = Val(pa(i)) - CoordValue
                    newy = Val(pa(i + 1)) - CoordValue

                    p = New cPoint(newx, newy, False)
                    ar.Points.Add(p)
                    ar.PrepareBounds(p)

                    ' Escape is polled per vertex so a large area can be abandoned; the partly
                    ' built area is dropped.
                    If (GetAsyncKeyState(Keys.Escape) < 0) Then
                        BreakProcedure = True
                        Return Nothing
                    End If
                Next
                Return ar

            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' A new selection reloads the database and its types, and the result decides whether searching
    ''' is allowed.
    ''' </summary>
    Private Sub cmbDatabase_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSearchDatabase.SelectedIndexChanged
        btnSearch.Enabled = LoadSearchDatabase(cmbSearchDatabase.SelectedItem)
    End Sub

    Private Sub txtSearchName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSearchName.KeyDown
        If e.KeyCode = Keys.Enter Then
            SearchAction()
        End If

    End Sub

    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        SearchAction()
    End Sub

    ''' <summary>
    ''' Double-click centers the map in system 100 on the point, while a single selection only draws
    ''' a cross there.
    ''' </summary>
    Private Sub lstSearchResult_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSearchResult.DoubleClick
        If (lstSearchResult.SelectedItem Is Nothing) Then
            Exit Sub
        End If

        Dim pt As cPoint = lstSearchResult.SelectedItem
        goPublic.CenterMap(100, pt.Longitude, pt.Latitude, True)
    End Sub


    Private Sub lstSearchResult_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSearchResult.SelectedIndexChanged
        If (lstSearchResult.SelectedItem Is Nothing) Then
            Exit Sub
        End If

        Dim pt As cPoint = lstSearchResult.SelectedItem

        goPublic.DrawCross(100, pt.Longitude, pt.Latitude)
    End Sub


    ''' <summary>
    ''' Switching drawing only shows or hides objects already built, and the label box is enabled
    ''' only while drawing is on. mSearchLayer is still Nothing when LoadSettingsEx sets this box
    ''' before Prepare, hence the early exit.
    ''' </summary>
    Private Sub chkSearchResult_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDrawSearchResult.CheckedChanged
        chkDrawLabels.Enabled = chkDrawSearchResult.Checked

        If mSearchLayer Is Nothing Then
            Exit Sub
        End If

        mSearchLayer.Visible = chkDrawSearchResult.Checked
        If (mSearchLayer.MapObjects.Count > 0) Then
            goPublic.RedrawScreen(False, True, True, False, True)
        End If
    End Sub

    ''' <summary>
    ''' Applies the label choice to objects already on the layer, dispatching on the runtime type
    ''' name: waypoint objects get the same language-keyed ShowLabels value CreateMapObject uses,
    ''' areas switch DrawNameInCenter, and objects of other types are left unchanged.
    ''' </summary>
    Private Sub chkDrawLabels_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDrawLabels.CheckedChanged
        If mSearchLayer Is Nothing Then
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor

        Dim ptCO As cWpts = Nothing
        Dim ptAO As cArea = Nothing
        For i As Integer = 0 To mSearchLayer.MapObjects.Count - 1
            Select Case mSearchLayer.MapObjects(i).GetType.Name
                Case "cWpts"
                    ptCO = mSearchLayer.MapObjects(i)
                    If (chkDrawLabels.Checked = True) Then
                        ptCO.ShowLabels = goPublic.GetLanguageValue(1210)
                    Else
                        ptCO.ShowLabels = goPublic.GetLanguageValue(1209)
                    End If
                Case "cArea"
                    ptAO = mSearchLayer.MapObjects(i)
                    ptAO.DrawNameInCenter = chkDrawLabels.Checked
            End Select
        Next

        Me.Cursor = Cursors.Default
        If (mSearchLayer.MapObjects.Count > 0) Then
            goPublic.RedrawScreen(False, True, True, False, True)
        End If
    End Sub

    Private Sub btnESearchClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnESearchClear.Click
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub btnESearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnESearch.Click

    End Sub

    ''' <summary>
    ''' Both buttons are disabled first so they stay off when the selection is cleared; a selected
    ''' result draws a cross at its X and Y and enables each button from its own flag.
    ''' </summary>
    Private Sub lstESearchResult_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstESearchResult.SelectedIndexChanged
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        btnGeometry.Enabled = False
        btnContent.Enabled = False

        Dim cst As cSearchTable = cmbSearchTables.SelectedItem
        Dim sr As cSearchResult = lstESearchResult.SelectedItem
        If sr IsNot Nothing Then
            goPublic.DrawCross(100, sr.X, sr.Y)

            btnGeometry.Enabled = sr.HasGeometry
            btnContent.Enabled = sr.HasContent
        End If

        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub lstESearchResult_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstESearchResult.DoubleClick
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        Dim sr As cSearchResult = lstESearchResult.SelectedItem
        If sr IsNot Nothing Then
            goPublic.CenterMap(100, sr.X, sr.Y, True)
        End If

        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub btnGeometry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGeometry.Click

    End Sub


    Private Sub btnContent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContent.Click

    End Sub


    Private Sub btnAddToProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddToProject.Click

    End Sub

    ''' <summary>
    ''' Only the URL type is opened, through goPublic.RunFile, whose result is returned; any other
    ''' type is logged with the type as detail.
    ''' </summary>
    Private Function ShowContent(ByVal ContentType As String, ByVal ContentUrl As String) As Boolean
        Select Case ContentType
            Case "URL"
                Return goPublic.RunFile(ContentUrl)
        End Select
        goPublic.LogError(goPublic.Script.GetActualMethod, goPublic.Script.GetActualFunction, "", "", "", "", ContentType, False)
    End Function

    ''' <summary>
    ''' Enter starts the extended search only while its button is enabled, the same condition as a
    ''' click.
    ''' </summary>
    Private Sub txtESearch_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSearchValue.KeyDown
        If (e.KeyCode = Keys.Enter And btnESearch.Enabled = True) Then
            btnESearch_Click(sender, e)
        End If
    End Sub

    Private Sub lbESearchInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbESearchInfo.Click

    End Sub

    ''' <summary>
    ''' The link text itself is started as a process, so the shell opens it with its default
    ''' handler; failures are logged with the text.
    ''' </summary>
    Private Sub lbSearchTableUrl_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lbSearchTableUrl.LinkClicked
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        Try
            System.Diagnostics.Process.Start(lbSearchTableUrl.Text)
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.GetActualMethod, goPublic.Script.GetActualFunction, "", "", "", ex.Message, lbSearchTableUrl.Text, False)
        End Try

        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Same rule as the plain search: labels can be switched only while drawing is on, and a redraw
    ''' happens only when the layer holds objects.
    ''' </summary>
    Private Sub chkDrawESearchResult_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDrawESearchResult.CheckedChanged
        chkESearchDrawLabels.Enabled = chkDrawESearchResult.Checked

        If mESearchLayer Is Nothing Then
            Exit Sub
        End If

        mESearchLayer.Visible = chkDrawESearchResult.Checked
        If (mESearchLayer.MapObjects.Count > 0) Then
            goPublic.RedrawScreen(False, True, True, False, True)
        End If
    End Sub

    ''' <summary>
    ''' Sets ShowLabelsEx on every object of the extended layer, using the same language-keyed
    ''' values as the plain search labels.
    ''' </summary>
    Private Sub chkDrawLabels_CheckedChanged2(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkESearchDrawLabels.CheckedChanged
        If mESearchLayer Is Nothing Then
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor
        For Each mo As cMapObject In mESearchLayer.MapObjects
            If (chkESearchDrawLabels.Checked = True) Then
                mo.ShowLabelsEx = goPublic.GetLanguageValue(1210)
            Else
                mo.ShowLabelsEx = goPublic.GetLanguageValue(1209)
            End If
        Next
        Me.Cursor = Cursors.Default

        If (mESearchLayer.MapObjects.Count > 0) Then
            goPublic.RedrawScreen(False, True, True, False, True)
        End If
    End Sub

#Region "JUMP TO COORDINATES"
    ''' <summary>
    ''' Fills the coordinate-system list from the main form's display menu, skipping separators and
    ''' systems that GetCoordSysUse rejects for "2"; each item keeps the menu Description, later
    ''' read through Val as the system id. iI counts only added items, so [iS] indexes the combo
    ''' box, preselecting the current display system or else the first entry. Setting SelectedIndex
    ''' raises cmbCrdSys_SelectedIndexChanged, which fills the captions.
    ''' </summary>
    Public Sub PrepareJumpToCoordinate()
        Dim iI As Integer = 0
        Dim [iS] As Integer = 0

        cmbCrdSys.Items.Clear()

        For i As Integer = 0 To frmMain.mnuDispCrdSys.MenuCommands.Count - 1
            ' The test is True when the menu text equals "-", so separator entries are skipped.
            If (frmMain.mnuDispCrdSys.MenuCommands(i).Text <> "-") = False Then
                Continue For
            End If
            If Not goPublic.GetCoordSysUse(frmMain.mnuDispCrdSys.MenuCommands(i).Description, "2") Then
                Continue For
            End If

            cmbCrdSys.Items.Add(New cListItem(frmMain.mnuDispCrdSys.MenuCommands(i).Text, frmMain.mnuDispCrdSys.MenuCommands(i).Description))

            If frmMain.mnuDispCrdSys.MenuCommands(i).Description = goPublic.MapScreen.DisplayCrdSysId.ToString Then
                [iS] = iI
            End If
            iI += 1
        Next
        cmbCrdSys.SelectedIndex = [iS]
    End Sub


    ''' <summary>
    ''' Shows the axis captions, format hints and example values for the chosen system; each text
    ''' box is enabled only when its axis caption is not empty.
    ''' </summary>
    Private Sub cmbCrdSys_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCrdSys.SelectedIndexChanged
        Dim i As Integer = Val(CType(cmbCrdSys.SelectedItem, cListItem).ItemData)
        Dim sX As String = ""
        Dim sY As String = ""
        Dim lX As String = ""
        Dim lY As String = ""
        Dim eX As String = ""
        Dim eY As String = ""

        ' The system's name and axis captions in the current language (CoordSys.xml).
        goPublic.GetCoordSysName(goPublic.CoordSysNameKey(i), sX, sY)
        lbX.Text = sX
        lbY.Text = sY

        If lbX.Text.Equals("") = False Then
            txtX.Enabled = True
        Else
            txtX.Enabled = False
        End If

        If lbY.Text.Equals("") = False Then
            txtY.Enabled = True
        Else
            txtY.Enabled = False
        End If

        goPublic.GetCoordSysExample(i, lX, lY, eX, eY)
        lbFormatX.Text = lX
        lbFormatY.Text = lY
        txtX.Text = eX
        txtY.Text = eY
    End Sub

    ''' <summary>
    ''' Validates the typed values for the selected system; on success they are converted to system
    ''' 100 and the map is centered there, otherwise the validation message is shown. The wait
    ''' cursor is reset on both paths.
    ''' </summary>
    Private Sub btnJump_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnJump.Click
        Me.Cursor = Cursors.WaitCursor

        Dim i As Integer = Val(CType(cmbCrdSys.SelectedItem, cListItem).ItemData)
        Dim nX As String = Trim(txtX.Text)
        Dim nY As String = Trim(txtY.Text)

        Dim sError As String = ""
        ' ValidateCoordinates gets the axis captions and fills sError with the text shown when it
        ' fails.
        If goPublic.ValidateCoordinates(i, nX, nY, lbX.Text, lbY.Text, sError) Then
            Dim X As Double
            Dim Y As Double

            goPublic.WorldConverter.MathConvert(i, 100, nX, nY, X, Y)
            goPublic.CenterMap(100, X, Y, True)

            ' The layer is synced with the check box again before deciding whether to draw a
            ' marker.
            mJumpLayer.Visible = JumpDrawOnMapCheckBox.Checked

            If mJumpLayer.Visible = True Then
                Dim iID As Integer = 0
                Dim sName As String = ""
                Dim sGeometry As String = "0.00,0.00,"
                Dim sCoordType As String = ""
                Dim pt As cPoint = Nothing
                Dim mo As Object = Nothing
                Dim nole As ArrayList = Nothing
                Dim br As Boolean = False
                Dim z As Double = Val(CType(cmbCrdSys.SelectedItem, cListItem).ItemData)
                mo = CreateMapObject(iID, sName, X, Y, sCoordType, sGeometry, z, br)
                If mo IsNot Nothing Then
                    mJumpLayer.MapObjects.Add(mo)
                End If

                If mJumpLayer.Visible = True Then
                    goPublic.RedrawScreen(False, True, True, False, True)
                End If
            End If
        Else
            MessageBox.Show(sError, goPublic.Script.GetActualMethod + goPublic.GetLanguageValue(1090, tabJumpToCoordinate.Title), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

        Me.Cursor = Cursors.Default
    End Sub

#Region "Quick Search"
    ''' <summary>
    ''' Quick search: from three characters on, each text change runs a full search, while shorter
    ''' text only clears the results. SearchAction's enabled check stops this when no database is
    ''' open.
    ''' </summary>
    Private Sub txtSearchName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearchName.TextChanged
        btnClear.Enabled = (txtSearchName.TextLength > 0)
        If (txtSearchName.Text.Length >= 3) Then
            SearchAction()
        Else
            RefreshSearchResult(False)
        End If
    End Sub

    ''' <summary>
    ''' Clearing the text already raises TextChanged and a clear; the explicit call also covers a
    ''' box that was already empty.
    ''' </summary>
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        txtSearchName.Clear()
        RefreshSearchResult(False)
    End Sub

#End Region

#End Region

    Private Sub tabSearchMain_SelectionChanged(ByVal c As Crownwood.DotNetMagic2005.Controls.TabControl, ByVal oldTabPage As Crownwood.DotNetMagic2005.Controls.TabPage, ByVal newTabPage As Crownwood.DotNetMagic2005.Controls.TabPage) Handles tabSearchMain.SelectionChanged

    End Sub

    ''' <summary>
    ''' The jump layer is Nothing until Prepare runs; existing markers are only shown or hidden, and
    ''' the map redraws only when there are any.
    ''' </summary>
    Private Sub JumpDrawOnMapCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles JumpDrawOnMapCheckBox.CheckedChanged
        If (mJumpLayer Is Nothing) Then
            Exit Sub
        End If

        mJumpLayer.Visible = JumpDrawOnMapCheckBox.Checked
        If (mJumpLayer.MapObjects.Count > 0) Then
            goPublic.RedrawScreen(False, True, True, False, True)
        End If
    End Sub
End Class
