' Backs the application's menu commands for cScript: it decides whether some menu items are shown,
' opens the help file that matches the user's setting, and shows the About and activation dialogs.
' Each dialog gets this script through its Script property, opens modally over
' brasatorBase.AppForm, and is disposed when it closes.
Imports System.Windows.Forms

Partial Public Class cScript
    ''' <summary>
    ''' Reads and writes go straight to ActEmail, and mPassword does the same with ActPassword, so
    ''' the activation form starts with whatever those fields hold.
    ''' </summary>
    Private Property mEmail As String
        Get
            Return ActEmail
        End Get
        Set(value As String)
            ActEmail = value
        End Set
    End Property
    Private Property mPassword As String
        Get
            Return ActPassword
        End Get
        Set(value As String)
            ActPassword = value
        End Set
    End Property
    Private mFriendlyName As String
    ''' <summary>
    ''' Evaluation copies get False, which hides the item; this check and the next two follow the
    ''' same rule.
    ''' </summary>
    Public Function ShowCheckForUpdates() As Boolean
        If brasatorBase.IsEvaluationCopy = True Then
            Return False
        Else
            Return True
        End If
    End Function
    Public Function ShowOpenInstallerFile() As Boolean
        If brasatorBase.IsEvaluationCopy = True Then
            Return False
        Else
            Return True
        End If
    End Function
    Public Function ShowMyBrasator() As Boolean
        If brasatorBase.IsEvaluationCopy = True Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' These two results do not depend on the edition.
    ''' </summary>
    Public Function ShowUseMapsBrasator1x() As Boolean
        Return False
    End Function
    Public Function ShowImportBrasator1x() As Boolean
        Return True
    End Function
    Public Sub ShowHelp()
        ' "Local" and "Default" both open webhelp.chm and "Online" opens webhelp.htm; any other
        ' setting value falls back to help.chm.
        Select Case brasatorBase.Settings.ShowContextSensitiveInfo
            Case "Local"
                brasatorBase.ShowApplicationHelp("webhelp.chm")
            Case "Online"
                brasatorBase.ShowApplicationHelp("webhelp.htm")
            Case "Default"
                brasatorBase.ShowApplicationHelp("webhelp.chm")
            Case Else
                brasatorBase.ShowApplicationHelp("help.chm")
        End Select
    End Sub
    Public Sub ShowAboutBox()
        ' The wait cursor stays on until the modal dialog closes and is disposed.
        brasatorBase.ChangeCursorIcon(Cursors.WaitCursor)
        Dim frmT As New frmAbout
        frmT.Script = Me
        frmT.ShowDialog(brasatorBase.AppForm)
        frmT.Dispose()
        frmT = Nothing
        brasatorBase.ChangeCursorIcon(Cursors.Default)
    End Sub
    Public Sub RunActivation()
        Dim frmT As New frmActivation
        frmT.Script = Me
        frmT.txtEmail.Text = mEmail
        frmT.txtPassword.Text = mPassword
        frmT.txtFriendlyName.Text = mFriendlyName
        ' Only an Ignore result leads on to manual activation; any other result ends the method
        ' with nothing more done.
        Select Case frmT.ShowDialog(brasatorBase.AppForm)
            Case Windows.Forms.DialogResult.Ignore
                frmT.Dispose()
                Dim frmTwo As New frmManualAct
                frmTwo.Script = Me
                Select Case frmTwo.ShowDialog(brasatorBase.AppForm)
                    Case Windows.Forms.DialogResult.OK
                        ' Status 1 loads data from the folder that holds the chosen Path; status 2
                        ' shows a message and then exits the application; any other status does
                        ' nothing.
                        Select Case frmTwo.Status
                            Case 1
                                brasatorBase.LoadDataPath(IO.Path.GetDirectoryName(frmTwo.Path))
                            Case 2
                                MessageBox.Show(brasatorBase.GetPhrase(1330), Name + brasatorBase.GetPhrase(1143), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                                brasatorBase.Application_Exit()
                            Case Else
                        End Select
                    Case Else
                End Select
                frmTwo.Dispose()
            Case Else
        End Select
    End Sub
End Class
