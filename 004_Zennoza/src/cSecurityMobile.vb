Option Strict On

Imports System.Security.Cryptography

''' <summary>
''' Offers the same public encrypt and decrypt methods as cSecurity, with the same Rijndael setup
''' and 4096-byte chunked copying, but derives key and IV from a SHA-1 hash instead of SHA-512.
''' Because of that the same password gives different key material here, so data encrypted by one
''' class cannot be decrypted by the other.
''' </summary>
Public Class cSecurityMobile

    ''' <summary>
    ''' Cleared by the constructor and again at the start of each public method, so it holds only
    ''' the exception from the latest failed call; this class has no GetLastError, so callers read
    ''' the field directly.
    ''' </summary>
    Public LastError As Exception

    Public Sub New()
        LastError = Nothing
    End Sub

    ''' <summary>
    ''' Encrypts all of s, read from offset 0, into myFile, replacing any existing file; s is closed
    ''' on success.
    ''' </summary>
    Public Function EncryptStreamToFile(ByVal s As System.IO.MemoryStream, ByVal myPassword As String, ByVal myFile As String) As Boolean

        LastError = Nothing


        Dim DiskStream As System.IO.Stream = Nothing
        Try

            ' FileMode.Create truncates an existing file, so an error later on leaves it empty or
            ' partly written.
            DiskStream = New System.IO.FileStream(myFile, System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.None)

            Dim key() As Byte = Nothing
            Dim IV() As Byte = Nothing
            SetKeyAndIV(myPassword, key, IV)


            Dim M As System.Security.Cryptography.RijndaelManaged
            M = New System.Security.Cryptography.RijndaelManaged()

            Dim encr As System.Security.Cryptography.CryptoStream
            encr = New System.Security.Cryptography.CryptoStream(DiskStream, M.CreateEncryptor(key, IV), System.Security.Cryptography.CryptoStreamMode.Write)

            Dim BufferSize As Long = 4096

            ' This buffer holds 4097 bytes because VB bounds are inclusive, but each read asks for
            ' only 4096.
            Dim dataBuf(CInt(BufferSize)) As Byte
            Dim dataRead As Integer
            Dim StreamSize As Long = s.Length
            ' A 4096-byte stream gives exactly 1 pass; 6000 bytes rounds to 1, and the remainder
            ' check raises it to 2.
            Dim MaxPos As Long = CLng(StreamSize / BufferSize)
            If StreamSize Mod BufferSize <> 0 Then MaxPos += 1
            Dim i As Integer

            s.Seek(0, IO.SeekOrigin.Begin)

            For i = 1 To CInt(MaxPos)
                dataRead = s.Read(dataBuf, 0, CInt(BufferSize))
                encr.Write(dataBuf, 0, dataRead)

            Next i
            ' Closing the CryptoStream writes the last padded block and closes DiskStream with it,
            ' so the later close calls act on a stream that is already closed.
            encr.Close()
            DiskStream.Close()
            s.Close()
            s = Nothing
            Return True

        Catch ex As Exception

            LastError = ex
            Return False

        Finally
            ' Runs after both the success path and the failure path, so the file is released even
            ' when encryption throws partway through.
            If DiskStream IsNot Nothing Then DiskStream.Close()
        End Try
    End Function

    ''' <summary>
    ''' Encrypts all of s into ms at ms's current position; ms is never reassigned despite ByRef.
    ''' </summary>
    Public Function EncryptStreamToMemory(ByVal s As System.IO.MemoryStream, ByVal myPassword As String, ByRef ms As System.IO.MemoryStream) As Boolean

        LastError = Nothing

        Try


            Dim key() As Byte = Nothing
            Dim IV() As Byte = Nothing
            SetKeyAndIV(myPassword, key, IV)

            Dim M As System.Security.Cryptography.RijndaelManaged
            M = New System.Security.Cryptography.RijndaelManaged()

            Dim encr As System.Security.Cryptography.CryptoStream
            encr = New System.Security.Cryptography.CryptoStream(ms, M.CreateEncryptor(key, IV), System.Security.Cryptography.CryptoStreamMode.Write)

            Dim BufferSize As Long = 4096
            Dim dataBuf(CInt(BufferSize)) As Byte
            Dim dataRead As Integer
            Dim StreamSize As Long = s.Length
            Dim MaxPos As Long = CLng(StreamSize / BufferSize)
            If StreamSize Mod BufferSize <> 0 Then MaxPos += 1
            Dim i As Integer

            s.Seek(0, IO.SeekOrigin.Begin)
            For i = 1 To CInt(MaxPos)
                dataRead = s.Read(dataBuf, 0, CInt(BufferSize))

                encr.Write(dataBuf, 0, dataRead)
            Next i
            ' Closing encr flushes the padding block into ms and closes ms too, so the caller
            ' reads the ciphertext with ms.ToArray.
            encr.Close()
            s.Close()
            s = Nothing

            Return True

        Catch ex As Exception

            LastError = ex
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Decrypts myFile into ts at ts's current position and rewinds ts; on failure ts keeps any
    ''' plaintext already written.
    ''' </summary>
    Public Function DecryptStreamFromFile(ByVal myFile As String, ByVal myPassword As String, ByRef ts As System.IO.MemoryStream) As Boolean


        LastError = Nothing


        Dim DiskStream As System.IO.Stream = Nothing
        Try
            DiskStream = New System.IO.FileStream(myFile, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)

            DiskStream.Seek(0, IO.SeekOrigin.Begin)
            Dim key() As Byte = Nothing
            Dim IV() As Byte = Nothing
            SetKeyAndIV(myPassword, key, IV)

            Dim M As System.Security.Cryptography.RijndaelManaged
            M = New System.Security.Cryptography.RijndaelManaged()

            Dim Decr As System.Security.Cryptography.CryptoStream


            Decr = New System.Security.Cryptography.CryptoStream(DiskStream, M.CreateDecryptor(key, IV), System.Security.Cryptography.CryptoStreamMode.Read)
            Dim BufferSize As Long = 4096

            Dim dataBuf(CInt(BufferSize)) As Byte
            Dim dataRead As Integer
            ' The pass count is based on the ciphertext length, which is 1 to 16 bytes longer than
            ' the plaintext after PKCS7 padding, so it covers all the decrypted data.
            Dim StreamSize As Long = DiskStream.Length
            Dim MaxPos As Long = CLng(StreamSize / BufferSize)
            If StreamSize Mod BufferSize <> 0 Then MaxPos += 1
            Dim i As Integer

            For i = 1 To CInt(MaxPos)

                dataRead = Decr.Read(dataBuf, 0, CInt(BufferSize))
                ts.Write(dataBuf, 0, dataRead)
            Next i

            DiskStream.Close()
            ' Clearing DiskStream after the close makes the Finally block skip a second close on
            ' the success path.
            DiskStream = Nothing
            ts.Seek(0, IO.SeekOrigin.Begin)
            Return True

        Catch ex As Exception

            LastError = ex
            Return False

        Finally
            If DiskStream IsNot Nothing Then DiskStream.Close()
        End Try
    End Function

    ''' <summary>
    ''' Decrypts all of s, rewound to 0 first, into ts at its current position, then rewinds ts; s
    ''' is closed only on success.
    ''' </summary>
    Public Function DecryptStreamFromMemory(ByVal s As System.IO.MemoryStream, ByVal myPassword As String, ByRef ts As System.IO.MemoryStream) As Boolean


        LastError = Nothing

        Try

            s.Seek(0, IO.SeekOrigin.Begin)
            Dim key() As Byte = Nothing
            Dim IV() As Byte = Nothing
            SetKeyAndIV(myPassword, key, IV)

            Dim M As System.Security.Cryptography.RijndaelManaged
            M = New System.Security.Cryptography.RijndaelManaged()

            Dim Decr As System.Security.Cryptography.CryptoStream


            Decr = New System.Security.Cryptography.CryptoStream(s, M.CreateDecryptor(key, IV), System.Security.Cryptography.CryptoStreamMode.Read)

            Dim BufferSize As Long = 4096
            Dim dataBuf(CInt(BufferSize)) As Byte
            Dim dataRead As Integer
            Dim StreamSize As Long = s.Length
            Dim MaxPos As Long = CLng(StreamSize / BufferSize)
            If StreamSize Mod BufferSize <> 0 Then MaxPos += 1
            Dim i As Integer

            For i = 1 To CInt(MaxPos)
                dataRead = Decr.Read(dataBuf, 0, CInt(BufferSize))
                ts.Write(dataBuf, 0, dataRead)
            Next i

            s.Close()
            s = Nothing
            ts.Seek(0, IO.SeekOrigin.Begin)

            Return True

        Catch ex As Exception

            LastError = ex
            Return False

        End Try
    End Function

    ''' <summary>
    ''' Both values come from the same password, so decryption can rebuild the exact pair that
    ''' encryption used.
    ''' </summary>
    Private Sub SetKeyAndIV(ByVal myPassword As String, ByRef key() As Byte, ByRef IV() As Byte)
        ' Convert myPassword to key and IV 
        key = GetKey(myPassword)
        IV = GetIV(myPassword)

    End Sub
    ''' <summary>
    ''' This Routine Calculates a SHA1 Key As an Array Of Bytes.
    ''' </summary>
    ''' 
    ''' <param name="InString">The String From Which To Calc The SHA1 Key</param>
    ''' <returns>The SHA1 Key As An Array Of Bytes</returns>
    Private Function GetKey(ByVal InString As String) As Byte()
        Dim Mystring() As Char

        ' Characters map to bytes through Asc and CByte, so a character whose ANSI code is outside
        ' 0 to 255 throws. An empty password gives a zero-length array because its upper bound is
        ' -1.
        Mystring = InString.ToCharArray()
        Dim uB As Integer = Mystring.GetUpperBound(0)
        Dim ByteArray(uB) As Byte
        For I As Integer = 0 To Mystring.GetUpperBound(0)
            ByteArray(I) = CByte(Asc(Mystring(I)))
        Next
        Dim SHA As New System.Security.Cryptography.SHA1Managed
        ' SHA-1 gives only 20 bytes, so bytes 0 to 19 fill the key and positions 20 to 31 are set
        ' to zero, giving a 32-byte key whose last 12 bytes are always zero.
        Dim SHAKEY() As Byte = SHA.ComputeHash(ByteArray)
        Dim KEY(31) As Byte
        '256 bit
        For I As Integer = 0 To 31
            If I < 20 Then KEY(I) = SHAKEY(I) Else KEY(I) = 0
        Next
        Return KEY
    End Function
    ''' <summary>
    ''' This Routine Calculates a SHA1 key as an array of bytes.
    ''' </summary>
    ''' 
    ''' <param name="InString">The String From Which To Calc the SHA1 Key</param>
    ''' <returns>The SHA1 Key As An Array Of Bytes</returns>
    Private Function GetIV(ByVal InString As String) As Byte()
        Dim Mystring() As Char

        Mystring = InString.ToCharArray()
        Dim uB As Integer = Mystring.GetUpperBound(0)
        Dim ByteArray(uB) As Byte
        For I As Integer = 0 To Mystring.GetUpperBound(0)
            ByteArray(I) = CByte(Asc(Mystring(I)))
        Next
        Dim SHA As System.Security.Cryptography.SHA1Managed
        SHA = New System.Security.Cryptography.SHA1Managed()
        ' The hash input is built exactly as in GetKey, so this is the same 20-byte hash the key
        ' was cut from.
        Dim SHAKEY() As Byte = SHA.ComputeHash(ByteArray)
        Dim KEY(15) As Byte
        '128 bit
        For I As Integer = 32 To 47
            KEY(I - 32) = SHAKEY(I - 32 + 4)
        Next
        Return KEY
    End Function

End Class
