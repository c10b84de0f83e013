' Moves the pages selected in lstPages by snapping their first corner to a grid whose spacing is
' numMovePagesSnapStep, in one of eight directions picked by the clicked button's Tag. Each page
' is then rebuilt as an axis-aligned rectangle with its old width and height, and the map is
' redrawn. cQBrowserFile holds three strings, either parsed from a dotted value or passed in
' directly.
Imports DravaRex.Language
Imports DravaRex.MapFiles
Imports GpsShapeNET
Imports QuoTilerLib4
Imports DravaRex
Imports System.Math
Imports System.Data.SqlTypes
Imports System.Data.SQLite
Imports GpsToolsNET.Rgb
Imports ChilkatDotNet2
Partial Public Class frmAdvancedPrint
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One handler serves all eight buttons. Tag 1 lowers X, 2 raises X, 3 raises Y and 4 lowers Y.
    ''' Tag 5 lowers X and raises Y, 6 raises both, 7 lowers both, and 8 raises X and lowers Y. Any
    ''' other Tag leaves the offsets at the first corner, so the page is only rebuilt in place.
    ''' </summary>
    Private Sub btnMovePagesLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMovePagesLeft.Click, btnMovePagesDown.Click, btnMovePagesRight.Click, btnMovePagesUp.Click, btnMovePagesRightDown.Click, btnMovePagesLeftDown.Click, btnMovePagesRightUp.Click, btnMovePagesLeftUp.Click
        If lstPages.SelectedItems.Count < 1 Then Exit Sub
        goPublic.SetMouseCursor(Cursors.WaitCursor)
        Dim LonOffset As Double
        Dim LatOffset As Double
        Dim LenLon As Double
        Dim LenLat As Double
        For Each Page As cMapObject In lstPages.SelectedItems
            Dim Pt1 As cPoint = Page.Points(0)
            Dim Pt2 As cPoint = Page.Points(1)
            Dim Pt3 As cPoint = Page.Points(2)
            Dim Pt4 As cPoint = Page.Points(3)
            ' Width and height are saved so the page can be rebuilt from its new first corner;
            ' height is measured downward as Pt1.Y minus Pt3.Y.
            LenLon = Pt2.LocalX - Pt1.LocalX
            LenLat = Pt1.LocalY - Pt3.LocalY
            LonOffset = Pt1.LocalX
            LatOffset = Pt1.LocalY
            Select Case sender.tag
                Case 1
                    ' Lowering snaps down to the grid line below; if the corner already lies on a
                    ' line, it moves one full step further. For example, with step 100, X 250
                    ' becomes 200 and X 200 becomes 100.
                    LonOffset = Floor(Pt1.LocalX / numMovePagesSnapStep.Value) * numMovePagesSnapStep.Value
                    If LonOffset = Pt1.LocalX Then LonOffset -= numMovePagesSnapStep.Value
                Case 2
                    LonOffset = Floor(Pt1.LocalX / numMovePagesSnapStep.Value) * numMovePagesSnapStep.Value
                    ' Raising always adds one step to the floored value, so with step 100 both X
                    ' 250 and X 200 become 300.
                    LonOffset += numMovePagesSnapStep.Value
                Case 3
                    LatOffset = Floor(Pt1.LocalY / numMovePagesSnapStep.Value) * numMovePagesSnapStep.Value
                    LatOffset += numMovePagesSnapStep.Value
                Case 4
                    LatOffset = Floor(Pt1.LocalY / numMovePagesSnapStep.Value) * numMovePagesSnapStep.Value
                    If LatOffset = Pt1.LocalY Then LatOffset -= numMovePagesSnapStep.Value
                Case 5
                    LonOffset = Floor(Pt1.LocalX / numMovePagesSnapStep.Value) * numMovePagesSnapStep.Value
                    If LonOffset = Pt1.LocalX Then LonOffset -= numMovePagesSnapStep.Value
                    LatOffset = Floor(Pt1.LocalY / numMovePagesSnapStep.Value) * numMovePagesSnapStep.Value
                    LatOffset += numMovePagesSnapStep.Value
                Case 6
                    LonOffset = Floor(Pt1.LocalX / numMovePagesSnapStep.Value) * numMovePagesSnapStep.Value
                    LonOffset += numMovePagesSnapStep.Value

                    LatOffset = Floor(Pt1.LocalY / numMovePagesSnapStep.Value) * numMovePagesSnapStep.Value
                    LatOffset += numMovePagesSnapStep.Value
                Case 7
                    LonOffset = Floor(Pt1.LocalX / numMovePagesSnapStep.Value) * numMovePagesSnapStep.Value
                    If LonOffset = Pt1.LocalX Then LonOffset -= numMovePagesSnapStep.Value

                    LatOffset = Floor(Pt1.LocalY / numMovePagesSnapStep.Value) * numMovePagesSnapStep.Value
                    If LatOffset = Pt1.LocalY Then LatOffset -= numMovePagesSnapStep.Value
                Case 8
                    LonOffset = Floor(Pt1.LocalX / numMovePagesSnapStep.Value) * numMovePagesSnapStep.Value
                    LonOffset += numMovePagesSnapStep.Value

                    LatOffset = Floor(Pt1.LocalY / numMovePagesSnapStep.Value) * numMovePagesSnapStep.Value
                    If LatOffset = Pt1.LocalY Then LatOffset -= numMovePagesSnapStep.Value
            End Select
            ' The corners are rewritten as first corner, then right, right-below and below, so any
            ' earlier rotation or skew is lost; PrepareBounds then refreshes the page's bounds
            ' from the moved points.
            Pt1.Update(LonOffset, LatOffset, True, True)
            Pt2.Update(LonOffset + LenLon, LatOffset, True, True)
            Pt3.Update(LonOffset + LenLon, LatOffset - LenLat, True, True)
            Pt4.Update(LonOffset, LatOffset - LenLat, True, True)
            Page.PrepareBounds()
        Next
        ' The redraw runs once after every selected page has moved, not once per page.
        goPublic.RedrawScreen(False, True, True, False, True)
        goPublic.SetMouseCursor(Cursors.Default)
    End Sub
End Class

Public Class cQBrowserFile
    Public Extension As String = Nothing
    Public Code As String = Nothing
    Public Action As String = Nothing

    ''' <summary>
    ''' Value needs at least three dot-separated parts or the indexing throws, and any parts after
    ''' the third are ignored. For example, "abc.X1.open" gives Extension "ABC", Code "X1" and
    ''' Action "OPEN".
    ''' </summary>
    Public Sub New(ByVal Value As String)
        Dim Vals() As String
        Vals = Split(Value, ".")
        Extension = Vals(0).ToUpper
        Code = Vals(1)
        Action = Vals(2).ToUpper
    End Sub

    ''' <summary>
    ''' Unlike the parsing constructor, this one stores the values without upper-casing them.
    ''' </summary>
    Public Sub New(ByVal iExtension As String, ByVal iCode As String, ByVal iAction As String)
        Extension = iExtension
        Code = iCode
        Action = iAction
    End Sub
End Class
