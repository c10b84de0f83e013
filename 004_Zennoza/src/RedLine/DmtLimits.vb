' Holds the DMT quota limits and their text rows, and derives two figures: a total for one terrain
' point, and a category value interpolated by equidistance. Initialize fills both shared arrays
' and must run before Dmt_Category reads them. Calculate_BaseDmtDistance uses neither array.
' Dmt_Category picks a text row from the quota and option flags, splits it and the heading row at
' underscores, and reads values by matching position.
Imports Zennoza
Namespace Global.RedLine
Module DmtLimits

    ''' <summary>
    ''' Index 0 is unused; entries 1 to 6 hold the quota limits that Dmt_Category searches for
    ''' MaxQuota.
    ''' </summary>
    Public DmtCategories(6) As Integer
    ''' <summary>
    ''' Parallel to DmtCategories: row i holds the text for quota i.
    ''' </summary>
    Public DmtCategoriesText(6) As String

    Sub Initialize()
        DmtCategories(1) = 15
        DmtCategories(2) = 20
        DmtCategories(3) = 25
        DmtCategories(4) = 30
        DmtCategories(5) = 40
        DmtCategories(6) = 50



        ' Row 0 serves as the heading row. Its tokens (split at "_") are compared with the
        ' equidistance, and the value is read from row i at that position. Initialize must run
        ' before Dmt_Category.
        DmtCategoriesText(0) = "Diferenca_a_Cota_50"
        DmtCategoriesText(1) = "Diferenca_a_Cota_15"
        DmtCategoriesText(2) = "Diferenca_a_Cota_20"
        DmtCategoriesText(3) = "Diferenca_a_Cota_25"
        DmtCategoriesText(4) = "Diferenca_a_Cota_30"
        DmtCategoriesText(5) = "Diferenca_a_Cota_40"
        DmtCategoriesText(6) = "Diferenca_a_Cota_50"

    End Sub

    ''' <summary>
    ''' Sums a horizontal term and altitude corrections, scales the sum by 3600, then adds the
    ''' fraction CorrectionForZunchos of it. For example, DmtDistance 10000 gives 10 / 5 = 2, and an
    ''' AltitudeDifference of 300 adds 0.5, so 2.5 * 3600 = 9000; a correction of 0.1 makes it 9900.
    ''' </summary>
    Function Calculate_BaseDmtDistance(ByVal TriangleP As Zennoza.cPoint, ByVal TargetScale As Integer, ByVal CorrectionForZunchos As Double) As Double
        Dim theDist As Double = TriangleP.DmtDistance / 1000
        ' Converts Alpha from radians so that it can be compared with TargetScale in degrees.
        Dim theAngle_As_Degrees As Double = TriangleP.Alpha * (180 / Math.PI)
        Dim EspacoEquidistancia As Double

        Dim MaxSubida As Double
        Dim MaxDescida As Double
        Dim MaxDescidaOK As Double

        ' Exactly one of the three magnitudes is set; a NaN difference matches no case and leaves
        ' all three at the Double default of zero.
        Select Case TriangleP.AltitudeDifference
            Case 0.0
                MaxSubida = 0
                MaxDescida = 0
                MaxDescidaOK = 0
            Case Is > 0
                MaxSubida = TriangleP.AltitudeDifference
                MaxDescida = 0
                MaxDescidaOK = 0
            Case Is < 0
                ' A descent no steeper than TargetScale degrees goes to MaxDescida and lowers the
                ' total; a steeper one goes to MaxDescidaOK and raises it at the same rate.
                Select Case Math.Abs(theAngle_As_Degrees)
                    Case Is <= TargetScale
                        MaxSubida = 0
                        MaxDescida = Math.Abs(TriangleP.AltitudeDifference)
                        MaxDescidaOK = 0
                    Case Else
                        MaxSubida = 0
                        MaxDescida = 0
                        MaxDescidaOK = Math.Abs(TriangleP.AltitudeDifference)
                End Select
        End Select

        EspacoEquidistancia = theDist / 5              'Espaco horizontal
        Dim TerrainRaise As Double = ((MaxSubida / 300) * 0.5)         'correcao vertical por desnivelamento positivo (subida)
        Dim TerrainDescend As Double = ((MaxDescida / 300) * 0.166666666)         'correcao vertical por desnivelamento negativo (descida)
        Dim TerrainDescendBad As Double = ((MaxDescidaOK / 300) * 0.166666666)    'correcao vertical por desnivelamento negativo (descida) - insuficiente

        Dim Total As Double = (EspacoEquidistancia + TerrainRaise - TerrainDescend + TerrainDescendBad) * 3600
        Total = Total + (Total * CorrectionForZunchos)

        Return Total
    End Function

    Function Dmt_Category(ByVal Equidistance As Single, ByVal MaxQuota As Integer, ByVal Excel As Boolean, ByVal Kmz As Boolean, ByVal Gis10K As Boolean, ByVal Geometric As Boolean) As Single
        ' Stays -1 when MaxQuota is not one of the six limits.
        Dim i As Integer = -1

        For p = 1 To UBound(DmtCategories)
            If DmtCategories(p) = MaxQuota Then
                i = p
                Exit For
            End If
        Next

        ' Each true flag moves one row further down the table; for example, MaxQuota 25 gives row
        ' 3, and Excel plus Kmz move it to row 5.
        If Excel = True Then i = i + 1
        If Kmz = True Then i = i + 1
        If Gis10K = True Then i = i + 1
        If Geometric = True Then i = i + 1

        ' No text row lies past row 6, so MaxQuota 50 with any flag set yields the empty value.
        If i > UBound(DmtCategories) Then Return goPublic.DefaultEmptyValue

        Dim aText() As String = Split(DmtCategoriesText(i), "_")

        Dim aText2() As String = Split(DmtCategoriesText(0), "_")

        ' Fix truncates toward zero, so lowerBound is the lower whole bound and upperBound the upper one. For
        ' a whole input the two are equal.
        Dim lowerBound As Integer = Fix(Equidistance)
        Dim upperBound As Integer = 0
        Dim exactEquidistance As Single = Equidistance

        If Equidistance > lowerBound Then
            upperBound = lowerBound + 1
        Else
            upperBound = lowerBound
        End If

        ' Odd whole numbers from 11 to 23 are moved to the even value below for lowerBound and
        ' above for upperBound. For example, 12.4 gives 12 and 14, and 11.0 gives 10 and 12.
        Select Case lowerBound
            Case 11
                lowerBound = lowerBound - 1
            Case 13
                lowerBound = lowerBound - 1
            Case 15
                lowerBound = lowerBound - 1
            Case 17
                lowerBound = lowerBound - 1
            Case 19
                lowerBound = lowerBound - 1
            Case 21
                lowerBound = lowerBound - 1
            Case 23
                lowerBound = lowerBound - 1
        End Select

        Select Case upperBound
            Case 11
                upperBound = upperBound + 1
            Case 13
                upperBound = upperBound + 1
            Case 15
                upperBound = upperBound + 1
            Case 17
                upperBound = upperBound + 1
            Case 19
                upperBound = upperBound + 1
            Case 21
                upperBound = upperBound + 1
            Case 23
                upperBound = upperBound + 1
        End Select

        Dim lowerKey As String = CStr(lowerBound)
        Dim upperKey As String = CStr(upperBound)


        Dim lowerValue As String = ""
        Dim upperValue As String = ""

        ' The key is matched against the heading tokens, and the value is taken from the same
        ' position in the selected row; only the first match counts.
        For w = 0 To UBound(aText2)
            If aText2(w) = lowerKey Then
                lowerValue = aText(w)
                Exit For
            End If
        Next

        For w = 0 To UBound(aText2)
            If aText2(w) = upperKey Then
                upperValue = aText(w)
                Exit For
            End If
        Next

        ' The keys are equal only for whole inputs outside the odd values 11 to 23.
        If lowerKey = upperKey Then
            ' When nothing matches, lowerValue stays empty and Val gives 0, so the empty value is
            ' returned.
            If Val(lowerValue) = 0 Then
                Return goPublic.DefaultEmptyValue
            Else
                Return Val(lowerValue)
            End If

        Else
            If Val(lowerValue) = 0 Or Val(upperValue) = 0 Then Return goPublic.DefaultEmptyValue
            ' Linear interpolation: with keys 12 and 14, values 1.0 and 2.0 and Equidistance 12.4,
            ' the result is 1.0 + (1.0 / 2) * 0.4 = 1.2.
            Dim valueSpan As Single = Val(upperValue) - Val(lowerValue)
            Dim boundSpan As Single = upperBound - lowerBound
            Dim offset As Single = exactEquidistance - lowerBound
            Dim increment As Single = (valueSpan / boundSpan) * offset

            Return Val(lowerValue) + increment
        End If


    End Function


End Module
End Namespace
