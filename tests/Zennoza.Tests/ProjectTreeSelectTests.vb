Imports Crownwood.DotNetMagic2005.Controls

Public Class ProjectTreeSelectTests

    ''' <summary>Selecting a layer's node in the project tree puts the layer into the selection and the property grid.</summary>
    <Fact>
    Public Sub SelectingALayerNodeFillsThePropertyGrid()
        Dim P = BehindTheGate.Start()
        Dim f As Form = P.GetMainForm()
        If Not f.Visible Then f.Show()
        Dim explorer As Form = CType(f, Object).fExplorer
        Dim tree = CType(explorer.Controls.Find("treeProject", True)(0), TreeControl)
        Dim grid = CType(explorer.Controls.Find("propProject", True)(0), PropertyGrid)
        Dim layer As Zennoza.cLayer = CType(P.Groups(0), Zennoza.cGroup).Layers(0)

        tree.SelectedNode = layer.ProjectNode

        Assert.Same(layer, grid.SelectedObject)
        Assert.Contains(layer, P.SelectionProject.Cast(Of Object))
        Assert.True(layer.Selected)
    End Sub

End Class
