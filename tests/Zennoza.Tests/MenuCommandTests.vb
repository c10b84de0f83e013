Imports Crownwood.DotNetMagic.Menus

Public Class MenuCommandTests

    ''' <summary>View > status bar, clicked in the menu bar, reaches OnViewMenuClick: the bar and its setting follow.</summary>
    <Fact>
    Public Sub ViewMenuStatusBarCommandHidesAndShowsTheStatusBar()
        Dim f As Form = BehindTheGate.Start().GetMainForm()
        If Not f.Visible Then f.Show()
        Dim menu = CType(f.Controls.Find("mnuMain", False)(0), MenuStrip)
        Dim view = menu.Items.Cast(Of ToolStripItem).First(Function(i) CType(i.Tag, MenuCommand).Description.StartsWith("This includes commands specific to viewing"))
        Dim statusBarItem = CType(view, ToolStripMenuItem).DropDownItems.Cast(Of ToolStripItem).First(Function(i) CType(i.Tag, MenuCommand).Description = "Shows or hides the StatusBar")
        Dim statusBar As Control = f.Controls.Find("sbarMain", False)(0)
        Dim wasVisible As Boolean = statusBar.Visible

        statusBarItem.PerformClick()
        Assert.Equal(Not wasVisible, statusBar.Visible)
        Assert.Equal(Not wasVisible, Zennoza.goPublic.Settings.ViewStatusBar)

        statusBarItem.PerformClick()
        Assert.Equal(wasVisible, statusBar.Visible)
    End Sub

    ''' <summary>Escape, which frmMain takes for the map, is reported as handled and goes no further.</summary>
    <Fact>
    Public Sub KeyTheMainFormTakesIsHandled()
        Dim f As Form = BehindTheGate.Start().GetMainForm()
        If Not f.Visible Then f.Show()
        Zennoza.goPublic.ActiveForm = f
        Dim m As Message = Message.Create(f.Handle, &H100, New IntPtr(Keys.Escape), IntPtr.Zero)
        Assert.True(f.PreProcessMessage(m))
    End Sub

End Class
