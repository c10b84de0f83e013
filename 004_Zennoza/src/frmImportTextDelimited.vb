' Shows a delimited text file in a grid and turns its rows into waypoint, route or area objects in
' a new map group. The user picks the delimiter, text qualifier, header row, coordinate system,
' units and which columns hold each field. Init must run first: it loads the localized texts and
' option lists, reads the file's trimmed, non-blank lines into TextLines, and calls FillDataGrid.
' FillDataGrid splits those lines and rebuilds both the grid and every field combo box. Grid
' column 0 holds an include marker that btnTrueFalse toggles. FinishImport converts each included
' row to a point and commits the group only when at least one row imported; only then does the
' dialog close.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports DravaRex.Base
Imports DravaRex.Units

''' <summary>
''' Import dialog whose grid and field combos are rebuilt from TextLines each time the options are
''' applied.
''' </summary>
Public Class frmImportTextDelimited

    ''' <summary>GetCoordSysName's key of the coordinate system names (as frmMain's: the id and language follow).</summary>
    Private Const LibUnits_CoordSys As String = "/CoordSys/Names/Sys"

    ''' <summary>
    ''' Full path of the file being imported; set by Init before anything else, since the title and
    ''' the new group's name use its file name.
    ''' </summary>
    Private Pathname As String = ""
    ''' <summary>
    ''' Trimmed, non-blank lines of the file, so grid row numbers need not match file line numbers;
    ''' stays Nothing if the file could not be opened.
    ''' </summary>
    Private TextLines As ArrayList = Nothing
    ''' <summary>
    ''' Localized "none" placeholder: the last text qualifier entry and index 0 of every field
    ''' combo, so a combo index above 0 always names a grid column.
    ''' </summary>
    Private LibText_1 As String = ""
    ''' <summary>
    ''' Localized marker put in column 0 of rows that are to be imported; FinishImport and
    ''' ValidateFieldSelection compare cell text against it.
    ''' </summary>
    Private LibText_2 As String = ""
    ''' <summary>
    ''' Localized marker for excluded rows; any text other than LibText_2 excludes a row, but the
    ''' toggle needs the two markers to differ to have any effect.
    ''' </summary>
    Private LibText_3 As String = ""


    ''' <summary>
    ''' Turns on double-buffered user painting for the form to reduce flicker while the grid is
    ''' rebuilt.
    ''' </summary>
    Public Sub New()
        Me.SetStyle(System.Windows.Forms.ControlStyles.DoubleBuffer, True)
        Me.SetStyle(System.Windows.Forms.ControlStyles.UserPaint, True)
        Me.SetStyle(System.Windows.Forms.ControlStyles.AllPaintingInWmPaint, True)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim cs1 As New DataGridViewCellStyle
        ' Plain rows are white and alternate rows AliceBlue, both in small Tahoma, so long imports
        ' stay readable.
        cs1.BackColor = System.Drawing.Color.White
        cs1.Font = New System.Drawing.Font("Tahoma", 7.0!, FontStyle.Regular)
        Me.DataGridImport.DefaultCellStyle = cs1

        Dim cs2 As New DataGridViewCellStyle
        cs2.BackColor = System.Drawing.Color.AliceBlue
        cs2.Font = New System.Drawing.Font("Tahoma", 7.0!, FontStyle.Regular)
        Me.DataGridImport.AlternatingRowsDefaultCellStyle = cs2

    End Sub

    ''' <summary>
    ''' Must run before LoadLibTextQ and FillDataGrid, because both use the LibText_1 and LibText_2
    ''' strings set here.
    ''' </summary>
    Private Sub LoadLanguage()
        'sets culture specific strings
        Me.Text = goPublic.GetLanguageValue(399, System.IO.Path.GetFileName(Pathname), "", "", "", "", "", "") 'Import Data
        btnFinish.Text = goPublic.GetLanguageValue(400, "", "", "", "", "", "", "") 'Finished
        btnCancel.Text = goPublic.GetLanguageValue(374, "", "", "", "", "", "", "") 'Cancel
        btnApplyOptions.Text = goPublic.GetLanguageValue(420, "", "", "", "", "", "", "") 'Apply selected options
        btnTrueFalse.Text = goPublic.GetLanguageValue(418, "", "", "", "", "", "", "") 'Toggle true/false
        gbDelimiterImportOptions.Text = goPublic.GetLanguageValue(402, "", "", "", "", "", "", "") 'Delimited Importoptions
        rbD1.Text = goPublic.GetLanguageValue(403, "", "", "", "", "", "", "") 'Tab
        rbD2.Text = goPublic.GetLanguageValue(404, "", "", "", "", "", "", "") 'Semicolon
        rbD3.Text = goPublic.GetLanguageValue(405, "", "", "", "", "", "", "") 'Space
        rbD4.Text = goPublic.GetLanguageValue(406, "", "", "", "", "", "", "") 'Colon
        rbD5.Text = goPublic.GetLanguageValue(407, "", "", "", "", "", "", "") 'Other
        chkHeader.Text = goPublic.GetLanguageValue(408, "", "", "", "", "", "", "") 'First line is header
        lbTextQ.Text = goPublic.GetLanguageValue(409, "", "", "", "", "", "", "") 'Text qualifier
        gbUnits.Text = goPublic.GetLanguageValue(75, "", "", "", "", "", "", "")
        lbCrdSys.Text = goPublic.GetLanguageValue(232, "", "", "", "", "", "", "")
        lbAltitudeUnitsCap.Text = goPublic.GetLanguageValue(634, "", "", "", "", "", "", "")
        lbSpeedUnitsCap.Text = goPublic.GetLanguageValue(635, "", "", "", "", "", "", "")
        gbFieldOptions.Text = goPublic.GetLanguageValue(419, "", "", "", "", "", "", "") 'Field options
        lbName.Text = goPublic.GetLanguageValue(147, "", "", "", "", "", "", "")
        lbNote.Text = goPublic.GetLanguageValue(149, "", "", "", "", "", "", "")
        lbUrl.Text = goPublic.GetLanguageValue(1728, "", "", "", "", "", "", "")
        lbAltitude.Text = goPublic.GetLanguageValue(207, "", "", "", "", "", "", "")
        lbSpeed.Text = goPublic.GetLanguageValue(209, "", "", "", "", "", "", "")
        lbDateTime.Text = goPublic.GetLanguageValue(211, "", "", "", "", "", "", "")
        lbGrouping.Text = goPublic.GetLanguageValue(636, "", "", "", "", "", "", "")
        gbData.Text = goPublic.GetLanguageValue(637, "", "", "", "", "", "", "")
        '---
        LibText_1 = goPublic.GetLanguageValue(410, "", "", "", "", "", "", "")
        LibText_2 = goPublic.GetLanguageValue(415, "", "", "", "", "", "", "") 'Unselected in Column
        LibText_3 = goPublic.GetLanguageValue(416, "", "", "", "", "", "", "") 'Selected in Column
        lbImportDataAsCap.Text = goPublic.GetLanguageValue(1015, "", "", "", "", "", "", "")
        rbOutputWpts.Text = goPublic.GetLanguageValue(369, "", "", "", "", "", "", "")
        rbOutputRoute.Text = goPublic.GetLanguageValue(168, "", "", "", "", "", "", "")
        rbOutputArea.Text = goPublic.GetLanguageValue(371, "", "", "", "", "", "", "")
    End Sub

    ''' <summary>
    ''' Mirrors frmMain's coordinate-system menu into cmbCrdSys, skipping the entry whose text
    ''' matches language value 1692 and any system GetCoordSysUse rejects for "C".
    ''' </summary>
    Private Sub LoadLibCoordSys()
        Dim I As Integer
        Dim iPos As Integer

        cmbCrdSys.Items.Clear()
        ' iPos counts added combo items separately from the menu index I, because skipped entries
        ' would otherwise shift the preselected index.
        iPos = 0
        Dim iSelected As Integer = 0
        For I = 0 To frmMain.mnuDispCrdSys.MenuCommands.Count - 1
            If frmMain.mnuDispCrdSys.MenuCommands.Item(I).Text <> goPublic.GetLanguageValue(1692, "", "", "", "", "", "", "") Then
                ' The menu item's Description holds the numeric system id; it is stored as the
                ' cListItem's ItemData, which FinishImport and the selection handler read back
                ' with Val.
                If goPublic.GetCoordSysUse(CInt(frmMain.mnuDispCrdSys.MenuCommands.Item(I).Description), "C") = True Then
                    cmbCrdSys.Items.Add(New cListItem(frmMain.mnuDispCrdSys.MenuCommands.Item(I).Text, frmMain.mnuDispCrdSys.MenuCommands.Item(I).Description))
                    ' Preselects the system the map is currently displayed in; if none matches,
                    ' the first listed system stays selected.
                    If frmMain.mnuDispCrdSys.MenuCommands.Item(I).Description = goPublic.MapScreen.DisplayCrdSysId.ToString Then
                        iSelected = iPos
                    End If
                    iPos = iPos + 1
                End If
            End If
        Next I
        ' Setting SelectedIndex raises cmbCrdSys_SelectedIndexChanged, which fills the X/Y labels
        ' and enables or disables cmbX and cmbY.
        cmbCrdSys.SelectedIndex = iSelected
    End Sub

    ''' <summary>
    ''' Qualifier list is double quote, single quote, then the "none" placeholder, which is
    ''' preselected so raw lines are split unchanged by default.
    ''' </summary>
    Private Sub LoadLibTextQ()

        'load text qualifier list
        cmbTextQ.Items.Add(""""c)
        cmbTextQ.Items.Add("'")
        cmbTextQ.Items.Add(LibText_1)
        cmbTextQ.SelectedIndex = 2

    End Sub

    ''' <summary>
    ''' Starts at Metrics(1), so combo index 0 maps to Metrics(1); FinishImport adds 1 back to the
    ''' SelectedIndex when it looks the unit up.
    ''' </summary>
    Private Sub LoadLibAltitudeUnits()
        cmbAltitudeUnits.Items.Clear()
        Dim Metric As cPublic.sMetricConversion

        Dim I As Integer
        For I = 1 To goPublic.Metrics.Length - 1
            Metric = goPublic.Metrics(I)
            cmbAltitudeUnits.Items.Add(Metric.Name)
        Next I
        cmbAltitudeUnits.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Same offset as the altitude list: combo index N corresponds to CSpeed(N + 1).
    ''' </summary>
    Private Sub LoadLibSpeedUnits()
        cmbSpeedUnits.Items.Clear()
        Dim Metric As cPublic.sMetricConversion

        Dim I As Integer
        For I = 1 To goPublic.CSpeed.Length - 1
            Metric = goPublic.CSpeed(I)
            cmbSpeedUnits.Items.Add(Metric.Name)
        Next I
        cmbSpeedUnits.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Entry point called before the form is shown; the order matters because the lists need the
    ''' language strings and the grid needs TextLines.
    ''' </summary>
    Public Sub Init(ByVal File As String)
        frmMain.Cursor = Cursors.WaitCursor
        goPublic.SetInfoText(goPublic.GetLanguageValue(398, "", "", "", "", "", "", ""), False) 'Initializing Form
        Pathname = File
        'fill dialog labels with necessary text
        LoadLanguage()
        LoadLibCoordSys()
        LoadLibTextQ()
        LoadLibSpeedUnits()
        LoadLibAltitudeUnits()
        'Load Delimted File
        Try
            ' Lines are trimmed and blank ones dropped, so a file with empty lines between records
            ' still yields consecutive grid rows.
            Dim sr As New System.IO.StreamReader(Pathname)
            Dim Line As String = ""
            TextLines = New ArrayList
            While sr.Peek <> -1
                Line = Trim(sr.ReadLine)
                If Line <> "" Then TextLines.Add(Line)
            End While
            sr.Close()
            sr.Dispose()
        Catch ex As Exception
            ' On a read error, only the error is logged; FillDataGrid then returns at once if
            ' TextLines is Nothing or empty, leaving the grid blank.
            goPublic.LogError(CStr(goPublic.Script.ProductName), CStr(goPublic.Script.Version), "frmImportDelimitedText.Init", "", "", ex.Message, "", True)
        End Try
        'Add Data to gris
        FillDataGrid()
        goPublic.SetInfoText("", True)
        frmMain.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Returns the field delimiter from the radio buttons, despite the name. If no button is
    ''' checked, the letter "q" is used; with Other, it is whatever text is in txtOther.
    ''' </summary>
    Private Function GetSelectedTextQ() As String
        Dim TextQ As String = "q"
        If rbD1.Checked = True Then TextQ = vbTab ' tab
        If rbD2.Checked = True Then TextQ = ";" ' semicolon
        If rbD3.Checked = True Then TextQ = " " 'space
        If rbD4.Checked = True Then TextQ = ":" 'colon
        If rbD5.Checked = True Then TextQ = txtOther.Text 'other
        Return TextQ
    End Function

    ''' <summary>
    ''' Rebuilds the grid in two passes over TextLines: the first finds the widest line, the second
    ''' fills the rows. It then reloads every field combo from the new headers, which resets earlier
    ''' field choices to "none".
    ''' </summary>
    Private Sub FillDataGrid()

        If TextLines Is Nothing OrElse TextLines.Count < 1 Then Exit Sub

        frmMain.Cursor = Cursors.WaitCursor
        goPublic.SetInfoText(goPublic.GetLanguageValue(401, "", "", "", "", "", "", ""), False) 'Load Data
        goPublic.SetProgressBar(0, TextLines.Count - 1, 0, False)

        Dim TextQ As String = GetSelectedTextQ()
        Dim Col As Integer = 0
        Dim Line As String = ""
        Dim LineA() As String = Nothing
        Dim I As Integer
        'Get max Columns
        For I = 0 To TextLines.Count - 1
            Line = TextLines(I)
            ' When a qualifier is chosen, every occurrence of it is removed from the line before
            ' splitting, so the quote characters never reach the cells.
            If cmbTextQ.Text <> LibText_1 Then
                Line = Replace(Line, cmbTextQ.Text, "", , , CompareMethod.Text)
            End If
            LineA = Split(Line, TextQ, , CompareMethod.Text)
            ' Example: lines "a;b;c" and "d;e" with ";" give Col 3, so the grid gets 4 columns;
            ' the shorter row leaves its last cell empty.
            If LineA.Length > Col Then Col = LineA.Length
            goPublic.Progress.Value = I
        Next I
        DataGridImport.SuspendLayout()
        DataGridImport.Columns.Clear()
        DataGridImport.Rows.Clear()
        ' Column 0 is the include marker, so data field J of a line always goes to grid column J +
        ' 1.
        DataGridImport.ColumnCount = Col + 1 'add one for checkbox
        DataGridImport.Columns.Item(0).HeaderText = goPublic.GetLanguageValue(411, "", "", "", "", "", "", "") 'Import
        DataGridImport.Columns.Item(0).Width = 70

        Dim J As Integer
        Dim R As Integer = 0
        ' With a header row, its fields become the column titles and R = 1 keeps that line out of
        ' the data rows; otherwise columns are named "Column_1", "Column_2" and so on.
        If chkHeader.Checked = True Then
            LineA = Split(TextLines(0), TextQ, , CompareMethod.Text)
            For J = 0 To LineA.Length - 1
                DataGridImport.Columns.Item(J + 1).HeaderText = LineA(J)
            Next J
            R = 1
        Else
            For J = 1 To DataGridImport.Columns.Count - 1
                DataGridImport.Columns.Item(J).HeaderText = goPublic.GetLanguageValue(412, "", "", "", "", "", "", "") & "_" & J.ToString 'Column
            Next J
            R = 0
        End If

        goPublic.SetInfoText(goPublic.GetLanguageValue(413, "", "", "", "", "", "", ""), False) 'Filling data grid with import values...
        Dim ID As Integer = 0
        For I = R To TextLines.Count - 1
            Line = TextLines(I)
            If cmbTextQ.Text <> LibText_1 Then
                Line = Replace(Line, cmbTextQ.Text, "", , , CompareMethod.Text)
            End If
            LineA = Split(Line, TextQ, , CompareMethod.Text)
            ID = DataGridImport.Rows.Add()
            ' Every new row starts included; btnTrueFalse switches selected rows to the LibText_3
            ' marker.
            DataGridImport.Rows(ID).Cells(0).Value = LibText_2 ' include this row by default
            For J = 0 To LineA.Length - 1
                DataGridImport.Rows(ID).Cells(J + 1).Value = LineA(J)
            Next J
            goPublic.Progress.Value = I
        Next I
        DataGridImport.ResumeLayout()

        'Add ColumtHeader to cmbBox
        LoadColumnHeaders(cmbName)
        LoadColumnHeaders(cmbNote)
        LoadColumnHeaders(cmbUrl)
        LoadColumnHeaders(cmbX)
        LoadColumnHeaders(cmbY)
        LoadColumnHeaders(cmbAltitude)
        LoadColumnHeaders(cmbSpeed)
        LoadColumnHeaders(cmbDateTime)
        LoadColumnHeaders(cmbGrouping)
        goPublic.SetProgressBar(0, 0, 0, True)
        goPublic.SetInfoText("", True)
        frmMain.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Fills one field combo with the "none" placeholder at index 0 followed by the header of each
    ''' data column, then selects "none".
    ''' </summary>
    Private Sub LoadColumnHeaders(ByVal Combo As ComboBox)
        Dim I As Integer
        Combo.Items.Clear()
        Combo.Items.Add(LibText_1)
        For I = 1 To DataGridImport.Columns.Count - 1
            Combo.Items.Add(DataGridImport.Columns.Item(I).HeaderText)
        Next I
        Combo.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' True only when the grid has at least one row whose column 0 holds the include marker; an
    ''' empty grid or all-excluded rows give False.
    ''' </summary>
    Private Function ValidateFieldSelection() As Boolean
        'Check if an import field is selected
        If DataGridImport.Rows.Count < 1 Then Return False
        Dim i As Integer
        For i = 0 To DataGridImport.Rows.Count - 1
            If DataGridImport.Rows(i).Cells(0).Value = LibText_2 Then 'include row
                Return True
            End If
        Next i
        Return False
    End Function

    ''' <summary>
    ''' Returns True only when objects were committed to the project, which tells btnFinish_Click to
    ''' close the dialog. Every failure path returns False with a message shown, and the progress
    ''' bar, status text and cursor are reset on all paths.
    ''' </summary>
    Private Function FinishImport() As Boolean
        'return false if we need to keep the dialogue open...

        frmMain.Cursor = Cursors.WaitCursor
        goPublic.SetInfoText(goPublic.GetLanguageValue(424, "", "", "", "", "", "", ""), False) 'Do Import
        goPublic.SetProgressBar(0, DataGridImport.Rows.Count - 1, 0, False)
        goPublic.MapObjectTools.DeactiveActiveMapObject(False, False)

        Dim ShowMessageBox As Boolean = False

        'check min field selection
        If ValidateFieldSelection() = False Then
            MessageBox.Show(goPublic.GetLanguageValue(421, "", "", "", "", "", "", ""), CStr(goPublic.Script.ProductName + goPublic.GetLanguageValue(422, "", "", "", "", "", "", "")), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ShowMessageBox = False
        Else

            ' Reads the coordinate system id from the selected cListItem, and the unit entries
            ' using the same + 1 offset the unit lists were built with.
            Dim CrdSys_Screen As Integer = Val(CType(cmbCrdSys.Items(cmbCrdSys.SelectedIndex), cListItem).ItemData)
            Dim Dist As cPublic.sMetricConversion = goPublic.Metrics(cmbAltitudeUnits.SelectedIndex + 1)
            Dim Speed As cPublic.sMetricConversion = goPublic.CSpeed(cmbSpeedUnits.SelectedIndex + 1)

            Dim iName As Integer = cmbName.SelectedIndex
            Dim iNote As Integer = cmbNote.SelectedIndex
            Dim iUrl As Integer = cmbUrl.SelectedIndex
            Dim iX As Integer = cmbX.SelectedIndex
            Dim iY As Integer = cmbY.SelectedIndex
            Dim iAlt As Integer = cmbAltitude.SelectedIndex
            Dim iSpeed As Integer = cmbSpeed.SelectedIndex
            Dim iTime As Integer = cmbDateTime.SelectedIndex
            Dim iGrouping As Integer = cmbGrouping.SelectedIndex

            ' X and Y columns are only required when the chosen coordinate system has a label for
            ' that axis; a disabled combo is skipped.
            If cmbX.Enabled = True And iX < 1 Then
                MessageBox.Show(goPublic.GetLanguageValue(423, lbX.Text, "", "", "", "", "", ""), CStr(goPublic.Script.ProductName + goPublic.GetLanguageValue(422, "", "", "", "", "", "", "")), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ShowMessageBox = False
            ElseIf cmbY.Enabled = True And iY < 1 Then
                MessageBox.Show(goPublic.GetLanguageValue(423, lbY.Text, "", "", "", "", "", ""), CStr(goPublic.Script.ProductName + goPublic.GetLanguageValue(422, "", "", "", "", "", "", "")), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ShowMessageBox = False
            Else

                Dim Group As cGroup = New cGroup
                Group.Name = System.IO.Path.GetFileName(Pathname)
                Dim Layer As cLayer
                Layer = New cLayer
                ' The group is new, so Layers.Count is 0 and the layer is named with suffix "_1".
                Layer.Name = goPublic.GetLanguageValue(158, "", "", "", "", "", "", "") & "_" & CStr(Group.Layers.Count + 1)
                Dim ObjectLoop As Integer = 0
                Dim ObjectError As Integer = 0
                Dim ErrorMessage As String = ""
                Dim Name As String = ""
                Dim Note As String = ""
                Dim ImageFilename As String = ""
                Dim dX As Double = 0
                Dim dY As Double = 0
                Dim dAlt As Double
                Dim dSpeed As Double
                Dim DTime As Date = Date.MinValue 'default time = { 12:00:00 AM }
                ' GroupByLast and GroupByNew start at the sentinel pair "True"/"False", meaning no
                ' group value has been read yet.
                Dim GroupByLast As String = "True"
                Dim GroupByNew As String = "False"
                ' Reset to False for each included row and set True once its coordinates validate;
                ' a point is added only while it is True.
                Dim bInGroup As Boolean = True
                Dim WayPoints As cWpts = Nothing
                Dim Route As cRoute = Nothing
                Dim Area As cArea = Nothing

                ' Exactly one output object is created, according to the checked radio; later rows
                ' add points to it until a group change replaces it.
                If rbOutputWpts.Checked = True Then
                    WayPoints = New cWpts
                    WayPoints.Name = goPublic.GetLanguageValue(369, "", "", "", "", "", "", "") & "_" & CStr(goPublic.GetMapObjectsCountFromLayer(Layer, "??????") + 1)
                End If

                If rbOutputRoute.Checked = True Then
                    Route = New cRoute 'create new route
                    Route.Name = goPublic.GetLanguageValue(168, "", "", "", "", "", "", "") & "_" & CStr(goPublic.GetMapObjectsCountFromLayer(Layer, "??????????????") + 1)
                End If

                If rbOutputArea.Checked = True Then
                    Area = New cArea
                    Area.Name = goPublic.GetLanguageValue(371, "", "", "", "", "", "", "") & "_" & CStr(goPublic.GetMapObjectsCountFromLayer(Layer, "??????") + 1)
                End If

                Dim idy As Integer
                For idy = 0 To DataGridImport.Rows.Count - 1
                    ' Rows marked with anything but LibText_2 are skipped entirely and do not
                    ' count in ObjectLoop.
                    If DataGridImport.Rows(idy).Cells(0).Value = LibText_2 Then 'Include this row in import...
                        bInGroup = False

                        Dim S1 As String = ""
                        Dim S2 As String = ""
                        Dim S3 As String = ""
                        Dim S4 As String = ""
                        ' A column index of 0 means "none" was chosen, so that coordinate string
                        ' stays empty and is passed to ValidateCoordinates as is.
                        If iX > 0 Then S1 = CStr(DataGridImport.Rows(idy).Cells(iX).Value)
                        If iY > 0 Then S2 = CStr(DataGridImport.Rows(idy).Cells(iY).Value)
                        If goPublic.ValidateCoordinates(CrdSys_Screen, S1, S2, lbX.Text, lbY.Text, ErrorMessage) = True Then
                            ' Converts the text coordinates from the chosen system into system
                            ' 100, the same system GetAltitude is later asked for.
                            goPublic.WorldConverter.MathConvert(CrdSys_Screen, 100, S1, S2, dX, dY)
                            bInGroup = True
                            Try
                                If iName > 0 Then
                                    Name = CStr(DataGridImport.Rows(idy).Cells(iName).Value)
                                Else
                                    ' Without a name column, names use ObjectLoop, which also
                                    ' counts failed rows; for example, the third included row is
                                    ' named "_3" even if the second failed.
                                    Name = goPublic.GetLanguageValue(201, "", "", "", "", "", "", "") & "_" & CStr(ObjectLoop + 1)
                                End If
                                If Name Is Nothing = True Then Name = ""

                                If iNote > 0 Then
                                    Note = DataGridImport.Rows(idy).Cells(iNote).Value.ToString
                                Else
                                    Note = ""
                                End If
                                If Note Is Nothing = True Then Note = ""

                                If iUrl > 0 Then
                                    ImageFilename = DataGridImport.Rows(idy).Cells(iUrl).Value.ToString
                                Else
                                    ImageFilename = ""
                                End If
                                If ImageFilename Is Nothing = True Then ImageFilename = ""

                                If iAlt > 0 Then 'get altitude
                                    ' Val only accepts "." as decimal point, so the local
                                    ' separator is swapped first. For example, with separator ","
                                    ' and unit "ft", "12,5 ft" becomes "12.5" and then 12.5 /
                                    ' Dist.Factor.
                                    S3 = DataGridImport.Rows(idy).Cells(iAlt).Value.ToString.Replace(goPublic.DecimalSeparator, ".")
                                    S3 = Replace(S3.ToUpper, Dist.Unit.ToUpper, "", , , CompareMethod.Binary)
                                    S3 = Replace(S3, " ", "", , , CompareMethod.Binary)
                                    dAlt = Val(S3) / Dist.Factor
                                Else 'get from Dem
                                    ' Without an altitude column, the altitude is looked up from
                                    ' elevation data at the converted position.
                                    dAlt = goPublic.GetAltitude(100, dX, dY, False, "")
                                End If

                                If iSpeed > 0 Then 'get Speed
                                    S4 = DataGridImport.Rows(idy).Cells(iSpeed).Value.ToString.Replace(goPublic.DecimalSeparator, ".")
                                    S4 = Replace(S4.ToUpper, Speed.Unit.ToUpper, "", , , CompareMethod.Binary)
                                    S4 = Replace(S4, " ", "", , , CompareMethod.Binary)
                                    dSpeed = Val(S4) / Speed.Factor
                                Else
                                    dSpeed = 0
                                End If

                                If iTime > 0 Then 'get DateTime
                                    ' Date.Parse uses the current culture, and a cell it cannot
                                    ' read throws into the Catch below, which counts the row as an
                                    ' error.
                                    DTime = Date.Parse(DataGridImport.Rows(idy).Cells(iTime).Value.ToString)
                                Else
                                    ' Without a time column, every point is stamped with the
                                    ' moment it is imported.
                                    DTime = Date.Now()
                                End If

                                'get group
                                If iGrouping > 0 Then
                                    ' The first valid row with a group value replaces the
                                    ' sentinels with that value and renames the current object to
                                    ' it, so no split happens on that row.
                                    If GroupByLast = "True" And GroupByNew = "False" Then 'get First Entry
                                        GroupByLast = DataGridImport.Rows(idy).Cells(iGrouping).Value.ToString
                                        GroupByNew = DataGridImport.Rows(idy).Cells(iGrouping).Value.ToString
                                        If rbOutputWpts.Checked = True Then WayPoints.Name = GroupByNew
                                        If rbOutputRoute.Checked = True Then Route.Name = GroupByNew
                                        If rbOutputArea.Checked = True Then Area.Name = GroupByNew
                                    Else
                                        GroupByNew = DataGridImport.Rows(idy).Cells(iGrouping).Value.ToString
                                    End If
                                End If

                                ' Example: group values A, A, B give an object named "A" with two
                                ' points, which is finalized and added here on the third row. A
                                ' new object "B" then takes the third point.
                                If iGrouping > 0 AndAlso GroupByNew <> GroupByLast Then 'start new waypoint, route, area

                                    If rbOutputWpts.Checked = True Then
                                        WayPoints.Name = GroupByLast
                                        WayPoints.AfterEdit(False)
                                        Layer.MapObjects.Add(WayPoints)
                                        WayPoints = New cWpts
                                        WayPoints.Name = GroupByNew
                                    End If
                                    If rbOutputRoute.Checked = True Then
                                        Route.Name = GroupByLast
                                        Route.AfterEdit(False)
                                        Layer.MapObjects.Add(Route)
                                        Route = New cRoute
                                        Route.Name = GroupByNew
                                    End If
                                    If rbOutputArea.Checked = True Then
                                        Area.Name = GroupByLast
                                        Area.AfterEdit(False)
                                        Layer.MapObjects.Add(Area)
                                        Area = New cArea
                                        Area.Name = GroupByNew
                                    End If

                                    GroupByLast = GroupByNew
                                End If

                                ' Points are added after any group split, so the row that starts a
                                ' new group becomes the first point of the new object.
                                If bInGroup = True Then
                                    Dim Point As New cPoint(dX, dY, dAlt, False)
                                    Point.Name = Name
                                    Point.Note = Note
                                    Point.Url = ImageFilename
                                    Point.Speed = dSpeed
                                    Point.DateTime = DTime
                                    If rbOutputWpts.Checked = True Then WayPoints.Points.Add(Point)
                                    If rbOutputRoute.Checked = True Then Route.Points.Add(Point)
                                    If rbOutputArea.Checked = True Then Area.Points.Add(Point)
                                End If

                            Catch ex As Exception
                                ObjectError += 1
                                'Log error
                                goPublic.LogError(CStr(goPublic.Script.ProductName), CStr(goPublic.Script.Version), "frmImportDelimitedText.FinishImport", "", "", ex.Message, "", False)
                                ' A row that throws is counted as an error and adds no point; the
                                ' loop continues with the next row.
                                bInGroup = False
                            End Try
                        Else
                            ' Rows whose coordinates fail validation are logged with the raw X;Y
                            ' text and counted as errors.
                            ObjectError += 1
                            'Log error
                            goPublic.LogError(CStr(goPublic.Script.ProductName), CStr(goPublic.Script.Version), "frmImportDelimitedText.FinishImport", "", "", ErrorMessage, S1 + ";" + S2, False)
                        End If
                        ' ObjectLoop counts every included row, valid or not, so it can be
                        ' compared with ObjectError below.
                        ObjectLoop += 1
                    End If
                    goPublic.Progress.Value = idy
                Next idy

                ' The last open object is always finalized and added after the loop; without
                ' grouping it is the only one, holding every imported point.
                If rbOutputWpts.Checked = True Then
                    WayPoints.AfterEdit(False)
                    Layer.MapObjects.Add(WayPoints)
                End If
                If rbOutputRoute.Checked = True Then
                    Route.AfterEdit(False)
                    Layer.MapObjects.Add(Route)
                End If
                If rbOutputArea.Checked = True Then
                    Area.AfterEdit(False)
                    Layer.MapObjects.Add(Area)
                End If

                ' No errors commit silently. Errors on every included row (ObjectError =
                ' ObjectLoop) show an error and keep the dialog open. Partial failures warn but
                ' still commit; for example, 2 failures out of 5 rows still import 3 points.
                Select Case ObjectError
                    Case 0
                        ShowMessageBox = True
                    Case ObjectLoop
                        MessageBox.Show(goPublic.GetLanguageValue(425, "", "", "", "", "", "", ""), CStr(goPublic.Script.ProductName + goPublic.GetLanguageValue(422, "", "", "", "", "", "", "")), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        ShowMessageBox = False
                    Case Else
                        MessageBox.Show(goPublic.GetLanguageValue(426, "", "", "", "", "", "", ""), CStr(goPublic.Script.ProductName + goPublic.GetLanguageValue(422, "", "", "", "", "", "", "")), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        ShowMessageBox = True
                End Select

                If ShowMessageBox = True Then

                    ' The order is: layer into group, group into goPublic.Groups, then refresh the
                    ' explorer and redraw, then mark the project unsaved and record history.
                    goPublic.SetMapObjectsMoveableState(Layer, False)
                    ' The layer and the new objects reach the project only here; on the all-failed
                    ' path they are simply discarded.
                    Group.Layers.Add(Layer)
                    goPublic.Groups.Add(Group)
                    frmMain.fExplorer.PopulateProject("", True)
                    goPublic.RedrawScreen(False, True, True, False, True)
                    goPublic.ProjectDefault = False
                    goPublic.ProjectSaved = False
                    goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(427, System.IO.Path.GetFileName(Pathname), "", "", "", "", "", ""))

                End If
            End If
        End If

        goPublic.SetProgressBar(0, 0, 0, True)
        goPublic.SetInfoText("", True)
        frmMain.Cursor = Cursors.Default

        Return ShowMessageBox

    End Function

    ''' <summary>
    ''' Applies the shared fixed-size/auto-scroll form setup when the form loads.
    ''' </summary>
    Private Sub frmImportDelimitedText_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        goPublic.PrepareFixedSizeFormAutoScroll(Me)
    End Sub

    ''' <summary>
    ''' Escape closes the dialog without importing, like Cancel.
    ''' </summary>
    Private Sub frmImportText_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Option changes only take effect through this button, which splits TextLines again with the
    ''' current delimiter, qualifier and header settings.
    ''' </summary>
    Private Sub btnApplyOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyOptions.Click
        FillDataGrid()
    End Sub

    ''' <summary>
    ''' Sets all selected rows to the opposite of the first selected row's marker. For example,
    ''' selecting one included and one excluded row, with the included one first, excludes both.
    ''' </summary>
    Private Sub btnTrueFalse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTrueFalse.Click
        If DataGridImport.SelectedRows.Count < 1 Then Exit Sub
        frmMain.Cursor = Cursors.WaitCursor
        goPublic.SetInfoText(goPublic.GetLanguageValue(417, "", "", "", "", "", "", ""), False) ' "Toggle true/false values"
        goPublic.SetProgressBar(0, DataGridImport.SelectedRows.Count - 1, 0, False)
        Dim InckludeText As String = CStr(DataGridImport.SelectedRows(0).Cells(0).Value)
        Dim OutText As String = ""
        If InckludeText = LibText_2 Then
            OutText = LibText_3
        Else
            OutText = LibText_2
        End If

        Dim CellStyle As New DataGridViewCellStyle
        ' Excluded rows are drawn in the dimmed ControlDark color, and included rows in normal
        ' text color.
        If OutText = LibText_2 Then
            CellStyle.ForeColor = System.Drawing.Color.FromKnownColor(KnownColor.ControlText)
        Else
            CellStyle.ForeColor = System.Drawing.Color.FromKnownColor(KnownColor.ControlDark)
        End If

        DataGridImport.SuspendLayout()
        Dim I As Integer
        For I = 0 To DataGridImport.SelectedRows.Count - 1
            DataGridImport.SelectedRows(I).Cells(0).Value = OutText
            DataGridImport.SelectedRows(I).DefaultCellStyle = CellStyle
            goPublic.Progress.Value = I
        Next I
        DataGridImport.ResumeLayout()
        goPublic.SetProgressBar(0, 0, 0, True)
        goPublic.SetInfoText("", True)
        frmMain.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Builds the name key from LibUnits_CoordSys, the system id and the UI language (for id 5:
    ''' "/CoordSys/Names/Sys5" plus the language). An empty axis name disables that coordinate
    ''' combo.
    ''' </summary>
    Private Sub cmbCrdSys_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbCrdSys.SelectedIndexChanged
        Dim CrdSys_Screen As Integer = Val(CType(Me.cmbCrdSys.SelectedItem, cListItem).ItemData)
        Dim CoordX As String = ""
        Dim CoordY As String = ""
        goPublic.GetCoordSysName(LibUnits_CoordSys & CrdSys_Screen.ToString & "" & goPublic.Settings.Language, CoordX, CoordY)
        lbX.Text = CoordX
        lbY.Text = CoordY

        If lbX.Text <> "" Then
            cmbX.Enabled = True
        Else
            cmbX.Enabled = False
        End If

        If lbY.Text <> "" Then
            cmbY.Enabled = True
        Else
            cmbY.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Typing a custom delimiter selects the Other option, so the next Apply uses it; the grid is
    ''' not refreshed here.
    ''' </summary>
    Private Sub txtOther_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtOther.TextChanged
        rbD5.Checked = True
    End Sub

    ''' <summary>
    ''' Closes only after a committed import; on validation or total failure the dialog stays open
    ''' for corrections.
    ''' </summary>
    Private Sub btnFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFinish.Click
        If FinishImport() = True Then Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
