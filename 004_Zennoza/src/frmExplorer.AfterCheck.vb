Imports Crownwood.DotNetMagic2005.Controls

Partial Public Class frmExplorer

    ''' <summary>
    ''' The project tree's check handler (its model is treeMaps_AfterCheck): checking a node shows
    ''' its group, layer, map object or segment on the map, unchecking hides it. The objects' Visible
    ''' setters check their own node with SuppressAfterCheckEvent raised, and PopulateProject fills
    ''' the check boxes the same way, so neither comes back here; nor do the checks made while nodes
    ''' are selected one by one (SelectionInProgress).
    ''' </summary>
    Private Sub treeProject_AfterCheck(ByVal sender As TreeControl, ByVal e As NodeEventArgs) Handles treeProject.AfterCheck
        If goPublic.SuppressAfterCheckEvent Or SelectionInProgress Then Exit Sub

        Dim o As Object = GetProjectObject(CStr(e.Node.Key))
        If o Is Nothing Then Exit Sub
        o.Visible = e.Node.Checked
        Me.propProject.Refresh()
        goPublic.RedrawScreen(False, True, True, False, True)
    End Sub

End Class
