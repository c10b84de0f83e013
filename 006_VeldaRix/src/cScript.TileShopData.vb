' Helpers for the tile shop: unpacking its data into a per-shop cache folder, comparing four-part
' computer ids, reading the first XPath match and replacing placeholder tokens in folder paths.
' DownloadTileShopData returns the folder on success and an empty string on every failure,
' reporting unzip and empty-folder problems through Host.ErrorString. The other helpers fall back
' to False or an empty string when an exception occurs. Both folder helpers finish with
' Host.DirectoryExpand after their token replacements.
Imports System.Xml.XPath
Partial Public Class cScript

#Region "tile shop"

#Region "Data"
    Private Function DownloadTileShopData() As String

        ' An empty result skips to the final empty return without any error report.
        Dim BodyFile As String = Host.GetString("tileshop/" + Host.Settings.TileShop.Id + "/bodies.zip")
        If BodyFile <> "" Then
            ' The folder is named by the shop id under the cache folder and ends in a backslash.
            Dim TempFolder As String = Host.CacheFolder + Host.Settings.TileShop.Id + "\"
            Dim Unzipped = Host.Zip.UnZip(BodyFile, TempFolder)
            Dim Files As String()
            If Unzipped = True Then
                Files = IO.Directory.GetFiles(TempFolder)
                ' GetFiles counts only top-level files, so a folder holding only subfolders counts
                ' as empty.
                If Files.Length > 0 Then
                    Return TempFolder
                Else
                    Host.ErrorString(Host.CurrentScript.Name, Host.CurrentScript.Build, "1973", "Tile shop data is empty", "Error", "No files found in the tile shop data", TempFolder, False)
                    Return ""
                End If
            Else
                Host.ErrorString(Host.CurrentScript.Name, Host.CurrentScript.Build, "1973", "Couldn't unzip the tile shop data", "Unzip", Host.Zip.LastError.Message, TempFolder, False)
                Return ""
            End If
        End If
        Return ""
    End Function
#End Region

    Private Function CheckComputerIds(ByVal LocalComputerId As String, ByVal FileComputerId As String) As Boolean
        Try
            If FileComputerId = "" Then Return False
            Dim LocalSplit As String() = Split(LocalComputerId, "/")
            Dim FileSplit As String() = Split(FileComputerId, "/")
            ' Both ids must have exactly four slash-separated parts.
            If LocalSplit.Length <> 4 Then
                Return False
            End If
            If FileSplit.Length <> 4 Then
                Return False
            End If
            For A = 0 To LocalSplit.Length - 1
                Dim Local As String = LocalSplit(A)
                If Local = "" OrElse Local = "*" OrElse Local = "-" Then
                    'wildcard
                Else
                    If Local = FileSplit(A) Then
                        Return True
                    End If
                End If
            Next
            Return False
        Catch ex As Exception
            Host.ErrorString(Me.Name, Me.Build, "1973", "Detect Hardware", "Error", ex.Message, "", False)
            Return False
        End Try
    End Function
    Private Function GetXmlValue(ByVal X As XPathNavigator, ByVal Key As String) As String
        Try
            Dim NodeList As XPathNodeIterator = X.Select(Key)
            ' Only the first matching node's value is returned, and MoveNext must come first to
            ' position Current on it.
            If NodeList.Count > 0 Then
                NodeList.MoveNext()
                Return NodeList.Current.Value
            Else
                Return ""
            End If
        Catch ex As Exception
            Host.ErrorLog(Me.Name, Me.Build, "1973", "Does not have xml directory", "Error", ex.Message, Key, False)
            Return ""
        End Try
    End Function

    Private Function ExpandCurrentFolder(ByVal FilePath As String, ByVal Folder As String) As String
        ' {current} becomes the directory that contains FilePath.
        Folder = Folder.Replace("{current}", IO.Path.GetDirectoryName(FilePath))
        Return Host.DirectoryExpand(Folder)
    End Function

    Private Function ExpandFolder(ByVal Folder As String) As String
        ' Replace is case-sensitive, so tokens must match these spellings exactly.
        Folder = Folder.Replace("{TempFolder}", Host.TempFolder)
        Folder = Folder.Replace("{profilefolder}", Host.ProfileFolder)
        Folder = Folder.Replace("{inifolder}", Host.Settings.InifoldeR)
        Folder = Folder.Replace("{installfolder}", Host.Settings.InstallFolder)
        Folder = Folder.Replace("{datafolder}", Host.Settings.DataFolder)
        Folder = Folder.Replace("{appfolder}", Host.AppFolder)
        Return Host.DirectoryExpand(Folder)
    End Function
#End Region

End Class
