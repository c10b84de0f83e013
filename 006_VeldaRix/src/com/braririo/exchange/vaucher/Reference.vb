' Client proxy that calls a remote voucher-redemption SOAP operation. The constructor takes the
' endpoint from application settings. The shadowed Url and UseDefaultCredentials properties track
' whether credentials were chosen by the caller, so default credentials turned on automatically
' for a localhost endpoint are dropped when the URL moves elsewhere. The synchronous call unpacks
' the response array into a status return value and two ByRef outputs. The async call completes
' through a callback created on first use, which raises an event whose args expose the same three
' values by index.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace com.braririo.exchange.vaucher
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServiceSoap", [Namespace]:="http://tempuri.org/")>  _
    Partial Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Created on the first async call and reused for every later one.
        ''' </summary>
        Private UseVaucherCodeOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while default credentials were switched on by the constructor for a local
        ''' endpoint; setting UseDefaultCredentials through this class makes it true for good.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            Me.Url = My.MySettings.Default.QuoScript_com_braririo_exchange_vaucher_Service
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Credentials are cleared only on a move from a local to a non-local URL when the
                ' caller never set them, so an explicit choice survives URL changes.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        Public Event UseVaucherCodeCompleted As UseVaucherCodeCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UseVaucherCode", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UseVaucherCode(ByVal vaucherCode As String, ByVal codeType As String, ByVal codeSpendCount As Integer, ByRef errDesc As String, ByRef numberOfLeftActivations As Integer) As <System.Xml.Serialization.XmlElementAttribute("status")> Integer
            ' Only the three inputs are sent. The response array holds the status at index 0, then
            ' errDesc, then numberOfLeftActivations, which is why the ByRef values are assigned
            ' from indexes 1 and 2.
            Dim results() As Object = Me.Invoke("UseVaucherCode", New Object() {vaucherCode, codeType, codeSpendCount})
            errDesc = CType(results(1),String)
            numberOfLeftActivations = CType(results(2),Integer)
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub UseVaucherCodeAsync(ByVal vaucherCode As String, ByVal codeType As String, ByVal codeSpendCount As Integer)
            Me.UseVaucherCodeAsync(vaucherCode, codeType, codeSpendCount, Nothing)
        End Sub
        
        Public Overloads Sub UseVaucherCodeAsync(ByVal vaucherCode As String, ByVal codeType As String, ByVal codeSpendCount As Integer, ByVal userState As Object)
            ' Lazy setup, so the delegate exists before InvokeAsync needs it.
            If (Me.UseVaucherCodeOperationCompleted Is Nothing) Then
                Me.UseVaucherCodeOperationCompleted = AddressOf Me.OnUseVaucherCodeOperationCompleted
            End If
            Me.InvokeAsync("UseVaucherCode", New Object() {vaucherCode, codeType, codeSpendCount}, Me.UseVaucherCodeOperationCompleted, userState)
        End Sub
        
        Private Sub OnUseVaucherCodeOperationCompleted(ByVal arg As Object)
            ' With no subscribers, the completion is not reported anywhere.
            If (Not (Me.UseVaucherCodeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UseVaucherCodeCompleted(Me, New UseVaucherCodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A null or empty URL counts as not local, so the Uri constructor below is never
            ' reached with it.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A malformed URL makes the Uri constructor throw, and the exception leaves the
            ' constructor or Url setter that called this.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class UseVaucherCodeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same ordering as the synchronous response: status, errDesc, then
        ''' numberOfLeftActivations.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Integer
            Get
                ' Throws if the call failed or was cancelled, so a result is read only after a
                ' successful completion.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Integer)
            End Get
        End Property
        
        Public ReadOnly Property errDesc() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Index 1 matches the errDesc output of the synchronous call.
                Return CType(Me.results(1),String)
            End Get
        End Property
        
        Public ReadOnly Property numberOfLeftActivations() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' Index 2 matches the numberOfLeftActivations output of the synchronous call.
                Return CType(Me.results(2),Integer)
            End Get
        End Property
    End Class
End Namespace
