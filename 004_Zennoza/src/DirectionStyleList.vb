Option Explicit On

Imports System.ComponentModel

''' <summary>
''' How the direction of a route, track or area is shown, as StringToDirectionStyle reads it: 188
''' none, 189 an arrow at the end of the line, 190 an arrow at the end of each leg.
''' </summary>
Public Class DirectionStyleList: Inherits StringConverter
	Private values() As String = New String() {Lang(188), Lang(189), Lang(190)}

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
