' Builds the request files and reads the reply files used to talk to a server script, and runs the
' tile shop from data download to tile selection. CreateNetActReqFile writes a token, an action
' and a fresh GUID into a uniquely named file, which GetUniqueFileName supplies.
' GetServerScriptReply reads back the first line of a reply file, and FixServerResponse swaps a
' few known replies for others. RunTileShop goes through download, map choice, shop info and
' finally a modeless tile selector kept in mfrmTileShopTileSelector. DisposeTileShop and
' ExitCurrentState clear that field so that the next RunTileShop builds a new selector.
Partial Public Class cScript

    Private Function CreateNetActReqFile(ByVal Action As String) As String
        Dim sReqFolder As String = ""
        Try
            ' GetDirectoryName keeps everything before the last separator. With "C:\A\B\" it gives
            ' "C:\A\B", so the file becomes "C:\A\B\galbz<32 hex>.fips". With "C:\A\B" the file
            ' lands in "C:\A".
            sReqFolder = System.IO.Path.GetDirectoryName(frmMain.sFilesFolder).TrimEnd("\"c) & "\galbz" & Me.GetUniqueFileName() & ".fips"
            ' FileMode.Create overwrites a file that already has this name. FileShare.None keeps
            ' other readers out until the stream is closed below.
            Dim oStream As New System.IO.FileStream(sReqFolder, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.None)
            Dim oWriter As New System.IO.StreamWriter(oStream)
            oWriter.WriteLine(frmMain.sNetActToken)
            oWriter.WriteLine(Action)
            oWriter.WriteLine(System.Guid.NewGuid.ToString)
            oWriter.Flush()
            oWriter.Close()
            oWriter.Dispose()
            oStream.Close()
            oStream.Dispose()
            ' The path is returned only after the file is closed and this pause has run. On any
            ' failure the caller gets "" and the error is logged with the path reached so far.
            System.Threading.Thread.Sleep(200)
            Return sReqFolder
        Catch ex As Exception
            frmMain.LogError(Name(), Build(), "_cScript_", ".", "CreateNetActReqFile", ex.Message, sReqFolder, False)
            Return ""
        End Try
    End Function

    Private Function GetUniqueFileName() As String
        Try
            Dim oGuid As System.Guid = System.Guid.NewGuid
            ' This is read as (oGuid = Guid.Empty) = False, so the branch runs for any non-empty
            ' GUID.
            If oGuid = Guid.Empty = False Then
                ' The 36-character GUID text loses its 4 dashes, which leaves 32 hex characters.
                Return oGuid.ToString.Replace("-", "")
            Else
                Dim sFailedRandom As Integer = frmMain.GetCryptRandomInt(2807, 280779)
                ' In the fallback, the current tick count is followed by a random integer to make
                ' name clashes less likely.
                Return System.DateTime.Now.Ticks.ToString & sFailedRandom.ToString
            End If
        Catch ex As Exception
            ' On any exception, the name is the bare tick count.
            Return System.DateTime.Now.Ticks.ToString
        End Try
    End Function

    Private Function GetServerScriptReply(ByVal ReplyFile As String) As String
        If System.IO.File.Exists(ReplyFile) = False Then
            Return ""
        End If
        Try
            Dim fsReply As New System.IO.FileStream(ReplyFile, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
            Dim srReply As New System.IO.StreamReader(fsReply)
            ' Only the first line is returned. An empty file gives Nothing from ReadLine, while a
            ' missing or unreadable file gives "".
            Dim sReply As String = srReply.ReadLine
            srReply.Close()
            srReply.Dispose()
            fsReply.Close()
            fsReply.Dispose()
            Return sReply
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Function FixServerResponse(ByVal srPrev As String) As String
        Dim srCurrent As String = srPrev
        ' The comparison is exact string equality against the Branch entries. A reply that matches
        ' none of them comes back unchanged.
        Select Case srCurrent
            Case frmMain.Branch(255)
                Return frmMain.Branch(256)
            Case frmMain.Branch(257)
                ' This one known reply is turned into an empty string.
                Return ""
            Case frmMain.Branch(259)
                Return frmMain.Branch(258)
            Case Else
                Return srPrev
        End Select
    End Function

#Region " Custom Shop Editor Module "

    ''' <summary>
    ''' Holds the open tile selector between calls. It is Nothing when no selector has been made or
    ''' after one of the clearing methods has run.
    ''' </summary>
    Private mfrmTileShopTileSelector As VeldaRix.frmTileShopTileSelector

    Public Sub RunTileShop()

        Try
            ' If a selector already exists, it is only focused. Any exception here is swallowed
            ' and control falls through to build a new one.
            If Me.mfrmTileShopTileSelector Is Nothing = False Then
                Me.mfrmTileShopTileSelector.Focus()
                Exit Sub
            End If
        Catch ex As Exception
        End Try

        frmMain.SetCursor(Cursors.WaitCursor)
        frmMain.DisplayMessage(frmMain.Branch(1095))

        'Download the data...
        Dim sDataFile As String = Me.DownloadTileShopData()
        ' "UnknownError" and "" both count as a failed download.
        If sDataFile = "UnknownError" Or sDataFile = "" Then
            MessageBox.Show(CStr(frmMain.Branch(1096)), CStr(Me.Name + frmMain.Branch(1085)), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            frmMain.SetCursor(Cursors.WaitCursor)
            frmMain.DisplayMessage(frmMain.Branch(1097))
            Dim sChosenMap As String = ""
            Dim sChosenKey As String = ""
            Dim sChosenFile As String = ""
            Dim sChosenFolder As String = ""

            Dim frmMapSelector As New frmTileShopMapSelector
            If frmMapSelector.Init(sDataFile) = False Then
                MessageBox.Show(CStr(frmMain.Branch(1098)), CStr(Me.Name + frmMain.Branch(1085)), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                frmMain.DisplayMessage("", True)
                frmMain.SetCursor(Cursors.Default)
                If frmMapSelector.ShowDialog(frmMain.OwnerWindow) = Windows.Forms.DialogResult.OK Then
                    sChosenMap = frmMapSelector.MapName
                    sChosenKey = frmMapSelector.MapKey
                    sChosenFile = frmMapSelector.MapTileFile
                    sChosenFolder = frmMapSelector.MapTileFolder
                Else
                    sChosenMap = ""
                End If
                ' The map selector is disposed on both paths. An empty sChosenMap means the dialog
                ' was cancelled, and nothing further happens.
                frmMapSelector.Dispose()
                frmMapSelector = Nothing
                If sChosenMap <> "" Then

                    'Get more info
                    frmMain.Refresh()
                    ' These start as -1 and empty and are passed to GetTileShopInfo. The selector
                    ' is built only if that call returns True.
                    Dim snScale As Single = -1
                    Dim iBorderPercent As Integer = -1
                    Dim iBorderHalvable As Integer = -1
                    Dim sBaseTile As String = ""

                    If Me.GetTileShopInfo(sChosenKey, snScale, iBorderPercent, iBorderHalvable, sBaseTile) Then

                        frmMain.SetCursor(Cursors.WaitCursor)
                        frmMain.DisplayMessage(frmMain.Branch(1135))

                        Try
                            If Me.mfrmTileShopTileSelector Is Nothing = False Then
                                ' Any leftover selector is disposed before it is replaced, so two
                                ' never exist at once.
                                Me.mfrmTileShopTileSelector.Dispose()
                            End If
                        Catch ex As Exception
                        End Try

                        Me.mfrmTileShopTileSelector = New frmTileShopTileSelector
                        ' The tile path is the download result with the chosen file name appended.
                        ' This is why the download result must end with a suitable prefix.
                        If Me.mfrmTileShopTileSelector.Init(sChosenMap, sChosenKey, sDataFile & sChosenFile, snScale, iBorderPercent, iBorderHalvable, sBaseTile, sChosenFolder) Then
                            ' Show is modeless, so RunTileShop returns while the selector stays
                            ' open.
                            Me.mfrmTileShopTileSelector.Show(frmMain.OwnerWindow)
                        Else
                            MessageBox.Show(CStr(frmMain.Branch(1099)), CStr(Me.Name + frmMain.Branch(1085)), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                    End If
                End If
            End If
        End If

        ' The status message and cursor are reset on every path except the early focus exit.
        frmMain.DisplayMessage("", True)
        frmMain.SetCursor(Cursors.Default)
    End Sub

    Public Sub DisposeTileShop()
        Try
            ' If the field is already Nothing, this throws a NullReferenceException, which the
            ' empty Catch swallows.
            Me.mfrmTileShopTileSelector.Dispose()
            Me.mfrmTileShopTileSelector = Nothing
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The tile selector's order (Host.ActiveShop.FinishTileOrder): the chosen tile IDs,
    ''' separated by ";", go to the e-shop's cart.
    ''' </summary>
    Public Function FinishTileOrder(ByVal ProductArray As String) As Boolean
        Return RunEShopEx(ProductArray)
    End Function

    ''' <summary>
    ''' The tile selector has closed (Host.ActiveShop.ExitCurrentState), so the next RunTileShop
    ''' opens a new one.
    ''' </summary>
    Public Sub ExitCurrentState()
        ' The reference is dropped without Dispose being called.
        Me.mfrmTileShopTileSelector = Nothing
    End Sub

#End Region

End Class
