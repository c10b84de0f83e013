' Reads area outlines from an XML document and adds them to sketchDoc. LoadPages selects the layer
' nodes, then for each one builds a cArea from its point nodes. It returns False after logging a
' failure, and True otherwise, including when nothing is loaded.
Imports QResources
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Xml
Imports Zennoza.DravaRex
Imports System.XML.XPath
Imports System.Web

Partial Public Class frmAdvancedPrint
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Receives every loaded cArea, so it must be assigned before LoadPages runs.
    ''' </summary>
    Private sketchDoc As cLayer

    Private Function LoadPages(ByVal Xdoc As System.Xml.XmlDocument, ByVal ContentCrdSysId As Integer) As Boolean
        CursorUp(False, False)
        Dim Layers As XmlNodeList = Nothing
        Try
            Layers = Xdoc.SelectNodes(CoordFormat.points)
        Catch ex As System.Exception
            goPublic.LogError(CStr(goPublic.Script.method), CStr(goPublic.Script.error), CoordFormat.error, CoordFormat.source, CoordFormat.readLayers, ex.Message, "", False)
            Return False
        End Try
        ' A document with no matching nodes counts as a successful load.
        If Layers Is Nothing Then Return True
        If Layers.Count < 1 Then Return True
        ' Content in a coordinate system other than the map screen's is not loaded. The user is
        ' warned, yet the result is still True.
        If ContentCrdSysId <> goPublic.MapScreen.CrdSysId Then
            Dim msg As String = goPublic.GetCoordSysName(QuoVersion.coordSystems & ContentCrdSysId.ToString & ConcatLangID & goPublic.Settings.Language)
            MessageBox.Show(goPublic.GetLanguageValue(1694, msg, "", "", "", "", "", ""), CStr(goPublic.Script.method + goPublic.GetLanguageValue(1639, "", "", "", "", "", "", "")), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return True
        End If

        Try
            For Each LayerItem As XmlNode In Layers
                ' A missing attribute makes .Value throw, which the Catch below reports as False.
                ' Areas added before the failure stay in sketchDoc.
                Dim Title As String = LayerItem.Attributes(CoordFormat.positionType).Value
                Dim AreaVisible As Boolean = goPublic.ConvertToBoolean(LayerItem.Attributes(FileFormat.baseMap).Value, True)
                Dim Area As New cArea(Title, CoordFormat.order, AreaVisible, True, True, True, False, goPublic.GetLanguageValue(1209, "", "", "", "", "", "", ""), 1, Color.Black, 0, "", 4, Color.White, 0, Color.Black, 220, "", Color.Black, True, True)

                Dim Nodes As XmlNodeList = LayerItem.SelectNodes(CoordFormat.types)
                For Each Subitem As XmlNode In Nodes
                    Dim order As String = Subitem.Attributes(Labels.shapeName).Value
                    Dim lat As Double = Val(Subitem.Attributes(Labels.shapeType).Value)
                    Dim lon As Double = Val(Subitem.Attributes(CoordFormat.version).Value)
                    ' Val parses only the leading numeric text, so "12.5abc" gives 12.5 and "abc"
                    ' gives 0 rather than an error.
                    Dim x As Double = Val(Subitem.Attributes(CoordFormat.coordSystem).Value)
                    Dim y As Double = Val(Subitem.Attributes(CoordFormat.coordY).Value)
                    ' Points are built from x and y only, with a z of 0.0.
                    Dim pt As New cPoint(x, y, 0.0, True)
                    pt.Name = order
                    Area.Points.Add(pt)
                Next
                ' Runs after every point has been added, so it sees the full point list.
                Area.PrepareBounds()
                sketchDoc.MapObjects.Add(Area)
            Next
        Catch ex As System.Exception
            goPublic.LogError(CStr(goPublic.Script.method), CStr(goPublic.Script.error), CoordFormat.error, CoordFormat.source, CoordFormat.readAreas, ex.Message, "", False)
            Return False
        End Try
        Return True
    End Function

End Class
