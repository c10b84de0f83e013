' Drives the explorer form's minimap tab and its edit-history panel. Paint sizes the picture box,
' stretches the cached minimap bitmap into it, and overlays a dotted cross at the map centre and a
' red rectangle for the visible map extent. A click on the minimap moves that centre and redraws
' the main map. ConvertCoordinate and InvertCoordinate are exact inverses built from the same
' extent in mMiniMap and the same picture box client size, so both directions agree only while
' that size is unchanged. Property-grid edits trigger redraws or cursor updates, and the history
' buttons delegate to goPublic.Edit.
#Region "Imports"

Imports System.ComponentModel
Imports System.Drawing.Imaging

Imports ChilkatDotNet2
Imports System.Web.Script.Serialization
Imports DevComponents.DotNetBar
Imports DevComponents.Editors
Imports DevComponents.Tree
Imports Microsoft.Win32
Imports OpenNETCF.Desktop.Communication
Imports System.Runtime.InteropServices

Imports Zennoza.QuoEnums
Imports Zennoza.QuoClasses

Imports SerialNET
Imports SevenZip

#End Region

Partial Public Class frmExplorer

#Region "Variables"

    ''' <summary>
    ''' Holds the minimap bitmap and the map extent (XMin..XMax, YMin..YMax) that the bitmap covers;
    ''' Paint and both coordinate converters read it.
    ''' </summary>
    Private mMiniMap As MiniMapData

#End Region

#Region "Form Handlers"

    ''' <summary>
    ''' Ignored while the form is hidden, the minimap tab is not selected or no minimap key is set.
    ''' </summary>
    Private Sub picMiniMap_MouseUp(sender As Object, e As MouseEventArgs) Handles picMiniMap.MouseUp

        If Not Visible Then Exit Sub
        If Not tabMiniMaps.Selected Then Exit Sub

        If goPublic.Settings.MiniMapKey = KeyTypes.None Then Exit Sub

        goPublic.DragMapActive = False

        Dim x As Double
        Dim y As Double

        ' Example: XMin=0, XMax=1000, client width 200 gives sx=5, so a click at X=40 gives x=200;
        ' YMin=0, YMax=500, height 100 gives sy=5, so Y=20 gives y=400.
        InvertCoordinate(e.X, e.Y, x, y)

        goPublic.MapScreen.Xc = x
        goPublic.MapScreen.Yc = y

        ' Must run after the new centre is stored and before the redraw, so the screen corners
        ' X1..Y2 that Paint outlines follow the new centre.
        goPublic.CalculateMapScreenCoordinates()

        goPublic.RedrawScreen(True, True, True, True, True)

    End Sub

    Private Sub picMiniMap_Paint(sender As Object, e As PaintEventArgs) Handles picMiniMap.Paint

        If Not Visible Then Exit Sub
        If Not tabMiniMaps.Selected Then Exit Sub

        ' With no minimap key the box just fills the tab in control colour; all drawing sits in
        ' the Else branch.
        If goPublic.Settings.MiniMapKey = KeyTypes.None Then

            picMiniMap.Dock = DockStyle.Fill
            picMiniMap.BackColor = Color.FromKnownColor(KnownColor.Control)

        Else

            ' Without stretching, the box keeps the bitmap's aspect ratio, fitting its width for
            ' landscape bitmaps and its height otherwise, e.g. a 400x200 bitmap in a
            ' 300-pixel-wide tab gives 300x150.
            If Not goPublic.Settings.MiniMapStretch AndAlso mMiniMap.bmp IsNot Nothing Then

                picMiniMap.Dock = DockStyle.None
                picMiniMap.BackColor = Color.White

                picMiniMap.Left = 0
                ' Places the box below the minimap menu, whose height is also taken off the usable
                ' client height.
                picMiniMap.Top = mnuMiniMaps.Height

                Dim clientwidth As Integer = tabMiniMaps.ClientSize.Width
                Dim clientheight As Integer = tabMiniMaps.ClientSize.Height - mnuMiniMaps.Height

                Dim w As Integer = 0
                Dim h As Integer = 0

                If mMiniMap.bmp.Width > mMiniMap.bmp.Height Then

                    w = clientwidth
                    h = (mMiniMap.bmp.Height * clientwidth) / mMiniMap.bmp.Width

                Else

                    w = (mMiniMap.bmp.Width * clientheight) / mMiniMap.bmp.Height
                    h = clientheight

                End If

                picMiniMap.Width = w
                picMiniMap.Height = h

            Else

                picMiniMap.Dock = DockStyle.Fill

            End If

            ' Keeps at least a 10-pixel box so the converters never divide the extent by a zero
            ' client size.
            If picMiniMap.Width < 10 Then picMiniMap.Width = 10
            If picMiniMap.Height < 10 Then picMiniMap.Height = 10

            e.Graphics.Clear(Color.FromKnownColor(KnownColor.Window))

            If goPublic.Settings.MiniMapKey = KeyTypes.None Then Exit Sub
            If mMiniMap.bmp Is Nothing Then Exit Sub

            ' The bitmap is stretched to the client area; in non-stretch mode the box already has
            ' the bitmap's proportions, so it is not distorted.
            e.Graphics.DrawImage(mMiniMap.bmp, 0, 0, picMiniMap.ClientSize.Width, picMiniMap.ClientSize.Height)

            Dim xul As Single
            Dim yul As Single
            Dim xlr As Single
            Dim ylr As Single
            Dim xcc As Single
            Dim ycc As Single

            ' Convert all coordinates to minimap screen
            ConvertCoordinate(goPublic.MapScreen.X1, goPublic.MapScreen.Y1, xul, yul)
            ' Upper-left, lower-right and centre of the main map are mapped into minimap pixels
            ' with the same scale used for clicks.
            ConvertCoordinate(goPublic.MapScreen.X2, goPublic.MapScreen.Y2, xlr, ylr)
            ConvertCoordinate(goPublic.MapScreen.Xc, goPublic.MapScreen.Yc, xcc, ycc)

            ' Compute screen width and height
            Dim sw As Single = Math.Abs(xul - xlr)
            ' Absolute values make the size independent of which corner converts to the larger
            ' pixel coordinate.
            Dim sh As Single = Math.Abs(yul - ylr)

            ' Draw center cross
            Dim p As New Pen(Color.Black, 1)
            p.DashStyle = Drawing2D.DashStyle.Dot
            e.Graphics.DrawLine(p, xcc, 0, xcc, picMiniMap.ClientSize.Height)
            e.Graphics.DrawLine(p, 0, ycc, picMiniMap.ClientSize.Width, ycc)
            p.Dispose()

            ' Draw screen rectangle
            Dim r As New Rectangle(xul, ylr, sw, sh)
            p = New Pen(Color.Red, 1)
            e.Graphics.DrawRectangle(p, r)
            p.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' sx and sy are map units per minimap pixel; y is measured down from YMax because pixel rows
    ''' grow downward while map Y grows upward.
    ''' </summary>
    Private Sub ConvertCoordinate(ByVal x As Double, ByVal y As Double, ByRef xc As Single, ByRef yc As Single)

        Dim sx As Double = (mMiniMap.XMax - mMiniMap.XMin) / picMiniMap.ClientSize.Width
        Dim sy As Double = (mMiniMap.YMax - mMiniMap.YMin) / picMiniMap.ClientSize.Height

        xc = (x - mMiniMap.XMin) / sx
        yc = (mMiniMap.YMax - y) / sy

    End Sub

    ''' <summary>
    ''' Reverses ConvertCoordinate: pixel offsets times map units per pixel, added to XMin and
    ''' subtracted from YMax.
    ''' </summary>
    Private Sub InvertCoordinate(ByVal xc As Single, ByVal yc As Single, ByRef x As Double, ByRef y As Double)

        Dim sx As Double = (mMiniMap.XMax - mMiniMap.XMin) / picMiniMap.ClientSize.Width
        Dim sy As Double = (mMiniMap.YMax - mMiniMap.YMin) / picMiniMap.ClientSize.Height

        x = (mMiniMap.XMin + xc * sx)
        y = (mMiniMap.YMax - yc * sy)

    End Sub

    Private Sub propMapScreen_PropertyValueChanged(s As Object, e As PropertyValueChangedEventArgs) Handles propMapScreen.PropertyValueChanged

        ' Dispatches on the edited property's name; names not listed change nothing here except
        ' the status bar refresh below.
        Select Case e.ChangedItem.PropertyDescriptor.Name

            Case "MapBackgroundColor"
                frmMain.picMap.BackColor = goPublic.MapScreen.MapBackgroundColor

            Case "SpatialFilterWindowSize", "MapBrightness"

                goPublic.RedrawScreen(True, True, True, True, True)

            Case "MouseCursor"

                frmMain.SetMapScreenMouseCursor()

            Case "SyncMouseToColor"

                frmMain.fSyncMouseToColor.Visible = goPublic.MapScreen.SyncMouseToColor
                ' Turning sync off also ends any colour pick still in progress.
                If Not goPublic.MapScreen.SyncMouseToColor Then
                    goPublic.SyncMouseToColorActive = False
                    frmMain.fSyncMouseToColor.EndPickColorAction()
                End If

            Case "ItemEdgeWidth",
                    "ItemHotWidth",
                    "ItemVertexSize",
                    "SelectionSize"

                goPublic.RedrawScreen(True, True, True, True, True)

            Case "TrackBackNumPoints",
                    "TrackBackColorMode",
                    "ShowKmPoints",
                    "KmPointSize",
                    "KmPointColor",
                    "ShowPoiPoints",
                    "PoiPointSize",
                    "ShowPoiPointInfo",
                    "ShowPoiPointInfoAdvanced",
                    "CurrentPointMarkerColor",
                    "CurrentPointMarkerSize"

                ' These track and point settings redraw with only the first and last flags set.
                goPublic.RedrawScreen(True, False, False, False, True)

        End Select

        ' Runs after every property edit, whether or not a case matched.
        frmMain.SetStatusBarShortcuts()

    End Sub

    Private Sub btnUndo_Click(sender As Object, e As EventArgs) Handles btnUndo.Click
        goPublic.Edit.Action(EditActions.Undo)
    End Sub

    Private Sub btnRedo_Click(sender As Object, e As EventArgs) Handles btnRedo.Click
        goPublic.Edit.Action(EditActions.Redo)
    End Sub

    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        Dim r As DialogResult
        ' Clearing needs a Yes; the caption is the second language string with an end-of-line
        ' prefix.
        r = MessageBox.Show(goPublic.GetLanguageValue(324, "", "", "", "", "", "", ""), goPublic.Script.EOL + goPublic.GetLanguageValue(325, "", "", "", "", "", "", ""), _
                            MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
        If r <> DialogResult.Yes Then Exit Sub
        goPublic.Edit.ClearHistory()
    End Sub

    Private Sub btnHistoryOnOff_Click(sender As Object, e As EventArgs) Handles btnHistoryOnOff.Click
        If goPublic.Settings.ProjectHistoryEnabled Then
            ' Switching history off needs confirmation, with No as the default button; switching
            ' it on does not.
            Dim msg As DialogResult = MessageBox.Show(goPublic.GetLanguageValue(367, "", "", "", "", "", "", ""), _
                                                      goPublic.Script.EOL + goPublic.GetLanguageValue(368, "", "", "", "", "", "", ""), _
                                                      MessageBoxButtons.YesNo, _
                                                      MessageBoxIcon.Question, _
                                                      MessageBoxDefaultButton.Button2)
            If msg <> DialogResult.Yes Then Exit Sub
            goPublic.Settings.ProjectHistoryEnabled = False
            btnHistoryOnOff.Image = goPublic.ImageCancel
            ' Disabling history also greys out undo, redo and clear.
            goPublic.Edit.EnableUndoRedo(False, False)
            btnClear.Enabled = False
            Me.Refresh()
        Else
            goPublic.Settings.ProjectHistoryEnabled = True
            btnHistoryOnOff.Image = goPublic.ImageOK
        End If
        ' The history list follows the setting, and the stored history is cleared in both
        ' directions.
        lstHistory.Enabled = goPublic.Settings.ProjectHistoryEnabled
        goPublic.Edit.ClearHistory()
    End Sub

    Private Sub lstHistory_DoubleClick(sender As Object, e As EventArgs) Handles lstHistory.DoubleClick
        ' SelectedIndex is -1 when nothing is selected.
        If lstHistory.SelectedIndex < 0 Then Exit Sub
        frmMain.Cursor = Cursors.WaitCursor
        goPublic.SetInfoText(goPublic.GetLanguageValue(319, "", "", "", "", "", "", ""), False)
        ' The wait cursor and info text stay up while the chosen history entry is restored, then
        ' both are reset.
        goPublic.Edit.GetHistory(lstHistory.SelectedIndex)
        goPublic.SetInfoText("", True)
        frmMain.Cursor = Cursors.Default
    End Sub

    Private Sub btnTransferMXMobileMaps_Click(sender As Object, e As EventArgs) Handles btnTransferMXMobileMaps.Click
        Dim dialog As New frmMXMapMobileSelectDevice
        dialog.ShowDialog()
        ' The transfer dialog opens only after OK and receives the device id and name picked in
        ' the first dialog.
        If dialog.DialogResult = DialogResult.OK Then
            Dim DeviceID As String = dialog.selected_device_id
            Dim DeviceName As String = dialog.selected_device_name

            Dim d As New frmMXMapMobileTransfer(DeviceID, DeviceName)
            d.ShowDialog()
        End If
    End Sub

#End Region

End Class
