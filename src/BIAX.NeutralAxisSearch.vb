' Works out the depth of the neutral axis for a section under axial load and two moments. It
' rotates the outline and the reinforcement so that the axis is horizontal, cuts the outline at a
' trial depth, and sums a linear stress field over concrete strips and bars. findnathroughstrain
' sets the starting angle and then keeps adjusting rotationtheta, calling stressthroughstrain each
' time, until laterthetaforUMC agrees with thetainitial. stressthroughstrain bisects NA and calls
' iterate to rebuild nextcoord and nextreinfcoord for each trial. It scales the stress field so
' that the moment resultant matches ML and MT, and stops when the axial force is within 0.5 of P.
' rotate, iterate and IRC_temp_iterate share the same rotate, shift and cut steps, and they
' exchange data only through class fields such as NA, rotationtheta, coord, nextcoord and
' temp_nextcoord.
Imports System.Math
Partial Public Class BIAX
    Inherits Form


    ''' <summary>
    ''' Refines the angle rotationtheta. Each pass runs stressthroughstrain at the current angle,
    ''' measures thetainitial minus laterthetaforUMC, and steps the angle by that difference divided
    ''' by 2^probj. NA and the rotated section fields are left as the last stressthroughstrain run
    ''' set them.
    ''' </summary>
    Sub findnathroughstrain()
        Dim jumpbackward, findNA_indicator As Double
        Dim i, j, probj As Integer

        Dim totprint As Double
        Dim minconc, maxconc, minconcy, lowNA, highNA, tempvar As Double
        ' coord(0,0) holds the number of points. Rows from 1 up hold x in column 1 and y in column
        ' 2. The extremes start at the default 0, so the origin is always inside the measured
        ' range.
        For i = 1 To coord(0, 0)
            minconc = Math.Min(coord(i, 2), minconc)
            maxconc = Math.Max(coord(i, 1), maxconc)
            minconcy = Math.Min(coord(i, 1), minconcy)
        Next

        ' maxconc becomes the x spread, and highNA lies 5 beyond the diagonal of that spread and
        ' the lowest y. For example, x from -200 to 200 and lowest y -300 give a spread of 400, a
        ' diagonal of 500, highNA -505 and NA -252.5. stressthroughstrain sets NA again before
        ' using it.
        maxconc = maxconc - minconcy
        lowNA = 0
        highNA = -(((maxconc ^ 2.0 + minconc ^ 2.0) ^ 0.5)) - 5
        NA = lowNA + (highNA - lowNA) / 2

        ' initial_section_property runs first. initialtheta then gives the starting angle in
        ' degrees (it is compared with 90 and 270), which also seeds rotationtheta.
        initial_section_property()
        thetainitial = initialtheta()
        rotationtheta = thetainitial

        ' With rotation_freeze set, the angle snaps to 0 or 180 and no refinement follows. For
        ' example, thetainitial 120 gives 180, 300 gives 0, and exactly 90 or 270 give 0.
        If (rotation_freeze = True) Then
            If ((thetainitial > 90.0) And (thetainitial < 270.0)) Then
                rotationtheta = 180.0
            Else
                rotationtheta = 0.0
            End If
        End If


        ' rotate cuts the section at the current angle, then stressthroughstrain solves the depth.
        ' When rotation_freeze is set, this single pass is the result.
        rotate()
        stressthroughstrain()


        If rotation_freeze = False Then
            ' jumpbackward holds the last step taken, and 0 means no step yet. probj counts
            ' halvings and starts at 0 as a fresh local.
            jumpbackward = 0

            findNA_indicator = thetainitial - laterthetaforUMC()
            ' The loop runs while the halved difference is at least 0.05 degrees. A step is taken
            ' only when it is smaller than the previous step; otherwise probj grows. For example,
            ' after a step of 8 a new difference of 10 is too large, so probj becomes 1, and the
            ' step 5 is then taken.
            Do While Math.Abs(findNA_indicator / (2 ^ probj)) >= 0.05
                If ((Math.Abs(jumpbackward) > (Math.Abs(findNA_indicator / (2 ^ probj)))) Or jumpbackward = 0) Then


                    rotationtheta = rotationtheta + findNA_indicator / (2 ^ probj)
                    jumpbackward = findNA_indicator / (2 ^ probj)
                    stressthroughstrain()

                    ' Each accepted step reruns the depth solve at the new angle before the
                    ' difference is measured again.
                    findNA_indicator = thetainitial - laterthetaforUMC()

                Else
                    probj = probj + 1

                End If
                ' After ten halvings the step would be the difference divided by 1024. The search
                ' stops there, writes a warning with SNo_Global to Start.txbStatus, and keeps the
                ' last angle.
                If probj >= 10 Then
                    Start.txbStatus.AppendText(Environment.NewLine & "-->> WARNING.... Not Able to Converge for Case No " & SNo_Global)

                    GoTo ENDE
                End If

            Loop
        End If


ENDE:
    End Sub
    ''' <summary>
    ''' For the current rotationtheta, bisects NA between 0 and highNA. Each trial sums a stress
    ''' field that equals ECtemp at the top point (y = 0) and falls linearly to zero at NA, over
    ''' concrete strips and bars. The totals are scaled so their moment resultant matches ML and MT,
    ''' and the scaled axial force is compared with P. The results are Ptofind, MLtofind, MTtofind,
    ''' maxstrainforstress and the UMC* fields.
    ''' </summary>
    Sub stressthroughstrain()
        Dim i, rei As Integer
        Dim totprint, totSS, totr, SS, ss2, r, np, nt, area, area1, area2, At1, At2, eyy, r1, r2, vol1, vol2, vol, areaxr, arearr As Double
        Dim paymax, tempp As Decimal
        Dim outer, inner, origoutloc, originloc, origout, origin, conctopextrm, conctoptensely, conctopclosely, origoutltrnsfrmd, originltrnsfrmd, d, moment, momentfactoredtobemultiplied, momentfactored, areaconc As Double
        Dim s, NAtempja, NAtempja2, NAtempja3, stressreinf As Double

        Dim jaconc, reinfojt, reinfojt2, reinfoct, reinfoct2, reinfoyt, reinfoyt2, reinfoct3, reinfojt3, reinfacy, reinfacy2, osn, isn, area3, areamid, arearel, arearel2, areashift, MTyy, MTyy2, MTzz, MTzz2, areaxrrel, areaxr2rel, areayyrel, areayy2rel, areazzrel, areazz2rel As Double
        Dim momenttofind1, momenttofind2, straintoprint As Double
        Dim ic As Double


        Dim iter2 As Integer
        'Finding the steel slices and Concrete slices on the Compression side
        Dim minconc, minconcy, maxconc, lowNA, highNA, errorm, ECtemp, [error] As Double

        For i = 1 To coord(0, 0)
            minconc = Math.Min(coord(i, 2), minconc)
            maxconc = Math.Max(coord(i, 1), maxconc)
            minconcy = Math.Min(coord(i, 1), minconcy)
        Next

        ' These are the same bounds as in findnathroughstrain. The ic set here is replaced after
        ' rotate.
        maxconc = maxconc - minconcy
        ic = minconc
        lowNA = 0
        highNA = -(((maxconc ^ 2.0 + minconc ^ 2.0) ^ 0.5)) - 5
        NA = highNA

        ' rotate runs with NA at highNA, and the centroid and inertia fields read next are those
        ' that final_section_property leaves after this call.
        rotate()

        ' ybarang and xbarang stay fixed as the moment reference point for every trial. The UMC*
        ' copies keep these section properties, because each iterate call below reruns
        ' final_section_property.
        Dim ybarang As Double
        ybarang = Concrete_cgy

        Dim xbarang As Double
        xbarang = Concrete_cgx

        UMCCGX2 = Concrete_cgx
        UMCCGY = Concrete_cgy
        UMCILT = FinalILT
        UMCILL = FinalILL
        UMCITT = FinalITT

        Ptofind = 0


        ' Takes the lowest y of the rotated outline, starting from a large value so that negative
        ' values win. ic marks how deep the strips can carry area.
        minconc = 1000000000000.0
        For i = 1 To nextcoord(0, 0)
            minconc = Math.Min(nextcoord(i, 2), minconc)
        Next
        ic = minconc
        i = 0

        ' When m equals mdash, Ec is taken as Es/m; otherwise it is Ec_default. ECtemp holds the
        ' value used for the concrete strips.
        If m = mdash Then
            Ec = Es / m
        Else
            Ec = Ec_default
        End If


        ECtemp = Ec


        ' error starts above the 0.5 tolerance, so the loop runs at least once. iter2 makes the
        ' first trial use highNA itself and later trials use the midpoint.
        [error] = 5.0
        iter2 = 1

        Do While [error] > 0.5
            If iter2 = 1 Then
                NA = highNA
                iter2 = 0
            Else
                NA = lowNA + (highNA - lowNA) / 2
            End If
            ' Refreshes nextcoord and nextreinfcoord, cut at this trial NA, before the strips and
            ' bars are summed.
            iterate()

            'find slices
            Dim increment, sliceoutloc, sliceinloc, sliceout, slicein, conctoploc, slicearea, slicear, sliceoutltrnsfrmd, sliceinltrnsfrmd, dy, slicedtemp, d1, slicetoprint, sliceballoon, stresssum, ecc, myzz, mytemp, ytemp As Double

            ' All totals restart at zero on each trial, so only the current NA contributes.
            i = 0
            totprint = 0
            nt = 0
            np = 0
            totr = 0
            myzz = 0
            ytemp = 0
            MTyy = 0
            MTyy2 = 0
            totSS = 0

            ' The strip height is a thirtieth of the smaller of |NA| and |ic|. For example, NA
            ' -300 and ic -450 give an increment of 10 and strips from -10 down to the one whose
            ' lower edge is -300, which is 30 strips.
            increment = Math.Min(Math.Abs(NA / 30), Math.Abs(ic / 30))

            sliceoutloc = -1 * increment
            stresssum = 0

            Do While sliceoutloc >= NA

                ' A strip whose lower edge lies more than 0.5 below the lowest point carries no
                ' area. This happens when NA lies below the section.
                If sliceoutloc >= (ic - 0.5) Then
                    slicearea = sliceareaforstresscheck(increment, sliceoutloc)
                Else
                    slicearea = 0
                End If

                sliceout = sliceoutloc
                slicein = sliceoutloc + increment
                ' The normalised value |(NA - y)/NA| is 1 at y = 0 and 0 at y = NA; for example,
                ' NA -300 and y -150 give 0.5. The strip force is the mean of its two edge values
                ' times ECtemp, the area and 1000000.
                sliceoutltrnsfrmd = Math.Abs((1 / NA) * (NA - sliceout))
                sliceinltrnsfrmd = Math.Abs((1 / NA) * (NA - slicein))

                s = (ECtemp * sliceoutltrnsfrmd)
                ss2 = (ECtemp * sliceinltrnsfrmd)
                stresssum = slicearea * 1000000 * (s + ss2) / 2.0
                ' ecc is the offset of the strip centre from ybarang, and totr sums force times
                ' that offset.
                ecc = -1 * (ybarang - (sliceoutloc + increment / 2))
                totprint = totprint + stresssum
                sliceoutloc = sliceoutloc - increment


                totr = totr + stresssum * ecc
                ' dy is the same for every strip, so totSS equals totprint times xbarang - UMCCGX.
                dy = xbarang - UMCCGX
                totSS = totSS + stresssum * dy
            Loop

            For rei = 1 To nextreinfcoord(0, 0)
                ' For bars above NA, column 3 is the rotated y and column 2 the rotated x. Each
                ' force equals area times Ec times |mdash - 1| times the normalised value, and
                ' goes into nt.
                If nextreinfcoord(rei, 3) > NA Then
                    ' The bar area is phi/4 times the square of column 1.
                    Dim areareinfc As Double = (phi / 4) * nextreinfcoord(rei, 1) * nextreinfcoord(rei, 1)
                    sliceoutltrnsfrmd = Math.Abs((1 / NA) * (NA - nextreinfcoord(rei, 3)))
                    s = (Ec * mdash * sliceoutltrnsfrmd)
                    ss2 = (Ec * sliceoutltrnsfrmd)
                    stresssum = areareinfc * Math.Abs(s - ss2)
                    ecc = (-1 * (ybarang - nextreinfcoord(rei, 3)))
                    nt = nt + stresssum
                    myzz = myzz + stresssum * ecc
                    dy = xbarang - nextreinfcoord(rei, 2)
                    MTyy = MTyy + stresssum * dy
                End If

                ' Bars below NA use Ec times m, and their force goes into np, which is subtracted
                ' from the totals. A bar lying exactly at NA matches neither test and is left out.
                If nextreinfcoord(rei, 3) < NA Then
                    Dim areareinfc As Double = (phi / 4) * nextreinfcoord(rei, 1) * nextreinfcoord(rei, 1)
                    sliceoutltrnsfrmd = Math.Abs((1 / NA) * (NA - nextreinfcoord(rei, 3)))
                    s = (Ec * m * sliceoutltrnsfrmd)
                    stresssum = areareinfc * s
                    ecc = (-1 * (ybarang - nextreinfcoord(rei, 3)))
                    np = np + stresssum
                    ytemp = ytemp + stresssum * ecc
                    dy = xbarang - nextreinfcoord(rei, 2)
                    MTyy2 = MTyy2 + stresssum * dy
                End If


            Next


            ' Gives the net axial force and the two moments about the reference point, each
            ' divided by 1000.
            Ptofind = (nt + totprint - np) / 1000
            momenttofind1 = (myzz + totr - ytemp) / 1000
            momenttofind2 = (MTyy + totSS - MTyy2) / 1000

            ' errorm is the factor that makes the resultant of the computed moments equal that of
            ' ML and MT. Every force is linear in the top value, so scaling the whole field by
            ' errorm scales P and both moments alike. For example, computed moments 30 and 40
            ' (resultant 50) against ML 60 and MT 80 (resultant 100) give errorm 2.
            errorm = Math.Pow((Math.Pow(ML, 2) + Math.Pow(MT, 2)) / (Math.Pow((momenttofind1), 2) + Math.Pow((momenttofind2), 2)), 0.5)

            Ptofind = Ptofind * errorm
            momenttofind1 = momenttofind1 * errorm
            momenttofind2 = momenttofind2 * errorm

            ' In the bisection, a scaled force above P moves the deep bound up to NA, and a force
            ' below P moves the shallow bound down to NA. For example, bounds 0 and -100 give NA
            ' -50; if the force is too high, the bounds become 0 and -50 and the next NA is -25.
            If Ptofind > P Then

                highNA = NA

            End If
            If Ptofind < P Then
                lowNA = NA
            End If


            ' Runs when the bounds meet to 10 decimals without the force reaching the 0.5
            ' tolerance; the search ends here.
            If (Math.Round(lowNA, 10) = Math.Round(highNA, 10)) Then


                ' A tiny errorm means the applied moments are negligible beside the computed ones,
                ' and the case is handled as pure axial load. The factor becomes the value that
                ' gives P with a normalised value of 1 over all of Finalarea, using the same 1000
                ' and 1000000 factors as above. The moments are set to zero and NA to -10000.
                If errorm < 0.000001 Then

                    errorm = (P * 1000) / Finalarea / 1000000 / ECtemp

                    maxstrainforstress = errorm

                    MLtofind = 0.0
                    MTtofind = 0.0
                    NA = -10000
                    Exit Sub
                Else
                    ' Turns the moments back from the rotated frame by rotationtheta: ML = M1 cos
                    ' + M2 sin and MT = M1 sin - M2 cos.
                    MLtofind = momenttofind1 * Cos(rotationtheta * (phi / 180)) + momenttofind2 * Sin(rotationtheta * (phi / 180))
                    MTtofind = momenttofind1 * Sin(rotationtheta * (phi / 180)) - momenttofind2 * Cos(rotationtheta * (phi / 180))



                    maxstrainforstress = errorm

                    Exit Sub
                End If
            End If


            ' Only the axial mismatch decides convergence, because scaling has already matched the
            ' moments.
            [error] = Math.Abs(Ptofind - P)

        Loop

        MLtofind = momenttofind1 * Cos(rotationtheta * (phi / 180)) + momenttofind2 * Sin(rotationtheta * (phi / 180))
        MTtofind = momenttofind1 * Sin(rotationtheta * (phi / 180)) - momenttofind2 * Cos(rotationtheta * (phi / 180))


        maxstrainforstress = errorm
    End Sub
    ''' <summary>
    ''' Builds nextcoord, the part of the outline at or above NA, and nextreinfcoord, the bars. Both
    ''' are rotated by rotationtheta and shifted so the highest outline point sits at the origin.
    ''' The method then runs final_section_property and maps initialET and initialEL into the same
    ''' frame as eT and eL. Column 0 of nextcoord keeps the ReDim default of 0.
    ''' </summary>
    Sub rotate()


        Dim coordxi(5000), coordyi(5000), coordxf(500), coordyf(500), c, d, tempx, tempy, cg3maincordx, cg3maincordy, initorxypos, tempgama, tempcgitemp, maincrdx, maincrdy, tmpcgtoprint, dummy As Double

        ' ReDim clears both arrays, and row 0 column 0 holds the counts. The 50 spare rows leave
        ' room for the crossing points that the cut adds.
        ReDim nextcoord(coord(0, 0) + 50, 2)
        ReDim nextreinfcoord(reinfcoord(0, 0), 3)


        Dim beta As Double
        beta = rotationtheta
        Dim rotatey, gama, xybar As Double


        rotatey = NA
        gama = (beta * phi) / 180
        Dim xbippos_crdsngl, ybippos_crdsngl As Double
        Dim rang, rorigin, cordout, cordin, cordin2, origoutloc, originloc, originloc2 As Double
        Dim i, j As Integer
        ' Each point turns about the origin by gama: its radius times the cos and sin of its polar
        ' angle plus gama. Points on the x axis get the angle 0 or phi directly.
        For i = 1 To coord(0, 0)
            coordxi(i) = coord(i, 1)


            coordyi(i) = coord(i, 2)


            If coordyi(i) = 0 And coordxi(i) >= 0 Then
                rang = 0
            Else
                If coordyi(i) = 0 And coordxi(i) < 0 Then
                    rang = phi
                Else
                    rang = Math.Atan2(coordyi(i), coordxi(i))
                End If
            End If
            coordxf(i) = Math.Pow(((coordxi(i) ^ 2.0) + (coordyi(i) ^ 2.0)), 0.5) * Math.Cos(rang + gama)
            coordyf(i) = Math.Pow(((coordxi(i) ^ 2.0) + (coordyi(i) ^ 2.0)), 0.5) * Math.Sin(rang + gama)
        Next


        cg3maincordx = 0
        cg3maincordy = 0

        ' j ends at the last point whose rotated y equals the running maximum. The maximum starts
        ' at 0, so if every rotated y is negative, j stays 0 and the shift uses coordxf(0) and
        ' coordyf(0), both 0.
        For i = 1 To coord(0, 0)

            cg3maincordy = Math.Max(coordyf(i), cg3maincordy)
            If cg3maincordy = coordyf(i) Then
                j = i
            End If
        Next

        cg3maincordx = coordxf(j)
        cg3maincordy = coordyf(j)

        ' After the shift every point lies at or below y = 0, and j becomes the last point sitting
        ' exactly on the origin.
        For i = 1 To coord(0, 0)

            coordxf(i) = coordxf(i) - cg3maincordx
            coordyf(i) = coordyf(i) - cg3maincordy
            If coordxf(i) = 0 And coordyf(i) = 0 Then
                j = i
            End If

        Next

        ' The reorder starts the list at point j. With an outline whose last point repeats the
        ' first, j = n is the same point as 1, and the overlapping writes leave the list starting
        ' and ending at the origin. For example, with n = 5 and j = 3, positions 1 to 3 get points
        ' 3, 4, 5, and then positions 3 to 5 get points 1, 2, 3.
        If j = coord(0, 0) Then
            j = 1
        End If


        For i = j To coord(0, 0)
            coordxi(i - j + 1) = coordxf(i)
            coordyi(i - j + 1) = coordyf(i)
        Next

        For i = 1 To j
            coordxi(coord(0, 0) + i - j) = coordxf(i)


            coordyi(coord(0, 0) + i - j) = coordyf(i)


        Next
        j = 1


        ' Cuts the outline at rotatey. Points at or above the line are kept, and a point below it
        ' adds the crossing on each edge to a neighbour above it. For example, the edge from
        ' (0,-10) to (4,-2) cut at -6 gives x = 0 + 4*4/8 = 2. For i = 1 and i = n, the neighbours
        ' at index 0 and n+1 are still 0 here, that is, the origin.
        For i = 1 To coord(0, 0)
            If rotatey <= coordyi(i) Then
                nextcoord(j, 1) = coordxi(i)
                nextcoord(j, 2) = coordyi(i)
                j = j + 1
            End If
            ' The previous neighbour is above and the next is below, so the crossing lies on the
            ' edge back to i-1.
            If rotatey >= coordyi(i) And rotatey > coordyi(i + 1) And rotatey < coordyi(i - 1) Then
                cordout = coordxi(i)
                cordin = coordxi(i - 1)
                origoutloc = coordyi(i)
                originloc = coordyi(i - 1)
                nextcoord(j, 1) = cordout + (cordin - cordout) * (rotatey - origoutloc) / (originloc - origoutloc)


                nextcoord(j, 2) = rotatey
                j = j + 1
            End If
            ' The next neighbour is above and the previous is below, so the crossing lies on the
            ' edge to i+1.
            If rotatey >= coordyi(i) And rotatey < coordyi(i + 1) And rotatey > coordyi(i - 1) Then
                cordout = coordxi(i)
                cordin = coordxi(i + 1)
                origoutloc = coordyi(i)
                originloc = coordyi(i + 1)
                nextcoord(j, 1) = cordout + (cordin - cordout) * (rotatey - origoutloc) / (originloc - origoutloc)


                nextcoord(j, 2) = rotatey
                j = j + 1
            End If
            ' Both neighbours are above, so the point is a dip below the line and two crossings
            ' are added, the one toward i-1 first.
            If rotatey >= coordyi(i) And rotatey < coordyi(i + 1) And rotatey < coordyi(i - 1) Then
                cordout = coordxi(i)
                cordin = coordxi(i + 1)
                origoutloc = coordyi(i)
                originloc = coordyi(i + 1)
                cordin2 = coordxi(i - 1)
                originloc2 = coordyi(i - 1)
                nextcoord(j, 1) = cordout + (cordin2 - cordout) * (rotatey - origoutloc) / (originloc2 - origoutloc)
                nextcoord(j + 1, 1) = cordout + (cordin - cordout) * (rotatey - origoutloc) / (originloc - origoutloc)


                nextcoord(j, 2) = rotatey
                nextcoord(j + 1, 2) = rotatey
                j = j + 2

            End If
            ' All three points are below, so the previous output point is repeated as a
            ' zero-length edge along the cut.
            If coordyi(i) < rotatey And coordyi(i + 1) < rotatey And coordyi(i - 1) < rotatey Then
                nextcoord(j, 2) = nextcoord(j - 1, 2)
                nextcoord(j, 1) = nextcoord(j - 1, 1)
                j = j + 1
            End If
        Next
        nextcoord(0, 0) = j - 1


        ' Bars keep column 1 as it is, and their positions get the same rotation and shift as the
        ' outline, with no cut. coordxi and coordyi are reused here because the reordered outline
        ' is no longer needed.
        For i = 1 To reinfcoord(0, 0)
            nextreinfcoord(i, 1) = reinfcoord(i, 1)


            coordxi(i) = reinfcoord(i, 2)


            coordyi(i) = reinfcoord(i, 3)

            If coordyi(i) = 0 And coordxi(i) >= 0 Then
                rang = 0
            Else
                If coordyi(i) = 0 And coordxi(i) < 0 Then
                    rang = phi
                Else
                    rang = Math.Atan2(coordyi(i), coordxi(i))
                End If
            End If
            nextreinfcoord(i, 2) = Math.Pow(((coordxi(i) ^ 2.0) + (coordyi(i) ^ 2.0)), 0.5) * Math.Cos(rang + gama) - cg3maincordx
            nextreinfcoord(i, 3) = Math.Pow(((coordxi(i) ^ 2.0) + (coordyi(i) ^ 2.0)), 0.5) * Math.Sin(rang + gama) - cg3maincordy
        Next
        nextreinfcoord(0, 0) = reinfcoord(0, 0)
        final_section_property()

        ' initialET and initialEL are treated as an x, y point and mapped into the rotated,
        ' shifted frame to give eT and eL.
        coordxi(0) = initialET
        coordyi(0) = initialEL

        If coordyi(0) = 0 And coordxi(0) >= 0 Then
            rang = 0
        Else
            If coordyi(0) = 0 And coordxi(0) < 0 Then
                rang = phi
            Else
                rang = Math.Atan2(coordyi(0), coordxi(0))
            End If
        End If
        eT = Math.Pow(((coordxi(0) ^ 2.0) + (coordyi(0) ^ 2.0)), 0.5) * Math.Cos(rang + gama) - cg3maincordx
        eL = Math.Pow(((coordxi(0)) ^ 2.0 + (coordyi(0)) ^ 2.0), 0.5) * Math.Sin(rang + gama) - cg3maincordy

    End Sub
    ''' <summary>
    ''' Follows the same steps as rotate and also carries each point's column 0 tag into nextcoord
    ''' column 0. A crossing point gets tag 101 when either end of its edge has 101; otherwise it
    ''' keeps the ReDim default of 0.
    ''' </summary>
    Sub iterate()

        Dim coordxi(5000), coordyi(5000), coordxf(500), coordyf(500), c, d, rang, rorigin, tempx, tempy, cg3maincordx, cg3maincordy, initorxypos, tempgama, tempcgitemp, maincrdx, maincrdy, tmpcgtoprint, xbippos_crdsngl, ybippos_crdsngl, dummy As Double
        Dim beta, rotatey, gama As Double
        Dim cordout, cordin, cordin2, origoutloc, originloc, originloc2 As Double
        Dim tmporigoutlist(500), tmporiginlist(500), tmporigout, tmporigin As Double
        Dim i, j, db, ds, noi, n1, n2, tmpci, rec1, rec2, dbi, nos, dI, noiI, iter, nopdm, dscirf, noscirf As Integer

        ' i is still 0 here, so this copies coord(0,0), the count, into inicoord(0,0).
        inicoord(i, 0) = coord(i, 0)
        ReDim nextcoord(coord(0, 0) + 50, 2)
        ReDim nextreinfcoord(reinfcoord(0, 0), 3)

        beta = rotationtheta
        rotatey = NA

        gama = (beta * phi) / 180

        For i = 1 To coord(0, 0)
            tmporigoutlist(i) = coord(i, 0)

            coordxi(i) = coord(i, 1)


            coordyi(i) = coord(i, 2)


            If coordyi(i) = 0 And coordxi(i) >= 0 Then
                rang = 0
            Else
                If coordyi(i) = 0 And coordxi(i) < 0 Then
                    rang = phi
                Else
                    rang = Math.Atan2(coordyi(i), coordxi(i))
                End If
            End If
            ' tmporiginlist keeps the tags in input order, so the reorder below can read from it
            ' while rewriting tmporigoutlist.
            tmporiginlist(i) = tmporigoutlist(i)
            coordxf(i) = Math.Pow(((coordxi(i) ^ 2.0) + (coordyi(i) ^ 2.0)), 0.5) * Math.Cos(rang + gama)
            coordyf(i) = Math.Pow(((coordxi(i) ^ 2.0) + (coordyi(i) ^ 2.0)), 0.5) * Math.Sin(rang + gama)

        Next

        cg3maincordx = 0
        cg3maincordy = 0

        For i = 1 To coord(0, 0)

            cg3maincordy = Math.Max(coordyf(i), cg3maincordy)
            If cg3maincordy = coordyf(i) Then
                j = i
            End If
        Next

        cg3maincordx = coordxf(j)
        cg3maincordy = coordyf(j)

        For i = 1 To coord(0, 0)

            coordxf(i) = coordxf(i) - cg3maincordx
            coordyf(i) = coordyf(i) - cg3maincordy
            If coordxf(i) = 0 And coordyf(i) = 0 Then
                j = i
            End If

        Next

        If j = coord(0, 0) Then
            j = 1
        End If


        For i = j To coord(0, 0)
            ' Tags move with the same index mapping as the coordinates, so each tag stays with its
            ' point.
            tmporigoutlist(i - j + 1) = tmporiginlist(i)
            coordxi(i - j + 1) = coordxf(i)
            coordyi(i - j + 1) = coordyf(i)


        Next

        For i = 1 To j
            tmporigoutlist(coord(0, 0) + i - j) = tmporiginlist(i)
            coordxi(coord(0, 0) + i - j) = coordxf(i)
            coordyi(coord(0, 0) + i - j) = coordyf(i)


        Next


        j = 1


        For i = 1 To coord(0, 0)

            If rotatey <= coordyi(i) Then

                nextcoord(j, 0) = tmporigoutlist(i)
                nextcoord(j, 1) = coordxi(i)
                nextcoord(j, 2) = coordyi(i)

                j = j + 1

            End If
            If rotatey >= coordyi(i) And rotatey > coordyi(i + 1) And rotatey < coordyi(i - 1) Then
                cordout = coordxi(i)
                cordin = coordxi(i - 1)
                origoutloc = coordyi(i)
                originloc = coordyi(i - 1)
                If tmporigoutlist(i) = 101 Or tmporigoutlist(i - 1) = 101 Then
                    nextcoord(j, 0) = 101
                End If

                nextcoord(j, 1) = cordout + (cordin - cordout) * (rotatey - origoutloc) / (originloc - origoutloc)

                nextcoord(j, 2) = rotatey

                j = j + 1
            End If
            If rotatey >= coordyi(i) And rotatey < coordyi(i + 1) And rotatey > coordyi(i - 1) Then
                cordout = coordxi(i)
                cordin = coordxi(i + 1)
                origoutloc = coordyi(i)
                originloc = coordyi(i + 1)
                If tmporigoutlist(i) = 101 Or tmporigoutlist(i + 1) = 101 Then
                    nextcoord(j, 0) = 101
                End If

                nextcoord(j, 1) = cordout + (cordin - cordout) * (rotatey - origoutloc) / (originloc - origoutloc)


                nextcoord(j, 2) = rotatey
                j = j + 1
            End If
            If rotatey >= coordyi(i) And rotatey < coordyi(i + 1) And rotatey < coordyi(i - 1) Then
                cordout = coordxi(i)
                cordin = coordxi(i + 1)
                origoutloc = coordyi(i)
                originloc = coordyi(i + 1)
                cordin2 = coordxi(i - 1)
                originloc2 = coordyi(i - 1)
                If tmporigoutlist(i) = 101 Or tmporigoutlist(i - 1) = 101 Then
                    nextcoord(j, 0) = 101
                End If
                If tmporigoutlist(i) = 101 Or tmporigoutlist(i + 1) = 101 Then
                    nextcoord(j + 1, 0) = 101
                End If
                nextcoord(j, 1) = cordout + (cordin2 - cordout) * (rotatey - origoutloc) / (originloc2 - origoutloc)
                nextcoord(j + 1, 1) = cordout + (cordin - cordout) * (rotatey - origoutloc) / (originloc - origoutloc)


                nextcoord(j, 2) = rotatey
                nextcoord(j + 1, 2) = rotatey
                j = j + 2

            End If
            If coordyi(i) < rotatey And coordyi(i + 1) < rotatey And coordyi(i - 1) < rotatey Then
                ' A repeated point also copies the previous tag.
                nextcoord(j, 0) = nextcoord(j - 1, 0)
                nextcoord(j, 2) = nextcoord(j - 1, 2)
                nextcoord(j, 1) = nextcoord(j - 1, 1)
                j = j + 1
            End If

        Next
        nextcoord(0, 0) = j - 1


        For i = 1 To reinfcoord(0, 0)
            nextreinfcoord(i, 1) = reinfcoord(i, 1)


            coordxi(i) = reinfcoord(i, 2)


            coordyi(i) = reinfcoord(i, 3)

            If coordyi(i) = 0 And coordxi(i) >= 0 Then
                rang = 0
            Else
                If coordyi(i) = 0 And coordxi(i) < 0 Then
                    rang = phi
                Else
                    rang = Math.Atan2(coordyi(i), coordxi(i))
                End If
            End If
            nextreinfcoord(i, 2) = Math.Pow(((coordxi(i) ^ 2.0) + (coordyi(i) ^ 2.0)), 0.5) * Math.Cos(rang + gama) - cg3maincordx
            nextreinfcoord(i, 3) = Math.Pow(((coordxi(i) ^ 2.0) + (coordyi(i) ^ 2.0)), 0.5) * Math.Sin(rang + gama) - cg3maincordy
        Next
        nextreinfcoord(0, 0) = reinfcoord(0, 0)
        final_section_property()

        coordxi(0) = initialET
        coordyi(0) = initialEL

        If coordyi(0) = 0 And coordxi(0) >= 0 Then
            rang = 0
        Else
            If coordyi(0) = 0 And coordxi(0) < 0 Then
                rang = phi
            Else
                rang = Math.Atan2(coordyi(0), coordxi(0))
            End If
        End If
        eT = Math.Pow(((coordxi(0) ^ 2.0) + (coordyi(0) ^ 2.0)), 0.5) * Math.Cos(rang + gama) - cg3maincordx
        eL = Math.Pow(((coordxi(0)) ^ 2.0 + (coordyi(0)) ^ 2.0), 0.5) * Math.Sin(rang + gama) - cg3maincordy

    End Sub
    ''' <summary>
    ''' Repeats iterate's rotation, shift, reorder and tagged cut, but cuts 100 units below NA and
    ''' writes only temp_nextcoord. nextcoord, the bars, the section properties, eT and eL are left
    ''' unchanged.
    ''' </summary>
    Sub IRC_temp_iterate()


        Dim coordxi(500), coordyi(500), coordxf(500), coordyf(500), c, d, rang, rorigin, tempx, tempy, cg3maincordx, cg3maincordy, initorxypos, tempgama, tempcgitemp, maincrdx, maincrdy, tmpcgtoprint, xbippos_crdsngl, ybippos_crdsngl, dummy As Double
        Dim beta, rotatey, gama As Double
        Dim cordout, cordin, cordin2, origoutloc, originloc, originloc2 As Double
        Dim tmporigoutlist(500), tmporiginlist(500), tmporigout, tmporigin As Double
        ReDim temp_nextcoord(coord(0, 0) + 50, 2)
        Dim i, j, db, ds, noi, n1, n2, tmpci, rec1, rec2, dbi, nos, dI, noiI, iter, nopdm, dscirf, noscirf As Integer


        beta = rotationtheta

        ' The cut line is 100 below NA; for example, NA -250 gives -350.
        rotatey = NA - 100

        gama = (beta * phi) / 180

        For i = 1 To coord(0, 0)
            tmporigoutlist(i) = coord(i, 0)

            coordxi(i) = coord(i, 1)


            coordyi(i) = coord(i, 2)

            If coordyi(i) = 0 And coordxi(i) >= 0 Then
                rang = 0
            Else
                If coordyi(i) = 0 And coordxi(i) < 0 Then
                    rang = phi
                Else
                    rang = Math.Atan2(coordyi(i), coordxi(i))
                End If
            End If
            tmporiginlist(i) = tmporigoutlist(i)
            coordxf(i) = Math.Pow(((coordxi(i) ^ 2.0) + (coordyi(i) ^ 2.0)), 0.5) * Math.Cos(rang + gama)
            coordyf(i) = Math.Pow(((coordxi(i) ^ 2.0) + (coordyi(i) ^ 2.0)), 0.5) * Math.Sin(rang + gama)
        Next

        cg3maincordx = 0
        cg3maincordy = 0

        For i = 1 To coord(0, 0)

            cg3maincordy = Math.Max(coordyf(i), cg3maincordy)
            If cg3maincordy = coordyf(i) Then
                j = i
            End If
        Next

        cg3maincordx = coordxf(j)
        cg3maincordy = coordyf(j)
        For i = 1 To coord(0, 0)

            coordxf(i) = coordxf(i) - cg3maincordx
            coordyf(i) = coordyf(i) - cg3maincordy
            If coordxf(i) = 0 And coordyf(i) = 0 Then
                j = i
            End If

        Next

        If j = coord(0, 0) Then
            j = 1
        End If


        For i = j To coord(0, 0)
            tmporigoutlist(i - j + 1) = tmporiginlist(i)
            coordxi(i - j + 1) = coordxf(i)
            coordyi(i - j + 1) = coordyf(i)


        Next

        For i = 1 To j
            tmporigoutlist(coord(0, 0) + i - j) = tmporiginlist(i)
            coordxi(coord(0, 0) + i - j) = coordxf(i)
            coordyi(coord(0, 0) + i - j) = coordyf(i)


        Next

        j = 1


        For i = 1 To coord(0, 0)

            If rotatey <= coordyi(i) Then

                temp_nextcoord(j, 0) = tmporigoutlist(i)
                temp_nextcoord(j, 1) = coordxi(i)
                temp_nextcoord(j, 2) = coordyi(i)

                j = j + 1

            End If
            If rotatey >= coordyi(i) And rotatey > coordyi(i + 1) And rotatey < coordyi(i - 1) Then
                cordout = coordxi(i)
                cordin = coordxi(i - 1)
                origoutloc = coordyi(i)
                originloc = coordyi(i - 1)
                If tmporigoutlist(i) = 101 Or tmporigoutlist(i - 1) = 101 Then
                    temp_nextcoord(j, 0) = 101
                End If

                temp_nextcoord(j, 1) = cordout + (cordin - cordout) * (rotatey - origoutloc) / (originloc - origoutloc)

                temp_nextcoord(j, 2) = rotatey

                j = j + 1
            End If
            If rotatey >= coordyi(i) And rotatey < coordyi(i + 1) And rotatey > coordyi(i - 1) Then
                cordout = coordxi(i)
                cordin = coordxi(i + 1)
                origoutloc = coordyi(i)
                originloc = coordyi(i + 1)
                If tmporigoutlist(i) = 101 Or tmporigoutlist(i + 1) = 101 Then
                    temp_nextcoord(j, 0) = 101
                End If

                temp_nextcoord(j, 1) = cordout + (cordin - cordout) * (rotatey - origoutloc) / (originloc - origoutloc)


                temp_nextcoord(j, 2) = rotatey
                j = j + 1
            End If
            If rotatey >= coordyi(i) And rotatey < coordyi(i + 1) And rotatey < coordyi(i - 1) Then
                cordout = coordxi(i)
                cordin = coordxi(i + 1)
                origoutloc = coordyi(i)
                originloc = coordyi(i + 1)
                cordin2 = coordxi(i - 1)
                originloc2 = coordyi(i - 1)
                If tmporigoutlist(i) = 101 Or tmporigoutlist(i - 1) = 101 Then
                    temp_nextcoord(j, 0) = 101
                End If
                If tmporigoutlist(i) = 101 Or tmporigoutlist(i + 1) = 101 Then
                    temp_nextcoord(j + 1, 0) = 101
                End If
                temp_nextcoord(j, 1) = cordout + (cordin2 - cordout) * (rotatey - origoutloc) / (originloc2 - origoutloc)
                temp_nextcoord(j + 1, 1) = cordout + (cordin - cordout) * (rotatey - origoutloc) / (originloc - origoutloc)


                temp_nextcoord(j, 2) = rotatey
                temp_nextcoord(j + 1, 2) = rotatey
                j = j + 2

            End If
            If coordyi(i) < rotatey And coordyi(i + 1) < rotatey And coordyi(i - 1) < rotatey Then
                temp_nextcoord(j, 0) = temp_nextcoord(j - 1, 0)
                temp_nextcoord(j, 2) = temp_nextcoord(j - 1, 2)
                temp_nextcoord(j, 1) = temp_nextcoord(j - 1, 1)
                j = j + 1
            End If


        Next
        ' temp_nextcoord(0,0) takes the count of points written, including repeats and crossings.
        temp_nextcoord(0, 0) = j - 1

    End Sub
End Class
