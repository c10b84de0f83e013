''' <summary>
''' Supplies a category text built when the base attribute asks for its localized string, ignoring
''' the value passed in. With a Name it uses Name, otherwise GetLanguageValue for LanguageId, and a
''' non-empty Section is put in front, so Section "2" and Name "Map" give "2 - Map".
''' </summary>
Public Class LocalCategoryAttribute
    Inherits System.ComponentModel.CategoryAttribute

    Private LanguageId As Integer = 0
    Private Name As String = Nothing
    Private Section As String = Nothing

    Sub New(ByVal LanguageId As Integer, ByVal Section As String)
        Me.LanguageId = LanguageId
        Me.Section = Section

    End Sub

    Sub New(ByVal Name As String, ByVal Section As String)
        Me.Name = Name
        Me.Section = Section
    End Sub

    Protected Overrides Function GetLocalizedString(ByVal value As String) As String

        If Name Is Nothing Then
            If Section <> "" Then Return Section & " - " & GetLanguageValue(LanguageId, "", "", "", "", "", "", "") Else Return GetLanguageValue(LanguageId, "", "", "", "", "", "", "")
        Else
            If Section <> "" Then Return Section & " - " & Name Else Return Name
        End If
    End Function
End Class
