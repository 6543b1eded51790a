' Evaluates a profile's y value at a given x from parallel point arrays, where a point with zero x
' and a nonzero radius entry stands for a rounded corner. Interpolate counts the points, then
' replaces each such corner point with the intersection of its two neighbouring straight lines,
' found by curve_coordinate_type2, writing results into the arrays in place. It then finds the
' segment containing x and returns either a linear value or a curve_coordinate result.
Partial Public Class Start
    Inherits System.Windows.Forms.Form

    Public Function Interpolate(xArray, yArray, x, radiusArray)

        'Determine System Size
        Dim i, SS As Integer

        ' Counting stops at two consecutive zero x values, so a single zero point can sit between
        ' real points; with x values [1,2,3,0,0] the loop exits with SS=3.
        Do While (xArray(i) <> 0 Or xArray(i + 1) <> 0)
            SS = SS + 1
            i = i + 1
        Loop
        ' SS becomes the last point index (2 in that example), so segments run from index 0 to
        ' SS-1.
        SS = SS - 1

        Dim x1, x2, y1, y2, x3, y3, x4, y4, xnew, ynew As Double

        'Find new coordinates at radius transition zone
        For i = 0 To SS - 1
            x2 = xArray(i)
            y2 = yArray(i)
            x3 = xArray(i + 1)
            y3 = yArray(i + 1)

            ' Requires i>=2. The corner is where the line through points i-2,i-1 meets the line
            ' through i+1,i+2; both neighbours then move to the midpoints of their segments.
            If x2 = 0 And radiusArray(i) <> 0 Then
                x1 = xArray(i - 2)
                y1 = yArray(i - 2)
                xnew = xArray(i - 1)
                ynew = yArray(i - 1)
                x4 = xArray(i + 2)
                y4 = yArray(i + 2)

                xArray(i) = curve_coordinate_type2(x, x1, y1, xnew, ynew, 1, x3, y3, x4, y4, radiusArray(i))
                yArray(i) = curve_coordinate_type2(x, x1, y1, xnew, ynew, 2, x3, y3, x4, y4, radiusArray(i))

                xArray(i - 1) = (xArray(i - 2) + xArray(i - 1)) / 2
                yArray(i - 1) = (yArray(i - 2) + yArray(i - 1)) / 2

                xArray(i + 1) = (xArray(i + 2) + xArray(i + 1)) / 2
                yArray(i + 1) = (yArray(i + 2) + yArray(i + 1)) / 2
            End If

            ' Same corner case, seen one segment earlier, for a corner at i+1, using points i-1,i
            ' and i+2,i+3.
            If x3 = 0 And radiusArray(i + 1) <> 0 Then
                x1 = xArray(i - 1)
                y1 = yArray(i - 1)
                xnew = xArray(i + 2)
                ynew = yArray(i + 2)
                x4 = xArray(i + 3)
                y4 = yArray(i + 3)

                xArray(i + 1) = curve_coordinate_type2(x, x1, y1, x2, y2, 1, xnew, ynew, x4, y4, radiusArray(i + 1))
                yArray(i + 1) = curve_coordinate_type2(x, x1, y1, x2, y2, 2, xnew, ynew, x4, y4, radiusArray(i + 1))

                xArray(i) = (xArray(i - 1) + xArray(i)) / 2
                yArray(i) = (yArray(i - 1) + yArray(i)) / 2

                xArray(i + 2) = (xArray(i + 2) + xArray(i + 3)) / 2
                yArray(i + 2) = (yArray(i + 2) + yArray(i + 3)) / 2
            End If
        Next i

        'Interpolate
        Interpolate = 0

        For i = 0 To SS - 1
            x2 = xArray(i)
            y2 = yArray(i)
            x3 = xArray(i + 1)
            y3 = yArray(i + 1)

            ' Segments with a zero endpoint are skipped. If no segment contains x, the result
            ' stays 0. When x equals a shared point, the later segment wins.
            If (x >= x2 And x <= x3) And (x2 <> 0 And x3 <> 0) Then

                If radiusArray(i) = 0 And radiusArray(i + 1) = 0 Then
                    Interpolate = y2 + ((y3 - y2) * (x - x2)) / (x3 - x2)
                Else
                    If radiusArray(i) <> 0 Then
                        x1 = xArray(i - 1)
                        y1 = yArray(i - 1)
                        Interpolate = curve_coordinate(x, x1, y1, x2, y2, x3, y3, radiusArray(i))
                    End If

                    ' When both ends carry a radius, this result overwrites the one above.
                    If radiusArray(i + 1) <> 0 Then
                        x1 = xArray(i + 2)
                        y1 = yArray(i + 2)
                        Interpolate = curve_coordinate(x, x2, y2, x3, y3, x1, y1, radiusArray(i + 1))
                    End If
                End If
            End If
        Next

    End Function
    Public Function curve_coordinate_type2(x, x1, y1, x_start_f, y_start_f, choice, x_end_f, y_end_f, x3, y3, radius)

        Dim m As Double = (y_start_f - y1) / (x_start_f - x1)
        Dim mm As Double = (y_end_f - y3) / (x_end_f - x3)

        Dim b As Double = (y_start_f - m * x_start_f)
        Dim bb As Double = (y_end_f - mm * x_end_f)

        ' Intersection of y=m*x+b and y=mm*x+bb; for the lines through (0,0),(1,1) and through
        ' (2,1),(3,1), m=1, b=0, mm=0, bb=1, giving (1,1).
        Dim xnew As Double = (b - bb) / (mm - m)
        Dim ynew As Double = (m * xnew) + b


        ' Only one coordinate is returned per call, so callers call twice with choice 1 then 2.
        If choice = 1 Then
            curve_coordinate_type2 = xnew
        Else
            curve_coordinate_type2 = ynew
        End If


    End Function
End Class
