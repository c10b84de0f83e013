''' <summary>
''' A bare point handed between the host and plug-ins in ArrayLists (profile, print and path
''' simplification): X and Y in the map's local coordinate system, Z the altitude.
''' </summary>
Public Class cSimplePoint
    Public X As Double = 0
    Public Y As Double = 0
    Public Z As Double = 0
    Sub New()
    End Sub
    Sub New(iX As Double, iY As Double, iZ As Double)
        X = iX
        Y = iY
        Z = iZ
    End Sub
End Class
