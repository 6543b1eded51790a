' Computes a section's axial force and moment capacity for a load angle by strain compatibility,
' using section and bar tables shared with the rest of the class. UMCforTHETAandLOAD sets
' rotationtheta and calls rotate() to fill nextcoord. It then bisects the neutral-axis level NA,
' calling iterate() to fill nextreinfcoord on each pass, until the summed concrete and bar forces
' match P. It resolves the moments back through the angle. findnathroughstrainforUMC repeats that
' call, stepping rotationtheta until laterthetaforUMC() returns the requested angle. The remaining
' routines read a chart from Excel, interpolate piecewise-linear tables, sort, measure slice areas
' and compute polygon areas.
Option Explicit On
Imports System.Math
Imports Microsoft.Office.Interop
Imports System.Windows.Forms

Partial Public Class BIAX
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads a two-column table from the sheet into resistancefactorchart, one row at a time,
    ''' starting at the first row of the named range SDPBi_resisfac. temparray has rows 0 to 100 and
    ''' row 0 is unused, so the table can hold at most 100 rows.
    ''' </summary>
    Sub input_resistancefactorchart()
        Dim coorx As Integer
        Dim coory As Integer
        Dim i As Integer
        Dim temparray(100, 2) As Double
        Dim last1 As Integer
        ' coorx is one row above the range, so coorx + last1 with last1 = 1 is the range's first
        ' row.
        coorx = oXl.Sheets(sheet1).Range("SDPBi_resisfac").Row - 1
        coory = oXl.Sheets(sheet1).Range("SDPBi_resisfac").Column
        last1 = 1
        ' The column to the left of the range acts as a marker, and the first zero there ends the
        ' read.
        i = oXl.Sheets(sheet1).Cells(coorx + last1, coory - 1).Value

        Do While i <> 0
            temparray(last1, 0) = oXl.Sheets(sheet1).Cells(coorx + last1, coory).Value
            temparray(last1, 1) = oXl.Sheets(sheet1).Cells(coorx + last1, coory + 1).Value
            last1 = last1 + 1
            i = oXl.Sheets(sheet1).Cells(coorx + last1, coory - 1).Value
        Loop

        Dim last As Integer
        last = last1 - 1

        ' Row 0 keeps only the count in column 0, and rows 1 to last keep the pair in columns 1
        ' and 2. Three marked rows give last = 3 and rows 1 to 3.
        ReDim resistancefactorchart(last, 2)
        resistancefactorchart(0, 0) = last
        For i = 1 To last
            resistancefactorchart(i, 1) = temparray(i, 0)
            resistancefactorchart(i, 2) = temparray(i, 1)
        Next
    End Sub
    ''' <summary>
    ''' Linear interpolation over points 1 to xArray(0) in ascending order. x = 0 returns 0, and so
    ''' does an x beyond the last point. With points (0,0), (0.002,20) and (0.0035,20), x = 0.001
    ''' gives 0 + 20 × 0.001 / 0.002 = 10.
    ''' </summary>
    Function StressstrainInterpolate(ByVal xArray, ByVal yArray, ByVal x)

        Dim totalrange As Integer
        Dim i1 As Integer
        Dim j1 As Double
        Dim j2 As Double
        Dim k1 As Double
        Dim k2 As Double
        Dim result As Double
        result = 0

        If x = 0 Then
            result = 0
        Else

        i1 = 0
        totalrange = xArray(0)
        i1 = 1
        ' The scan stops at the first nonzero result. A segment whose interpolated value is
        ' exactly zero therefore lets the scan continue.
        Do While i1 <= totalrange - 1 And result = 0
            j1 = xArray(i1)
            k1 = yArray(i1)
            j2 = xArray(i1 + 1)
            k2 = yArray(i1 + 1)

            If x >= j1 And x <= j2 Then
                result = k1 + (k2 - k1) * (x - j1) / (j2 - j1)
            End If

            ' An x within 1e-10 of a breakpoint snaps to that point's y value, which absorbs
            ' rounding in strains computed elsewhere.
            If x > j2 - 0.0000000001 And x < j2 + 0.0000000001 Then
                result = k2
            End If

            ' A result is cleared whenever x lies past the current segment's end, so only the
            ' segment that contains x can leave a value.
            If x > j2 + 0.0000000001 Then
                result = 0
            End If

            i1 = i1 + 1
        Loop
    End If

    StressstrainInterpolate = result

    End Function
    ''' <summary>
    ''' Returns the area of a horizontal strip of height slice whose lower edge is at Xu. It
    ''' measures the width of polygon nextcoord (column 1 x, column 2 y) along the strip's centre
    ''' line and multiplies by the height. For a rectangle spanning x = 0 to 300 with slice = 10,
    ''' the crossings are 0 and 300, so the area is 300 × 10 = 3000 and UMCCGX = 150.
    ''' </summary>
    Function sliceareaforstresscheck(ByVal slice, ByVal Xu)


        Dim temparray(500) As Double
        Dim coorx As Double
        Dim slicecentre As Double
        Dim x1, x2, y1, y2 As Double
        Dim i1 As Integer
        Dim totlen As Integer

        totlen = 0
        slicecentre = Xu + slice / 2

        For i1 = 1 To nextcoord(0, 0) - 1 'trying to find the xs for slicecentre

            y1 = nextcoord(i1, 2)
            y2 = nextcoord(i1 + 1, 2)

            ' Strict comparisons count an edge crossing the centre line between its ends, and the
            ' equality cases count a vertex on it once for each edge rising away from it. The sorted
            ' xs are then paired as entry and exit points, which needs an even count.
            If slicecentre < y1 And slicecentre > y2 Then
                x1 = nextcoord(i1, 1)
                x2 = nextcoord(i1 + 1, 1)

                temparray(totlen) = x1 + (x2 - x1) * (slicecentre - y1) / (y2 - y1)
                totlen = totlen + 1
            End If

            If slicecentre > y1 And slicecentre < y2 Then
                x1 = nextcoord(i1, 1)
                x2 = nextcoord(i1 + 1, 1)

                temparray(totlen) = x1 + (x2 - x1) * (slicecentre - y1) / (y2 - y1)
                totlen = totlen + 1
            End If

            If slicecentre < y1 And slicecentre = y2 Then
                x2 = nextcoord(i1 + 1, 1)
                temparray(totlen) = x2
                totlen = totlen + 1
            End If

            If slicecentre = y1 And slicecentre < y2 Then
                x1 = nextcoord(i1, 1)
                temparray(totlen) = x1
                totlen = totlen + 1
            End If
        Next
        ' Trimming to the crossings found keeps the unused zero slots out of the sort. With no
        ' crossings the array becomes empty, and the area is 0.
        ReDim Preserve temparray(totlen - 1)
        BubbleSrt(temparray, True)
        coorx = 0
        For i1 = 0 To totlen - 1 Step 2
            coorx = coorx + Abs(temparray(i1) - temparray(i1 + 1))
        Next

        If (totlen > 0) Then
            ' Side effect: UMCCGX becomes the midpoint of the outermost crossings.
            ' UMCforTHETAandLOAD reads it right after each call for the slice's transverse lever
            ' arm. With no crossings UMCCGX is left unchanged.
            UMCCGX = (temparray(0) + temparray(totlen - 1)) / 2
        End If

        sliceareaforstresscheck = Abs(coorx) * Abs(slice)

    End Function

    ''' <summary>
    ''' Exchange sort in place from LBound to UBound, comparing each slot with every later slot and
    ''' swapping when they are out of order; the cost is quadratic in the length. The same array
    ''' object is returned.
    ''' </summary>
    Function BubbleSrt(ByRef temp_arr As System.Array, _
                      ByVal Ascending As Boolean) _
                      As Object
        Dim nIndexA As Long
        Dim nIndexB As Long
        Dim Temp As Object

        If Ascending = True Then
            For nIndexA = LBound(temp_arr) To UBound(temp_arr)
                For nIndexB = nIndexA + 1 To UBound(temp_arr)

                    'Sort ascending
                    If temp_arr(nIndexA) > temp_arr(nIndexB) Then
                        Temp = temp_arr(nIndexB)
                        temp_arr(nIndexB) = temp_arr(nIndexA)
                        temp_arr(nIndexA) = Temp
                    End If
                Next nIndexB
            Next nIndexA
        Else
            For nIndexA = LBound(temp_arr) To UBound(temp_arr)
                For nIndexB = nIndexA + 1 To UBound(temp_arr)

                    'Sort descending
                    If temp_arr(nIndexA) < temp_arr(nIndexB) Then
                        Temp = temp_arr(nIndexB)
                        temp_arr(nIndexB) = temp_arr(nIndexA)
                        temp_arr(nIndexA) = Temp
                    End If
                Next nIndexB
            Next nIndexA
        End If
        'Return the results
        BubbleSrt = temp_arr
        Return BubbleSrt
    End Function
    ''' <summary>
    ''' Trapezoid sum over points 1 to x(0). It gives the enclosed area only when the last point
    ''' repeats the first, and the sign follows the direction of travel. The counterclockwise unit
    ''' square (0,0), (1,0), (1,1), (0,1), (0,0) gives −1.
    ''' </summary>
    Function sec_area(ByVal x, ByVal y) 'Finding the area of the concrete shape
        Dim area As Double
        Dim omega As Double
        Dim lambda As Double
        Dim i As Integer

        area = 0

        For i = 1 To x(0) - 1
            omega = x(i + 1) - x(i)
            lambda = y(i + 1) + y(i)
            area = area + omega * lambda / 2
        Next i

        sec_area = area
    End Function
    ''' <summary>
    ''' The same trapezoid sum, applied to the coord table with x in column 1 and y in column 2.
    ''' </summary>
    Function sec_area2() 'Finding the area of the concrete shape
        Dim area As Double
        Dim omega As Double
        Dim lambda As Double
        Dim i As Integer

        area = 0

        For i = 1 To coord(0, 0) - 1
            omega = coord(i + 1, 1) - coord(i, 1)
            lambda = coord(i + 1, 2) + coord(i, 2)
            area = area + omega * lambda / 2
        Next i

        sec_area2 = area
    End Function
    ''' <summary>
    ''' Searches rotationtheta until the angle reported by laterthetaforUMC() matches theta. Each
    ''' accepted step adds the current error divided by 2^count, and the final moments stay in
    ''' MLtofind and MTtofind. It returns 1 whether or not the search converged.
    ''' </summary>
    Function findnathroughstrainforUMC(ByVal theta As Double)

        rotationtheta = theta
        UMCforTHETAandLOAD(rotationtheta)

        Dim whatthetasign As Double
        whatthetasign = theta - laterthetaforUMC()
        Dim count As Integer
        Dim prevtheta As Double
        prevtheta = 0
        count = 0
        Do While (Abs(whatthetasign / 2 ^ count) >= 0.05)
            ' A step is taken only while it is smaller in size than the previous one, or on the
            ' first pass. Otherwise the divisor doubles, and ten halvings stop the search with a
            ' warning.
            If Abs(prevtheta) > Abs(whatthetasign / 2 ^ count) Or prevtheta = 0 Then
                rotationtheta = rotationtheta + (whatthetasign) / 2 ^ count
                prevtheta = (whatthetasign) / 2 ^ count  'holds eiter + or - sign
                UMCforTHETAandLOAD(rotationtheta)
                whatthetasign = theta - laterthetaforUMC()
            Else
                count = count + 1
            End If
            If count >= 10 Then
                My.Forms.Start.txbStatus.AppendText(Environment.NewLine & "-->> WARNING.... Not Able to Converge for Case No " & SNo_Global)
                findnathroughstrainforUMC = 1
                Exit Function
            End If
        Loop
        findnathroughstrainforUMC = 1
    End Function

    ''' <summary>
    ''' Bisects NA between 0 and NAupper until the net force Ptofind is within 0.5 of P, or until
    ''' the bounds meet to 10 decimals. Each pass integrates concrete stress in horizontal slices
    ''' from y = 0 down to NA. Bars above NA count as compression with the concrete stress at their
    ''' strain subtracted, and bars below NA count as tension.
    ''' </summary>
    Function UMCforTHETAandLOAD(ByVal UMCtheta As Double)
        Dim MLtotal As Double
        Dim MTtotal As Double
        rotationtheta = UMCtheta
        Dim CGY_conc As Double
        Dim CGX_conc As Double
        Dim Ptotalsofar As Double
        Dim Pconc As Double
        Dim Psteelcomp As Double
        Dim Psteeltens As Double
        Dim MLconc As Double
        Dim MLsteelcomp As Double
        Dim MLsteeltens As Double
        Dim deltastress As Double
        Dim deltheta As Double
        Dim stressconclow As Double
        Dim stressconchigh As Double
        Dim deltaPtotal As Double
        Dim deltaMLtotal As Double
        Dim MTconc As Double
        Dim MTsteelcomp As Double
        Dim MTsteeltens As Double

        Dim MLsteeltens_coef As Double
        Dim i As Integer

        'Rotate rotates the structure such that the load angle is now the x-axis.
        Dim ymax, xmax, xmin As Double

        Dim tempheightscalar, sliceareaforstresscheckvar, area, strainforbreaking As Double
        Dim lowestreinf As Double
        Dim momentarm As Double
        Dim xdistance As Double

        ' These locals start at zero, so the extents include the origin, and ymax ends as the
        ' lowest y, not the highest.
        For i = 1 To coord(0, 0)
            ymax = Min(coord(i, 2), ymax)
            xmax = Max(coord(i, 1), xmax)
            xmin = Min(coord(i, 1), xmin)
        Next i

        xmax = xmax - xmin

        tempheightscalar = ymax
        Dim NAlower As Double
        Dim NAupper As Double
        NAlower = 0
        ' NAupper lies beyond the section's diagonal by 3 units, so the first pass puts the axis
        ' below the whole shape. For xmax = 400 and ymax = −600: −√(160000 + 360000) − 3 ≈ −724.1.
        NAupper = -(xmax ^ 2 + ymax ^ 2) ^ 0.5 - 3
        NA = NAupper
        rotate()

        ' The reset to 10^12 makes the minimum run over the rotated outline only.
        ymax = 10 ^ 12
        'strain compatibility........................
        For i = 1 To nextcoord(0, 0)
            ymax = Min(nextcoord(i, 2), ymax)
        Next i
        tempheightscalar = ymax

        CGY_conc = Concrete_cgy
        CGX_conc = Concrete_cgx

        UMCCGX2 = Concrete_cgx

        UMCCGY = Concrete_cgy
        UMCILT = FinalILT
        UMCILL = FinalILL
        UMCITT = FinalITT

        Ptofind = 0
        Dim loopcount As Integer
        loopcount = 0
        Dim error_UMC As Double
        error_UMC = 5

        Dim firstruncheck = 1
        ' The first pass tests NAupper, and every later pass tests the midpoint of the current
        ' bounds.
        Do While error_UMC > 0.5
            If firstruncheck = 1 Then
                NA = NAupper
                firstruncheck = 0
            Else
                NA = NAlower + (NAupper - NAlower) / 2
            End If

            iterate()
            ymax = 10 ^ 12
            For i = 1 To nextreinfcoord(0, 0)
                ymax = Min(nextreinfcoord(i, 3), ymax)
            Next i
            lowestreinf = ymax
            loopcount = 0
            Pconc = 0
            Psteelcomp = 0
            Psteeltens = 0
            MLconc = 0
            MLsteelcomp = 0
            MLsteeltens = 0
            MTconc = 0
            MTsteelcomp = 0
            MTsteeltens = 0

            ' The slice height is 1/30 of the smaller of |NA| and the section depth, and the first
            ' slice's lower edge sits one slice below 0. NA = −300 with depth −600 gives 10,
            ' starting at −10.
            ymax = Min(Abs(NA / 30), Abs(tempheightscalar / 30))
            strainforbreaking = -1 * ymax
            deltheta = 0
            ' Strain varies linearly, as deltastress / NA × (NA − y): it is deltastress at y = 0
            ' and zero at NA. If the lowest bar would exceed maxstrainsteel, the top strain is
            ' reduced instead. For NA = −200 and a lowest bar at −550 with limit 0.005, this gives
            ' |0.005 × −200 / 350| ≈ 0.002857.
            deltastress = maxstrainconc

            deltaMLtotal = Abs((deltastress - 0) / NA * (NA - lowestreinf))
            If deltaMLtotal > maxstrainsteel Then
                deltastress = Abs(maxstrainsteel * NA / (NA - lowestreinf))
            End If
            maxstrainconc_temp = deltastress
            ' Slices lying below tempheightscalar − 0.5 are outside the rotated outline and get
            ' zero area.
            Do While strainforbreaking >= NA
                If strainforbreaking >= tempheightscalar - 0.5 Then
                    sliceareaforstresscheckvar = sliceareaforstresscheck(ymax, strainforbreaking)
                Else
                    sliceareaforstresscheckvar = 0
                End If

                area = sliceareaforstresscheckvar
                ' Here stressconchigh holds the slice's lower edge and stressconclow its upper
                ' edge. Each is replaced by the stress at that edge's strain, and their mean is
                ' then multiplied by the area.
                stressconchigh = strainforbreaking
                stressconclow = strainforbreaking + ymax

                deltaMLtotal = Abs(deltastress / NA * (NA - stressconchigh))
                deltaPtotal = Abs(deltastress / NA * (NA - stressconclow))

                If deltaMLtotal = 0 Then
                    stressconchigh = 0
                Else
                    stressconchigh = StressstrainInterpolate(strainconc, stressconc, deltaMLtotal)
                End If

                If deltaPtotal = 0 Then
                    stressconclow = 0
                Else
                    stressconclow = StressstrainInterpolate(strainconc, stressconc, deltaPtotal)
                End If

                deltheta = area * 10 ^ 6 * (stressconchigh + stressconclow) / 2
                momentarm = -1 * (CGY_conc - (strainforbreaking + ymax / 2))
                Pconc = Pconc + deltheta
                strainforbreaking = strainforbreaking - ymax
                MLconc = MLconc + deltheta * momentarm
                ' xdistance uses the UMCCGX just set by this slice's area call. Slices below the
                ' outline keep an earlier value, but their area is zero.
                xdistance = CGX_conc - UMCCGX
                MTconc = MTconc + deltheta * (xdistance)
            Loop


            ' Each bar row gives an area term phi / 4 × column 1 squared, with x in column 2 and y
            ' in column 3. A bar lying exactly on NA is counted in neither branch.
            For i = 1 To nextreinfcoord(0, 0)
                If nextreinfcoord(i, 3) > NA Then
                    area = phi / 4 * (nextreinfcoord(i, 1)) * (nextreinfcoord(i, 1))

                    deltaMLtotal = Abs((deltastress - 0) / NA * (NA - nextreinfcoord(i, 3)))  'Height measured from the bottom
                    If deltaMLtotal = 0 Then
                        stressconclow = 0
                        stressconchigh = 0
                    Else
                        stressconchigh = StressstrainInterpolate(straincompsteel, stresscompsteel, deltaMLtotal)
                        stressconclow = StressstrainInterpolate(strainconc, stressconc, deltaMLtotal)
                    End If
                    deltheta = area * Abs(stressconchigh - stressconclow)

                    momentarm = -1 * (CGY_conc - nextreinfcoord(i, 3))
                    Psteelcomp = Psteelcomp + deltheta
                    MLsteelcomp = MLsteelcomp + deltheta * momentarm

                    xdistance = CGX_conc - nextreinfcoord(i, 2)
                    MTsteelcomp = MTsteelcomp + deltheta * (xdistance)
                End If

                If nextreinfcoord(i, 3) < NA Then
                    area = phi / 4 * (nextreinfcoord(i, 1)) * (nextreinfcoord(i, 1))

                    deltaMLtotal = Abs((deltastress - 0) / NA * (NA - nextreinfcoord(i, 3)))  'Height measured from the bottom
                    If deltaMLtotal = 0 Then
                        stressconclow = 0
                    Else
                        stressconclow = StressstrainInterpolate(straintensteel, stresstensteel, deltaMLtotal)
                    End If
                    deltheta = area * stressconclow

                    momentarm = -1 * (CGY_conc - nextreinfcoord(i, 3))
                    Psteeltens = Psteeltens + deltheta
                    MLsteeltens = MLsteeltens + deltheta * momentarm

                    xdistance = CGX_conc - nextreinfcoord(i, 2)

                    MTsteeltens = MTsteeltens + deltheta * (xdistance)
                End If
            Next i

            ' Compression from concrete and bars minus tension, each divided by 1000, gives the
            ' totals compared with P and used for the moments.
            Ptofind = (Psteelcomp + Pconc - Psteeltens) / 1000

            MLtotal = (MLsteelcomp + MLconc - MLsteeltens) / 1000

            MTtotal = (MTsteelcomp + MTconc - MTsteeltens) / 1000

            Dim comp_tens_force As Double
            comp_tens_force = (Psteelcomp + Pconc) / 1000
            ' The lever arm divides MLtotal by the tension force when compression plus P equals it
            ' exactly, and otherwise by the compression force.
            If comp_tens_force + P = Psteeltens / 1000 Then
                MLsteeltens_coef = Psteeltens / 1000
            Else
                MLsteeltens_coef = comp_tens_force
            End If

            lever_arm = MLtotal / MLsteeltens_coef

            ' Too much force keeps the axis shallower by pulling NAupper up to NA. Too little
            ' makes NA the new NAlower.
            If Ptofind > P Then
                NAupper = NA
            End If
            If Ptofind < P Then
                NAlower = NA
            End If

            error_UMC = Abs(Ptofind - P)

            If Round(NAlower, 10) = Round(NAupper, 10) Then 'This is where NAupper will reach NAlower if the UMC is not reached.
                ' ML and MT are rotated back by rotationtheta, scaled by phi / 180, into the
                ' section's own axes.
                MLtofind = MLtotal * Cos(rotationtheta * (phi / 180)) + MTtotal * Sin(rotationtheta * (phi / 180))
                MTtofind = MLtotal * Sin(rotationtheta * (phi / 180)) - MTtotal * Cos(rotationtheta * (phi / 180))
                UMCforTHETAandLOAD = 1
                Exit Function
            End If

        Loop

        MLtofind = MLtotal * Cos(rotationtheta * (phi / 180)) + MTtotal * Sin(rotationtheta * (phi / 180))
        MTtofind = MLtotal * Sin(rotationtheta * (phi / 180)) - MTtotal * Cos(rotationtheta * (phi / 180))

        UMCforTHETAandLOAD = 1

    End Function

    ''' <summary>
    ''' Looks up column 2 of resistancefactorchart against −x in column 1. Any positive x returns
    ''' row 1's value, and −x outside the chart's range returns 0. With rows (0, 0.65) and (10,
    ''' 0.75), x = −5 gives 0.70.
    ''' </summary>
    Function Interpolateforresistfactor(ByVal x)

        Dim resfac1 As Double
        Dim resfac2 As Double
        Dim alp1 As Double
        Dim alp2 As Double
        Dim result As Double
        Dim I As Integer

        If x > 0 Then
            x = 0
            result = resistancefactorchart(1, 2)
        Else
            Dim alpha As Double
            alpha = -1 * x
            For I = 1 To resistancefactorchart(0, 0) - 1
                alp1 = resistancefactorchart(I, 1)
                resfac1 = resistancefactorchart(I, 2)
                alp2 = resistancefactorchart(I + 1, 1)
                resfac2 = resistancefactorchart(I + 1, 2)

                If alpha >= alp1 And alpha <= alp2 Then
                    result = resfac1 + (resfac2 - resfac1) * (alpha - alp1) / (alp2 - alp1)
                End If

            Next I

        End If
        Interpolateforresistfactor = result
    End Function


    ''' <summary>
    ''' Linear interpolation like StressstrainInterpolate, but it checks every segment, so the last
    ''' segment containing x wins. x = 0, or an x outside every segment, returns 0.
    ''' </summary>
    Function Interpolate(ByVal xArray, ByVal yArray, ByVal x)

        Dim totalrange As Integer
        Dim i As Integer
        Dim j1 As Double
        Dim j2 As Double
        Dim k1 As Double
        Dim k2 As Double
        Dim result As Double
        result = 0

        If x = 0 Then
            result = 0
        Else

            totalrange = xArray(0)
            For i = 1 To totalrange
                j1 = xArray(i)
                k1 = yArray(i)
                j2 = xArray(i + 1)
                k2 = yArray(i + 1)
                If x >= j1 And x <= j2 Then
                    result = k1 + (k2 - k1) * (x - j1) / (j2 - j1)
                End If
            Next

        End If

        Interpolate = result

    End Function
End Class
