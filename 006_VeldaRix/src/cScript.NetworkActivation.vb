Imports BrasatorMtp
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports System.Threading
Imports System.Management
Imports System.Text


Partial Public Class cScript


    ''' <summary>
    ''' Counts the one-second ticks of the alive loop; it is set back to 0 each time it reaches 120
    ''' and an alive message is sent.
    ''' </summary>
    Private m_AliveCounter As Integer
    ''' <summary>
    ''' Counts failed alive sends since the alive loop started; a successful send does not reset it.
    ''' </summary>
    Private m_AliveFailCount As Integer


    ''' <summary>
    ''' Becomes True only at the end of a fully successful ReadNetworkActivation; each failure path
    ''' and a failed close set it back to False.
    ''' </summary>
    Private m_NetActivated As Boolean
    Private m_NetActKey As String
    Private m_NetActStatusMsg As String
    ''' <summary>
    ''' Reads and writes the same ActXMLNav that ReadActivation sets, so whichever of the two runs
    ''' last decides which document the navigator points at.
    ''' </summary>
    Private Property m_ActNavigator As XPathNavigator
        Get
            Return ActXMLNav
        End Get
        Set(value As XPathNavigator)
            ActXMLNav = value
        End Set
    End Property
    ''' <summary>
    ''' Runs NetworkActivationAlive as a background thread, so it does not keep the process alive on
    ''' exit.
    ''' </summary>
    Private m_AliveThread As Thread
#Region " Public Function and Procedures "

    ''' <summary>
    ''' Writes a request file, sends its path through SendMC until an answer comes, then reads a
    ''' base64 status from oTrace.TraceFolder, decrypts it and parses it as XML to fill the key and
    ''' status message. Every failure closes the status form and returns with m_NetActivated False.
    ''' </summary>
    Private Sub ReadNetworkActivation()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim netAct As frmNetActStatus
        netAct = New frmNetActStatus()
        netAct.Show()
        ' Refresh paints the status form at once, because the send loop below keeps the UI thread
        ' busy.
        netAct.Refresh()

        m_NetActivated = False

        Dim ActStatus As String
        ActStatus = ""

        Dim ActReq As String
        ' If the request file cannot be written, CreateNetActReqFile returns "" and an empty path
        ' is what gets sent.
        ActReq = CreateNetActReqFile("This is created by MtpBrasatorCls")
        Dim ActReqQuoted As String
        ActReqQuoted = ActReq.Replace(Chr(34), "'")

        Dim Ctr As Integer

        Ctr = 0
        ' An empty reply means no answer yet, so the send is retried every 100 ms. The 101st empty
        ' reply ends the loop with "NoInternetConnection", after about 100 sleeps of 100 ms,
        ' roughly 10 seconds.
        Do
            ActStatus = SendMC(ActReqQuoted)
            If ActStatus <> "" Then
                oTrace.TraceRequest(ActReqQuoted)
                Exit Do
            Else
                Ctr = Ctr + 1
                If Ctr > 100 Then
                    'if over 10 seconds it can not connect to internet.
                    oTrace.Trace(Name, Build, "cScript", "ReadNetworkActivation", "Failed_1", "No Internet Connection", "", False)
                    m_NetActivated = False
                    ActStatus = "NoInternetConnection"
                    Exit Do
                Else
                    System.Threading.Thread.Sleep(100)
                End If
            End If
        Loop

        ' Any reply other than exactly "Success", including "NoInternetConnection", is shown to
        ' the user and ends activation.
        If ActStatus <> "Success" Then
            System.Windows.Forms.MessageBox.Show(ReplaceReasonMessage(ActStatus), Name() & "Fail", _
            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            oTrace.Trace(Name(), Build(), "cScript", "ReadNetworkActivation", "Failed_2", ActStatus, "", False)
            m_NetActivated = False

            netAct.Close()
            netAct.Dispose()
            Return

        End If


        Dim ActStatusStr As String
        ActStatusStr = ""

        Try
            Dim ActStatusFile As String
            ' The whole file at oTrace.TraceFolder is read as the base64 status text.
            ActStatusFile = oTrace.TraceFolder
            Dim actStatusFileStream As FileStream
            actStatusFileStream = New FileStream(ActStatusFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)

            Dim actStatusStreamReader As StreamReader
            actStatusStreamReader = New StreamReader(actStatusFileStream)

            ActStatusStr = actStatusStreamReader.ReadToEnd
            actStatusStreamReader.Close()
            actStatusStreamReader.Dispose()
            actStatusFileStream.Close()
            actStatusFileStream.Dispose()

        Catch ex As Exception

            oTrace.Trace(Name, Build, "cScript", "ReadNetworkActivation", "Failed_3", ex.Message, "", False)
            m_NetActivated = False
            netAct.Close()
            netAct.Dispose()
            Return
        End Try

        Dim actStatusByte() As Byte
        Dim ms As MemoryStream = Nothing

        Try
            ' Text that is not valid base64 throws here and ends with Failed_4.
            actStatusByte = System.Convert.FromBase64String(ActStatusStr)
            ms = New System.IO.MemoryStream(actStatusByte)
        Catch ex As Exception

            oTrace.Trace(Name, Build, "cScript", "ReadNetworkActivation", "Failed_4", ex.Message, "", False)
            m_NetActivated = False
            netAct.Close()
            netAct.Dispose()
            Return
        End Try

        Dim myOutMemoryStream As MemoryStream
        myOutMemoryStream = New MemoryStream

        Dim rc As Object
        ' ReadTraceEnv decrypts ms into myOutMemoryStream using the "TDES_ECB" mode name; its
        ' result is compared with False below.
        rc = oTrace.Crypto.ReadTraceEnv(ms, "TDES_ECB", myOutMemoryStream)

        If rc = False Then
            oTrace.Trace(Name, Build, "cScript", "ReadNetworkActivation", "Failed_5", oTrace.Crypto.ErrorMessage, "", False)
            m_NetActivated = False
        Else
            Dim xdoc As XPathDocument
            xdoc = Nothing

            Try
                Dim xmlSettings As New XmlReaderSettings()
                ' DTDs are ignored and no resolver is set, so parsing never loads external
                ' content.
                xmlSettings.DtdProcessing = DtdProcessing.Ignore
                xmlSettings.XmlResolver = Nothing
                xdoc = New XPathDocument(XmlReader.Create(myOutMemoryStream, xmlSettings))
            Catch ex As Exception
                oTrace.Trace(Name, Build, "cScript", "ReadNetworkActivation", "Failed_6", ex.Message, "", False)
                m_NetActivated = False
                netAct.Close()
                netAct.Dispose()
                Return
            End Try
            Try
                m_ActNavigator = xdoc.CreateNavigator
            Catch ex As Exception
                oTrace.Trace(Name, Build, "cScript", "ReadNetworkActivation", "Failed_7", ex.Message, "", False)
                m_NetActivated = False
                netAct.Close()
                netAct.Dispose()
                Return
            End Try

            ' Both values are read through the navigator stored just above.
            m_NetActKey = ReadActVal("QUOACTKEY")
            m_NetActStatusMsg = ReadActVal("QUOSTATMSG")

            m_NetActivated = True

            ' The alive thread is started only after activation has fully succeeded.
            m_AliveThread = New Thread(AddressOf NetworkActivationAlive)
            m_AliveThread.IsBackground = True
            m_AliveThread.Start()

        End If
        netAct.Close()
        netAct.Dispose()
    End Sub


    ''' <summary>
    ''' Counts seconds and sends an alive message whenever the counter reaches 120. Because the
    ''' counter starts at 0, the first send comes after about 120 one-second sleeps, roughly two
    ''' minutes. The loop ends as soon as oTrace.IsActivated is True, which is checked both before
    ''' and after each sleep.
    ''' </summary>
    Public Sub NetworkActivationAlive()
        m_AliveCounter = 0
        m_AliveFailCount = 0
        While (True)
            If (m_AliveCounter >= 120) Then 'send alive every two minutes
                m_AliveCounter = 0
                SendAliveToNetworkActivation()
            End If
            m_AliveCounter = m_AliveCounter + 1

            If (oTrace.IsActivated = True) Then
                Exit While
            End If

            System.Threading.Thread.Sleep(1000)

            If (oTrace.IsActivated = True) Then
                Exit While
            End If
        End While
    End Sub

    ''' <summary>
    ''' Uses the same request and retry pattern as ReadNetworkActivation, but gives up only after
    ''' 201 empty replies, roughly 20 seconds.
    ''' </summary>
    Private Sub SendAliveToNetworkActivation()
        Dim ActStatus As String
        ActStatus = ""

        Dim ActReq As String
        ActReq = CreateNetActReqFile("This is created by MtpBrasatorCls")
        Dim ActReqQuoted As String
        ActReqQuoted = ActReq.Replace(Chr(34), "'")

        Dim Ctr As Integer
        Ctr = 0
        Do
            ActStatus = SendMC(ActReqQuoted)
            If ActStatus <> "" Then
                oTrace.TraceRequest(ActReqQuoted)
                Exit Do
            Else
                Ctr = Ctr + 1
                If Ctr > 200 Then 'send for 20 seconds
                    oTrace.Trace(Name, Build, "cScript", "SendAliveToNetworkActivation", "Failed_1", "No Internet Connection", "", False)
                    Exit Do
                Else
                    System.Threading.Thread.Sleep(100)
                End If
            End If
        Loop
        ' A success sets SendAlive to "Alive" but does not clear the fail count.
        If ActStatus = "Success" Then
            oTrace.SendAlive = "Alive"
        Else
            ' Failures one to four leave SendAlive as it was. The fifth failure and every later
            ' one set the warning text, which is then also passed to the trace.
            m_AliveFailCount = m_AliveFailCount + 1
            If m_AliveFailCount > 4 Then
                oTrace.SendAlive = "Can you communicate with MtpBrasatorServer.Dll"
            End If
            oTrace.Trace(Name, Build, "cScript", "SendAliveToNetworkActivation", "Failed_2", ActStatus, oTrace.SendAlive, False)
        End If
    End Sub

    ''' <summary>
    ''' Sends a "Close the connection" request with a shorter retry window: 41 empty replies,
    ''' roughly four seconds. It resets the cursor at the end.
    ''' </summary>
    Public Sub CloseNetworkActivation()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim netAct As frmNetActStatus
        netAct = New frmNetActStatus()
        netAct.Show()
        netAct.Refresh()

        Dim ActStatus As String
        ActStatus = ""

        Dim ActReq As String
        ActReq = CreateNetActReqFile("Close the connection")
        Dim ActReqQuoted As String
        ActReqQuoted = ActReq.Replace(Chr(34), "'")

        Dim Ctr As Integer
        Ctr = 0
        Do
            ActStatus = SendMC(ActReqQuoted)
            If ActStatus <> "" Then
                oTrace.TraceRequest(ActReqQuoted)
                Exit Do
            Else
                Ctr = Ctr + 1
                If Ctr > 40 Then 'send for four seconds
                    oTrace.Trace(Name, Build, "cScript", "CloseNetworkActivation", "Failed_1", "No Internet Connection", "", False)
                    ' A failed close clears m_NetActivated, while a successful close leaves it
                    ' unchanged.
                    m_NetActivated = False
                    Exit Do
                Else
                    System.Threading.Thread.Sleep(100)
                End If
            End If
        Loop

        If ActStatus <> "Success" Then
            oTrace.Trace(Name, Build, "cScript", "CloseNetworkActivation", "Failed_2", ActStatus, "", False)
            m_NetActivated = False
        End If
        netAct.Close()
        netAct.Dispose()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

#End Region


End Class
