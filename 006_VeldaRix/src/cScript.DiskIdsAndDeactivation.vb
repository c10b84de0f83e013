Imports System.Xml
Imports System.Management
Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Text
Imports System.Windows.Forms

Partial Public Class cScript

#Region "Variables"
    'this variable stores a reference to the web service


    'this is the 'email' and 'password' variables that are stored in the
    'QuoCore when the user goes to create a new account and when they go to chown
    'their password. These variables are global so they can be passed back and forth
    'to the other classes.
    Private ReadOnly Property dnQBeEmH73 As String
        Get
            Return ActEmail
        End Get
    End Property
    Private ReadOnly Property PBDB9rykco As String
        Get
            Return ActPassword
        End Get
    End Property

    Private ReadOnly Property AZYBU1LCB6 As List(Of ActivatedDevice)
        Get
            Return _activatedDevices
        End Get
    End Property

#End Region

#Region "Important - Dont Change any of this code - This code is used to 'Unlock' Tools and Groups"

    'this function is used to synchronise 'DiskIDs'
    Public Function SynchroniseDiskIDs() As Boolean
        Try

            'if we are not connected to the internet then there is
            'no way we can send or recieve commands to/from the server
            If CheckForInternetConnection() = True Then
                'if we cant create reference to web service then bail
                If CreateWebService(False) = False Then Return True

                'this function will return a list of disks id's that are 
                'activated for this License
                Dim Commands As String = ""
                Dim Data As String = ""
                Dim Resp As Boolean = gh6BJOMrBl.SynchroniseDiskIDsEx(dnQBeEmH73, PBDB9rykco, Commands, Data)

                If Resp = False Then Return False


                Dim pToolsPath As String = Core.mCore.QuoCore.ScriptsPath + "\" + CleanName() + ".properties"

                Dim pToolsFile As New MemoryStream

                'decrypt the properties file
                If Core.mCore.QuoCore.Crypto.Decrypt(pToolsPath, "<ENCRYPTION_KEY>", pToolsFile) = False Then Throw New Exception("syncdisks")

                'unpack the properties file
                Dim pToolsXml As New MemoryStream
                If Core.mCore.QuoCore.Compression.Decompress(pToolsFile, "<COMPRESSION_KEY>", pToolsXml) = False Then Throw New Exception("syncdisks unzip")

                'update the list of activated disks in the properties file
                Dim pTools As New XmlDocument
                pTools.Load(pToolsXml)
                Dim pNode As XmlNode = pTools.SelectSingleNode("//Activations")
                pNode.InnerXml = Commands

                Dim pToolsOut As New MemoryStream
                pTools.Save(pToolsOut)

                'pack the properties file again
                Dim pToolsZip As New MemoryStream
                If Core.mCore.QuoCore.Compression.Compress(pToolsOut, "<COMPRESSION_KEY>", pToolsZip) = False Then Throw New Exception("syncdisks zip")

                'encrypt the properties file again
                Dim pTool As Byte() = Nothing
                If Core.mCore.QuoCore.Crypto.Encrypt(pToolsZip, "<ENCRYPTION_KEY>", pTool) = False Then Throw New Exception("syncdisks encrypt")

                'delete the pTools file
                File.Delete(pToolsPath)

                'write this new tools file to disk
                File.WriteAllBytes(pToolsPath, pTool)

                Return True
            End If

        Catch ex As Exception
            Return True
        End Try
    End Function

    'this function returns a list of all the DiskIDs for this user.
    'We need this list so we can show which devices have
    'been activated and which ones have not.
    Public Function GetDiskIDs(ByVal Email As String) As List(Of String)
        'attempt to download the users disk id from server
        If CheckForInternetConnection() = True Then

            'create reference to server
            Dim _Server As HttpWebRequest = WebRequest.Create(My.MySettings.Default.QuoScript_GetDiskIDs)
            _Server.Method = "POST"
            _Server.ContentType = "application/x-www-form-urlencoded"
            _Server.Accept = "*/*"
            _Server.Timeout = 2000

            Dim _Param As String = String.Format("Email={0}", Uri.EscapeDataString(If(Email, "")))
            Dim _Data As Byte() = Encoding.ASCII.GetBytes(_Param)

            _Server.ContentLength = _Data.Length
            Dim _Stream As Stream = _Server.GetRequestStream()

            ' Write the request parameter.
            _Stream.Write(_Data, 0, _Data.Length)
            _Stream.Close()

            'catch errors
            Try
                'hold on to the response
                Dim _Response As HttpWebResponse = _Server.GetResponse()

                'create a stream to read the response from the web
                Using _Reader As StreamReader = New StreamReader(_Response.GetResponseStream())
                    'read in the response from the web
                    Dim _Result As String = _Reader.ReadToEnd()

                    If _Result.Substring(0, 7) = "ERROR: " Then Throw New Exception(_Result.Substring(7, _Result.Length - 7))

                    Dim _Split As String() = _Result.Split(New String() {"Œ†Œ"}, StringSplitOptions.None)
                    Return New List(Of String)(_Split)

                End Using
            Catch ex As Exception
            End Try
        End If

        'as a fall back, send back an empty list
        Return Nothing

    End Function

    'this function is used to download a new 'pTools' file.
    'this file is downloaded when the pTools file is updated
    'and needs to be sent to the appropriate clients
    Private Function DownloadTools(ByVal DiskID As String) As Boolean
        'attempt to download the users disk id from server
        If CheckForInternetConnection() = True Then

            'create reference to server
            Dim _Server As HttpWebRequest = WebRequest.Create(My.MySettings.Default.QuoScript_GetTool)
            _Server.Method = "POST"
            _Server.ContentType = "application/x-www-form-urlencoded"
            _Server.Accept = "*/*"
            _Server.Timeout = 2000

            Dim _Param As String = String.Format("DiskID={0}", Uri.EscapeDataString(If(DiskID, "")))
            Dim _Data As Byte() = Encoding.ASCII.GetBytes(_Param)

            _Server.ContentLength = _Data.Length
            Dim _Stream As Stream = _Server.GetRequestStream()

            ' Write the request parameter.
            _Stream.Write(_Data, 0, _Data.Length)
            _Stream.Close()

            'catch errors
            Try
                'hold on to the response
                Dim _Response As HttpWebResponse = _Server.GetResponse()

                'create a stream to read the response from the web
                Using _Reader As StreamReader = New StreamReader(_Response.GetResponseStream())
                    'read in the response from the web
                    Dim _Result As String = _Reader.ReadToEnd()

                    'if the first few characters are 'ERROR: ' then somethign goes wrong on the server
                    'and we should just bail during the compile process.
                    If _Result.Substring(0, 7) = "ERROR: " Then Throw New Exception(_Result.Substring(7, _Result.Length - 7))

                    'we need to split the web results into 2 parts. pToolID, pSymbolID
                    Dim _Split As String() = _Result.Split(New String() {"Œ†Œ"}, StringSplitOptions.None)
                    Dim _pToolID As String = _Split(0)
                    Dim _pSymbolID As String = _Split(1)

                    'get a reference to the 'signature' file
                    Dim _SigPath As String = Core.mCore.QuoCore.ScriptsPath + "\" + CleanName() + ".signature"

                    'decrypt the signature file
                    Dim _pSigFile As New MemoryStream
                    If Core.mCore.QuoCore.Crypto.Decrypt(_SigPath, "<ENCRYPTION_KEY>", _pSigFile) = False Then Throw New Exception("sigfile")

                    'unpack the signature file
                    Dim _pSigXml As New MemoryStream
                    If Core.mCore.QuoCore.Compression.Decompress(_pSigFile, "<COMPRESSION_KEY>", _pSigXml) = False Then Throw New Exception("sigfile unzip")

                    'update the tool and symbol ids in the signature file
                    Dim _pSignature As New XmlDocument
                    _pSignature.Load(_pSigXml)
                    Dim _pNode As XmlNode = _pSignature.SelectSingleNode("//ToolID")
                    _pNode.InnerText = _pToolID
                    _pNode = _pSignature.SelectSingleNode("//SymbolID")
                    _pNode.InnerText = _pSymbolID

                    Dim _pSigOut As New MemoryStream
                    _pSignature.Save(_pSigOut)

                    'pack the signature file again
                    Dim _pSigZip As New MemoryStream
                    If Core.mCore.QuoCore.Compression.Compress(_pSigOut, "<COMPRESSION_KEY>", _pSigZip) = False Then Throw New Exception("sigfile zip")

                    'encrypt the signature file again
                    Dim _pSignatureBytes As Byte() = Nothing
                    If Core.mCore.QuoCore.Crypto.Encrypt(_pSigZip, "<ENCRYPTION_KEY>", _pSignatureBytes) = False Then Throw New Exception("sigfile encrypt")

                    'write the new signature file to disk
                    File.Delete(_SigPath)
                    File.WriteAllBytes(_SigPath, _pSignatureBytes)
                    Return True
                End Using
            Catch ex As Exception
                Return False
            End Try
        Else
            Return False
        End If

    End Function

    'this function is called when we want to deactivate a DiskID


    Public Function Deactivate(ByVal DeviceName As String, ByVal Diskid As String) As Boolean
        Try
            'if we are not connected to the internet then there is
            'no way we can send or recieve commands to/from the server
            If CheckForInternetConnection() = True Then
                If CreateWebService(False) = False Then Return False

                Dim Commands As String = ""
                If gh6BJOMrBl.Deactivate(dnQBeEmH73, PBDB9rykco, DeviceName, Diskid, Distributor(), Commands) Then


                    'remove this device from the list of activated devices
                    For Devices As Integer = 0 To AZYBU1LCB6.Count - 1
                        If AZYBU1LCB6(Devices).DeviceID = Diskid Then
                            AZYBU1LCB6.Remove(AZYBU1LCB6(Devices))
                            Exit For
                        End If
                    Next

                    Return True
                Else
                    Core.mCore.QuoCore.ReportError(Name(), Build(), "cScript", "2267", "Deactivate", Commands, "", False)
                    Return False
                End If
            End If
        Catch ex As Exception
            Core.mCore.QuoCore.ReportError(Name(), Build(), "cScript", "2260", "Deactivate", ex.Message, "", False)
            Return False
        End Try
    End Function


    'this function is used to check if the file at 'Path' has been activated,
    'so that the 'LicenseKey' is linked to the Devices DiskID
    Private Function CheckActivation(ByVal Path As String) As Boolean
        'if we cannot find the file, just bail
        If File.Exists(Path) = False Then Return False

        'read all the bytes from the file as an array of bytes
        Dim _FileBytes As Byte() = File.ReadAllBytes(Path)

        Return CBool(CheckActivation(_FileBytes))
    End Function

#End Region

End Class
