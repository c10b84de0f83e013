Option Strict Off
Option Explicit On

Imports Crownwood.DotNetMagic.Menus

Partial Public Class frmMain

    ' The menus in which ProcessKeyborad looks up the command of a shortcut key (by MenuConst), under the
    ' names it uses.
    Private ReadOnly Property MenuControl() As MenuControl
        Get
            Return mnuMain
        End Get
    End Property

    Private ReadOnly Property MenuEditPopOut() As MenuCommand
        Get
            Return MenuEditBar
        End Get
    End Property

    Private ReadOnly Property MenuHelpPopOut() As MenuCommand
        Get
            Return AboutToolsMenu
        End Get
    End Property

    Private ReadOnly Property MenuFunctionPopOut() As MenuCommand
        Get
            Return mnuExplorer
        End Get
    End Property

    Private ReadOnly Property MenuViewPopOut() As MenuCommand
        Get
            Return mnuView
        End Get
    End Property

    ' ProcessKeyborad runs the command it found as a click on it (ExecuteMenuCommand: a command that is
    ' Nothing or disabled does nothing).
    Private Sub MenuBarMainCommand(ByVal Command As MenuCommand, ByVal e As EventArgs)
        ExecuteMenuCommand(Command, e)
    End Sub

    Private Sub MenuBarEditMapObjects(ByVal Command As MenuCommand, ByVal e As EventArgs)
        ExecuteMenuCommand(Command, e)
    End Sub

    Private Sub MenuBarHelp(ByVal Command As MenuCommand, ByVal e As EventArgs)
        ExecuteMenuCommand(Command, e)
    End Sub

    Private Sub MenuBarFunctions(ByVal Command As MenuCommand, ByVal e As EventArgs)
        ExecuteMenuCommand(Command, e)
    End Sub

    Private Sub MenuFunctionsMapView(ByVal Command As MenuCommand, ByVal e As EventArgs)
        ExecuteMenuCommand(Command, e)
    End Sub

    ' The + and - keys zoom as the toolbar's zoom buttons do.
    Private Sub btnMapZoomIn_Click(ByVal sender As Object, ByVal e As EventArgs)
        btnZoomIn_Click(sender, e)
    End Sub

    Private Sub btnMapZoomOut_Click(ByVal sender As Object, ByVal e As EventArgs)
        btnZoomOut_Click(sender, e)
    End Sub

End Class
