' Writes per-case crack-width check results to a worksheet and computes polygon section
' properties. IRC_crackwidthcheckresultout reads the case count and the result arrays shared on
' the form, then writes one column per case into the open Excel workbook. concrete_cg works on a
' point list that is passed in, while concrete_cg_for_show reads the form's shared coord array.
' Both take a closed polygon and return its centroid or signed area, chosen by a numeric code.
Partial Public Class BIAX
    Inherits System.Windows.Forms.Form

    Public Sub IRC_crackwidthcheckresultout()
        Dim i As Integer
        Dim j As Integer
        Dim row As Integer
        Dim column As Integer

        ' The block starts at the top-left cell of the named range. Case i goes in column
        ' column+i-1. Offset j counts rows below a header row that holds the case number. Cases
        ' run from 1 to maxcasenos(6).
        With oXl.Sheets(sheet2)
            row = .Range("SDPBi_IRCCrackoutput").Row
            column = .Range("SDPBi_IRCCrackoutput").Column
            For i = 1 To maxcasenos(6)
                .Cells(row, column + i - 1).Value = i
                j = 1
                .Cells(row + j, column + i - 1).Value = Pcrack_IRC(i)
                j = j + 1
                .Cells(row + j, column + i - 1).Value = MLcrack_IRC(i)
                j = j + 1
                .Cells(row + j, column + i - 1).Value = MTcrack_IRC(i)
                ' With the cover error set, the 24 steps move j from 3 to 27. That is the same row
                ' where the normal branch puts its OK/NOT OK verdict, so the error text lands on
                ' the verdict row. Rows 4 to 26 are not written in this case and keep whatever the
                ' sheet already holds.
                If clearcover_error_thrown = True Then
                    j = j + 1
                    j = j + 1
                    j = j + 1
                    j = j + 1
                    j = j + 1
                    j = j + 1
                    j = j + 1
                    j = j + 1
                    j = j + 1
                    j = j + 1
                    j = j + 1
                    j = j + 1
                    j = j + 1
                    j = j + 1
                    j = j + 1
                    j = j + 1
                    j = j + 1
                    j = j + 1
                    j = j + 1
                    j = j + 1
                    j = j + 1
                    j = j + 1
                    j = j + 1
                    j = j + 1

                    .Cells(row + j, column + i - 1).Value = "WRONG SECTION"
                    .Cells(row + j, column + i - 1).Font.ColorIndex = 3
                    .Cells(row + j, column + i - 1).Font.Bold = True

                Else
                    ' These 22 values fill rows 4 to 25, and the limit crack_IRC goes on row 26.
                    j = j + 1
                    .Cells(row + j, column + i - 1).Value = IRC_CrackResult_h(i)
                    j = j + 1
                    .Cells(row + j, column + i - 1).Value = IRC_CrackResult_d(i)
                    j = j + 1
                    .Cells(row + j, column + i - 1).Value = IRC_CrackResult_x(i)
                    j = j + 1
                    .Cells(row + j, column + i - 1).Value = IRC_CrackResult_hceff(i)
                    j = j + 1
                    .Cells(row + j, column + i - 1).Value = IRC_CrackResult_As(i)
                    j = j + 1
                    .Cells(row + j, column + i - 1).Value = IRC_CrackResult_Aceff(i)
                    j = j + 1
                    .Cells(row + j, column + i - 1).Value = IRC_CrackResult_Reinfarea(i)
                    j = j + 1
                    .Cells(row + j, column + i - 1).Value = IRC_CrackResult_barstrain(i)
                    j = j + 1
                    .Cells(row + j, column + i - 1).Value = IRC_CrackResult_barstress(i)
                    j = j + 1
                    .Cells(row + j, column + i - 1).Value = IRC_CrackResult_kt(i)
                    j = j + 1
                    .Cells(row + j, column + i - 1).Value = IRC_CrackResult_fcteff(i)
                    j = j + 1
                    .Cells(row + j, column + i - 1).Value = IRC_CrackResult_Modratio(i)
                    j = j + 1
                    .Cells(row + j, column + i - 1).Value = IRC_CrackResult_straindiff(i)
                    j = j + 1
                    .Cells(row + j, column + i - 1).Value = IRC_CrackResult_min_straindiff(i)
                    j = j + 1
                    .Cells(row + j, column + i - 1).Value = IRC_CrackResult_cover(i)
                    j = j + 1
                    .Cells(row + j, column + i - 1).Value = IRC_CrackResult_eq_diaofbar(i)
                    j = j + 1
                    .Cells(row + j, column + i - 1).Value = IRC_CrackResult_spacinglimit(i)
                    j = j + 1
                    .Cells(row + j, column + i - 1).Value = IRC_CrackResult_actualspacing(i)
                    j = j + 1
                    .Cells(row + j, column + i - 1).Value = IRC_CrackResult_k1(i)
                    j = j + 1
                    .Cells(row + j, column + i - 1).Value = IRC_CrackResult_k2(i)
                    j = j + 1
                    .Cells(row + j, column + i - 1).Value = IRC_CrackResult_crackspacing(i)
                    j = j + 1
                    .Cells(row + j, column + i - 1).Value = IRC_CrackResult_crackwidth(i)
                    j = j + 1
                    .Cells(row + j, column + i - 1).Value = crack_IRC
                    j = j + 1
                    ' A width equal to the limit counts as NOT OK, because the test is strict.
                    ' ColorIndex 3 is red in Excel's default palette and 1 is black.
                    If IRC_CrackResult_crackwidth(i) < crack_IRC Then
                        .Cells(row + j, column + i - 1).Value = "OK"
                        .Cells(row + j, column + i - 1).Font.ColorIndex = 1
                        .Cells(row + j, column + i - 1).Font.Bold = False
                    Else
                        .Cells(row + j, column + i - 1).Value = "NOT OK"
                        .Cells(row + j, column + i - 1).Font.ColorIndex = 3
                        .Cells(row + j, column + i - 1).Font.Bold = True
                    End If
                    ' This test runs after the OK/NOT OK test and overwrites it. A zero width
                    ' therefore always shows "No Cracking", even when crack_IRC is also zero.
                    If IRC_CrackResult_crackwidth(i) = 0 Then
                        .Cells(row + j, column + i - 1).Value = "No Cracking"
                        .Cells(row + j, column + i - 1).Font.ColorIndex = 1
                        .Cells(row + j, column + i - 1).Font.Bold = False
                    End If
                End If


            Next
        End With
    End Sub
    ''' <summary>
    ''' x1(0) holds the point count, and points sit at indices 1 to x1(0). Edge i runs from point i
    ''' to point i+1, with no closing edge back to point 1, so the last point must repeat the first.
    ''' Each edge adds a trapezoid area dx*(y1+y2)/2, along with the exact integrals of y²/2 dx and
    ''' x²/2 dy. Example: for the rectangle (0,0),(4,0),(4,2),(0,2),(0,0) with x1(0)=5, asum=-8,
    ''' xsum=-8 and ysum=16. After the negation, cgx=1 (half the height in y1) and cgy=2 (half the
    ''' width in x1).
    ''' </summary>
    Function concrete_cg(x1, y1, choice)

        Dim i As Integer
        Dim x, y, width, height, xsum, ysum, asum, area, cgx, cgy As Double

        xsum = 0
        ysum = 0
        asum = 0

        For i = 1 To (CInt(x1(0)) - 1)

            x = x1(i + 1) - x1(i)
            y = y1(i + 1) - y1(i)
            height = y1(i + 1) + y1(i)
            width = x1(i + 1) + x1(i)

            area = x * height / 2

            asum = asum + area

            xsum = xsum + x / 2 * (y1(i) ^ 2 + y * (y1(i) + y / 3))
            ysum = ysum + y / 2 * (x1(i) ^ 2 + x * (x1(i) + x / 3))

        Next

        ' The area and both moments follow the traversal direction together, so their ratios come
        ' out the same for either winding. The area returned for choice 0 keeps that sign (-8 in
        ' the example).
        ysum = -1 * ysum

        Dim iyy As Double = xsum
        Dim ixx As Double = ysum
        Dim iarea As Double = asum

        ' A zero-area polygon gives a Double division by zero, which returns Infinity or NaN
        ' rather than raising an error. Any choice other than 0, 1 or 2 returns Nothing.
        cgx = iyy / iarea
        cgy = ixx / iarea


        If choice = 1 Then concrete_cg = cgy
        If choice = 2 Then concrete_cg = cgx
        If choice = 0 Then concrete_cg = iarea

    End Function
    ''' <summary>
    ''' Uses the same formulas as concrete_cg, but the points come from the shared coord array.
    ''' coord(0,0) holds the count, column 1 holds x and column 2 holds y. The same closing-point
    ''' rule applies, and the same rectangle gives the same results.
    ''' </summary>
    Function concrete_cg_for_show(ByVal choice) ' choice = 1   : cg y   choice = 2  :  cg x   choice = 0  : area 

        Dim i As Integer
        Dim x, y, width, height, xsum, ysum, asum, area, cgx, cgy As Double

        xsum = 0
        ysum = 0
        asum = 0

        For i = 1 To (CInt(coord(0, 0)) - 1)

            x = coord(i + 1, 1) - coord(i, 1)
            y = coord(i + 1, 2) - coord(i, 2)
            height = coord(i + 1, 2) + coord(i, 2)
            width = coord(i + 1, 1) + coord(i, 1)

            area = x * height / 2

            asum = asum + area

            xsum = xsum + x / 2 * (coord(i, 2) ^ 2 + y * (coord(i, 2) + y / 3))
            ysum = ysum + y / 2 * (coord(i, 1) ^ 2 + x * (coord(i, 1) + x / 3))


        Next

        ysum = -1 * ysum

        Dim iyy As Double = xsum
        Dim ixx As Double = ysum
        Dim iarea As Double = asum

        cgx = iyy / iarea
        cgy = ixx / iarea

        If choice = 1 Then concrete_cg_for_show = cgy
        If choice = 2 Then concrete_cg_for_show = cgx
        If choice = 0 Then concrete_cg_for_show = iarea

    End Function

End Class
