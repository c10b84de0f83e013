''' <summary>
''' A dialog that collects values for a list of attribute objects plus a date and time, either for a
''' new record or, after SetEditMode, for editing one. On load it fills a grid with one row per
''' attribute, and edits in the value column are written straight back into that attribute's
''' NewValue. A right-click on a value cell offers the attribute's listed values as choices. OK
''' stays open while any non-nullable attribute has an empty NewValue, then joins the date picker's
''' day with the time picker's clock into DateTime. Callers must set Attributes before showing the
''' form, because Load reads it.
''' </summary>
Public Class frmNewRecord
    Public Attributes As ArrayList = Nothing
    Public DateTime As Date = Nothing

    ''' <summary>
    ''' Starts as Cancel, so closing the form any way other than OK reports Cancel.
    ''' </summary>
    Private mResult As DialogResult = Windows.Forms.DialogResult.Cancel
    Private VbActive As Boolean = False
    ''' <summary>
    ''' Raised while LoadAttributes writes cells, so gridNew_CellChange ignores those writes.
    ''' </summary>
    Private CbLoadedAttributes As Boolean = False

    'Purpose 	: Set edit mode
    Public Sub SetEditMode(ByVal eAttributes As ArrayList, ByVal eDateTime As Date)
        ' Must run before the form is shown, since frmNewRecord_Load reads VbActive to pick the
        ' title. The list reference is stored, so the form and the caller use the same list.
        VbActive = True
        Attributes = eAttributes
        ' Both pickers get the full value; btnOK_Click later takes only the date from dtpDate and
        ' only the clock from dtpTime.
        Me.dtpDate.Value = eDateTime
        Me.dtpTime.Value = eDateTime
    End Sub

    'Purpose 	: Load attributes
    Private Sub LoadAttributes()
        CbLoadedAttributes = True
        gridNew.AutoRedraw = False
        ' Row 0 is the hidden header row, so with 3 attributes the grid has 4 rows and the data
        ' sits in rows 1 to 3.
        gridNew.Rows = Attributes.Count + 1
        gridNew.Cols = 3
        gridNew.Row(0).Visible = False
        ' Column 0 stays hidden; each row's tag there holds the attribute's index in Attributes.
        gridNew.Column(0).Visible = False
        gridNew.Column(1).Width = 100
        gridNew.Column(2).Width = 150
        'descriptions
        gridNew.Cell(0, 1).Text = GetLanguageValue(968, "", "", "", "", "", "", "")
        gridNew.Cell(0, 2).Text = GetLanguageValue(969, "", "", "", "", "", "", "")
        'values
        Dim curAttribute As cDbAttribute = Nothing
        Dim uniqueValues As ArrayList = Nothing
        For r As Integer = 0 To Attributes.Count - 1
            curAttribute = CType(Attributes.Item(r), cDbAttribute)
            'add value to Grid tag for easy detection
            gridNew.Cell(r + 1, 0).Tag = r.ToString
            'name
            gridNew.Cell(r + 1, 1).Text = curAttribute.Name
            ' Bold names mark the attributes that btnOK_Click requires to be non-empty.
            If curAttribute.AllowNull = False Then
                gridNew.Cell(r + 1, 1).FontBold = True
            End If
            ' Locking the name column leaves column 2 as the only editable one.
            gridNew.Cell(r + 1, 1).Locked = True
            gridNew.Cell(r + 1, 1).BackColor = curAttribute.DisplayColor
            gridNew.Cell(r + 1, 1).Border(15) = 1
            'value
            gridNew.Cell(r + 1, 2).Text = curAttribute.NewValue
            gridNew.Cell(r + 1, 2).CellType = FlexCell.CellTypeEnum.Textbox
        Next
        gridNew.AutoRedraw = True
        gridNew.Refresh()
        CbLoadedAttributes = False
    End Sub

    Private Sub gridNew_CellChange(sender As Object, e As FlexCell.Grid.CellChangeEventArgs) Handles gridNew.CellChange
        If CbLoadedAttributes = True Then Exit Sub
        'new value must only be the value since attributes cannot be changed
        'data
        If e.Row < 1 Then Exit Sub
        'value
        If e.Col <> 2 Then Exit Sub
        ' The hidden tag maps the grid row back to its list index. A tag of "2" gives 2 through
        ' Val.
        Dim r As Integer = CInt(Val(gridNew.Cell(e.Row, 0).Tag))
        Dim newAttribute As cDbAttribute = CType(Attributes.Item(r), cDbAttribute)
        newAttribute.NewValue = gridNew.Cell(e.Row, e.Col).Text
    End Sub

    Private Sub gridNew_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles gridNew.MouseDown
        If e.Button <> System.Windows.Forms.MouseButtons.Right Then Exit Sub
        If gridNew.MouseRow < 1 Then Exit Sub
        If gridNew.MouseCol < 1 Then Exit Sub
        ' Selects the cell under the pointer on right press, so the menu opened on release matches
        ' the highlighted cell.
        gridNew.Range(gridNew.MouseRow, gridNew.MouseCol, gridNew.MouseRow, gridNew.MouseCol).SelectCells()
    End Sub

    Private Sub gridNew_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles gridNew.MouseUp
        If e.Button <> System.Windows.Forms.MouseButtons.Right Then Exit Sub
        If gridNew.MouseRow < 1 Then Exit Sub
        If gridNew.MouseCol < 1 Then Exit Sub
        ' The checks above skip the header row and the hidden index column before this tag lookup.
        Dim r As Integer = CInt(Val(gridNew.Cell(gridNew.MouseRow, 0).Tag))
        Dim curAttribute As cDbAttribute = CType(Attributes.Item(r), cDbAttribute)
        Dim contextMenu As New ContextMenu
        Dim m As MenuItem = Nothing
        Select Case gridNew.MouseCol
            Case 2
                Select Case curAttribute.VarType
                    ' Type "M" gets a single disabled item and offers no values to pick.
                    Case "M"
                        m = contextMenu.MenuItems.Add(GetLanguageValue(978, "", "", "", "", "", "", ""))
                        m.Enabled = False
                    Case Else
                        'values
                        If curAttribute.Values Is Nothing Then Exit Sub
                        For v As Integer = 0 To curAttribute.Values.Count - 1
                            m = contextMenu.MenuItems.Add(CStr(curAttribute.Values.Item(v)), AddressOf grid_Menu)
                            ' The tag carries the grid row, so grid_Menu knows which row to fill.
                            m.Tag = gridNew.MouseRow.ToString
                        Next
                End Select
            Case Else
        End Select
        'show
        If contextMenu.MenuItems.Count > 0 Then contextMenu.Show(gridNew, e.Location)
    End Sub

    Private Sub grid_Menu(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Late-bound access to Tag and Text writes the chosen item's text into column 2 of the
        ' stored row.
        gridNew.Cell(CInt(Val(sender.tag)), 2).Text = sender.text
    End Sub

    Private Sub frmNewRecord_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        'form language
        If VbActive = False Then
            Me.Text = GetLanguageValue(963, "", "", "", "", "", "", "")
        Else
            Me.Text = GetLanguageValue(979, "", "", "", "", "", "", "")
        End If
        Me.gbDateTime.Text = GetLanguageValue(970, "", "", "", "", "", "", "")
        Me.gbData.Text = GetLanguageValue(971, "", "", "", "", "", "", "")
        Me.lbInfo.Text = GetLanguageValue(1180, "", "", "", "", "", "", "")
        Me.btnOK.Text = GetLanguageValue(384, "", "", "", "", "", "", "")
        Me.btnCancel.Text = GetLanguageValue(374, "", "", "", "", "", "", "")
        ' The grid is filled after the captions, using the Attributes set by the caller.
        LoadAttributes()
        PrepareFixedSizeFormAutoScroll(Me)
        frmMain.Cursor = Cursors.Default
    End Sub

    Private Sub frmNewRecord_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            btnCancel_Click(sender, e)
        End If
    End Sub

    Private Sub frmNewRecord_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Applies the result chosen by btnOK_Click or btnCancel_Click at close.
        Me.DialogResult = mResult
    End Sub

    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        'check if some mandatory field is empty
        Dim curAttribute As cDbAttribute = Nothing
        For i As Integer = 0 To Attributes.Count - 1
            curAttribute = CType(Attributes.Item(i), cDbAttribute)
            ' Only an exact empty string counts as missing. Nullable attributes may stay empty.
            If curAttribute.AllowNull = False And curAttribute.NewValue = "" Then
                MessageBox.Show(GetLanguageValue(974, "", "", "", "", "", "", ""), Script.Title + GetLanguageValue(975, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
        Next
        'date and time
        DateTime = New Date(dtpDate.Value.Year, dtpDate.Value.Month, dtpDate.Value.Day, dtpTime.Value.Hour, dtpTime.Value.Minute, dtpTime.Value.Second)
        mResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        mResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
