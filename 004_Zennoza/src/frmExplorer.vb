' Declares the controls of one partial part of a Windows Form as event-bound fields, alongside
' grid settings and property-grid edit state that other parts of the class share, and releases the
' form's component container on disposal. Because the fields are Friend, code elsewhere in the
' same assembly can reach these toolbar buttons, menu commands and the tooltip directly.
Imports System.Web.Services.Description
Imports Zennoza.cGlobals

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmExplorer
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets any handler in this partial class attach through a Handles clause, and
    ''' assigning a new object to one of these fields moves the attached handlers to that object.
    ''' </summary>
    Friend WithEvents cmdMiniMaps1 As Crownwood.DotNetMagic.Menus.MenuCommand
    Friend WithEvents cmdMiniMaps2 As Crownwood.DotNetMagic.Menus.MenuCommand
    Friend WithEvents ToolTipMenu As System.Windows.Forms.ToolTip
    Friend WithEvents barUserMaps As DevComponents.DotNetBar.Bar
    Friend WithEvents btnUserMapsImport As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnUserMapsCenter As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnUserMapsUnload As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnCalibrationTool As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnLMapsCenterMap As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnLMapsOriginalZoom As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnLMapsUnload As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnLMapsMoveUp As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnLMapsMoveDown As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnLMapsMapLegend As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnLMapsUMaps As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnLMapsProperties As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnLMapsOpen As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnLMapsSave As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnLMapsDrawMapsTilesAreas As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnShowProjectInfo As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnProjectExpand As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnProjectCollapse As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnLMapsTransferMaps As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnUserMapsMoveUp As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnUserMapsMoveDown As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnTransferMXMobileMaps As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnImportMXMapMobileData As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnExportMXMobileData As DevComponents.DotNetBar.ButtonItem

#Region "Public Properties"
    Private p_GridSettings As cGridSettings
#End Region

#Region "Property Grid Edit"

    '-----Private Members-----
    Private pvPropertyGridEditActive As Boolean
    ''' <summary>
    ''' This field stays Nothing until some code assigns it, so any use must come after that
    ''' assignment.
    ''' </summary>
    Private pv_Expander As frmExplorer.cExpander
#End Region

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The disposing flag is True only for an explicit Dispose call, and managed components are
        ' released only then; the Nothing check covers a form whose container was never created.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' This runs in both cases so the base form still frees its own resources.
        MyBase.Dispose(disposing)
    End Sub

End Class
