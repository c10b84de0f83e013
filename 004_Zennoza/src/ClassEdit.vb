' Manages the edit commands and undo history for the project. It keeps the enabled state of cut,
' copy, paste, delete, undo and redo, and shows that state on the main menu and toolbar buttons.
' Edit actions are passed on to the form that holds EditControl. Each history snapshot writes
' Groups to a temporary file and adds a cHistory item to the explorer's history list, and
' mCommandIndex marks the current item. Undo and Redo move that index, and GetHistory then reloads
' Groups from the snapshot file and redraws the views.
Imports Crownwood.DotNetMagic.Controls
Imports Crownwood.DotNetMagic.Forms
Imports Crownwood.DotNetMagic.Docking
Imports Crownwood.DotNetMagic.Common
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports System.Math

Public Class cEdit
  Public PasteEnabled As Boolean = False
  Public EditControl As System.Windows.Forms.Control = Nothing
  ''' <summary>
  ''' Created in New and emptied and released in Dispose.
  ''' </summary>
  Public ProjectClipboard As ArrayList = Nothing
  ''' <summary>
  ''' These flags record the last state passed to EnableUndoRedo and EnableEdit, and Action checks
  ''' them before it runs a command.
  ''' </summary>
  Private mUndoEnabled As Boolean = False
  Private mRedoEnabled As Boolean = False
  Private mCutEnabled As Boolean = False
  Private mCopyEnabled As Boolean = False
  Private mPasteEnabled As Boolean = False
  Private mDeleteEnabled As Boolean = False

  ''' <summary>
  ''' Holds the position of the current snapshot in lstHistory, or -1 when no snapshot has been
  ''' recorded since the last reset.
  ''' </summary>
  Private mCommandIndex As Integer = -1

  Public Sub New()
    ProjectClipboard = New ArrayList
  End Sub
  ''' <summary>
  ''' Deletes the snapshot files before it releases the clipboard list.
  ''' </summary>
  Public Sub Dispose()
    ClearHistoryFiles()
    If Not ProjectClipboard Is Nothing Then
      ProjectClipboard.Clear()
      ProjectClipboard = Nothing
    End If
  End Sub
  ''' <summary>
  ''' A menu command that FindMenuCommand cannot find is skipped, while the buttons on the main form
  ''' and on the explorer are always updated.
  ''' </summary>
  Public Sub EnableUndoRedo(ByVal boolUndo As Boolean, ByVal boolRedo As Boolean)
    Dim bc As Crownwood.DotNetMagic.Menus.MenuCommand = Nothing
    bc = FindMenuCommand(frmMain.MainMenu(), MenuConst.MnuEditUndo)
    If Not bc Is Nothing Then bc.Enabled = boolUndo
    bc = FindMenuCommand(frmMain.MainMenu(), MenuConst.MnuEditRedo)
    If Not bc Is Nothing Then bc.Enabled = boolRedo
    frmMain.btnUndo.Enabled = boolUndo
    frmMain.btnRedo.Enabled = boolRedo
    frmMain.fExplorer.btnUndo.Enabled = boolUndo
    frmMain.fExplorer.btnRedo.Enabled = boolRedo
    mUndoEnabled = boolUndo
    mRedoEnabled = boolRedo
  End Sub
  Public Sub EnableEdit(ByVal boolCut As Boolean, ByVal boolCopy As Boolean, ByVal boolPaste As Boolean, ByVal boolDelete As Boolean)
    Dim bc As Crownwood.DotNetMagic.Menus.MenuCommand = Nothing
    bc = FindMenuCommand(frmMain.MainMenu(), MenuConst.MnuEditCut)
    If Not bc Is Nothing Then bc.Enabled = boolCut
    bc = FindMenuCommand(frmMain.MainMenu(), MenuConst.MnuEditCopy)
    If Not bc Is Nothing Then bc.Enabled = boolCopy
    bc = FindMenuCommand(frmMain.MainMenu(), MenuConst.MnuEditPaste)
    If Not bc Is Nothing Then bc.Enabled = boolPaste
    bc = FindMenuCommand(frmMain.MainMenu(), MenuConst.MnuEditDelete)
    If Not bc Is Nothing Then bc.Enabled = boolDelete
    mCutEnabled = boolCut
    mCopyEnabled = boolCopy
    mPasteEnabled = boolPaste
    mDeleteEnabled = boolDelete
  End Sub
  ''' <summary>
  ''' Undo and Redo are handled here. Cut, Copy, Paste and Delete stop when their flag is off, and
  ''' any other value goes straight on to be forwarded.
  ''' </summary>
  Public Sub Action(ByVal a As String)
    Select Case a
      Case Zennoza.Enums.EditTypes.Undo
        If mUndoEnabled Then Undo()
        Exit Sub
      Case Zennoza.Enums.EditTypes.Redo
        If mRedoEnabled Then Redo()
        Exit Sub
      Case Zennoza.Enums.EditTypes.Cut
        If Not mCutEnabled Then Exit Sub
      Case Zennoza.Enums.EditTypes.Copy
        If Not mCopyEnabled Then Exit Sub
      Case Zennoza.Enums.EditTypes.Paste
        If Not mPasteEnabled Then Exit Sub
      Case Zennoza.Enums.EditTypes.Delete
        If Not mDeleteEnabled Then Exit Sub
    End Select
    ' With no edit control, or a control not placed on a form, the action does nothing.
    If EditControl Is Nothing Then Exit Sub
    Dim f As Object = EditControl.FindForm()
    If f Is Nothing Then Exit Sub
    Try
      ' This is a late-bound call, so the host form must expose an Action method taking the
      ' string, and any failure is logged instead of thrown.
      f.Action(a)
    Catch ex As Exception
      goPublic.LogError(goPublic.Script.ToString, goPublic.Script.Name, "cEdit", "Action", "Edit", ex.Message, a + " " + f.ToString, True)
    End Try
  End Sub
  ''' <summary>
  ''' After the files are deleted and the list is cleared, the index is reset to -1 and a single new
  ''' entry is recorded, so the list holds one item at index 0 and undo stays disabled.
  ''' </summary>
  Public Sub ClearHistory()
    frmMain.Cursor = System.Windows.Forms.Cursors.WaitCursor
    SetInfoText(GetLanguageValue(Enums.LanguageItems.Clearing_history), False)
    frmMain.fExplorer.lstHistory.BeginUpdate()
    ClearHistoryFiles()
    mCommandIndex = -1
    frmMain.fExplorer.lstHistory.Items.Clear()
    Edit.RecordHistory(GetLanguageValue(Enums.LanguageItems.Original, "", "", "", "", "", "", ""))
    frmMain.fExplorer.lstHistory.EndUpdate()
    frmMain.fExplorer.lstHistory.Refresh()
    SetInfoText("", True)
    frmMain.Cursor = System.Windows.Forms.Cursors.Default
  End Sub
  ''' <summary>
  ''' Deletes each entry's file and ignores errors, then removes the whole history folder with its
  ''' contents; the list items themselves stay in place.
  ''' </summary>
  Private Sub ClearHistoryFiles()
    Dim ch As cHistory = Nothing
    For i As Integer = 0 To frmMain.fExplorer.lstHistory.Items.Count - 1
      ch = frmMain.fExplorer.lstHistory.Items(i)
      Try
        If System.IO.File.Exists(ch.TempFile) Then System.IO.File.Delete(ch.TempFile)
      Catch ex As Exception
      End Try
    Next
    Dim folder As String = TemporaryFolder() + Script.Folder + "history\"
    If System.IO.Directory.Exists(folder) Then
      System.IO.Directory.Delete(folder, True)
    End If
  End Sub
  Public Sub RecordHistory(ByVal Name As String) 'Save the current Groups collection to history
    If Settings.ProjectHistoryEnabled = False Then Exit Sub
    frmMain.Cursor = System.Windows.Forms.Cursors.WaitCursor
    SetInfoText(GetLanguageValue(Enums.LanguageItems.Saving_history), False)
    frmMain.fExplorer.lstHistory.BeginUpdate()
    Dim ch As cHistory = Nothing
    ' Drops the redo branch by removing entries after the current index, working from the end. For
    ' example, with five items and the index at 2, entries 4 and 3 are removed, and the new
    ' snapshot becomes index 3.
    For i As Integer = frmMain.fExplorer.lstHistory.Items.Count - 1 To mCommandIndex + 1 Step -1
      ch = frmMain.fExplorer.lstHistory.Items(i)
      Try
        If System.IO.File.Exists(ch.TempFile) Then System.IO.File.Delete(ch.TempFile)
      Catch ex As Exception
      End Try
      frmMain.fExplorer.lstHistory.Items.RemoveAt(i)
    Next
    Dim folder As String = TemporaryFolder() + Script.Folder + "history\"
    If Not System.IO.Directory.Exists(folder) Then System.IO.Directory.CreateDirectory(folder)
    Dim itemCount As Integer = frmMain.fExplorer.lstHistory.Items.Count
    ' The file name combines the current tick count with the list size, which keeps names distinct
    ' between snapshots.
    Dim f As String = folder & System.DateTime.Now.Ticks.ToString & "_" & itemCount.ToString
    ProjectToFile(f, Groups)
    ch = New Zennoza.cHistory(Name, f)
    ' Items.Add returns the position of the new item, so the index always points at the snapshot
    ' just recorded.
    mCommandIndex = frmMain.fExplorer.lstHistory.Items.Add(ch)
    frmMain.fExplorer.lstHistory.SelectedIndex = mCommandIndex
    Dim b As Boolean = False
    ' Undo is possible only when an earlier snapshot exists, and a new recording always clears
    ' redo.
    If frmMain.fExplorer.lstHistory.Items.Count > 1 Then b = True
    EnableUndoRedo(b, False)
    If frmMain.fExplorer.lstHistory.Items.Count > 1 Then
      frmMain.fExplorer.btnClear.Enabled = True
    Else
      frmMain.fExplorer.btnClear.Enabled = False
    End If
    frmMain.fExplorer.lstHistory.EndUpdate()
    frmMain.fExplorer.lstHistory.Refresh()
    SetInfoText("", True)
    frmMain.Cursor = System.Windows.Forms.Cursors.Default
  End Sub
  ''' <summary>
  ''' Index must be a valid position in lstHistory. The active map object is deactivated before
  ''' Groups is replaced with the loaded snapshot.
  ''' </summary>
  Public Sub GetHistory(ByVal Index As Integer)
    If Not ActiveMapObject Is Nothing Then ActiveMapObject.Deactivate()
    ActiveMapObject = Nothing
    DrawingActive = False
    mCommandIndex = Index
    frmMain.fExplorer.lstHistory.SelectedIndex = mCommandIndex
    Dim ch As cHistory = frmMain.fExplorer.lstHistory.Items(mCommandIndex)
    Groups = FileToProject(ch.TempFile, Script.BuildInt)
    frmMain.fExplorer.PopulateProject("", True)
    RedrawScreen(False, True, True, False, True)

    ' The profile window is redrawn only if it is loaded.
    Dim prof As frmProfile = frmMain.GetLoadedForm("frmProfile")
    If Not prof Is Nothing Then prof.RedrawProfile(True, True)

    Dim boolu As Boolean = True
    Dim boolr As Boolean = True
    ' For example, with three items and index 1, both undo and redo are enabled; at index 0 undo
    ' is off, and at index 2 redo is off.
    If mCommandIndex <= 0 Then boolu = False
    If mCommandIndex >= frmMain.fExplorer.lstHistory.Items.Count - 1 Then boolr = False
    EnableUndoRedo(boolu, boolr)
  End Sub
  Private Sub Undo()
    frmMain.Cursor = System.Windows.Forms.Cursors.WaitCursor
    SetInfoText(GetLanguageValue(Enums.LanguageItems.Undoing), False)
    ' Action calls this only while undo is enabled, and that flag is false at index 0, so the new
    ' index is never negative.
    mCommandIndex -= 1

    GetHistory(mCommandIndex)

    SetInfoText("", True)
    frmMain.Cursor = System.Windows.Forms.Cursors.Default
  End Sub
  Private Sub Redo()
    frmMain.Cursor = System.Windows.Forms.Cursors.WaitCursor
    SetInfoText(GetLanguageValue(Enums.LanguageItems.Undoing), False)
    ' This is reached only when redo is enabled, which means the index was below the last item.
    mCommandIndex += 1
    GetHistory(mCommandIndex)
    SetInfoText("", True)
    frmMain.Cursor = System.Windows.Forms.Cursors.Default
  End Sub

  Public ReadOnly Property UndoEnabled As Boolean
    Get
      Return mUndoEnabled
    End Get
  End Property
  Public ReadOnly Property RedoEnabled As Boolean
    Get
      Return mRedoEnabled
    End Get
  End Property
End Class
''' <summary>
''' Serves as one entry in the history list box, pairing the display name with its snapshot file;
''' ToString supplies the text the list shows.
''' </summary>
Public Class cHistory
  Private mName As String
  Private mTempFile As String
  Public Sub New(ByVal Name As String, ByVal TempFile As String)
    mName = Name
    mTempFile = TempFile
  End Sub
  Public Overrides Function ToString() As String
    Return mName
  End Function
  Public Property Name As String
    Get
      Return mName
    End Get
    Set(ByVal value As String)
      mName = value
    End Set
  End Property
  Public Property TempFile As String
    Get
      Return mTempFile
    End Get
    Set(ByVal value As String)
      mTempFile = value
    End Set
  End Property
End Class
