''' <summary>
''' Hands LanguageId to the base as an integer default, but Value is overridden so every read
''' returns GetLanguageValue for that id instead.
''' </summary>
Public Class LocalDefaultValueAttribute
    Inherits System.ComponentModel.DefaultValueAttribute


    Sub New(ByVal LanguageId As Integer)
        MyBase.New(LanguageId)
        Me.LanguageId = LanguageId
    End Sub

    Private LanguageId As Integer = 0

    Public Overrides ReadOnly Property Value() As Object

        Get
            Return GetLanguageValue(LanguageId, "", "", "", "", "", "", "")
        End Get
    End Property


End Class
