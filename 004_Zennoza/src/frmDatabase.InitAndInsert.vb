Imports System.Data.SQLite

Partial Public Class frmDatabase
    Inherits System.Windows.Forms.Form

#Region "Database"

    ''' <summary>
    ''' The connection InitDatabase opens. OpenDatabase calls InitDatabase only while this is
    ''' Nothing, and the conn property in the form's other files returns it.
    ''' </summary>
    Private MyConnection As SQLiteConnection

    ''' <summary>
    ''' Returns False when no database matches the form's Tag or the connection fails to open.
    ''' Otherwise it returns whatever LoadAttributes returns. Each failure logs an error and shows a
    ''' message box, and every path resets the info text and cursor before returning.
    ''' </summary>
    Public Function InitDatabase() As Boolean
        My.Forms.frmMain.Cursor = Cursors.WaitCursor
        goPublic.SetInfoText(goPublic.GetLanguageValue(973, "", "", "", "", "", "", ""), False)

        Dim Result As Boolean = True
        ' The form's Tag is the lookup key. A missing database leaves Name, Text and MyConnection
        ' unchanged.
        Dim Database As cDatabase = goPublic.GetDatabaseFromKey(CStr(Me.Tag))
        If Database Is Nothing Then
            goPublic.LogError(CStr(CallByName(goPublic.Script, StringDecoder.Decode((1953994855 << 4) Xor 1199146206), CallType.Get)), CStr(CallByName(goPublic.Script, StringDecoder.Decode(687471342 Xor 687471394), CallType.Get)), StringDecoder.Decode(-670180508 Xor -670172370), StringDecoder.Decode(-2082709165 Xor 1163565243 Xor -964241298), StringDecoder.Decode(-84399844 Xor -84399590), StringDecoder.Decode(-961009593 Xor -961017371), CStr(Me.Tag), False)
            MessageBox.Show(goPublic.GetLanguageValue(966, Text, "", "", "", "", "", ""), CStr(CallByName(goPublic.Script, StringDecoder.Decode(-625217120 Xor -625216754), CallType.Get) + goPublic.GetLanguageValue(967, Text, "", "", "", "", "", "")), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Result = False
        Else
            ' Me.Name becomes the lowercased key, and GridData.Name is built from it.
            ' LoadDataGridSettings and SaveSettings use these names, so grid and form settings are
            ' stored separately for each database.
            Me.Name = Database.Key.ToLower
            Text = Database.Name
            GridData.Name = Me.Name & StringDecoder.Decode(1069552775 Xor 876777661 Xor 193111516)
            ' A new connection replaces whatever MyConnection held. A failure of the close check
            ' below is ignored.
            MyConnection = New SQLiteConnection
            Try
                If MyConnection.State = ConnectionState.Open Then
                    MyConnection.Close()
                End If
            Catch ex As Exception
            End Try
            Try
                ' The connection string joins the settings' data folder and the database's file
                ' between fixed parts. A failed open is logged with the exception message and
                ' makes the result False.
                MyConnection.ConnectionString = StringDecoder.Decode(1149420656 Xor 1149424526) + goPublic.Settings.DataFolder + StringDecoder.Decode(1652973735 Xor 1652965715) + Database.File + StringDecoder.Decode(-2082709165 Xor 1163565243 Xor -964240408)
                MyConnection.Open()
            Catch ex As Exception
                goPublic.LogError(CStr(CallByName(goPublic.Script, StringDecoder.Decode(725870632 Xor 725871238), CallType.Get)), CStr(CallByName(goPublic.Script, StringDecoder.Decode(1069552775 Xor 876777661 Xor 193103350), CallType.Get)), StringDecoder.Decode(137536735 Xor 137528469), StringDecoder.Decode(270284106 Xor 270275788), StringDecoder.Decode(838990043 Xor 838984481), ex.Message, "", False)
                MessageBox.Show(goPublic.GetLanguageValue(966, Text, "", "", "", "", "", ""), CStr(CallByName(goPublic.Script, StringDecoder.Decode(592765766 Xor 592765416), CallType.Get) + goPublic.GetLanguageValue(967, Text, "", "", "", "", "", "")), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Result = False
            End Try
            ' LoadAttributes runs only after the connection opened, so its result decides the
            ' return value only on that path.
            If Result Then Result = LoadAttributes()
        End If
        goPublic.SetInfoText("", True)
        My.Forms.frmMain.Cursor = Cursors.Default

        Return Result
    End Function

    ''' <summary>
    ''' Returns one more than the integer read from the first row of the query, so a stored 41 gives
    ''' 42. With no row, or after a logged error, Result stays 0 and the method returns 1.
    ''' frmDatabase_Load passes GetLastId() - 1 to PopulateDatabase, and WriteToDatabase uses the
    ''' returned value as the new record's id.
    ''' </summary>
    Private Function GetLastId() As Integer
        Dim Result As Integer = 0
        Try
            Dim SQL As String = StringDecoder.Decode(1021690252 Xor 1021698976)
            Dim MyCommand As New SQLiteCommand(SQL, MyConnection)
            Dim MyReader As SQLiteDataReader = MyCommand.ExecuteReader
            If MyReader.Read Then
                ' The column is found by name. A value GetInt32 cannot read ends in the catch,
                ' which leaves Result at 0.
                Result = MyReader.GetInt32(MyReader.GetOrdinal(StringDecoder.Decode(-324537837 Xor -324546415)))
            End If
            MyReader.Close()
            MyReader.Dispose()
            MyCommand.Dispose()
        Catch ex As Exception
            goPublic.LogError(CStr(CallByName(goPublic.Script, StringDecoder.Decode(-32273091 Xor -32272493), CallType.Get)), CStr(CallByName(goPublic.Script, StringDecoder.Decode((319923602 << 3) Xor -1735578276), CallType.Get)), StringDecoder.Decode(573981914 Xor 573990032), StringDecoder.Decode(1069552775 Xor 876777661 Xor 193111728), StringDecoder.Decode(-1136814687 Xor -1136814425), ex.Message, "", False)
        End Try
        Return Result + 1
    End Function

    ''' <summary>
    ''' Inserts one record built from the date, both coordinates and each attribute's NewValue, then
    ''' reloads the grid. NewAttributes must hold at least one attribute, because the trailing
    ''' characters of both lists are removed unconditionally.
    ''' </summary>
    Private Sub WriteToDatabase(DateTime As DateTime, WgsX As Double, WgsY As Double, NewAttributes As ArrayList)

        My.Forms.frmMain.Cursor = Cursors.WaitCursor
        goPublic.SetInfoText(goPublic.GetLanguageValue(986, "", "", "", "", "", "", ""), False)

        ' The form's Tag must still match a database here, because Activated is read without a
        ' Nothing check.
        Dim Database As cDatabase = goPublic.GetDatabaseFromKey(CStr(Me.Tag))

        ' This runs only when the database is neither activated nor has a valid subscription,
        ' because And evaluates both sides. A scalar query then decides whether the insert may go
        ' ahead. A failed query is logged, shown in a message box, and stops the insert.
        If Not Database.Activated And Not Database.Subscription.IsValid Then
            Dim MyCommandLimit As New SQLiteCommand(StringDecoder.Decode(372262213 Xor 372271077), MyConnection)
            Dim LastIdLimit As Integer = 0
            Try
                LastIdLimit = CInt(MyCommandLimit.ExecuteScalar)
            Catch ex As Exception
                goPublic.LogError(CStr(CallByName(goPublic.Script, StringDecoder.Decode((136078176 << 1) Xor 272155758), CallType.Get)), CStr(CallByName(goPublic.Script, StringDecoder.Decode((1324017469 - 2146305935) Xor -822288798), CallType.Get)), StringDecoder.Decode(-2134653761 Xor -2134645515), StringDecoder.Decode(663366492 Xor 663357884), StringDecoder.Decode(-438667283 Xor -438668053), ex.Message, "", False)
                MessageBox.Show(goPublic.GetLanguageValue(976, "", "", "", "", "", "", ""), CStr(CallByName(goPublic.Script, StringDecoder.Decode(-2080093026 Xor -2080092624), CallType.Get) + goPublic.GetLanguageValue(975, "", "", "", "", "", "", "")), MessageBoxButtons.OK, MessageBoxIcon.Error)
                GoTo Finish
            End Try
            Try
                MyCommandLimit.Dispose()
            Catch ex As Exception
            End Try
            ' A result of 10 or more skips the insert; 9 or less lets it continue.
            If LastIdLimit > 9 Then GoTo Finish
        End If

        ' The SQL text is a template. The Replace calls below fill its placeholders with the id,
        ' date, coordinates, column list and value list.
        Dim SQL As String = StringDecoder.Decode(1239119690 Xor 1239110728)

        Dim sIds As String = ""
        Dim sValues As String = ""
        Dim Attribute As cDbAttribute = Nothing
        ' For each attribute, its Id goes between fixed parts into sIds. Only the two VarType
        ' cases below add anything to sValues.
        For i = 0 To NewAttributes.Count - 1
            Attribute = CType(NewAttributes(i), cDbAttribute)
            sIds &= StringDecoder.Decode(-1162759663 Xor -1162767881) & Attribute.Id.ToString & StringDecoder.Decode((Not -845135527) Xor 845132654)
            Select Case Attribute.VarType
                Case StringDecoder.Decode((-527642676 - 750678424) Xor -1278313018)
                    sValues &= StringDecoder.Decode(-2082709165 Xor 1163565243 Xor -964239878) & Attribute.NewValue & StringDecoder.Decode(-1805143192 Xor 803457205 Xor -1148952635)
                Case StringDecoder.Decode(1941811202 Xor 1941804032)
                    ' A non-blank numeric value has the local decimal separator replaced by a
                    ' fixed text before Val parses it, and again in Val's result. Text Val cannot
                    ' read becomes 0. A blank value adds a fixed text instead.
                    If Trim(Attribute.NewValue) <> "" Then
                        sValues &= StringDecoder.Decode(-625217120 Xor -625224270) & Val(Attribute.NewValue.Replace(goPublic.DecimalSeparator, StringDecoder.Decode(1522908760 Xor 1522905804))).ToString.Replace(goPublic.DecimalSeparator, StringDecoder.Decode(1522908760 Xor 1522905804)) & StringDecoder.Decode(-217324549 Xor -217331741)
                    Else
                        sValues &= StringDecoder.Decode(-1925899097 Xor 2122794588 Xor -206405925)
                    End If
            End Select
        Next
        ' Drops the last character of each list; with an empty NewAttributes both strings are
        ' empty and Remove throws.
        sIds = sIds.Remove(sIds.Length - 1, 1)
        sValues = sValues.Remove(sValues.Length - 1, 1)

        ' The new id is read just before the insert, and the same value is passed to
        ' PopulateDatabase afterwards.
        Dim LastId As Integer = GetLastId()

        'generate value pairs
        SQL = SQL.Replace(StringDecoder.Decode(592765766 Xor 592758636), CStr(LastId))
        ' The date is written with a fixed format string. Both coordinates get the same
        ' decimal-separator replacement as numeric attribute values.
        SQL = SQL.Replace(StringDecoder.Decode(573981914 Xor 573989100), StringDecoder.Decode(-693357478 Xor -693366712) & DateTime.ToString(StringDecoder.Decode(-693357478 Xor -693366774)) & StringDecoder.Decode((-1914604905 << 1) Xor 465748284))
        SQL = SQL.Replace(StringDecoder.Decode(-1785398705 Xor -1785405899), StringDecoder.Decode(270284106 Xor 270274904) & WgsX.ToString.Replace(goPublic.DecimalSeparator, StringDecoder.Decode((319923602 << 3) Xor -1735581692)) & StringDecoder.Decode(-1136814687 Xor -1136807501))
        SQL = SQL.Replace(StringDecoder.Decode((-1897365552 >> 1) Xor -948692126), StringDecoder.Decode(-1006058402 Xor -1006051252) & WgsY.ToString.Replace(goPublic.DecimalSeparator, StringDecoder.Decode(-693357478 Xor -693356338)) & StringDecoder.Decode((Not -899029922) Xor 899039155))
        SQL = SQL.Replace(StringDecoder.Decode(-217324549 Xor -217331871), sIds)
        SQL = SQL.Replace(StringDecoder.Decode(1941811202 Xor 1941804200), sValues)

        'insert into DB
        Try
            ' A failed insert is logged with the exception message and shown in a message box. It
            ' then jumps to Finish, so the grid is not reloaded.
            Dim MyInsertCommand As SQLiteCommand
            MyInsertCommand = New SQLiteCommand(SQL, MyConnection)
            MyInsertCommand.ExecuteNonQuery()
            MyInsertCommand.Dispose()
        Catch ex As Exception
            goPublic.LogError(CStr(CallByName(goPublic.Script, StringDecoder.Decode((1244889316 >> 3) Xor 155611826), CallType.Get)), CStr(CallByName(goPublic.Script, StringDecoder.Decode((402064087 >> 5) Xor 12564954), CallType.Get)), StringDecoder.Decode((1324017469 - 2146305935) Xor -822280220), StringDecoder.Decode(1003915687 Xor 1003924295), StringDecoder.Decode((-333596361 - -1420051760) Xor 1086449053), ex.Message, "", False)
            MessageBox.Show(goPublic.GetLanguageValue(976, "", "", "", "", "", "", ""), CStr(CallByName(goPublic.Script, StringDecoder.Decode((1231725358 << 2) Xor 631934486), CallType.Get) + goPublic.GetLanguageValue(975, "", "", "", "", "", "", "")), MessageBoxButtons.OK, MessageBoxIcon.Error)
            GoTo Finish
        End Try

        ' Attributes are reloaded only when CheckAttributes returns True for the inserted
        ' attributes.
        PopulateDatabase(LastId)

        If CheckAttributes(NewAttributes) Then
            LoadAttributes()
        End If

' Every path ends here, including both GoTo exits, so the info text and the wait cursor are always
' reset.
Finish:
        goPublic.SetInfoText("", True)
        My.Forms.frmMain.Cursor = Cursors.Default

    End Sub


#End Region

End Class
