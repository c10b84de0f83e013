''' <summary>
''' Shows one database project as a fixed-size child form. InitDatabaseProject looks up the database
''' by the form's Tag, loads its project file into groups and adds those groups to the shared
''' goPublic.AppGroups list. Load does not call it, so the groups join the shared list only once it
''' has been called. Load applies the language captions and the saved position, registers the form
''' with frmMain and checks its menu entry, and FormClosed undoes each of these. The checkbox shows
''' or hides all of the form's groups at once, and the buttons open the database URL or a KML
''' network link.
''' </summary>
Public Class frmDatabaseProject
    ''' <summary>
    ''' Stays Nothing until a project file loads, and FormClosed and the visibility handler skip
    ''' their loops while it is Nothing.
    ''' </summary>
    Private AppGroups As ArrayList = Nothing
    Public AllowShowAll As Boolean = True
    Public AllowHideAll As Boolean = True
    Public ReceiveMapMessages As Boolean = True
    Public ReceiveDrawMessages As Boolean = False
    Public ReceiveSystemMessages As Boolean = False

    Public Sub New()
        ' Double buffering, user paint and painting only in WM_PAINT are set before
        ' InitializeComponent, which reduces flicker when the form redraws.
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub


    <System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' frmMain sees every message first, and the base handler still runs afterwards, so default
        ' processing is never skipped.
        frmMain.ProcessWindowMessage(Me, m)
        MyBase.WndProc(m)
    End Sub

    <System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal KeyData As System.Windows.Forms.Keys) As Boolean
        ' No return value is assigned, so the function returns False and the key continues through
        ' normal processing after frmMain has seen it.
        frmMain.ProcessKeyborad(Me, msg, KeyData)
    End Function

    Public Sub MapMessage(ByVal MouseAction As Integer, ByVal MouseButton As MouseButtons, ByVal MouseInfo As DravaRex.MouseInfo, ByVal g As Graphics)
        Select Case MouseAction
            Case 1
            Case 2
            Case 3
        End Select
    End Sub
    Public Function IsDrawingActive() As Boolean
        Return False
    End Function
    Public Sub PrepareEdit()
        ' Passes False for every edit switch.
        goPublic.Edit.EnableEdit(False, False, False, False)
    End Sub
    Private Sub SetLanguage()
        chkVisible.Text = goPublic.GetLanguageValue(1321, "", "", "", "", "", "", "")
        btnShowInGoogleEarth.Text = goPublic.GetLanguageValue(1410, "", "", "", "", "", "", "")
    End Sub
    Private Sub LoadSettings()
        Dim [Left] As Integer, Top As Integer, Width As Integer, Height As Integer
        ' Only the position is restored: width and height are read but discarded, so the designer
        ' size is kept. With no saved settings the form opens at 100,100.
        If goPublic.Settings.LoadFormSettings(Me, [Left], Top, Width, Height) = True Then
            Me.Left = [Left] : Me.Top = Top
        Else
            Me.Left = 100 : Me.Top = 100
        End If
    End Sub
    Private Sub SaveSettings()
        goPublic.Settings.SaveFormSettings(Me)
    End Sub
    Public Function InitDatabaseProject() As Boolean
        ' No failure branch returns early; each only sets ok to False, so the cursor and info text
        ' set here are always reset at the end.
        frmMain.Cursor = Cursors.WaitCursor
        goPublic.SetInfoText(goPublic.GetLanguageValue(973, "", "", "", "", "", "", ""), False)
        ' Show Databases ====================================================================================================================================
        Dim ok As Boolean = True
        ' Tag holds the database key. An unknown key is logged, reported to the user and makes the
        ' function return False.
        Dim d As cDatabase = goPublic.GetDatabaseFromKey(Me.Tag)
        If d Is Nothing Then
            goPublic.LogError(goPublic.Script.QuoScriptClass, goPublic.Script.ScriptName, "frmDatabaseProject", "InitQuoDatabase", "Error", "Database not found", Me.Tag, False)
            MessageBox.Show(goPublic.GetLanguageValue(966, Me.Text, "", "", "", "", "", ""), goPublic.Script.QuoScriptClass + goPublic.GetLanguageValue(967, Me.Text, "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Error)
            ok = False
        Else
            Me.Name = d.Key.ToLower
            Me.Text = d.Name
            lbInfo.Text = d.Info
            lbUrl.Text = d.Url
            ' The KML button appears only when the database has a KML URL and the script enables
            ' it; an empty URL hides it either way.
            If d.GoogleEarthKmlUrl <> "" Then
                btnShowInGoogleEarth.Enabled = goPublic.Script.GoogleEarthEnabled
                btnShowInGoogleEarth.Visible = goPublic.Script.GoogleEarthEnabled
            Else
                btnShowInGoogleEarth.Enabled = False
                btnShowInGoogleEarth.Visible = False
            End If
            ' The file name is taken relative to the data folder, e.g. folder C:\Data and file
            ' a.prj give C:\Data\a.prj.
            Dim sFile As String = goPublic.Settings.DataFolder + "\" + d.File
            AppGroups = goPublic.FileToProject(sFile, d.ProjectBuild)
            If AppGroups Is Nothing Then
                goPublic.LogError(goPublic.Script.QuoScriptClass, goPublic.Script.ScriptName, "frmDatabaseProject", "InitQuoDatabase", "FileToProject", "Project file could not be loaded", Me.Tag, False)
                MessageBox.Show(goPublic.GetLanguageValue(966, Me.Text, "", "", "", "", "", ""), goPublic.Script.QuoScriptClass + goPublic.GetLanguageValue(967, Me.Text, "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Error)
                ok = False
            Else
                ' An empty project counts as a failure, but AppGroups keeps the empty list, so
                ' FormClosed's removal loop runs over nothing.
                If AppGroups.Count < 1 Then
                    goPublic.LogError(goPublic.Script.QuoScriptClass, goPublic.Script.ScriptName, "frmDatabaseProject", "InitQuoDatabase", "AppGroups", "Project file has no groups", Me.Tag, False)
                    MessageBox.Show(goPublic.GetLanguageValue(966, Me.Text, "", "", "", "", "", ""), goPublic.Script.QuoScriptClass + goPublic.GetLanguageValue(967, Me.Text, "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ok = False
                Else
                    ' The groups are added to the shared goPublic.AppGroups list and taken out again in
                    ' FormClosed by instance, so this list must keep the same objects for the life
                    ' of the form.
                    For Each g As cGroup In AppGroups
                        ' Add it to the application arraylist
                        g.Animated = False : g.AppGroupPrint = True
                        ' Animation is switched off and the print flag set before the group is
                        ' shared.
                        goPublic.AppGroups.Add(g)
                    Next
                End If
            End If
        End If
        ' Runs on every path, so the status text and cursor are cleared even after a failure.
        goPublic.SetInfoText("", True)
        frmMain.Cursor = Cursors.Default
        Return ok
    End Function

    Private Sub QuoDatabaseProject_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Multi-language functions
        SetLanguage()
        LoadSettings()
        ' Redraw ======================
        If Not goPublic.LoadingApplication Then
            ' While the application is still loading, this form triggers no redraw.
            goPublic.RedrawScreen(False, True, True, False, True)
        End If
        ' Set menu checked
        frmMain.AddToLoadedForms(Me)
        ' The database menu entry matching the Tag is checked; if no entry is found, nothing
        ' happens.
        Dim mi As Crownwood.DotNetMagic.Menus.MenuCommand = goPublic.FindMenuCommand(frmMain.GetDatabaseMenu(), Me.Tag)
        If mi IsNot Nothing Then mi.Checked = True
        goPublic.PrepareFixedSizeFormAutoScroll(Me)
    End Sub

    Private Sub QuoDatabaseProject_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Removes exactly the instances added in InitDatabaseProject, so groups from other forms
        ' in the shared list are untouched.
        If AppGroups IsNot Nothing Then
            For Each g As cGroup In AppGroups
                goPublic.AppGroups.Remove(g)
            Next
        End If
        ' The groups are removed before the redraw below, so that redraw no longer includes them.
        SaveSettings()
        ' During application unload the redraw is skipped.
        If Not goPublic.UnloadingApplication Then goPublic.RedrawScreen(False, True, True, False, True)
        frmMain.RemoveFromLoadedForms(Me.Tag)
        Dim mi As Crownwood.DotNetMagic.Menus.MenuCommand = goPublic.FindMenuCommand(frmMain.GetDatabaseMenu(), Me.Tag)
        If mi IsNot Nothing Then mi.Checked = False
    End Sub

    Private Sub chkVisible_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkVisible.CheckedChanged
        If AppGroups IsNot Nothing Then
            For Each g As cGroup In AppGroups
                ' Every group takes the checkbox state, and a single redraw follows the loop.
                g.Visible = chkVisible.Checked
            Next
            goPublic.RedrawScreen(False, True, True, False, True)
        End If
    End Sub

    Private Sub lbUrl_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lbUrl.LinkClicked
        Me.Cursor = Cursors.WaitCursor
        Try
            ' A failure to open the URL is only logged, with no message to the user; the cursor
            ' reset follows the Try, so it runs either way.
            System.Diagnostics.Process.Start(lbUrl.Text)
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.QuoScriptClass, goPublic.Script.ScriptName, "frmDatabaseProject", "lbUrl_LinkClicked", "Error", ex.Message, lbUrl.Text, False)
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The cursor reset follows the Await, so the wait cursor stays until ShowInGoogleEarth
    ''' completes.
    ''' </summary>
    Private Async Sub btnShowInGoogleEarth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowInGoogleEarth.Click
        goPublic.SetMouseCursor(Cursors.WaitCursor)
        Dim d As cDatabase = goPublic.GetDatabaseFromKey(Me.Tag)
        If d IsNot Nothing Then
            ' Builds a minimal KML document whose NetworkLink points at the database's KML URL.
            Dim arr As ArrayList = New ArrayList
            arr.Add("<?xml version=""1.0"" encoding=""utf-8""?>")
            arr.Add("<kml xmlns=""http://www.opengis.net/kml/2.2"">")
            arr.Add("<NetworkLink>")
            ' Underscores in the language text become spaces, e.g. "Map_Data" gives "Map Data
            ' Databases".
            arr.Add("	<name>" + goPublic.GetLanguageValue(1415, "", "", "", "", "", "", "").Replace("_", " ") + " Databases</name>")
            arr.Add("	<Link>")
            arr.Add("		<href>" + d.GoogleEarthKmlUrl + "</href>")
            arr.Add("	</Link>")
            arr.Add("</NetworkLink>")
            arr.Add("</kml>")
            Await goPublic.ShowInGoogleEarth(arr)
        End If
        goPublic.SetMouseCursor(Cursors.Default)
    End Sub
End Class
