' Dialog that turns the records of one shapefile into a new project group holding one layer of
' routes, areas and a single waypoint set. On load it localises its captions and fills the
' coordinate-system list from the main window's display menu. It also lists the attribute columns
' of the file's first record as choices for object names and notes. Finish runs ImportShapeFile,
' which reopens the file and settles the coordinate system against the file's datum template. It
' then sorts every part or point into three lists, converts them with the chosen offset and
' columns, adds the group to the project and redraws.
Imports System.Drawing.Drawing2D
Imports System.IO
Imports GpsShapeNET

Public Class frmImportShape
    ''' <summary>
    ''' Full path of the shapefile to import. The caller must set it before the form loads, because
    ''' Load uses it for the title and reads the attribute columns from it.
    ''' </summary>
    Public ShapeFile As String = ""

    Public Sub New()
        MyBase.New()

        ' Double buffering with user painting and all painting done in WM_PAINT makes the form
        ' draw off-screen, which reduces flicker. The styles are set before InitializeComponent
        ' creates the controls.
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)

        InitializeComponent()
    End Sub

    Private Sub LanguageControl()
        ' Entry 644 takes the file name as its first argument, so the title shows only the name
        ' without its folder.
        Text = QuoMapForm.Script.GetLanguageValue(644, Path.GetFileName(ShapeFile), "", "", "", "", "", "")
        btnFinish.Text = QuoMapForm.Script.GetLanguageValue(400, "", "", "", "", "", "", "")
        btnCancel.Text = QuoMapForm.Script.GetLanguageValue(374, "", "", "", "", "", "", "")
        lbCrdSys.Text = QuoMapForm.Script.GetLanguageValue(232, "", "", "", "", "", "", "")
        lbOffsetCap.Text = QuoMapForm.Script.GetLanguageValue(645, "", "", "", "", "", "", "")
        lbEastingCap.Text = QuoMapForm.Script.GetLanguageValue(646, "", "", "", "", "", "", "")
        lbNorthingCap.Text = QuoMapForm.Script.GetLanguageValue(647, "", "", "", "", "", "", "")
        ' Both offset boxes start with the same localised text. ImportShapeFile reads them with
        ' Val, which returns 0 for text that doesn't begin with a number.
        txtX.Text = QuoMapForm.Script.GetLanguageValue(648, "", "", "", "", "", "", "")
        txtY.Text = QuoMapForm.Script.GetLanguageValue(648, "", "", "", "", "", "", "")
        lbAttributesCap.Text = QuoMapForm.Script.GetLanguageValue(1404, "", "", "", "", "", "", "")
        lbNameCap.Text = QuoMapForm.Script.GetLanguageValue(147, "", "", "", "", "", "", "")
        lbNoteCap.Text = QuoMapForm.Script.GetLanguageValue(149, "", "", "", "", "", "", "")
    End Sub

    ''' <summary>
    ''' i counts only the items actually added, and j keeps that position, so skipped menu entries
    ''' don't shift the selection. Example: menu "-", A (id 5), B (id 7) with display id 7 gives the
    ''' list A, B and selects index 1.
    ''' </summary>
    Private Sub PopulateCoordSys()
        Dim i As Integer, j As Integer

        i = 0
        j = 0
        cmbCrdSys.Items.Clear()
        For m As Integer = 0 To frmMain.mnuDispCrdSys.MenuCommands.Count - 1
            If frmMain.mnuDispCrdSys.MenuCommands.Item(m).Text <> StrConv(cZones.No_Definida, vbProperCase) Then
                ' Only systems that GetCoordSysUse accepts are offered; the Description holds the
                ' system id, which is later read back as ItemData.
                If QuoMapForm.Script.GetCoordSysUse(frmMain.mnuDispCrdSys.MenuCommands.Item(m).Description, True) Then
                    cmbCrdSys.Items.Add(New cListItem(frmMain.mnuDispCrdSys.MenuCommands.Item(m).Text, frmMain.mnuDispCrdSys.MenuCommands.Item(m).Description))
                    If frmMain.mnuDispCrdSys.MenuCommands.Item(m).Description = QuoMapForm.Script.MapScreen.DisplayCrdSysId.ToString Then
                        j = i
                    End If
                    i = i + 1
                End If
            End If
        Next
        ' If no listed system matches the current display system, j stays 0 and the first entry is
        ' selected.
        cmbCrdSys.SelectedIndex = j
    End Sub

    ''' <summary>
    ''' Only the first record is read, and its column names are taken as the columns of the whole
    ''' file. Columns 1..Count are appended after the placeholder, so a combo index equals the
    ''' column index that AttributeToString later receives.
    ''' </summary>
    Private Sub PopulateShapeAttributes()
        Dim sf As New GpsShapeNET.ShapeFile
        Dim s As Shape = Nothing
        Dim i As Integer

        Cursor.Current = Cursors.WaitCursor
        QuoMapForm.Script.SetInfoText(QuoMapForm.Script.GetLanguageValue(1405, "", "", "", "", "", "", ""), False)

        cmbName.Items.Clear()
        ' Index 0 is the placeholder meaning "no column"; ImportShapeFile uses a name or note
        ' column only when the index is above 0.
        cmbName.Items.Add(QuoMapForm.Script.GetLanguageValue(410, "", "", "", "", "", "", "")) '<sense>
        cmbName.SelectedIndex = 0
        cmbNote.Items.Clear()
        cmbNote.Items.Add(QuoMapForm.Script.GetLanguageValue(410, "", "", "", "", "", "", "")) '<sense>
        cmbNote.SelectedIndex = 0

        Try
            ' If the file can't be opened, the error is logged and both lists keep only the
            ' placeholder.
            sf.Open(Me.ShapeFile, GpsShapeNET.FileMode.Read)
        Catch ex As System.Exception
            QuoMapForm.Script.LogError(QuoMapForm.Script.Script.strProductName, QuoMapForm.Script.Script.strProcName, "frmImportShape", "PopulateShapeAttributes", "1", ex.Message, "", False)
            QuoMapForm.Script.SetInfoText("", True)
            Cursor.Current = Cursors.Default
            Return
        End Try

        Try
            s = sf.Read
        Catch ex As System.Exception
            QuoMapForm.Script.LogError(QuoMapForm.Script.Script.strProductName, QuoMapForm.Script.Script.strProcName, "frmImportShape", "PopulateShapeAttributes", "2", ex.Message, "", False)
            Try
                ' The close attempt has its own Try so that a failure while closing can't replace
                ' the read error already logged.
                sf.Close()
            Catch
            End Try
            QuoMapForm.Script.SetInfoText("", True)
            Cursor.Current = Cursors.Default
            Return
        End Try

        ' An empty file, or a record with no attribute table, leaves only the placeholder.
        If Not (s Is Nothing) AndAlso Not (s.Attribute Is Nothing) Then
            For i = 1 To s.Attribute.Count
                cmbName.Items.Add(s.Attribute.GetColumnNameByIndex(i))
                cmbNote.Items.Add(s.Attribute.GetColumnNameByIndex(i))
            Next
        End If

        Try
            sf.Close()
        Catch ex As System.Exception
        End Try

        QuoMapForm.Script.SetInfoText("", True)
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Returns False when opening, reading the datum template or reading the first record fails. It
    ''' returns True after a completed import, and also when the user cancels the datum question.
    ''' Every exit passes through Done, which closes the file and resets the progress bar, info text
    ''' and cursor.
    ''' </summary>
    Private Function ImportShapeFile() As Boolean
        Dim Shape As Shape
        Dim i As Integer, j As Integer, k As Integer, ShapeFileCrdSysId As Integer, CrdSysName As String
        Dim Easting As Double, Northing As Double, AttributeField As Integer, NoteField As Integer, ForcedCrdSysId As Integer
        Dim sf As New GpsShapeNET.ShapeFile, ShapeFileDatumTemplate As Integer, Group As cGroup, Layer As cLayer, NoErrors As Integer
        Dim BadShape As Boolean
        Dim LayerIndex As Integer, DataGroupIndex As Integer
        Dim aPolygonShapes As ArrayList, aLineShapes As ArrayList, aPointShapes As ArrayList

        Me.Cursor = Cursors.WaitCursor
        QuoMapForm.Script.SetInfoText(QuoMapForm.Script.GetLanguageValue(649, "", "", "", "", "", "", ""), False)

        ImportShapeFile = False

        ' ItemData is the system id taken from the menu Description; Val turns that string into
        ' the number compared below.
        ShapeFileCrdSysId = Val(CType(cmbCrdSys.Items.Item(cmbCrdSys.SelectedIndex), cListItem).ItemData)
        CrdSysName = cmbCrdSys.Text
        ' Val accepts only "." as the decimal point, so the locale separator is replaced first.
        ' Example: with "," as separator, "12,5" becomes "12.5", which gives 12.5.
        Easting = Val(txtX.Text.Replace(QuoMapForm.Script.DecimalSeparator, "."))
        Northing = Val(txtY.Text.Replace(QuoMapForm.Script.DecimalSeparator, "."))
        ' Because of the placeholder at index 0, the selected index is directly the 1-based
        ' attribute column index, and 0 means none.
        AttributeField = cmbName.SelectedIndex
        NoteField = cmbNote.SelectedIndex

        Try
            sf.Open(Me.ShapeFile, GpsShapeNET.FileMode.Read)
        Catch ex As System.Exception
            QuoMapForm.Script.LogError(QuoMapForm.Script.Script.strProductName, QuoMapForm.Script.Script.strProcName, "frmImportShape", "ImportShapeFile", "1", ex.Message, "", False)
            ImportShapeFile = False
            GoTo Done
        End Try

        ' -1 means "no template". Only the two datums below set a value; any other datum leaves
        ' -1.
        ShapeFileDatumTemplate = -1
        Try
            Dim DatumGridTemplate As GpsToolsNET.Position = sf.DatumGridTemplate
            If Not DatumGridTemplate Is Nothing Then
                Select Case DatumGridTemplate.Datum
                    Case GpsToolsNET.Datum.EuropeanDatum1950
                        ShapeFileDatumTemplate = 100
                    Case GpsToolsNET.Datum.OrdnanceSurveyOfGreatBritain1936
                        ShapeFileDatumTemplate = 800
                End Select
            End If
        Catch ex As System.Exception
            QuoMapForm.Script.LogError(QuoMapForm.Script.Script.strProductName, QuoMapForm.Script.Script.strProcName, "frmImportShape", "ImportShapeFile", "2", ex.Message, "", False)
            ImportShapeFile = False
            GoTo Done
        End Try

        ForcedCrdSysId = -1
        ' Example: with template 100, choosing id 100 imports without a question. Choosing id 5
        ' asks the user: Yes keeps 5 and No uses 100.
        Select Case ShapeFileDatumTemplate
            Case -1
                ForcedCrdSysId = ShapeFileCrdSysId
            Case ShapeFileCrdSysId
                ForcedCrdSysId = ShapeFileCrdSysId
            Case Else
                Select Case MessageBox.Show(QuoMapForm.Script.GetLanguageValue(651, CrdSysName, "", "", "", "", "", ""), QuoMapForm.Script.Script.strProductName + QuoMapForm.Script.GetLanguageValue(643, "", "", "", "", "", "", ""), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                    Case DialogResult.Yes
                        ForcedCrdSysId = ShapeFileCrdSysId
                    Case DialogResult.No
                        ForcedCrdSysId = ShapeFileDatumTemplate
                    Case DialogResult.Cancel
                        ' Cancel returns True so that btnFinish closes the dialog without an error
                        ' message, even though nothing is added.
                        ImportShapeFile = True
                        GoTo Done
                End Select
        End Select

        'Create group and layer
        Group = New cGroup
        Group.Name = Path.GetFileName(Me.ShapeFile)
        Layer = New cLayer
        Layer.Name = QuoMapForm.Script.GetLanguageValue(158, "", "", "", "", "", "", "") + " " + CStr(Group.Layers.Count + 1)

        NoErrors = 0

        Shape = Nothing
        Try
            Shape = sf.Read
        Catch ex As System.Exception
            QuoMapForm.Script.LogError(QuoMapForm.Script.Script.strProductName, QuoMapForm.Script.Script.strProcName, "frmImportShape", "ImportShapeFile", "3", ex.Message, "", False)
            ImportShapeFile = False
            GoTo Done
        End Try

        aLineShapes = New ArrayList
        aPolygonShapes = New ArrayList
        aPointShapes = New ArrayList
        ' Each record is split into its parts. A failure reading the next record ends the loop,
        ' but everything collected so far is still imported.
        Do Until Shape Is Nothing
            If Not Shape Is Nothing Then
                For j = 0 To Shape.PartCount - 1
                    Try
                        ' PartIndex is a cursor on the shape. The part number is stored with the
                        ' shape because the conversion loops below must set the cursor back before
                        ' converting.
                        Shape.PartIndex = j
                        Select Case sf.ShapeFileType
                            Case ShapeFileType.NullType, ShapeFileType.PolyLineType, ShapeFileType.MultipointType, ShapeFileType.PolyLineZType, ShapeFileType.MultipointZType, ShapeFileType.PolyLineMType, ShapeFileType.MultiPointMType, ShapeFileType.MultiPointM4DType
                                ' Null, polyline and multipoint types all become routes, so points
                                ' from multipoint files are drawn as lines.
                                aLineShapes.Add(New DictionaryEntry(Shape, j)) '<MultiPointM> : Usamos los Puntos como Lineas...
                            Case ShapeFileType.PolygonType, ShapeFileType.PolygonZType, ShapeFileType.PolygonMType
                                aPolygonShapes.Add(New DictionaryEntry(Shape, j))
                            Case ShapeFileType.PointType, ShapeFileType.PointZType, ShapeFileType.PointMType '<MultiPointM+PointM> : Solo los Puntos sueltos van a Waypoints
                                ' Each node of a point record adds the same Shape object to the
                                ' list once, after moving its node cursor.
                                For k = 0 To Shape.NodeCount - 1
                                    Shape.NodeIndex = k
                                    aPointShapes.Add(Shape)
                                Next
                        End Select
                    Catch ex As System.Exception
                        ' A failing part is counted and skipped, and the remaining parts and
                        ' records are still collected.
                        QuoMapForm.Script.LogError(QuoMapForm.Script.Script.strProductName, QuoMapForm.Script.Script.strProcName, "frmImportShape", "ImportShapeFile", "4", ex.Message, "", False)
                        NoErrors = NoErrors + 1
                    End Try
                Next
            End If

            Try
                Shape = sf.Read
            Catch ex As System.Exception
                QuoMapForm.Script.LogError(QuoMapForm.Script.Script.strProductName, QuoMapForm.Script.Script.strProcName, "frmImportShape", "ImportShapeFile", "5", ex.Message, "", False)
                NoErrors = NoErrors + 1
                Exit Do
            End Try
        Loop

        ' The progress maximum counts every collected entry across the three lists.
        QuoMapForm.Script.SetProgressBar(0, aLineShapes.Count + aPolygonShapes.Count + aPointShapes.Count, 0, False)

        'Add shapes to layer
        For j = 0 To aLineShapes.Count - 1
            Shape = aLineShapes.Item(j).Key
            Shape.PartIndex = aLineShapes.Item(j).Value
            'Convert the Shape
            Dim Route As New cRoute
            Dim Name As String = ""
            If AttributeField > 0 Then
                ' With a column chosen, the name comes from that record's field. Otherwise it is
                ' numbered from the layer's route count plus one, so the first unnamed route gets
                ' 1 if the layer holds no routes yet.
                Name = AttributeToString(Shape, AttributeField)
            Else
                Name = QuoMapForm.Script.GetLanguageValue(168, "", "", "", "", "", "", "") + " " + CStr(QuoMapForm.Script.GetMapObjectsCountFromLayer(Layer, "Route") + 1)
            End If
            Route.Name = Name
            Dim Note As String = ""
            If NoteField > 0 Then
                Note = AttributeToString(Shape, NoteField)
            End If
            Route.Note = Note
            ' A shape that fails to convert is left out of the layer and counted as an error.
            If Route.ConvertFromShape(Shape, ForcedCrdSysId, Easting, Northing) Then
                Layer.MapObjects.Add(Route)
            Else
                NoErrors = NoErrors + 1
            End If
            QuoMapForm.Script.Progress.Value += 1
        Next

        'Add shapes to layer
        For j = 0 To aPolygonShapes.Count - 1
            Shape = aPolygonShapes.Item(j).Key
            Shape.PartIndex = aPolygonShapes.Item(j).Value
            'Convert the Shape
            Dim Area As New cArea
            Dim Name As String = ""
            If AttributeField > 0 Then
                Name = AttributeToString(Shape, AttributeField)
            Else
                ' Areas use the same naming rule as routes, counting the layer's areas instead.
                Name = QuoMapForm.Script.GetLanguageValue(458, "", "", "", "", "", "", "") + " " + CStr(QuoMapForm.Script.GetMapObjectsCountFromLayer(Layer, "Area") + 1)
            End If
            Area.Name = Name
            Dim Note As String = ""
            If NoteField > 0 Then
                Note = AttributeToString(Shape, NoteField)
            End If
            Area.Note = Note
            If Area.ConvertFromShape(Shape, ForcedCrdSysId, Easting, Northing) Then
                Layer.MapObjects.Add(Area)
            Else
                NoErrors = NoErrors + 1
            End If
            QuoMapForm.Script.Progress.Value += 1
        Next

        ' All collected points become one waypoint collection. The name and note column indexes
        ' are passed on, so per-point names are resolved inside ConvertFromShape.
        If aPointShapes.Count > 0 Then
            'Convert the Shape
            Dim Wpts As New cWpts
            Wpts.Name = QuoMapForm.Script.GetLanguageValue(450, "", "", "", "", "", "", "") + " " + CStr(QuoMapForm.Script.GetMapObjectsCountFromLayer(Layer, "Wpts") + 1) '<sense>
            If Wpts.ConvertFromShape(aPointShapes, ForcedCrdSysId, Easting, Northing, True, AttributeField, NoteField) Then
                Layer.MapObjects.Add(Wpts)
            Else
                NoErrors = NoErrors + 1
            End If
        End If

        Try
            ' Done tries to close the file again; both closes sit inside Try blocks, so a second
            ' close can't raise.
            sf.Close()
        Catch ex As System.Exception
        End Try

        QuoMapForm.Script.SetMapObjectsMoveableState(Layer, False)

        ' The group's index in the project builds the explorer key passed below. Example: index 2
        ' gives "G2.6".
        DataGroupIndex = QuoMapForm.Script.Groups.Add(Group)
        LayerIndex = Group.Layers.Add(Layer)

        frmMain.fExplorer.PopulateProject("G" + DataGroupIndex.ToString + ".6", True)

        QuoMapForm.Script.RedrawScreen(False, True, True, False, True)

        ' Marks the project as changed and no longer the default, then records a history entry for
        ' the import.
        QuoMapForm.Script.ProjectSaved = False
        QuoMapForm.Script.ProjectDefault = False
        QuoMapForm.Script.Edit.RecordHistory(QuoMapForm.Script.GetLanguageValue(430, "", "", "", "", "", "", ""))

        ' Partial failures don't make the import fail: the function still returns True and shows
        ' this warning.
        If NoErrors > 0 Then
            MessageBox.Show(QuoMapForm.Script.GetLanguageValue(652, "", "", "", "", "", "", ""), QuoMapForm.Script.Script.strProductName + QuoMapForm.Script.GetLanguageValue(643, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

        ImportShapeFile = True
' Shared cleanup for every path: closes the file, clears the progress bar and info text, and
' restores the cursor.
Done:
        Try
            sf.Close()
        Catch
        End Try
        QuoMapForm.Script.SetProgressBar(0, 0, 0, True)
        QuoMapForm.Script.SetInfoText("", True)
        Me.Cursor = Cursors.Default
    End Function

    ''' <summary>
    ''' Index is the 1-based column index from the combo boxes. Any exception, such as a missing
    ''' attribute table or a bad index, is logged and gives "?", so one bad field names the object
    ''' "?" instead of stopping the import.
    ''' </summary>
    Public Shared Function AttributeToString(Shape As GpsShapeNET.Shape, Index As Integer) As String
        Try
            Select Case Shape.Attribute.GetFieldByIndex(Index).FieldType
                Case GpsShapeNET.FieldType.DateField
                    Return Shape.Attribute.GetFieldByIndex(Index).DateField.ToString
                Case GpsShapeNET.FieldType.Logical
                    Return Shape.Attribute.GetFieldByIndex(Index).LogicalField.ToString
                Case GpsShapeNET.FieldType.NoField
                    Return ""
                Case GpsShapeNET.FieldType.NumberField
                    Return Shape.Attribute.GetFieldByIndex(Index).NumberField.ToString
                Case GpsShapeNET.FieldType.StringField
                    ' String values have their leading and trailing spaces removed; other types
                    ' use their default ToString.
                    Return Shape.Attribute.GetFieldByIndex(Index).StringField.Trim
                Case Else
                    Return "" 'Unknown FieldType
            End Select
        Catch ex As System.Exception
            QuoMapForm.Script.LogError(QuoMapForm.Script.Script.strProductName, QuoMapForm.Script.Script.strProcName, "frmImportShape", "AttributeToString", "1", ex.Message, "", False)
            Return "?"
        End Try
    End Function

    ''' <summary>
    ''' Captions are set first, then both lists are filled; the auto-scroll setup runs once all
    ''' controls hold their content.
    ''' </summary>
    Private Sub frmImportShape_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        LanguageControl()
        PopulateCoordSys()
        PopulateShapeAttributes()
        QuoMapForm.Script.PrepareFixedSizeFormAutoScroll(Me)
    End Sub

    Private Sub frmImportShape_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub btnFinish_Click(sender As System.Object, e As System.EventArgs) Handles btnFinish.Click
        ' The dialog closes on success or cancel. On failure it stays open and shows an error
        ' naming the file.
        If ImportShapeFile() Then
            Me.Close()
        Else
            MessageBox.Show(QuoMapForm.Script.GetLanguageValue(650, Path.GetFileName(ShapeFile), "", "", "", "", "", ""), QuoMapForm.Script.Script.strProductName + QuoMapForm.Script.GetLanguageValue(643, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>The text of the coordinate-system menu's item that names no system (frmMain's separator), left out of the list.</summary>
    Private NotInheritable Class cZones
        Public Const No_Definida As String = "-"
    End Class
End Class
