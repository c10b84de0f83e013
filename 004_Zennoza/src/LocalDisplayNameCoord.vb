''' <summary>
''' Rebuilds a coordinate display name on each read from a key joining PropertyGridCoord,
''' MapScreen.DisplayCrdSysId and Settings.Language. When constructed with Latitude True it returns
''' s1 as left by GetCoordSysName, otherwise s0.
''' </summary>
Public Class LocalDisplayNameCoord
    Inherits System.ComponentModel.DisplayNameAttribute

    Private _Latitude As Boolean = False
    Sub New(ByVal Latitude As Boolean)
        _Latitude = Latitude
    End Sub

    Public Overrides ReadOnly Property DisplayName() As String
        Get
            Dim s0 As String = ""
            Dim s1 As String = ""
            GetCoordSysName("PropertyGridCoord" & MapScreen.DisplayCrdSysId.ToString & Settings.Language, s0, s1)
            If Not _Latitude Then
                Return s0
            End If
            Return s1
        End Get

    End Property


End Class
