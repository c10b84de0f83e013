Imports System.IO
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The tile shop's two windows as RunTileShop opens them: pick a map, then pick its tiles.
''' </summary>
Public Class TileShopTests

    ''' <summary>
    ''' Besides initializing the script, this points the host's ActiveShop at it, so anything read
    ''' through the host's ActiveShop reaches this same script.
    ''' </summary>
    Private Shared Function StartScript(ByVal Host As JobHost) As Object
        Dim Script As Object = New VeldaRix.cScript()
        Assert.True(CBool(Script.Initialize(Host)))
        Host.ActiveShop = Script
        Return Script
    End Function

    <Fact>
    Public Sub MapSelectorListsTheShopsMapsAndReturnsThePickedOne()
        Dim Host As New JobHost()
        ' RunTileShop hands over the unpacked shop data's folder; Init adds "\TileShopData.xml".
        Dim Folder As String = Directory.CreateDirectory(Path.Combine(Host.AppDataFolder, "shop")).FullName
        ' Joined with a literal backslash rather than Path.Combine, so the name is spelled exactly
        ' as Init builds it.
        File.WriteAllText(Folder & "\TileShopData.xml",
            "<Maps><Map><en>Spain</en><Key>ES</Key><TileFile>es.xml</TileFile><TileFolder>es</TileFolder></Map>" &
            "<Map><en>Portugal</en><Key>PT</Key><TileFile>pt.xml</TileFile><TileFolder>pt</TileFolder></Map></Maps>")
        Dim Picked As String = ""
        Drive(Sub()
                  StartScript(Host)
                  ' Created and shown inside Work so the dialog lives on Drive's STA thread, where
                  ' its modal loop lets Drive's timer answer it.
                  Dim Selector As New VeldaRix.frmTileShopMapSelector
                  Assert.True(Selector.Init(Folder))
                  Assert.Equal(DialogResult.OK, Selector.ShowDialog())
                  Picked = String.Join("|", Selector.MapName, Selector.MapKey, Selector.MapTileFile, Selector.MapTileFolder)
              End Sub,
              Sub(F)
                  Dim Maps As ComboBox = Find(Of ComboBox)(F, "cmbTileShopMap")
                  Assert.Equal({"Spain", "Portugal"}, Maps.Items.Cast(Of Object).Select(Function(m) m.ToString()))
                  ' Index 1 is Portugal, the second map in file order, so its name, key, tile file
                  ' and folder come back as "Portugal|PT|pt.xml|pt".
                  Maps.SelectedIndex = 1
                  Find(Of Button)(F, "btnOK").PerformClick()
              End Sub)
        Assert.Equal("Portugal|PT|pt.xml|pt", Picked)
    End Sub

    <Fact>
    Public Sub TileSelectorPricesThePickedTilesWithinMinimumAndMaximum()
        Dim Host As New JobHost()
        Dim Tiles As String = Path.Combine(Host.AppDataFolder, "pt.xml")
        ' Sizes of 1536, 512 and 1024 bytes give running totals of 1.50, 2.00 and 3.00 KB; Porto's
        ' Free flag keeps it out of the price.
        File.WriteAllText(Tiles, "<Tiles>" &
            "<Tile><ID>4</ID><Name>Lisboa</Name><Size>1536</Size><Free>0</Free></Tile>" &
            "<Tile><ID>7</ID><Name>Porto</Name><Size>512</Size><Free>1</Free></Tile>" &
            "<Tile><ID>9</ID><Name>Faro</Name><Size>1024</Size><Free>0</Free></Tile></Tiles>")
        Dim Steps As New List(Of String)
        Drive(Sub()
                  StartScript(Host)
                  Dim Selector As New VeldaRix.frmTileShopTileSelector
                  ' Price per tile, at least 2 and at most 2 tiles.
                  Assert.True(Selector.Init("Portugal", "PT", Tiles, 2.5F, 2, 2, "EUR", "pt"))
                  ' RunTileShop shows it beside the map window; here it has the thread's message loop.
                  Application.Run(Selector)
              End Sub,
              Sub(F)
                  If Not TypeOf F Is VeldaRix.frmTileShopTileSelector Then
                      ' "Add this tile to the order?"
                      F.DialogResult = DialogResult.Yes
                      Return
                  End If
                  Dim List As ListBox = Find(Of ListBox)(F, "lstTileList")
                  Dim Order As Button = Find(Of Button)(F, "btnContinueToEShop")
                  ' Index 0 is picked three times; the expected sums show that each Add takes the
                  ' picked tile out of the list, so Lisboa, Porto and Faro are added in turn.
                  For Each Tile As Integer In {0, 0, 0}
                      List.SelectedIndex = Tile
                      Find(Of Button)(F, "btnAdd").PerformClick()
                      Steps.Add(Find(Of Label)(F, "lbOrderListCount").Text & " " & Find(Of Label)(F, "lbTotalPrice").Text & " " & Find(Of Label)(F, "lbTotalSize").Text & " " & Order.Enabled)
                  Next
                  ' Closing ends Application.Run, so Work returns and Drive's thread ends.
                  F.Close()
              End Sub)
        ' With minimum and maximum both 2, the order button is enabled only at 2 tiles (False,
        ' True, False), and the total reads 2.50, 2.50, 5.00 because Porto adds nothing.
        Dim Price As Func(Of Single, String) = Function(p) p.ToString("0.00") & " EUR"
        ' Porto is free; the order button needs 2 tiles and allows no more than 2.
        Assert.Equal({"1 " & Price(2.5F) & " 1.50 KB False", "2 " & Price(2.5F) & " 2.00 KB True", "3 " & Price(5.0F) & " 3.00 KB False"}, Steps)
    End Sub

End Class
