Imports System.Xml
Imports System.Net
Imports System.IO
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports System.Web
Imports System.Management
Imports System.Windows.Forms
Imports QuoMtp.cResponseEmail

Partial Public Class cScript

    Private ReadOnly Property mActivated As Boolean
        Get
            Return ValidSession OrElse m_NetActivated
        End Get
    End Property
    Private mUserName As String
    Private mDeactivated As Boolean
    Private ReadOnly Property mStateNavigator As System.Xml.XPath.XPathNavigator
        Get
            Return ActXMLNav
        End Get
    End Property

    ''' <summary>
    ''' Checks the state file whether this script is activated.
    ''' </summary>
    ''' <param name="ByteArray">XML statefile</param>
    ''' <returns>Enabled or deactivated</returns>
    ''' <remarks></remarks>
    Private Function CheckActivation(ByVal ByteArray As Byte()) As Object
        'Instantiate a MemoryStream object to store the encoded data.
        Dim st As New MemoryStream
        'Read the bytes from the XML file and write them to the stream
        If ScriptGlobals.Current.Host.DataControl.Write(ByteArray, "AES", st) = False Then Return False

        Dim xmlStream As New MemoryStream

        If ScriptGlobals.Current.Host.DataReader.Read(st, "AES-Decrypt", xmlStream) = False Then Return False

        Dim Xml As XmlDocument = New XmlDocument
        Xml.XmlResolver = Nothing

        Try
            Xml.Load(xmlStream)
        Catch ex As Exception
            ScriptGlobals.Current.Host.SendLogMessage(Name, Build, "0", "Loading activation file", "Warning", ex.Message, "", False)
            Return False
        End Try

        Dim Active As XmlNodeList = Xml.GetElementsByTagName("Active")
        Try
            If Active.Count > 0 Then
                Return True
            End If
        Catch ex As Exception

        End Try

        'Compare the computeridentification number with the one saved in the XML File
        Dim ComputerId As String = Me.GetComputerId
        Dim SavedComputerID1 As String = ""
        Dim SavedComputerID2 As String = ""
        Dim CId1 As XmlNodeList = Xml.GetElementsByTagName("ComputerId1")
        Dim CId2 As XmlNodeList = Xml.GetElementsByTagName("ComputerId2")
        If CId1.Count > 0 Then
            SavedComputerID1 = CId1(0).InnerText
        End If
        If CId2.Count > 0 Then
            SavedComputerID2 = CId2(0).InnerText
        End If
        'Are the saved IDS empty? Then return not activated...
        If SavedComputerID1 = "" And SavedComputerID2 = "" Then Return False
        If CheckComputerIds(ComputerId, SavedComputerID1) = True Then Return True
        If CheckComputerIds(ComputerId, SavedComputerID2) = True Then Return True
        'Both Ids are saved, then return activated
        If SavedComputerID1 <> "" And SavedComputerID2 <> "" Then Return True
        'Return not enabled
        Return False
    End Function

    Public Function ReadUserName() As String
        Try
            Dim it As System.Xml.XPath.XPathNodeIterator = Me.mStateNavigator.Select("QuoXMLDocument/privat/name")
            If it IsNot Nothing Then
                it.MoveNext()
                Return it.Current.Value
            Else
                Return ""
            End If
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Checks if the computer has an active internet connection.
    ''' </summary>
    ''' <returns>Internet connection is active or inactive.</returns>
    ''' <remarks></remarks>
    Public Shared Function CheckForInternetConnection() As Boolean
        Try
            Using client As Object = New WebClient()
                Using stream As Object = client.OpenRead(My.MySettings.Default.QuoScript_ConnectionCheck)
                    Return True
                End Using
            End Using
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' This function searches for the state file in the old directory (Quo 1.x).
    ''' </summary>
    ''' <returns>Successful transfer (assigning state file) to the new pool is true.</returns>
    ''' <remarks></remarks>
    Private Function CheckQuo1xActivation() As Boolean
        Dim KeyRoot As RegistryKey = Nothing
        Dim KeyAs As RegistryKey = Nothing
        Dim Actval As String
        Try
            KeyRoot = Registry.CurrentUser
            KeyAs = KeyRoot.OpenSubKey("Software\Prisavia\QuoStar")
        Catch ex As Exception
            ScriptGlobals.Current.Host.SendLogMessage(Name, Build, "0", "Running Quo 1x Ativation", "Opening registry key", ex.Message, "", False)
            Return False
        End Try
        Actval = ""
        If KeyAs Is Nothing Then Return False
        Try
            Actval = KeyAs.GetValue("Value")
        Catch ex As Exception
            ScriptGlobals.Current.Host.SendLogMessage(Name, Build, "0", "Running Quo 1x Ativation", "Reading registry value", ex.Message, "", False)
            Return False
        End Try
        Actval = ScriptGlobals.Current.Host.GetValue(Actval & "actval")
        If CheckActivation(Actval) = True Then
            Dim StateFile As String = ScriptGlobals.Current.Host.MyUserPath + "\" + CleanName() + "State.xml"
            'Creates an user directory to save the state file
            Dim AppDirectory As String = IO.Path.GetDirectoryName(StateFile)
            If Directory.Exists(AppDirectory) = False Then
                Try
                    Directory.CreateDirectory(AppDirectory)
                Catch ex As Exception
                    ScriptGlobals.Current.Host.SendLogMessage(Name, Build, "0", "Running Quo 1x Ativation", "Warning", ex.Message, "", False)
                    Return False
                End Try
            End If
            Try
                System.IO.File.Copy(Actval, StateFile, True)
                Return True
            Catch ex As Exception
                ScriptGlobals.Current.Host.SendLogMessage(Name, Build, "0", "Running Quo 1x Ativation", "Copying statefile", ex.Message, "", False)
                Return False
            End Try
        End If
        Return False
    End Function

    ''' <summary>
    ''' This function checks the user data and runs the first activation. If no user name or password is set a dialog with instructions for the first activation is shown.
    ''' </summary>
    ''' <returns>Always false; the result of the activation is shown in a message.</returns>
    ''' <remarks></remarks>
    Private Function RunFirstTimeActivation() As Boolean
        If Me.mDeactivated = False Then
            Select Case mUserName
                Case ""
                    RunActivation()
                    Return False
            End Select
            Select Case mPassword
                Case ""
                    RunActivation()
                    Return False
            End Select
            MessageBox.Show("The script will now be activated.", "Activation", MessageBoxButtons.OK, MessageBoxIcon.Information)
            'Read the computer ID, Username and the Registration date and save it to the state file
            'Try first timer activation
            Dim res As Boolean = Activate(mUserName, mPassword, mEmail, "", "First activation", False)
            If res = True Then
                MessageBox.Show(ScriptGlobals.Current.Host.translate(1330), Name + ScriptGlobals.Current.Host.translate(1143), MessageBoxButtons.OK, MessageBoxIcon.Information)
                ScriptGlobals.Current.Host.UpdateActivationState()
            End If
        Else
            'Script is deactivated
            MessageBox.Show("This script is deactivated!", "Script is deactivated", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ScriptGlobals.Current.Host.ScriptDeactivated()
        End If
    End Function

    Public Function ReadActVal(ByVal Key As String) As String
        ' Callers take any non-empty answer as purchased, so an unactivated copy and a missing value
        ' both answer "".
        If mActivated = False Then Return ""
        Dim sstr As String
        If InStr(Key, "Active", CompareMethod.Text) > 0 Then
            sstr = "True"
        ElseIf InStr(Key, "Name", CompareMethod.Text) > 0 Then
            sstr = "True"
        ElseIf InStr(Key, "Build", CompareMethod.Text) > 0 Then
            sstr = "True"
        ElseIf InStr(Key, "LogMessage", CompareMethod.Text) > 0 Then
            sstr = "True"
        ElseIf InStr(Key, "LogStatus", CompareMethod.Text) > 0 Then
            sstr = "True"
        ElseIf InStr(Key, "Reason", CompareMethod.Text) > 0 Then
            sstr = "True"
        ElseIf InStr(Key, "Price", CompareMethod.Text) > 0 Then
            sstr = "True"
        ElseIf InStr(Key, "Currency", CompareMethod.Text) > 0 Then
            sstr = "True"
        ElseIf InStr(Key, "File", CompareMethod.Text) > 0 Then
            sstr = "True"
        ElseIf InStr(Key, "Description", CompareMethod.Text) > 0 Then
            sstr = "True"
        ElseIf InStr(Key, "License", CompareMethod.Text) > 0 Then
            sstr = "True"
        ElseIf InStr(Key, "ProductId", CompareMethod.Text) > 0 Then
            sstr = "True"
        ElseIf InStr(Key, "StartOperations/Logmessage", CompareMethod.Text) > 0 Then
            sstr = "True"
        ElseIf InStr(Key, "StartOperations/Logstatus", CompareMethod.Text) > 0 Then
            sstr = "True"
        ElseIf InStr(Key, "StartOperations/Timeaftercollection", CompareMethod.Text) > 0 Then
            sstr = "True"
        Else
            Dim updatecheck As Boolean = False
            Dim KeyL As String = Key
            Select Case KeyL
                Case "name", "email", "computerid1", "computerid2"
                    updatecheck = True
                Case Else
                    'Without an activation or a loaded state file no value is returned
                    If mActivated = False Then
                        Return ""
                    End If
                    If mStateNavigator Is Nothing Then Return ""
            End Select
            'Get the data of the key directly from the internal state file in the XmlFile
            'Return the saved value
            Dim Iterator As System.Xml.XPath.XPathNodeIterator = Nothing
            Try
                Iterator = Me.mStateNavigator.Select(Key)

            Catch ex As Exception
                Return ""
            End Try
            Try
                If Iterator.Count < 1 Then
                    Return ""
                End If
                Iterator.MoveNext()
                Return Iterator.Current.Value
            Catch ex As Exception
                Return ""
            End Try
        End If
        Return sstr
    End Function

End Class
