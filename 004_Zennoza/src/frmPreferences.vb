' Designer-managed part of a preferences form: it declares the form's controls and a component
' container, and its Dispose override releases that container before the base form's own disposal.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmPreferences
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Disposal happens only on an explicit Dispose call, not from a finalizer, where managed
        ' objects may already be collected; a container that is still Nothing is skipped.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base disposal runs in both cases, so the form's own resources are always released.
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Container whose contents are disposed together with the form; it may remain Nothing.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind directly to these controls' events.
    ''' </summary>
    Friend WithEvents toolTip As System.Windows.Forms.ToolTip
    Friend WithEvents btnBrowsePluginsFolder As System.Windows.Forms.Button
    Friend WithEvents cmbSmoothingP As System.Windows.Forms.ComboBox
    Friend WithEvents lbPlugins As System.Windows.Forms.Label
    Friend WithEvents tabStartup As Crownwood.DotNetMagic2005.Controls.TabPage
    Friend WithEvents treeStartup As Crownwood.DotNetMagic2005.Controls.TreeControl
    Friend WithEvents lbApplicationProfile As System.Windows.Forms.Label
    Friend WithEvents cmbApplicationProfile As System.Windows.Forms.ComboBox
    Friend WithEvents gbTempDownloadFolder As System.Windows.Forms.GroupBox
    Friend WithEvents lbTempDownloadFolder As System.Windows.Forms.Label
    Friend WithEvents btnBrowseTempDownloadFolder As System.Windows.Forms.Button
    Friend WithEvents btnClearTempDownloadFolder As System.Windows.Forms.Button
    Friend WithEvents chkCreateProjectBakFile As System.Windows.Forms.CheckBox
    Friend WithEvents chkDeleteProjectsBakFiles As System.Windows.Forms.CheckBox
    Friend WithEvents btnClearMapBuffer As System.Windows.Forms.Button
    Friend WithEvents chkGoogleEarthStartAtStartup As System.Windows.Forms.CheckBox
    Friend WithEvents chkDrawGradeConsideredAsLevelOnProfile As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Both flags start as False until code sets them.
    ''' </summary>
    Private mAllowRadioChecked As Boolean
    Private mDoNotResetChkState As Boolean

End Class
