' A tool window that lists the tiles of a mobile export document, lets the user add, remove and
' rename them, moves or marks the map on a chosen tile, and runs or cancels the export.
' MobileDocument must be assigned before the form loads, because the load handler reads its
' ExportLayer to fill the list. Each edit calls a MobileDocument method and then DisplayTiles
' rebuilds the list from ExportLayer.MapObjects and chooses the item to select. Loading the form
' turns goPublic.MobileActive on, and closing it disposes the document and turns the flag off, so
' these two events bracket mobile mode.
Imports PRJ_MAIN

Public Class frmMobileToolbar

    ''' <summary>The tiles' bounds are in WGS84 (coordinate system 100).</summary>
    Private Enum MapProjections
        Projection_WGS84 = 100
    End Enum

    ''' <summary>
    ''' Load, the tile buttons, export and FormClosed all use this without a null check; only the
    ''' checkbox handler tests it for Nothing.
    ''' </summary>
    Public MobileDocument As cMobileDocument = Nothing

    ' Indica se sono attivi i valori che sono stati settati come permessi dal documento corrente ...
    Public AllowShowAll As Boolean = False
    Public AllowHideAll As Boolean = False

    Public ReceiveMapMessages As Boolean = False
    Public ReceiveDrawMessages As Boolean = False
    Public ReceiveSystemMessages As Boolean = False

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Double buffering with user and WM_PAINT-only painting lets the form draw in one pass,
        ' which reduces flicker.
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    <System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
   Protected Overrides Sub WndProc(ByRef m As Message)
        ' Every window message goes to frmMain.ProcessWindowMessage first and then to the normal
        ' form handling.
        frmMain.ProcessWindowMessage(Me, m)
        MyBase.WndProc(m)
    End Sub

    <System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal KeyData As System.Windows.Forms.Keys) As Boolean
        ' No value is assigned to the result, so the function returns False and the key is not
        ' reported as handled here.
        frmMain.ProcessKeyborad(Me, msg, KeyData)
    End Function

    Public Sub PrepareEdit()

        ' Forza l'edit di un solo ogetto ...
        goPublic.Edit.EnableEdit(False, False, False, False)

    End Sub

    Private Sub DisplayTexts()

        Me.Text = goPublic.GetLanguageValue(943)
        btnExport.Text = goPublic.GetLanguageValue(944)
        btnExport.Tooltip = goPublic.GetLanguageValue(944)

        btnAddTile.Tooltip = goPublic.GetLanguageValue(945)
        btnRemoveTile.Tooltip = goPublic.GetLanguageValue(946)
        btnRenameTile.Tooltip = goPublic.GetLanguageValue(956)
        btnCancel.Text = goPublic.GetLanguageValue(374)
        btnCancel.Tooltip = goPublic.GetLanguageValue(374)
        chkMoveAll.Text = goPublic.GetLanguageValue(1320)

    End Sub

    ''' <summary>
    ''' Rebuilds the list from the export layer and selects the position that equals selectedindex.
    ''' If nothing matches, index stays 0, so the first tile is selected. For example, with three
    ''' tiles and selectedindex -1 or 5, tile 0 is chosen. Changing the selection raises
    ''' SelectedIndexChanged, so DoSelected draws a cross on that tile.
    ''' </summary>
    Private Sub DisplayTiles(ByVal selectedindex As Integer)

        lstTiles.Items.Clear()

        Dim myarea As cArea = Nothing
        Dim index As Integer = 0
        For i As Integer = 0 To MobileDocument.ExportLayer.MapObjects.Count - 1
            myarea = MobileDocument.ExportLayer.MapObjects.Item(i)
            lstTiles.Items.Add(myarea)

            If selectedindex = i Then
                index = i
            End If
        Next

        ' With an empty list, index 0 fails the Count test, so no selection is set.
        If index >= 0 And index < lstTiles.Items.Count Then
            lstTiles.SelectedIndex = index
        End If

        If lstTiles.Items.Count > 0 Then
            btnExport.Enabled = True
        Else
            btnExport.Enabled = False
        End If

    End Sub

    Private Sub DoSelect(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstTiles.DoubleClick
        If lstTiles.SelectedItem Is Nothing Then
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor
        Dim myarea As cArea = lstTiles.SelectedItem
        ' The tile centre is the midpoint of its bounds. For example, longitudes 10 and 12 give
        ' 11, and latitudes 44 and 46 give 45.
        Dim longit_center As Double = (myarea.Bounds.Longitude_Min + myarea.Bounds.Longitude_Max) / 2
        Dim latit_center As Double = (myarea.Bounds.Latitude_Min + myarea.Bounds.Latitude_Max) / 2
        ' The bounds are WGS84 degrees, so code 100 is passed along with the centre.
        goPublic.CenterMap(MapProjections.Projection_WGS84, longit_center, latit_center, True)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' A single selection only marks the tile with a cross; the map is recentred only on a double
    ''' click.
    ''' </summary>
    Private Sub DoSelected(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstTiles.SelectedIndexChanged
        If lstTiles.SelectedItem Is Nothing Then
            Exit Sub
        End If

        Dim myarea As cArea = lstTiles.SelectedItem
        Dim longit_center As Double = (myarea.Bounds.Longitude_Min + myarea.Bounds.Longitude_Max) / 2
        Dim latit_center As Double = (myarea.Bounds.Latitude_Min + myarea.Bounds.Latitude_Max) / 2
        goPublic.DrawCross(MapProjections.Projection_WGS84, longit_center, latit_center)
    End Sub

    Private Sub btnAddTile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddTile.Click
        frmMain.Cursor = Cursors.WaitCursor
        goPublic.SetInfoText(goPublic.GetLanguageValue(949))
        ' AddTile returns the position of the new tile, so the refreshed list selects it.
        Dim newIndex As Integer = MobileDocument.AddTile()
        DisplayTiles(newIndex)
        goPublic.SetInfoText("")
        frmMain.Cursor = Cursors.Default
    End Sub

    Private Sub btnRemoveTile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveTile.Click

        If lstTiles.SelectedIndex < 0 Then
            MessageBox.Show(goPublic.GetLanguageValue(951), goPublic.Script + goPublic.GetLanguageValue(952), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        ' At least one tile must remain, so removal is refused while the list holds fewer than
        ' two.
        If lstTiles.Items.Count < 2 Then
            MessageBox.Show(goPublic.GetLanguageValue(953), goPublic.Script + goPublic.GetLanguageValue(952), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        Dim risp As System.Windows.Forms.DialogResult = MessageBox.Show(goPublic.GetLanguageValue(954, lstTiles.SelectedItem.ToString()), goPublic.Script + goPublic.GetLanguageValue(952), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
        If (risp <> DialogResult.Yes) Then
            Exit Sub
        End If

        frmMain.Cursor = Cursors.WaitCursor
        goPublic.SetInfoText(goPublic.GetLanguageValue(950))
        MobileDocument.RemoveTile(lstTiles.SelectedIndex)
        ' The list has not been rebuilt yet, so SelectedIndex still gives the removed position and
        ' the tile before it is selected. Removing tile 0 passes -1, which DisplayTiles turns into
        ' the first tile.
        DisplayTiles(lstTiles.SelectedIndex - 1)
        goPublic.SetInfoText("")
        frmMain.Cursor = Cursors.Default

    End Sub

    Private Sub btnRenameTile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRenameTile.Click

        If lstTiles.SelectedIndex < 0 Then
            MessageBox.Show(goPublic.GetLanguageValue(951), goPublic.Script + goPublic.GetLanguageValue(1077), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        Dim tname As String = MobileDocument.GetTileName(lstTiles.SelectedIndex)
        Dim nName As String = InputBox(goPublic.GetLanguageValue(1078), goPublic.Script + goPublic.GetLanguageValue(1077), tname)
        ' InputBox returns an empty string both when the user cancels and when the field is
        ' cleared, so both cases leave the name unchanged.
        If nName = "" Then
            Exit Sub
        End If


        frmMain.Cursor = Cursors.WaitCursor
        MobileDocument.RenameTile(lstTiles.SelectedIndex, nName)
        ' The list is rebuilt so the new name shows, and the same position is selected again.
        DisplayTiles(lstTiles.SelectedIndex)
        frmMain.Cursor = Cursors.Default

    End Sub

    Private Sub frmFind_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DisplayTexts()
        ' -1 matches no position, so the first tile, if any, is selected and marked.
        DisplayTiles(-1)
        Me.Left = 20
        Me.Top = 120

        ' Imposta modo mobile !
        chkMoveAll.Checked = True
        goPublic.MobileActive = True
    End Sub

    Private Sub frmMobileToolbar_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' This runs on every close, after a successful export, after a confirmed cancel or when
        ' the window is closed directly.
        MobileDocument.Dispose(True)

        ' Imposta modo mobile !
        goPublic.MobileActive = False
    End Sub

    Private Sub chkMoveAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMoveAll.CheckedChanged
        If MobileDocument Is Nothing Then Exit Sub

        MobileDocument.MoveAllTiles = chkMoveAll.Checked
    End Sub

    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        ' The window closes only when Export returns True; otherwise it stays open and the tiles
        ' are kept.
        If MobileDocument.Export() Then Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Button2 (No) is the default, so pressing Enter does not discard the work.
        Dim result As System.Windows.Forms.DialogResult = MessageBox.Show(goPublic.GetLanguageValue(940), goPublic.Script + goPublic.GetLanguageValue(941), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
        If result = Windows.Forms.DialogResult.Yes Then
            Me.Close()
        End If
    End Sub

    Private Sub tbarMobile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbarMobile.Load

    End Sub
End Class
