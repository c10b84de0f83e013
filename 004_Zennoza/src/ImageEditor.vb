Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design

''' <summary>
''' The drop-down editor of the TreeImage properties: it hosts frmImage, which browses for an image
''' or clears it, and hands back the form's ImageProperty when the form closes the drop-down.
''' </summary>
Public Class ImageEditor
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.DropDown
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        If provider Is Nothing Then Return value
        Dim wfes As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
        If wfes Is Nothing Then Return value

        Dim f As New frmImage
        f.wfes = wfes
        f.ImageProperty = TryCast(value, Image)
        PrepareImageBuffer(f.ImageProperty)
        ' Returns when frmImage closes the drop-down.
        wfes.DropDownControl(f)
        value = f.ImageProperty
        f.Dispose()
        Return value
    End Function

    ''' <summary>
    ''' The image properties take the stored bytes and the tag from ImageBytes and ImagePropertyTag
    ''' when they are set. The forms fill both for a new image; for an image that stays they are
    ''' filled here from the image itself (its tag, and its pixels as PNG).
    ''' </summary>
    Friend Shared Sub PrepareImageBuffer(ByVal img As Image)
        ImagePropertyTag = Nothing
        ImageBytes = Nothing
        If img Is Nothing Then Exit Sub
        If img.Tag IsNot Nothing Then ImagePropertyTag = CStr(img.Tag)
        Using ms As New IO.MemoryStream
            img.Save(ms, Imaging.ImageFormat.Png)
            ImageBytes = ms.ToArray
        End Using
    End Sub
End Class
