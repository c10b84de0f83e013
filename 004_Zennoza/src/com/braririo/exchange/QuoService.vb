' Defines the data shapes a SOAP web-service client exchanges with its service: two
' XML-serializable record types and a completion-argument class for each of a set of asynchronous
' operations. Activation and gpxitem are plain property bags. XmlSerializer maps their public
' properties to elements in the namespace set by XmlTypeAttribute, and arrays of them come back in
' the results of GetDevicesForUser and GetGpxList. Each CompletedEventArgs class receives an
' object array of results together with the error, cancellation flag and user state of a finished
' call. It exposes each array slot through a typed read-only property. Every such property first
' calls RaiseExceptionIfNecessary, so reading a result after a failed or cancelled call throws
' instead of returning data.
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Xml.Serialization
Namespace com.braririo.exchange
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"), System.SerializableAttribute(), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code"), System.Xml.Serialization.XmlTypeAttribute(Namespace:="https://exchange.braririo.com/")> _
Partial Public Class Activation

    Inherits Object

    ''' <summary>
    ''' Backing field for device_id. It stays Nothing until set, and stays Nothing after
    ''' deserialization when the matching element is absent.
    ''' </summary>
    Private device_idField As String

    ''' <summary>
    ''' Backing field for device_name, with the same Nothing default as device_idField.
    ''' </summary>
    Private device_nameField As String

    ''' <summary>
    ''' Public and read/write so XmlSerializer can fill it when reading and emit it when writing.
    ''' Neither accessor validates, so empty strings and Nothing pass straight through.
    ''' </summary>
    Public Property device_id() As String
        Get
            Return Me.device_idField
        End Get
        Set
            Me.device_idField = value
        End Set
    End Property

    ''' <summary>
    ''' A straight pass-through to its field, like device_id. An Activation carries only these two
    ''' strings, and GetDevicesForUserCompletedEventArgs.Result hands back an array of them.
    ''' </summary>
    Public Property device_name() As String
        Get
            Return Me.device_nameField
        End Get
        Set
            Me.device_nameField = value
        End Set
    End Property
End Class
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"), System.SerializableAttribute(), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code"), System.Xml.Serialization.XmlTypeAttribute(Namespace:="https://exchange.braririo.com/")> _
Partial Public Class gpxitem

    Inherits Object

    ''' <summary>
    ''' Integer backing field for id. It defaults to 0, so a gpxitem whose id element was missing
    ''' looks the same as one whose id really is 0.
    ''' </summary>
    Private idField As Integer

    Private pathField As String

    ''' <summary>
    ''' XmlSerializer writes and reads this as an integer element. Text that does not parse as an
    ''' Integer makes deserialization fail instead of landing here.
    ''' </summary>
    Public Property id() As Integer
        Get
            Return Me.idField
        End Get
        Set
            Me.idField = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the path string exactly as received. Nothing here checks that it names an existing
    ''' file or uses a particular separator.
    ''' </summary>
    Public Property path() As String
        Get
            Return Me.pathField
        End Get
        Set
            Me.pathField = value
        End Set
    End Property
End Class
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code")> _
Partial Public Class AddToCartCompletedEventArgs

    Inherits AsyncCompletedEventArgs

    ''' <summary>
    ''' Raw results of the AddToCart call. Slot 0 is read as a String result, slot 1 as an Integer
    ''' status and slot 2 as a String description. The array needs at least three elements, or
    ''' reading the later properties throws IndexOutOfRangeException.
    ''' </summary>
    Private results() As Object

    ''' <summary>
    ''' Friend, so only code inside the same assembly can build these arguments. The parameters are
    ''' the results array followed by the three values the AsyncCompletedEventArgs base constructor
    ''' takes.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        ' Hands the error, cancellation flag and caller state to the base class. The base class
        ' exposes them as Error, Cancelled and UserState and consults them in
        ' RaiseExceptionIfNecessary.
        MyBase.New(exception, cancelled, userState)
        ' Stores a reference to the caller's array, not a copy, so any later change to that array
        ' shows through these properties.
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As String
        Get
            ' Throws a TargetInvocationException wrapping Error when the call failed, or an
            ' InvalidOperationException when it was cancelled. Both happen before the slot is
            ' read, so a failed call never yields a partial value.
            Me.RaiseExceptionIfNecessary
            ' A Nothing in slot 0 comes back as Nothing, not as an empty string.
            Return CType(Me.results(0),String)
        End Get
    End Property

    Public ReadOnly Property intStatus() As Integer
        Get
            Me.RaiseExceptionIfNecessary
            ' CType to Integer turns a Nothing slot into 0 instead of throwing, so a missing
            ' status reads as 0. A boxed 5 unboxes to 5.
            Return CType(Me.results(1),Integer)
        End Get
    End Property

    Public ReadOnly Property strErrorDescription() As String
        Get
            Me.RaiseExceptionIfNecessary
            ' Index 2 must match the position where the description was stored. If the slots were
            ' reordered, two String values would silently trade places without any cast error.
            Return CType(Me.results(2),String)
        End Get
    End Property
End Class
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code")> _
Partial Public Class CheckForUpdatesCompletedEventArgs

    Inherits AsyncCompletedEventArgs

    ''' <summary>
    ''' CheckForUpdates uses the same three-slot layout as AddToCart: a String result, an Integer
    ''' status and a String description.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        ' The same shared reference as the other classes, so the array must not be reused for a
        ' different call while this object is still read.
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
            ' Like every status property here, this gives 0 when the slot is Nothing, so callers
            ' cannot use 0 alone to tell an empty slot from a real status.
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
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code")> _
Partial Public Class EShopURLCompletedEventArgs

    Inherits AsyncCompletedEventArgs

    ''' <summary>
    ''' EShopURL follows the String, Integer, String triple. Result carries the returned text, and
    ''' intStatus and strErrorDescription carry the status pair.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary
            ' Reading Result on a cancelled call throws before slot 0 is consulted, even if the
            ' array already holds a value.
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
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code")> _
Partial Public Class GetMapTilesDataCompletedEventArgs

    Inherits AsyncCompletedEventArgs

    ''' <summary>
    ''' The map-tile data for GetMapTilesData arrives in slot 0 as a String, not as bytes. Binary
    ''' results elsewhere in this file are typed Byte().
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary
            ' Whatever encoding the String uses is passed through untouched. Any decoding is left
            ' to the caller.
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
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code")> _
Partial Public Class HelloWorldCompletedEventArgs

    Inherits AsyncCompletedEventArgs

    ''' <summary>
    ''' HelloWorld has only two slots: a String result and, in slot 1, the String exposed as
    ''' strVariabla. It has no status or description slot.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),String)
        End Get
    End Property

    Public ReadOnly Property strVariabla() As String
        Get
            Me.RaiseExceptionIfNecessary
            ' Slot 1 is the last one read, so a one-element array is enough for Result but makes
            ' this property throw IndexOutOfRangeException.
            Return CType(Me.results(1),String)
        End Get
    End Property
End Class
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code")> _
Partial Public Class LoginXTCompletedEventArgs

    Inherits AsyncCompletedEventArgs

    ''' <summary>
    ''' For LoginXT, slot 0 holds a Byte array, so Result returns binary data. Slots 1 and 2 follow
    ''' the usual status and description pattern.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As Byte()
        Get
            Me.RaiseExceptionIfNecessary
            ' CType to Byte() returns the array object stored in the slot itself. A caller that
            ' changes its bytes changes what every later read of Result sees.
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
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code")> _
Partial Public Class ActivateCompletedEventArgs

    Inherits AsyncCompletedEventArgs

    ''' <summary>
    ''' Activate uses the same slot types as LoginXT, but its Integer and String slots are exposed
    ''' as status and error instead of intStatus and strErrorDescription.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As Byte()
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Byte())
        End Get
    End Property

    Public ReadOnly Property status() As Integer
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(1),Integer)
        End Get
    End Property

    ''' <summary>
    ''' The name is bracketed because Error is a Visual Basic keyword. Callers still reach it as
    ''' e.error.
    ''' </summary>
    Public ReadOnly Property [error]() As String
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(2),String)
        End Get
    End Property
End Class
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code")> _
Partial Public Class GetSubscriptionDataCompletedEventArgs

    Inherits AsyncCompletedEventArgs

    ''' <summary>
    ''' GetSubscriptionData uses the Byte(), Integer, String triple, with the binary payload first.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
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
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code")> _
Partial Public Class GetSubscriptionDataXTCompletedEventArgs

    Inherits AsyncCompletedEventArgs

    ''' <summary>
    ''' Reads exactly the same three slots as GetSubscriptionDataCompletedEventArgs. Only the class
    ''' differs, which lets each completion event carry its own argument type.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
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
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code")> _
Partial Public Class DeactivateCompletedEventArgs

    Inherits AsyncCompletedEventArgs

    ''' <summary>
    ''' Deactivate has two slots: a Boolean Result in slot 0 and an error String in slot 1.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            ' CType to Boolean maps a slot holding True to True and a Nothing slot to False. A
            ' False Result therefore does not by itself say whether a value was returned, so read
            ' error alongside it.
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
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code")> _
Partial Public Class CheckDiskIDCompletedEventArgs

    Inherits AsyncCompletedEventArgs

    ''' <summary>
    ''' CheckDiskID exposes just one Boolean slot, with no accompanying message.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            ' A one-element array suffices here, and a Nothing slot reads as False.
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
End Class
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code")> _
Partial Public Class SynchroniseDiskIDsCompletedEventArgs

    Inherits AsyncCompletedEventArgs

    ''' <summary>
    ''' SynchroniseDiskIDs also has a single slot, but it holds a String instead of a Boolean.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code")> _
Partial Public Class SynchroniseDiskIDsExCompletedEventArgs

    Inherits AsyncCompletedEventArgs

    ''' <summary>
    ''' The Ex variant widens SynchroniseDiskIDs to three slots: a Boolean outcome, an output String
    ''' and an error String.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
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
    ''' Slot 1 sits between the outcome and the error. The slot order is Result, output, error, not
    ''' the Result, error pattern of the neighbouring classes.
    ''' </summary>
    Public ReadOnly Property output() As String
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(1),String)
        End Get
    End Property

    Public ReadOnly Property [error]() As String
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(2),String)
        End Get
    End Property
End Class
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code")> _
Partial Public Class CheckSyncFilesFlagCompletedEventArgs

    Inherits AsyncCompletedEventArgs

    ''' <summary>
    ''' CheckSyncFilesFlag uses the two-slot Boolean-plus-error layout.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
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
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code")> _
Partial Public Class SetSyncFilesFlagCompletedEventArgs

    Inherits AsyncCompletedEventArgs

    ''' <summary>
    ''' SetSyncFilesFlag mirrors CheckSyncFilesFlag slot for slot. Only the event it belongs to
    ''' differs.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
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
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code")> _
Partial Public Class PushSyncFileCompletedEventArgs

    Inherits AsyncCompletedEventArgs

    ''' <summary>
    ''' PushSyncFile reports only success and an error String. No data comes back in its results.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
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
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code")> _
Partial Public Class MobilePushSyncFileCompletedEventArgs

    Inherits AsyncCompletedEventArgs

    ''' <summary>
    ''' MobilePushSyncFile has the same Boolean and error layout as PushSyncFile.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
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
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code")> _
Partial Public Class PullSyncFileCompletedEventArgs

    Inherits AsyncCompletedEventArgs

    ''' <summary>
    ''' PullSyncFile carries three slots: a Boolean outcome, an error String and the pulled bytes.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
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

    Public ReadOnly Property data() As Byte()
        Get
            Me.RaiseExceptionIfNecessary
            ' The binary payload sits in slot 2 here, unlike the other Byte() results in this
            ' file, which use slot 0. Code that copies those classes must keep this index.
            Return CType(Me.results(2),Byte())
        End Get
    End Property
End Class
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code")> _
Partial Public Class GetDevicesForUserCompletedEventArgs

    Inherits System.ComponentModel.AsyncCompletedEventArgs

    ''' <summary>
    ''' The base class is named with its full namespace here but is the same AsyncCompletedEventArgs
    ''' type imported at the top.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As Activation()
        Get
            Me.RaiseExceptionIfNecessary
            ' Returns the Activation array held in slot 0 as is. Nothing comes back as Nothing,
            ' and the cast does not replace it with an empty array.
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
            Return CType(Me.results(2),String)
        End Get
    End Property
End Class
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code")> _
Partial Public Class ForgotPasswordCompletedEventArgs

    Inherits AsyncCompletedEventArgs

    ''' <summary>
    ''' ForgotPassword pairs a Boolean outcome in slot 0 with a message String in slot 1.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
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
            ' The text in this slot is returned without inspection, whether the call reported True
            ' or False in Result.
            Return CType(Me.results(1),String)
        End Get
    End Property
End Class
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code")> _
Partial Public Class PushGpxCompletedEventArgs

    Inherits AsyncCompletedEventArgs

    ''' <summary>
    ''' PushGpx uses the two-slot Boolean and error layout, so any uploaded track data travels only
    ''' in the request.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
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
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code")> _
Partial Public Class GetGpxListCompletedEventArgs

    Inherits AsyncCompletedEventArgs

    ''' <summary>
    ''' GetGpxList returns a Boolean outcome, an error String and, in slot 2, an array of gpxitem
    ''' records.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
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

    Public ReadOnly Property gpxlist() As gpxitem()
        Get
            Me.RaiseExceptionIfNecessary
            ' Casts slot 2 to a gpxitem array and returns that array object itself. Each element
            ' keeps whatever id and path XmlSerializer filled in, including 0 and Nothing
            ' defaults.
            Return CType(Me.results(2),gpxitem())
        End Get
    End Property
End Class
End Namespace
