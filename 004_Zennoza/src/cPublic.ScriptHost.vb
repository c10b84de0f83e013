Partial Public Class cPublic

#Region "Host of the script"

    ' The script (VeldaRix.cScript) is given this object as its PublicClass and calls these
    ' members on it.

    ''' <summary>The script's errors go to the program's log (same arguments as LogError).</summary>
    Public Sub HandleError(ByVal ApplicationName As String, ByVal ApplicationBuild As String, ByVal ClassName As String, ByVal ProcedureName As String, ByVal ErrorNumber As String, ByVal ErrorMessage As String, ByVal ExtraDescription As String, ByVal Verbose As Boolean)
        LogError(ApplicationName, ApplicationBuild, ClassName, ProcedureName, ErrorNumber, ErrorMessage, ExtraDescription, Verbose)
    End Sub

    ''' <summary>True when activation is read from the network activation file (CheckNetworkActivationMode).</summary>
    Public ReadOnly Property ReadNetworkActivation() As Boolean
        Get
            Return NetworkActivationMode
        End Get
    End Property

    ''' <summary>The user's application data folder, where the script keeps its .dstrb file.</summary>
    Public ReadOnly Property UserAppPath() As String
        Get
            Return ApplicationDataFolder()
        End Get
    End Property

    ''' <summary>The values of this installation that the script asks for.</summary>
    Public Structure sLongProjectValue
        ''' <summary>The regional edition's id ("1", "2", "4", ...).</summary>
        Public scriptid As String
    End Structure

    ''' <summary>
    ''' The installation's values; scriptid is the edition id that the script itself finds (its
    ''' registry key, else the system's country).
    ''' </summary>
    Public ReadOnly Property LongProjectValue() As sLongProjectValue
        Get
            Dim v As New sLongProjectValue
            v.scriptid = ""
            If Script IsNot Nothing Then v.scriptid = CStr(Script.DefaultCountryCode())
            Return v
        End Get
    End Property

#End Region

#Region "Terrain models"

    ''' <summary>
    ''' Loads the terrain models listed in Dmts at startup, as after an install: those whose grid
    ''' file opens become LoadedDmts, sorted by resolution.
    ''' </summary>
    Public Sub ReadDmts()
        EndInstall(DialogResult.OK)
    End Sub

    ''' <summary>
    ''' The loaded terrain model that has an altitude at the point, chosen as GetAltitude chooses:
    ''' first those of the map's coordinate system, then, unless bOnlySameCrdSysId, the others.
    ''' Nothing when none covers it.
    ''' </summary>
    Public Function GetDmt(ByVal PointCrdSysId As Integer, ByVal X As Double, ByVal Y As Double, ByVal bOnlySameCrdSysId As Boolean) As cQuoDmt
        For Each SameCrdSys As Boolean In New Boolean() {True, False}
            If Not SameCrdSys And bOnlySameCrdSysId Then Exit For
            For Each dmt As cQuoDmt In LoadedDmts
                If (dmt.Activated Or dmt.Subscription.IsValid) And (dmt.CrdSysId = MapScreen.CrdSysId) = SameCrdSys Then
                    If dmt.GiveMeAlt(PointCrdSysId, X, Y) <> DefaultEmptyValue Then Return dmt
                End If
            Next
        Next
        Return Nothing
    End Function

#End Region

End Class
