' Computes the area, centroid and second moments (about two axes, plus the product term) of a
' polygon with circular bars added as weighted areas, and derives strain, eccentricity and angle
' values from the results. initial_section_property reads coord and reinfcoord, weights every bar
' by (m - 1), and stores display areas, CGX/CGY, ILL/ITT/ILT and the initial eccentricities.
' final_section_property reads nextcoord and nextreinfcoord, weights bars by m or (mdash - 1)
' depending on their side of NA, and writes the Final* fields. stressstrainold, latertheta and
' thetadifference read those Final* fields, so final_section_property must run before them.
Partial Public Class BIAX
    Inherits Form

    ''' <summary>
    ''' Integrates the polygon edge by edge about the original axes, adds the weighted bars, then
    ''' moves every inertia to the combined centroid.
    ''' </summary>
    Sub final_section_property()
        Dim ILLgross, ITTgross, ILTgross, ILTconc, CGXsum, CGYsum, Area As Double
        Dim inct As Integer
        Dim xseg, yseg, xhead, yseghead, mom2Y, mom2YY, mom2X, mom2XX As Double
        Dim xair As Double
        Dim MOIXC, MOIYX As Double
        Dim areareinf, areag, ILTreinf As Double
        Dim cgxconc, cgyconc, cgxreinf, cgyreinf, cgxgross, cgygross, momxgross, momygross As Double

        Dim diameter, reinfy, reinfx, newcond As Double

        ' Row 0 of nextcoord holds the count and rows 1..n hold the points, so each array spans
        ' 0..n; index 0 is never filled and stays 0.
        Dim xcoordm(nextcoord(0, 0)), ycoordm(nextcoord(0, 0)) As Double
        Dim diameterm(nextreinfcoord(0, 0)), reinfym(nextreinfcoord(0, 0)), reinfxm(nextreinfcoord(0, 0)) As Double
        Dim AreaInv As Double
        For inct = 1 To nextcoord(0, 0)
            xcoordm(inct) = nextcoord(inct, 1)
            ycoordm(inct) = nextcoord(inct, 2)
        Next inct

        For inct = 1 To nextreinfcoord(0, 0)
            diameterm(inct) = nextreinfcoord(inct, 1)
            reinfxm(inct) = nextreinfcoord(inct, 2)
            reinfym(inct) = nextreinfcoord(inct, 3)
        Next inct

        inct = 0
        Area = 0
        CGXsum = 0
        CGYsum = 0
        MOIXC = 0
        MOIYX = 0
        ILTconc = 0

        ' Starting at 0 includes an edge from index 0, which is (0,0), to the first vertex.
        For inct = 0 To nextcoord(0, 0) - 1
            xseg = (xcoordm(inct + 1)) - (xcoordm(inct))
            yseg = (ycoordm(inct + 1)) - (ycoordm(inct))
            yseghead = (ycoordm(inct + 1)) + (ycoordm(inct))
            xhead = (xcoordm(inct + 1)) + (xcoordm(inct))
            xair = xcoordm(inct + 1) * ycoordm(inct) - ycoordm(inct + 1) * xcoordm(inct)

            ' Trapezoid sum, signed: clockwise vertices (with y up) give a positive area; unit
            ' square (0,0),(0,1),(1,1),(1,0),(0,0) gives 1.
            Area = Area + ((xseg * yseghead) / 2)
            ' A vertical edge adds nothing to an integral taken along x, so its factor is 0 and
            ' there is no division by zero.
            If (xcoordm(inct + 1) = xcoordm(inct)) Then
                AreaInv = 0
            Else
                AreaInv = 1 / xseg
            End If
            ' CGYsum sums the integral of y²/2 dx, the first moment about the x axis (0.5 for the
            ' unit square); CGXsum sums x²/2 dy, which comes out negative for clockwise input.
            CGYsum = CGYsum + ((xseg / 2) * (((ycoordm(inct)) ^ 2) + (yseg * ((ycoordm(inct)) + (yseg / 3)))))
            CGXsum = CGXsum + ((yseg / 2) * (((xcoordm(inct)) ^ 2) + (xseg * ((xcoordm(inct)) + (xseg / 3)))))

            ' Each edge adds the integral of y³/3 dx, written as a strip term plus a triangle
            ' about its own centroid shifted by the parallel axis rule; the unit square gives 1/3.
            MOIYX = MOIYX + (xseg * ((((ycoordm(inct)) ^ 3) / 3) + (((yseg) ^ 3) / 36) + ((yseg / 2) * (((ycoordm(inct)) + (yseg / 3)) ^ 2))))
            MOIXC = MOIXC + (yseg * ((((xcoordm(inct)) ^ 3) / 3) + (((xseg) ^ 3) / 36) + ((xseg / 2) * (((xcoordm(inct)) + (xseg / 3)) ^ 2))))


            ' Product of inertia about the original axes; for the unit square only the top edge
            ' contributes, giving xair² · xhead / 4 = 1/4.
            ILTconc = ILTconc + ((((yseg ^ 2 * xhead * (xcoordm(inct + 1) ^ 2 + xcoordm(inct) ^ 2)) / 8) + (((yseg * xair * (xcoordm(inct + 1) ^ 2 + (xcoordm(inct + 1) * xcoordm(inct)) + xcoordm(inct) ^ 2)) / 3)) + (((xair ^ 2) * xhead) / 4)) * AreaInv)

        Next inct
        ' Flips the x-based sums to match the sign that the y-based sums have for clockwise input.
        CGXsum = (CGXsum * -1)
        MOIXC = (MOIXC * -1)

        'Calculations to find the gross section properties
        '-------------------------------------------------------------------
        areareinf = 0
        mom2YY = 0
        mom2XX = 0
        ILTreinf = 0
        mom2X = 0
        mom2Y = 0

        For inct = 1 To nextreinfcoord(0, 0)
            reinfx = reinfxm(inct)
            reinfy = reinfym(inct)
            ' The stored diameter is scaled by 1/1000 before use, so 16 becomes 0.016.
            diameter = diameterm(inct) / 1000
            newcond = 0.25 * phi * (((diameter) ^ 2))
            ' The two conditions are complementary, so each bar is counted once: weight m below
            ' NA, and (mdash - 1) at or above it.
            If reinfy < NA Then
                mom2X = mom2X + m * newcond * reinfy
                mom2Y = mom2Y + m * newcond * reinfx
                areareinf = areareinf + ((m * newcond))

                ' Each bar adds its own-axis term phi·d⁴/64 plus area times distance squared, all
                ' about the original axes.
                mom2YY = mom2YY + (m * phi * (diameter) ^ 4 / 64) + ((m * newcond) * (reinfy) ^ 2)
                mom2XX = mom2XX + (m * phi * (diameter) ^ 4 / 64) + ((m * newcond) * (reinfx) ^ 2)
                ILTreinf = ILTreinf + m * newcond * reinfx * reinfy

            End If
            If reinfy >= NA Then
                mom2X = mom2X + (mdash - 1) * newcond * reinfy
                mom2Y = mom2Y + (mdash - 1) * newcond * reinfx
                areareinf = areareinf + (((mdash - 1) * newcond))

                mom2YY = mom2YY + ((mdash - 1) * phi * (diameter) ^ 4 / 64) + ((mdash - 1) * newcond) * (reinfy) ^ 2
                mom2XX = mom2XX + ((mdash - 1) * phi * (diameter) ^ 4 / 64) + ((mdash - 1) * newcond) * (reinfx) ^ 2
                ILTreinf = ILTreinf + (mdash - 1) * newcond * reinfx * reinfy
            End If
        Next inct

        ' With no bars, the bar centroid is taken at the origin and the later shifts multiply it
        ' by zero area.
        If areareinf = 0 Then
            cgyreinf = 0
            cgxreinf = 0
        Else
            cgyreinf = mom2X / areareinf
            cgxreinf = mom2Y / areareinf
        End If

        'Calculations to find the CG of concrete
        '-------------------------------------------------------------------
        cgxconc = CGXsum / Area
        ' A zero Area makes these Double divisions give infinity or NaN instead of raising an
        ' error.
        cgyconc = CGYsum / Area
        '-------------------------------------------------------------------

        MOIYX = MOIYX - Area * cgyconc ^ 2
        ' These subtractions move each inertia from the original axes to the part's own centroid;
        ' for the unit square, 1/3 − 1·0.5² = 1/12.
        MOIXC = MOIXC - Area * cgxconc ^ 2
        ILTconc = ILTconc - Area * cgxconc * cgyconc
        mom2YY = mom2YY - areareinf * cgyreinf ^ 2
        mom2XX = mom2XX - areareinf * cgxreinf ^ 2
        ILTreinf = ILTreinf - areareinf * cgyreinf * cgxreinf

        ' Combined centroid from summed first moments; concrete area 1 with CGYsum 0.5, plus a bar
        ' of weighted area 0.01 at y = 0.1, gives 0.501 / 1.01 ≈ 0.496.
        areag = areareinf + Area
        momxgross = mom2X + CGYsum
        momygross = mom2Y + CGXsum
        cgygross = momxgross / areag
        cgxgross = momygross / areag

        ' Parallel axis terms move both parts back onto the combined centroid before they are
        ' added.
        MOIYX = MOIYX + Area * (cgygross - cgyconc) ^ 2
        MOIXC = MOIXC + Area * (cgxgross - cgxconc) ^ 2
        ILTconc = ILTconc + Area * (cgygross - cgyconc) * (cgxgross - cgxconc)
        mom2YY = mom2YY + areareinf * (cgygross - cgyreinf) ^ 2
        mom2XX = mom2XX + areareinf * (cgxgross - cgxreinf) ^ 2
        ILTreinf = ILTreinf + areareinf * (cgxgross - cgxreinf) * (cgygross - cgyreinf)

        ' ILL collects the y-squared terms and ITT the x-squared terms.
        ILLgross = mom2YY + MOIYX
        ITTgross = mom2XX + MOIXC
        ILTgross = ILTreinf + ILTconc

        ' These fields are the only outputs; the helper functions below read the Final* values.
        Concrete_cgx = cgxconc
        Concrete_cgy = cgyconc
        Concrete_area = Area
        Finalarea = areag
        Finalcgx = cgxgross
        Finalcgy = cgygross
        FinalILL = ILLgross
        FinalITT = ITTgross
        FinalILT = ILTgross

    End Sub
    ''' <summary>
    ''' Same integration as final_section_property, but over coord and reinfcoord, with every bar
    ''' weighted by (m - 1) whatever its position.
    ''' </summary>
    Sub initial_section_property()

        Dim ILLgross, ITTgross, ILTgross, ILTconc, CGXsum, CGYsum, Area As Double
        Dim inct As Integer
        Dim xseg, yseg, xhead, yseghead, mom2Y, mom2YY, mom2X, mom2XX As Double
        Dim xair As Double
        Dim MOIXC, MOIYX As Double
        Dim areareinf, areag, ILTreinf As Double
        Dim cgxconc, cgyconc, cgxreinf, cgyreinf, cgxgross, cgygross, momxgross, momygross As Double

        Dim diameter, reinfy, reinfx, newcond As Double

        Dim xcoordm(coord(0, 0)), ycoordm(coord(0, 0)) As Double
        Dim diameterm(reinfcoord(0, 0)), reinfym(reinfcoord(0, 0)), reinfxm(reinfcoord(0, 0)) As Double
        Dim AreaInv As Double

        For inct = 1 To coord(0, 0)
            xcoordm(inct) = coord(inct, 1)
            ycoordm(inct) = coord(inct, 2)
        Next inct

        For inct = 1 To reinfcoord(0, 0)
            diameterm(inct) = reinfcoord(inct, 1)
            reinfxm(inct) = reinfcoord(inct, 2)
            reinfym(inct) = reinfcoord(inct, 3)
        Next inct

        inct = 0
        Area = 0
        CGXsum = 0
        CGYsum = 0
        MOIXC = 0
        MOIYX = 0
        ILTconc = 0

        ' Starting at 1 uses only stored vertices, so the sums enclose the polygon only if the
        ' list ends by repeating its first point.
        For inct = 1 To coord(0, 0) - 1
            xseg = (xcoordm(inct + 1)) - (xcoordm(inct))
            yseg = (ycoordm(inct + 1)) - (ycoordm(inct))
            yseghead = (ycoordm(inct + 1)) + (ycoordm(inct))
            xhead = (xcoordm(inct + 1)) + (xcoordm(inct))
            xair = xcoordm(inct + 1) * ycoordm(inct) - ycoordm(inct + 1) * xcoordm(inct)

            Area = Area + ((xseg * yseghead) / 2)
            If (xcoordm(inct + 1) = xcoordm(inct)) Then
                AreaInv = 0
            Else
                AreaInv = 1 / xseg
            End If
            CGYsum = CGYsum + ((xseg / 2) * (((ycoordm(inct)) ^ 2) + (yseg * ((ycoordm(inct)) + (yseg / 3)))))
            CGXsum = CGXsum + ((yseg / 2) * (((xcoordm(inct)) ^ 2) + (xseg * ((xcoordm(inct)) + (xseg / 3)))))

            MOIYX = MOIYX + (xseg * ((((ycoordm(inct)) ^ 3) / 3) + (((yseg) ^ 3) / 36) + ((yseg / 2) * (((ycoordm(inct)) + (yseg / 3)) ^ 2))))
            MOIXC = MOIXC + (yseg * ((((xcoordm(inct)) ^ 3) / 3) + (((xseg) ^ 3) / 36) + ((xseg / 2) * (((xcoordm(inct)) + (xseg / 3)) ^ 2))))

            ILTconc = ILTconc + ((((yseg ^ 2 * xhead * (xcoordm(inct + 1) ^ 2 + xcoordm(inct) ^ 2)) / 8) + (((yseg * xair * (xcoordm(inct + 1) ^ 2 + (xcoordm(inct + 1) * xcoordm(inct)) + xcoordm(inct) ^ 2)) / 3)) + (((xair ^ 2) * xhead) / 4)) * AreaInv)

        Next inct
        CGXsum = (CGXsum * -1)
        MOIXC = (MOIXC * -1)

        ' Polygon area alone, captured before bars are added.
        sectareafordisp = Area

        areareinf = 0
        mom2YY = 0
        mom2XX = 0
        ILTreinf = 0
        mom2X = 0
        mom2Y = 0
        reinfareafordisp = 0

        For inct = 1 To reinfcoord(0, 0)
            reinfx = reinfxm(inct)
            reinfy = reinfym(inct)
            diameter = diameterm(inct) / 1000
            newcond = 0.25 * phi * (((diameter) ^ 2))
            ' Unweighted bar area total, kept separately from the weighted areareinf.
            reinfareafordisp = reinfareafordisp + newcond
            mom2X = mom2X + (m - 1) * newcond * reinfy
            mom2Y = mom2Y + (m - 1) * newcond * reinfx
            areareinf = areareinf + (((m - 1) * newcond))

            mom2YY = mom2YY + ((m - 1) * phi * (diameter) ^ 4 / 64) + ((m - 1) * newcond) * (reinfy) ^ 2
            mom2XX = mom2XX + ((m - 1) * phi * (diameter) ^ 4 / 64) + ((m - 1) * newcond) * (reinfx) ^ 2
            ILTreinf = ILTreinf + (m - 1) * newcond * reinfx * reinfy

        Next inct

        ' With no bars, or with m = 1, areareinf is 0, so the bar centroid is taken at the origin
        ' and the bars add nothing to the gross inertias.
        If areareinf = 0 Then
            cgyreinf = 0
            cgxreinf = 0
        Else
            cgyreinf = mom2X / areareinf
            cgxreinf = mom2Y / areareinf
        End If
        cgxconc = CGXsum / Area
        cgyconc = CGYsum / Area

        MOIYX = MOIYX - Area * cgyconc ^ 2
        MOIXC = MOIXC - Area * cgxconc ^ 2
        ILTconc = ILTconc - Area * cgxconc * cgyconc
        mom2YY = mom2YY - areareinf * cgyreinf ^ 2
        mom2XX = mom2XX - areareinf * cgxreinf ^ 2
        ILTreinf = ILTreinf - areareinf * cgyreinf * cgxreinf

        areag = areareinf + Area
        momxgross = mom2X + CGYsum
        momygross = mom2Y + CGXsum
        cgygross = momxgross / areag 'Gross section CGY from original axis
        cgxgross = momygross / areag 'Gross section CGX from original axis

        MOIYX = MOIYX + Area * (cgygross - cgyconc) ^ 2
        MOIXC = MOIXC + Area * (cgxgross - cgxconc) ^ 2
        ILTconc = ILTconc + Area * (cgygross - cgyconc) * (cgxgross - cgxconc)
        mom2YY = mom2YY + areareinf * (cgygross - cgyreinf) ^ 2
        mom2XX = mom2XX + areareinf * (cgxgross - cgxreinf) ^ 2
        ILTreinf = ILTreinf + areareinf * (cgxgross - cgxreinf) * (cgygross - cgyreinf)

        ILLgross = mom2YY + MOIYX
        ITTgross = mom2XX + MOIXC
        ILTgross = ILTreinf + ILTconc

        Sectionarea = areag 'Gross section area
        CGX = cgxgross 'Gross section CGX (in original units)
        CGY = cgygross 'Gross section CGY (in original units)
        ILL = ILLgross
        ITT = ITTgross
        ILT = ILTgross

        MOI_Ixx_Conc_For_Output = MOIYX 'Concrete MOIxx (in original units)
        MOI_Iyy_Conc_For_Output = MOIXC 'Concrete MOIyy (in original units)
        MOI_Ixx_Gross_For_Output = ILLgross 'Gross section MOIxx (in original units)
        MOI_Iyy_Gross_For_Output = ITTgross 'Gross section MOIyy (in original units)
        ' Offsets the combined centroid by MT / P and ML / P; this relies on CGX and CGY set just
        ' above.
        initialET = CGX + MT / P
        initialEL = CGY + ML / P

    End Sub
    ''' <summary>
    ''' Ignores x; the value falls linearly with y from maxstrainforstress at y = 0 to zero at y =
    ''' NA, so NA = 0.2 and y = 0.1 give half.
    ''' </summary>
    Function stressstrain(x, y)
        Dim ans As Object

        ' An NA below −1000 returns the full value at every point.
        If NA < -1000 Then
            ans = maxstrainforstress
            Return ans
        Else
            ans = maxstrainforstress * (NA - y) / NA
            Return ans
        End If
    End Function
    ''' <summary>
    ''' Returns P / Area plus two bending terms, scaled by 0.001; each bending term uses P times an
    ''' eccentricity offset from the final centroid, corrected for FinalILT.
    ''' </summary>
    Function stressstrainold(x, y)
        Dim ans As Object
        Dim Area As Double
        Area = Finalarea
        ' Writes the shared fields eTd and eLd as a side effect.
        eTd = Finalcgx
        eLd = Finalcgy
        ans = 0.001 * (((P / Area) + ((((P) * (eL - eLd) - (P) * (eT - eTd) * (FinalILT / FinalITT))) / (FinalILL - ((FinalILT) ^ 2 / FinalITT))) * (y - eLd)) + ((((P) * (eT - eTd) - (P) * (eL - eLd) * (FinalILT / FinalILL))) / (FinalITT - ((FinalILT) ^ 2 / FinalILL))) * (x - eTd))
        Return ans

    End Function
    ''' <summary>
    ''' Uses the eccentricity offsets from the final centroid, so final_section_property must run
    ''' first.
    ''' </summary>
    Function thetadifference()
        Dim difference As Object
        Dim MTd, MLd As Double
        MTd = eT - Finalcgx
        MLd = eL - Finalcgy
        ' With MLd = 0 and MTd > 0, Atan2 gives 0 and the result is 90 for any phi.
        difference = 90 - (180 / phi) * Math.Atan2(MLd, MTd)
        Return difference

    End Function
    Function initialtheta()
        Dim theta As Object
        Dim MTd, MLd As Double

        MTd = MT
        MLd = ML
        ' Math.Atan2(0, 0) returns 0, so MT = ML = 0 gives 90.
        theta = 90 - (180 / phi) * Math.Atan2(MLd, MTd)
        Return theta
    End Function
    'Function for calculating theta for UMC
    Function laterthetaforUMC()
        Dim laterfound As Object
        Dim MTd, MLd As Double

        ' The operands are swapped relative to the other angle functions, and 90 is not subtracted
        ' below.
        MTd = MLtofind
        MLd = MTtofind
        ' Both zero falls back to the angle from MT and ML.
        If MTd = 0 And MLd = 0 Then
            laterfound = initialtheta()
        Else
            laterfound = (180 / phi) * Math.Atan2(MLd, MTd)
        End If

        Return laterfound
    End Function
    Function latertheta()
        Dim laterfound As Object
        Dim MTd, MLd As Double

        ' Weights the offsets by the final inertias so FinalILT enters; with FinalILT = 0 they
        ' reduce to offset times FinalILL and offset times FinalITT.
        MTd = (eT - Finalcgx) * FinalILL - (eL - Finalcgy) * FinalILT
        MLd = (eL - Finalcgy) * FinalITT - (eT - Finalcgx) * FinalILT
        laterfound = 90 - (180 / phi) * Math.Atan2(MLd, MTd)
        Return laterfound
    End Function
    'Basic function for finding the area of a circle (To avoid confusion)
    Function circlearea(ByVal d)
        ' Same expression as the bar area in the property routines, but without the 1/1000 scaling
        ' of d.
        circlearea = ((phi) * (d ^ 2)) / 4
    End Function

End Class
