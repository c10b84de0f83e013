''' <summary>
''' Lets the user edit a 181-row table of velocities, held in QuoModules.QuoRule.QuoRuleArray,
''' through a two-column FlexCell grid with one row per label from 90 down to -90. On load the grid
''' is built and filled, and a copy of the array is kept. Each edit in gridQuo_CellChange is checked
''' and then written straight into the shared array, either as a fixed value (SlopeLimit) or cleared
''' to -1. recalculate fills the free rows by linear interpolation outward from row 91 before the
''' array is saved. Closing by any path other than OK puts the kept copy back, and the flags hlopec
''' and noRecalc silence the cell-change handler while code writes to the grid.
''' </summary>
Public Class frmQuoRule

    ''' <summary>
    ''' Shallow copy of QuoRuleArray taken after the first fill. Edits always replace whole
    ''' elements, so this copy still holds the entries as they were at load.
    ''' </summary>
    Private listClone As ArrayList = Nothing
    ''' <summary>
    ''' Set only while recalculate runs, so its own grid writes are not checked and stored as user
    ''' anchors.
    ''' </summary>
    Private noRecalc As Boolean = False
    ''' <summary>
    ''' Set while prepareGrid and fillGrid write cells, for the same reason as noRecalc.
    ''' </summary>
    Private hlopec As Boolean = False
    ''' <summary>
    ''' While True, closing the form restores listClone; only btnOK_Click clears it.
    ''' </summary>
    Private saveQuoRule As Boolean = True

    Sub New()
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Loads each caption from goPublic.GetLanguageValue by its numbered key.
    ''' </summary>
    Private Sub translate()
        Me.Text = goPublic.GetLanguageValue(804, "", "", "", "", "", "", "")
        Me.btnRecalculate.Text = goPublic.GetLanguageValue(805, "", "", "", "", "", "", "")
        Me.lbInfo1.Text = goPublic.GetLanguageValue(806, "", "", "", "", "", "", "")
        Me.lbInfo2.Text = goPublic.GetLanguageValue(807, "", "", "", "", "", "", "")
        Me.lbInfo3.Text = goPublic.GetLanguageValue(808, "", "", "", "", "", "", "")
        Me.btnOpen.Text = goPublic.GetLanguageValue(809, "", "", "", "", "", "", "")
        Me.btnSave.Text = goPublic.GetLanguageValue(810, "", "", "", "", "", "", "")

        Me.btnOK.Text = goPublic.GetLanguageValue(384, "", "", "", "", "", "", "")
        Me.btnCancel.Text = goPublic.GetLanguageValue(374, "", "", "", "", "", "", "")

    End Sub

    ''' <summary>
    ''' Fills every row not marked used from the rows that are, working outward from row 91
    ''' (position 0) first upward to row 1 (+90), then downward to row 181 (−90). Grid row r always
    ''' maps to QuoModules.QuoRule.QuoRuleArray(r - 1). noRecalc stops gridQuo_CellChange from handling the text
    ''' written here.
    ''' </summary>
    Private Sub recalculate()
        Me.Cursor = Cursors.WaitCursor
        noRecalc = True
        Me.gridQuo.AutoRedraw = False

        Dim valA As Single = 0
        Dim valB As Single = 0
        Dim slope As Single = 0
        Dim value As Single = 0
        Dim valueR As Single = 0
        Dim QUO As QuoModules.QuoRule.QuoRuleValue

        Dim currLine As Integer = 0

        ' Upward pass. Row 91 is taken as the starting anchor whether or not it is marked.
        For ln As Integer = 91 To 1 Step -1

            If ln = 91 Then
                QUO = QuoModules.QuoRule.QuoRuleArray(ln - 1)
                valA = QUO.Velocity
                currLine = ln

            Else
                QUO = QuoModules.QuoRule.QuoRuleArray(ln - 1)

                ' A marked row is a new anchor; if it sits right next to the last anchor there is
                ' nothing to fill between them.
                If QUO.SlopeLimit Then
                    If ln = (currLine - 1) Then
                        valA = QUO.Velocity
                        currLine = ln
                    Else
                        valB = QUO.Velocity
                        Dim nextRow As Integer = ln
                        Dim stepp As Integer = currLine - nextRow

                        ' Example: anchor row 91 at 5 and next marked row 88 at 8 give stepp 3 and
                        ' slope (5-8)/3 = -1, so rows 90 and 89 get 6 and 7.
                        slope = (valA - valB) / stepp
                        Dim cnt As Integer = 0
                        For x As Integer = currLine - 1 To (currLine - stepp + 1) Step -1
                            cnt = cnt + 1
                            value = (valA - cnt * slope)
                            ' Interpolated values are rounded to one decimal and stored unmarked,
                            ' so a later recalculate treats them as free rows again.
                            valueR = Math.Round(value, 1)
                            ' Grid text always uses '.' as the decimal mark whatever the locale,
                            ' which matches Val, since Val reads only '.'.
                            gridQuo.Cell(x, 1).Text = Replace(valueR.ToString, goPublic.DecimalSeparator, ".")
                            Me.gridQuo.Cell(x, 1).ForeColor = Color.Gray

                            Dim QUOm As New QuoModules.QuoRule.QuoRuleValue
                            QUOm.SlopeLimit = False
                            QUOm.Velocity = valueR
                            QuoModules.QuoRule.QuoRuleArray(x - 1) = QUOm
                        Next

                        currLine = ln
                        valA = QUO.Velocity

                    End If
                Else
                    ' An unmarked row first takes the last anchor's value. If a later anchor turns
                    ' up, the interpolation loop overwrites it; otherwise rows past the last
                    ' anchor stay flat at that value.
                    Me.gridQuo.Cell(ln, 1).Text = Replace(valA.ToString, goPublic.DecimalSeparator, ".")
                    Me.gridQuo.Cell(ln, 1).ForeColor = Color.Gray
                    Dim QUOm As New QuoModules.QuoRule.QuoRuleValue
                    QUOm.SlopeLimit = False
                    QUOm.Velocity = valA
                    QuoModules.QuoRule.QuoRuleArray(ln - 1) = QUOm
                End If

            End If
        Next

        ' Downward pass mirrors the upward one, stepping from row 91 to row 181 with the row
        ' offsets reversed.
        For ln As Integer = 91 To 181

            If ln = 91 Then
                QUO = QuoModules.QuoRule.QuoRuleArray(ln - 1)
                valA = QUO.Velocity
                currLine = ln
            Else
                QUO = QuoModules.QuoRule.QuoRuleArray(ln - 1)

                If QUO.SlopeLimit Then
                    If ln = (currLine + 1) Then
                        valA = QUO.Velocity
                        currLine = ln
                    Else
                        valB = QUO.Velocity
                        Dim nextRow As Integer = ln
                        Dim stepp As Integer = nextRow - currLine
                        slope = (valA - valB) / stepp
                        Dim cnt As Integer = 0

                        For x As Integer = (currLine + 1) To (currLine + stepp - 1)
                            cnt = cnt + 1
                            value = (valA - cnt * slope)
                            valueR = Math.Round(value, 1)
                            gridQuo.Cell(x, 1).Text = Replace(valueR.ToString, goPublic.DecimalSeparator, ".")
                            Me.gridQuo.Cell(x, 1).ForeColor = Color.Gray

                            Dim QUOm As New QuoModules.QuoRule.QuoRuleValue
                            QUOm.SlopeLimit = False
                            QUOm.Velocity = valueR
                            QuoModules.QuoRule.QuoRuleArray(x - 1) = QUOm
                        Next

                        currLine = ln
                        valA = QUO.Velocity

                    End If
                Else
                    Me.gridQuo.Cell(ln, 1).Text = Replace(valA.ToString, goPublic.DecimalSeparator, ".")
                    Me.gridQuo.Cell(ln, 1).ForeColor = Color.Gray
                    Dim QUOm As New QuoModules.QuoRule.QuoRuleValue
                    QUOm.SlopeLimit = False
                    QUOm.Velocity = valA
                    QuoModules.QuoRule.QuoRuleArray(ln - 1) = QUOm
                End If


            End If
        Next
        ' Redraw is held off through both passes and turned back on once here.
        Me.gridQuo.AutoRedraw = True
        Me.gridQuo.Refresh()
        noRecalc = False
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub prepareGrid()

        Me.Cursor = Cursors.WaitCursor
        hlopec = True

        'define formula for changing of colour of rows
        Dim nekaj As Integer = 0
        ' 255/90 spreads the label colour over the 90 rows on each side of row 91. Above it red
        ' stays 255 while green and blue climb from 3 at row 1 to 255 at row 90; below it green
        ' stays 255 while red and blue fall from 252 at row 92 to 0 at row 181.
        Dim change As Double = (255 / 90)
        With Me.gridQuo
            .AutoRedraw = False
            .Cols = 2
            ' Row 0 is the header; rows 1 to 181 hold the table, matching QuoRuleArray indexes 0
            ' to 180.
            .Rows = 182
            .Column(0).Alignment = FlexCell.AlignmentEnum.flexAlignRightCenter
            .Column(1).Alignment = FlexCell.AlignmentEnum.flexAlignRightCenter
            .Column(0).Locked = True
            .Column(1).Locked = False
            .DefaultRowHeight = 15
            .Cell(0, 0).Text = "m"
            .Cell(0, 0).Alignment = FlexCell.AlignmentEnum.flexAlignLeftCenter
            .Cell(0, 1).Text = "elvn"
            .Cell(0, 1).Alignment = FlexCell.AlignmentEnum.flexAlignLeftCenter
            For i As Integer = 1 To 181
                ' Labels run from 90 at row 1 to -90 at row 181, with 0 at row 91.
                .Cell(i, 0).Text = (91 - i) & ", "
            Next
            .Cell(91, 0).BackColor = Color.LightBlue
            .Cell(91, 1).BackColor = Color.LightBlue

            ' Row 69 (label 22) is highlighted; fillGrid and gridQuo_CellChange put this colour
            ' back after their own colouring.
            .Cell(69, 1).BackColor = Color.Yellow

            For j As Integer = 1 To 90
                nekaj = CInt(change * j)
                .Cell(j, 0).BackColor = Color.FromArgb(0, 255, nekaj, nekaj)
            Next
            For j As Integer = 92 To 181
                nekaj = CInt(255 - (change * (j - 91)))
                .Cell(j, 0).BackColor = Color.FromArgb(0, nekaj, 255, nekaj)
            Next

            Me.gridQuo.Cell(91, 1).EnsureVisible()
            .AutoRedraw = True
            .Refresh()

        End With

        hlopec = False
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub fillGrid()
        Me.Cursor = Cursors.WaitCursor
        hlopec = True
        Me.gridQuo.AutoRedraw = False

        Dim x As New QuoModules.QuoRule.QuoRuleValue

        ' Row a+1 shows QuoRuleArray(a), so the array must hold no more than 181 entries.
        For a As Integer = 0 To QuoModules.QuoRule.QuoRuleArray.Count - 1
            x = CType(QuoModules.QuoRule.QuoRuleArray(a), QuoModules.QuoRule.QuoRuleValue)
            Me.gridQuo.Cell(a + 1, 1).Text = Replace(x.Velocity.ToString, goPublic.DecimalSeparator, ".")
            ' Marked anchors are shown bold and black on their label's colour; free rows are grey
            ' on white.
            If x.SlopeLimit Then
                gridQuo.Cell(a + 1, 1).ForeColor = Color.Black

                gridQuo.Cell(a + 1, 1).BackColor = gridQuo.Cell(a + 1, 0).BackColor

                gridQuo.Cell(a + 1, 1).FontBold = True
            Else
                gridQuo.Cell(a + 1, 1).ForeColor = Color.Gray
                gridQuo.Cell(a + 1, 1).BackColor = Color.White
                gridQuo.Cell(a + 1, 1).FontBold = False
            End If
        Next a

        ' Set again after the loop because both styles overwrite the back colour.
        Me.gridQuo.Cell(69, 1).BackColor = Color.Yellow

        Me.gridQuo.AutoRedraw = True
        Me.gridQuo.Refresh()
        hlopec = False

        Me.Cursor = Cursors.Default

    End Sub

    Private Sub gridQuo_CellChange(ByVal a As Object, ByVal b As FlexCell.Grid.CellChangeEventArgs) Handles gridQuo.CellChange

        ' Writes made by prepareGrid, fillGrid or recalculate return here untouched.
        If Me.hlopec = True Then Return
        If Me.noRecalc = True Then Return
        Dim txt As String = ""
        ' The locale decimal separator is swapped to '.' first, so the checks and Val see one
        ' form.
        txt = Trim(Replace(Me.gridQuo.Cell(b.Row, b.Col).Text, goPublic.DecimalSeparator, "."))

        Dim foreignPresent As Boolean = False
        Dim countDecimalSep As Integer = 0
        Dim numberPresent As Boolean = False

        ' The scan accepts only digits and '.'. A '0' alone does not count as a number, so '0' or
        ' '0.0' is rejected.
        If Len(txt) > 0 Then
            Dim lenText As Integer = Len(txt)
            For i As Integer = 1 To lenText
                Select Case Mid(txt, i, 1)
                    Case "0"
                    Case "1", "2", "3", "4", "5", "6", "7", "8", "9"
                        numberPresent = True
                    Case "."
                        countDecimalSep = countDecimalSep + 1

                    Case Else
                        foreignPresent = True
                End Select
            Next
        Else
            ' Empty text skips the checks below and clears the row.
            numberPresent = True
        End If

        If txt <> "" Then

            ' Example: '12.5' passes, while '1.2.3' (two dots), '-4' (foreign sign), '0.05' (below
            ' 0.1) and '250' (above 200) are cleared after the warning.
            If foreignPresent = True Or countDecimalSep > 1 Or (numberPresent = False) Or (Val(txt) < 0.1) Or (Val(txt) > 200) Then

                MessageBox.Show(goPublic.GetLanguageValue(802, "", "", "", "", "", "", ""), goPublic.Script.Name + goPublic.GetLanguageValue(803, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txt = ""

            End If

        End If

        Me.gridQuo.Cell(b.Row, b.Col).Text = txt

        ' Row 91 is the starting anchor for recalculate, so an empty or too-small value there is
        ' replaced by a marked 5. If row 91 was the edited cell, txt becomes 5 so the store below
        ' agrees.
        If Me.gridQuo.Cell(91, 1).Text = "" Or (Val(Me.gridQuo.Cell(91, 1).Text) < 0.1) Then
            Dim QUO As New QuoModules.QuoRule.QuoRuleValue
            QUO = QuoModules.QuoRule.QuoRuleArray(90)
            QUO.SlopeLimit = True
            QUO.Velocity = 5
            QuoModules.QuoRule.QuoRuleArray(90) = QUO
            Me.gridQuo.Cell(91, 1).Text = "5"
            If b.Row = 91 Then txt = "5"
        End If

        ' Array index of the edited row.
        Dim ln As Integer = b.Row - 1
        Dim QUOm As New QuoModules.QuoRule.QuoRuleValue
        ' Non-empty text marks the row as a fixed anchor with the typed value.
        If Me.gridQuo.Cell(b.Row, b.Col).Text <> "" Then
            QUOm = QuoModules.QuoRule.QuoRuleArray(ln)
            QUOm.SlopeLimit = True
            QUOm.Velocity = Val(txt)
            QuoModules.QuoRule.QuoRuleArray(ln) = QUOm
            Me.gridQuo.Cell(b.Row, b.Col).FontBold = True
            Me.gridQuo.Cell(b.Row, b.Col).ForeColor = Color.Black

            gridQuo.Cell(b.Row, b.Col).BackColor = gridQuo.Cell(b.Row, 0).BackColor

            If b.Row = 69 Then Me.gridQuo.Cell(b.Row, b.Col).BackColor = Color.Yellow
        Else
            ' A cleared row becomes free with Velocity -1 until recalculate fills it.
            QUOm = QuoModules.QuoRule.QuoRuleArray(ln)
            QUOm.SlopeLimit = False
            QUOm.Velocity = -1
            QuoModules.QuoRule.QuoRuleArray(ln) = QUOm
            Me.gridQuo.Cell(b.Row, b.Col).FontBold = False
            Me.gridQuo.Cell(b.Row, b.Col).ForeColor = Color.Gray
            Me.gridQuo.Cell(b.Row, b.Col).BackColor = Color.White
        End If

    End Sub


  

    Private Sub wfrmQuoRule_Load(ByVal a As Object, ByVal b As EventArgs) Handles Me.Load
        translate()
        Me.hlopec = False
        Me.noRecalc = False
        Me.saveQuoRule = True
        ' prepareGrid must run before fillGrid, because fillGrid copies each row's label colour
        ' that prepareGrid sets.
        prepareGrid()
        fillGrid()
        ' The snapshot is taken after filling and before any edit, so FormClosed can restore it.
        listClone = CType(QuoModules.QuoRule.QuoRuleArray.Clone, ArrayList)
        goPublic.PrepareFixedSizeFormAutoScroll(Me)

    End Sub

    Private Sub frmQuoRule_KeyDown(ByVal a As Object, ByVal b As KeyEventArgs) Handles Me.KeyDown
        ' Escape follows the cancel path, so edits are dropped.
        If b.KeyCode = Windows.Forms.Keys.Escape Then
            btnCancel_Click(a, b)
        End If
    End Sub

    Private Sub frmQuoRule_FormClosed(ByVal a As Object, ByVal b As FormClosedEventArgs) Handles Me.FormClosed
        ' Puts back the load-time snapshot unless OK was used; this also runs when the window is
        ' closed from its title bar.
        If Me.saveQuoRule = True Then
            QuoModules.QuoRule.QuoRuleArray = listClone
        End If
    End Sub

    Private Sub btnRecalculate_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles btnRecalculate.Click
        recalculate()
        ' recalculate sets only text and grey colour, so fillGrid restyles every row afterwards.
        fillGrid()
    End Sub

    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        Dim opf As New OpenFileDialog
        opf.Title = goPublic.GetLanguageValue(811, "", "", "", "", "", "", "")
        opf.Filter = goPublic.GetLanguageValue(812, "", "", "", "", "", "", "")
        opf.InitialDirectory = goPublic.Settings.LastFolderQuoRule
        ' If the remembered folder no longer exists, the dialog restores the current directory
        ' when it closes.
        opf.RestoreDirectory = Not IO.Directory.Exists(goPublic.Settings.LastFolderQuoRule)

        If opf.ShowDialog(goPublic.GetMainForm()) = DialogResult.OK Then

            goPublic.Settings.LastFolderQuoRule = IO.Path.GetDirectoryName(opf.FileName)

            Me.Cursor = Cursors.WaitCursor
            goPublic.RefreshWindows()
            Me.Refresh()

            Dim lista As New ArrayList
            ' On a failed load the table and grid are left unchanged.
            If Not QuoModules.QuoRule.OpenQuoRuleAs(opf.FileName, lista) Then
                Me.Cursor = Cursors.Default
                Return
            End If

            QuoModules.QuoRule.QuoRuleArray.Clear()
            ' The loaded list replaces the shared array as it is, without recalculation. listClone
            ' is a separate copy, so Cancel still returns to the load-time table.
            QuoModules.QuoRule.QuoRuleArray = CType(lista.Clone, ArrayList)

            fillGrid()

            Me.Cursor = Cursors.Default

        End If
        opf.Dispose()
    End Sub

    Private Sub btnSave_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles btnSave.Click

        Dim osf As New SaveFileDialog
        osf.Title = goPublic.GetLanguageValue(813, "", "", "", "", "", "", "")
        osf.Filter = goPublic.GetLanguageValue(812, "", "", "", "", "", "", "")
        osf.InitialDirectory = goPublic.Settings.LastFolderQuoRule
        osf.RestoreDirectory = Not IO.Directory.Exists(goPublic.Settings.LastFolderQuoRule)
        If osf.ShowDialog(goPublic.GetMainForm()) = DialogResult.OK Then

            goPublic.Settings.LastFolderQuoRule = IO.Path.GetDirectoryName(osf.FileName)

            Me.Cursor = Cursors.WaitCursor
            goPublic.RefreshWindows()
            Me.Refresh()

            ' Free rows are filled first, so every row of QuoRuleArray has a value when
            ' SaveQuoRuleAs runs; the grid is not restyled here.
            recalculate()

            QuoModules.QuoRule.SaveQuoRuleAs(osf.FileName)

            Me.Cursor = Cursors.Default

        End If
        osf.Dispose()

    End Sub


    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Cleared before Close so FormClosed keeps the edited array. recalculate runs before Save
        ' so the free rows hold filled values.
        saveQuoRule = False
        recalculate()
        QuoModules.QuoRule.Save()
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles btnCancel.Click
        ' Keeps the restore flag set, so FormClosed reverts to the load-time snapshot.
        saveQuoRule = True
        Me.Close()
    End Sub
End Class
