' Handles the preferences dialog's live-preview controls, the temporary download folder tools, and
' the OK and Cancel buttons. While the dialog is open, the map interpolation and smoothing combos
' write straight into goPublic.Settings and redraw at once, so the effect shows before the user
' confirms. OK copies every control into goPublic.Settings and notes in bApplyQUO2Settings whether
' certain settings changed. It then saves, redraws and closes. Cancel undoes the previewed values
' by reading the originals back from the controls' Tag properties, and every change handler relies
' on bLoading to stay silent while the form is being filled.
#Region " Imports "

Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Math

Imports WebBrowser = System.Windows.Forms.WebBrowser
Imports Crownwood.DotNetMagic2005.Controls
Imports DravaRex.FileReadWrite
Imports DravaRex.Utility
Imports DravaRex.StringOperations
Imports Microsoft.Web.WebView2
Imports Microsoft.Web.WebView2.Core
Imports System.ComponentModel

#End Region

Partial Public Class frmPreferences
    Inherits System.Windows.Forms.Form

#Region " Private variables "

    ''' <summary>
    ''' Set by btnOK_Click when the language, the UseQuo1xMaps flag or any of the Quo1x maps, maps,
    ''' data or plugins folders differs from the stored setting; cleared at the start of OK and by
    ''' Cancel.
    ''' </summary>
    Private bApplyQUO2Settings As Boolean
    ''' <summary>
    ''' True while the dialog fills its controls (bLoading): the handlers below then return before touching Settings or redrawing.
    ''' </summary>
    Private ReadOnly Property bIgnoreEvent() As Boolean
        Get
            Return bLoading
        End Get
    End Property

#End Region

#Region " Graphics & Profile "

    Private Sub cmbMapsInterpolation_SelectedIndexChanged(ByVal sender As System.Object, _
                                                          ByVal e As System.EventArgs) Handles cmbMapsInterpolation.SelectedIndexChanged

        If bIgnoreEvent Then Exit Sub

        ' Written at once as a preview; btnCancel_Click restores it from cmbMapsInterpolation.Tag,
        ' and btnOK_Click writes the same index again.
        goPublic.Settings.MapInterpolation = cmbMapsInterpolation.SelectedIndex

        goPublic.RedrawScreen(True, False, False, False, True)

    End Sub

    Private Sub cmbSmoothingMO_SelectedIndexChanged(ByVal sender As System.Object, _
                                                    ByVal e As System.EventArgs) Handles cmbSmoothingMO.SelectedIndexChanged

        If bIgnoreEvent Then Exit Sub

        ' One combo drives both layer smoothing settings, so they always hold the same index;
        ' Cancel restores both from the same Tag.
        goPublic.Settings.Layers1Smoothing = cmbSmoothingMO.SelectedIndex
        goPublic.Settings.Layers2Smoothing = cmbSmoothingMO.SelectedIndex

        goPublic.RedrawScreen(False, True, True, False, True)

    End Sub

    Private Sub cmbSmoothingRTO_SelectedIndexChanged(ByVal sender As System.Object, _
                                                     ByVal e As System.EventArgs) Handles cmbSmoothingRTO.SelectedIndexChanged

        If bIgnoreEvent Then Exit Sub

        ' As with the layer settings, drawing and real-time smoothing share one combo and one Tag
        ' on Cancel.
        goPublic.Settings.DrawingSmoothing = cmbSmoothingRTO.SelectedIndex
        goPublic.Settings.RealTimeSmoothing = cmbSmoothingRTO.SelectedIndex

        goPublic.RedrawScreen(False, True, True, False, True)

    End Sub

    Private Sub cmbSmoothingP_SelectedIndexChanged(ByVal sender As System.Object, _
                                                   ByVal e As System.EventArgs) Handles cmbSmoothingP.SelectedIndexChanged

        If bIgnoreEvent Then Exit Sub

        ' Restored from cmbSmoothingP.Tag on Cancel.
        goPublic.Settings.PluginsSmoothing = cmbSmoothingP.SelectedIndex

        goPublic.RedrawScreen(False, False, False, True, True)

    End Sub

#End Region

#Region " Paths "

    Private Sub chkUseProxyServer_CheckedChanged(ByVal sender As System.Object, _
                                                 ByVal e As System.EventArgs) Handles chkUseProxyServer.CheckedChanged

        ' Because of this guard, the enabled state of the proxy boxes is not changed here while
        ' the form is loading.
        If bIgnoreEvent Then Exit Sub

        ' Only enables or disables the boxes; the proxy values themselves are written by
        ' btnOK_Click.
        txtProxyAddress.Enabled = chkUseProxyServer.Checked
        txtProxyPort.Enabled = chkUseProxyServer.Checked
        txtProxyUsername.Enabled = chkUseProxyServer.Checked
        txtProxyPassword.Enabled = chkUseProxyServer.Checked
        txtProxyDomain.Enabled = chkUseProxyServer.Checked

    End Sub

    Private Sub btnClearTempDownloadFolder_Click(ByVal sender As Object, _
                                                 ByVal e As System.EventArgs) Handles btnClearTempDownloadFolder.Click

        Dim dr As DialogResult

        dr = MessageBox.Show(goPublic.GetLanguageValue(1627, "", "", "", "", "", "", ""), _
                             goPublic.Script.Title + goPublic.GetLanguageValue(1628, "", "", "", "", "", "", ""), _
                             MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

        ' Any answer but Yes, including closing the box, leaves the folder untouched.
        If dr <> System.Windows.Forms.DialogResult.Yes Then Exit Sub

        goPublic.SetMouseCursor(Cursors.WaitCursor)

        goPublic.SetInfoText(goPublic.GetLanguageValue(1629, "", "", "", "", "", "", ""), False)

        'remove the directories filled in tmp folder

        Dim sDirs As String() = Nothing

        ' If the folder can't be listed, sDirs stays Nothing and the directory pass is skipped.
        ' This read error is logged with True as the last argument, while per-item failures below
        ' pass False.
        Try
            sDirs = Directory.GetDirectories(goPublic.Settings.TempDownloadFolder)
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.ScriptName, goPublic.Script.FunctionName, _
                            "All", "Error", "Directories can't be read", ex.Message, goPublic.Settings.TempDownloadFolder, True)
        End Try

        If sDirs IsNot Nothing Then

            For Each sDir In sDirs

                Try
                    ' A recursive delete removes each subfolder with its contents; a failure on
                    ' one is logged and the loop goes on with the rest.
                    Directory.Delete(sDir, True)
                Catch ex As Exception
                    goPublic.LogError(goPublic.Script.ScriptName, goPublic.Script.FunctionName, _
                                    "All", "Error", "Directory can't be deleted", ex.Message, sDir, False)
                End Try

            Next

        End If

        'remove the files filled in tmp folder

        Dim sFiles As String() = Nothing

        Try
            ' Runs after the directory pass, so it mostly finds files left in the top folder;
            ' AllDirectories still reaches files in any subfolder that failed to delete.
            sFiles = Directory.GetFiles(goPublic.Settings.TempDownloadFolder, "*.*", SearchOption.AllDirectories)
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.ScriptName, goPublic.Script.FunctionName, _
                            "All", "Error", "Files can't be read", ex.Message, goPublic.Settings.TempDownloadFolder, True)
        End Try

        If sFiles IsNot Nothing Then

            For Each sFile In sFiles

                Try
                    File.Delete(sFile)
                Catch ex As Exception
                    goPublic.LogError(goPublic.Script.ScriptName, goPublic.Script.FunctionName, _
                                    "All", "Error", "File can't be deleted", ex.Message, sFile, False)
                End Try

            Next

        End If

        ' Clears the status text set before the deletion, then restores the cursor.
        goPublic.SetInfoText("", True)

        goPublic.SetMouseCursor(Cursors.Default)

    End Sub

    Private Sub btnBrowseTempDownloadFolder_Click(ByVal sender As System.Object, _
                                                  ByVal e As System.EventArgs) Handles btnBrowseTempDownloadFolder.Click

        Dim fbdDownloadFolder As New FolderBrowserDialog

        fbdDownloadFolder.Description = goPublic.GetLanguageValue(1626, "", "", "", "", "", "", "")
        fbdDownloadFolder.RootFolder = Environment.SpecialFolder.Desktop
        ' Opens at the folder currently shown. The choice only updates the label, and
        ' Settings.TempDownloadFolder takes it when OK is pressed; cancelling the browser keeps
        ' the label as it was.
        fbdDownloadFolder.SelectedPath = lbTempDownloadFolder.Text
        fbdDownloadFolder.ShowNewFolderButton = False

        If fbdDownloadFolder.ShowDialog(goPublic.GetMainForm) = DialogResult.OK Then

            lbTempDownloadFolder.Text = fbdDownloadFolder.SelectedPath

        End If

        fbdDownloadFolder.Dispose()

    End Sub

#End Region

#Region " Form OK & Cancel "

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Dim sRes As String

        ' Reset first so the flag reflects only the differences found during this click.
        bApplyQUO2Settings = False

        'general

        goPublic.Settings.CountryCode = CType(cmbApplicationProfile.SelectedItem, cListItem).ItemData.ToString

        ' The new value is compared with the stored one before it is assigned; that order is what
        ' lets a language change set bApplyQUO2Settings.
        sRes = CType(cmbApplicationLanguage.SelectedItem, cListItem).ItemData.ToString
        If sRes <> goPublic.Settings.Language Then bApplyQUO2Settings = True
        goPublic.Settings.Language = sRes

        ' The spinner holds transparency in percent, and the stored value is its complement as a
        ' fraction, e.g. 30 gives (100 - 30) / 100 = 0.7.
        goPublic.Settings.FormTransparencyValue = System.Convert.ToDouble((100 - numWindowTransparency.Value) _
                                       / 100)

        goPublic.Settings.MonitorWidthInMillimeters = CInt(numMonitorWidth.Value)

        goPublic.Settings.GradeConsideredAsLevel = CDbl(numGradeConsideredAsLevel.Value)

        goPublic.Settings.SimplifyTolerance = CInt(numSimplifyTolerance.Value)

        goPublic.Settings.ShowTooltipOnMap = chkShowTooltipOnMap.Checked

        ' Sorts loaded maps by name, descending, and repopulates the explorer only when the option
        ' goes from off to on; leaving it on or turning it off does not resort. The old value has
        ' to be read before the assignment below overwrites it.
        If _
            Not goPublic.Settings.AutoSortLoadedMaps _
            And chkAutoSortLoadedMaps.Checked _
        Then

            goPublic.LoadedMaps.Sort(New cComparer("Name", SortOrder.Descending))
            frmMain.fExplorer.PopulateLoadedMaps("", False)

        End If
        goPublic.Settings.AutoSortLoadedMaps = chkAutoSortLoadedMaps.Checked

        goPublic.Settings.AutoSetZoomLevelOnMapLoad = chkAutoSetZoomLevelOnMapLoad.Checked
        goPublic.Settings.LockMoveToPointsOnly = chkLockMoveToPointsOnly.Checked
        goPublic.Settings.OpenLastProjectAtStartup = chkOpenLastProjectAtStartup.Checked
        goPublic.Settings.CheckForQuoDvdOnStart = chkCheckForQuoDVD.Checked

        goPublic.Settings.ShowNoteInTooltipOnMap = chkShowNoteInTooltipOnMap.Checked
        goPublic.Settings.AutoRenamePointsAfterEdit = chkAutoRenamePointsAfterEdit.Checked
        goPublic.Settings.ShowNewWaypointWindow = chkShowNewWaypointWindow.Checked

        goPublic.Settings.CreateProjectBakFileAfterOpen = chkCreateProjectBakFile.Checked
        goPublic.Settings.DeleteProjectsBakFilesOnExit = chkDeleteProjectsBakFiles.Checked

        goPublic.Settings.DrawGradeConsideredAsLevelOnProfile = chkDrawGradeConsideredAsLevelOnProfile.Checked

        ' DisplayChanged with dtDistance is raised only when the value actually flips, so an
        ' unchanged setting causes no extra refresh.
        If goPublic.Settings.DisplayNegativeBearing <> chkDisplayNegativeBearing.Checked Then
            goPublic.Settings.DisplayNegativeBearing = chkDisplayNegativeBearing.Checked
            goPublic.DisplayChanged(EdDisplayType.dtDistance, False)
        End If

        goPublic.Settings.ProjectTreeCheckboxes = chkProjectTreeCheckboxes.Checked
        ' The project tree is switched at once: two-state checkboxes when enabled, none otherwise.
        If goPublic.Settings.ProjectTreeCheckboxes Then
            frmMain.fExplorer.treeProject.CheckStates = CheckStates.TwoStateCheck
        Else
            frmMain.fExplorer.treeProject.CheckStates = CheckStates.None
        End If

        ' Written again even if the preview handlers already set them, so OK stores the final
        ' combo state whether or not a change event fired.
        goPublic.Settings.MapInterpolation = cmbMapsInterpolation.SelectedIndex
        goPublic.Settings.MapBuffer = trkMapBuffer.Value

        goPublic.Settings.Layers1Smoothing = cmbSmoothingMO.SelectedIndex
        goPublic.Settings.Layers2Smoothing = cmbSmoothingMO.SelectedIndex
        goPublic.Settings.DrawingSmoothing = cmbSmoothingRTO.SelectedIndex
        goPublic.Settings.RealTimeSmoothing = cmbSmoothingRTO.SelectedIndex
        goPublic.Settings.PluginsSmoothing = cmbSmoothingP.SelectedIndex

        ' Each of these compares before assigning; any difference sets bApplyQUO2Settings, and
        ' nothing later in this click clears it.
        If chkUseQuo1xMaps.Checked <> goPublic.Settings.UseQuo1xMaps Then bApplyQUO2Settings = True
        goPublic.Settings.UseQuo1xMaps = chkUseQuo1xMaps.Checked

        sRes = lbQuo1xMapsFolder.Text
        If sRes <> goPublic.Settings.Quo1xMapsFolder Then bApplyQUO2Settings = True
        goPublic.Settings.Quo1xMapsFolder = sRes

        sRes = lbMapsFolder.Text
        If sRes <> goPublic.Settings.MapsFolder Then bApplyQUO2Settings = True
        goPublic.Settings.MapsFolder = sRes

        sRes = lbDataFolder.Text
        If sRes <> goPublic.Settings.DataFolder Then bApplyQUO2Settings = True
        goPublic.Settings.DataFolder = sRes

        sRes = lbPluginsFolder.Text
        If sRes <> goPublic.Settings.PluginsFolder Then bApplyQUO2Settings = True
        goPublic.Settings.PluginsFolder = sRes

        goPublic.Settings.ProxyEnabled = chkUseProxyServer.Checked
        goPublic.Settings.ProxyAddress = txtProxyAddress.Text
        ' Val reads the leading number of the text and yields 0 for empty or non-numeric input,
        ' e.g. "8080x" gives 8080; CInt then rounds the Double.
        goPublic.Settings.ProxyPort = CInt(Val(txtProxyPort.Text))
        goPublic.Settings.ProxyUsername = txtProxyUsername.Text
        goPublic.Settings.ProxyPassword = txtProxyPassword.Text
        goPublic.Settings.ProxyDomain = txtProxyDomain.Text

        goPublic.Settings.TempDownloadFolder = lbTempDownloadFolder.Text

        goPublic.Settings.GoogleEarthStartAtStartup = chkGoogleEarthStartAtStartup.Checked

        goPublic.Settings.StartupPlugins = GetStartupPlugins()

        ' Saved before the redraw and the status bar update, and the dialog closes only after all
        ' three.
        goPublic.Settings.Save()

        goPublic.RedrawScreen(True, True, True, True, True)
        goPublic.RedrawProfile(True)
        frmMain.SetStatusBarShortcuts()

        Me.Close()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        ' Restores the settings that may have changed while the dialog was open; all other values
        ' are written only by btnOK_Click and need no undo.
        bApplyQUO2Settings = False

        ' Each control's Tag must hold the value the setting had when the dialog opened; CDbl,
        ' CBool and CInt turn it back into the setting's type.
        goPublic.Settings.GradeConsideredAsLevel = CDbl(numGradeConsideredAsLevel.Tag)
        goPublic.Settings.DrawGradeConsideredAsLevelOnProfile = CBool(chkDrawGradeConsideredAsLevelOnProfile.Tag)
        goPublic.Settings.MapInterpolation = CInt(cmbMapsInterpolation.Tag)
        goPublic.Settings.Layers1Smoothing = CInt(cmbSmoothingMO.Tag)
        goPublic.Settings.Layers2Smoothing = CInt(cmbSmoothingMO.Tag)
        goPublic.Settings.DrawingSmoothing = CInt(cmbSmoothingRTO.Tag)
        goPublic.Settings.RealTimeSmoothing = CInt(cmbSmoothingRTO.Tag)
        goPublic.Settings.PluginsSmoothing = CInt(cmbSmoothingP.Tag)

        ' Redraws with every flag set so the screen and profile drop any previewed appearance
        ' before the dialog closes.
        goPublic.RedrawScreen(True, True, True, True, True)
        goPublic.RedrawProfile(True)

        Me.Close()

    End Sub

#End Region

    ''' <summary>What a changed display setting concerns, as cPoint.DisplayChanged reads it (2: distances).</summary>
    Private Enum EdDisplayType
        dtDistance = 2
    End Enum

End Class
