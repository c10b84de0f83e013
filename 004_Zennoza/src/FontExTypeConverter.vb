Option Explicit On

Imports System.ComponentModel

''' <summary>
''' The label and grid fonts (LabelFont, OSGridTextFont): shown and typed as one text, name and size
''' (for example "Tahoma, 8.25pt"), or chosen in the font dialog. The objects store a font as its
''' name, size and one style, so it isn't opened into its single members in the grid.
''' </summary>
Public Class FontExTypeConverter: Inherits FontConverter

	Public Overloads Overrides Function GetProperties(context As ITypeDescriptorContext, value As Object, attributes() As Attribute) As PropertyDescriptorCollection
		Return Nothing
	End Function

	Public Overloads Overrides Function GetPropertiesSupported(context As ITypeDescriptorContext) As Boolean
		Return False
	End Function
End Class
