' Copies a list of local map files onto a portable device over MTP from a worker thread,
' rebuilding each file's subfolder path (relative to the configured maps folder) under the
' device's map folder. Load presets the result to Cancel and starts DoTransfer on a new thread.
' DoTransfer marshals every UI change through Invoke and first calls DeleteExistingFiles to clear
' device copies that will be replaced. It then uploads file by file, advancing the progress bar.
' The cancel button and Escape only set a flag, which the worker reads after each file; closing
' the form aborts a still-running worker and hands back Dr as the DialogResult.
Imports System.Threading
Imports QuoMtp

Public Class frmTransferMobileMapsProgress
    ''' <summary>
    ''' Device and TransferFiles are filled by the constructor and must be set before Load, because
    ''' the worker reads both without checks.
    ''' </summary>
    Public Device As PortableDevice = Nothing
    Public TransferFiles As List(Of String) = Nothing
    Private Thread As Thread = Nothing
    ''' <summary>
    ''' Dr is copied to DialogResult in the FormClosed handler; Load sets it to Cancel and only a
    ''' finished DoTransfer loop sets it to OK.
    ''' </summary>
    Private Dr As DialogResult = System.Windows.Forms.DialogResult.None
    ''' <summary>
    ''' Cancelled is set on the UI thread and polled by the worker thread once per file.
    ''' </summary>
    Private Cancelled As Boolean = False
    Private oMain As frmMain = Nothing
    Private _overwriteExisting As Boolean
    ''' <summary>The extensions whose copy on the device is never replaced.</summary>
    Private ReadOnly KeptExtensions As String() = {".mwx", ".pmd", ".pmx", ".sqlite", ".json"}

    ''' <summary>
    ''' OverwriteExisting applies only to extensions outside KeptExtensions.
    ''' </summary>
    Public Sub New(ByVal device As QuoMtp.PortableDevice, ByVal files As List(Of String), ByVal OverwriteExisting As Boolean)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Device = device
        TransferFiles = files
        _overwriteExisting = OverwriteExisting
    End Sub

    ''' <summary>
    ''' Deletes the existing mobile maps like e.g. in case of resizing the Mx_Images due to other result format, Win/Ios, ... Higher or lower resolution
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DeleteExistingFiles()
        ' deletedFiles holds the Ids of device files removed in this pass, so a later list entry
        ' with the same base name skips a match that is already gone.
        Dim deletedFiles As New List(Of String) 'keep track of deleted files to speed up the process
        Dim folder As QuoMtp.PortableDeviceFolder = Device.GetMXMapFolder
        For Each file As String In TransferFiles
            ' The relative folder comes from the lowered directory with the lowered maps folder
            ' cut out. For example, MapsFolder "C:\Maps" and file "C:\Maps\Region\Sub\a.mj" give
            ' "\region\sub", which is trimmed and split to {"region","sub"}. A file directly in
            ' the maps folder gives {""}.
            Dim dirs() = IO.Path.GetDirectoryName(file).ToLower.Replace(goPublic.Settings.MapsFolder.ToLower, "").Replace("/", "\").Trim("\").Split("\")

            Dim currentFolder As QuoMtp.PortableDeviceFolder = folder 't.e. Samsung GT-S7560M\Phone\Vectormaps\Mx_Images
            If dirs.Length > 0 And dirs(0) <> "" Then
                currentFolder = Device.GetFolder(currentFolder, dirs(0))
                If currentFolder IsNot Nothing Then
                    ' Each further path segment is looked up inside the folder found for the
                    ' previous one.
                    For i As Integer = 1 To dirs.Length - 1
                        Dim sDir As String = dirs(i)
                        currentFolder = Device.GetFolder(currentFolder, sDir)
                    Next
                End If
            Else
                'ok save in root directory of device, go with assigned folder variable ~ no subfolders < Samsung GT-S7560M\Phone\Vectormaps\Mx_Images >
                Select Case IO.Path.GetExtension(file).ToLower
                    Case ".mj" 'rendered maps
                        currentFolder = folder
                    Case ".mwx" 'adf map download archives
                        currentFolder = folder
                End Select
            End If

            If currentFolder IsNot Nothing Then

                Try
                    Dim FoundExisting As Boolean = False
                    Dim foundFile As QuoMtp.PortableDeviceFile = Nothing
                    'remove all existing maps to overwrite
                    For Each po As PortableDeviceObject In currentFolder.Files
                        'Have a look if that file already exists
                        If TypeOf po Is QuoMtp.PortableDeviceFile And System.IO.Path.GetFileNameWithoutExtension(file) = po.Name Then
                            Dim isNew As Boolean = False
                            For Each s As String In deletedFiles
                                If s = po.Id Then isNew = True
                            Next
                            If Not isNew Then
                                FoundExisting = True
                                foundFile = po
                                Exit For
                            End If
                        End If
                    Next

                    ' Only what DoTransfer would replace is deleted: with overwrite on, and never a
                    ' kept extension.
                    If FoundExisting And _overwriteExisting And Not KeptExtensions.Contains(IO.Path.GetExtension(file).ToLower) Then
                        Device.DeleteFile(foundFile, currentFolder.Id)
                        deletedFiles.Add(foundFile.Id)
                    End If
                Catch ex As Exception
                    'do nothing
                End Try
            End If
        Next
    End Sub

    Public Sub DoTransfer()

        ' Invoke runs the lambda on the UI thread and blocks the worker until it returns; the bar
        ' gets one step per listed file.
        Invoke(New MethodInvoker(
            Sub()
                Me.Cursor = Cursors.WaitCursor
                lbInfo.Text = goPublic.GetLanguageValue(955)  'copying files
                pbarMain.Minimum = 0
                pbarMain.Maximum = TransferFiles.Count
            End Sub))

        ' Deletion finishes before any upload, so a file removed there is not found below and
        ' takes the plain upload branch.
        DeleteExistingFiles()

        Dim success As Boolean = True

        Dim folder As QuoMtp.PortableDeviceFolder = Device.GetMXMapFolder

        For Each file As String In TransferFiles

            Invoke(New MethodInvoker(Sub() lbInfo.Text = "Copy file: " & System.IO.Path.GetFileName(file)))
            'resolve subfolders < /Phone/Vectormaps/..Mx_images/ >
            Dim dirs() = IO.Path.GetDirectoryName(file).ToLower.Replace(goPublic.Settings.MapsFolder.ToLower, "").Replace("/", "\").Trim("\").Split("\")

            Dim currentFolder As QuoMtp.PortableDeviceFolder = folder 't.e. Samsung GT-S7560M\Phone\Vectormaps\Mx_Images
            ' A missing folder segment is logged and marks the run as failed, and that file is not
            ' uploaded.
            If dirs.Length > 0 And dirs(0) <> "" Then
                currentFolder = Device.GetFolder(currentFolder, dirs(0))
                If currentFolder IsNot Nothing Then
                    For i As Integer = 1 To dirs.Length - 1
                        Dim sDir As String = dirs(i)
                        currentFolder = Device.GetFolder(currentFolder, sDir)
                        If currentFolder Is Nothing Then
                            goPublic.LogError(goPublic.Script.Name, goPublic.Script.FileName, "TransferMobileMaps", "DoTransfer", "CreateDirectory", "Folder not found: " & file & " ", "", False)
                            success = False
                        End If
                    Next
                Else
                    goPublic.LogError(goPublic.Script.Name, goPublic.Script.FileName, "TransferMobileMaps", "DoTransfer", "CreateDirectory", "Folder not found: " & file & " ", "", False)
                    success = False
                End If
            Else
                'ok save in root directory of device, go with assigned folder variable ~ no subfolders < Samsung GT-S7560M\Phone\Vectormaps\Mx_Images >
                Select Case IO.Path.GetExtension(file).ToLower
                    Case ".mj" 'rendered maps
                        currentFolder = folder
                    Case ".mwx" 'adf map download archives
                        currentFolder = folder
                End Select
                If currentFolder Is Nothing Then
                    goPublic.LogError(goPublic.Script.Name, goPublic.Script.FileName, "TransferMobileMaps", "DoTransfer", "CreateDirectory", "Folder not found: " & file & " ", "", False)
                    success = False
                End If
            End If

            If currentFolder IsNot Nothing Then

                Try
                    Dim found As Boolean = False
                    Dim foundfile As QuoMtp.PortableDeviceFile = Nothing
                    For Each po As PortableDeviceObject In currentFolder.Files
                        If TypeOf po Is QuoMtp.PortableDeviceFile And IO.Path.GetFileNameWithoutExtension(file) = po.Name Then
                            found = True
                            foundfile = po
                            Exit For
                        End If
                    Next
                    Dim ext As String = IO.Path.GetExtension(file).ToLower
                    ' For a kept extension, a file already on the device is left untouched
                    ' whatever the overwrite setting.
                    Dim mustCheck As Boolean = KeptExtensions.Contains(ext)
                    ' A file absent from the device is uploaded whether or not overwrite is on.
                    If Not found Then
                        Device.UploadFile(file, currentFolder.Id)
                    Else
                        ' When the file exists and overwrite is off, or its extension is kept,
                        ' nothing is done and success is not changed.
                        If found And _overwriteExisting And Not mustCheck Then
                            'file exists if and overwrite then delete it and add newley edited
                            'but not in case of input master or multi so ignore mustcheck...if mustcheck
                            Try
                                Device.DeleteFile(foundfile, currentFolder.Id)
                                Device.UploadFile(file, currentFolder.Id)
                            Catch : End Try
                        End If
                    End If
                Catch ex As Exception
                    goPublic.LogError(goPublic.Script.Name, goPublic.Script.FileName, "TransferMobileMaps", "DoTransfer", "FileDeleteGPS", "File Not Deleted from Device: " & file, ex.Message, False)
                    success = False
                End Try

            End If

            ' The bar advances for every file, including skipped and failed ones, so it reaches
            ' Maximum when the loop completes.
            Invoke(New MethodInvoker(Sub() pbarMain.Value += 1))

            ' Dr is still Cancel, as Load preset it.
            If Cancelled Then
                Invoke(New MethodInvoker(
                    Sub()
                        Me.Cursor = Cursors.Default
                        Me.Close()
                    End Sub))
                Exit Sub
            End If

        Next
        If success Then
            Invoke(New MethodInvoker(Sub() MessageBox.Show("Transfer complete.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)))
        Else
            Invoke(New MethodInvoker(Sub() MessageBox.Show("Transfer completed with errors.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)))
        End If
        ' Dr must be OK before Close, because the FormClosed handler copies it into DialogResult.
        Dr = System.Windows.Forms.DialogResult.OK
        Invoke(New MethodInvoker(
            Sub()
                Me.Cursor = Cursors.Default
                Me.Close()
            End Sub))
    End Sub

    ''' <summary>
    ''' Loads the caption and the button text from the language table and clears the info label.
    ''' </summary>
    Private Sub Localize()
        Me.Text = goPublic.GetLanguageValue(1608)
        btnCancel.Text = goPublic.GetLanguageValue(374)
        lbInfo.Text = ""

    End Sub

    ''' <summary>
    ''' Presetting Dr to Cancel means any close before the loop ends reports Cancel.
    ''' </summary>
    Private Sub TransferMobileMapsProgress_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dr = System.Windows.Forms.DialogResult.Cancel
        Cancelled = False
        oMain = goPublic.GetMainForm()
        Thread = New Thread(AddressOf DoTransfer)
        Thread.Start()
    End Sub

    ''' <summary>
    ''' If the worker is still running, it is aborted and given up to 500 ms to end; any exception
    ''' from this is ignored before the result is handed back.
    ''' </summary>
    Private Sub RotateImage_Closed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            If Thread IsNot Nothing Then
                If Thread.IsAlive Then
                    Thread.Abort()
                    Thread.Join(500)
                End If
            End If
        Catch ex As Exception

        End Try
        Thread = Nothing
        oMain = Nothing
        Me.DialogResult = Dr
    End Sub

    ''' <summary>
    ''' Escape goes through the same path as the cancel button.
    ''' </summary>
    Private Sub _KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            btnCancel_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Only the flag and the label change here; the worker thread itself closes the form once it
    ''' sees Cancelled.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        lbInfo.Text = goPublic.GetLanguageValue(934)
        Cancelled = True
    End Sub


End Class
