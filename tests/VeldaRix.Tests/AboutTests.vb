Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The about box, opened as 004's About command opens it (Script.ShowAbout).
''' </summary>
Public Class AboutTests

    <Fact>
    Public Sub AboutBoxShowsTheScriptsBuildCopyrightAndAddress()
        Dim Script As Object = New VeldaRix.cScript()
        Dim Shown As String = ""
        Drive(Sub()
                  Assert.True(CBool(Script.Initialize(New JobHost())))
                  Script.ShowAbout()
              End Sub,
              Sub(F)
                  Shown = Find(Of Label)(F, "lbBuild").Text & "|" & Find(Of Label)(F, "lbCopyright").Text & "|" & Find(Of Label)(F, "lbUrl").Text
                  F.Close()
              End Sub)
        ' Edition "4" (LongProjectValue.scriptid) has its own address.
        Assert.Equal("Build 2.6.8|Copyright © Example Software|www.region-three.example", Shown)
    End Sub

End Class
