Option Explicit On

Imports System.ComponentModel

''' <summary>
''' What the magnifier shows (cMapScreen.MagnifierType), as frmMain's magnifier reads it: 140 the
''' maps only, 141 all that is drawn on the map.
''' </summary>
Public Class MagnifierTypeList: Inherits StringConverter
	Private values() As String = New String() {Lang(140), Lang(141)}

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
