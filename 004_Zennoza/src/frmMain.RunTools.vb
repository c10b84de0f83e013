' Opens a tool window on demand by calling the same menu handlers that a user click would run.
' Each Run function looks up one command id in the tools bar menu and then in the loaded-forms
' menu. It fires the handler of either entry that is still unchecked, then fetches the loaded form
' by that id and focuses it. A failed lookup is logged and returns False; PrepareEdit returns at
' once.
Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Imports System.Reflection
Imports Microsoft.Web.WebView2.Core
Imports Microsoft.Web.WebView2.WinForms
Imports Brejc.Geometry
Imports Brejc.DemLibrary

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Commands by module"

    ''' <summary>
    ''' Returns True only when all three lookups for "Map tile options" succeed, even if focusing
    ''' then fails.
    ''' </summary>
    Public Function Run3DViewTool() As Boolean

        Dim commandId As String = "Map tile options"
        Dim toolCommand As Crownwood.DotNetMagic.Menus.MenuCommand = goPublic.FindMenuCommand(ToolsBarMenu(), commandId)

        If toolCommand Is Nothing Then
            LogError(CStr(Script.Name), CStr(Script.FileName), "cmdToolsBar.Enm.Tool3DView", "cmdToolsBar", "Enm.Tool3DView", "Ribbon command not found", "", False)
            Return False
        End If

        ' The handler runs only for an unchecked entry, so a repeated call leaves an already
        ' active tool untouched; no event arguments are passed.
        If toolCommand.Checked = False Then
            cmdCheckedBarItem_Click(toolCommand, Nothing)
        End If

        ' Runs after the tools bar handler with the same id, so it sees whatever that handler
        ' changed.
        Dim loadedCommand As Crownwood.DotNetMagic.Menus.MenuCommand = goPublic.FindMenuCommand(LoadedFormsMenu(), commandId)

        If loadedCommand Is Nothing Then
            LogError(CStr(Script.Name), CStr(Script.FileName), "cmdLoadedForms.Enm.Form3DView", "cmdToolsBar", "Enm.Form3DView", "Loaded forms command not found", "", False)
            Return False
        End If

        If loadedCommand.Checked = False Then
            OnLoadedFormsMenuClick(loadedCommand, Nothing)
        End If

        Dim tool As frm3DView = GetLoadedForm(commandId)

        If tool Is Nothing Then
            LogError(CStr(Script.Name), CStr(Script.FileName), "cmdToolsBar.frm3DView", "cmdToolsBar", "frm3DView", "Form window not found", "", False)
            Return False
        End If

        ' Any exception from Focus is swallowed, so a found form still yields True.
        Try
            tool.Focus()
        Catch ex As Exception
        End Try
        Return True

    End Function


    ''' <summary>
    ''' Same sequence as Run3DViewTool, keyed on "Quo options".
    ''' </summary>
    Public Function RunQuickDistanceTool() As Boolean

        Dim commandId As String = "Quo options"
        Dim toolCommand As Crownwood.DotNetMagic.Menus.MenuCommand = goPublic.FindMenuCommand(ToolsBarMenu(), commandId)

        If toolCommand Is Nothing Then
            LogError(CStr(Script.Name), CStr(Script.FileName), "cmdToolsBar.Enm.ToolQuickDistance", "cmdToolsBar", "Enm.ToolQuickDistance", "Ribbon command not found", "", False)
            Return False
        End If

        If toolCommand.Checked = False Then
            cmdCheckedBarItem_Click(toolCommand, Nothing)
        End If

        Dim loadedCommand As Crownwood.DotNetMagic.Menus.MenuCommand = goPublic.FindMenuCommand(LoadedFormsMenu(), commandId)

        If loadedCommand Is Nothing Then
            LogError(CStr(Script.Name), CStr(Script.FileName), "cmdLoadedForms.Enm.frmQuickDistance", "cmdToolsBar", "Enm.frmQuickDistance", "Loaded forms command not found", "", False)
            Return False
        End If

        If loadedCommand.Checked = False Then
            OnLoadedFormsMenuClick(loadedCommand, Nothing)
        End If

        ' The form is fetched by the menu id, not by its type; a Nothing result is logged and
        ' returns False.
        Dim tool As frmQuickDistance = GetLoadedForm(commandId)

        If tool Is Nothing Then
            LogError(CStr(Script.Name), CStr(Script.FileName), "cmdToolsBar.frmQuickDistance", "cmdToolsBar", "frmQuickDistance", "Form window not found", "", False)
            Return False
        End If

        Try
            tool.Focus()
        Catch ex As Exception
        End Try
        Return True

    End Function

#End Region

    Public Sub PrepareEdit()
        Return
    End Sub

End Class
