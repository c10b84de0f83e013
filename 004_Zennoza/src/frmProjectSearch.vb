' Implements a find-next search over the project tree. PrepareSearch flattens the visible groups,
' their layers, map objects and segments into one ordered list of tree nodes. Search walks that
' list from a saved position and selects the first node whose text contains the typed string. The
' position field carries over between calls, so each Find Next resumes after the last hit, and
' editing the text starts over from the first node. PrepareSearch must fill the list before Search
' reads it, and holding Escape cancels either pass.
Option Compare Text

Imports Zennoza.Shared

Imports Crownwood.DotNetMagic2005.Controls

Public Class frmProjectSearch

    ''' <summary>
    ''' Nodes are added parent first, then each child in turn, so hits come in the same order as the
    ''' nodes appear in the tree.
    ''' </summary>
    Dim mySearchList As ArrayList
    ''' <summary>
    ''' Index of the next list entry to test; 0 means start from the first node.
    ''' </summary>
    Dim myCnt As Integer = 0

    ''' <summary>
    ''' Returns False if Escape was held while the list was being built; the list then holds only
    ''' the nodes gathered so far.
    ''' </summary>
    Public Function PrepareSearch() As Boolean
        frmMain.Cursor = Cursors.WaitCursor
        goPublic.SetInfoText(goPublic.GetLanguageValue(1191, "", "", "", "", "", "", ""), False)
        Dim cnt As Short = GetAsyncKeyState(Keys.Escape)
        Dim isOk As Boolean = True

        mySearchList = New ArrayList
        myCnt = 0

        Dim group As cGroup
        Dim layer As cLayer
        Dim mapObject As cMapObject

        For Each group In goPublic.Groups
            ' A group that is hidden or has no node is skipped together with all of its layers and
            ' objects.
            If group.VisibleInProject And Not group.ProjectNode Is Nothing Then
                mySearchList.Add(group.ProjectNode)
                For Each layer In group.Layers
                    If Not layer.ProjectNode Is Nothing Then
                        mySearchList.Add(layer.ProjectNode)
                        For Each mapObject In layer.MapObjects
                            If Not mapObject.ProjectNode Is Nothing Then
                                mySearchList.Add(mapObject.ProjectNode)

                                For Each child As cMapObject In mapObject.Segments
                                    If Not child.ProjectNode Is Nothing Then
                                        mySearchList.Add(child.ProjectNode)
                                    End If
                                    ' Escape is checked after each item at every nesting level so
                                    ' a long build stops quickly; the GoTo leaves all the loops at
                                    ' once.
                                    If GetAsyncKeyState(Keys.Escape) < 0 Then
                                        isOk = False
                                        GoTo FinishLoading
                                    End If
                                Next
                            End If
                            If GetAsyncKeyState(Keys.Escape) < 0 Then
                                isOk = False
                                GoTo FinishLoading
                            End If
                        Next
                    End If
                    If GetAsyncKeyState(Keys.Escape) < 0 Then
                        isOk = False
                        GoTo FinishLoading
                    End If
                Next
            End If
            If GetAsyncKeyState(Keys.Escape) < 0 Then
                isOk = False
                GoTo FinishLoading
            End If
        Next
' Runs after both normal completion and cancellation, so the cursor and status text are always
' restored.
FinishLoading:
        goPublic.SetInfoText("", True)
        frmMain.Cursor = Cursors.Default
        Return isOk
    End Function

    Private Sub Search()
        frmMain.Cursor = Cursors.WaitCursor
        goPublic.SetInfoText(goPublic.GetLanguageValue(1190, "", "", "", "", "", "", ""), False)
        Dim cnt As Short = GetAsyncKeyState(Keys.Escape)

        Dim searchText As String = txtSearchText.Text
        Dim isFound As Boolean = False

        Dim node As Node = Nothing

        ' For example, with five nodes and a hit at index 2, myCnt becomes 3 and the next call
        ' starts at index 3. If nothing matches from there, myCnt returns to 0 and the next click
        ' wraps to the start.
        For i As Integer = myCnt To mySearchList.Count - 1
            node = mySearchList.Item(i)
            ' Both sides are uppercased, so the match ignores case. An empty search text cannot
            ' reach this point from the form, because the button and the Enter key are disabled
            ' while the text is empty.
            If InStr(node.Text.ToUpper, searchText.ToUpper) > 0 Then
                isFound = True
                frmMain.fExplorer.treeProject.SelectSameLevel = False
                frmMain.fExplorer.treeProject.SelectedNode = node
                frmMain.fExplorer.treeProject.EnsureDisplayed(node)
                frmMain.fExplorer.treeProject.SelectSameLevel = True
                myCnt = i + 1
                Exit For
            End If
            If GetAsyncKeyState(Keys.Escape) < 0 Then GoTo Cancelled
        Next

        If Not isFound Then
            myCnt = 0
            MessageBox.Show(goPublic.GetLanguageValue(1192, "", "", "", "", "", "", ""), CStr(goPublic.Script.ProgramName + goPublic.GetLanguageValue(1189, "", "", "", "", "", "", "")), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        goPublic.SetInfoText("", True)
        frmMain.Cursor = Cursors.Default

        Exit Sub

' A cancelled search resets the position, so the next search starts from the first node.
Cancelled:
        myCnt = 0
        MessageBox.Show(goPublic.GetLanguageValue(1193, "", "", "", "", "", "", ""), CStr(goPublic.Script.ProgramName + goPublic.GetLanguageValue(1189, "", "", "", "", "", "", "")), MessageBoxButtons.OK, MessageBoxIcon.Information)
        goPublic.SetInfoText("", True)
        frmMain.Cursor = Cursors.Default
    End Sub

    Private Sub ProjectSearch_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Text = goPublic.GetLanguageValue(1186, "", "", "", "", "", "", "")
        lbNameCap.Text = goPublic.GetLanguageValue(1188, "", "", "", "", "", "", "")
        btnFindNext.Text = goPublic.GetLanguageValue(1187, "", "", "", "", "", "", "")
        btnClose.Text = goPublic.GetLanguageValue(215, "", "", "", "", "", "", "")

        btnFindNext.Enabled = False

        goPublic.PrepareFixedSizeFormAutoScroll(Me)

    End Sub

    Private Sub txtSearchText_KeyDown1(ByVal sender As Object, _
                       ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSearchText.KeyDown
        ' Enter acts like the button and only while the button is enabled.
        If (btnFindNext.Enabled) Then
            If e.KeyCode = Keys.Return Then Search()
        End If
    End Sub


    Private Sub txtSearchText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearchText.TextChanged
        If txtSearchText.Text.Length > 0 Then
            btnFindNext.Enabled = True
        Else
            btnFindNext.Enabled = False
        End If
        ' Any change to the text restarts the search from the first node.
        myCnt = 0
    End Sub

    ''' <summary>
    ''' Resets the position in the same way as the search text handler.
    ''' </summary>
    Private Sub txtSearchCat_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        myCnt = 0
    End Sub

    Private Sub btnFindNext_Click(ByVal sender As System.Object, _
                           ByVal e As System.EventArgs) Handles btnFindNext.Click
        Search()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, _
                           ByVal e As System.EventArgs) Handles btnClose.Click
        Close()
    End Sub
End Class
