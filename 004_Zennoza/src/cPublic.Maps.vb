Partial Public Class cPublic

#Region "Coordinate system definitions (Resources/CoordSys.xml)"

    ''' <summary>
    ''' GetCoordSysName's key of a coordinate system's name in the current language, as the display
    ''' coordinate system menu reads it (frmMain.CreateDisplayCrdSysMenu): /CoordSys/Names/Sys{id}.{language}.
    ''' </summary>
    Public Function CoordSysNameKey(ByVal CrdSysId As Object) As String
        Return "/CoordSys/Names/Sys" & CStr(CrdSysId) & "." & Settings.Language
    End Function

    ''' <summary>GetCoordSysUnit's key of a coordinate system's unit ("m" or "deg"): its /CoordSys/General/Sys entry.</summary>
    Public Function CoordSysUnitKey(ByVal CrdSysId As Integer) As String
        Return "/CoordSys/General/Sys[@Id='" & CrdSysId.ToString & "']"
    End Function

#End Region

End Class
