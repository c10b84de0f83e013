' Declares the designer-managed half of a form that hosts a WebBrowser inside a panel, with a
' toolbar of command buttons and separators and two status panels. It also holds private state for
' an SQLite connection and the table, record, search, sort and filter the form works with. The
' controls are declared WithEvents so that handlers elsewhere in the partial class can attach with
' Handles clauses. Dispose releases the designer's component container before the base form cleans
' up.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmDatabase
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents wbView As System.Windows.Forms.WebBrowser
    Friend WithEvents pnlWeb As System.Windows.Forms.Panel
    Friend WithEvents btnExport As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents btnInfo As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents btnSave As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents btnPrintPreview As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents btnPrint As Crownwood.DotNetMagic.Controls.Command.ButtonCommand
    Friend WithEvents tbarBrowser As Crownwood.DotNetMagic.Controls.ToolControl
    Friend WithEvents SeparatorCommand1 As Crownwood.DotNetMagic.Controls.Command.SeparatorCommand
    Friend WithEvents SeparatorCommand2 As Crownwood.DotNetMagic.Controls.Command.SeparatorCommand
    Friend WithEvents sbarNew As Crownwood.DotNetMagic.Controls.StatusPanel
    Friend WithEvents sbarSearch As Crownwood.DotNetMagic.Controls.StatusPanel
    Friend WithEvents SeparatorCommand3 As Crownwood.DotNetMagic.Controls.Command.SeparatorCommand
    Friend WithEvents SeparatorCommand4 As Crownwood.DotNetMagic.Controls.Command.SeparatorCommand
    Friend WithEvents SeparatorCommand5 As Crownwood.DotNetMagic.Controls.Command.SeparatorCommand
    Friend WithEvents SeparatorCommand6 As Crownwood.DotNetMagic.Controls.Command.SeparatorCommand
    Friend WithEvents SeparatorCommand7 As Crownwood.DotNetMagic.Controls.Command.SeparatorCommand

    Private mConnection As SQLite.SQLiteConnection
    Private mIsOpen As Boolean
    Private mTableName As String
    Private mCurrentId As Integer
    Private mGroup As cGroup
    Private mLayer As cLayer
    Private mWpts As cWpts
    Private mIsBusy As Boolean
    Private mColumns As ArrayList
    Private mGridSettings As cGridSettings
    Private mGridInitialised As Boolean
    Private mPopupMenu As Crownwood.DotNetMagic.Menus.PopupMenu
    Private mIsSearching As Boolean
    Private mSearchText As String
    Private mSortColumn As String
    Private mFilter As String

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' AndAlso short-circuits, so components is touched only when disposing is True and the
        ' container exists. On the finalizer path (disposing False), managed objects are left
        ' alone, and a form with no designer components skips this step.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs on both paths, so the base Form always releases its own resources, and does so
        ' after the child components.
        MyBase.Dispose(disposing)
    End Sub
End Class
