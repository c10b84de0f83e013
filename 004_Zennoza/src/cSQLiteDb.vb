' Wraps one SQLite connection and turns table and row operations into SQL text, passing cell
' values as named command parameters. Table and column names come from cSQLiteColumn items held in
' ArrayLists and are joined straight into the SQL. Each database method first clears
' mLastException, catches any exception, stores it and returns a failure value (False, -1 or
' Nothing); LastErrorMessage then reports it. ConnectToDatabase must succeed before the other
' database methods can work, since they all build commands on mConnection. DisconnectFromDatabase
' releases the connection.
Imports System.Data.SQLite

Public Class cSQLiteDb

    ''' <summary>
    ''' Exception caught by the latest database method. Each of those methods resets it to Nothing
    ''' on entry, so it never holds a failure from an earlier call.
    ''' </summary>
    Private mLastException As Exception
    ''' <summary>
    ''' Connection shared by every command this class builds. It is Nothing before ConnectToDatabase
    ''' and after a successful DisconnectFromDatabase; while it is Nothing, a method that builds a
    ''' command fails and returns its failure value.
    ''' </summary>
    Private mConnection As SQLiteConnection
    ''' <summary>
    ''' Reads a column by name and, when the value is DBNull, returns a default chosen by the
    ''' declared type instead. Text and None give "", the numeric kinds give 0, Blob gives Nothing,
    ''' DateTime gives midnight on 1 January 2000 and Bool gives False. There is no Try here, so an
    ''' unknown column name makes GetOrdinal throw to the caller.
    ''' </summary>
    Public Shared Function GetValue(ByVal Rd As SQLiteDataReader, ByVal ColumnName As String, ByVal ColumnType As cSQLiteColumn.eColumnType) As Object
        Dim i As Integer
        Dim v As Object

        i = Rd.GetOrdinal(ColumnName)
        If Rd.IsDBNull(i) = False Then
            v = Rd.GetValue(i)
            If v IsNot Nothing Then Return v
        End If

        Select Case ColumnType

            Case cSQLiteColumn.eColumnType.None : Return ""
            Case cSQLiteColumn.eColumnType.Text : Return ""
            Case cSQLiteColumn.eColumnType.Numeric : Return 0
            Case cSQLiteColumn.eColumnType.Int : Return 0
            Case cSQLiteColumn.eColumnType.Real : Return 0
            Case cSQLiteColumn.eColumnType.Blob : Return Nothing
            Case cSQLiteColumn.eColumnType.DateTime : Return New Date(2000, 1, 1, 0, 0, 0)
            Case cSQLiteColumn.eColumnType.Bool : Return False

            ' Enum values not listed above also fall back to Nothing.
            Case Else
                Return Nothing
        End Select

    End Function

    Public Sub New()
        mLastException = Nothing
        mConnection = Nothing
    End Sub

    Public Sub Dispose()
    End Sub

#Region "Database Methods"

    ''' <summary>
    ''' Closes any earlier connection first; if that fails, it returns False and keeps the
    ''' disconnect's exception. If Open fails, mConnection keeps the unopened connection object, and
    ''' a later call will dispose it.
    ''' </summary>
    Public Function ConnectToDatabase(ByVal DatabasePath As String, ByVal CreateDatabase As Boolean, ByVal Password As String) As Boolean

        mLastException = Nothing
        If Not DisconnectFromDatabase() Then Return False

        mConnection = New SQLiteConnection

        Try

            ' New= takes Boolean.ToString, so CreateDatabase True with path a.db gives "Data
            ' Source=a.db;Version=3;New=True;Compress=True;".
            mConnection.ConnectionString = "Data Source=" & DatabasePath & ";Version=3;New=" & CreateDatabase.ToString & ";Compress=True;"
            If Password <> "" Then
                ' The order matters here. A new database is opened unencrypted and then given a
                ' password with ChangePassword. An existing encrypted file needs SetPassword
                ' before Open so the key is used when the file is read.
                If CreateDatabase Then
                    mConnection.Open()
                    mConnection.ChangePassword(Password)
                Else
                    mConnection.SetPassword(Password)
                    mConnection.Open()
                End If
            Else
                mConnection.Open()
            End If


            Return True

        Catch ex As Exception
            mLastException = ex
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns True when there is no connection at all. An open connection is closed before it is
    ''' disposed. The field is cleared only after both steps succeed, so a failure leaves the old
    ''' object in place.
    ''' </summary>
    Public Function DisconnectFromDatabase() As Boolean

        mLastException = Nothing

        Try

            If mConnection IsNot Nothing Then

                If mConnection.State = ConnectionState.Open Then
                    mConnection.Close()
                End If

                mConnection.Dispose()

            End If

            mConnection = Nothing

            Return True

        Catch ex As Exception
            mLastException = ex
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Works on the current connection. When mConnection is Nothing, the resulting exception is
    ''' caught and the method returns False.
    ''' </summary>
    Public Function ChangePassword(ByVal NewPassword As String) As Boolean


        mLastException = Nothing

        Try

            mConnection.ChangePassword(NewPassword)

            Return True

        Catch ex As Exception
            mLastException = ex
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Runs CREATE TABLE first and then one CREATE INDEX per flagged column. These are separate
    ''' statements with no transaction. An index failure returns False, but the table and any
    ''' indexes already built stay in place.
    ''' </summary>
    Public Function CreateTable(ByVal TableName As String, ByVal Columns As ArrayList) As Boolean

        mLastException = Nothing

        Try

            Dim str As String
            Dim cmd As SQLiteCommand
            Dim c As cSQLiteColumn

            str = "CREATE TABLE " & TableName & " (" & vbCrLf
            ' Each column adds "name TYPE[ PRIMARY KEY], CRLF"; the type text comes from
            ' cSQLiteColumn.ColumnTypeToString.
            For Each c In Columns
                str &= c.ColumnName & " " & cSQLiteColumn.ColumnTypeToString(c.ColumnType)
                If c.PrimaryKey Then
                    str &= " PRIMARY KEY"
                End If
                str &= ", " & vbCrLf
            Next
            str &= ")"
            ' Removes the separator left after the last column. For columns Id and Name, this
            ' leaves "...Name <type>)". An empty Columns list leaves "(CRLF)", which SQLite
            ' rejects, and the method returns False.
            str = str.Replace(", " & vbCrLf & ")", ")")

            cmd = New SQLiteCommand(mConnection)
            cmd.CommandText = str
            cmd.ExecuteNonQuery()
            cmd.Dispose()
            cmd = Nothing

        Catch ex As Exception
            mLastException = ex
            Return False
        End Try

        For Each c As cSQLiteColumn In Columns

            If c.CreateIndex Then

                Try

                    Dim str As String
                    Dim cmd As SQLiteCommand

                    str = ""
                    If c.IndexUnique Then
                        ' Index names follow the pattern IDX_UNIQUE_<table>_<column> or
                        ' IDX_<table>_<column>. With no IF NOT EXISTS, creating the same index
                        ' twice fails.
                        str = "CREATE UNIQUE INDEX IDX_UNIQUE_" & TableName & "_" & c.ColumnName & " ON " & TableName & " ( " & c.ColumnName & " ) "
                    Else
                        str = "CREATE INDEX IDX_" & TableName & "_" & c.ColumnName & " ON " & TableName & " ( " & c.ColumnName & " ) "
                    End If

                    cmd = New SQLiteCommand(mConnection)
                    cmd.CommandText = str
                    cmd.ExecuteNonQuery()
                    cmd.Dispose()
                    cmd = Nothing

                Catch ex As Exception
                    mLastException = ex
                    Return False
                End Try

            End If

        Next

        Return True

    End Function

    ''' <summary>
    ''' Adds one column with ALTER TABLE ... ADD, then optionally its index under the same naming as
    ''' CreateTable. If the index step fails, the new column remains.
    ''' </summary>
    Public Function AlterTable(ByVal TableName As String, ByVal c As cSQLiteColumn) As Boolean

        mLastException = Nothing

        Try

            Dim str As String
            Dim cmd As SQLiteCommand

            str = "ALTER TABLE " & TableName + " ADD "
            str &= c.ColumnName & " " & cSQLiteColumn.ColumnTypeToString(c.ColumnType)
            If c.PrimaryKey Then
                str &= " PRIMARY KEY"
            End If

            cmd = New SQLiteCommand(mConnection)
            cmd.CommandText = str
            cmd.ExecuteNonQuery()
            cmd.Dispose()
            cmd = Nothing

        Catch ex As Exception
            mLastException = ex
            Return False
        End Try

        If c.CreateIndex Then

            Try

                Dim str As String
                Dim cmd As SQLiteCommand

                str = ""
                If c.IndexUnique Then
                    str = "CREATE UNIQUE INDEX IDX_UNIQUE_" & TableName & "_" & c.ColumnName & " ON " & TableName & " ( " & c.ColumnName & " ) "
                Else
                    str = "CREATE INDEX IDX_" & TableName & "_" & c.ColumnName & " ON " & TableName & " ( " & c.ColumnName & " ) "
                End If

                cmd = New SQLiteCommand(mConnection)
                cmd.CommandText = str
                cmd.ExecuteNonQuery()
                cmd.Dispose()
                cmd = Nothing

            Catch ex As Exception
                mLastException = ex
                Return False
            End Try

        End If

        Return True

    End Function

    ''' <summary>
    ''' There is no IF EXISTS, so dropping a missing table throws and the method returns False.
    ''' </summary>
    Public Function DeleteTable(ByVal TableName As String) As Boolean

        mLastException = Nothing

        Try

            Dim cmd As SQLiteCommand

            cmd = New SQLiteCommand(mConnection)
            cmd.CommandText = "DROP TABLE " & TableName
            cmd.ExecuteNonQuery()
            cmd.Dispose()
            cmd = Nothing

            Return True

        Catch ex As Exception
            mLastException = ex
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Inserts one row using one ":"-prefixed parameter per column. Columns Id and Name give
    ''' "INSERT INTO T (Id, Name) VALUES (:Id, :Name)". The Replace calls remove the trailing ", "
    ''' inside each pair of brackets.
    ''' </summary>
    Public Function AddData(ByVal TableName As String, ByVal Columns As ArrayList) As Boolean

        mLastException = Nothing

        Try

            Dim str As String
            Dim cmd As SQLiteCommand
            Dim c As cSQLiteColumn

            str = "INSERT INTO " & TableName & " ("
            For Each c In Columns
                str &= c.ColumnName & ", "
            Next
            str &= ")"
            str = str.Replace(", )", ")")
            str &= " VALUES ("
            For Each c In Columns
                str &= ":" & c.ColumnName & ", "
            Next
            str &= ")"
            str = str.Replace(", )", ")")

            cmd = New SQLiteCommand(mConnection)
            cmd.CommandText = str
            ' Parameter names must match the ":name" placeholders built above, so the prefix is
            ' added here too.
            For Each c In Columns
                cmd.Parameters.AddWithValue(":" & c.ColumnName, c.ColumnValue)
            Next
            cmd.ExecuteNonQuery()
            cmd.Dispose()
            cmd = Nothing

            Return True

        Catch ex As Exception
            mLastException = ex
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Updates every row whose id column equals IdColumnValue. The method returns True even when no
    ''' row matches.
    ''' </summary>
    Public Function EditData(ByVal TableName As String, ByVal IdColumnName As String, ByVal IdColumnValue As Object, ByVal Columns As ArrayList) As Boolean

        mLastException = Nothing

        Try

            Dim str As String
            Dim cmd As SQLiteCommand
            Dim c As cSQLiteColumn

            str = "UPDATE " & TableName & " SET "
            For Each c In Columns
                str &= c.ColumnName & "=:" & c.ColumnName & ", "
            Next
            str &= "WHERE "
            ' Removes the comma after the last assignment. Columns Name and Age with id column Id
            ' give "UPDATE T SET Name=:Name, Age=:Age WHERE Id = :Id".
            str = str.Replace(", WHERE", " WHERE")
            str = str & IdColumnName & " = :" & IdColumnName

            cmd = New SQLiteCommand(mConnection)
            cmd.CommandText = str
            For Each c In Columns
                cmd.Parameters.AddWithValue(":" & c.ColumnName, c.ColumnValue)
            Next
            cmd.Parameters.AddWithValue(":" & IdColumnName, IdColumnValue)
            cmd.ExecuteNonQuery()
            cmd.Dispose()
            cmd = Nothing

            Return True

        Catch ex As Exception
            mLastException = ex
            Return False
        End Try

    End Function

    ''' <summary>
    ''' With a named id column, deletes the matching rows. With an empty id column name, deletes
    ''' every row.
    ''' </summary>
    Public Function DeleteData(ByVal TableName As String, ByVal IdColumnName As String, ByVal IdColumnValue As Object) As Boolean

        mLastException = Nothing

        Try

            Dim str As String
            Dim cmd As SQLiteCommand

            cmd = New SQLiteCommand(mConnection)
            ' In VB, Nothing compares equal to "", so a Nothing column name also takes the
            ' delete-all branch.
            If IdColumnName <> "" Then
                str = "DELETE FROM " & TableName & " WHERE "
                str &= IdColumnName & " = :" & IdColumnName
                cmd.CommandText = str
                cmd.Parameters.AddWithValue(":" & IdColumnName, IdColumnValue)
            Else
                str = "DELETE FROM " & TableName
                cmd.CommandText = str
            End If
            cmd.ExecuteNonQuery()
            cmd.Dispose()
            cmd = Nothing

            Return True

        Catch ex As Exception
            mLastException = ex
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns the column's maximum plus one. Ids 3 and 7 give 8, an empty table gives 1, and any
    ''' failure gives -1, so callers can tell an error from a valid id.
    ''' </summary>
    Public Function GetNextId(ByVal TableName As String, ByVal IdColumnName As String) As Integer

        mLastException = Nothing

        Try

            Dim id As Integer = 0
            Dim str As String
            Dim cmd As SQLiteCommand
            Dim rd As SQLiteDataReader

            ' The aggregate yields at most one row, so the Order By clause does not change the
            ' result.
            str = "SELECT max(" & IdColumnName & ") as MX from " & TableName & " Order By " & IdColumnName & " Desc"

            cmd = New SQLiteCommand(mConnection)
            cmd.CommandText = str
            rd = cmd.ExecuteReader
            If rd.HasRows Then
                ' An empty table gives one row whose maximum is NULL, and the id stays 0.
                If rd.Read AndAlso Not rd.IsDBNull(rd.GetOrdinal("MX")) Then
                    id = rd.GetInt32(rd.GetOrdinal("MX"))
                End If

            End If
            rd.Close()
            rd = Nothing

            cmd.Dispose()
            cmd = Nothing

            Return id + 1

        Catch ex As Exception
            mLastException = ex
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' Returns a DataView over the first table filled from the query. A null or empty Columns list
    ''' selects *. SqlEx is appended verbatim after FROM, so it can carry WHERE or ORDER BY clauses.
    ''' ParamsEx names are used as given, so they must include whatever prefix SqlEx uses.
    ''' </summary>
    Public Function GetDataView(ByVal TableName As String, ByVal Columns As ArrayList, ByVal SqlEx As String, ByVal ParamsEx As ArrayList) As DataView

        mLastException = Nothing

        Try

            Dim str As String
            Dim cmd As SQLiteCommand
            Dim da As SQLiteDataAdapter
            Dim ds As DataSet
            Dim vw As DataView
            Dim c As cSQLiteColumn

            str = "SELECT"
            If Columns IsNot Nothing Then
                If Columns.Count > 0 Then
                    For Each c In Columns
                        str &= " " & c.ColumnName & ", "
                    Next
                    str &= " "
                    ' Removes the comma after the last column. Columns A and B give "SELECT A,  B
                    ' From T".
                    str = str.Remove(str.LastIndexOf(","), 1)
                Else
                    str &= " * "
                End If
            Else
                str &= " * "
            End If
            str &= " From " & TableName
            str &= " " & SqlEx

            cmd = New SQLiteCommand(mConnection)
            cmd.CommandText = str
            If ParamsEx IsNot Nothing Then
                For Each c In ParamsEx
                    cmd.Parameters.AddWithValue(c.ColumnName, c.ColumnValue)
                Next
            End If
            da = New SQLiteDataAdapter(cmd)
            ds = New DataSet(TableName)
            da.Fill(ds)
            ' The view keeps a reference to the filled table, so it stays usable after the adapter
            ' and command are disposed below.
            vw = New DataView(ds.Tables(0))
            ds.Dispose()
            ds = Nothing
            da.Dispose()
            da = Nothing
            cmd.Dispose()
            cmd = Nothing

            Return vw

        Catch ex As Exception
            mLastException = ex
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Runs arbitrary SQL and hands back an open reader, which the caller must close. Parameter
    ''' names are used verbatim, and Nothing is returned on failure.
    ''' </summary>
    Public Function GetDataReader(ByVal Sql As String, ByVal Params As ArrayList) As SQLiteDataReader

        mLastException = Nothing

        Try

            Dim cmd As SQLiteCommand
            Dim rd As SQLiteDataReader
            Dim c As cSQLiteColumn

            cmd = New SQLiteCommand(mConnection)
            cmd.CommandText = Sql
            If Params IsNot Nothing Then
                For Each c In Params
                    cmd.Parameters.AddWithValue(c.ColumnName, c.ColumnValue)
                Next
            End If
            rd = cmd.ExecuteReader()
            cmd.Dispose()
            cmd = Nothing

            Return rd

        Catch ex As Exception
            mLastException = ex
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Runs SQLite's VACUUM, which rebuilds the database file to reclaim unused pages. It returns
    ''' False on any error.
    ''' </summary>
    Public Function VacuumDatabase() As Boolean

        mLastException = Nothing

        Try

            Dim cmd As SQLiteCommand

            cmd = New SQLiteCommand(mConnection)
            cmd.CommandText = "VACUUM;"
            cmd.ExecuteNonQuery()
            cmd.Dispose()
            cmd = Nothing

            Return True

        Catch ex As Exception
            mLastException = ex
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Runs arbitrary non-query SQL. Unlike AddData and EditData, it adds no ":" prefix, so each
    ''' parameter name must match its placeholder exactly.
    ''' </summary>
    Public Function ExecuteCommand(ByVal Sql As String, ByVal Params As ArrayList) As Boolean

        mLastException = Nothing

        Try

            Dim cmd As SQLiteCommand
            Dim c As cSQLiteColumn

            cmd = New SQLiteCommand(mConnection)
            cmd.CommandText = Sql
            If Params IsNot Nothing Then
                For Each c In Params
                    cmd.Parameters.AddWithValue(c.ColumnName, c.ColumnValue)
                Next
            End If
            cmd.ExecuteNonQuery()
            cmd.Dispose()
            cmd = Nothing

            Return True

        Catch ex As Exception
            mLastException = ex
            Return False
        End Try

    End Function

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Returns "" when the latest database method succeeded. Otherwise it returns that exception's
    ''' message with CRLFs turned into spaces, so it fits on one line.
    ''' </summary>
    Public ReadOnly Property LastErrorMessage As String
        Get
            If mLastException Is Nothing Then
                Return ""
            Else
                Return mLastException.Message.ToString.Replace(vbCrLf, " ")
            End If
        End Get
    End Property

#End Region

End Class
