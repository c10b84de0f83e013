Imports DravaRex.Abstract
Imports Zennoza.MainForm
Imports Zennoza.classEndecoder
Imports Zennoza.Form1

''' <summary>
''' Dialog that builds a SELECT over Bill_dbf from an optional date range and per-attribute
''' conditions, and leaves the statement in SQL for the caller. The caller must set Attributes and
''' ConnDb before showing it, since Load fills the grid from Attributes and OK runs the query on
''' ConnDb. Each grid row edits one cDbAttribute, found through the index kept in the hidden column
''' 0 Tag; typed values and context-menu choices flow into its NewValue and SqlOperator, which
''' btnOK_Click reads back. Only a query that executes without error sets myResult to OK, and the
''' FormClosed handler turns that into DialogResult.
''' </summary>
Public Class frmDatabaseSearch

    ''' <summary>SQL string returned to the caller function</summary>
    ''' <remarks></remarks>
    Public SQL As String = ""
    ''' <summary>Sqlite database connection</summary>
    ''' <remarks></remarks>
    Public ConnDb As SQLite.SQLiteConnection = Nothing
    ''' <summary>Starting table attribute list</summary>
    ''' <remarks></remarks>
    Public Attributes As ArrayList = Nothing
    ''' <summary>The enumeration value to be returned to the caller function</summary>
    ''' <remarks></remarks>
    Private myResult As DialogResult = System.Windows.Forms.DialogResult.Cancel
    ''' <summary>
    ''' True while oneDbAttributes fills the grid, so gridNew_CellChange ignores the cells being
    ''' populated instead of writing them back into the attributes.
    ''' </summary>
    Private bLoading As Boolean = False

    ''' <summary>
    ''' Row i+1 shows Attributes(i): column 1 holds the name (bold when nulls are not allowed),
    ''' column 2 the operator and column 3 the value. Columns 1 and 2 are locked, so the operator
    ''' can only come from the right-click menu.
    ''' </summary>
    Private Sub oneDbAttributes()
        bLoading = True
        Dim i As Integer : i = -1
        Dim a As cDbAttribute : a = Nothing
        gridNew.AutoRedraw = False
        ' One extra row because row 0 is the header row.
        gridNew.Rows = Attributes.Count + 1 : gridNew.Cols = 4
        gridNew.Row(0).Visible = False
        gridNew.Column(0).Visible = False
        'set columns width -----------------------------------
        gridNew.Column(1).Width = 100
        gridNew.Column(2).Width = 60
        gridNew.Column(3).Width = 150
        'set header ------------------------------------------
        gridNew.Cell(0, 1).Text = goPublic.GetLanguageValue(968, "", "", "", "", "", "", "")        'attribute
        gridNew.Cell(0, 2).Text = goPublic.GetLanguageValue(1033, "", "", "", "", "", "", "")        'operator
        gridNew.Cell(0, 3).Text = goPublic.GetLanguageValue(969, "", "", "", "", "", "", "")        'value
        For i = 0 To Attributes.Count - 1
            a = Attributes(i)
            ' The index in the hidden column lets the event handlers map a grid row back to its
            ' attribute.
            gridNew.Cell(i + 1, 0).Tag = i.ToString
            gridNew.Cell(i + 1, 1).Text = a.Name
            If a.AllowNull = False Then
                gridNew.Cell(i + 1, 1).FontBold = True
            End If
            gridNew.Cell(i + 1, 1).Locked = True
            gridNew.Cell(i + 1, 1).BackColor = a.DisplayColor
            gridNew.Cell(i + 1, 1).Border(FlexCell.EdgeEnum.AllEdges) = FlexCell.LineStyleEnum.Thin
            gridNew.Cell(i + 1, 2).Locked = True
            gridNew.Cell(i + 1, 3).Text = a.NewValue
            gridNew.Cell(i + 1, 3).CellType = FlexCell.CellTypeEnum.TextBox
        Next
        ' Redraw was switched off during the fill; turning it back on and refreshing paints the
        ' whole grid once.
        gridNew.AutoRedraw = True : gridNew.Refresh() : bLoading = False

    End Sub

    ''' <summary>
    ''' Keeps each cDbAttribute in step with the grid: column 2 text goes into SqlOperator and
    ''' column 3 text into NewValue, which btnOK_Click reads later.
    ''' </summary>
    Private Sub gridNew_CellChange(ByVal sender As Object, ByVal c As FlexCell.Grid.CellChangeEventArgs) Handles gridNew.CellChange
        If bLoading = True Then : Exit Sub : End If
        ' Row 0 is the header and has no attribute behind it.
        If c.Row < 1 Then : Exit Sub : End If
        Dim myAttributeIndex As Integer : myAttributeIndex = Val(gridNew.Cell(c.Row, 0).Tag)
        Dim a1 As cDbAttribute : a1 = Attributes(myAttributeIndex)


        Select Case c.Col
            Case 2    'operator -----------------------------------------------------------------------------
                a1.SqlOperator = gridNew.Cell(c.Row, c.Col).Text
            Case 3    'values
                a1.NewValue = gridNew.Cell(c.Row, c.Col).Text
        End Select

    End Sub

    ''' <summary>
    ''' Selects the cell under a right-click, skipping the header row and hidden column, so it is
    ''' highlighted before MouseUp opens its menu.
    ''' </summary>
    Private Sub gridNew_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gridNew.MouseDown
        If e.Button <> Windows.Forms.MouseButtons.Right Then : Exit Sub : End If
        If gridNew.MouseRow < 1 Then : Exit Sub : End If
        If gridNew.MouseCol < 1 Then : Exit Sub : End If
        gridNew.Range(gridNew.MouseRow, gridNew.MouseCol, gridNew.MouseRow, gridNew.MouseCol).SelectCells()
    End Sub
    ''' <summary>
    ''' Builds a right-click menu from the column and the attribute's VarType. Each clickable item
    ''' carries "row;col" in its Tag so grid_clickContextmenu knows which cell to fill.
    ''' </summary>
    Private Sub gridNew_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gridNew.MouseUp
        If e.Button <> Windows.Forms.MouseButtons.Right Then : Exit Sub : End If
        If gridNew.MouseRow < 1 Then : Exit Sub : End If
        If gridNew.MouseCol < 1 Then : Exit Sub : End If
        Dim i As Integer : i = Val(gridNew.Cell(gridNew.MouseRow, 0).Tag)
        Dim a1 As cDbAttribute : a1 = Attributes(i)
        Dim cm As ContextMenu : cm = New ContextMenu
        Dim m As MenuItem = Nothing
        Select Case gridNew.MouseCol
            ' Operators offered: Double gets =, <>, > and >=; DateTime gets =, IS NULL and IS NOT
            ' NULL; any other type gets only =.
            Case 2    'operators
                Select Case a1.VarType
                    Case "System.Double"
                        m = cm.MenuItems.Add("=", AddressOf grid_clickContextmenu)
                        m.Tag = gridNew.MouseRow.ToString & ";" & gridNew.MouseCol.ToString
                        m = cm.MenuItems.Add("<>", AddressOf grid_clickContextmenu)
                        m.Tag = gridNew.MouseRow.ToString & ";" & gridNew.MouseCol.ToString
                        m = cm.MenuItems.Add(">", AddressOf grid_clickContextmenu)
                        m.Tag = gridNew.MouseRow.ToString & ";" & gridNew.MouseCol.ToString
                        m = cm.MenuItems.Add(">=", AddressOf grid_clickContextmenu)
                        m.Tag = gridNew.MouseRow.ToString & ";" & gridNew.MouseCol.ToString
                    Case "System.DateTime"
                        m = cm.MenuItems.Add("=", AddressOf grid_clickContextmenu)
                        m.Tag = gridNew.MouseRow.ToString & ";" & gridNew.MouseCol.ToString
                        m = cm.MenuItems.Add("IS NULL", AddressOf grid_clickContextmenu)
                        m.Tag = gridNew.MouseRow.ToString & ";" & gridNew.MouseCol.ToString
                        m = cm.MenuItems.Add("IS NOT NULL", AddressOf grid_clickContextmenu)
                        m.Tag = gridNew.MouseRow.ToString & ";" & gridNew.MouseCol.ToString
                    Case Else
                        m = cm.MenuItems.Add("=", AddressOf grid_clickContextmenu)
                        m.Tag = gridNew.MouseRow.ToString & ";" & gridNew.MouseCol.ToString
                End Select

            Case 3    'values
                Select Case a1.VarType
                    Case "System.Double"
                        ' For numbers a single disabled item is shown, so nothing can be picked.
                        m = cm.MenuItems.Add(goPublic.GetLanguageValue(978, "", "", "", "", "", "", ""))
                        m.Enabled = False
                    Case Else    'same values already stored in db column
                        ' With no stored values there is nothing to list, so no menu appears.
                        If a1.Values Is Nothing Then : Exit Sub : End If
                        Dim k As Integer
                        For k = 0 To a1.Values.Count - 1
                            m = cm.MenuItems.Add(a1.Values(k), AddressOf grid_clickContextmenu)
                            m.Tag = gridNew.MouseRow.ToString & ";" & gridNew.MouseCol.ToString
                        Next
                End Select
        End Select
        ' A right-click on column 1 adds no items, so no menu is shown there.
        If cm.MenuItems.Count > 0 Then : cm.Show(gridNew, e.Location) : End If
    End Sub
    ''' <summary>
    ''' Splits the "row;col" Tag and writes the chosen text into that cell; for example Tag "4;2"
    ''' with text "&gt;=" sets row 4, column 2. The handler reads sender.Tag and sender.Text through
    ''' late binding.
    ''' </summary>
    Private Sub grid_clickContextmenu(ByVal sender As Object, ByVal e1 As EventArgs)
        Dim s() As String = Split(sender.Tag, ";")
        gridNew.Cell(Val(s(0)), Val(s(1))).Text = sender.Text

    End Sub

    Private Sub dlg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = goPublic.GetLanguageValue(921, "", "", "", "", "", "", "")        'database search
        gbDateTime.Text = goPublic.GetLanguageValue(970, "", "", "", "", "", "", "")        'date filter
        chkDTFrom.Text = goPublic.GetLanguageValue(1031, "", "", "", "", "", "", "")        'From
        chkDTTo.Text = goPublic.GetLanguageValue(1032, "", "", "", "", "", "", "")        'To
        gbData.Text = goPublic.GetLanguageValue(971, "", "", "", "", "", "", "")        'filter by attributes
        lbInfo.Text = goPublic.GetLanguageValue(1181, "", "", "", "", "", "", "")
        btnOK.Text = goPublic.GetLanguageValue(384, "", "", "", "", "", "", "")        'ok
        btnCancel.Text = goPublic.GetLanguageValue(374, "", "", "", "", "", "", "")        'cancel
        ' Defaults both limits to today, from 00:00:00 to 23:59:59. btnOK_Click takes the date
        ' from the date pickers and the time from the time pickers.
        Me.dtpDateFrom.Value = Date.Now()
        Me.dtpTimeFrom.Value = New Date(Date.Now.Year, Date.Now.Month, Date.Now.Day, 0, 0, 0)
        Me.dtpDateTo.Value = Date.Now()
        Me.dtpTimeTo.Value = New Date(Date.Now.Year, Date.Now.Month, Date.Now.Day, 23, 59, 59)
        ' Must run after Attributes has been set, because the grid size comes from
        ' Attributes.Count.
        Call oneDbAttributes()
        Call goPublic.PrepareFixedSizeFormAutoScroll(Me)
        frmMain.Cursor = Cursors.Default

    End Sub

    Private Sub _KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Escape does the same as Cancel.
        If e.KeyCode = Keys.Escape Then : btnCancel_Click(sender, e) : End If

    End Sub


    Private Sub _FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' DialogResult comes from myResult at close, so a window closed any other way keeps the
        ' default Cancel.
        Me.DialogResult = myResult
    End Sub

    Private Sub chkDTFrom_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDTFrom.CheckedChanged
        Me.dtpDateFrom.Enabled = Me.chkDTFrom.Checked
        Me.dtpTimeFrom.Enabled = Me.chkDTFrom.Checked
    End Sub

    Private Sub chkDTTo_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDTTo.CheckedChanged
        Me.dtpDateTo.Enabled = Me.chkDTTo.Checked
        Me.dtpTimeTo.Enabled = Me.chkDTTo.Checked
    End Sub

    ''' <summary>
    ''' "WHERE 1 = 1" lets every filter be appended with " AND ", whether or not another filter
    ''' comes before it.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        SQL = "SELECT * FROM Bill_dbf WHERE 1 = 1"
        If chkDTFrom.Checked Then
            ' Date and time are joined as "yyyy-MM-dd HH:mm:ss". The bounds are strict, so a row
            ' stamped exactly at a limit is left out.
            SQL = SQL & " AND Tm > " + Chr(34) & Me.dtpDateFrom.Value.ToString("yyyy-MM-dd") & " " & _
                              Me.dtpTimeFrom.Value.ToString("HH:mm:ss") & Chr(34)
        End If
        If chkDTTo.Checked Then
            SQL = SQL & " AND Tm < " + Chr(34) & Me.dtpDateTo.Value.ToString("yyyy-MM-dd") & " " & _
                                  Me.dtpTimeTo.Value.ToString("HH:mm:ss") & Chr(34)
        End If

        Dim a1 As cDbAttribute : a1 = Nothing
        Dim i As Integer
        Dim values As New Dictionary(Of String, String)
        For i = 0 To Attributes.Count - 1
            a1 = Attributes(i)
            ' An attribute without an operator adds no condition.
            If a1.SqlOperator = "" Then : GoTo Jump_to_next : End If
            ' An empty value is skipped unless the operator is IS NULL or IS NOT NULL, which need
            ' no value.
            If a1.NewValue = "" And Not a1.SqlOperator.EndsWith("NULL") Then : GoTo Jump_to_next : End If

            Dim s As String = a1.NewValue
            ' One parameter per attribute, named after its index, so names are unique: attribute 2
            ' becomes @p2.
            Dim v As String = "@p" & i.ToString
            Select Case a1.VarType
                Case "System.DateTime"
                    ' With a NULL operator v is empty, so the clause ends at the operator.
                    ' Otherwise the parameter is wrapped in strftime.
                    v = If(a1.SqlOperator.EndsWith("NULL"), "", "strftime('%Y.%m.%d %H:%M:%S', " + v + ")")
                Case "System.Double"
                    'change decimalseparator with .
                    s = s.Replace(goPublic.DecimalSeparator, ".")
            End Select

            'delete next row after return query "or following value ....."
            s = s.Replace(vbCr, "")

            'change "''" with "'"
            s = s.Replace(Chr(226) + Chr(128) + Chr(153) + Chr(39) + Chr(39), Chr(39))
            ' The value is stored under the parameter name even when the clause does not use it.
            values("@p" & i.ToString) = s

            ' With operator "=" at index 2 and an Id that prints as 7, this appends " AND
            ' Bill_dbf.[7] = @p2".
            SQL = SQL & " AND Bill_dbf.[" + a1.Id.ToString & "] " & a1.SqlOperator & " " & v
Jump_to_next:
        Next
        SQL = SQL & " ORDER BY Tm;"

        ' Runs the command once against ConnDb with the collected parameters, so a bad statement
        ' is caught before the dialog closes.
        Try
            Dim createCmd As SQLite.SQLiteCommand = New SQLite.SQLiteCommand(SQL, ConnDb)
            For Each k As String In values.Keys : createCmd.Parameters.AddWithValue(k, values(k)) : Next
            createCmd.ExecuteReader()
        Catch x As Exception
            ' On failure the error is logged and shown, and the method leaves with myResult
            ' unchanged, so the dialog stays open.
            goPublic.LogError(goPublic.Script.BeginLog, goPublic.Script.EndLog, "System.Data", "2511", "", x.Message, SQL, False)
            MessageBox.Show(goPublic.GetLanguageValue(1011, "", "", "", "", "", "", ""), goPublic.Script.MsgBoxTitle + goPublic.GetLanguageValue(1012, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End Try

        ' Only a successful run reaches this line and returns OK.
        myResult = Windows.Forms.DialogResult.OK : Me.Close()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        myResult = Windows.Forms.DialogResult.Cancel : Me.Close()
    End Sub


End Class
