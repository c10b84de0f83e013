Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design

''' <summary>
''' The drop-down editor of the Note properties: it hosts frmNote with the note in its text box and
''' hands back the text it holds when the form closes the drop-down.
''' </summary>
Public Class NoteEditor
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.DropDown
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        If provider Is Nothing Then Return value
        Dim wfes As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
        If wfes Is Nothing Then Return value

        Dim f As New frmNote
        f.wfes = wfes
        f.txtNote.Text = CStr(value)
        ' Returns when frmNote closes the drop-down.
        wfes.DropDownControl(f)
        value = f.txtNote.Text
        f.Dispose()
        Return value
    End Function
End Class
