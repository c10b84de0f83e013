Option Strict Off
Option Explicit On


Imports System.Xml.Serialization
Imports System.Windows.Forms

Partial Public Class cWrapper

    ''' <summary>
    ''' Nothing is cached here; every read returns the current session value.
    ''' </summary>
    Public ReadOnly Property CountryCode() As String
        Get
            CountryCode = _pluginInstance.DbosSession.CountryCode
        End Get
    End Property

    ''' <summary>
    ''' Reads the same CoordTypeId as DisplayCrdSysId, so the two always agree.
    ''' </summary>
    Public ReadOnly Property CoordinateSystemId() As Integer
        Get
            CoordinateSystemId = _pluginInstance.DbosSession.CoordTypeId
        End Get
    End Property

    Public Property CustomZoomEnabled() As Boolean
        Get
            CustomZoomEnabled = _pluginInstance.CustomZoomEnabled
        End Get
        Set(ByVal Value As Boolean)
            _pluginInstance.CustomZoomEnabled = Value
            ' Runs after the assignment so the saved profile holds the new value. Each set writes
            ' the profile.
            _pluginInstance.SaveUserProfile()
        End Set
    End Property

    Public ReadOnly Property DecimalSeparator() As String
        Get
            DecimalSeparator = _pluginInstance.DecSeparatorSymbol
        End Get
    End Property

    Public ReadOnly Property DefaultEmptyValue() As Double
        Get
            DefaultEmptyValue = _pluginInstance.DefaultEmptyValue
        End Get
    End Property

    Public ReadOnly Property DisplayAltitudeId() As Integer
        Get
            DisplayAltitudeId = _pluginInstance.DbosSession.AltitudeTypeId
        End Get
    End Property

    Public ReadOnly Property DisplayAreaValueId() As Integer
        Get
            DisplayAreaValueId = _pluginInstance.DbosSession.AreaTypeId
        End Get
    End Property

    Public ReadOnly Property DisplayCrdSysId() As Integer
        Get
            DisplayCrdSysId = _pluginInstance.DbosSession.CoordTypeId
        End Get
    End Property

    Public ReadOnly Property DisplayDistanceId() As Integer
        Get
            DisplayDistanceId = _pluginInstance.DbosSession.DistanceTypeId
        End Get
    End Property

    Public ReadOnly Property DisplaySpeedId() As Integer
        Get
            DisplaySpeedId = _pluginInstance.DbosSession.SpeedTypeId
        End Get
    End Property

    Public ReadOnly Property Language() As String
        Get
            Language = _pluginInstance.DbosSession.language
        End Get
    End Property

    Public ReadOnly Property LoadingApplication() As Boolean
        Get
            LoadingApplication = _pluginInstance.LoadingApplication
        End Get
    End Property

    Public Property MapTooltipText() As String
        Get
            MapTooltipText = _pluginInstance.MapTooltipText
        End Get
        Set(ByVal Value As String)
            ' No profile save follows here, unlike CustomZoomEnabled.
            _pluginInstance.MapTooltipText = Value
        End Set
    End Property

    Public ReadOnly Property PrintActive() As Boolean
        Get
            PrintActive = _pluginInstance.PrintActive
        End Get
    End Property

    Public ReadOnly Property UnloadingApplication() As Boolean
        Get
            UnloadingApplication = _pluginInstance.UnloadingApplication
        End Get
    End Property

End Class
