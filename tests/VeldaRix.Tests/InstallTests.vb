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

    ''' <summary>
    ''' Writes the script file (its version, then the length and bytes of the packed XML), opens it,
    ''' presses Install and answers every question with Yes; gives the items that frmInstall listed.
    ''' </summary>
    Private Function RunScript(ByVal Type As String, ByVal Items As String()) As String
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
                  If TypeOf F Is VeldaRix.frmInstall Then
                      Listed = String.Join("|", Find(Of ListView)(F, "lstResult").Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
                      Find(Of Button)(F, "btnInstall").PerformClick()
                  Else
                      ' "Not an administrator: install anyway?", "Start ...", "Installation finished".
                      F.DialogResult = DialogResult.Yes
                  End If
              End Sub)
        Return Listed
    End Function

    <Fact>
    Public Sub InstallerScriptCopiesDeletesAndRunsItsItems()
        File.WriteAllText(Path.Combine(Source, "map.txt"), "new map")
        File.WriteAllText(Path.Combine(Source, "run.sh"), "#!/bin/sh" & vbLf & "echo ran > """ & Path.Combine(Target, "ran.txt") & """" & vbLf)
        ' Mono takes a Unix mode (here rwxr-xr-x) from the attributes' upper bits.
        File.SetAttributes(Path.Combine(Source, "run.sh"), CType(&H80000000 Or (&O755 << 16), FileAttributes))
        File.WriteAllText(Path.Combine(Target, "old.txt"), "old map")
        Dim Listed As String = RunScript(VeldaRix.cScript.TYPE_INSTALL_COMPONENTS, {
            "<Source>{current}/map.txt</Source><Name>map.txt</Name><Destination>{datafolder}/map.txt</Destination><Action>None</Action>",
            "<Source></Source><Name>old.txt</Name><Destination>{datafolder}/old.txt</Destination><Action>Delete</Action>",
            "<Source>{current}/run.sh</Source><Name>run.sh</Name><Destination>{datafolder}/run.sh</Destination><Action>Run</Action>"})
        Assert.Equal("map.txt|old.txt|run.sh", Listed)
        Assert.Equal(DialogResult.OK, Host.InstallResult)
        Assert.Equal("new map", File.ReadAllText(Path.Combine(Target, "map.txt")))
        Assert.False(File.Exists(Path.Combine(Target, "old.txt")))
        Assert.Equal("ran", File.ReadAllText(Path.Combine(Target, "ran.txt")).Trim())
    End Sub

    <Fact>
    Public Sub DownloadScriptFetchesItsFilesAndSkipsThoseInPlace()
        File.WriteAllText(Path.Combine(Source, "map.txt"), "fetched map")
        File.WriteAllText(Path.Combine(Target, "kept.txt"), "kept")
        ' A "None" item whose file is already in place is left out of the list.
        Dim Listed As String = RunScript(VeldaRix.cScript.TYPE_COPY_DOWNLOAD, {
            "<Source>" & New Uri(Path.Combine(Source, "map.txt")).AbsoluteUri & "</Source><Name>map.txt</Name><Destination>{datafolder}/maps/map.txt</Destination><Action>None</Action>",
            "<Source>{current}/missing.txt</Source><Name>kept.txt</Name><Destination>{datafolder}/kept.txt</Destination><Action>None</Action>"})
        Assert.Equal("map.txt", Listed)
        Assert.Equal(DialogResult.OK, Host.InstallResult)
        Assert.Equal("fetched map", File.ReadAllText(Path.Combine(Target, "maps", "map.txt")))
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
