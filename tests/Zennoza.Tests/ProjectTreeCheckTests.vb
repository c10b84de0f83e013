Imports Crownwood.DotNetMagic2005.Controls

Public Class ProjectTreeCheckTests

    ''' <summary>Unchecking and checking a layer's node in the project tree hides and shows the layer.</summary>
    <Fact>
    Public Sub CheckingALayerNodeShowsAndHidesTheLayer()
        Dim P = BehindTheGate.Start()
        Dim f As Form = P.GetMainForm()
        ' The main form may be handed back hidden, so it is shown before its explorer tree is
        ' used.
        If Not f.Visible Then f.Show()
        ' fExplorer is reached late-bound through Object. Find searches nested controls, and (0)
        ' takes the first match.
        Dim tree = CType(CType(f, Object).fExplorer.Controls.Find("treeProject", True)(0), TreeControl)
        Dim layer As Zennoza.cLayer = CType(P.Groups(0), Zennoza.cGroup).Layers(0)
        Dim node As Node = layer.ProjectNode
        Assert.True(layer.Visible)

        node.Checked = False
        Assert.False(layer.Visible)

        node.Checked = True
        Assert.True(layer.Visible)
        ' The node belongs to the explorer's tree, so the visibility changes came through that
        ' tree.
        Assert.Same(tree, node.TreeView)
    End Sub

End Class
