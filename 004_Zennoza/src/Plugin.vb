''' <summary>
''' Finds plugin descriptors ("*.qpf" files) in the configured plugins folder. Each file is unzipped
''' and then decrypted into memory, parsed as XML, and read through XPath into an AvailablePlugin
''' entry that is added to the shared Plugins list. A descriptor is kept only if the assembly path
''' it names exists on disk. Any failure in unzipping, decrypting or reading a file skips that file,
''' so one bad descriptor does not stop the scan of the others.
''' </summary>
Public Class Plugin

    ''' <summary>
    ''' Holds one plugin's entry; FindPlugins fills the path, English menu text, keys and
    ''' visibility, and leaves the other fields at their defaults.
    ''' </summary>
    Public Structure AvailablePlugin
        Public AssemblyPath As String
        Public MenuTextEN As String
        Public MenuTextSI As String
        Public Key As String
        Public Visible As Boolean
        Public AppDomain As AppDomain
        Public Instance As Object
        Public ActKey As String
    End Structure

    ''' <summary>
    ''' Entries are appended on each FindPlugins call and are never cleared in this class, so the
    ''' list lives for the whole process.
    ''' </summary>
    Public Shared Plugins As New ArrayList

    Public Shared Function FindPlugins() As AvailablePlugin()
        Dim Dif As New IO.DirectoryInfo(goPublic.Settings.PluginsFolder)
        Dim Files() As IO.FileInfo = Dif.GetFiles("*.qpf")
        Dim f As IO.FileInfo
        For Each f In Files
            If f.Exists Then
                Dim ms0 As New IO.MemoryStream
                Dim ms1 As New IO.MemoryStream
                ' The descriptor must first unzip into ms0 and then decrypt into ms1; if either
                ' step reports failure, the file is skipped silently.
                If goPublic.Zip.UncompressFromFileToStream(f.FullName, "<ZIP_PASSWORD>", ms0) Then
                    If goPublic.Security.DecryptStreamFromMemory(ms0, "<DECRYPT_PASSWORD>", ms1) Then
                        Dim xml As System.Xml.XPath.XPathDocument = Nothing
                        Dim nav As System.Xml.XPath.XPathNavigator = Nothing
                        Try
                            xml = New System.Xml.XPath.XPathDocument(ms1)
                            nav = xml.CreateNavigator
                        Catch ex As Exception
                        End Try
                        Try
                            ' A "$PluginsDir" token in the stored path is swapped for the
                            ' configured plugins folder, so descriptors can name assemblies
                            ' relative to it.
                            Dim apf As String = ReadValueFromXml(nav, "AVAILABLE_PLUGIN/ASSEMBLY_PATH").Replace("$PluginsDir", goPublic.Settings.PluginsFolder)
                            If System.IO.File.Exists(apf) Then
                                Dim Avp As New AvailablePlugin
                                Avp.AssemblyPath = apf
                                Avp.MenuTextEN = ReadValueFromXml(nav, "AVAILABLE_PLUGIN/MenuTextEN")
                                Avp.ActKey = ReadValueFromXml(nav, "AVAILABLE_PLUGIN/ActKey")
                                Avp.Key = ReadValueFromXml(nav, "AVAILABLE_PLUGIN/Key")
                                Avp.Visible = True
                                Try
                                    ' Visible stays True when the element is missing or not a
                                    ' valid Boolean, because CBool throws on "" and the catch
                                    ' keeps the default.
                                    Avp.Visible = CBool(ReadValueFromXml(nav, "AVAILABLE_PLUGIN/Visible"))
                                Catch ex As Exception
                                End Try
                                Plugins.Add(Avp)
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                End If
            End If
        Next
        ' The returned array holds every entry in Plugins, including those from earlier calls; an
        ' empty list yields Nothing rather than a zero-length array.
        Dim aEx(Plugins.Count - 1) As AvailablePlugin
        If Plugins.Count = 0 Then
            Return Nothing
        Else
            Plugins.CopyTo(aEx)
            Return aEx
        End If
    End Function

    ''' <summary>
    ''' Returns the text of the first node matching xPath, "" when nothing matches, or "#Err" after
    ''' showing the exception message; with a Nothing navigator, Select throws and this error path
    ''' is taken.
    ''' </summary>
    Private Shared Function ReadValueFromXml(ByVal xmlNav As System.Xml.XPath.XPathNavigator, _
    ByVal xPath As String) As String
        Dim sRes As String
        Try
            Dim iter As System.Xml.XPath.XPathNodeIterator = xmlNav.Select(xPath)
            If iter.Count > 0 Then
                iter.MoveNext()
                ' Removes every "EN_US#1252#" marker from the value, ignoring case (start 1, count
                ' -1 means all occurrences).
                sRes = Replace(iter.Current.Value, "EN_US#1252#", "", 1, -1, CompareMethod.Text)
            Else
                ' no data Is selected
                sRes = ""
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            sRes = "#Err"
        End Try
        Return sRes
    End Function

End Class
