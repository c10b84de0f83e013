Imports VeldaRix

Imports System.Data.Common
Imports System.Data.SQLite
Imports System.Threading.Thread
Imports System.Xml
Imports System.Security
Imports System.IO

Imports Brejc.Geometry
Imports PixTwixLib

Partial Public Class cPublic

#Region "Plugins & Maps"
		Private Function ReadMapPluginInfoFile(ByVal QPFile As String, ByVal MapFolder As String) As Boolean
			' Nacteni souboru komprimovaneho a zasifrovaneho; dekomprimovani a desifrovani; nacteni z XML

			If DebugMode Then WriteDebugLog("ReadPluginInfoFile(" & QPFile)

			' The first stream holds the encrypted Map.xml from the archive, the second the
			' decrypted XML.
			Dim mSecureMemoryStream As New MemoryStream
			Dim mXmlStream As New MemoryStream

			' dekomprimuje šifrovaný soubor Map.xml ze souboru QP do pameti
			'===========================
			If Not Zip.UncompressFromFileToStream(QPFile, "Map.xml", mSecureMemoryStream) Then
				LogError(Script.Name, Script.FunctionName, "cPublic", "ReadMapPluginInfoFile", "", Zip.LastError.Message, QPFile, False)
				Return False
			End If

			If DebugMode Then WriteDebugLog("ReadPluginInfoFile() - Security.DecryptStreamFromMemory()")

			' desifrovani pameti
			'================
			If Not Security.DecryptStreamFromMemory(mSecureMemoryStream, "<MAP_PACKAGE_PASSWORD>", mXmlStream) Then
				LogError(Script.Name, Script.FunctionName, "cPublic", "ReadMapPluginInfoFile", "Error in Security.DecryptStreamFromMemory()", Security.LastError.Message, QPFile, False)
				Return False
			End If

			If DebugMode Then WriteDebugLog("ReadPluginInfoFile() - New XPathDocument()")

			' Načtení dokumentu XML
			'=======================================
			Dim xmlDoc As XPath.XPathDocument = Nothing
			Dim mNavigator As System.Xml.XPath.XPathNavigator = Nothing
			Try
				' Output that is not well-formed XML is logged here and gives False.
				xmlDoc = New XPath.XPathDocument(mXmlStream)
				mNavigator = xmlDoc.CreateNavigator()

			Catch ex As Exception
				LogError(Script.Name, Script.FunctionName, "cPublic", "ReadMapPluginInfoFile", "Error in XPathDocument()", ex.Message, QPFile, False)
				Return False
			End Try

			' První podúroveň Map.xml
			If DebugMode Then WriteDebugLog("ReadPluginInfoFile() - protocol")

			Try
				If DebugMode Then WriteDebugLog("ReadPluginInfoFile() - MapType := ReadValueFromXml(xmlData, ""MapType"")")

				Dim Map As cMap
				Dim MapType As String = ReadValueFromXml(mNavigator, "MapType")
				' Any unknown MapType, including an empty one, falls back to cQuoMap.
				Select Case MapType
					Case "Standard", "0"
						Map = New cQuoMap
					Case "OSM"
						Map = New cMapOSM
					Case "OSOS"
						Map = New cMapOSOS
					Case "OSAPI"
						Map = New cMapOSAPI
					Case "MapMultiLayer"
						Map = New cQuoMultiMap
					Case "Relief"
						Map = New cMapRelief
					Case "MxRaster"
						Map = New cMxRasterMap
					Case "MxRaster2"
						Map = New cMxRasterMap_v2
					Case Else
						Map = New cQuoMap
				End Select
				' ReadQPFile gets both the document and the navigator so it can read further
				' values.
				Map.ReadQPFile(QPFile, MapFolder, xmlDoc, mNavigator)
			Catch ex As Exception
				LogError(Script.Name, Script.FunctionName, "cPublic", "ReadMapPluginInfoFile", "Error in cMap.ReadQPFile()", ex.Message, QPFile, False)
				Return False
			End Try

			' Errors while disposing are ignored; the file still counts as read.
			Try
				If mSecureMemoryStream IsNot Nothing Then mSecureMemoryStream.Dispose()
				If mXmlStream IsNot Nothing Then mXmlStream.Dispose()
			Catch ex As Exception
			End Try

			Return True
		End Function

		''' <summary>
		''' Vrátí Map nacteny ze souboru QP (podle jejiho klice)
		''' </summary>
		Public Function FindMap(ByVal mKey As String) As cMap
			' Keys are compared exactly. With duplicate keys the first match in Maps wins.
			For Each Map As cMap In Maps
				If Map.Key = mKey Then Return Map
			Next
			Return Nothing
		End Function

		''' <summary>
		''' Vrátí Map nacteny do pameti a vykreslovany (podle jejiho klice)
		''' </summary>
		Public Function FindLoadedMap(ByVal mKey As String) As cMap
			For Each Map As cMap In LoadedMaps
				If Map.Key = mKey Then Return Map
			Next
			Return Nothing
		End Function

		''' <summary>
		''' This checks LoadedMaps only; a key present just in Maps gives False.
		''' </summary>
		Public Function IsMapLoaded(ByVal mKey As String) As Boolean
			For Each Map As cMap In LoadedMaps
				If Map.Key = mKey Then Return True
			Next
			Return False
		End Function

		Public Function IsAloneMapLoaded() As Boolean
			' Exactly one map must be loaded; with none or several, this is False even if one of
			' them must be alone.
			If LoadedMaps.Count <> 1 Then Return False
			Dim Map As cMap = LoadedMaps(0)
			Return Map.MustBeAlone
		End Function

		Public Function LoadMap(ByVal mKey As String, ByVal RecreateDisplayCrdSysMenu As Boolean, ByVal RedrawScr As Boolean, ByVal OverrideAutoSortLoadedMaps As Boolean, ByVal OverrideAutoSetZoomLevelOnMapLoad As Boolean) As Integer
		' Zkusi nacist vybranou mapu do pameti (LoadedMaps); nejdrive zkontroluje verzi

		' výstup: 1=OK, loaded; -1=error; 0=canceled;

		'=============================================================================================

			Dim Map As cMap = FindMap(mKey)
			Dim mScript As New VeldaRix.cScript
			Dim VersionOK As Boolean = False

			'pokud mapa neni v kolekci Maps - snad jen kvuli chybe pri ctení nastaveni (v XML)
			If Map Is Nothing Then
				LogError(Script.Name, Script.FunctionName, "cPublic", "LoadMap", "", "Map with key '{0}' was not found", mKey, False)
				Return -1
			End If

			'1) Kontrola verze
			'=================

			If Map.Version = "QUO" Then

				' set allways as VersionOK when Map.Version = "QUO"
				VersionOK = True

			Else
				' Both versions are compared part by part between the dots. When the build sorts
				' before the map version, a message is shown, VersionOK stays False and the
				' function returns 0.
				Select Case CompareVersions(mScript.Build, Map.Version)
				Case Is < 0 ' Quo je starší než mapa

					System.Windows.Forms.MessageBox.Show("Map '" & Map.Name & "' is to be used with a later version of Quo.")

				Case Else
					VersionOK = True

				End Select
			End If

			'2) Nahrani
			'==========
			If VersionOK Then

				' 2.1) Nastavi CrdSys zvolene mapy; 9999 znamena CrdSys MapScreen
				Dim IntCrdSysId As Integer = Map.CrdSysId
				' A map with 9999 always takes the same-system branch below.
				If IntCrdSysId = 9999 Then IntCrdSysId = MapScreen.CrdSysId

				' 2.2) nahrani mapy ..............................................................
				Dim ActualCrdSys As Integer = MapScreen.CrdSysId
				Select Case ActualCrdSys

					Case IntCrdSysId
						' MapScreen ma stejny CrdSys jako zvolena mapa
						'		-> neni treba prepocitavat CrdSys a XY

						' MapScreen zustava beze zmeny
						' pokud musi byt mapa sama (nebo je nactena mapa, ktera musi byt sama), odpoji se vsechny mapy
						If Map.MustBeAlone Or IsAloneMapLoaded() Then MapScreen.UnloadLoadedMaps()
						' Maps are unloaded before Load runs, so if Load fails, -1 is returned
						' with nothing loaded.
						If Map.Load Then

							' mapa je nahrana, musim ji pridat do kolekce nactenych map
							LoadedMaps.Add(Map)
							' setrideni LoadedMaps
							If Not OverrideAutoSortLoadedMaps And Settings.AutoSortLoadedMaps Then LoadedMaps.Sort(New cComparer("Order", System.Windows.Forms.SortOrder.Descending))
							' nastaveni zoomlevel na default pro mapu (podle nastaveni)
							If Not OverrideAutoSetZoomLevelOnMapLoad And Settings.AutoSetZoomLevelOnMapLoad Then
								' In the same-system branch only the zoom changes; the screen
								' centre is kept.
								MapScreen.ZoomFactor = Map.ZoomFactor
								GetZoomMinMax(MapScreen.CrdSysId, MapScreen.ZoomMin, MapScreen.ZoomMax)
								MapScreen.ZoomStep = GetZoomStep(MapScreen.CrdSysId, MapScreen.ZoomFactor)
								CalculateMapScreenCoordinates()
							End If

							' vyvolá Tool.Reset pri nacteni 1. mapy
							If LoadedMaps.Count < 2 And RecreateDisplayCrdSysMenu Then
								frmMain.CreateDisplayCrdSysMenu(RedrawScr)
							End If

							Return 1 ' OK
						Else
							Return -1 ' ERROR
						End If

					' In every branch with a different system, the map's centre and zoom are
					' always applied, whatever AutoSetZoomLevelOnMapLoad or the override says.
					Case Else
						' With no maps loaded or one map loaded, the system switch happens without
						' asking; only two or more maps trigger the prompt.
						Select Case LoadedMaps.Count
							Case Is < 1
								' nacitana mapa bude v 1. zoomlevel (FullZoom pro dany Crd.Sys)
								If Map.Load Then

									LoadedMaps.Add(Map)
									' setrideni LoadedMaps
									If Not OverrideAutoSortLoadedMaps And Settings.AutoSortLoadedMaps Then LoadedMaps.Sort(New cComparer("Order", System.Windows.Forms.SortOrder.Descending))

									'natazeni nastaveni z objektu Map; pokud tam XY neni, prepocita se XY MapScreen, nastaveni scale a vypocet X1Y1X2Y2 a prevzeti prepocitaneho Factor
									Dim mX, mY As Double
									' DefaultEmptyValue marks an unset centre. Both Xc and Yc must
									' be set to be used; otherwise the current screen centre is
									' converted into the map's system, so the view stays over the
									' same place.
									If Not Map.Xc = DefaultEmptyValue And Not Map.Yc = DefaultEmptyValue Then
										mX = Map.Xc
										mY = Map.Yc
									Else
										WorldConverter.MathConvert(MapScreen.CrdSysId, Map.CrdSysId, MapScreen.Xc, MapScreen.Yc, mX, mY)
									End If
									' This must follow MathConvert, which reads MapScreen.CrdSysId
									' as the source system; GetZoomMinMax and GetZoomStep below
									' then use the new system.
									MapScreen.CrdSysId = Map.CrdSysId
									MapScreen.Xc = mX
									MapScreen.Yc = mY
									MapScreen.ZoomFactor = Map.ZoomFactor
									GetZoomMinMax(MapScreen.CrdSysId, MapScreen.ZoomMin, MapScreen.ZoomMax)
									MapScreen.ZoomStep = GetZoomStep(MapScreen.CrdSysId, MapScreen.ZoomFactor)
									CalculateMapScreenCoordinates()

									' vyvolá Tool.Reset pri nacteni 1. mapy
									If RecreateDisplayCrdSysMenu = True Then
										frmMain.CreateDisplayCrdSysMenu(RedrawScr)
									End If

									'aktualizace mCrdSys u Tools -> kvuli pretransformovani bodu, pokud aktivní
									LocalCrdSysChanged()

									Return 1
								Else
									Return -1 ' ERROR
								End If

							Case 1
								' nactena je jedna mapa v jinem Crd.Sys -> odpoji se a MapScreen se prenastavi

								MapScreen.UnloadLoadedMaps()

								' As in the same-system branch, the old map is gone before Load is
								' tried, so a failed load leaves no map loaded.
								If Map.Load Then

									LoadedMaps.Add(Map)
									' setrideni LoadedMaps
									If Not OverrideAutoSortLoadedMaps And Settings.AutoSortLoadedMaps Then LoadedMaps.Sort(New cComparer("Order", System.Windows.Forms.SortOrder.Descending))

									'natazeni nastaveni z objektu Map; pokud tam XY neni, prepocita se XY MapScreen, nastaveni scale a vypocet X1Y1X2Y2 a prevzeti prepocitaneho Factor
									Dim mX, mY As Double
									If Not Map.Xc = DefaultEmptyValue And Not Map.Yc = DefaultEmptyValue Then
										mX = Map.Xc
										mY = Map.Yc
									Else
										WorldConverter.MathConvert(MapScreen.CrdSysId, Map.CrdSysId, MapScreen.Xc, MapScreen.Yc, mX, mY)
									End If
									MapScreen.CrdSysId = Map.CrdSysId
									MapScreen.Xc = mX
									MapScreen.Yc = mY
									MapScreen.ZoomFactor = Map.ZoomFactor
									GetZoomMinMax(MapScreen.CrdSysId, MapScreen.ZoomMin, MapScreen.ZoomMax)
									MapScreen.ZoomStep = GetZoomStep(MapScreen.CrdSysId, MapScreen.ZoomFactor)
									CalculateMapScreenCoordinates()

									'prekresleni MenuItems
									If RecreateDisplayCrdSysMenu = True Then
										frmMain.CreateDisplayCrdSysMenu(RedrawScr)
									End If

									'aktualizace mCrdSys u Tools -> kvuli pretransformovani bodu, pokud aktivní
									LocalCrdSysChanged()

									Return 1
								Else
									Return -1 ' ERROR
								End If

							Case Else
								' nacteno je vice map v jinem Crd.Sys;
								' proto se zeptam uzivatele, zda je chce odpojit a nacist zvolenou mapu:

								Dim Answer As System.Windows.Forms.DialogResult
								' Button2 makes No the default, so pressing Enter keeps the
								' current maps and returns 0.
								Answer = System.Windows.Forms.MessageBox.Show(GetLanguageValue(100, Map.Name), Script.Name + GetLanguageValue(101), System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button2)
								If Answer = System.Windows.Forms.DialogResult.Yes Then
									' user chce nacist

									MapScreen.UnloadLoadedMaps()

									If Map.Load Then

										LoadedMaps.Add(Map)
										' setrideni LoadedMaps
										If Not OverrideAutoSortLoadedMaps And Settings.AutoSortLoadedMaps Then LoadedMaps.Sort(New cComparer("Order", System.Windows.Forms.SortOrder.Descending))

										'natazeni nastaveni z objektu Map; pokud tam XY neni, prepocita se XY MapScreen, nastaveni scale a vypocet X1Y1X2Y2 a prevzeti prepocitaneho Factor
										Dim mX, mY As Double
										If Not Map.Xc = DefaultEmptyValue And Not Map.Yc = DefaultEmptyValue Then
											mX = Map.Xc
											mY = Map.Yc
										Else
											WorldConverter.MathConvert(MapScreen.CrdSysId, Map.CrdSysId, MapScreen.Xc, MapScreen.Yc, mX, mY)
										End If
										MapScreen.CrdSysId = Map.CrdSysId
										MapScreen.Xc = mX
										MapScreen.Yc = mY
										MapScreen.ZoomFactor = Map.ZoomFactor
										GetZoomMinMax(MapScreen.CrdSysId, MapScreen.ZoomMin, MapScreen.ZoomMax)
										MapScreen.ZoomStep = GetZoomStep(MapScreen.CrdSysId, MapScreen.ZoomFactor)
										CalculateMapScreenCoordinates()

										'prekresleni MenuItems
										If RecreateDisplayCrdSysMenu = True Then
											frmMain.CreateDisplayCrdSysMenu(RedrawScr)
										End If

										'aktualizace mCrdSys u Tools -> kvuli pretransformovani bodu, pokud aktivní
										LocalCrdSysChanged()

										Return 1

									Else
										Return -1 ' ERROR
									End If

								Else
									' user nechce nacist
									Return 0
								End If
						End Select

					End Select
			End If

			' This is reached only when the version check failed, so 0 here means the user was
			' told and nothing changed.
			Return 0

		End Function

		Private Function CompareVersions(ByVal A As String, ByVal B As String) As Integer
			Dim pa() As String = A.Split("."c)
			Dim pb() As String = B.Split("."c)
			For i As Integer = 0 To Math.Max(pa.Length, pb.Length) - 1
				Dim sa As String = "0"
				Dim sb As String = "0"
				If i < pa.Length Then sa = pa(i).Trim()
				If i < pb.Length Then sb = pb(i).Trim()
				Dim na, nb, r As Integer
				If Integer.TryParse(sa, na) AndAlso Integer.TryParse(sb, nb) Then
					r = na.CompareTo(nb)
				Else
					r = String.CompareOrdinal(sa, sb)
				End If
				If r <> 0 Then Return r
			Next
			Return 0
		End Function

		Public Function UnloadMap(ByVal mKey As String, ByVal RecreateDisplayCrdSysMenu As Boolean, ByVal RedrawScr As Boolean) As Integer
		' Zkusi odpojit vybranou mapu a aktualizuje menu

			' vrátí -1=ERROR / 1=OK

		'=============================================================================================

			Dim mMap As cMap = FindMap(mKey)

			'pokud mapa neni v kolekci Maps - snad jen kvuli chybe pri ctení nastaveni (v XML)
			If mMap Is Nothing Then
				LogError(Script.Name, Script.FunctionName, "cPublic", "UnloadMap", "", "Map with key '{0}' was not found", mKey, False)
				Return -1
			End If

			If mMap.Unload Then
				' ArrayList.Remove does nothing if the map is not in the list.
				LoadedMaps.Remove(mMap)

				' The menu item is unchecked only when one exists for this key.
				Dim MenuCommand As Crownwood.DotNetMagic.Menus.MenuCommand = frmMain.GetMapMenuCommand(mMap.Key)
				If Not MenuCommand Is Nothing Then
				MenuCommand.Checked = False
				End If

				If RecreateDisplayCrdSysMenu = True Then
					frmMain.CreateDisplayCrdSysMenu(RedrawScr)
				End If

				' Tile buffers are reset only after the last loaded map is removed.
				If LoadedMaps.Count < 1 Then
					ResetTileBuffers()
				End If

				Return 1

			Else
				Return -1 ' ERROR
			End If

		End Function

#End Region

End Class
