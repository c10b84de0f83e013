Imports System.IO
Imports System.Net

''' <summary>
''' Fetches one file to a local path, reporting its size and the bytes received as it goes
''' (frmInstall's progress bar) and any failure through FileDownloadFailed. The source may be
''' an http(s) or file address or a plain path on this machine.
''' </summary>
Public Class WebFileDownloader

    Public Event FileDownloadSizeObtained(ByVal iFileSize As Long)
    Public Event AmountDownloadedChanged(ByVal iNewProgress As Long)
    Public Event FileDownloadComplete()
    Public Event FileDownloadFailed(ByVal ex As Exception)

    ''' <summary>
    ''' Copies Source to Destination; True when every byte arrived.
    ''' </summary>
    Public Function DownloadFileWithProgress(ByVal Source As String, ByVal Destination As String) As Boolean
        Dim sError As String = ""
        Return DownloadFileEx(Source, Destination, sError)
    End Function

    ''' <summary>
    ''' As DownloadFileWithProgress, with the failure's message in ErrorMessage.
    ''' </summary>
    Public Function DownloadFileEx(ByVal Source As String, ByVal Destination As String, ByRef ErrorMessage As String) As Boolean
        ErrorMessage = ""
        Dim sPart As String = Destination & ".part"
        Try
            Dim uSource As Uri = Nothing
            If Not Uri.TryCreate(Source, UriKind.Absolute, uSource) Then uSource = New Uri(Path.GetFullPath(Source))
            Dim oRequest As WebRequest = WebRequest.Create(uSource)
            Using oResponse As WebResponse = oRequest.GetResponse()
                Dim lSize As Long = oResponse.ContentLength
                If lSize > 0 Then RaiseEvent FileDownloadSizeObtained(lSize)
                Dim lTotal As Long = 0
                Using sIn As Stream = oResponse.GetResponseStream(), sOut As New FileStream(sPart, FileMode.Create, FileAccess.Write)
                    Dim bBuffer(65535) As Byte
                    Dim iRead As Integer = sIn.Read(bBuffer, 0, bBuffer.Length)
                    While iRead > 0
                        sOut.Write(bBuffer, 0, iRead)
                        lTotal += iRead
                        ' Progress is reported against a known size only (frmInstall's bar is set to it).
                        If lSize > 0 Then RaiseEvent AmountDownloadedChanged(lTotal)
                        iRead = sIn.Read(bBuffer, 0, bBuffer.Length)
                    End While
                End Using
                If lSize > 0 AndAlso lTotal <> lSize Then Throw New IOException(String.Format("{0} of {1} bytes received from {2}", lTotal, lSize, Source))
            End Using
            If File.Exists(Destination) Then File.Delete(Destination)
            File.Move(sPart, Destination)
            RaiseEvent FileDownloadComplete()
            Return True
        Catch ex As Exception
            Try
                If File.Exists(sPart) Then File.Delete(sPart)
            Catch
            End Try
            ErrorMessage = ex.Message
            RaiseEvent FileDownloadFailed(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A byte count as text, e.g. 1536 gives "1.50 KB".
    ''' </summary>
    Public Shared Function FormatFileSize(ByVal Size As Long) As String
        Dim sUnits() As String = {"Bytes", "KB", "MB", "GB", "TB"}
        Dim dSize As Double = Size
        Dim iUnit As Integer = 0
        While dSize >= 1024 AndAlso iUnit < sUnits.Length - 1
            dSize /= 1024
            iUnit += 1
        End While
        If iUnit = 0 Then Return Size.ToString() & " " & sUnits(0)
        Return dSize.ToString("0.00") & " " & sUnits(iUnit)
    End Function

End Class
