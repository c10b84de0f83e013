Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design

''' <summary>
''' The drop-down editor of cMapScreen.MapBrightness: it hosts frmBrightness with its track bar at
''' the current value and hands back the form's BarValue when the form closes the drop-down.
''' </summary>
Public Class BrightnessEditor
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.DropDown
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        If provider Is Nothing Then Return value
        Dim wfes As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
        If wfes Is Nothing Then Return value

        Dim f As New frmBrightness
        f.wfes = wfes
        f.BarValue = CInt(value)
        f.trkBright.Value = f.BarValue
        ' Returns when frmBrightness closes the drop-down (on releasing the track bar).
        wfes.DropDownControl(f)
        value = f.BarValue
        f.Dispose()
        Return value
    End Function
End Class
