' Imports GPS logs and GPX files from a connected device folder into a new group of layers, and
' copies a GPX file onto that folder. GetQuoMobileXTPath supplies the device root, and an empty
' result is treated as "not connected". On import, the files the user checks in a dialog are read
' in two passes. Each GPS log is parsed line by line by ConvertQmxtGpsLogToLayer, and each GPX
' file goes through GpsBabelConvertToGpx and then ConvertGpxToProjectObjects. Failures add to the
' caller's ByRef ErrorCount and the loop moves on. Every exit passes through the end2 label, which
' clears the info text and restores the cursor.
Imports System.IO

Partial Public Class cPublic

#Region "BRASATOR MOBILE XT"
    ''' <summary>
    ''' Returns Nothing if the device is absent, the dialog fails to init or is cancelled, or GPX
    ''' setup fails; otherwise it returns a group that may hold zero layers. ErrorCount is added to,
    ''' never reset.
    ''' </summary>
    Public Function ImportFromBrasatorMobileXTDevice(ByRef ErrorCount As Integer) As cGroup
        SetMouseCursor(Cursors.WaitCursor)
        Dim group As cGroup = Nothing
        Dim qmxtPath As String = GetQuoMobileXTPath()
        If qmxtPath = "" Then
            MessageBox.Show(GetLanguageValue(596), Script.sFcImportFromBrasatorMobileXtDevice + GetLanguageValue(422), MessageBoxButtons.OK, MessageBoxIcon.Error)
            LogError(Script.sFcImportFromBrasatorMobileXtDevice, Script.sError, "", "", "", "Brasator Mobile XT is not connected", "", False)
            group = Nothing
            GoTo end2
        End If

        Dim dlg As New frmImportFromQmxt
        ' The dialog is disposed here because the end2 exit path does not dispose it.
        If Not dlg.Init(qmxtPath) Then dlg.Dispose() : GoTo end2

        If dlg.ShowDialog(GetMainForm) <> Windows.Forms.DialogResult.OK Then dlg.Dispose() : GoTo end2
        SetMouseCursor(Cursors.WaitCursor)
        SetInfoText(GetLanguageValue(580))

        Dim arpGpsLogs As New ArrayList
        Dim arpGpxFiles As New ArrayList
        ' Checked items are copied out before the dialog is disposed, so the loops below never
        ' touch the disposed form.
        arpGpsLogs.AddRange(dlg.lstGpsLogs.CheckedItems)
        arpGpxFiles.AddRange(dlg.lstGpxFiles.CheckedItems)

        dlg.Dispose() : dlg = Nothing

        group = New cGroup
        group.Name = GetLanguageValue(1599)       'IMPORTED DATA

        For Each gpsLogName As String In arpGpsLogs
            Dim path As String = qmxtPath & "\layers\gps_logs\" & gpsLogName

            ' The converter already counts bad lines in ErrorCount; a Nothing result, meaning the
            ' file could not be opened, adds one more here.
            Dim layer As cLayer = ConvertQmxtGpsLogToLayer(path, False, ErrorCount)
            If layer IsNot Nothing Then
                group.Layers.Add(layer)
            Else
                ErrorCount += 1
            End If
        Next

        Dim ie As cPublic.sImportExport = Nothing     'gpx files are gpx11 and does not have to be changed
        ' One GPX import descriptor is reused for every file; if it cannot be prepared, the whole
        ' group is dropped, including log layers already built.
        Dim bTemp As Boolean = GetImportIEType("gpx", ie)
        If Not bTemp Then
            LogError(Script.sFcImportFromBrasatorMobileXtDevice, Script.sError, "", "", "", "Can't prepare gpx import data.", "", True)
            group = Nothing
            GoTo end2
        End If

        For Each gpxName As String In arpGpxFiles
            Dim gpxPath As String = qmxtPath & "\files\" & gpxName
            Dim gpxData As DravaRex.gpx11.gpxType = GpsBabelConvertToGpx(gpxPath, ie, False)

            If gpxData IsNot Nothing Then
                Dim tp As cGroup = ConvertGpxToProjectObjects(gpxData, gpxName, False)
                If tp IsNot Nothing Then
                    ' Only the first layer of the converted group is kept and renamed to the file
                    ' name; this assumes the conversion yields at least one layer.
                    Dim layer As cLayer = tp.Layers.Item(0)
                    layer.Name = gpxName
                    group.Layers.Add(layer)
                Else
                    ErrorCount += 1
                End If
            Else
                ErrorCount += 1
            End If
        Next

end2:
        SetInfoText("", True)
        SetMouseCursor(Cursors.Default)
        Return group
    End Function

    ''' <summary>
    ''' Returns False only when the device is absent or the copy throws; cancelling the save dialog
    ''' returns True with nothing copied.
    ''' </summary>
    Public Function ExportToBrasatorMobileXTDevice(ByVal TempGpxFile As String) As Boolean
        SetMouseCursor(Cursors.WaitCursor)
        SetInfoText(GetLanguageValue(582))

        Dim ret As Boolean = False
        Dim qmxtPath As String = GetQuoMobileXTPath()
        If qmxtPath = "" Then
            MessageBox.Show(GetLanguageValue(596), Script.sFcImportFromBrasatorMobileXtDevice + GetLanguageValue(436), MessageBoxButtons.OK, MessageBoxIcon.Error)
            LogError(Script.sFcImportFromBrasatorMobileXtDevice, Script.sError, "", "", "", "Brasator Mobile XT is not connected", "", False)
            ret = False
            GoTo end2
        End If


        Dim s As String = DateTime.Now.ToString("yyyyMMdd_HHmmss")
        Dim fileout As String = qmxtPath & "\Brasator_" & s & ".gpx"
        ' A loaded project overrides the timestamped default name, so project "Trip.prj" is
        ' exported as "<device root>\Trip.gpx".
        If ProjectFile <> "" Then fileout = qmxtPath & "\" & Path.GetFileNameWithoutExtension(ProjectFile) & ".gpx"

        ' The user is asked for a name only when the default target already exists;
        ' OverwritePrompt then confirms replacing a chosen existing file.
        If File.Exists(fileout) Then
            Dim dlg As New SaveFileDialog
            dlg.Title = GetLanguageValue(1758)      'Export as gpx file
            dlg.Filter = GetLanguageValue(1759)
            dlg.FilterIndex = 1
            dlg.InitialDirectory = qmxtPath & "\"
            dlg.FileName = Path.GetFileNameWithoutExtension(fileout)
            dlg.OverwritePrompt = True
            dlg.RestoreDirectory = False
            If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                fileout = dlg.FileName
            Else
                fileout = ""
            End If
            dlg.Dispose()
            If fileout = "" Then
                ret = True
                GoTo end2
            End If

        End If
        Try
            File.Copy(TempGpxFile, fileout, True)
        Catch ex As Exception
            LogError(Script.sFcImportFromBrasatorMobileXtDevice, Script.sError, "", "", "", ex.Message, "", True)
            ret = False
            GoTo end2
        End Try

        ret = True
end2:
        SetInfoText("", True)
        SetMouseCursor(Cursors.Default)
        Return ret
    End Function

    ''' <summary>
    ''' Each non-empty line is split on semicolons and needs at least 18 fields. Nothing is returned
    ''' only when the file cannot be opened; bad lines are logged, counted and skipped.
    ''' </summary>
    Public Function ConvertQmxtGpsLogToLayer(ByVal Path As String, ByVal bShowGUI As Boolean, ByRef ErrorCount As Integer) As cLayer
        If bShowGUI Then
            SetMouseCursor(Cursors.WaitCursor)
            SetInfoText(GetLanguageValue(432))   'Preparing data ...
        End If
        Dim layer As cLayer = Nothing
        Dim reader As StreamReader = Nothing

        Try
            reader = New StreamReader(Path)
        Catch ex As Exception
            LogError(Script.sFcImportFromBrasatorMobileXtDevice, Script.sError, "", "", "", ex.Message, Path, bShowGUI)
            layer = Nothing
            GoTo end2
        End Try
        layer = New cLayer
        layer.Name = System.IO.Path.GetFileName(Path)

        ' A single track per layer collects every segment built from the file.
        Dim track As New cTrack
        track.Name = GetLanguageValue(370) & " "
        layer.MapObjects.Add(track)

        Dim Sat As String = ""
        Dim Segment As cSegment = Nothing
        Dim line As String = ""
        Do Until reader.EndOfStream
            Try
                line = reader.ReadLine.Trim

                If line = "" Then GoTo nextLine

                Dim items() As String = Split(line, ";", -1, CompareMethod.Text)
                Dim Item As String = items(17)
                ' A new segment starts on the first line and whenever field 17 differs from the
                ' previous line's value, so the values A, A, B, A produce three segments.
                If Item <> Sat Or Segment Is Nothing Then
                    Segment = New cSegment
                    Segment.Name = GetLanguageValue(533) & " " & (track.Segments.Count + 1).ToString
                    track.Segments.Add(Segment)
                    Sat = Item
                End If

                ' Val reads the leading number of a field and yields 0 for text that does not
                ' start with one, so malformed numbers become zeros rather than errors.
                Dim p As New cPoint(Val(items(6)), Val(items(7)), Val(items(10)), False)
                If Segment.PointDefaultName <> "" Then
                    ' The counter slot (cPublic.mcParamPointsCount) is replaced by the 1-based point index in PointNameFormat. With a
                    ' format of "000", the fifth point becomes "005".
                    p.Name = Replace(Segment.PointDefaultName, cPublic.mcParamPointsCount, (Segment.Points.Count + 1).ToString(Settings.PointNameFormat))
                Else
                    p.Name = ""
                End If
                p.Note = "Fix: " & items(14)
                ' Field 5 is taken as a tick count; a value outside DateTime's range throws, and
                ' the line is then counted as an error below.
                p.DateTime = New DateTime(CLng(Val(items(5))))
                p.Speed = Val(items(12))
                p.Bearing = Val(items(13))
                p.Distance = Val(items(15))
                p.TotalDistance = Val(items(16))
                Segment.Points.Add(p)

                ' Bounds are widened point by point, so they cover only points actually added.
                Segment.PrepareBounds(p)

            Catch ex As Exception
                ' The point is added last, so a failing line adds no point, but a segment it
                ' started stays, possibly empty.
                LogError(Script.sFcImportFromBrasatorMobileXtDevice, Script.sError, "", "", "", ex.Message, line, False)
                ErrorCount += 1
            End Try
nextLine:
        Loop

        Try
            ' Errors while closing the reader are ignored; the layer is already complete.
            reader.Close() : reader.Dispose() : reader = Nothing
        Catch
        End Try

' A failed open jumps straight here, skipping the parse and returning Nothing.
end2:
        If bShowGUI Then
            SetInfoText("")
            SetMouseCursor(Cursors.Default)
        End If
        Return layer
    End Function

#End Region
End Class
