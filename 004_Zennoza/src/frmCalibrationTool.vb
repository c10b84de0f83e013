''' <summary>
''' Places a scanned map image on the map from two reference points. The user opens the image,
''' clicks a point on it (its pixel goes to numPts1X/Y or numPts2X/Y, as rbPts1 or rbPts2 is
''' checked) and types its coordinates (txtPts1X/Y, txtPts2X/Y, in the system of cmbInputCrdSys;
''' the map's right-click menu can fill them from the map). While chkPreview is checked, cPublic
''' draws the calibrated image on the map (DrawUserMaps) after every change. OK adds it as a user
''' map. Only one calibration tool is open at a time (cPublic.CalibrationToolActive).
''' </summary>
Public Class frmCalibrationTool

    ''' <summary>The map image being calibrated, Nothing until one is opened.</summary>
    Public Map As Bitmap = Nothing
    Public MapFile As String = ""
    ''' <summary>Set once the user map is made, so the preview is no longer drawn.</summary>
    Public OkClicked As Boolean = False

    Private mLoading As Boolean = True

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub frmCalibrationTool_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        mLoading = True
        goPublic.CalibrationToolActive = True
        Me.Text = goPublic.GetLanguageValue(1228, "", "", "", "", "", "", "")
        btnOK.Text = goPublic.GetLanguageValue(384, "", "", "", "", "", "", "")
        btnCancel.Text = goPublic.GetLanguageValue(374, "", "", "", "", "", "", "")
        FillCrdSys(cmbMapProjection, goPublic.MapScreen.CrdSysId)
        FillCrdSys(cmbInputCrdSys, goPublic.MapScreen.DisplayCrdSysId)
        Dim L, T, W, H As Integer
        If goPublic.Settings.LoadFormSettings(Me, L, T, W, H) Then
            Me.Left = L
            Me.Top = T
        Else
            Me.Left = 100
            Me.Top = 100
        End If
        mLoading = False
        ShowCrdSysNames()
    End Sub

    Private Sub frmCalibrationTool_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        goPublic.CalibrationToolActive = False
        goPublic.CalibrationToolForm = Nothing
        picImage.Image = Nothing
        If Map IsNot Nothing Then Map.Dispose()
        Map = Nothing
        ' Removes the preview from the map.
        goPublic.RedrawScreen(True, False, False, False, True)
    End Sub

    ''' <summary>The coordinate systems of the display menu, as frmImportMapImage lists them.</summary>
    Private Sub FillCrdSys(ByVal cmb As ComboBox, ByVal SelectedId As Integer)
        cmb.Items.Clear()
        Dim Selected As Integer = 0
        For k As Integer = 0 To frmMain.mnuDispCrdSys.MenuCommands.Count - 1
            Dim mc As Crownwood.DotNetMagic.Menus.MenuCommand = frmMain.mnuDispCrdSys.MenuCommands(k)
            If mc.Text = "-" Then Continue For
            If goPublic.GetCoordSysUse(CInt(mc.Description), "") Then
                If mc.Description = SelectedId.ToString Then Selected = cmb.Items.Count
                cmb.Items.Add(New cListItem(mc.Text, mc.Description))
            End If
        Next
        If cmb.Items.Count > 0 Then cmb.SelectedIndex = Selected
    End Sub

    ''' <summary>The axis names of the points' coordinate system; a system without Y names needs only X.</summary>
    Private Sub ShowCrdSysNames()
        If cmbInputCrdSys.SelectedItem Is Nothing Then Exit Sub
        Dim SrsId As Integer = CInt(Val(CType(cmbInputCrdSys.SelectedItem, cListItem).ItemData))
        Dim NameX As String = ""
        Dim NameY As String = ""
        goPublic.GetCoordSysName(goPublic.CoordSysNameKey(SrsId), NameX, NameY)
        lbNameX.Text = NameX
        lbNameY.Text = NameY
        txtPts1Y.Enabled = (NameY <> "")
        txtPts2Y.Enabled = (NameY <> "")
    End Sub

    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        Dim dlg As New OpenFileDialog
        dlg.Title = btnOpen.Text
        dlg.Filter = "Images|*.bmp;*.gif;*.jpg;*.jpeg;*.png;*.tif;*.tiff|*.*|*.*"
        dlg.InitialDirectory = goPublic.Settings.LastFolderCalibrationTool
        dlg.RestoreDirectory = Not IO.Directory.Exists(goPublic.Settings.LastFolderCalibrationTool)
        If dlg.ShowDialog(Me) = DialogResult.OK Then
            goPublic.Settings.LastFolderCalibrationTool = IO.Path.GetDirectoryName(dlg.FileName)
            Try
                ' A copy, so the file is not kept open.
                Using img As Image = Image.FromFile(dlg.FileName)
                    If Map IsNot Nothing Then Map.Dispose()
                    Map = New Bitmap(img)
                End Using
                MapFile = dlg.FileName
                numPts1X.Maximum = Map.Width : numPts2X.Maximum = Map.Width
                numPts1Y.Maximum = Map.Height : numPts2Y.Maximum = Map.Height
                ShowImage()
                SettingChanged(sender, e)
            Catch ex As Exception
                goPublic.LogError("Zennoza", "", "frmCalibrationTool", "btnOpen_Click", "", ex.Message, dlg.FileName, True)
            End Try
        End If
        dlg.Dispose()
    End Sub

    ''' <summary>The image with the two reference points marked (1 red, 2 blue).</summary>
    Private Sub ShowImage()
        If Map Is Nothing Then Exit Sub
        Dim Shown As New Bitmap(Map)
        Using g As Graphics = Graphics.FromImage(Shown)
            DrawMark(g, Pens.Red, CInt(numPts1X.Value), CInt(numPts1Y.Value))
            DrawMark(g, Pens.Blue, CInt(numPts2X.Value), CInt(numPts2Y.Value))
        End Using
        Dim Old As Image = picImage.Image
        picImage.Image = Shown
        If Old IsNot Nothing Then Old.Dispose()
    End Sub

    Private Sub DrawMark(ByVal g As Graphics, ByVal p As Pen, ByVal x As Integer, ByVal y As Integer)
        g.DrawLine(p, x - 8, y, x + 8, y)
        g.DrawLine(p, x, y - 8, x, y + 8)
        g.DrawEllipse(p, x - 4, y - 4, 8, 8)
    End Sub

    ''' <summary>A click on the image takes that pixel as the checked reference point.</summary>
    Private Sub picImage_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picImage.MouseUp
        If Map Is Nothing Or e.Button <> MouseButtons.Left Then Exit Sub
        Dim x As Integer = Math.Max(0, Math.Min(e.X, Map.Width))
        Dim y As Integer = Math.Max(0, Math.Min(e.Y, Map.Height))
        mLoading = True
        If rbPts1.Checked Then
            numPts1X.Value = x
            numPts1Y.Value = y
        Else
            numPts2X.Value = x
            numPts2Y.Value = y
        End If
        mLoading = False
        ShowImage()
        SettingChanged(sender, e)
    End Sub

    Private Sub cmbInputCrdSys_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbInputCrdSys.SelectedIndexChanged
        If mLoading Then Exit Sub
        ShowCrdSysNames()
        SettingChanged(sender, e)
    End Sub

    Private Sub numPts_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles numPts1X.ValueChanged, numPts1Y.ValueChanged, numPts2X.ValueChanged, numPts2Y.ValueChanged
        If mLoading Then Exit Sub
        ShowImage()
        SettingChanged(sender, e)
    End Sub

    ''' <summary>The preview on the map follows every change.</summary>
    Private Sub SettingChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbMapProjection.SelectedIndexChanged, txtPts1X.TextChanged, txtPts1Y.TextChanged, txtPts2X.TextChanged, txtPts2Y.TextChanged, numOpacity.ValueChanged, chkPreview.CheckedChanged
        If mLoading Then Exit Sub
        If Map Is Nothing Then Exit Sub
        goPublic.RedrawScreen(True, False, False, False, True)
    End Sub

    ''' <summary>
    ''' Calibrates the image as the preview does and adds it as a user map. On a wrong input the
    ''' reason is shown in lbCalibrationInfo and the tool stays open.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If Map Is Nothing Then Exit Sub
        If cmbMapProjection.SelectedItem Is Nothing Or cmbInputCrdSys.SelectedItem Is Nothing Then Exit Sub
        Dim MapPrjType As Integer = CInt(CType(cmbMapProjection.SelectedItem, cListItem).ItemData)
        Dim OriginalCrdSys As Integer = CInt(CType(cmbInputCrdSys.SelectedItem, cListItem).ItemData)
        Dim Pt1X As String = Trim(txtPts1X.Text).Replace(goPublic.DecimalSeparator, ".")
        Dim Pt1Y As String = Trim(txtPts1Y.Text).Replace(goPublic.DecimalSeparator, ".")
        Dim Pt2X As String = Trim(txtPts2X.Text).Replace(goPublic.DecimalSeparator, ".")
        Dim Pt2Y As String = Trim(txtPts2Y.Text).Replace(goPublic.DecimalSeparator, ".")

        Dim e1 As String = ""
        If Not goPublic.ValidateCoordinates(OriginalCrdSys, Pt1X, Pt1Y, lbNameX.Text, lbNameY.Text, e1) Then
            ShowInfo(goPublic.GetLanguageValue(1258, e1, "", "", "", "", "", ""))
            Exit Sub
        End If
        If Not goPublic.ValidateCoordinates(OriginalCrdSys, Pt2X, Pt2Y, lbNameX.Text, lbNameY.Text, e1) Then
            ShowInfo(goPublic.GetLanguageValue(1259, e1, "", "", "", "", "", ""))
            Exit Sub
        End If

        Dim X1, Y1, X2, Y2, X3, Y3, X4, Y4, Xc, Yc As Double
        If Not goPublic.CalibrateUserMap(Map.Width, Map.Height, MapPrjType, OriginalCrdSys, CInt(numPts1X.Value), CInt(numPts1Y.Value), Pt1X, Pt1Y, CInt(numPts2X.Value), CInt(numPts2Y.Value), Pt2X, Pt2Y, X1, Y1, X2, Y2, X3, Y3, X4, Y4, Xc, Yc, e1) Then
            ShowInfo(e1)
            Exit Sub
        End If

        ' The corners in the order the preview draws them (upper left, upper right, lower right,
        ' lower left), in WGS 84 as cUserMap keeps them.
        Dim W(7) As Double
        goPublic.WorldConverter.MathConvert(MapPrjType, 100, X1, Y1, W(0), W(1))
        goPublic.WorldConverter.MathConvert(MapPrjType, 100, X2, Y2, W(2), W(3))
        goPublic.WorldConverter.MathConvert(MapPrjType, 100, X3, Y3, W(4), W(5))
        goPublic.WorldConverter.MathConvert(MapPrjType, 100, X4, Y4, W(6), W(7))

        Dim UserMap As New cUserMap
        If Not UserMap.Initialize(Map, MapFile, W(0), W(1), W(2), W(3), W(4), W(5), W(6), W(7), False) Then
            ShowInfo(goPublic.GetLanguageValue(1111, "", "", "", "", "", "", ""))
            Exit Sub
        End If
        OkClicked = True
        Dim Index As Integer = goPublic.UserMaps.Add(UserMap)
        frmMain.fExplorer.PopulateUserMaps(Index)
        Me.Close()
    End Sub

    Private Sub ShowInfo(ByVal Text As String)
        lbCalibrationInfo.Text = Text
        lbCalibrationInfo.ForeColor = Color.Red
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
