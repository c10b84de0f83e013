' Supplies property-grid dropdown lists and display text for property values. The four
' StringConverter subclasses each return a fixed array of localized strings from Lang and mark the
' list as exclusive, so the grid offers a closed choice. YesNoTypeConverter maps Boolean values to
' and from two localized words. ImageExTypeConverter shows an image-like value as its FileName or
' as a placeholder word, and turns off sub-property expansion. Each values array is built by a
' field initializer, so its strings are read once when the converter is constructed.
Option Explicit On

Imports System.ComponentModel

Public Class LineStyleList: Inherits StringConverter
	''' <summary>
	''' The array order is the order the dropdown shows. A later change in what Lang returns is not
	''' seen by an instance that already exists.
	''' </summary>
	Private values() As String = New String() {Lang(178), Lang(179), Lang(180), Lang(181)}

	Public Overloads Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
		Return New TypeConverter.StandardValuesCollection(values)
	End Function

	Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
		Return True
	End Function

	''' <summary>
	''' True tells the grid to accept only entries from GetStandardValues, so the user picks from
	''' the list instead of typing free text.
	''' </summary>
	Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
		Return True
	End Function
End Class

Public Class FillStyleList: Inherits StringConverter
	''' <summary>
	''' The first entry comes from its own index. The rest are the unbroken run 475 through 527, so
	''' there are 54 entries in all.
	''' </summary>
	Private values() As String = New String() {
	Lang(459), Lang(475),Lang(476),Lang(477),Lang(478),Lang(479),Lang(480),Lang(481),
	Lang(482),Lang(483),Lang(484),Lang(485),Lang(486),Lang(487),Lang(488),Lang(489),
	Lang(490),Lang(491),Lang(492),Lang(493),Lang(494),Lang(495),Lang(496),Lang(497),
	Lang(498),Lang(499),Lang(500),Lang(501),Lang(502),Lang(503),Lang(504),Lang(505),
	Lang(506),Lang(507),Lang(508),Lang(509),Lang(510),Lang(511),Lang(512),Lang(513),
	Lang(514),Lang(515),Lang(516),Lang(517),Lang(518),Lang(519),Lang(520),Lang(521),
	Lang(522),Lang(523),Lang(524),Lang(525),Lang(526),Lang(527)}

	Public Overloads Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
		Return New TypeConverter.StandardValuesCollection(values)
	End Function

	Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
		Return True
	End Function

	Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
		Return True
	End Function
End Class

Public Class ShowLabelsList: Inherits StringConverter
	Private values() As String = New String() {Lang(1209), Lang(1210), Lang(1211), Lang(1276)}

	Public Overloads Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
		Return New TypeConverter.StandardValuesCollection(values)
	End Function

	Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
		Return True
	End Function

	Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
		Return True
	End Function
End Class

Public Class ShowLabelsListEx: Inherits StringConverter
	''' <summary>
	''' Begins with the same four strings as ShowLabelsList and adds two more, so a property using
	''' this converter offers a superset of those choices.
	''' </summary>
	Private values() As String = New String() {Lang(1209), Lang(1210), Lang(1211), Lang(1276), Lang(1756), Lang(1757)}

	Public Overloads Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
		Return New TypeConverter.StandardValuesCollection(values)
	End Function

	Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
		Return True
	End Function

	Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
		Return True
	End Function
End Class

Public Class YesNoTypeConverter: Inherits TypeConverter

	Public Overloads Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean

		If (sourceType Is GetType(String)) Then
			Return True
		End If
		Return MyBase.CanConvertFrom(context, sourceType)
	End Function

	Public Overloads Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean

		If (destinationType Is GetType(String)) Then
			Return True
		End If
		Return MyBase.CanConvertTo(context, destinationType)
	End Function

	Public Overloads Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object

		If value.GetType() Is GetType(String) Then
			' Both sides are upper-cased, so the match ignores case. Any string that matches
			' neither word, including the empty string, gives False rather than an error.
			If CStr(value).ToUpper = Lang(415).ToUpper Then
				Return True
			ElseIf CStr(value).ToUpper = Lang(416).ToUpper Then
				Return False
			Else
				Return False
			End If
		End If
		Return MyBase.ConvertFrom(context, culture, value)
	End Function

	Public Overloads Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object

		If destinationType Is GetType(String) Then
			' Pairs with ConvertFrom for a round trip: True becomes the Lang(415) word, and
			' parsing that word gives True again.
			If CBool(value) Then
				Return Lang(415)
			Else
				Return Lang(416)
			End If
		End If
		Return MyBase.ConvertTo(context, culture, value, destinationType)
	End Function

	Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
		Return True
	End Function

	''' <summary>
	''' The grid shows each of these two Booleans through ConvertTo, so the dropdown lists the two
	''' localized words. This converter does not override GetStandardValuesExclusive.
	''' </summary>
	Public Overloads Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As StandardValuesCollection
		Dim bools As Boolean() = New Boolean() {True, False}
		Return New TypeConverter.StandardValuesCollection(bools)
	End Function

End Class

Public Class ImageExTypeConverter: Inherits TypeConverter

	Public Overloads Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean

		If (destinationType Is GetType(String)) Then
			Return True
		End If
		Return MyBase.CanConvertTo(context, destinationType)
	End Function

	Public Overloads Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object

		If (destinationType Is GetType(String)) Then
			' A missing image shows the Lang(1379) text instead of an empty cell.
			If value Is Nothing Then
				Return Lang(1379)
			Else
				Dim name As String = ""
				' FileName is read late-bound on an Object. If the member is absent or the read
				' throws, the Catch leaves name empty, and the Lang(1380) text is shown instead.
				Try
					If value.FileName IsNot Nothing Then name = CStr(value.FileName)
				Catch ex As Exception
					name = ""
				End Try

				If name <> "" Then
					Return name
				Else
					Return Lang(1380)
				End If
			End If
		End If
		Return MyBase.ConvertTo(context, culture, value, destinationType)
	End Function

	''' <summary>
	''' Together with GetPropertiesSupported returning False, this keeps the grid from offering an
	''' expand box for the image's own properties.
	''' </summary>
	Public Overloads Overrides Function GetProperties(context As ITypeDescriptorContext, value As Object, attributes() As Attribute) As PropertyDescriptorCollection
		Return Nothing
	End Function

	Public Overloads Overrides Function GetPropertiesSupported(context As ITypeDescriptorContext) As Boolean
		Return False
	End Function
End Class
