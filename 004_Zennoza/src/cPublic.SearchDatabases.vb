' Builds SearchDbs from the files in the search folder under the data folder. Each file is
' unzipped into one memory stream, decrypted into a second, parsed with XPath, and its description
' nodes are copied into a cQuoSearch entry. Activation comes from ReadActVal and the subscription
' from ReadSubVal, both keyed by SpecVal plus the entry's key. A failure in one file is logged and
' counted, and the loop moves on to the next file. One message box then reports any failures, and
' the list is sorted when at least one file loaded.
Imports Zennoza.QuoScript
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.IO
Imports DravaRex

Partial Public Class cPublic

#Region "Search DBs"

    ''' <summary>
    ''' Returns True when at least one file loaded. It returns False when the folder is missing,
    ''' empty or can't be listed, or when every file failed. The folder check runs before SearchDbs
    ''' is cleared, so a missing folder leaves the previous list in place.
    ''' </summary>
    Public Function ReadSearchDbs() As Boolean
        If Not IO.Directory.Exists(Settings.DataFolder & cSearchDirectories.QuoSearch) Then Return False

        SearchDbs.Clear()
        Dim strFiles As String() = Nothing

        Try
            strFiles = IO.Directory.GetFiles(Settings.DataFolder & cSearchDirectories.QuoSearch, cSearchDirectories.Filter, SearchOption.TopDirectoryOnly)
            ' An empty folder returns here after the clear, which leaves SearchDbs empty.
            If strFiles.Length < 1 Then
                Return False
            End If

        Catch ex As Exception
            LogError(Script.ClassName, Script.ProcedureName, "", "", "", ex.Message, "", True)
            Return False
        End Try

        Dim Xml As XPathDocument = Nothing
        Dim XNav As XPathNavigator = Nothing
        Dim XNodes As XPathNodeIterator = Nothing
        Dim XNodesSub As XPathNodeIterator = Nothing
        ' Counts files that failed at any stage; at the end this count is compared with the number
        ' of files to decide the result.
        Dim readErrors As Integer = 0

        For i As Integer = 0 To strFiles.Length - 1
            'Read XML files
            Dim XmlStreamCrypted As New MemoryStream
            Dim XmlStream As New MemoryStream
            ' Each stage writes into the stream the next stage reads. A failed unzip or decrypt
            ' therefore skips parsing and logs that component's LastError instead.
            If Zip.UncompressFromFileToStream(strFiles(i), "ZIP_PASSWORD_PLACEHOLDER", XmlStreamCrypted) Then
                If Security.DecryptStreamFromMemory(XmlStreamCrypted, "ENCRYPTION_PASSWORD_PLACEHOLDER", XmlStream) Then
                    Try
                        Xml = New XPathDocument(XmlStream)
                        XNav = Xml.CreateNavigator()
                        ' Moves from the document node to its first child, which is where the
                        ' ReadValueFromXml lookups below start.
                        XNav.MoveToFirstChild()
                    Catch ex2 As Exception
                        LogError(Script.ClassName, Script.ProcedureName, "", "", "", ex2.Message, "", False)
                        readErrors += 1
                        ' Skips building the entry and goes straight to disposal, so a parse
                        ' failure still releases both streams.
                        GoTo CleanUp
                    End Try

                    Try
                        'Read national languageversions
                        Dim search As New cQuoSearch
                        ' The node name carries the language setting; with Language "de" the node
                        ' read is name_de.
                        search.Name = ReadValueFromXml(XNav, cSearchXml.Info & Settings.Language)
                        search.Build = ReadValueFromXml(XNav, cSearchXml.InfoVer)
                        search.Key = ReadValueFromXml(XNav, cSearchXml.InfoKey)
                        search.Database = ReadValueFromXml(XNav, cSearchXml.Database)
                        search.ZipPass = ReadValueFromXml(XNav, cSearchXml.ZipPass)
                        search.EncPass = ReadValueFromXml(XNav, cSearchXml.EncPass)
                        ' Val parses only the leading numeric part, so a missing or non-numeric
                        ' value gives 0.
                        search.CoordValue = Val(ReadValueFromXml(XNav, cSearchXml.CoordFactor))
                        ' The activation lookup key is SpecVal, then the entry key, then the pdb
                        ' suffix; key abc looks up qsrabcpdb. Any non-empty value counts as
                        ' activated.
                        If ReadActVal(cPublic.SpecVal & search.Key & cSearchXml.InfoActCrypted) <> "" Then
                            search.Activated = True
                        Else
                            search.Activated = False
                        End If
                        search.Subscription = ReadSubVal(cPublic.SpecVal & search.Key)
                        ' The name is marked only when the entry has neither an activation nor a
                        ' valid subscription.
                        If Not search.Activated And Not search.Subscription.IsValid() Then
                            search.Name &= cMsg.NotActivated
                        End If

                        SearchDbs.Add(search)

                    Catch ex As Exception
                        LogError(Script.ClassName, Script.ProcedureName, "", "", "", ex.Message, "", False)
                        readErrors += 1
                    End Try
                Else
                    LogError(Script.ClassName, Script.ProcedureName, "", "", "", Security.LastError.Message, "", False)
                    readErrors += 1
                End If
            Else
                LogError(Script.ClassName, Script.ProcedureName, "", "", "", Zip.LastError.Message, "", False)
                readErrors += 1
            End If

CleanUp:
            ' Errors during disposal are swallowed, so cleanup can't end the loop early.
            Try
                If Not XmlStreamCrypted Is Nothing Then XmlStreamCrypted.Dispose()
                If Not XmlStream Is Nothing Then XmlStream.Dispose()
            Catch ex As Exception
            End Try
        Next

        If readErrors > 0 Then
            MessageBox.Show(GetLanguageValue(998, "", "", "", "", "", "", ""), Script.ClassName + GetLanguageValue(999, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        ' With three files and one failure, 1 < 3, so the list is sorted and True is returned.
        ' With three failures it returns False and leaves the list unsorted. A failed sort is only
        ' logged, and the loaded entries still count as success.
        If readErrors < strFiles.Length Then
            Try
                SearchDbs.Sort()
            Catch ex As Exception
                LogError(Script.ClassName, Script.ProcedureName, "", "", "", ex.Message, "", False)
            End Try
            Return True
        Else
            Return False
        End If
    End Function

#End Region


    ''' <summary>Where the search databases lie: every file of the search folder under the data folder.</summary>
    Private NotInheritable Class cSearchDirectories
        Public Const QuoSearch As String = "\search"
        Public Const Filter As String = "*.*"
    End Class

    ''' <summary>
    ''' The nodes of a search database's description that ReadSearchDbs reads, named like those of
    ''' the database descriptions (cPublic.Databases); Info is followed by the language code.
    ''' </summary>
    Private NotInheritable Class cSearchXml
        Public Const Info As String = "name_"
        Public Const InfoVer As String = "build"
        Public Const InfoKey As String = "key"
        Public Const Database As String = "database"
        Public Const ZipPass As String = "zippass"
        Public Const EncPass As String = "encpass"
        Public Const CoordFactor As String = "coordfactor"
        Public Const InfoActCrypted As String = "pdb"
    End Class

    ' The first part of a search database's activation and subscription keys (SpecVal & key).
    Public Const SpecVal As String = "qsr"

    Private NotInheritable Class cMsg
        ' Marks an entry with neither activation nor a valid subscription, as cPublic.Databases marks
        ' such databases.
        Public Const NotActivated As String = " *"
    End Class
End Class
