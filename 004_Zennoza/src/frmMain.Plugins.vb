' Manages plugins and the main window's secondary forms. Each entry in PluginArray names an
' assembly path and a key. A plugin is loaded by reflection: its form type "<Key>.frm1" is
' created, given a cWrapper around goPublic through a late-bound Wrapper property, and started
' with Run. If Run returns True, the form becomes an owned form of this window. Owned forms then
' receive draw and system messages by late binding, but only if they expose the matching flag
' property. Closing a modeless child only hides it. Every change of active form reapplies the
' transparency setting to all owned forms.
Imports Zennoza.Shared.Utils
Imports DravaRex
Imports Zennoza.Plugin
Imports ADODB
Imports Crownwood.DotNetMagic.Common
Imports Crownwood.DotNetMagic.Controls
Imports Crownwood.DotNetMagic.Docking
Imports Crownwood.DotNetMagic.Win32
Imports Crownwood.DotNetMagic.Menus
Imports Crownwood.DotNetMagic.Forms
Imports QuoMtp
Imports Zennoza.Shared
Imports Microsoft.Web.WebView2.Core
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Fields "
    ''' <summary>
    ''' Plugin descriptors searched by key. Each entry holds Key, AssemblyPath, ActKey, MenuTextEN,
    ''' the created Instance and an optional AppDomain. While this is Nothing, LoadPlugin fails
    ''' inside its Try and UnloadPlugin and SendSystemMessageToPlugin throw; only
    ''' LoadPluginWithFocus checks for it.
    ''' </summary>
    Private PluginArray() As AvailablePlugin
#End Region

#Region " Methods "

    Public Function LoadPlugin(ByVal Key As String) As Boolean

        'Loades only first found plugin with given key (no same key for mutliple instances)

        Try

            Dim idx As Integer
            ' The key match here is case-sensitive, unlike in LoadPluginWithFocus. The loop ends
            ' at the first entry whose Run succeeds; if Run returns False, later entries with the
            ' same key are tried.
            For idx = 0 To PluginArray.Length - 1
                If Key = PluginArray(idx).Key Then
                    Dim assemblyString As String = PluginArray(idx).Key & ".frm1"
                    Dim PluginAssembly As Reflection.Assembly
                    Dim PluginFormType As Type
                    Dim PluginForm As Object
                    PluginAssembly = System.Reflection.Assembly.LoadFrom(PluginArray(idx).AssemblyPath)
                    ' throwOnError is False, so a missing type yields Nothing, and CreateInstance
                    ' then throws into the Catch below. ignoreCase is True, so key "Foo" also
                    ' finds a type named "foo.FRM1".
                    PluginFormType = PluginAssembly.GetType(assemblyString, False, True)
                    PluginForm = Activator.CreateInstance(PluginFormType)
                    Dim Wrapper As New cWrapper(goPublic)
                    PluginArray(idx).Instance = PluginForm
                    ' Wrapper must be set before Run, since Run is the plugin's start point and
                    ' the wrapper is its link to goPublic.
                    CallByName(PluginForm, "Wrapper", CallType.Set, Wrapper)
                    Dim Result As Boolean = CallByName(PluginForm, "Run", CallType.Method)
                    If Result Then
                        Dim PluginAccForm As System.Windows.Forms.Form = CType(PluginForm, System.Windows.Forms.Form)
                        AddOwnedForm(PluginAccForm)
                        PluginAccForm.Owner = Me
                        ' The form is shown so that its handle and owner link exist, then hidden
                        ' at once. The plugin is loaded without being displayed.
                        PluginAccForm.Show(Me.Owner)
                        PluginAccForm.Visible = False
                        Return True
                    End If
                End If
            Next

        Catch ex As Exception
            ' Reflection and late-bound calls usually wrap the real error in an inner exception,
            ' so its message is preferred for the log.
            Dim ErrMsg As String = If(ex.InnerException IsNot Nothing, ex.InnerException.Message, ex.Message)
            goPublic.LogError(goPublic.Script.Name, goPublic.Script.Version, "frmMain", "LoadPlugin", "Error", ErrMsg, "", False)
            MessageBox.Show("Plugin " & Key & " not loaded successfully.", "Error", System.Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
            ' No match, or no matching entry whose Run succeeds, falls through to the implicit
            ' False.
            Return False
        End Try

    End Function
    Public Function LoadPluginWithFocus(ByVal PluginKey As String) As Boolean

        'Loades only first found plugin with given key (no same key for mutliple instances)

        If PluginArray Is Nothing Then Return False

        ' Loads the first entry whose key matches ignoring case, for example "foo" against "FOO".
        ' It is cancelled up front when the plugin's activation value for Count reads "0".
        Try

            Dim idx As Integer
            For idx = 0 To PluginArray.Length - 1

                If PluginKey.ToUpper = PluginArray(idx).Key.ToUpper Then

                    'Cancel if max number of instances is to low
                    If Main.ReadActVal("Plugin." & PluginArray(idx).ActKey & ".Count") = "0" Then
                        MessageBox.Show(Main.GetLanguageValue(1572, PluginArray(idx).MenuTextEN), "Warning", System.Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                        Return False
                    End If

                    Dim assemblyString As String = PluginArray(idx).Key & ".frm1"
                    Dim PluginAssembly As Reflection.Assembly
                    Dim PluginFormType As Type
                    Dim PluginForm As Object

                    PluginAssembly = System.Reflection.Assembly.LoadFrom(PluginArray(idx).AssemblyPath)
                    ' throwOnError is True here, so a missing "<Key>.frm1" raises
                    ' TypeLoadException and reaches the Catch.
                    PluginFormType = PluginAssembly.GetType(assemblyString, True, True)
                    Dim Wrapper As New cWrapper(goPublic)
                    PluginForm = Activator.CreateInstance(PluginFormType)
                    PluginArray(idx).Instance = PluginForm
                    CallByName(PluginForm, "Wrapper", CallType.Set, Wrapper)
                    Dim Result As Boolean = CallByName(PluginForm, "Run", CallType.Method)
                    If Result Then
                        Dim PluginAccForm As System.Windows.Forms.Form = CType(PluginForm, System.Windows.Forms.Form)
                        AddOwnedForm(PluginAccForm)
                        PluginAccForm.Owner = Me
                        PluginAccForm.Show(Me.Owner)
                    End If
                    ' True is returned for any matching entry that passes the Count check. If Run
                    ' returns False, the form is simply neither attached nor shown.
                    Return True

                End If

            Next

        Catch ex As Exception
            ' The error is logged and shown only when an inner exception exists; any other failure
            ' returns False silently.
            If ex.InnerException IsNot Nothing Then
                goPublic.LogError(goPublic.Script.Name, goPublic.Script.Version, "frmMain", "LoadPluginWithFocus", "Error", ex.InnerException.Message, "", False)
                MessageBox.Show("Plugin " & PluginKey & " not loaded successfully.", "Error", System.Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
            End If
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Two steps. First, the first form in LoadedForms whose Tag equals Key (ignoring case) is
    ''' removed, the loaded-forms menu is rebuilt, and the form is disposed; the loop exits right
    ''' away, so removing inside it stops indexing further. Second, every PluginArray entry with the
    ''' exact key and an AppDomain has that domain unloaded and its references cleared. Entries
    ''' without an AppDomain keep their Instance.
    ''' </summary>
    Public Sub UnloadPlugin(ByVal Key As String)

        '-------------------------------------------------------------------------------
        'Unload forms
        '-------------------------------------------------------------------------------
        Dim frm As System.Windows.Forms.Form = Nothing
        Dim idx As Integer
        For idx = 0 To LoadedForms.Count - 1
            frm = CType(LoadedForms.Item(idx), System.Windows.Forms.Form)
            If String.Compare(CStr(frm.Tag), Key, True) = 0 Then
                LoadedForms.RemoveAt(idx)
                PrepareLoadedFormsMenu()
                frm.Dispose()
                ' A full collection runs right after Dispose, so the disposed form's memory can be
                ' reclaimed at once.
                GC.Collect()
                Exit For
            End If
        Next

        Dim idxPlugin As Integer = -1
        For idxPlugin = 0 To PluginArray.Length - 1
            If (PluginArray(idxPlugin).Key = Key) And PluginArray(idxPlugin).AppDomain IsNot Nothing Then
                AppDomain.Unload(PluginArray(idxPlugin).AppDomain)
                PluginArray(idxPlugin).AppDomain = Nothing
                PluginArray(idxPlugin).Instance = Nothing
            End If
        Next

    End Sub
    ''' <summary>
    ''' Counts as loaded only while a form tagged with the key is in LoadedForms and visible; a
    ''' hidden but loaded form returns False.
    ''' </summary>
    Public Function IsPluginLoaded(ByVal Key As String) As Boolean

        Dim frm As System.Windows.Forms.Form = Nothing

        For idx = 0 To LoadedForms.Count - 1
            frm = CType(LoadedForms.Item(idx), System.Windows.Forms.Form)
            If (String.Compare(CStr(frm.Tag), Key, True) = 0) And frm.Visible Then
                Return True
            End If
        Next

        Return False

    End Function
    ''' <summary>
    ''' Records sender as the active form, then resets opacity. When transparency is on, every
    ''' non-modal owned form gets the configured value; when it is off, every owned form is fully
    ''' opaque. sender is set to 1 last, so the active form is never dimmed even if it is owned.
    ''' </summary>
    Public Sub ActiveFormChanged(ByVal sender As System.Windows.Forms.Form)

        goPublic.ActiveForm = sender
        goPublic.ActiveForm.Activate()

        Try

            If goPublic.Settings.FormTransparencyEnabled Then

                For idx = 0 To OwnedForms.Length - 1
                    If OwnedForms(idx).Modal Then Continue For
                    OwnedForms(idx).Opacity = goPublic.Settings.FormTransparencyValue
                Next

            Else

                For idx = 0 To OwnedForms.Length - 1
                    OwnedForms(idx).Opacity = 1
                Next

            End If

            sender.Opacity = 1

        Catch ex As Exception
            goPublic.LogError(goPublic.Script.Name, goPublic.Script.Version, "frmMain", "ChangeActiveMainForm", "Error", ex.Message, "", True)
        End Try

    End Sub
    ''' <summary>
    ''' Shutdown, owner closing and application exit let the close go ahead. Every other reason is
    ''' cancelled and the form is hidden instead, so it can be shown again from the Window menu.
    ''' </summary>
    Public Sub ChildClosing(ByVal sender As Object, ByRef e As System.Windows.Forms.FormClosingEventArgs)

        Select Case e.CloseReason
            Case CloseReason.WindowsShutDown, System.Windows.Forms.CloseReason.FormOwnerClosing, System.Windows.Forms.CloseReason.ApplicationExitCall
                Exit Sub
            Case Else
                'Hide all modeless secondary forms
        End Select

        Dim c As Crownwood.DotNetMagic.Menus.MenuCommand = Nothing

        ' The menu command is found by the form's Name, while the saved visibility flag is chosen
        ' by its Tag. Only the four tags below persist a setting, and only when a menu command was
        ' found.
        c = goPublic.FindMenuCommand(mnuItemMain_Window, CStr(sender.Name))
        If (c IsNot Nothing) Then

            c.Checked = False

            Select Case sender.Tag
                Case "Explorer"
                    goPublic.Settings.FormExplorerVisible = False
                Case "Search"
                    goPublic.Settings.FormSearchVisible = False
                Case "QBrowser"
                    goPublic.Settings.FormQBrowserVisible = False
                Case "Earth"
                    goPublic.Settings.FormGoogleEarthVisible = False
            End Select

        End If

        sender.Hide()
        Me.Focus()
        ' Setting Cancel reaches the caller because e is passed ByRef; this keeps the form alive
        ' for ChildFormShowHide.
        e.Cancel = True

    End Sub
    ''' <summary>
    ''' The menu command's Checked state serves as the visibility flag. ForceShow always shows, and
    ''' otherwise the call toggles. Each branch ends with ActiveFormChanged so that opacity follows
    ''' the newly focused form.
    ''' </summary>
    Public Sub ChildFormShowHide(ByVal SenderMenu As Object, ByVal SenderForm As Form, Optional ByVal ForceShow As Boolean = False)

        'Show or hide modless window

        If ForceShow Then

            'If window is allready visible, set focus on it
            SenderMenu.Checked = True
            SenderForm.Show()
            SenderForm.Focus()
            ActiveFormChanged(SenderForm)

        ElseIf SenderMenu.Checked = False Then

            'Show window and set focus on it
            SenderMenu.Checked = True
            SenderForm.Show()
            SenderForm.Focus()
            ActiveFormChanged(SenderForm)

        Else

            'Hide win32 window
            SenderMenu.Checked = False
            SenderForm.Hide()
            Me.Focus()
            ' After hiding, the main form becomes active, so owned forms get their transparency
            ' reapplied relative to it.
            ActiveFormChanged(Me)

        End If

    End Sub


    ''' <summary>
    ''' Forwards a redraw to each owned form through a late-bound ReceiveDrawMessage. The same
    ''' Graphics object goes to every receiver in turn.
    ''' </summary>
    Public Sub SendDrawMessage(ByVal ZoomFactor As Double, _
                               ByVal X1 As Double, _
                               ByVal Y1 As Double, _
                               ByVal X2 As Double, _
                               ByVal Y2 As Double, _
                               ByVal Xpix As Integer, _
                               ByVal Ypix As Integer, _
                               ByVal g As Graphics, _
                               ByVal ZoomCorrectionY As Double, _
                               ByVal Source As String)

        Dim ChildForm As Object = Nothing

        For idx = 0 To OwnedForms.Length - 1

            ChildForm = OwnedForms(idx)

            Dim ExternEnabled As Boolean = False

            Try
                ' A form without PublicEnabled throws here, leaving ExternEnabled False, so the
                ' form is skipped.
                ExternEnabled = ChildForm.PublicEnabled
            Catch ex As Exception
                'Form does not have "PublicEnabled" property
            End Try

            If ExternEnabled Then
                ' Each receiver's errors are swallowed, so one failing form does not stop the
                ' broadcast to the rest.
                Try
                    ChildForm.ReceiveDrawMessage(ZoomFactor, _
                                                 X1, _
                                                 Y1, _
                                                 X2, _
                                                 Y2, _
                                                 Xpix, _
                                                 Ypix, _
                                                 g, _
                                                 ZoomCorrectionY, _
                                                 Source)
                Catch ex As Exception
                    'Not implemented method in secondary form
                End Try
            End If

        Next

    End Sub
    ''' <summary>
    ''' Broadcasts to every owned form whose late-bound IsAlive is True. Unlike SendDrawMessage, an
    ''' exception from ReceiveSystemMessage is not caught; it propagates to the caller, and forms
    ''' after it receive nothing.
    ''' </summary>
    Public Sub SendSystemMessage(ByVal MsgType As String, Optional ByVal ValueString As String = "", Optional ByVal ValueObject As Object = Nothing)

        Dim ChildForm As Object = Nothing

        For idx = 0 To OwnedForms.Length - 1

            ChildForm = OwnedForms(idx)

            Dim ExternEnabled As Boolean = False

            Try
                ExternEnabled = ChildForm.IsAlive
            Catch ex As Exception
                'Form does not have "IsAlive" property
            End Try

            If ExternEnabled Then
                ChildForm.ReceiveSystemMessage(MsgType, ValueString, ValueObject)
            End If

        Next

    End Sub
    ''' <summary>
    ''' Targets only PluginArray entries whose key matches exactly, including case, and sends to
    ''' each match. An entry with no Instance makes the IsAlive read throw, which leaves it skipped.
    ''' </summary>
    Public Sub SendSystemMessageToPlugin(ByVal Key As String, ByVal MsgType As String, Optional ByVal ValueString As String = "", Optional ByVal ValueObject As Object = Nothing)

        Dim ChildForm As Object = Nothing
        Dim idx As Integer
        For idx = 0 To PluginArray.Length - 1

            If PluginArray(idx).Key = Key Then

                ChildForm = CType(PluginArray(idx).Instance, System.Windows.Forms.Form)

                Dim ExternEnabled As Boolean = False

                Try
                    ExternEnabled = ChildForm.IsAlive
                Catch ex As Exception
                    'Form does not have "IsAlive" property
                End Try

                If ExternEnabled Then
                    ChildForm.ReceiveSystemMessage(MsgType, ValueString, ValueObject)
                End If

            End If

        Next

    End Sub
#End Region

End Class
