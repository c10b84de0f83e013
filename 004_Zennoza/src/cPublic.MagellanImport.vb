' Finds a GPS unit mounted as a removable drive and imports its GPX waypoint, route and track
' files into one new group holding a single layer. ConvertFromMagellanUSB scans the logical drives
' and picks the first removable one whose TRACK_LOGS\M2GPSDB\ACTIVE folder holds the ROUTES,
' WAYPTS and TRACKS subfolders. It gathers the .gpx files for each requested category and passes
' each file through GpsBabelConvertToGpx and then ConvertGpxToProjectObjects. The map objects from
' every converted file are merged into that one layer. Progress steps from 0 to 8, and the failure
' branches and the normal path end at the Finish label, which resets the progress bar, info text
' and cursor.
Imports DravaRex.Manager
Imports DravaRex.Common
Imports DravaRex.Units
Imports DravaRex.NET
Imports DravaRex.Layers
Imports DravaRex.GeoSrsHelper
Imports VeldaRix
Imports GpsToolsNET
Imports GpsShapeNET
Imports System.Web
Imports System.Drawing.Imaging
Imports System.IO
Imports DotNetMagic.Controls
Imports DotNetMagic.Charting
Imports DotNetMagic.Charting.Axes
Imports DotNetMagic.Charting.Annotations
Imports DotNetMagic.Charting.Styles
Imports System.Math
Imports System.Web.UI.WebControls
Imports ReliefShading.Shading
Imports QuareRo
Imports Engine3D
Imports DravaRex
Imports AreasCalculator
Imports System.Media
Imports System.Xml.Serialization
Imports DravaRex.XProjects
Imports Microsoft.Win32
Imports Microsoft.Web.WebView2.WinForms
Imports Microsoft.Web.WebView2.Core
Imports DravaRex.Routing
Imports Zennoza.RouteHelper
Imports Zennoza.Routing.RoutingEN
Imports Zennoza.MapHelper
Imports Zennoza.QuoHelper
Imports DevComponents.DotNetBar
Imports System.IO.Ports
Imports OpenNETCF.IO.Serial
Imports System.Web.Script.Serialization
Imports DotNetMagic.Core
Imports QuoMtp
Imports DevComponents.DotNetBar.Controls
Imports Send
Imports DravaRex.SRTM
Imports System.IO.Compression
Imports Brejc.Geometry
Imports SevenZip
Imports System.Security.Cryptography
Imports SpeechLib
Imports Zennoza.ImageHelper
Imports System.Web.UI
Imports Zennoza.Slope
Imports Chilkat
Imports Zennoza.WinApi
Imports Zennoza.Purchase
Imports Zennoza.Frequents
Imports System.Web.Script.Services

Partial Public Class cPublic


#Region "Declarations"

#End Region

#Region "Import"

#Region "Specialized"

#Region "Magellan"

   ''' <summary>
   ''' The three flags choose which categories are read. The result is Nothing when no drive, no
   ''' files or no drive list is found. ErrorCount returns the number of files whose conversion or
   ''' object building gave Nothing.
   ''' </summary>
   Public Function ConvertFromMagellanUSB(ByVal Wpts As Boolean, ByVal Routes As Boolean, ByVal Tracks As Boolean,
                           ByRef ErrorCount As Integer) As cGroup

      frmMain.Cursor = Cursors.WaitCursor

      ' The range 0 to 8 matches the eight Progress.Value steps set below, one for each stage of
      ' the import.
      SetProgressBar(0, 8, 0, False)
      SetInfoText(GetLanguageValue(580, "", "", "", "", "", "", ""), False)

      Dim NewObjects As cGroup = Nothing

      Dim Drives() As String = Nothing
      Try
         ' If the drive list cannot be read, the error is logged and GoTo skips straight to Finish
         ' so the UI state is still restored.
         Drives = Directory.GetLogicalDrives
      Catch ex As Exception
         LogError(Script.ApplicationName, Script.CurrentProcedureName, "", "", "", ex.Message, "", True)
         NewObjects = Nothing
         GoTo Finish
      End Try

      Progress.Value = 1

      ' A Nothing list and an empty list are handled the same way: the same message 596 is shown
      ' and the result is Nothing.
      If Drives Is Nothing Then
         MessageBox.Show(GetLanguageValue(596, "", "", "", "", "", "", ""), Script.ApplicationName + GetLanguageValue(422, "", "", "", "", "", "", ""),
                         MessageBoxButtons.OK, MessageBoxIcon.Error)
         LogError(Script.ApplicationName, Script.CurrentProcedureName, "", "", "", "", "", False)
         NewObjects = Nothing

      ElseIf Drives.Length < 1 Then
         MessageBox.Show(GetLanguageValue(596, "", "", "", "", "", "", ""), Script.ApplicationName + GetLanguageValue(422, "", "", "", "", "", "", ""),
                         MessageBoxButtons.OK, MessageBoxIcon.Error)
         LogError(Script.ApplicationName, Script.CurrentProcedureName, "", "", "", "", "", False)
         NewObjects = Nothing

      Else
         Dim GpsDrive As String = ""

         ' The scan stops at the first drive that qualifies, so if two such devices are mounted,
         ' only the one that comes earlier in drive order is imported.
         For i As Integer = 0 To Drives.Length - 1
            Dim DriveInfo As System.IO.DriveInfo = Nothing

            Try
               ' A drive whose DriveInfo cannot be built is skipped silently rather than ending
               ' the whole scan.
               DriveInfo = New System.IO.DriveInfo(Drives(i))
            Catch ex As Exception
            End Try

            If Not DriveInfo Is Nothing Then
               If DriveInfo.DriveType = DriveType.Removable Then
                  Dim MagellanCount As Integer = 0
                  Dim Dirs() As String = Nothing
                  Try
                     ' If the ACTIVE folder is missing or unreadable, the exception is swallowed
                     ' and Dirs stays Nothing, so the drive is passed over.
                     Dirs = Directory.GetDirectories(Drives(i), "TRACK_LOGS\M2GPSDB\ACTIVE\*", SearchOption.TopDirectoryOnly)
                  Catch ex As Exception
                  End Try

                  If Not Dirs Is Nothing Then
                     For j As Integer = 0 To Dirs.Length - 1
                        ' The folder name is upper-cased first, so "Routes" and "ROUTES" both
                        ' match.
                        Select Case Path.GetFileName(Dirs(j)).ToUpper
                           Case "ROUTES", "WAYPTS", "TRACKS"
                              MagellanCount += 1
                        End Select
                     Next
                     ' Folder names in one directory are unique, so a count above two means all
                     ' three category folders are present. A drive that has only two of them is
                     ' rejected.
                     If MagellanCount > 2 Then
                        ' Drive strings from GetLogicalDrives end with a backslash, for example
                        ' "E:\", which is why the paths below join the folder name without adding
                        ' a separator.
                        GpsDrive = Drives(i)
                        Exit For
                     End If
                  End If
               End If
            End If

         Next

         If GpsDrive = "" Then
            MessageBox.Show(GetLanguageValue(596, "", "", "", "", "", "", ""), Script.ApplicationName + GetLanguageValue(422, "", "", "", "", "", "", ""),
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            LogError(Script.ApplicationName, Script.CurrentProcedureName, "", "", "", "", "", False)
            NewObjects = Nothing

         Else
            Progress.Value = 2

            Dim W As String() = Nothing
            Dim R As String() = Nothing
            Dim T As String() = Nothing

            ' Categories that were not requested leave their array as Nothing. AllDirectories also
            ' picks up .gpx files in nested subfolders. These calls are not wrapped in Try.
            If Wpts Then W = Directory.GetFiles(GpsDrive & "TRACK_LOGS\M2GPSDB\ACTIVE\WAYPTS", "*.gpx", SearchOption.AllDirectories)
            If Routes Then R = Directory.GetFiles(GpsDrive & "TRACK_LOGS\M2GPSDB\ACTIVE\ROUTES", "*.gpx", SearchOption.AllDirectories)
            If Tracks Then T = Directory.GetFiles(GpsDrive & "TRACK_LOGS\M2GPSDB\ACTIVE\TRACKS", "*.gpx", SearchOption.AllDirectories)

            Progress.Value = 3

            ' For example, 3 waypoint files, no route request and 2 track files give Items = 5.
            ' Only a total of zero stops the import, with warning 581.
            Dim Items As Integer = 0
            If Not W Is Nothing Then Items += W.Length
            If Not R Is Nothing Then Items += R.Length
            If Not T Is Nothing Then Items += T.Length

            If Items < 1 Then
               MessageBox.Show(GetLanguageValue(581, "", "", "", "", "", "", ""), Script.ApplicationName + GetLanguageValue(422, "", "", "", "", "", "", ""),
                               MessageBoxButtons.OK, MessageBoxIcon.Warning)
               LogError(Script.ApplicationName, Script.CurrentProcedureName, "", "", "", "", "", False)
               NewObjects = Nothing

            Else
               Progress.Value = 4

               NewObjects = New cGroup
               NewObjects.Name = GetLanguageValue(575, "", "", "", "", "", "", "")

               Dim ol As New cLayer
               ' The group is brand new, so Layers.Count is 0 and the layer name always ends in "
               ' #1".
               ol.Name = GetLanguageValue(158, "", "", "", "", "", "", "") & " #" & CStr(NewObjects.Layers.Count + 1)
               NewObjects.Layers.Add(ol)

               Dim Gpx As gpx11.gpxType = Nothing
               Dim NO As cGroup = Nothing
               Dim ol2 As cLayer = Nothing

#Region "Import"

               Dim sie As New sImportExport
               ' The same sie record serves all three passes. Only its WptR, RteR and TrkR flags
               ' are switched before each pass, so that exactly one kind of data is read.
               sie.Code = "W"

               ' ErrorCount is reset only at this point. On the earlier failure branches it keeps
               ' whatever value the caller passed in.
               ErrorCount = 0

               Progress.Value = 5

               sie.WptR = True
               sie.RteR = False
               sie.TrkR = False
               If Not W Is Nothing Then

                  For i As Integer = 0 To W.Length - 1

                     ' Each file adds at most one to ErrorCount: one if the GPX conversion gives
                     ' Nothing, or one if the object conversion gives Nothing.
                     Gpx = GpsBabelConvertToGpx(W(i), sie, False)

                     If Not Gpx Is Nothing Then
                        NO = ConvertGpxToProjectObjects(Gpx, W(i), False)

                        If Not NO Is Nothing Then

                           ' Every layer of the converted group is flattened into ol. Layers whose
                           ' MapObjects is Nothing are skipped, so empty files add nothing and do
                           ' not count as errors.
                           For j As Integer = 0 To NO.Layers.Count - 1
                              ol2 = NO.Layers(j)
                              If Not ol2.MapObjects Is Nothing Then
                                 ol.MapObjects.AddRange(ol2.MapObjects)
                              End If
                           Next
                        Else
                           ErrorCount += 1
                        End If
                     Else
                        ErrorCount += 1
                     End If
                  Next
               End If

               Progress.Value = 6

               sie.WptR = False
               ' Route pass. It uses the same merge as the waypoint pass, so routes land in the
               ' same single layer as the waypoints.
               sie.RteR = True
               sie.TrkR = False
               If Not R Is Nothing Then

                  For i As Integer = 0 To R.Length - 1

                     Gpx = GpsBabelConvertToGpx(R(i), sie, False)

                     If Not Gpx Is Nothing Then
                        NO = ConvertGpxToProjectObjects(Gpx, R(i), False)

                        If Not NO Is Nothing Then
                           For j As Integer = 0 To NO.Layers.Count - 1
                              ol2 = NO.Layers(j)
                              If Not ol2.MapObjects Is Nothing Then
                                 ol.MapObjects.AddRange(ol2.MapObjects)
                              End If
                           Next
                        Else
                           ErrorCount += 1
                        End If
                     Else
                        ErrorCount += 1
                     End If
                  Next
               End If

               Progress.Value = 7


               sie.WptR = False
               sie.RteR = False
               ' Track pass. Its objects are appended after the waypoints and routes, which keeps
               ' the layer in the order waypoints, routes, tracks.
               sie.TrkR = True
               If Not T Is Nothing Then

                  For i As Integer = 0 To T.Length - 1

                     Gpx = GpsBabelConvertToGpx(T(i), sie, False)

                     If Not Gpx Is Nothing Then
                        NO = ConvertGpxToProjectObjects(Gpx, T(i), False)

                        If Not NO Is Nothing Then
                           For j As Integer = 0 To NO.Layers.Count - 1
                              ol2 = NO.Layers(j)
                              If Not ol2.MapObjects Is Nothing Then
                                 ol.MapObjects.AddRange(ol2.MapObjects)
                              End If
                           Next
                        Else
                           ErrorCount += 1
                        End If
                     Else
                        ErrorCount += 1
                     End If
                  Next
               End If

               Progress.Value = 8

#End Region

            End If
         End If
      End If

' The failure branches jump or fall through to this label. Resetting the progress bar, info text
' and wait cursor here keeps the UI from staying busy after an early exit.
Finish:
      SetProgressBar(0, 0, 0, True)
      SetInfoText("", True)

      frmMain.Cursor = Cursors.Default

      ' This is Nothing for every failure branch above. Otherwise it is the group with one layer,
      ' even when every file failed and the layer is empty.
      Return NewObjects

   End Function

#End Region

#End Region

#End Region

End Class
