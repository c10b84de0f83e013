Option Strict Off
Option Explicit On

Imports System.Drawing.Printing

' The form has one print document, printDoc (frmAdvancedPrint.PagesControls.Designer.vb), whose PrintPage event prints the
' pages. The form's files reach it as PrintDocument (created in FormLoad_Print, disposed on close),
' PrintDocument1, NewCfg and ActivePrinter (printer and page settings), and through GetPrintDocument /
' SetPrintDocument (print preview, print and page-setup dialogs): each name is that one document.
Partial Public Class frmAdvancedPrint

    Private Property PrintDocument() As PrintDocument
        Get
            Return printDoc
        End Get
        Set(ByVal value As PrintDocument)
            printDoc = value
        End Set
    End Property

    Private ReadOnly Property PrintDocument1() As PrintDocument
        Get
            Return printDoc
        End Get
    End Property

    Private ReadOnly Property NewCfg() As PrintDocument
        Get
            Return printDoc
        End Get
    End Property

    Private ReadOnly Property ActivePrinter() As PrintDocument
        Get
            Return printDoc
        End Get
    End Property

    Private Function GetPrintDocument() As PrintDocument
        Return printDoc
    End Function

    ''' <summary>Takes the document that the print dialog hands back as the form's print document.</summary>
    Private Sub SetPrintDocument(ByVal Document As PrintDocument)
        printDoc = Document
    End Sub

    ''' <summary>CDouble(x) in frmAdvancedPrint.PageAreasAndPrint.vb: the value as a Double (CDbl).</summary>
    Private Shared Function CDouble(ByVal Value As Object) As Double
        Return CDbl(Value)
    End Function

End Class
