' Moves GPS data between the program and the removable USB drive of a handheld receiver, in both
' directions, by finding the device's drive and passing files to the GpsBabel conversion helpers.
' Both functions take the same path: show a six-step progress bar and a wait cursor, list the
' logical drives, pick the first removable drive that passes a folder test, then convert. The
' export writes up to three time-stamped files from one temporary GPX file. The import converts
' each matching file on the device to GPX and gathers the results into a new group. The progress
' bar, info text and cursor on frmMain are shared UI state that each function sets at the start
' and resets at the end.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports DravaRex.Common
Imports DravaRex.Languages
Imports DravaRex.Strings
Imports DravaRex.Coordinates
Imports DravaRex.Registry
Imports DravaRex.SerialPort
Imports DravaRex.Messages
Imports DravaRex.TimeValue
Imports DravaRex.gpx11
Imports QuareRo
Imports Brejc.GpsTools
Imports Brejc.GpsTools.GpsShape
Imports Brejc.GpsTools.UI
Imports Brejc.GpsTools.gpx5
Imports Brejc.Framework
Imports System.IO
Imports DravaRex.Numbers

Partial Public Class cPublic

    ''' <summary>
    ''' Writes waypoints, routes and tracks from TempGpxFile to the device as separate files, each
    ''' chosen by its flag. Returns True once a drive is found and the conversions have run. Returns
    ''' False when the drives cannot be listed or no suitable drive is found, and the error is shown
    ''' in a message box and logged.
    ''' </summary>
    Public Function ConvertToMagellanUSB(ByVal TempGpxFile As String, ByVal Wpts As Boolean, ByVal Routes As Boolean, ByVal Tracks As Boolean) As Boolean
        frmMain.Cursor = System.Windows.Forms.Cursors.WaitCursor

        'Sichtbar
        SetProgressBar(0, 6, 0, False)
        SetInfoText(GetLanguageValue(582), False)

        ' False is the default result, so any path that never reaches the success branch reports
        ' failure.
        ConvertToMagellanUSB = False

        Dim Drives() As String = Nothing
        Dim DrivesRead As Boolean = True
        ' GetLogicalDrives can throw, for example when access is denied; the flag keeps the rest
        ' of the work from running on a null list.
        Try
            Drives = Directory.GetLogicalDrives()
        Catch ex As Exception
            LogError(Script.YGlzdCw6G(), Script.yl1yHTQQ0d6O(), "die Geräte konnten nicht ermittelt werden", "", "", ex.Message, "", True)
            ConvertToMagellanUSB = False
            DrivesRead = False
        End Try

        If DrivesRead Then
            ' Progress values 1 to 6 step through the range 0..6 set above, one step per stage.
            Progress.Value = 1

            If Drives Is Nothing Then
                MessageBox.Show(GetLanguageValue(596), Script.LJ2NMl61P + GetLanguageValue(436), MessageBoxButtons.OK, MessageBoxIcon.Error)
                LogError(Script.XZywiicrN(), Script.yl1yHTQQ0d6O(), "die Geräteliste konnte nicht ermittelt werden", "", "", "", "", False)
                ConvertToMagellanUSB = False
            ElseIf Drives.Length < 1 Then
                MessageBox.Show(GetLanguageValue(596), Script.LJ2NMl61P + GetLanguageValue(436), MessageBoxButtons.OK, MessageBoxIcon.Error)
                LogError(Script.XZywiicrN(), Script.yl1yHTQQ0d6O(), "die Geräteliste konnte nicht ermittelt werden", "", "", "", "", False)
                ConvertToMagellanUSB = False
            Else
                'Drives überprüfen
                Dim Drive As String = Script.V1logEaBz
                For Cont As Integer = 0 To Drives.Length - 1
                    Dim Kind As DriveInfo = Nothing
                    ' Creating a DriveInfo can fail for an unreadable entry; such drives are
                    ' skipped instead of ending the search.
                    Try
                        Kind = New DriveInfo(Drives(Cont))
                    Catch ex As Exception

                    End Try
                    If Kind Is Nothing Then Continue For 'nicht auslesbares Laufwerk ausfiltern

                    If Not Kind Is Nothing Then
                        If Kind.DriveType = DriveType.Removable Then
                            Dim AntiCount As Integer = 0
                            Dim SubFolders() As String = Nothing
                            ' Only top-level folders matching the Script.ikKJ9cQs3 pattern are
                            ' listed; if listing fails, for example on an empty card reader,
                            ' SubFolders stays Nothing and the drive is skipped.
                            Try
                                SubFolders = Directory.GetDirectories(Drives(Cont), Script.ikKJ9cQs3, SearchOption.TopDirectoryOnly)
                            Catch ex As Exception

                            End Try
                            If Not SubFolders Is Nothing Then
                                For I As Integer = 0 To SubFolders.Length - 1
                                    ' Removing the drive root turns a path into a bare folder
                                    ' name, so with root "E:\" the folder "E:\ABC" becomes "ABC"
                                    ' before the comparison.
                                    Dim Check As String = SubFolders(I).ToUpper.Replace(Drives(Cont), "")
                                    If Not (Check = Script.GMsX1PeWe Or Check = Script.ikKJ9cQs3 Or Check = Script.gYeaT5QD2) Then Continue For
                                    AntiCount = AntiCount + 1
                                Next
                                ' A drive is accepted only when more than two of its folders match
                                ' the three accepted names; the first such drive wins and the
                                ' search stops.
                                If AntiCount > 2 Then
                                    Drive = Drives(Cont)
                                    Exit For
                                End If
                            End If

                        End If
                    End If
                Next
                If Drive = Script.i01QOqg1G Then
                    MessageBox.Show(GetLanguageValue(596), Script.LJ2NMl61P + GetLanguageValue(436), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    LogError(Script.LJ2NMl61P, Script.GMsX1PeWe, "die Datei konnte nicht gespeichert werden", "", "", "", "", False)
                    ConvertToMagellanUSB = False
                Else
                    Progress.Value = 2

                    'Dateinamen erstellen
                    Dim TimeStamp As String = DateTime.Now.ToString(Script.O4sNwlVJG)
                    Dim FileNameWpts As String = Drive + Script.AF8SVUZGf + TimeStamp + Script.QoopZ1nCG
                    Dim FileNameRte As String = Drive + Script.ysq6GOrvo + TimeStamp + Script.QoopZ1nCG
                    Dim FileNameTrk As String = Drive + Script.IyIV7DpzB + TimeStamp + Script.QoopZ1nCG
                    Progress.Value = 3
                    ' The same settings object is reused, and each block sets all three write
                    ' flags so that each call writes only one kind of data into its own file.
                    Dim ExportCodeID As New sImportExport
                    ExportCodeID.Code = Script.NRMIXGBuV
                    If Wpts Then
                        ExportCodeID.WptW = True
                        ExportCodeID.RteW = False
                        ExportCodeID.TrkW = False
                        GpsBabelConvertFromGpx(TempGpxFile, FileNameWpts, ExportCodeID, False)
                    End If
                    Progress.Value = 4
                    If Routes Then
                        ExportCodeID.WptW = False
                        ExportCodeID.RteW = True
                        ExportCodeID.TrkW = False
                        GpsBabelConvertFromGpx(TempGpxFile, FileNameRte, ExportCodeID, False)
                    End If
                    Progress.Value = 5
                    If Tracks Then
                        ExportCodeID.WptW = False
                        ExportCodeID.RteW = False
                        ExportCodeID.TrkW = True
                        GpsBabelConvertFromGpx(TempGpxFile, FileNameTrk, ExportCodeID, False)
                    End If
                    ' Success is reported here whatever the conversion calls did, because their
                    ' results are not checked.
                    Progress.Value = 6

                    ConvertToMagellanUSB = True
                End If
            End If
        End If

        'Unsichtbar
        SetProgressBar(0, 0, 0, True)
        SetInfoText("", True)
        frmMain.Cursor = System.Windows.Forms.Cursors.Default
    End Function

    ''' <summary>
    ''' Reads GPS data from a device drive and returns a new group with one layer per imported file.
    ''' Returns Nothing when the drives or files cannot be listed, no device is found, or no files
    ''' exist. ErrorCount is reset to zero only after files are found, then counts files whose
    ''' conversion or object building returned Nothing; on earlier exits it keeps the caller's
    ''' value.
    ''' </summary>
    Public Function ConvertFromGarminColoradoUSB(ByVal Wpts As Boolean, ByVal Routes As Boolean, ByVal Tracks As Boolean, ByRef ErrorCount As Integer) As cGroup
        frmMain.Cursor = System.Windows.Forms.Cursors.WaitCursor

        'Sichtbar
        SetProgressBar(0, 6, 0, False)
        SetInfoText(GetLanguageValue(580), False)

        ConvertFromGarminColoradoUSB = Nothing

        Dim Drives() As String = Nothing
        Dim DrivesRead As Boolean = True
        Try
            Drives = Directory.GetLogicalDrives()
        Catch ex As Exception
            LogError(Script.Qp9G8He6U(), Script.V21dw0vuu(), "die Geräte konnten nicht ermittelt werden", "", "", ex.Message, "", True)
            ConvertFromGarminColoradoUSB = Nothing
            DrivesRead = False
        End Try

        If DrivesRead Then
            Progress.Value = 1

            If Drives Is Nothing Then
                MessageBox.Show(GetLanguageValue(596), Script.J4frj5ooV + GetLanguageValue(422), MessageBoxButtons.OK, MessageBoxIcon.Error)
                LogError(Script.Y5X47eyBc, Script.WRv3IkJCy, "die Geräteliste konnte nicht ermittelt werden", "", "", "", "", False)
                ConvertFromGarminColoradoUSB = Nothing
            ElseIf Drives.Length < 1 Then
                MessageBox.Show(GetLanguageValue(596), Script.eNhGUHCUt + GetLanguageValue(422), MessageBoxButtons.OK, MessageBoxIcon.Error)
                LogError(Script.D8vZDIzJ4, Script.VSP7I0ov3, "die Geräteliste konnte nicht ermittelt werden", "", "", "", "", False)
                ConvertFromGarminColoradoUSB = Nothing
            Else
                'Drives überprüfen
                Dim Drive As String = Script.vLcUb1ch0
                For Cont As Integer = 0 To Drives.Length - 1
                    Dim Kind As DriveInfo = Nothing
                    Try
                        Kind = New DriveInfo(Drives(Cont))
                    Catch ex As Exception

                    End Try
                    If Kind Is Nothing Then Continue For 'nicht auslesbares Laufwerk ausfiltern

                    If Not Kind Is Nothing Then
                        If Kind.DriveType = DriveType.Removable Then
                            ' A removable drive is chosen when it contains the folder Drive +
                            ' Script.ifR7OK9li; the first such drive in drive-list order is used.
                            If System.IO.Directory.Exists(Drives(Cont) + Script.ifR7OK9li) Then
                                'Garmin GPX Folder gefunden
                                Drive = Drives(Cont)
                                Exit For
                            End If
                        End If
                    End If
                Next

                If Drive = Script.WRv3IkJCy Then
                    MessageBox.Show(GetLanguageValue(596), Script.J4frj5ooV + GetLanguageValue(422), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    LogError(Script.WRv3IkJCy, Script.Lh1sPPu0B, "die Geräteliste konnte nicht ermittelt werden", "", "", "", "", False)
                    ConvertFromGarminColoradoUSB = Nothing
                Else
                    Progress.Value = 2

                    Dim FilesWpts() As String = Nothing
                    Dim FilesRead As Boolean = True
                    Try
                        ' Files are searched recursively below Drive + Script.MWjF4qVN3 with the
                        ' Script.FX3rqp1Cs pattern, so files in subfolders are imported too.
                        FilesWpts = Directory.GetFiles(Drive + Script.MWjF4qVN3, Script.FX3rqp1Cs, SearchOption.AllDirectories)
                    Catch ex As Exception
                        LogError(Script.NaSq3Wirf, Script.hKPtUZzwq, "die Geräteliste konnte nicht ermittelt werden", "", "", ex.Message, "", True)
                        ConvertFromGarminColoradoUSB = Nothing
                        FilesRead = False
                    End Try

                    If FilesRead Then
                        Progress.Value = 3

                        ' An empty file list is only a warning: the device was found but holds
                        ' nothing to import.
                        If FilesWpts.Length < 1 Then
                            MessageBox.Show(GetLanguageValue(581), Script.m84QAbq7V + GetLanguageValue(422), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            LogError(Script.iI2ukmHte, Script.SP2Ox5jiD, "kein Datentransfer möglich", "Es konnten keine Dateien zum Importieren ermittelt werden", "", "", "", False)
                            ConvertFromGarminColoradoUSB = Nothing
                        Else
                            Progress.Value = 4

                            ConvertFromGarminColoradoUSB = New cGroup
                            ConvertFromGarminColoradoUSB.Name = GetLanguageValue(575)

                            Dim TempGpx As DravaRex.gpx11.gpxType = Nothing
                            Dim TempGroup As cGroup = Nothing
                            Dim TempLayer As cLayer = Nothing
                            Dim TempCopyLayer As cLayer = Nothing
                            Dim imp As New sImportExport
                            ' The read flags come straight from the caller, so each file's
                            ' conversion is limited to the requested kinds of data.
                            imp.Code = Script.GB6qgteqS
                            imp.WptR = Wpts
                            imp.RteR = Routes
                            imp.TrkR = Tracks
                            ErrorCount = 0

                            Progress.Value = 5
                            For Each FilesWpt As String In FilesWpts
                                Dim ok As Boolean = True
                                ' The paths are upper-cased before the comparison, so a file is
                                ' skipped only when its folder equals Drive + Script.znwnaJ3VF, or
                                ' its name equals Script.djMSErQnf, exactly; skipped files do not
                                ' count as errors.
                                If Path.GetDirectoryName(FilesWpt).ToUpper = Drive + Script.znwnaJ3VF Then ok = False
                                If Path.GetFileName(FilesWpt).ToUpper = Script.djMSErQnf Then ok = False

                                If ok Then
                                    ' Each file goes through two stages, conversion to GPX and
                                    ' then to project objects; a Nothing from either stage adds
                                    ' one to ErrorCount and the file adds no layer.
                                    TempGpx = GpsBabelConvertToGpx(FilesWpt, imp, False)
                                    If TempGpx IsNot Nothing Then
                                        TempGroup = ConvertGpxToProjectObjects(TempGpx, FilesWpt, False)
                                        If TempGroup IsNot Nothing Then

                                            'Nach Layern sortieren
                                            TempCopyLayer = New cLayer
                                            TempCopyLayer.Name = Path.GetFileName(FilesWpt)
                                            ConvertFromGarminColoradoUSB.Layers.Add(TempCopyLayer)
                                            ' The map objects of every layer in the converted
                                            ' group are merged into this file's single layer;
                                            ' layers whose MapObjects is Nothing are skipped.
                                            For N1 As Integer = 0 To TempGroup.Layers.Count - 1
                                                TempLayer = TempGroup.Layers(N1)
                                                If TempLayer.MapObjects IsNot Nothing Then TempCopyLayer.MapObjects.AddRange(TempLayer.MapObjects)
                                            Next

                                        Else
                                            ErrorCount = ErrorCount + 1
                                        End If
                                    Else
                                        ErrorCount = ErrorCount + 1
                                    End If
                                End If
                            Next
                            Progress.Value = 6
                        End If
                    End If
                End If
            End If
        End If

        'Unsichtbar
        SetProgressBar(0, 0, 0, True)
        SetInfoText("", True)
        frmMain.Cursor = System.Windows.Forms.Cursors.Default
    End Function

End Class
