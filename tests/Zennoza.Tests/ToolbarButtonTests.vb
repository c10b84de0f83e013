Imports System.Reflection

Public Class ToolbarButtonTests

    ''' <summary>The toolbar's custom zoom button, clicked in the bar, reaches btnCustomZoom_Click: it toggles custom zoom.</summary>
    <Fact>
    Public Sub CustomZoomButtonTogglesCustomZoom()
        Dim f As Form = BehindTheGate.Start().GetMainForm()
        If Not f.Visible Then f.Show()
        Dim bar = CType(f.Controls.Find("mainBar", False)(0), DevComponents.DotNetBar.Bar)
        Dim button = bar.Items.Cast(Of DevComponents.DotNetBar.BaseItem).First(Function(i) i.Name = "btnCustomZoom")
        ' The bar shows each item as a ToolStrip item; that one is clicked.
        Dim shown = CType(GetType(DevComponents.DotNetBar.BaseItem).GetMethod("GetView", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(button, New Object() {False}), ToolStripItem)
        Assert.Contains(shown, CType(bar, ToolStrip).Items.Cast(Of ToolStripItem))
        Dim wasOn As Boolean = Zennoza.goPublic.CustomZoom

        shown.PerformClick()
        Assert.Equal(Not wasOn, Zennoza.goPublic.CustomZoom)
        Assert.Equal(Not wasOn, CType(button, DevComponents.DotNetBar.ButtonItem).Checked)

        shown.PerformClick()
        Assert.Equal(wasOn, Zennoza.goPublic.CustomZoom)
    End Sub

End Class
