Imports System.Reflection
Imports System.Text
Imports Zennoza

''' <summary>
''' Databases and search. Each test makes its databases in a temporary data folder: the
''' definition files (XML, encrypted and zipped as the program reads them) and the database files.
''' </summary>
Public Class DatabaseTests

    ''' <summary>
    ''' Counts the message boxes that BehindTheGate answers (closes) from the start or the last Clear.
    ''' </summary>
    Private Class MessageBoxes
        Implements IDisposable
        ''' <summary>
        ''' The MessageBoxTexts count at the last Clear. MessageBoxTexts belongs to BehindTheGate,
        ''' is shared by every test and only grows, so each instance counts from its own baseline.
        ''' </summary>
        Private mAnswered As Integer
        Public Sub New()
            ' Start returns at once after its first call, so each test may call it. The first call
            ' also starts the timer that answers message boxes.
            BehindTheGate.Start()
            Clear()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                ' The boxes seen since the baseline. For example, with 7 texts at Clear and 8
                ' after one more box, Count is 1.
                Return BehindTheGate.MessageBoxTexts.Count - mAnswered
            End Get
        End Property
        Public Sub Clear()
            ' Called before a step whose boxes are to be counted, so that boxes raised by earlier
            ' setup in the same test are left out.
            mAnswered = BehindTheGate.MessageBoxTexts.Count
        End Sub
        ''' <summary>
        ''' It holds nothing to release. Implementing IDisposable lets it stand in the same Using
        ''' list as DataFolder.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>
    ''' The program behind its gate with a temporary data folder (databases\ and search\ in it) and
    ''' the language code "en"; the settings it changes are put back at the end.
    ''' </summary>
    Private Class DataFolder
        Implements IDisposable
        Public ReadOnly P As cPublic
        ''' <summary>
        ''' A GUID formatted "N" is 32 hex digits without hyphens, so each instance gets its own
        ''' folder and tests never read each other's files.
        ''' </summary>
        Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath, "h18_" & Guid.NewGuid.ToString("N"))
        ''' <summary>
        ''' Read before the constructor changes them, and written back by Dispose.
        ''' </summary>
        Private ReadOnly mOldFolder, mOldLanguage As String
        ''' <summary>
        ''' ArrayList.Clone gives a shallow copy: the lists are copied, but their elements are the
        ''' same objects. That is what lets Dispose find the original groups with Contains.
        ''' </summary>
        Private ReadOnly mOldGroups, mOldDatabases, mOldSearchDbs As ArrayList
        Public Sub New()
            ' Start must come first: the main window and the settings below belong to the cPublic
            ' it prepares.
            P = BehindTheGate.Start()
            Dim main As Form = P.GetMainForm()
            ' Shown only when it isn't visible yet, since several tests in one run share the same
            ' main window.
            If Not main.Visible Then main.Show()
            ' Processes the window messages waiting after Show, before the test reaches into the
            ' main window's menus.
            Application.DoEvents()
            mOldFolder = P.Settings.DataFolder
            mOldLanguage = P.Settings.Language
            mOldGroups = CType(P.AppGroups.Clone, ArrayList)
            mOldDatabases = CType(P.Databases.Clone, ArrayList)
            mOldSearchDbs = CType(P.SearchDbs.Clone, ArrayList)
            ' The definition files are written into these two subfolders: databases\ for the
            ' Databases menu and search\ for search databases.
            Directory.CreateDirectory(Path.Combine(Folder, "databases"))
            Directory.CreateDirectory(Path.Combine(Folder, "search"))
            ' Changed only after the old values are saved. From here on, ReadDatabases and
            ' ReadSearchDbs read from the temporary folder.
            P.Settings.DataFolder = Folder
            P.Settings.Language = "en"
        End Sub

        ''' <summary>A definition file as ReadDatabases and ReadSearchDbs read it: encrypted, then zipped.</summary>
        Public Sub WriteDefinition(ByVal FileName As String, ByVal Xml As String, ByVal ZipPassword As String, ByVal EncryptionPassword As String)
            Dim crypted As New MemoryStream
            ' EncryptStreamToMemory writes into crypted and reports failure by returning False,
            ' which the Assert turns into a failed test.
            Assert.True(P.Security.EncryptStreamToMemory(New MemoryStream(Encoding.UTF8.GetBytes(Xml)), EncryptionPassword, crypted))
            ' The encrypted stream is then compressed into the file with the zip password, so the
            ' program must unzip and then decrypt, in that order.
            Assert.True(P.Zip.CompressFromStreamToFile(crypted, Path.Combine(Folder, FileName), ZipPassword))
        End Sub

        ''' <summary>A database of the Databases menu (passwords as ReadDatabases reads them).</summary>
        Public Sub DefineDatabase(ByVal Key As String, ByVal Name As String, ByVal Type As String, ByVal File As String)
            ' The same Key names the file, the key element and the data element. Name and info are
            ' given only in _en elements, matching the "en" language set in the constructor. The
            ' last two arguments are the zip and encryption passwords, in WriteDefinition's order.
            WriteDefinition("databases\" & Key & ".xml", "<database><name_en>" & Name & "</name_en><info_en>Test</info_en>" &
                "<url>http://localhost/</url><key>" & Key & "</key><file>" & File & "</file><data>" & Key & "</data>" &
                "<type>" & Type & "</type><search>false</search><addtoproject>false</addtoproject>" &
                "<minimumrequirement>400</minimumrequirement><googleearthkml>false</googleearthkml></database>", "wms", "d")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' The folder and language go back first, so that code run later reads the program's
            ' own data folder again.
            P.Settings.DataFolder = mOldFolder
            P.Settings.Language = mOldLanguage
            ' Iterates over a clone because removing from the list being enumerated would throw.
            ' Only groups added during the test are removed; groups present before stay.
            For Each g As Object In P.AppGroups.Clone
                If Not mOldGroups.Contains(g) Then P.AppGroups.Remove(g)
            Next
            ' Databases and SearchDbs are replaced whole with the saved copies, dropping whatever
            ' ReadDatabases and ReadSearchDbs added from the temporary folder.
            P.Databases.Clear()
            P.Databases.AddRange(mOldDatabases)
            P.SearchDbs.Clear()
            P.SearchDbs.AddRange(mOldSearchDbs)
            Try
                ' Deleted recursively. Only IOException is caught, so a file still held open
                ' leaves the folder behind, while any other exception ends the test.
                Directory.Delete(Folder, True)
            Catch ex As IOException
            End Try
        End Sub
    End Class

    ''' <summary>The main window's Databases menu, built as the main window builds it, and the database's item in it.</summary>
    Private Shared Function DatabaseMenuItem(ByVal P As cPublic, ByVal Key As String) As Crownwood.DotNetMagic.Menus.MenuCommand
        Dim main As frmMain = P.frmMain
        ' CreateDatabasesMenu is non-public, so it is reached through reflection. If the name or
        ' flags stop matching, GetMethod returns Nothing and the Invoke throws
        ' NullReferenceException.
        GetType(frmMain).GetMethod("CreateDatabasesMenu", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(main, Nothing)
        ' Looks up the built menu's command by the database's key, the same key as in the
        ' definition file.
        Return P.FindMenuCommand(main.GetDatabaseMenu(), Key)
    End Function

    ''' <summary>A control of a form by its field's name (the designers set no control names).</summary>
    Private Shared Function Find(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        ' Read as a property, not a field: in Visual Basic a WithEvents control variable is a
        ' property. A wrong name makes GetProperty return Nothing, and GetValue then throws.
        Return CType(form.GetType.GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(form), T)
    End Function

    ''' <summary>A click on a button, as the user's click raises it.</summary>
    Private Shared Sub Click(ByVal button As Button)
        ' PerformClick clicks only a control that can be selected. Invoking OnClick raises Click
        ' whatever the button's focus or visibility.
        GetType(Button).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(button, {EventArgs.Empty})
    End Sub

    ''' <summary>The waypoints of that name among the groups drawn on the map.</summary>
    Private Shared Function OnTheMap(ByVal P As cPublic, ByVal Name As String) As cWpts
        ' Walks groups, then layers, then map objects, and returns the first cWpts holding a point
        ' with exactly that name. Other map object types are skipped.
        For Each g As cGroup In P.AppGroups
            For Each l As cLayer In g.Layers
                For Each mo As Object In l.MapObjects
                    If TypeOf mo Is cWpts AndAlso CType(mo, cWpts).Points.Cast(Of cPoint).Any(Function(pt) pt.Name = Name) Then Return CType(mo, cWpts)
                Next
            Next
        Next
        ' Nothing when no group on the map holds the point. Tests use this to check that a closed
        ' database or an emptied search left nothing drawn.
        Return Nothing
    End Function

    <Fact>
    Public Sub DatabaseFromTheMenuOpensAndShowsItsObjectsOnTheMap()
        ' The two Usings are disposed in reverse order: the DataFolder first, then the
        ' MessageBoxes.
        Using boxes As New MessageBoxes, data As New DataFolder
            Dim P As cPublic = data.P
            ' The database: a project file with one waypoint, written as the program writes one.
            Dim group As cGroup = P.MapObjectTools.CreateGroupEx()
            group.Name = "Trees"
            Dim layer As cLayer = P.MapObjectTools.CreateLayerEx()
            group.Layers.Add(layer)
            Dim wpts As cWpts = CType(P.MapObjectTools.CreateMapObjectEx("cWpts"), cWpts)
            wpts.Name = "Oaks"
            Dim oak As New cPoint(14.5, 46.05, False)
            oak.Name = "Old oak"
            wpts.Points.Add(oak)
            ' Called after the point is added, with that point.
            wpts.PrepareBounds(oak)
            layer.MapObjects.Add(wpts)
            ' Saves a project holding only this group into the temporary folder, the file that the
            ' definition's file element names.
            P.ProjectToFile(Path.Combine(data.Folder, "trees.prj"), New ArrayList From {group})
            ' The type "database" refers to the project file written above.
            data.DefineDatabase("trees", "Trees", "database", "trees.prj")

            ' ReadDatabases re-reads the definitions, now from the temporary data folder.
            Assert.True(P.ReadDatabases())
            ' The script answers no activation value: the database is listed as not activated.
            Assert.Equal("Trees *", P.GetDatabaseFromKey("trees").Name)

            Dim item = DatabaseMenuItem(P, "trees")
            ' The first click opens the database; Checked shows it is open.
            item.OnClick(EventArgs.Empty)
            Assert.True(item.Checked)
            Dim shown As cWpts = OnTheMap(P, "Old oak")
            Assert.NotNull(shown)
            ' Compared to 6 decimal places, so the longitude must come through the project file
            ' and the opening unchanged, apart from rounding.
            Assert.Equal(14.5, CType(shown.Points(0), cPoint).Longitude, 6)

            ' A second click closes the database and takes it off the map.
            item.OnClick(EventArgs.Empty)
            Assert.False(item.Checked)
            Assert.Null(OnTheMap(P, "Old oak"))
        End Using
    End Sub

    <Fact>
    Public Sub RecordDatabaseStopsAtItsHiddenConnectionString()
        Using boxes As New MessageBoxes, data As New DataFolder
            Dim P As cPublic = data.P
            Dim records As New cSQLiteDb
            ' Creates an empty SQLite file (the True argument, with an empty password) for the
            ' definition to point at. It is closed straight away so the program can open it
            ' itself.
            Assert.True(records.ConnectToDatabase(Path.Combine(data.Folder, "records.db"), True, ""), records.LastErrorMessage)
            records.DisconnectFromDatabase()
            ' The type "project" here, unlike "database" in the other tests.
            data.DefineDatabase("records", "Records", "project", "records.db")
            Assert.True(P.ReadDatabases())

            ' frmDatabase builds its connection string from hidden strings, and its Catch reads its log
            ' names off the script by hidden names: the click ends there, and no window is opened.
            Dim item = DatabaseMenuItem(P, "records")
            ' xUnit's Assert.Throws passes only on exactly this exception type, not on a derived
            ' one.
            Assert.Throws(Of MissingMemberException)(Sub() item.OnClick(EventArgs.Empty))
            ' The item stays unchecked after the failed click, and no form is registered under the
            ' key.
            Assert.False(item.Checked)
            Assert.Null(P.frmMain.GetLoadedForm("records"))
        End Using
    End Sub

    ''' <summary>A search database: its definition and its tables, made with the program's cSQLiteDb.</summary>
    Private Shared Sub MakeSearchDatabase(ByVal data As DataFolder)
        ' Builds trees.dat with cSQLiteDb, then writes the search\trees.xml definition that points
        ' at it.
        Dim db As New cSQLiteDb
        Dim T = cSQLiteColumn.eColumnType.Text, I = cSQLiteColumn.eColumnType.Int, R = cSQLiteColumn.eColumnType.Real
        Assert.True(db.ConnectToDatabase(Path.Combine(data.Folder, "trees.dat"), True, ""), db.LastErrorMessage)
        ' The type table maps DATATYPEID 1 to the English text "Tree". Each Data row below uses
        ' that id.
        Assert.True(db.CreateTable("OUTP_DataType_en", New ArrayList From {
            New cSQLiteColumn("DATATYPEID", I, True, False, False), New cSQLiteColumn("VALUE_en", T, False, False, False)}), db.LastErrorMessage)
        db.AddData("OUTP_DataType_en", New ArrayList From {New cSQLiteColumn("DATATYPEID", 1), New cSQLiteColumn("VALUE_en", "Tree")})
        Assert.True(db.CreateTable("Settings", New ArrayList From {
            New cSQLiteColumn("NAME", T, False, False, False), New cSQLiteColumn("VALUE_en", T, False, False, False)}), db.LastErrorMessage)
        ' A Settings row named MaxResult with the value 100.
        db.AddData("Settings", New ArrayList From {New cSQLiteColumn("NAME", "MaxResult"), New cSQLiteColumn("VALUE_en", "100")})
        ' Data holds one row per record: VALUE_HR is the name matched by the search, and X and Y
        ' are the coordinates.
        Assert.True(db.CreateTable("Data", New ArrayList From {
            New cSQLiteColumn("DATAID", I, True, False, False), New cSQLiteColumn("DATATYPEID", I, False, True, False),
            New cSQLiteColumn("VALUE_HR", T, False, True, False), New cSQLiteColumn("X", R, False, False, False),
            New cSQLiteColumn("Y", R, False, False, False), New cSQLiteColumn("NOTICE", T, False, False, False),
            New cSQLiteColumn("VALUE_TYPE", T, False, False, False)}), db.LastErrorMessage)
        ' Coordinates are stored shifted by the definition's coordfactor (1000).
        For Each row In {(1, "Old oak", 1014.5, 1046.05), (2, "Old linden", 1014.6, 1046.1)}
            ' For example, 1014.5 less the coordfactor of 1000 gives longitude 14.5 and 1046.05
            ' gives latitude 46.05, the values the search tests expect back.
            Assert.True(db.AddData("Data", New ArrayList From {New cSQLiteColumn("DATAID", row.Item1), New cSQLiteColumn("DATATYPEID", 1),
                New cSQLiteColumn("VALUE_HR", row.Item2), New cSQLiteColumn("X", row.Item3), New cSQLiteColumn("Y", row.Item4),
                New cSQLiteColumn("NOTICE", "LÈP"), New cSQLiteColumn("VALUE_TYPE", "")}), db.LastErrorMessage)
        Next
        db.DisconnectFromDatabase()
        ' The key "trees" is the one the tests pick out of SearchDbs.
        data.WriteDefinition("search\trees.xml", "<search><name_en>Trees</name_en><build>1</build><key>trees</key>" &
            "<database>trees</database><zippass></zippass><encpass></encpass><coordfactor>1000</coordfactor></search>",
            "ZIP_PASSWORD_PLACEHOLDER", "ENCRYPTION_PASSWORD_PLACEHOLDER")
    End Sub

    <Fact>
    Public Sub SearchFindsARecordByNameAndShowsItOnTheMap()
        Using boxes As New MessageBoxes, data As New DataFolder
            Dim P As cPublic = data.P
            MakeSearchDatabase(data)
            Assert.True(P.ReadSearchDbs())
            ' Single throws unless exactly one search database has the key "trees".
            Dim trees As cQuoSearch = P.SearchDbs.Cast(Of cQuoSearch).Single(Function(s) s.Key = "trees")

            Dim search As New frmSearch
            search.Show()
            Try
                ' With drawing on, matches are added to the map, which OnTheMap then checks.
                Find(Of CheckBox)(search, "chkDrawSearchResult").Checked = True
                ' Off, so the search is not limited to the visible map area, whatever it shows.
                Find(Of CheckBox)(search, "chkSearchVisibleAreaOnly").Checked = False
                ' Selected by the cQuoSearch object itself, not by its text.
                Find(Of ComboBox)(search, "cmbSearchDatabase").SelectedItem = trees
                Assert.True(Find(Of Button)(search, "btnSearch").Enabled)
                Dim name = Find(Of TextBox)(search, "txtSearchName")
                Dim results = Find(Of ListBox)(search, "lstSearchResult")

                ' Setting Text runs the search with no button click. "Old o" matches "Old oak" but
                ' not "Old linden", so exactly one record is listed.
                name.Text = "Old o"
                ' Assert.Single requires exactly one item and returns it; IsType then checks and
                ' casts it to cPoint.
                Dim found As cPoint = Assert.IsType(Of cPoint)(Assert.Single(results.Items))
                Assert.Equal("Old oak", found.Name)
                Assert.Equal(14.5, found.Longitude, 6)
                Assert.NotNull(OnTheMap(P, "Old oak"))

                ' A double click on the record centres the map on it.
                results.SelectedIndex = 0
                ' OnDoubleClick is protected, so the double click is raised through reflection.
                GetType(ListBox).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(results, {EventArgs.Empty})
                Dim x, y As Double
                ' Converts the record's longitude and latitude into map coordinates in the map's
                ' own coordinate system. The centre must equal them.
                P.WorldConverter.MathConvert(100, P.MapScreen.CrdSysId, found.Longitude, found.Latitude, x, y)
                Assert.Equal(x, P.MapScreen.Xc, 6)
                Assert.Equal(y, P.MapScreen.Yc, 6)

                ' No match: an empty list.
                name.Text = "Birch"
                ' The list is emptied, and the oak drawn by the earlier search is gone from the
                ' map.
                Assert.Empty(results.Items)
                Assert.Null(OnTheMap(P, "Old oak"))

                ' An empty name matches every record, but a database that is not activated lists only the first.
                name.Text = ""
                ' With an empty name the search is started by the button.
                Click(Find(Of Button)(search, "btnSearch"))
                Assert.Single(results.Items)
                ' The count label reads "0" even though one record is listed.
                Assert.Equal("0", Find(Of Label)(search, "lbSearchCount").Text)
            Finally
                search.Dispose()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub SearchDrawsAnAreaWhoseGeometryEndsWithAComma()
        Using boxes As New MessageBoxes, data As New DataFolder
            Dim P As cPublic = data.P
            ' Starts from the two records of MakeSearchDatabase and adds a third.
            MakeSearchDatabase(data)
            ' A water area: its x,y pairs shifted by the coordfactor, the list ended with a comma.
            Dim db As New cSQLiteDb
            ' Reopens the file that MakeSearchDatabase closed.
            Assert.True(db.ConnectToDatabase(Path.Combine(data.Folder, "trees.dat"), False, ""), db.LastErrorMessage)
            Assert.True(db.AddData("Data", New ArrayList From {New cSQLiteColumn("DATAID", 3), New cSQLiteColumn("DATATYPEID", 1),
                New cSQLiteColumn("VALUE_HR", "Lake"), New cSQLiteColumn("X", 1014.5), New cSQLiteColumn("Y", 1046.05),
                New cSQLiteColumn("NOTICE", "WATER"), New cSQLiteColumn("VALUE_TYPE", "1014.5,1046.05,1014.6,1046.1,")}), db.LastErrorMessage)
            db.DisconnectFromDatabase()
            Assert.True(P.ReadSearchDbs())
            Dim search As New frmSearch
            search.Show()
            Try
                Find(Of CheckBox)(search, "chkDrawSearchResult").Checked = True
                Find(Of CheckBox)(search, "chkSearchVisibleAreaOnly").Checked = False
                Find(Of ComboBox)(search, "cmbSearchDatabase").SelectedItem = P.SearchDbs.Cast(Of cQuoSearch).Single(Function(s) s.Key = "trees")
                ' Cleared so that only boxes raised by the search itself are counted.
                boxes.Clear()
                Find(Of TextBox)(search, "txtSearchName").Text = "Lake"
                ' No message box: the trailing comma does not produce an error.
                Assert.Equal(0, boxes.Count)
                Assert.Equal("Lake", Assert.IsType(Of cPoint)(Assert.Single(Find(Of ListBox)(search, "lstSearchResult").Items)).Name)
                ' Gathers every cArea from all groups, layers and map objects.
                Dim areas = P.AppGroups.Cast(Of cGroup).SelectMany(Function(g) g.Layers.Cast(Of cLayer)).SelectMany(Function(l) l.MapObjects.Cast(Of Object)).OfType(Of cArea)()
                ' The pairs 1014.5,1046.05 and 1014.6,1046.1, less 1000, give longitudes 14.5 and
                ' 14.6. The empty entry after the last comma adds no third point. The values are
                ' rounded to 6 places to absorb floating-point error.
                Assert.Equal({14.5, 14.6}, Assert.Single(areas).Points.Cast(Of cPoint).Select(Function(pt) Math.Round(pt.Longitude, 6)))
            Finally
                search.Dispose()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub NextIdFollowsTheLargestIdAndARecordIsEditedAndReadBackByItsColumns()
        Dim file = Path.Combine(Path.GetTempPath, "h18_" & Guid.NewGuid.ToString("N") & ".db")
        Dim db As New cSQLiteDb
        Assert.True(db.ConnectToDatabase(file, True, ""), db.LastErrorMessage)
        Assert.True(db.CreateTable("Records", New ArrayList From {New cSQLiteColumn("Id", cSQLiteColumn.eColumnType.Int, True, False, False),
            New cSQLiteColumn("Name", cSQLiteColumn.eColumnType.Text, False, False, False)}), db.LastErrorMessage)
        ' An empty table gives 1.
        Assert.Equal(1, db.GetNextId("Records", "Id"))
        db.AddData("Records", New ArrayList From {New cSQLiteColumn("Id", 41)})
        db.AddData("Records", New ArrayList From {New cSQLiteColumn("Id", 7)})
        ' Ids 41 and 7 give 42, the largest id plus one, not the row count plus one (3) or the
        ' last inserted id plus one (8).
        Assert.Equal(42, db.GetNextId("Records", "Id"))
        ' A record edited by its id, and read back column by column.
        Assert.True(db.EditData("Records", "Id", 7, New ArrayList From {New cSQLiteColumn("Name", "Old oak")}), db.LastErrorMessage)
        ' The column list sets which columns come back, and in what order; the WHERE text is
        ' passed as written.
        Dim view = db.GetDataView("Records", New ArrayList From {New cSQLiteColumn("Id"), New cSQLiteColumn("Name")}, "WHERE Id = 7", Nothing)
        Assert.NotNull(view)
        ' The view's columns come back in the order asked for.
        Assert.Equal({"Id", "Name"}, view.Table.Columns.Cast(Of Data.DataColumn).Select(Function(c) c.ColumnName))
        Assert.Equal("Old oak", view(0)("Name"))
        db.DisconnectFromDatabase()
    End Sub

    <Fact>
    Public Sub NewRecordWithAnEmptyMandatoryFieldIsRefused()
        Using boxes As New MessageBoxes
            ' A mandatory field (AllowNull False) whose value is empty.
            Dim name As New cDbAttribute With {.Id = 1, .Name = "Name", .VarType = "text", .AllowNull = False, .NewValue = ""}
            Dim form As New frmNewRecord With {.Attributes = New ArrayList From {name}}
            form.Show()
            Dim ok = Find(Of Button)(form, "btnOK")
            ' OK with the empty mandatory field shows one message box and keeps the form open.
            Click(ok)
            Assert.Equal(1, boxes.Count)
            Assert.False(form.IsDisposed)

            ' Typed into the grid, the value reaches the attribute, and the record is taken.
            Find(Of FlexCell.Grid)(form, "gridNew").Cell(1, 2).Text = "Old oak"
            Assert.Equal("Old oak", name.NewValue)
            Click(ok)
            ' Once the field has a value, OK closes the form with DialogResult.OK.
            Assert.Equal(DialogResult.OK, form.DialogResult)
            form.Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub ProjectSearchSelectsEachMatchAndTellsWhenThereIsNoMore()
        Using boxes As New MessageBoxes, data As New DataFolder
            Dim P As cPublic = data.P
            Dim group As cGroup = P.MapObjectTools.CreateGroupEx()
            group.Name = "Trees"
            Dim layer As cLayer = P.MapObjectTools.CreateLayerEx()
            group.Layers.Add(layer)
            Dim wpts As cWpts = CType(P.MapObjectTools.CreateMapObjectEx("cWpts"), cWpts)
            wpts.Name = "Oaks"
            layer.MapObjects.Add(wpts)
            ' Added to P.Groups, not AppGroups: the project tree is built from P.Groups.
            P.Groups.Add(group)
            Dim explorer As frmExplorer = P.frmMain.fExplorer
            ' Rebuilds the explorer's project tree so the new group has nodes to search.
            explorer.PopulateProject("", False)
            ' Typed as Object so SelectedNode is read late-bound, without naming the tree
            ' control's type.
            Dim tree As Object = Find(Of Control)(explorer, "treeProject")
            Dim search As New frmProjectSearch
            Try
                ' PrepareSearch is called before Show, and it must return True.
                Assert.True(search.PrepareSearch())
                search.Show()
                Find(Of TextBox)(search, "txtSearchText").Text = "oak"
                boxes.Clear()
                ' "oak" selects the node of "Oaks", so the match ignores case, and the group
                ' "Trees" is passed over.
                Click(Find(Of Button)(search, "btnFindNext"))
                Assert.Same(wpts.ProjectNode, tree.SelectedNode)
                Assert.Equal(0, boxes.Count)

                ' No further match: the code says so and starts again from the top.
                Click(Find(Of Button)(search, "btnFindNext"))
                ' The second click finds nothing more and shows one box.
                Assert.Equal(1, boxes.Count)
                Click(Find(Of Button)(search, "btnFindNext"))
                ' The third click starts from the top and finds the same node again.
                Assert.Same(wpts.ProjectNode, tree.SelectedNode)
            Finally
                search.Dispose()
                ' The group is removed and the tree rebuilt, so later tests see the project as it
                ' was.
                P.Groups.Remove(group)
                explorer.PopulateProject("", False)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub SlopeRuleFillsTheRowsBetweenTwoSpeedsAndRefusesAnInvalidSpeed()
        Using boxes As New MessageBoxes
            ' The slope rule table (QuoModules.QuoRule, a Friend module) as the route card loads it.
            Dim quoRule As Type = GetType(cPublic).Assembly.GetType("QuoModules.QuoRule")
            ' A shared method, so it is invoked with Nothing as the instance.
            quoRule.GetMethod("Initialize").Invoke(Nothing, Nothing)
            ' Grid rows count from 1 and the array from 0, so row n is element n - 1. The element
            ' is an Object, so Velocity and SlopeLimit are read late-bound.
            Dim rule = Function(row As Integer) CType(quoRule.GetField("QuoRuleArray").GetValue(Nothing), ArrayList)(row - 1)
            Dim form As New frmQuoRule
            form.Show()
            Try
                Dim grid As FlexCell.Grid = Find(Of FlexCell.Grid)(form, "gridQuo")
                ' Row 91 is level ground (5 km/h); row 81 is +10 degrees.
                grid.Cell(81, 1).Text = "3"
                Click(Find(Of Button)(form, "btnRecalculate"))
                ' Row 86 lies halfway between row 81 (3) and row 91 (5): 3 + (86 - 81) / (91 - 81)
                ' × (5 - 3) = 4.
                Assert.Equal(4.0, CDbl(rule(86).Velocity), 3)
                ' Row 70, above row 81, is expected to carry the same 3.
                Assert.Equal(3.0, CDbl(rule(70).Velocity), 3)
                Assert.Equal(0, boxes.Count)

                ' A speed that is not a number.
                grid.Cell(100, 1).Text = "fast"
                ' It shows one box, empties the cell, and leaves row 100's SlopeLimit False.
                Assert.Equal(1, boxes.Count)
                Assert.Equal("", grid.Cell(100, 1).Text)
                Assert.False(CBool(rule(100).SlopeLimit))
            Finally
                ' Cancel is clicked in Finally so that it runs even when an assertion fails,
                ' before the form is disposed.
                Click(Find(Of Button)(form, "btnCancel"))
                form.Dispose()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub EditedRecordShowsItsValuesAndGivesBackItsDateAndTheNewValue()
        Using boxes As New MessageBoxes
            ' As frmDatabase's EditPoint hands over the selected row's values and date.
            Dim name As New cDbAttribute With {.Id = 1, .Name = "Name", .VarType = "text", .AllowNull = False, .NewValue = "Old oak"}
            Dim taken As New Date(2001, 2, 3, 4, 5, 6)
            Dim form As New frmNewRecord
            ' SetEditMode receives the attributes and the record's date before Show.
            form.SetEditMode(New ArrayList From {name}, taken)
            form.Show()
            Dim grid = Find(Of FlexCell.Grid)(form, "gridNew")
            ' The grid shows the attribute's current NewValue.
            Assert.Equal("Old oak", grid.Cell(1, 2).Text)
            grid.Cell(1, 2).Text = "Old linden"
            Click(Find(Of Button)(form, "btnOK"))
            Assert.Equal(DialogResult.OK, form.DialogResult)
            Assert.Equal("Old linden", name.NewValue)
            ' The date given to SetEditMode comes back unchanged through DateTime.
            Assert.Equal(taken, form.DateTime)
            Assert.Equal(0, boxes.Count)
            form.Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub DatabaseSearchWithoutFiltersFindsEveryRecordFromADateTheNewerOneAndUpToADateTheOlder()
        Using boxes As New MessageBoxes
            Dim file = Path.Combine(Path.GetTempPath, "h18_" & Guid.NewGuid.ToString("N") & ".db")
            Dim db As New cSQLiteDb
            Assert.True(db.ConnectToDatabase(file, True, ""), db.LastErrorMessage)
            ' Tm holds the record's date as text. One record is far in the past and one far in the
            ' future, so "now" falls between them.
            Assert.True(db.CreateTable("Bill_dbf", New ArrayList From {New cSQLiteColumn("Id", cSQLiteColumn.eColumnType.Int, True, False, False),
                New cSQLiteColumn("Tm", cSQLiteColumn.eColumnType.Text, False, False, False)}), db.LastErrorMessage)
            db.AddData("Bill_dbf", New ArrayList From {New cSQLiteColumn("Id", 1), New cSQLiteColumn("Tm", "2001-02-03 04:05:06")})
            db.AddData("Bill_dbf", New ArrayList From {New cSQLiteColumn("Id", 2), New cSQLiteColumn("Tm", "2999-01-01 00:00:00")})
            db.DisconnectFromDatabase()
            ' The connection is opened here and handed to the form. The form only builds form.SQL,
            ' which the test then runs on the same connection.
            Using conn As New System.Data.SQLite.SQLiteConnection With {.ConnectionString = "Data Source=" & file}
                conn.Open()
                ' As frmDatabase's search button shows it, with its connection and attributes.
                Dim form As New frmDatabaseSearch With {.ConnDb = conn, .Attributes = New ArrayList}
                form.Show()
                Dim ok = Find(Of Button)(form, "btnOK")
                ' No filter: every record.
                Click(ok)
                Assert.Equal(0, boxes.Count)
                Using rd = New System.Data.SQLite.SQLiteCommand(form.SQL, conn).ExecuteReader()
                    ' Two reads succeed and a third fails: exactly two rows.
                    Assert.True(rd.Read() AndAlso rd.Read())
                    Assert.False(rd.Read())
                End Using

                ' From now on: the old record does not match.
                Find(Of CheckBox)(form, "chkDTFrom").Checked = True
                Click(ok)
                Assert.Equal(DialogResult.OK, form.DialogResult)
                Using rd = New System.Data.SQLite.SQLiteCommand(form.SQL, conn).ExecuteReader()
                    Assert.True(rd.Read())
                    Assert.Equal(2, rd.GetInt32(rd.GetOrdinal("Id")))
                    Assert.False(rd.Read())
                End Using

                ' Up to now only: the To condition is the first after WHERE.
                Find(Of CheckBox)(form, "chkDTFrom").Checked = False
                Find(Of CheckBox)(form, "chkDTTo").Checked = True
                Click(ok)
                Assert.Equal(0, boxes.Count)
                Using rd = New System.Data.SQLite.SQLiteCommand(form.SQL, conn).ExecuteReader()
                    Assert.True(rd.Read())
                    Assert.Equal(1, rd.GetInt32(rd.GetOrdinal("Id")))
                    Assert.False(rd.Read())
                End Using
                form.Dispose()
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub DatabaseSearchFiltersByANumberAndByADateThatIsOrIsNotEmpty()
        Using boxes As New MessageBoxes
            Dim file = Path.Combine(Path.GetTempPath, "h18_" & Guid.NewGuid.ToString("N") & ".db")
            Using conn As New System.Data.SQLite.SQLiteConnection With {.ConnectionString = "Data Source=" & file}
                conn.Open()
                ' The records' columns are named by the attributes' ids: 5 a number, 6 a date.
                Dim create As New System.Data.SQLite.SQLiteCommand("CREATE TABLE Bill_dbf (Id INTEGER, Tm TEXT, [5] REAL, [6] TEXT); INSERT INTO Bill_dbf VALUES " &
                    "(1, '2001-02-03 04:05:06', 3, NULL), (2, '2001-02-04 04:05:06', 4, '2001-02-04 04:05:06')", conn)
                create.ExecuteNonQuery()
                ' "=" with "3" on the number column.
                Dim number As New cDbAttribute With {.Id = 5, .Name = "Height", .VarType = "System.Double", .SqlOperator = "=", .NewValue = "3"}
                ' A date attribute with no operator yet, so it adds no condition at first.
                Dim taken As New cDbAttribute With {.Id = 6, .Name = "Felled", .VarType = "System.DateTime", .SqlOperator = "", .NewValue = ""}
                Dim form As New frmDatabaseSearch With {.ConnDb = conn, .Attributes = New ArrayList From {number, taken}}
                form.Show()
                ' Clicks OK, requires no message box, runs form.SQL with @p0 bound to "3",
                ' requires exactly one row, and returns its Id.
                Dim found = Function() As Integer
                                Click(Find(Of Button)(form, "btnOK"))
                                Assert.Equal(0, boxes.Count)
                                Dim cmd As New System.Data.SQLite.SQLiteCommand(form.SQL, conn)
                                ' The SQL built for the number filter is expected to use @p0. With
                                ' the column's REAL affinity, SQLite compares the text "3" as the
                                ' number 3.
                                cmd.Parameters.AddWithValue("@p0", "3")
                                Using rd = cmd.ExecuteReader()
                                    Assert.True(rd.Read())
                                    Dim id As Integer = rd.GetInt32(rd.GetOrdinal("Id"))
                                    Assert.False(rd.Read())
                                    Return id
                                End Using
                            End Function
                ' Number = 3 picks row 1.
                Assert.Equal(1, found())
                ' A date that is empty, or not, needs no value, and a value typed anyway is not used.
                number.SqlOperator = ""
                ' With no operator, the number filter is dropped; IS NULL on [6] picks row 1.
                taken.SqlOperator = "IS NULL"
                Assert.Equal(1, found())
                ' IS NOT NULL picks row 2, although a value is typed.
                taken.SqlOperator = "IS NOT NULL"
                taken.NewValue = "2001-02-04"
                Assert.Equal(2, found())
                form.Dispose()
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub DatabaseWhoseProjectFileHoldsNoGroupsIsNotOpened()
        Using boxes As New MessageBoxes, data As New DataFolder
            Dim P As cPublic = data.P
            ' A project file with an empty group list.
            P.ProjectToFile(Path.Combine(data.Folder, "empty.prj"), New ArrayList)
            data.DefineDatabase("empty", "Empty", "database", "empty.prj")
            Assert.True(P.ReadDatabases())
            Dim item = DatabaseMenuItem(P, "empty")
            boxes.Clear()
            ' Opening it shows one box and leaves the item unchecked, with no form loaded under
            ' its key.
            item.OnClick(EventArgs.Empty)
            Assert.Equal(1, boxes.Count)
            Assert.False(item.Checked)
            Assert.Null(P.frmMain.GetLoadedForm("empty"))
        End Using
    End Sub

End Class
