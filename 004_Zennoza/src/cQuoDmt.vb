' Reads elevations from a raster grid stored as a flat binary file of fixed-size samples, laid out
' row by row from the top edge Y2 downward and column by column from X1. Load opens the file and
' picks the sample width from AltType, GiveMeAlt turns a point into the grid's system, reads up to
' four surrounding samples through GetAltFromFile and interpolates them, and Unload closes the
' reader. GiveMeAlt returns DefaultEmptyValue until Load has succeeded. The comparer classes order
' lists of grids by name, coordinate system or resolution, and cQuoSearch carries its own settings
' ordered by name.
Imports System.ComponentModel
Imports DravaRex

<DefaultProperty("Enabled")> Public Class cQuoDmt
	Implements IComparable

	Public Activated As Boolean
	Public Subscription As cSubscription = Nothing

	Public Name As String
	Public Note As String
	Public Build As String
	Public Key As String

	Public FileName As String
	Public DataFolder As String

	Public CrdSysId As Integer
	''' <summary>
	''' The valid area is X1 &lt;= X &lt; X2 and Y1 &lt; Y &lt;= Y2, as checked in GiveMeAlt.
	''' </summary>
	Public X1 As Double
	Public Y1 As Double
	Public X2 As Double
	Public Y2 As Double
	Public Rows As Integer
	Public Cols As Integer
	Public Resolution As Double
	Public AltType As String
	''' <summary>
	''' Bytes per sample, set by Load and used as the stride when seeking into the file.
	''' </summary>
	Public AltBytes As Integer

	''' <summary>
	''' Nothing before Load succeeds and after Unload; GiveMeAlt tests it to tell whether the grid
	''' is open.
	''' </summary>
	Private mBinaryReader As IO.BinaryReader

#Region " IComparable Members "

	Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo

		If Not (TypeOf obj Is cQuoDmt) Then Throw New InvalidCastException("Invalid instance for compare CompareTo()")

		Dim aQuoDmt As cQuoDmt = DirectCast(obj, cQuoDmt)
		Return Name.CompareTo(aQuoDmt.Name)
	End Function
#End Region

	Public Function Load() As Boolean
		Select Case AltType
			Case "short"
				AltBytes = 2
			Case "float"
				AltBytes = 4
			' An unknown AltType still gets a 2-byte stride, but GetAltFromFile reads no value for
			' it and returns DefaultEmptyValue.
			Case Else
				AltBytes = 2
		End Select

		Dim sFolder As String = goPublic.PrepareFolder(DataFolder & "/" & FileName)
		Try
			' FileShare.ReadWrite lets the file be opened while other handles hold it for reading
			' or writing.
			Dim fs As New IO.FileStream(sFolder, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
			mBinaryReader = New IO.BinaryReader(fs)
		Catch xError As Exception
			goPublic.LogError(goPublic.Script.procedure, goPublic.Script.name, "cQuoDmt", "Load", "Error", xError.Message, sFolder, True)
			' A failed open leaves mBinaryReader unchanged and is reported only through the False
			' result and the log.
			Return False
		End Try

		Return True
	End Function

	Public Function Unload() As Boolean

		Try
			If Not mBinaryReader Is Nothing Then mBinaryReader.Close()
			mBinaryReader = Nothing
		Catch xError As Exception
			goPublic.LogError(goPublic.Script.procedure, goPublic.Script.name, "cQuoDmt", "Unload", "Error", xError.Message, "", False)
			Return False
		End Try
		Return True
	End Function

	Public Function GiveMeAlt(PointCrdSysId As Integer, X As Double, Y As Double) As Double

		If mBinaryReader Is Nothing Then Return goPublic.DefaultEmptyValue

		' X and Y are passed as both source and target, so the bounds checks below work on
		' whatever values MathConvert leaves in them.
		goPublic.WorldConverter.MathConvert(PointCrdSysId, CrdSysId, X, Y, X, Y)

		If X < X1 Then Return goPublic.DefaultEmptyValue
		If Y > Y2 Then Return goPublic.DefaultEmptyValue
		If X >= X2 Then Return goPublic.DefaultEmptyValue
		If Y <= Y1 Then Return goPublic.DefaultEmptyValue

		Dim mPoints As New ArrayList

		Try
			' 1.
			Dim pX1 As Double = CInt(Math.Floor(X / Resolution)) * Resolution
			' The point is snapped down to the lower-left grid node, e.g. Resolution 10 and point
			' (123, 457) give (120, 450); the other corners are then (130, 450), (130, 460) and
			' (120, 460). CInt throws on very large quotients, which the Catch turns into
			' DefaultEmptyValue.
			Dim pY1 As Double = CInt(Math.Floor(Y / Resolution)) * Resolution
			Dim pZ1 As Double = GetAltFromFile(pX1, pY1)
			' A point lying exactly on a node returns that node's sample directly, with no
			' interpolation.
			If pX1 = X And pY1 = Y Then Return pZ1
			' Only non-empty samples are collected, so the count below reflects how many corners
			' hold data.
			If pZ1 <> goPublic.DefaultEmptyValue Then mPoints.Add(New cSimplePoint(pX1, pY1, pZ1))

			' 2.
			Dim pX2 As Double = pX1 + Resolution
			Dim pY2 As Double = pY1
			Dim pZ2 As Double = GetAltFromFile(pX2, pY2)
			If pX2 = X And pY2 = Y Then Return pZ2
			If pZ2 <> goPublic.DefaultEmptyValue Then mPoints.Add(New cSimplePoint(pX2, pY2, pZ2))

			' 3.
			Dim pX3 As Double = pX1 + Resolution
			Dim pY3 As Double = pY1 + Resolution
			Dim pZ3 As Double = GetAltFromFile(pX3, pY3)
			If pX3 = X And pY3 = Y Then Return pZ3
			If pZ3 <> goPublic.DefaultEmptyValue Then mPoints.Add(New cSimplePoint(pX3, pY3, pZ3))

			' 4.
			Dim pX4 As Double = pX1
			Dim pY4 As Double = pY1 + Resolution
			Dim pZ4 As Double = GetAltFromFile(pX4, pY4)
			If pX4 = X And pY4 = Y Then Return pZ4
			If pZ4 <> goPublic.DefaultEmptyValue Then mPoints.Add(New cSimplePoint(pX4, pY4, pZ4))

			' The method falls back step by step: four corners use bilinear interpolation, three
			' use a plane, two are averaged, one is returned as is, and none gives
			' DefaultEmptyValue.
			Select Case mPoints.Count
				Case 1
					Return DirectCast(mPoints(0), cSimplePoint).Z
				Case 2
					Dim i As cSimplePoint = DirectCast(mPoints(0), cSimplePoint)
					Dim j As cSimplePoint = DirectCast(mPoints(1), cSimplePoint)
					Return (i.Z + j.Z) / 2.0
				Case 3
					Dim i As cSimplePoint = DirectCast(mPoints(0), cSimplePoint)
					Dim j As cSimplePoint = DirectCast(mPoints(1), cSimplePoint)
					Dim k As cSimplePoint = DirectCast(mPoints(2), cSimplePoint)
					Return AltTriangleInterpolation(X, Y, i.X, i.Y, i.Z, j.X, j.Y, j.Z, k.X, k.Y, k.Z)
				Case 4
					' pZ4 and pZ3 are swapped so h3 is the top-left corner (pX1, pY3) and h4 the
					' top-right, matching the Y-direction term h3 - h1 in the bilinear formula.
					Return AltBilinearInterpolation(X, Y, pX1, pX2, pY1, pY3, pZ1, pZ2, pZ4, pZ3)
				Case Else
					Return goPublic.DefaultEmptyValue
			End Select

		Catch xError As Exception
			goPublic.LogError(goPublic.Script.procedure, goPublic.Script.name, "cQuoDmt", "GiveMeAlt", "Error", xError.Message, "", False)
			Return goPublic.DefaultEmptyValue
		End Try
	End Function

	Private Function GetAltFromFile(X As Double, Y As Double) As Double
		Try
			' Rows count downward from the top edge, e.g. Y2 = 1000, Resolution 10 and Y = 450
			' give row 55; with Cols = 100 that becomes an offset of 5500 samples.
			Dim mRow As Long = CLng(Math.Floor((Y2 - Y) / Resolution))
			mRow *= Cols
			Dim mColum As Long = CLng(Math.Floor((X - X1) / Resolution))
			' Columns past the right edge would wrap into the next row, so they are rejected here;
			' rows outside the grid are caught only by the position checks below.
			If mColum >= Cols Then Return goPublic.DefaultEmptyValue
			' Continuing the example with X1 = 0 and X = 120, column 12 gives (5500 + 12) * 2 =
			' 11024 bytes for "short" samples.
			Dim mPosition As Long = (mRow + mColum) * AltBytes

			If mPosition < 0 Then Return goPublic.DefaultEmptyValue
			If mPosition >= mBinaryReader.BaseStream.Length Then Return goPublic.DefaultEmptyValue

			mBinaryReader.BaseStream.Seek(mPosition, IO.SeekOrigin.Begin)

			' For an AltType other than "short" or "float", no read happens and this empty value
			' is returned.
			Dim mAlt As Double = goPublic.DefaultEmptyValue
			Select Case AltType
				Case "short"
					mAlt = mBinaryReader.ReadInt16
				Case "float"
					mAlt = mBinaryReader.ReadSingle
			End Select

			Return mAlt

		Catch xError As Exception
			goPublic.LogError(goPublic.Script.procedure, goPublic.Script.name, "cQuoDmt", "GetAltFromFile", "Error", xError.Message, "", False)
			Return goPublic.DefaultEmptyValue
		End Try
	End Function

	Private Function AltBilinearInterpolation(x As Double, y As Double, x1 As Double, x2 As Double, y1 As Double, y2 As Double, h1 As Double, h2 As Double, h3 As Double, h4 As Double) As Double
		Try

			' a1 and a2 are the point's fractional offsets in the cell, 0 at the lower-left node
			' and 1 at the far edges; e.g. a1 = 0.3 and a2 = 0.7 weight h4 by 0.21.
			Dim a1 As Double = (x - x1) / (x2 - x1)
			Dim a2 As Double = (y - y1) / (y2 - y1)

			Dim z0 As Double = h1
			Dim z1 As Double = h2 - h1
			Dim z2 As Double = h3 - h1
			Dim z4 As Double = h1 - h2 - h3 + h4

			Return z0 + z1 * a1 + z2 * a2 + z4 * a1 * a2

		Catch xError As Exception
			goPublic.LogError(goPublic.Script.procedure, goPublic.Script.name, "cQuoDmt", "AltBilinearInterpolation", "Error", xError.Message, "", False)
			Return goPublic.DefaultEmptyValue
		End Try
	End Function

	Private Function AltTriangleInterpolation(x As Double, y As Double, x1 As Double, y1 As Double, z1 As Double, x2 As Double, y2 As Double, z2 As Double, x3 As Double, y3 As Double, z3 As Double) As Double
		Try
			' a, b, c and d are the coefficients of the plane a*x + b*y + c*z = d through the
			' three points; c is twice the signed area of the triangle projected onto XY.
			Dim a As Double = (y1 * (z2 - z3) + y2 * (z3 - z1) + y3 * (z1 - z2))
			Dim b As Double = (z1 * (x2 - x3) + z2 * (x3 - x1) + z3 * (x1 - x2))
			Dim c As Double = (x1 * (y2 - y3) + x2 * (y3 - y1) + x3 * (y1 - y2))
			Dim d As Double = (x1 * (y2 * z3 - y3 * z2) + x2 * (y3 * z1 - y1 * z3) + x3 * (y1 * z2 - y2 * z1))

			' c is zero when the three points are collinear in XY, which leaves the plane
			' undefined.
			If c <> 0 Then
				Return -(a * x + b * y - d) / c
			Else
				Return goPublic.DefaultEmptyValue
			End If
		Catch xError As Exception
			goPublic.LogError(goPublic.Script.procedure, goPublic.Script.name, "cQuoDmt", "AltTriangleInterpolation", "Error", xError.Message, "", False)
			Return goPublic.DefaultEmptyValue
		End Try
	End Function


	''' <summary>
	''' Builds the same path string that Load opens.
	''' </summary>
	Public ReadOnly Property Path As String
		Get
			Return goPublic.PrepareFolder(DataFolder & "/" & FileName)
		End Get
	End Property

End Class

#Region " Sort Classes "
Public Class SortByName
	Implements IComparer

	Public Function Compare(ByVal obj1 As Object, ByVal obj2 As Object) As Integer Implements IComparer.Compare
		If Not (TypeOf obj1 Is cQuoDmt) Then Throw New InvalidCastException("Invalid instance for compare Compare()")
		If Not (TypeOf obj2 Is cQuoDmt) Then Throw New InvalidCastException("Invalid instance for compare Compare()")

		Dim aQuoDmt1 As cQuoDmt = DirectCast(obj1, cQuoDmt)
		Dim aQuoDmt2 As cQuoDmt = DirectCast(obj2, cQuoDmt)
		' String.Compare places a Nothing name before any non-Nothing name.
		Return String.Compare(aQuoDmt1.Name, aQuoDmt2.Name)
	End Function
End Class

Public Class SortByCrdSysId
	Implements IComparer

	Public Function Compare(ByVal obj1 As Object, ByVal obj2 As Object) As Integer Implements IComparer.Compare
		If Not (TypeOf obj1 Is cQuoDmt) Then Throw New InvalidCastException("Invalid instance for compare Compare()")
		If Not (TypeOf obj2 Is cQuoDmt) Then Throw New InvalidCastException("Invalid instance for compare Compare()")

		Dim aQuoDmt1 As cQuoDmt = DirectCast(obj1, cQuoDmt)
		Dim aQuoDmt2 As cQuoDmt = DirectCast(obj2, cQuoDmt)
		Dim mResult As Integer

		' If neither value is less than, equal to or greater than the other, mResult keeps its
		' default of 0.
		If aQuoDmt1.CrdSysId < aQuoDmt2.CrdSysId Then
			mResult = -1
		ElseIf aQuoDmt1.CrdSysId = aQuoDmt2.CrdSysId Then
			mResult = 0
		ElseIf aQuoDmt1.CrdSysId > aQuoDmt2.CrdSysId Then
			mResult = 1
		End If
		Return mResult
	End Function
End Class

Public Class SortByResolution
	Implements IComparer

	Public Function Compare(ByVal obj1 As Object, ByVal obj2 As Object) As Integer Implements IComparer.Compare
		If Not (TypeOf obj1 Is cQuoDmt) Then Throw New InvalidCastException("Invalid instance for compare Compare()")
		If Not (TypeOf obj2 Is cQuoDmt) Then Throw New InvalidCastException("Invalid instance for compare Compare()")

		Dim aQuoDmt1 As cQuoDmt = DirectCast(obj1, cQuoDmt)
		Dim aQuoDmt2 As cQuoDmt = DirectCast(obj2, cQuoDmt)
		Dim mResult As Integer

		' A NaN resolution fails all three tests, so it compares as equal to everything.
		If aQuoDmt1.Resolution < aQuoDmt2.Resolution Then
			mResult = -1
		ElseIf aQuoDmt1.Resolution = aQuoDmt2.Resolution Then
			mResult = 0
		ElseIf aQuoDmt1.Resolution > aQuoDmt2.Resolution Then
			mResult = 1
		End If

		Return mResult
	End Function
End Class

#End Region

''' <summary>
''' Holds settings for a search data source; instances sort and display by Name.
''' </summary>
Public Class cQuoSearch
	Implements IComparable

	Public Activated As Boolean
	Public Subscription As cSubscription = Nothing

	Public Name As String
	Public Build As String
	Public Database As String
	Public Key As String
	Public ZipPass As String
	Public EncPass As String
	Public CoordValue As Double

#Region " IComparable Members "

	Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo

		If Not (TypeOf obj Is cQuoSearch) Then Throw New InvalidCastException("Invalid instance for compare CompareTo()")

		Dim aQuoSearch As cQuoSearch = DirectCast(obj, cQuoSearch)
		Return Name.CompareTo(aQuoSearch.Name)
	End Function
#End Region

	Public Overrides Function ToString() As String
		Return Name
	End Function

End Class
