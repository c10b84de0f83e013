' Status bar click handlers that toggle map display options stored on goPublic.MapScreen, plus a
' few form-level members. Each toggle handler follows the same order: flip the boolean on
' MapScreen, call SetStatusBarShortcuts, then refresh fExplorer.propMapScreen so that view shows
' the new value. The distance ruler, relief and grid handlers also call goPublic.RedrawScreen. The
' mouse-to-color handler also keeps the fSyncMouseToColor window in step with its setting.
Imports Crownwood.DotNetMagic.Menus
Imports VeldaRix
Imports DravaRex
Imports System.Runtime.InteropServices
Imports System.IO.Ports
Imports OpenNETCF.Desktop.Communication
Imports GpsToolsNET200
Imports QuareRo
Imports ReliefShading
Imports Brejc.DemLibrary
Imports QuoMtp
Imports QResources

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Private Sub Handle_mnuMapOptionsUseMagn( _
            ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles sbarMAG.Click

        ' The setting is flipped first so that the status bar update and the refresh below both
        ' run after the change.
        goPublic.MapScreen.UseMagnifier = Not goPublic.MapScreen.UseMagnifier

        SetStatusBarShortcuts()

        fExplorer.propMapScreen.Refresh()

    End Sub

    Private Sub Handle_mnuMapOptionsUseInPicture( _
            ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles sbarPP.Click

        goPublic.MapScreen.UseInPicture = Not goPublic.MapScreen.UseInPicture

        SetStatusBarShortcuts()

        fExplorer.propMapScreen.Refresh()

    End Sub

    Private Sub Handle_mnuMapOptionsSyncMouseToColor( _
            ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles sbarSMC.Click

        ' Unlike the other toggles, this one also drives a separate window and a shared active
        ' flag, handled after the refresh.
        goPublic.MapScreen.SyncMouseToColor = Not goPublic.MapScreen.SyncMouseToColor

        SetStatusBarShortcuts()

        fExplorer.propMapScreen.Refresh()

        ' The window's visibility follows the new value. When the option is turned off, the active
        ' flag is cleared and any pick in progress is ended, so no color pick keeps running behind
        ' a hidden window.
        fSyncMouseToColor.Visible = goPublic.MapScreen.SyncMouseToColor
        If Not goPublic.MapScreen.SyncMouseToColor Then
            goPublic.SyncMouseToColorActive = False
            fSyncMouseToColor.EndPickColorAction()
        End If

    End Sub

    Private Sub Handle_mnuMapOptionsShowDistanceRuler( _
           ByVal sender As System.Object, _
           ByVal e As System.EventArgs) Handles sbarMR.Click

        goPublic.MapScreen.MapRulerEnabled = Not goPublic.MapScreen.MapRulerEnabled

        SetStatusBarShortcuts()

        fExplorer.propMapScreen.Refresh()

        ' Only the ruler, relief and grid toggles request this redraw. The magnifier and
        ' in-picture toggles update just the status bar and the refreshed view.
        goPublic.RedrawScreen(True, True, True, True, True)

    End Sub

    Private Sub Handle_mnuMapOptionsShowRelief( _
           ByVal sender As System.Object, _
           ByVal e As System.EventArgs) Handles sbarRF.Click

        goPublic.MapScreen.ReliefEnabled = Not goPublic.MapScreen.ReliefEnabled

        SetStatusBarShortcuts()

        fExplorer.propMapScreen.Refresh()

        goPublic.RedrawScreen(True, True, True, True, True)

    End Sub

    Private Sub Handle_mnuMapOptionsOSGrid( _
           ByVal sender As System.Object, _
           ByVal e As System.EventArgs) Handles sbarOSG.Click

        goPublic.MapScreen.OSGridEnabled = Not goPublic.MapScreen.OSGridEnabled

        SetStatusBarShortcuts()

        fExplorer.propMapScreen.Refresh()

        goPublic.RedrawScreen(True, True, True, True, True)

    End Sub

    Private Sub _
      mnuMain_Selected( _
         ByVal menuCommand As Crownwood.DotNetMagic.Menus.MenuCommand _
      ) _
      Handles mnuMain.Selected

    End Sub

    Private Sub ShowSharpControlPlaceholder()

        ' The message text comes from xlatC, looked up by a numeric id.
        MessageBox.Show(xlatC(2361))

    End Sub

    Private Sub Handle_mnuWindowsMaximize(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Private Sub Handle_mnuWindowsMinimize(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Private Sub Handle_mnuWindowsRestore(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Private Sub frmMain_Closing(ByVal a As Object, ByVal b As System.ComponentModel.CancelEventArgs)

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Owned components are released only on an explicit Dispose call, when disposing is True.
        ' The base class Dispose still runs in every case.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
