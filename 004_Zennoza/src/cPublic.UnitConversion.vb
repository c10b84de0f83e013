' Geometry helpers and unit conversion for the cPublic class. The geometry part measures
' point-to-segment distance, tests whether a point lies in a polygon or a triangle, and rewrites
' the leading character of a coordinate string. The conversion part loads three tables (Metrics,
' CSpeed and CArea) from XML files in the application data folder. The Convert and GetDisplay
' functions then look up rows in those tables by Id, so they depend on the matching Read sub
' having filled the array first. Each table is 1-based: slot 0 is allocated but never read by the
' lookups here.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports QuareRo
Imports VeldaRix
Imports System.Web

Partial Public Class cPublic

    ''' <summary>
    ''' Looks only at the first character of the trimmed input and handles four cases. Two cases
    ''' drop that character and trim again. The other two replace it with the string from XUpTpGVnrT
    ''' and keep the rest untrimmed. Any other first character, or an empty string, returns the
    ''' trimmed text unchanged.
    ''' </summary>
    Private Function ConvertEWNSToPlusMinus(ByVal Value As String) As String
        Try
            Dim strValue As String = Value.Trim
            If strValue.Length > 0 Then
                Select Case strValue.Substring(0, 1)
                    Case X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(1003915687 Xor 1003883327)
                        strValue = strValue.Substring(1).Trim
                    Case X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-730638514 Xor -730606108)
                        strValue = X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-1705926331 Xor -1705929301) + strValue.Substring(1)
                    Case X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-961009593 Xor -960976167)
                        strValue = strValue.Substring(1).Trim
                    Case X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(1280030914 Xor 1279998566)
                        strValue = X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(185616065 Xor 185627183) + strValue.Substring(1)
                End Select
            End If
            Return strValue
        Catch ex As Exception
            ' A Nothing input makes Value.Trim throw, so this branch logs and returns the original
            ' Value, which is Nothing.
            LogError(CallByName(Script, X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(136078176 << 1 Xor 272155758), CallType.Get), CallByName(Script, X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-335299291 << 4 Xor -1069821028), CallType.Get), X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-878226227 Xor -878232917), X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-310237071 Xor -310203733), 10, ex.Message, Value, False)
            Return Value
        End Try
    End Function

    ''' <summary>
    ''' Projects P onto segment (X1,Y1)-(X2,Y2) and returns the perpendicular distance. The foot of
    ''' the perpendicular is written to isX/isY only on success. For example, A=(0,0), B=(10,0),
    ''' P=(4,3) gives U=40/100=0.4, foot (4,0), and a result of 3.
    ''' </summary>
    Public Function DistanceFromPointToLine(ByVal pX As Double, ByVal pY As Double, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByRef isX As Double, ByRef isY As Double) As Double

        Dim I_Distance As Double
        Dim I_U As Double
        I_Distance = DistanceBetweenPoints(X1, Y1, X2, Y2)

        ' A segment shorter than 1e-8 has no usable direction, and dividing by its squared length
        ' would blow up, so the sentinel -9999 is returned. In that case isX/isY keep the caller's
        ' values.
        If (I_Distance < 0.00000001) Then
            Return -9999
        Else
            ' U is the dot product of (P-A) and (B-A). Dividing it by the squared length gives P's
            ' position along the segment, where 0 is the start and 1 is the end.
            I_U = (((pX - X1) * (X2 - X1)) + ((pY - Y1) * (Y2 - Y1)))
            I_U = I_U / (I_Distance * I_Distance)

            ' The lower bound is 0.00001 rather than 0, so a foot lying exactly at the start point
            ' (U=0) is rejected with -8888. A foot at the end point (U=1) is accepted.
            If I_U < 0.00001 Or I_U > 1 Then
                ' closest point does not fall in the line segment
                Return -8888
            Else
                ' Intersection point = LineStart + U * (LineEnd - LineStart)
                isX = X1 + I_U * (X2 - X1)
                isY = Y1 + I_U * (Y2 - Y1)

                ' Callers must check for the negative sentinels before treating the result as a
                ' distance.
                Return DistanceBetweenPoints(pX, pY, isX, isY)

            End If
        End If

    End Function

    ''' <summary>
    ''' Plain Euclidean distance. It is the helper used both for the segment length and for the
    ''' final perpendicular length.
    ''' </summary>
    Private Function DistanceBetweenPoints(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double) As Double
        Return System.Math.Sqrt((X2 - X1) ^ 2 + (Y2 - Y1) ^ 2)
    End Function

    ''' <summary>
    ''' Ray-casting test: counts the edges that a horizontal ray from P towards +X crosses, and an
    ''' odd count means inside. An empty array makes Pts(0) throw, since there is no Try here. A
    ''' single point never enters the loop and returns False.
    ''' </summary>
    Public Function IsPointInsidePolygon(ByVal P As PointF, ByVal Pts() As System.Drawing.PointF) As Boolean
        Dim N As Integer
        Dim Counter As Integer
        Dim xinters As Double
        Dim p1 As PointF
        Dim p2 As PointF

        ' UBound is the highest index, so N is one less than the element count.
        N = UBound(Pts)
        Counter = 0
        p1 = Pts(0)
        For i As Integer = 1 To N
            ' Because i Mod N wraps to 0 when i=N, the edges run Pts(0)→Pts(1)…Pts(N-1)→Pts(0),
            ' and Pts(N) itself is never read. Example: the square
            ' (0,0),(10,0),(10,10),(0,10),(0,0) with P=(5,5) crosses only the edge (10,0)-(10,10),
            ' so Counter=1 and the result is True.
            p2 = Pts(i Mod N)
            ' The half-open range (minY, maxY] ensures that a ray passing exactly through a shared
            ' vertex counts only one of the two edges meeting there.
            If P.Y > System.Math.Min(p1.Y, p2.Y) Then
                If P.Y <= System.Math.Max(p1.Y, p2.Y) Then
                    If P.X <= System.Math.Max(p1.X, p2.X) Then
                        ' Horizontal edges are skipped because they cannot cross a horizontal ray,
                        ' and they would also divide by zero in xinters.
                        If p1.Y <> p2.Y Then
                            xinters = (P.Y - p1.Y) * (p2.X - p1.X) / (p2.Y - p1.Y) + p1.X
                            ' For a vertical edge the earlier X <= max check already proves P lies
                            ' left of it, so the intersection is not needed.
                            If p1.X = p2.X OrElse P.X <= xinters Then
                                Counter = Counter + 1
                            End If
                        End If
                    End If
                End If
            End If
            p1 = p2
        Next i

        If Counter Mod 2 = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Computes the signed cross product of the point against each edge: A for 1→2, B for 3→1 and C
    ''' for 2→3. The point is inside when all three share a strict sign, which works for either
    ''' winding order. A point on an edge gives a zero product and returns False. Example: triangle
    ''' (0,0),(4,0),(0,4) and point (1,1) give A=4, B=4, C=8, so the result is True.
    ''' </summary>
    Public Function IsPointInsideTriangle(ByVal X As Double, ByVal Y As Double, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal X3 As Double, ByVal Y3 As Double) As Boolean
        Try
            Dim b1 As Boolean
            Dim b2 As Boolean
            Dim A As Double
            Dim B As Double
            Dim C As Double
            A = ((Y - Y1) * (X2 - X1)) - ((X - X1) * (Y2 - Y1))
            B = ((Y - Y3) * (X1 - X3)) - ((X - X3) * (Y1 - Y3))
            C = ((Y - Y2) * (X3 - X2)) - ((X - X2) * (Y3 - Y2))
            ' Comparing both A and B against C is enough to establish that all three signs agree.
            b1 = A * C > 0
            b2 = C * B > 0
            If b1 And b2 Then Return True
            Return False
        Catch ex As Exception
            LogError(CallByName(Script, X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-872718912 Xor -2103157798 Xor 1230963892), CallType.Get), CallByName(Script, X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-411607026 >> 4 Xor -25724980), CallType.Get), X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-738606147 >> 4 Xor -46140835), X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(592765766 Xor 592732236), X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(687471342 Xor 687471080), ex.Message, "", False)
            Return False
        End Try
    End Function

#Region "Metric Conversions"
    ''' <summary>
    ''' Builds the distance table Metrics from an XML file. ReDim without Preserve discards any
    ''' earlier contents, so each call replaces the whole table.
    ''' </summary>
    Public Sub ReadMetricConversion()
        Try
            ' The file name is ApplicationDataFolder() plus the string from XUpTpGVnrT.
            ' CreateApplicationData is called with that name before the file is opened.
            Dim fileName As String = ApplicationDataFolder() & X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(504219662 Xor 504187702)
            CreateApplicationData(fileName, X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(725870632 Xor 725838670))
            Dim doc As XPath.XPathDocument
            ' The reader is disposed as soon as the XPathDocument is built, so the file is no
            ' longer held open while nodes are read.
            Using reader As XmlReader = XmlReader.Create(fileName)
                doc = New XPath.XPathDocument(reader)
            End Using
            Dim nav As XPath.XPathNavigator = doc.CreateNavigator()
            Dim iter As XPath.XPathNodeIterator
            Dim path As String = X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-629001093 Xor -628967447)
            iter = nav.Select(path)
            ' Sizing to iter.Count yields Count+1 slots, and the loop fills indexes 1 to Count. If
            ' nothing matches, the array keeps only slot 0, and every lookup loop runs zero times.
            ReDim Metrics(iter.Count)
            Dim counter As Integer
            For counter = 1 To iter.Count
                ' The iterator starts before the first node, so MoveNext must run before Current
                ' is read on each pass.
                iter.MoveNext()
                ' Val returns 0 for a missing attribute (the default ""), so a row without an Id
                ' gets Id 0. Lookups take the first row whose Id matches, so a duplicate Id later
                ' in the file is ignored.
                Metrics(counter).Id = Val(iter.Current.GetAttribute(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(1138681142 << 5 Xor 2078025570), ""))
                Metrics(counter).Name = iter.Current.GetAttribute(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-2041245930 >> 2 Xor -510312085), "")
                Metrics(counter).LangId = Val(iter.Current.GetAttribute(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-1728977478 Xor -1729010162), ""))
                Metrics(counter).Factor = Val(iter.Current.GetAttribute(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(663366492 Xor 663398776), ""))
                Metrics(counter).Unit = iter.Current.GetAttribute(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-32273091 Xor -32247061), "")
                Metrics(counter).DecPlaces = Val(iter.Current.GetAttribute(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(573981914 Xor 574015262), ""))
                ' The display name comes from GetLanguageValue using the LangId read just above,
                ' so LangId must be set before this line.
                Metrics(counter).DisplayName = GetLanguageValue(Metrics(counter).LangId, "", "", "", "", "", "", "")
            Next counter

        Catch ex As Exception
            ' If an exception occurs partway through the loop, the array stays at its new size,
            ' with the rows read before the failure filled and the rest left at their defaults.
            LogError(CallByName(Script, X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(402064087 >> 5 Xor 12565176), CallType.Get), CallByName(Script, X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-745575065 Xor -745575253), CallType.Get), X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(1823247849 Xor 1823269775), X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-1326459624 Xor -1326491966), X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-1728977478 Xor -1728977220), ex.Message, "", True)
        End Try
    End Sub
    ''' <summary>
    ''' Same load pattern as ReadMetricConversion, filling the CSpeed table from its own file and
    ''' XPath.
    ''' </summary>
    Public Sub ReadSpeedConversion()
        Try
            Dim fileName As String = ApplicationDataFolder() & X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(1239119690 Xor 1239151436)
            CreateApplicationData(fileName, X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(372262213 Xor 372294007))
            Dim doc As XPath.XPathDocument
            Using reader As XmlReader = XmlReader.Create(fileName)
                doc = New XPath.XPathDocument(reader)
            End Using
            Dim nav As XPath.XPathNavigator = doc.CreateNavigator()
            Dim iter As XPath.XPathNodeIterator
            Dim path As String = X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-625217120 Xor -625248772)
            iter = nav.Select(path)
            ReDim CSpeed(iter.Count)
            Dim counter As Integer
            For counter = 1 To iter.Count
                iter.MoveNext()
                CSpeed(counter).Id = Val(iter.Current.GetAttribute(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-1480683241 Xor -1480716107), ""))
                CSpeed(counter).Name = iter.Current.GetAttribute(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(1086455399 Xor 1086454985), "")
                CSpeed(counter).LangId = Val(iter.Current.GetAttribute(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(687471342 Xor 687438170), ""))
                CSpeed(counter).Factor = Val(iter.Current.GetAttribute(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-926690754 Xor -926724070), ""))
                CSpeed(counter).Unit = iter.Current.GetAttribute(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(1770562019 Xor 1770577461), "")
                CSpeed(counter).DecPlaces = Val(iter.Current.GetAttribute(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(1658968879 Xor 1658935531), ""))
                CSpeed(counter).DisplayName = GetLanguageValue(CSpeed(counter).LangId, "", "", "", "", "", "", "")
            Next counter
        Catch ex As Exception
            LogError(CallByName(Script, X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(91478260 Xor 91478618), CallType.Get), CallByName(Script, X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-693357478 Xor -693357162), CallType.Get), X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-894005318 Xor -893984292), X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-1785398705 Xor -1785430477), X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-2132169803 Xor -2132170573), ex.Message, "", True)
        End Try
    End Sub
    ''' <summary>
    ''' Same load pattern again, filling the CArea table.
    ''' </summary>
    Public Sub ReadAreaConversion()
        Try
            Dim fileName As String = ApplicationDataFolder() & X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-1374233517 Xor -1374267147)
            CreateApplicationData(fileName, X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-693357478 Xor -693325686))
            Dim doc As XPath.XPathDocument
            Using reader As XmlReader = XmlReader.Create(fileName)
                doc = New XPath.XPathDocument(reader)
            End Using
            Dim nav As XPath.XPathNavigator = doc.CreateNavigator()
            Dim iter As XPath.XPathNodeIterator
            Dim path As String = X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-84399844 Xor -84365852)
            iter = nav.Select(path)
            ReDim CArea(iter.Count)
            Dim counter As Integer
            For counter = 1 To iter.Count
                iter.MoveNext()
                CArea(counter).Id = Val(iter.Current.GetAttribute(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-1480683241 Xor -1480716107), ""))
                CArea(counter).Name = iter.Current.GetAttribute(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(1003915687 Xor 1003916041), "")
                CArea(counter).LangId = Val(iter.Current.GetAttribute(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-1671361813 Xor -1005922720 Xor 1483431743), ""))
                CArea(counter).Factor = Val(iter.Current.GetAttribute(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-961009593 Xor -960976285), ""))
                CArea(counter).Unit = iter.Current.GetAttribute(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(185616065 Xor 185612567), "")
                CArea(counter).DecPlaces = Val(iter.Current.GetAttribute(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-822288466 Xor -822322070), ""))
                CArea(counter).DisplayName = GetLanguageValue(CArea(counter).LangId, "", "", "", "", "", "", "")
            Next counter
        Catch ex As Exception
            LogError(CallByName(Script, X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-926690754 Xor -926691184), CallType.Get), CallByName(Script, X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-670180508 Xor -670180696), CallType.Get), X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-265571513 Xor -265560799), X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-1498535730 >> 2 Xor -374665435), X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-52427457 Xor -52427207), ex.Message, "", True)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the first Metrics row with the requested Id and multiplies by its Factor. If no row
    ''' matches, Factor stays 1 and the input is returned unchanged. Example: a row with Factor
    ''' 0.001 turns 1500 into 1.5.
    ''' </summary>
    Public Function ConvertDistance(ByVal iMeters As Double, ByVal mOutputId As Integer) As Double
        Dim iFactor As Double = 1
        Dim iUnit As String = X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(372262213 Xor 372293755)
        Dim iDecPlaces As Integer = 1
        For counter As Integer = 1 To UBound(Metrics)
            If (mOutputId = Metrics(counter).Id) Then
                iFactor = Metrics(counter).Factor
                iUnit = Metrics(counter).Unit
                iDecPlaces = Metrics(counter).DecPlaces
                Exit For
            End If
        Next
        Return iMeters * iFactor
    End Function
    ''' <summary>
    ''' The DefaultEmptyValue sentinel short-circuits to a fixed string from XUpTpGVnrT before any
    ''' lookup or arithmetic runs.
    ''' </summary>
    Public Function ConvertDistanceToString(ByVal iMeters As Double, ByVal mOutputId As Integer) As String
        If iMeters = DefaultEmptyValue Then Return X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-1925899097 Xor 2122794588 Xor -206412841)
        Dim iFactor As Double = 1
        Dim iUnit As String = X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-2134653761 Xor -2134687359)
        Dim iDecPlaces As Integer = 1
        For counter As Integer = 1 To UBound(Metrics)
            If (mOutputId = Metrics(counter).Id) Then
                iFactor = Metrics(counter).Factor
                iUnit = Metrics(counter).Unit
                iDecPlaces = Metrics(counter).DecPlaces
                Exit For
            End If
        Next
        ' Math.Round(Double, Int32) throws ArgumentOutOfRangeException unless DecPlaces is between
        ' 0 and 15, and nothing catches it here. Rounding uses the default midpoint mode,
        ' round-half-to-even. The rounded value is formatted, then joined with a separator string
        ' and the row's Unit.
        Return Math.Round(iMeters * iFactor, iDecPlaces).ToString(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-1136814687 Xor -1136848667)) & X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(1770562019 Xor 1770564207) & iUnit
    End Function

    ''' <summary>
    ''' Speed counterpart of ConvertDistance, using CSpeed. An unmatched Id also leaves Factor at 1.
    ''' </summary>
    Public Function ConvertSpeed(ByVal iMetersPerSecond As Double, ByVal sOutputId As Integer) As Double
        Dim iFactor As Double = 1
        Dim iUnit As String = X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-1338837717 Xor -1338871733)
        Dim iDecPlaces As Integer = 2
        For counter As Integer = 1 To UBound(Me.CSpeed)
            If (sOutputId = CSpeed(counter).Id) Then
                iFactor = CSpeed(counter).Factor
                iUnit = CSpeed(counter).Unit
                iDecPlaces = CSpeed(counter).DecPlaces
                Exit For
            End If
        Next
        Return iMetersPerSecond * iFactor
    End Function
    ''' <summary>
    ''' There is no DefaultEmptyValue check here, so the sentinel is scaled and formatted like any
    ''' other number. When no row matches, rounding defaults to 2 places.
    ''' </summary>
    Public Function ConvertSpeedToString(ByVal iMetersPerSecond As Double, ByVal sOutputId As Integer) As String
        Dim iFactor As Double = 1
        Dim iUnit As String = X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-1995421077 Xor -1995387125)
        Dim iDecPlaces As Integer = 2
        For counter As Integer = 1 To UBound(CSpeed)
            If (sOutputId = CSpeed(counter).Id) Then
                iFactor = CSpeed(counter).Factor
                iUnit = CSpeed(counter).Unit
                iDecPlaces = CSpeed(counter).DecPlaces
                Exit For
            End If
        Next
        Return Math.Round(iMetersPerSecond * iFactor, iDecPlaces).ToString(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-91827021 Xor -91860489)) & X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(1080742818 Xor 1080743982) & iUnit
    End Function

    ''' <summary>
    ''' Area counterpart of ConvertDistance, scanning CArea for the first matching Id.
    ''' </summary>
    Public Function ConvertAreaValue(ByVal iSquareMeters As Double, ByVal mOutputId As Integer) As Double
        Dim iFactor As Double = 1
        Dim iUnit As String = X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-1805143192 Xor 803457205 Xor -1148911945)
        Dim iDecPlaces As Integer = 1
        For counter As Integer = 1 To UBound(CArea)
            If (mOutputId = CArea(counter).Id) Then
                iFactor = CArea(counter).Factor
                iUnit = CArea(counter).Unit
                iDecPlaces = CArea(counter).DecPlaces
                Exit For
            End If
        Next
        Return iSquareMeters * iFactor
    End Function
    ''' <summary>
    ''' Same rounding and formatting rules as ConvertDistanceToString, but driven by the CArea rows.
    ''' </summary>
    Public Function ConvertAreaValueToString(ByVal iSquareMeters As Double, ByVal mOutputId As Integer) As String
        If iSquareMeters = DefaultEmptyValue Then Return X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(270284106 Xor 270273638)
        Dim iFactor As Double = 1
        Dim iUnit As String = X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-397870073 Xor -397903507)
        Dim iDecPlaces As Integer = 1
        For counter As Integer = 1 To UBound(Me.CArea)
            If (mOutputId = CArea(counter).Id) Then
                iFactor = CArea(counter).Factor
                iUnit = CArea(counter).Unit
                iDecPlaces = CArea(counter).DecPlaces
                Exit For
            End If
        Next
        Return Math.Round(iSquareMeters * iFactor, iDecPlaces).ToString(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(1021690252 Xor 1021658312)) & X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-32273091 Xor -32274767) & iUnit
    End Function

    ''' <summary>
    ''' Returns "" for the DefaultEmptyValue sentinel. Otherwise it normalises the bearing, applies
    ''' MagneticNorth, optionally shifts the result to ±180, rounds to 2 places and appends a suffix
    ''' string.
    ''' </summary>
    Public Function ConvertBearingToString(ByVal Bearing As Double, Optional ByVal MagneticNorth As Double = 0) As String
        If Bearing = DefaultEmptyValue Then Return ""
        ' number v0..360
        Dim iBearing As Double = Bearing
        ' Each wrap adds or subtracts 360 only once, so only inputs in [-360, 720) are guaranteed
        ' to land in [0, 360). For example, -30 becomes 330, but -400 becomes -40.
        If iBearing < 0 Then iBearing = 360 + iBearing
        If iBearing >= 360 Then iBearing = iBearing - 360
        ' The offset is added after the first normalisation, so the sum is wrapped again. For
        ' example, 350 with MagneticNorth 20 gives 370 and then 10.
        If MagneticNorth <> 0 Then
            iBearing = iBearing + MagneticNorth
            If iBearing < 0 Then iBearing = 360 + iBearing
            If iBearing >= 360 Then iBearing = iBearing - 360
        End If
        ' With this setting, bearings above 180 are shown as negative. For example, 270 is shown
        ' as -90.
        If Settings.DisplayNegativeBearing Then
            If iBearing > 180 Then iBearing = iBearing - 360
        End If
        Return Math.Round(iBearing, 2) & X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-654695260 Xor -654663210)
    End Function

    ''' <summary>
    ''' Rounds to whole seconds, then splits the total into hours, minutes and seconds, each
    ''' formatted and joined with separator strings. Example: 3725.4 rounds to 3725, giving 1 hour,
    ''' a remainder of 125, 2 minutes and 5 seconds. Hours are not capped at 24.
    ''' </summary>
    Public Function ConvertTimeToDisplay(ByVal iSeconds As Double) As String
        Dim iRemaining As Double = Math.Round(iSeconds, 0)
        Dim iHours As Double, iMinutes As Double, iSecs As Double
        iHours = Math.Floor(iRemaining / (60 * 60))
        ' VB's Mod keeps the sign of the dividend, so a negative duration produces negative parts.
        ' For example, -5 gives -1 hours, -1 minutes and -5 seconds.
        iRemaining = iRemaining Mod (60 * 60)
        iMinutes = Math.Floor(iRemaining / 60)
        iRemaining = iRemaining Mod 60
        iSecs = iRemaining
        Return iHours.ToString(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-2132169803 Xor -2132201779)) & X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-670180508 Xor -670203174) & iMinutes.ToString(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-1278321100 Xor -1278289076)) & X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-1925899097 Xor 2122794588 Xor -206437563) & iSecs.ToString(X8AfXyTGPNokLBlrSGo.wgIx34TnjtEvNLqQiUe.XUpTpGVnrT(-217324549 Xor -217356669))
    End Function

    ''' <summary>
    ''' Returns the Unit of the first Metrics row with the given Id, or "" when none matches.
    ''' </summary>
    Public Function GetDisplayDistanceUnit(ByVal id As Integer) As String
        For counter As Integer = 1 To UBound(Metrics)
            If id = Metrics(counter).Id Then Return Metrics(counter).Unit
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Returns 0 decimal places when no Metrics row has the given Id.
    ''' </summary>
    Public Function GetDisplayDistanceDecimalPlaces(ByVal id As Integer) As Integer
        For counter As Integer = 1 To UBound(Metrics)
            If id = Metrics(counter).Id Then Return Metrics(counter).DecPlaces
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Same first-match lookup over CSpeed, returning "" when no row matches. The decimal-places
    ''' lookup that follows returns 0 when no row matches.
    ''' </summary>
    Public Function GetDisplaySpeedUnit(ByVal id As Integer) As String
        For counter As Integer = 1 To UBound(CSpeed)
            If id = CSpeed(counter).Id Then Return CSpeed(counter).Unit
        Next
        Return ""
    End Function
    Public Function GetDisplaySpeedDecimalPlaces(ByVal id As Integer) As Integer
        For counter As Integer = 1 To UBound(CSpeed)
            If id = CSpeed(counter).Id Then Return CSpeed(counter).DecPlaces
        Next
        Return 0
    End Function
#End Region

End Class
