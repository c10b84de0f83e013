' Builds and manages the printable page areas drawn over the map for the advanced print form. Page
' settings and values are read from an XML document and clamped into the form's numeric controls.
' SetNewCfg turns the paper size, margins, map size and overlaps into the form-wide size fields
' and a metres-per-pixel factor; CreateAreas calls it before laying out new area objects. The
' areas live in one layer inside a group that CreateAppGroup registers with goPublic.AppGroups and
' DisposeAppGroup removes again. Hit-testing and the pages list both read that same layer.
Imports Zennoza.clsGpsToolsNet2

Partial Public Class frmAdvancedPrint
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Group registered with goPublic.AppGroups by CreateAppGroup, holding ExportPagesLayer as its
    ''' only layer.
    ''' </summary>
    Private ExportLayer As cGroup
    ''' <summary>
    ''' Its MapObjects are the page areas; it stays Nothing until CreateAppGroup runs, so every
    ''' method that walks it depends on that call.
    ''' </summary>
    Private ExportPagesLayer As cLayer
    ''' <summary>
    ''' Running number handed to GetAreaObject for each new area; CreateAreas resets it to 0 first.
    ''' </summary>
    Dim ExportAreaCounter As Integer
    ''' <summary>
    ''' Set by SetNewCfg: WidthCm and HeightCm come out equal to the paper size in the printer's
    ''' hundredths of an inch after any landscape swap, while the Pix fields hold control values
    ''' divided by 0.254.
    ''' </summary>
    Dim WidthCm As Single
    Dim HeightCm As Single
    Dim WidthPix As Single
    Dim HeightPix As Single
    ''' <summary>
    ''' These two hold the map width and height, not overlaps; the four Overlap*Pix fields below
    ''' hold each side's overlap.
    ''' </summary>
    Dim WidthOverlapPix As Single
    Dim HeightOverlapPix As Single
    Dim OverlapLeftPix As Single
    Dim OverlapRightPix As Single
    Dim OverlapTopPix As Single
    Dim OverlapBottomPix As Single
    ''' <summary>
    ''' Set by SetNewCfg as the map screen zoom factor divided by its current metres per pixel,
    ''' times 0.000254 times the map scale.
    ''' </summary>
    Dim MetersPerPixel As Double

#Region "Read/Write"

    ''' <summary>
    ''' Each settings group has its own Try, so a bad value is logged with its step number and the
    ''' later groups are still applied. Empty text leaves a setting unchanged, and Val turns
    ''' non-numeric text into 0.
    ''' </summary>
    Private Sub SetDefaultPageSettings(ByVal Xdoc As Xml.XmlDocument)
        Dim Value As String = Nothing

        Try
            NewCfg.DefaultPageSettings.Landscape = ReadBooleanValueFromXml(Xdoc, "Landscape", False)
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.Err, goPublic.Script.ModuleName, "frmPrint", "SetDefaultPageSettings", "1", ex.Message, "", False)
        End Try

        Try
            Value = ReadStringValueFromXml(Xdoc, "LeftMargin")
            If Value = "" Then
            Else
                NewCfg.DefaultPageSettings.Margins.Left = Val(Value)
            End If
            Value = ReadStringValueFromXml(Xdoc, "RightMargin")
            If Value = "" Then
            Else
                NewCfg.DefaultPageSettings.Margins.Right = Val(Value)
            End If
            Value = ReadStringValueFromXml(Xdoc, "TopMargin")
            If Value = "" Then
            Else
                NewCfg.DefaultPageSettings.Margins.Top = Val(Value)
            End If
            Value = ReadStringValueFromXml(Xdoc, "BottomMargin")
            If Value = "" Then
            Else
                NewCfg.DefaultPageSettings.Margins.Bottom = Val(Value)
            End If
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.Err, goPublic.Script.ModuleName, "frmPrint", "SetDefaultPageSettings", "2", ex.Message, "", False)
        End Try

        Try
            Value = ReadStringValueFromXml(Xdoc, "PaperKind")
            If Value = "" Then
            Else
                ' The stored value is matched by RawKind against the printer's own paper sizes;
                ' with no match the current paper size stays.
                Dim RawKind As Integer = Val(Value)
                For Each PaperKind As Drawing.Printing.PaperSize In NewCfg.PrinterSettings.PaperSizes
                    If PaperKind.RawKind = RawKind Then
                        NewCfg.DefaultPageSettings.PaperSize = PaperKind
                        Exit For
                    End If
                Next PaperKind
            End If
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.Err, goPublic.Script.ModuleName, "frmPrint", "SetDefaultPageSettings", "3", ex.Message, "", False)
        End Try

        Try
            Value = ReadStringValueFromXml(Xdoc, "PaperSource")
            If Value = "" Then
            Else
                ' Matched the same way against the printer's paper sources; with no match the
                ' current source stays.
                Dim RawKind As Integer = Val(Value)
                For Each PaperSource As Drawing.Printing.PaperSource In NewCfg.PrinterSettings.PaperSources
                    If PaperSource.RawKind = RawKind Then
                        NewCfg.DefaultPageSettings.PaperSource = PaperSource
                        Exit For
                    End If
                Next PaperSource
            End If
        Catch ex As Exception
            goPublic.LogError(goPublic.Script.Err, goPublic.Script.ModuleName, "frmPrint", "SetDefaultPageSettings", "4", ex.Message, "", False)
        End Try

    End Sub

    ''' <summary>
    ''' Empty text leaves the control untouched.
    ''' </summary>
    Private Sub SetNumValue(ByVal Num As NumericUpDown, ByVal Value As String)

        If Value = "" Then Exit Sub

        Try
            Dim ProposedValue As Decimal
            ' Val only accepts a period as decimal point, so the locale separator is swapped
            ' first: with a comma separator "2,5" gives 2.5 rather than 2.
            ProposedValue = Val(Value.Replace(goPublic.DecimalSeparator, "."))
            ' Setting Value outside Minimum..Maximum throws, so the number is clamped first; 150
            ' into a 0..100 control becomes 100.
            If ProposedValue < Num.Minimum Then ProposedValue = Num.Minimum
            If ProposedValue > Num.Maximum Then ProposedValue = Num.Maximum
            Num.Value = ProposedValue

        Catch ex As Exception
            goPublic.LogError(goPublic.Script.Err, goPublic.Script.ModuleName, "frmPrint", "SetNumValue", "1", ex.Message, Num.ToString & " -> " & Value, False)
        End Try

    End Sub

    ''' <summary>
    ''' Reads a packed ARGB integer. Empty text, or a number that fails conversion such as one
    ''' beyond the Integer range, falls back to blue.
    ''' </summary>
    Private Function GetColor(ByVal Value As String) As Drawing.Color

        If Value = "" Then Return Color.Blue

        Try
            Return Color.FromArgb(Val(Value))

        Catch ex As Exception
            goPublic.LogError(goPublic.Script.Err, goPublic.Script.ModuleName, "frmPrint", "GetColor", "1", ex.Message, Value, False)
            Return Color.Blue
        End Try

    End Function

#End Region

#Region "Map Window Methods"

    ''' <summary>
    ''' While chkLockMovePages is checked nothing is added, so no page can be picked up.
    ''' </summary>
    Public Overloads Sub FindMapObjectsOnPosition(ByVal LocalX As Double, ByVal LocalY As Double, ByVal SensitivePixels As Single, ByVal mg As Drawing.Graphics, ByRef Result As Collections.ArrayList, ByRef MapToolTipText As String)

        If chkLockMovePages.Checked Then Exit Sub
        Dim mov As cArea = Nothing

        ' Normally only visible, detectable areas under the point are returned, each adding its
        ' MarkOnMap text to the tooltip. With chkMoveAllPages checked, every area is returned
        ' whatever its position or visibility, and the tooltip is left unchanged.
        If chkMoveAllPages.Checked = False Then
            For I As Integer = 0 To ExportPagesLayer.MapObjects.Count - 1
                mov = ExportPagesLayer.MapObjects.Item(I)
                If mov.Visible And mov.Detectable Then
                    If mov.IsOnPosition(LocalX, LocalY, SensitivePixels, True) = True Then
                        Result.Add(mov)
                        MapToolTipText = MapToolTipText & mov.MarkOnMap(mg) & vbCrLf
                    End If
                End If
            Next I
        Else
            For I As Integer = 0 To ExportPagesLayer.MapObjects.Count - 1
                mov = ExportPagesLayer.MapObjects.Item(I)
                Result.Add(mov)
                mov.MarkOnMap(mg)
            Next I

        End If
    End Sub

#End Region

#Region "AppGroup"

    ''' <summary>
    ''' Must run before any method that reads ExportPagesLayer.
    ''' </summary>
    Private Sub CreateAppGroup()

        ExportLayer = New cGroup
        ExportLayer.Tag = "GrupoPantallasExportación"
        ExportLayer.Animated = False
        ExportLayer.AppGroupPrint = False
        goPublic.AppGroups.Add(ExportLayer)

        ExportPagesLayer = New cLayer
        ExportPagesLayer.Tag = "CapaAreasExportación"
        ExportLayer.Layers.Add(ExportPagesLayer)

    End Sub

    ''' <summary>
    ''' The group is unregistered and the areas are disposed without their own redraw. The screen is
    ''' then redrawn once, except while the application is unloading.
    ''' </summary>
    Private Sub DisposeAppGroup()

        goPublic.AppGroups.Remove(ExportLayer)
        ClearPageObjects(False, False)

        ExportLayer.Layers.Clear()
        If goPublic.UnloadingApplication Then Exit Sub
        goPublic.RedrawScreen(False, True, True, False, True)

    End Sub

#End Region

#Region "Cfg"

    ''' <summary>
    ''' Example for A4 portrait at 827 by 1169 hundredths of an inch: PaperWidthCm is 827 * 0.254 /
    ''' 1000 = 0.210058, and WidthCm turns that back into 827.
    ''' </summary>
    Private Sub SetNewCfg()

        Dim PaperWidth As Integer = NewCfg.DefaultPageSettings.PaperSize.Width
        Dim PaperHeight As Integer = NewCfg.DefaultPageSettings.PaperSize.Height
        If NewCfg.DefaultPageSettings.Landscape = True Then
            PaperWidth = NewCfg.DefaultPageSettings.PaperSize.Height
            PaperHeight = NewCfg.DefaultPageSettings.PaperSize.Width
        End If
        ' A hundredth of an inch is 0.254 mm, so multiplying by 0.254 and dividing by 1000 yields
        ' metres, whatever the variable names say.
        Dim PaperWidthCm As Double = PaperWidth * 0.254 / 1000
        Dim PaperHeightCm As Double = PaperHeight * 0.254 / 1000

        ' Each control value is divided by 1000 here and later by 0.0254 / 100; 2540 in
        ' numPositionLeft gives 2.54 and then WidthPix 10000.
        Dim MarginLeftCm As Double = numPositionLeft.Value / 1000D
        Dim MarginTopCm As Double = numPositionTop.Value / 1000D

        Dim MapScale As Double = CDbl(numMapScale.Value)
        Dim MapWidthCm As Double = numMapWidth.Value / 1000D
        Dim MapHeightCm As Double = numMapHeight.Value / 1000D

        Dim OverlapLeftCm As Double = numMapOverlapLeft.Value / 1000D
        Dim OverlapRightCm As Double = numMapOverlapRight.Value / 1000D
        Dim OverlapTopCm As Double = numMapOverlapTop.Value / 1000D
        Dim OverlapBottomCm As Double = numMapOverlapBottom.Value / 1000D


        Dim NetTopLeftCmX As Double = MarginLeftCm
        Dim NetTopLeftCmY As Double = MarginTopCm
        ' With overlap enabled, the left and top overlaps move the net top-left corner further in.
        If chkMapOverlapEnabled.Checked Then
            NetTopLeftCmX += OverlapLeftCm
            NetTopLeftCmY += OverlapTopCm
        End If

        WidthCm = PaperWidthCm * 100 / 0.0254
        HeightCm = PaperHeightCm * 100 / 0.0254
        WidthPix = NetTopLeftCmX * 100 / 0.0254
        HeightPix = NetTopLeftCmY * 100 / 0.0254
        WidthOverlapPix = MapWidthCm * 100 / 0.0254
        HeightOverlapPix = MapHeightCm * 100 / 0.0254

        OverlapLeftPix = OverlapLeftCm * 100 / 0.0254
        OverlapRightPix = OverlapRightCm * 100 / 0.0254
        OverlapTopPix = OverlapTopCm * 100 / 0.0254
        OverlapBottomPix = OverlapBottomCm * 100 / 0.0254

        ' WidthCm is PaperWidthCm times 100 / 0.0254, so this ratio is 0.000254 for any non-zero
        ' paper size. RealAreaCm is therefore 0.000254 times the map scale; at 25000 that is 6.35.
        Dim RealWidthDcm As Double = PaperWidthCm / WidthCm
        Dim RealHeightDcm As Double = PaperHeightCm / HeightCm
        Dim RealAreaDcm As Double = (RealWidthDcm + RealHeightDcm) / 2
        Dim RealAreaCm As Double = RealAreaDcm * MapScale
        ' Both are seeded with -1 and passed to CalculateMetersPerPixel along with the map screen
        ' extent and pixel size.
        Dim InchPerPixel As Double = -1
        Dim CmPerPixel As Double = -1
        Dim CurrentMetersPerPixel As Double = goPublic.CalculateMetersPerPixel(goPublic.MapScreen.ZoomFactor, goPublic.MapScreen.CrdSysId, goPublic.MapScreen.X1, goPublic.MapScreen.Y1, goPublic.MapScreen.X2, goPublic.MapScreen.Y2, CInt(goPublic.MapScreen.Xpix), CInt(goPublic.MapScreen.Ypix), InchPerPixel, CmPerPixel)
        ' With ZoomFactor 1, CurrentMetersPerPixel 2 and RealAreaCm 6.35, MetersPerPixel is 3.175.
        MetersPerPixel = ((goPublic.MapScreen.ZoomFactor / CurrentMetersPerPixel) * RealAreaCm)

    End Sub

#End Region

#Region "AreaText"

    ''' <summary>
    ''' SetNewCfg runs first so the sizes are current, then the old areas are disposed before new
    ''' ones are made.
    ''' </summary>
    Private Sub CreateAreas(ByVal RestrictionPolygon As ArrayList)

        goPublic.SetMouseCursor(System.Windows.Forms.Cursors.WaitCursor)
        goPublic.SetInfoText(goPublic.GetLanguageValue(900, "", "", "", "", "", "", ""), False)
        SetNewCfg()
        ClearPageObjects(False, False)

        ExportAreaCounter = 0
        ' Without a selection source, one area centred on the map screen is added as number 1, and
        ' RestrictionPolygon is ignored. Otherwise CreateTotalArea lays areas out over that
        ' polygon.
        If rbSourceSelection.Checked = False Then
            ' AREAS
            CreateOneAreaCenter(goPublic.MapScreen.Xc, goPublic.MapScreen.Yc)
            ExportAreaCounter += 1
            Dim NewMapObject As cArea = GetAreaObject(goPublic.MapScreen.Xc, goPublic.MapScreen.Yc, ExportAreaCounter)
            ExportPagesLayer.MapObjects.Add(NewMapObject)
        Else
            CreateTotalArea(RestrictionPolygon)
        End If

        ' Zoom correction is reset and the screen redrawn once so the new areas show.
        goPublic.ResetZoomCorrectionY()
        goPublic.RedrawScreen(False, True, True, False, True)

        goPublic.SetInfoText("", True)
        goPublic.SetMouseCursor(System.Windows.Forms.Cursors.Default)


    End Sub

    ''' <summary>
    ''' Disposes every area and empties the layer. ShowProgress wraps this in a wait cursor and
    ''' status text, and Redraw repaints afterwards.
    ''' </summary>
    Private Sub ClearPageObjects(ByVal ShowProgress As Boolean, ByVal Redraw As Boolean)

        If ShowProgress Then
            goPublic.SetMouseCursor(System.Windows.Forms.Cursors.WaitCursor)
            goPublic.SetInfoText(goPublic.GetLanguageValue(1629, "", "", "", "", "", "", ""), False)
        End If

        For Each O As cMapObject In ExportPagesLayer.MapObjects
            O.Dispose()
            O = Nothing
        Next
        ExportPagesLayer.MapObjects.Clear()
        If Redraw = True Then goPublic.RedrawScreen(False, True, True, False, True)

        If ShowProgress Then
            goPublic.SetInfoText("", True)
            goPublic.SetMouseCursor(System.Windows.Forms.Cursors.Default)
        End If

    End Sub

    ''' <summary>
    ''' The list follows the layer's order. BeginUpdate/EndUpdate stop a repaint per item, and an
    ''' item not in the list, such as Nothing, leaves no item selected.
    ''' </summary>
    Private Sub RefreshPagesList(ByVal NewSelectedItem As cMapObject)

        goPublic.SetMouseCursor(System.Windows.Forms.Cursors.WaitCursor)

        lstPages.BeginUpdate()
        lstPages.Items.Clear()
        For Each O As cMapObject In ExportPagesLayer.MapObjects
            lstPages.Items.Add(O)
        Next
        lstPages.SelectedItem = NewSelectedItem
        lstPages.EndUpdate()

        goPublic.SetMouseCursor(System.Windows.Forms.Cursors.Default)
    End Sub

#End Region

End Class
