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

    ' GetAsyncKeyState (a negative result means the key is down) is the managed Zennoza.modKeyState.GetAsyncKeyState.

    Public SplashForm As New Zennoza.frmSplash

End Module
End Namespace
