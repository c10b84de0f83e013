' Handles clicks on the main form's Window menu by branching on the Tag of the clicked menu
' command, then showing, hiding, raising or moving the forms the main form owns. Each branch keeps
' the matching menu command's check mark and the visibility flags in goPublic.Settings in step
' with the forms. The bBusyUpdating flag links the hide-all and show-all branches. While it is
' set, hiding stores each form's caption as its vector layer, and showing then consults
' LayerIsReady for forms that carry one.
Option Explicit On
Imports DotNetMagic = Crownwood.DotNetMagic
Imports Crownwood.DotNetMagic.Controls
Imports Crownwood.DotNetMagic.Common
Imports Crownwood.DotNetMagic.Docking
Imports Crownwood.DotNetMagic.Forms
Imports Crownwood.DotNetMagic.Collections
Imports Crownwood.DotNetMagic.Menus
Imports System.Web.Services
Imports System.Web.Services.Protocols

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When True, the hide-all branch copies each form's Text into VectorLayer and the show-all
    ''' branch skips forms whose layer reports not ready; the handler resets it to False after its
    ''' Select block.
    ''' </summary>
    Private bBusyUpdating As Boolean

    ''' <summary>
    ''' sender is late bound, so it must expose Tag and Checked; the wait cursor stays up until the
    ''' end of the handler.
    ''' </summary>
    Private Sub mnuWindowMenu_DropDown(ByVal sender As Object, ByVal e As System.EventArgs)

        Me.Cursor = Cursors.WaitCursor

        Select Case sender.Tag
            Case eFormTypes.ExplorerForm
                ChildFormShowHide(sender, fExplorer, False)
                ' The setting is read from sender.Checked after ChildFormShowHide runs, so it
                ' stores whatever check state that call leaves.
                goPublic.Settings.FormExplorerVisible = sender.Checked
            Case eFormTypes.SearchForm
                ChildFormShowHide(sender, fSearch, False)
                goPublic.Settings.FormSearchVisible = sender.Checked
                If goPublic.Settings.FormSearchVisible = True Then
                    ' A focus failure is swallowed so the menu action still completes.
                    Try
                        fSearch.txtSearchName.Focus()
                    Catch ex As Exception

                    End Try
                End If
            Case eFormTypes.GoogleMapsForm
                ChildFormShowHide(sender, fGoogleMaps, False)
                ' The maps form's visibility is stored under the FormGoogleEarthVisible setting.
                goPublic.Settings.FormGoogleEarthVisible = sender.Checked
            Case eFormTypes.MainForm
                Dim mnuThis As MenuCommand = Nothing
                Dim frmTemp As Object = Nothing
                ' Restores each owned form flagged by ttt_FormShowHide, finds its menu command by
                ' ttt_XLabel, checks it, and sets the form type's visibility flag to True.
                For i As Integer = 0 To Me.OwnedForms.Length - 1
                    frmTemp = Me.OwnedForms(i)
                    If frmTemp.ttt_FormShowHide = True Then
                        'ok get menu
                        Dim bFormIsReady As Boolean = True
                        If Me.bBusyUpdating = True Then
                            ' Nothing is tested before the comparison with an empty string.
                            If Not frmTemp.VectorLayer Is Nothing Then
                                If frmTemp.VectorLayer <> "" Then
                                    Try
                                        bFormIsReady = frmTemp.LayerIsReady
                                    Catch ex As Exception

                                    End Try
                                End If
                            End If
                        End If
                        If bFormIsReady = True Then
                            frmTemp.ttt_FormBringToFront()
                            mnuThis = goPublic.FindMenuCommand(GetMainMenuMain, frmTemp.ttt_XLabel)
                            If mnuThis Is Nothing = False Then
                                mnuThis.Checked = True
                                Select Case frmTemp.ttt_FormType
                                    Case eFormTypes.ExplorerForm
                                        goPublic.Settings.FormExplorerVisible = True
                                    Case eFormTypes.SearchForm
                                        goPublic.Settings.FormSearchVisible = True
                                    Case eFormTypes.QBrowserForm
                                        goPublic.Settings.FormQBrowserVisible = True
                                    Case eFormTypes.GoogleMapsForm
                                        goPublic.Settings.FormGoogleEarthVisible = True
                                End Select
                            End If
                        End If
                    End If
                Next
                ' The loaded-forms menu is rebuilt after the loop so it reflects the new
                ' visibility.
                Me.Focus()
                ActiveFormChanged(Me)
                Me.PrepareLoadedFormsMenu()
            Case eFormTypes.ToolForm
                Dim mnuThis As MenuCommand = Nothing
                Dim frmTemp As Object = Nothing
                ' Hides each owned form whose ttt_FormIsShown is True, unchecks its menu command
                ' and clears its visibility flag; types without a Case only lose the check mark.
                For i As Integer = 0 To Me.OwnedForms.Length - 1
                    frmTemp = Me.OwnedForms(i)
                    If frmTemp.ttt_FormIsShown = True Then
                        'ok munu
                        If Me.bBusyUpdating = True Then
                            ' This gives the show-all branch a non-empty VectorLayer to test with
                            ' LayerIsReady when that branch runs with bBusyUpdating set.
                            frmTemp.VectorLayer = frmTemp.Text.ToString
                        End If
                        frmTemp.ttt_FormHide()
                        mnuThis = goPublic.FindMenuCommand(GetMainMenuMain, frmTemp.ttt_XLabel)
                        If mnuThis Is Nothing = False Then
                            mnuThis.Checked = False
                            Select Case frmTemp.ttt_FormType
                                Case eFormTypes.ExplorerForm
                                    goPublic.Settings.FormExplorerVisible = False
                                Case eFormTypes.SearchForm
                                    goPublic.Settings.FormSearchVisible = False
                                Case eFormTypes.QBrowserForm
                                    goPublic.Settings.FormQBrowserVisible = False
                                Case eFormTypes.GoogleMapsForm
                                    goPublic.Settings.FormGoogleEarthVisible = False
                            End Select
                        End If
                    End If
                Next
                Me.Focus()
                ActiveFormChanged(Me)
                Me.PrepareLoadedFormsMenu()
            Case eFormTypes.ImageForm
                ' On Yes, all owned forms are moved to one spot: with Me.Left 100, mainBar.Top 0
                ' and mainBar.Height 30, each moves to Left 120, Top 70; No leaves them where they
                ' are.
                If MessageBox.Show(goPublic.GetLanguageValue(1633, "", "", "", "", "", "", ""), goPublic.Script.Title + goPublic.GetLanguageValue(1632, "", "", "", "", "", "", ""), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    Dim frmTemp As Object = Nothing
                    For i As Integer = 0 To Me.OwnedForms.Length - 1
                        frmTemp = Me.OwnedForms(i)
                        frmTemp.Left = Me.Left + 20
                        frmTemp.Top = mainBar.Top + mainBar.Height + 40
                    Next
                End If
            Case eFormTypes.QBrowserForm
                ' This tag toggles no form; its check mark is flipped directly and stored as
                ' FormTransparencyEnabled.
                If sender.Checked = True Then
                    sender.Checked = False
                Else
                    sender.Checked = True
                End If
                goPublic.Settings.FormTransparencyEnabled = sender.Checked
                Me.Focus()
                ActiveFormChanged(Me)
        End Select
        ' Reset whichever branch ran, including tags that match no Case.
        Me.bBusyUpdating = False

        Me.Cursor = Cursors.Default

    End Sub

End Class
