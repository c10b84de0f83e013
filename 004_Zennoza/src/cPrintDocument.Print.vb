Imports System.Drawing.Printing

Partial Public Class cPrintDocument

  ''' <summary>
  ''' The document's controller while the preview control has put its own on the document.
  ''' </summary>
  Private m_OwnPrintController As PrintController = Nothing

  ''' <summary>
  ''' Each run of the document starts at its first page. The preview control runs the document again
  ''' whenever it rebuilds its pages (under Mono on every zoom step).
  ''' </summary>
  Private Sub p_PrintDoc_BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs) Handles p_PrintDoc.BeginPrint
    m_PrintCounter = 0
  End Sub

End Class
