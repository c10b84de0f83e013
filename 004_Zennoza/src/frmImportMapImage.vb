' Dialog that registers a raster image as a user map. The caller supplies MapImage and
' MapImageFile. The Load handler localizes the captions, lists the usable coordinate systems and
' tries to prefill the corner coordinates from a companion registration file next to the image.
' Selecting a coordinate system sets axis labels that enable the coordinate boxes and are also
' passed to validation. On OK, Import validates two corner pairs, converts the four corners,
' builds a cUserMap and adds it to UserMaps; the form closes only when that succeeds.
Imports System.IO
Imports Zennoza.Script
Public Class frmImportMapImage
    ''' <summary>
    ''' Must be assigned before the form loads. Its Width and Height turn cell sizes into extents
    ''' when a registration file is read, and it is handed to cUserMap.Initialize on import.
    ''' </summary>
    Public MapImage As Image = Nothing
    ''' <summary>
    ''' Full path of the image, also needed before Load. Its file name goes into the title, and its
    ''' folder and base name locate the companion files.
    ''' </summary>
    Public MapImageFile As String = ""


    Public Sub New()
        ' Double buffering with user painting is switched on before the designer builds the
        ' controls, so the form paints off-screen instead of flickering.
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)

        ' Tento hovor má vnitřní formulář návrhář.
        InitializeComponent()

    End Sub

    Private Sub SetLanguage()
        ' The caption joins a localized title with the bare file name, so MapImageFile must
        ' already be set when this runs.
        Me.Text = GetLanguageValue(1113, "", "", "", "", "", "", "") & " (" & Path.GetFileName(MapImageFile) & ")"
        lbInfo.Text = GetLanguageValue(1114, "", "", "", "", "", "", "")
        lbCrdSys.Text = GetLanguageValue(232, "", "", "", "", "", "", "")
        lbX1Y2.Text = GetLanguageValue(1115, "", "", "", "", "", "", "")
        lbX2Y1.Text = GetLanguageValue(1116, "", "", "", "", "", "", "")
        chkConvertImage.Text = GetLanguageValue(1566, "", "", "", "", "", "", "")

        btnOK.Text = GetLanguageValue(384, "", "", "", "", "", "", "")
        btnCancel.Text = GetLanguageValue(374, "", "", "", "", "", "", "")

    End Sub

    Private Sub FillcmbCrdSys()
        Dim i As Integer = 0
        Dim fndPos As Integer = 0


        cmbCrdSys.Items.Clear()

        ' Entries come from the main form's coordinate-system menu. Separator items are skipped,
        ' and only systems that GetCoordSysUse accepts are listed. The counter i tracks positions
        ' in the combo, not the menu, so fndPos stays correct when items are skipped.
        For k As Integer = 0 To frmMain.mnuDispCrdSys.MenuCommands.Count - 1
            If frmMain.mnuDispCrdSys.MenuCommands.Item(k).Text = "-" Then Continue For
            If GetCoordSysUse(CInt(frmMain.mnuDispCrdSys.MenuCommands(k).Description), "") Then        '70.8.0
                cmbCrdSys.Items.Add(New cListItem(frmMain.mnuDispCrdSys.MenuCommands(k).Text, frmMain.mnuDispCrdSys.MenuCommands(k).Description))
                If frmMain.mnuDispCrdSys.MenuCommands(k).Description = MapScreen.DisplayCrdSysId.ToString Then fndPos = i
                i += 1
            End If
        Next
        ' Falls back to the first entry when the displayed system is not listed. Setting the index
        ' raises SelectedIndexChanged, which sets the axis labels and enables the boxes. With no
        ' listed system, index 0 is out of range and the assignment throws.
        cmbCrdSys.SelectedIndex = fndPos

    End Sub

    ''' <summary>
    ''' Maps the image extension, case-insensitively, to the extension checked for the first
    ''' companion file. For example, .JPEG gives .jpg and .tiff gives .tif, while .png, .gif or any
    ''' unknown extension gives .bmp.
    ''' </summary>
    Private Function NormalizeString(ByVal WhereStr As String) As String
        Select Case WhereStr.ToLower
            Case ".png", ".gif"
                Return ".bmp"
            Case ".tiff", "*.tifs"
                Return ".tif"
            Case ".jpeg"
                Return ".jpg"
            Case ".jpg"
                Return ".jpg"
            Case ".bmp"
                Return ".bmp"
            Case Else
                Return ".bmp"
        End Select
    End Function

    ''' <summary>
    ''' Prefills the four coordinate boxes from a companion file. It first tries a six-line
    ''' registration file (normalized extension, then .map), and only if none was read successfully
    ''' does it try a four-line .saj file. Any read or parse failure is logged and leaves the boxes
    ''' as they were, so the user can still type the values.
    ''' </summary>
    Private Sub CheckForMapRegistrationFile()
        '---------------------------------------------------------------------------
        'check for imgmap-file
        Dim imgmapFileName As String = ""
        Dim registrationFileOk As Boolean = False

        If imgmapFileName = "" Then
            Dim tURL As String = Path.GetDirectoryName(MapImageFile) & "" & Path.GetFileNameWithoutExtension(MapImageFile) & NormalizeString(Path.GetExtension(MapImageFile))
            tURL = goPublic.PrepareFolder(tURL)
            If File.Exists(tURL) Then imgmapFileName = tURL
        End If

        If imgmapFileName = "" Then
            Dim tURL As String = Path.GetDirectoryName(MapImageFile) & "\" & Path.GetFileNameWithoutExtension(MapImageFile) & ".map"
            tURL = goPublic.PrepareFolder(tURL)
            If File.Exists(tURL) Then imgmapFileName = tURL
        End If

        If imgmapFileName <> "" Then
            Try
                Dim rFile As New StreamReader(imgmapFileName)
                ' Lines are read in a fixed order. The local decimal separator is swapped for a
                ' period because Val only accepts a period. A missing line makes ReadLine return
                ' Nothing, so Replace throws into the Catch.
                Dim cellX As Double = Val(rFile.ReadLine.Replace(goPublic.DecimalSeparator, "."))
                Dim rotY As Double = Val(rFile.ReadLine.Replace(goPublic.DecimalSeparator, "."))
                Dim rotX As Double = Val(rFile.ReadLine.Replace(goPublic.DecimalSeparator, "."))
                ' The pixel height is made positive, so a negative or a positive value in the file
                ' gives the same extent.
                Dim cellY As Double = Math.Abs(Val(rFile.ReadLine.Replace(goPublic.DecimalSeparator, ".")))      '2022.04.12
                Dim offsetX As Double = Val(rFile.ReadLine.Replace(goPublic.DecimalSeparator, "."))
                Dim offsetY As Double = Val(rFile.ReadLine.Replace(goPublic.DecimalSeparator, "."))
                rFile.Close()
                rFile.Dispose()

                Dim X1Val As Double = Math.Round(offsetX, 15)
                Dim Y2Val As Double = Math.Round(offsetY, 15)

                ' Each extent is the origin plus the pixel count times the cell size. For example,
                ' offsetX 1000, cellX 2 and a 500-pixel width give X2 = 2000. Likewise, offsetY
                ' 5000, cellY 2 and a 300-pixel height give Y1 = 5000 - 600 = 4400, so Y2 is the
                ' top edge and Y1 the bottom.
                Dim X2Val As Double = Math.Round(offsetX + (MapImage.Width * cellX), 15)
                Dim Y1Val As Double = Math.Round(offsetY - (MapImage.Height * cellY), 15)

                ' Values are shown with a period whatever the local separator, the same form in
                ' which they were read from the file.
                txtX1.Text = X1Val.ToString.Replace(goPublic.DecimalSeparator, ".")
                txtX2.Text = X2Val.ToString.Replace(goPublic.DecimalSeparator, ".")
                txtY1.Text = Y1Val.ToString.Replace(goPublic.DecimalSeparator, ".")
                txtY2.Text = Y2Val.ToString.Replace(goPublic.DecimalSeparator, ".")

                registrationFileOk = True
            Catch ex As Exception
                goPublic.LogError(goPublic.Script.ScriptName, goPublic.Script.ScriptLine, "Zennoza", "frmImportMapImage", "CheckForMapRegistrationFile", ex.Message, imgmapFileName, False)          '70.8.9
                registrationFileOk = False
            End Try
        End If

        ' A successfully read registration file wins; the .saj file is only consulted when none
        ' was found or reading it failed.
        If registrationFileOk Then Exit Sub

        '---------------------------------------------------------------------------
        'check for saj-file
        Dim sajFileName As String = ""
        Dim sajFileOk As Boolean = False


        If sajFileName = "" Then
            Dim tURL As String = Path.GetDirectoryName(MapImageFile) & "\" & Path.GetFileNameWithoutExtension(MapImageFile) & ".saj"
            tURL = goPublic.PrepareFolder(tURL)
            If File.Exists(tURL) Then sajFileName = tURL
        End If

        If sajFileName <> "" Then
            Try
                Dim rFile As New StreamReader(sajFileName)
                Dim txtTL As String = rFile.ReadLine
                Dim txtTR As String = rFile.ReadLine
                Dim txtBL As String = rFile.ReadLine
                Dim txtBR As String = rFile.ReadLine
                rFile.Close()
                rFile.Dispose()

                ' Each of the four lines must contain its corner marker, read in the order TL, TR,
                ' BL, BR. The text after each marker prefix fills X1, X2, Y1 and Y2 respectively.
                ' A file failing this check is logged as an invalid format.
                If txtTL.IndexOf("TL") > -1 And txtBL.IndexOf("BL") > -1 And
            txtTR.IndexOf("TR") > -1 And txtBR.IndexOf("BR") > -1 Then
                    txtX1.Text = txtTL.Replace("TL=", "").Replace(goPublic.DecimalSeparator, ".")
                    txtX2.Text = txtBL.Replace("BL=", "").Replace(goPublic.DecimalSeparator, ".")
                    txtY1.Text = txtTR.Replace("TR=", "").Replace(goPublic.DecimalSeparator, ".")
                    txtY2.Text = txtBR.Replace("BR=", "").Replace(goPublic.DecimalSeparator, ".")
                    sajFileOk = True
                Else
                    LogError(goPublic.Script.ScriptName, goPublic.Script.ScriptLine, "Zennoza", "frmImportMapImage", "CheckForMapRegistrationFile", "Invalid saj file format", sajFileName, False)       '70.5.1.1
                    sajFileOk = False
                End If
            Catch ex As Exception
                LogError(goPublic.Script.ScriptName, goPublic.Script.ScriptLine, "Zennoza", "frmImportMapImage", "CheckForMapRegistrationFile", ex.Message, sajFileName, False)       '70.8.9
                sajFileOk = False
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Returns True only when the map was built and added to UserMaps. Any validation or
    ''' initialization failure shows a message and returns False, leaving the dialog open.
    ''' </summary>
    Private Function Import() As Boolean
        'vrací: zda byl záznam přidán do DB

        frmMain.Cursor = Cursors.WaitCursor
        SetInfoText(GetLanguageValue(1118, "", "", "", "", "", "", ""), False)

        Import = False

        Dim SrsId As Integer = CInt(Val(CType(cmbCrdSys.SelectedItem, cListItem).ItemData))          '70.5
        Dim errMsg As String = ""
        Dim sox1 As String = txtX1.Text
        Dim soy2 As String = txtY2.Text
        ' The X1/Y2 pair is checked first, and the X2/Y1 pair only if it passes, so the message
        ' names the first failing pair through its label. The axis labels set by the
        ' coordinate-system change are passed along as well.
        If Not ValidateCoordinates(SrsId, sox1, soy2, lbX.Text, lbY.Text, errMsg) Then        '70.4.10_03
            LogError(goPublic.Script.ScriptName, goPublic.Script.ScriptLine, "Zennoza", "frmImportMapImage", "Import", errMsg, sox1 & ", " & soy2, False)       '70.5.1.1
            MessageBox.Show(GetLanguageValue(1117, lbX1Y2.Text, errMsg, "", "", "", "", ""), goPublic.Script.ScriptName + GetLanguageValue(1112, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Import = False
        Else
            Dim sox2 As String = txtX2.Text
            Dim soy1 As String = txtY1.Text

            If Not ValidateCoordinates(SrsId, sox2, soy1, lbX.Text, lbY.Text, errMsg) Then        '70.4.10_03
                LogError(goPublic.Script.ScriptName, goPublic.Script.ScriptLine, "Zennoza", "frmImportMapImage", "Import", errMsg, sox2 & ", " & soy1, False)       '70.5.1.1
                MessageBox.Show(GetLanguageValue(1117, lbX2Y1.Text, errMsg, "", "", "", "", ""), goPublic.Script.ScriptName + GetLanguageValue(1112, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Import = False
            Else
                Dim TLX As Double = 0
                Dim TLY As Double = 0
                Dim BRX As Double = 0
                Dim BRY As Double = 0
                Dim TRX As Double = 0
                Dim [TRY] As Double = 0
                Dim BLX As Double = 0
                Dim BLY As Double = 0

                ' Each of the four combinations of X1/X2 with Y1/Y2 is converted separately from
                ' the chosen system into the values handed to cUserMap as corner coordinates.
                WorldConverter.MathConvert(SrsId, 100, sox1, soy2, TLX, TLY)      '70.7
                WorldConverter.MathConvert(SrsId, 100, sox2, soy2, BRX, BRY)        '70.7
                WorldConverter.MathConvert(SrsId, 100, sox2, soy1, TRX, [TRY])        '70.7
                WorldConverter.MathConvert(SrsId, 100, sox1, soy1, BLX, BLY)        '70.7

                Dim MapItem As New cUserMap

                ' chkConvertImage.Checked is passed through to Initialize. Only a successful
                ' Initialize adds the map and redraws the screen.
                If MapItem.Initialize(MapImage, MapImageFile, TLX, TLY, BRX, BRY, TRX, [TRY], BLX, BLY, chkConvertImage.Checked) Then
                    Dim newPos As Integer = UserMaps.Add(MapItem)
                    RedrawScreen(True, False, False, False, True)
                    Import = True
                Else            '70.5_c
                    MessageBox.Show(GetLanguageValue(1111, "", "", "", "", "", "", ""), goPublic.Script.ScriptName + GetLanguageValue(1112, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Error)        '70.4.16_06       '70.5.1.1
                    Import = False
                End If
            End If
        End If

        ' Every branch falls through to here, so the info text and the main form's cursor are
        ' reset after both success and failure.
        SetInfoText("", True)        '70.5
        frmMain.Cursor = Cursors.Default        '70.5

    End Function

    ''' <summary>
    ''' Order matters here. The combo must be filled before prefilling, because its selection
    ''' enables the coordinate boxes and sets the labels that Import later validates with.
    ''' </summary>
    Private Sub frmImportMapImage_Load(sender As Object, e As EventArgs) Handles Me.Load
        SetLanguage()
        FillcmbCrdSys()
        CheckForMapRegistrationFile()
        PrepareFixedSizeFormAutoScroll(Me)              '70.4.16_06
        SetInfoText("", False)        '70.5
        frmMain.Cursor = Cursors.Default
    End Sub

    Private Sub frmImportMapImage_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Escape closes the dialog without importing, the same as Cancel.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        ' The dialog stays open after a failed import so the coordinates can be corrected.
        If Import() = True Then Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub cmbCrdSys_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbCrdSys.SelectedIndexChanged        '70.5
        ' GetCoordSysName fills the two strings used here as the X and Y axis labels. An empty
        ' label disables the matching pair of boxes, X1/X2 or Y1/Y2.
        Dim SrsId As Integer = CInt(Val(CType(cmbCrdSys.SelectedItem, cListItem).ItemData))
        Dim errType As String = ""
        Dim errMsg As String = ""
        GetCoordSysName(goPublic.CoordSysNameKey(SrsId), errType, errMsg)
        lbX.Text = errType
        lbY.Text = errMsg

        If lbX.Text <> "" Then
            txtX1.Enabled = True
            txtX2.Enabled = True
        Else
            txtX1.Enabled = False
            txtX2.Enabled = False
        End If

        If lbY.Text <> "" Then
            txtY1.Enabled = True
            txtY2.Enabled = True
        Else
            txtY1.Enabled = False
            txtY2.Enabled = False
        End If
    End Sub


End Class
