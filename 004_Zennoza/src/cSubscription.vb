' Parses a tab-separated subscription string into a start date, a length in days and an end date,
' and says whether the current time falls inside that period. The constructor is the only place
' the read-only fields are set. IsValid checks them with two days of slack at each end. ToString
' calls IsValid to choose between an active message and an expired message from the language
' table. A string that fails parsing keeps Exists False, or the exception is logged.
Option Explicit On
Option Infer Off

Public Class cSubscription

    Private ReadOnly _exists As Boolean = False

    Private ReadOnly _startDate As Date = Date.MinValue
    Private ReadOnly _lengthDays As Integer = 0
    Private ReadOnly _endDate As Date = Date.MinValue

    Public Sub New(ByVal SubValue As String)
        _exists = False
        _startDate = Date.MinValue
        ' The length starts at -1, so IsValid rejects any input that stops before the length is
        ' parsed.
        _lengthDays = -1
        _endDate = Date.MinValue

        Try
            ' The input needs exactly three tab-separated fields: the marker "FREE18", a start
            ' date written day.month.year, and a length in days.
            Dim SVParts As String() = Split(SubValue, Chr(9))
            If SVParts.Length <> 3 Then Return
            If SVParts(0) <> "FREE18" Then Return
            Dim SDParts As String() = Split(SVParts(1), ".")
            If SDParts.Length <> 3 Then Return
            ' Exists is set before the date is built, so an unparseable date part throws after
            ' this line. Val gives 0 for non-numeric text, and the Date constructor rejects a 0.
            _exists = True
            _startDate = New Date(CInt(Val(SDParts(2))), CInt(Val(SDParts(1))), CInt(Val(SDParts(0))), 0, 0, 0)
            _lengthDays = CInt(Val(SVParts(2)))

            ' The end is the start plus the length, moved to 23:59:59 of that day. For example, 30
            ' days from the 1st gives the 31st.
            Dim LastDay As Date = DateAdd(DateInterval.Day, _lengthDays, _startDate)
            _endDate = New Date(LastDay.Year, LastDay.Month, LastDay.Day, 23, 59, 59)

            'FIXED:  TR0606
            If (_lengthDays = 30) And (Date.DaysInMonth(_startDate.Year, _startDate.Month) > 30) Then
                _lengthDays += 1
                _endDate = _endDate.AddDays(1)
            End If

            ' Only the start year is checked here, so a 365-day period that starts in a leap year
            ' gains a day even if it ends before the 29th of February.
            If (_lengthDays = 365) And Date.IsLeapYear(_startDate.Year) Then
                _lengthDays += 1
                _endDate = _endDate.AddDays(1)
            End If

        Catch ex As Exception
            Zennoza.Globals.App.LogError(CStr(Zennoza.Globals.App.Script.CurrentModule), CStr(Zennoza.Globals.App.Script.CurrentProcedure), "cSubscription", "New", "", ex.Message, SubValue, False)
        End Try

    End Sub

    Public Overrides Function ToString() As String
        Dim Result As String = ""

        If _exists Then
            If IsValid() Then
                ' DateDiff with a day interval counts day boundaries between now and the end, so
                ' the last day can show 0.
                Dim DaysLeft As Integer = CInt(DateDiff(DateInterval.Day, Date.Now, _endDate))
                Result = Zennoza.Globals.App.GetLanguageValue(1742, _startDate.ToShortDateString, _endDate.ToShortDateString, DaysLeft.ToString, "", "", "", "")
            Else
                Result = Zennoza.Globals.App.GetLanguageValue(1743, _startDate.ToShortDateString, _endDate.ToShortDateString, "", "", "", "", "")
            End If
        End If

        Return Result

    End Function

    Public Function IsValid() As Boolean
        If _exists = False Then Return False
        If _startDate = Date.MinValue Then Return False
        If _lengthDays < 0 Then Return False
        If _endDate = Date.MinValue Then Return False

        Try
            ' The period is treated as valid from two days before the start until two days after
            ' the end.
            Dim SDV As Date = _startDate.AddDays(-2)
            Dim EDV As Date = _endDate.AddDays(2)
            If (Date.Now >= SDV) And (Date.Now <= EDV) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Zennoza.Globals.App.LogError(CStr(Zennoza.Globals.App.Script.CurrentModule), CStr(Zennoza.Globals.App.Script.CurrentProcedure), "cSubscription", "IsValid", "", ex.Message, "", False)
            Return False
        End Try

    End Function

    Public ReadOnly Property Exists As Boolean
        Get
            Return _exists
        End Get
    End Property

End Class
