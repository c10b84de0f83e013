Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "16.10.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://services.example/quovaucher/Service.asmx"),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl)>  _
        Public ReadOnly Property QuoScript_com_braririo_exchange_vaucher_Service() As String
            Get
                Return CType(Me("QuoScript_com_braririo_exchange_vaucher_Service"),String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://services.example/QuoExchangeService/QuoExchangeService.asmx"),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl)>  _
        Public ReadOnly Property QuoScript_com_braririo_exchange_QuoExchangeService() As String
            Get
                Return CType(Me("QuoScript_com_braririo_exchange_QuoExchangeService"),String)
            End Get
        End Property

        ''' <summary>CheckAccountActive posts here.</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://www.braririo.example/software-service")>  _
        Public ReadOnly Property QuoScript_AccountService() As String
            Get
                Return CType(Me("QuoScript_AccountService"),String)
            End Get
        End Property

        ''' <summary>GetDiskIDs posts here.</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://www.licensing.example/qsgetdisks.asmx/GetDiskIDs")>  _
        Public ReadOnly Property QuoScript_GetDiskIDs() As String
            Get
                Return CType(Me("QuoScript_GetDiskIDs"),String)
            End Get
        End Property

        ''' <summary>DownloadTools posts here.</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://www.licensing.example/qsgettool.asmx/GetTool")>  _
        Public ReadOnly Property QuoScript_GetTool() As String
            Get
                Return CType(Me("QuoScript_GetTool"),String)
            End Get
        End Property

        ''' <summary>CheckForInternetConnection reads this address.</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://www.google.com")>  _
        Public ReadOnly Property QuoScript_ConnectionCheck() As String
            Get
                Return CType(Me("QuoScript_ConnectionCheck"),String)
            End Get
        End Property

        ''' <summary>The special-offers page; the settings' offer name is appended.</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://offers.example/special/")>  _
        Public ReadOnly Property QuoScript_SpecialOffers() As String
            Get
                Return CType(Me("QuoScript_SpecialOffers"),String)
            End Get
        End Property
    End Class
End Namespace
