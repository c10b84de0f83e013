''' <summary>
''' Each class builds itself from one delimited string by splitting on its own separator ("||", "^°"
''' or "@#") and reading fixed positions, so a string with too few parts throws in the constructor.
''' ToString gives the text to show for each object. cSearchResult can also turn its coordinates
''' into a one-point waypoint set.
''' </summary>
Public Class cSearchCategory

    Public CategoryName As String = Nothing
    Public DisplayName As String = Nothing

    Public Sub New(ByVal Value As String)
        ' At least one "||" is required for Values(1); any parts after the second are ignored.
        Dim Values() As String = Split(Value, "||")
        CategoryName = Values(0)
        DisplayName = Values(1)

    End Sub

    Public Overrides Function ToString() As String
        Return DisplayName

    End Function

End Class

Public Class cSearchResult

    Public Id As Long = 0
    Public Name As String = Nothing
    Public X As Double = 0
    Public Y As Double = 0
    Public HasGeometry As Boolean = False
    Public HasContent As Boolean = False

    Public Sub New(ByVal Value As String)
        Dim Values() As String = Split(Value, "^°")
        ' Val yields 0 for non-numeric text, so a bad id or coordinate becomes 0, while CBool
        ' below throws on text it cannot convert.
        Id = CLng(Val(Values(0)))
        Name = Values(1)
        X = Val(Values(2))
        Y = Val(Values(3))
        HasGeometry = CBool(Values(4))
        HasContent = CBool(Values(5))
    End Sub

    Public Overrides Function ToString() As String
        Return Name

    End Function

    Public Function ToWpts(ByVal bShowLabels As Boolean) As cWpts
        Dim LabelType As String = goPublic.GetLanguageValue(1209, "", "", "", "", "", "", "")
        ' The label type comes from language entry 1209, or from 1210 when bShowLabels is True.
        If bShowLabels Then LabelType = goPublic.GetLanguageValue(1210, "", "", "", "", "", "", "")

        Dim sWpts As New cWpts(Name, "Db", True, False, False, LabelType, 6, Color.Blue, 0, True)
        ' The set holds only this point, placed at the result's X, Y with its altitude looked up
        ' there.
        Dim WptsPoint As New cPoint(X, Y, goPublic.GetAltitude(100, X, Y, False, ""), False)
        WptsPoint.Name = Name
        sWpts.Points.Add(WptsPoint)
        sWpts.PrepareBounds(WptsPoint)

        Return sWpts
    End Function

End Class

Public Class cSearchTable

    Public TableName As String = Nothing
    Public DisplayName As String = Nothing
    Public Copyright As Boolean = False
    Public SearchField As String = Nothing
    Public DisplayField As String = Nothing
    Public ActivationKey As String = Nothing
    Public Info As String = Nothing
    Public Url As String = Nothing

    Public Sub New(ByVal Value As String)
        ' All eight fields must be present, or indexing up to Values(7) throws.
        Dim Values() As String = Split(Value, "@#")
        TableName = Values(0)
        DisplayName = Values(1)
        Copyright = CBool(Values(2))
        SearchField = Values(3)
        DisplayField = Values(4)
        ActivationKey = Values(5)
        Info = Values(6).Replace("°§@||", "@@@||")
        Url = Values(7)

    End Sub

    Public Overrides Function ToString() As String
        If Copyright Then Return "ⓒ " & DisplayName
        Return DisplayName

    End Function

End Class
