Option Strict Off
Option Explicit On

Imports Crownwood.DotNetMagic.Menus

''' <summary>
''' FindMenuCommand without an instance, for a menu bar (frmMain.mnuMain): hands on to cPublic's MenuControl
''' overload, which searches the bar's commands and their sub-menus by Description.
''' </summary>
Partial Public Module modPublicAliases
    Public Function FindMenuCommand(ByVal MenuBar As MenuControl, ByVal Description As String) As MenuCommand
        Return goPublic.FindMenuCommand(MenuBar, Description)
    End Function
End Module
