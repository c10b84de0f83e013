Partial Class frmImportShape

    ''' <summary>
    ''' frmImportShape reaches the program's members as QuoMapForm.Script (goPublic) and the script's
    ''' as QuoMapForm.Script.Script.
    ''' </summary>
    Private NotInheritable Class QuoMapForm
        Public Shared ReadOnly Property Script() As cPublic
            Get
                Return goPublic
            End Get
        End Property
    End Class

End Class
