' The host: 004's cPublic instance, handed to cScript.Initialize. The script's files reach that
' one object under many names; each name below hands back the object Initialize stored in
' Globals.PublicClass. The host stays typed Object (late-bound): this part does not reference 004.

Friend Module Globals

    ''' <summary>
    ''' Set by cScript.Initialize.
    ''' </summary>
    Friend PublicClass As Object = Nothing

    Friend ReadOnly Property Host As Object
        Get
            Return PublicClass
        End Get
    End Property

    Friend Function GetResourceStream(ByVal ResourceName As String) As IO.Stream
        Return AppGlobals.modGlobals.GetResourceStream(ResourceName)
    End Function

End Module

Friend Module HostNames

    Friend ReadOnly Property brasatorBase As Object
        Get
            Return PublicClass
        End Get
    End Property

    Friend ReadOnly Property cHost As Object
        Get
            Return PublicClass
        End Get
    End Property

    Friend ReadOnly Property frmMain As Object
        Get
            Return PublicClass
        End Get
    End Property

    Friend ReadOnly Property QuoApplication As Object
        Get
            Return PublicClass
        End Get
    End Property

    Friend ReadOnly Property AppP As Object
        Get
            Return PublicClass
        End Get
    End Property

    Friend ReadOnly Property g_Main As Object
        Get
            Return PublicClass
        End Get
    End Property

    Friend ReadOnly Property MainScript As Object
        Get
            Return PublicClass
        End Get
    End Property

    Friend ReadOnly Property gMain As Object
        Get
            Return PublicClass
        End Get
    End Property

    Friend ReadOnly Property CheckFree As Object
        Get
            Return PublicClass
        End Get
    End Property

    Friend ReadOnly Property oTrace As Object
        Get
            Return PublicClass
        End Get
    End Property

    ''' <summary>
    ''' The host's temporary folder (Host.TempPath), where the welcome screen's page lies.
    ''' </summary>
    Friend ReadOnly Property PathTempApp As String
        Get
            Return CStr(Host.TempPath)
        End Get
    End Property

End Module

''' <summary>
''' MyTools.MtAsm, for the script's own embedded files.
''' </summary>
Friend Module MyTools

    Friend Function MtAsm(ByVal ResourceName As String) As IO.Stream
        Return GetResourceStream(ResourceName)
    End Function

End Module

''' <summary>
''' MainModule.Instance.Host
''' </summary>
Friend NotInheritable Class MainModule

    Friend Shared ReadOnly Instance As New MainModule

    Friend ReadOnly Property Host As Object
        Get
            Return PublicClass
        End Get
    End Property

End Class

''' <summary>
''' ScriptGlobals.Current.Host
''' </summary>
Friend NotInheritable Class ScriptGlobals

    Friend Shared ReadOnly Current As New ScriptGlobals

    Friend ReadOnly Property Host As Object
        Get
            Return PublicClass
        End Get
    End Property

End Class

''' <summary>
''' cRaOXpBmE8yQXJFo4sT.sD4BvBBETnLx0A1Hm3O.t9CBbhvfp5 (the host under an unreadable name).
''' </summary>
Friend NotInheritable Class cRaOXpBmE8yQXJFo4sT

    Friend NotInheritable Class sD4BvBBETnLx0A1Hm3O

        Friend Shared ReadOnly Property t9CBbhvfp5 As Object
            Get
                Return PublicClass
            End Get
        End Property

    End Class

End Class

Namespace Core

    ''' <summary>
    ''' Core.mCore.QuoCore
    ''' </summary>
    Friend Module mCore

        Friend ReadOnly Property QuoCore As Object
            Get
                Return PublicClass
            End Get
        End Property

    End Module

End Namespace

Namespace Global.AppGlobals

    Partial Module modGlobals

        ''' <summary>
        ''' modGlobals.objMain
        ''' </summary>
        Friend ReadOnly Property objMain As Object
            Get
                Return Global.VeldaRix.Globals.PublicClass
            End Get
        End Property

    End Module

End Namespace
