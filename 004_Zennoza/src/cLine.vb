''' <summary>
''' A straight line on the map: a route (cRoute) for everything it does, except that printing it
''' keeps the whole grid of pages over its extent (cPrintDocument). No map object type of the
''' explorer creates one yet.
''' </summary>
Public Class cLine
    Inherits cRoute
End Class
