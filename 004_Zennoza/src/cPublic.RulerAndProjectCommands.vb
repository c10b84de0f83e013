' Draws map overlays onto a caller-supplied Graphics: a brightness wash and a black-and-white
' scale ruler along the bottom and left edges. It also builds an arrowhead line cap, clears the
' real-time drawing layer, and runs the New and Open/Merge project commands. The drawing helpers
' dispose only the pens and brushes they create, never the Graphics. PrepareNew, and PrepareOpen
' when not merging, return at once if CheckSave returns False. The nested classes hold the key
' strings passed to GetLanguageValue.
Imports System.Windows.Forms
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic.Strings
Imports System.Drawing.Imaging
Imports System.Drawing.Text
Imports System.Net.Mail
Imports DevComponents.DotNetBar

Partial Public Class cPublic

#Region "Public Functions"

    ''' <summary>
    ''' Covers the area from the origin to Xpix by Ypix with black for negative values or white for
    ''' positive values, using the absolute value as alpha. For example, -80 lays black at alpha 80
    ''' and darkens the map. Values beyond ±255 make Color.FromArgb throw.
    ''' </summary>
    Public Sub DrawBrightness(ByVal g As Graphics, ByVal BrightValue As Integer, ByVal Xpix As Single, ByVal Ypix As Single)

        ' Zero returns here, so the Select below always assigns a brush before Dispose is called.
        If BrightValue = 0 Then Exit Sub

        Dim BrushBrightnessZero As SolidBrush = Nothing
        Select Case BrightValue
            Case Is < 0
                BrushBrightnessZero = New SolidBrush(Color.FromArgb(Math.Abs(BrightValue), 0, 0, 0))
            Case Is > 0
                BrushBrightnessZero = New SolidBrush(Color.FromArgb(Math.Abs(BrightValue), 255, 255, 255))
        End Select

        Dim db_RectTEMP As New Rectangle(0, 0, CInt(Xpix), CInt(Ypix))
        g.FillRectangle(BrushBrightnessZero, db_RectTEMP)
        BrushBrightnessZero.Dispose()

    End Sub
    ''' <summary>
    ''' Draws the ruler only when the coordinate system's unit is "M". Each segment spans
    ''' MapRulerValue map units, and segments alternate between the ruler colour and white. X1..X2
    ''' and Y1..Y2 give the visible map extent, and ZoomFactor is map units per pixel.
    ''' </summary>
    Public Sub DrawRuler(ByVal ZoomFactor As Double, ByVal CrdSysId As Integer, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal Xpix As Integer, ByVal Ypix As Integer, ByVal g As Graphics)

        Dim UnitName As String = GetCoordSysUnit(CoordSysUnitKey(CrdSysId))
        If UnitName <> "M" Then Exit Sub

        Dim MapRulerValue As Double = MapScreen.MapRulerValue

        ' The extent is snapped outward to whole segments. With MapRulerValue 100, X1 1234 becomes
        ' 1200 and X2 1890 becomes 1900, so the first segment may start at a negative pixel and is
        ' clipped.
        Dim X1Real As Double = Math.Floor(X1 / MapRulerValue) * MapRulerValue
        Dim Y1Real As Double = Math.Floor(Y1 / MapRulerValue) * MapRulerValue

        Dim X2Real As Double = Math.Floor(X2 / MapRulerValue) * MapRulerValue + MapRulerValue
        Dim Y2Real As Double = Math.Floor(Y2 / MapRulerValue) * MapRulerValue + MapRulerValue


        Dim BlackPen As New Pen(Color.Black, 1)
        ' Alpha is 255 minus MapRulerTransparency. The white brush uses the same alpha so both
        ' segment colours fade equally.
        Dim BrushBlack As New SolidBrush(Color.FromArgb(255 - MapScreen.MapRulerTransparency, MapScreen.MapRulerColor.R, MapScreen.MapRulerColor.G, MapScreen.MapRulerColor.B))
        Dim BrushWhite As New SolidBrush(Color.FromArgb(255 - MapScreen.MapRulerTransparency, 255, 255, 255))

        Dim SegmentBrush As Brush = BrushBlack

        For X As Double = X1Real To X2Real Step MapRulerValue

            ' Converts map offset to pixels. X 1200, X1 1234 and ZoomFactor 2 give -17 px.
            Dim x_pix1_L As Single = CSng(Math.Round((X - X1) / ZoomFactor, 2))
            Dim x_pix2_L As Single = CSng(Math.Round((X + MapRulerValue - X1) / ZoomFactor, 2))

            ' The horizontal bar is a strip 5 px high, with its top edge 6 px above the bottom of
            ' the view.
            Dim RectTEMP As New Rectangle(CInt(x_pix1_L), Ypix - 6, CInt(Math.Abs(x_pix2_L - x_pix1_L)), 5)
            g.FillRectangle(SegmentBrush, RectTEMP)

            ' Brushes are compared by reference to flip the colour for the next segment.
            If SegmentBrush Is BrushBlack Then
                SegmentBrush = BrushWhite
            Else
                SegmentBrush = BrushBlack
            End If

        Next

        ' A second pass draws tick lines at segment boundaries over the filled segments.
        For X As Double = X1Real To X2Real Step MapRulerValue
            Dim x_pix1_L As Single = CSng(Math.Round((X - X1) / ZoomFactor, 2))
            g.DrawLine(BlackPen, x_pix1_L, Ypix - 6, x_pix1_L, Ypix - 1)
        Next

        g.DrawLine(BlackPen, 0, Ypix - 6, Xpix, Ypix - 6)
        g.DrawLine(BlackPen, 0, Ypix - 1, Xpix, Ypix - 1)

        ' Resets the brush so the vertical bar starts black, whatever colour the horizontal pass
        ' ended on.
        SegmentBrush = BrushBlack
        For Y As Double = Y1Real To Y2Real Step MapRulerValue

            ' Y pixels count down from the top edge Y2. The zoom is divided by ZoomCorrectionY so
            ' the vertical scale matches the map's vertical scaling.
            Dim y_pix1_L_Factor As Single = CSng(Math.Round((Y2 - Y) / (ZoomFactor / MapScreen.ZoomCorrectionY), 2))
            Dim y_pix2_L_Factor As Single = CSng(Math.Round((Y2 - (Y + MapRulerValue)) / (ZoomFactor / MapScreen.ZoomCorrectionY), 2))

            Dim RectTEMP_Y As New Rectangle(0, CInt(y_pix1_L_Factor), 5, CInt(Math.Abs(y_pix2_L_Factor - y_pix1_L_Factor)))
            g.FillRectangle(SegmentBrush, RectTEMP_Y)

            If SegmentBrush Is BrushBlack Then
                SegmentBrush = BrushWhite
            Else
                SegmentBrush = BrushBlack
            End If

        Next

        For Y As Double = Y1Real To Y2Real Step MapRulerValue
            Dim y_pix1_L_Factor As Single = CSng(Math.Round((Y2 - Y) / (ZoomFactor / MapScreen.ZoomCorrectionY), 2))
            g.DrawLine(BlackPen, 0, y_pix1_L_Factor, 5, y_pix1_L_Factor)
        Next

        ' Two lines at x 0 and 5 frame the 5 px wide vertical bar.
        g.DrawLine(BlackPen, 0, 0, 0, Ypix)
        g.DrawLine(BlackPen, 5, 0, 5, Ypix)

        BlackPen.Dispose()
        BlackPen = Nothing

        BrushBlack.Dispose()
        BrushBlack = Nothing

        BrushWhite.Dispose()
        BrushWhite = Nothing

    End Sub
    ''' <summary>
    ''' Erases the Img.RealTime layer to transparent and repaints picMap so the cleared layer shows
    ''' at once.
    ''' </summary>
    Public Sub ClearRealTimeGraphics()

        Dim g As Graphics

        g = Graphics.FromImage(Img.RealTime)
        g.Clear(Color.Transparent)
        g.SmoothingMode = Settings.RealTimeSmoothing
        g.TextRenderingHint = TextRenderingHint.AntiAliasGridFit
        g.Dispose()

        frmMain.picMap.Refresh()

    End Sub
    ''' <summary>
    ''' Builds a filled arrowhead with its tip at the origin and its base B units back. BaseInset C
    ''' shortens the line so it ends inside the arrow. Sizes 1 to 5 scale linearly (A = CapSize + 2,
    ''' B = 2A, C = 4A), and any other value uses the size 3 geometry. The caller owns and must
    ''' dispose the returned cap.
    ''' </summary>
    Public Function GetCustomLineCap(ByVal CapSize As Integer) As System.Drawing.Drawing2D.CustomLineCap

        Dim A As Integer
        Dim B As Integer
        Dim C As Integer

        Select Case CapSize
            Case 1
                A = 3
                B = 6
                C = 12
            Case 2
                A = 4
                B = 8
                C = 16
            Case 3
                A = 5
                B = 10
                C = 20
            Case 4
                A = 6
                B = 12
                C = 24
            Case 5
                A = 7
                B = 14
                C = 28
            Case Else
                A = 5
                B = 10
                C = 20
        End Select

        Dim myPath As New GraphicsPath
        Dim myPoints(2) As PointF
        myPoints(0) = New PointF(0, 0)
        myPoints(1) = New PointF(A, -B)
        myPoints(2) = New PointF(-A, -B)
        myPath.AddPolygon(myPoints)
        Dim myCustomLineCap As New CustomLineCap(myPath, Nothing)
        myCustomLineCap.BaseInset = C
        myCustomLineCap.StrokeJoin = LineJoin.Miter
        ' A WidthScale of 0 keeps the cap geometry from scaling with pen width.
        myCustomLineCap.WidthScale = 0
        Return myCustomLineCap

    End Function
    ''' <summary>
    ''' Replaces the current project with an empty one holding a single group that contains a single
    ''' layer.
    ''' </summary>
    Public Sub PrepareNew(ByVal boolRedrawScreen As Boolean, ByVal boolClearHistory As Boolean)

        ' If CheckSave returns False, nothing has changed yet when the method returns.
        If CheckSave() = False Then Exit Sub

        frmMain.Cursor = System.Windows.Forms.Cursors.WaitCursor
        SetInfoText(GetLanguageValue(LanguageValueEnum.ClearingProject, "", "", "", "", "", "", ""), False)

        MapObjectTools.DeactiveActiveMapObject(False, False)

        Groups.Clear()
        Dim g0 As New cGroup
        g0.Name = GetLanguageValue(LanguageValueEnum.Group, "", "", "", "", "", "", "") & " Gr 1"
        g0.Copyright = 0

        Dim l1 As New cLayer
        l1.Name = GetLanguageValue(LanguageValueEnum.Layer, "", "", "", "", "", "", "") & " L 1"
        l1.Copyright = 0

        g0.Layers.Add(l1)
        Groups.Add(g0)

        ' The explorer is repopulated only after Groups holds the new group, so it lists the fresh
        ' structure.
        frmMain.fExplorer.PopulateProject("New", False)

        ' Marks the project as an unsaved default with no file path.
        ProjectSaved = False
        ProjectDefault = True
        ProjectFile = ""
        frmMain.Text = CStr(Script.GetLanguageValue)

        ' Redraw and history clearing are optional, but the profile is always cleared.
        If boolRedrawScreen = True Then RedrawScreen(False, True, True, False, True)
        If boolClearHistory = True Then Edit.ClearHistory()
        ClearProfile()

        ' Clearing this setting keeps the previous project from being reopened at startup.
        Settings.LastProjectAtStartup = ""

        SetInfoText("", True)

        frmMain.Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Opens a project, or merges one into the current project when AddToExistingProject is True.
    ''' </summary>
    Public Sub PrepareOpen(ByVal AddToExistingProject As Boolean)

        ' A merge keeps the current project, so it skips the save prompt.
        If AddToExistingProject = False Then
            If CheckSave() = False Then Exit Sub
        End If

        Dim OFD As New OpenFileDialog
        If AddToExistingProject = False Then
            OFD.Title = GetLanguageValue(LanguageValueEnum.OpenQuoProject, "", "", "", "", "", "Quo", "")
        Else
            OFD.Title = GetLanguageValue(LanguageValueEnum.MergeQuoProject, "", "", "", "", "", "Quo", "")
        End If
        OFD.Filter = GetLanguageValue(LanguageValueEnum.OpenQuoProjectFilter, CStr(Script.GetLanguageValue), "", "", "", "", "", "")
        OFD.InitialDirectory = Settings.LastFolderQuoProject
        ' RestoreDirectory is True only when the remembered folder no longer exists.
        OFD.RestoreDirectory = Not Directory.Exists(Settings.LastFolderQuoProject)
        OFD.ShowHelp = False
        If OFD.ShowDialog(GetMainForm) = Windows.Forms.DialogResult.OK Then
            ' The folder is remembered only after the user confirms with OK.
            Settings.LastFolderQuoProject = System.IO.Path.GetDirectoryName(OFD.FileName)
            RefreshWindows()
            ' The explorer's project tab is shown only when OpenProject reports success.
            If OpenProject(OFD.FileName, True, AddToExistingProject) = True Then
                ShowExplorerForm()
                frmMain.fExplorer.tabProject.Selected = True
            End If
        End If
        OFD.Dispose()

        RefreshWindows()

    End Sub

#End Region


    ''' <summary>
    ''' Texts of the project commands above, looked up by these names in the current language
    ''' (GetLanguageValue(name)).
    ''' </summary>
    Public NotInheritable Class LanguageValueEnum
        ''' <summary>
        ''' Each constant's value equals its name, so the key text matches the language entry.
        ''' </summary>
        Public Const ClearingProject As String = "ClearingProject"
        Public Const Group As String = "Group"
        Public Const Layer As String = "Layer"
        Public Const OpenQuoProject As String = "OpenQuoProject"
        Public Const MergeQuoProject As String = "MergeQuoProject"
        Public Const OpenQuoProjectFilter As String = "OpenQuoProjectFilter"
    End Class

    ''' <summary>
    ''' Texts of the map transfer window, looked up by these names in the current language
    ''' (GetLanguageValue(name)).
    ''' </summary>
    Public NotInheritable Class LanguageItem
        ''' <summary>
        ''' Each constant's value equals its name, so it is passed unchanged as the lookup key.
        ''' </summary>
        Public Const transferMXMap As String = "transferMXMap"
        Public Const frmCopyData_Header As String = "frmCopyData_Header"
        Public Const Cancel As String = "Cancel"
        Public Const Canceling As String = "Canceling"
    End Class
End Class
