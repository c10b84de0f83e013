' Manages the points behind the database form: it adds a record at a clicked map position, edits
' or deletes records selected in GridData, and shows one record as an HTML preview. The points are
' mirrored into a group, layer and waypoint chain that CreateDatabaseGroup registers in
' goPublic.AppGroups, so the map draws them along with the other application groups.
' CreateDatabaseGroup must run before anything touches m_Wpts, and PrepareHtmlTemplates must run
' before PrepareHtmlData. PrepareHtmlData fills the cached templates from one grid row, and
' LoadHtmlForRecord writes the result to a temporary file and navigates the preview to it.
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports Microsoft.Web.WebView2.Core

Imports DravaRex
Imports VeldaRix
Imports QuareRo
Imports QResources

Imports Crownwood.DotNetMagic.Controls
Imports Crownwood.DotNetMagic.Common
Imports Crownwood.DotNetMagic.Docking

Partial Public Class frmDatabase
    Inherits System.Windows.Forms.Form

    'members to save points into temporary group structure, when displaying points in grid
    Private m_Group As cGroup
    ''' <summary>
    ''' Owned by m_Group and holding m_Wpts; CreateDatabaseGroup builds this chain and
    ''' RemoveDatabaseGroup empties it.
    ''' </summary>
    Private m_Layer As cLayer
    Private m_Wpts As cWpts
    ''' <summary>
    ''' Read-only alias for mySetting, so column visibility changes are persisted through one
    ''' settings object.
    ''' </summary>
    Private ReadOnly Property m_GridSetting() As cGridSettings
        Get
            Return mySetting
        End Get
    End Property
    'temp strings to build htmls of web preview
    Private m_HtmlTemplate As String
    ''' <summary>
    ''' Holds the markup for a single attribute row; PrepareHtmlData copies it once per attribute
    ''' and joins the copies into the page template.
    ''' </summary>
    Private m_HtmlRowTemplate As String

    ''' <summary>
    ''' The menu item is late-bound, so Checked and Text are resolved at run time. The item's Text
    ''' must equal a GridData column name, or the column lookup fails.
    ''' </summary>
    Private Sub GridColumnsVisibilityChanged(ByVal a As Object, ByVal b As EventArgs)
        'change column visibility according to settings selected in popup menu
        If a.Checked = True Then
            a.Checked = False
        Else
            a.Checked = True
        End If

        ' Applies the toggled state first, then saves the whole grid layout, so the stored
        ' settings match what is on screen.
        GridData.Columns(a.Text.ToString).Visible = a.Checked

        m_GridSetting.SaveDataGridSettings(GridData)
    End Sub

    ''' <summary>
    ''' Loads both embedded templates once and fills the placeholders that do not depend on a
    ''' record. CRD_POINT_TITLE, POINT_DATE and USER_ATTRIBUTES are left in place for
    ''' PrepareHtmlData.
    ''' </summary>
    Private Sub PrepareHtmlTemplates()
        'get html template for everything, except data
        Dim AvaiableStream As Stream = goPublic.GetEmbeddedResource("DatabaseRecord.htm")
        Dim AvaiableReader As New StreamReader(AvaiableStream)
        m_HtmlTemplate = AvaiableReader.ReadToEnd
        AvaiableReader.Close()
        AvaiableReader.Dispose()
        AvaiableStream.Dispose()

        ' Replaced here instead of per record because the product name and form title stay the
        ' same for every record shown.
        m_HtmlTemplate = m_HtmlTemplate.Replace("USER_LANGUAGE", goPublic.Script.ProductName + " - " + Me.Text)
        m_HtmlTemplate = m_HtmlTemplate.Replace("DATE_FILTER_TITLE", goPublic.GetLanguageValue(987, "", "", "", "", "", "", ""))
        m_HtmlTemplate = m_HtmlTemplate.Replace("ATTRIBUTE_FILTER_TITLE", goPublic.GetLanguageValue(988, "", "", "", "", "", "", ""))

        'get htmlRow template - one row of data
        AvaiableStream = goPublic.GetEmbeddedResource("DatabaseRecordRow.htm")
        AvaiableReader = New StreamReader(AvaiableStream)
        m_HtmlRowTemplate = AvaiableReader.ReadToEnd
        AvaiableReader.Close()
        AvaiableReader.Dispose()
        AvaiableStream.Dispose()

    End Sub

    ''' <summary>
    ''' Marks the click on the map right away, asks for the record's data, and only then stores the
    ''' position in world coordinates.
    ''' </summary>
    Private Sub AddPoint(ByVal MouseInfo As MouseInfo)
        'ADDS DATABASE RECORD ACCORD. TO SELECTED POINT

        frmMain.Cursor = Cursors.WaitCursor

        Dim DrawRectangle As Rectangle
        ' The 8x8 square is centred on the clicked pixel: a click at (100, 50) gives a square from
        ' (96, 46) to (104, 54).
        DrawRectangle = New Rectangle(MouseInfo.Xpix - 4, MouseInfo.Ypix - 4, 8, 8)

        Dim g As Graphics
        g = Graphics.FromImage(goPublic.Img.Drawing)
        g.SmoothingMode = goPublic.Settings.RealTimeSmoothing
        g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit
        g.FillRectangle(Brushes.Red, DrawRectangle)
        g.DrawRectangle(Pens.Black, DrawRectangle)
        g.Dispose()

        ' The marker is painted straight into the map bitmap, so a refresh is needed for it to
        ' appear while the modal dialog is open.
        frmMain.picMap.Refresh()

        Dim Form As New frmNewRecord
        Form.Attributes = GetUserAttributes()
        Dim PointY, PointX As Double
        ' Conversion and storage happen only when the dialog returns OK, so a cancelled dialog
        ' stores nothing.
        If Form.ShowDialog(goPublic.GetMainForm) = DialogResult.OK Then

            'CALCULATE POSITION OF SELECTED POINT, IF RECORD WAS SUCCESFULLY INSERTED INTO DATABASE
            goPublic.WorldConverter.MathConvert(goPublic.MapScreen.CrdSysId, 100, MouseInfo.LocalX, MouseInfo.LocalY, PointY, PointX)
            ' The first output of MathConvert is passed first both here and to AddPointToMap, so
            ' the database record and the map point get the same coordinate order.
            WriteToDatabase(Form.DateTime, PointY, PointX, Form.Attributes)

            'Display new rectangle
            AddPointToMap(PointY, PointX)
        Else
            ' On cancel, the screen is redrawn, which replaces the bitmap holding the temporary
            ' red marker.
            goPublic.RedrawScreen(False, True, True, False, True)
        End If

        ' Runs on both dialog outcomes, so the attribute list is released whether or not a record
        ' was written.
        Form.Attributes.Clear()
        Form.Attributes = Nothing
        Form.Dispose()

        Me.Focus()
        frmMain.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Edits only the first selected row, so at least one row must be selected. Each attribute's
    ''' NewValue is pre-filled from its "Attribute&lt;Id&gt;" column, and a database null becomes an
    ''' empty string.
    ''' </summary>
    Private Sub EditPoint()


        frmMain.Cursor = Cursors.WaitCursor

        'GET USER ATTRIBUTES
        Dim Attributes As System.Collections.ArrayList
        Attributes = GetUserAttributes()

        Dim Attribute As cDbAttribute = Nothing

        For i As Integer = 0 To Attributes.Count - 1
            Attribute = Attributes.Item(i)
            If Not IsDBNull(GridData.SelectedRows(0).Cells("Attribute" & Attribute.Id.ToString).Value) Then
                Attribute.NewValue = GridData.SelectedRows(0).Cells("Attribute" & Attribute.Id.ToString).Value
            Else
                Attribute.NewValue = ""
            End If
        Next

        'DISPLAY FORM
        Dim Form As New frmNewRecord
        ' Passes the row's stored date so the dialog opens showing the current values instead of
        ' defaults.
        Form.SetEditMode(Attributes, GridData.SelectedRows(0).Cells("Date").Value)
        If Form.ShowDialog(goPublic.GetMainForm) = Windows.Forms.DialogResult.OK Then
            ' The Id is read only after OK, and it identifies the row that UpdateDatabase
            ' overwrites.
            Dim RecordId As Integer = GridData.SelectedRows(0).Cells("Id").Value
            'SAVE DATA TO DATABASE
            UpdateDatabase(RecordId, Form.DateTime, Form.Attributes)
        End If
        Form.Attributes.Clear()
        Form.Attributes = Nothing
        Form.Dispose()


        Me.Focus()
        frmMain.Cursor = Cursors.Default


    End Sub

    ''' <summary>
    ''' Unlike EditPoint, this acts on every selected row.
    ''' </summary>
    Private Sub DeletePoint()
        'DELETES ALREADY SELECTED RECORD FROM DATABASE
        Dim Res As DialogResult
        Res = MessageBox.Show(goPublic.GetLanguageValue(980, "", "", "", "", "", "", ""), goPublic.Script.ProductName + goPublic.GetLanguageValue(981, "", "", "", "", "", "", ""), MessageBoxButtons.YesNo, MessageBoxIcon.Question)

        ' Any answer other than Yes leaves the database, grid and map untouched.
        If Res <> Windows.Forms.DialogResult.Yes Then Exit Sub

        frmMain.Cursor = Cursors.WaitCursor
        goPublic.SetInfoText(goPublic.GetLanguageValue(982, "", "", "", "", "", "", ""), False)

        Dim NumOfErr As Integer = 0
        For i As Integer = 0 To GridData.SelectedRows.Count - 1
            ' Keeps going past failed deletes and counts them, so one warning covers every failure
            ' instead of one per row.
            If DeleteFromDatabase(GridData.SelectedRows(i).Cells("Id").Value) = False Then NumOfErr += 1
        Next
        If NumOfErr > 0 Then MessageBox.Show(goPublic.GetLanguageValue(983, "", "", "", "", "", "", ""), goPublic.Script.ProductName + goPublic.GetLanguageValue(981, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        ' The grid is reloaded before RedrawPoints, because RedrawPoints rebuilds the map points
        ' from the grid rows.
        PopulateDatabase(-1)
        RedrawPoints()
        goPublic.RedrawScreen(False, True, True, False, True)

        goPublic.SetInfoText("", True)
        frmMain.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Builds the preview page for the row at RecordIndex from the cached templates.
    ''' </summary>
    Private Function PrepareHtmlData(ByVal RecordIndex As Integer) As String
        'CREATES GOOD HTML SOURCE ACCORDING TO RECORD_INDEX
        Dim ReportData As String = ""

        'get actual values
        Dim Attributes As ArrayList
        Attributes = GetUserAttributes()
        Dim Attribute As cDbAttribute = Nothing
        For i As Integer = 0 To Attributes.Count - 1
            Attribute = Attributes.Item(i)
            If Not IsDBNull(GridData.Rows(RecordIndex).Cells("Attribute" & Attribute.Id.ToString).Value) Then
                Attribute.NewValue = GridData.Rows(RecordIndex).Cells("Attribute" & Attribute.Id.ToString).Value
                ' Integer attributes lose every decimal-separator character: with "," as the
                ' separator, "1,500" becomes "1500".
                If Attribute.VarType = "Integer" Then Attribute.NewValue = Attribute.NewValue.Replace(goPublic.DecimalSeparator, "")
            Else
                Attribute.NewValue = ""
            End If
        Next

        'get date, X1, X2
        Dim SelectedDate As Date
        SelectedDate = GridData.Rows(RecordIndex).Cells("Date").Value
        Dim X1, X2 As Double
        X1 = GridData.Rows(RecordIndex).Cells("X1").Value
        X2 = GridData.Rows(RecordIndex).Cells("X2").Value

        'GET COORDINATE STRING
        Dim XString As String = ""
        Dim YString As String = ""
        ' Converts the stored X1/X2 pair from system 100 into the display coordinate system as
        ' text.
        goPublic.WorldConverter.DisplayConvert(100, goPublic.MapScreen.DisplayCrdSysId, X1, X2, XString, YString)


        'build report
        ReportData = m_HtmlTemplate
        ' If the display system gives a single string, the title shows XString alone, with no
        ' trailing comma.
        If YString <> "" Then
            ReportData = ReportData.Replace("CRD_POINT_TITLE", XString & ", " & YString)
        Else
            ReportData = ReportData.Replace("CRD_POINT_TITLE", XString)
        End If

        ReportData = ReportData.Replace("POINT_DATE", SelectedDate.ToString)

        Dim AttributeData As String = ""
        Dim OneAttributeRow As String = ""
        For i As Integer = 0 To Attributes.Count - 1
            Attribute = Attributes.Item(i)

            OneAttributeRow = m_HtmlRowTemplate
            ' COLOR_VALUE is replaced before VALUE because VALUE is part of it; in the other order
            ' the colour placeholder would be broken by the value replace.
            OneAttributeRow = OneAttributeRow.Replace("COLOR_VALUE", ColorTranslator.ToHtml(Attribute.DisplayColor))
            OneAttributeRow = OneAttributeRow.Replace("CAPTION", Attribute.Name)
            OneAttributeRow = OneAttributeRow.Replace("VALUE", goPublic.PrepareHtmlEmptyValue(Attribute.NewValue))

            AttributeData &= OneAttributeRow & vbCrLf
        Next

        ReportData = ReportData.Replace("USER_ATTRIBUTES", AttributeData)

        Return ReportData
    End Function

    Private Sub LoadHtmlForRecord(ByVal a As String)
        Dim FileName As String = ""

        Select Case a
            Case "", "<none>"
                'all selected items
                FileName = "about:blank"
                btnSave.Enabled = False
                btnPrintPreview.Enabled = False
                btnPrint.Enabled = False
            Case Else
                'record selected
                FileName = goPublic.TemporaryFolder() & Me.Name & ".htm"
                Dim tempSwD As System.IO.StreamWriter
                ''checks, if temporary file for printing preview can be deleted
                ''if it is used by anything, it won't be deleted - it must be deleted before starting of new project while checking of previous archives
                Try
                    ' A failed delete is ignored on purpose; the writer below then opens the same
                    ' path itself.
                    If File.Exists(FileName) Then File.Delete(FileName)
                Catch ex As Exception

                End Try

                ' The file is named after the form, so each new record replaces the previous
                ' preview.
                tempSwD = New StreamWriter(FileName)
                tempSwD.Write(a)
                tempSwD.Flush()
                tempSwD.Close()

                btnSave.Enabled = True
                btnPrintPreview.Enabled = True
                btnPrint.Enabled = True


        End Select
        wbView.Navigate(FileName)
    End Sub

    ''' <summary>
    ''' Builds the chain group, then layer, then waypoints. The group is registered before its
    ''' contents are added, and it is marked printable and not animated.
    ''' </summary>
    Private Sub CreateDatabaseGroup()
        'CREATES GROUP WITH ONE LAYER AND ONE WAYPOINT LAYER - FOR DYNAMIC DISPLAY ON MAP
        m_Group = New cGroup
        m_Group.Animated = False
        m_Group.AppGroupPrint = True
        goPublic.AppGroups.Add(m_Group)

        m_Layer = New cLayer
        m_Group.Layers.Add(m_Layer)

        m_Wpts = New cWpts
        m_Wpts.Name = Me.Text
        m_Layer.MapObjects.Add(m_Wpts)
    End Sub

    ''' <summary>
    ''' The group is unregistered first so the map stops drawing it, and then its contents are
    ''' emptied.
    ''' </summary>
    Private Sub RemoveDatabaseGroup()
        'REMOVES DB POINTS OFF MAP
        goPublic.AppGroups.Remove(m_Group)
        m_Wpts.Points.Clear()
        m_Layer.MapObjects.Clear()
        m_Group.Layers.Clear()

        ' Skips the redraw while the application is unloading.
        If goPublic.UnloadingApplication = False Then
            goPublic.RedrawScreen(False, True, True, False, True)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the whole point list from every grid row and then recomputes the bounds over all of
    ''' them.
    ''' </summary>
    Private Sub RedrawPoints()
        'DELETES ALL POINTS AND INSERT NEW - ACCORDING TO ACTUAL DATATABLE
        'RUNS WHEN LOADING DB FORM TO THE MEMORY OR AFTER ADD/DEL/EDIT.

        frmMain.Cursor = Cursors.WaitCursor
        goPublic.SetInfoText(goPublic.GetLanguageValue(989, "", "", "", "", "", "", ""), False)

        ' Clearing first stops old points from staying on the map after rows were deleted or
        ' edited.
        m_Wpts.Points.Clear()

        Dim mPoint As cPoint = Nothing
        For i As Integer = 0 To GridData.Rows.Count - 1
            mPoint = New cPoint(GridData.Rows(i).Cells("X1").Value, GridData.Rows(i).Cells("X2").Value, 0, False)
            m_Wpts.Points.Add(mPoint)
        Next
        m_Wpts.PrepareBounds()

        goPublic.SetInfoText("", True)
        frmMain.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Appends one point and passes it to PrepareBounds, so the bounds are extended without
    ''' rebuilding the whole list.
    ''' </summary>
    Private Sub AddPointToMap(ByVal PointX As Double, ByVal PointY As Double)
        Dim mPoint As New cPoint(PointX, PointY, 0, False)
        m_Wpts.Points.Add(mPoint)
        m_Wpts.PrepareBounds(mPoint)
    End Sub

    ''' <summary>
    ''' Chooses the export by the menu item's Text; any other text does nothing.
    ''' </summary>
    Private Sub EasyMenuRecordClick(ByVal a As Object, ByVal b As EventArgs)
        Select Case a.Text
            Case "pHTML"
                ExportToHtml()
            Case "pX_Y"
                ExportToFile()
        End Select
    End Sub

End Class
