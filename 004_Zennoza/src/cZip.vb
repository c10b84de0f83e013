' Packs in-memory data into password-protected zip archives with the Chilkat.Zip component,
' unpacks them again, extracts whole archives to a folder, and decodes LZMA data in the nested
' class. The compress methods copy a MemoryStream's bytes into a single archive entry and write
' the archive to a file or a byte array. The uncompress methods open an archive from a file or a
' byte array and inflate only the entry at index 0 into a caller's MemoryStream, so they pair with
' archives built here. Each cZip method clears LastError first and reports failure by returning
' False, storing the exception or Chilkat's LastErrorText instead of throwing.
Option Strict Off

Public Class cZip

    ''' <summary>
    ''' Set only on failure, so read it after a False return.
    ''' </summary>
    Public LastError As Exception
    ''' <summary>
    ''' Instance of the nested LZMA decoder, created in the constructor.
    ''' </summary>
    Public SevenZip As LZMA

    Public Sub New()

        LastError = Nothing
        SevenZip = New LZMA

    End Sub

    ''' <summary>
    ''' Creates a new archive at outFile holding one password-protected entry named after outFile's
    ''' own file name; for example, data.zbk produces an entry called data.zbk. ToArray copies the
    ''' whole stream regardless of its current Position.
    ''' </summary>
    Public Function CompressFromStreamToFile(ByVal ms As System.IO.MemoryStream, ByVal outFile As String, ByVal Password As String) As Boolean

        LastError = Nothing

        Try

            Dim zip As New Chilkat.Zip()

            zip.UnlockComponent("YOUR_CHILKAT_UNLOCK_CODE")
            zip.TempDir = System.IO.Path.GetTempPath
            zip.NewZip(outFile)
            zip.PasswordProtect = True
            zip.SetPassword(Password)
            Dim ba() As Byte = ms.ToArray
            zip.AppendData(System.IO.Path.GetFileName(outFile), ba)
            ' WriteZipAndClose signals failure by returning False, so the error text is captured
            ' before Dispose.
            If Not zip.WriteZipAndClose() Then
                LastError = New Exception(zip.LastErrorText)
                zip.Dispose()
                Return False
            End If
            zip.Dispose()
            zip = Nothing
            ba = Nothing
            Return True

        Catch ex As Exception

            LastError = ex
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Same packaging as the file variant, but the archive stays in memory and the single entry is
    ''' always named "a". ByteArray is assigned only on success, so it keeps its previous value
    ''' after a failure.
    ''' </summary>
    Public Function CompressFromStreamToByteArray(ByVal ms As System.IO.MemoryStream, ByVal Password As String, ByRef ByteArray() As Byte) As Boolean

        LastError = Nothing

        Dim ba() As Byte = Nothing
        Try
            ba = ms.ToArray
        Catch ex As Exception
            LastError = New Exception("Error converting memory stream to byte array: " & ex.Message)
            Return False
        End Try

        Try

            Dim zip As New Chilkat.Zip()

            zip.UnlockComponent("YOUR_CHILKAT_UNLOCK_CODE")
            zip.TempDir = System.IO.Path.GetTempPath
            zip.PasswordProtect = True
            zip.SetPassword(Password)
            zip.AppendData("a", ba)
            Dim zipData() As Byte = zip.WriteToMemory
            ' A null or empty buffer from WriteToMemory counts as failure.
            If zipData Is Nothing OrElse zipData.Length = 0 Then
                LastError = New Exception(zip.LastErrorText)
                zip.Dispose()
                Return False
            End If
            ByteArray = zipData
            zip.CloseZip()
            zip.Dispose()
            zip = Nothing
            ba = Nothing
            Return True

        Catch ex As Exception

            LastError = ex

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Same as CompressFromStreamToByteArray except that FileName supplies the entry name. The
    ''' uncompress methods read entry 0 whatever its name, so either form can be read back.
    ''' </summary>
    Public Function CompressFromStreamToByteArrayEx(ByVal ms As System.IO.MemoryStream, ByVal Password As String, ByVal FileName As String, ByRef ByteArray() As Byte) As Boolean

        LastError = Nothing

        Dim ba() As Byte = Nothing
        Try
            ba = ms.ToArray
        Catch ex As Exception
            LastError = New Exception("Error converting memory stream to byte array: " & ex.Message)
            Return False
        End Try

        Try

            Dim zip As New Chilkat.Zip()

            zip.UnlockComponent("YOUR_CHILKAT_UNLOCK_CODE")
            zip.TempDir = System.IO.Path.GetTempPath
            zip.PasswordProtect = True
            zip.SetPassword(Password)
            zip.AppendData(FileName, ba)
            Dim zipData() As Byte = zip.WriteToMemory
            If zipData Is Nothing OrElse zipData.Length = 0 Then
                LastError = New Exception(zip.LastErrorText)
                zip.Dispose()
                Return False
            End If
            ByteArray = zipData
            zip.CloseZip()
            zip.Dispose()
            zip = Nothing
            ba = Nothing
            Return True

        Catch ex As Exception

            LastError = ex

            Return False

        End Try

    End Function
    ''' <summary>
    ''' Reads the whole file into memory and then opens it as an in-memory archive. The caller must
    ''' pass an existing stream: the inflated bytes are written at its current position, and the
    ''' stream is then rewound to 0.
    ''' </summary>
    Public Function UncompressFromFileToStream(ByVal inZipFile As String, ByVal Password As String, ByRef s As System.IO.MemoryStream) As Boolean

        LastError = Nothing

        Dim ba() As Byte = Nothing
        Try
            Dim FileStreamIn As New System.IO.FileStream(inZipFile, IO.FileMode.Open, IO.FileAccess.Read)
            ReDim ba(CInt(FileStreamIn.Length - 1))
            FileStreamIn.Read(ba, 0, ba.Length)
            FileStreamIn.Flush()
            FileStreamIn.Close()
            FileStreamIn.Dispose()
            FileStreamIn = Nothing
        Catch ex As Exception
            LastError = New Exception("Error opening source file: " & ex.Message)
            Return False
        End Try

        Try

            Using zipIn As New Chilkat.Zip()

            zipIn.UnlockComponent("YOUR_CHILKAT_UNLOCK_CODE")
            zipIn.TempDir = System.IO.Path.GetTempPath
            zipIn.PasswordProtect = True
            zipIn.SetPassword(Password)

            If zipIn.OpenFromMemory(ba) Then

                ' Only the first entry is inflated, and the compress methods above write exactly
                ' one entry.
                Dim e As Chilkat.ZipEntry = zipIn.GetEntryByIndex(0)
                Dim ba2() As Byte = e.Inflate
                s.Write(ba2, 0, ba2.Length)
                ' Rewinding lets the caller read the result at once without seeking.
                s.Seek(0, IO.SeekOrigin.Begin)
                Return True

            Else

                LastError = New Exception(zipIn.LastErrorText)
                Return False

            End If
            End Using

        Catch ex As Exception

            LastError = ex
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Same flow as UncompressFromFileToStream, but the archive bytes come from the caller.
    ''' </summary>
    Public Function UncompressFromByteArrayToStream(ByVal ByteArray() As Byte, ByVal Password As String, ByRef s As System.IO.MemoryStream) As Boolean

        LastError = Nothing

        Try

            Dim zip As New Chilkat.Zip()

            zip.UnlockComponent("YOUR_CHILKAT_UNLOCK_CODE")
            zip.TempDir = System.IO.Path.GetTempPath
            zip.PasswordProtect = True
            zip.SetPassword(Password)

            If zip.OpenFromMemory(ByteArray) Then

                Dim e As Chilkat.ZipEntry = zip.GetEntryByIndex(0)
                Dim ba2() As Byte = e.Inflate
                s.Write(ba2, 0, ba2.Length)
                s.Seek(0, IO.SeekOrigin.Begin)
                Return True

            Else

                LastError = New Exception(zip.LastErrorText)
                Return False

            End If

        Catch ex As Exception
            LastError = ex
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Deletes any existing UnzipPath folder and all its contents, then extracts ZipPath into it,
    ''' so the folder holds only this archive's files. The deletion runs before the archive is
    ''' opened, so the old folder is gone even if the open or the extraction fails. No password is
    ''' set here.
    ''' </summary>
    Public Function UnZip(ByVal ZipPath As String, ByVal UnzipPath As String) As Boolean

        LastError = Nothing
        Try
            If System.IO.Directory.Exists(UnzipPath) Then
                System.IO.Directory.Delete(UnzipPath, True)
            End If
        Catch ex As Exception
            LastError = ex
            Return False
        End Try

        Try

            Using zip As New Chilkat.Zip()

            zip.UnlockComponent("YOUR_CHILKAT_UNLOCK_CODE")
            zip.TempDir = System.IO.Path.GetTempPath

            If zip.OpenZip(ZipPath) Then
                Dim unzipResult As Integer = zip.Unzip(UnzipPath)
                ' A negative result counts as failure, and zero or more counts as success.
                If unzipResult < 0 Then
                    LastError = New Exception(zip.LastErrorText)
                    Return False
                Else
                    Return True
                End If
            Else
                LastError = New Exception(zip.LastErrorText)
                Return False
            End If
            End Using

        Catch ex As Exception
            LastError = ex
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Decodes the .lzma stream layout of the 7-Zip LZMA SDK: a 5-byte properties header, then an
    ''' 8-byte little-endian uncompressed size, then the compressed payload. These methods throw on
    ''' malformed input rather than using LastError.
    ''' </summary>
    Public Class LZMA


        ''' <summary>
        ''' Estrae dati compressi con l'algoritmo LZMA
        ''' </summary>
        Public Function UnZip(ByRef Data As Byte()) As Byte()

            ' The streams are declared As Object, so the calls on them are late-bound under Option
            ' Strict Off.
            Dim inStream As Object = New System.IO.MemoryStream(Data)
            Dim decoder As New SevenZip.Compression.LZMA.Decoder
            inStream.Seek(0, 0)
            Dim outStream As Object = New System.IO.MemoryStream
            Dim properties(5) As Byte
            ' Fewer than five bytes read means the properties header is incomplete.
            If inStream.Read(properties, 0, 5) <> 5 Then
                Throw (New Exception("input .lzma is too short"))
            End If
            Dim outSize As Long = 0
            ' Byte i is shifted left by 8*i bits. Example: bytes 00 10 00 00 00 00 00 00 give
            ' outSize 4096 (0x1000).
            For i As Integer = 0 To 7
                Dim v As Integer = inStream.ReadByte
                If (v < 0) Then
                    Throw (New Exception("Can't Read 1"))
                End If
                outSize = outSize Or (CLng(CByte(v)) << (8 * i))
            Next
            decoder.SetDecoderProperties(properties)
            ' Everything after the 13 header bytes is compressed input; for example, a 113-byte
            ' buffer gives compressedSize 100.
            Dim compressedSize As Long = inStream.Length - inStream.Position
            ' Nothing is passed as the progress callback.
            decoder.Code(inStream, outStream, compressedSize, outSize, Nothing)
            Dim FinalData() As Byte = outStream.ToArray
            Return FinalData

        End Function

        ''' <summary>
        ''' Estrae dati compressi con l'algoritmo LZMA
        ''' </summary>
        Public Function UnZip(ByRef Data As System.IO.MemoryStream) As Byte()

            ' Copies the stream to an array and delegates to the Byte() overload, so header
            ' parsing lives in one place.
            Dim DataArray() As Byte = Data.ToArray

            Return Me.UnZip(DataArray)

        End Function

        ''' <summary>
        ''' Estrae dati compressi con l'algoritmo LZMA
        ''' </summary>
        Public Sub UnZip(ByRef Data As System.IO.MemoryStream, ByRef OutData As System.IO.MemoryStream)


            ' OutData is replaced by a new stream over the decompressed bytes, so nothing is
            ' written into a stream the caller passed in.
            Dim DataArray() As Byte = Data.ToArray

            Dim Uncompressed As Byte() = Me.UnZip(DataArray)

            OutData = New System.IO.MemoryStream(Uncompressed)

        End Sub

    End Class

End Class
