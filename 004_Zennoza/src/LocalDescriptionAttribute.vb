''' <summary>
''' Stores no description text; each read of Description calls GetLanguageValue with the LanguageId
''' given to the constructor.
''' </summary>
Public Class LocalDescriptionAttribute
    Inherits System.ComponentModel.DescriptionAttribute

    Private LanguageId As Integer = 0

    Sub New(ByVal LanguageId As Integer)
        Me.LanguageId = LanguageId

    End Sub

    Public Overrides ReadOnly Property Description() As String
        Get
            Return GetLanguageValue(LanguageId, "", "", "", "", "", "", "")
        End Get
    End Property

End Class
