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
    ''' Cleared at the start of OK and Cancel. Set to True on OK when the language, the Quo 1.x map
    ''' use or any of the four folders differs from the stored setting.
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

    ''' <summary>
    ''' The combo handlers write to Settings and redraw at once, so the map previews the choice
    ''' before OK. btnCancel_Click reverts these from the control Tags.
    ''' </summary>
    Private Sub cmbMapsInterpolation_SelectedIndexChanged(ByVal sender As System.Object, _
                                                          ByVal e As System.EventArgs) Handles cmbMapsInterpolation.SelectedIndexChanged

        If bIgnoreEvent Then Exit Sub

        QuoApp.Settings.MapInterpolation = cmbMapsInterpolation.SelectedIndex

        QuoApp.RedrawScreen(True, False, False, False, True)

    End Sub

    Private Sub cmbSmoothingMO_SelectedIndexChanged(ByVal sender As System.Object, _
                                                    ByVal e As System.EventArgs) Handles cmbSmoothingMO.SelectedIndexChanged

        If bIgnoreEvent Then Exit Sub

        ' One combo drives both layer settings. Keep this pairing the same in btnOK_Click and
        ' btnCancel_Click.
        QuoApp.Settings.Layers1Smoothing = cmbSmoothingMO.SelectedIndex
        QuoApp.Settings.Layers2Smoothing = cmbSmoothingMO.SelectedIndex

        QuoApp.RedrawScreen(False, True, True, False, True)

    End Sub

    Private Sub cmbSmoothingRTO_SelectedIndexChanged(ByVal sender As System.Object, _
                                                     ByVal e As System.EventArgs) Handles cmbSmoothingRTO.SelectedIndexChanged

        If bIgnoreEvent Then Exit Sub

        QuoApp.Settings.DrawingSmoothing = cmbSmoothingRTO.SelectedIndex
        QuoApp.Settings.RealTimeSmoothing = cmbSmoothingRTO.SelectedIndex

        QuoApp.RedrawScreen(False, True, True, False, True)

    End Sub

    Private Sub cmbSmoothingP_SelectedIndexChanged(ByVal sender As System.Object, _
                                                   ByVal e As System.EventArgs) Handles cmbSmoothingP.SelectedIndexChanged

        If bIgnoreEvent Then Exit Sub

        QuoApp.Settings.PluginsSmoothing = cmbSmoothingP.SelectedIndex

        QuoApp.RedrawScreen(False, False, False, True, True)

    End Sub

#End Region

#Region " Paths "

    ''' <summary>
    ''' This only enables or disables the fields. Their contents are saved on OK even when the proxy
    ''' is off.
    ''' </summary>
    Private Sub chkUseProxyServer_CheckedChanged(ByVal sender As System.Object, _
                                                 ByVal e As System.EventArgs) Handles chkUseProxyServer.CheckedChanged

        If bIgnoreEvent Then Exit Sub

        txtProxyAddress.Enabled = chkUseProxyServer.Checked
        txtProxyPort.Enabled = chkUseProxyServer.Checked
        txtProxyUsername.Enabled = chkUseProxyServer.Checked
        txtProxyPassword.Enabled = chkUseProxyServer.Checked
        txtProxyDomain.Enabled = chkUseProxyServer.Checked

    End Sub

    Private Sub btnClearTempDownloadFolder_Click(ByVal sender As Object, _
                                                 ByVal e As System.EventArgs) Handles btnClearTempDownloadFolder.Click

        Dim dr As DialogResult

        dr = MessageBox.Show(QuoApp.GetLanguageValue(1627, "", "", "", "", "", "", ""), _
                             QuoApp.Script.Title + QuoApp.GetLanguageValue(1628, "", "", "", "", "", "", ""), _
                             MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

        ' Anything other than Yes leaves the folder untouched.
        If dr <> System.Windows.Forms.DialogResult.Yes Then Exit Sub

        QuoApp.SetMouseCursor(Cursors.WaitCursor)

        QuoApp.SetInfoText(QuoApp.GetLanguageValue(1629, "", "", "", "", "", "", ""), False)

        'remove the directories filled in tmp folder

        Dim sDirs As String() = Nothing

        ' If the folder can't be listed, sDirs stays Nothing and the folder step is skipped. The
        ' file step still runs.
        Try
            sDirs = Directory.GetDirectories(QuoApp.Settings.TempDownloadFolder)
        Catch ex As Exception
            QuoApp.LogError(QuoApp.Script.ScriptName, QuoApp.Script.FunctionName, _
                            "All", "Error", "Directories can't be read", ex.Message, QuoApp.Settings.TempDownloadFolder, True)
        End Try

        If sDirs IsNot Nothing Then

            ' Each delete has its own Try, so one locked folder is logged and skipped while the
            ' rest are still removed.
            For Each sDir In sDirs

                Try
                    Directory.Delete(sDir, True)
                Catch ex As Exception
                    QuoApp.LogError(QuoApp.Script.ScriptName, QuoApp.Script.FunctionName, _
                                    "All", "Error", "Directory can't be deleted", ex.Message, sDir, False)
                End Try

            Next

        End If

        'remove the files filled in tmp folder

        Dim sFiles As String() = Nothing

        Try
            ' The subfolders are already removed, so this mostly finds top-level files.
            ' AllDirectories also catches files left in subfolders that failed to delete.
            sFiles = Directory.GetFiles(QuoApp.Settings.TempDownloadFolder, "*.*", SearchOption.AllDirectories)
        Catch ex As Exception
            QuoApp.LogError(QuoApp.Script.ScriptName, QuoApp.Script.FunctionName, _
                            "All", "Error", "Files can't be read", ex.Message, QuoApp.Settings.TempDownloadFolder, True)
        End Try

        If sFiles IsNot Nothing Then

            For Each sFile In sFiles

                Try
                    File.Delete(sFile)
                Catch ex As Exception
                    QuoApp.LogError(QuoApp.Script.ScriptName, QuoApp.Script.FunctionName, _
                                    "All", "Error", "File can't be deleted", ex.Message, sFile, False)
                End Try

            Next

        End If

        ' All errors above are caught and logged, so the info text and cursor are always reset.
        QuoApp.SetInfoText("", True)

        QuoApp.SetMouseCursor(Cursors.Default)

    End Sub

    Private Sub btnBrowseTempDownloadFolder_Click(ByVal sender As System.Object, _
                                                  ByVal e As System.EventArgs) Handles btnBrowseTempDownloadFolder.Click

        Dim fbdDownloadFolder As New FolderBrowserDialog

        fbdDownloadFolder.Description = QuoApp.GetLanguageValue(1626, "", "", "", "", "", "", "")
        fbdDownloadFolder.RootFolder = Environment.SpecialFolder.Desktop
        fbdDownloadFolder.SelectedPath = lbTempDownloadFolder.Text
        ' Only an existing folder can be chosen.
        fbdDownloadFolder.ShowNewFolderButton = False

        ' Only the label changes here. The setting is written on OK of this dialog.
        If fbdDownloadFolder.ShowDialog(QuoApp.GetMainForm) = DialogResult.OK Then

            lbTempDownloadFolder.Text = fbdDownloadFolder.SelectedPath

        End If

        fbdDownloadFolder.Dispose()

    End Sub

#End Region

#Region " Form OK & Cancel "

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Dim sRes As String

        bApplyQUO2Settings = False

        'general

        QuoApp.Settings.CountryCode = CType(cmbApplicationProfile.SelectedItem, cListItem).ItemData.ToString

        sRes = CType(cmbApplicationLanguage.SelectedItem, cListItem).ItemData.ToString
        If sRes <> QuoApp.Settings.Language Then bApplyQUO2Settings = True
        QuoApp.Settings.Language = sRes

        ' The control shows transparency in percent, and the setting takes the opposite fraction.
        ' For example, 30 gives (100 - 30) / 100 = 0.7.
        QuoApp.Settings.FormTransparencyValue = System.Convert.ToDouble((100 - numWindowTransparency.Value) _
                                       / 100)

        QuoApp.Settings.MonitorWidthInMillimeters = CInt(numMonitorWidth.Value)

        QuoApp.Settings.GradeConsideredAsLevel = CDbl(numGradeConsideredAsLevel.Value)

        QuoApp.Settings.SimplifyTolerance = CInt(numSimplifyTolerance.Value)

        QuoApp.Settings.ShowTooltipOnMap = chkShowTooltipOnMap.Checked

        ' The list is sorted only when auto-sort is switched on now. If it was already on, the
        ' list is left as it is.
        If _
            Not QuoApp.Settings.AutoSortLoadedMaps _
            And chkAutoSortLoadedMaps.Checked _
        Then

            QuoApp.LoadedMaps.Sort(New cComparer("Name", SortOrder.Descending))
            frmMain.fExplorer.PopulateLoadedMaps("", False)

        End If
        QuoApp.Settings.AutoSortLoadedMaps = chkAutoSortLoadedMaps.Checked

        QuoApp.Settings.AutoSetZoomLevelOnMapLoad = chkAutoSetZoomLevelOnMapLoad.Checked
        QuoApp.Settings.LockMoveToPointsOnly = chkLockMoveToPointsOnly.Checked
        QuoApp.Settings.OpenLastProjectAtStartup = chkOpenLastProjectAtStartup.Checked
        QuoApp.Settings.CheckForQuoDvdOnStart = chkCheckForQuoDVD.Checked

        QuoApp.Settings.ShowNoteInTooltipOnMap = chkShowNoteInTooltipOnMap.Checked
        QuoApp.Settings.AutoRenamePointsAfterEdit = chkAutoRenamePointsAfterEdit.Checked
        QuoApp.Settings.ShowNewWaypointWindow = chkShowNewWaypointWindow.Checked

        QuoApp.Settings.CreateProjectBakFileAfterOpen = chkCreateProjectBakFile.Checked
        QuoApp.Settings.DeleteProjectsBakFilesOnExit = chkDeleteProjectsBakFiles.Checked

        QuoApp.Settings.DrawGradeConsideredAsLevelOnProfile = chkDrawGradeConsideredAsLevelOnProfile.Checked

        ' The distance display is refreshed only when the bearing option actually changes.
        If QuoApp.Settings.DisplayNegativeBearing <> chkDisplayNegativeBearing.Checked Then
            QuoApp.Settings.DisplayNegativeBearing = chkDisplayNegativeBearing.Checked
            QuoApp.DisplayChanged(EdDisplayType.dtDistance, False)
        End If

        QuoApp.Settings.ProjectTreeCheckboxes = chkProjectTreeCheckboxes.Checked
        ' The tree's check mode is applied at once rather than at the next redraw.
        If QuoApp.Settings.ProjectTreeCheckboxes Then
            frmMain.fExplorer.treeProject.CheckStates = CheckStates.TwoStateCheck
        Else
            frmMain.fExplorer.treeProject.CheckStates = CheckStates.None
        End If

        QuoApp.Settings.MapInterpolation = cmbMapsInterpolation.SelectedIndex
        QuoApp.Settings.MapBuffer = trkMapBuffer.Value

        QuoApp.Settings.Layers1Smoothing = cmbSmoothingMO.SelectedIndex
        QuoApp.Settings.Layers2Smoothing = cmbSmoothingMO.SelectedIndex
        QuoApp.Settings.DrawingSmoothing = cmbSmoothingRTO.SelectedIndex
        QuoApp.Settings.RealTimeSmoothing = cmbSmoothingRTO.SelectedIndex
        QuoApp.Settings.PluginsSmoothing = cmbSmoothingP.SelectedIndex

        ' Each value is compared with the stored setting before it is assigned. Assigning first
        ' would hide the change from bApplyQUO2Settings.
        If chkUseQuo1xMaps.Checked <> QuoApp.Settings.UseQuo1xMaps Then bApplyQUO2Settings = True
        QuoApp.Settings.UseQuo1xMaps = chkUseQuo1xMaps.Checked

        sRes = lbQuo1xMapsFolder.Text
        If sRes <> QuoApp.Settings.Quo1xMapsFolder Then bApplyQUO2Settings = True
        QuoApp.Settings.Quo1xMapsFolder = sRes

        sRes = lbMapsFolder.Text
        If sRes <> QuoApp.Settings.MapsFolder Then bApplyQUO2Settings = True
        QuoApp.Settings.MapsFolder = sRes

        sRes = lbDataFolder.Text
        If sRes <> QuoApp.Settings.DataFolder Then bApplyQUO2Settings = True
        QuoApp.Settings.DataFolder = sRes

        sRes = lbPluginsFolder.Text
        If sRes <> QuoApp.Settings.PluginsFolder Then bApplyQUO2Settings = True
        QuoApp.Settings.PluginsFolder = sRes

        QuoApp.Settings.ProxyEnabled = chkUseProxyServer.Checked
        QuoApp.Settings.ProxyAddress = txtProxyAddress.Text
        ' Val reads leading digits and gives 0 for text without them. For example, "8080x" gives
        ' 8080 and "" gives 0.
        QuoApp.Settings.ProxyPort = CInt(Val(txtProxyPort.Text))
        QuoApp.Settings.ProxyUsername = txtProxyUsername.Text
        QuoApp.Settings.ProxyPassword = txtProxyPassword.Text
        QuoApp.Settings.ProxyDomain = txtProxyDomain.Text

        QuoApp.Settings.TempDownloadFolder = lbTempDownloadFolder.Text

        QuoApp.Settings.GoogleEarthStartAtStartup = chkGoogleEarthStartAtStartup.Checked

        QuoApp.Settings.StartupPlugins = GetStartupPlugins()

        ' Saved after every setting is assigned and before the redraw that reads them.
        QuoApp.Settings.Save()

        QuoApp.RedrawScreen(True, True, True, True, True)
        QuoApp.RedrawProfile(True)
        frmMain.SetStatusBarShortcuts()

        Me.Close()

    End Sub

    ''' <summary>
    ''' Only the settings that the combo handlers write while the dialog is open are restored here,
    ''' from the Tag of each control, which must hold the value from before editing. Every other
    ''' control only reaches Settings in btnOK_Click, so Cancel has nothing else to undo.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        bApplyQUO2Settings = False

        QuoApp.Settings.GradeConsideredAsLevel = CDbl(numGradeConsideredAsLevel.Tag)
        QuoApp.Settings.DrawGradeConsideredAsLevelOnProfile = CBool(chkDrawGradeConsideredAsLevelOnProfile.Tag)
        QuoApp.Settings.MapInterpolation = CInt(cmbMapsInterpolation.Tag)
        QuoApp.Settings.Layers1Smoothing = CInt(cmbSmoothingMO.Tag)
        QuoApp.Settings.Layers2Smoothing = CInt(cmbSmoothingMO.Tag)
        QuoApp.Settings.DrawingSmoothing = CInt(cmbSmoothingRTO.Tag)
        QuoApp.Settings.RealTimeSmoothing = CInt(cmbSmoothingRTO.Tag)
        QuoApp.Settings.PluginsSmoothing = CInt(cmbSmoothingP.Tag)

        QuoApp.RedrawScreen(True, True, True, True, True)
        QuoApp.RedrawProfile(True)

        Me.Close()

    End Sub

#End Region

    ''' <summary>What a changed display setting concerns, as cPoint.DisplayChanged reads it (2: distances).</summary>
    Private Enum EdDisplayType
        dtDistance = 2
    End Enum

End Class
