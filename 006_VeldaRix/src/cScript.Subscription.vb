' Loads subscription data from a web service or from an imported file, stores it as a per-script
' XML file in the data folder, and reads values from the in-memory XPath navigator. ReadSubVal
' queries m_SubNavigator, which must already be set elsewhere. ImportSubFile and GetSubscription
' both write the same "<CleanName>.subscription.xml" path, so any change to that name must be made
' in both. GetSubscription runs a retry loop, then a chain of checks, and may hand the final
' result to GetSubscriptionQuoMobileXT.
Imports VeldaRix.com.braririo.exchange
Imports System.Xml
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Security.AccessControl
Imports System.ComponentModel

Partial Public Class cScript
    Private ReadOnly Property WS As QuoExchangeService
        Get
            Return gh6BJOMrBl
        End Get
    End Property
    ''' <summary>
    ''' Returns mExchangeTimeout, which GetSubscription uses as its number of call attempts.
    ''' </summary>
    Private ReadOnly Property MaxRetry As Integer
        Get
            Return mExchangeTimeout
        End Get
    End Property
    ''' <summary>
    ''' True once m_SubNavigator has been assigned; nothing in this file assigns it.
    ''' </summary>
    Private ReadOnly Property SubscriptionLoaded As Boolean
        Get
            Return m_SubNavigator IsNot Nothing
        End Get
    End Property
    Private ReadOnly Property SubscriptionNav As XPath.XPathNavigator
        Get
            Return m_SubNavigator
        End Get
    End Property

    ''' <summary>
    ''' Lire une valeur d'une clef en mémoire
    ''' </summary>
    ''' <param name="Key"></param>
    ''' <returns></returns>
    Public Function ReadSubVal(ByVal Key As String) As String

        Dim IsForScripting As Boolean = False

        ' Scripting keys skip the loaded check, so with no navigator the Select below throws and
        ' the caller gets "error" instead of "XT_ERROR_SUB_NOT_FOUND".
        Select Case Key
            Case "SubVar.ID", "SubVar.OfferID", "SubVar.Plan", "SubVar.IntId", "ID"
                IsForScripting = True
            Case Else
                IsForScripting = False
        End Select

        If IsForScripting = False Then
            If SubscriptionLoaded = False Then
                Return "XT_ERROR_SUB_NOT_FOUND"
            End If

            If SubscriptionNav Is Nothing Then
                Return "nothing"
            End If
        End If

        Dim st As XPath.XPathNodeIterator = Nothing

        Try
            st = SubscriptionNav.Select(Key)
        Catch ex As Exception
            Return "error"
        End Try

        Try

            ' Count walks a clone of the iterator, so the MoveNext below still lands on the first
            ' match; only that first node is read.
            If st.Count < 1 Then
                'Le noeud demandé n'existe pas
                Return "NOT_FOUND"
            Else
                'Charger les données (Le noeud sélectionné
                st.MoveNext()
                ' Scripting keys return the node's raw text value, while other keys return its v
                ' and d attributes.
                If IsForScripting Then
                    Return st.Current.Value
                Else
                    ' A node with v="12" and d="Users" yields "VALUE=12;DESCRIPTION=Users"; a
                    ' missing attribute gives an empty part.
                    Return "VALUE=" & st.Current.GetAttribute("v", "") & ";DESCRIPTION=" & st.Current.GetAttribute("d", "")
                End If
            End If


        Catch ex As Exception
            Return "error"
        End Try


    End Function

    Public Function ImportSubFile(ByVal Source As String) As Boolean

        If Not IsValidSubFile(Source) Then
            AppP.WriteLog(Me.Name, Me.Build, "cScript", "ImportSubFile", "IsValidSubFile", "", "Invalid file", False)
            Return False
        End If

        ' The same path is built in GetSubscription.
        Dim DestFilename As String = AppP.DataFolder + "\" + Me.CleanName() + ".subscription.xml"

        ' The backup overwrites any earlier .bak, and a failed backup aborts before the current
        ' file is touched.
        If IO.File.Exists(DestFilename) Then
            Try
                IO.File.Copy(DestFilename, DestFilename + ".bak", True)
            Catch ex As Exception
                AppP.WriteLog(Me.Name, Me.Build, "cScript", "ImportSubFile", "Backup", ex.Message, "", False)
                Return False
            End Try
        End If

        Try
            ' Overwrites the destination; on failure, the .bak made above holds the previous file.
            IO.File.Copy(Source, DestFilename, True)
        Catch ex As Exception
            AppP.WriteLog(Me.Name, Me.Build, "cScript", "ImportSubFile", "Copy", ex.Message, "", False)
            Return False
        End Try

        Return True

    End Function


    ''' <summary>
    ''' Returns True only if the licence bytes were fetched, authenticated, validated and saved, or,
    ''' when AppP.QuoMobileXT is non-empty, if GetSubscriptionQuoMobileXT succeeds.
    ''' </summary>
    Private Function GetSubscription(ByVal Email As String, ByVal Password As String, ByVal Key As String, ByVal Data As String, Optional ByVal bSilentMode As Boolean = False) As Boolean
        Dim Result As Boolean = False
        Dim IsSuscriber As Boolean = False
        Dim ErrorCode As Integer = 0
        Dim AuthFail As Integer = 0
        Dim ServerResult As String = ""

        Dim ErrorUpdateMessageCode As Integer = 1142

        ' Only the "Licences" data kind is handled; anything else fails at once, with no message.
        If Data <> "Licences" Then
            Return False
        End If

        If CreateWebService(bSilentMode) = False Then
            Return False
        End If

        Dim CID As String = GetComputerId()
        Dim OLic() As Byte = Nothing

        ' The first call that raises no exception ends the loop; if MaxRetry is 0 or less, no call
        ' is made, AuthFail stays 0 and the checks below fail.
        Dim MaxCycle As Integer = MaxRetry
        For I As Integer = 1 To MaxCycle

            Try
                AuthFail = 0
                ServerResult = ""
                ' AuthFail and ServerResult are output arguments, reset before each attempt so
                ' values from a failed attempt do not leak into the checks.
                OLic = Me.WS.GetSubscriptionData(Email, Password, Key, CID, Distributor(), "", CStr(AppP.Update.ClientFlags), "", AuthFail, ServerResult)
                IsSuscriber = True

                'S'il n'y a pas d'erreur / pas d'exception je dois aussi sortir de la boucle donc IsSubscriber est toujours à True.
                Exit For
            Catch ex As Exception
                AppP.WriteLog(Me.Name, Me.Build, "cScript", "GetSubscription", "WS.GetSubscriptionData", ex.Message, I.ToString, False)
                IsSuscriber = False
            End Try
        Next

        ' A value of exactly 1 means authentication passed; anything else is logged with the
        ' server's text.
        If AuthFail <> 1 Then
            AppP.WriteLog(Me.Name, Me.Build, "cScript", "Authentication", "AuthFail", ServerResult, "", False)
            IsSuscriber = False
        End If

        If OLic Is Nothing Then
            AppP.WriteLog(Me.Name, Me.Build, "cScript", "GetSubscription", "OLic=Nothing", "No subscription data", "", False)
            IsSuscriber = False
        End If

        ' A subscription file is written only when the call succeeded, AuthFail is 1 and the bytes
        ' pass IsValidSubscription.
        If IsSuscriber = True And AuthFail = 1 Then
            If IsValidSubscription(OLic) = True Then

                Dim DestFilename As String
                DestFilename = AppP.DataFolder + "\" + Me.CleanName() + ".subscription.xml"

                'Supprimer le fichier d'abonnement si il existe
                Try
                    ' Delete errors are ignored because FileMode.Create below truncates an
                    ' existing file anyway.
                    If IO.File.Exists(DestFilename) Then IO.File.Delete(DestFilename)
                Catch ex As Exception
                End Try

                Try
                    Dim fs As New IO.FileStream(DestFilename, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.Read)
                    Dim bw As New IO.BinaryWriter(fs)
                    bw.Write(OLic)
                    bw.Flush()
                    bw.Close()
                    fs.Close()
                    fs.Dispose()
                    IsSuscriber = True
                    Result = True
                Catch ex As Exception
                    AppP.WriteLog(Me.Name, Me.Build, "cScript", "GetSubscription", "SaveSubscription", ex.Message, "", False)
                    IsSuscriber = False
                    Result = False
                End Try
            Else
                AppP.WriteLog(Me.Name, Me.Build, "cScript", "GetSubscription", "IsValidSubscription", "Invalid subscription data", "", False)
                IsSuscriber = False
                Result = False
            End If
        End If

        ' IsSuscriber is True here only after a successful save, so a failed save or invalid data
        ' leads to the error dialog.
        If IsSuscriber Then

            'Récupérer et exécuter la version du SubscriptionLicences compilé ***

            Dim Bufx As String = CStr(AppP.QuoMobileXT)

            ' When Bufx is non-empty, its result replaces the True set by the save.
            If Bufx <> "" Then
                Result = GetSubscriptionQuoMobileXT(Email, Password, Key, Data, Bufx, bSilentMode)
            End If

        Else

            ' Silent mode suppresses the dialog, but the failure is still returned.
            If bSilentMode = False Then
                MessageBox.Show(AppP.SubV_Err(ErrorUpdateMessageCode), Me.Name + AppP.V_Msg(1744), MessageBoxButtons.OK, MessageBoxIcon.Hand)
            End If

        End If

        Return Result

    End Function

    ''' <summary>
    ''' Transformer un texte comme DD/MM/YYY en DateTime
    ''' </summary>
    ''' <param name="Value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function PrepareFirstExpirationDate(ByVal Value As String) As Date

        ' An empty value or "NULL" is treated as no expiry and mapped to a fixed far-future date.
        If Value = "" Or Value = "NULL" Then
            Return New Date(2127, 1, 1)
        End If

        Try

            ' Expects day/month/year order; text with fewer than three parts fails on Parts(2) and
            ' takes the fallback.
            Dim Parts() As String = Split(Value, "/",, CompareMethod.Text)
            ' Val reads leading digits, so "07x" gives 7; an impossible day such as 31 in a 30-day
            ' month throws and returns the fallback.
            Return New Date(CInt(Val(Parts(2))), CInt(Val(Parts(1))), CInt(Val(Parts(0))))

        Catch ex As Exception
            AppP.WriteLog(Me.Name, Me.Build, "cScript", "PrepareFirstExpirationDate", "prepares the expiration date", ex.Message, Value, False)
            Return New Date(2127, 1, 1)
        End Try

    End Function


End Class
