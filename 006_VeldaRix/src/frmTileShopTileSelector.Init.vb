Imports System.Xml.XPath

Partial Class frmTileShopTileSelector

    ''' <summary>
    ''' Takes the map chosen in frmTileShopMapSelector and its price data (GetTileShopInfo: price
    ''' per tile, minimum and maximum order, currency) and lists the map's tiles from TileFile:
    ''' /Tiles/Tile with ID, Name, Size (bytes), Free (0 = charged), Active (already bought) and
    ''' Left, Top, Right, Bottom. False when the file cannot be read or lists no tile.
    ''' </summary>
    Public Function Init(ByVal Name As String, ByVal Key As String, ByVal TileFile As String, ByVal Price As Single, ByVal Min As Integer, ByVal Max As Integer, ByVal Unit As String, ByVal TileFolder As String) As Boolean
        MapName = Name
        MapID = Key
        IntIni = TileFolder
        TilePrice = Price
        MinTiles = Min
        MaxTiles = Max
        Currency = Unit
        lstTileList.Items.Clear()
        lstOrderList.Items.Clear()
        Try
            Dim xNav As XPathNavigator = New XPathDocument(TileFile).CreateNavigator()
            For Each xTile As XPathNavigator In xNav.Select("/Tiles/Tile")
                Dim oTile As New TileShopTile
                oTile.ID = TileValue(xTile, "ID")
                oTile.Name = TileValue(xTile, "Name")
                oTile.Info = Val(TileValue(xTile, "Size")).ToString() & vbTab & Val(TileValue(xTile, "Free")).ToString()
                oTile.Active = (TileValue(xTile, "Active").ToLower() = "true")
                oTile.RealPosition = RectangleF.FromLTRB(CSng(Val(TileValue(xTile, "Left"))), CSng(Val(TileValue(xTile, "Top"))), CSng(Val(TileValue(xTile, "Right"))), CSng(Val(TileValue(xTile, "Bottom"))))
                lstTileList.Items.Add(oTile)
            Next
        Catch ex As Exception
            Return False
        End Try
        Return lstTileList.Items.Count > 0
    End Function

    Private Shared Function TileValue(ByVal Tile As XPathNavigator, ByVal Item As String) As String
        Dim xItem As XPathNavigator = Tile.SelectSingleNode(Item)
        If xItem Is Nothing Then Return ""
        Return xItem.Value
    End Function

End Class

''' <summary>
''' One tile of the tile shop as the selector lists it: its order ID, name, Info (size, tab, 0 when
''' charged), whether it was bought before (Active) or is in the order list (Selected), its
''' overlay colour and its place in map coordinates.
''' </summary>
Public Class TileShopTile
    Public ID As String = ""
    Public Name As String = ""
    Public Info As String = "0" & vbTab & "0"
    Public Active As Boolean = False
    Public Selected As Boolean = False
    Public BackColor As Color = Color.Transparent
    Public BackColorAlpha As Integer = 0
    Public NameVisible As Boolean = False
    Public RealPosition As RectangleF = RectangleF.Empty

    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class
