' Builds an HTML summary of the loaded project's groups, layers and map objects, writes it to the
' temporary folder and shows it in a modal browser dialog; it also holds helpers for embedded
' resources, stream copying, unique ids and reading XML values. ShowProjectInfo fills the
' ProjectInfo.htm template, which it loads through GetEmbeddedResource. CreateApplicationData and
' GetEmbeddedResourceBytes both copy data through ReadWriteStream, which closes both streams it is
' given, so callers must not reuse them afterwards. The cursor, info text and progress bar are
' reset after the main Try whether or not it failed.
Option Strict Off
Option Explicit On

Imports DotNetMagic.Controls
Imports DotNetMagic.Common
Imports Microsoft.Win32
Imports System.Xml.XPath
Imports System.IO

Partial Public Class cPublic

    ''' <summary>
    ''' Runs in two passes over Groups: the first gathers totals for the header and the progress bar
    ''' range, and the second builds the per-group, per-layer and per-object lines.
    ''' </summary>
    Public Sub ShowProjectInfo()

        SetMouseCursor(Cursors.WaitCursor)
        SetInfoText(GetLanguageValue(1749), False)

        Dim tmpInfoFile As String = ""
        Try
            Dim tmpProjectName As String = CStr(Script.ModuleName + " - " + GetLanguageValue(1748))
            ' The file name is HTML-encoded because it is spliced into the template as markup.
            If ProjectFile <> "" Then tmpProjectName = tmpProjectName & " " & System.Net.WebUtility.HtmlEncode(Path.GetFileName(ProjectFile))
            Dim mapPoints = ""
            Dim tmpGroupCount = Groups.Count
            Dim tmpLayerCount = 0
            Dim tmpObjectCount = 0
            Dim tmpTotalDistance As Double = 0
            For Each group As cGroup In Groups
                tmpLayerCount += group.Layers.Count
                For Each layer As cLayer In group.Layers
                    tmpObjectCount += layer.MapObjects.Count
                Next
                tmpTotalDistance += group.TotalDistance
            Next
            mapPoints += GetLanguageValue(1750) & ": " & tmpGroupCount.ToString & "<br>"
            mapPoints += GetLanguageValue(1751) & ": " & tmpLayerCount.ToString & "<br>"
            mapPoints += GetLanguageValue(1752) & ": " & tmpObjectCount.ToString & "<br>"
            mapPoints += GetLanguageValue(1753) & ": " & ConvertDistanceToString(tmpTotalDistance, Settings.DisplayDistanceId) & "<br>"

            ' The maximum is one step per group, layer and object, matching the three
            ' SetProgressBar increments below; for example, 2 groups, 3 layers and 10 objects give
            ' 15 steps.
            SetProgressBar(0, tmpGroupCount + tmpLayerCount + tmpObjectCount, 0, False)
            Dim loopCount = 0
            For Each group As cGroup In Groups
                Dim tmpGroupObjects As Integer = 0
                Dim tmpGroupLayers = ""
                For Each layer As cLayer In group.Layers
                    tmpGroupObjects += layer.MapObjects.Count
                    ' Layer lines are buffered in tmpGroupLayers because the group header, which
                    ' must come first, needs tmpGroupObjects, and that is only known after this
                    ' loop.
                    tmpGroupLayers += GetTabs(7) & "<b>" & System.Net.WebUtility.HtmlEncode(layer.Name) & "</b>" & Separator()
                    tmpGroupLayers += FontColor(GetLanguageValue(1752) & ":", "#404040") & layer.MapObjects.Count.ToString & Separator()
                    tmpGroupLayers += FontColor(GetLanguageValue(1753) & ":", "#404040") & ConvertDistanceToString(layer.TotalDistance, Settings.DisplayDistanceId) & vbCrLf
                    Dim tmpObjectLayers = ""
                    For Each mapObject As cMapObject In layer.MapObjects
                        Dim tmpType = mapObject.GetType.Name
                        ' Dispatches on the exact runtime type name: points show their point
                        ' count, areas show AreaValue, and every other type, including subclasses
                        ' with other names, shows its distance.
                        Select Case tmpType
                            Case "cMapPoint"
                                tmpObjectLayers += GetTabs(14) & GetMapObjectDescription(mapObject) & System.Net.WebUtility.HtmlEncode(mapObject.NameEx) & Separator()
                                tmpObjectLayers += FontColor(GetLanguageValue(1755) & ":", "#404040") & mapObject.Points.Count.ToString & vbCrLf
                            Case "cArea"
                                Dim area As cArea = CType(mapObject, cArea)
                                tmpObjectLayers += GetTabs(14) & GetMapObjectDescription(mapObject) & System.Net.WebUtility.HtmlEncode(mapObject.NameEx) & Separator()
                                tmpObjectLayers += FontColor(GetLanguageValue(1754) & ":", "#404040") & area.AreaValue & vbCrLf
                            Case Else
                                tmpObjectLayers += GetTabs(14) & GetMapObjectDescription(mapObject) & System.Net.WebUtility.HtmlEncode(mapObject.NameEx) & Separator()
                                tmpObjectLayers += FontColor(GetLanguageValue(1753) & ":", "#404040") & ConvertDistanceToString(mapObject.TotalDistance, Settings.DisplayDistanceId) & vbCrLf
                        End Select
                        ' One counter is shared by objects, layers and groups, so ClearMemory runs
                        ' on every 101st increment of any kind, because the counter is reset to 0
                        ' only once it exceeds 100.
                        loopCount += 1
                        If loopCount > 100 Then
                            loopCount = 0
                            ClearMemory("ShowProjectInfo.Objects")
                        End If
                        SetProgressBar(Progress.Value + 1)
                    Next
                    tmpGroupLayers += tmpObjectLayers
                    loopCount += 1
                    If loopCount > 100 Then
                        loopCount = 0
                        ClearMemory("ShowProjectInfo.Layers")
                    End If
                    SetProgressBar(Progress.Value + 1)
                Next
                mapPoints += "<p>"
                mapPoints += "<b>" & System.Net.WebUtility.HtmlEncode(group.Name) & "</b>" & Separator()
                mapPoints += FontColor(GetLanguageValue(1751) & ":", "#404040") & group.Layers.Count.ToString & Separator()
                mapPoints += FontColor(GetLanguageValue(1752) & ":", "#404040") & tmpGroupObjects.ToString & Separator()
                mapPoints += FontColor(GetLanguageValue(1753) & ":", "#404040") & ConvertDistanceToString(group.TotalDistance, Settings.DisplayDistanceId) & vbCrLf
                mapPoints += tmpGroupLayers & vbCrLf
                loopCount += 1
                If loopCount > 100 Then
                    loopCount = 0
                    ClearMemory("ShowProjectInfo.Groups")
                End If
                SetProgressBar(Progress.Value + 1)
            Next
            mapPoints += "</p>"

            'Load the template file:
            Dim tmpBuffer As String = ""
            ' If the template is not embedded this stream is Nothing, the reader cannot be built,
            ' and control drops into the outer Catch, so no dialog is shown.
            Dim breader As Stream = GetEmbeddedResource("ProjectInfo.htm")
            Dim sReader As StreamReader = New System.IO.StreamReader(breader)
            tmpBuffer = sReader.ReadToEnd
            sReader.Close()
            sReader.Dispose()
            breader.Dispose()
            tmpBuffer = tmpBuffer.Replace("%projectname%", tmpProjectName)
            ' The vbCrLf endings that close each entry become <BR> tags here, so each group, layer
            ' and object appears on its own line in the page.
            tmpBuffer = tmpBuffer.Replace("%groupinfo%", mapPoints.Replace(vbCrLf, "<BR>"))

            tmpInfoFile = TemporaryFolder() & "ProjectInfo.htm"

            'And write it to the temp folder:
            Try
                ' A failed delete is ignored, because the StreamWriter below overwrites an
                ' existing file anyway.
                If File.Exists(tmpInfoFile) Then File.Delete(tmpInfoFile)
            Catch ex As Exception
            End Try
            Using swriter As StreamWriter = New StreamWriter(tmpInfoFile)
                swriter.Write(tmpBuffer)
                swriter.Flush()
                swriter.Close()
            End Using
        Catch ex As Exception
            LogError(CStr(Script.ModuleName), CStr(Script.ProcedureName), "cPublic", "ShowProjectInfo", "2", ex.Message, "", True)
            ' Clearing the path is what stops the browser dialog from opening after an error.
            tmpInfoFile = ""
        End Try

        ' These reset calls sit outside the Try so that the wait cursor and progress bar are
        ' cleared on both success and failure.
        SetProgressBar(0, 0, 0, True)
        SetInfoText("", True)
        SetMouseCursor(Cursors.Default)

        If tmpInfoFile = "" Then Exit Sub

        ' The dialog is modal, so the browser is disposed only after the user closes it.
        Dim browser = New frmBrowser
        browser.Size = New System.Drawing.Size(600, 500)
        browser.Text = GetLanguageValue(1748)
        browser.WebBrowser.Navigate(tmpInfoFile)
        browser.ShowDialog()
        browser.Dispose()
        browser = Nothing

    End Sub

#Region "Operations"

    '#######################################################################################################
    ' Operations
    '#######################################################################################################

    Private Function GetTabs(ByVal count As Integer) As String
        ' A count of zero or less returns an empty string.
        Dim tmpTabs = ""
        For i = 1 To count
            tmpTabs += vbTab
        Next
        Return tmpTabs
    End Function

    Private Function Separator() As String
        ' A grey " | " that separates the fields on one summary line.
        Return FontColor(" | ", "#404040")
    End Function

    ''' <summary>
    ''' The text is inserted as raw markup and is not encoded, so callers encode user names
    ''' themselves before passing them in.
    ''' </summary>
    Private Function FontColor(ByVal text As String, Optional ByVal color As String = "#707070") As String
        Return "<font  color=""" & color & """>" & text & "</font>"
    End Function

    Private Function GetMapObjectDescription(ByVal mapObject As cMapObject) As String

        ' The match uses the exact type name, so an unlisted type gets no prefix and its line
        ' starts directly with its name.
        Dim tmpType = mapObject.GetType.Name
        Select Case tmpType
            Case "cMapText"
                Return FontColor("Tx ", "#000080")
            Case "cMapPoint"
                Return FontColor("Pt ", "#800000")
            Case "cTrack"
                Return FontColor("Tr ", "#008000")
            Case "cArea"
                Return FontColor("Ar ", "#808000")
            Case Else
                Return ""
        End Select
    End Function

    Public Function CreateUniqueId() As String
        ' The counter tells apart ids created within the same clock tick: two calls at tick T give
        ' "T.5" and then "T.6".
        UniqueCounter += 1
        Return DateTime.Now.Ticks.ToString & "." & UniqueCounter.ToString
    End Function

    Public Function CreateApplicationData(ByVal adPath As String, ByVal adFile As String) As Boolean
        Try
            ' An existing file is left untouched and still counts as success, so user changes are
            ' never overwritten.
            If File.Exists(adPath) = False Then
                Dim folderPath = Path.GetDirectoryName(adPath)
                If Directory.Exists(folderPath) = False Then Directory.CreateDirectory(folderPath)
                Dim br As Stream = GetEmbeddedResource(adFile)
                Dim fs As FileStream = New System.IO.FileStream(adPath, FileMode.Create, FileAccess.Write, FileShare.Read)
                ' On failure the partial file is deleted. A missing resource leaves br as Nothing,
                ' Read throws inside ReadWriteStream, and that function returns False, which leads
                ' here.
                If ReadWriteStream(br, fs) = False Then
                    ' ReadWriteStream may have failed before closing the file stream, so it is
                    ' disposed here before the delete.
                    fs.Dispose()
                    If br IsNot Nothing Then br.Dispose()
                    File.Delete(adPath)
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            LogError(CStr(Script.ModuleName), CStr(Script.ProcedureName), "cPublic", "CreateApplicationData", "1", ex.Message, "", False)
            Return False
        End Try
    End Function

    Public Function GetEmbeddedResource(ByVal resName As String) As Stream
        Try
            ' Manifest names take the form AssemblyName.Resources.FileName, so resName must
            ' include the file extension. GetManifestResourceStream returns Nothing when no
            ' resource has that name.
            Dim asmName = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name
            Return System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(asmName & ".Resources." & resName)
        Catch ex As Exception
            LogError(CStr(Script.ModuleName), CStr(Script.ProcedureName), "cPublic", "GetEmbeddedResource", "2", ex.Message, "", False)
            Return Nothing
        End Try
    End Function

    Public Function GetEmbeddedResourceBytes(ByVal resName As String) As Byte()
        ' Returns Nothing both when the resource is missing and when the copy fails.
        Dim br As Stream = GetEmbeddedResource(resName)
        If br IsNot Nothing Then
            Dim ms As MemoryStream = New IO.MemoryStream
            If ReadWriteStream(br, ms) Then
                ' ToArray still works after ReadWriteStream has closed the MemoryStream. The clone
                ' gives the caller an array of its own.
                Dim retVal As Byte() = CType(ms.ToArray.Clone, Byte())
                ms.Close()
                ms.Dispose()
                ms = Nothing
                Return retVal
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function

    Public Function ReadWriteStream(ByVal readStream As Stream, ByVal writeStream As Stream) As Boolean
        Try
            Dim Length As Integer = 256
            ' VB array bounds are inclusive, so this holds 257 bytes, but each read asks for at
            ' most 256.
            Dim buffer(Length) As [Byte]

            Dim bytesRead As Integer = readStream.Read(buffer, 0, Length)

            ' write the required bytes
            Do While bytesRead > 0
                writeStream.Write(buffer, 0, bytesRead)
                bytesRead = readStream.Read(buffer, 0, Length)
            Loop

            ' Both streams are closed on success. If an exception occurs they may be left open,
            ' and the caller has to dispose them.
            readStream.Close()
            writeStream.Flush()
            writeStream.Close()
            Return True
        Catch ex As Exception
            LogError(CStr(Script.ModuleName), CStr(Script.ProcedureName), "cPublic", "ReadWriteStream", "2", ex.Message, "", False)
            Return False
        End Try
    End Function

    Public Function ReadValueFromXml(ByVal xmlNav As XPathNavigator, ByVal xPath As String) As String
        Try
            Dim tmpNodes = xmlNav.Select(xPath)
            ' Only the first matching node is used. "?" marks a missing value, both when nothing
            ' matches and when an error occurs.
            If tmpNodes.Count > 0 Then
                tmpNodes.MoveNext()
                ' A stored "|" becomes a line break; the count of -1 replaces every occurrence.
                Return Replace(tmpNodes.Current.Value, "|", vbCrLf, 1, -1, CompareMethod.Text)
            Else
                Return "?"
            End If
        Catch ex As Exception
            LogError(CStr(Script.ModuleName), CStr(Script.ProcedureName), "cPublic", "ReadValueFromXml", "0", ex.Message, "", False)
            Return "?"
        End Try
    End Function

    Public Function ReadBooleanValueFromXml(ByVal xmlNav As XPathNavigator, ByVal xPath As String, ByVal DefaultValue As Boolean) As Boolean
        Try
            Dim tmpNodes = xmlNav.Select(xPath)
            If tmpNodes.Count > 0 Then
                tmpNodes.MoveNext()
                ' CBool accepts "True" or "False" and numeric text. Any other text throws, and the
                ' Catch then silently returns DefaultValue without logging.
                Return CBool(tmpNodes.Current.Value)
            Else
                Return DefaultValue
            End If
        Catch ex As Exception
            Return DefaultValue
        End Try
    End Function

#End Region

End Class
