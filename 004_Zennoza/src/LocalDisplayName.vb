''' <summary>
''' Fetches its display name from GetLanguageValue for LanguageId on every read. When LineNumber is
''' not empty it goes in front, so LineNumber "4" gives "4 - " followed by that text.
''' </summary>
Public Class LocalDisplayName
    Inherits System.ComponentModel.DisplayNameAttribute

    Private LanguageId As Integer = 0
    Private LineNumber As String = Nothing

    Sub New(ByVal LanguageId As Integer, ByVal LineNumber As String)
        Me.LanguageId = LanguageId
        Me.LineNumber = LineNumber
    End Sub

    Public Overrides ReadOnly Property DisplayName() As String
        Get
            If LineNumber <> "" Then Return LineNumber & " - " & GetLanguageValue(LanguageId, "", "", "", "", "", "", "")
            Return GetLanguageValue(LanguageId, "", "", "", "", "", "", "")
        End Get

    End Property


End Class
