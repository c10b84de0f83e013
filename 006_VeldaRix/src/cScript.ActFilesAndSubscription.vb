' Handles license activation and subscription state for a script. IsDeviceActivated searches one
' device list, while ReadSubscription appends to another. CreateActReq builds a small XML
' activation request, compresses it and saves it through host helpers. ImportActFile validates a
' file, backs up the current one and then copies the new one in. ReadSubscription decodes the
' subscription file in two keyed stages into an XPath navigator and fills the subscription fields
' from this computer's entry. RefreshSubscription relies on those fields, fetches a renewal once
' they have expired, then clears them and reads the file again.
Imports QuoScript.QuoConstants
Imports System.IO
Imports System.Security.Cryptography
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Schema
Imports System.Xml.XPath.XPathNavigator
Imports System.Windows.Forms
Imports System.IO.Compression

Partial Public Class cScript

#Region "private stuff..."
    ''' <summary>
    ''' Nothing until ReadSubscription parses a subscription file; RefreshSubscription sets it back
    ''' to Nothing before re-reading.
    ''' </summary>
    Private ReadOnly Property Subs As XPathNavigator
        Get
            Return m_SubNavigator
        End Get
    End Property
    ''' <summary>
    ''' The list IsDeviceActivated searches.
    ''' </summary>
    Private ReadOnly Property Devices As List(Of ActivatedDevice)
        Get
            Return _activatedDevices
        End Get
    End Property
    ''' <summary>
    ''' A different list from Devices despite the field-like name; ReadSubscription appends parsed
    ''' entries here.
    ''' </summary>
    Private ReadOnly Property m_devices As List(Of ActivatedDevice)
        Get
            Return ActivatedDevice_List_Latest
        End Get
    End Property

    ''' <summary>
    ''' True only after ReadSubscription finds an entry whose value equals this computer's id; the
    ''' next three fields come from that same read.
    ''' </summary>
    Private m_bSubscribed As Boolean
    Private m_strSubId As String
    Private m_strSubKey As String
    Private m_dtSubExpiration As Date
    Private m_SubNavigator As System.Xml.XPath.XPathNavigator
#End Region

#Region "Interface Methods"
    ''' <summary>
    ''' Checks wether a device has been activated for a license
    ''' </summary>
    ''' <param name="ComputerId">The computer ID to be checked</param>
    ''' <returns>Returns true if activated, false otherwise </returns>
    ''' <remarks></remarks>
    Public Function IsDeviceActivated(ByVal ComputerId As String) As Boolean
        Dim m_device As ActivatedDevice

        ' Exact, case-sensitive comparison and the first match returns, so duplicate ids are
        ' harmless; an empty list goes straight to the warning.
        For Each m_device In Devices
            If ComputerId = m_device.DeviceID Then
                Return True
            End If
        Next m_device

        ' Reached only when nothing matched, so every negative answer logs a warning.
        Globals.Host.Log(Name, Build(), "cScript", "MSG_DEVICEACTOPERATIONFAILED", LogType.Warning, Logs.LogStrings.DeviceActivatedCallFailedText, "", False)

        Return False
    End Function

    ''' <summary>
    ''' Creates an activation request file for offline activation
    ''' </summary>
    ''' <param name="Path">The Path to where the activation request should be saved</param>
    ''' <returns>True if created properly, false otherwise</returns>
    ''' <remarks></remarks>
    Public Function CreateActReq(ByVal Path As String) As Boolean
        Dim ComputerID As String = GetComputerId()

        Dim ms As MemoryStream = New MemoryStream
        Dim xWriter As XmlTextWriter

        Try
            ' UTF-16 output; the finished document is Activation containing a single ComputerId
            ' element.
            xWriter = New XmlTextWriter(ms, System.Text.Encoding.Unicode)
            ' Begin writing.
            xWriter.WriteStartDocument()
            xWriter.WriteStartElement("Activation")

            ' Write the Computer ID
            xWriter.WriteStartElement("ComputerId")
            xWriter.WriteString(ComputerId)
            xWriter.WriteEndElement()
            'Write tags eof
            xWriter.WriteEndElement()
            xWriter.WriteEndDocument()

            ' Flushes the writer.
            xWriter.Flush()
        Catch ex As Exception
            ' A writer failure returns before anything reaches disk.
            Globals.Host.Log(Name, Build(), "cScript", "MSG_ABORTINGCREATEACTREQ", LogType.Warning, ex.Message, "", False)
            Return False
        End Try

        Dim msout As MemoryStream = New MemoryStream

        ' Two stages, each logging its own helper's LastError: compress into msout with
        ' ACTREQ_KEY, then save to Path with ACTFILE_KEY.
        If Globals.Host.Compression.compress(ms, "ACTREQ_KEY", msout) = False Then
            Globals.Host.Log(Name, Build(), "cScript", "MSG_ABORTINGCREATEACTREQ", LogType.APIerror, Globals.Host.Compression.LastError.Message, "", False)
            Return False
        Else
            If Globals.Host.Files.SaveToFile(msout, Path, "ACTFILE_KEY") = False Then
                Globals.Host.Log(Name, Build(), "cScript", "MSG_ABORTINGCREATEACTREQ", LogType.Exception, Globals.Host.Files.LastError.Message, "", False)
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Imports a license activation file
    ''' </summary>
    ''' <param name="Source">The source file path</param>
    ''' <returns>True if activation file imported properly, false otherwise</returns>
    ''' <remarks></remarks>
    Public Function ImportActFile(ByVal Source As String) As Boolean
        ' Validation runs before the target is touched, so a rejected file leaves the installed
        ' one as it was.
        If CheckActivation(Source) = False Then
            Globals.Host.Log(Name, Build(), "cScript", "MSG_IMPORTINGACT", LogType.Warning, "", Logs.LogStrings.IncompatibleFileText, False)
            Return False
        End If

        ' An existing file at this path is replaced by the import.
        Dim dFile As String = QuoApplication.AppDataFolder + "\BRARIRIO\QuoExchange\" + CleanName() + Extension

        If File.Exists(dFile) Then
            Try
                ' Overwrites any older backup, so only the latest previous file is kept; if the
                ' backup fails the import stops before the original is replaced.
                File.Copy(dFile, dFile + ".backup", True)
            Catch ex As Exception
                Globals.Host.Log(Name, Build(), "cScript", "MSG_IMPORTINGACT", LogType.APIerror, ex.Message, "", False)
                Return False
            End Try
        End If

        Try
            File.Copy(Source, dFile, True)
        Catch ex As Exception
            Globals.Host.Log(Name, Build(), "cScript", "MSG_IMPORTINGACT", LogType.Exception, ex.Message, "", False)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Updates the subscription information
    ''' </summary>
    ''' <returns>0 if subscription has not expired or is not set, 1 if updated properly, -1 if error</returns>
    ''' <remarks></remarks>
    Public Function RefreshSubscription() As Integer
        ' Missing state also returns 0, so callers cannot tell "not subscribed" apart from "not
        ' expired".
        If Not m_bSubscribed Then Return 0
        If m_strSubId = "" Then Return 0
        If m_strSubKey = "" Then Return 0
        If m_dtSubExpiration.Year = 2127 Then Return 0 'Lifetime subscription
        ' Strict comparison: an expiration equal to the current time counts as expired and falls
        ' through to renewal.
        If m_dtSubExpiration > Date.Now Then
            Return 0 'Subscription has not expired, so don't update it!
        End If
        'Renewing subscription
        If Not GetSubscription(m_strSubId, m_strSubKey, "", "SUBSCRIPTION_SOURCE", True) Then Return -1

        'Just reload it
        m_bSubscribed = False
        ' Cleared first because ReadSubscription sets these only on a matching entry; without
        ' this, old values would survive a file that no longer lists this computer.
        m_strSubId = ""
        m_strSubKey = ""
        m_SubNavigator = Nothing
        ReadSubscription()
        ' Returns 1 once the re-read runs, even if no entry matched.
        Return 1
    End Function

#End Region
    ''' <summary>
    ''' Reads the subscription information
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ReadSubscription()
        ' Reset up front so every early exit leaves the script unsubscribed.
        m_bSubscribed = False

        Dim Source As String = AppP.DataFolder + "\" + CleanName() + ".subscription.xml"

        'Quick exit!
        If Not File.Exists(Source) Then
            m_bSubscribed = False
            Exit Sub
        End If

        Dim ms As New MemoryStream
        ' Decoding failures in either stage exit without a log entry, unlike the parse failures
        ' below.
        If Globals.Host.Files.decomp(Source, "SUBFILE_KEY", ms) = False Then m_bSubscribed = False : Exit Sub

        Dim mso As New MemoryStream
        If Globals.Host.Compression.decompress(ms, "SUBDATA_KEY", mso) = False Then m_bSubscribed = False : Exit Sub

        Dim mDoc As XPathDocument = Nothing
        Try
            mDoc = New XPathDocument(mso)
        Catch ex As Exception
            Globals.Host.Log(Name, Build(), "cScript", "MSG_SUBSDATA", LogType.Warning, ex.Message, "", False)
            m_bSubscribed = False
            Exit Sub
        End Try

        Try
            m_SubNavigator = mDoc.CreateNavigator()
        Catch ex As Exception
            Globals.Host.Log(Name, Build(), "cScript", "MSG_SUBSDATA", LogType.APIerror, ex.Message, "", False)
            m_bSubscribed = False
            Exit Sub
        End Try

        Dim strComputerId As String = GetComputerId()
        Dim bF As Boolean = False

        ' A Type node missing Value, Extra or Platform throws on .Value, is caught and skipped.
        ' Every entry up to and including the match is added to m_devices; later entries are never
        ' visited because of Exit For.
        For Each TypeNavigator As XPathNavigator In Subs.Select("SubscriptionInfo/Types/Type")
            Try
                Dim Dev1 As ActivatedDevice = New ActivatedDevice
                'Will put that information on RAM control device
                Dev1.DeviceID = TypeNavigator.SelectSingleNode("./Value").Value
                Dev1.DeviceName = TypeNavigator.SelectSingleNode("./Extra").Value
                Dev1.Type = TypeNavigator.SelectSingleNode("./Platform").Value
                ' Stamped with the read time, not a time from the file.
                Dev1.Timestamp = DateTime.Now
                m_devices.Add(Dev1)

                If Dev1.DeviceID = strComputerId Then
                    m_strSubId = ReadSubVal("ID")
                    m_strSubKey = ReadSubVal("Key")
                    ' The expiration is converted by PrepareFirstExpirationDate before
                    ' RefreshSubscription compares it with the current time.
                    m_dtSubExpiration = PrepareFirstExpirationDate(ReadSubVal("Expirationdate"))
                    m_bSubscribed = True
                    bF = True
                    Exit For
                End If
            Catch ex As Exception
                'nothing to do here
            End Try
        Next TypeNavigator

        If bF = False Then
            m_bSubscribed = False
        End If
    End Sub

    ''' <summary>
    ''' A missing path returns False without reading; otherwise the whole file is loaded into memory
    ''' and checked as bytes.
    ''' </summary>
    Private Function CheckActivationFile(ByVal Path As String) As Boolean
        If Not File.Exists(Path) Then
            Return False
        End If

        Dim ActFile As Byte() = File.ReadAllBytes(Path)

        Return CheckActivationData(ActFile)

    End Function

    Private Function CheckActivationData(ByVal ActFile As Byte()) As Boolean
        ' Converts the result of the byte-array overload of CheckActivation to Boolean.
        Return CBool(CheckActivation(ActFile))
    End Function

End Class
