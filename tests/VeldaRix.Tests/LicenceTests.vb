Imports Xunit

''' <summary>
''' cScript as 004 uses it: created, handed the host through Initialize and then read late-bound.
''' </summary>
Public Class LicenceTests

    ''' <summary>
    ''' A host with empty data folders: no activation file, no subscription, no network activation.
    ''' </summary>
    Public Class HostWithoutActivation
        Public ReadOnly AppDataFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), "VeldaRixTests", Guid.NewGuid().ToString("N"))
        Public ReadOnly DataFolder As String = AppDataFolder

        Public Function ReadNetworkActivation() As Boolean
            Return False
        End Function

        Public Sub HandleError(ParamArray Items As Object())
        End Sub

        Public Sub LogAction(ParamArray Items As Object())
        End Sub

        Public Sub SendLogMessage(ParamArray Items As Object())
        End Sub
    End Class

    Private Shared Function StartScript() As Object
        Dim Script As Object = New VeldaRix.cScript()
        Assert.True(CBool(Script.Initialize(New HostWithoutActivation())))
        Return Script
    End Function

    <Fact>
    Public Sub CopyWithoutActivationIsNotLicensed()
        Dim Script As Object = StartScript()
        Assert.False(CBool(Script.Admin()))
        Assert.True(CBool(Script.LicenseCheckForRentalEnd()))
        Assert.False(CBool(Script.VerifyKeys(Date.Today.ToString())))
    End Sub

    <Fact>
    Public Sub ReadActValAnswersNotPurchasedWithoutActivation()
        Dim Script As Object = StartScript()
        ' 004 takes any non-empty answer as purchased; keys naming a licence item answered "True" before.
        Assert.Equal("", CStr(Script.ReadActVal("Map_Spain_Enabled")))
        Assert.Equal("", CStr(Script.ReadActVal("LicenseDetails/ActiveFile")))
    End Sub

    <Fact>
    Public Sub AccountCheckIsRefusedByTheLicenceServer()
        ' The script's settings point it at the stand-in on 127.0.0.1.
        Using Server As New ExchangeServer.Server(18731, "")
            Server.Start()
            Dim Settings As Configuration.ApplicationSettingsBase = CType(GetType(VeldaRix.cScript).Assembly.GetType("VeldaRix.My.MySettings").GetProperty("Default").GetValue(Nothing), Configuration.ApplicationSettingsBase)
            Settings("QuoScript_ConnectionCheck") = Server.BaseUrl
            Settings("QuoScript_AccountService") = Server.BaseUrl & "software-service"
            Settings("QuoScript_GetDiskIDs") = Server.BaseUrl & "qsgetdisks.asmx/GetDiskIDs"
            Dim Script As Object = StartScript()
            Assert.False(CBool(Script.CheckAccountActive("someone@example.org")))
            Assert.Null(Script.GetDiskIDs("someone@example.org"))
        End Using
    End Sub

End Class
