''' <summary>
''' Holds the descriptive, access and feature settings of one database entry as public fields, with
''' Subscription starting as Nothing. Entries sort by Name through String.CompareTo, which is
''' culture-sensitive. CompareTo throws InvalidCastException for any argument that is not a
''' cDatabase. ToString returns Name, so the entry appears as its Name wherever it is turned into
''' text.
''' </summary>
Public Class cDatabase
    Implements IComparable
    Public Name As String
    Public Info As String
    Public Url As String
    Public Key As String
    Public File As String
    Public ActKey As String
    Public Activated As Boolean
    Public Subscription As cSubscription
    Public DbType As String
    Public SearchEnabled As Boolean
    Public SearchRootObject As String
    Public AddToProjectEnabled As Boolean
    Public ProjectBuild As Integer
    Public GoogleEarthKmlUrl As String

    Public Sub New()
        Subscription = Nothing
    End Sub

    Public Function CompareTo(obj As Object) As Integer Implements System.IComparable.CompareTo
        If Not TypeOf obj Is cDatabase Then Throw New System.InvalidCastException("")
        Dim db As cDatabase = obj
        Return Name.CompareTo(db.Name)
    End Function

    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class
