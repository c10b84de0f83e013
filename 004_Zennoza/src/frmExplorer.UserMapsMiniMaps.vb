
' Runs the explorer's user-map list and its mini-map panel. Selecting entries in lstUserMaps feeds
' the property grid and sets which toolbar buttons are enabled. The buttons center on, unload or
' reorder entries in goPublic.UserMaps, then rebuild the list and redraw. The mini-map part lists
' loaded maps that have a mini-map, copies the chosen map's navigator image into mMiniMap.bmp, and
' keeps display options in goPublic.Settings. Settings.MiniMapKey is shared state: "None" turns
' off mouse handling over picMiniMap, and each menu command's Description carries a map key or an
' option name.
Partial Public Class frmExplorer
    Inherits System.Windows.Forms.Form

    ' The mini-map's data is the field mMiniMap (frmExplorer.MiniMapHistory.vb), which the explorer draws and reads.

    Private Sub lstUserMaps_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstUserMaps.SelectedIndexChanged

        ' With nothing selected, the grid is cleared and the toolbar is disabled; the single-line
        ' If runs all three colon-separated statements only when the condition holds.
        If (lstUserMaps.SelectedItems.Count < 1) Then Me.propMaps.SelectedObject = Nothing : SetUserMapToolbar() : Exit Sub

        Dim lstMapsSel As New ArrayList
        Dim CurrentMap As cUserMap = Nothing

        For Counter As Integer = 0 To lstUserMaps.SelectedItems.Count - 1
            CurrentMap = CType(lstUserMaps.SelectedItems(Counter), cUserMap)
            lstMapsSel.Add(CurrentMap)
        Next
        ' Passing an array lets the property grid edit every selected map at once.
        Me.propMaps.SelectedObjects = lstMapsSel.ToArray
        SetUserMapToolbar()

    End Sub

    Private Sub btnUserMapsImport_Click(sender As Object, e As EventArgs) Handles btnUserMapsImport.Click

        goPublic.ImportMapImage()

    End Sub

    Private Sub btnUserMapsCenter_Click(sender As Object, e As EventArgs) Handles btnUserMapsCenter.Click

        If (lstUserMaps.SelectedItems.Count < 1) Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        Dim TheMap As cUserMap = CType(lstUserMaps.SelectedItems(0), cUserMap)
        ' Uses the first selected map's centre; SetUserMapToolbar enables this button only when
        ' exactly one map is selected.
        goPublic.CenterMap(goPublic.MapScreen.CrdSysId, TheMap.LocalXc, TheMap.LocalYc, True)
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub btnUserMapsUnload_Click(sender As Object, e As EventArgs) Handles btnUserMapsUnload.Click

        If (lstUserMaps.SelectedItems.Count < 1) Then Exit Sub
        ' Button2 makes No the default, so pressing Enter does not unload anything.
        Dim Answer As DialogResult = MessageBox.Show(goPublic.GetLanguageValue(1125, "", "", "", "", "", "", ""), goPublic.Script.Title + goPublic.GetLanguageValue(1126, "", "", "", "", "", "", ""), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
        If Not (Answer = System.Windows.Forms.DialogResult.Yes) Then Exit Sub
        Me.Cursor = Cursors.WaitCursor

        For Counter As Integer = 0 To lstUserMaps.SelectedItems.Count - 1
            Dim TheMap As cUserMap = CType(lstUserMaps.SelectedItems(Counter), cUserMap)
            ' Each selected map is taken out of the shared collection before it is disposed; the
            ' list is then rebuilt from that collection with -1 instead of a position.
            goPublic.UserMaps.Remove(TheMap)
            TheMap.Dispose()
        Next

        PopulateUserMaps(-1)
        goPublic.RedrawScreen(True, False, False, False, True)
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' One handler serves both buttons, choosing the direction from sender.Tag, so the buttons' Tag
    ''' values must be exactly "MoveUp" and "MoveDown". SetUserMapToolbar enables a direction only
    ''' for a single selection that is not already at that end, which keeps CurrPos-1 and CurrPos+1
    ''' inside the collection.
    ''' </summary>
    Private Sub btnUserMapsMoveUp_Click(sender As Object, e As EventArgs) Handles btnUserMapsMoveUp.Click, btnUserMapsMoveDown.Click

        If (lstUserMaps.SelectedItems.Count < 1) Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        Dim TheMap As cUserMap = CType(lstUserMaps.SelectedItems(0), cUserMap)
        Dim CurrPos As Integer = goPublic.UserMaps.IndexOf(TheMap)
        Dim CurrPosNum As Integer = -1
        Dim CurrPosAdjNum As Integer = -1
        Dim CurrMap As cUserMap = Nothing
        Dim CurrAdjMap As cUserMap = Nothing

        Select Case sender.Tag
            Case "MoveUp"
                ' Manage Up
                CurrPosNum = CurrPos
                ' Example: with maps [A,B,C] and B at index 1, indices 1 and 0 are swapped, giving
                ' [B,A,C], and CurrPos becomes 0.
                CurrPosAdjNum = CurrPos - 1
                CurrMap = CType(goPublic.UserMaps(CurrPosNum), cUserMap)
                CurrAdjMap = CType(goPublic.UserMaps(CurrPosAdjNum), cUserMap)
                goPublic.UserMaps(CurrPosNum) = CurrAdjMap
                goPublic.UserMaps(CurrPosAdjNum) = CurrMap
                CurrPos = CurrPos - 1
            Case "MoveDown"
                ' Manage Down
                CurrPosNum = CurrPos
                CurrPosAdjNum = CurrPos + 1
                CurrMap = CType(goPublic.UserMaps(CurrPosNum), cUserMap)
                CurrAdjMap = CType(goPublic.UserMaps(CurrPosAdjNum), cUserMap)
                goPublic.UserMaps(CurrPosNum) = CurrAdjMap
                goPublic.UserMaps(CurrPosAdjNum) = CurrMap
                CurrPos = CurrPos + 1
        End Select

        ' The moved map's new index is passed on when the list is rebuilt.
        PopulateUserMaps(CurrPos)
        goPublic.RedrawScreen(True, False, False, False, True)
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub btnCalibrationTool_Click(sender As Object, e As EventArgs) Handles btnCalibrationTool.Click

        Me.Cursor = Cursors.WaitCursor
        goPublic.SetInfoText(goPublic.GetLanguageValue(1274, "", "", "", "", "", "", ""), False)

        ' At most one calibration tool form is kept in goPublic. It is created only when no tool
        ' is active; otherwise the existing form is made visible again, the loaded-forms menu is
        ' refreshed, and the form gets focus.
        If Not (goPublic.CalibrationToolActive) Then
            goPublic.CalibrationToolForm = New frmCalibrationTool
            goPublic.CalibrationToolForm.Tag = "CalibrationTool"
            goPublic.CalibrationToolForm.Show(goPublic.GetMainForm())
        Else
            If Not (goPublic.CalibrationToolForm.Visible) Then goPublic.CalibrationToolForm.Visible = True
            My.Forms.frmMain.PrepareLoadedFormsMenu()
            goPublic.CalibrationToolForm.Focus()
        End If

        goPublic.SetInfoText("", True)
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Keeps the toolbar consistent with the selection: Unload needs at least one selected map,
    ''' Center exactly one, and the move buttons exactly one plus at least two maps in the
    ''' collection.
    ''' </summary>
    Private Sub SetUserMapToolbar()

        If (lstUserMaps.SelectedItems.Count < 1) Then
            btnUserMapsCenter.Enabled = False
            btnUserMapsUnload.Enabled = False
            btnUserMapsMoveUp.Enabled = False
            btnUserMapsMoveDown.Enabled = False
            Exit Sub
        End If

        btnUserMapsCenter.Enabled = False
        If (lstUserMaps.SelectedItems.Count = 1) Then btnUserMapsCenter.Enabled = True
        btnUserMapsUnload.Enabled = True
        btnUserMapsMoveUp.Enabled = False
        btnUserMapsMoveDown.Enabled = False

        ' Because Count > 1, index 0 and Count-1 never coincide. Example with three maps: index 0
        ' can only move down, index 2 only up, and index 1 both ways.
        If (goPublic.UserMaps.Count > 1 And lstUserMaps.SelectedItems.Count = 1) Then

            Dim CurrentMap As cUserMap = CType(lstUserMaps.SelectedItems(0), cUserMap)
            Dim iPos As Integer = goPublic.UserMaps.IndexOf(CurrentMap)

            Select Case (iPos)
                Case (0)
                    btnUserMapsMoveDown.Enabled = True
                Case (goPublic.UserMaps.Count - 1)
                    btnUserMapsMoveUp.Enabled = True
                Case Else
                    btnUserMapsMoveUp.Enabled = True
                    btnUserMapsMoveDown.Enabled = True
            End Select

        End If

    End Sub

    ' Mini Maps
    Public Sub PopulateMiniMapsMenu()

        Me.Cursor = Cursors.WaitCursor
        goPublic.SetInfoText(goPublic.GetLanguageValue(163, "", "", "", "", "", "", ""), False)
        ' The progress range matches the loop's Counter values, from LoadedMaps.Count-1 down to 0.
        goPublic.SetProgressBar(0, goPublic.LoadedMaps.Count - 1, 0, False)
        Dim cmnd As Crownwood.DotNetMagic.Menus.MenuCommand = Nothing
        cmdMiniMaps1.MenuCommands.Clear()

        If (goPublic.LoadedMaps.Count > 0) Then
            Dim CurrentMap As cMap = Nothing
            ' first populate values for all Loaded Maps
            For Counter As Integer = (goPublic.LoadedMaps.Count - 1) To 0 Step -1
                CurrentMap = CType(goPublic.LoadedMaps(Counter), cMap)
                If (CurrentMap.HasMiniMap) Then
                    cmnd = New Crownwood.DotNetMagic.Menus.MenuCommand(CurrentMap.Name, AddressOf Me.MiniMapsMenu_Click)
                    cmnd.Description = CurrentMap.Key
                    cmnd.Checked = False
                    cmdMiniMaps1.MenuCommands.Add(cmnd)
                End If
                goPublic.Progress.Value = Counter
            Next
        End If

        ' The rebuilt commands are all unchecked, so this checks the saved key if it still exists;
        ' otherwise the key falls back to "None", which also stops picMiniMap mouse handling.
        If Not Me.CheckMiniMapMenu(goPublic.Settings.MiniMapKey) Then goPublic.Settings.MiniMapKey = "None"

        If (cmdMiniMaps1.MenuCommands.Count > 0) Then
            ' Picking a mini-map is blocked while Dynamic display is on, and the list is disabled
            ' when it is empty.
            cmdMiniMaps1.Enabled = Not goPublic.Settings.MiniMapDynamic
        Else
            cmdMiniMaps1.Enabled = False
        End If

        goPublic.SetInfoText("", True)
        goPublic.SetProgressBar(0, 0, 0, True)
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Checks the first command whose Description equals Key and returns whether one was found.
    ''' Unless UncheckAll is set, any entry that was already checked stays checked.
    ''' </summary>
    Public Function CheckMiniMapMenu(ByVal Key As String, Optional ByVal UncheckAll As Boolean = False) As Boolean
        If (UncheckAll) Then
            For Counter As Integer = 0 To cmdMiniMaps1.MenuCommands.Count - 1
                cmdMiniMaps1.MenuCommands(Counter).Checked = False
            Next
        End If
        For Counter As Integer = 0 To cmdMiniMaps1.MenuCommands.Count - 1
            If (cmdMiniMaps1.MenuCommands(Counter).Description = Key) Then
                cmdMiniMaps1.MenuCommands(Counter).Checked = True
                Return True
            End If
        Next
        Return False
    End Function

    Private Sub MiniMapsMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Clicking the entry that is already checked does nothing; otherwise the entries act as
        ' radio items and the clicked map is loaded.
        If (sender.Checked = True) Then Exit Sub
        For Counter As Integer = 0 To cmdMiniMaps1.MenuCommands.Count - 1
            cmdMiniMaps1.MenuCommands(Counter).Checked = False
        Next
        sender.Checked = True
        Me.LoadMiniMap(sender.Description)
    End Sub

    Public Sub LoadMiniMap(ByVal Key As String)

        ' An unknown key leaves the settings and the current image untouched.
        Dim cMiniMap As cMap = goPublic.FindLoadedMap(Key)
        If (cMiniMap Is Nothing) Then Exit Sub

        Me.Cursor = Cursors.WaitCursor
        goPublic.SetInfoText(goPublic.GetLanguageValue(164, "", "", "", "", "", "", ""), False)
        goPublic.Settings.MiniMapKey = Key
        mMiniMap.CrdSysId = cMiniMap.CrdSysId

        ' mMiniMap's extents are handed to GetNavigator together with the coordinate system id
        ' copied just above.
        Dim cMiniMapImage As Image = cMiniMap.GetNavigator(mMiniMap.XMin, mMiniMap.YMin, mMiniMap.XMax, mMiniMap.YMax)

        If Not (cMiniMapImage Is Nothing) Then
            ' The old bitmap is released before it is replaced. The navigator image is drawn into
            ' a new 32bpp premultiplied ARGB bitmap and then disposed. If no image comes back, the
            ' previous bitmap stays on screen even though the key and CrdSysId have already
            ' changed.
            If (mMiniMap.bmp IsNot Nothing) Then mMiniMap.bmp.Dispose()
            mMiniMap.bmp = New Bitmap(cMiniMapImage.Width, cMiniMapImage.Height, System.Drawing.Imaging.PixelFormat.Format32bppPArgb)
            Dim g As Graphics = Graphics.FromImage(mMiniMap.bmp)
            g.DrawImage(cMiniMapImage, 0, 0, cMiniMapImage.Width, cMiniMapImage.Height)
            g.Dispose()
            cMiniMapImage.Dispose()
        End If

        picMiniMap.Refresh()

        goPublic.SetInfoText("", True)
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub PopulateMiniMapOptionsMenu()

        Dim cmnd As Crownwood.DotNetMagic.Menus.MenuCommand = Nothing

        ' The order of these MenuCommands cannot be changed
        ' In MiniMapOptionsMenu_Click the first two MenuCommands are addressed by index

        ' First Mode
        cmnd = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(83, "", "", "", "", "", "", ""), AddressOf Me.MiniMapOptionsMenu_Click)
        cmnd.Description = "Normal"
        cmnd.Checked = False
        cmdMiniMaps2.MenuCommands.Add(cmnd)
        cmnd = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(84, "", "", "", "", "", "", ""), AddressOf Me.MiniMapOptionsMenu_Click)
        cmnd.Description = "Stretched"
        cmnd.Checked = False
        cmdMiniMaps2.MenuCommands.Add(cmnd)

        ' Separator
        cmdMiniMaps2.MenuCommands.Add(New Crownwood.DotNetMagic.Menus.MenuCommand("-"))

        ' Dynamic Display
        cmnd = New Crownwood.DotNetMagic.Menus.MenuCommand(goPublic.GetLanguageValue(85, "", "", "", "", "", "", ""), AddressOf Me.MiniMapOptionsMenu_Click)
        cmnd.Description = "Dynamic"
        cmnd.Checked = goPublic.Settings.MiniMapDynamic
        cmdMiniMaps2.MenuCommands.Add(cmnd)

        ' Normal and Stretched are mutually exclusive and follow MiniMapStretch.
        If Not (goPublic.Settings.MiniMapStretch) Then
            cmdMiniMaps2.MenuCommands(0).Checked = True
            cmdMiniMaps2.MenuCommands(1).Checked = False
        Else
            cmdMiniMaps2.MenuCommands(0).Checked = False
            cmdMiniMaps2.MenuCommands(1).Checked = True
        End If

    End Sub

    ''' <summary>
    ''' Normal and Stretched ignore a click on the entry that is already checked. Dynamic toggles
    ''' its own check, updates the setting, enables or disables the map list, and redraws
    ''' everything, then returns before the stretch sync below.
    ''' </summary>
    Private Sub MiniMapOptionsMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Select Case sender.Description
            Case "Normal"
                If (sender.Checked = True) Then Exit Sub
                goPublic.Settings.MiniMapStretch = False
            Case "Stretched"
                If (sender.Checked = True) Then Exit Sub
                goPublic.Settings.MiniMapStretch = True
            Case "Dynamic"
                If (sender.Checked = True) Then
                    sender.Checked = False
                Else
                    sender.Checked = True
                End If
                goPublic.Settings.MiniMapDynamic = sender.Checked
                cmdMiniMaps1.Enabled = Not goPublic.Settings.MiniMapDynamic
                goPublic.RedrawScreen(True, True, True, True, True)
                Exit Sub
        End Select

        ' Re-syncs both mode checks from the setting so that exactly one of them is checked.
        If Not (goPublic.Settings.MiniMapStretch) Then
            cmdMiniMaps2.MenuCommands(0).Checked = True
            cmdMiniMaps2.MenuCommands(1).Checked = False
        Else
            cmdMiniMaps2.MenuCommands(0).Checked = False
            cmdMiniMaps2.MenuCommands(1).Checked = True
        End If

        picMiniMap.Refresh()

    End Sub

    Private Sub picMiniMap_Click(sender As Object, e As EventArgs) Handles picMiniMap.Click
    End Sub

    Private Sub picMiniMap_MouseMove(sender As Object, e As MouseEventArgs) Handles picMiniMap.MouseMove

        ' Mouse handling runs only while the form is visible, the mini-map tab is selected and a
        ' mini-map is set.
        If Not (Me.Visible) Then Exit Sub
        If Not (tabMiniMaps.Selected) Then Exit Sub
        If (goPublic.Settings.MiniMapKey = "None") Then Exit Sub

        Dim WorldX As Double
        Dim WorldY As Double

        ' Fills WorldX and WorldY from the pixel position under the cursor.
        Me.InvertCoordinate(e.X, e.Y, WorldX, WorldY)

        Select Case e.Button
            Case System.Windows.Forms.MouseButtons.None
                ' With no button down, and no drag in progress, the position is converted from the
                ' mini-map's coordinate system to the display system and shown in the main form's
                ' status bar.
                If Not goPublic.DragMapActive Then
                    Dim xStr As String = ""
                    Dim yStr As String = ""
                    goPublic.WorldConverter.DisplayConvert(mMiniMap.CrdSysId, goPublic.MapScreen.DisplayCrdSysId, WorldX, WorldY, xStr, yStr)
                    My.Forms.frmMain.sbarX.Text = " " + xStr + " "
                    My.Forms.frmMain.sbarY.Text = " " + yStr + " "
                    My.Forms.frmMain.sbarX.Refresh()
                    My.Forms.frmMain.sbarY.Refresh()
                End If
            Case System.Windows.Forms.MouseButtons.Left, System.Windows.Forms.MouseButtons.Right
                ' Dragging with either button moves the main screen's centre to the point under
                ' the cursor and recalculates the screen coordinates.
                goPublic.DragMapActive = True
                goPublic.MapScreen.Xc = WorldX
                goPublic.MapScreen.Yc = WorldY
                goPublic.CalculateMapScreenCoordinates()
                ' Without smooth panning only the mini-map is repainted; with it, the main screen
                ' is redrawn as well.
                If Not (goPublic.MapScreen.SmoothPan) Then
                    picMiniMap.Refresh()
                Else
                    goPublic.RedrawScreen(True, False, False, False, False)
                End If
        End Select

    End Sub

End Class
