' Declares the private state of a designer-generated Windows Forms form: group and layer
' references, page and document sizes, a run of Single margin and offset values, X and Y page
' scales, and list and flag fields.
Imports DevComponents.DotNetBar.Controls
Imports GTIntersect.frmIntersectionEdit

Imports GTIntersect

Imports QuoData

Imports Zennoza.modGPSRoutines
Imports System.Drawing.Printing
Imports VeldaRix
Imports QuareRo
Imports QuoData.modData
Imports qs = VeldaRix

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmAdvancedPrint
    Inherits System.Windows.Forms.Form

#Region " Controls "

#End Region

#Region " Fields "

    ''' <summary>
    ''' Reference fields start as Nothing, so they must be assigned before any member is read
    ''' through them.
    ''' </summary>
    Private mGroup As cGroup
    Private mLayer As cLayer

    Private Overlap As Integer
    ''' <summary>
    ''' ArrayList stores items as Object, so each item read back needs a cast before typed use.
    ''' </summary>
    Private Pagesx As ArrayList

    Private DocHeight As Integer
    Private DocWidth As Integer
    Private xnumber As Integer

    Private cprect As Boolean

    Private ival As Single
    Private jvaltop As Single

    Private jval As Single

    Private jvalLeftMargin As Single

    Private jvalRight As Single
    Private jvalBottom As Single
    Private jvalTopMargin As Single
    Private jvalRightMargin As Single
    Private jvalBottomMargin As Single
    Private jvalHeader As Single

    Private PageScaleX As Double
    Private PageScaleY As Double

    Private clickedItemIndex As Integer
    Private dragItems As ArrayList

    ''' <summary>
    ''' Boolean fields start as False and Integer fields start at zero until assigned.
    ''' </summary>
    Private HasAutoDisp As Boolean
    Private AutoDispStart As Boolean

#End Region

#Region " Event Members "

#End Region


End Class
