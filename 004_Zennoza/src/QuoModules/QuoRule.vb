' Keeps a table of 181 walking speeds, one per whole degree of slope from +90 down to -90, and
' uses it to turn a point's slope and distance into a travel time. Initialize fills the
' module-level QuoRuleArray from an XML file in the application data folder, or with default
' speeds when that fails. GetVelocity and GetTime read that shared array, so Initialize must run
' before either. Save and SaveQuoRuleAs write the array back as XML. OpenQuoRuleAs loads a file
' into a caller-supplied list instead and leaves the shared array untouched.
Imports Zennoza
Namespace Global.QuoModules
Module QuoRule

    ''' <summary>
    ''' Holds boxed QuoRuleValue entries, where entry i stands for a slope of 90 - i degrees. Index
    ''' 0 is +90, index 90 is level ground and index 180 is -90.
    ''' </summary>
    Public QuoRuleArray As ArrayList = Nothing
    ''' <summary>
    ''' Set by Initialize and reused by Save, so Save writes back to the file Initialize read.
    ''' </summary>
    Public QuoRuleFile As String = ""

    ''' <summary>
    ''' One entry of the speed table. Because it is a structure, each ArrayList.Add boxes a copy, so
    ''' one local variable can be reused for every entry.
    ''' </summary>
    Structure QuoRuleValue
        Dim Velocity As Single '' Velocity in km/h
        Dim SlopeLimit As Boolean '' True to take that value as slope limit
    End Structure

    Sub Initialize()

        Dim vQuoRule As QuoRuleValue = Nothing
        QuoRuleArray = New ArrayList
        QuoRuleArray.Clear()

        ' The file name comes from the string table and is appended to the application data
        ' folder.
        QuoRuleFile = goPublic.ApplicationDataFolder() & QuoStrings.StringTable.GetString(1427584748 Xor 1427548742)

        If System.IO.File.Exists(QuoRuleFile) Then

            Dim vDoc As System.Xml.XPath.XPathDocument = Nothing
            Dim vNav As System.Xml.XPath.XPathNavigator = Nothing
            Dim vExpNode, vExpNodeAttr As System.Xml.XPath.XPathNodeIterator
            Dim XPathStr As String = ""

            '
            ' Check for XML Format 
            '
            Try

                Using vReader As System.Xml.XmlReader = System.Xml.XmlReader.Create(QuoRuleFile)
                    vDoc = New System.Xml.XPath.XPathDocument(vReader)
                End Using
                vNav = vDoc.CreateNavigator()

                '' Read maneuver values
                XPathStr = QuoStrings.StringTable.GetString((-335299291 << 4) Xor -1069920618)
                ' Counts the matching nodes. Each one is then fetched again with a second query
                ' that has its 1-based position c spliced in, and its attributes are read from the
                ' first match.
                vExpNode = vNav.Select(XPathStr)
                Dim vCount As Integer = vExpNode.Count
                For c = 1 To vCount
                    XPathStr = QuoStrings.StringTable.GetString(1941811202 Xor 1941712102) & c.ToString & QuoStrings.StringTable.GetString(-1296378485 Xor -1296372761)
                    vExpNodeAttr = vNav.Select(XPathStr)
                    vExpNodeAttr.MoveNext()
                    ' Val returns 0 for a missing or non-numeric attribute, and the range check
                    ' below then turns 0 into the default of 5.
                    vQuoRule.Velocity = Val(vExpNodeAttr.Current.GetAttribute(QuoStrings.StringTable.GetString((-411607026 >> 4) Xor -25693088), ""))
                    If (vQuoRule.Velocity < 0.1 Or vQuoRule.Velocity > 200) Then
                        vQuoRule.Velocity = 5
                    End If
                    ' The attribute text is converted implicitly to Boolean. Any text that does
                    ' not parse, including an empty string, throws InvalidCastException, which is
                    ' logged and leads to the defaults.
                    vQuoRule.SlopeLimit = vExpNodeAttr.Current.GetAttribute(QuoStrings.StringTable.GetString((1231725358 << 2) Xor 631968188), "")
                    QuoRuleArray.Add(vQuoRule)
                Next

                ' A file with any other number of entries is not used. The jump lands after the
                ' loop, skips the catch, and falls through to the default fill.
                If QuoRuleArray.Count <> 181 Then GoTo OldStyle
                ' Reached only when exactly 181 entries loaded, so the file's values replace the
                ' defaults.
                Exit Sub

OldStyle:

            Catch ex As Exception
                goPublic.LogError(CallByName(goPublic.Script, QuoStrings.StringTable.GetString((Not -899029922) Xor 899029263), CallType.Get),
                                                CallByName(goPublic.Script, QuoStrings.StringTable.GetString(-1925899097 Xor 2122794588 Xor -206415049), CallType.Get),
                                                QuoStrings.StringTable.GetString(1003915687 Xor 1003951287),
                                                QuoStrings.StringTable.GetString(185616065 Xor 185610907),
                                                QuoStrings.StringTable.GetString(-1581006004 Xor -1581006774),
                                                ex.Message, "", False)
            End Try


        End If

        ' Reached when the file is missing, unreadable or the wrong size. A fresh list drops any
        ' partly loaded entries.
        QuoRuleArray = New ArrayList
        QuoRuleArray.Clear()
        Dim i As Integer = 0
        ' Builds 181 entries (i from 0 to 180), all at 5, with the slope limit flag set only at
        ' index 90, the level-ground entry.
        Do
            vQuoRule.Velocity = 5
            If i = 90 Then vQuoRule.SlopeLimit = True Else vQuoRule.SlopeLimit = False
            QuoRuleArray.Add(vQuoRule)
            i += 1
        Loop Until i > 180

    End Sub

    ''' <summary>
    ''' Takes an angle in radians and returns the table speed for the nearest whole degree. The
    ''' rounded angle must lie within -90..90, otherwise the index falls outside 0..180 and the
    ''' ArrayList indexer throws.
    ''' </summary>
    Function GetVelocity(a As Double) As Single

        ' Math.Round uses banker's rounding, so an exact half degree goes to the even neighbour.
        ' For example, 0.5236 rad is about 30.0 degrees and gives Index 30.
        Dim Index As Integer = Math.Round(a * (180 / Math.PI), 0)
        Dim id As Integer = 0

        ' All three branches work out to 90 - Index, matching how Save labels entry i with 90 - i.
        ' For example, Index 30 gives id 60, and Index -30 gives id 120.
        Select Case Index

            Case Is > 0
                id = 90 - Index

            Case Is < 0
                id = 90 + Math.Abs(Index)

            Case 0
                id = 90

        End Select

        Dim tQuoRule As QuoRuleValue = QuoRuleArray(id)
        Return tQuoRule.Velocity

    End Function

    ''' <summary>
    ''' Returns the time to cover the point's DmtDistance at the speed stored for its slope Alpha.
    ''' </summary>
    Function GetTime(myPoint As Zennoza.cPoint) As Double

        Dim Velocity As Double = GetVelocity(myPoint.Alpha)
        ' Dividing by 3.6 turns km/h into m/s. At 5 km/h that is about 1.389 m/s, so a DmtDistance
        ' of 100 gives 72.
        Velocity = Velocity / 3.6
        ' Without this guard, dividing a Double by zero would return Infinity rather than throw.
        If Velocity = 0 Then Return 0
        Return myPoint.DmtDistance / Velocity

    End Function

    Sub Save()

        Try
            ' Deleting failures are ignored, since FileMode.Create below truncates an existing
            ' file anyway.
            If System.IO.File.Exists(QuoRuleFile) Then System.IO.File.Delete(QuoRuleFile)
        Catch ex As Exception
        End Try

        Try

            ' 
            '  Writing to xml from scratch
            '
            Dim vFileStream = New System.IO.FileStream(QuoRuleFile, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.Read)
            ' Writes UTF-16 text. Closing the writer also closes the FileStream it wraps.
            Dim xtw As New System.Xml.XmlTextWriter(vFileStream, System.Text.Encoding.Unicode)
            xtw.Formatting = Xml.Formatting.Indented
            xtw.WriteStartDocument()
            xtw.WriteStartElement(QuoStrings.StringTable.GetString(1811597438 Xor 1811633494))

            Dim tQuoRule As QuoRuleValue
            For i = 0 To QuoRuleArray.Count - 1

                tQuoRule = QuoRuleArray(i)
                xtw.WriteStartElement(QuoStrings.StringTable.GetString(-1613261981 Xor -1613251089))
                ' The first attribute stores the slope in degrees (90 - i), so entry 0 is written
                ' as 90 and entry 180 as -90.
                xtw.WriteAttributeString(QuoStrings.StringTable.GetString((Not -2139876865) Xor 2139779898), "", 90 - i)
                ' The culture's decimal separator is swapped for a fixed string, so the written
                ' number does not depend on the current culture.
                xtw.WriteAttributeString(QuoStrings.StringTable.GetString(-2080093026 Xor -2080059650), "", Replace(tQuoRule.Velocity.ToString(), goPublic.DecimalSeparator, QuoStrings.StringTable.GetString(1352400992 Xor 1352404212)))
                xtw.WriteAttributeString(QuoStrings.StringTable.GetString(-524465759 Xor -524495707), "", tQuoRule.SlopeLimit.ToString)
                xtw.WriteEndElement()

            Next

            xtw.WriteEndElement()
            xtw.WriteEndDocument()
            xtw.Flush()
            xtw.Close()

        Catch ex As Exception
            goPublic.LogError(CallByName(goPublic.Script, QuoStrings.StringTable.GetString(-654695260 Xor -654694902), CallType.Get),
                                            CallByName(goPublic.Script, QuoStrings.StringTable.GetString(-91827021 Xor -91826817), CallType.Get),
                                            QuoStrings.StringTable.GetString(-1338837717 Xor -1338808261),
                                            QuoStrings.StringTable.GetString(471249438 Xor 471247308),
                                            QuoStrings.StringTable.GetString(-629001093 Xor -629000323),
                                            ex.Message, "", True)
        End Try

    End Sub

    ''' <summary>
    ''' Function to open a given QuoRule
    ''' </summary>
    ''' <param name="Path">The Path to the file to open</param>
    ''' <returns>False if fails</returns>
    Public Function OpenQuoRuleAs(Path As String, ByRef NewQuoRuleArray As ArrayList) As Boolean

        '' Clear old values First. 
        NewQuoRuleArray.Clear()

        Dim tQuoRule As QuoRuleValue = Nothing
        '' variable to save info

        ''
        ''   Starting processing file
        ''
        Dim vDoc As System.Xml.XPath.XPathDocument = Nothing
        Dim vNav As System.Xml.XPath.XPathNavigator = Nothing
        Dim XPathStr As String = ""

        Try

            '' Open xml file and find error if any
            Using vReader As System.Xml.XmlReader = System.Xml.XmlReader.Create(Path)
                vDoc = New System.Xml.XPath.XPathDocument(vReader)
            End Using
            vNav = vDoc.CreateNavigator()

            '' Var declaration
            Dim vExpNode, vExpNodeAttr As System.Xml.XPath.XPathNodeIterator

            '' Read maneuver values
            XPathStr = QuoStrings.StringTable.GetString((-1897365552 >> 1) Xor -948591826)
            vExpNode = vNav.Select(XPathStr)
            Dim vCount As Integer = vExpNode.Count
            For c = 1 To vCount
                XPathStr = QuoStrings.StringTable.GetString(448268280 Xor -1053227412 Xor -612328080) & c.ToString & QuoStrings.StringTable.GetString(-872718912 Xor -2103157798 Xor 1230977142)
                vExpNodeAttr = vNav.Select(XPathStr)
                vExpNodeAttr.MoveNext()
                ' As in Initialize, a missing or out-of-range speed (below 0.1 or above 200)
                ' becomes 5.
                tQuoRule.Velocity = Val(vExpNodeAttr.Current.GetAttribute(QuoStrings.StringTable.GetString((402064087 >> 5) Xor 12532342), ""))
                If (tQuoRule.Velocity < 0.1 Or tQuoRule.Velocity > 200) Then
                    tQuoRule.Velocity = 5
                End If
                ' A slope limit value that does not convert to Boolean throws, which is logged and
                ' ends in the error message and False.
                tQuoRule.SlopeLimit = vExpNodeAttr.Current.GetAttribute(QuoStrings.StringTable.GetString(1522144122 Xor 1522241150), "")
                NewQuoRuleArray.Add(tQuoRule)
            Next

        Catch ex As Exception
            goPublic.LogError(CallByName(goPublic.Script, QuoStrings.StringTable.GetString(1593484357 Xor 1593485035), CallType.Get),
                                            CallByName(goPublic.Script, QuoStrings.StringTable.GetString(-2082709165 Xor 1163565243 Xor -964233180), CallType.Get),
                                            QuoStrings.StringTable.GetString((366204620 << 1) Xor 732311688),
                                            QuoStrings.StringTable.GetString((-1914604905 << 1) Xor 465795174),
                                            QuoStrings.StringTable.GetString(592765766 Xor 592764992),
                                            ex.Message, Path, False)
            ' A parse or read failure skips the size check and goes straight to the user message
            ' and False.
            GoTo OldStyle
        End Try

        ' Requiring exactly 181 entries keeps every index from 0 to 180 valid for GetVelocity.
        If NewQuoRuleArray.Count <> 181 Then
            goPublic.LogError(CallByName(goPublic.Script, QuoStrings.StringTable.GetString(1522144122 Xor 1522143700), CallType.Get),
                                            CallByName(goPublic.Script, QuoStrings.StringTable.GetString(-894005318 Xor -894005642), CallType.Get),
                                            QuoStrings.StringTable.GetString(1522144122 Xor 1522241130),
                                            QuoStrings.StringTable.GetString((374762524 >> 5) Xor 11742760),
                                            QuoStrings.StringTable.GetString(-1086938343 Xor -1086932765),
                                            QuoStrings.StringTable.GetString(747371572 Xor 747266386),
                                            Path, False)
            GoTo OldStyle
        End If

        '' Check Velocity values 
        For i = 0 To 180
            ' CType unboxes a copy, so a changed entry has to be stored back into the list.
            tQuoRule = CType(NewQuoRuleArray(i), QuoRuleValue)
            If (tQuoRule.Velocity < 0.1 And tQuoRule.Velocity > 200) Then
                tQuoRule.Velocity = 5
                NewQuoRuleArray(i) = tQuoRule
            End If
        Next
        Return True

OldStyle:
        ' Shows the path in a localized error message, whether reading failed or the entry count
        ' was wrong.
        MessageBox.Show(goPublic.GetLanguageValue(800, Path, "", "", "", "", "", ""),
                        CallByName(goPublic.Script, QuoStrings.StringTable.GetString(137536735 Xor 137537137), CallType.Get) + goPublic.GetLanguageValue(801, "", "", "", "", "", "", ""),
                        MessageBoxButtons.OK, MessageBoxIcon.Error)
        Return False
    End Function

    ''' <summary>
    ''' Writes the module-level QuoRuleArray, not a list returned by OpenQuoRuleAs. A caller must
    ''' assign such a list to QuoRuleArray first for it to be saved here.
    ''' </summary>
    Public Sub SaveQuoRuleAs(Path As String)

        Try

            ' 
            '  Writing to xml from scratch
            '
            Dim vFileStream = New System.IO.FileStream(Path, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.Read)
            ' Uses the same format as Save, but without deleting first, since FileMode.Create
            ' replaces any existing file at Path.
            Dim xtw As New System.Xml.XmlTextWriter(vFileStream, System.Text.Encoding.Unicode)
            xtw.Formatting = Xml.Formatting.Indented
            xtw.WriteStartDocument()
            xtw.WriteStartElement(QuoStrings.StringTable.GetString(-32273091 Xor -32370667))

            Dim tQuoRule As QuoRuleValue
            For i = 0 To QuoRuleArray.Count - 1

                tQuoRule = CType(QuoRuleArray(i), QuoRuleValue)
                xtw.WriteStartElement(QuoStrings.StringTable.GetString(1593484357 Xor 1593477833))
                ' Each entry's slope label is 90 - i, the same mapping GetVelocity uses when
                ' looking up a speed.
                xtw.WriteAttributeString(QuoStrings.StringTable.GetString(-914698992 Xor -914665430), "", 90 - i)
                ' As in Save, the culture's decimal separator is replaced before writing, so the
                ' stored text does not vary with the current culture.
                xtw.WriteAttributeString(QuoStrings.StringTable.GetString(-926690754 Xor -926724002), "", Replace(tQuoRule.Velocity.ToString(), goPublic.DecimalSeparator, QuoStrings.StringTable.GetString(1412622518 Xor 1412621346)))
                xtw.WriteAttributeString(QuoStrings.StringTable.GetString(-1750102645 Xor -1750200177), "", tQuoRule.SlopeLimit.ToString)
                xtw.WriteEndElement()

            Next

            xtw.WriteEndElement()
            xtw.WriteEndDocument()
            xtw.Flush()
            xtw.Close()

        Catch ex As Exception
            goPublic.LogError(CallByName(goPublic.Script, QuoStrings.StringTable.GetString(-889216573 Xor -889216147), CallType.Get),
                                            CallByName(goPublic.Script, QuoStrings.StringTable.GetString(1467518095 Xor 1467518275), CallType.Get),
                                            QuoStrings.StringTable.GetString(-670180508 Xor -670284172),
                                            QuoStrings.StringTable.GetString((Not -91478261) Xor 91374968),
                                            QuoStrings.StringTable.GetString(1239119690 Xor 1239118924),
                                            ex.Message, Path, True)
        End Try

    End Sub

End Module
End Namespace
