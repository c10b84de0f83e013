Imports System.IO
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' An installer script opened as 004 opens it (Script.OpenFile): the script file is read, frmInstall
''' lists its items and Install carries out their actions on this machine.
''' </summary>
Public Class InstallTests

    Private ReadOnly Host As New JobHost()
    Private ReadOnly Source As String = Directory.CreateDirectory(Path.Combine(Host.AppDataFolder, "source")).FullName
    Private ReadOnly Target As String = Directory.CreateDirectory(Path.Combine(Host.AppDataFolder, "data")).FullName
    ''' <summary>The threads on which RunScript's windows were answered and frmInstall's list changed its selection.</summary>
    Private ReadOnly Threads As New HashSet(Of Integer)

    ''' <summary>
    ''' Writes the script file (its version, then the length and bytes of the packed XML), opens it,
    ''' unticks the item named Unchecked, presses Install and answers every question with Yes; gives the
    ''' items that frmInstall listed.
    ''' </summary>
    Private Function RunScript(ByVal Type As String, ByVal Items As String(), Optional ByVal Unchecked As String = "") As String
        Host.Settings.DataFolder = Target
        Dim ScriptFile As String = Path.Combine(Source, "install.qsi")
        Dim Xml As String = "<Script><Type>" & Type & "</Type><Items>" & Items.Length & "</Items>" &
            String.Concat(Items.Select(Function(Item, n) "<Item" & n & ">" & Item & "</Item" & n & ">")) & "</Script>"
        Dim Data As Byte() = JobHost.PackedData.Zip(Text.Encoding.UTF8.GetBytes(Xml))
        Using w As New BinaryWriter(File.Create(ScriptFile))
            w.Write(VeldaRix.cScript.SCRIPT_REV_2_0)
            w.Write(Data.Length)
            w.Write(Data)
        End Using
        Dim Listed As String = ""
        Drive(Sub()
                  Dim Script As Object = New VeldaRix.cScript()
                  Assert.True(CBool(Script.Initialize(Host)))
                  Script.OpenFile(ScriptFile)
              End Sub,
              Sub(F)
                  Threads.Add(Threading.Thread.CurrentThread.ManagedThreadId)
                  If TypeOf F Is VeldaRix.frmInstall Then
                      AddHandler Find(Of ListView)(F, "lstResult").SelectedIndexChanged, Sub() Threads.Add(Threading.Thread.CurrentThread.ManagedThreadId)
                      Listed = String.Join("|", Find(Of ListView)(F, "lstResult").Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
                      For Each Item As ListViewItem In Find(Of ListView)(F, "lstResult").Items
                          If Item.Text = Unchecked Then Item.Checked = False
                      Next
                      Find(Of Button)(F, "btnInstall").PerformClick()
                  Else
                      ' "Not an administrator: install anyway?", "Start ...", "Installation finished"; a
                      ' failed download's "Try again?" (1059) is answered No.
                      F.DialogResult = If(MessageText(F).StartsWith("T1059"), DialogResult.No, DialogResult.Yes)
                  End If
              End Sub)
        Return Listed
    End Function

    ''' <summary>Writes an executable shell script that, run, writes "ran" to the file Marker in the data folder.</summary>
    Private Sub WriteRunFile(ByVal Folder As String, ByVal Name As String, ByVal Marker As String)
        File.WriteAllText(Path.Combine(Folder, Name), "#!/bin/sh" & vbLf & "echo ran > """ & Path.Combine(Target, Marker) & """" & vbLf)
        ' Mono takes a Unix mode (here rwxr-xr-x) from the attributes' upper bits.
        File.SetAttributes(Path.Combine(Folder, Name), CType(&H80000000 Or (&O755 << 16), FileAttributes))
    End Sub

    ''' <summary>A run item whose file is already in place, and which the user unticks (RunScript's Unchecked).</summary>
    Private Const UncheckedRunItem As String = "<Source>{current}/setup.sh</Source><Name>setup.sh</Name><Destination>{datafolder}/setup.sh</Destination><Action>Run</Action>"

    <Fact>
    Public Sub InstallerScriptCopiesDeletesAndRunsItsItems()
        File.WriteAllText(Path.Combine(Source, "map.txt"), "new map")
        WriteRunFile(Source, "run.sh", "ran.txt")
        WriteRunFile(Target, "setup.sh", "setup.txt")
        File.WriteAllText(Path.Combine(Target, "old.txt"), "old map")
        Dim Listed As String = RunScript(VeldaRix.cScript.TYPE_INSTALL_COMPONENTS, {
            "<Source>{current}/map.txt</Source><Name>map.txt</Name><Destination>{datafolder}/map.txt</Destination><Action>None</Action>",
            "<Source></Source><Name>old.txt</Name><Destination>{datafolder}/old.txt</Destination><Action>Delete</Action>",
            "<Source>{current}/run.sh</Source><Name>run.sh</Name><Destination>{datafolder}/run.sh</Destination><Action>Run</Action>",
            UncheckedRunItem}, "setup.sh")
        Assert.Equal("map.txt|old.txt|run.sh|setup.sh", Listed)
        Assert.Equal(DialogResult.OK, Host.InstallResult)
        ' The install runs on a thread of its own and hands its list and questions to the window's thread.
        Assert.Single(Threads)
        Assert.Equal("new map", File.ReadAllText(Path.Combine(Target, "map.txt")))
        Assert.False(File.Exists(Path.Combine(Target, "old.txt")))
        Assert.Equal("ran", File.ReadAllText(Path.Combine(Target, "ran.txt")).Trim())
        ' An unticked item is not run.
        Assert.False(File.Exists(Path.Combine(Target, "setup.txt")))
    End Sub

    <Fact>
    Public Sub DownloadScriptFetchesItsFilesAndSkipsThoseInPlace()
        File.WriteAllText(Path.Combine(Source, "map.txt"), "fetched map")
        File.WriteAllText(Path.Combine(Target, "kept.txt"), "kept")
        WriteRunFile(Target, "setup.sh", "setup.txt")
        ' A file a web server sends in chunks, without its length, longer than the progress bar's range.
        Dim Listener As New Net.HttpListener
        Listener.Prefixes.Add("http://127.0.0.1:18743/")
        Listener.Start()
        Listener.BeginGetContext(Sub(r)
                                     Dim c As Net.HttpListenerContext = Listener.EndGetContext(r)
                                     c.Response.SendChunked = True
                                     c.Response.OutputStream.Write(New Byte(999) {}, 0, 1000)
                                     c.Response.Close()
                                 End Sub, Nothing)
        Dim Listed As String
        Try
            ' A "None" item whose file is already in place is left out of the list.
            Listed = RunScript(VeldaRix.cScript.TYPE_COPY_DOWNLOAD, {
                "<Source>" & New Uri(Path.Combine(Source, "map.txt")).AbsoluteUri & "</Source><Name>map.txt</Name><Destination>{datafolder}/maps/map.txt</Destination><Action>None</Action>",
                "<Source>{current}/missing.txt</Source><Name>kept.txt</Name><Destination>{datafolder}/kept.txt</Destination><Action>None</Action>",
                "<Source>http://127.0.0.1:18743/big.bin</Source><Name>big.bin</Name><Destination>{datafolder}/big.bin</Destination><Action>None</Action>",
                UncheckedRunItem}, "setup.sh")
        Finally
            Listener.Close()
        End Try
        Assert.Equal("map.txt|big.bin|setup.sh", Listed)
        Assert.Equal(DialogResult.OK, Host.InstallResult)
        Assert.Single(Threads)
        Assert.Equal("fetched map", File.ReadAllText(Path.Combine(Target, "maps", "map.txt")))
        Assert.Equal(1000, New FileInfo(Path.Combine(Target, "big.bin")).Length)
        Assert.False(File.Exists(Path.Combine(Target, "setup.txt")))
    End Sub

    <Fact>
    Public Sub UnreadableScriptFileIsRefusedAndTheNextOpenStillRuns()
        ' An empty file ends before its version string.
        Dim ScriptFile As String = Path.Combine(Source, "empty.qsi")
        File.WriteAllBytes(ScriptFile, {})
        Dim Shown As New List(Of String)
        Drive(Sub()
                  Dim Script As Object = New VeldaRix.cScript()
                  Assert.True(CBool(Script.Initialize(Host)))
                  Script.OpenFile(ScriptFile)
                  Script.OpenFile(ScriptFile)
              End Sub,
              Sub(F)
                  Shown.Add(MessageText(F))
                  F.DialogResult = DialogResult.OK
              End Sub)
        ' Each open tells of the unreadable file; the first does not leave the script marked as running.
        Assert.Equal({"T1051", "T1051"}, Shown)
    End Sub

End Class
