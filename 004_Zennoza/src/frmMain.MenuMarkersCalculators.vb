Option Strict Off
Option Explicit On

Imports Crownwood.DotNetMagic.Menus

Partial Public Class frmMain

    ''' <summary>
    ''' The markers and calculators menu that frmPreferences lists on its startup tab ("+" and the command's
    ''' Description): the plugins menu, whose commands carry the plugin's name as Description.
    ''' </summary>
    Public ReadOnly Property MenuMarkersCalculators() As MenuCommand
        Get
            Return mnuPlugins
        End Get
    End Property

End Class
