' Gives callers a read-mostly view of the host application's settings, map coordinate systems and
' lifecycle flags by forwarding each property to _host, its Settings or its MapScreen. The class
' stores no copy of its own, so every read reflects the host's state at that moment. Only
' CustomZoomEnabled and MapTooltipText can be written. The zoom setter must assign the flag before
' calling PrepareCustomZoom, while the tooltip setter is a plain assignment.
Option Strict Off
Option Explicit On


Imports System.Xml.Serialization
Imports System.Windows.Forms

Partial Public Class cWrapper

    Public ReadOnly Property CountryCode() As String
        Get
            ' Assigning to the property name sets the Get result, and every accessor here follows
            ' this pattern. Nothing is cached, so each read fetches the host's current setting.
            CountryCode = _host.Settings.CountryCode
        End Get
    End Property

    ''' <summary>
    ''' The map screen's own coordinate system; DisplayCrdSysId is the one coordinates are shown in.
    ''' </summary>
    Public ReadOnly Property CoordinateSystemId() As Integer
        Get
            CoordinateSystemId = _host.MapScreen.CrdSysId
        End Get
    End Property

    Public Property CustomZoomEnabled() As Boolean
        Get
            CustomZoomEnabled = _host.CustomZoom
        End Get
        Set(ByVal Value As Boolean)
            _host.CustomZoom = Value
            ' Runs after the assignment so the zoom button and the map cursor show the new value.
            _host.PrepareCustomZoom()
        End Set
    End Property

    Public ReadOnly Property DecimalSeparator() As String
        Get
            DecimalSeparator = _host.DecimalSeparator
        End Get
    End Property

    Public ReadOnly Property DefaultEmptyValue() As Double
        Get
            DefaultEmptyValue = _host.DefaultEmptyValue
        End Get
    End Property

    ''' <summary>
    ''' This and the other display ids below are passed through unchanged from the host settings as
    ''' integers. Their meaning is defined by the host, not by this class.
    ''' </summary>
    Public ReadOnly Property DisplayAltitudeId() As Integer
        Get
            DisplayAltitudeId = _host.Settings.DisplayAltitudeId
        End Get
    End Property

    Public ReadOnly Property DisplayAreaValueId() As Integer
        Get
            DisplayAreaValueId = _host.Settings.DisplayAreaValueId
        End Get
    End Property

    Public ReadOnly Property DisplayCrdSysId() As Integer
        Get
            DisplayCrdSysId = _host.MapScreen.DisplayCrdSysId
        End Get
    End Property

    Public ReadOnly Property DisplayDistanceId() As Integer
        Get
            DisplayDistanceId = _host.Settings.DisplayDistanceId
        End Get
    End Property

    Public ReadOnly Property DisplaySpeedId() As Integer
        Get
            DisplaySpeedId = _host.Settings.DisplaySpeedId
        End Get
    End Property

    Public ReadOnly Property Language() As String
        Get
            Language = _host.Settings.Language
        End Get
    End Property

    ''' <summary>
    ''' The value is read live from the host, as with UnloadingApplication. A caller that checks it
    ''' repeatedly therefore sees it follow the host's loading state.
    ''' </summary>
    Public ReadOnly Property LoadingApplication() As Boolean
        Get
            LoadingApplication = _host.LoadingApplication
        End Get
    End Property

    Public Property MapTooltipText() As String
        Get
            MapTooltipText = _host.MapTooltipText
        End Get
        Set(ByVal Value As String)
            ' No follow-up call here, unlike CustomZoomEnabled: the host shows the text on the next
            ' mouse move.
            _host.MapTooltipText = Value
        End Set
    End Property

    ''' <summary>
    ''' Forwarded directly, so the result only reflects whether printing is active at the moment of
    ''' the call.
    ''' </summary>
    Public ReadOnly Property PrintActive() As Boolean
        Get
            PrintActive = _host.PrintActive
        End Get
    End Property

    Public ReadOnly Property UnloadingApplication() As Boolean
        Get
            UnloadingApplication = _host.UnloadingApplication
        End Get
    End Property

End Class
