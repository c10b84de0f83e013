' Adds to the route the settings for how its profile is drawn, plus read-only statistics taken
' from its points. Every profile setter does nothing when mo_Copyright is positive, and otherwise
' stores the value, clamping it where a range applies. Each setter then asks for the profile to be
' redrawn, but only when mo_ProfileIndex is not -1. Changing the interpolation passes True to
' RedrawProfile, while the style setters pass False. The statistics read the Points collection and
' the last point's accumulated distance.
Imports System.ComponentModel

Partial Public Class cRoute
    Inherits cMapObject

    <LocalDisplayName(827, "28."), LocalCategory(824, "E."), TypeConverter(GetType(YesNoTypeConverter)), [ReadOnly](False), Bindable(False), DesignOnly(False), DefaultValue(True), LocalDescription(828), Browsable(True)> _
    Public Property ProfileDmtInterpolation() As Boolean
        Get
            Return mo_ProfileDmtInterpolation
        End Get
        Set(ByVal Value As Boolean)
            ' Any positive mo_Copyright makes the setter a silent no-op, and the property grid
            ' gets no error back.
            If mo_Copyright > 0 Then Exit Property
            mo_ProfileDmtInterpolation = Value
            ' -1 means no profile is shown, so nothing is redrawn. This is the only setter here
            ' that passes True to RedrawProfile.
            If mo_ProfileIndex <> -1 Then goPublic.RedrawProfile(ProfileIndex, True)
        End Set
    End Property

    <DesignOnly(False), LocalDescription(830), Bindable(False), Browsable(True), [ReadOnly](False), DefaultValue(1), LocalDisplayName(829, "29."), LocalCategory(824, "E.")> _
    Public Property ProfileLineWidth() As Integer
        Get
            Return mo_ProfileLineWidth
        End Get
        Set(ByVal Value As Integer)
            If mo_Copyright > 0 Then Exit Property
            mo_ProfileLineWidth = Value
            ' The value is clamped to 1 through 50, so 0 becomes 1 and 80 becomes 50.
            If mo_ProfileLineWidth < 1 Then mo_ProfileLineWidth = 1
            If mo_ProfileLineWidth > 50 Then mo_ProfileLineWidth = 50
            ' The index is tested on the field but passed through the ProfileIndex property.
            If mo_ProfileIndex <> -1 Then goPublic.RedrawProfile(ProfileIndex, False)
        End Set
    End Property

    <LocalDescription(832), DesignOnly(False), LocalCategory(824, "E."), LocalDisplayName(831, "30."), DefaultValue(GetType(System.Drawing.Color), "Black"), [ReadOnly](False), Browsable(True), Bindable(False)> _
    Public Property ProfileLineColor() As System.Drawing.Color
        Get
            Return mo_ProfileLineColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If mo_Copyright > 0 Then Exit Property
            mo_ProfileLineColor = Value
            If mo_ProfileIndex <> -1 Then goPublic.RedrawProfile(ProfileIndex, False)
        End Set
    End Property

    <[ReadOnly](False), Bindable(False), LocalDescription(836), Browsable(True), LocalDisplayName(835, "31."), LocalCategory(824, "E."), DesignOnly(False), DefaultValue(GetType(System.Drawing.Color), "Blue")> _
    Public Property ProfileFillColor() As System.Drawing.Color
        Get
            Return mo_ProfileFillColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If mo_Copyright > 0 Then Exit Property
            mo_ProfileFillColor = Value
            If mo_ProfileIndex <> -1 Then goPublic.RedrawProfile(ProfileIndex, False)
        End Set
    End Property

    <[ReadOnly](False), Bindable(False), LocalDisplayName(837, "32."), Browsable(True), LocalCategory(824, "E."), DefaultValue(0), LocalDescription(838), DesignOnly(False)> _
    Public Property ProfileFillTransparency() As Integer
        Get
            Return mo_ProfileFillTransparency
        End Get
        Set(ByVal Value As Integer)
            If mo_Copyright > 0 Then Exit Property
            mo_ProfileFillTransparency = Value
            ' The value is clamped to the byte range 0 through 255, so -5 becomes 0 and 300
            ' becomes 255.
            If mo_ProfileFillTransparency < 0 Then mo_ProfileFillTransparency = 0
            If mo_ProfileFillTransparency > 255 Then mo_ProfileFillTransparency = 255
            If mo_ProfileIndex <> -1 Then goPublic.RedrawProfile(ProfileIndex, False)
        End Set
    End Property

    <[ReadOnly](True), Bindable(False), DesignOnly(False), LocalDisplayName(1463, "33."), LocalCategory(273, "F."), LocalDescription(1464), Browsable(True)> _
    Public ReadOnly Property PointsCount() As Integer
        Get
            ' Reads Points.Count directly, without the Nothing check that TotalAirDistance makes.
            Return Points.Count
        End Get
    End Property

    <DesignOnly(False), Bindable(False), [ReadOnly](True), LocalDisplayName(1465, "34."), LocalCategory(273, "F."), Browsable(True), LocalDescription(1466)> _
    Public ReadOnly Property TotalAirDistance() As String
        Get
            If Points Is Nothing Then
                Return ""
            ElseIf Points.Count < 1 Then
                Return ""
            Else
                ' Each point carries a running distance, so the last point's value is the total
                ' for the whole route. A route with no points shows an empty string.
                Dim LastPoint As cPoint = CType(Points(Points.Count - 1), cPoint)
                Return LastPoint.DisplayTotalDistance
            End If
        End Get
    End Property

    Public Overrides Function CreateSegment() As cMapObject
        ' A route returns no segment object from this override.
        Return Nothing
    End Function

End Class
