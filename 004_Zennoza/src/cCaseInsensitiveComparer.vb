''' <summary>
''' Compares strings ignoring case, in the current culture: the framework's CaseInsensitiveComparer.
''' </summary>
Public Class cCaseInsensitiveComparer
    Inherits System.Collections.CaseInsensitiveComparer
End Class
