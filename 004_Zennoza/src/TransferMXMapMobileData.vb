''' <summary>
''' One file for frmTransferMXMapMobileProgress to upload: the local file (inFile), the folder under
''' the device's MXMap folder it goes to (baseDir), and the sub-folders below that (outFile,
''' separated by "\"; "" for none).
''' </summary>
Public Class TransferMXMapMobileData
    Public inFile As String = ""
    Public baseDir As String = ""
    Public outFile As String = ""
End Class
