' Members of cScript that 004 reads by other names in its databases and search.
Partial Public Class cScript

    ''' <summary>
    ''' Whether the Google Earth functions are on, as 004 reads it (Script.Enabled) before it offers
    ''' "Show in Google Earth" (language text 1410), sends a KML to Google Earth, or keeps the
    ''' search window's extended tab.
    ''' </summary>
    Public Function Enabled() As Boolean
        Return GoogleEarthEnabled()
    End Function

End Class
