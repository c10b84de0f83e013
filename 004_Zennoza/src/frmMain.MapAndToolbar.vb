' Routes the map picture box's mouse and paint events and the main toolbar and status bar clicks
' of the main form to the shared goPublic object, which holds the map state, the image layers and
' the project actions. A mouse release is handled as the end of a drag, a custom zoom box, a move
' of map objects, or a plain click that draws or opens a right-click menu. Those modes are
' goPublic flags that this file only reads or clears, so the code that sets them runs before each
' release. The paint handlers only copy images already built elsewhere (goPublic.Img layers, bmIn,
' bmOut) onto the screen, and the toolbar handlers mostly forward to a goPublic method or a menu
' command.
Imports System.CodeDom.Compiler
Imports System.Xml.XPath
Imports System.Math
Imports System.Web
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Crownwood.DotNetMagic.Common
Imports Crownwood.DotNetMagic.Controls
Imports Crownwood.DotNetMagic.Docking
Imports Crownwood.DotNetMagic.Menus
Imports Engine3D
Imports GeoMag70.Enums
Imports GeoMag70.Enums.PoleTypes
Imports GeoMag70.Enums.WorldMagneticModels
Imports PixTwixLib.Windows
Imports QuareRo
Imports DravaRex
Imports OpenNETCF.Desktop.Communication
Imports OpenNETCF.IO.Ports
Imports System.Security.Cryptography

Imports TOF = DravaRex.ToolsFunctions
Imports FF = DravaRex.FileFunctions
Imports SF = DravaRex.SpatialFunctions
Imports UF = DravaRex.UnitsFunctions
Imports P = QuoScript.Parser
Imports ChilkatX64 = Chilkat
Imports GeoMagWmmType = GeoMag70.Enums.WorldMagneticModels
Imports AbsolutePoint = System.Web.UI.WebControls.Unit


Partial Public Class frmMain
   Inherits System.Windows.Forms.Form

   ''' <summary>
   ''' Image painted by the magnifier box. It must be assigned before picMagnifier is shown, since
   ''' drawing Nothing throws.
   ''' </summary>
   Private bmIn As Bitmap
   ''' <summary>
   ''' Image painted by the picture-in-picture box. It has the same precondition as bmIn.
   ''' </summary>
   Private bmOut As Bitmap
   ''' <summary>
   ''' Press position that a drag or custom zoom is measured from when the button is released.
   ''' </summary>
   Private LastMouseDownX, LastMouseDownY As Single
   Private LastMouseX, LastMouseY As Single
   ''' <summary>
   ''' Reset to zero whenever the mouse leaves the map.
   ''' </summary>
   Private xOffsetToCenter As Integer
   ''' <summary>
   ''' When set, the next mouse-up on the map is swallowed once and the flag is cleared, so a
   ''' release that belongs to an action menu is not taken as a map click.
   ''' </summary>
   Private frmActionMenusIsActive As Boolean


#Region " MAP "

   Private Sub picMap_MouseUp(sender As Object, e As MouseEventArgs) Handles picMap.MouseUp

      ' While the stop button is enabled an action is treated as running, and releases on the map
      ' are ignored.
      If StopButtonActionMain.Enabled Then Exit Sub

      ' Any open map popup is dismissed first, so a release never leaves an old menu open next to
      ' a new one.
      If (Not goPublic.MapPopupMenu Is Nothing) Then
         goPublic.MapPopupMenu.Dismiss()
         goPublic.MapPopupMenuIsShown = False
      End If

      If CheckIfScriptIsRunningOrRecording(e) Then Exit Sub

      If frmActionMenusIsActive Then
         frmActionMenusIsActive = False
         Exit Sub
      End If

      ' MouseInfo is refreshed before any branch because the object moves and the right-click
      ' point below read its LocalX, LocalY and Altitude.
      goPublic.SetMouseInfo(e.X, e.Y, False, Nothing)
      DragMapRequest = False
      MoveMapObjectsRequest = False

      ' Only one release mode runs, checked in this order: drag, then custom zoom, then moving
      ' objects, then an ordinary click. Only the ordinary click sends the MouseUp map message.
      If goPublic.DragMapActive Then

         goPublic.DragMapActive = False
         LastMouseX = e.X
         LastMouseY = e.Y

         ' The whole map is shifted by the distance between the press and release points, for
         ' example from (100,100) to (160,80), which is a shift of +60 in x and -20 in y.
         goPublic.DragMap(MapInitial.All, LastMouseDownX, LastMouseDownY, LastMouseX, LastMouseY)

         SetMapScreenMouseCursor()

      ElseIf goPublic.CustomZoom Then

         LastMouseX = e.X
         LastMouseY = e.Y
         goPublic.DrawCustomZoom(MapInitial.All, LastMouseDownX, LastMouseDownY, LastMouseX, LastMouseY)

      ElseIf goPublic.MovingMapObjects Then

         ' Every moved object ends its move at the released local position. The number of ghosts
         ' decides whether the move counts as an edit of the project.
         Dim ObjectGhostCount As Integer = 0
         For Each MapObj As cMapObject In goPublic.MoveActionMapObjects
            MapObj.MoveMouseUp(goPublic.MouseInfo.LocalX, goPublic.MouseInfo.LocalY)
            If MapObj.IsGhost Then ObjectGhostCount += 1
         Next

         goPublic.MovingMapObjects = False
         SetMapScreenMouseCursor()

         ' redraw map
         goPublic.RedrawScreen(False, True, True, False, True)

         ' If every moved object is a ghost, for example 3 of 3, nothing is refreshed or recorded.
         ' With 2 ghosts out of 3, the explorer and profile are refreshed, the project is marked
         ' unsaved and not default, and one undo history entry is written.
         If ObjectGhostCount < goPublic.MoveActionMapObjects.Count Then
            ' redraw explorer
            fExplorer.RefreshContent()

            goPublic.RedrawProfile(-1, False)

            goPublic.ProjectSaved = False
            goPublic.ProjectDefault = False
            goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(DisplayTextType.History_MovingObjects, "", "", "", "", "", "", ""))
         End If


      Else

         Select Case e.Button
            Case MouseButtons.Left
               ' A left release while drawing goes to the active object. Any other left release
               ' only produces the map message.
               If goPublic.DrawingActive Then
                  goPublic.ActiveMapObject.ActiveMouseUp(Nothing, Nothing, e)
               End If

            Case MouseButtons.Right

               ' The status tooltip is cleared so that it does not stay visible over the menu that
               ' follows.
               sbarXY.SetToolTip(picMap, "")

               Dim Pnt As New cPoint(goPublic.MouseInfo.LocalX, goPublic.MouseInfo.LocalY,
                                     goPublic.MouseInfo.Altitude, True)

               ' Right-click menus are chosen by priority: the menu of the object being drawn,
               ' then child menus, then the objects under the mouse, then the main menu if common
               ' functions are enabled. If none applies, no menu is shown.
               If goPublic.DrawingActive Then

                  ' show the menu of the active object
                  goPublic.MapPopupMenu.MenuCommands.Clear()
                  goPublic.ActiveMapObject.ActiveMouseUp(goPublic.MapPopupMenu, Pnt, e)
                  ' The active object fills the cleared menu itself. The menu is shown at the
                  ' cursor in screen coordinates only if it added at least one command.
                  If goPublic.MapPopupMenu.MenuCommands.Count > 0 Then goPublic.MapPopupMenu.TrackPopup(sender.PointToScreen(New System.Drawing.Point(e.X, e.Y)))

               Else

                  Dim Children As ArrayList = GetActiveRightClickMenuChildren()
                  If Children.Count > 0 Then
                     CreateChildRightClickMenu(Children, sender, e)

                  ElseIf goPublic.MapObjectsOnMouse.Count > 0 Then

                     goPublic.CreateMapObjectsRightClickMenu(goPublic.MapObjectsOnMouse, True, sender, e)

                  ElseIf goPublic.CommonFunctionsEnabled Then

                     goPublic.CreateMainRightClickMenu(sender, e)
                  End If
               End If
         End Select

         SendMapMessage(SystemMessageType.MouseUp, e.Button, Nothing)
      End If

   End Sub

   Private Sub picMap_MouseLeave(sender As Object, e As EventArgs) Handles picMap.MouseLeave
      xOffsetToCenter = 0
      ' The magnifier and picture-in-picture overlays follow the mouse, so they are hidden once it
      ' leaves the map, together with the real-time graphics.
      If picMagnifier.Visible Then picMagnifier.Visible = False
      If picInPicture.Visible Then picInPicture.Visible = False
      goPublic.ClearRealTimeGraphics()
   End Sub


   Private Sub picMap_MouseWheel(sender As Object, e As MouseEventArgs) Handles picMap.MouseWheel
      ' Wheel zooming is ignored during a drag unless smooth panning is on.
      If goPublic.DragMapActive And Not goPublic.MapScreen.SmoothPan Then Exit Sub

      Dim Delta As Integer
      ' One wheel notch is 120, so a Delta of 240 zooms two steps. The division gives a Double
      ' that is rounded on assignment, so 180 gives 1.5 and becomes 2.
      Delta = Abs(e.Delta / 120)

      Select Case e.Delta
         Case Is > 0
            ' zoom in
            If btnZoomIn.Enabled = False Then Exit Sub
            ' The current view is stored as the previous view only if the stop button is still
            ' disabled, so a run of notches while it stays enabled stores a single previous view.
            If StopButtonActionMain.Enabled = False Then goPublic.MapScreen.SetPreviousMapView()

            StopButtonActionMain.Enabled = False
            StopButtonActionMain.Enabled = True
            ' ZoomIn anchors the zoom at the mouse pixel. Its result decides whether zooming in
            ' stays available, and the opposite button is re-enabled unconditionally.
            btnZoomIn.Enabled = goPublic.ZoomIn(goPublic.MouseInfo.Xpix, goPublic.MouseInfo.Ypix, Delta, True)
            btnZoomOut.Enabled = True

         Case Else
            ' zoom out
            If btnZoomOut.Enabled = False Then Exit Sub
            If StopButtonActionMain.Enabled = False Then goPublic.MapScreen.SetPreviousMapView()

            StopButtonActionMain.Enabled = False
            StopButtonActionMain.Enabled = True
            btnZoomOut.Enabled = goPublic.ZoomOut(goPublic.MouseInfo.Xpix, goPublic.MouseInfo.Ypix, Delta, True)
            btnZoomIn.Enabled = True

      End Select

   End Sub

   Private Sub picMap_Paint(sender As Object, e As PaintEventArgs) Handles picMap.Paint
      ' When smooth pan is off and the map is being drawn, only the map layer with brightness
      ' applied is shown. When the map is idle, the All, Drawing and RealTime layers are stacked
      ' in that order, each over the previous one. During a drag or while the stop button is
      ' enabled, only the map layer is shown.
      If Not goPublic.MapScreen.SmoothPan And goPublic.DrawingMap Then
         e.Graphics.DrawImage(goPublic.Img.Maps, 0, 0)
         goPublic.DrawBrightness(e.Graphics, goPublic.MapScreen.MapBrightness, goPublic.MapScreen.Xpix, goPublic.MapScreen.Ypix)
      Else
         If Not goPublic.DragMapActive And Not StopButtonActionMain.Enabled Then

            e.Graphics.DrawImage(goPublic.Img.All, 0, 0)
            e.Graphics.DrawImage(goPublic.Img.Drawing, 0, 0)
            e.Graphics.DrawImage(goPublic.Img.RealTime, 0, 0)

         Else
            e.Graphics.DrawImage(goPublic.Img.Maps, 0, 0)
         End If

      End If
   End Sub

#End Region

#Region " MAGNIFIER "

   Private Sub picMagnifier_Paint(sender As Object, e As PaintEventArgs) Handles picMagnifier.Paint
      e.Graphics.DrawImage(bmIn, 0, 0)
   End Sub

#End Region

#Region " IN PICTURE "

   Private Sub picInPicture_Paint(sender As Object, e As PaintEventArgs) Handles picInPicture.Paint
      e.Graphics.DrawImage(bmOut, 0, 0)
   End Sub

#End Region


#Region " MAP FUNCTIONS MENU "

   Private Sub btnNew_Click(sender As Object, e As EventArgs) Handles btnNew.Click
      goPublic.PrepareNew(True, True)
   End Sub

   Private Sub btnOpen_Click(sender As Object, e As EventArgs) Handles btnOpen.Click
      goPublic.PrepareOpen(False)
   End Sub

   Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
      goPublic.PrepareSave(ProjectSaveAsType.Save)
   End Sub

   Private Sub btnSaveAs_Click(sender As Object, e As EventArgs) Handles btnSaveAs.Click
      goPublic.PrepareSave(ProjectSaveAsType.SaveAsNew)
   End Sub

   Private Sub btnImport_Click(sender As Object, e As EventArgs) Handles btnImport.Click
      goPublic.PrepareImport()
   End Sub

   Private Sub btnExport_Click(sender As Object, e As EventArgs) Handles btnExport.Click
      goPublic.PrepareExport()
   End Sub

   Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
      goPublic.PreparePrint(goPublic.SelectionProject)
   End Sub

   Private Sub btnPrintAdvanced_Click(sender As Object, e As EventArgs) Handles btnAdvancedPrint.Click
      goPublic.PrepareAdvancedPrint()
   End Sub

   Private Sub btnUndo_Click(sender As Object, e As EventArgs) Handles btnUndo.Click
      goPublic.Edit.Action("undo")
   End Sub

   Private Sub btnRedo_Click(sender As Object, e As EventArgs) Handles btnRedo.Click
      goPublic.Edit.Action("redo")
   End Sub

   Private Sub btnExplorer_Click(sender As Object, e As EventArgs) Handles btnExplorer.Click
      ' The command is the Window menu's, found by its Description (m_InitWindowsMenu). If that text
      ' changes, the button silently does nothing.
      Dim mc As MenuCommand = goPublic.FindMenuCommand(mnuExplorer, "Shows or hides explorer tool window")
      If mc Is Nothing Then Exit Sub

      ChildFormShowHide(mc, fExplorer, False)
      goPublic.Settings.FormExplorerVisible = mc.Checked
   End Sub

   Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
      ' This uses the same Description lookup as btnExplorer_Click, so changing the menu text
      ' breaks this button too.
      Dim MenuCommand As MenuCommand = goPublic.FindMenuCommand(mnuExplorer, "Shows or hides search form")
      If MenuCommand Is Nothing Then Exit Sub

      ChildFormShowHide(MenuCommand, fSearch, False)
      goPublic.Settings.FormSearchVisible = MenuCommand.Checked

      If goPublic.Settings.FormSearchVisible Then
         ' A failure to focus the search box is ignored, so the form is still shown and its
         ' visibility is still saved.
         Try
            fSearch.txtSearchName.Focus()
         Catch ex As Exception
         End Try
      End If
   End Sub

   Private Sub btnFiles_Click(sender As Object, e As EventArgs)
   End Sub

   Private Sub btnGoogleEarth_Click(sender As Object, e As EventArgs) Handles btnGoogleEarth.Click
      Dim MenuCommand As MenuCommand = goPublic.FindMenuCommand(mnuExplorer, "Shows or hides the Google Earth tool")
      If MenuCommand Is Nothing Then Exit Sub

      ChildFormShowHide(MenuCommand, fGoogleMaps, False)
      goPublic.Settings.FormGoogleEarthVisible = MenuCommand.Checked
   End Sub


#End Region

#Region " MAP OBJECTS FUNCTIONS MENU "

   Private Sub btnMapObjTools_Click(sender As Object, e As EventArgs) Handles btnWpts.Click, btnRoute.Click, btnTrack.Click, btnArea.Click
      ' The button's Name picks the drawing tool: "btnRoute" draws a "cRoute", so renaming a
      ' button changes which tool is activated.
      goPublic.MapObjectTools.ActivateDrawing("c" & Mid(sender.Name, 4))
   End Sub


#End Region

#Region " MOVE MAP FUNCTION "

   Private Sub btnMoveMap_Click(sender As Object, e As EventArgs) Handles btnMoveRight.Click, btnMoveLeft.Click, btnMoveUp.Click, btnMoveDown.Click
      ' Each arrow button's Tag holds the move direction as a number. A non-numeric Tag becomes 0
      ' through Val.
      goPublic.MoveMap(Val(sender.Tag))
   End Sub


#End Region

#Region " ZOOM MENU "

   Private Sub btnCustomZoom_Click(sender As Object, e As EventArgs) Handles btnCustomZoom.Click
      ' The button's checked state is the source of the CustomZoom mode that picMap_MouseUp
      ' checks. The cursor is updated and the change is broadcast as a system message.
      btnCustomZoom.Checked = Not btnCustomZoom.Checked
      goPublic.CustomZoom = btnCustomZoom.Checked
      SetMapScreenMouseCursor()
      SendSystemMessage("customzoom", "", goPublic.CustomZoom)
   End Sub

   Private Sub btnZoomIn_Click(sender As Object, e As EventArgs) Handles btnZoomIn.Click
      ' The arguments -1, -1, 0, False make this a toolbar zoom that is not tied to a mouse
      ' position, unlike the wheel. The returned value decides whether this button stays enabled.
      btnZoomIn.Enabled = goPublic.ZoomIn(-1, -1, 0, False)
      btnZoomOut.Enabled = True
      SendSystemMessage("zoomin", "", Nothing)
   End Sub

   Private Sub btnZoomOut_Click(sender As Object, e As EventArgs) Handles btnZoomOut.Click
      btnZoomOut.Enabled = goPublic.ZoomOut(-1, -1, 0, False)
      btnZoomIn.Enabled = True
      SendSystemMessage("zoomout", "", Nothing)
   End Sub


#End Region

#Region " CARTOGRAPHY AND TECHNICAL MENU "

   Private Sub btnLayoutMode_Click(sender As Object, e As EventArgs)
      ' Starts the script engine through goPublic.Script.
      goPublic.Script.StartScript()
   End Sub
   Private Sub btnZoomAreaDrawing_Click(sender As Object, e As EventArgs)
      ' Starts script recording through goPublic.Script.
      goPublic.Script.RecordScript()
   End Sub
#End Region

#Region " REDRAW MAP "

   Private Sub ZoomMapToolBarMenu_SelectClicked(sender As Object, e As EventArgs)
      ' The sender's Tag holds the description text of the View menu command that should run.
      ExecuteMenuCommand(goPublic.FindMenuCommand(mnuMainView, CStr(sender.Tag)), e)
   End Sub


#End Region

#Region " OPTIONS MENU "

   ''' <summary>
   ''' Each status bar shortcut panel shows its option as normal text when on and as dimmed text
   ''' when off. The toggle handlers call this after each change to keep the panels in step.
   ''' </summary>
   Public Sub SetStatusBarShortcuts()
      SetStatusPanelColor(sbarARP, goPublic.Settings.AutoRenamePointsAfterEdit)
      SetStatusPanelColor(sbarCL, goPublic.MapScreen.CrossLines)
      SetStatusPanelColor(sbarMAG, goPublic.MapScreen.UseMagnifier)
      SetStatusPanelColor(sbarPP, goPublic.MapScreen.UseInPicture)
      SetStatusPanelColor(sbarSMC, goPublic.MapScreen.SyncMouseToColor)
      SetStatusPanelColor(sbarMR, goPublic.MapScreen.MapRulerEnabled)
      SetStatusPanelColor(sbarRF, goPublic.MapScreen.ReliefEnabled)
      SetStatusPanelColor(sbarOSG, goPublic.MapScreen.OSGridEnabled)
   End Sub

   Private Sub SetStatusPanelColor(Panel As StatusPanel, Enabled As Boolean)
      If Enabled Then
         Panel.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
      Else
         Panel.ForeColor = Color.FromKnownColor(KnownColor.ControlDark)
      End If
   End Sub

   Private Sub sbarXY_MouseUp(sender As Object, e As MouseEventArgs) Handles sbarX.MouseUp, sbarY.MouseUp
      ' A right click on the X or Y panel opens the coordinate-system menu at the click point,
      ' converted from panel coordinates to screen coordinates.
      If e.Button = MouseButtons.Right Then mnuDispCrdSys.TrackPopup(sender.PointToScreen(New System.Drawing.Point(e.X, e.Y)))
   End Sub

   Private Sub sbarAltitude_MouseUp(sender As Object, e As MouseEventArgs) Handles sbarZ.MouseUp
      If e.Button = MouseButtons.Right Then mnuDisplayAltitude.TrackPopup(sender.PointToScreen(New System.Drawing.Point(e.X, e.Y)))
   End Sub

   Private Sub sbarARP_Click(sender As Object, e As EventArgs) Handles sbarARP.Click
      ' The setting is toggled in goPublic.Settings, while CrossLines below is toggled on the map
      ' screen. Both refresh every shortcut panel.
      goPublic.Settings.AutoRenamePointsAfterEdit = Not goPublic.Settings.AutoRenamePointsAfterEdit
      SetStatusBarShortcuts()
   End Sub

   Private Sub sbarCL_Click(sender As Object, e As EventArgs) Handles sbarCL.Click
      goPublic.MapScreen.CrossLines = Not goPublic.MapScreen.CrossLines
      SetStatusBarShortcuts()
   End Sub

#End Region

End Class
