Imports Microsoft.VisualBasic.ApplicationServices
Imports Quo
Imports System.IO
Imports System.Web
Imports System.Web.HttpUtility
Imports System.Drawing.Printing
Imports GpsShapeNET
Imports System.Windows
Imports GeoMag70

Partial Public Class frmMain
    Inherits Form

#Region "Helper Methods"
    ''' <summary>
    ''' Sets the toolbar and status bar captions and tooltips from the language table by string
    ''' number. Several buttons use one number for both caption and tooltip, so editing that entry
    ''' changes both.
    ''' </summary>
    Private Sub Translate()
        btnPrintSub.Text = G0.GetLanguageValue(35, "", "", "", "", "", "", "")
        btnAdvancedPrintSub.Text = G0.GetLanguageValue(36, "", "", "", "", "", "", "")
        btnPageSetup.Text = G0.GetLanguageValue(37, "", "", "", "", "", "", "")
        btnPrintPreview.Text = G0.GetLanguageValue(38, "", "", "", "", "", "", "")
        btnPrintAllPages.Text = G0.GetLanguageValue(39, "", "", "", "", "", "", "")
        btnSmallPrintArea.Text = G0.GetLanguageValue(962, "", "", "", "", "", "", "")
        lblPrintAsMap.Text = G0.GetLanguageValue(40, "", "", "", "", "", "", "")
        btnPrintAsMap.Text = G0.GetLanguageValue(41, "", "", "", "", "", "", "")
        btnPrintFromAToB.Text = G0.GetLanguageValue(42, "", "", "", "", "", "", "")
        btnNew.Text = G0.GetLanguageValue(43, "", "", "", "", "", "", "")
        btnNew.Tooltip = G0.GetLanguageValue(7, "", "", "", "", "", "", "")
        btnOpen.Text = G0.GetLanguageValue(44, "", "", "", "", "", "", "")
        btnOpen.Tooltip = G0.GetLanguageValue(8, "", "", "", "", "", "", "")
        btnSave.Text = G0.GetLanguageValue(45, "", "", "", "", "", "", "")
        btnSave.Tooltip = G0.GetLanguageValue(9, "", "", "", "", "", "", "")
        btnSaveAs.Text = G0.GetLanguageValue(46, "", "", "", "", "", "", "")
        btnSaveAs.Tooltip = G0.GetLanguageValue(10, "", "", "", "", "", "", "")
        btnImport.Text = G0.GetLanguageValue(47, "", "", "", "", "", "", "")
        btnImport.Tooltip = G0.GetLanguageValue(12, "", "", "", "", "", "", "")
        btnExport.Text = G0.GetLanguageValue(48, "", "", "", "", "", "", "")
        btnExport.Tooltip = G0.GetLanguageValue(13, "", "", "", "", "", "", "")
        btnPrint.Text = G0.GetLanguageValue(49, "", "", "", "", "", "", "")
        btnPrint.Tooltip = G0.GetLanguageValue(14, "", "", "", "", "", "", "")
        btnAdvancedPrint.Text = G0.GetLanguageValue(1741, "", "", "", "", "", "", "")
        btnAdvancedPrint.Tooltip = G0.GetLanguageValue(1741, "", "", "", "", "", "", "")
        btnUndo.Text = G0.GetLanguageValue(51, "", "", "", "", "", "", "")
        btnUndo.Tooltip = G0.GetLanguageValue(51, "", "", "", "", "", "", "")
        btnRedo.Text = G0.GetLanguageValue(52, "", "", "", "", "", "", "")
        btnRedo.Tooltip = G0.GetLanguageValue(52, "", "", "", "", "", "", "")
        btnExplorer.Text = G0.GetLanguageValue(57, "", "", "", "", "", "", "")
        btnExplorer.Tooltip = G0.GetLanguageValue(57, "", "", "", "", "", "", "")
        btnSearch.Text = G0.GetLanguageValue(921, "", "", "", "", "", "", "")
        btnSearch.Tooltip = G0.GetLanguageValue(921, "", "", "", "", "", "", "")
        btnGoogleEarth.Text = G0.GetLanguageValue(1717, "", "", "", "", "", "", "")
        btnGoogleEarth.Tooltip = G0.GetLanguageValue(1716, "", "", "", "", "", "", "")
        btnWpts.Text = G0.GetLanguageValue(369, "", "", "", "", "", "", "")
        btnWpts.Tooltip = G0.GetLanguageValue(930, "", "", "", "", "", "", "")
        btnRoute.Text = G0.GetLanguageValue(168, "", "", "", "", "", "", "")
        btnRoute.Tooltip = G0.GetLanguageValue(931, "", "", "", "", "", "", "")
        btnTrack.Text = G0.GetLanguageValue(370, "", "", "", "", "", "", "")
        btnTrack.Tooltip = G0.GetLanguageValue(932, "", "", "", "", "", "", "")
        btnArea.Text = G0.GetLanguageValue(371, "", "", "", "", "", "", "")
        btnArea.Tooltip = G0.GetLanguageValue(933, "", "", "", "", "", "", "")
        btnMoveLeft.Text = G0.GetLanguageValue(923, "", "", "", "", "", "", "")
        btnMoveLeft.Tooltip = G0.GetLanguageValue(64, "", "", "", "", "", "", "")
        btnMoveRight.Text = G0.GetLanguageValue(924, "", "", "", "", "", "", "")
        btnMoveRight.Tooltip = G0.GetLanguageValue(65, "", "", "", "", "", "", "")
        btnMoveUp.Text = G0.GetLanguageValue(925, "", "", "", "", "", "", "")
        btnMoveUp.Tooltip = G0.GetLanguageValue(66, "", "", "", "", "", "", "")
        btnMoveDown.Text = G0.GetLanguageValue(926, "", "", "", "", "", "", "")
        btnMoveDown.Tooltip = G0.GetLanguageValue(67, "", "", "", "", "", "", "")
        btnZoomIn.Text = G0.GetLanguageValue(927, "", "", "", "", "", "", "")
        btnZoomIn.Tooltip = G0.GetLanguageValue(68, "", "", "", "", "", "", "")
        btnZoomOut.Text = G0.GetLanguageValue(928, "", "", "", "", "", "", "")
        btnZoomOut.Tooltip = G0.GetLanguageValue(69, "", "", "", "", "", "", "")
        btnCustomZoom.Text = G0.GetLanguageValue(929, "", "", "", "", "", "", "")
        btnCustomZoom.Tooltip = G0.GetLanguageValue(70, "", "", "", "", "", "", "")
        btnEShop.Text = G0.GetLanguageValue(1026, "", "", "", "", "", "", "")
        btnEShop.Tooltip = G0.GetLanguageValue(1026, "", "", "", "", "", "", "")
        btnTileShop.Text = G0.GetLanguageValue(1027, "", "", "", "", "", "", "")
        btnTileShop.Tooltip = G0.GetLanguageValue(1027, "", "", "", "", "", "", "")
        ' Only these two calls fill an extra argument: the product name is passed as the first one
        ' for string 1391.
        btnMyQuo.Text = G0.GetLanguageValue(1391, G0.Script.GetMyProductName, "", "", "", "", "", "")
        btnMyQuo.Tooltip = G0.GetLanguageValue(1391, G0.Script.GetMyProductName, "", "", "", "", "", "")
        sbarInfo.Text = G0.GetLanguageValue(60, "", "", "", "", "", "", "")
        sbarX.Text = G0.GetLanguageValue(61, "", "", "", "", "", "", "")
        sbarY.Text = G0.GetLanguageValue(62, "", "", "", "", "", "", "")
        sbarZ.Text = G0.GetLanguageValue(207, "", "", "", "", "", "", "")
        ' The status bar panels below get their hints through the shared ToolTip1 component.
        ToolTip1.SetToolTip(sbarZ, G0.GetLanguageValue(207, "", "", "", "", "", "", ""))
        sbarMapScale.Text = G0.GetLanguageValue(724, "", "", "", "", "", "", "")
        ' The scale caption, label, numeric box and panel all use string 724, so the whole scale
        ' group shows one hint.
        ToolTip1.SetToolTip(sbarMapScale, G0.GetLanguageValue(724, "", "", "", "", "", "", ""))
        ToolTip1.SetToolTip(lbMapScale, G0.GetLanguageValue(724, "", "", "", "", "", "", ""))
        ToolTip1.SetToolTip(numMapScale, G0.GetLanguageValue(724, "", "", "", "", "", "", ""))
        ToolTip1.SetToolTip(pnlMapScale, G0.GetLanguageValue(724, "", "", "", "", "", "", ""))
        ToolTip1.SetToolTip(sbarARP, G0.GetLanguageValue(1557, "", "", "", "", "", "", ""))
        ToolTip1.SetToolTip(sbarCL, G0.GetLanguageValue(126, "", "", "", "", "", "", ""))
        ToolTip1.SetToolTip(sbarMAG, G0.GetLanguageValue(131, "", "", "", "", "", "", ""))
        ToolTip1.SetToolTip(sbarPP, G0.GetLanguageValue(135, "", "", "", "", "", "", ""))
        ToolTip1.SetToolTip(sbarSMC, G0.GetLanguageValue(245, "", "", "", "", "", "", ""))
        ToolTip1.SetToolTip(sbarMR, G0.GetLanguageValue(715, "", "", "", "", "", "", ""))
        ToolTip1.SetToolTip(sbarRF, G0.GetLanguageValue(1532, "", "", "", "", "", "", ""))
        ToolTip1.SetToolTip(sbarOSG, G0.GetLanguageValue(1537, "", "", "", "", "", "", ""))
    End Sub

    Private Function ReadAutoActFile(Optional ByRef Email As String = "", Optional ByRef Password As String = "", Optional ByRef Code As String = "") As Boolean
        Dim strFilename As String = QuoPath.AutoActPath
        ' A missing file returns False without logging anything.
        If Not File.Exists(strFilename) Then Return False
        Try
            Dim r As New StreamReader(strFilename)
            ' With fewer than three lines, ReadLine returns Nothing and Trim then throws. The
            ' Catch turns this into a logged False.
            Email = r.ReadLine.Trim.Replace(vbLf, "")
            Password = r.ReadLine.Trim.Replace(vbLf, "")
            Code = r.ReadLine.Trim.Replace(vbLf, "")
            r.Close()
            r.Dispose()
            ' These checks see the raw lines, before the placeholders below are substituted.
            If Email = "" Then
                Return False
            End If
            If Password = "" Then
                Return False
            End If
            ' In the email, %1 becomes the computer name, %2 the user name, and %3 is removed. For
            ' example, "%1@x" on computer PC7 gives "PC7@x". The password drops %4 and the code
            ' drops %5.
            Email = Email.Replace("%1", G0.GetComputerName)
            Email = Email.Replace("%2", G0.GetUserName)
            Email = Email.Replace("%3", "")
            Password = Password.Replace("%4", "")
            Code = Code.Replace("%5", "")
            Return True
        Catch ex As Exception
            ' Only the exception message is logged, and the caller just sees False.
            G0.LogError(G0.Script.GetMyClassName, G0.Script.GetMyMethodName, "", "", "", ex.Message, "", False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deletes the auto-activation file if it is present. Failures are logged and swallowed, so
    ''' callers cannot tell whether the file is gone.
    ''' </summary>
    Private Sub DeleteAutoActFile()
        Try
            Dim strFilename As String = QuoPath.AutoActPath
            If File.Exists(strFilename) Then File.Delete(strFilename)
        Catch ex As Exception
            G0.LogError(G0.Script.GetMyClassName, G0.Script.GetMyMethodName, "", "", "", ex.Message, "", False)
        End Try
    End Sub

#End Region

End Class
