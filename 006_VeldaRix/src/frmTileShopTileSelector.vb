''' <summary>
''' Lets the user move map tiles between an available list (lstTileList) and an order list
''' (lstOrderList), either by left-clicking tiles on the map through MapMessage or with the Add and
''' Remove buttons, and then passes the chosen tile IDs to the active shop. Each move asks for
''' confirmation, flips the tile's Selected flag, recolours it, moves the same object from one list
''' box to the other, and calls OnItemStateChange. OnItemStateChange recomputes the count, total
''' size and total price, and enables the continue button only within the MinTiles/MaxTiles limits.
''' Window messages and command keys are forwarded to Host.PluginHost. Closing the form releases
''' MapProvider, redraws the map and makes the shop leave its current state.
''' </summary>
Public Class frmTileShopTileSelector

    Dim MapName As String = ""
    Dim MapID As String = ""
    Dim IntIni As String = ""
    Dim TilePrice As Single = 0
    Dim MinTiles As Integer = 0
    Dim MaxTiles As Integer = 0
    Dim Currency As String = ""
    Dim MapProvider As Object = Nothing
    Dim ParentWindow As Object = Nothing

    ''' <summary>
    ''' Of these public flags only ReceiveMapMessages starts True, which matches the MapMessage
    ''' handler below.
    ''' </summary>
    Public AllowShowAll As Boolean = False
    Public AllowHideAll As Boolean = False
    Public ReceiveMapMessages As Boolean = True
    Public ReceiveDrawMessages As Boolean = False
    Public ReceiveSystemMessages As Boolean = False

    Public Sub New()
        ' Together these three styles make the form paint into an off-screen buffer during
        ' WM_PAINT only, with no separate background erase.
        SetStyle(ControlStyles.DoubleBuffer, True) 'kein Flackern
        SetStyle(ControlStyles.UserPaint, True)
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        InitializeComponent()
    End Sub

    <System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")>
    Protected Overloads Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' The host sees every message before the base class handles it, including messages the
        ' base class would consume.
        Host.PluginHost.WndProc(Me, m)
        MyBase.WndProc(m)
    End Sub

    <System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal KeyData As System.Windows.Forms.Keys) As Boolean
        ' Returning False reports the key as not handled, so normal keystroke dispatch to the
        ' focused control goes on after the host has seen it.
        Host.PluginHost.ProcessCmdKey(Me, msg, KeyData)
        Return False
    End Function

    ''' <summary>
    ''' MouseAction 1 with the left button toggles the tile under the cursor between the two lists.
    ''' MouseAction 2 paints that tile into g. Any other action does nothing.
    ''' </summary>
    Public Sub MapMessage(ByVal MouseAction As Integer, ByVal MouseButton As MouseButtons, ByVal MouseInfo As Object, ByVal g As Graphics)
        Dim TileInfo As Object = Nothing
        Select Case MouseAction
            Case 1
                If MouseButton = Windows.Forms.MouseButtons.Left Then
                    ' A Nothing result means there is no tile at this point, and the click is
                    ' ignored.
                    TileInfo = Host.TileProvider.GetTileInfoAt(ParentWindow, MouseInfo)
                    If TileInfo IsNot Nothing Then
                        Dim DR As DialogResult = DialogResult.No
                        Dim NewIndex As Integer = 0
                        ' For an unselected tile, an active tile gets the warning icon with No as
                        ' the default button, so pressing Enter declines. Inactive tiles default
                        ' to Yes.
                        If TileInfo.Selected = False Then
                            If TileInfo.Active = True Then
                                DR = MessageBox.Show(Host.mGetLanguageString(528, TileInfo.Name), Host.ActiveShop.Name + Host.mGetLanguageString(1141), MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
                            Else
                                DR = MessageBox.Show(Host.mGetLanguageString(1139, TileInfo.Name), Host.ActiveShop.Name + Host.mGetLanguageString(1141), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                            End If
                            If DR = Windows.Forms.DialogResult.Yes Then
                                ' A green overlay at alpha 150 marks the tile on the map as
                                ' ordered.
                                TileInfo.Selected = True
                                TileInfo.BackColor = Color.Green
                                TileInfo.BackColorAlpha = 150
                                ' The same object is removed from one list and added to the other.
                                ' Setting SelectedIndex to the returned index raises
                                ' SelectedIndexChanged, which centres the map preview on the tile.
                                lstTileList.Items.Remove(TileInfo)
                                lstTileList.Refresh()
                                NewIndex = lstOrderList.Items.Add(TileInfo)
                                lstOrderList.SelectedIndex = NewIndex
                                lstOrderList.Refresh()
                                ' Totals are recomputed only after both lists are updated, so the
                                ' new item is counted. RefreshMap then shows the new colour.
                                OnItemStateChange()
                                Host.RefreshMap(False, True, True, False, True)
                            End If
                        Else
                            DR = MessageBox.Show(Host.mGetLanguageString(1140, TileInfo.Name), Host.ActiveShop.Name + Host.mGetLanguageString(1141), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                            If DR = Windows.Forms.DialogResult.Yes Then
                                TileInfo.Selected = False
                                ' On removal, active tiles are cleared to transparent, while
                                ' inactive tiles get a black overlay at alpha 220.
                                If TileInfo.Active = True Then
                                    TileInfo.BackColor = Color.Transparent
                                Else
                                    TileInfo.BackColor = Color.Black
                                    TileInfo.BackColorAlpha = 220
                                End If
                                lstOrderList.Items.Remove(TileInfo)
                                lstOrderList.Refresh()
                                NewIndex = lstTileList.Items.Add(TileInfo)
                                lstTileList.SelectedIndex = NewIndex
                                lstTileList.Refresh()
                                OnItemStateChange()
                                Host.RefreshMap(False, True, True, False, True)
                            End If
                        End If
                    End If
                End If
            Case 2
                'Paint
                TileInfo = Host.TileProvider.GetTileInfoAt(ParentWindow, MouseInfo)
                ' Only the tile under MouseInfo is painted, not the whole layer.
                If TileInfo IsNot Nothing Then TileInfo.Paint(g)
        End Select
    End Sub
    Public Function IsDrawingActive() As Boolean
        Return False
    End Function
    Public Sub PrepareEdit()
        Host.MapLayers.SetFeaturesUnVisible(False, False, False, False)
    End Sub

    Private Sub RefreshLanguage()
        ' Captions come from numbered language strings. The map label uses MapName as it stands.
        Text = Host.mGetLanguageString(1133)

        lbTileList.Text = Host.mGetLanguageString(1137)
        lbOrderList.Text = Host.mGetLanguageString(1138)
        btnContinueToEShop.Text = Host.mGetLanguageString(1136)
        lbMapName.Text = MapName
        lbInfo.Text = Host.mGetLanguageString(1155)

        btnAdd.Text = Host.mGetLanguageString(1144)
        btnRemove.Text = Host.mGetLanguageString(1145)

        lbTilePriceCap.Text = Host.mGetLanguageString(1146)
        lbMinCap.Text = Host.mGetLanguageString(1147)
        lbMaxCap.Text = Host.mGetLanguageString(1148)
        lbOrderListCountCap.Text = Host.mGetLanguageString(1149)
        lbTotalSizeCap.Text = Host.mGetLanguageString(1150)
        lbTotalPriceCap.Text = Host.mGetLanguageString(1151)

        chkShowNames.Text = Host.mGetLanguageString(1154)
    End Sub

    ''' <summary>
    ''' Recomputes every summary label from lstOrderList. Each item's Info is split on tabs: field 0
    ''' adds to the size total, and the item adds TilePrice only when field 1 evaluates to zero.
    ''' Example: TilePrice 2.5 and items "1000\t0", "2000\t1", "500\t0" give a size of 3500 and a
    ''' price of 5.00.
    ''' </summary>
    Private Sub OnItemStateChange()

        ' A price of zero or less shows a language string instead of an amount. A MaxTiles of zero
        ' or less likewise shows a string instead of a limit.
        If TilePrice > 0 Then
            lbTilePrice.Text = TilePrice.ToString("0.00") + " " + Currency
        Else
            lbTilePrice.Text = Host.mGetLanguageString(1152)
        End If
        lbMin.Text = MinTiles.ToString
        If MaxTiles > 0 Then
            lbMax.Text = MaxTiles.ToString
        Else
            lbMax.Text = Host.mGetLanguageString(1153)
        End If

        lbOrderListCount.Text = lstOrderList.Items.Count.ToString

        Dim TotalSize As Long = 0
        Dim TotalPrice As Single = 0
        Dim CurItem As Object = Nothing
        Dim CurInfo() As String = Nothing
        For i As Integer = 0 To lstOrderList.Items.Count - 1
            CurItem = lstOrderList.Items.Item(i)
            CurInfo = Split(CurItem.Info, vbTab)
            ' Val returns 0 for empty or non-numeric text, so such fields add nothing to the size
            ' and count as priced items.
            TotalSize += Val(CurInfo(0))

            If Val(CurInfo(1)) = 0 Then
                TotalPrice += TilePrice
            End If

        Next
        lbTotalSize.Text = WebFileDownloader.FormatFileSize(TotalSize)

        lbTotalPrice.Text = TotalPrice.ToString("0.00") + " " + Currency

        ' Example with MinTiles 2 and MaxTiles 5: 1 item disables the button, 2 to 5 items enable
        ' it, and 6 disable it. With MaxTiles 0 only the minimum applies, and MinTiles 0 enables
        ' it even for an empty list.
        If MaxTiles > 0 Then
            If lstOrderList.Items.Count > MaxTiles Then
                btnContinueToEShop.Enabled = False
            Else
                If lstOrderList.Items.Count >= MinTiles Then
                    btnContinueToEShop.Enabled = True
                Else
                    btnContinueToEShop.Enabled = False
                End If
            End If
        Else
            If lstOrderList.Items.Count >= MinTiles Then
                btnContinueToEShop.Enabled = True
            Else
                btnContinueToEShop.Enabled = False
            End If
        End If
        Refresh()
    End Sub

    ''' <summary>
    ''' Captions come first, then the computed labels, then host activation. The Resize handler is
    ''' called directly so the lists are sized when the form is first shown.
    ''' </summary>
    Private Sub frmTileShopTileSelector_Load(sender As Object, e As EventArgs) Handles Me.Load
        RefreshLanguage()
        OnItemStateChange()
        Host.ActivatePluginWindow(Me)
        frmTileShopTileSelector_Resize(sender, e)
    End Sub

    Private Sub frmTileShopTileSelector_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Each list stretches down to 8 pixels above the control below it. For example,
        ' chkShowNames.Top 400 and lstTileList.Top 40 give a height of 352. Math.Abs keeps the
        ' height positive if the controls overlap.
        lstTileList.Height = Math.Abs(chkShowNames.Top - lstTileList.Top - 8)
        lstOrderList.Height = Math.Abs(lbTilePriceCap.Top - lstOrderList.Top - 8)
    End Sub

    Private Sub frmTileShopTileSelector_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Runs on every close, including after a successful order: it releases the provider,
        ' redraws the map and makes the shop leave its state.
        Host.WindowManager.Release(MapProvider)
        Host.RefreshMap(False, True, True, False, True)
        Host.ActiveShop.ExitCurrentState()
    End Sub

    Private Sub btnContinueToEShop_Click(sender As Object, e As EventArgs) Handles btnContinueToEShop.Click
        ' The button is disabled while the order is submitted, which blocks a second click. It is
        ' re-enabled only when FinishTileOrder returns something other than True.
        btnContinueToEShop.Enabled = False
        Dim str As String = ""
        Dim CurItem As Object = Nothing
        For i As Integer = 0 To lstOrderList.Items.Count - 1
            CurItem = lstOrderList.Items.Item(i)
            ' IDs are joined with a trailing semicolon, and the last one is cut off below. For
            ' example, "12;15;" becomes "12;15". An empty order list yields "".
            str = str + CurItem.ID + ";"
        Next
        If str.Length > 0 Then str = str.Remove(str.Length - 1, 1)
        If Host.ActiveShop.FinishTileOrder(str) = True Then
            Close()
        Else
            btnContinueToEShop.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Repeats the add branch of MapMessage for the tile selected in lstTileList. The button is
    ''' enabled only while that list has a selection.
    ''' </summary>
    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        Dim DR As DialogResult = DialogResult.No
        Dim TileInfo As Object = lstTileList.SelectedItem
        If TileInfo.Active = True Then
            DR = MessageBox.Show(Host.mGetLanguageString(528, TileInfo.Name), Host.ActiveShop.Name + Host.mGetLanguageString(1141), MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
        Else
            DR = MessageBox.Show(Host.mGetLanguageString(1139, TileInfo.Name), Host.ActiveShop.Name + Host.mGetLanguageString(1141), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
        End If
        If DR = Windows.Forms.DialogResult.Yes Then
            TileInfo.Selected = True
            TileInfo.BackColor = Color.Green
            TileInfo.BackColorAlpha = 150
            lstTileList.Items.Remove(TileInfo)
            lstTileList.Refresh()
            Dim NewIndex As Integer = lstOrderList.Items.Add(TileInfo)
            lstOrderList.SelectedIndex = NewIndex
            lstOrderList.Refresh()
            OnItemStateChange()
            Host.RefreshMap(False, True, True, False, True)
        End If
    End Sub

    ''' <summary>
    ''' Repeats the remove branch of MapMessage for the tile selected in lstOrderList. The button is
    ''' enabled only while that list has a selection.
    ''' </summary>
    Private Sub btnRemove_Click(sender As Object, e As EventArgs) Handles btnRemove.Click
        Dim TileInfo As Object = lstOrderList.SelectedItem
        Dim DR As DialogResult = MessageBox.Show(Host.mGetLanguageString(1140, TileInfo.Name), Host.ActiveShop.Name + Host.mGetLanguageString(1141), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
        If DR = Windows.Forms.DialogResult.Yes Then
            TileInfo.Selected = False
            If TileInfo.Active = True Then
                TileInfo.BackColor = Color.Transparent
            Else
                TileInfo.BackColor = Color.Black
                TileInfo.BackColorAlpha = 220
            End If
            lstOrderList.Items.Remove(TileInfo)
            lstOrderList.Refresh()
            Dim NewIndex As Integer = lstTileList.Items.Add(TileInfo)
            lstTileList.SelectedIndex = NewIndex
            lstTileList.Refresh()
            OnItemStateChange()
            Host.RefreshMap(False, True, True, False, True)
        End If
    End Sub

    Private Sub chkShowNames_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowNames.CheckedChanged
        ' Without a parent window there are no map objects to update.
        If ParentWindow Is Nothing = True Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        Dim CurTile As Object = Nothing
        ' Sets NameVisible on every custom object first and redraws the map once at the end,
        ' rather than redrawing per tile.
        For i As Integer = 0 To ParentWindow.CustomObjects.Count - 1
            CurTile = ParentWindow.CustomObjects(i)
            CurTile.NameVisible = chkShowNames.Checked
        Next
        Host.RefreshMap(False, True, True, False, True)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub lstTileList_DoubleClick(sender As Object, e As EventArgs) Handles lstTileList.DoubleClick
        If lstTileList.SelectedItem Is Nothing = True Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        Dim CurTile As Object = lstTileList.SelectedItem
        ' The centre of RealPosition is used. For example, Left 10, Right 20, Top 5 and Bottom 15
        ' give (15, 10). Double-click moves the map through SetMapLocation.
        Dim X As Double = (CurTile.RealPosition.Left + CurTile.RealPosition.Right) / 2
        Dim Y As Double = (CurTile.RealPosition.Top + CurTile.RealPosition.Bottom) / 2
        Host.SetMapLocation(Host.ActiveMap.Window, X, Y, True)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub lstTileList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstTileList.SelectedIndexChanged
        ' btnAdd follows the selection. A single selection only calls ShowMapLocation on the
        ' centre, while a double-click calls SetMapLocation.
        If lstTileList.SelectedItem Is Nothing = True Then
            btnAdd.Enabled = False
        Else
            btnAdd.Enabled = True
            Dim CurTile As Object = lstTileList.SelectedItem
            Dim X As Double = (CurTile.RealPosition.Left + CurTile.RealPosition.Right) / 2
            Dim Y As Double = (CurTile.RealPosition.Top + CurTile.RealPosition.Bottom) / 2
            Host.ShowMapLocation(Host.ActiveMap.Window, X, Y)
        End If
    End Sub

    Private Sub lstOrderList_DoubleClick(sender As Object, e As EventArgs) Handles lstOrderList.DoubleClick
        ' Same centring as lstTileList_DoubleClick, for tiles already in the order.
        If lstOrderList.SelectedItem Is Nothing = True Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        Dim CurTile As Object = lstOrderList.SelectedItem
        Dim X As Double = (CurTile.RealPosition.Left + CurTile.RealPosition.Right) / 2
        Dim Y As Double = (CurTile.RealPosition.Top + CurTile.RealPosition.Bottom) / 2
        Host.SetMapLocation(Host.ActiveMap.Window, X, Y, True)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub lstOrderList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstOrderList.SelectedIndexChanged
        ' btnRemove follows the selection, and the selected tile's centre is shown on the map.
        If lstOrderList.SelectedItem Is Nothing = True Then
            btnRemove.Enabled = False
        Else
            btnRemove.Enabled = True
            Dim CurTile As Object = lstOrderList.SelectedItem
            Dim X As Double = (CurTile.RealPosition.Left + CurTile.RealPosition.Right) / 2
            Dim Y As Double = (CurTile.RealPosition.Top + CurTile.RealPosition.Bottom) / 2
            Host.ShowMapLocation(Host.ActiveMap.Window, X, Y)
        End If
    End Sub
End Class
