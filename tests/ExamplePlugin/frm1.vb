''' <summary>
''' The plug-in's window, as the host loads it: type &lt;Key&gt;.frm1, a settable Wrapper (the host's
''' cWrapper) and Run. Run asks the host through the wrapper for its data folder and shows it.
''' </summary>
Public Class frm1
    Inherits Form

    Public Property Wrapper As Object

    Public Function Run() As Boolean
        Text = Wrapper.ApplicationDataFolder()
        Return Text <> ""
    End Function

End Class
