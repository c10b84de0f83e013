Imports System.Threading
Imports System.IO
Imports System.Xml
Imports System.Security.Cryptography

''' <summary>
''' Runs on a worker thread started at load. It first copies each queued file to its destination,
''' then rebuilds the .wpn and .gpn files through Transfer2014, and reports the outcome through
''' ResultDialog when the form closes.
''' </summary>
Public Class frmTransferMapsProgress
    Public QmxtPath As String = Nothing
    ''' <summary>
    ''' Items are read as cTransferFile with Src, Dst and EncPass. The caller must fill this before
    ''' the form is shown, because DoTransfer starts from the Load handler and reads Count straight
    ''' away.
    ''' </summary>
    Public TransferFiles As ArrayList = Nothing
    '=======================================================
    Dim Thr As Thread = Nothing
    ''' <summary>
    ''' FormLoad sets this to Cancel, and it becomes OK only when DoTransfer finishes every file.
    ''' FormClosed copies it into DialogResult, so closing early or cancelling reports Cancel.
    ''' </summary>
    Private ResultDialog As System.Windows.Forms.DialogResult = Windows.Forms.DialogResult.None
    '=======================================================
    Private DoCancel As Boolean = False
    '=======================================================
    Private Main As frmMain = Nothing
    '=======================================================
    Public Sub DoTransfer()
        ' This method runs on the thread started in FormLoad and touches controls directly.
        ' FormLoad turns off the cross-thread check so these calls do not throw.
        Me.Cursor = Cursors.WaitCursor
        lbInfo.Text = GetLanguageValue(955)
        '---
        pbarMain.Minimum = 0
        ' The bar counts files from 0. Standard copies set Value to the file's index, and
        ' Transfer2014 later adds one per .gpn file, so the bar moves only on files that are
        ' actually handled.
        pbarMain.Maximum = TransferFiles.Count - 1
        '---
        Dim ErrorCount As Integer = 0
        '---
        Dim Files2014 As New ArrayList
        For i As Integer = 0 To TransferFiles.Count - 1
            Dim f As cTransferFile = TransferFiles(i)
            '---
            Dim CopyOk As Boolean = True
            ' An existing destination with the same byte length counts as already transferred and
            ' is skipped. .wpn and .gpn files are queued again every time, because their output is
            ' rebuilt rather than copied.
            If System.IO.File.Exists(f.Dst) Then
                Select Case System.IO.Path.GetExtension(f.Src)
                    Case ".gpn", ".wpn"
                        ' nekontroluj ...
                    Case Else
                        ' kontroluj velikosti souboru
                        Dim fi1 As New FileInfo(f.Src)
                        Dim fi2 As New FileInfo(f.Dst)
                        If fi1.Length = fi2.Length Then
                            CopyOk = False
                        End If
                End Select
            End If
            '---
            Dim UpdatePB As Boolean = False
            If CopyOk Then
                Try
                    Dim ext As String = System.IO.Path.GetExtension(f.Src)
                    Select Case ext
                        Case ".gpn", ".wpn"
                            ' These files are not copied here. They are collected in their
                            ' original order so Transfer2014 can group each .wpn with the .gpn
                            ' files that follow it.
                            Files2014.Add(f)
                        Case Else
                            ' standard copy
                            lbInfo.Text = GetLanguageValue(1610, System.IO.Path.GetFileName(f.Src))
                            ' Overwrite is allowed because a same-size destination was filtered
                            ' out above, so anything reaching here is new or has a different
                            ' length.
                            System.IO.File.Copy(f.Src, f.Dst, True)
                            UpdatePB = True
                    End Select
                Catch ex As Exception
                    ' A failed copy is logged and counted but does not stop the loop; the count
                    ' decides which final message is shown.
                    LogError(Script.AppName, Script.AppVersion, "frmTransferMapsProgress", "DoTransfer", "File.Copy", ex.Message, f.Src & vbCrLf & f.Dst, False)
                    ErrorCount += 1
                End Try
            End If
            '---
            If DoCancel Then
                ' Cancel is checked only between files, so a copy in progress completes first.
                ' Returning here skips Transfer2014 and the summary message.
                ResultDialog = Windows.Forms.DialogResult.Cancel
                Me.Close()
                Exit Sub
            End If
            '---
            If UpdatePB Then
                pbarMain.Value = i
            End If
        Next
        ' ErrorCount is passed ByRef so failures in the rebuilding stage add to those from
        ' copying.
        Call Transfer2014(Files2014, ErrorCount)
        ' zobraz vysledky
        If ErrorCount > 0 Then
            MessageBox.Show(GetLanguageValue(1611), Script.AppName + GetLanguageValue(1604), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            MessageBox.Show(GetLanguageValue(1612), Script.AppName + GetLanguageValue(1604), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        ' OK is set even when errors were counted, so the warning box is the only sign of partial
        ' failure.
        ResultDialog = Windows.Forms.DialogResult.OK
        Me.Cursor = Cursors.Default
        Me.Close()
    End Sub
    '=======================================================
    Private Sub Transfer2014(ByRef Files2014 As ArrayList, ByRef ErrorCount As Integer)
        ' Holds the position in Files2014 of each .wpn, plus an end sentinel; each .wpn and the
        ' .gpn files after it, up to the next .wpn, form one group. Example: [wpn, gpn, gpn, wpn,
        ' gpn] gives [0, 3, 5], so group 0 covers items 1–2 and group 1 covers item 4. .gpn files
        ' that come before the first .wpn fall in no group and are not exported.
        Dim FirstFilesID As New List(Of Integer)
        '---
        For i As Integer = 0 To Files2014.Count - 1
            Dim f As cTransferFile = Files2014(i)
            If System.IO.Path.GetExtension(f.Src) = ".wpn" Then
                FirstFilesID.Add(i)
            End If
        Next
        ' The sentinel lets the last group end at the end of the list. With no .wpn at all, the
        ' list holds only the sentinel and the group loop runs zero times.
        FirstFilesID.Add(Files2014.Count)
        '---
        For i As Integer = 0 To FirstFilesID.Count - 2
            Dim MapInfo As cTransferFile = Files2014(FirstFilesID(i))
            '---
            Dim XMLDoc As New System.Xml.XmlDocument
            ' The .wpn is decrypted with the pass carried by its cTransferFile, then unpacked and
            ' parsed. The resulting XML holds the pdf entries used by ExportMapPdfs and the pdfpt
            ' points used by ExportPdfPts.
            Try
                Dim encData As Byte() = File.ReadAllBytes(MapInfo.Src)
                Dim InStream As New MemoryStream(encData)
                Dim DeCryptStream As New MemoryStream
                Call Security.DecryptStreamFromMemory(InStream, MapInfo.EncPass, DeCryptStream)
                ' extrakce z 7z
                Call Zip.SevenZip.UnZip(DeCryptStream, InStream)
                ' konverze na XML
                XMLDoc.XmlResolver = Nothing
                ' With XmlResolver set to Nothing, the load does not fetch external DTDs or
                ' entities.
                XMLDoc.Load(InStream)
            Catch ex As Exception
                ' If the package cannot be read, the whole group is skipped and counted as one
                ' error. Its .gpn files are not exported and its progress steps are not added.
                LogError(Script.AppName, Script.AppVersion, "frmTransferMapsProgress", "Transfer2014", "ReadPackage", ex.Message, MapInfo.Src, False)
                ErrorCount += 1
                Continue For
            End Try
            ' y runs strictly between this .wpn and the next one, so the .wpn itself is never
            ' passed to ExportMapPdfs.
            For y As Integer = FirstFilesID(i) + 1 To FirstFilesID(i + 1) - 1
                Try
                    ' Each .gpn is exported in its own Try, so one bad file costs one error while
                    ' the rest of the group continues. All of them share XMLDoc, and each export
                    ' edits its pdf entries in place.
                    Call ExportMapPdfs(Files2014(y), XMLDoc, MapInfo.EncPass)
                Catch ex As Exception
                    LogError(Script.AppName, Script.AppVersion, "frmTransferMapsProgress", "Transfer2014", "ExportMapPdfs", ex.Message, Files2014(y).Src + " -> " + Files2014(y).Dst, False)
                    ErrorCount += 1
                End Try
                Try
                    ' The increment is wrapped so that a value past Maximum is ignored instead of
                    ' ending the group with an error.
                    pbarMain.Value += 1
                Catch ex As Exception

                End Try
                If DoCancel Then
                    ResultDialog = Windows.Forms.DialogResult.Cancel
                    Me.Close()
                    Exit Sub
                End If
            Next
            Try
                ' Runs once per group, after all its maps, and writes to the .wpn's own
                ' destination path.
                Call ExportPdfPts(MapInfo, XMLDoc)
            Catch ex As Exception
                LogError(Script.AppName, Script.AppVersion, "frmTransferMapsProgress", "Transfer2014", "ExportPdfPts", ex.Message, MapInfo.Src + " -> " + MapInfo.Dst, False)
                ErrorCount += 1
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Copies out only the PDFs listed for this map. Each PDF is read from the source at its
    ''' recorded offset, decrypted with Pass, encrypted again with AesEncrypt, and appended to a new
    ''' stream that is written to f.Dst.
    ''' </summary>
    Private Sub ExportMapPdfs(ByRef f As cTransferFile, ByRef XMLDoc As System.Xml.XmlDocument, ByVal Pass As String)
        lbInfo.Text = GetLanguageValue(1610, System.IO.Path.GetFileName(f.Src))
        Dim DstDir = System.IO.Path.GetDirectoryName(f.Dst)
        If Not Directory.Exists(DstDir) Then System.IO.Directory.CreateDirectory(DstDir)
        Dim MapName As String = System.IO.Path.GetFileName(f.Src)
        ' stream as a source for Map files with PDF files
        Dim SrcMapStream As FileStream = System.IO.File.OpenRead(f.Src)
        ' stream for storing all PDF files
        Dim PdfsExportStream As New MemoryStream()
        Dim BinaryReader As BinaryReader = New BinaryReader(SrcMapStream)
        Dim BinaryWriter As BinaryWriter = New BinaryWriter(PdfsExportStream)
        ' Entries are matched to this map by their file attribute ending with the source file
        ' name, so a path prefix in the XML does not prevent a match.
        Dim PdfsList As XmlNodeList = XMLdoc.GetElementsByTagName("pdf")
        Dim iPDF, lPDF As Integer, Bytes() As Byte
        Dim PdfMemStream As MemoryStream
        Dim DecPdfMemStream As MemoryStream
        '---
        Try
        For Each PdfElement As XmlNode In PdfsList
            Dim file As String = PdfElement.Attributes("file").Value
            ' Each matching element rewrites f.Dst with everything gathered so far, so the last
            ' write holds the PDFs of every match. If nothing matches, no file is written, though
            ' the directory has been created.
            If file.EndsWith(MapName) Then
                For Each Pdf As XmlNode In PdfElement
                    ' index is a byte offset into the source file and length is the byte count to
                    ' read; each child of the matched pdf element describes one PDF.
                    iPDF = Convert.ToInt32(Pdf.Attributes("index").Value)
                    lPDF = Convert.ToInt32(Pdf.Attributes("length").Value)
                    ReDim Bytes(lPDF)
                    ' Position is going to be set on the stream
                    SrcMapStream.Seek(iPDF, SeekOrigin.Begin)
                    ' ReadBytes replaces the buffer from ReDim and returns fewer bytes if the file
                    ' ends before length.
                    Bytes = BinaryReader.ReadBytes(lPDF)
                    PdfMemStream = New MemoryStream(Bytes)
                    DecPdfMemStream = New MemoryStream
                    Call Security.DecryptStreamFromMemory(PdfMemStream, Pass, DecPdfMemStream)
                    ' SHA1 + AES 256 encryption
                    Bytes = AesEncrypt(DecPdfMemStream.ToArray, Pass)
                    PdfMemStream.Close()
                    PdfMemStream.Dispose()
                    DecPdfMemStream.Close()
                    DecPdfMemStream.Dispose()
                    ' set new index and length to XML
                    Pdf.Attributes("index").InnerText = PdfsExportStream.Position.ToString()
                    ' The index is taken before the write, so it is the offset where these bytes
                    ' begin in the new file. Example: if the first PDF encrypts to 1040 bytes, it
                    ' gets index 0 and length 1040, and the next one gets index 1040.
                    Pdf.Attributes("length").InnerText = Bytes.Length.ToString()
                    BinaryWriter.Write(Bytes)
                Next
                ' zapis exportovaneho PDF do 
                System.IO.File.WriteAllBytes(f.Dst, PdfsExportStream.ToArray())
            End If
        Next
        Finally
            SrcMapStream.Close()
            PdfsExportStream.Close()
        End Try
    End Sub
    '---------------------------------------------------------------
    Private Sub WritePdfPt(ByRef PdfPt As XmlNode, ByRef BinaryWriter As BinaryWriter)
        ' Writes one point in the layout ReadPdfPt reads back: the name as a length-prefixed
        ' string; x, y, zone and north as Single; the marker count as Int32; then each marker.
        Dim PtAttributes As XmlAttributeCollection = PdfPt.Attributes
        '---
        Dim PtName As String = PtAttributes("name").Value
        Dim PtX As Single = Convert.ToSingle(PtAttributes("x").Value)
        Dim PtY As Single = Convert.ToSingle(PtAttributes("y").Value)
        Dim PtZone As Single = Convert.ToSingle(PtAttributes("zone").Value)
        Dim PtNorth As Single = Convert.ToSingle(PtAttributes("north").Value)
        ' Despite its name, this holds the number of child markers, which tells the reader how
        ' many marker records follow.
        Dim PtElevation As Integer = PdfPt.ChildNodes.Count
        '---
        BinaryWriter.Write(PtName)
        BinaryWriter.Write(PtX)
        BinaryWriter.Write(PtY)
        BinaryWriter.Write(PtZone)
        BinaryWriter.Write(PtNorth)
        BinaryWriter.Write(PtElevation)
        '---
        For Each PdfMarker As XmlNode In PdfPt.ChildNodes
            Call WritePdfMarker(PdfMarker, BinaryWriter)
        Next
    End Sub
    '---------------------------------------------------------------
    Private Sub WritePdfMarker(ByRef PdfMarker As XmlNode, ByRef BinaryWriter As BinaryWriter)
        ' Each marker is a fixed 24-byte record: four Singles, then photos and waypoint as Int32.
        Dim MartAttributes As XmlAttributeCollection = PdfMarker.Attributes
        '---
        Dim MartX As Single = Convert.ToSingle(MartAttributes("x").Value)
        Dim MartY As Single = Convert.ToSingle(MartAttributes("y").Value)
        Dim MartZone As Single = Convert.ToSingle(MartAttributes("zone").Value)
        Dim MartNorth As Single = Convert.ToSingle(MartAttributes("north").Value)
        '---
        Dim HasPhotos As Integer = Convert.ToInt32(MartAttributes("photos").Value)
        Dim HasWaypoint As Integer = Convert.ToInt32(MartAttributes("waypoint").Value)
        '---
        BinaryWriter.Write(MartX)
        BinaryWriter.Write(MartY)
        BinaryWriter.Write(MartZone)
        BinaryWriter.Write(MartNorth)
        BinaryWriter.Write(HasPhotos)
        BinaryWriter.Write(HasWaypoint)
    End Sub
    '=======================================================
    Private Function AesEncrypt(ByRef Text As Byte(), ByRef Pass As String) As Object
        ' Uses default RijndaelManaged settings (128-bit block, CBC, PKCS7 padding). Output is the
        ' input rounded up to the next multiple of 16, adding a full block when already aligned:
        ' 1030 bytes become 1040, and 1024 bytes also become 1040.
        Dim Key As Byte() = Nothing
        Dim IV As Byte() = Nothing
        Call GetAesKeyIv(Pass, Key, IV)
        'Create an RijndaelManaged object
        ' with the specified key and IV.
        Dim rijAlg As RijndaelManaged = New RijndaelManaged
        '---
        Dim msEncrypt As New MemoryStream
        Dim csEncrypt As New CryptoStream(msEncrypt, rijAlg.CreateEncryptor(Key, IV), CryptoStreamMode.Write)
        '---
        csEncrypt.Write(Text, 0, Text.Length)
        ' FlushFinalBlock writes the padded last block; without it msEncrypt would lack the final
        ' bytes.
        csEncrypt.FlushFinalBlock()
        csEncrypt.Close()
        '---
        Dim FileContent() As Byte = msEncrypt.ToArray()
        Return FileContent
    End Function
    '=======================================================
    Private Sub GetAesKeyIv(ByVal str As String, ByRef Key() As Byte, ByRef IV() As Byte)
        Key = GetAesKey(str)
        IV = GetAesIv(str)
    End Sub
    '=======================================================
    Private Function GetAesKey(ByVal str As String) As Byte()
        ' Each character must fit in one byte. Convert.ToByte throws OverflowException for a
        ' character above 255, which fails that map's export.
        Dim CharArr() As Char = str.ToCharArray()
        Dim StrLen As Integer = CharArr.Length
        Dim ByteArr(StrLen - 1) As Byte
        For i As Integer = 0 To StrLen - 1
            ByteArr(i) = Convert.ToByte(CharArr(i))
        Next
        Dim Sha1 As New SHA1Managed
        Dim HashArr() As Byte = Sha1.ComputeHash(ByteArr)
        ' SHA-1 gives 20 bytes. They fill the first 20 bytes of a 32-byte key and the last 12 are
        ' zero, giving a 256-bit key.
        Dim MyKey(31) As Byte
        For i As Integer = 0 To 19
            MyKey(i) = HashArr(i)
        Next
        For i As Integer = 20 To 31
            MyKey(i) = 0
        Next
        Return MyKey
    End Function
    '=======================================================
    Private Function GetAesIv(ByVal str As String) As Byte()
        Dim CharArr() As Char = str.ToCharArray()
        Dim StrLen As Integer = CharArr.Length
        Dim ByteArr(StrLen - 1) As Byte
        For i As Integer = 0 To StrLen - 1
            ByteArr(i) = Convert.ToByte(CharArr(i))
        Next
        Dim Sha1 As New SHA1Managed
        Dim HashArr() As Byte = Sha1.ComputeHash(ByteArr)
        ' The IV is the first 16 bytes of the same hash, so it equals the first 16 bytes of the
        ' key that GetAesKey derives from the same pass.
        Dim MyIV(15) As Byte
        For i As Integer = 0 To 15
            MyIV(i) = HashArr(i)
        Next
        Return MyIV
    End Function
    '---------------------------------------------------------------
    Private Sub ExportPdfPts(ByRef MapInfo As cTransferFile, ByRef XMLDoc As System.Xml.XmlDocument)
        lbInfo.Text = GetLanguageValue(1610, System.IO.Path.GetFileName(MapInfo.Src))
        ' An existing destination is read first so its stored photos and waypoint values are
        ' copied into the XML before the file is overwritten.
        If System.IO.File.Exists(MapInfo.Dst) Then
            Call ReadPdfPts(MapInfo.Dst, XMLDoc)
        End If
        '---
        Dim DstStream As New MemoryStream()
        Dim DstBinaryWriter As BinaryWriter = New BinaryWriter(DstStream)
        Dim PdfPtsList As XmlNodeList = XMLDoc.GetElementsByTagName("pdfpt")
        '---
        Dim PdfPtsCount As Integer = PdfPtsList.Count
        ' The file starts with an Int32 point count, which ReadPdfPts uses to know how many point
        ' records follow.
        DstBinaryWriter.Write(PdfPtsCount)
        '---
        For Each PdfPt As XmlNode In PdfPtsList
            Call WritePdfPt(PdfPt, DstBinaryWriter)
        Next
        '---
        Dim ExportData As Byte() = DstStream.ToArray()
        ' The data is built in memory and written in one call, so the old file stays readable for
        ' ReadPdfPts above and is replaced only here.
        System.IO.File.WriteAllBytes(MapInfo.Dst, ExportData)
    End Sub
    '---------------------------------------------------------------
    Private Sub ReadPdfPts(ByRef DstPath As String, ByRef XMLDoc As XmlDocument)
        ' The stream is closed in Finally so the file is released before ExportPdfPts overwrites
        ' it.
        Dim SrcStream As FileStream = File.OpenRead(DstPath)
        Try
        Dim SrcBinaryReader As BinaryReader = New BinaryReader(SrcStream)
        '---
        Dim PdfPtsList As XmlNodeList = XMLDoc.GetElementsByTagName("pdfpt")
        '---
        Dim PdfPtsCount As Integer = SrcBinaryReader.ReadInt32()
        ' Every record must be read in full even when its point is not found in the XML; otherwise
        ' later records would be read from the wrong offset.
        For i As Integer = 0 To PdfPtsCount - 1
            Call ReadPdfPt(SrcBinaryReader, PdfPtsList)
        Next
        '---
        Finally
            SrcStream.Close()
            SrcStream.Dispose()
        End Try
    End Sub
    '---------------------------------------------------------------
    Private Sub ReadPdfPt(ByRef BinaryReader As BinaryReader, ByRef PdfPtsList As XmlNodeList)
        Dim PtName As String = BinaryReader.ReadString()
        Dim PtX As Single = BinaryReader.ReadSingle()
        Dim PtY As Single = BinaryReader.ReadSingle()
        Dim PtZone As Single = BinaryReader.ReadSingle()
        Dim PtNorth As Single = BinaryReader.ReadSingle()
        Dim PtElevation As Integer = BinaryReader.ReadInt32()
        ' Points are matched by name, and the first XML point with that name receives the stored
        ' values.
        Dim ElassicPt As XmlNode = Nothing
        For Each PdfPt As XmlNode In PdfPtsList
            If PdfPt.Attributes("name").Value = PtName Then
                ElassicPt = PdfPt
                Exit For
            End If
        Next
        If ElassicPt IsNot Nothing Then
            For i As Integer = 0 To PtElevation - 1
                ' Markers are matched by position: the i-th stored marker updates the i-th child
                ' of the point.
                Call ReadPdfMarker(BinaryReader, ElassicPt.ChildNodes(i))
            Next
        Else
            For i As Integer = 0 To PtElevation - 1
                ' With no matching point, the markers are still read and discarded to keep the
                ' reader aligned.
                Call ReadPdfMarker(BinaryReader, Nothing)
            Next
        End If
    End Sub
    '---------------------------------------------------------------
    Private Sub ReadPdfMarker(ByRef BinaryReader As BinaryReader, ByRef PtMarker As XmlNode)
        ' Coordinates are read only to move past them. Only photos and waypoint are written into
        ' the XML, replacing the values from the package.
        Dim MrtX As Single = BinaryReader.ReadSingle()
        Dim MrtY As Single = BinaryReader.ReadSingle()
        Dim MrtZone As Single = BinaryReader.ReadSingle()
        Dim MrtNorth As Single = BinaryReader.ReadSingle()
        Dim MrtPhotos As Integer = BinaryReader.ReadInt32()
        Dim MrtWpt As Integer = BinaryReader.ReadInt32()
        If PtMarker IsNot Nothing Then
            Dim Attrs As XmlAttributeCollection = PtMarker.Attributes
            Attrs("photos").Value = MrtPhotos.ToString()
            Attrs("waypoint").Value = MrtWpt.ToString()
        End If
    End Sub
    '=======================================================
    Private Sub InitLang()
        Me.Text = GetLanguageValue(1608)
        btnCancel.Text = GetLanguageValue(374)
        ' Labels
        lbInfo.Text = ""
    End Sub
    '=======================================================
    Private Sub FormLoad(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Lets DoTransfer, running on Thr, set labels and the progress bar directly.
        CheckForIllegalCrossThreadCalls = False
        Call InitLang()
        '---
        ResultDialog = Windows.Forms.DialogResult.Cancel
        ' Cancel stays the result unless DoTransfer runs to completion.
        DoCancel = False
        '---
        Main = GetMainForm()
        ' The work starts as soon as the form loads, so TransferFiles must be set before the form
        ' is shown.
        Thr = New Thread(AddressOf DoTransfer)
        Thr.Start()
    End Sub

    Private Sub frmTransferMapsProgress_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            ' Closing while the worker is still running aborts it and waits up to 500 ms. Errors
            ' from this are ignored so the close always completes.
            If Thr IsNot Nothing Then
                If Thr.IsAlive Then
                    Thr.Abort()
                    Thr.Join(500)
                End If
            End If
        Catch ex As Exception

        End Try
        Thr = Nothing
        Main = Nothing
        ' Passes the OK or Cancel decided by the worker out to the caller.
        Me.DialogResult = ResultDialog
    End Sub

    Private Sub frmTransferMapsProgress_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            ' Escape acts like the Cancel button.
            btnCancel_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        lbInfo.Text = GetLanguageValue(934)
        ' Only sets the flag. The worker sees it after the current file, or the current map in a
        ' group, and closes the form itself.
        DoCancel = True
    End Sub
End Class
