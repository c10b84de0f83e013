Option Strict Off
Option Explicit On

Imports Zennoza
Imports System.Security.Permissions
Namespace Global.QuoModules
''' <summary>
''' Process-wide shared objects, created on first use of the module.
''' </summary>
Module modPublic


    Public PublicVars As New Zennoza.cPublic

    ''' <summary>
    ''' A negative result means the key is down right now.
    ''' </summary>
    Declare Function GetAsyncKeyState Lib "user32" Alias "GetAsyncKeyState"(ByVal vKey As Keys) As Short

    Public SplashForm As New Zennoza.frmSplash

End Module
End Namespace
