Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace com.braririo.exchange
    
    ''' <summary>
    ''' The binding name and namespace must match the service description, and every request is sent
    ''' to Url.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="QuoExchangeServiceSoap", [Namespace]:="https://exchange.braririo.com/")>  _
    Public Class QuoExchangeService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each operation has one cached completion callback, which stays Nothing until that
        ''' operation is first called asynchronously.
        ''' </summary>
        Private AddToCartOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Only the five-argument CheckForUpdatesAsync overload writes this field, and only that
        ''' overload reads it. Each callback field below follows the same pattern, tied to exactly
        ''' one operation's completion method.
        ''' </summary>
        Private CheckForUpdatesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private EShopURLOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetMapTilesDataOperationCompleted As System.Threading.SendOrPostCallback
        
        Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback
        
        Private LoginXTOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ActivateOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetSubscriptionDataOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetSubscriptionDataXTOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DeactivateOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CheckDiskIDOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SynchroniseDiskIDsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SynchroniseDiskIDsExOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CheckSyncFilesFlagOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SetSyncFilesFlagOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PushSyncFileOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This field is kept apart from PushSyncFile's even though both operations take identical
        ''' arguments, because each completion method raises a different event.
        ''' </summary>
        Private MobilePushSyncFileOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PullSyncFileOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetDevicesForUserOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ForgotPasswordOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PushGpxOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetGpxListOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DeleteGpxOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This is True once the credential setting counts as chosen, either by the caller or by
        ''' the constructor. While it is False, the Url setter may turn default credentials back
        ''' off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' The endpoint has to be stored before the credential handling runs, because
        ''' IsLocalFileSystemWebService is applied to Me.Url and so tests the address just loaded
        ''' from settings. A non-empty settings value that is not an absolute URI makes that test
        ''' throw UriFormatException, and construction then fails.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' On this first assignment MyBase.Url is still Nothing, so the setter's credential
            ' reset cannot fire here. The endpoint comes from application settings.
            Me.Url = Global.VeldaRix.My.MySettings.Default.QuoScript_com_braririo_exchange_QuoExchangeService
            ' A localhost address on port 1024 or above gets the current Windows credentials
            ' automatically. The flag stays False so that a later switch to a non-local Url can
            ' take them away again.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' Assigning through Me goes through the shadowing UseDefaultCredentials setter,
                ' which also sets the flag True. The next statement exists to undo that. Without
                ' it the credentials would be pinned, and the Url setter could never switch them
                ' off.
                Me.UseDefaultCredentials = true
                ' Example: a settings address with host localhost and port 2048 ends here with
                ' credentials on and the flag False. A later assignment of an address on another
                ' host runs the reset in the Url setter and turns them off.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For any other starting address the flag is set True even though
                ' UseDefaultCredentials is left untouched. A client built this way therefore never
                ' has its credentials changed by a later Url assignment.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' This property shadows the base property rather than overriding it. The credential
        ''' handling applies only when Url is set through a reference typed as QuoExchangeService;
        ''' setting it through a SoapHttpClientProtocol reference bypasses the check.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                ' Reads go straight to the base class. The shadow adds behaviour only on
                ' assignment, so code reading through either reference type sees the same address.
                Return MyBase.Url
            End Get
            Set
                ' The check reads MyBase.Url before the assignment below, so it compares the old
                ' address with the new one. Moving the assignment first would test the new address
                ' twice. Default credentials are switched off only when three things hold: the old
                ' address was a local development server, the credential setting was never chosen,
                ' and the new address is not local.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' This writes MyBase rather than Me so that the flag stays False, since going
                    ' through the shadowing property would pin the setting. Example: the old
                    ' address is localhost port 8080, the flag is False and the new address is on
                    ' another host, so all three tests hold and credentials go off. A new address
                    ' of localhost port 9000 fails the third test and leaves them on.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The new address is stored in every case. It is parsed beforehand only when the
                ' first two tests hold. Otherwise AndAlso skips the third test, and this class
                ' stores the text with no URI check of its own.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' This also shadows rather than overrides, so the flag is set only when the property is
        ''' assigned through a QuoExchangeService reference.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' The base is written first, so an exception from the base setter would leave the
                ' flag unchanged. Setting it to False also pins the flag, which means explicitly
                ' switching credentials off protects that choice from later Url assignments too.
                MyBase.UseDefaultCredentials = value
                ' Any assignment pins the setting, even one that repeats the current value, so
                ' later Url changes leave it alone.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' These events are raised only from the matching On...OperationCompleted methods after an
        ''' asynchronous call. Synchronous calls raise none of them.
        ''' </summary>
        Public Event AddToCartCompleted As AddToCartCompletedEventHandler
        
        ''' <summary>
        ''' A handler attached after an asynchronous call has started still receives that call's
        ''' result. Each completion method reads the event's backing field only when completion is
        ''' posted, not when the call begins.
        ''' </summary>
        Public Event CheckForUpdatesCompleted As CheckForUpdatesCompletedEventHandler
        
        Public Event EShopURLCompleted As EShopURLCompletedEventHandler
        
        Public Event GetMapTilesDataCompleted As GetMapTilesDataCompletedEventHandler
        
        Public Event HelloWorldCompleted As HelloWorldCompletedEventHandler
        
        Public Event LoginXTCompleted As LoginXTCompletedEventHandler
        
        Public Event ActivateCompleted As ActivateCompletedEventHandler
        
        Public Event GetSubscriptionDataCompleted As GetSubscriptionDataCompletedEventHandler
        
        Public Event GetSubscriptionDataXTCompleted As GetSubscriptionDataXTCompletedEventHandler
        
        Public Event DeactivateCompleted As DeactivateCompletedEventHandler
        
        Public Event CheckDiskIDCompleted As CheckDiskIDCompletedEventHandler
        
        Public Event SynchroniseDiskIDsCompleted As SynchroniseDiskIDsCompletedEventHandler
        
        Public Event SynchroniseDiskIDsExCompleted As SynchroniseDiskIDsExCompletedEventHandler
        
        Public Event CheckSyncFilesFlagCompleted As CheckSyncFilesFlagCompletedEventHandler
        
        Public Event SetSyncFilesFlagCompleted As SetSyncFilesFlagCompletedEventHandler
        
        Public Event PushSyncFileCompleted As PushSyncFileCompletedEventHandler
        
        Public Event MobilePushSyncFileCompleted As MobilePushSyncFileCompletedEventHandler
        
        Public Event PullSyncFileCompleted As PullSyncFileCompletedEventHandler
        
        Public Event GetDevicesForUserCompleted As GetDevicesForUserCompletedEventHandler
        
        Public Event ForgotPasswordCompleted As ForgotPasswordCompletedEventHandler
        
        Public Event PushGpxCompleted As PushGpxCompletedEventHandler
        
        Public Event GetGpxListCompleted As GetGpxListCompletedEventHandler
        
        Public Event DeleteGpxCompleted As DeleteGpxCompletedEventHandler
        
        ''' <summary>
        ''' With Literal use and Wrapped style, each parameter name becomes an XML element name in
        ''' the request. Renaming a parameter, or changing the action or namespace strings in this
        ''' attribute, stops the server from matching the call. The same holds for every operation
        ''' below.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://exchange.braririo.com/AddToCart", RequestNamespace:="https://exchange.braririo.com/", ResponseNamespace:="https://exchange.braririo.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddToCart(ByVal strProductarray As String, ByVal strLang As String, ByRef intStatus As Integer, ByRef strErrorDescription As String) As String
            ' Invoke returns the return value at index 0, then each ByRef parameter in declaration
            ' order. So results(1) is the status and results(2) the error text, and reordering the
            ' ByRef parameters breaks this mapping. The ByRef values are also sent in the request
            ' with whatever they held on entry.
            Dim results() As Object = Me.Invoke("AddToCart", New Object() {strProductarray, strLang, intStatus, strErrorDescription})
            ' If Invoke throws, for a SOAP fault or a transport failure, neither assignment runs.
            ' The caller's ByRef variables then keep the values they held on entry, so they cannot
            ' be read as the server's answer to a failed call.
            intStatus = CType(results(1),Integer)
            ' If results(2) holds Nothing, CType passes Nothing through, so the caller's variable
            ' can end up Nothing rather than holding text.
            strErrorDescription = CType(results(2),String)
            ' Both ByRef outputs are written before the return value is cast. An
            ' InvalidCastException at this point therefore leaves the caller with the new status
            ' and error text but no return value.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' The asynchronous form takes status and error text ByVal only so it can send them. The
        ''' values the server returns arrive in AddToCartCompletedEventArgs, not in these arguments,
        ''' and the same applies to every async overload below.
        ''' </summary>
        Public Overloads Sub AddToCartAsync(ByVal strProductarray As String, ByVal strLang As String, ByVal intStatus As Integer, ByVal strErrorDescription As String)
            ' With Nothing as userState, handlers cannot tell overlapping AddToCart calls apart,
            ' and CancelAsync has no distinct key for singling out this call.
            Me.AddToCartAsync(strProductarray, strLang, intStatus, strErrorDescription, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState comes back in the event arguments, which is how a handler tells concurrent
        ''' calls apart.
        ''' </summary>
        Public Overloads Sub AddToCartAsync(ByVal strProductarray As String, ByVal strLang As String, ByVal intStatus As Integer, ByVal strErrorDescription As String, ByVal userState As Object)
            ' The callback delegate is created on first use and then reused for every later
            ' asynchronous call of this operation.
            If (Me.AddToCartOperationCompleted Is Nothing) Then
                Me.AddToCartOperationCompleted = AddressOf Me.OnAddToCartOperationCompleted
            End If
            ' InvokeAsync returns at once. Completion is posted through the synchronisation
            ' context that was current when the call started, so a call begun on the Windows Forms
            ' UI thread raises its event on that thread.
            Me.InvokeAsync("AddToCart", New Object() {strProductarray, strLang, intStatus, strErrorDescription}, Me.AddToCartOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The method has the SendOrPostCallback shape, one Object argument and no result. That
        ''' shape is what lets AddressOf store it in the callback field and pass it to InvokeAsync.
        ''' </summary>
        Private Sub OnAddToCartOperationCompleted(ByVal arg As Object)
            ' AddToCartCompletedEvent is the backing field Visual Basic creates for the event. If
            ' no handler is attached, the result is discarded, including any error.
            If (Not (Me.AddToCartCompletedEvent) Is Nothing) Then
                ' The cast expects the InvokeCompletedEventArgs that the base class posts on
                ' completion. Any other object would raise InvalidCastException here, on the
                ' thread the completion was posted to.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results is passed on unchanged, so the typed arguments get the same layout the
                ' synchronous form unpacks: the return value first, then the status, then the
                ' error text.
                RaiseEvent AddToCartCompleted(Me, New AddToCartCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The string passed to Invoke inside must equal this method's name exactly, because the
        ''' base class uses that name to find the method and read its attribute and parameters.
        ''' Renaming the method without the string, or the string without the method, breaks the
        ''' call.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://exchange.braririo.com/CheckForUpdates", RequestNamespace:="https://exchange.braririo.com/", ResponseNamespace:="https://exchange.braririo.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckForUpdates(ByVal intVersion As Integer, ByVal strLang As String, ByRef intStatus As Integer, ByRef strErrorDescription As String) As String
            ' intVersion is sent as an integer element. As with AddToCart, the status is at index
            ' 1, the error text at index 2 and the returned string at index 0.
            Dim results() As Object = Me.Invoke("CheckForUpdates", New Object() {intVersion, strLang, intStatus, strErrorDescription})
            intStatus = CType(results(1),Integer)
            strErrorDescription = CType(results(2),String)
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub CheckForUpdatesAsync(ByVal intVersion As Integer, ByVal strLang As String, ByVal intStatus As Integer, ByVal strErrorDescription As String)
            Me.CheckForUpdatesAsync(intVersion, strLang, intStatus, strErrorDescription, Nothing)
        End Sub
        
        ''' <summary>
        ''' The request values are copied into a fresh Object array on each call, and intVersion is
        ''' boxed by value. Later changes to the caller's variables therefore cannot alter a request
        ''' that has already started.
        ''' </summary>
        Public Overloads Sub CheckForUpdatesAsync(ByVal intVersion As Integer, ByVal strLang As String, ByVal intStatus As Integer, ByVal strErrorDescription As String, ByVal userState As Object)
            If (Me.CheckForUpdatesOperationCompleted Is Nothing) Then
                Me.CheckForUpdatesOperationCompleted = AddressOf Me.OnCheckForUpdatesOperationCompleted
            End If
            ' One cached delegate serves every concurrent CheckForUpdates call. The calls are told
            ' apart only by the userState each one carries.
            Me.InvokeAsync("CheckForUpdates", New Object() {intVersion, strLang, intStatus, strErrorDescription}, Me.CheckForUpdatesOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This runs once for each completed CheckForUpdatesAsync call, including failed and
        ''' cancelled ones. It passes Error and Cancelled on and leaves the handler to decide what
        ''' counts as success.
        ''' </summary>
        Private Sub OnCheckForUpdatesOperationCompleted(ByVal arg As Object)
            If (Not (Me.CheckForUpdatesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CheckForUpdatesCompleted(Me, New CheckForUpdatesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://exchange.braririo.com/EShopURL", RequestNamespace:="https://exchange.braririo.com/", ResponseNamespace:="https://exchange.braririo.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function EShopURL(ByVal strLang As String, ByRef intStatus As Integer, ByRef strErrorDescription As String) As String
            ' The request carries three values, including the status and error text supplied on
            ' entry.
            Dim results() As Object = Me.Invoke("EShopURL", New Object() {strLang, intStatus, strErrorDescription})
            intStatus = CType(results(1),Integer)
            strErrorDescription = CType(results(2),String)
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub EShopURLAsync(ByVal strLang As String, ByVal intStatus As Integer, ByVal strErrorDescription As String)
            Me.EShopURLAsync(strLang, intStatus, strErrorDescription, Nothing)
        End Sub
        
        Public Overloads Sub EShopURLAsync(ByVal strLang As String, ByVal intStatus As Integer, ByVal strErrorDescription As String, ByVal userState As Object)
            If (Me.EShopURLOperationCompleted Is Nothing) Then
                Me.EShopURLOperationCompleted = AddressOf Me.OnEShopURLOperationCompleted
            End If
            Me.InvokeAsync("EShopURL", New Object() {strLang, intStatus, strErrorDescription}, Me.EShopURLOperationCompleted, userState)
        End Sub
        
        Private Sub OnEShopURLOperationCompleted(ByVal arg As Object)
            If (Not (Me.EShopURLCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed arguments take Results, Error, Cancelled and UserState in that order,
                ' which is the constructor order used for every typed completion in this class.
                RaiseEvent EShopURLCompleted(Me, New EShopURLCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The first attribute argument becomes the SOAPAction header. With Wrapped style, the
        ''' request body holds one element named after the method in the request namespace, and its
        ''' children follow the parameter order.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://exchange.braririo.com/GetMapTilesData", RequestNamespace:="https://exchange.braririo.com/", ResponseNamespace:="https://exchange.braririo.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetMapTilesData(ByVal strUniquename As String, ByVal strLang As String, ByRef intStatus As Integer, ByRef strErrorDescription As String) As String
            ' Four values go out: the two inputs, then the two ByRef outputs. The reply is
            ' unpacked below at the same positions AddToCart uses.
            Dim results() As Object = Me.Invoke("GetMapTilesData", New Object() {strUniquename, strLang, intStatus, strErrorDescription})
            intStatus = CType(results(1),Integer)
            strErrorDescription = CType(results(2),String)
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetMapTilesDataAsync(ByVal strUniquename As String, ByVal strLang As String, ByVal intStatus As Integer, ByVal strErrorDescription As String)
            Me.GetMapTilesDataAsync(strUniquename, strLang, intStatus, strErrorDescription, Nothing)
        End Sub
        
        ''' <summary>
        ''' GetMapTilesData has its own delegate and event, so completions of other operations never
        ''' reach GetMapTilesDataCompleted.
        ''' </summary>
        Public Overloads Sub GetMapTilesDataAsync(ByVal strUniquename As String, ByVal strLang As String, ByVal intStatus As Integer, ByVal strErrorDescription As String, ByVal userState As Object)
            If (Me.GetMapTilesDataOperationCompleted Is Nothing) Then
                Me.GetMapTilesDataOperationCompleted = AddressOf Me.OnGetMapTilesDataOperationCompleted
            End If
            Me.InvokeAsync("GetMapTilesData", New Object() {strUniquename, strLang, intStatus, strErrorDescription}, Me.GetMapTilesDataOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetMapTilesDataOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetMapTilesDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetMapTilesDataCompleted(Me, New GetMapTilesDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' HelloWorld is the only operation in this class whose single parameter is ByRef, so
        ''' strVariabla is both the whole request and part of the reply.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://exchange.braririo.com/HelloWorld", RequestNamespace:="https://exchange.braririo.com/", ResponseNamespace:="https://exchange.braririo.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld(ByRef strVariabla As String) As String
            ' The single ByRef string is sent with the request, then overwritten by results(1).
            Dim results() As Object = Me.Invoke("HelloWorld", New Object() {strVariabla})
            ' The reply holds two values, the return at index 0 and the ByRef string at index 1.
            ' There is no status or error text to check.
            strVariabla = CType(results(1),String)
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub HelloWorldAsync(ByVal strVariabla As String)
            Me.HelloWorldAsync(strVariabla, Nothing)
        End Sub
        
        Public Overloads Sub HelloWorldAsync(ByVal strVariabla As String, ByVal userState As Object)
            If (Me.HelloWorldOperationCompleted Is Nothing) Then
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            Me.InvokeAsync("HelloWorld", New Object() {strVariabla}, Me.HelloWorldOperationCompleted, userState)
        End Sub
        
        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Invoke maps the Object array to parameters by position, so the array must list the six
        ''' inputs and the two ByRef values in signature order. Swapping two string arguments would
        ''' still compile but put each value under the wrong element name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://exchange.braririo.com/LoginXT", RequestNamespace:="https://exchange.braririo.com/", ResponseNamespace:="https://exchange.braririo.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LoginXT(ByVal username As String, ByVal password As String, ByVal distributorid As String, ByVal quoMobileXTId As String, ByVal lang As String, ByVal apiVersion As String, ByRef intStatus As Integer, ByRef strErrorDescription As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The return value is a byte array decoded from base64 text. The status and error text
            ' follow at indexes 1 and 2.
            Dim results() As Object = Me.Invoke("LoginXT", New Object() {username, password, distributorid, quoMobileXTId, lang, apiVersion, intStatus, strErrorDescription})
            intStatus = CType(results(1),Integer)
            strErrorDescription = CType(results(2),String)
            ' Only a cast happens here, and the bytes are returned as the serializer decoded them.
            ' If results(0) is Nothing, the caller receives Nothing.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub LoginXTAsync(ByVal username As String, ByVal password As String, ByVal distributorid As String, ByVal quoMobileXTId As String, ByVal lang As String, ByVal apiVersion As String, ByVal intStatus As Integer, ByVal strErrorDescription As String)
            Me.LoginXTAsync(username, password, distributorid, quoMobileXTId, lang, apiVersion, intStatus, strErrorDescription, Nothing)
        End Sub
        
        ''' <summary>
        ''' InvokeAsync gets the same eight-value array as the synchronous call, so the two must be
        ''' kept in step whenever the parameters change.
        ''' </summary>
        Public Overloads Sub LoginXTAsync(ByVal username As String, ByVal password As String, ByVal distributorid As String, ByVal quoMobileXTId As String, ByVal lang As String, ByVal apiVersion As String, ByVal intStatus As Integer, ByVal strErrorDescription As String, ByVal userState As Object)
            If (Me.LoginXTOperationCompleted Is Nothing) Then
                Me.LoginXTOperationCompleted = AddressOf Me.OnLoginXTOperationCompleted
            End If
            Me.InvokeAsync("LoginXT", New Object() {username, password, distributorid, quoMobileXTId, lang, apiVersion, intStatus, strErrorDescription}, Me.LoginXTOperationCompleted, userState)
        End Sub
        
        Private Sub OnLoginXTOperationCompleted(ByVal arg As Object)
            If (Not (Me.LoginXTCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LoginXTCompleted(Me, New LoginXTCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' [error] is bracketed because Error is a Visual Basic keyword. The brackets are escape
        ''' syntax only and are not part of the element name that is sent.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://exchange.braririo.com/Activate", RequestNamespace:="https://exchange.braririo.com/", ResponseNamespace:="https://exchange.braririo.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Activate(ByVal username As String, ByVal password As String, ByVal deviceName As String, ByVal diskId As String, ByVal distributorId As String, ByVal systemData As String, ByVal actKey As String, ByVal language As String, ByRef status As Integer, ByRef [error] As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The status and error elements here are named status and error rather than intStatus
            ' and strErrorDescription. The element names on the wire therefore differ from the
            ' other operations, though the result positions stay the same.
            Dim results() As Object = Me.Invoke("Activate", New Object() {username, password, deviceName, diskId, distributorId, systemData, actKey, language, status, [error]})
            status = CType(results(1),Integer)
            [error] = CType(results(2),String)
            ' The returned bytes come from base64 text in the reply, and this method does not
            ' interpret them.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub ActivateAsync(ByVal username As String, ByVal password As String, ByVal deviceName As String, ByVal diskId As String, ByVal distributorId As String, ByVal systemData As String, ByVal actKey As String, ByVal language As String, ByVal status As Integer, ByVal [error] As String)
            Me.ActivateAsync(username, password, deviceName, diskId, distributorId, systemData, actKey, language, status, [error], Nothing)
        End Sub
        
        ''' <summary>
        ''' The argument order here must match both the array below and the synchronous method, all
        ''' ten values. Otherwise the request elements would carry the wrong values.
        ''' </summary>
        Public Overloads Sub ActivateAsync(ByVal username As String, ByVal password As String, ByVal deviceName As String, ByVal diskId As String, ByVal distributorId As String, ByVal systemData As String, ByVal actKey As String, ByVal language As String, ByVal status As Integer, ByVal [error] As String, ByVal userState As Object)
            If (Me.ActivateOperationCompleted Is Nothing) Then
                Me.ActivateOperationCompleted = AddressOf Me.OnActivateOperationCompleted
            End If
            Me.InvokeAsync("Activate", New Object() {username, password, deviceName, diskId, distributorId, systemData, actKey, language, status, [error]}, Me.ActivateOperationCompleted, userState)
        End Sub
        
        Private Sub OnActivateOperationCompleted(ByVal arg As Object)
            If (Not (Me.ActivateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ActivateCompleted(Me, New ActivateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Unlike GetSubscriptionDataXT, this operation sends uniqueKey, diskId and systemData and
        ''' no quoMobileXTId. Its result layout is the same.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://exchange.braririo.com/GetSubscriptionData", RequestNamespace:="https://exchange.braririo.com/", ResponseNamespace:="https://exchange.braririo.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSubscriptionData(ByVal username As String, ByVal password As String, ByVal uniqueKey As String, ByVal diskId As String, ByVal distributorid As String, ByVal systemData As String, ByVal lang As String, ByVal apiVersion As String, ByRef intStatus As Integer, ByRef strErrorDescription As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' There are ten request values in total, and the last two are the ByRef status and
            ' error text, which come back at indexes 1 and 2.
            Dim results() As Object = Me.Invoke("GetSubscriptionData", New Object() {username, password, uniqueKey, diskId, distributorid, systemData, lang, apiVersion, intStatus, strErrorDescription})
            intStatus = CType(results(1),Integer)
            strErrorDescription = CType(results(2),String)
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub GetSubscriptionDataAsync(ByVal username As String, ByVal password As String, ByVal uniqueKey As String, ByVal diskId As String, ByVal distributorid As String, ByVal systemData As String, ByVal lang As String, ByVal apiVersion As String, ByVal intStatus As Integer, ByVal strErrorDescription As String)
            Me.GetSubscriptionDataAsync(username, password, uniqueKey, diskId, distributorid, systemData, lang, apiVersion, intStatus, strErrorDescription, Nothing)
        End Sub
        
        ''' <summary>
        ''' There are ten request values plus userState, and the array below repeats the synchronous
        ''' order exactly.
        ''' </summary>
        Public Overloads Sub GetSubscriptionDataAsync(ByVal username As String, ByVal password As String, ByVal uniqueKey As String, ByVal diskId As String, ByVal distributorid As String, ByVal systemData As String, ByVal lang As String, ByVal apiVersion As String, ByVal intStatus As Integer, ByVal strErrorDescription As String, ByVal userState As Object)
            If (Me.GetSubscriptionDataOperationCompleted Is Nothing) Then
                Me.GetSubscriptionDataOperationCompleted = AddressOf Me.OnGetSubscriptionDataOperationCompleted
            End If
            Me.InvokeAsync("GetSubscriptionData", New Object() {username, password, uniqueKey, diskId, distributorid, systemData, lang, apiVersion, intStatus, strErrorDescription}, Me.GetSubscriptionDataOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetSubscriptionDataOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetSubscriptionDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetSubscriptionDataCompleted(Me, New GetSubscriptionDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://exchange.braririo.com/GetSubscriptionDataXT", RequestNamespace:="https://exchange.braririo.com/", ResponseNamespace:="https://exchange.braririo.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSubscriptionDataXT(ByVal username As String, ByVal password As String, ByVal distributorid As String, ByVal quoMobileXTId As String, ByVal lang As String, ByVal apiVersion As String, ByRef intStatus As Integer, ByRef strErrorDescription As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' This takes the same arguments as LoginXT, and its results sit at the same positions.
            Dim results() As Object = Me.Invoke("GetSubscriptionDataXT", New Object() {username, password, distributorid, quoMobileXTId, lang, apiVersion, intStatus, strErrorDescription})
            intStatus = CType(results(1),Integer)
            strErrorDescription = CType(results(2),String)
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub GetSubscriptionDataXTAsync(ByVal username As String, ByVal password As String, ByVal distributorid As String, ByVal quoMobileXTId As String, ByVal lang As String, ByVal apiVersion As String, ByVal intStatus As Integer, ByVal strErrorDescription As String)
            Me.GetSubscriptionDataXTAsync(username, password, distributorid, quoMobileXTId, lang, apiVersion, intStatus, strErrorDescription, Nothing)
        End Sub
        
        Public Overloads Sub GetSubscriptionDataXTAsync(ByVal username As String, ByVal password As String, ByVal distributorid As String, ByVal quoMobileXTId As String, ByVal lang As String, ByVal apiVersion As String, ByVal intStatus As Integer, ByVal strErrorDescription As String, ByVal userState As Object)
            If (Me.GetSubscriptionDataXTOperationCompleted Is Nothing) Then
                Me.GetSubscriptionDataXTOperationCompleted = AddressOf Me.OnGetSubscriptionDataXTOperationCompleted
            End If
            ' The request layout is the same as LoginXTAsync, but the results arrive through
            ' GetSubscriptionDataXTCompleted, never through LoginXTCompleted.
            Me.InvokeAsync("GetSubscriptionDataXT", New Object() {username, password, distributorid, quoMobileXTId, lang, apiVersion, intStatus, strErrorDescription}, Me.GetSubscriptionDataXTOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetSubscriptionDataXTOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetSubscriptionDataXTCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetSubscriptionDataXTCompleted(Me, New GetSubscriptionDataXTCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' With one ByRef parameter, the reply carries two values. Unpacking code copied from the
        ''' status-returning operations would read results(2) and throw IndexOutOfRangeException.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://exchange.braririo.com/Deactivate", RequestNamespace:="https://exchange.braririo.com/", ResponseNamespace:="https://exchange.braririo.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Deactivate(ByVal username As String, ByVal password As String, ByVal deviceName As String, ByVal diskId As String, ByVal distributorId As String, ByRef [error] As String) As Boolean
            ' There is only one ByRef parameter, so the error text sits at index 1 and no status
            ' code comes back. Success is reported only by the Boolean.
            Dim results() As Object = Me.Invoke("Deactivate", New Object() {username, password, deviceName, diskId, distributorId, [error]})
            [error] = CType(results(1),String)
            ' In Visual Basic, CType of a Nothing Object to Boolean yields False, so an absent
            ' result reads the same as a reported failure.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub DeactivateAsync(ByVal username As String, ByVal password As String, ByVal deviceName As String, ByVal diskId As String, ByVal distributorId As String, ByVal [error] As String)
            Me.DeactivateAsync(username, password, deviceName, diskId, distributorId, [error], Nothing)
        End Sub
        
        Public Overloads Sub DeactivateAsync(ByVal username As String, ByVal password As String, ByVal deviceName As String, ByVal diskId As String, ByVal distributorId As String, ByVal [error] As String, ByVal userState As Object)
            If (Me.DeactivateOperationCompleted Is Nothing) Then
                Me.DeactivateOperationCompleted = AddressOf Me.OnDeactivateOperationCompleted
            End If
            Me.InvokeAsync("Deactivate", New Object() {username, password, deviceName, diskId, distributorId, [error]}, Me.DeactivateOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeactivateOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeactivateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeactivateCompleted(Me, New DeactivateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This is one of only three operations in this class with no ByRef parameter, the others
        ''' being SynchroniseDiskIDs and DeleteGpx. The request carries just the three inputs.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://exchange.braririo.com/CheckDiskID", RequestNamespace:="https://exchange.braririo.com/", ResponseNamespace:="https://exchange.braririo.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckDiskID(ByVal username As String, ByVal password As String, ByVal diskId As String) As Boolean
            ' No status or error text is returned. A server fault surfaces only as a SoapException
            ' thrown by Invoke.
            Dim results() As Object = Me.Invoke("CheckDiskID", New Object() {username, password, diskId})
            ' As with Deactivate, a Nothing result converts to False.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub CheckDiskIDAsync(ByVal username As String, ByVal password As String, ByVal diskId As String)
            Me.CheckDiskIDAsync(username, password, diskId, Nothing)
        End Sub
        
        Public Overloads Sub CheckDiskIDAsync(ByVal username As String, ByVal password As String, ByVal diskId As String, ByVal userState As Object)
            If (Me.CheckDiskIDOperationCompleted Is Nothing) Then
                Me.CheckDiskIDOperationCompleted = AddressOf Me.OnCheckDiskIDOperationCompleted
            End If
            ' Three values go out, and the completion's Results holds only the Boolean at index 0.
            Me.InvokeAsync("CheckDiskID", New Object() {username, password, diskId}, Me.CheckDiskIDOperationCompleted, userState)
        End Sub
        
        Private Sub OnCheckDiskIDOperationCompleted(ByVal arg As Object)
            If (Not (Me.CheckDiskIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CheckDiskIDCompleted(Me, New CheckDiskIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://exchange.braririo.com/SynchroniseDiskIDs", RequestNamespace:="https://exchange.braririo.com/", ResponseNamespace:="https://exchange.braririo.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SynchroniseDiskIDs(ByVal username As String, ByVal password As String) As String
            ' As with CheckDiskID, the reply carries only the string at index 0, and a fault
            ' arrives as an exception.
            Dim results() As Object = Me.Invoke("SynchroniseDiskIDs", New Object() {username, password})
            ' A Nothing result passes through to the caller as Nothing.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub SynchroniseDiskIDsAsync(ByVal username As String, ByVal password As String)
            Me.SynchroniseDiskIDsAsync(username, password, Nothing)
        End Sub
        
        Public Overloads Sub SynchroniseDiskIDsAsync(ByVal username As String, ByVal password As String, ByVal userState As Object)
            If (Me.SynchroniseDiskIDsOperationCompleted Is Nothing) Then
                Me.SynchroniseDiskIDsOperationCompleted = AddressOf Me.OnSynchroniseDiskIDsOperationCompleted
            End If
            ' Only the two credentials go out, and Results in the completion has a single entry,
            ' the string.
            Me.InvokeAsync("SynchroniseDiskIDs", New Object() {username, password}, Me.SynchroniseDiskIDsOperationCompleted, userState)
        End Sub
        
        Private Sub OnSynchroniseDiskIDsOperationCompleted(ByVal arg As Object)
            If (Not (Me.SynchroniseDiskIDsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SynchroniseDiskIDsCompleted(Me, New SynchroniseDiskIDsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This extends SynchroniseDiskIDs with a Boolean outcome and two ByRef strings, whereas
        ''' the plain form returns its string directly and has no error text.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://exchange.braririo.com/SynchroniseDiskIDsEx", RequestNamespace:="https://exchange.braririo.com/", ResponseNamespace:="https://exchange.braririo.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SynchroniseDiskIDsEx(ByVal username As String, ByVal password As String, ByRef output As String, ByRef [error] As String) As Boolean
            ' output is returned at index 1 and the error text at index 2, while the Boolean at
            ' index 0 reports the outcome.
            Dim results() As Object = Me.Invoke("SynchroniseDiskIDsEx", New Object() {username, password, output, [error]})
            ' output is overwritten whatever the Boolean says. It is left to the caller to check
            ' index 0 before relying on output.
            output = CType(results(1),String)
            [error] = CType(results(2),String)
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub SynchroniseDiskIDsExAsync(ByVal username As String, ByVal password As String, ByVal output As String, ByVal [error] As String)
            Me.SynchroniseDiskIDsExAsync(username, password, output, [error], Nothing)
        End Sub
        
        Public Overloads Sub SynchroniseDiskIDsExAsync(ByVal username As String, ByVal password As String, ByVal output As String, ByVal [error] As String, ByVal userState As Object)
            If (Me.SynchroniseDiskIDsExOperationCompleted Is Nothing) Then
                Me.SynchroniseDiskIDsExOperationCompleted = AddressOf Me.OnSynchroniseDiskIDsExOperationCompleted
            End If
            Me.InvokeAsync("SynchroniseDiskIDsEx", New Object() {username, password, output, [error]}, Me.SynchroniseDiskIDsExOperationCompleted, userState)
        End Sub
        
        Private Sub OnSynchroniseDiskIDsExOperationCompleted(ByVal arg As Object)
            If (Not (Me.SynchroniseDiskIDsExCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SynchroniseDiskIDsExCompleted(Me, New SynchroniseDiskIDsExCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://exchange.braririo.com/CheckSyncFilesFlag", RequestNamespace:="https://exchange.braririo.com/", ResponseNamespace:="https://exchange.braririo.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckSyncFilesFlag(ByVal username As String, ByVal password As String, ByVal deviceid As String, ByRef [error] As String) As Boolean
            ' The flag is at index 0 and the error text at index 1.
            Dim results() As Object = Me.Invoke("CheckSyncFilesFlag", New Object() {username, password, deviceid, [error]})
            ' With a single ByRef parameter the indexes stop at 1, the same layout as Deactivate.
            [error] = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub CheckSyncFilesFlagAsync(ByVal username As String, ByVal password As String, ByVal deviceid As String, ByVal [error] As String)
            Me.CheckSyncFilesFlagAsync(username, password, deviceid, [error], Nothing)
        End Sub
        
        Public Overloads Sub CheckSyncFilesFlagAsync(ByVal username As String, ByVal password As String, ByVal deviceid As String, ByVal [error] As String, ByVal userState As Object)
            If (Me.CheckSyncFilesFlagOperationCompleted Is Nothing) Then
                Me.CheckSyncFilesFlagOperationCompleted = AddressOf Me.OnCheckSyncFilesFlagOperationCompleted
            End If
            Me.InvokeAsync("CheckSyncFilesFlag", New Object() {username, password, deviceid, [error]}, Me.CheckSyncFilesFlagOperationCompleted, userState)
        End Sub
        
        Private Sub OnCheckSyncFilesFlagOperationCompleted(ByVal arg As Object)
            If (Not (Me.CheckSyncFilesFlagCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CheckSyncFilesFlagCompleted(Me, New CheckSyncFilesFlagCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Inside a method, value is an ordinary parameter name, unlike the implicit value of the
        ''' Url setter above. Here it also names the request element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://exchange.braririo.com/SetSyncFilesFlag", RequestNamespace:="https://exchange.braririo.com/", ResponseNamespace:="https://exchange.braririo.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SetSyncFilesFlag(ByVal username As String, ByVal password As String, ByVal deviceid As String, ByVal value As Boolean, ByRef [error] As String) As Boolean
            ' value is sent as a Boolean element. The reply's Boolean is at index 0 and the error
            ' text at index 1.
            Dim results() As Object = Me.Invoke("SetSyncFilesFlag", New Object() {username, password, deviceid, value, [error]})
            [error] = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub SetSyncFilesFlagAsync(ByVal username As String, ByVal password As String, ByVal deviceid As String, ByVal value As Boolean, ByVal [error] As String)
            Me.SetSyncFilesFlagAsync(username, password, deviceid, value, [error], Nothing)
        End Sub
        
        Public Overloads Sub SetSyncFilesFlagAsync(ByVal username As String, ByVal password As String, ByVal deviceid As String, ByVal value As Boolean, ByVal [error] As String, ByVal userState As Object)
            If (Me.SetSyncFilesFlagOperationCompleted Is Nothing) Then
                Me.SetSyncFilesFlagOperationCompleted = AddressOf Me.OnSetSyncFilesFlagOperationCompleted
            End If
            ' value is boxed as a Boolean into the array, so the request carries an XML boolean
            ' rather than free text.
            Me.InvokeAsync("SetSyncFilesFlag", New Object() {username, password, deviceid, value, [error]}, Me.SetSyncFilesFlagOperationCompleted, userState)
        End Sub
        
        Private Sub OnSetSyncFilesFlagOperationCompleted(ByVal arg As Object)
            If (Not (Me.SetSyncFilesFlagCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SetSyncFilesFlagCompleted(Me, New SetSyncFilesFlagCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://exchange.braririo.com/PushSyncFile", RequestNamespace:="https://exchange.braririo.com/", ResponseNamespace:="https://exchange.braririo.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PushSyncFile(ByVal username As String, ByVal password As String, ByVal deviceid As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal data() As Byte, ByRef [error] As String) As Boolean
            ' data travels as base64 text, about a third larger than the raw bytes. For example,
            ' 3,000,000 bytes become 4,000,000 characters in the request body.
            Dim results() As Object = Me.Invoke("PushSyncFile", New Object() {username, password, deviceid, data, [error]})
            [error] = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub PushSyncFileAsync(ByVal username As String, ByVal password As String, ByVal deviceid As String, ByVal data() As Byte, ByVal [error] As String)
            Me.PushSyncFileAsync(username, password, deviceid, data, [error], Nothing)
        End Sub
        
        Public Overloads Sub PushSyncFileAsync(ByVal username As String, ByVal password As String, ByVal deviceid As String, ByVal data() As Byte, ByVal [error] As String, ByVal userState As Object)
            If (Me.PushSyncFileOperationCompleted Is Nothing) Then
                Me.PushSyncFileOperationCompleted = AddressOf Me.OnPushSyncFileOperationCompleted
            End If
            Me.InvokeAsync("PushSyncFile", New Object() {username, password, deviceid, data, [error]}, Me.PushSyncFileOperationCompleted, userState)
        End Sub
        
        Private Sub OnPushSyncFileOperationCompleted(ByVal arg As Object)
            If (Not (Me.PushSyncFileCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PushSyncFileCompleted(Me, New PushSyncFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://exchange.braririo.com/MobilePushSyncFile", RequestNamespace:="https://exchange.braririo.com/", ResponseNamespace:="https://exchange.braririo.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function MobilePushSyncFile(ByVal username As String, ByVal password As String, ByVal deviceid As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal data() As Byte, ByRef [error] As String) As Boolean
            ' The positions match PushSyncFile. Only the action name differs.
            Dim results() As Object = Me.Invoke("MobilePushSyncFile", New Object() {username, password, deviceid, data, [error]})
            [error] = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub MobilePushSyncFileAsync(ByVal username As String, ByVal password As String, ByVal deviceid As String, ByVal data() As Byte, ByVal [error] As String)
            Me.MobilePushSyncFileAsync(username, password, deviceid, data, [error], Nothing)
        End Sub
        
        Public Overloads Sub MobilePushSyncFileAsync(ByVal username As String, ByVal password As String, ByVal deviceid As String, ByVal data() As Byte, ByVal [error] As String, ByVal userState As Object)
            If (Me.MobilePushSyncFileOperationCompleted Is Nothing) Then
                Me.MobilePushSyncFileOperationCompleted = AddressOf Me.OnMobilePushSyncFileOperationCompleted
            End If
            Me.InvokeAsync("MobilePushSyncFile", New Object() {username, password, deviceid, data, [error]}, Me.MobilePushSyncFileOperationCompleted, userState)
        End Sub
        
        Private Sub OnMobilePushSyncFileOperationCompleted(ByVal arg As Object)
            If (Not (Me.MobilePushSyncFileCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent MobilePushSyncFileCompleted(Me, New MobilePushSyncFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The ByRef data parameter carries an XmlElement attribute because the reply encodes it as
        ''' base64 text, just like the byte return values of LoginXT and Activate.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://exchange.braririo.com/PullSyncFile", RequestNamespace:="https://exchange.braririo.com/", ResponseNamespace:="https://exchange.braririo.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PullSyncFile(ByVal username As String, ByVal password As String, ByVal deviceid As String, ByRef [error] As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByRef data() As Byte) As Boolean
            ' data is not in the request array, so it is output only, while [error] is both sent
            ' and returned. Following the ByRef order in the signature, results(1) is the error
            ' text and results(2) the file bytes.
            Dim results() As Object = Me.Invoke("PullSyncFile", New Object() {username, password, deviceid, [error]})
            [error] = CType(results(1),String)
            ' CType of Nothing to Byte() gives Nothing, so the caller's array may come back as
            ' Nothing. Any array passed in is replaced rather than filled, and its old contents
            ' are never sent.
            data = CType(results(2),Byte())
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' The asynchronous form has no data parameter. The file bytes come back only in
        ''' PullSyncFileCompletedEventArgs.
        ''' </summary>
        Public Overloads Sub PullSyncFileAsync(ByVal username As String, ByVal password As String, ByVal deviceid As String, ByVal [error] As String)
            Me.PullSyncFileAsync(username, password, deviceid, [error], Nothing)
        End Sub
        
        ''' <summary>
        ''' The request array holds the same four values as the synchronous form, which also leaves
        ''' data out.
        ''' </summary>
        Public Overloads Sub PullSyncFileAsync(ByVal username As String, ByVal password As String, ByVal deviceid As String, ByVal [error] As String, ByVal userState As Object)
            If (Me.PullSyncFileOperationCompleted Is Nothing) Then
                Me.PullSyncFileOperationCompleted = AddressOf Me.OnPullSyncFileOperationCompleted
            End If
            Me.InvokeAsync("PullSyncFile", New Object() {username, password, deviceid, [error]}, Me.PullSyncFileOperationCompleted, userState)
        End Sub
        
        Private Sub OnPullSyncFileOperationCompleted(ByVal arg As Object)
            If (Not (Me.PullSyncFileCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results carries the Boolean, the error text and the file bytes at indexes 0, 1
                ' and 2, as in the synchronous reply.
                RaiseEvent PullSyncFileCompleted(Me, New PullSyncFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This operation returns an array of Activation values rather than a scalar, and the
        ''' serializer builds each element from the reply.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://exchange.braririo.com/GetDevicesForUser", RequestNamespace:="https://exchange.braririo.com/", ResponseNamespace:="https://exchange.braririo.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDevicesForUser(ByVal username As String, ByVal password As String, ByRef intStatus As Integer, ByRef strErrorDescription As String) As Activation()
            ' The device array is at index 0, the status at index 1 and the error text at index 2.
            Dim results() As Object = Me.Invoke("GetDevicesForUser", New Object() {username, password, intStatus, strErrorDescription})
            intStatus = CType(results(1),Integer)
            strErrorDescription = CType(results(2),String)
            ' If results(0) is Nothing, the caller receives Nothing, so code that loops over the
            ' devices needs a guard.
            Return CType(results(0),Activation())
        End Function
        
        Public Overloads Sub GetDevicesForUserAsync(ByVal username As String, ByVal password As String, ByVal intStatus As Integer, ByVal strErrorDescription As String)
            Me.GetDevicesForUserAsync(username, password, intStatus, strErrorDescription, Nothing)
        End Sub
        
        Public Overloads Sub GetDevicesForUserAsync(ByVal username As String, ByVal password As String, ByVal intStatus As Integer, ByVal strErrorDescription As String, ByVal userState As Object)
            If (Me.GetDevicesForUserOperationCompleted Is Nothing) Then
                Me.GetDevicesForUserOperationCompleted = AddressOf Me.OnGetDevicesForUserOperationCompleted
            End If
            Me.InvokeAsync("GetDevicesForUser", New Object() {username, password, intStatus, strErrorDescription}, Me.GetDevicesForUserOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetDevicesForUserOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetDevicesForUserCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetDevicesForUserCompleted(Me, New GetDevicesForUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://exchange.braririo.com/ForgotPassword", RequestNamespace:="https://exchange.braririo.com/", ResponseNamespace:="https://exchange.braririo.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ForgotPassword(ByVal username As String, ByRef message As String) As Boolean
            ' message is sent with the request and replaced by results(1).
            Dim results() As Object = Me.Invoke("ForgotPassword", New Object() {username, message})
            message = CType(results(1),String)
            ' The Boolean at index 0 and the message at index 1 are separate values, and this
            ' operation gives no status code.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub ForgotPasswordAsync(ByVal username As String, ByVal message As String)
            Me.ForgotPasswordAsync(username, message, Nothing)
        End Sub
        
        Public Overloads Sub ForgotPasswordAsync(ByVal username As String, ByVal message As String, ByVal userState As Object)
            If (Me.ForgotPasswordOperationCompleted Is Nothing) Then
                Me.ForgotPasswordOperationCompleted = AddressOf Me.OnForgotPasswordOperationCompleted
            End If
            ' message is sent as passed, and the server's replacement appears only in the
            ' completion's Results at index 1.
            Me.InvokeAsync("ForgotPassword", New Object() {username, message}, Me.ForgotPasswordOperationCompleted, userState)
        End Sub
        
        Private Sub OnForgotPasswordOperationCompleted(ByVal arg As Object)
            If (Not (Me.ForgotPasswordCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ForgotPasswordCompleted(Me, New ForgotPasswordCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Seven values go out: username, password, deviceid, target, gpxfilename, the encoded
        ''' bytes and the error placeholder. Besides the Boolean, only the error text comes back.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://exchange.braririo.com/PushGpx", RequestNamespace:="https://exchange.braririo.com/", ResponseNamespace:="https://exchange.braririo.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PushGpx(ByVal username As String, ByVal password As String, ByVal deviceid As String, ByVal target As String, ByVal gpxfilename As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal gpxdata() As Byte, ByRef [error] As String) As Boolean
            ' gpxdata is base64 encoded like the sync file data, so the request grows by the same
            ' four-thirds factor.
            Dim results() As Object = Me.Invoke("PushGpx", New Object() {username, password, deviceid, target, gpxfilename, gpxdata, [error]})
            [error] = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub PushGpxAsync(ByVal username As String, ByVal password As String, ByVal deviceid As String, ByVal target As String, ByVal gpxfilename As String, ByVal gpxdata() As Byte, ByVal [error] As String)
            Me.PushGpxAsync(username, password, deviceid, target, gpxfilename, gpxdata, [error], Nothing)
        End Sub
        
        Public Overloads Sub PushGpxAsync(ByVal username As String, ByVal password As String, ByVal deviceid As String, ByVal target As String, ByVal gpxfilename As String, ByVal gpxdata() As Byte, ByVal [error] As String, ByVal userState As Object)
            If (Me.PushGpxOperationCompleted Is Nothing) Then
                Me.PushGpxOperationCompleted = AddressOf Me.OnPushGpxOperationCompleted
            End If
            Me.InvokeAsync("PushGpx", New Object() {username, password, deviceid, target, gpxfilename, gpxdata, [error]}, Me.PushGpxOperationCompleted, userState)
        End Sub
        
        Private Sub OnPushGpxOperationCompleted(ByVal arg As Object)
            If (Not (Me.PushGpxCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PushGpxCompleted(Me, New PushGpxCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' gpxitem is used exactly as spelled, and the serializer fills the ByRef array from the
        ''' reply.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://exchange.braririo.com/GetGpxList", RequestNamespace:="https://exchange.braririo.com/", ResponseNamespace:="https://exchange.braririo.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetGpxList(ByVal username As String, ByVal password As String, ByVal deviceid As String, ByVal target As String, ByRef [error] As String, ByRef gpxlist() As gpxitem) As Boolean
            ' gpxlist is output only, like data in PullSyncFile. results(1) is the error text and
            ' results(2) the gpxitem array.
            Dim results() As Object = Me.Invoke("GetGpxList", New Object() {username, password, deviceid, target, [error]})
            [error] = CType(results(1),String)
            ' As with data in PullSyncFile, the caller's array is replaced, and a Nothing entry in
            ' results leaves it Nothing.
            gpxlist = CType(results(2),gpxitem())
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub GetGpxListAsync(ByVal username As String, ByVal password As String, ByVal deviceid As String, ByVal target As String, ByVal [error] As String)
            Me.GetGpxListAsync(username, password, deviceid, target, [error], Nothing)
        End Sub
        
        Public Overloads Sub GetGpxListAsync(ByVal username As String, ByVal password As String, ByVal deviceid As String, ByVal target As String, ByVal [error] As String, ByVal userState As Object)
            If (Me.GetGpxListOperationCompleted Is Nothing) Then
                Me.GetGpxListOperationCompleted = AddressOf Me.OnGetGpxListOperationCompleted
            End If
            Me.InvokeAsync("GetGpxList", New Object() {username, password, deviceid, target, [error]}, Me.GetGpxListOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetGpxListOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetGpxListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetGpxListCompleted(Me, New GetGpxListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This is the only Sub among the operations, so no results are unpacked. gpxid is the one
        ''' Integer input, and it is boxed into the request array.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://exchange.braririo.com/DeleteGpx", RequestNamespace:="https://exchange.braririo.com/", ResponseNamespace:="https://exchange.braririo.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub DeleteGpx(ByVal username As String, ByVal password As String, ByVal deviceid As String, ByVal gpxid As Integer)
            ' Any values Invoke returns are ignored, and a failure shows up only as an exception.
            Me.Invoke("DeleteGpx", New Object() {username, password, deviceid, gpxid})
        End Sub
        
        Public Overloads Sub DeleteGpxAsync(ByVal username As String, ByVal password As String, ByVal deviceid As String, ByVal gpxid As Integer)
            Me.DeleteGpxAsync(username, password, deviceid, gpxid, Nothing)
        End Sub
        
        Public Overloads Sub DeleteGpxAsync(ByVal username As String, ByVal password As String, ByVal deviceid As String, ByVal gpxid As Integer, ByVal userState As Object)
            If (Me.DeleteGpxOperationCompleted Is Nothing) Then
                Me.DeleteGpxOperationCompleted = AddressOf Me.OnDeleteGpxOperationCompleted
            End If
            ' gpxid is boxed by value here, and the completion that follows carries no Results at
            ' all.
            Me.InvokeAsync("DeleteGpx", New Object() {username, password, deviceid, gpxid}, Me.DeleteGpxOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteGpxOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteGpxCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' With no return values, the event carries plain AsyncCompletedEventArgs. Handlers
                ' get Error, Cancelled and UserState but no Results.
                RaiseEvent DeleteGpxCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels the pending asynchronous call that was started with this userState.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Because this shadows rather than overrides, code holding a SoapHttpClientProtocol
            ' reference calls the base method directly. The behaviour is the same, since this body
            ' only forwards.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether an address names a local development server. Nothing or an empty string
        ''' gives False, and any other text must parse as an absolute URI or New Uri throws
        ''' UriFormatException. Only the host name text is compared. Host localhost on port 8080
        ''' gives True, the same host on port 80 gives False, and a loopback IP literal gives False
        ''' too.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing stops at the OrElse, so New Uri is never reached for it.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Uri.Port is the explicit port, or the scheme's default when none is written. An http
            ' address on localhost with no port gets 80, which is below 1024, so the result is
            ' False. The same host written with port 1024 gives True.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            ' This line is also reached by https addresses on localhost with no port, whose
            ' default of 443 is below the limit.
            Return false
        End Function
    End Class
    
End Namespace
