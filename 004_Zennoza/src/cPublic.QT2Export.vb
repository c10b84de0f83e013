' Exports a project's points to a QT2 text file, one line per point. It walks groups, then layers,
' then map objects, then either each object's segments or its own points. Every line is built from
' 18 fields passed through CleanField and joined by a double-quote separator, then written through
' one shared StreamWriter. Point images are saved beside the export file. The file also reads an
' image file into the shared ImageBytes and ImagePropertyTag fields for import, and holds small
' helpers for shifting point times, setting movability, showing a route card, clearing profile
' data and registering loaded forms.
Imports System.IO
Imports System.Math
Imports System.Drawing.Imaging
Imports System.Text.RegularExpressions
Imports VeldaRix
Imports DravaRex.Common

Partial Public Class cPublic

    ''' <summary>
    ''' Both shared fields are reset first, so every early return leaves them Nothing. On success
    ''' ImageBytes holds the raw file bytes and ImagePropertyTag holds the file name without
    ''' extension, for example Folder "C:\img" and File "a.png" give the tag "a". Callers read these
    ''' fields after the call, not from the returned Image.
    ''' </summary>
    Private Function PreparePointImageForImport(ByVal Folder As String, ByVal File As String) As Image
        Dim FilePath As String
        Dim Img As Image

        ImageBytes = Nothing
        ImagePropertyTag = Nothing
        If File = "" Then Return Nothing
        ' The path is built by plain concatenation with a backslash. An empty File name returns
        ' before this point and skips the file check.
        FilePath = Folder & "\" & File
        If IO.File.Exists(FilePath) = False Then Return Nothing
        Try

            Dim FS As New IO.FileStream(FilePath, FileMode.Open, FileAccess.Read)

            ' The array is sized to exactly the file length. An empty file gives an empty array. A
            ' length above Integer.MaxValue makes CInt throw, and that lands in the Catch below.
            ReDim ImageBytes(CInt(FS.Length) - 1)
            FS.Read(ImageBytes, 0, ImageBytes.Length)
            FS.Close()
            FS.Dispose()
            FS = Nothing

        Catch ex As Exception
            ' A read failure is logged without a dialog, and both fields are cleared so no partial
            ' bytes stay behind.
            LogError(Script.ScriptName, Script.ScriptProcedureName, "cPublic", "PreparePointImageForImport", "read image file", ex.Message, FilePath, False)
            ImagePropertyTag = Nothing
            ImageBytes = Nothing
            Return Nothing
        End Try

        '* test
        Img = ByteArrayToImageEx(ImageBytes)
        ' Bytes that do not turn into an image are treated the same as a read failure: both fields
        ' are cleared and Nothing is returned.
        If Img Is Nothing Then
            ImagePropertyTag = Nothing
            ImageBytes = Nothing
            Return Nothing
        Else
            ImagePropertyTag = IO.Path.GetFileNameWithoutExtension(FilePath)
            Return Img
        End If

    End Function

    ''' <summary>
    ''' Returns True when the stream opened and closed without an exception. Failures on single
    ''' lines, header writes or image files only add to Errors. They show the warning message but
    ''' still let the function return True.
    ''' </summary>
    Public Function ExportProjectToQT2(ByVal Path As String) As Boolean

        Dim Ok As Boolean
        Dim Separator As String
        Dim DimensionSeparator As String
        Dim PgHead As String
        Dim PgOverride As String
        Dim LineData As String
        Dim Errors As Integer
        Dim FS As FileStream
        Dim SW As StreamWriter

        SetMouseCursor(Cursors.WaitCursor)
        SetInfoText(GetLanguageValue(434), False)


        '* initialize
        Ok = False
        ' The field separator is a single double-quote character. CleanField turns any quote
        ' inside a value into a space, so every line keeps exactly 18 fields.
        Separator = """"
        DimensionSeparator = ","
        ' The header names 18 columns, and every data line below writes the same 18 fields in this
        ' order. There are 17 separators and no trailing one.
        PgHead = "GroupName" & Separator & "GroupNote" & Separator & "LayerName" & Separator & "LayerNote" & Separator & "ObjectType" & Separator & "ObjectName" & Separator & "ObjectNote" & Separator & "ObjectDrawing" & Separator & "SegmentName" & Separator & "SegmentNote" & Separator & "SegmentDrawing" & Separator & "PointName" & Separator & "PointNote" & Separator & "PointUrl" & Separator & "PointImage" & Separator & "Longitude" & Separator & "Latitude" & Separator & "Altitude"
        ' The override text is built by GetLanguageValue from the "QT2" and separator arguments.
        ' It is written only when it differs from PgHead.
        PgOverride = GetLanguageValue(1712, "", "", "", "", "", "QT2", Separator)
        LineData = ""
        Errors = 0
        FS = Nothing
        SW = Nothing

        '* open stream-writer
        Try
            ' FileMode.Create truncates any existing file at Path.
            FS = New FileStream(Path, FileMode.Create, FileAccess.ReadWrite, FileShare.ReadWrite)
            SW = New StreamWriter(FS)
        Catch ex As Exception
            LogError(Script.ScriptName, Script.ScriptProcedureName, "cPublic", "ExportProjectToQT2", "open stream-writer", ex.Message, Path, False)
            ' Jumping to Done leaves Ok False, so the warning is shown and nothing is written.
            GoTo Done
        End Try

        '* export project data
        Try
            SW.WriteLine("[Source]")
            SW.WriteLine("PgHead=" & PgHead)
            If PgOverride <> PgHead Then SW.WriteLine("PgOverride=" & PgOverride)
            SW.Flush()
        Catch ex As Exception
            LogError(Script.ScriptName, Script.ScriptProcedureName, "cPublic", "ExportProjectToQT2", "export project data", ex.Message, "", False)
            Errors += 1
        End Try

        '* export objects
        For Each GR As cGroup In Groups
            If GR.Copyright < 1 Then
                For Each LR As cLayer In GR.Layers
                    If LR.Copyright < 1 Then
                        For Each MO As cMapObject In LR.MapObjects
                            If MO.Copyright < 1 And Not MO.IsGhost Then
                                ' A segmented object exports the points of each segment and
                                ' repeats the object's type, name, note and drawing on every line.
                                ' An object without segments exports its own points with three
                                ' empty segment fields.
                                If MO.HasSegments Then

                                    '* segment item
                                    For Each MS As cMapObject In MO.Segments
                                        If MS.Copyright < 1 And Not MS.IsGhost Then
                                            For Each PT As cPoint In MS.Points
                                                LineData = ""
                                                '* group
                                                LineData &= CleanField(GR.Name, Separator) & Separator
                                                LineData &= CleanField(GR.Note, Separator) & Separator
                                                '* layer
                                                LineData &= CleanField(LR.Name, Separator) & Separator
                                                LineData &= CleanField(LR.Note, Separator) & Separator
                                                '* map object
                                                LineData &= CleanField(MO.GetType.Name, Separator) & Separator
                                                LineData &= CleanField(MO.NameEx, Separator) & Separator
                                                LineData &= CleanField(MO.NoteEx, Separator) & Separator
                                                ' The drawing values are joined with commas. A comma
                                                ' is not the field separator, so the commas survive
                                                ' CleanField.
                                                LineData &= CleanField(MO.DrawingToDelimitedString(DimensionSeparator), Separator) & Separator
                                                '* map object segment
                                                LineData &= CleanField(MS.NameEx, Separator) & Separator
                                                LineData &= CleanField(MS.NoteEx, Separator) & Separator
                                                LineData &= CleanField(MS.DrawingToDelimitedString(DimensionSeparator), Separator) & Separator
                                                '* point
                                                LineData &= CleanField(PT.Name, Separator) & Separator
                                                LineData &= CleanField(PT.Note, Separator) & Separator
                                                LineData &= CleanField(PT.Url, Separator) & Separator
                                                LineData &= CleanField(PT.PointImageName, Separator) & Separator
                                                ' Coordinates are formatted by the current culture,
                                                ' and DecimalSeparator is replaced with a point. For
                                                ' example, "14,5" becomes "14.5" when
                                                ' DecimalSeparator is ",".
                                                LineData &= CleanField(PT.Longitude.ToString.Replace(DecimalSeparator, "."), Separator) & Separator
                                                LineData &= CleanField(PT.Latitude.ToString.Replace(DecimalSeparator, "."), Separator) & Separator
                                                LineData &= CleanField(PT.Altitude.ToString.Replace(DecimalSeparator, "."), Separator)
                                                '* confirm image file
                                                If PT.PointImageName <> "" And PT.PointImageBytes IsNot Nothing Then
                                                    ' Image bytes are written to the export file's
                                                    ' folder under PointImageName. A failed write counts
                                                    ' as an error, but the point line is still written.
                                                    If ByteArrayToFile(IO.Path.GetDirectoryName(Path) & "\" & PT.PointImageName, PT.PointImageBytes) = False Then Errors += 1
                                                End If
                                                '* write
                                                Try
                                                    SW.WriteLine(LineData)
                                                    ' Flushing after each line keeps every line written
                                                    ' so far on disk, even if a later write fails.
                                                    SW.Flush()
                                                Catch ex As Exception
                                                    LogError(Script.ScriptName, Script.ScriptProcedureName, "cPublic", "ExportProjectToQT2", "write segment point", ex.Message, LineData, False)
                                                    Errors += 1
                                                End Try
                                            Next
                                        End If
                                    Next

                                Else

                                    '* map object
                                    For Each PT As cPoint In MO.Points
                                        LineData = ""
                                        '* group
                                        LineData &= CleanField(GR.Name, Separator) & Separator
                                        LineData &= CleanField(GR.Note, Separator) & Separator
                                        '* layer
                                        LineData &= CleanField(LR.Name, Separator) & Separator
                                        LineData &= CleanField(LR.Note, Separator) & Separator
                                        '* map object
                                        LineData &= CleanField(MO.GetType.Name, Separator) & Separator
                                        LineData &= CleanField(MO.NameEx, Separator) & Separator
                                        LineData &= CleanField(MO.NoteEx, Separator) & Separator
                                        LineData &= CleanField(MO.DrawingToDelimitedString(DimensionSeparator), Separator) & Separator
                                        '* map object segment
                                        LineData &= CleanField("", Separator) & Separator
                                        LineData &= CleanField("", Separator) & Separator
                                        LineData &= CleanField("", Separator) & Separator
                                        '* point
                                        LineData &= CleanField(PT.Name, Separator) & Separator
                                        LineData &= CleanField(PT.Note, Separator) & Separator
                                        LineData &= CleanField(PT.Url, Separator) & Separator
                                        LineData &= CleanField(PT.PointImageName, Separator) & Separator
                                        LineData &= CleanField(PT.Longitude.ToString.Replace(DecimalSeparator, "."), Separator) & Separator
                                        LineData &= CleanField(PT.Latitude.ToString.Replace(DecimalSeparator, "."), Separator) & Separator
                                        LineData &= CleanField(PT.Altitude.ToString.Replace(DecimalSeparator, "."), Separator)
                                        '* confirm image file
                                        If PT.PointImageName <> "" And PT.PointImageBytes IsNot Nothing Then
                                            If ByteArrayToFile(IO.Path.GetDirectoryName(Path) & "\" & PT.PointImageName, PT.PointImageBytes) = False Then Errors += 1
                                        End If
                                        '* write
                                        Try
                                            SW.WriteLine(LineData)
                                            SW.Flush()
                                        Catch ex As Exception
                                            LogError(Script.ScriptName, Script.ScriptProcedureName, "cPublic", "ExportProjectToQT2", "write point", ex.Message, LineData, False)
                                            Errors += 1
                                        End Try
                                    Next

                                End If
                            End If
                        Next
                    End If
                Next
            End If
        Next

        '* close stream-writer
        Try
            ' An exception while closing sends control to Done with Ok still False.
            SW.Flush()
            SW.Close()
            SW.Dispose()
            FS.Close()
            FS.Dispose()
        Catch ex As Exception
            LogError(Script.ScriptName, Script.ScriptProcedureName, "cPublic", "ExportProjectToQT2", "close stream-writer", ex.Message, Path, False)
            GoTo Done
        End Try

        '* done
        Ok = True
Done:
        ' The warning appears on failure or when any error was counted. The info text and cursor
        ' are reset in every case.
        If Ok = False Or Errors > 0 Then MessageBox.Show(GetLanguageValue(1711), CStr(Script.ScriptName + GetLanguageValue(436)), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        SetInfoText("", True)
        SetMouseCursor(Cursors.Default)
        Return Ok

    End Function

#Region " export "

    ''' <summary>
    ''' Nothing becomes an empty string. CR, LF, tab and the separator are each replaced by a space,
    ''' so a value cannot break the line or add a column. For example, a note with a quote and a
    ''' newline comes out with two spaces in their place.
    ''' </summary>
    Private Function CleanField(Value As String, Separator As String) As String

        If Value Is Nothing Then Value = ""
        Value = Value.Replace(Chr(13), " ")
        Value = Value.Replace(Chr(10), " ")
        Value = Value.Replace(Chr(9), " ")
        Value = Value.Replace(Separator, " ")
        Return Value

    End Function

#End Region

    ''' <summary>
    ''' On OK, every point's DateTime is moved by the dialog's hour count, and a negative count
    ''' moves it back. The explorer and screen are then refreshed, the project is marked unsaved and
    ''' not default, and a history entry is recorded. Cancel changes nothing, and the dialog is
    ''' disposed either way.
    ''' </summary>
    Public Sub EditPointsDateTime(ByVal Name As String, ByVal Points As ArrayList)

        Dim Form As New frmEditPointsDateTime
        Dim PT As cPoint

        Form.Text = GetLanguageValue(1731, Name)
        If Form.ShowDialog(GetMainForm()) = DialogResult.OK Then
            RefreshWindows()
            SetMouseCursor(Cursors.WaitCursor)
            SetInfoText(GetLanguageValue(1734), False)
            ' Points is an ArrayList, so each element is cast to cPoint by the For Each. An
            ' element of another type would throw InvalidCastException.
            For Each PT In Points
                PT.DateTime = DateAdd(DateInterval.Hour, Form.numHours.Value, PT.DateTime)
            Next
            frmMain.fExplorer.RefreshContent()
            RedrawScreen(False, True, True, False, True)
            ProjectSaved = False
            ProjectDefault = False
            ' The history entry is recorded only after all points have been shifted and the views
            ' redrawn.
            Edit.RecordHistory(GetLanguageValue(1733, Name))
            SetInfoText("", True)
            SetMouseCursor(Cursors.Default)
        End If

        Form.Dispose()
        Form = Nothing

    End Sub

    ''' <summary>
    ''' Only the objects listed directly in Layer.MapObjects get their MoveableEx set.
    ''' </summary>
    Public Sub SetMapObjectsMoveableState(ByVal Layer As cLayer, ByVal bMoveable As Boolean)

        For Each mo As cMapObject In Layer.MapObjects
            mo.MoveableEx = bMoveable
        Next

    End Sub

    ''' <summary>
    ''' The dialog produces RouteCardHtml. On OK, the HTML is written to a fixed file,
    ''' routecard.html, in the temporary folder, replacing any earlier card, and then shown in a
    ''' modal browser window. On Cancel, no file is written.
    ''' </summary>
    Public Sub CreateRouteCard(ByVal MapObject As cMapObject)

        Dim form As New frmRouteCard
        Dim FilePath As String
        Dim SW As StreamWriter
        Dim BrowserForm As frmBrowser

        form.MapObject = MapObject
        If form.ShowDialog(GetMainForm) = DialogResult.OK Then
            '* save route card to temporary file
            FilePath = TemporaryFolder() & "\routecard.html"
            Try
                ' A failed delete is ignored. The StreamWriter opened next on the same path
                ' replaces its contents anyway.
                If IO.File.Exists(FilePath) Then IO.File.Delete(FilePath)
            Catch
            End Try
            SW = New StreamWriter(FilePath)
            SW.Write(form.RouteCardHtml)
            SW.Flush()
            SW.Close()
            '* show route card HTML page in WebBrowser
            BrowserForm = New frmBrowser
            BrowserForm.Text = GetLanguageValue(796)
            BrowserForm.WebBrowser.Navigate(FilePath)
            BrowserForm.ShowDialog(GetMainForm)
            BrowserForm.Dispose()
        End If

        form.Dispose()

    End Sub

    Public Sub ClearProfile()

        ' Does nothing unless the profile form is loaded and holds profile data.
        Dim form As frmProfile = frmMain.GetLoadedForm("profile")
        Dim data As frmProfile.sProfileData

        If form Is Nothing Then Exit Sub
        If form.ProfileData Is Nothing Then Exit Sub
        '* 29.8.2015 - odstranim ProfileIndex pro vsechny MapObjekty v seznamu profilu
        data = New frmProfile.sProfileData
        ' Every listed map object gets ProfileIndex -1 before the list is dropped, so no object
        ' keeps an index into the removed list.
        For i As Integer = 0 To form.ProfileData.Count - 1
            data = form.ProfileData(i)
            data.MapObject.ProfileIndex = -1
        Next
        ' The list is emptied before the reference is released, so anything still holding the same
        ' list instance also sees it empty.
        form.ProfileData.Clear()
        form.ProfileData = Nothing
        ' The active index is set to the same -1 value that the map objects receive, and the
        ' display and drawing are refreshed afterwards.
        form.ActiveProfileIndex = -1
        form.DisplayActiveProfile()
        form.RedrawProfile(False, True)     '... moje neanimovane kresleni
        form.ClearProfileRT()

    End Sub

    ''' <summary>
    ''' Adds the form to the main form's LoadedForms collection without checking whether it is
    ''' already there.
    ''' </summary>
    Public Sub AddToLoadedForms(ByVal form As Form)

        frmMain.LoadedForms.Add(form)

    End Sub

End Class
