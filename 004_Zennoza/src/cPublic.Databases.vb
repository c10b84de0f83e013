' Loads database definitions into the shared Databases collection and offers a lookup over them,
' plus a map popup menu and two tool launchers that forward to frmMain. Each top-level XML file in
' the data folder's databases subfolder is unzipped into one memory stream, decrypted into a
' second one, and parsed with XPath. The parsed values become a cDatabase, whose activation and
' subscription state come from ReadActVal and ReadSubVal. A failing file is logged and counted,
' and the loop moves on to the next file. GetDatabaseFromKey only finds entries after
' ReadDatabases has filled the collection.
Option Strict Off
Option Explicit On

Imports System.Data
Imports System.Data.SQLite
Imports System.Xml
Imports System.Xml.XPath
Imports System.Net.Sockets
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports Microsoft.Web.WebView2
Imports Crownwood.DotNetMagic.Common
Imports Crownwood.DotNetMagic.Menus
Imports System.Text.Encoding
Imports System.Web
Imports Microsoft.Web.WebView2.Core

Partial Public Class cPublic
    '-----------------------------------------------------------------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------------------------------------------------------
    '                                               PUBLIC CLASS VARIABLES
    '-----------------------------------------------------------------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------------------------------------------------------

    '-----------------------------------------------------------------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------------------------------------------------------
    '                                                               FUNCTIONS
    '-----------------------------------------------------------------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------------------------------------------------------
    '           V2.0.0
    Public Function ReadDatabases() As Boolean
        ' Returns False when the folder is missing, holds no XML files, or every file failed. A
        ' missing folder leaves Databases untouched, but an empty folder returns only after the
        ' collection has been cleared.
        Dim i As Integer
        Dim Files() As String
        Dim xpathDoc As XPathDocument
        Dim xpathNav As XPathNavigator
        Dim xpathIt1 As XPathNodeIterator
        Dim xpathIt2 As XPathNodeIterator
        ' Each failure path skips the remaining steps for its file, so ErrCount grows by at most
        ' one per file. Comparing it with Files.Length at the end tells whether at least one file
        ' loaded completely.
        Dim ErrCount As Integer

        'Exit if the databases folder does not exist
        If IO.Directory.Exists(Settings.DataFolder & "\databases") = False Then Return False

        'Initialize the collection
        Databases.Clear()

        'Get database files
        Try
            ' Only *.xml files directly in the folder are read; subfolders are ignored.
            Files = IO.Directory.GetFiles(Settings.DataFolder & "\databases", "*.xml", IO.SearchOption.TopDirectoryOnly)
            If Files.Length < 1 Then Return False
        Catch ex As Exception
            LogError(Script.Name, Script.Procedure, "ReadDatabases", "cPublic", "Can't load databases", ex.Message, "", True)
            Return False
        End Try

        'Init variables
        xpathDoc = Nothing
        xpathNav = Nothing
        xpathIt1 = Nothing
        xpathIt2 = Nothing
        ErrCount = 0

        'Read database files
        For i = 0 To Files.Length - 1
            'Decompress file
            Dim CompressedStream As New System.IO.MemoryStream
            Dim DecompressedStream As New System.IO.MemoryStream
            ' Despite their names, CompressedStream receives the unzipped bytes and
            ' DecompressedStream receives the decrypted content that is parsed below.
            If Zip.UncompressFromFileToStream(Files(i), "wms", CompressedStream) Then
                'Decrypt file content
                If Security.DecryptStreamFromMemory(CompressedStream,
                                                    "d", DecompressedStream) Then
                    'Read xpath data
                    Try
                        xpathDoc = New XPathDocument(DecompressedStream)
                        xpathNav = xpathDoc.CreateNavigator
                        ' Moving onto the first child puts the navigator on the document's top
                        ' element, so the value lookups below start from there.
                        xpathNav.MoveToFirstChild()
                    Catch ex As Exception
                        LogError(Script.Name, Script.Procedure, "ReadDatabases", "cPublic",
                                 "Can't read database file", ex.Message, "", False)
                        ErrCount += 1
                        ' The label lies inside the decrypt branch, so jumping to it skips object
                        ' creation but still reaches the stream disposal after the If blocks.
                        GoTo SkipReading
                    End Try

                    '***********************************************************
                    'V2.3.1
                    Try
                        'Create a new database object
                        Dim db As New cDatabase
                        ' Name and Info are language specific; with Settings.Language set to "en",
                        ' for example, the elements read are name_en and info_en.
                        db.Name = ReadValueFromXml(xpathNav, "name_" & Settings.Language)
                        db.Info = ReadValueFromXml(xpathNav, "info_" & Settings.Language)
                        db.Url = ReadValueFromXml(xpathNav, "url")
                        db.Key = ReadValueFromXml(xpathNav, "key")
                        db.File = ReadValueFromXml(xpathNav, "file")
                        db.ActKey = ReadValueFromXml(xpathNav, "data")
                        db.DbType = ReadValueFromXml(xpathNav, "type")
                        Try
                            ' CBool throws on text it cannot convert, and the catch treats that as
                            ' a definition without search support; addtoproject below is handled
                            ' the same way.
                            db.SearchEnabled = CBool(ReadValueFromXml(xpathNav, "search"))
                        Catch ex As Exception
                            'Old format... no search support
                            db.SearchEnabled = False
                        End Try
                        db.SearchRootObject = ReadValueFromXml(xpathNav, "root")
                        Try
                            db.AddToProjectEnabled = CBool(ReadValueFromXml(xpathNav, "addtoproject"))
                        Catch ex As Exception
                            'Old format... no addtoproject support
                            db.AddToProjectEnabled = False
                        End Try
                        ' Val returns 0 for text that does not start with a number, so an absent
                        ' or unreadable requirement falls to the floor of 202. For example, "150"
                        ' becomes 202, while "305" stays 305.
                        db.ProjectBuild = Val(ReadValueFromXml(xpathNav, "minimumrequirement"))
                        If db.ProjectBuild < 202 Then db.ProjectBuild = 202
                        db.GoogleEarthKmlUrl = ReadValueFromXml(xpathNav, "googleearthkml")
                        'V3.2.1
                        If db.GoogleEarthKmlUrl = "false" Or db.GoogleEarthKmlUrl = "False" Then
                            db.GoogleEarthKmlUrl = ""
                        End If
                        ' The script answers an empty value for a database that is not activated.
                        If ReadActVal("qdb" & db.ActKey & "pdb") <> "" Then
                            db.Activated = True
                        Else
                            db.Activated = False
                        End If
                        db.Subscription = ReadSubVal("qdb" & db.ActKey)
                        ' The asterisk becomes part of Name itself, so it appears wherever the
                        ' name is shown and takes part in the sort below.
                        If Not db.Activated And Not db.Subscription.IsValid Then db.Name = db.Name & " *"
                        Databases.Add(db)
                    Catch ex As Exception
                        LogError(Script.Name, Script.Procedure, "ReadDatabases", "cPublic",
                                 "Can't create datbase object", ex.Message, "", False)
                        ErrCount += 1
                    End Try

' Reached both after a successful or failed object creation and through the GoTo after a parse
' error.
SkipReading:
                Else
                    LogError(Script.Name, Script.Procedure, "ReadDatabases", "cPublic",
                             "Can't decrypt db definition file", Security.LastError.Message, "", False)
                    ErrCount += 1
                End If
            Else
                LogError(Script.Name, Script.Procedure, "ReadDatabases", "cPublic",
                         "Can't uncompress db definition file", Zip.LastError.Message, "", False)
                ErrCount += 1
            End If

            'Dispose memory streams
            Try
                ' Both streams are disposed for every file whatever happened above; any error
                ' during disposal is swallowed.
                If Not CompressedStream Is Nothing Then CompressedStream.Dispose()
                If Not DecompressedStream Is Nothing Then DecompressedStream.Dispose()
            Catch ex As Exception

            End Try
        Next

        'Warn user if any problem occured
        If ErrCount > 0 Then
            ' A single message covers all failures; the details are only in the log entries
            ' written inside the loop.
            MessageBox.Show(GetLanguageValue(1040, "", "", "", "", "", "", ""),
                            Script.Name + GetLanguageValue(1041, "", "", "", "", "", "", ""),
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        'Sort the databases
        If ErrCount < Files.Length Then
            Try
                ' A sort failure is logged, but the function still returns True and leaves the
                ' collection in file order.
                Databases.Sort()
            Catch ex As Exception
                LogError(Script.Name, Script.Procedure, "ReadDatabases", "cPublic",
                         "Can't sort databases", ex.Message, "", False)
            End Try
            Return True
        Else
            Return False
        End If

    End Function
    '           V2.0.0
    Public Function GetDatabaseFromKey(ByVal Key As String) As cDatabase
        Dim i As Integer
        Dim db As cDatabase = Nothing

        ' This is a linear scan where the first entry with an equal Key wins; Nothing is returned
        ' when no entry matches.
        For i = 0 To Databases.Count - 1
            db = Databases(i)
            If db.Key = Key Then Return db
        Next

        Return Nothing
    End Function
    '           V2.0.0
    Public Sub ShowMapsPopupMenu(ByVal p As Point)
        ' The menu lists the entries of frmMain.cmbMap, then a "-" entry that separates them from
        ' one extra item whose text comes from language value 231.
        Dim cm As PopupMenu
        cm = New PopupMenu()
        cm.Style = VisualStyle.IDE2005
        Dim cmd As MenuCommand
        For Each cmd In frmMain.cmbMap.MenuCommands
            cm.MenuCommands.Add(cmd)
        Next
        cmd = New MenuCommand("-")
        cm.MenuCommands.Add(cmd)
        cmd = New MenuCommand(GetLanguageValue(231, "", "", "", "", "", "", ""))
        cm.MenuCommands.Add(cmd)
        ' MapPopupMenuIsShown is set only after TrackPopup returns, and any command it returns is
        ' not used here.
        cm.TrackPopup(p)
        MapPopupMenuIsShown = True
    End Sub
    '           V2.1.0
    Public Function Run3DViewTool() As Boolean
        ' Both tool methods forward to frmMain and pass back its result unchanged.
        Return frmMain.Run3DViewTool()
    End Function
    '           V3.5.0
    Public Function RunQuickDistanceTool() As Boolean
        Return frmMain.RunQuickDistanceTool()
    End Function
    '-----------------------------------------------------------------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------------------------------------------------------
End Class
