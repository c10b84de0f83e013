' Routes keyboard shortcuts and window-activation messages for the main form to application
' commands. WndProc hands each message to ProcessWindowMessage, which reports activation of a form
' to ActiveFormChanged before normal handling continues. ProcessCmdKey asks ProcessKeyborad first.
' Most shortcuts look up a MenuCommand by constant in a menu or pop-out and call that menu's
' handler with it, as if it had been clicked, while map navigation keys act directly on goPublic
' or this form. A key that ProcessKeyborad reports handled never reaches MyBase.ProcessCmdKey.
Option Explicit On

Imports DevComponents.DotNetBar
Imports System.Windows.Forms
Imports DevComponents.DotNetBar.Rendering

Imports Crownwood.DotNetMagic.Common
Imports Crownwood.DotNetMagic.Controls
Imports Crownwood.DotNetMagic.Docking
Imports Crownwood.DotNetMagic.Menus
Imports System.Runtime.InteropServices.Marshal
Imports PixTwixLib.PixTwix

Imports Zennoza.GlobalSharedData.HelperFunctions
Imports Zennoza.Quo2ModuleOpenNetCF
Imports NETAPI.HelperFunctions

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Keyboard and Command Key Processing"
    '***************************************************************************
    'Windows Messages Processing Functions
    '***************************************************************************
    <System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")>
    Protected Overrides Sub WndProc(ByRef m As Message)

        ' Runs before MyBase.WndProc, so activation is reported first; the message is then always
        ' passed on to the base handler.
        ProcessWindowMessage(Me, m)

        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' Takes the form as a parameter so that the form passed in is the one reported as activated;
    ''' only WM_ACTIVATE is examined and every other message is left alone here.
    ''' </summary>
    Public Sub ProcessWindowMessage(ByVal SenderForm As Form, ByRef m As Message)

        Select Case m.Msg

            ' WParam 1 or 2 means the window was activated, by any means or by a mouse click; 0
            ' means it lost activation, which matches a case with no body, so nothing is done.
            Case &H6  'WM_ACTIVATE
                Select Case m.WParam.ToInt32
                    Case 0  ' WA_INACTIVE
                    Case 1, 2  ' WA_ACTIVE, WA_CLICKACTIVE
                        ActiveFormChanged(SenderForm)
                End Select
        End Select
    End Sub
    '***************************************************************************
    'Keyboard/CommandKey Processing
    '***************************************************************************
    ' This is the master function to process command keys for all problems
    <System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal KeyData As Keys) As Boolean

        ' A True result means the key was consumed, so the base class and the focused control
        ' never process it; False lets the standard command-key handling run.
        If ProcessKeyborad(Me, msg, KeyData) Then Return True
        Return MyBase.ProcessCmdKey(msg, KeyData)

    End Function

    ''' <summary>
    ''' The first block runs whichever form is active, as long as CommonFunctionsEnabled. The second
    ''' block runs only when this form is active. No key appears in both blocks, so a key press does
    ''' at most one thing. True when either block took the key.
    ''' </summary>
    Public Function ProcessKeyborad(ByVal SenderForm As Form, ByRef msg As Message, ByVal KeyData As Keys) As Boolean

        ' Starts False so that, when CommonFunctionsEnabled is off, only the second block can
        ' claim the key.
        Dim Handled As Boolean = False
        If CommonFunctionsEnabled Then
            Dim aMenu As MenuCommand
            ' Assumed True up front and reset only by Case Else, so every listed key counts as
            ' handled even when its action does nothing, such as F2 outside the explorer tree or
            ' F12 while the application is locked.
            Handled = True

            Select Case KeyData
                Case Keys.Control Or Keys.N
                    ' Each shortcut finds its MenuCommand by constant and calls the menu's click
                    ' handler with Nothing as the event args, so keyboard and menu share one code
                    ' path.
                    aMenu = FindMenuCommand(menuControl, MenuConst.FileNew)
                    MenuBarMainCommand(aMenu, Nothing)

                Case Keys.Control Or Keys.O
                    aMenu = FindMenuCommand(menuControl, MenuConst.FileOpen)
                    MenuBarMainCommand(aMenu, Nothing)

                ' KeyData holds the key plus all modifiers and Select Case matches exact values,
                ' so Ctrl+O and Ctrl+Shift+O reach different cases.
                Case Keys.Control Or Keys.Shift Or Keys.O
                    aMenu = FindMenuCommand(menuControl, MenuConst.FileOpenImage)
                    MenuBarMainCommand(aMenu, Nothing)

                Case Keys.Control Or Keys.S
                    aMenu = FindMenuCommand(menuControl, MenuConst.FileSave)
                    MenuBarMainCommand(aMenu, Nothing)

                Case Keys.Control Or Keys.P
                    aMenu = FindMenuCommand(menuControl, MenuConst.PrintDocument)
                    MenuBarMainCommand(aMenu, Nothing)

                Case Keys.Control Or Keys.Shift Or Keys.A
                    aMenu = FindMenuCommand(menuControl, MenuConst.PrintPreviewAllObjects)
                    MenuBarMainCommand(aMenu, Nothing)

                Case Keys.Control Or Keys.Shift Or Keys.P
                    ' Ctrl+Shift+P calls a routine directly instead of going through a menu
                    ' command.
                    PrintViewArea()
                Case Keys.Control Or Keys.I
                    aMenu = FindMenuCommand(menuControl, MenuConst.ImportCoordinates)
                    MenuBarMainCommand(aMenu, Nothing)
                Case Keys.Control Or Keys.E
                    aMenu = FindMenuCommand(menuControl, MenuConst.ExportCoordinates)
                    MenuBarMainCommand(aMenu, Nothing)
                Case Keys.Control Or Keys.Q
                    aMenu = FindMenuCommand(menuControl, MenuConst.MnuOptions)
                    MenuBarMainCommand(aMenu, Nothing)

                    'Edit Items
                Case Keys.Control Or Keys.Z
                    ' Edit shortcuts look up their commands in MenuEditPopOut and go to
                    ' MenuBarEditMapObjects instead of MenuBarMainCommand.
                    aMenu = FindMenuCommand(MenuEditPopOut, MenuConst.MnuEditUndo)
                    MenuBarEditMapObjects(aMenu, Nothing)
                Case Keys.Control Or Keys.Shift Or Keys.Z
                    aMenu = FindMenuCommand(MenuEditPopOut, MenuConst.MnuEditRedo)
                    MenuBarEditMapObjects(aMenu, Nothing)
                Case Keys.Control Or Keys.X
                    aMenu = FindMenuCommand(MenuEditPopOut, MenuConst.MnuEditCut)
                    MenuBarEditMapObjects(aMenu, Nothing)
                Case Keys.Control Or Keys.C
                    aMenu = FindMenuCommand(MenuEditPopOut, MenuConst.MnuEditCopy)
                    MenuBarEditMapObjects(aMenu, Nothing)
                Case Keys.Control Or Keys.V
                    aMenu = FindMenuCommand(MenuEditPopOut, MenuConst.MnuEditPaste)
                    MenuBarEditMapObjects(aMenu, Nothing)
                Case Keys.Delete
                    aMenu = FindMenuCommand(MenuEditPopOut, MenuConst.MnuEditDelete)
                    MenuBarEditMapObjects(aMenu, Nothing)

                    'Help
                Case Keys.F1
                    aMenu = FindMenuCommand(MenuHelpPopOut, MenuConst.TopicHelp)
                    MenuBarHelp(aMenu, Nothing)

                Case Keys.F2
                    ' Rename starts only when the explorer is the active form, its edit control is
                    ' the tree, and a node is selected; BeginEdit puts that node's label into edit
                    ' mode.
                    If goPublic.ActiveForm Is fExplorer Then
                        If goPublic.Edit.EditControl.Name = mGeog.tvText Then
                            If (fExplorer.treeProject.SelectedNode IsNot Nothing) Then
                                fExplorer.treeProject.SelectedNode.BeginEdit()
                            End If
                        End If
                    End If

                Case Keys.F3
                    aMenu = FindMenuCommand(MenuFunctionPopOut, MenuConst.MnuWindowSearch)
                    MenuBarFunctions(aMenu, Nothing)

                Case Keys.F4
                    ' F4 opens a form through goPublic directly rather than through a menu
                    ' command.
                    goPublic.ShowJumpToCoordinateForm()

                Case Keys.F5
                    aMenu = FindMenuCommand(MenuFunctionPopOut, MenuConst.MnuWindowExplorer)
                    MenuBarFunctions(aMenu, Nothing)

                Case Keys.F9
                    aMenu = FindMenuCommand(MenuFunctionPopOut, MenuConst.MnuWindowNextClosable)
                    MenuBarFunctions(aMenu, Nothing)

                Case Keys.F10
                    aMenu = FindMenuCommand(MenuFunctionPopOut, MenuConst.MnuWindowCloseFocused)
                    MenuBarFunctions(aMenu, Nothing)

                Case Keys.F11
                    aMenu = FindMenuCommand(MenuViewPopOut, MenuConst.MnuViewFullScreen)
                    MenuFunctionsMapView(aMenu, Nothing)

                Case Keys.F12
                    ' Saving is skipped while goPublic reports the application locked; the key is
                    ' still marked handled.
                    If Not goPublic.ApplicationLocked() Then
                        aMenu = FindMenuCommand(MenuEditPopOut, MenuConst.MnuFileSave)
                        MenuBarEditMapObjects(aMenu, Nothing)
                    End If

                Case Else
                    Handled = False
            End Select

        End If

        ' Check whether the primary form is the active form and process key accordingly
        If goPublic.ActiveForm.Name = Me.Name Then

            ' This block runs whether or not the first block ran, and only when the active form's
            ' Name equals this form's Name. CursorStep is the pixel distance for Ctrl+arrow:
            ' Ctrl+Left with the cursor at (100, 50) moves it to (99, 50).
            Dim CursorStep As Integer = 1

            Select Case KeyData
                Case Keys.Left
                    ' Plain arrows pan the map one step per press through goPublic.MoveMap; the
                    ' Ctrl+arrow cases further down move the screen cursor instead.
                    goPublic.MoveMap(mGeog.MoveMapDirection.mdLeft)

                Case Keys.Right
                    goPublic.MoveMap(mGeog.MoveMapDirection.mdRight)

                Case Keys.Up
                    goPublic.MoveMap(mGeog.MoveMapDirection.mdUp)

                Case Keys.Down
                    goPublic.MoveMap(mGeog.MoveMapDirection.mdDown)

                Case Keys.Oemplus
                    ' Passing Nothing for sender and args reuses the zoom button handlers.
                    btnMapZoomIn_Click(Nothing, Nothing)

                Case Keys.OemMinus
                    btnMapZoomOut_Click(Nothing, Nothing)

                Case Keys.Control Or Keys.Left     ' Control Arrow Moves Mouse
                    Cursor.Position = New System.Drawing.Point(Cursor.Position.X - CursorStep, Cursor.Position.Y)

                Case Keys.Control Or Keys.Right
                    Cursor.Position = New System.Drawing.Point(Cursor.Position.X + CursorStep, Cursor.Position.Y)

                Case Keys.Control Or Keys.Up
                    Cursor.Position = New System.Drawing.Point(Cursor.Position.X, Cursor.Position.Y - CursorStep)

                Case Keys.Control Or Keys.Down
                    Cursor.Position = New System.Drawing.Point(Cursor.Position.X, Cursor.Position.Y + CursorStep)

                Case Keys.Escape
                    ' Check for custom zoom , map moves and edits
                    If CustomZoom Then
                        ' Escape cancels custom zoom and a map-object move independently, so one
                        ' press can end both. The flag is cleared before the button, cursor and
                        ' system message are updated, and the message carries the new False value.
                        CustomZoom = False
                        btnCustomZoom.Checked = False
                        SetMapScreenMouseCursor()
                        SendSystemMessage(mGeog.Custom_Zooms, "", CustomZoom)
                    End If

                    'If moving a map object then Escape means cancel
                    If MovingMapObjects Then
                        ' Both move flags are cleared and the pending MoveActionMapObjects list
                        ' emptied before the cursor is reset and ClearRealTimeGraphics is called.
                        MovingMapObjects = False
                        MoveMapObjectsRequest = False
                        MoveActionMapObjects.Clear()
                        SetMapScreenMouseCursor()
                        ClearRealTimeGraphics()
                    End If

                Case Keys.Space
                    ' Space and Ctrl+Space make the same call and differ only in the second
                    ' argument.
                    MapObjectTools.DeactiveActiveMapObject(True, False)

                Case Keys.Control Or Keys.Space
                    MapObjectTools.DeactiveActiveMapObject(True, True)

                Case Else
                    ' A key this block does not list returns the first block's result, so Ctrl+S
                    ' is still reported handled here; any key listed in this block returns True
                    ' below.
                    Return Handled
            End Select
            Return True
        End If
        ' Reached when another form is active, so the result comes from the first block alone.
        Return Handled
    End Function
#End Region

End Class
