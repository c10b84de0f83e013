Imports System.IO
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports System.Web
Imports System.Math
Imports DotNetMagic.Common
Imports DotNetMagic.Controls

Imports DravaRex
Imports PixTwixLib

Partial Public Class cPublic

#Region "Import"

	'======================================================================================================
	' Import  
	'======================================================================================================
	Public Function ImportFromFile(ByVal File As String, ByVal IE As sImportExport) As Boolean
	
		' Returns true, if Project has been changed (file loaded)
		RefreshWindows()

		' Formats with their own dialog or reader are handled here, and every other code goes
		' through GpsBabel to gpx.
		Select Case IE.Code

			Case "convcsv"												' delimited text file
				Dim FrmTextIE As New frmImportTextDelimited
				FrmTextIE.Init(File)
				FrmTextIE.ShowDialog(GetMainForm())
				FrmTextIE.Dispose()
				Return True

			Case "Zennoza"													' QT2
				If ImportQT2ToProject(File) = False Then Return False
				frmMain.fExplorer.PopulateProject("", True)
				RedrawScreen(False, True, True, False, True)				' project modified 
            	' The project now differs from its saved file, so closing it will ask about
            	' saving.
            	ProjectSaved = False										' new project, not saved yet
            	ProjectDefault = False								        ' changed from previous project
            	Edit.RecordHistory(GetLanguageValue(430, "", "", "", "", "", "", ""))		' get name to localize language
				Return True

			Case "shp"												    ' Esri Shape file
				Dim FrmShape As New frmImportShape
				FrmShape.ShapeFile = File
				FrmShape.ShowDialog(GetMainForm())
				FrmShape.Dispose()
				Return True

			Case "qmxt"
				Dim i As Integer
				Dim Layer As cLayer
				Dim iGroup As cGroup
				' i is handed to the converter here and then reused for the new group's index
				' below.
				Layer = ConvertQmxtGpsLogToLayer(File, True, i)
				If (Layer Is Nothing) Then Return False
				SetMapObjectsMoveableState(Layer, False)
				iGroup = New cGroup
				iGroup.Name = Path.GetFileName(File)
				iGroup.Layers.Add(Layer)
				' Groups.Add returns the zero-based index of the appended group, and the explorer
				' key wraps it in braces, e.g. index 3 gives "{3}".
				i = Groups.Add(iGroup)										' populate treeview
				frmMain.fExplorer.PopulateProject("{" & i.ToString & "}", True)
				RedrawScreen(False, True, True, False, True)				' project modified 
				ProjectSaved = False										' new project, not saved yet
				ProjectDefault = False									    ' changed from previous project
				Edit.RecordHistory(GetLanguageValue(430, "", "", "", "", "", "", ""))		' get name to localize language
				Return True

        End Select

		' use GpsBabel to convert other file type to gpx

		Dim Gpx As DravaRex.gpx11.gpxType
		Gpx = GpsBabelConvertToGpx(File, IE, True)
		If Gpx Is Nothing Then Return False

		Dim Group As cGroup
		Group = ConvertGpxToProjectObjects(Gpx, Path.GetFileName(File), True)	' Import Gpx to project objects
		' Nothing here leaves the project unchanged and returns False.
		If (Group Is Nothing) Then Return False 								' export canceled

		' prepare imported objections to existing project

		For Each Layer As cLayer In Group.Layers								' for all points layers
			' Imported points are locked in place before they join the project.
			SetMapObjectsMoveableState(Layer, False)							' set point as not moveable
		Next

		Dim GroupIndex As Integer
		' Groups.Add returns the zero-based index of the appended group, and the explorer key
		' wraps it in braces, e.g. index 3 gives "{3}".
		GroupIndex = Groups.Add(Group) 											' insert new group into project
		frmMain.fExplorer.PopulateProject("{" & GroupIndex.ToString & "}", True)	' populate project explorer
		RedrawScreen(False, True, True, False, True)							' project modified 
		ProjectSaved = False													' new project, not saved yet
		ProjectDefault = False													' changed from previous project
		Edit.RecordHistory(GetLanguageValue(430, "", "", "", "", "", "", ""))	' get name to localize language
		Return True

    End Function

	Public Sub ImportFromGps()
		' gpsbabel reads from device to gpx

		Dim FrmGpsIE As New frmGpsImportExport
		FrmGpsIE.IEType = "GpsRead"											' import from GPS
		If FrmGpsIE.ShowDialog(GetMainForm()) <> DialogResult.OK Then Return

		Dim IE_Code As String
		Dim chkWpts As Boolean
		Dim chkRoutes As Boolean
		Dim chkTracks As Boolean

		' Code and checkbox states are copied out before the form is disposed.
		IE_Code = FrmGpsIE.GpsBabelCode
		chkWpts = FrmGpsIE.chkWpts.Checked
		chkRoutes = FrmGpsIE.chkRoutes.Checked
		chkTracks = FrmGpsIE.chkTracks.Checked
		FrmGpsIE.Dispose()

		RefreshWindows()

		Dim Group As cGroup	= Nothing									' gpx converted to project

		' The converters below receive this counter, and only a value above zero triggers the
		' warning.
		Dim BadCount As Integer 											' bad points, gross error counter
		BadCount = 0														' init counter

		Select Case IE_Code

			Case "Quo2Mobi"
				Group = ImportFromBrasatorMobileXTDevice(BadCount)
        
			Case "magellanUSB"												' read directly from Quo
				Group = ConvertFromMagellanUSB(chkWpts, chkRoutes, chkTracks, BadCount)
        
			Case "Colorado"
				Group = ConvertFromGarminColoradoUSB(chkWpts, chkRoutes, chkTracks, BadCount)
		        
			Case Else
				
				Dim Gpx As DravaRex.gpx11.gpxType   						'read use ubabel, convert to Gpx,
				Gpx = GpsBabelGpsDeviceToGpx(IE_Code, True)					' read from device name
				' A Nothing result leaves the project unchanged with no message.
				If (Gpx Is Nothing) Then Return								' user canceled
				Group = ConvertGpxToProjectObjects(Gpx, GetLanguageValue(575, "", "", "", "", "", "", ""), True)		' convert to objects
		
		End Select
          
		' add logs ------------------------

		If BadCount > 0 Then
			' The warning is shown before the group is checked, so it can appear even when nothing
			' was imported.
			MessageBox.Show(GetLanguageValue(426, "", "", "", "", "", "", ""), Script.AppName + GetLanguageValue(422, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
		End If
          
		' With no group, the project is left unchanged.
		If (Group Is Nothing) Then Return

		' prepare imported objections to existing project ---------------------

		For Each Layer As cLayer In Group.Layers							' for all points layers
			SetMapObjectsMoveableState(Layer, False)						' set point as not moveable
		Next

		Dim i As Integer
		i = Groups.Add(Group) 												' insert new group into project
		frmMain.fExplorer.PopulateProject("{" & i.ToString & "}", True)		' populate project explorer
		RedrawScreen(False, True, True, False, True)						' project modified 
		ProjectSaved = False												' new project, not saved yet
		ProjectDefault = False												' changed from previous project
		Edit.RecordHistory(GetLanguageValue(430, "", "", "", "", "", "", ""))	' get name to localize language

	End Sub

	' overload;import from GPS device to project
	' return value: 0 no data, -1 error, 1 success (data), 2 success (no data)
	' Gpx: gpx with name of track
	Public Function ImportFromGpsEx(ByRef Gpx As DravaRex.gpx11.gpxType) As Integer
		Dim FrmGpsIE As New frmGpsImportExport
		FrmGpsIE.IEType = "GpsRead"											' import from GPS
		' Zero means the dialog was closed without OK, and -1 means the device read produced
		' nothing.
		If FrmGpsIE.ShowDialog(GetMainForm()) <> DialogResult.OK Then Return 0

		Dim IE_Code As String
		Dim chkWpts As Boolean
		Dim chkRoutes As Boolean
		Dim chkTracks As Boolean

		' Code and checkbox states are copied out before the form is disposed.
		IE_Code = FrmGpsIE.GpsBabelCode
		chkWpts = FrmGpsIE.chkWpts.Checked
		chkRoutes = FrmGpsIE.chkRoutes.Checked
		chkTracks = FrmGpsIE.chkTracks.Checked
		FrmGpsIE.Dispose()

		RefreshWindows()

		Dim BadCount As Integer 											' bad points, gross error counter
		BadCount = 0														' init counter

		Select Case IE_Code

			Case "Quo2Mobi"
				Dim Group As cGroup
				Group = ImportFromBrasatorMobileXTDevice(BadCount)
				If Group Is Nothing Then Return -1
				' The result code depends only on what BadCount holds after ToGpx: above zero
				' returns 1, otherwise 2.
				Gpx = Group.ToGpx(BadCount)							         ' convert to Gpx, count bad tracks
				If BadCount > 0 Then Return 1 Else Return 2

			Case "magellanUSB"												' read directly from Quo
				Dim Group As cGroup
				Group = ConvertFromMagellanUSB(chkWpts, chkRoutes, chkTracks, BadCount)
				If Group Is Nothing Then Return -1
				Gpx = Group.ToGpx(BadCount)							         ' convert to Gpx, count bad tracks
				If BadCount > 0 Then Return 1 Else Return 2

			Case "Colorado"
				Dim Group As cGroup
				Group = ConvertFromGarminColoradoUSB(chkWpts, chkRoutes, chkTracks, BadCount)
				If Group Is Nothing Then Return -1
				Gpx = Group.ToGpx(BadCount)							         ' convert to Gpx, count bad tracks
				If BadCount > 0 Then Return 1 Else Return 2

			Case Else

				Gpx = GpsBabelGpsDeviceToGpx(IE_Code, True)					' read from device name
				If (Gpx Is Nothing) Then Return -1
				' The GpsBabel path never reports 1, because it counts no bad points.
				Return 2

		End Select
          
		Return 2																' no logs ?

	End Function

	' import pocket Quo 1.x
	Public Sub ImportFromQuo1x()
		Dim FileDlg As New OpenFileDialog
		Dim i As Integer 			' project index if added to other groups
		Dim Group As cGroup

		FileDlg.Title = GetLanguageValue(562, "", "", "", "", "", "", "")
		FileDlg.Filter = GetLanguageValue(563, "", "", "", "", "", "", "")
		FileDlg.InitialDirectory = Settings.LastFolderImportQuo1x
		' The current directory is restored after the dialog only when the remembered folder no
		' longer exists.
		FileDlg.RestoreDirectory = Not Directory.Exists(Settings.LastFolderImportQuo1x)
		FileDlg.ShowHelp = False

		' The jump ensures the dialog is disposed on cancel.
		If FileDlg.ShowDialog(GetMainForm()) <> DialogResult.OK Then GoTo Exit_Sub

		' The folder is remembered before conversion, so it is kept even when the conversion
		' yields nothing.
		Settings.LastFolderImportQuo1x = Path.GetDirectoryName(FileDlg.FileName)			'remember last import folder
		RefreshWindows()														' refresh map and windows
		Group = Quo1x.ConvertToProject(FileDlg.FileName)
		If Group Is Nothing Then GoTo Exit_Sub

		i = Groups.Add(Group) ' insert new group into project


		frmMain.fExplorer.PopulateProject("{" & i.ToString & "}", True)		' populate project explorer
		RedrawScreen(False, True, True, False, True)							' project modified 
		ProjectSaved = False													' new project, not saved yet
		ProjectDefault = False												' changed from previous project
		Edit.RecordHistory(GetLanguageValue(430, "", "", "", "", "", "", ""))

Exit_Sub:
		FileDlg.Dispose()
	End Sub

	' import pocket Quo 2.0 map image
	Public Sub ImportMapImage()
		Dim FileDlg As New OpenFileDialog
		Dim DeviceFile As String
		Dim FrmImage As frmImportMapImage

		FileDlg.Title = GetLanguageValue(1108, "", "", "", "", "", "", "")
		FileDlg.Filter = GetLanguageValue(1109, "", "", "", "", "", "", "")
		FileDlg.InitialDirectory = Settings.LastFolderImportMapImage
		FileDlg.RestoreDirectory = Not Directory.Exists(Settings.LastFolderImportMapImage)
		FileDlg.ShowHelp = False
		FileDlg.Multiselect = True

		If FileDlg.ShowDialog(GetMainForm()) <> DialogResult.OK Then GoTo Exit_Sub
		' With Multiselect, FileName is the first selected file, and all selected files share its
		' folder.
		Settings.LastFolderImportMapImage = Path.GetDirectoryName(FileDlg.FileName)			'remember last import folder

		RefreshWindows()																		' refresh map and windows
		frmMain.Cursor = Cursors.WaitCursor
		SetInfoText(GetLanguageValue(1110, "", "", "", "", "", "", ""), False)				' showing map may take long time

		For Each ImageFile As String In FileDlg.FileNames									' all selected files
			' The device map name is the image path with a .qct extension, e.g. C:\maps\area.png
			' gives C:\maps\area.qct, before PrepareFolder moves it to the device folder.
			DeviceFile = IO.Path.GetDirectoryName(ImageFile) & "\" & Path.GetFileNameWithoutExtension(ImageFile) & ".qct"
			DeviceFile = PrepareFolder(DeviceFile)												' change to device folder
			' An existing .qct is loaded instead of building a new map from the image, and a
			' failed load shows an error and moves on to the next file.
			If File.Exists(DeviceFile) Then 													' file already exists
				If LoadUserMapQCT(ImageFile, True) Then											' load from .qct
				Else																			' user canceled at .qct already exists request
					MessageBox.Show(GetLanguageValue(1111, "", "", "", "", "", "", ""), Script.AppName + GetLanguageValue(1112, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Error)
				End If
			Else
				FrmImage = New frmImportMapImage												' create new map
				FrmImage.MapImageFile = ImageFile
				Try
					' Image.FromFile keeps the file locked until the image is disposed, so the
					' image is released once the dialog closes.
					FrmImage.MapImage = Image.FromFile(ImageFile)
				Catch ex As Exception
					LogError(Script.AppName, Script.CurrentErrorLineNumber, "", "", "", ex.Message, "", False)
					MessageBox.Show(GetLanguageValue(666, "", "", "", "", "", "", ""), Script.AppName + GetLanguageValue(1112, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Error)
					' Jumping here skips the dialog and the image cleanup but still disposes the
					' form.
					GoTo Dispose_Form
				End Try
				FrmImage.ShowDialog(GetMainForm())
				Try
					If (Not FrmImage.MapImage Is Nothing) Then FrmImage.MapImage.Dispose()
					FrmImage.MapImage = Nothing
				Catch ex As Exception
				End Try
Dispose_Form:
				FrmImage.Dispose()
			End If
		Next
		SetInfoText("", False)
		frmMain.Cursor = Cursors.Default
Exit_Sub:
		FileDlg.Dispose()
		FileDlg = Nothing
	End Sub

	Public Sub ImportSrtm()
		Dim FileDlg As New OpenFileDialog

		FileDlg.Title = GetLanguageValue(1617, "", "", "", "", "", "", "")
		FileDlg.Filter = GetLanguageValue(1618, "", "", "", "", "", "", "")
		FileDlg.InitialDirectory = Settings.LastFolderImportSrtm
		FileDlg.RestoreDirectory = Not Directory.Exists(Settings.LastFolderImportSrtm)
		FileDlg.ShowHelp = False
		FileDlg.Multiselect = True			' allow muliple files selection

		If FileDlg.ShowDialog(GetMainForm()) <> DialogResult.OK Then GoTo Exit_Sub
		Settings.LastFolderImportSrtm = Path.GetDirectoryName(FileDlg.FileName)			'remember last import folder

		RefreshWindows()									' refresh map and windows
		frmMain.Cursor = Cursors.WaitCursor
		SetInfoText(GetLanguageValue(1619, "", "", "", "", "", "", ""), False)	' import process may take long time

		Dim Failed As Integer			' number of failed tiles
		Dim Ret As Integer				' return values from ImportSrtm

		Dim bCanceled As Boolean
		Failed = 0
		bCanceled = False

		 For Each Tile As String In FileDlg.FileNames
			' Ret above zero means the tile was imported, zero means the user refused to replace
			' an existing .DEM and ends the loop, and below zero counts a failed tile and goes on.
			Ret = ImportSrtmAsciiFile(Tile)			' import tix8/tif file, write .dem file
			If Ret > 0 Then Continue For
			If Ret = 0 Then bCanceled = True : Exit For
			If Ret < 0 Then Failed += 1
		 Next

		' A cancel is reported ahead of any failures counted before it.
		If bCanceled Then	' user canceled already existing .DEM file replace
			MessageBox.Show(GetLanguageValue(1624, "", "", "", "", "", "", ""), Script.AppName + GetLanguageValue(1621, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Information)
		ElseIf Failed = 0 Then	' still calculate detail data
			MessageBox.Show(GetLanguageValue(1622, "", "", "", "", "", "", ""), Script.AppName + GetLanguageValue(1621, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Information)
			' Details are calculated only when every selected tile imported, with no cancel.
			SrtmCalculateDetails()			' it reads the DemTiles collection
		Else	' some failed
			MessageBox.Show(GetLanguageValue(1623, "", "", "", "", "", "", ""), Script.AppName + GetLanguageValue(1621, "", "", "", "", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Error)
		End If
		SetInfoText("", False)
		frmMain.Cursor = Cursors.Default
Exit_Sub:
		FileDlg.Dispose()
		FileDlg = Nothing

	End Sub
  
#End Region
  
#Region "Export"
	
	Public Sub PrepareExport()
	
		' preparing project objects for export
		' set project or selection to be exported
		Dim FrmExport As New frmExport
		Dim c As Object
		If FrmExport.ShowDialog(GetMainForm()) <> DialogResult.OK Then GoTo Exit_Sub
		' Tag names the chosen target, and an unknown value exports nothing.
		c = FrmExport.Tag
		If (c = "Export.File") Then
			' A non-empty selection is exported instead of the whole project.
			If (SelectionProject.Count > 0) Then ExportToFile(SelectionProject) Else ExportToFile(Groups)
		ElseIf (c = "Export.Gps") Then
			If (SelectionProject.Count > 0) Then ExportToGps(SelectionProject) Else ExportToGps(Groups)
		ElseIf (c = "Export.Mobile") Then
			If (SelectionProject.Count > 0) Then ExportToMobile(SelectionProject) Else ExportToMobile(Groups)
		End If
Exit_Sub:
		FrmExport.Dispose()
		RefreshWindows()
  
	End Sub
   
	' ask for export format and projection and export file
	Public Sub ExportToFile(ByVal ProjectObjects As ArrayList)
    
		' converts arraylist of project objects to gpx and than to selected file format
		' if GroupOnly is true, all sub-group objects are included

		Dim FileDlg As New SaveFileDialog					' data file to import

		FileDlg.Title = GetLanguageValue(397, "", "", "", "", "", "", "")
		FileDlg.Filter = ExportFilter						' export filter English|*.xxxx
		' The filter index last used is reused, so it must still match the order of entries in
		' ExportFilter.
		FileDlg.FilterIndex = Settings.LastExportFileFilterIndex
		FileDlg.InitialDirectory = Settings.LastFolderImportExportFile
		FileDlg.RestoreDirectory = Not Directory.Exists(Settings.LastFolderImportExportFile)

		If FileDlg.ShowDialog(GetMainForm()) <> DialogResult.OK Then GoTo Exit_Sub

		Settings.LastFolderImportExportFile = Path.GetDirectoryName(FileDlg.FileName)		'remember last import folder
		RefreshWindows()													' refresh map and windows

		Settings.LastExportFileFilterIndex = FileDlg.FilterIndex			' remember last used filter 

		Dim FileName As String
		Dim IE As sImportExport

		FileName = FileDlg.FileName
		' The dialog's FilterIndex is 1-based while the export table is 0-based, so GetExportIE
		' maps between them.
		IE = GetExportIEType(FileDlg.FilterIndex)								' IE_Tab index 0-based, filter index is 1 based
		Select Case IE.Code

			Case "convcsv"
				Dim FrmTextIE As New frmExportTextDelimited
				FrmTextIE.Init(ProjectObjects, FileName)
				FrmTextIE.ShowDialog(GetMainForm())
				FrmTextIE.Dispose()

			Case "Zennoza"
				ExportProjectToQT2(FileName)

			Case "shp"
				ExportToShapeFile(ProjectObjects, FileName, True, -1)

			Case Else
				Dim GpxFile As String
				' GetTempFileName creates an empty file on disk, which is why it is deleted after
				' the conversion whatever the outcome.
				GpxFile = Path.GetTempFileName

				' GpsBabel runs only when the gpx was written, and False means the export was
				' canceled.
				If ConvertProjectObjectsToGpxFile(ProjectObjects, GpxFile, True, True) Then		' prepare output gpx, export canceled;no exception
					GpsBabelConvertFromGpx(GpxFile, FileName, IE, True)							' convert Gpx to export file format
				End If

				' A temp file that cannot be deleted is left behind without an error.
				Try
					If File.Exists(GpxFile) Then File.Delete(GpxFile)										' delete the temp file
				Catch ex As Exception
				End Try

		End Select

Exit_Sub:
		FileDlg.Dispose()

	End Sub
  
	Public Sub ExportToGps(ByVal ProjectObjects As ArrayList)

		' ask for output file format, output file
		' converts groups and layers to selected Gps device format
    
		Dim TempGpxFile As String

		' convert project to temp (Gpx) file and export it to gpsbabel GPS device 

		TempGpxFile = Path.GetTempFileName
    
		Dim FrmGpsIE As New frmGpsImportExport
		FrmGpsIE.IEType = "GpsWrite"										' export from Project to GPS
		FrmGpsIE.TempGpxFile = TempGpxFile
		If FrmGpsIE.ShowDialog(GetMainForm()) <> DialogResult.OK Then
			FrmGpsIE.Dispose()
			Try
				If File.Exists(TempGpxFile) Then File.Delete(TempGpxFile)
			Catch ex As Exception
			End Try
			Return
		End If

		Dim IE_Code As String
		Dim chkWpts As Boolean
		Dim chkRoutes As Boolean
		Dim chkTracks As Boolean

		IE_Code = FrmGpsIE.GpsBabelCode
		chkWpts = FrmGpsIE.chkWpts.Checked
		chkRoutes = FrmGpsIE.chkRoutes.Checked
		chkTracks = FrmGpsIE.chkTracks.Checked
		FrmGpsIE.Dispose()

		RefreshWindows()													' refresh map and windows

		' The device is written only when the project converted to the temp gpx.
		If ConvertProjectObjectsToGpxFile(ProjectObjects, TempGpxFile, True, True) Then		' to Gpx, export canceled
			Select Case IE_Code

				Case "Quo2Mobi"
					ExportToBrasatorMobileXTDevice(TempGpxFile)

				Case "magellanUSB"
					ConvertToMagellanUSB(TempGpxFile, chkWpts, chkRoutes, chkTracks)

				Case "Colorado"
					ConvertToGarminColoradoUSB(TempGpxFile, chkWpts, chkRoutes, chkTracks)

				Case Else
					GpsBabelGpxToGpsDevice(IE_Code, True)		' GPX file to device name
            
			End Select
		End If

		' A temp file that cannot be deleted is left behind without an error.
		Try
			If File.Exists(TempGpxFile) Then File.Delete(TempGpxFile)
		Catch ex As Exception
		End Try

	End Sub

#End Region


	''' <summary>
	''' After SRTM tiles are imported, the terrain models are read again, so that the new grids are
	''' loaded (ReadDmts).
	''' </summary>
	Private Sub SrtmCalculateDetails()
		ReadDmts()
	End Sub

	''' <summary>
	''' Writes the project objects to ESRI shape files in the grid CrdSysId, which the user picks
	''' (frmExportShape) when it is -1. The objects are gathered as for a gpx export; points, lines
	''' (routes, tracks, segments) and areas each need a file of their own: FileName holds the one
	''' kind there is, and with more kinds each goes to FileName with _points, _lines or _areas
	''' before the extension. Returns False when the user cancels or a write fails.
	''' </summary>
	Public Function ExportToShapeFile(ByVal ProjectObjects As ArrayList, ByVal FileName As String, ByVal ShowGUI As Boolean, ByVal CrdSysId As Integer) As Boolean
		If CrdSysId = -1 Then
			Dim FrmShape As New frmExportShape
			FrmShape.ShapeFile = FileName
			FrmShape.ShowDialog(GetMainForm())
			CrdSysId = FrmShape.CrdSysId
			FrmShape.Dispose()
			If CrdSysId = -1 Then Return False
		End If

		Dim Routes As New ArrayList, Tracks As New ArrayList, Points As New ArrayList, Areas As New ArrayList, Lines As New ArrayList
		Dim NotExported As Integer = 0
		For Each o As Object In ProjectObjects
			Select Case o.GetType.Name
				Case "cGroup", "cLayer"
					If o.Copyright < 1 Then o.PrepareForGpx(Routes, Tracks, Points, Areas, NotExported)
				Case "cWpts"
					If o.Copyright < 1 And o.IsGhost = False Then Points.AddRange(o.Points)
				Case "cPoint"
					Points.Add(o)
				Case "cRoute", "cTrack", "cSegment"
					If o.Copyright < 1 And o.IsGhost = False Then Lines.Add(o)
				Case "cArea"
					If o.Copyright < 1 And o.IsGhost = False Then Areas.Add(o)
			End Select
		Next
		Lines.AddRange(Routes)
		Lines.AddRange(Tracks)

		If ShowGUI Then frmMain.Cursor = Cursors.WaitCursor
		Dim Kinds As Integer = Math.Min(Points.Count, 1) + Math.Min(Lines.Count, 1) + Math.Min(Areas.Count, 1)
		Dim Ok As Boolean = True
		Try
			If Points.Count > 0 Then
				Dim SF As New GpsShapeNET.ShapeFile
				SF.Open(ShapeFileName(FileName, "_points", Kinds), GpsShapeNET.FileMode.Write)
				SF.ShapeFileType = GpsShapeNET.ShapeFileType.PointZType
				For Each Pt As cPoint In Points
					Dim X As Double, Y As Double
					WorldConverter.MathConvert(KoordinatniIndexi.WGS84, CrdSysId, Pt.Longitude, Pt.Latitude, X, Y)
					Dim shp As New GpsShapeNET.Shape
					shp.AddNode(X, Y, Pt.Altitude, 0)
					SF.Write(shp)
				Next
				SF.Close()
			End If
			If Lines.Count > 0 Then
				Dim SF As New GpsShapeNET.ShapeFile
				SF.Open(ShapeFileName(FileName, "_lines", Kinds), GpsShapeNET.FileMode.Write)
				SF.ShapeFileType = GpsShapeNET.ShapeFileType.PolyLineZType
				For Each mo As Object In Lines
					If mo.ConvertToShape(SF, CrdSysId) = False Then Ok = False
				Next
				SF.Close()
			End If
			If Areas.Count > 0 Then
				Dim SF As New GpsShapeNET.ShapeFile
				SF.Open(ShapeFileName(FileName, "_areas", Kinds), GpsShapeNET.FileMode.Write)
				SF.ShapeFileType = GpsShapeNET.ShapeFileType.PolygonZType
				For Each Area As cArea In Areas
					If Area.ConvertToShape(SF, CrdSysId) = False Then Ok = False
				Next
				SF.Close()
			End If
		Catch ex As Exception
			LogError(Script.AppName, Script.FunctionName, "cPublic", "ExportToShapeFile", "", ex.Message, FileName, ShowGUI)
			Ok = False
		End Try
		If ShowGUI Then frmMain.Cursor = Cursors.Default
		Return Ok
	End Function

	Private Shared Function ShapeFileName(ByVal FileName As String, ByVal Suffix As String, ByVal Kinds As Integer) As String
		If Kinds < 2 Then Return FileName
		Return Path.Combine(Path.GetDirectoryName(FileName), Path.GetFileNameWithoutExtension(FileName) & Suffix & Path.GetExtension(FileName))
	End Function
End Class
