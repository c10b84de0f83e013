''' <summary>
''' A window that takes part in the Edit menu: PrepareEdit sets which of cut, copy, paste and delete
''' are enabled while it holds the edit focus, and DoEditAction carries out one of them (EDIT_CUT,
''' EDIT_COPY, EDIT_PASTE, EDIT_DELETE).
''' </summary>
Public Interface IEditor

    Sub PrepareEdit()

    Sub DoEditAction(ByVal a As String)

End Interface
