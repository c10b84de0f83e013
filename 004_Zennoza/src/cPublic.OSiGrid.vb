' Draws a square coordinate grid over a map view onto a supplied Graphics surface in three passes
' that share the same snapped bounds. World coordinates become pixels by dividing their offset
' from the view's left edge (X1) or top edge (Y2) by ZoomFactor, and the vertical axis is also
' scaled by MapScreen.ZoomCorrectionY. Fine intervals get only short edge ticks and main intervals
' get full-length lines. Text labels from WorldConverter.DisplayConvert are then painted on filled
' boxes. Pens, brushes, colours and the font all come from MapScreen settings, and a line width of
' zero turns that line layer off.
Imports System.Drawing.Drawing2D
Imports System.Data.SQLite
Imports System.Runtime.InteropServices
Imports DotNetMagic.Controls
Imports DravaRex.cEnum

Partial Public Class cPublic
    ''' <summary>
    ''' X1..X2 and Y1..Y2 are the visible world range, Xpix and Ypix the surface size in pixels, and
    ''' ZoomFactor the world units per pixel, as the divisions below show.
    ''' </summary>
    Public Sub DrawOSiGrid(ByVal ZoomFactor As Double, ByVal X1 As Double, ByVal Y1 As Double, _
                           ByVal X2 As Double, ByVal Y2 As Double, ByVal Xpix As Integer, _
                           ByVal Ypix As Integer, ByVal g As System.Drawing.Graphics)
        Dim IntervalSec, IntervalMain As Double
        ' Picks a fine and a main spacing ten times apart from the zoom band. For example,
        ' ZoomFactor 50 gives 1000 and 10000, and exactly 15 or 100 fall in the middle band.
        Select Case ZoomFactor
            Case Is < 15
                IntervalSec = 100
                IntervalMain = 1000
            Case 15 To 100
                IntervalSec = 1000
                IntervalMain = 10000
            Case Is > 100
                IntervalSec = 10000
                IntervalMain = 100000
        End Select
        Dim X, Y, Xmax, Ymax As Double
        ' Snaps the start down to a main-interval multiple and the end to one interval past the
        ' snapped end, so lines begin off-screen. For example, X1 12345 and X2 18765 at interval
        ' 1000 give X 12000 and Xmax 19000.
        X = Math.Floor(X1 / IntervalMain) * IntervalMain
        Y = Math.Floor(Y1 / IntervalMain) * IntervalMain
        Xmax = Math.Floor(X2 / IntervalMain) * IntervalMain + IntervalMain
        Ymax = Math.Floor(Y2 / IntervalMain) * IntervalMain + IntervalMain
        ' Keeps the grid inside 0 to 500000 on both axes, so nothing is drawn outside that range
        ' whatever the view.
        If X < 0 Then X = 0
        If Xmax > 500000 Then Xmax = 500000
        If Y < 0 Then Y = 0
        If Ymax > 500000 Then Ymax = 500000
        ' The fine layer draws only ticks at the four edges, not lines across the map.
        If MapScreen.OSGridLineWidthS > 0 Then
            Dim Pen As New Pen(MapScreen.OSGridLineColorS, MapScreen.OSGridLineWidthS)
            For XX As Double = X To Xmax Step IntervalSec
                ' With X1 12345 and ZoomFactor 10, XX 12000 lands at -34.5, just off the left
                ' edge, which is harmless.
                Dim xpos As Single = Math.Round((XX - X1) / ZoomFactor, 2)
                g.DrawLine(Pen, xpos, 0.0F, xpos, 5.0F)
                ' The bottom tick spans Ypix-6 to Ypix-1 so it stays inside the last pixel row.
                g.DrawLine(Pen, xpos, Ypix - 6, xpos, Ypix - 1)
            Next XX
            For YY As Double = Y To Ymax Step IntervalSec
                ' Screen Y grows downward while world Y grows upward, so the offset is taken from
                ' the top edge Y2. With ZoomCorrectionY 1, Y2 50000, YY 49000 and ZoomFactor 10,
                ' ypos is 100.
                Dim ypos As Single = Math.Round((Y2 - YY) / (ZoomFactor / MapScreen.ZoomCorrectionY), 2)
                g.DrawLine(Pen, 0.0F, ypos, 5.0F, ypos)
                g.DrawLine(Pen, Xpix - 6, ypos, Xpix - 1, ypos)
            Next YY
            Pen.Dispose()
            Pen = Nothing
        End If
        ' Drawn after the fine ticks so main lines sit on top of them where the two coincide.
        If MapScreen.OSGridLineWidthL > 0 Then
            Dim Pen As New Pen(MapScreen.OSGridLineColorL, MapScreen.OSGridLineWidthL)
            For XX As Double = X To Xmax Step IntervalMain
                Dim xpos As Single = Math.Round((XX - X1) / ZoomFactor, 2)
                g.DrawLine(Pen, xpos, 0.0F, xpos, Ypix)
            Next XX
            For YY As Double = Y To Ymax Step IntervalMain
                Dim ypos As Single = Math.Round((Y2 - YY) / (ZoomFactor / MapScreen.ZoomCorrectionY), 2)
                g.DrawLine(Pen, 0.0F, ypos, Xpix, ypos)
            Next YY
            Pen.Dispose()
            Pen = Nothing
        End If

        ' These strings are reused across every conversion below, and only LblDispX is read.
        Dim LblDispX As String = ""
        Dim LblDispY As String = ""
        Dim TextBrush As New SolidBrush(MapScreen.OSGridTextColor)
        ' Alpha is 255 minus the configured transparency, so 0 gives an opaque box and 255 an
        ' invisible one. Values outside 0 to 255 make Color.FromArgb throw.
        Dim BgndBrush As New SolidBrush(Color.FromArgb(255 - MapScreen.OSGridTextBgndTransparency, MapScreen.OSGridTextBgndColor.R, _
                                        MapScreen.OSGridTextBgndColor.G, MapScreen.OSGridTextBgndColor.B))

        ' The label style follows the chosen main interval, so each zoom band has its own
        ' labelling.
        Select Case IntervalMain
            Case 1000
                ' Starting half an interval in makes each conversion sample the middle of a column
                ' rather than its boundary.
                For XX As Double = X + IntervalMain / 2 To Xmax Step IntervalMain
                    ' Subtracting the half interval back puts the text on the column's left main
                    ' line, not at its centre.
                    Dim xpos As Single = Math.Round((XX - IntervalMain / 2 - X1) / ZoomFactor, 2)
                    Dim ypos1 As Single = 20
                    Dim ypos2 As Single = Ypix - 20
                    ' Every column is converted at the vertical middle of the snapped range, so
                    ' the label does not depend on scroll position within the rows.
                    If WorldConverter.DisplayConvert(1000, 1001, XX, (Y + Ymax) / 2, LblDispX, LblDispY) Then
                        ' An empty result or the OSGridLegendRef resource text means there is
                        ' nothing to label there.
                        If LblDispX <> "" And LblDispX <> My.Resources.OSGridLegendRef Then
                            ' Takes the first two characters of the second space-separated token.
                            ' The text must have at least two tokens, and that token at least two
                            ' characters, or Split or Substring throws.
                            Dim displine As String = Split(LblDispX)(1).Substring(0, 2) 'NY
                            Dim sizeInfo As SizeF = g.MeasureString(displine, MapScreen.OSGridTextFont)
                            ' The box is centred on the point by shifting half the measured text
                            ' size. The same label repeats 20 pixels from the bottom edge.
                            Dim RectF As New RectangleF(xpos - sizeInfo.Width / 2, ypos1 - sizeInfo.Height / 2, sizeInfo.Width, sizeInfo.Height)
                            g.FillRectangle(BgndBrush, RectF)
                            g.DrawString(displine, MapScreen.OSGridTextFont, TextBrush, xpos - sizeInfo.Width / 2, ypos1 - sizeInfo.Height / 2)
                            Dim rectF2 As New RectangleF(xpos - sizeInfo.Width / 2, ypos2 - sizeInfo.Height / 2, sizeInfo.Width, sizeInfo.Height)
                            g.FillRectangle(BgndBrush, rectF2)
                            g.DrawString(displine, MapScreen.OSGridTextFont, TextBrush, xpos - sizeInfo.Width / 2, ypos2 - sizeInfo.Height / 2)
                        End If
                    End If
                Next XX
                ' Rows mirror the columns: each is sampled at its middle and converted at the
                ' horizontal middle of the snapped range.
                For YY As Double = Y + IntervalMain / 2 To Ymax Step IntervalMain
                    ' YY minus the half interval is the row's lower main line, which is where the
                    ' text is centred.
                    Dim ypos As Single = Math.Round((Y2 - (YY - IntervalMain / 2)) / (ZoomFactor / MapScreen.ZoomCorrectionY), 2)
                    Dim xpos1 As Single = 20
                    Dim xpos2 As Single = Xpix - 20
                    If WorldConverter.DisplayConvert(1000, 1001, (X + Xmax) / 2, YY, LblDispX, LblDispY) Then
                        If LblDispX <> "" And LblDispX <> My.Resources.OSGridLegendRef Then
                            ' Row labels use the third token, so the text needs at least three
                            ' tokens.
                            Dim displine As String = Split(LblDispX)(2).Substring(0, 2)
                            Dim sizeInfo As SizeF = g.MeasureString(displine, MapScreen.OSGridTextFont)
                            Dim RectF As New RectangleF(xpos1 - sizeInfo.Width / 2, ypos - sizeInfo.Height / 2, sizeInfo.Width, sizeInfo.Height)
                            g.FillRectangle(BgndBrush, RectF)
                            g.DrawString(displine, MapScreen.OSGridTextFont, TextBrush, xpos1 - sizeInfo.Width / 2, ypos - sizeInfo.Height / 2)
                            Dim rectF2 As New RectangleF(xpos2 - sizeInfo.Width / 2, ypos - sizeInfo.Height / 2, sizeInfo.Width, sizeInfo.Height)
                            g.FillRectangle(BgndBrush, rectF2)
                            g.DrawString(displine, MapScreen.OSGridTextFont, TextBrush, xpos2 - sizeInfo.Width / 2, ypos - sizeInfo.Height / 2)
                        End If
                    End If
                Next YY
            ' Same layout as the 1000 case, but only one character of each token is shown at this
            ' coarser spacing.
            Case 10000
                For XX As Double = X + IntervalMain / 2 To Xmax Step IntervalMain
                    Dim xpos As Single = Math.Round((XX - IntervalMain / 2 - X1) / ZoomFactor, 2)
                    Dim ypos1 As Single = 20
                    Dim ypos2 As Single = Ypix - 20
                    If WorldConverter.DisplayConvert(1000, 1001, XX, (Y + Ymax) / 2, LblDispX, LblDispY) Then
                        If LblDispX <> "" And LblDispX <> My.Resources.OSGridLegendRef Then
                            Dim displine As String = Split(LblDispX)(1).Substring(0, 1)
                            Dim sizeInfo As SizeF = g.MeasureString(displine, MapScreen.OSGridTextFont)
                            Dim RectF As New RectangleF(xpos - sizeInfo.Width / 2, ypos1 - sizeInfo.Height / 2, sizeInfo.Width, sizeInfo.Height)
                            g.FillRectangle(BgndBrush, RectF)
                            g.DrawString(displine, MapScreen.OSGridTextFont, TextBrush, xpos - sizeInfo.Width / 2, ypos1 - sizeInfo.Height / 2)
                            Dim rectF2 As New RectangleF(xpos - sizeInfo.Width / 2, ypos2 - sizeInfo.Height / 2, sizeInfo.Width, sizeInfo.Height)
                            g.FillRectangle(BgndBrush, rectF2)
                            g.DrawString(displine, MapScreen.OSGridTextFont, TextBrush, xpos - sizeInfo.Width / 2, ypos2 - sizeInfo.Height / 2)
                        End If
                    End If
                Next XX
                For YY As Double = Y + IntervalMain / 2 To Ymax Step IntervalMain
                    Dim ypos As Single = Math.Round((Y2 - (YY - IntervalMain / 2)) / (ZoomFactor / MapScreen.ZoomCorrectionY), 2)
                    Dim xpos1 As Single = 20
                    Dim xpos2 As Single = Xpix - 20
                    If WorldConverter.DisplayConvert(1000, 1001, (X + Xmax) / 2, YY, LblDispX, LblDispY) Then
                        If LblDispX <> "" And LblDispX <> My.Resources.OSGridLegendRef Then
                            Dim displine As String = Split(LblDispX)(2).Substring(0, 1)
                            Dim sizeInfo As SizeF = g.MeasureString(displine, MapScreen.OSGridTextFont)
                            Dim RectF As New RectangleF(xpos1 - sizeInfo.Width / 2, ypos - sizeInfo.Height / 2, sizeInfo.Width, sizeInfo.Height)
                            g.FillRectangle(BgndBrush, RectF)
                            g.DrawString(displine, MapScreen.OSGridTextFont, TextBrush, xpos1 - sizeInfo.Width / 2, ypos - sizeInfo.Height / 2)
                            Dim rectF2 As New RectangleF(xpos2 - sizeInfo.Width / 2, ypos - sizeInfo.Height / 2, sizeInfo.Width, sizeInfo.Height)
                            g.FillRectangle(BgndBrush, rectF2)
                            g.DrawString(displine, MapScreen.OSGridTextFont, TextBrush, xpos2 - sizeInfo.Width / 2, ypos - sizeInfo.Height / 2)
                        End If
                    End If
                Next YY
            ' At the widest spacing, each cell is labelled once at its centre instead of along the
            ' edges, so both axes are walked together.
            Case 100000
                For XX As Double = X + IntervalMain / 2 To Xmax Step IntervalMain
                    For YY As Double = Y + IntervalMain / 2 To Ymax Step IntervalMain
                        If WorldConverter.DisplayConvert(1000, 1001, XX, YY, LblDispX, LblDispY) Then
                            If LblDispX <> "" And LblDispX <> My.Resources.OSGridLegendRef Then
                                ' The whole first token is shown here rather than a slice of the
                                ' second or third.
                                Dim displine As String = Split(LblDispX)(0)
                                Dim xpos As Single = Math.Round((XX - X1) / ZoomFactor, 2)
                                Dim ypos As Single = Math.Round((Y2 - YY) / (ZoomFactor / MapScreen.ZoomCorrectionY), 2)
                                Dim sizeInfo As SizeF = g.MeasureString(displine, MapScreen.OSGridTextFont)
                                Dim RectF As New RectangleF(xpos - sizeInfo.Width / 2, ypos - sizeInfo.Height / 2, sizeInfo.Width, sizeInfo.Height)
                                g.FillRectangle(BgndBrush, RectF)
                                g.DrawString(displine, MapScreen.OSGridTextFont, TextBrush, xpos - sizeInfo.Width / 2, ypos - sizeInfo.Height / 2)
                            End If
                        End If
                    Next YY
                Next XX
        End Select
        ' The brushes are created once per call and released here after all labels are drawn.
        TextBrush.Dispose()
        TextBrush = Nothing
        BgndBrush.Dispose()
        BgndBrush = Nothing
    End Sub
End Class
