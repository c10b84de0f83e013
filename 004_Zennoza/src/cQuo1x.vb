' Imports a project stored as a zip archive and turns it into a cGroup of layers holding routes,
' waypoint sets, areas and tracks. ConvertToProject runs three stages in order: it decompresses
' the archive's "project" entry into memory, OpenQuo1xProject reads it field by field into layer,
' entity, point and attribute structures, and ConvertToGroup builds map objects from them.
' ConvertEntToNewForm gives a style to records stored with only a draw type. ConvertToGroup then
' sends each entity to a builder by its style, and holds segments back per layer so they can be
' grouped into tracks. Two-point shapes are expanded into outline points, squares and ellipses
' through the current map screen's pixel conversions, so those outlines depend on the map view at
' import time. Entities that fail to convert are logged, counted and reported in one warning.
Imports Zennoza.QPublic
Imports System.IO
Imports DravaRex.Interfaces
Imports QuareRo
Imports QuareRo.cLayers
Imports System.Math
Imports System.Drawing.Drawing2D

Public Class cQuo1x

    ' The counter slot of a default point name, and the attribute tags of a point's note and date.
    Private Const FORMAT_NAME_NO As String = cPublic.mcParamPointsCount
    ''' <summary>
    ''' Both tags are matched against a point's own attribute list by GetAtributeTagValue, and the
    ''' first matching attribute wins.
    ''' </summary>
    Private Const VERTEX_NOTE As String = "NOTE"
    Private Const POINT_DATE As String = "DATE"

    ''' <summary>
    ''' Returns the converted group, or Nothing after telling the user which stage failed:
    ''' unzipping, reading the binary project, or building the group. Each of the four return paths
    ''' hides the progress bar, clears the info text and restores the default cursor, so any new
    ''' exit path must do the same or the form stays in its wait state.
    ''' </summary>
    Public Function ConvertToProject(Quo1xProjectFile As String) As cGroup

        frmMain.Cursor = Cursors.WaitCursor

        'set label info
        goPublic.SetInfoText(goPublic.GetLanguageValue(566), False)

        'open project to memory
        Dim mS As New MemoryStream

        'load project from Quo1x
        If Not goPublic.Zip.UncompressFromFileToStream(Quo1xProjectFile, "project", mS) Then
            ' Only the archive entry named "project" is decompressed; the zip component's last
            ' error is logged with the file path before the message box appears.
            goPublic.LogError(goPublic.Script.ApplicationName, goPublic.Script.ModuleName, "cQuo1x", "ConvertToProject", "", goPublic.Zip.LastError.Message, Quo1xProjectFile, False)
            MessageBox.Show(goPublic.GetLanguageValue(564, Quo1xProjectFile),
                            goPublic.Script.ApplicationName + goPublic.GetLanguageValue(565), MessageBoxButtons.OK, MessageBoxIcon.Error)
            'hide progress bar
            goPublic.SetProgressBar(0, 0, 0, True)
            'set label info
            goPublic.SetInfoText("", True)
            frmMain.Cursor = Cursors.Default
            Return Nothing
        End If

        'open project to Quo1x structure
        Dim OpenLayers As ArrayList = Nothing
        ' OpenLayers comes back through ByRef and is read only when this returns True; after a
        ' read failure it may be Nothing or hold just the layers read so far.
        If Not OpenQuo1xProject(mS, OpenLayers) Then
            MessageBox.Show(goPublic.GetLanguageValue(568, Quo1xProjectFile),
                            goPublic.Script.ApplicationName + goPublic.GetLanguageValue(565), MessageBoxButtons.OK, MessageBoxIcon.Error)
            'hide progress bar
            goPublic.SetProgressBar(0, 0, 0, True)
            'set label info
            goPublic.SetInfoText("", True)
            frmMain.Cursor = Cursors.Default
            Return Nothing
        End If

        'convert from Quo1x to Zennoza
        Dim G As cGroup = ConvertToGroup(Quo1xProjectFile, OpenLayers)
        ' Nothing here means an exception escaped ConvertToGroup as a whole; entities that merely
        ' fail to convert are counted and warned about inside it and do not make the result
        ' Nothing.
        If G Is Nothing Then
            MessageBox.Show(goPublic.GetLanguageValue(569, Quo1xProjectFile),
                            goPublic.Script.ApplicationName + goPublic.GetLanguageValue(565), MessageBoxButtons.OK, MessageBoxIcon.Error)
            'hide progress bar
            goPublic.SetProgressBar(0, 0, 0, True)
            'set label info
            goPublic.SetInfoText("", True)
            frmMain.Cursor = Cursors.Default
            Return Nothing
        End If

        'hide progress bar
        goPublic.SetProgressBar(0, 0, 0, True)
        'set label info
        goPublic.SetInfoText("", True)

        frmMain.Cursor = Cursors.Default

        Return G

    End Function


    ''' <summary>
    ''' Walks every opened layer, builds a cLayer for it and sends each entity by its style to one
    ''' builder; a builder that returns Nothing adds to the error count instead of stopping the run.
    ''' Segments are collected per layer and turned into tracks after the layer's other entities, so
    ''' tracks come after them in MapObjects.
    ''' </summary>
    Private Function ConvertToGroup(Quo1xProjectFile As String, OpenLayers As ArrayList) As cGroup

        goPublic.SetInfoText(goPublic.GetLanguageValue(567), False)

        'get number of entities
        Dim xLr As New sLayer
        Dim xEnt As New sEntities
        Dim EntCount As Integer = 0
        ' The progress maximum counts each entity plus one step per layer, matching the increments
        ' below; for example, layers holding 3 and 0 entities give 3+1+0+1 = 5 steps.
        For Each xLr In OpenLayers
            EntCount += xLr.Ent.Count + 1
        Next

        'set progress bar
        goPublic.SetProgressBar(0, EntCount, 0, False)

        'define error counters
        Dim KmlErrCount As Integer = 0

        'temporary array list with Segments only
        Dim SegmentList As New ArrayList

        Try
            'create new group
            Dim G As New cGroup
            G.Name = Path.GetFileName(Quo1xProjectFile)

            'open layers
            For Each xLr In OpenLayers

                ' Cleared for each layer, so segments are grouped into tracks only with other
                ' segments of the same layer.
                SegmentList.Clear()

                'create new layer
                Dim L As New cLayer
                L.Name = xLr.Name
                L.Note = xLr.Note
                ' The stored layer's Editable flag decides whether the new layer is Detectable;
                ' the builders map each entity the same way.
                L.Detectable = xLr.Editable
                L.Visible = xLr.Visible
                G.Layers.Add(L)

                'open layer entities
                For Each xEnt In xLr.Ent

                    'convert to new form
                    xEnt = ConvertEntToNewForm(xLr, xEnt)

                    ' An entity whose style matches none of the four cases, such as one whose draw
                    ' type ConvertEntToNewForm did not map, is dropped without counting as an
                    ' error; the progress bar still advances for it.
                    Select Case xEnt.eStyle
                        Case QuareRo.cLayers.KEY_STYLE_ROUTE
                            Dim R As cRoute = CreateRoute(xEnt)
                            If R IsNot Nothing Then
                                'labels
                                If xLr.LabelVisible Then
                                    ' ShowLabels holds language text rather than a flag: text 1210
                                    ' when the layer's labels are visible and text 1209 otherwise.
                                    ' For areas this replaces whatever SetAreaColors set.
                                    R.ShowLabels = goPublic.GetLanguageValue(1210)
                                Else
                                    R.ShowLabels = goPublic.GetLanguageValue(1209)
                                End If
                                'add to map objects
                                L.MapObjects.Add(R)
                            Else
                                KmlErrCount += 1
                            End If
                        Case QuareRo.cLayers.KEY_STYLE_WPTS
                            Dim W As cWpts = CreateWpts(xEnt)
                            If W IsNot Nothing Then
                                'labels
                                If xLr.LabelVisible Then
                                    W.ShowLabels = goPublic.GetLanguageValue(1210)
                                Else
                                    W.ShowLabels = goPublic.GetLanguageValue(1209)
                                End If
                                'add to map objects
                                L.MapObjects.Add(W)
                            Else
                                KmlErrCount += 1
                            End If
                        Case QuareRo.cLayers.KEY_STYLE_AREA
                            Dim A As cArea = CreateArea(xEnt)
                            If A IsNot Nothing Then
                                'labels
                                If xLr.LabelVisible Then
                                    A.ShowLabels = goPublic.GetLanguageValue(1210)
                                Else
                                    A.ShowLabels = goPublic.GetLanguageValue(1209)
                                End If
                                'add to map objects
                                L.MapObjects.Add(A)
                            Else
                                KmlErrCount += 1
                            End If
                        Case QuareRo.cLayers.KEY_STYLE_SEGMENT
                            ' Segments are not added to the layer here; they wait in SegmentList
                            ' until CreateTracksFromSegments places them inside tracks.
                            Dim S As cSegment = CreateSegment(xEnt)
                            If S IsNot Nothing Then
                                'labels
                                If xLr.LabelVisible Then
                                    S.ShowLabels = goPublic.GetLanguageValue(1210)
                                Else
                                    S.ShowLabels = goPublic.GetLanguageValue(1209)
                                End If
                                'add to temporary Segments array list
                                SegmentList.Add(S)
                            Else
                                KmlErrCount += 1
                            End If
                    End Select

                    'update progress bar
                    goPublic.Progress.Value += 1

                Next

                'add segments to tracks if needed
                If Not CreateTracksFromSegments(L, SegmentList) Then
                    ' A failure while building tracks counts as one error for the whole layer,
                    ' however many segments were involved.
                    KmlErrCount += 1
                End If

                'update progress bar
                goPublic.Progress.Value += 1

            Next

            'show info message about error entities
            If KmlErrCount > 0 Then
                ' One warning covers all failed entities and carries no count.
                MessageBox.Show(goPublic.GetLanguageValue(570),
                                goPublic.Script.ApplicationName + goPublic.GetLanguageValue(565), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

            'set result value
            Return G

        Catch ex As Exception
            ' An exception here discards the whole partly built group, unlike per-entity failures,
            ' which the builders absorb by returning Nothing.
            goPublic.LogError(goPublic.Script.ApplicationName, goPublic.Script.ModuleName, "cQuo1x", "ConvertToGroup", "", ex.Message, "", False)
            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' Copies the entity's name, note, tree image, visibility and editability, then its pen, point
    ''' and label styling, then one cPoint per stored point; any exception is logged and Nothing is
    ''' returned so ConvertToGroup can count it.
    ''' </summary>
    Private Function CreateRoute(ByVal xEnt As sEntities) As cRoute

        Try
            'create new map object
            Dim R As New cRoute
            R.Name = xEnt.eName
            R.Note = xEnt.eNote
            R.TreeImage = goPublic.ByteArrayToImage(xEnt.dImage)
            R.Detectable = xEnt.eEditable
            R.Visible = xEnt.eVisible

            'LineColor
            R.LineColor = Color.FromArgb(xEnt.dPen.Color)
            ' Color.FromArgb unpacks the stored 32-bit ARGB value, and transparency is the
            ' inverted alpha, so alpha 204 gives 51 and a fully opaque 255 gives 0.
            R.LineTransparency = 255 - R.LineColor.A

            'LineStyle
            R.LineStyle = goPublic.DashStyleToString(xEnt.dPen.DashStyle)
            ' The main pen gives line color, dash style and width, while the point marker width
            ' comes from the second pen, dPenEx.
            R.LineWidth = xEnt.dPen.Width

            'PointWidth
            R.PointWidth = xEnt.dPenEx.Width

            'PointColor
            R.PointColor = Color.FromArgb(xEnt.dBrush.Color1)
            R.PointTransparency = 255 - R.PointColor.A

            'LabelFont
            R.LabelFont = GetFont(xEnt)

            'LabelForeColor
            R.LabelForeColor = Color.FromArgb(xEnt.lFrontBrush.Color1)

            'LabelBackColor
            R.LabelBackColor = Color.FromArgb(xEnt.lBackBrush.Color1)
            R.LabelBackColorTransparency = 255 - R.LabelBackColor.A

            'LabelBorderColor
            R.LabelBorderColor = Color.FromArgb(xEnt.lPen.Color)

            'add points
            Dim EntPt As New sEntPoint
            ' Points are taken from pWgsPts in stored order; a route's shape is not expanded the
            ' way area shapes are.
            For Each EntPt In xEnt.pWgsPts
                Dim P As New cPoint(EntPt.X, EntPt.Y, EntPt.Z, False)
                ' The counter slot in the default name template is replaced by the point's 1-based
                ' position, formatted with the user's point name format; with a format of "000"
                ' the third point gets "003". An empty template leaves the point unnamed.
                P.Name = If(R.PointDefaultName <> "", Replace(R.PointDefaultName, FORMAT_NAME_NO, (R.Points.Count + 1).ToString(goPublic.Settings.PointNameFormat)), "")
                ' The note and date come from the point's own attributes, not the entity's; a
                ' point without these tags gets an empty note and PreparePointDateTime's fallback
                ' date.
                P.Note = GetAtributeTagValue(EntPt, VERTEX_NOTE)
                P.DateTime = PreparePointDateTime(EntPt)
                R.Points.Add(P)
            Next

            R.AfterEdit(False)

            'set result
            Return R
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.ApplicationName, goPublic.Script.ModuleName, "cQuo1x", "CreateRoute", "", ex.Message, "", False)
            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' Builds a waypoint set from one entity; unlike a route, its point width comes from the main
    ''' pen dPen, and each point is named after the entity and given the entity's image.
    ''' </summary>
    Private Function CreateWpts(ByVal xEnt As sEntities) As cWpts

        Try
            'create new map object
            Dim W As New cWpts
            W.Name = xEnt.eName
            W.Note = xEnt.eNote
            W.TreeImage = goPublic.ByteArrayToImage(xEnt.dImage)
            W.Detectable = xEnt.eEditable
            W.Visible = xEnt.eVisible

            'PointWidth
            W.PointWidth = xEnt.dPen.Width

            'PointColor
            W.PointColor = Color.FromArgb(xEnt.dBrush.Color1)
            W.PointTransparency = 255 - W.PointColor.A

            'LabelFont
            W.LabelFont = GetFont(xEnt)

            'LabelForeColor
            W.LabelForeColor = Color.FromArgb(xEnt.lFrontBrush.Color1)

            'LabelBackColor
            W.LabelBackColor = Color.FromArgb(xEnt.lBackBrush.Color1)
            W.LabelBackColorTransparency = 255 - W.LabelBackColor.A

            'LabelBorderColor
            W.LabelBorderColor = Color.FromArgb(xEnt.lPen.Color)

            'add points
            Dim EntPt As New sEntPoint
            Dim C As cContent
            For Each EntPt In xEnt.pWgsPts
                Dim P As New cPoint(EntPt.X, EntPt.Y, EntPt.Z, False)
                ' Every point of the entity shares the entity's name instead of a numbered default
                ' name.
                P.Name = xEnt.eName
                P.Note = GetAtributeTagValue(EntPt, VERTEX_NOTE)
                P.DateTime = PreparePointDateTime(EntPt)
                P.PointImage = goPublic.ByteArrayToImage(xEnt.dImage)
                W.Points.Add(P)
            Next

            'content
            If xEnt.pWgsPts.Count = 1 And xEnt.eAtr.Count > 0 Then
                W.Content = GetContent(xEnt)
            End If
            ' A non-empty note is appended as one more content item, after any attribute content.
            C = CreateContentFromNote(W.Note)
            If C IsNot Nothing Then
                W.Content.Add(C)
            End If

            W.AfterEdit(False)

            'set result
            Return W
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.ApplicationName, goPublic.Script.ModuleName, "cQuo1x", "CreateWpts", "", ex.Message, "", False)
            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' Builds an area: label styling first, then line, fill and point styling chosen by draw type
    ''' in SetAreaColors, then the outline points from GetEntityByType, which may expand two stored
    ''' points into many.
    ''' </summary>
    Private Function CreateArea(ByVal xEnt As sEntities) As cArea

        Try
            'create new map object
            Dim A As New cArea
            A.Name = xEnt.eName
            A.Note = xEnt.eNote
            A.TreeImage = goPublic.ByteArrayToImage(xEnt.dImage)
            A.Detectable = xEnt.eEditable
            A.Visible = xEnt.eVisible

            'LabelFont
            A.LabelFont = GetFont(xEnt)

            'LabelForeColor
            A.LabelForeColor = Color.FromArgb(xEnt.lFrontBrush.Color1)

            'LabelBackColor
            A.LabelBackColor = Color.FromArgb(xEnt.lBackBrush.Color1)
            A.LabelBackColorTransparency = 255 - A.LabelBackColor.A

            'LabelBorderColor
            A.LabelBorderColor = Color.FromArgb(xEnt.lPen.Color)

            'LineColor
            'LineWidth
            'FillColor
            'PointWidth
            'PointColor
            'ShowPoints
            SetAreaColors(xEnt, A)

            ' For squares, rectangles, circles and ellipses the stored points only define the
            ' shape, so they are expanded into an outline here; other draw types keep their stored
            ' points. A shape with fewer than two stored points throws, and the area is counted as
            ' an error.
            Dim PtList As ArrayList = GetEntityByType(xEnt.eDrawType, xEnt.pWgsPts)

            'add points
            Dim EntPt As New sEntPoint
            ' Points made by GetEntityByType carry empty attribute lists, so they get empty notes
            ' and fallback dates; only rectangle corners one and three keep the stored points'
            ' attributes.
            For Each EntPt In PtList
                Dim P As New cPoint(EntPt.X, EntPt.Y, EntPt.Z, False)
                P.Name = If(A.PointDefaultName <> "", Replace(A.PointDefaultName, FORMAT_NAME_NO, (A.Points.Count + 1).ToString(goPublic.Settings.PointNameFormat)), "")
                P.Note = GetAtributeTagValue(EntPt, VERTEX_NOTE)
                P.DateTime = PreparePointDateTime(EntPt)
                A.Points.Add(P)
            Next

            A.AfterEdit(False)

            'set result
            Return A
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.ApplicationName, goPublic.Script.ModuleName, "cQuo1x", "CreateArea", "", ex.Message, "", False)
            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' Builds a segment the same way as a route, and also keeps eParam1 in Tag because
    ''' CreateTracksFromSegments reads the track index from it.
    ''' </summary>
    Private Function CreateSegment(ByVal xEnt As sEntities) As cSegment

        Dim S As cSegment
        Try
            'create new map object
            S = New cSegment
            S.Name = xEnt.eName
            S.Note = xEnt.eNote
            S.TreeImage = goPublic.ByteArrayToImage(xEnt.dImage)
            ' A missing eParam1 becomes an empty tag, which CreateTracksFromSegments reads as
            ' track index 0.
            If xEnt.eParam1 IsNot Nothing Then
                S.Tag = xEnt.eParam1
            Else
                S.Tag = ""
            End If
            S.Detectable = xEnt.eEditable
            S.Visible = xEnt.eVisible

            'LineColor
            S.LineColor = Color.FromArgb(xEnt.dPen.Color)
            S.LineTransparency = 255 - S.LineColor.A

            'LineStyle
            S.LineStyle = goPublic.DashStyleToString(xEnt.dPen.DashStyle)
            S.LineWidth = xEnt.dPen.Width

            'PointWidth
            S.PointWidth = xEnt.dPenEx.Width

            'PointColor
            S.PointColor = Color.FromArgb(xEnt.dBrush.Color1)
            S.PointTransparency = 255 - S.PointColor.A

            'LabelFont
            S.LabelFont = GetFont(xEnt)

            'LabelForeColor
            S.LabelForeColor = Color.FromArgb(xEnt.lFrontBrush.Color1)

            'LabelBackColor
            S.LabelBackColor = Color.FromArgb(xEnt.lBackBrush.Color1)
            S.LabelBackColorTransparency = 255 - S.LabelBackColor.A

            'LabelBorderColor
            S.LabelBorderColor = Color.FromArgb(xEnt.lPen.Color)

            'add points
            Dim EntPt As New sEntPoint
            For Each EntPt In xEnt.pWgsPts
                Dim P As New cPoint(EntPt.X, EntPt.Y, EntPt.Z, False)
                P.Name = If(S.PointDefaultName <> "", Replace(S.PointDefaultName, FORMAT_NAME_NO, (S.Points.Count + 1).ToString(goPublic.Settings.PointNameFormat)), "")
                P.Note = GetAtributeTagValue(EntPt, VERTEX_NOTE)
                P.DateTime = PreparePointDateTime(EntPt)
                S.Points.Add(P)
            Next

            S.AfterEdit(False)

            'set result
            Return S
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.ApplicationName, goPublic.Script.ModuleName, "cQuo1x", "CreateSegment", "", ex.Message, "", False)
            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' Sets line and fill styling only for the shape draw types and the extended area type; other
    ''' area types, such as polygons, keep cArea's own values for these properties.
    ''' </summary>
    Private Sub SetAreaColors(Ent As sEntities, Area As cArea)
        'set area colors
        Select Case Ent.eDrawType
            ' Shape-based areas draw their outline and fill without point markers.
            Case QuareRo.cLayers.KEY_POINT_AREA,
                 QuareRo.cLayers.KEY_POINT_RECTANGLE,
                 QuareRo.cLayers.KEY_POINT_CIRCLE,
                 QuareRo.cLayers.KEY_POINT_ELLIPSE,
                 QuareRo.cLayers.KEY_POINT_ROUNDRECT

                'LineColor
                Area.LineColor = Color.FromArgb(Ent.dPen.Color)
                Area.LineTransparency = 255 - Area.LineColor.A
                Area.LineStyle = goPublic.DashStyleToString(Ent.dPen.DashStyle)
                Area.LineWidth = Ent.dPen.Width

                'FillColor
                Area.FillColor = Color.FromArgb(Ent.dBrushEx.Color1)
                Area.FillTransparency = 255 - Area.FillColor.A
                Area.FillStyle = goPublic.HatchStyleToString(Ent.dBrushEx.Style)
                Area.FillStyleColor = Color.FromArgb(Ent.dBrushEx.Color2)

                'ShowPoints
                Area.ShowPoints = False
                ' ConvertToGroup later replaces this label setting with the layer's LabelVisible
                ' choice.
                Area.ShowLabels = goPublic.GetLanguageValue(1209)

            ' The extended area type gets the same line and fill as the shapes, plus point width
            ' from dPenEx and point color from dBrush; ShowPoints and ShowLabels are not set here.
            Case QuareRo.cLayers.KEY_POINT_AREA_EX

                'LineColor
                Area.LineColor = Color.FromArgb(Ent.dPen.Color)
                Area.LineTransparency = 255 - Area.LineColor.A
                Area.LineStyle = goPublic.DashStyleToString(Ent.dPen.DashStyle)
                Area.LineWidth = Ent.dPen.Width

                'FillColor
                Area.FillColor = Color.FromArgb(Ent.dBrushEx.Color1)
                Area.FillTransparency = 255 - Area.FillColor.A
                Area.FillStyle = goPublic.HatchStyleToString(Ent.dBrushEx.Style)
                Area.FillStyleColor = Color.FromArgb(Ent.dBrushEx.Color2)

                'PointWidth
                Area.PointWidth = Ent.dPenEx.Width

                'PointColor
                Area.PointColor = Color.FromArgb(Ent.dBrush.Color1)
                Area.PointTransparency = 255 - Area.PointColor.A

        End Select

    End Sub


    ''' <summary>
    ''' The Font constructor throws for sizes of zero or less; such labels fall back to
    ''' goPublic.FontRegular.
    ''' </summary>
    Private Function GetFont(ByVal xEnt As sEntities) As Font
        Try
            ' The stored style integer is cast directly to FontStyle, whose flags combine, so a
            ' stored 3 means bold and italic.
            Return New Font(xEnt.lFont.Name, xEnt.lFont.Size, CType(xEnt.lFont.Style, FontStyle))
        Catch ex As Exception
            Return goPublic.FontRegular
        End Try

    End Function


    ''' <summary>
    ''' Groups a layer's segments into tracks by the index at the start of each segment's tag:
    ''' consecutive segments sharing an index go into one track, and a change of index starts a new
    ''' one. Indexes 0, 0, 1 give two tracks with two and one segments, while 0, 1, 0 give three
    ''' tracks, since only neighbours are compared. Each new track takes its first segment's name,
    ''' note and flags.
    ''' </summary>
    Private Function CreateTracksFromSegments(Layer As cLayer, Segments As ArrayList) As Boolean

        ' An empty list counts as success with nothing added, so layers without segments do not
        ' raise the error count.
        If Segments.Count < 1 Then Return True
        Try
            Dim T As cTrack = Nothing
            Dim S As cSegment = Nothing

            'KML data
            Dim ArrV() As String = Nothing
            ' TIndex holds the index of the track being filled; it starts at -1 so that the first
            ' segment, with index 0 or above, opens a track.
            Dim TIndex As Integer = -1
            Dim SIndex As Integer = -1

            For i As Integer = 0 To Segments.Count - 1
                'get segment
                S = Segments(i)

                'get KML data
                S.Tag = Replace(S.Tag, "<o><![CDATA[", "")
                ' The tag may be wrapped in an <o> element with a CDATA section; both wrappers are
                ' stripped before the tag is split on spaces.
                S.Tag = Replace(S.Tag, "]]></o>", "")
                ArrV = Split(S.Tag)
                ' Val reads the number in the first word, so a tag of "2 abc" gives 2 and an empty
                ' tag gives 0.
                SIndex = Val(ArrV(0))

                If SIndex <> TIndex Then
                    'create track, add segment
                    T = New cTrack
                    T.Name = S.Name
                    T.Note = S.Note
                    T.Detectable = S.Detectable
                    T.Visible = S.Visible

                    'set segment name and tag
                    S.Name = goPublic.GetLanguageValue(533) & ": " & (T.Segments.Count + 1)
                    ' The tag is cleared once its index has been used, so the converted segment
                    ' keeps none of the stored tag text.
                    S.Tag = ""

                    'add segment to track
                    T.Segments.Add(S)
                    ' The track joins the layer as soon as it is opened, and later segments with
                    ' the same index are added to this same object.
                    Layer.MapObjects.Add(T)
                    TIndex = SIndex
                Else
                    'set segment name and tag
                    S.Name = goPublic.GetLanguageValue(533) & ": " & (T.Segments.Count + 1)
                    S.Tag = ""

                    'add segment to track
                    T.Segments.Add(S)
                End If
            Next

            Return True
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.ApplicationName, goPublic.Script.ModuleName, "cQuo1x", "CreateTracksFromSegments", "", ex.Message, "", False)
            ' Tracks added before the exception stay in the layer; the caller counts a single
            ' error.
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Turns an entity's attributes into content items. Each attribute tag is split on the
    ''' separator "*|-|-|*", and only tags whose first part is "#DATA#" are kept: the attribute's
    ''' name plus the second part becomes the third argument, and the attribute data becomes the
    ''' payload. A tag without the separator yields one part and is skipped.
    ''' </summary>
    Private Function GetContent(ByVal xEnt As sEntities) As ArrayList

        Dim AL As New ArrayList
        Dim EntAtr As New sEntAttrib

        Dim ArrV() As String = Nothing

        For Each EntAtr In xEnt.eAtr
            ArrV = Split(EntAtr.Tag, "*|-|-|*")
            If ArrV.Length > 1 Then
                If ArrV(0) = "#DATA#" Then
                    Dim C As New cContent(EntAtr.Name, "", EntAtr.Name & ArrV(1), EntAtr.Data)
                    AL.Add(C)
                End If
            End If
        Next

        Return AL

    End Function


    ''' <summary>
    ''' Writes a non-empty note to one fixed file in the temporary folder and builds a content item
    ''' from that path; every call reuses the same file name. An empty note or a write failure gives
    ''' Nothing, which CreateWpts skips.
    ''' </summary>
    Private Function CreateContentFromNote(Note As String) As cContent

        Dim C As cContent = Nothing

        If Not Note = "" Then
            'temp file
            Dim f As String = goPublic.TemporaryFolder & "aaa.txt"
            'delete old file
            Try
                ' A failed delete is ignored because the StreamWriter below creates or overwrites
                ' the file anyway.
                If File.Exists(f) Then File.Delete(f)
            Catch ex As Exception
            End Try

            'create content from note
            Try
                Dim w As New StreamWriter(f)
                w.Write(Note.Replace(vbNewLine, vbCrLf))
                w.Flush()
                w.Close()

                ' Built only after the writer is closed, so the file holds the whole note when
                ' cContent receives its path.
                C = New cContent(f)
            Catch ex As Exception
                goPublic.LogError(goPublic.Script.ApplicationName, goPublic.Script.ModuleName, "cQuo1x", "CreateContentFromNote", "", ex.Message, "", False)
            End Try
        End If

        Return C

    End Function


    ''' <summary>
    ''' Returns the outline points for an area's draw type. Shape types store two defining points
    ''' and are expanded; stored points are converted from coordinate system 100 into the map
    ''' screen's system, and squares and ellipses also pass through screen pixels, so the outline
    ''' depends on the current map view. Other draw types return the stored list itself.
    ''' </summary>
    Private Function GetEntityByType(DrawType As String, pWgsPts As ArrayList) As ArrayList

        Dim al As New ArrayList

        Select Case DrawType
            ' The first point is the centre and the second lies on the edge; the result is an
            ' axis-aligned square in pixels whose half side equals their pixel distance.
            Case QuareRo.cLayers.KEY_POINT_AREA

                Dim P1 As sEntPoint = pWgsPts(0)
                Dim P2 As sEntPoint = pWgsPts(1)

                Dim P1ScrX As Double, P1ScrY As Double
                goPublic.WorldConverter.MathConvert(100, goPublic.MapScreen.CrdSysId, P1.X, P1.Y, P1ScrX, P1ScrY)
                Dim P2ScrX As Double, P2ScrY As Double
                goPublic.WorldConverter.MathConvert(100, goPublic.MapScreen.CrdSysId, P2.X, P2.Y, P2ScrX, P2ScrY)

                Dim P1XPix As Double
                Dim P1YPix As Double
                goPublic.MapScreenXYToPix(P1ScrX, P1ScrY, P1XPix, P1YPix)
                Dim P2XPix As Double
                Dim P2YPix As Double
                goPublic.MapScreenXYToPix(P2ScrX, P2ScrY, P2XPix, P2YPix)

                ' Assigning to Integer rounds the pixel distance; for a centre at (100,200) and an
                ' edge point at (103,204) the distance is 5, giving corners at x 95 and 105 and y
                ' 205 and 195.
                Dim rW As Integer = Sqrt((P2XPix - P1XPix) ^ 2 + (P2YPix - P1YPix) ^ 2)

                Dim X1 As Integer = P1XPix - rW
                Dim Y1 As Integer = P1YPix + rW
                Dim X2 As Integer = P1XPix + rW
                Dim Y2 As Integer = P1YPix - rW

                Dim L1X As Double, L1Y As Double
                ' Corners come in the order (X1,Y1), (X2,Y1), (X2,Y2), (X1,Y2), so the outline
                ' runs around the square without crossing.
                goPublic.MapScreenPixToXY(X1, Y1, L1X, L1Y)
                Dim L2X As Double, L2Y As Double
                goPublic.MapScreenPixToXY(X2, Y1, L2X, L2Y)
                Dim L3X As Double, L3Y As Double
                goPublic.MapScreenPixToXY(X2, Y2, L3X, L3Y)
                Dim L4X As Double, L4Y As Double
                goPublic.MapScreenPixToXY(X1, Y2, L4X, L4Y)

                Dim EntPt1 As New sEntPoint
                Dim EntPt2 As New sEntPoint
                Dim EntPt3 As New sEntPoint
                Dim EntPt4 As New sEntPoint

                ' New points get empty attribute lists, like points read from the file.
                EntPt1.pAtr = New ArrayList
                EntPt2.pAtr = New ArrayList
                EntPt3.pAtr = New ArrayList
                EntPt4.pAtr = New ArrayList

                goPublic.WorldConverter.MathConvert(goPublic.MapScreen.CrdSysId, 100, L1X, L1Y, EntPt1.X, EntPt1.Y)
                goPublic.WorldConverter.MathConvert(goPublic.MapScreen.CrdSysId, 100, L2X, L2Y, EntPt2.X, EntPt2.Y)
                goPublic.WorldConverter.MathConvert(goPublic.MapScreen.CrdSysId, 100, L3X, L3Y, EntPt3.X, EntPt3.Y)
                goPublic.WorldConverter.MathConvert(goPublic.MapScreen.CrdSysId, 100, L4X, L4Y, EntPt4.X, EntPt4.Y)

                al.Add(EntPt1)
                al.Add(EntPt2)
                al.Add(EntPt3)
                al.Add(EntPt4)

                Return al

            ' The two stored points are opposite corners, and the other two are made by swapping
            ' their screen X and Y values, so the rectangle is axis-aligned in the map screen's
            ' system rather than in pixels.
            Case QuareRo.cLayers.KEY_POINT_RECTANGLE
                Dim P1 As sEntPoint = pWgsPts(0)
                Dim P2 As sEntPoint = pWgsPts(1)

                Dim P1ScrX As Double, P1ScrY As Double
                goPublic.WorldConverter.MathConvert(100, goPublic.MapScreen.CrdSysId, P1.X, P1.Y, P1ScrX, P1ScrY)
                Dim P2ScrX As Double, P2ScrY As Double
                goPublic.WorldConverter.MathConvert(100, goPublic.MapScreen.CrdSysId, P2.X, P2.Y, P2ScrX, P2ScrY)

                Dim EntPt2 As New sEntPoint
                Dim EntPt4 As New sEntPoint

                EntPt2.pAtr = New ArrayList
                EntPt4.pAtr = New ArrayList

                goPublic.WorldConverter.MathConvert(goPublic.MapScreen.CrdSysId, 100, P2ScrX, P1ScrY, EntPt2.X, EntPt2.Y)
                goPublic.WorldConverter.MathConvert(goPublic.MapScreen.CrdSysId, 100, P1ScrX, P2ScrY, EntPt4.X, EntPt4.Y)

                ' The order P1, (P2.X,P1.Y), P2, (P1.X,P2.Y) walks the corners around the
                ' rectangle.
                al.Add(P1)
                al.Add(EntPt2)
                al.Add(P2)
                al.Add(EntPt4)

                Return al

            ' The first point is the centre and its CalculateDistanceWgs distance to the second is
            ' the radius; 360 points are placed at whole-degree bearings 0 to 359, so this circle
            ' is built from distances rather than on screen.
            Case QuareRo.cLayers.KEY_POINT_CIRCLE
                Dim P1 As sEntPoint = pWgsPts(0)
                Dim P2 As sEntPoint = pWgsPts(1)

                Dim Dist As Double = goPublic.CalculateDistanceWgs(P1.X, P1.Y, P2.X, P2.Y)

                For Bearing As Double = 0 To 359
                    Dim L1 As New sEntPoint
                    L1.pAtr = New ArrayList

                    goPublic.CalculateLonLatFromDistBearing(P1.X, P1.Y, Bearing, Dist, L1.X, L1.Y)
                    al.Add(L1)
                Next

                Return al
            ' The two stored points are opposite corners of the ellipse's bounding box in pixels;
            ' the centre is their midpoint and the radii are half their spans.
            Case QuareRo.cLayers.KEY_POINT_ELLIPSE
                Dim P1 As sEntPoint = pWgsPts(0)
                Dim P2 As sEntPoint = pWgsPts(1)

                Dim P1ScrX As Double, P1ScrY As Double
                goPublic.WorldConverter.MathConvert(100, goPublic.MapScreen.CrdSysId, P1.X, P1.Y, P1ScrX, P1ScrY)
                Dim P2ScrX As Double, P2ScrY As Double
                goPublic.WorldConverter.MathConvert(100, goPublic.MapScreen.CrdSysId, P2.X, P2.Y, P2ScrX, P2ScrY)

                Dim P1XPix As Integer
                Dim P1YPix As Integer
                goPublic.MapScreenXYToPix(P1ScrX, P1ScrY, P1XPix, P1YPix)
                Dim P2XPix As Integer
                Dim P2YPix As Integer
                goPublic.MapScreenXYToPix(P2ScrX, P2ScrY, P2XPix, P2YPix)

                ' Each division gives a Double that is rounded on assignment to Integer, with
                ' halves going to the even number; points at x 10 and 51 give a centre of 30 and a
                ' radius of 20.
                Dim XPix As Integer = (P1XPix + P2XPix) / 2
                Dim YPix As Integer = (P1YPix + P2YPix) / 2
                Dim rX As Integer = Abs(P1XPix - P2XPix) / 2
                Dim rY As Integer = Abs(P1YPix - P2YPix) / 2
                Dim LXPix As Integer
                Dim LYPix As Integer

                ' Degrees-to-radians factor; point i sits at angle i degrees around the centre,
                ' starting at the end of the horizontal radius.
                Dim Deg As Double = 0.017453292519943295
                For i As Double = 0 To 359
                    ' Offsets are rounded to whole pixels before the centre is added; with rX 20,
                    ' rY 10 and centre (30,30), angle 0 gives pixel (50,30) and angle 90 gives
                    ' (30,40).
                    LXPix = rX * Math.Cos(i * Deg)
                    LYPix = rY * Math.Sin(i * Deg)
                    LXPix = LXPix + XPix
                    LYPix = LYPix + YPix

                    Dim LX As Double, LY As Double
                    goPublic.MapScreenPixToXY(LXPix, LYPix, LX, LY)

                    Dim L1 As New sEntPoint
                    L1.pAtr = New ArrayList
                    goPublic.WorldConverter.MathConvert(goPublic.MapScreen.CrdSysId, 100, LX, LY, L1.X, L1.Y)
                    al.Add(L1)
                Next

                Return al
            Case Else
                ' Polygons, extended areas, rounded rectangles and any other draw type get back
                ' the same list object that was read from the file.
                Return pWgsPts
        End Select

    End Function


    ''' <summary>
    ''' Parses the point's DATE attribute with the current culture's rules. A missing tag or an
    ''' unparsable value falls back to the current time, and an unparsable value is also logged with
    ''' its text. The fallback passes through a string, so fractions of a second are dropped.
    ''' </summary>
    Private Function PreparePointDateTime(xWP As sEntPoint) As DateTime

        Dim Note As String = GetAtributeTagValue(xWP, POINT_DATE)

        'set time
        If Note <> "" Then
            Try
                Return DateTime.Parse(Note)
            Catch ex As Exception
                goPublic.LogError(goPublic.Script.ApplicationName, goPublic.Script.ModuleName, "cQuo1x", "PreparePointDateTime", "", ex.Message, Note, False)
                Return DateTime.Now.ToString()
            End Try
        End If

        Return DateTime.Now.ToString()

    End Function


    ''' <summary>
    ''' Reads the decompressed project with a BinaryReader in one fixed field order: four header
    ''' strings, the layer count and total entity count, then each layer with its entities, each
    ''' entity with its attributes and points, and each point with its attributes. Every field must
    ''' be read even when unused, because skipping or reordering one read shifts all the ones after
    ''' it. Returns True only when the whole structure is read; any read error is logged and gives
    ''' False.
    ''' </summary>
    Private Function OpenQuo1xProject(ByVal mS As MemoryStream, ByRef OpenLayers As ArrayList) As Boolean

        Dim OpenOK As Boolean = False

        Try
            Dim xLayer As New sLayer
            Dim xEnt As New sEntities
            Dim xWP As New sEntPoint
            Dim xAtr As New sEntAttrib

            Dim StreamIn As New BinaryReader(mS)
            Dim xProjectHeader As sProjectHeader

            'open header
            xProjectHeader.Name = StreamIn.ReadString()
            ' The header values are read to move past them; nothing below uses them.
            xProjectHeader.Version = StreamIn.ReadString()
            xProjectHeader.Created = StreamIn.ReadString()
            xProjectHeader.Note = StreamIn.ReadString()

            'number of layers
            Dim MaxLayers As Integer = StreamIn.ReadInt32()
            ' The total entity count only sets the progress bar maximum; the loops rely on the
            ' per-layer and per-entity counts.
            Dim EntCount As Integer = StreamIn.ReadInt32()
            'set progress bar
            goPublic.SetProgressBar(0, EntCount, 0, False)

            OpenLayers = New ArrayList
            For i As Integer = 0 To MaxLayers - 1

                'open layer data
                xLayer.Id = StreamIn.ReadInt32()
                ' The stored layer Id is read to keep the stream in step, then replaced by 0.
                xLayer.Id = 0
                xLayer.Name = StreamIn.ReadString()
                xLayer.Tag = StreamIn.ReadString()
                xLayer.Note = StreamIn.ReadString()
                xLayer.PlugKey = StreamIn.ReadString()

                'read picture if any
                Dim imgLen As Integer = StreamIn.ReadInt32()
                ' A length of -1 marks a missing image; otherwise exactly that many bytes follow.
                If imgLen > -1 Then
                    ReDim xLayer.PlugImage(imgLen)
                    xLayer.PlugImage = StreamIn.ReadBytes(imgLen)
                End If
                xLayer.Clickable = StreamIn.ReadBoolean()
                xLayer.Editable = StreamIn.ReadBoolean()
                xLayer.Visible = StreamIn.ReadBoolean()
                xLayer.LabelVisible = StreamIn.ReadBoolean()
                xLayer.IsProject = StreamIn.ReadBoolean()
                xLayer.VisibleRange.Enabled = StreamIn.ReadBoolean()
                xLayer.VisibleRange.MinMetersPerPixel = StreamIn.ReadDouble()
                xLayer.VisibleRange.MaxMetersPerPixel = StreamIn.ReadDouble()
                xLayer.TransparentColor = StreamIn.ReadInt32()
                xLayer.pCanBeNormalWithoutPlug = StreamIn.ReadBoolean()
                xLayer.pCanBeSaveable = StreamIn.ReadBoolean()
                xLayer.pCanBeExportable = StreamIn.ReadBoolean()
                xLayer.pChangeClickable = StreamIn.ReadBoolean()
                xLayer.pChangeEditable = StreamIn.ReadBoolean()
                xLayer.pChangeName = StreamIn.ReadBoolean()
                xLayer.pChangeNote = StreamIn.ReadBoolean()
                xLayer.pLayerActivationAction = StreamIn.ReadString()
                xLayer.pLayerActivationKey = StreamIn.ReadString()
                xLayer.pPlugNotExistAction = StreamIn.ReadString()
                xLayer.pChangeVisible = StreamIn.ReadBoolean()
                xLayer.pChangeVisibleRange = StreamIn.ReadBoolean()
                xLayer.pChangeLabelVisible = StreamIn.ReadBoolean()
                xLayer.pCanBePrintable = StreamIn.ReadBoolean()
                xLayer.Param1 = StreamIn.ReadString()
                xLayer.Param2 = StreamIn.ReadString()
                xLayer.EntCoordSysId = StreamIn.ReadInt32()
                'read layer entities
                Dim EntityCount As Integer = StreamIn.ReadInt32()
                ' Each layer, entity and point gets new lists before reading, so values appended
                ' for one record never go into the list of an earlier one.
                xLayer.Ent = New ArrayList

                For e As Integer = 0 To EntityCount - 1

                    'read entities data
                    xEnt.eId = StreamIn.ReadInt32()
                    xEnt.eName = StreamIn.ReadString()
                    xEnt.eTag = StreamIn.ReadString()
                    xEnt.eNote = StreamIn.ReadString()
                    xEnt.eClickAction = StreamIn.ReadString()
                    xEnt.eDrawType = StreamIn.ReadString()
                    xEnt.eVisible = StreamIn.ReadBoolean()
                    xEnt.eLabelVisible = StreamIn.ReadBoolean()
                    xEnt.eDynaSizeEnabled = StreamIn.ReadBoolean()
                    xEnt.eDelEntIfPtsLess = StreamIn.ReadInt32()
                    xEnt.dAngle = StreamIn.ReadSingle()
                    xEnt.dBrush.Color1 = StreamIn.ReadInt32()
                    xEnt.dBrush.Color2 = StreamIn.ReadInt32()
                    xEnt.dBrush.Style = StreamIn.ReadInt32()
                    xEnt.dBrushEx.Color1 = StreamIn.ReadInt32()
                    xEnt.dBrushEx.Color2 = StreamIn.ReadInt32()
                    xEnt.dBrushEx.Style = StreamIn.ReadInt32()
                    xEnt.dDynaSizeMeters = StreamIn.ReadDouble()

                    'read image if any
                    imgLen = StreamIn.ReadInt32()
                    If imgLen > -1 Then
                        ReDim xEnt.dImage(imgLen)
                        xEnt.dImage = StreamIn.ReadBytes(imgLen)
                    Else
                        ' An entity without an image gets dImage set to Nothing, which the
                        ' builders then hand to ByteArrayToImage.
                        xEnt.dImage = Nothing
                    End If
                    xEnt.dPen.Color = StreamIn.ReadInt32()
                    xEnt.dPen.DashStyle = StreamIn.ReadInt32()
                    xEnt.dPen.EndCap = StreamIn.ReadInt32()
                    xEnt.dPen.Height = StreamIn.ReadSingle()
                    xEnt.dPen.StartCap = StreamIn.ReadInt32()
                    xEnt.dPen.Width = StreamIn.ReadSingle()
                    xEnt.dPenEx.Color = StreamIn.ReadInt32()
                    xEnt.dPenEx.DashStyle = StreamIn.ReadInt32()
                    xEnt.dPenEx.EndCap = StreamIn.ReadInt32()
                    xEnt.dPenEx.Height = StreamIn.ReadSingle()
                    xEnt.dPenEx.StartCap = StreamIn.ReadInt32()
                    xEnt.dPenEx.Width = StreamIn.ReadSingle()
                    xEnt.dPenEx2.Color = StreamIn.ReadInt32()
                    xEnt.dPenEx2.DashStyle = StreamIn.ReadInt32()
                    xEnt.dPenEx2.EndCap = StreamIn.ReadInt32()
                    xEnt.dPenEx2.Height = StreamIn.ReadSingle()
                    xEnt.dPenEx2.StartCap = StreamIn.ReadInt32()
                    xEnt.dPenEx2.Width = StreamIn.ReadSingle()
                    xEnt.dPosition = StreamIn.ReadInt32()
                    xEnt.dText.DrawFont.Name = StreamIn.ReadString()
                    xEnt.dText.DrawFont.Size = StreamIn.ReadSingle()
                    xEnt.dText.DrawFont.Style = StreamIn.ReadInt32()
                    xEnt.dText.DrawText = StreamIn.ReadString()
                    xEnt.lBackBrush.Color1 = StreamIn.ReadInt32()
                    xEnt.lBackBrush.Color2 = StreamIn.ReadInt32()
                    xEnt.lDrawAtrIndex = StreamIn.ReadInt32()
                    xEnt.lDrawLabelId = StreamIn.ReadBoolean()
                    xEnt.lFont.Name = StreamIn.ReadString()
                    xEnt.lFont.Size = StreamIn.ReadSingle()
                    xEnt.lFont.Style = StreamIn.ReadInt32()
                    xEnt.lFrontBrush.Color1 = StreamIn.ReadInt32()
                    xEnt.lFrontBrush.Color2 = StreamIn.ReadInt32()
                    xEnt.lPen.Color = StreamIn.ReadInt32()
                    xEnt.lPen.DashStyle = StreamIn.ReadInt32()
                    xEnt.lPen.EndCap = StreamIn.ReadInt32()
                    xEnt.lPen.Height = StreamIn.ReadSingle()
                    xEnt.lPen.StartCap = StreamIn.ReadInt32()
                    xEnt.lPen.Width = StreamIn.ReadSingle()
                    xEnt.lPosition = StreamIn.ReadInt32()
                    xEnt.pWgsRect.X1 = StreamIn.ReadDouble()
                    xEnt.pWgsRect.Y1 = StreamIn.ReadDouble()
                    xEnt.pWgsRect.X2 = StreamIn.ReadDouble()
                    xEnt.pWgsRect.Y2 = StreamIn.ReadDouble()
                    xEnt.eAllowMapEdit = StreamIn.ReadBoolean()
                    xEnt.lLabelInCentroid = StreamIn.ReadBoolean()
                    xEnt.eClickable = StreamIn.ReadBoolean()
                    xEnt.eEditable = StreamIn.ReadBoolean()
                    xEnt.eSaveable = StreamIn.ReadBoolean()
                    xEnt.eExportable = StreamIn.ReadBoolean()
                    xEnt.ePrintable = StreamIn.ReadBoolean()
                    xEnt.pWgsCentroid.X = StreamIn.ReadDouble()
                    xEnt.pWgsCentroid.Y = StreamIn.ReadDouble()
                    xEnt.pWgsCentroid.Z = StreamIn.ReadDouble()
                    xEnt.eStyle = StreamIn.ReadString()
                    xEnt.eParam1 = StreamIn.ReadString()
                    xEnt.eParam2 = StreamIn.ReadString()

                    'read entities attributes
                    Dim AtrCount As Integer = StreamIn.ReadInt32()
                    xEnt.eAtr = New ArrayList
                    For y As Integer = 0 To AtrCount - 1
                        xAtr.Id = StreamIn.ReadInt32()
                        xAtr.Name = StreamIn.ReadString()
                        xAtr.Tag = StreamIn.ReadString()
                        xAtr.Type = StreamIn.ReadInt32()

                        ' The payload layout depends on Type: booleans, bytes, 32- and 64-bit
                        ' integers, singles, doubles and length-prefixed strings are read
                        ' directly, and byte arrays carry an Int32 length, with -1 meaning none.
                        Select Case xAtr.Type
                            Case QuareRo.cLayers.AtribType.[Boolean] : xAtr.Data = StreamIn.ReadBoolean()
                            Case QuareRo.cLayers.AtribType.[Byte] : xAtr.Data = StreamIn.ReadByte()
                            Case QuareRo.cLayers.AtribType.[Integer] : xAtr.Data = StreamIn.ReadInt32()
                            Case QuareRo.cLayers.AtribType.[Long] : xAtr.Data = StreamIn.ReadInt64()
                            Case QuareRo.cLayers.AtribType.[Single] : xAtr.Data = StreamIn.ReadSingle()
                            Case QuareRo.cLayers.AtribType.[Double] : xAtr.Data = StreamIn.ReadDouble()
                            Case QuareRo.cLayers.AtribType.[String] : xAtr.Data = StreamIn.ReadString()
                            Case QuareRo.cLayers.AtribType.Byte_Array
                                imgLen = StreamIn.ReadInt32()
                                If imgLen > -1 Then
                                    ReDim xAtr.Data(imgLen)
                                    xAtr.Data = StreamIn.ReadBytes(imgLen)
                                End If
                        End Select
                        xEnt.eAtr.Add(xAtr)
                    Next

                    'read entities way points
                    Dim WayPointCount As Integer = StreamIn.ReadInt32()
                    xEnt.pWgsPts = New ArrayList
                    xEnt.pLocalPts = New ArrayList

                    For w As Integer = 0 To WayPointCount - 1
                        xWP.X = StreamIn.ReadDouble()
                        xWP.Y = StreamIn.ReadDouble()
                        xWP.Z = StreamIn.ReadDouble()

                        'read attributes data
                        Dim WpAtrCount As Integer = StreamIn.ReadInt32()

                        xWP.pAtr = New ArrayList

                        For y As Integer = 0 To WpAtrCount - 1
                            xAtr.Id = StreamIn.ReadInt32()
                            xAtr.Name = StreamIn.ReadString()
                            xAtr.Tag = StreamIn.ReadString()
                            xAtr.Type = StreamIn.ReadInt32()
                            ' Point attributes use the same type-dependent layout as entity
                            ' attributes.
                            Select Case xAtr.Type
                                Case QuareRo.cLayers.AtribType.[Boolean] : xAtr.Data = StreamIn.ReadBoolean()
                                Case QuareRo.cLayers.AtribType.[Byte] : xAtr.Data = StreamIn.ReadByte()
                                Case QuareRo.cLayers.AtribType.[Integer] : xAtr.Data = StreamIn.ReadInt32()
                                Case QuareRo.cLayers.AtribType.[Long] : xAtr.Data = StreamIn.ReadInt64()
                                Case QuareRo.cLayers.AtribType.[Single] : xAtr.Data = StreamIn.ReadSingle()
                                Case QuareRo.cLayers.AtribType.[Double] : xAtr.Data = StreamIn.ReadDouble()
                                Case QuareRo.cLayers.AtribType.[String] : xAtr.Data = StreamIn.ReadString()
                                Case QuareRo.cLayers.AtribType.Byte_Array
                                    imgLen = StreamIn.ReadInt32()
                                    If imgLen > -1 Then
                                        ReDim xAtr.Data(imgLen)
                                        xAtr.Data = StreamIn.ReadBytes(imgLen)
                                    End If
                            End Select
                            'add attributes to way point
                            xWP.pAtr.Add(xAtr)
                        Next
                        xEnt.pWgsPts.Add(xWP)
                    Next

                    'add entities to layers
                    xLayer.Ent.Add(xEnt)

                    'set progress bar
                    goPublic.Progress.Value += 1
                Next

                'add layer to list of open layers, exclude lang plug
                If xLayer.PlugKey <> QuareRo.cLayers.KEY_PLUG_LANG Then
                    ' Language plug layers are still read in full to keep the stream aligned, but
                    ' are left out of the result.
                    OpenLayers.Add(xLayer)
                End If

            Next

            ' Closing the reader also closes the memory stream passed in.
            StreamIn.Close()
            OpenOK = True
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.ApplicationName, goPublic.Script.ModuleName, "cQuo1x", "OpenQuo1xProject", "", ex.Message, "", False)
            OpenOK = False
        End Try

        ' Runs after both success and failure; on success ConvertToGroup sets the bar up again for
        ' its own steps.
        goPublic.SetProgressBar(0, 0, 0, True)

        Return OpenOK

    End Function

    ''' <summary>
    ''' Fills in eStyle for records that stored only a draw type. Waypoint and point types become
    ''' waypoints and route types become routes. Segments become routes inside a route plug layer
    ''' and segments elsewhere, and every shape and polygon type becomes an area. Records that
    ''' already have a style, or whose draw type matches none of these, come back unchanged.
    ''' </summary>
    Private Function ConvertEntToNewForm(L As sLayer, ByVal xEnt As sEntities) As sEntities

        ' A Nothing string compares equal to "" in Visual Basic, so both missing and empty styles
        ' pass this test.
        If xEnt.eStyle = "" Or xEnt.eStyle Is Nothing Then
            Select Case xEnt.eDrawType
                'waypoints
                Case QuareRo.cLayers.KEY_POINT_WPTS, QuareRo.cLayers.KEY_POINT_POINT
                    xEnt.eStyle = QuareRo.cLayers.KEY_STYLE_WPTS
                'segment, route in route plug layer
                Case QuareRo.cLayers.KEY_POINT_SEGMENT
                    ' The layer's plug key decides how a segment is read, which is why the layer
                    ' is passed in.
                    Select Case L.PlugKey
                        Case QuareRo.cLayers.KEY_PLUG_ROUTE
                            xEnt.eStyle = QuareRo.cLayers.KEY_STYLE_ROUTE
                        Case Else
                            xEnt.eStyle = QuareRo.cLayers.KEY_STYLE_SEGMENT
                    End Select
                'route
                Case QuareRo.cLayers.KEY_POINT_ROUTE
                    xEnt.eStyle = QuareRo.cLayers.KEY_STYLE_ROUTE
                'area
                Case QuareRo.cLayers.KEY_POINT_ROUNDRECT, QuareRo.cLayers.KEY_POINT_AREA_EX, QuareRo.cLayers.KEY_POINT_AREA, QuareRo.cLayers.KEY_POINT_RECTANGLE,
                    QuareRo.cLayers.KEY_POINT_CIRCLE, QuareRo.cLayers.KEY_POINT_ELLIPSE, QuareRo.cLayers.KEY_POINT_POLYGON
                    xEnt.eStyle = QuareRo.cLayers.KEY_STYLE_AREA
            End Select
        End If

        Return xEnt

    End Function

    ''' <summary>
    ''' Returns the data of the first point attribute whose tag equals Tag, as text, or an empty
    ''' string when the point has no attribute list or no matching attribute.
    ''' </summary>
    Private Function GetAtributeTagValue(EntPt As sEntPoint, Tag As String) As String

        If EntPt.pAtr IsNot Nothing Then
            Dim EntAtr As New sEntAttrib
            For Each EntAtr In EntPt.pAtr
                If EntAtr.Tag = Tag Then Return EntAtr.Data.ToString()
            Next
        End If

        Return ""

    End Function

End Class
