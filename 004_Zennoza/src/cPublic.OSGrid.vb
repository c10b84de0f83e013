' Provides two map-rendering helpers for cPublic. The first reads an XML configuration and picks a
' resolution value for a coordinate system and zoom. The second paints a grid overlay onto a
' Graphics surface as edge ticks, full lines and labels. The lookup stands alone and reports
' failure by logging and returning -1. The drawing routine takes minor and major spacings from the
' zoom and snaps the visible world rectangle to major multiples. It then draws ticks, lines and
' labels in that order, so labels sit on top, taking label text from WorldConverter.DisplayConvert
' and styling from shared MapScreen settings.
Imports System
Imports System.Xml
Imports System.Data
Imports System.Data.SQLite
Imports System.Math
Imports System.Net.WebRequestMethods
Imports Microsoft.VisualBasic.Logging
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Win32.Registry
Imports System.Runtime.InteropServices
Imports DotNetMagic2005.Barcode
Imports DotNetMagic2005.Charting
Imports Brejc.Geometry
Imports Brejc.CadLibrary
Imports Brejc.GpsLibrary
Imports Brejc.WinControls
Imports QuoMtp
Imports QuareRo
Imports Pixtwix
Imports Microsoft.Web
Imports SevenZip
Imports VeldaRix
Imports GeoMag70
Imports Zennoza.QuoteClass
Imports QResources.My.Resources

Partial Public Class cPublic

    ' SCRIPT OBJECT

    Public Function GetDmtResolutionForShadedRelief(ByVal CrdSysId As Integer, ByVal ZoomFactor As Double, Optional ByRef RoundDigits As Integer = -1) As Double
   
        ' Returns the resolution of the first configuration node for CrdSysId whose inclusive
        ' from/to range contains ZoomFactor. RoundDigits is written only when that node carries
        ' the digits attribute; otherwise the caller's value stays. Every failure, including no
        ' match, yields -1, so callers must treat -1 as no result.
        Try
   
            ' The configuration path sits in the application data folder, and
            ' CreateApplicationData runs with that path on every call, always before the document
            ' is loaded.
            Dim ConfigFile As String = ApplicationDataFolder() & qr(qm.Y8qv0BsRB)
            CreateApplicationData(ConfigFile, qr(qm.IQYqKJmGK))

            Dim ShadedReliefConfig As XmlDocument = Nothing
            Dim ParentName As String = ""
            ' Load failure has its own handler so the log records the configuration file path
            ' rather than the zoom factor; it returns -1 without reaching the node search.
            Try
                ShadedReliefConfig = New XmlDocument()
                ShadedReliefConfig.Load(ConfigFile)
            Catch ex As Exception
                LogError(Script.Description, Script.Name,
                         qr(qm.UaWoP7OXh), "", "", ex.Message, ConfigFile, False)
                Return -1
            End Try

            ' The XPath is assembled around the coordinate-system id, so only nodes belonging to
            ' CrdSysId are searched.
            Dim xpath As String = qr(qm.bnMXvADIg) & CrdSysId.ToString & qr(qm.Je_SUz0WY)
            Dim parentNodes As XmlNodeList = ShadedReliefConfig.SelectNodes(xpath)


            ' Nodes are tested in document order and the first match returns, so overlapping
            ' ranges resolve to the earlier node: with ranges 0–5 and 5–20, ZoomFactor 5 picks the
            ' first. Val turns a non-numeric attribute into 0. A missing from, to or resolution
            ' attribute makes .Value throw, which the outer handler logs before returning -1.
            For Each bn As XmlNode In parentNodes
       
                Dim zFrom As Double = Val(bn.Attributes(qr(qm.Rt3e7xmNK)).Value)
                Dim ZTo As Double = Val(bn.Attributes(qr(qm.Y4B4l6UfY)).Value)
                Dim dResolution As Double = Val(bn.Attributes(qr(qm.HgB7ajmzj)).Value)

                If (ZoomFactor >= zFrom And ZoomFactor <= ZTo) Then
                    If bn.Attributes(qr(qm.Nz8zpUFB7)) IsNot Nothing Then
                        RoundDigits = CInt(Val(bn.Attributes(qr(qm.VMKm5KFpS)).Value))
                    End If
                    Return dResolution
                End If
               
            Next
       
            ' Reached when no node covers ZoomFactor, including when the XPath selected no nodes
            ' at all.
            Return -1

        Catch ex As Exception
            LogError(Script.Description, Script.Name,
                     qr(qm.Kinx68HKb), "", "", ex.Message, ZoomFactor.ToString(), False)
            Return -1
        End Try

    End Function

  

    Public Sub DrawOSGrid(ByVal ZoomFactor As Double, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, Xpix As Integer, Ypix As Integer, g As Graphics)

        ' Spacings come from the zoom in world units per pixel. Below 15 gives minor 100 and major
        ' 1000, 15 to 100 gives 1000 and 10000, and above 100 gives 10000 and 100000. The major
        ' spacing later also selects the labelling branch.
        Dim GridLineMinor As Double = 0
        Dim GridLineMajor As Double = 0
        Select Case ZoomFactor
            Case Is < 15
                GridLineMinor = 100
                GridLineMajor = 1000
            Case 15 To 100
                GridLineMinor = 1000
                GridLineMajor = 10000
            Case Is > 100
                GridLineMinor = 10000
                GridLineMajor = 100000
        End Select

        ' The visible range is widened outward to whole major multiples so partly visible lines
        ' and labels still get drawn. For example, major 1000 with X1 523400 and X2 529700 gives
        ' GridX1 523000 and GridX2 530000.
        Dim GridX1 As Double = Floor(X1 / GridLineMajor) * GridLineMajor
        Dim GridY1 As Double = Floor(Y1 / GridLineMajor) * GridLineMajor
        Dim GridX2 As Double = Floor(X2 / GridLineMajor) * GridLineMajor + GridLineMajor
        Dim GridY2 As Double = Floor(Y2 / GridLineMajor) * GridLineMajor + GridLineMajor
        ' Bounds are clamped to 0..700000 horizontally and 0..1300000 vertically, so no grid is
        ' drawn outside that extent.
        If (GridX1 < 0) Then GridX1 = 0
        If (GridX2 > 700000) Then GridX2 = 700000
        If (GridY1 < 0) Then GridY1 = 0
        If (GridY2 > 1300000) Then GridY2 = 1300000


        ' linie siatki
        If MapScreen.OSGridLineWidthS > 0 Then
            ' Minor spacing appears only as 6-pixel ticks along all four edges, not as full lines.
            ' Screen x is (X - X1) / ZoomFactor: with X1 523400 and zoom 10, X 524000 lands at 60
            ' px.
            Dim GridPen As Pen = New Pen(MapScreen.OSGridLineColorS, MapScreen.OSGridLineWidthS)
            For X As Double = GridX1 To GridX2 Step GridLineMinor
                Dim x1pix As Single = Round((X - X1) / ZoomFactor, 2)
                g.DrawLine(GridPen, x1pix, 0, x1pix, 5)
                g.DrawLine(GridPen, x1pix, Ypix - 6, x1pix, Ypix - 1)
            Next X
            For Y As Double = GridY1 To GridY2 Step GridLineMinor
                ' Y is measured down from Y2, the top edge, because screen y grows downward.
                ' ZoomFactor is divided by ZoomCorrectionY, so vertical pixel distances are
                ' multiplied by that correction.
                Dim y1pix As Single = Round((Y2 - Y) / (ZoomFactor / MapScreen.ZoomCorrectionY), 2)
                g.DrawLine(GridPen, 0, y1pix, 5, y1pix)
                g.DrawLine(GridPen, Xpix - 6, y1pix, Xpix - 1, y1pix)
            Next Y
            ' Each pen is disposed after its loops because GDI+ pens hold unmanaged resources.
            GridPen.Dispose()
            GridPen = Nothing
        End If
        If MapScreen.OSGridLineWidthL > 0 Then
            ' Major lines span the full width or height and are drawn after the ticks, so they
            ' overlay them.
            Dim GridPen As Pen = New Pen(MapScreen.OSGridLineColorL, MapScreen.OSGridLineWidthL)
            For X As Double = GridX1 To GridX2 Step GridLineMajor
                Dim x1pix As Single = Round((X - X1) / ZoomFactor, 2)
                g.DrawLine(GridPen, x1pix, 0, x1pix, Ypix)
            Next X
            For Y As Double = GridY1 To GridY2 Step GridLineMajor
                Dim y1pix As Single = Round((Y2 - Y) / (ZoomFactor / MapScreen.ZoomCorrectionY), 2)
                g.DrawLine(GridPen, 0, y1pix, Xpix, y1pix)
            Next Y
            GridPen.Dispose()
            GridPen = Nothing
        End If

        ' podpisy siatki
        Dim RepresentationX As String = ""
        Dim RepresentationY As String = ""
        Dim mForeBrush As New SolidBrush(MapScreen.OSGridTextColor)
        ' Background alpha is 255 minus the configured transparency, so a transparency of 0 gives
        ' an opaque label box.
        Dim mBackBrush As New SolidBrush(Color.FromArgb(255 - MapScreen.OSGridTextBgndTransparency, MapScreen.OSGridTextBgndColor.R, MapScreen.OSGridTextBgndColor.G, MapScreen.OSGridTextBgndColor.B))

        Select Case GridLineMajor
            Case 1000
                ' na górze i dole
                For X As Double = GridX1 + GridLineMajor / 2 To GridX2 Step GridLineMajor
                    Dim x1pix As Single = Round((X - (GridLineMajor / 2) - X1) / ZoomFactor, 2)
                    Dim y1pix As Single = 20
                    Dim y2pix As Single = Ypix - 20
                    If WorldConverter.DisplayConvert(800, 801, X, (GridY1 + GridY2) / 2, RepresentationX, RepresentationY) Then
                        If (RepresentationY = "" And RepresentationX <> "") Then
                            ' The X text is split on a resource separator, and the first two
                            ' characters of the second field label each vertical line. The label
                            ' is drawn 20 px from the top and bottom over a background box sized
                            ' by MeasureString.
                            Dim MyStrings() As String = Split(RepresentationX, qr(qm.jLCgSAfXP))
                            Dim RepLine1 As String = MyStrings.GetValue(1).Substring(0, 2)
                            Dim SizeF As SizeF = g.MeasureString(RepLine1, MapScreen.OSGridTextFont)
                            Dim rectF1 As New RectangleF(x1pix - SizeF.Width / 2, y1pix - SizeF.Height / 2, SizeF.Width, SizeF.Height)
                            g.FillRectangle(mBackBrush, rectF1)
                            g.DrawString(RepLine1, MapScreen.OSGridTextFont, mForeBrush, x1pix - SizeF.Width / 2, y1pix - SizeF.Height / 2)
                            Dim rectF2 As New RectangleF(x1pix - SizeF.Width / 2, y2pix - SizeF.Height / 2, SizeF.Width, SizeF.Height)
                            g.FillRectangle(mBackBrush, rectF2)
                            g.DrawString(RepLine1, MapScreen.OSGridTextFont, mForeBrush, x1pix - SizeF.Width / 2, y2pix - SizeF.Height / 2)
                        End If
                    End If
                Next X
                ' Horizontal lines use the same scheme, but x1pix here holds the vertical pixel
                ' and y1pix/y2pix the horizontal positions 20 px from the left and right edges.
                For Y As Double = GridY1 + GridLineMajor / 2 To GridY2 Step GridLineMajor
                    Dim x1pix As Single = Round((Y2 - (Y - GridLineMajor / 2)) / (ZoomFactor / MapScreen.ZoomCorrectionY), 2)
                    Dim y1pix As Single = 20
                    Dim y2pix As Single = Xpix - 20
                    If WorldConverter.DisplayConvert(800, 801, (GridX1 + GridX2) / 2, Y, RepresentationX, RepresentationY) Then
                        If (RepresentationY = "" And RepresentationX <> "") Then
                            Dim MyStrings() As String = Split(RepresentationX, qr(qm.jLCgSAfXP))
                            ' The first two characters of the third split field give the text for
                            ' horizontal lines.
                            Dim RepLine1 As String = MyStrings.GetValue(2).Substring(0, 2)
                            Dim SizeF As SizeF = g.MeasureString(RepLine1, MapScreen.OSGridTextFont)
                            Dim rectF1 As New RectangleF(y1pix - SizeF.Width / 2, x1pix - SizeF.Height / 2, SizeF.Width, SizeF.Height)
                            g.FillRectangle(mBackBrush, rectF1)
                            g.DrawString(RepLine1, MapScreen.OSGridTextFont, mForeBrush, y1pix - SizeF.Width / 2, x1pix - SizeF.Height / 2)
                            Dim rectF2 As New RectangleF(y2pix - SizeF.Width / 2, x1pix - SizeF.Height / 2, SizeF.Width, SizeF.Height)
                            g.FillRectangle(mBackBrush, rectF2)
                            g.DrawString(RepLine1, MapScreen.OSGridTextFont, mForeBrush, y2pix - SizeF.Width / 2, x1pix - SizeF.Height / 2)
                        End If
                    End If
                Next Y
            Case 10000
                ' na górze i dole
                For X As Double = GridX1 + GridLineMajor / 2 To GridX2 Step GridLineMajor
                    Dim x1pix As Single = Round((X - (GridLineMajor / 2) - X1) / ZoomFactor, 2)
                    Dim y1pix As Single = 20
                    Dim y2pix As Single = Ypix - 20
                    If WorldConverter.DisplayConvert(800, 801, X, (GridY1 + GridY2) / 2, RepresentationX, RepresentationY) Then
                        If (RepresentationY = "" And RepresentationX <> "") Then
                            Dim MyStrings() As String = Split(RepresentationX, qr(qm.jLCgSAfXP))
                            ' At this spacing only the first character of the second field is
                            ' shown, one character fewer than in the 1000 case.
                            Dim RepLine1 As String = MyStrings.GetValue(1).Substring(0, 1)
                            Dim SizeF As SizeF = g.MeasureString(RepLine1, MapScreen.OSGridTextFont)
                            Dim rectF1 As New RectangleF(x1pix - SizeF.Width / 2, y1pix - SizeF.Height / 2, SizeF.Width, SizeF.Height)
                            g.FillRectangle(mBackBrush, rectF1)
                            g.DrawString(RepLine1, MapScreen.OSGridTextFont, mForeBrush, x1pix - SizeF.Width / 2, y1pix - SizeF.Height / 2)
                            Dim rectF2 As New RectangleF(x1pix - SizeF.Width / 2, y2pix - SizeF.Height / 2, SizeF.Width, SizeF.Height)
                            g.FillRectangle(mBackBrush, rectF2)
                            g.DrawString(RepLine1, MapScreen.OSGridTextFont, mForeBrush, x1pix - SizeF.Width / 2, y2pix - SizeF.Height / 2)
                        End If
                    End If
                Next X
                For Y As Double = GridY1 + GridLineMajor / 2 To GridY2 Step GridLineMajor
                    Dim x1pix As Single = Round((Y2 - (Y - GridLineMajor / 2)) / (ZoomFactor / MapScreen.ZoomCorrectionY), 2)
                    Dim y1pix As Single = 20
                    Dim y2pix As Single = Xpix - 20
                    If WorldConverter.DisplayConvert(800, 801, (GridX1 + GridX2) / 2, Y, RepresentationX, RepresentationY) Then
                        If (RepresentationY = "" And RepresentationX <> "") Then
                            Dim MyStrings() As String = Split(RepresentationX, qr(qm.jLCgSAfXP))
                            ' Horizontal lines likewise take just the first character of the third
                            ' field.
                            Dim RepLine1 As String = MyStrings.GetValue(2).Substring(0, 1)
                            Dim SizeF As SizeF = g.MeasureString(RepLine1, MapScreen.OSGridTextFont)
                            Dim rectF1 As New RectangleF(y1pix - SizeF.Width / 2, x1pix - SizeF.Height / 2, SizeF.Width, SizeF.Height)
                            g.FillRectangle(mBackBrush, rectF1)
                            g.DrawString(RepLine1, MapScreen.OSGridTextFont, mForeBrush, y1pix - SizeF.Width / 2, x1pix - SizeF.Height / 2)
                            Dim rectF2 As New RectangleF(y2pix - SizeF.Width / 2, x1pix - SizeF.Height / 2, SizeF.Width, SizeF.Height)
                            g.FillRectangle(mBackBrush, rectF2)
                            g.DrawString(RepLine1, MapScreen.OSGridTextFont, mForeBrush, y2pix - SizeF.Width / 2, x1pix - SizeF.Height / 2)
                        End If
                    End If
                Next Y
            Case 100000
                ' At the coarsest spacing each square is labelled once at its centre with the
                ' whole first split field. Both coordinates of the centre are converted together,
                ' rather than labelling along the edges.
                For X As Double = GridX1 + GridLineMajor / 2 To GridX2 Step GridLineMajor
                    For Y As Double = GridY1 + GridLineMajor / 2 To GridY2 Step GridLineMajor
                        If WorldConverter.DisplayConvert(800, 801, X, Y, RepresentationX, RepresentationY) Then
                            If (RepresentationY = "" And RepresentationX <> "") Then
                                Dim RepLine As String = Split(RepresentationX, qr(qm.jLCgSAfXP)).GetValue(0)
                                Dim x1pix As Single = Round((X - X1) / ZoomFactor, 2)
                                Dim y1pix As Single = Round((Y2 - Y) / (ZoomFactor / MapScreen.ZoomCorrectionY), 2)
                                Dim SizeF As SizeF = g.MeasureString(RepLine, MapScreen.OSGridTextFont)
                                Dim rectF1 As New RectangleF(x1pix - SizeF.Width / 2, y1pix - SizeF.Height / 2, SizeF.Width, SizeF.Height)
                                g.FillRectangle(mBackBrush, rectF1)
                                g.DrawString(RepLine, MapScreen.OSGridTextFont, mForeBrush, x1pix - SizeF.Width / 2, y1pix - SizeF.Height / 2)
                            End If
                        End If
                    Next Y
                Next X
        End Select
        ' The brushes are released only after the Select, since every labelling branch shares
        ' them.
        mForeBrush.Dispose()
        mForeBrush = Nothing
        mBackBrush.Dispose()
        mBackBrush = Nothing
    End Sub

   
End Class
