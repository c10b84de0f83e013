Option Explicit On

Imports System.ComponentModel

''' <summary>
''' The cursor of the map (cMapScreen.MouseCursor), as frmMain.SetMapScreenMouseCursor reads it:
''' 137 the default arrow, 138 a cross, 139 the program's own cursor.
''' </summary>
Public Class MouseCursorList: Inherits StringConverter
	Private values() As String = New String() {Lang(137), Lang(138), Lang(139)}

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
