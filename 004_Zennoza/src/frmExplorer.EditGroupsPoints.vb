' Copies and deletes project items and map points for the explorer's edit menu, working on the
' shared goPublic selection lists and project tree. Copy routines fill
' goPublic.Edit.ProjectClipboard in a fixed order: first the Script.CPROJ marker, then the type
' name of the first selected item, then a cloned collection of the selection. Cutting points runs
' the copy before the delete, because the delete disposes the very points the copy clones. Each
' non-silent delete ends by repopulating the view, redrawing, clearing ProjectSaved and
' ProjectDefault, and recording one undo history entry.
Partial Public Class frmExplorer
    Inherits System.Windows.Forms.Form

#Region " Edit Menu Handlers "

#Region " Copy Groups "

    ''' <summary>
    ''' Needs at least one item in SelectionProject, since index 0 is read without a check. The type
    ''' of that first item alone decides which clone routine handles the whole selection.
    ''' </summary>
    Private Sub CopyGroups()

        Me.Cursor = Cursors.WaitCursor
        goPublic.SetInfoText(goPublic.GetLanguageValue(303), False)

        ' clear the project clipboard
        goPublic.Edit.ProjectClipboard.Clear()

        ' add clipboard type
        goPublic.Edit.ProjectClipboard.Add(goPublic.Script.CPROJ)

        ' add super object type
        goPublic.Edit.ProjectClipboard.Add(goPublic.SelectionProject(0).GetType.Name)

        ' get super object type
        Select Case goPublic.SelectionProject(0).GetType.Name

            ' Type names are compared as plain strings, so a renamed class would fall through to
            ' the map object case.
            Case "cGroup"
                ' add disposable object
                goPublic.Edit.ProjectClipboard.Add(goPublic.CloneGroups(goPublic.SelectionProject))

            Case "cLayer"
                ' add disposable object
                goPublic.Edit.ProjectClipboard.Add(goPublic.CloneLayers(goPublic.SelectionProject))

            ' Any type other than cGroup or cLayer is cloned as map objects.
            Case Else
                ' add disposable object
                goPublic.Edit.ProjectClipboard.Add(goPublic.CloneMapObjects(goPublic.SelectionProject))

        End Select

        ' enable buttons
        If goPublic.Edit.PasteEnabled = False Then
            ' PrepareEdit runs only when paste goes from disabled to enabled, so later copies do
            ' not refresh the edit controls again.
            goPublic.Edit.PasteEnabled = True
            PrepareEdit()
        End If

        goPublic.SetInfoText("", True)
        Me.Cursor = Cursors.Default

    End Sub

#End Region

#Region " Delete Groups "

    ''' <summary>
    ''' Removes selected items at every level in one pass: groups, then layers in kept groups, then
    ''' map objects in kept layers, then segments in kept map objects. A removed parent is never
    ''' walked into, because its variable is set to Nothing right after Dispose. With
    ''' p_responseSilent True, the cursor, info text, view refresh, save flags and history entry are
    ''' all skipped.
    ''' </summary>
    Private Sub DeleteGroups(ByVal p_responseAsk As Boolean, _
                             Optional ByVal p_responseDirty As Boolean = False, _
                             Optional ByVal p_responseSilent As Boolean = False)

        ' delete mark selected objects
        Dim gx As cGroup = Nothing
        Dim lx As cLayer = Nothing
        Dim ox As cMapObject = Nothing
        Dim sx As cMapObject = Nothing

        Dim result As DialogResult

        ' should we ask?
        If p_responseAsk Then

            ' cofirm
            result = MessageBox.Show(goPublic.GetLanguageValue(280), _
                                     goPublic.Script.BANG + goPublic.GetLanguageValue(281), _
                                     MessageBoxButtons.YesNo, _
                                     MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

            ' no
            If result <> DialogResult.Yes Then

                ' exit method
                Exit Sub
            End If
        End If

        ' Silent mode is checked on its own, so a silent call can still show the confirmation
        ' dialog when p_responseAsk is True.
        If p_responseSilent = False Then

            Me.Cursor = Cursors.WaitCursor
            goPublic.SetInfoText(goPublic.GetLanguageValue(304), False)

        End If

        gx = Nothing : lx = Nothing : ox = Nothing : sx = Nothing

        ' run backwards cause of indexes
        For ii As Integer = goPublic.Groups.Count - 1 To 0 Step -1

            ' Going from the last index to the first keeps RemoveAt from shifting unvisited items.
            ' With three groups, removing index 1 leaves index 0 where it was, and index 0 is
            ' still to come.
            gx = CType(goPublic.Groups.Item(ii), cGroup)

            ' check for group selection
            If gx.Selected Then
                goPublic.Groups.RemoveAt(ii)
                gx.Dispose()
                gx = Nothing
            End If

            ' check if null
            If gx Is Nothing = False Then

                ' run backwards cause of indexes
                For jj As Integer = gx.Layers.Count - 1 To 0 Step -1

                    lx = CType(gx.Layers.Item(jj), cLayer)

                    ' check for layer selection
                    If lx.Selected Then

                        gx.Layers.RemoveAt(jj)
                        lx.Dispose()
                        lx = Nothing
                    End If

                    ' check if null
                    If lx Is Nothing = False Then

                        ' run backwards cause of indexes
                        For kk As Integer = lx.MapObjects.Count - 1 To 0 Step -1

                            ox = CType(lx.MapObjects.Item(kk), cMapObject)

                            ' check for layer selection
                            If ox.Selected Then

                                lx.MapObjects.RemoveAt(kk)
                                ox.Dispose()
                                ox = Nothing
                            End If

                            ' check if null
                            If ox Is Nothing = False Then

                                ' run backwards cause of indexes
                                For ll As Integer = ox.Segments.Count - 1 To 0 Step -1

                                    ' Segments are cast to cMapObject. They are only removed,
                                    ' never searched further.
                                    sx = CType(ox.Segments.Item(ll), cMapObject)

                                    ' check for layer selection
                                    If sx.Selected Then

                                        ox.Segments.RemoveAt(ll)
                                        sx.Dispose()
                                        sx = Nothing
                                    End If
                                Next 'loop segments
                            End If
                        Next 'loop mapobjects
                    End If
                Next 'loop layers
            End If
        Next  'loop groups

        ' let others response
        If Not p_responseSilent Then

            ' The project tree is rebuilt first, then AfterSelectProject is called with Nothing
            ' arguments so the views follow the new selection.
            PopulateProject("", False)
            AfterSelectProject(Nothing, Nothing)

            ' redraw
            goPublic.RedrawScreen(False, True, True, False, True)

            ' flag project
            goPublic.ProjectSaved = False
            goPublic.ProjectDefault = False

            ' p_responseDirty only chooses which of two language entries names the history step.
            If p_responseDirty Then

                goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(330))

            Else

                goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(331))

            End If

            goPublic.SetInfoText("", True)

            Me.Cursor = Cursors.Default

        End If
    End Sub

#End Region

#Region " Cut Points "

    ''' <summary>
    ''' The order matters: DeletePoints disposes the selected points, so the clones must be made
    ''' first. Passing False skips the confirmation, and True picks the cut history label.
    ''' </summary>
    Private Sub CutPoints()

        ' copy the selected points
        CopyPoints()

        ' delete selected points
        DeletePoints(False, True)

    End Sub

#End Region

#Region " Copy Points "

    ''' <summary>
    ''' Uses the same clipboard layout as CopyGroups, but reads the type name and clones from
    ''' SelectionPoints. At least one point must be selected.
    ''' </summary>
    Private Sub CopyPoints()

        Me.Cursor = Cursors.WaitCursor
        goPublic.SetInfoText(goPublic.GetLanguageValue(305), False)

        ' clear the project clipboard
        goPublic.Edit.ProjectClipboard.Clear()

        ' add clipboard type
        goPublic.Edit.ProjectClipboard.Add(goPublic.Script.CPROJ)

        ' add super object type
        goPublic.Edit.ProjectClipboard.Add(goPublic.SelectionPoints(0).GetType.Name)

        ' add disposable object
        goPublic.Edit.ProjectClipboard.Add(goPublic.ClonePoints(goPublic.SelectionPoints))

        ' enable buttons
        If goPublic.Edit.PasteEnabled = False Then
            goPublic.Edit.PasteEnabled = True
            PrepareEdit()
        End If

        goPublic.SetInfoText("", True)
        Me.Cursor = Cursors.Default

    End Sub

#End Region

#Region " Delete Points "

    ''' <summary>
    ''' Works only on the map object at SelectionProject(0). CType throws if that item is not a
    ''' cMapObject. Points are removed from last to first, so RemoveAt does not skip any neighbours.
    ''' </summary>
    Private Sub DeletePoints(ByVal p_responseAsk As Boolean, _
                             Optional ByVal p_responseDirty As Boolean = False)

        ' selected points
        Dim mx As cMapObject
        Dim px As cPoint = Nothing

        Dim result As DialogResult

        ' should we ask?
        If p_responseAsk Then

            ' cofirm
            result = MessageBox.Show(goPublic.GetLanguageValue(283), _
                                     goPublic.Script.BANG + goPublic.GetLanguageValue(281), _
                                     MessageBoxButtons.YesNo, _
                                     MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

            ' no
            If result <> DialogResult.Yes Then
                ' quit method
                Exit Sub
            End If
        End If

        ' wait up
        Me.Cursor = Cursors.WaitCursor
        goPublic.SetInfoText(goPublic.GetLanguageValue(306), False)

        ' get map object ref
        mx = CType(goPublic.SelectionProject(0), cMapObject)

        ' init
        px = Nothing

        ' run backwards cause of indexes
        For ii As Integer = mx.Points.Count - 1 To 0 Step -1

            ' get point
            px = CType(mx.Points.Item(ii), cPoint)

            ' check for selectino
            If px.Selected Then

                ' remove from map object
                mx.Points.RemoveAt(ii)

                ' dispose
                px.Dispose()
                px = Nothing

            End If 'selected
        Next

        ' do mapobject processing
        mx.AfterEdit(False)

        ' A ProfileIndex of -1 means no profile is tied to this map object, so the profile redraw
        ' is skipped.
        If mx.ProfileIndex <> -1 Then

            ' redraw profile
            goPublic.RedrawProfile(mx.ProfileIndex, True)
        End If

        ' sync and select it
        PopulateContent(-1, False)
        ' PopulateContent(-1, False) rebuilds the point list, and AfterSelectContent then syncs
        ' the views with it. This runs only after AfterEdit has processed the reduced point list.
        AfterSelectContent(Nothing, Nothing)

        ' redraw screen
        goPublic.RedrawScreen(False, True, True, False, True)

        ' flag project
        goPublic.ProjectSaved = False
        goPublic.ProjectDefault = False

        ' True gives the history label used by CutPoints, False the one used by a plain delete.
        If p_responseDirty Then

            goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(332))

        Else

            goPublic.Edit.RecordHistory(goPublic.GetLanguageValue(333))

        End If

        goPublic.SetInfoText("", True)
        Me.Cursor = Cursors.Default

    End Sub

#End Region

#End Region

End Class
