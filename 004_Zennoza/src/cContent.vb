' Holds one attachment as a name, a note, a file name and the file's raw bytes, all kept in
' memory. An instance comes from a file on disk, from explicit values, from Clone, or from a
' reader through Open. Save and Open share one binary layout: three strings, then an Int32 byte
' count, then the bytes, with -1 as the count when there is no data. Show and ExportToFile both
' write the bytes back to disk under the stored file name. Show writes into the temporary folder
' and then runs the file, while ExportToFile writes into a folder the caller chooses.
Imports System.ComponentModel

''' <summary>
''' Prida nove prvky mapovaci vrstvy - obrazky, odkazy, ...
''' </summary>
Public Class cContent

    Implements ICloneable

    Private mo_Name As String = ""									'jméno - dostupne pres Name
    Private mo_Note As String = ""									'popis - dostupny pres Note
    Private mo_FileName As String = ""								'jméno souboru - pres FileName
    ''' <summary>
    ''' Nothing means the object has no content. Save writes it as the -1 marker and FileSize
    ''' reports it as an empty string.
    ''' </summary>
    Private mo_Data As Byte() = Nothing

    Public Sub New()
        MyBase.New()
        mo_Name = ""
        mo_Note = ""
        mo_FileName = ""
        mo_Data = Nothing
    End Sub

    ''' <summary>
    ''' Name and FileName both take only the file-name part of the path, so "C:\maps\photo.jpg"
    ''' gives "photo.jpg" for both, and the whole file is read into mo_Data.
    ''' </summary>
    Public Sub New(ByVal ContentFilePath As String)
        MyBase.New()
        mo_Name = System.IO.Path.GetFileName(ContentFilePath)
        mo_Note = ""
        mo_FileName = System.IO.Path.GetFileName(ContentFilePath)
        ' FileShare.Read lets other processes keep reading the file while it is loaded.
        Dim FS As New System.IO.FileStream(ContentFilePath, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
        Dim BinReader As New System.IO.BinaryReader(FS)
        ' CInt of the stream length raises an overflow for a file longer than Int32.MaxValue
        ' bytes, so such a file is never read.
        mo_Data = BinReader.ReadBytes(CInt(FS.Length))
        BinReader.Close()
        FS.Close()
        FS.Dispose()
    End Sub

    ''' <summary>
    ''' The byte array reference is stored as given. Later changes the caller makes to that array
    ''' show up in this object.
    ''' </summary>
    Public Sub New(ByVal iName As String, ByVal iNote As String, ByVal iFileName As String, ByVal iData As Byte())
        MyBase.New()
        mo_Name = iName
        mo_Note = iNote
        mo_FileName = iFileName
        mo_Data = iData
    End Sub

    ''' <summary>
    ''' Returns the name, so list controls that hold cContent items display the name.
    ''' </summary>
    Public Overrides Function toString() As String
        Return mo_Name
    End Function

    ''' <summary>
    ''' Only resets the fields to the same values the parameterless constructor sets. The class
    ''' implements ICloneable but not IDisposable.
    ''' </summary>
    Public Overloads Sub Dispose()
        mo_Name = ""
        mo_Note = ""
        mo_FileName = ""
        mo_Data = Nothing
    End Sub

    ''' <summary>
    ''' Copies the byte array, so the copy can change its data without touching the original.
    ''' Strings can be shared because they are immutable, and Nothing data stays Nothing because New
    ''' leaves mo_Data empty.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim Co As New cContent
        Co.mo_Name = Me.mo_Name
        Co.mo_Note = Me.mo_Note
        Co.mo_FileName = Me.mo_FileName
        If Not Me.mo_Data Is Nothing Then Co.mo_Data = CType(Me.mo_Data.Clone, Byte())
        Return Co
    End Function

    ''' <summary>
    ''' Must read fields in exactly the order Save writes them. A stored count of 3 reads three
    ''' bytes, and -1 restores Nothing instead of an empty array.
    ''' </summary>
    Public Sub Open(ByVal BinReader As System.IO.BinaryReader)
        mo_Name = BinReader.ReadString
        mo_Note = BinReader.ReadString
        mo_FileName = BinReader.ReadString
        Dim l As Int32 = BinReader.ReadInt32
        If l <> -1 Then
            mo_Data = BinReader.ReadBytes(l)
        Else
            mo_Data = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Each string gets BinaryWriter's length prefix. The literal -1 is an Integer, so it goes out
    ''' as the same four-byte Int32 that Open reads back.
    ''' </summary>
    Public Sub Save(ByVal BinWriter As System.IO.BinaryWriter)
        BinWriter.Write(mo_Name)
        BinWriter.Write(mo_Note)
        BinWriter.Write(mo_FileName)
        If mo_Data Is Nothing Then
            BinWriter.Write(-1)
        Else
            BinWriter.Write(mo_Data.Length)
            BinWriter.Write(mo_Data)
        End If
    End Sub

    ''' <summary>
    ''' Shows content, returns true if succesfull
    ''' </summary>
    Public Function Show() As Boolean
        ' The folder and the file name are joined by plain concatenation, with no separator added
        ' between them.
        Dim FileToRun As String = goPublic.TemporaryFolder() & StoredFileName()
        Try
            ' Failures to delete are ignored. If the old file is still locked, the Create below
            ' fails and that failure is logged instead.
            If System.IO.File.Exists(FileToRun) Then System.IO.File.Delete(FileToRun)
        Catch ex As Exception
        End Try
        '' Zapsani do souboru
        Try
            '' Zapsani 
            Dim FS As New System.IO.FileStream(FileToRun, System.IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.Read)
            Dim BinWriter As New System.IO.BinaryWriter(FS)
            ' When mo_Data is Nothing, BinaryWriter.Write throws ArgumentNullException, so content
            ' with no data goes to the Catch and returns False.
            BinWriter.Write(mo_Data)
            BinWriter.Flush()
            BinWriter.Close()
            FS.Close()
            FS.Dispose()
        Catch ex As Exception
            goPublic.LogError(CStr(goPublic.Script.ReadLangText(1919)), CStr(goPublic.Script.ReadLangText(403)), "cContent", "Show", "", ex.Message, FileToRun, False)
            Return False
        End Try
        ' The result is whatever RunFile reports, and a successful write does not guarantee True.
        Return goPublic.RunFile(FileToRun, "")
    End Function

    ''' <summary>
    ''' Vrati true pokud se uspesne vyexportoval do specifikovaneho adresare
    ''' </summary>
    ''' <param name="Folder">Adresar, kam se ma soubor vyexportovat</param>
    Public Function ExportToFile(ByVal Folder As String) As Boolean
        ' Folder must end with a path separator, because the file name is appended directly.
        Dim FileToRun As String = Folder & StoredFileName()
        Try
            If System.IO.File.Exists(FileToRun) Then System.IO.File.Delete(FileToRun)
        Catch ex As Exception
        End Try
        '' Zapsani do souboru
        Try
            '' Zapsani 
            Dim FS As New System.IO.FileStream(FileToRun, System.IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.Read)
            Dim BinWriter As New System.IO.BinaryWriter(FS)
            BinWriter.Write(mo_Data)
            BinWriter.Flush()
            BinWriter.Close()
            FS.Close()
            FS.Dispose()
        Catch ex As Exception
            goPublic.LogError(CStr(goPublic.Script.ReadLangText(404)), CStr(goPublic.Script.ReadLangText(405)), "cContent", "ExportToFile", "", ex.Message, FileToRun, False)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Vrati jen jmeno souboru bez adresarove casti
    ''' </summary>
    Private Function StoredFileName() As String
        ' GetFileName drops any directory part of the stored name. A name with characters the path
        ' API rejects gives an empty string, so the target becomes the folder path alone.
        Try
            Return System.IO.Path.GetFileName(mo_FileName)
        Catch ex As ArgumentException
            Return ""
        End Try
    End Function

#Region " Properties "

    ''' <summary>Jmeno</summary>
    <DefaultValue(""), LocalDescription(148), LocalCategory(146, "A."), LocalDisplayName(147, "01."), DesignOnly(False), Bindable(False), [ReadOnly](False), Browsable(True)> _
    Public Property Name() As String
        Get
            Return mo_Name
        End Get
        Set(ByVal Value As String)
            mo_Name = Value
        End Set
    End Property

    ''' <summary>Popis</summary>
    ''' <value>String</value>
    <LocalDisplayName(149, "02."), Editor("Zennoza.NoteEditor", GetType(System.Drawing.Design.UITypeEditor)), LocalCategory(146, "A."), Browsable(True), LocalDescription(150), DefaultValue(""), [ReadOnly](False), DesignOnly(False), Bindable(False)> _
    Public Property Note() As String
        Get
            Return mo_Note
        End Get
        Set(ByVal Value As String)
            mo_Note = Value
        End Set
    End Property

    ''' <summary>Jmeno souboru</summary>
    ''' <returns>String</returns>
    <DesignOnly(False), [ReadOnly](True), DefaultValue(""), LocalDescription(877), LocalDisplayName(876, "03."), LocalCategory(875, "B."), Bindable(False), Browsable(True)> _
    Public ReadOnly Property FileName() As String
        Get
            ' Read-only here, so it changes only through the constructors, Clone and Open.
            Return mo_FileName
        End Get
    End Property

    ''' <summary>Velikost souboru</summary>
    ''' <returns>String</returns>
    <DefaultValue(""), LocalDescription(879), Browsable(True), LocalCategory(875, "B."), Bindable(False), DesignOnly(False), [ReadOnly](True), LocalDisplayName(878, "04.")> _
    Public ReadOnly Property FileSize() As String
        Get
            If mo_Data Is Nothing Then
                Return ""
            Else
                ' Passes the byte count to the shared formatter, so the displayed size always
                ' matches the data held in memory.
                Return goPublic.ConvertFileSizeToString(mo_Data.Length)
            End If
        End Get
    End Property

#End Region


End Class
