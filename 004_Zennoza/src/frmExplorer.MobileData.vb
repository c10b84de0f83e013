' Moves GPX data between a mobile device the user picks and the desktop, through a SOAP-style
' exchange service. Import asks for a device and a target folder, fetches the device's GPX list,
' downloads each file, moves it into the folder and then deletes it on the service. Export builds
' a temporary GPX file from the layers and groups selected in the project tree, pushes its bytes
' to the device and always removes the temporary file. Both paths log failures through
' goPublic.LogError and report a summary with message boxes.
Imports VeldaRix
Imports System.Data.SQLite
Imports System.Net.Mail
Imports Crownwood.DotNetMagic2005
Imports Crownwood.DotNetMagic2005.Common
Imports Crownwood.DotNetMagic2005.Controls
Imports Crownwood.DotNetMagic2005.Docking
Imports Crownwood.DotNetMagic2005.PropertyGrid
Imports Crownwood.DotNetMagic2005.TestApp
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.SuperGrid
Imports DevComponents.Editors
Imports System.Drawing.Drawing2D
Imports System.Xml.Serialization

Partial Public Class frmExplorer
    Inherits System.Windows.Forms.Form


    Private Sub btnImportMXMapMobileData_Click(sender As Object, e As EventArgs) Handles btnImportMXMapMobileData.Click
        ' Both LogError calls in this handler use this value to tag their entries with the current
        ' source file name.
        Dim ERROR_source As String = CurrentSourceFileName & ".rRbOBQjIIm"
        Dim selectDeviceForm As New frmMXMapMobileSelectDevice
        selectDeviceForm.ShowDialog()
        ' Any result other than OK ends the handler before the service is contacted. The dialog is
        ' disposed on both paths.
        If selectDeviceForm.DialogResult <> Windows.Forms.DialogResult.OK Then
            selectDeviceForm.Dispose()
            Exit Sub
        End If
        Dim deviceId As String = selectDeviceForm.selected_device_id
        Dim deviceName As String = selectDeviceForm.selected_device_name
        selectDeviceForm.Dispose()
        MessageBox.Show("Please, select a folder for downloading GPX files", Text, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        Dim strFolderName As String = Nothing
        Dim fbd As New FolderBrowserDialog
        If fbd.ShowDialog() = Windows.Forms.DialogResult.OK Then strFolderName = fbd.SelectedPath
        fbd.Dispose()
        ' strFolderName is set only when the folder dialog returns OK, so cancelling stops here
        ' before anything is downloaded.
        If strFolderName Is Nothing Then Exit Sub
        MessageBox.Show("Downloading GPX files from device " & deviceName, Text, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        Me.Cursor = Cursors.WaitCursor
        Dim qes As New com.braririo.exchange.QuoExchangeService
        Dim err_mess As String = ""
        Dim items() As com.braririo.exchange.gpxitem = Nothing
        Try
            ' GetGpxList signals failure by returning False and filling err_mess. Throwing turns
            ' that into an exception, so a False result and any service exception share one catch
            ' block, which logs the error, restores the cursor and exits.
            If Not qes.GetGpxList(goPublic.Script.Path, goPublic.Script.User, deviceId, "1", err_mess, items) Then Throw New Exception(err_mess)
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.ErrorHandler, goPublic.Script.DeviceId, "MXMapMobile", ERROR_source, "", "Error during downloading GPX list", ex.Message, False)
            MessageBox.Show("Error during downloading GPX files from device " & deviceName, Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Cursor = Cursors.Default
            Exit Sub
        End Try
        Me.Cursor = Cursors.Default
        If items.Length = 0 Then
            MessageBox.Show("There is no GPX file in device", Text, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        Else
            Dim all_success As Boolean = True
            Dim success_files As Integer = 0, error_files As Integer = 0
            Dim sUser As String = goPublic.Script.UserName
            Me.Cursor = Cursors.WaitCursor
            ' Each item ends in exactly one of success_files or error_files, so the two counts add
            ' up to items.Length. For example, with 5 items and 2 failures the message reads "2 of
            ' 5".
            For Each file In items
                Dim downloaded_file As String = goPublic.DownloadFile(file.path)
                ' An empty string from DownloadFile means the download failed. The item is counted
                ' as an error and its copy on the service is left alone.
                If downloaded_file = "" Then
                    all_success = False
                    error_files += 1
                    Continue For
                End If
                ' The file keeps the name it was given when downloaded, placed in the chosen
                ' folder.
                Dim gpx_file2 As String = strFolderName & "\" & IO.Path.GetFileName(downloaded_file)
                Try
                    ' Any existing file of the same name is removed first, because File.Move
                    ' throws when the destination already exists.
                    If IO.File.Exists(gpx_file2) Then IO.File.Delete(gpx_file2)
                    IO.File.Move(downloaded_file, gpx_file2)
                    ' The service copy is deleted only after the move has succeeded. If DeleteGpx
                    ' throws, the file is already in the folder but is still counted as an error.
                    qes.DeleteGpx(goPublic.Script.Path, goPublic.Script.User, goPublic.Script.UserName, file.id)
                Catch ex As Exception
                    goPublic.LogError(goPublic.Script.ErrorHandler, goPublic.Script.DeviceId, "MXMapMobile", ERROR_source, "File", "Error during download file " & downloaded_file & " to folder " & gpx_file2 & "", ex.Message, False)
                    all_success = False
                    error_files += 1
                    Continue For
                End Try
                success_files += 1
            Next
            Me.Cursor = Cursors.Default
            ' all_success is cleared on every failure path, so a single failed item switches the
            ' report to the error summary.
            If all_success Then
                MessageBox.Show("Files downloaded: " & success_files.ToString & vbCrLf & "to: " & strFolderName, Text, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Else
                MessageBox.Show("Error downloading files: " & error_files.ToString & " of " & items.Length.ToString & vbCrLf & "from deviceId: " & deviceId, Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If
    End Sub

    Private Sub btnExportMXMapMobileData_Click(sender As Object, e As EventArgs) Handles btnExportMXMobileData.Click
        Dim selectDeviceForm As New frmMXMapMobileSelectDevice
        selectDeviceForm.ShowDialog()
        If selectDeviceForm.DialogResult <> DialogResult.OK Then
            selectDeviceForm.Dispose()
            Exit Sub
        End If
        Dim deviceId As String = selectDeviceForm.selected_device_id
        Dim deviceName As String = selectDeviceForm.selected_device_name
        selectDeviceForm.Dispose()
        ' The temporary GPX file is created in the system temp folder and deleted in the Finally
        ' block below.
        Dim tmpFolder As String = IO.Path.GetTempPath
        Dim tmpGPXFile As String = Me.DoExportTmpGPXFile(tmpFolder)
        Dim qes As New com.braririo.exchange.QuoExchangeService
        Dim err_mess As String = ""
        Try
            ' PushGpx receives both the file path and its bytes. A False result is raised as an
            ' exception with the service's message.
            If Not qes.PushGpx(goPublic.Script.Path, goPublic.Script.User, deviceId, "1", tmpGPXFile, IO.File.ReadAllBytes(tmpGPXFile), err_mess) Then
                Throw New Exception(err_mess)
            End If
            MessageBox.Show("Export to device was successful", Text, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        Catch ex As Exception
            Dim inner_message As String = ""
            ' When there is an inner exception, its message is logged as the detail text alongside
            ' the outer message.
            If Not ex.InnerException Is Nothing Then
                inner_message = ex.InnerException.Message
            End If
            goPublic.LogError(goPublic.Script.ErrorHandler, goPublic.Script.DeviceId, "MXMapMobile", CurrentSourceFileName & ".btnExportMXMapMobileData_Click", "", ex.Message, inner_message, False)
            MessageBox.Show("Error during export to device", Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' This runs on success and on failure, so no exported temp file is left behind.
            IO.File.Delete(tmpGPXFile)
        End Try
    End Sub

    ''' <summary>
    ''' Only selected tree nodes whose object type is MxplLayer or LayerGroup are gathered, and all
    ''' other selections are skipped. An empty selection still passes an empty list to the
    ''' converter.
    ''' </summary>
    Private Function DoExportTmpGPXFile(ByVal tmpFolder As String) As String
        Dim items As New ArrayList
        Dim tmpGPXFile As String
        For Each n As Node In treeProject.SelectedNodes
            Dim inf As sObjectInfo = GetProjectObjectInfo(n.Key)
            If inf.ObjectType = "MxplLayer" Or inf.ObjectType = "LayerGroup" Then
                items.Add(GetProjectObject(n.Key))
            End If
        Next

        ' The file name carries a UTC timestamp so that separate exports get different names.
        tmpGPXFile = tmpFolder & "\MAPXPLORE_export_" & DateTime.UtcNow.ToString("yyyyMMddHHmmsss") & ".gpx"
        goPublic.ConvertProjectObjectsToGpxFile(items, tmpGPXFile, False, True)
        Return tmpGPXFile
    End Function

    Private Sub tabExplorer_SelectionChanged(sender As Crownwood.DotNetMagic2005.Controls.TabControl, oldTab As Crownwood.DotNetMagic2005.Controls.TabPage, newTab As Crownwood.DotNetMagic2005.Controls.TabPage) Handles tabExplorer.SelectionChanged
    End Sub

    ''' <summary>
    ''' Holds a tile's bounding coordinates, its bitmap and its level.
    ''' </summary>
    Private Structure TileInfo
        Public Left As Double
        Public Top As Double
        Public Right As Double
        Public Bottom As Double
        Public Image As Bitmap
        Public Level As Integer
    End Structure

    ''' <summary>
    ''' GetProjectObjectInfo returns this for a tree node key. DoExportTmpGPXFile uses its
    ''' ObjectType to decide which selected nodes to export.
    ''' </summary>
    Public Structure sObjectInfo
        Public ObjectType As String
        Public GroupIndex As Integer
        Public LayerIndex As Integer
        Public MapObjectIndex As Integer
        Public SegmentIndex As Integer
        Public DropLevel As Integer
    End Structure


End Class
