' Sets the form's localized captions and tooltips and handles an auto-activation file of three
' lines. Translate looks up numbered strings through goPublic.GetLanguageValue and assigns them to
' toolbar buttons, print buttons, status bar panels and the shared ToolTip1 component.
' ReadAutoActFile reads an email, a password and a code from the path in QuoPath.AutoActPath and
' returns them through ByRef parameters after substituting placeholders. DeleteAutoActFile removes
' that same file. Both file methods log exceptions and never rethrow them.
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
    ''' Each control gets the string whose number is passed as the first argument. The seven
    ''' trailing arguments stay empty in every call except btnMyQuo's. Some controls reuse one
    ''' number for both Text and Tooltip, so both show the same string, for example 1741 for
    ''' btnAdvancedPrint.
    ''' </summary>
    Private Sub Translate()
        btnPrintSub.Text = goPublic.GetLanguageValue(35, "", "", "", "", "", "", "")
        btnAdvancedPrintSub.Text = goPublic.GetLanguageValue(36, "", "", "", "", "", "", "")
        btnPageSetup.Text = goPublic.GetLanguageValue(37, "", "", "", "", "", "", "")
        btnPrintPreview.Text = goPublic.GetLanguageValue(38, "", "", "", "", "", "", "")
        btnPrintAllPages.Text = goPublic.GetLanguageValue(39, "", "", "", "", "", "", "")
        btnSmallPrintArea.Text = goPublic.GetLanguageValue(962, "", "", "", "", "", "", "")
        lblPrintAsMap.Text = goPublic.GetLanguageValue(40, "", "", "", "", "", "", "")
        btnPrintAsMap.Text = goPublic.GetLanguageValue(41, "", "", "", "", "", "", "")
        btnPrintFromAToB.Text = goPublic.GetLanguageValue(42, "", "", "", "", "", "", "")
        btnNew.Text = goPublic.GetLanguageValue(43, "", "", "", "", "", "", "")
        btnNew.Tooltip = goPublic.GetLanguageValue(7, "", "", "", "", "", "", "")
        btnOpen.Text = goPublic.GetLanguageValue(44, "", "", "", "", "", "", "")
        btnOpen.Tooltip = goPublic.GetLanguageValue(8, "", "", "", "", "", "", "")
        btnSave.Text = goPublic.GetLanguageValue(45, "", "", "", "", "", "", "")
        btnSave.Tooltip = goPublic.GetLanguageValue(9, "", "", "", "", "", "", "")
        btnSaveAs.Text = goPublic.GetLanguageValue(46, "", "", "", "", "", "", "")
        btnSaveAs.Tooltip = goPublic.GetLanguageValue(10, "", "", "", "", "", "", "")
        btnImport.Text = goPublic.GetLanguageValue(47, "", "", "", "", "", "", "")
        btnImport.Tooltip = goPublic.GetLanguageValue(12, "", "", "", "", "", "", "")
        btnExport.Text = goPublic.GetLanguageValue(48, "", "", "", "", "", "", "")
        btnExport.Tooltip = goPublic.GetLanguageValue(13, "", "", "", "", "", "", "")
        btnPrint.Text = goPublic.GetLanguageValue(49, "", "", "", "", "", "", "")
        btnPrint.Tooltip = goPublic.GetLanguageValue(14, "", "", "", "", "", "", "")
        btnAdvancedPrint.Text = goPublic.GetLanguageValue(1741, "", "", "", "", "", "", "")
        btnAdvancedPrint.Tooltip = goPublic.GetLanguageValue(1741, "", "", "", "", "", "", "")
        btnUndo.Text = goPublic.GetLanguageValue(51, "", "", "", "", "", "", "")
        btnUndo.Tooltip = goPublic.GetLanguageValue(51, "", "", "", "", "", "", "")
        btnRedo.Text = goPublic.GetLanguageValue(52, "", "", "", "", "", "", "")
        btnRedo.Tooltip = goPublic.GetLanguageValue(52, "", "", "", "", "", "", "")
        btnExplorer.Text = goPublic.GetLanguageValue(57, "", "", "", "", "", "", "")
        btnExplorer.Tooltip = goPublic.GetLanguageValue(57, "", "", "", "", "", "", "")
        btnSearch.Text = goPublic.GetLanguageValue(921, "", "", "", "", "", "", "")
        btnSearch.Tooltip = goPublic.GetLanguageValue(921, "", "", "", "", "", "", "")
        btnGoogleEarth.Text = goPublic.GetLanguageValue(1717, "", "", "", "", "", "", "")
        btnGoogleEarth.Tooltip = goPublic.GetLanguageValue(1716, "", "", "", "", "", "", "")
        btnWpts.Text = goPublic.GetLanguageValue(369, "", "", "", "", "", "", "")
        btnWpts.Tooltip = goPublic.GetLanguageValue(930, "", "", "", "", "", "", "")
        btnRoute.Text = goPublic.GetLanguageValue(168, "", "", "", "", "", "", "")
        btnRoute.Tooltip = goPublic.GetLanguageValue(931, "", "", "", "", "", "", "")
        btnTrack.Text = goPublic.GetLanguageValue(370, "", "", "", "", "", "", "")
        btnTrack.Tooltip = goPublic.GetLanguageValue(932, "", "", "", "", "", "", "")
        btnArea.Text = goPublic.GetLanguageValue(371, "", "", "", "", "", "", "")
        btnArea.Tooltip = goPublic.GetLanguageValue(933, "", "", "", "", "", "", "")
        btnMoveLeft.Text = goPublic.GetLanguageValue(923, "", "", "", "", "", "", "")
        btnMoveLeft.Tooltip = goPublic.GetLanguageValue(64, "", "", "", "", "", "", "")
        btnMoveRight.Text = goPublic.GetLanguageValue(924, "", "", "", "", "", "", "")
        btnMoveRight.Tooltip = goPublic.GetLanguageValue(65, "", "", "", "", "", "", "")
        btnMoveUp.Text = goPublic.GetLanguageValue(925, "", "", "", "", "", "", "")
        btnMoveUp.Tooltip = goPublic.GetLanguageValue(66, "", "", "", "", "", "", "")
        btnMoveDown.Text = goPublic.GetLanguageValue(926, "", "", "", "", "", "", "")
        btnMoveDown.Tooltip = goPublic.GetLanguageValue(67, "", "", "", "", "", "", "")
        btnZoomIn.Text = goPublic.GetLanguageValue(927, "", "", "", "", "", "", "")
        btnZoomIn.Tooltip = goPublic.GetLanguageValue(68, "", "", "", "", "", "", "")
        btnZoomOut.Text = goPublic.GetLanguageValue(928, "", "", "", "", "", "", "")
        btnZoomOut.Tooltip = goPublic.GetLanguageValue(69, "", "", "", "", "", "", "")
        btnCustomZoom.Text = goPublic.GetLanguageValue(929, "", "", "", "", "", "", "")
        btnCustomZoom.Tooltip = goPublic.GetLanguageValue(70, "", "", "", "", "", "", "")
        btnEShop.Text = goPublic.GetLanguageValue(1026, "", "", "", "", "", "", "")
        btnEShop.Tooltip = goPublic.GetLanguageValue(1026, "", "", "", "", "", "", "")
        btnTileShop.Text = goPublic.GetLanguageValue(1027, "", "", "", "", "", "", "")
        btnTileShop.Tooltip = goPublic.GetLanguageValue(1027, "", "", "", "", "", "", "")
        ' Unlike the other calls, this one passes goPublic.Script.GetMyProductName as the first
        ' extra argument. The same call is made for both Text and Tooltip.
        btnMyQuo.Text = goPublic.GetLanguageValue(1391, goPublic.Script.GetMyProductName, "", "", "", "", "", "")
        btnMyQuo.Tooltip = goPublic.GetLanguageValue(1391, goPublic.Script.GetMyProductName, "", "", "", "", "", "")
        sbarInfo.Text = goPublic.GetLanguageValue(60, "", "", "", "", "", "", "")
        sbarX.Text = goPublic.GetLanguageValue(61, "", "", "", "", "", "", "")
        sbarY.Text = goPublic.GetLanguageValue(62, "", "", "", "", "", "", "")
        sbarZ.Text = goPublic.GetLanguageValue(207, "", "", "", "", "", "", "")
        ' These controls take their tooltip from the shared ToolTip1 component rather than from a
        ' Tooltip property of their own.
        ToolTip1.SetToolTip(sbarZ, goPublic.GetLanguageValue(207, "", "", "", "", "", "", ""))
        sbarMapScale.Text = goPublic.GetLanguageValue(724, "", "", "", "", "", "", "")
        ToolTip1.SetToolTip(sbarMapScale, goPublic.GetLanguageValue(724, "", "", "", "", "", "", ""))
        ' String 724 is attached to four map-scale controls as well as sbarMapScale, so hovering
        ' any of them shows the same hint.
        ToolTip1.SetToolTip(lbMapScale, goPublic.GetLanguageValue(724, "", "", "", "", "", "", ""))
        ToolTip1.SetToolTip(numMapScale, goPublic.GetLanguageValue(724, "", "", "", "", "", "", ""))
        ToolTip1.SetToolTip(pnlMapScale, goPublic.GetLanguageValue(724, "", "", "", "", "", "", ""))
        ' From here on, the status bar panels receive only a tooltip, and their Text is not
        ' changed by this method.
        ToolTip1.SetToolTip(sbarARP, goPublic.GetLanguageValue(1557, "", "", "", "", "", "", ""))
        ToolTip1.SetToolTip(sbarCL, goPublic.GetLanguageValue(126, "", "", "", "", "", "", ""))
        ToolTip1.SetToolTip(sbarMAG, goPublic.GetLanguageValue(131, "", "", "", "", "", "", ""))
        ToolTip1.SetToolTip(sbarPP, goPublic.GetLanguageValue(135, "", "", "", "", "", "", ""))
        ToolTip1.SetToolTip(sbarSMC, goPublic.GetLanguageValue(245, "", "", "", "", "", "", ""))
        ToolTip1.SetToolTip(sbarMR, goPublic.GetLanguageValue(715, "", "", "", "", "", "", ""))
        ToolTip1.SetToolTip(sbarRF, goPublic.GetLanguageValue(1532, "", "", "", "", "", "", ""))
        ToolTip1.SetToolTip(sbarOSG, goPublic.GetLanguageValue(1537, "", "", "", "", "", "", ""))
    End Sub

    ''' <summary>
    ''' Returns True only when the file exists, its first three lines can be read, and the trimmed
    ''' email and password are both non-empty. The ByRef parameters are assigned as each line is
    ''' read. After a False return they may therefore hold partial values, for instance Email set
    ''' while Password is empty. If the file has fewer than three lines, ReadLine returns Nothing
    ''' and the following Trim throws. That exception lands in the Catch block, so the result is a
    ''' logged False.
    ''' </summary>
    Private Function ReadAutoActFile(Optional ByRef Email As String = "", Optional ByRef Password As String = "", Optional ByRef Code As String = "") As Boolean
        Dim strFilename As String = QuoPath.AutoActPath
        ' A missing file returns False without logging anything, which separates "no file" from a
        ' read error.
        If Not File.Exists(strFilename) Then Return False
        Try
            Dim r As New StreamReader(strFilename)
            ' Each line is trimmed of surrounding whitespace before it is stored, so trailing
            ' spaces or carriage returns do not reach the caller.
            Email = r.ReadLine.Trim.Replace(vbLf, "")
            Password = r.ReadLine.Trim.Replace(vbLf, "")
            Code = r.ReadLine.Trim.Replace(vbLf, "")
            r.Close()
            r.Dispose()
            ' Only the email and the password are required; an empty code still allows a True
            ' result.
            If Email = "" Then
                Return False
            End If
            If Password = "" Then
                Return False
            End If
            ' Placeholders are replaced only after the emptiness checks. %1 becomes the computer
            ' name and %2 the user name from G0, while %3, %4 and %5 are simply removed. For
            ' example, a line "user_%1" on a computer named PC7 yields "user_PC7". An email line
            ' holding only "%3" passes the check yet ends up empty.
            Email = Email.Replace("%1", G0.GetComputerName)
            Email = Email.Replace("%2", G0.GetUserName)
            Email = Email.Replace("%3", "")
            Password = Password.Replace("%4", "")
            Code = Code.Replace("%5", "")
            Return True
        Catch ex As Exception
            ' This logs through G0 with only the exception message, and the method then reports
            ' failure through the return value.
            G0.LogError(G0.Script.GetMyClassName, G0.Script.GetMyMethodName, "", "", "", ex.Message, "", False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deletes the file at QuoPath.AutoActPath if it is present. Any exception, such as a locked
    ''' file or denied access, is logged through goPublic and swallowed. Callers therefore cannot
    ''' tell from this method whether the file is really gone.
    ''' </summary>
    Private Sub DeleteAutoActFile()
        Try
            Dim strFilename As String = QuoPath.AutoActPath
            ' The path is resolved inside the Try, so an exception thrown while reading
            ' QuoPath.AutoActPath is logged the same way as a failure to delete.
            If File.Exists(strFilename) Then File.Delete(strFilename)
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.GetMyClassName, goPublic.Script.GetMyMethodName, "", "", "", ex.Message, "", False)
        End Try
    End Sub

#End Region

End Class
