''' <summary>
''' Saves and restores the order, visibility and width of a DataGridView's columns. They are kept in
''' an XML file named after the grid, with a .qxt extension, in the application data folder.
''' LoadDataGridSettings sets the shared document and navigator, and GetColumnValues reads them,
''' returning False until a load has found a file. SaveDataGridSettings writes the file and then
''' reloads it, so later queries see the new layout.
''' </summary>
Public Class cGridSettings
    Dim XMLDocument As System.Xml.XPath.XPathDocument = Nothing
    Dim XMLNavigator As System.Xml.XPath.XPathNavigator = Nothing

    ''' <summary>
    ''' Falls back to the embedded resource of the same name when the file is missing; if neither
    ''' exists, both fields are cleared.
    ''' </summary>
    Sub LoadDataGridSettings(ByVal DataGridName As String)

        Dim AppDataFolder As String = goPublic.ApplicationDataFolder() & "\"
        Dim XMLFileName As String = DataGridName & ".qxt"
        Dim fullFileName As String = AppDataFolder & XMLFileName

        If System.IO.File.Exists(fullFileName) = True Then
            XMLDocument = New System.Xml.XPath.XPathDocument(fullFileName)
            XMLNavigator = XMLDocument.CreateNavigator
        Else
            If goPublic.GetEmbeddedResource(XMLFileName) IsNot Nothing Then
                ' The file is read from fullFileName right after this call, so the call must leave
                ' a file there.
                goPublic.CreateApplicationData(fullFileName, XMLFileName)
                XMLDocument = New System.Xml.XPath.XPathDocument(fullFileName)
                XMLNavigator = XMLDocument.CreateNavigator
            Else
                XMLDocument = Nothing
                XMLNavigator = Nothing
            End If
        End If

    End Sub

    Function GetColumnValues(ByVal ColumnName As String, ByRef DisplayIndex As Integer, ByRef Visible As Boolean, ByRef Width As Integer) As Boolean
        If XMLNavigator Is Nothing Then Return False
        Dim NavIterator As System.Xml.XPath.XPathNodeIterator = Nothing
        ' ColumnName becomes an XPath step, so it must be a valid XML element name; only the first
        ' matching element is used.
        NavIterator = XMLNavigator.Select("/list/" & ColumnName)
        If NavIterator Is Nothing Then Return False
        ' The ByRef outputs are written only when an element is found; a missing attribute reads
        ' as an empty string, which Val turns into 0.
        If NavIterator.Count > 0 Then
            NavIterator.MoveNext()
            DisplayIndex = Val(NavIterator.Current.GetAttribute("DisplayIndex", ""))
            Visible = goPublic.ConvertToBoolean(NavIterator.Current.GetAttribute("Visible", ""), False)
            Width = Val(NavIterator.Current.GetAttribute("Width", ""))
            Return True
        Else
            Return False
        End If
    End Function

    Sub SaveDataGridSettings(ByVal DGV As DataGridView)
        If DGV.Columns.Count < 1 Then Exit Sub
        Dim AppDataFolder As String = goPublic.ApplicationDataFolder() & "\"
        Dim XMLFileName As String = DGV.Name & ".qxt"
        Dim fullFileName As String = AppDataFolder & XMLFileName
        If System.IO.Directory.Exists(AppDataFolder) = False Then System.IO.Directory.CreateDirectory(AppDataFolder)
        ' FileMode.Create replaces any earlier file, and readers may still open it while it is
        ' being written.
        Dim fs As New IO.FileStream(fullFileName, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.Read)
        Dim xw As New Xml.XmlTextWriter(fs, System.Text.Encoding.Unicode)
        Try
            xw.Formatting = Xml.Formatting.Indented
            Dim oneCOlumn As DataGridViewColumn = Nothing
            xw.WriteStartDocument()
            xw.WriteStartElement("list")
            ' Starts at index 1, so the first column is never written.
            For i = 1 To DGV.Columns.Count - 1
                oneCOlumn = DGV.Columns(i)
                xw.WriteStartElement(oneCOlumn.Name)
                xw.WriteAttributeString("DisplayIndex", "", oneCOlumn.DisplayIndex.ToString)
                xw.WriteAttributeString("Visible", "", oneCOlumn.Visible.ToString)
                xw.WriteAttributeString("Width", "", oneCOlumn.Width.ToString)
                xw.WriteEndElement()
            Next
            xw.WriteEndElement()
            xw.WriteEndDocument()
            xw.Flush()
        Finally
            ' The nested Finally blocks close the stream even if closing the writer throws.
            Try
                xw.Close()
            Finally
                fs.Close()
            End Try
        End Try

        LoadDataGridSettings(DGV.Name)

    End Sub

End Class
