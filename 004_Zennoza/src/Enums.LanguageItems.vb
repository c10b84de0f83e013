Partial Public Class Enums

    ''' <summary>
    ''' Texts of cEdit's status messages, looked up by these names in the current language
    ''' (cPublic.GetLanguageValue(name)).
    ''' </summary>
    Public Class LanguageItems
        Public Const Clearing_history As String = "Clearing_history"
        Public Const Original As String = "Original"
        Public Const Saving_history As String = "Saving_history"
        Public Const Undoing As String = "Undoing"
    End Class

End Class
