' Keeps a form's SQLite data and its attribute catalogue in step. UpdateDatabase builds one UPDATE
' statement from a list of edited attributes, runs it on the shared connection and, only if it
' succeeds, refreshes the display and inserts any new text values into the attributes table
' through CheckAttributes. LoadAttributes fills the AttributB cache, pulling each attribute's
' distinct stored values through GetValues, and GetAttributes hands out cloned entries from that
' cache. Every query logs its failure through goPublic.LogError instead of throwing.
Imports System.Data.SQLite

Partial Public Class frmDatabase
    Inherits Form

    ''' <summary>
    ''' All commands in this part run on MyConnection through this property, so they share one
    ''' connection.
    ''' </summary>
    Private ReadOnly Property cnQuo() As SQLiteConnection
        Get
            Return MyConnection
        End Get
    End Property
    ''' <summary>
    ''' Cache of attribute definitions. It is Nothing until LoadAttributes runs, so GetAttributes
    ''' needs LoadAttributes to have run first.
    ''' </summary>
    Private AttributB As ArrayList

#Region "Database part"

    ''' <summary>
    ''' The wait cursor and info text are set first and reset at the end on both paths, because a
    ''' failed command is caught rather than thrown.
    ''' </summary>
    Private Sub UpdateDatabase(ByVal Id As Integer, ByVal DateTime As DateTime, ByVal NewAttributes As ArrayList)
        goPublic.frmMain.Cursor = Cursors.WaitCursor
        goPublic.SetInfoText(goPublic.GetLanguageValue(986, "", "", "", "", "", "", ""), False)
        Dim sqlCom As String = "UPDATE database SET ModifDate = ## WHERE Id = " & Id.ToString
        Dim sqlSegment As String = ""
        Dim A As cDbAttribute = Nothing
        For i As Integer = 0 To NewAttributes.Count - 1
            A = NewAttributes(i)
            sqlSegment &= " AND Id_attribute = " & A.Id.ToString & " AND Value"
            Select Case A.VarType
                Case "text"
                    ' Single quotes are doubled to stay inside the SQL literal, so a'b is written
                    ' as 'a''b'.
                    sqlSegment = sqlSegment & " = '" & Replace(A.NewValue, "'", "''") & "'"
                Case "numeric"
                    If Trim(A.NewValue) <> "" Then
                        ' Val only reads "." as a decimal point, and ToString may print the
                        ' culture separator again, hence both Replace calls. With separator ",",
                        ' "3,5" becomes "3.5", then 3.5, then "3.5".
                        sqlSegment = sqlSegment & " = " & Val(A.NewValue.Replace(goPublic.DecimalSeparator, ".")).ToString.Replace(goPublic.DecimalSeparator, ".") & " AND NumValue"
                    Else
                        sqlSegment = sqlSegment & " is NULL AND NumValue"
                    End If
            End Select
        Next
        sqlSegment = sqlSegment.Remove(sqlSegment.Length - 1, 1)
        ' The "o" format writes the timestamp as a round-trip ISO 8601 string.
        sqlCom = sqlCom.Replace(" AND Id_attribute IS NULL", " AND Id_attribute IS NULL" & " AND ModifDate = #" & DateTime.ToString("o") & "#")
        sqlCom = sqlCom.Replace(" AND Value IS NULL", sqlSegment)
        Dim Success As Boolean = False
        Try
            Dim cm As New SQLiteCommand(sqlCom, cnQuo)
            cm.ExecuteNonQuery()
            cm.Dispose()
            Success = True
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.Name, goPublic.Script.Version, "frmDatabase", "UpdateDatabase", "Database", ex.Message, "", False)
            MessageBox.Show(goPublic.GetLanguageValue(976, "", "", "", "", "", "", ""), goPublic.Script.Name + goPublic.GetLanguageValue(984, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        If Success Then
            ' Follow-up refreshes run only after the UPDATE succeeded. The attribute cache is
            ' rebuilt only when CheckAttributes inserted at least one new row.
            PopulateDatabase(Id)
            If CheckAttributes(NewAttributes) Then
                LoadAttributes()
            End If
        End If
        goPublic.SetInfoText("", True)
        goPublic.frmMain.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Returns False after logging, with no message box, so the caller decides how to report the
    ''' failure.
    ''' </summary>
    Private Function DeleteFromDatabase(ByVal id As Integer) As Boolean
        Dim sqlCom As String = "DELETE FROM database WHERE Id = " & id.ToString
        Try
            Dim cm As New SQLiteCommand(sqlCom, cnQuo)
            cm.ExecuteNonQuery()
            cm.Dispose()
            Return True
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.Name, goPublic.Script.Version, "frmDatabase", "DeleteFromDatabase", "Database", ex.Message, "", False)
            Return False
        End Try
    End Function

    Private Function LoadAttributes() As Boolean
        ' The cache is replaced before the query, so after an error it holds only the rows read
        ' before the failure.
        AttributB = New ArrayList
        Try
            Dim sqlCom As String = "SELECT * FROM attributes"
            Dim cm As New SQLiteCommand(sqlCom, cnQuo)
            Dim dr As SQLiteDataReader = cm.ExecuteReader
            Dim A As cDbAttribute
            Do While dr.Read
                A = New cDbAttribute
                A.Id = dr.GetInt32(dr.GetOrdinal("Id"))
                A.Name = dr.GetString(dr.GetOrdinal("Name"))
                A.VarType = dr.GetString(dr.GetOrdinal("Type"))
                ' Display_color is stored as a packed ARGB integer. Use_search and Allow_null are
                ' integers where any nonzero value means True.
                A.DisplayColor = Color.FromArgb(dr.GetInt32(dr.GetOrdinal("Display_color")))
                A.UseSearch = (dr.GetInt32(dr.GetOrdinal("Use_search")) <> 0)
                A.AllowNull = (dr.GetInt32(dr.GetOrdinal("Allow_null")) <> 0)
                A.NewValue = ""
                A.SqlOperator = ""
                ' Runs a second query for every attribute row while this reader is still open on
                ' the same connection.
                A.Values = GetValues(A.Id)
                AttributB.Add(A)
            Loop
            dr.Close()
            dr.Dispose()
            cm.Dispose()
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.Name, goPublic.Script.Version, "frmDatabase", "LoadAttributes", "Database", ex.Message, "", False)
            MessageBox.Show(goPublic.GetLanguageValue(972, "", "", "", "", "", "", ""), goPublic.Script.Name + goPublic.GetLanguageValue(967, Me.Text, "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
        Return True
    End Function

    Private Function GetValues(ByVal id_attribute As Integer) As ArrayList
        Dim L As New ArrayList
        Try
            ' Empty and NULL values are excluded, and DISTINCT with ORDER BY gives each value
            ' once, in sorted order.
            Dim sqlCom As String = "SELECT DISTINCT Value FROM database WHERE Id_Attribute = " & id_attribute.ToString & " AND Value <> '' AND Value is not NULL ORDER BY Value"
            Dim cm As New SQLiteCommand(sqlCom, cnQuo)
            Dim dr As SQLiteDataReader = cm.ExecuteReader
            Do While dr.Read
                L.Add(dr.GetString(dr.GetOrdinal("Value")))
            Loop
            dr.Close()
            dr.Dispose()
            cm.Dispose()
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.Name, goPublic.Script.Version, "frmDatabase", "GetValues", "Database", ex.Message, "", False)
            Return Nothing
        End Try
        ' Both an error and zero rows give Nothing rather than an empty list, so callers must
        ' check A.Values for Nothing.
        If L.Count < 1 Then
            Return Nothing
        Else
            Return L
        End If
    End Function

    ''' <summary>
    ''' Each cached entry goes through Clone before it is returned, so callers get a new list rather
    ''' than AttributB itself.
    ''' </summary>
    Private Function GetAttributes() As ArrayList
        Dim nwA As New ArrayList
        Dim A As cDbAttribute = Nothing
        For i As Integer = 0 To AttributB.Count - 1
            A = AttributB(i)
            nwA.Add(A.Clone())
        Next
        Return nwA
    End Function

    ''' <summary>
    ''' Returns True if at least one insert succeeded. A failed insert is logged and skipped so the
    ''' remaining attributes are still tried.
    ''' </summary>
    Private Function CheckAttributes(ByVal NewAttributes As ArrayList) As Boolean
        Dim NewAttributeCount As Boolean = False
        Dim A As cDbAttribute = Nothing
        For i As Integer = 0 To NewAttributes.Count - 1
            A = NewAttributes(i)
            If AttributeValueExist(A) Then Continue For
            Dim sortOrder As Integer = GetAttributeSortOrder(A)
            ' The row is written as (attribute Id, new text value, next sort order).
            Dim sqlCom As String = "INSERT INTO attributes VALUES(" & A.Id.ToString & ", '" & Replace(A.NewValue, "'", "''") & "', " & sortOrder.ToString & ")"
            Try
                Dim cm As New SQLiteCommand(sqlCom, cnQuo)
                cm.ExecuteNonQuery()
                cm.Dispose()
                NewAttributeCount = True
            Catch ex As Exception
                goPublic.LogError(goPublic.Script.Name, goPublic.Script.Version, "frmDatabase", "CheckAttributes", "Database", ex.Message, "", False)
                Continue For
            End Try
        Next
        Return NewAttributeCount
    End Function

    Private Function AttributeValueExist(ByVal A As cDbAttribute) As Boolean
        ' Non-text attributes, empty values and lookup errors all count as existing, so only
        ' non-empty text values can lead to an insert.
        If A.VarType <> "text" Then Return True
        If A.NewValue = "" Then Return True
        Dim exists As Boolean = True
        ' Matches the new value against the Name column of rows with the same attribute Id.
        Dim sqlCom As String = "SELECT * FROM attributes WHERE Id = " & A.Id.ToString & " AND Name = '" & Replace(A.NewValue, "'", "''") & "'"
        Try
            Dim cm As New SQLiteCommand(sqlCom, cnQuo)
            Dim dr As SQLiteDataReader = cm.ExecuteReader
            exists = dr.Read
            dr.Close()
            dr.Dispose()
            cm.Dispose()
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.Name, goPublic.Script.Version, "frmDatabase", "AttributeValueExist", "Database", ex.Message, "", False)
            Return True
        End Try
        Return exists
    End Function

    Private Function GetAttributeSortOrder(ByVal A As cDbAttribute) As Integer
        Dim SortOrder As Integer = 0
        ' Without DESC, the first row read has the smallest Sort_Order. With stored orders 2 and
        ' 5, it reads 2 and returns 3.
        Dim sqlCom As String = "SELECT * FROM attributes WHERE Id = " & A.Id.ToString & " ORDER BY " & "Sort_Order"
        Try
            Dim cm As New SQLiteCommand(sqlCom, cnQuo)
            Dim dr As SQLiteDataReader = cm.ExecuteReader
            If dr.Read Then
                SortOrder = dr.GetInt32(dr.GetOrdinal("Sort_Order"))
            End If
            dr.Close()
            dr.Dispose()
            cm.Dispose()
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.Name, goPublic.Script.Version, "frmDatabase", "GetAttributeSortOrder", "Database", ex.Message, "", False)
        End Try
        ' When there are no rows, or the query fails, SortOrder stays 0, so the result is 1.
        Return SortOrder + 1
    End Function

#End Region

End Class
