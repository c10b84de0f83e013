Imports System.IO
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Activation as the script runs it: the activation dialog and its manual activation, the
''' request file, imported activation and subscription files, and network activation.
''' </summary>
Public Class ActivationJobTests

    ''' <summary>
    ''' Initialize is called late-bound through Object, as the host does. The assert stops the test
    ''' at once if the script refuses the host, so no later call runs on a script that failed to
    ''' start.
    ''' </summary>
    Private Shared Function StartScript(ByVal Host As JobHost) As Object
        Dim Script As Object = New VeldaRix.cScript()
        Assert.True(CBool(Script.Initialize(Host)))
        Return Script
    End Function

    <Fact>
    Public Sub ActivationDialogStaysLockedWithoutEmailAndLeadsToManualActivation()
        Dim Opened As New List(Of String)
        ' Each form's Name is kept in the order Drive answers it, so the last assert checks both
        ' which windows opened and their sequence.
        Drive(Sub() StartScript(New JobHost()).RunActivation(),
              Sub(F)
                  Opened.Add(F.Name)
                  If TypeOf F Is VeldaRix.frmActivation Then
                      Dim OK As Button = Find(Of Button)(F, "btnOK")
                      ' With password "code" and a friendly name but no email, OK must stay
                      ' disabled. Adding the email enables it, and changing the password to "abc"
                      ' disables it again.
                      Find(Of TextBox)(F, "txtPassword").Text = "code"
                      Find(Of TextBox)(F, "txtFriendlyName").Text = "This PC"
                      Assert.False(OK.Enabled)
                      Find(Of TextBox)(F, "txtEmail").Text = "someone@example.org"
                      Assert.True(OK.Enabled)
                      Find(Of TextBox)(F, "txtPassword").Text = "abc"
                      Assert.False(OK.Enabled)
                      ' The manual activation link ends the dialog with Ignore.
                      F.DialogResult = DialogResult.Ignore
                  Else
                      ' Any other window, here the manual activation form, is closed so
                      ' RunActivation can return and Drive's thread can end.
                      F.Close()
                  End If
              End Sub)
        Assert.Equal({"frmActivation", "frmManualAct"}, Opened)
    End Sub

    <Fact>
    Public Sub ManualActivationWritesTheRequestFileAndRefusesFilesThatAreNotValid()
        Dim Host As New JobHost()
        Dim Script As Object = StartScript(Host)
        Dim Request As String = Path.Combine(Host.AppDataFolder, "ETSE.act")
        Assert.True(CBool(Script.CreateActReq(Request)))
        Dim Xml As New MemoryStream
        ' The host unpacks by gunzipping and ignores the key, so the request file must hold
        ' gzip-packed XML whose ComputerId equals the script's DiskID.
        Assert.True(Host.Packing.Decompress(New MemoryStream(File.ReadAllBytes(Request)), "", Xml))
        Assert.Equal(CStr(Script.DiskID), XDocument.Load(Xml).Root.Element("ComputerId").Value)

        ' An activation and a subscription for another computer.
        Dim Act As String = Path.Combine(Host.AppDataFolder, "other.act")
        ' Packed with the host's gzip so the script can unpack it; the id sits under ComputerId1,
        ' not ComputerId.
        File.WriteAllBytes(Act, JobHost.PackedData.Zip(Text.Encoding.UTF8.GetBytes("<State><ComputerId1>A/B/C/D</ComputerId1></State>")))
        Assert.False(CBool(Script.ImportActFile(Act)))
        ' The refusal is found through the host's log calls, each kept in Logged as its items
        ' joined with "|".
        Assert.Contains(Host.Logged, Function(Line) Line.Contains("MSG_IMPORTINGACT") AndAlso Line.Contains("not an activation file"))
        Dim Subs As String = Path.Combine(Host.AppDataFolder, "other.sub")
        File.WriteAllBytes(Subs, JobHost.PackedData.Zip(Text.Encoding.UTF8.GetBytes("<SubscriptionInfo><Types><Type><Value>A/B/C/D</Value></Type></Types></SubscriptionInfo>")))
        Assert.False(CBool(Script.ImportSubFile(Subs)))
        Assert.Contains(Host.Logged, Function(Line) Line.Contains("IsValidSubFile"))
        Assert.False(CBool(Script.Admin()))
    End Sub

    <Fact>
    Public Sub NetworkActivationWithoutAnAnswerIsRefused()
        Dim Host As New JobHost With {.NetworkActivation = True}
        Directory.CreateDirectory(Host.sFilesFolder)
        ' Assigned inside Work on Drive's thread and read only after Drive has joined that thread.
        Dim Script As Object = Nothing
        Dim Opened As New List(Of String)
        Drive(Sub() Script = StartScript(Host),
              Sub(F)
                  Opened.Add(If(TypeOf F Is VeldaRix.frmNetActStatus, F.Name, MessageText(F)))
                  ' The status window is recorded by its name and left for the script to close;
                  ' any other window is recorded by its message text and closed.
                  If Not TypeOf F Is VeldaRix.frmNetActStatus Then F.Close()
              End Sub)
        Assert.Equal({"frmNetActStatus", "The network activation server could not be reached."}, Opened)
        Assert.False(CBool(Script.Admin()))
    End Sub

End Class
