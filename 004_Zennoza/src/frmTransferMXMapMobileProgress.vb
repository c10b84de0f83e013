Imports QuoMtp
Imports DravaRex.frmMainCommon

Public Class frmTransferMXMapMobileProgress

#Region "Fields"

    Public Device As QuoMtp.PortableDevice = Nothing
    Public TransferFiles As List(Of TransferMXMapMobileData) = Nothing

    Private m_Thread As System.Threading.Thread = Nothing

    Private m_DialogResult As DialogResult = DialogResult.None
    Private m_Canceled As Boolean = False

    Private mainForm As frmMain = Nothing

#End Region

#Region "Exception handling"

#End Region

#Region "New methods"

    Public Sub DoTransfer()

        Cursor = Cursors.WaitCursor

        lbInfo.Text = goPublic.GetLanguageValue(goPublic.LanguageItem.transferMXMap, "", "", "", "", "", "", "")
        pbarMain.Minimum = 0
        pbarMain.Maximum = TransferFiles.Count

        Dim ret = True

        Dim folderMXMap As PortableDeviceFolder = Device.GetMXMapFolder()
        Dim folder As PortableDeviceFolder = Nothing

        For Each f In TransferFiles

            ' Normalizes separators, trims edge backslashes and splits into folder levels, e.g.
            ' "\maps\north\" gives {"maps", "north"}. An empty outFile gives {""}, which skips the
            ' descent below.
            Dim outDir = f.outFile.Replace(IO.Path.DirectorySeparatorChar, "\"c).Trim(New Char() {"\"c}).Split(New Char() {"\"c})


            ' Each file starts again from its baseDir folder under the MXMap root.
            folder = Device.GetFolder(folderMXMap, f.baseDir)


            If outDir.Length > 0 And outDir(0) <> "" Then

                If Not folder Is Nothing Then

                    For i = 0 To outDir.Length - 1


                        ' Descends one level per path segment. A missing segment is logged and
                        ' marks the whole transfer as failed.
                        folder = Device.GetFolder(folder, outDir(i))
                        If folder Is Nothing Then
                            goPublic.LogError(goPublic.Script.frmRemoteControl_debug, goPublic.Script.Error, "Missing folder:", "", "", f.inFile, "", False)
                            ret = False
                        End If

                    Next
                Else
                    goPublic.LogError(goPublic.Script.frmRemoteControl_debug, goPublic.Script.Error, "Missing root folder:", "", "", f.inFile, "", False)
                    ret = False
                End If

            End If

            If Not folder Is Nothing Then
                Try
                    Dim skip = False
                    For Each f2 In folder.Files
                        ' A device file counts as already present when its Name equals the local
                        ' name without extension, e.g. "C:\data\map.mxm" matches "map".
                        If TypeOf f2 Is PortableDeviceFile And IO.Path.GetFileNameWithoutExtension(f.inFile) = f2.Name Then
                            skip = True
                        End If
                    Next
                    If Not skip Then
                        Device.UploadFile(f.inFile, folder.Id)
                    End If

                Catch ex As Exception
                    goPublic.LogError(goPublic.Script.frmRemoteControl_debug, goPublic.Script.Error, "upload", "", "", f.inFile, ex.Message, False)
                    ret = False
                End Try

            End If

            ' Advances once per file, even when the file is skipped or fails, so the bar ends at
            ' Maximum.
            pbarMain.Value = pbarMain.Value + 1

        Next

        If ret Then
            MessageBox.Show("Data was transferred successfully.", Text, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        Else
            MessageBox.Show("Error while transferring data to the device.", Text, MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End If

        ' Stays OK even when errors were reported. The result only says the loop ran to the end.
        m_DialogResult = DialogResult.OK

        Cursor = Cursors.Default

        Close()

    End Sub

    Private Sub SetLanguage()

        Text = goPublic.GetLanguageValue(goPublic.LanguageItem.frmCopyData_Header, "", "", "", "", "", "", "")
        btnCancel.Text = goPublic.GetLanguageValue(goPublic.LanguageItem.Cancel, "", "", "", "", "", "", "")

        lbInfo.Text = ""

    End Sub

#End Region

#Region "Base methods"

    Public Sub New(ByVal device As QuoMtp.PortableDevice, ByVal files As List(Of TransferMXMapMobileData), ByVal dataType As String)

        ' This call is required by the designer.
        InitializeComponent()

        Me.Device = device
        Me.TransferFiles = files
        ' Add any initialization after the InitializeComponent() call.

        Me.Text = Me.Text.Replace("XData", dataType)

    End Sub

#End Region

#Region "Form events"

    Private Sub frmTransferMXMapMobileProgress_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Lets DoTransfer, which runs on m_Thread, set lbInfo, pbarMain and Cursor and call Close
        ' without marshalling to the UI thread.
        CheckForIllegalCrossThreadCalls = False

        SetLanguage()
        ' Any close before DoTransfer finishes reports Cancel.
        m_DialogResult = DialogResult.Cancel
        m_Canceled = False

        mainForm = CType(goPublic.GetMainForm(), frmMain)

        m_Thread = New Threading.Thread(AddressOf Me.DoTransfer)
        m_Thread.Start()

    End Sub

#End Region

#Region "Thread events"

    Private Sub frmTransferMXMapMobileProgress_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        Try
            If Not m_Thread Is Nothing Then
                If m_Thread.IsAlive Then
                    ' Abort is followed by a wait of up to 500 ms. Exceptions from stopping the
                    ' thread are ignored.
                    m_Thread.Abort()
                    m_Thread.Join(500)
                End If
            End If
        Catch ex As Exception
        End Try

        m_Thread = Nothing
        mainForm = Nothing
        Me.DialogResult = m_DialogResult

    End Sub

#End Region

#Region "Working thread"

#End Region

#Region "Progress events"

#End Region

#Region "Form buttons events"

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        lbInfo.Text = goPublic.GetLanguageValue(goPublic.LanguageItem.Canceling, "", "", "", "", "", "", "")
        m_Canceled = True
    End Sub


    Private Sub frmTransferMXMapMobileProgress_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        If e.KeyCode = Keys.Escape Then
            ' KeyPreview is on, so Escape reaches this handler before the focused control.
            btnCancel_Click(Nothing, Nothing)
        End If

    End Sub

#End Region

End Class
