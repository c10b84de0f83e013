' Declares the data records and asynchronous completion arguments used by a SOAP web service
' client. Activation and gpxitem are XML-serialized records, and arrays of them arrive through
' GetDevicesForUser and GetGpxList results. Each CompletedEventArgs class stores the object array
' of a finished asynchronous call and passes the exception, cancel flag and user state to
' AsyncCompletedEventArgs. Every typed property first calls RaiseExceptionIfNecessary, so a failed
' or cancelled call throws instead of returning data. The property then casts one fixed slot of
' that array, and that slot order is the only link between the code that fills the array and these
' readers.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace com.braririo.exchange

    ''' <summary>
    ''' XmlType puts Activation in the service's XML namespace. XmlSerializer uses the property
    ''' names device_id and device_name as element names, so renaming either property changes what
    ''' is read from the wire or written to it. Serializable also lets the two backing fields pass
    ''' through runtime serialization.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://exchange.braririo.com/")>  _
    Public Class Activation

        ''' <summary>
        ''' Backing store for device_id. It stays Nothing until the setter or the deserializer
        ''' assigns it.
        ''' </summary>
        Private device_idField As String

        ''' <summary>
        ''' Backing store for device_name, with the same default of Nothing.
        ''' </summary>
        Private device_nameField As String

        ''' <summary>
        ''' Plain pass-through with no validation, so empty or Nothing values are stored exactly as
        ''' given.
        ''' </summary>
        Public Property device_id() As String
            Get
                Return Me.device_idField
            End Get
            Set
                Me.device_idField = value
            End Set
        End Property

        Public Property device_name() As String
            Get
                Return Me.device_nameField
            End Get
            Set
                Me.device_nameField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Record returned in GetGpxListCompletedEventArgs.gpxlist. It follows the same namespace and
    ''' naming rule as Activation, so id and path are both element names on the wire.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://exchange.braririo.com/")>  _
    Public Class gpxitem

        ''' <summary>
        ''' This is a value type, so an item whose XML has no id keeps 0 rather than Nothing.
        ''' </summary>
        Private idField As Integer

        ''' <summary>
        ''' Stays Nothing when the XML has no path element.
        ''' </summary>
        Private pathField As String

        Public Property id() As Integer
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property

        Public Property path() As String
            Get
                Return Me.pathField
            End Get
            Set
                Me.pathField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Result of an asynchronous AddToCart call. Slot 0 holds the string result, slot 1 an integer
    ''' status and slot 2 an error description. The base class keeps the exception, cancel flag and
    ''' user state separately.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class AddToCartCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Positional values. The constructor keeps a reference to the caller's array, not a copy.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Friend, so only code in this assembly can create these arguments. The array needs at
        ''' least three entries; otherwise reading strErrorDescription throws
        ''' IndexOutOfRangeException.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                ' RaiseExceptionIfNecessary throws a TargetInvocationException that wraps Error
                ' when the call failed, or an InvalidOperationException when it was cancelled.
                ' Data is therefore only returned for a call that completed.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property

        Public ReadOnly Property intStatus() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' CType turns Nothing into 0 for Integer, so an empty status slot reads as 0
                ' rather than failing.
                Return CType(Me.results(1),Integer)
            End Get
        End Property

        Public ReadOnly Property strErrorDescription() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' A Nothing in slot 2 is returned as Nothing, so callers must handle a missing
                ' description.
                Return CType(Me.results(2),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' CheckForUpdates uses the same three-slot layout as AddToCart: string result, integer status,
    ''' error text.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CheckForUpdatesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' The array must have three entries in result, status, description order.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                ' Every getter repeats the error check, so reading any single property after a
                ' failure is enough to raise it.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property

        Public ReadOnly Property intStatus() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),Integer)
            End Get
        End Property

        Public ReadOnly Property strErrorDescription() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(2),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' EShopURL completion with the string result at slot 0, followed by status and description.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class EShopURLCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' Requires the same three-entry array as the other string-result calls.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property

        Public ReadOnly Property intStatus() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' Slot 1 is cast directly to Integer. A non-numeric string there would make CType
                ' try a conversion and throw InvalidCastException.
                Return CType(Me.results(1),Integer)
            End Get
        End Property

        Public ReadOnly Property strErrorDescription() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(2),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' GetMapTilesData completion, again with string result, integer status and error description
    ''' in slots 0 to 2.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetMapTilesDataCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                ' The result string is returned as stored. Any parsing of tile data happens
                ' outside this class.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property

        Public ReadOnly Property intStatus() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),Integer)
            End Get
        End Property

        Public ReadOnly Property strErrorDescription() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(2),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' HelloWorld has only two slots, both strings, so a two-entry array is enough here.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class HelloWorldCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property

        ''' <summary>
        ''' Slot 1 holds strVariabla. Because both slots are strings, swapping the order would still
        ''' compile and would return the wrong value silently.
        ''' </summary>
        Public ReadOnly Property strVariabla() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' LoginXT returns raw bytes at slot 0, followed by integer status and error description.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class LoginXTCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' CType to Byte() performs no copy or conversion. The caller gets the same array instance,
        ''' and Nothing stays Nothing.
        ''' </summary>
        Public ReadOnly Property Result() As Byte()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Byte())
            End Get
        End Property

        Public ReadOnly Property intStatus() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),Integer)
            End Get
        End Property

        Public ReadOnly Property strErrorDescription() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(2),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Activate completion: bytes at slot 0, then status and error. These are the same positions as
    ''' intStatus and strErrorDescription elsewhere, under different names.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ActivateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Byte()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Byte())
            End Get
        End Property

        ''' <summary>
        ''' Named status rather than intStatus, but it reads slot 1 exactly as the other classes do.
        ''' </summary>
        Public ReadOnly Property status() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),Integer)
            End Get
        End Property

        ''' <summary>
        ''' Brackets are needed because Error is a reserved word in Visual Basic. The value comes
        ''' from slot 2.
        ''' </summary>
        Public ReadOnly Property [error]() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(2),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' GetSubscriptionData completion: byte result, integer status and error description in slots 0
    ''' to 2.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetSubscriptionDataCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Byte()
            Get
                Me.RaiseExceptionIfNecessary
                ' The byte payload is returned uninterpreted. Decoding is left to the caller.
                Return CType(Me.results(0),Byte())
            End Get
        End Property

        Public ReadOnly Property intStatus() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),Integer)
            End Get
        End Property

        Public ReadOnly Property strErrorDescription() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(2),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' GetSubscriptionDataXT has the same layout as GetSubscriptionData, so code reading either can
    ''' treat them alike.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetSubscriptionDataXTCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' The array must hold three entries, or reading strErrorDescription throws
        ''' IndexOutOfRangeException.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Byte()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Byte())
            End Get
        End Property

        Public ReadOnly Property intStatus() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),Integer)
            End Get
        End Property

        Public ReadOnly Property strErrorDescription() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(2),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Deactivate has two slots: a Boolean outcome, then error text. Unlike Activate, no status
    ''' integer is present.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DeactivateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' CType turns Nothing into False for Boolean, so an empty slot 0 reads as failure
                ' rather than throwing.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property

        Public ReadOnly Property [error]() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' The error text sits at slot 1 here, not slot 2 as in the three-slot classes.
                Return CType(Me.results(1),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' CheckDiskID carries only a Boolean, so a one-entry array is enough.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CheckDiskIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' Cancellation or an exception still throws before this cast, so False always
                ' means the service answered false.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' SynchroniseDiskIDs has a single string slot and no status or error fields.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SynchroniseDiskIDsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Any error information must be carried inside this string, because no other slot
                ' is read.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' SynchroniseDiskIDsEx adds output and error to a Boolean result, in slots 0, 1 and 2.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SynchroniseDiskIDsExCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property

        ''' <summary>
        ''' The output text is read from slot 1, between the Boolean result and the error.
        ''' </summary>
        Public ReadOnly Property output() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),String)
            End Get
        End Property

        ''' <summary>
        ''' Slot 2 holds the error. A two-entry array would throw here while output still works.
        ''' </summary>
        Public ReadOnly Property [error]() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(2),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' CheckSyncFilesFlag has a Boolean flag at slot 0 and error text at slot 1.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CheckSyncFilesFlagCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' A Nothing flag reads as False, the same value an unset flag would give.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property

        Public ReadOnly Property [error]() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' SetSyncFilesFlag mirrors CheckSyncFilesFlag's two-slot layout: Boolean success, then error.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SetSyncFilesFlagCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' True or False comes straight from slot 0, with no check against the error text.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property

        Public ReadOnly Property [error]() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' PushSyncFile completion with a Boolean success at slot 0 and error text at slot 1.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PushSyncFileCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' Two entries are required; slot 2 is never read.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property

        Public ReadOnly Property [error]() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' MobilePushSyncFile has the same two-slot layout as PushSyncFile.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class MobilePushSyncFileCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property

        Public ReadOnly Property [error]() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Error text is returned as stored, possibly Nothing even when Result is False.
                Return CType(Me.results(1),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' PullSyncFile puts the payload last: Boolean at slot 0, error at slot 1, bytes at slot 2.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PullSyncFileCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property

        Public ReadOnly Property [error]() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),String)
            End Get
        End Property

        ''' <summary>
        ''' The byte data is read from slot 2, so adding fields before it would move this index.
        ''' </summary>
        Public ReadOnly Property data() As Byte()
            Get
                Me.RaiseExceptionIfNecessary
                ' The same array instance is returned. Nothing in slot 2 stays Nothing, for
                ' example when Result is False.
                Return CType(Me.results(2),Byte())
            End Get
        End Property
    End Class

    ''' <summary>
    ''' GetDevicesForUser returns an Activation array at slot 0, then status and description.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetDevicesForUserCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Activation()
            Get
                Me.RaiseExceptionIfNecessary
                ' Cast to Activation() without copying, so changes to the returned array are
                ' visible to later reads of Result.
                Return CType(Me.results(0),Activation())
            End Get
        End Property

        Public ReadOnly Property intStatus() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),Integer)
            End Get
        End Property

        Public ReadOnly Property strErrorDescription() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' The description at slot 2 follows the shared three-slot pattern.
                Return CType(Me.results(2),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' ForgotPassword has two slots: a Boolean outcome and a message string.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ForgotPasswordCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property

        Public ReadOnly Property message() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' This is named message rather than error, and it is read from slot 1 like the
                ' error fields of the two-slot classes.
                Return CType(Me.results(1),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' PushGpx completion with a Boolean success and error text, in slots 0 and 1.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PushGpxCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' An empty slot reads as False through CType's Nothing-to-Boolean conversion.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property

        Public ReadOnly Property [error]() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' GetGpxList: Boolean at slot 0, error at slot 1, and the gpxitem array at slot 2.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetGpxListCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property

        Public ReadOnly Property [error]() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),String)
            End Get
        End Property

        ''' <summary>
        ''' Returns the gpxitem records by reference. Each item's id defaults to 0 and its path to
        ''' Nothing when absent.
        ''' </summary>
        Public ReadOnly Property gpxlist() As gpxitem()
            Get
                Me.RaiseExceptionIfNecessary
                ' Nothing in slot 2 is returned as Nothing, so callers should check before
                ' iterating even when Result is True.
                Return CType(Me.results(2),gpxitem())
            End Get
        End Property
    End Class
End Namespace
