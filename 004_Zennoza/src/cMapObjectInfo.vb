''' <summary>
''' Read-only description of one kind of map object: its name and type, whether it has segments or
''' is itself a segment, and the parent and child type names that link it to related kinds. The
''' constructor sets all values, the properties only read them back, and Dispose clears them.
''' </summary>
Public Class cMapObjectInfo

#Region "Private Variables"
	Private mName As String = Nothing
	Private mType As String = Nothing
	''' <summary>
	''' Assigning Nothing to a Boolean yields False, so both flags start out False.
	''' </summary>
	Private mHasSegments As Boolean = Nothing
	Private mIsSegment As Boolean = Nothing
	Private mParentType As String = Nothing
	Private mChildType As String = Nothing
#End Region ' Private Variables

	Public Sub New(ByVal Name As String, ByVal Type As String, ByVal HasSegments As Boolean _
	 , ByVal IsSegment As Boolean, ByVal ParentType As String, ByVal ChildType As String)
		MyBase.New()
		mName = Name
		mType = Type
		mHasSegments = HasSegments
		mIsSegment = IsSegment
		mParentType = ParentType
		mChildType = ChildType
	End Sub ' New

	''' <summary>
	''' Clears every field, so afterwards the string properties return Nothing and both flag
	''' properties return False.
	''' </summary>
	Public Sub Dispose()
		mName = Nothing
		mType = Nothing
		mHasSegments = Nothing
		mIsSegment = Nothing
		mParentType = Nothing
		mChildType = Nothing
	End Sub ' Dispose

	''' <summary>
	''' Browsable(False) hides each property from design-time property browsers such as a
	''' PropertyGrid.
	''' </summary>
	<System.ComponentModel.Browsable(False)> _
	 Public ReadOnly Property Name() As String
		Get
			Return mName
		End Get
	End Property ' Name

	<System.ComponentModel.Browsable(False)> _
	 Public ReadOnly Property Type() As String
		Get
			Return mType
		End Get
	End Property ' Type

	<System.ComponentModel.Browsable(False)> _
	 Public ReadOnly Property HasSegments() As Boolean
		Get
			Return mHasSegments
		End Get
	End Property ' HasSegments

	<System.ComponentModel.Browsable(False)> _
	 Public ReadOnly Property IsSegment() As Boolean
		Get
			Return mIsSegment
		End Get
	End Property ' IsSegment

	<System.ComponentModel.Browsable(False)> _
	 Public ReadOnly Property ParentType() As String
		Get
			Return mParentType
		End Get
	End Property ' ParentType

	<System.ComponentModel.Browsable(False)> _
	 Public ReadOnly Property ChildType() As String
		Get
			Return mChildType
		End Get
	End Property ' ChildType

End Class ' cMapObjectInfo
