''' <summary>
''' Starts the program through BehindTheGate, shows its main form if hidden, and checks controls
''' found by name, the owned explorer window and an empty loaded-map list.
''' </summary>
Public Class StartTests

    ''' <summary>The main window behind the gate: its menus, toolbar, status bar, explorer and an empty map.</summary>
    <Fact>
    Public Sub MainWindowOpensWithMenusToolbarStatusBarExplorerAndAnEmptyMap()
        Dim P = BehindTheGate.Start()
        Dim f As Form = P.GetMainForm()
        If Not f.Visible Then f.Show()
        ' Pending window messages are handled here so the visibility checks below run after the
        ' form has been shown.
        Application.DoEvents()

        Assert.True(f.Visible)
        Dim menu = CType(f.Controls.Find("mnuMain", False)(0), MenuStrip)
        Dim fileMenu = CType(menu.Items(0), ToolStripMenuItem)
        ' Counts are checked as lower bounds, so adding menu or toolbar items won't break the
        ' test.
        Assert.True(fileMenu.DropDownItems.Count > 10)
        Dim bar = CType(f.Controls.Find("mainBar", False)(0), ToolStrip)
        Assert.True(bar.Visible AndAlso bar.Items.Count > 20)
        Assert.True(f.Controls.Find("sbarMain", False)(0).Visible)
        Assert.Contains(f.OwnedForms, Function(o) o.Name = "frmExplorer" AndAlso o.Visible)
        Assert.Equal(0, P.LoadedMaps.Count)
    End Sub

End Class
