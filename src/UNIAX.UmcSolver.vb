' Finds, for one rotation angle, the neutral-axis height at which the section's net internal axial
' force matches the applied load P, then reports the matching moments about both axes.
' UMCforTHETAandLOAD runs a bisection on NA. rotate turns the outline, bars and tendons into a
' frame whose top vertex is at the origin, and clips the outline at NA. sliceareaforstresscheck
' measures each horizontal strip of the clipped outline, and StressstrainInterpolate reads
' stresses from the tabulated curves. These routines share class fields such as NA, rotationtheta,
' nextcoord, nextreinfcoord, nextPTcoord and UMCCGX, so rotate runs before any strip is measured.
Partial Public Class UNIAX
    Inherits Form

    ''' <summary>
    ''' Returns 1 on every path; its real outputs are the shared fields MLtofind, MTtofind, Ptofind,
    ''' lever_arm and maxstrainconc_temp. Strain is linear in height: at height y it is ec/NA*(NA -
    ''' y), which is 0 at the neutral axis and ec at the top vertex (y = 0). strainssteel and
    ''' strainsst are the lower and upper bisection bounds. The loop stops once the force mismatch
    ''' is at most 0.05, or once the bounds meet to ten decimals.
    ''' </summary>
    Public Function UMCforTHETAandLOAD(ByVal UMCtheta As Double)
        Dim k As Integer, n As Integer, secarea As Double, resultantforce As Double, moment As Double, resultantforce2 As Double, moment2 As Double, moment3 As Double, moment4 As Double, ec As Double, es As Double, c As Double, D As Double, B As Double, zci As Double, zsi As Double, leveragesi As Double
        Dim lima As Double, limb As Double
        Dim UX As Double, LX As Double, y As Double, dy As Double, ay As Double, ycoord As Double, stress_con_resolved As Double, stress_permm_UX As Double, stress_permm_LX As Double
        Dim momentbuff As Double, forcebuff As Double, axisdistancebuff As Double, momentbuff2 As Double, forcebuff2 As Double, axisdistancebuff2 As Double
        Dim momentbuff4 As Double, forcebuff4 As Double, axisdistancebuff4 As Double
        Dim momentbuffS As Double, forcebuffS As Double, axisdistancebuffS As Double, momentbuffS2 As Double, forcebuffS2 As Double, axisdistancebuffS2 As Double, momentbuffS3 As Double, momentbuffS4 As Double
        Dim momentbuff3 As Double, forcebuff3 As Double, axisdistancebuff3 As Double
        Dim x As Integer, ecompPT As Double, espPT As Double, stress_PT_resolved As Double, espcomp As Double, ebi As Double, resolvedsecarea As Double, slicethick As Double, z As Integer
        Dim strainsteelmaxcomp As Double, strainsteelmaxtens As Double, strainPTmaxtens As Double, springbackstrain As Double, Concmaxstrain As Double, Concmaxstrainchecked As Double
        Dim i As Integer, u As Integer, Mtotal As Double, MLtotal As Double
        ' Kept in the shared field because rotate reads the angle from rotationtheta, and the
        ' final moment resolution uses it too.
        rotationtheta = UMCtheta
        Dim dXtol As Double, Xl As Double, Xu As Double, slice As Double, Xb2 As Double, strainssteel As Double, strainsst As Double, incrementslice As Double, slicey1 As Double, slicey2 As Double
        Dim k1 As Integer, slicex1 As Double, slicex2 As Double, slicey3 As Double, slicey4 As Double
        ' Xl, Xu and Xb2 start at 0 by default, so these track the lowest y, highest x and lowest
        ' x of the unrotated outline with the origin included.
        For i = 1 To coord(0, 0)
            Xl = Math.Min(coord(i, 2), Xl)
            Xu = Math.Max(coord(i, 1), Xu)
            Xb2 = Math.Min(coord(i, 1), Xb2)
        Next
        Xu = Xu - Xb2
        c = Xl
        strainsst = 0
        ' The starting lower bound lies below zero by the diagonal of the x-span and the lowest y,
        ' plus 3; e.g. an x-span of 300 and a lowest y of -400 give -(500) - 3 = -503.
        strainssteel = -((Xu ^ 2 + Xl ^ 2) ^ 0.5) - 3
        NA = strainssteel
        Call rotate()
        ' Reset to a huge value so the minimum is taken over the rotated, clipped outline only; c
        ' then marks its lowest point, below which strips get no area.
        Xl = 10 ^ 12
        For i = 1 To nextcoord(0, 0)
            Xl = Math.Min(nextcoord(i, 2), Xl)
        Next
        c = Xl
        ' These centroid and inertia values are read after rotate has run, so they describe the
        ' section in the rotated frame.
        Dim FinalyCG As Double = Finalcgy
        Dim FinalxCG As Double = Finalcgx
        UMCCGX2 = Finalcgx
        UMCCGY = Finalcgy
        Dim Concreteycg As Double = Concrete_cgy
        UMCILT = FinalILT
        UMCILL = FinalILL
        UMCITT = FinalITT
        Ptofind = 0
        i = 0
        ' Any start above the 0.05 tolerance makes the loop run at least once.
        dXtol = 5
        k1 = 1

        Xl = 10 ^ 12
        ' slicex1 becomes the height of the lowest bar, whose strain is the largest tensile steel
        ' strain when ec is limited.
        For i = 1 To nextreinfcoord(0, 0)
            Xl = Math.Min(nextreinfcoord(i, 3), Xl)
        Next

        slicex1 = Xl
        Xl = 10 ^ 12
        For i = 1 To nextPTcoord(0, 0)
            Xl = Math.Min(nextPTcoord(i, 4), Xl)
        Next

        Do While dXtol > 0.05
            ' The first pass tests the deep starting bound itself; later passes take the midpoint
            ' of strainsst (upper, starting at 0) and strainssteel (lower).
            If k1 = 1 Then
                NA = strainssteel
                k1 = 0
            Else
                NA = strainsst + ((strainssteel - strainsst) / 2)
            End If
            Call iterate()
            i = 0
            resultantforce = 0
            moment = 0
            resultantforce2 = 0
            moment2 = 0
            forcebuffS = 0
            momentbuffS = 0
            forcebuffS2 = 0
            momentbuffS2 = 0
            momentbuff = 0
            momentbuff2 = 0
            momentbuff3 = 0
            forcebuff4 = 0
            momentbuff4 = 0
            momentbuffS3 = 0
            momentbuffS4 = 0
            ' Strip thickness is a thirtieth of the smaller of |NA| and |c|; e.g. NA = -300 and c
            ' = -250 give strips of about 8.33.
            incrementslice = Math.Min(Math.Abs(NA / 30), Math.Abs(c / 30))
            slice = -1 * incrementslice
            secarea = 0
            ' ec starts at the concrete limit and is lowered below so that no bar or tendon passes
            ' its own strain limit.
            ec = maxstrainconc
            'For the case of reinf. only
            If nextreinfcoord(0, 0) <> 0 And nextPTcoord(0, 0) = 0 Then
                Dim maxsteelstrainec As Double = 1.0E+14
                ' Reinforcement only: e.g. ec = 0.0035, NA = -100 and slicex1 = -400 give es =
                ' 0.0105, so with maxstrainsteel = 0.01 ec is cut to 0.01*100/300, about 0.00333.
                es = Math.Abs((ec - 0) / NA * (NA - slicex1))
                If es > maxstrainsteel Then maxsteelstrainec = Math.Abs(maxstrainsteel * NA / (NA - slicex1))
                ec = Math.Min(maxsteelstrainec, maxstrainconc)
            End If
            ' for the case of one or more PT and no reinf
            If nextreinfcoord(0, 0) = 0 And nextPTcoord(0, 0) <> 0 Then
                Dim maxPTstrainec As Double = 1.0E+14
                Dim maxPTstrainec1 As Double = 1.0E+14
                ' Tendons only: each tendon below NA adds its bending strain to its prestrain (1 -
                ' column 2) * Jacking_Stress / Es_PT * 1000. ec is scaled so that this sum stays
                ' at maxstrain_PT, and the smallest such ec over all tendons is kept.
                For u = 1 To nextPTcoord(0, 0)
                    If nextPTcoord(u, 4) < NA Then
                        ecompPT = nextPTcoord(u, 1)
                        stress_PT_resolved = (1 - nextPTcoord(u, 2)) * Jacking_Stress / Es_PT * 1000.0
                        If Math.Abs((ec - 0) / NA * (NA - nextPTcoord(u, 4))) + stress_PT_resolved > maxstrain_PT Then
                            maxPTstrainec1 = Math.Abs((maxstrain_PT - stress_PT_resolved) * NA / (NA - nextPTcoord(u, 4)))
                        End If
                    End If
                    If maxPTstrainec1 <> 0 Then maxPTstrainec = Math.Min(maxPTstrainec1, maxPTstrainec)
                Next
                ec = Math.Min(maxPTstrainec, maxstrainconc)
            End If
            ' for the case of one or more reinf. and one or more PT tendons 
            If nextreinfcoord(0, 0) <> 0 And nextPTcoord(0, 0) <> 0 Then
                ' Bars and tendons together: the bar cap and the tendon cap are found as in the
                ' two cases above, and ec is the smallest of the three limits.
                es = Math.Abs((ec - 0) / NA * (NA - slicex1))
                Dim maxsteelstrainec1 As Double = 1.0E+14
                If es > maxstrainsteel Then maxsteelstrainec1 = Math.Abs(maxstrainsteel * NA / (NA - slicex1))
                Dim maxPTstrainec As Double = 1.0E+14
                Dim maxPTstrainec1 As Double = 1.0E+14
                For u = 1 To nextPTcoord(0, 0)
                    If nextPTcoord(u, 4) < NA Then
                        ecompPT = nextPTcoord(u, 1)
                        stress_PT_resolved = (1 - nextPTcoord(u, 2)) * Jacking_Stress / Es_PT * 1000.0
                        If Math.Abs((ec - 0) / NA * (NA - nextPTcoord(u, 4))) + stress_PT_resolved > maxstrain_PT Then
                            maxPTstrainec1 = Math.Abs((maxstrain_PT - stress_PT_resolved) * NA / (NA - nextPTcoord(u, 4)))
                        End If
                    End If
                    If maxPTstrainec1 <> 0 Then maxPTstrainec = Math.Min(maxPTstrainec1, maxPTstrainec)
                Next
                ec = Math.Min(maxsteelstrainec1, Math.Min(maxPTstrainec, maxstrainconc))
            End If
            'For ec defined in general
            maxstrainconc_temp = ec

            Concmaxstrainchecked = NA
            ' Concrete strips run from just below the top down to NA. Each strip's force is its
            ' area times the mean of the stresses at its top and bottom edges. Its lever arm is
            ' the strip's mid-height above NA.
            Do While slice >= NA
                ' Strips below the clipped outline's lowest point, with 0.5 of slack, get zero
                ' area and add nothing.
                If slice >= (c - 0.5) Then
                    resolvedsecarea = sliceareaforstresscheck(incrementslice, slice) 'get the resolved section area of the slice
                Else
                    resolvedsecarea = 0
                End If
                lima = slice
                limb = slice + incrementslice
                es = Math.Abs(ec / NA * (NA - lima))
                strainsteelmaxcomp = Math.Abs(ec / NA * (NA - limb))
                ' Zero strain maps straight to zero stress, the same result
                ' StressstrainInterpolate gives for zero.
                If es = 0 Then stress_permm_UX = 0 Else stress_permm_UX = StressstrainInterpolate(strainconc, stressconc, es)
                If strainsteelmaxcomp = 0 Then stress_permm_LX = 0 Else stress_permm_LX = StressstrainInterpolate(strainconc, stressconc, strainsteelmaxcomp)
                ecompPT = resolvedsecarea * 1000000 * (stress_permm_UX + stress_permm_LX) / 2
                moment3 = -1 * (Concmaxstrainchecked - (slice + incrementslice / 2)) 'lever arm
                resultantforce = resultantforce + ecompPT
                slice = slice - incrementslice
                moment = moment + ecompPT * moment3
                ' UMCCGX was just set by sliceareaforstresscheck to the strip's mid-width, so this
                ' is the strip's horizontal offset from the centroid. For a zero-area strip the
                ' older value is multiplied by zero force.
                moment4 = FinalxCG - UMCCGX
                momentbuff = momentbuff + ecompPT * moment4
            Loop
            For u = 1 To nextreinfcoord(0, 0)
                ' A bar above NA is in compression; the concrete stress at the same strain is
                ' subtracted so the area the bar occupies is not counted twice.
                If nextreinfcoord(u, 3) > NA Then
                    Dim cursteelarea As Double = phi / 4 * nextreinfcoord(u, 1) * nextreinfcoord(u, 1)
                    es = Math.Abs((ec - 0) / NA * (NA - nextreinfcoord(u, 3)))
                    If es = 0 Then stress_permm_LX = 0 : stress_permm_UX = 0 Else stress_permm_UX = StressstrainInterpolate(straincompsteel, stresscompsteel, es) : stress_permm_LX = StressstrainInterpolate(strainconc, stressconc, es)
                    ecompPT = cursteelarea * Math.Abs(stress_permm_UX - stress_permm_LX)
                    moment3 = -1 * (Concmaxstrainchecked - nextreinfcoord(u, 3))
                    forcebuff4 = forcebuff4 + ecompPT
                    momentbuff4 = momentbuff4 + ecompPT * moment3
                    moment4 = FinalxCG - nextreinfcoord(u, 2)
                    momentbuff3 = momentbuff3 + ecompPT * moment4
                End If
                ' A bar below NA takes tension from the tensile steel curve; a bar exactly at NA
                ' falls in neither branch.
                If nextreinfcoord(u, 3) < NA Then
                    Dim cursteelarea As Double = phi / 4 * nextreinfcoord(u, 1) * nextreinfcoord(u, 1)
                    es = Math.Abs((ec - 0) / NA * (NA - nextreinfcoord(u, 3)))
                    If es = 0 Then stress_permm_UX = 0 Else stress_permm_UX = StressstrainInterpolate(straintensteel, stresstensteel, es)
                    ecompPT = cursteelarea * (stress_permm_UX)
                    moment3 = -1 * (Concmaxstrainchecked - nextreinfcoord(u, 3))
                    forcebuffS = forcebuffS + ecompPT
                    momentbuffS = momentbuffS + ecompPT * moment3
                    moment4 = FinalxCG - nextreinfcoord(u, 2)
                    momentbuffS3 = momentbuffS3 + ecompPT * moment4
                End If
            Next
            For u = 1 To nextPTcoord(0, 0)
                ' A tendon above NA has its prestrain reduced by the compressive strain. Its force
                ' is subtracted from the compressive totals because the tendon still pulls.
                If nextPTcoord(u, 4) > NA Then
                    Dim cursteelarea As Double = nextPTcoord(u, 1) * 1000000
                    espPT = (1 - nextPTcoord(u, 2)) * Jacking_Stress / Es_PT * 1000
                    es = Math.Abs((ec - 0) / NA * (NA - nextPTcoord(u, 4)))
                    If es = 0 Then stress_permm_LX = 0 : stress_permm_UX = 0 Else stress_permm_UX = StressstrainInterpolate(strain_PT, stress_PT, espPT - es) : stress_permm_LX = 0
                    ecompPT = cursteelarea * (stress_permm_UX + stress_permm_LX)
                    moment3 = -1 * (Concmaxstrainchecked - nextPTcoord(u, 4))
                    resultantforce2 = resultantforce2 - ecompPT
                    moment2 = moment2 - ecompPT * moment3
                    moment4 = FinalxCG - nextPTcoord(u, 3)
                    momentbuff2 = momentbuff2 - ecompPT * moment4
                End If
                ' A tendon below NA reads its stress at prestrain plus bending strain and joins
                ' the tension totals.
                If nextPTcoord(u, 4) < NA Then
                    Dim cursteelarea As Double = nextPTcoord(u, 1) * 1000000
                    espPT = (1 - nextPTcoord(u, 2)) * Jacking_Stress / Es_PT * 1000
                    es = Math.Abs((ec - 0) / NA * (NA - nextPTcoord(u, 4)))
                    If es = 0 Then stress_permm_UX = 0 Else stress_permm_UX = StressstrainInterpolate(strain_PT, stress_PT, espPT + es)
                    ecompPT = cursteelarea * (stress_permm_UX)
                    moment3 = -1 * (Concmaxstrainchecked - nextPTcoord(u, 4))
                    forcebuffS2 = forcebuffS2 + ecompPT
                    momentbuffS2 = momentbuffS2 + ecompPT * moment3
                    moment4 = FinalxCG - nextPTcoord(u, 3)
                    momentbuffS4 = momentbuffS4 + ecompPT * moment4
                End If
            Next
            ' Net axial force is compression minus tension, scaled by 1/1000. Mtotal adds P times
            ' the gap between NA and the concrete centroid height, which moves the moment from the
            ' neutral axis to that centroid.
            Ptofind = (forcebuff4 + resultantforce + resultantforce2 - forcebuffS - forcebuffS2) / 1000
            Mtotal = (momentbuff4 + moment + moment2 - momentbuffS - momentbuffS2) / 1000 + P * (NA - Concreteycg)
            MLtotal = (momentbuff3 + momentbuff + momentbuff2 - momentbuffS3 - momentbuffS4) / 1000
            Dim leveragearm As Double
            Dim check1 = (forcebuff4 + resultantforce + resultantforce2) / 1000
            Dim check2 = (forcebuffS + forcebuffS2) / 1000

            ' Exact floating-point equality picks the tension total as divisor; otherwise the
            ' compression total is used.
            If check1 + P = check2 Then
                leveragearm = check2
            Else
                leveragearm = check1
            End If

            lever_arm = Mtotal / leveragearm

            ' More compression than P means the axis sits too deep, so NA becomes the new lower
            ' bound; less makes it the new upper bound. An exact match moves neither bound but
            ' sets dXtol to 0, which ends the loop.
            If Ptofind > P Then strainssteel = NA
            If Ptofind < P Then strainsst = NA
            dXtol = Math.Abs(Ptofind - P)
            ' Once the bounds coincide to ten decimals, halving can no longer change NA, so the
            ' moments are returned even if the force mismatch is still above 0.05.
            If Math.Round(strainsst, 10) = Math.Round(strainssteel, 10) Then
                ' Turns the two moments from the rotated frame back to the section axes, using
                ' rotationtheta in degrees converted with phi/180.
                MLtofind = Mtotal * Math.Cos(rotationtheta * (phi / 180)) + MLtotal * Math.Sin(rotationtheta * (phi / 180))
                MTtofind = Mtotal * Math.Sin(rotationtheta * (phi / 180)) - MLtotal * Math.Cos(rotationtheta * (phi / 180))
                Return 1
            End If
        Loop
        ' Same resolution as above, reached when the force mismatch is within 0.05.
        MLtofind = Mtotal * Math.Cos(rotationtheta * (phi / 180)) + MLtotal * Math.Sin(rotationtheta * (phi / 180))
        MTtofind = Mtotal * Math.Sin(rotationtheta * (phi / 180)) - MLtotal * Math.Cos(rotationtheta * (phi / 180))
        Return 1
    End Function
    ''' <summary>
    ''' Piecewise-linear lookup in a table whose element 0 holds the point count, with points from
    ''' index 1. The scan stops at the first nonzero result, so zero strain and strains below the
    ''' first point or beyond the last give 0. E.g. points (0,0), (0.002,20), (0.0035,20) with x =
    ''' 0.001 give 0 + 20*0.5 = 10.
    ''' </summary>
    Public Function StressstrainInterpolate(ByVal xArray, ByVal yArray, ByVal x)
        Dim i As Integer, yInterp As Double, x1 As Double, x2 As Double, y1 As Double, y2 As Double, maxvalue As Integer
        yInterp = 0
        If x = 0 Then
            yInterp = 0
        Else
            i = 0
            maxvalue = CInt(xArray(0))
            i = 1
            Do While i <= maxvalue - 1 And yInterp = 0
                x1 = xArray(i)
                y1 = yArray(i)
                x2 = xArray(i + 1)
                y2 = yArray(i + 1)
                If (x >= x1 And x <= x2) Then yInterp = y1 + (y2 - y1) * (x - x1) / (x2 - x1)
                ' A strain within 1e-10 of a segment end snaps to that end's stress, absorbing
                ' rounding at table points.
                If (x > x2 - 0.0000000001 And x < x2 + 0.0000000001) Then yInterp = y2
                ' A strain past this segment resets the result to 0 so the next segment is tried;
                ' past the last point it stays 0.
                If x > x2 + 0.0000000001 Then yInterp = 0
                i = i + 1
            Loop
        End If
        Return yInterp
    End Function
    ''' <summary>
    ''' Returns the area of one horizontal strip of the clipped outline, found as the width at
    ''' mid-height times the thickness. Here slice is the thickness and Xu is the strip's bottom
    ''' height. In nextcoord, column 2 is the height and column 1 the horizontal position. As a side
    ''' effect it sets the shared UMCCGX to the midpoint of the outermost crossings.
    ''' </summary>
    Public Function sliceareaforstresscheck(ByVal slice, ByVal Xu)

        Dim y(500) As Double, alim As Double, sliceac As Double, y1 As Double, y2 As Double, x1 As Double, x2 As Double, k As Integer, l As Integer, y3 As Integer
        alim = Xu + (slice / 2)

        l = 0
        ' Each edge from vertex k to k+1 that the mid-height line crosses gives one horizontal
        ' crossing; only consecutive vertex pairs are walked.
        For k = 1 To (nextcoord(0, 0) - 1)
            x1 = nextcoord(k, 2)
            x2 = nextcoord(k + 1, 2)
            If (alim < x1 And alim > x2) Then
                y1 = (nextcoord(k, 1))
                y2 = (nextcoord(k + 1, 1))
                y(l) = y1 + (y2 - y1) * (alim - x1) / (x2 - x1)
                l = l + 1
            End If
            If (alim > x1 And alim < x2) Then
                y1 = (nextcoord(k, 1))
                y2 = (nextcoord(k + 1, 1))
                y(l) = y1 + (y2 - y1) * (alim - x1) / (x2 - x1)
                l = l + 1
            End If
            ' A vertex lying exactly on the line counts only for an edge whose other end is above
            ' it, so a vertex where the outline passes through the line is recorded once.
            If (alim < x1 And alim = x2) Then
                y2 = (nextcoord(k + 1, 1))
                y(l) = y2
                l = l + 1
            End If
            If (alim = x1 And alim < x2) Then
                y1 = (nextcoord(k, 1))
                y(l) = y1
                l = l + 1
            End If
        Next

        ' Sorted crossings pair up left to right, entry then exit, so a hollow or notched outline
        ' adds only its solid spans; e.g. crossings -150, -50, 50, 150 give 100 + 100 = 200.
        y3 = l
        ReDim Preserve y(y3 - 1)
        BubbleSrt(y, True)
        sliceac = 0
        For l = 0 To y3 - 1 Step 2
            sliceac = sliceac + Math.Abs(y(l) - y(l + 1))
        Next
        ' Skipped when there are no crossings, which leaves the previous UMCCGX in place.
        If y3 > 0 Then UMCCGX = (y(0) + y(y3 - 1)) / 2
        Return CDbl(Math.Abs(sliceac) * Math.Abs(slice))
    End Function
    ''' <summary>
    ''' Exchange sort: each position is compared with every later one and swapped when out of order.
    ''' After pass i, position i holds the i-th smallest value, or the i-th largest when Ascending
    ''' is False. The array is sorted in place through ByRef and also returned.
    ''' </summary>
    Public Function BubbleSrt(ByRef temp_arr As Array, ByVal Ascending As Boolean)
        Dim long_temp_arr As Long, long_temp_arr2 As Long, buffervar
        If Ascending = True Then
            For long_temp_arr = LBound(temp_arr) To UBound(temp_arr)
                For long_temp_arr2 = long_temp_arr + 1 To UBound(temp_arr)
                    If temp_arr(long_temp_arr) > temp_arr(long_temp_arr2) Then
                        buffervar = temp_arr(long_temp_arr2)
                        temp_arr(long_temp_arr2) = temp_arr(long_temp_arr)
                        temp_arr(long_temp_arr) = buffervar
                    End If
                Next
            Next
        Else
            For long_temp_arr = LBound(temp_arr) To UBound(temp_arr)
                For long_temp_arr2 = long_temp_arr + 1 To UBound(temp_arr)
                    If temp_arr(long_temp_arr) < temp_arr(long_temp_arr2) Then
                        buffervar = temp_arr(long_temp_arr2)
                        temp_arr(long_temp_arr2) = temp_arr(long_temp_arr)
                        temp_arr(long_temp_arr) = buffervar
                    End If
                Next
            Next
        End If
        Return temp_arr
    End Function
    ''' <summary>
    ''' Trapezoid sum over consecutive points, with x(0) holding the count; for a closed outline it
    ''' gives the signed enclosed area. E.g. (0,0), (1,0), (1,1), (0,1), (0,0) gives -1, the sign
    ''' following the direction of travel.
    ''' </summary>
    Public Function sec_area(ByVal x, ByVal y)
        Dim secareaX As Double
        Dim secareaY As Double
        Dim arear As Double
        Dim i As Integer
        arear = 0
        For i = 1 To x(0) - 1
            secareaX = x(i + 1) - x(i)
            secareaY = y(i + 1) + y(i)
            arear = arear + ((secareaX * secareaY) / 2)
        Next
        Return arear
    End Function
    ''' <summary>
    ''' Same trapezoid sum applied directly to the shared coord outline, with column 1 as horizontal
    ''' and column 2 as vertical.
    ''' </summary>
    Public Function sec_area2()
        Dim secareaX As Double
        Dim secareaY As Double
        Dim arear As Double
        Dim i As Integer
        arear = 0
        For i = 1 To coord(0, 0) - 1
            secareaX = coord(i + 1, 1) - coord(i, 1)
            secareaY = coord(i + 1, 2) + coord(i, 2)
            arear = arear + ((secareaX * secareaY) / 2)
        Next
        Return arear
    End Function

    ''' <summary>
    ''' Rotates the outline, the bars, the tendons and the initialET/initialEL point by
    ''' rotationtheta degrees. It then shifts everything so the highest outline vertex sits at the
    ''' origin, and clips the outline at height NA into nextcoord. Bars and tendons get the same
    ''' rotation and shift but no clipping.
    ''' </summary>
    Sub rotate() ' to set back the actual position to zero position

        Dim i As Integer, k As Integer, alpha As Double, teta As Double, p As Double, x(1000) As Double, y(1000) As Double, xout(500) As Double, yout(500) As Double, xz As Double, yz As Double, b As Double, c As Double, buffer As Integer, buffer1 As Double, buffer2 As Double, buffer3 As Double, buffer4 As Double, buffptx As Double, buffpty As Double

        ' 50 spare rows leave room for crossing points that clipping adds.
        ReDim nextcoord(coord(0, 0) + 50, 2)
        ReDim nextreinfcoord(reinfcoord(0, 0), 3)
        teta = rotationtheta
        c = NA
        p = teta * phi / 180
        For i = 1 To coord(0, 0)
            x(i) = coord(i, 1)
            y(i) = coord(i, 2)
            ' A point on the x axis gets its angle set directly; otherwise Atan2 gives it. The
            ' point is then rotated in polar form by adding p to its angle.
            If y(i) = 0 And x(i) >= 0 Then
                alpha = 0
            ElseIf y(i) = 0 And x(i) < 0 Then
                alpha = (phi)
            Else
                alpha = Math.Atan2(y(i), x(i))
            End If
            xout(i) = ((x(i) ^ 2 + y(i) ^ 2) ^ 0.5) * Math.Cos(alpha + p)
            yout(i) = ((x(i) ^ 2 + y(i) ^ 2) ^ 0.5) * Math.Sin(alpha + p)
        Next
        xz = 0
        yz = 0
        ' buffer is updated whenever yout(i) equals the running maximum, which starts at 0, so
        ' ties go to the later vertex.
        For i = 1 To coord(0, 0)
            yz = Math.Max(yout(i), yz)
            If yz = yout(i) Then buffer = i
        Next
        xz = xout(buffer)
        yz = yout(buffer)
        ' After the shift the top vertex is at (0,0), and buffer is reset to the last vertex found
        ' there.
        For i = 1 To coord(0, 0)
            xout(i) = xout(i) - xz
            yout(i) = yout(i) - yz
            If xout(i) = 0 And yout(i) = 0 Then buffer = i
        Next
        If buffer = coord(0, 0) Then buffer = 1
        ' Renumbers so the list starts at the top vertex. xout(buffer..n) fill slots
        ' 1..n-buffer+1, then xout(1..buffer) fill slots n-buffer+1..n. Slot n-buffer+1 is written
        ' by both loops, and the second value is kept.
        For i = buffer To coord(0, 0)
            x(i - buffer + 1) = xout(i)
            y(i - buffer + 1) = yout(i)
        Next
        For i = 1 To buffer
            x(coord(0, 0) + i - buffer) = xout(i)
            y(coord(0, 0) + i - buffer) = yout(i)
        Next
        buffer = 1
        ' Clipping at c = NA keeps vertices at or above NA and replaces a vertex below NA by the
        ' crossings on its edges to neighbours above NA. y(0) and y(n+1) were never written, so
        ' they read 0, the top vertex's height.
        For i = 1 To coord(0, 0)
            If c <= y(i) Then
                nextcoord(buffer, 1) = x(i)
                nextcoord(buffer, 2) = y(i)
                buffer = buffer + 1
            End If
            ' Previous neighbour above and next below: one crossing, interpolated on the edge to
            ' the previous vertex.
            If c >= y(i) And c > y(i + 1) And c < y(i - 1) Then
                buffer1 = x(i)
                buffer2 = x(i - 1)
                buffer3 = y(i)
                buffptx = y(i - 1)
                nextcoord(buffer, 1) = buffer1 + (buffer2 - buffer1) * (c - buffer3) / (buffptx - buffer3)
                nextcoord(buffer, 2) = c
                buffer = buffer + 1
            End If
            ' Next neighbour above and previous below: one crossing, on the edge to the next
            ' vertex.
            If c >= y(i) And c < y(i + 1) And c > y(i - 1) Then
                buffer1 = x(i)
                buffer2 = x(i + 1)
                buffer3 = y(i)
                buffptx = y(i + 1)
                nextcoord(buffer, 1) = buffer1 + (buffer2 - buffer1) * (c - buffer3) / (buffptx - buffer3)
                nextcoord(buffer, 2) = c
                buffer = buffer + 1
            End If
            ' Both neighbours above: two crossings, the previous side first, which keeps the
            ' outline order.
            If c >= y(i) And c < y(i + 1) And c < y(i - 1) Then
                buffer1 = x(i)
                buffer2 = x(i + 1)
                buffer3 = y(i)
                buffptx = y(i + 1)
                buffer4 = x(i - 1)
                buffpty = y(i - 1)
                nextcoord(buffer, 1) = buffer1 + (buffer4 - buffer1) * (c - buffer3) / (buffpty - buffer3)
                nextcoord(buffer + 1, 1) = buffer1 + (buffer2 - buffer1) * (c - buffer3) / (buffptx - buffer3)
                nextcoord(buffer, 2) = c
                nextcoord(buffer + 1, 2) = c
                buffer = buffer + 2
            End If
            ' All three below: the last stored point is repeated, giving a zero-length step rather
            ' than a gap.
            If y(i) < c And y(i + 1) < c And y(i - 1) < c Then
                nextcoord(buffer, 2) = nextcoord(buffer - 1, 2)
                nextcoord(buffer, 1) = nextcoord(buffer - 1, 1)
                buffer = buffer + 1
            End If
        Next
        ' Row 0, column 0 holds the point count, the layout every coordinate table here uses.
        nextcoord(0, 0) = buffer - 1

        ' Bars keep their column 1 value and get the same rotation and shift as the outline, so
        ' their heights compare directly with NA.
        For i = 1 To reinfcoord(0, 0)
            nextreinfcoord(i, 1) = reinfcoord(i, 1)
            x(i) = reinfcoord(i, 2)
            y(i) = reinfcoord(i, 3)
            If y(i) = 0 And x(i) >= 0 Then
                alpha = 0
            ElseIf y(i) = 0 And x(i) < 0 Then
                alpha = (phi)
            Else
                alpha = Math.Atan2(y(i), x(i))
            End If
            nextreinfcoord(i, 2) = ((x(i) ^ 2 + y(i) ^ 2) ^ 0.5) * Math.Cos(alpha + p) - xz
            nextreinfcoord(i, 3) = ((x(i) ^ 2 + y(i) ^ 2) ^ 0.5) * Math.Sin(alpha + p) - yz
        Next
        nextreinfcoord(0, 0) = reinfcoord(0, 0)

        'PT layout correction
        If casenotoshow = 0 Then casenotoshow = 1
        ' A casenotoshow of 0 selects layout 1. The chosen layout's count is
        ' varying_PTcoord(layout, 0, 0), and its rows 1 to 4 become nextPTcoord columns 1 to 4,
        ' the last two rotated and shifted.
        buffer = casenotoshow
        ReDim nextPTcoord(varying_PTcoord(buffer, 0, 0), 4)
        For i = 1 To varying_PTcoord(buffer, 0, 0)
            nextPTcoord(i, 1) = varying_PTcoord(buffer, 1, i)
            nextPTcoord(i, 2) = varying_PTcoord(buffer, 2, i)
            x(i) = varying_PTcoord(buffer, 3, i)
            y(i) = varying_PTcoord(buffer, 4, i)

            If y(i) = 0 And x(i) >= 0 Then
                alpha = 0
            ElseIf y(i) = 0 And x(i) < 0 Then
                alpha = (phi)
            Else
                alpha = Math.Atan2(y(i), x(i))
            End If

            nextPTcoord(i, 3) = ((x(i) ^ 2 + y(i) ^ 2) ^ 0.5) * Math.Cos(alpha + p) - xz
            nextPTcoord(i, 4) = ((x(i) ^ 2 + y(i) ^ 2) ^ 0.5) * Math.Sin(alpha + p) - yz
        Next
        nextPTcoord(0, 0) = varying_PTcoord(buffer, 0, 0)

        ' Called only after nextcoord, nextreinfcoord and nextPTcoord are all filled for the
        ' current angle.
        Call final_section_property()

        ' The initialET/initialEL point goes through the same polar rotation and shift into eT and
        ' eL; x(0) and y(0) are free to reuse once clipping is done.
        x(0) = initialET
        y(0) = initialEL

        If y(0) = 0 And x(0) >= 0 Then
            alpha = 0
        ElseIf y(0) = 0 And x(0) < 0 Then
            alpha = (phi)
        Else
            alpha = Math.Atan2(y(0), x(0))
        End If

        eT = ((x(0) ^ 2 + y(0) ^ 2) ^ 0.5) * Math.Cos(alpha + p) - xz
        eL = ((x(0) ^ 2 + y(0) ^ 2) ^ 0.5) * Math.Sin(alpha + p) - yz
    End Sub
End Class
