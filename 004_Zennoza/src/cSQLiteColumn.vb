' Describes one SQLite table column: its name, an optional value, a declared type and flags for
' primary key, index creation and index uniqueness. Each constructor fills a different subset: the
' name only, the name and a value, or the name and the schema settings. ColumnTypeToString turns
' the type enum into the SQL type keyword.
Option Strict On
Option Explicit On
Option Infer Off


Public Class cSQLiteColumn

    Public ColumnName As String = Nothing
    Public ColumnValue As Object = Nothing
    Public ColumnType As eColumnType = eColumnType.None
    Public Enum eColumnType
        None = 0
        [Text] = 1
        Numeric = 2
        [Int] = 3
        [Real] = 4
        Blob = 5
        DateTime = 6
        Bool = 7
    End Enum

    Public PrimaryKey As Boolean = False
    Public CreateIndex As Boolean = False
    Public IndexUnique As Boolean = False

    ''' <summary>
    ''' Any value outside the enum goes to Case Else and returns "NONE", the same as None. Int maps
    ''' to the bracketed keyword "[INTEGER]".
    ''' </summary>
    Public Shared Function ColumnTypeToString(ByVal Value As eColumnType) As String
        Select Case Value
            Case eColumnType.None : Return "NONE"
            Case eColumnType.Text : Return "TEXT"
            Case eColumnType.Numeric : Return "NUMERIC"
            Case eColumnType.Int : Return "[INTEGER]"
            Case eColumnType.Real : Return "REAL"
            Case eColumnType.Blob : Return "BLOB"
            Case eColumnType.DateTime : Return "DATETIME"
            Case eColumnType.Bool : Return "BOOL"
            Case Else : Return "NONE"
        End Select
    End Function

    Public Sub New(ByVal iColumnName As String)
        ColumnName = iColumnName
    End Sub

    Public Sub New(ByVal iColumnName As String, ByVal iColumnValue As Object)
        ColumnName = iColumnName
        ColumnValue = iColumnValue
    End Sub

    ''' <summary>
    ''' This schema constructor leaves ColumnValue as Nothing.
    ''' </summary>
    Public Sub New(ByVal iColumnName As String, ByVal iColumnType As eColumnType, ByVal iPrimaryKey As Boolean, ByVal iCreateIndex As Boolean, ByVal iIndexUnique As Boolean)
        ColumnName = iColumnName
        ColumnType = iColumnType
        PrimaryKey = iPrimaryKey
        CreateIndex = iCreateIndex
        IndexUnique = iIndexUnique
    End Sub

End Class
