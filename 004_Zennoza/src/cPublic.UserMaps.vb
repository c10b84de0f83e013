' Reads per-plugin map corrections and zoom ranges from XML files in ApplicationDataFolder, copies
' map files named in the registry into a root folder, and unloads maps. It also fills the shared
' UserMaps list from a binary file and draws it on a Graphics. DrawUserMaps draws each entry of
' UserMaps and then, while the calibration tool shows its preview, draws the map being calibrated.
' That image is placed from its two reference points, which CalibrateUserMap turns into four
' corners before each is converted to screen pixels. OpenUserMaps must have filled UserMaps before
' DrawUserMaps has anything of its own to draw.
Option Strict Off
Option Explicit On

Imports VeldaRix
Imports System.Xml
Imports System.IO
Imports Microsoft.Win32
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Partial Public Class cPublic

	''' <summary>
	''' Returns True only when the first element under /MapCorrections named by PluginKey exists.
	''' The ByRef outputs are written only then, and any missing attribute becomes 0 through Val. A
	''' PluginKey that is not a valid XPath step makes Select throw, which is logged and gives
	''' False.
	''' </summary>
	Public Function GetMapCorrection(ByVal PluginKey As String, ByRef Xcorr As Double, ByRef Ycorr As Double, ByRef XcorrNav As Double, ByRef YcorrNav As Double) As Boolean
		Dim XMLfile As String
		XMLfile = ApplicationDataFolder & "\MapCorrections.xml"
		If CreateApplicationData(XMLfile, "") Then
			Dim xmlDoc As XPath.XPathDocument = Nothing
			Dim xmlNav As XPath.XPathNavigator = Nothing
			Dim iter As XPath.XPathNodeIterator = Nothing
			Dim Query As String = ""
			Try
				xmlDoc = New XPath.XPathDocument(XMLfile)
				xmlNav = xmlDoc.CreateNavigator
				Query = "/MapCorrections/" & PluginKey
				iter = xmlNav.Select(Query)
				If iter.Count > 0 Then
					' The iterator starts before the first match, so MoveNext is needed before
					' Current points at it; any later matches are ignored.
					iter.MoveNext()
					Xcorr = Val(iter.Current.GetAttribute("Xcorr", ""))
					Ycorr = Val(iter.Current.GetAttribute("Ycorr", ""))
					XcorrNav = Val(iter.Current.GetAttribute("XcorrNav", ""))
					YcorrNav = Val(iter.Current.GetAttribute("YcorrNav", ""))
					GetMapCorrection = True
				Else
					GetMapCorrection = False
				End If
			Catch ex As Exception
				LogError(Script.ModuleName, Script.FunctionName, msModuleFileName, "GetMapCorrection", "", ex.Message, "", False)
				GetMapCorrection = False
			End Try
		Else
			GetMapCorrection = False
		End If
	End Function

	''' <summary>
	''' Works like GetMapCorrection on MapZoomRanges.xml. Missing ZoomMin or ZoomMax attributes give
	''' 0, and ZoomMin and ZoomMax are left unchanged when False is returned.
	''' </summary>
	Public Function GetMapZoomRange(ByVal PluginKey As String, ByRef ZoomMin As Double, ByRef ZoomMax As Double) As Boolean
		Dim XMLfile As String
		XMLfile = ApplicationDataFolder & "\MapZoomRanges.xml"
		If CreateApplicationData(XMLfile, "") Then
			Dim xmlDoc As XPath.XPathDocument = Nothing
			Dim xmlNav As XPath.XPathNavigator = Nothing
			Dim iter As XPath.XPathNodeIterator = Nothing
			Dim Query As String = ""
			Try
				xmlDoc = New XPath.XPathDocument(XMLfile)
				xmlNav = xmlDoc.CreateNavigator
				Query = "/MapZoomRanges/" & PluginKey
				iter = xmlNav.Select(Query)
				If iter.Count > 0 Then
					iter.MoveNext()
					ZoomMin = Val(iter.Current.GetAttribute("ZoomMin", ""))
					ZoomMax = Val(iter.Current.GetAttribute("ZoomMax", ""))
					GetMapZoomRange = True
				Else
					GetMapZoomRange = False
				End If
			Catch ex As Exception
				LogError(Script.ModuleName, Script.FunctionName, msModuleFileName, "GetMapZoomRange", "", ex.Message, "", False)
				GetMapZoomRange = False
			End Try
		Else
			GetMapZoomRange = False
		End If
	End Function

	''' <summary>
	''' Copies every top-level *.map file whose name starts with MX_ from the registry's maps folder
	''' to the path PrepareFolder returns for the root folder. It returns True when at least one
	''' copy succeeds.
	''' </summary>
	Private Function PrepareQuo1xMaps() As Boolean
		Dim RootFolder As String
		Dim Folder As String
		RootFolder = ""
		Folder = ""
		Dim RegKey As RegistryKey
		Dim RegSubKey As RegistryKey
		RegKey = Registry.CurrentUser
		RegSubKey = RegKey.OpenSubKey("Software\quo\mapsroot")
		If RegSubKey IsNot Nothing Then
			Try
				' A missing registry value gives Nothing, and Directory.Exists then returns False,
				' so the function ends with False below.
				RootFolder = CStr(RegSubKey.GetValue("MapsRootFolderPath"))
				Folder = CStr(RegSubKey.GetValue("Max1xMapsFolder"))
			Catch ex As Exception
				LogError(Script.ModuleName, Script.FunctionName, msModuleFileName, "PrepareQuo1xMaps", "", ex.Message, "", False)
				PrepareQuo1xMaps = False
				Exit Function
			End Try
			If Directory.Exists(RootFolder) = True And Directory.Exists(Folder) = True Then
				Dim Files() As String = Nothing
				Try
					Files = Directory.GetFiles(Folder, "*.map", SearchOption.TopDirectoryOnly)
				Catch ex As Exception
					LogError(Script.ModuleName, Script.FunctionName, msModuleFileName, "PrepareQuo1xMaps", "", ex.Message, Folder, False)
					PrepareQuo1xMaps = False
					Exit Function
				End Try
				If Files.Length < 1 Then
					PrepareQuo1xMaps = False 'no *.map files found
				Else
					Dim SourceMapName As String = ""
					Dim TargetMapPath As String = ""
					Dim MapCounter As Integer = 0
					For i As Integer = 0 To Files.Length - 1
						SourceMapName = Path.GetFileName(Files(i))
						' ToUpper makes the prefix test case-insensitive. Left returns shorter
						' names whole, so they never match.
						If Left(SourceMapName, 3).ToUpper = "MX_" Then
							Try
								TargetMapPath = PrepareFolder(RootFolder & "\" & SourceMapName)
								' An existing target is overwritten. A failed copy is only logged
								' and the loop goes on with the next file.
								System.IO.File.Copy(Files(i), TargetMapPath, True)
								MapCounter += 1
							Catch ex As Exception
								LogError(Script.ModuleName, Script.FunctionName, msModuleFileName, "PrepareQuo1xMaps", "", ex.Message, Files(i), False)
							End Try
						End If
					Next
					If MapCounter < 1 Then
						PrepareQuo1xMaps = False 'no maps copied
					Else
						' The root folder is recorded only after at least one map was copied, so
						' it always holds maps.
						Settings.Quo1xMapsFolder = RootFolder
						PrepareQuo1xMaps = True
					End If
				End If
			Else
				PrepareQuo1xMaps = False
			End If
		Else
			PrepareQuo1xMaps = False
		End If
	End Function

	''' <summary>
	''' Unloads every loaded map and unchecks its menu command. The list is cleared only after the
	''' loop, because clearing it inside For Each would break the enumeration.
	''' </summary>
	Private Sub WaitForNoThreads()
		For Each m As cMap In LoadedMaps
			m.Unload()

			Dim cmd As Crownwood.DotNetMagic.Menus.MenuCommand = frmMain.GetMapMenuCommand(m.Key)
			If cmd IsNot Nothing Then cmd.Checked = False
		Next

		LoadedMaps.Clear()
		ResetTileBuffers()
	End Sub

	''' <summary>
	''' Draws in list order, so a later user map covers an earlier one where they overlap.
	''' </summary>
	Public Sub DrawUserMaps(ByVal ZoomFactor As Double, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal Xpix As Integer, ByVal Ypix As Integer, ByVal g As Graphics)
		Dim map As cUserMap = Nothing

		For i As Integer = 0 To UserMaps.Count - 1
			map = CType(UserMaps.Item(i), cUserMap)
			map.Draw(ZoomFactor, X1, Y1, X2, Y2, Xpix, Ypix, g)
		Next

		If CalibrationToolActive And CalibrationToolForm IsNot Nothing Then
			If CalibrationToolForm.chkPreview.Checked = True And CalibrationToolForm.OkClicked = False Then
				If CalibrationToolForm.Map IsNot Nothing Then
					' The coordinate system and projection ids come from the ItemData of the
					' selected combo items.
					Dim MapPrjType As Integer = CInt(CType(CalibrationToolForm.cmbMapProjection.SelectedItem, cListItem).ItemData)
					Dim OriginalCrdSys As Integer = CInt(CType(CalibrationToolForm.cmbInputCrdSys.SelectedItem, cListItem).ItemData)

					Dim Pts1X As Integer = CalibrationToolForm.numPts1X.Value
					Dim Pts1Y As Integer = CalibrationToolForm.numPts1Y.Value
					Dim Pts2X As Integer = CalibrationToolForm.numPts2X.Value
					Dim Pts2Y As Integer = CalibrationToolForm.numPts2Y.Value

					Dim Pt1X As String = Trim(CalibrationToolForm.txtPts1X.Text)
					' The local decimal separator is replaced by a dot so that later parsing sees
					' one fixed format.
					Pt1X = Pt1X.Replace(DecimalSeparator, ".")
					Dim Pt1Y As String = Trim(CalibrationToolForm.txtPts1Y.Text)
					Pt1Y = Pt1Y.Replace(DecimalSeparator, ".")
					Dim Pt2X As String = Trim(CalibrationToolForm.txtPts2X.Text)
					Pt2X = Pt2X.Replace(DecimalSeparator, ".")
					Dim Pt2Y As String = Trim(CalibrationToolForm.txtPts2Y.Text)
					Pt2Y = Pt2Y.Replace(DecimalSeparator, ".")

					Select Case OriginalCrdSys
						' For these system ids only the X texts are required; for all others X and
						' Y of both points must be filled. Each gap shows message 1271 and stops
						' drawing.
						Case 801, 802, 803, 1001, 1002, 1003
							If Pt1X = "" Then
								CalibrationToolForm.lbCalibrationInfo.Text = GetLanguageValue(1271, "", "", "", "", "", "", "")
								CalibrationToolForm.lbCalibrationInfo.ForeColor = Color.Red
								Exit Sub
							End If
							If Pt2X = "" Then
								CalibrationToolForm.lbCalibrationInfo.Text = GetLanguageValue(1271, "", "", "", "", "", "", "")
								CalibrationToolForm.lbCalibrationInfo.ForeColor = Color.Red
								Exit Sub
							End If
						Case Else
							If Pt1X = "" Then
								CalibrationToolForm.lbCalibrationInfo.Text = GetLanguageValue(1271, "", "", "", "", "", "", "")
								CalibrationToolForm.lbCalibrationInfo.ForeColor = Color.Red
								Exit Sub
							End If
							If Pt1Y = "" Then
								CalibrationToolForm.lbCalibrationInfo.Text = GetLanguageValue(1271, "", "", "", "", "", "", "")
								CalibrationToolForm.lbCalibrationInfo.ForeColor = Color.Red
								Exit Sub
							End If

							If Pt2X = "" Then
								CalibrationToolForm.lbCalibrationInfo.Text = GetLanguageValue(1271, "", "", "", "", "", "", "")
								CalibrationToolForm.lbCalibrationInfo.ForeColor = Color.Red
								Exit Sub
							End If
							If Pt2Y = "" Then
								CalibrationToolForm.lbCalibrationInfo.Text = GetLanguageValue(1271, "", "", "", "", "", "", "")
								CalibrationToolForm.lbCalibrationInfo.ForeColor = Color.Red
								Exit Sub
							End If
					End Select

					Dim e1 As String = ""
					' Each point is checked separately, so the message (1258 or 1259) tells which
					' point failed; e1 carries the detail.
					If ValidateCoordinates(OriginalCrdSys, Pt1X, Pt1Y, CalibrationToolForm.lbNameX.Text, CalibrationToolForm.lbNameY.Text, e1) = False Then
						CalibrationToolForm.lbCalibrationInfo.Text = GetLanguageValue(1258, e1, "", "", "", "", "", "")
						CalibrationToolForm.lbCalibrationInfo.ForeColor = Color.Red
						Exit Sub
					End If
					If ValidateCoordinates(OriginalCrdSys, Pt2X, Pt2Y, CalibrationToolForm.lbNameX.Text, CalibrationToolForm.lbNameY.Text, e1) = False Then
						CalibrationToolForm.lbCalibrationInfo.Text = GetLanguageValue(1259, e1, "", "", "", "", "", "")
						CalibrationToolForm.lbCalibrationInfo.ForeColor = Color.Red
						Exit Sub
					End If

					Dim MapPt1X As Double
					Dim MapPt1Y As Double
					Dim MapPt2X As Double
					Dim MapPt2Y As Double
					Dim MapPt3X As Double
					Dim MapPt3Y As Double
					Dim MapPt4X As Double
					Dim MapPt4Y As Double
					Dim MapOutX As Double
					Dim MapOutY As Double

					' On success the four Map corners come back in the map's projection, and
					' MapOutX and MapOutY are not used here. On failure e1 holds the text shown in
					' the label.
					If CalibrateUserMap(CalibrationToolForm.Map.Width, CalibrationToolForm.Map.Height, MapPrjType, OriginalCrdSys, Pts1X, Pts1Y, Pt1X, Pt1Y, Pts2X, Pts2Y, Pt2X, Pt2Y, MapPt1X, MapPt1Y, MapPt2X, MapPt2Y, MapPt3X, MapPt3Y, MapPt4X, MapPt4Y, MapOutX, MapOutY, e1) = True Then
						Dim X, Y As Double
						Dim T1X, T2X, T3X, T4X, T1Y, T2Y, T3Y, T4Y As Single

						WorldConverter.MathConvert(MapPrjType, MapScreen.CrdSysId, MapPt1X, MapPt1Y, X, Y)
						' X runs from the left edge X1, and Y is flipped from the top edge Y2 and
						' scaled by ZoomCorrectionY. For example, X1 = 1000, ZoomFactor = 2 and X
						' = 1100 give 50 px. Y2 = 500, Y = 400 and a correction of 1 give 50 px
						' down.
						T1X = CSng((X - X1) / ZoomFactor)
						T1Y = CSng((Y2 - Y) / (ZoomFactor / MapScreen.ZoomCorrectionY))
						WorldConverter.MathConvert(MapPrjType, MapScreen.CrdSysId, MapPt2X, MapPt2Y, X, Y)
						T2X = CSng((X - X1) / ZoomFactor)
						T2Y = CSng((Y2 - Y) / (ZoomFactor / MapScreen.ZoomCorrectionY))
						WorldConverter.MathConvert(MapPrjType, MapScreen.CrdSysId, MapPt3X, MapPt3Y, X, Y)
						T3X = CSng((X - X1) / ZoomFactor)
						T3Y = CSng((Y2 - Y) / (ZoomFactor / MapScreen.ZoomCorrectionY))
						WorldConverter.MathConvert(MapPrjType, MapScreen.CrdSysId, MapPt4X, MapPt4Y, X, Y)
						T4X = CSng((X - X1) / ZoomFactor)
						T4Y = CSng((Y2 - Y) / (ZoomFactor / MapScreen.ZoomCorrectionY))

						Try
							Dim attributes As New ImageAttributes
							' Mirrored tiling lets edge pixels sample mirrored neighbours instead
							' of transparency, which keeps the scaled image's borders from fading.
							attributes.SetWrapMode(WrapMode.TileFlipXY)
							Dim Opacity As Single = CSng(CalibrationToolForm.numOpacity.Value / 100)

							' An opacity of 0 skips the image but still draws the border below.
							' Full opacity clears any colour matrix.
							Select Case Opacity
								Case 0
									'do nothing
								Case Else
									If Opacity = 1 Then
										attributes.ClearColorMatrix()
									Else
										' Row 3 scales alpha by Opacity, so each pixel keeps its
										' own alpha multiplied by Opacity. For example,
										' numOpacity 40 makes an opaque pixel 40 % opaque.
										Dim OpacityMatrix As New ColorMatrix(New Single()() {New Single() {1, 0, 0, 0, 0}, New Single() {0, 1, 0, 0, 0}, New Single() {0, 0, 1, 0, 0}, New Single() {0, 0, 0, Opacity, 0}, New Single() {0, 0, 0, 0, 1}})
										attributes.SetColorMatrix(OpacityMatrix)
									End If

									' DrawImage reads these three points as the upper-left,
									' upper-right and lower-left corners, so corners 1, 2 and 4
									' place the image as a parallelogram. Corner 3 is used only by
									' the border.
									Dim MapPoints() As PointF = New PointF() {New PointF(T1X, T1Y), New PointF(T2X, T2Y), New PointF(T4X, T4Y)}

									g.DrawImage(CalibrationToolForm.Map, MapPoints, New Rectangle(0, 0, CalibrationToolForm.Map.Width, CalibrationToolForm.Map.Height), GraphicsUnit.Pixel, attributes)
							End Select

							Dim BorderPen As New Pen(Color.Black, 1)
							' The border joins all four corners. It can therefore depart from the
							' image's edge where the corners do not form a parallelogram.
							Dim MapPolygon() As PointF = New PointF() {New PointF(T1X, T1Y), New PointF(T2X, T2Y), New PointF(T3X, T3Y), New PointF(T4X, T4Y)}
							g.DrawPolygon(BorderPen, MapPolygon)

							BorderPen.Dispose()
							attributes.Dispose()

							' A successful preview clears any earlier error text in the label.
							CalibrationToolForm.lbCalibrationInfo.Text = ""
							CalibrationToolForm.lbCalibrationInfo.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
						Catch ex As Exception
							LogError(Script.ModuleName, Script.FunctionName, msModuleFileName, "DrawUserMaps", "", ex.Message, "", False)
							CalibrationToolForm.lbCalibrationInfo.Text = ex.Message
							CalibrationToolForm.lbCalibrationInfo.ForeColor = Color.Red
						End Try
					Else
						CalibrationToolForm.lbCalibrationInfo.Text = e1
						CalibrationToolForm.lbCalibrationInfo.ForeColor = Color.Red
					End If
				End If

			End If
		End If
	End Sub

	''' <summary>
	''' UserMaps is cleared first, so a missing file or a wrong header leaves it empty. The file
	''' holds a length-prefixed header string, an Int32 count and then one record per map, which
	''' cUserMap.Open reads.
	''' </summary>
	Public Sub OpenUserMaps()
		UserMaps.Clear()
		Dim dbFile As String = ApplicationDataFolder & "\UserMaps.dat"
		If File.Exists(dbFile) = False Then Exit Sub

		Dim dbStream As System.IO.FileStream = Nothing
		Try
			dbStream = New System.IO.FileStream(dbFile, FileMode.Open, FileAccess.Read, FileShare.Read)
			Dim dbReader As New System.IO.BinaryReader(dbStream)
			Dim txtTypeAndVersion As String = dbReader.ReadString()
			' Any other header is treated as an unknown format, and no maps are loaded.
			If txtTypeAndVersion <> "QUOUSERMAPS35" Then
				dbReader.Close()
				dbStream.Close()
				Exit Sub
			End If

			Dim intMapCount As Integer = dbReader.ReadInt32()

			For i As Integer = 0 To intMapCount - 1
				Dim Map As New cUserMap
				' A map whose Open returns False is left out, and the loop still reads the next
				' record from the same reader.
				If Map.Open(dbReader) = True Then
					UserMaps.Add(Map)
				End If
			Next

			dbReader.Close()
			dbStream.Close()
			dbStream.Dispose()
		Catch ex As Exception
			' Maps read before the exception stay in UserMaps.
			LogError(Script.ModuleName, Script.FunctionName, msModuleFileName, "OpenUserMaps", "", ex.Message, "", False)
			If dbStream IsNot Nothing Then dbStream.Dispose()
		End Try
	End Sub


    ' The class name that the log entries above carry.
    Private Const msModuleFileName As String = "cPublic"
End Class
