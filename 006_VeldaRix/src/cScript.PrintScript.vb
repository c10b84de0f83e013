' 004's SavePrintScript (frmAdvancedPrint.SavePrintScript) writes the script's SavePointsToStream as the first
' string of a print script file, its ID; LoadPrintScript reads it back and goes on to the version.
' 004's cPrintDocument prints the script's PrintText at the top corners of each page, and its
' PrintViewArea the script's DateNow, the date and time of printing, at the top right. A route card
' (frmRouteCard) shows the script's DateAndTimeToday as the date it was made.
Partial Public Class cScript

    Public Function DateAndTimeToday() As String
        Return Date.Now.ToString()
    End Function

    Public Function DateNow() As String
        Return Date.Now.ToString()
    End Function

    Public Function PrintText() As String
        Return Name()
    End Function

    Public Function SavePointsToStream() As String
        Return Name()
    End Function

End Class
