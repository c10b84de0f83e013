' Exports a GPX object to a file or a GPS device, prepares mobile export and print jobs, prints
' the visible map area, and reads or clears the current selection. Both export functions serialize
' the GPX to a temporary file, ask the user for a target, hand the file to a converter and delete
' it at a shared exit label. Their return codes are 2 for success, 0 for a cancelled dialog and -1
' for a failure; the file export also returns 1 for formats it refuses. The print and mobile
' preparation routines dispose any earlier document, show a modal dialog, and keep the document
' only on OK, when they hand it to a modeless toolbar. Option Strict Off lets Double results go
' into Integer variables and lets general object references be assigned to specific types without
' explicit casts.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Xml
Imports DravaRex.gpx11
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports ChilkatDotNet2
Imports System.Xml.Serialization
Imports AreaCalculator
Imports GpsShapeNET

Partial Public Class cPublic

    ''' <summary>
    ''' Modeless toolbar created after a successful mobile preparation; any earlier instance is
    ''' disposed before a new one replaces it.
    ''' </summary>
    Private MobileToolbar As frmMobileToolbar
    ''' <summary>
    ''' Declared WithEvents so that PrintViewAreaDoc_PrintPage is attached through its Handles
    ''' clause to each new document assigned here.
    ''' </summary>
    Private WithEvents PrintViewAreaDoc As System.Drawing.Printing.PrintDocument
    ''' <summary>
    ''' Set to 1 before printing and incremented once per printed page.
    ''' </summary>
    Private PrintViewAreaCounter As Integer
    ''' <summary>
    ''' Modeless toolbar that receives the prepared print document; it is replaced in the same way
    ''' as MobileToolbar.
    ''' </summary>
    Private PrintToolbar As frmPrintToolbar


#Region "ExportImportGpx"
    ''' <summary>
    ''' Returns 2 when conversion succeeds, 1 for formats that are refused with a message, 0 when
    ''' the save dialog is cancelled and -1 on serialization or conversion failure.
    ''' </summary>
    Public Function ExportToFileEx(ByVal Gpx As gpxType) As Integer
        ' Starts at the success value, so only the branches that fail, cancel or refuse overwrite
        ' it.
        Dim Ret As Integer = 2
        'vytvořit novy dočasný gpx soubor
        Dim TempGpxFile As String = System.IO.Path.GetTempFileName
        Dim FileName As String
        Dim gpsBabelCode As cPublic.sImportExport
        Dim MyXmlStream As System.IO.FileStream = Nothing
        Try
            ' FileShare.Read lets other readers open the file while the serializer is writing to
            ' it.
            MyXmlStream = New System.IO.FileStream(TempGpxFile, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.Read)
            Dim MyXmlSerializer As New Serialization.XmlSerializer(GetType(DravaRex.gpx11.gpxType))
            'zapis gpx xml
            MyXmlSerializer.Serialize(MyXmlStream, Gpx)
            MyXmlStream.Flush()
            MyXmlStream.Close()
        Catch ex As Exception
            ' Closes the stream only if the constructor succeeded, so the temp file can still be
            ' deleted at ExitFunction.
            If MyXmlStream IsNot Nothing Then MyXmlStream.Close()
            LogError(Script.xtQuoConnect, Script.FunctionName, "cPublic", "ExportToFileEx", "Serialize", ex.Message, "", False)
            Ret = -1
            GoTo ExitFunction
        End Try


        'form ma nastavit kam se gpx exportuje
        Dim frmSave As New SaveFileDialog
        ' The last folder and filter index are saved only after OK, so a cancel leaves the
        ' settings unchanged.
        With frmSave
            .Title = GetLanguageValue(397, "", "", "", "", "", "", "")
            .Filter = ExportFilter
            .FilterIndex = Settings.LastExportFileFilterIndex
            .InitialDirectory = Settings.LastFolderImportExportFile
            ' If the remembered folder no longer exists, the dialog is told to restore the current
            ' directory afterwards.
            .RestoreDirectory = Not System.IO.Directory.Exists(Settings.LastFolderImportExportFile)
            If .ShowDialog(GetMainForm) <> System.Windows.Forms.DialogResult.OK Then
                Ret = 0 'nebylo nic importovano
                .Dispose()
                GoTo ExitFunction
            End If
            Settings.LastFolderImportExportFile = System.IO.Path.GetDirectoryName(.FileName)
            Settings.LastExportFileFilterIndex = .FilterIndex
            'nastavit gpsbabel kod
            FileName = .FileName
            ' The chosen filter index selects the conversion descriptor; its Code field decides
            ' the branch below.
            gpsBabelCode = GetExportIEType(.FilterIndex)
            .Dispose()
        End With

        ' Repaints the windows that the closed dialog covered before the possibly slow conversion
        ' starts.
        RefreshWindows()

        ' These three codes are not converted; the user gets a warning and the result is 1 rather
        ' than a failure.
        Select Case gpsBabelCode.Code
            Case "gmvs2", "googleearth", "ovl"
                Ret = 1
                MessageBox.Show(GetLanguageValue(1630, "", "", "", "", "", "", ""), Script.xtQuoConnect + GetLanguageValue(436, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                GoTo ExitFunction
        End Select

        ' The converter reads the temporary GPX and writes FileName; a False result becomes -1.
        If GpsBabelConvertFromGpx(TempGpxFile, FileName, gpsBabelCode, True) Then
        Else
            Ret = -1
        End If

' Every path ends here, including serialization errors and a cancelled dialog, so the temp file is
' always removed.
ExitFunction:

        ' Errors during deletion are ignored so they cannot replace the return code already
        ' chosen.
        Try
            If System.IO.File.Exists(TempGpxFile) Then
                System.IO.File.Delete(TempGpxFile)
            End If
        Catch Ex As Exception
        End Try
        Return Ret
    End Function
#End Region

    ''' <summary>
    ''' Uses the same return codes as ExportToFileEx except 1, which never occurs here.
    ''' </summary>
    Public Function ExportToGpsEx(ByVal Gpx As gpxType) As Integer

        Dim Ret As Integer = 2
        'vytvořit novy dočasný gpx soubor
        Dim TempGpxFile As String = System.IO.Path.GetTempFileName
        Dim MyXmlStream As System.IO.FileStream = Nothing
        Try
            MyXmlStream = New System.IO.FileStream(TempGpxFile, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.Read)
            Dim MyXmlSerializer As New Serialization.XmlSerializer(GetType(DravaRex.gpx11.gpxType))
            'zapis gpx xml
            MyXmlSerializer.Serialize(MyXmlStream, Gpx)
            MyXmlStream.Flush()
            MyXmlStream.Close()
        Catch ex As Exception
            If MyXmlStream IsNot Nothing Then MyXmlStream.Close()
            LogError(Script.xtQuoConnect, Script.FunctionName, "cPublic", "ExportToGpsEx", "Serialize", ex.Message, "", False)
            Ret = -1
            GoTo ExitFunction
        End Try

        'nasatavit parametry pro export
        Dim FrmExport As New frmGpsImportExport()
        ' "ex" puts the shared import/export form into export mode, and it is given the temporary
        ' GPX path.
        FrmExport.IEType = "ex"
        FrmExport.TempGpxFile = TempGpxFile

        If FrmExport.ShowDialog(GetMainForm) <> System.Windows.Forms.DialogResult.OK Then
            Ret = 0 'nebylo nic importovano
            FrmExport.Dispose()
            GoTo ExitFunction
        End If

        ' The code and the three checkboxes are read before Dispose, because the form's controls
        ' cannot be used afterwards.
        Dim gpsBabelCode As String = FrmExport.GpsBabelCode
        Dim ExportWpts As Boolean = FrmExport.chkWpts.Checked
        Dim ExportRoutes As Boolean = FrmExport.chkRoutes.Checked
        Dim ExportTracks As Boolean = FrmExport.chkTracks.Checked

        FrmExport.Dispose()

        RefreshWindows()

        ' Three codes go to dedicated converters that read the temp file and the waypoint, route
        ' and track flags; every other code goes to the generic device routine.
        Select Case gpsBabelCode
            Case "gtrnctr" 'presunuto do quo mobile
                'konvertovat na gtrnctr
                If ExportToBrasatorMobileXTDevice(TempGpxFile) Then

                Else
                    Ret = -1
                End If
            Case "magellan" 'presunuto do quo mobile
                If ConvertToMagellanUSB(TempGpxFile, ExportWpts, ExportRoutes, ExportTracks) Then
                Else
                    Ret = -1
                End If
            Case "gpicolor" 'presunuto do quo mobile
                If ConvertToGarminColoradoUSB(TempGpxFile, ExportWpts, ExportRoutes, ExportTracks) Then
                Else
                    Ret = -1
                End If
            ' This call gets only the code and no file path or flags.
            Case Else 'gpsbabel
                If GpsBabelGpxToGpsDevice(gpsBabelCode, True) Then
                Else
                    Ret = -1
                End If
        End Select

' Shared exit that removes the temporary GPX on every path.
ExitFunction:

        Try
            If System.IO.File.Exists(TempGpxFile) Then
                System.IO.File.Delete(TempGpxFile)
            End If
        Catch Ex As Exception
        End Try

        Return Ret
    End Function


#Region "quoExporterMobile"
    ''' <summary>
    ''' A second call while the mobile toolbar is active only focuses that toolbar and does not
    ''' build another document.
    ''' </summary>
    Public Sub ExportToMobile(ByVal ProjectObjects As System.Collections.ArrayList)
        If MobileActive = True Then
            MobileToolbar.Focus()
        Else
            'spocitat mapy, ktere quo exportuje do mobilu a kontrola jestli aspon je jedna nastavena  jako export do mobilu
            Dim MobileMapsCount As Integer = 0
            ' At least one loaded map must have ExportToMobile set, otherwise a message is shown
            ' and nothing is created.
            For Each Map As cMap In LoadedMaps
                If Map.ExportToMobile Then
                    MobileMapsCount += 1
                End If
            Next
            If MobileMapsCount < 1 Then
                MessageBox.Show(GetLanguageValue(898, "", "", "", "", "", "", ""), Script.xtQuoConnect + GetLanguageValue(941, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            goPublic.frmMain.Cursor = Cursors.WaitCursor
            SetInfoText(GetLanguageValue(670, "", "", "", "", "", "", ""), False)

            'nastavit dokument quoh
            If MobileDocument IsNot Nothing Then
                ' The earlier document is disposed before the shared MobileDocument reference is
                ' replaced.
                MobileDocument.Dispose(False)
            End If
            MobileDocument = New cMobileDocument
            ' If CreateRapi fails, the document is disposed and set to Nothing, and the cursor and
            ' info text are reset before exiting.
            If MobileDocument.CreateRapi = False Then
                MobileDocument.Dispose(False)
                MobileDocument = Nothing
                MessageBox.Show(GetLanguageValue(1377, "", "", "", "", "", "", ""), Script.xtQuoConnect + GetLanguageValue(941, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Error)
                SetInfoText("", True)
                goPublic.frmMain.Cursor = Cursors.Default
                Exit Sub
            End If

            ' The selection is taken from the passed project objects before the preparation dialog
            ' opens, so the dialog works with it.
            MobileDocument.Selection = MapObjectTools.GetMapObjectsOrPoints(ProjectObjects)

            Dim FrmMobile As New frmPrepareMobile
            FrmMobile.MobileDocument = MobileDocument
            SetInfoText("", True)
            goPublic.frmMain.Cursor = Cursors.Default

            ' On OK the document is prepared and given to a new toolbar; on cancel it is disposed
            ' but the reference is kept.
            If FrmMobile.ShowDialog(GetMainForm()) = System.Windows.Forms.DialogResult.OK Then
                RefreshWindows()
                MobileDocument.Prepare()
                'spustit nastroje tisku
                If MobileToolbar IsNot Nothing Then MobileToolbar.Dispose()
                ' The Tag string names this window.
                MobileToolbar = New frmMobileToolbar
                MobileToolbar.Tag = "MobileToolbar"
                MobileToolbar.MobileDocument = MobileDocument
                MobileToolbar.Show(goPublic.frmMain)
            Else
                MobileDocument.Dispose(False)
            End If

            FrmMobile.Dispose()
            RefreshWindows()
        End If
    End Sub
#End Region

#Region "PrintViewArea"
    ''' <summary>
    ''' A new PrintDocument is created on each call; assigning it to the WithEvents field hooks up
    ''' the PrintPage handler.
    ''' </summary>
    Public Sub PrintViewArea()

        PrintViewAreaDoc = New System.Drawing.Printing.PrintDocument()
        'nazev dokumentu
        PrintViewAreaDoc.DocumentName = Script.xtQuoConnect + " - " + GetLanguageValue(881, "", "", "", "", "", "", "")

        'print dialog
        Dim frmPrint As New System.Windows.Forms.PrintDialog()
        ' The dialog allows only whole-document printing, because every page option except
        ' print-to-file is turned off.
        frmPrint.Document = PrintViewAreaDoc
        frmPrint.AllowCurrentPage = False
        frmPrint.AllowPrintToFile = True
        frmPrint.AllowSelection = False
        frmPrint.AllowSomePages = False
        frmPrint.PrintToFile = False
        frmPrint.UseEXDialog = True
        If frmPrint.ShowDialog(GetMainForm) = System.Windows.Forms.DialogResult.OK Then
            goPublic.frmMain.Cursor = Cursors.WaitCursor
            RefreshWindows()
            ' The counter is reset just before Print, which raises PrintPage synchronously.
            PrintViewAreaCounter = 1
            'tisk
            PrintViewAreaDoc.Print()
            goPublic.frmMain.Cursor = Cursors.Default
        End If
        frmPrint.Dispose()
        ' Both the dialog and the document are disposed on every path, whether printing happened
        ' or not.
        PrintViewAreaDoc.Dispose()
        RefreshWindows()
    End Sub

    ''' <summary>
    ''' tisk viditelne plochy
    ''' </summary>
    Private Sub PrintViewAreaDoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintViewAreaDoc.PrintPage
        ' The hard margins are subtracted because Graphics starts at the printable edge; e.g. left
        ' margin 100 with hard margin 25 gives X = 75.
        Dim PrintDocumentBounds As New RectangleF(e.MarginBounds.Left - e.PageSettings.HardMarginX, e.MarginBounds.Top - e.PageSettings.HardMarginY, e.MarginBounds.Width, e.MarginBounds.Height)
        ' If the hard margin is larger than the margin, clamping to 0 keeps the image inside the
        ' printable area.
        If PrintDocumentBounds.X < 0 Then PrintDocumentBounds.X = 0
        If PrintDocumentBounds.Y < 0 Then PrintDocumentBounds.Y = 0

        ' The title goes at the left and the date right-aligned across the margin width, both 40
        ' units above the image.
        Dim PrintFont As New System.Drawing.Font("Courier New", 8, FontStyle.Regular)
        'hlavicka, nazev
        e.Graphics.DrawString(PrintViewAreaDoc.DocumentName, PrintFont, System.Drawing.Brushes.Black, PrintDocumentBounds.Left, PrintDocumentBounds.Top - 40)
        'datum
        Dim StringSize As System.Drawing.SizeF = e.Graphics.MeasureString(Script.DateNow(), PrintFont)
        e.Graphics.DrawString(Script.DateNow(), PrintFont, System.Drawing.Brushes.Black, PrintDocumentBounds.Left + e.MarginBounds.Width - StringSize.Width, PrintDocumentBounds.Top - 40)

        PrintFont.Dispose()

        'kresleni obrazku 
        Dim ImageWidth As Integer = e.MarginBounds.Width
        ' The image is scaled to the margin width with its aspect ratio kept; e.g. width 700 and a
        ' 1400x1000 image give height 500.
        Dim ImageHeight As Integer = (ImageWidth / Img.All.Width) * Img.All.Height
        ' If the image is too tall, it is fitted to the height instead; e.g. margin height 400
        ' gives width (400/1000)*1400 = 560.
        If ImageHeight > e.MarginBounds.Height Then
            ImageHeight = e.MarginBounds.Height
            ImageWidth = (ImageHeight / Img.All.Height) * Img.All.Width
        End If

        ' The image rectangle starts at the adjusted document origin, and a black frame is drawn
        ' around it after the image.
        Dim PrintImageBounds As New Rectangle(PrintDocumentBounds.X, PrintDocumentBounds.Y, ImageWidth, ImageHeight)

        e.Graphics.DrawImage(Img.All, PrintImageBounds)

        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, PrintImageBounds)

        'doplnit copyright
        If LoadedMaps.Count > 0 Then
            Dim Map As cMap = Nothing
            Dim Node As Crownwood.DotNetMagic2005.Controls.Node = Nothing
            Dim copyright As String = ""
            Dim CopyrightImage As Image = Nothing
            For i As Integer = LoadedMaps.Count - 1 To 0 Step -1 'popredi
                Map = LoadedMaps.Item(i)
                Node = goPublic.frmMain.fExplorer.treeMaps.GetNodeFromKey(Map.Key)
                If Node IsNot Nothing Then
                    ' Only maps whose explorer tree node uses the FontBold instance are
                    ' considered; the test compares references.
                    If Node.NodeFont Is FontBold Then
                        ' GetCopyright returns text and image through ByRef arguments; only the
                        ' image is drawn here.
                        If Map.GetCopyright(copyright, CopyrightImage) Then
                            If CopyrightImage IsNot Nothing Then
                                e.Graphics.DrawImage(CopyrightImage, PrintImageBounds.Left, PrintImageBounds.Bottom + 30)
                                Exit For
                            End If
                        End If
                    End If
                End If
            Next
            ' Only the last image fetched is disposed here.
            If CopyrightImage IsNot Nothing Then CopyrightImage.Dispose()
        End If

        ' PrintPage never sets HasMorePages, so one page is printed per job.
        PrintViewAreaCounter += 1
    End Sub
#End Region

#Region "PrintDocument"

    ''' <summary>
    ''' Příprava tisku vybranych objektu
    ''' </summary>
    Public Sub PreparePrint(ByVal ProjectObjects As System.Collections.ArrayList)
        ' Same pattern as ExportToMobile: focus the open toolbar, otherwise build a fresh
        ' document.
        If PrintActive = True Then
            PrintToolbar.Focus()
        Else
            ' Printing needs at least one loaded map of any kind, unlike mobile export, which
            ' needs a map flagged for export.
            If LoadedMaps.Count < 1 Then
                MessageBox.Show(GetLanguageValue(898, "", "", "", "", "", "", ""), Script.xtQuoConnect + GetLanguageValue(899, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            goPublic.frmMain.Cursor = Cursors.WaitCursor
            SetInfoText(GetLanguageValue(670, "", "", "", "", "", "", ""), False)

            'nastavit dokument tisku
            If PrintDocument IsNot Nothing Then
                ' The earlier print document is disposed before the shared reference gets a new
                ' instance titled with the application name.
                PrintDocument.Dispose(False)
            End If
            PrintDocument = New cPrintDocument(Script.xtQuoConnect + " - " + GetLanguageValue(904, "", "", "", "", "", "", ""))

            ' The selection is resolved to map objects or points before the preparation dialog
            ' opens.
            PrintDocument.Selection = MapObjectTools.GetMapObjectsOrPoints(ProjectObjects)

            Dim FrmPrint As New frmPreparePrint
            FrmPrint.PrintDocument = PrintDocument
            SetInfoText("", True)
            goPublic.frmMain.Cursor = Cursors.Default

            ' On OK the document is prepared and given to a new modeless toolbar; on cancel it is
            ' disposed.
            If FrmPrint.ShowDialog(GetMainForm()) = System.Windows.Forms.DialogResult.OK Then
                RefreshWindows()
                PrintDocument.Prepare()
                'spustit nastroje tisku
                If PrintToolbar IsNot Nothing Then PrintToolbar.Dispose()
                PrintToolbar = New frmPrintToolbar
                PrintToolbar.Tag = "PrintToolbar"
                PrintToolbar.PrintDocument = PrintDocument
                PrintToolbar.Show(goPublic.frmMain)
            Else
                PrintDocument.Dispose(False)
            End If

            FrmPrint.Dispose()
            RefreshWindows()
        End If
    End Sub

    ''' <summary>
    ''' Příprava tisku, vstup pouze jedna oblast
    ''' </summary>
    Public Sub PreparePrintEx(ByVal Name As String, ByVal SimplePoints As ArrayList)
        ' Builds one temporary area from the given points and sends it through the normal
        ' PreparePrint path.
        Dim NewArea As New cArea
        NewArea.Name = Name
        For Each SimplePoint As DravaRex.cSimplePoint In SimplePoints
            ' Every item in SimplePoints must be a cSimplePoint; its X, Y and Z are copied into a
            ' new cPoint with the flag set to True.
            NewArea.Points.Add(New cPoint(SimplePoint.X, SimplePoint.Y, SimplePoint.Z, True))
        Next
        'prepocitat dle prvniho bodu promenne 
        NewArea.PrepareBounds()
        'ulozi se do pole a spusti se metoda pro tisk
        Dim ProjectObjects As New ArrayList
        ' PrepareBounds has already been called, so the area's bounds are set before PreparePrint
        ' resolves the selection.
        ProjectObjects.Add(NewArea)
        PreparePrint(ProjectObjects)
    End Sub

    ''' <summary>
    ''' Otevre formular, kde se prizpusobuji nastaveni tisku
    ''' </summary>
    Public Sub PrepareAdvancedPrint()
        ' An open form is restored if it is minimized and then focused instead of opening another
        ' one.
        If AdvancedPrintActive And AdvancedPrintForm IsNot Nothing Then
            If AdvancedPrintForm.WindowState = FormWindowState.Minimized Then
                AdvancedPrintForm.WindowState = FormWindowState.Normal
            End If
            AdvancedPrintForm.Focus()
        Else
            ' The wait cursor is shown only while the new form is being created and shown.
            SetMouseCursor(Cursors.WaitCursor)
            Dim AdvancedPrintForm As New frmAdvancedPrint
            AdvancedPrintForm.Tag = "AdvancedPrintForm"
            AdvancedPrintForm.Show(GetMainForm)
            SetMouseCursor(Cursors.Default)
        End If
    End Sub

#End Region

#Region "Selection"

    ''' <summary>
    ''' zruseni vybranych objektu
    ''' </summary>
    Public Sub ClearSelection()
        ' Clears the Selected flag on every item in SelectionProject and then empties the list.
        Dim Group As cGroup = Nothing
        Dim Layer As cLayer = Nothing
        Dim MapObject As cMapObject = Nothing
        For i As Integer = 0 To SelectionProject.Count - 1
            ' The branch is picked by comparing type names; groups and layers have their own
            ' cases.
            Select Case SelectionProject(i).GetType.Name
                Case GetType(cGroup).Name
                    Group = SelectionProject(i)
                    Group.Selected = False
                Case GetType(cLayer).Name
                    Layer = SelectionProject(i)
                    Layer.Selected = False
                ' Anything that is neither a cGroup nor a cLayer is treated as a cMapObject.
                Case Else
                    MapObject = SelectionProject(i)
                    MapObject.Selected = False
            End Select
        Next
        ' The list is cleared after the flags are reset, so no item keeps Selected = True.
        SelectionProject.Clear()
    End Sub

#End Region

#Region "Start"

    ''' <summary>
    ''' prevod zpatky do pole
    ''' </summary>
    Public Function SelectedObjectsToArray() As ArrayList
        ' Rebuilds the selection by walking the whole project hierarchy instead of reading
        ' SelectionProject.
        Dim Ret As New ArrayList
        ' The order is parent before children: group, its layers, each layer's objects, then each
        ' object's segments.
        For Each Group As cGroup In Groups
            If Group.Selected Then
                Ret.Add(Group)
            End If
            For Each Layer As cLayer In Group.Layers
                If Layer.Selected Then
                    Ret.Add(Layer)
                End If
                ' Segments are checked even when their parent object is not selected, so a segment
                ' can appear alone.
                For Each Object1 As cMapObject In Layer.MapObjects
                    If Object1.Selected Then
                        Ret.Add(Object1)
                    End If
                    ' The search goes only one level into Segments; segments of segments are not
                    ' visited.
                    For Each Object2 As cMapObject In Object1.Segments
                        If Object2.Selected Then
                            Ret.Add(Object2)
                        End If
                    Next
                Next
            Next
        Next
        Return Ret
    End Function

    ''' <summary>
    ''' vrati souradnice vybrane route jako souradni text
    ''' </summary>
    Public Function GetSelectedRoute() As String
        ' Finds the first selected object whose type name is cRoute, together with its layer.
        Dim SelectedLayer As cLayer = Nothing
        Dim SelectedRoute As cRoute = Nothing
        For Each Group As cGroup In Groups
            For Each Layer As cLayer In Group.Layers
                For Each Route As cMapObject In Layer.MapObjects
                    'muze byt pouze jedna
                    If Route.Selected Then
                        ' Selected objects of other types are skipped and the search goes on.
                        If Route.GetType.Name = GetType(cRoute).Name Then
                            SelectedLayer = Layer
                            SelectedRoute = Route
                            ' GoTo leaves all three nested loops at once when the first match is
                            ' found.
                            GoTo RouteLocated
                        End If
                    End If
                Next
            Next
        Next
RouteLocated:

        ' With no selected route the function returns an empty string.
        GetSelectedRoute = ""
        Dim Separator As String = vbTab
        ' Each route point becomes one tab-separated row: layer name and note, route name and
        ' note, then the point's own fields.
        If SelectedLayer IsNot Nothing And SelectedRoute IsNot Nothing Then
            For Each Point As cPoint In SelectedRoute.Points
                Dim Row As String = ""
                'nazev
                Row = Row & SelectedLayer.Name.Replace(Separator, "") & Separator
                'popisek
                Row = Row & SelectedLayer.Note.Replace(Separator, "").Replace("\r\n", Chr(13) & Chr(10)) & Separator
                'nazev
                Row = Row & SelectedRoute.Name.Replace(Separator, "") & Separator
                'popisek
                Row = Row & SelectedRoute.Note.Replace(Separator, "").Replace("\r\n", Chr(13) & Chr(10)) & Separator
                ' Tabs are removed from names and notes so they cannot shift the columns; the
                ' literal backslash-r-backslash-n text in notes becomes a real CRLF.
                Row = Row & Point.ConvertToTextLineEx(Separator)
                ' Each row ends with vbCrLf, so e.g. a route with three points gives three lines.
                GetSelectedRoute = GetSelectedRoute & Row & vbCrLf
            Next
        End If
        Return GetSelectedRoute
    End Function

#End Region

End Class
