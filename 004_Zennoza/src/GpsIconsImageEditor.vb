Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design

''' <summary>
''' The drop-down editor of cPoint.PointImage: it hosts frmGpsIcons, which picks an internal or
''' custom GPS icon, browses for an image or clears it, and hands back the form's ImageProperty when
''' the form closes the drop-down.
''' </summary>
Public Class GpsIconsImageEditor
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.DropDown
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        If provider Is Nothing Then Return value
        Dim wfes As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
        If wfes Is Nothing Then Return value

        Dim f As New frmGpsIcons
        f.wfes = wfes
        f.ImageProperty = TryCast(value, Image)
        ImageEditor.PrepareImageBuffer(f.ImageProperty)
        ' Returns when frmGpsIcons closes the drop-down.
        wfes.DropDownControl(f)
        value = f.ImageProperty
        f.Dispose()
        Return value
    End Function
End Class
