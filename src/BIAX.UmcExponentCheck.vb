' Runs a biaxial interaction check for each load case listed in the workbook. It reads a lookup
' table and the case loads from sheet1, then for each case works out an axial capacity and moment
' capacities about both axes and combines them into a utilisation sum. The capacity work is done
' by other routines of the class, which share fields: NA, P, ML, MT and rotationtheta are set
' before initial_section_property and iterate run, and findnathroughstrainforUMC leaves its
' results in MTtofind, MLtofind and lever_arm. Results go into the UMC2result arrays and, when
' Outputyesno is "Yes", into one column per case on sheet2.
Imports Microsoft.Office.Interop.Excel
Imports System.Math
Imports Newtonsoft.Json

Partial Public Class BIAX
    Inherits System.Windows.Forms.Form

    'Declarations

    Sub UMC2calculationstart()

        Dim ILL As Double
        Dim IMT As Double
        Dim ITT As Double
        Dim an_value As Double

        Dim ii As Integer
        Dim j As Integer
        ' These arrays hold indices 0 to 10. Element 0 of the strain array gets the row count and
        ' rows go into 1 onward, so the table can have at most 10 rows.
        Dim ULS_strain_in_compreinfs() As Double
        Dim ULS_stress_in_compreinfs() As Double
        ReDim ULS_strain_in_compreinfs(10)
        ReDim ULS_stress_in_compreinfs(10)

        Call input_UMC_stress_strain_curves()

        Dim ppuan_Startrow As Integer
        Dim ppuan_Startcolumn As Integer
        Dim output_Startrow As Integer
        Dim output_Startcolumn As Integer
        Dim input_Startrow As Integer
        Dim input_Startcolumn As Integer
        Dim R As Integer

        ' The output anchor is found once, before the loop. Each case then writes to the column at
        ' this offset plus the case index R.
        output_Startrow = oXl.Sheets(sheet2).Range("SDPBi_UMC2Output").Row
        output_Startcolumn = oXl.Sheets(sheet2).Range("SDPBi_UMC2Output").Column

        Dim temp As Object

        Dim NA_min As Double
        Dim NA_max As Double
        Dim diff_depth As Double
        Dim topcompreinflayerdepth As Double

        Dim output_printing_status As Boolean

        With oXl.Sheets(sheet1)
            ppuan_Startrow = .Range("SDPBi_ppuan").Row
            ppuan_Startcolumn = .Range("SDPBi_ppuan").Column

            input_Startrow = .Range("SDPBi_UMCCheckstart").Row
            input_Startcolumn = .Range("SDPBi_UMCCheckstart").Column

            ' The table is read until the cell to the left of the strain column is zero or empty.
            ' That column acts as a marker and its value is not stored.
            j = 0
            temp = .Cells(ppuan_Startrow + j, ppuan_Startcolumn - 1).Value
            Do While temp <> 0
                ULS_strain_in_compreinfs(j + 1) = .Cells(ppuan_Startrow + j, ppuan_Startcolumn).Value
                ULS_stress_in_compreinfs(j + 1) = .Cells(ppuan_Startrow + j, ppuan_Startcolumn + 1).Value
                j += 1
                temp = .Cells(ppuan_Startrow + j, ppuan_Startcolumn - 1).Value
            Loop
            ULS_strain_in_compreinfs(0) = j

            ' This pass only counts the load cases, stopping at the first zero or empty cell. The
            ' count sizes the arrays before the loads are read.
            j = 0
            temp = .Cells(input_Startrow + j, input_Startcolumn).Value
            Do While temp <> 0
                j = j + 1
                temp = .Cells(input_Startrow + j, input_Startcolumn).Value
            Loop

            maxcasenos(3) = j

            ' Arrays are sized to the case count and filled from index 1, so element 0 is unused.
            ReDim PUMC(j), MLUMC(j), MTUMC(j)
            ReDim UMC2resultP(j), UMC2resultMLU(j), UMC2resultMTU(j), UMC2resultan(j)
            For R = 0 To maxcasenos(3) - 1
                PUMC(R + 1) = .Cells(input_Startrow + R, input_Startcolumn + 1).Value
                MLUMC(R + 1) = .Cells(input_Startrow + R, input_Startcolumn + 2).Value
                MTUMC(R + 1) = .Cells(input_Startrow + R, input_Startcolumn + 3).Value
                ' A zero P or ML becomes 0.0001, which keeps the later P / ITT and sign handling
                ' away from exact zero. MT is not adjusted and can stay 0.
                If PUMC(R + 1) = 0 Then
                    PUMC(R + 1) = 0.0001
                End If
                If MLUMC(R + 1) = 0 Then
                    MLUMC(R + 1) = 0.0001
                End If
            Next
        End With

        output_printing_status = True

        '---- find depth of top compreinf layer
        'below assuming all x coords are same, else the depth of no importance
        For j = 1 To CInt(coord(0, 0))
            ' NA_min, NA_max and diff_depth start at 0, so the origin is always part of these
            ' minima and maxima. NA_max minus diff_depth is the span of coordinate column 1
            ' including 0.
            NA_min = Min(coord(j, 2), NA_min)
            NA_max = Max(coord(j, 1), NA_max)
            diff_depth = Min(coord(j, 1), diff_depth)
        Next
        NA_max = NA_max - diff_depth
        ' The start depth is minus the diagonal of the two extents, moved down by 5 more. For
        ' example, extents 300 and 400 give -500, then -505.
        topcompreinflayerdepth = -1 * ((NA_max ^ 2 + NA_min ^ 2) ^ 0.5)
        topcompreinflayerdepth = topcompreinflayerdepth - 5.0#


        For R = 0 To maxcasenos(3) - 1

            ' SNo_Global, P, MT and ML are shared fields read by the routines called below, so
            ' they must be set before those calls.
            SNo_Global = R + 1

            P = PUMC(SNo_Global)
            MT = MTUMC(SNo_Global)
            ML = MLUMC(SNo_Global)

            Start.txbStatus.AppendText(Environment.NewLine + "   -->> Analyzing Case No " + CStr(SNo_Global))

            'NA is global variable
            NA = topcompreinflayerdepth

            ' NA is reset to the same start depth for every case, so no case begins from the
            ' result of the one before.
            Call initial_section_property()
            rotationtheta = 0.0#


            Call iterate()

            Dim resistingtension As Double
            Dim resistingcompression As Double
            Dim err As Double
            Dim forces As Double
            Dim strain As Double
            Dim strain_at_level As Double
            Dim stress_1 As Double
            Dim stress_2 As Double
            Dim areaofbar As Double

            resistingcompression = 0.0#
            resistingtension = 0.0#
            err = Abs(NA)
            forces = 0.0#
            ' The axial capacity uses one fixed strain of 2.0 for both concrete and bars, so it
            ' does not depend on the neutral axis found by iterate.
            strain = 2.0#

            ' Concrete
            strain_at_level = strain
            stress_1 = StressstrainInterpolate(strainconc, stressconc, strain_at_level)
            ' Concrete_area is scaled by 1000000 before being multiplied by the stress. The
            ' reinforcement terms below get no such scaling.
            forces = Concrete_area * 1000000.0 * stress_1
            resistingcompression = resistingcompression + forces

            ' Reinforcement
            For ii = 1 To CInt(nextreinfcoord(0, 0))
                ' The bar area is phi / 4 times the square of column 1 of nextreinfcoord.
                areaofbar = phi / 4 * nextreinfcoord(ii, 1) * nextreinfcoord(ii, 1)
                strain_at_level = strain
                If strain_at_level = 0 Then
                    stress_2 = 0.0#
                    stress_1 = 0.0#
                Else
                    stress_1 = StressstrainInterpolate(straincompsteel, stresscompsteel, strain_at_level)
                    stress_2 = StressstrainInterpolate(strainconc, stressconc, strain_at_level)
                End If
                ' Each bar adds the difference between the steel stress and the concrete stress at
                ' the same strain, which nets out the concrete the bar displaces.
                forces = areaofbar * Abs(stress_1 - stress_2)
                resistingtension = resistingtension + forces
            Next
            ' Force at No Lever Arm (N)
            ITT = (resistingtension + resistingcompression) / 1000.0 'Change to KiloNewtons

            '-----------------------------*****Calculation of mymux, mymuy starts**********--------------------------------------------
            ' Calculation for XX
            If ML >= 0 Then
                ii = findnathroughstrainforUMC(0)
                ' The capacity is the length of the resultant of MTtofind and MLtofind as left by
                ' findnathroughstrainforUMC. A positive ML is checked at angle 0 and a negative
                ' one at 180.
                ILL = ((MTtofind ^ 2 + MLtofind ^ 2) ^ 0.5)
            Else

                ii = findnathroughstrainforUMC(180)
                ILL = ((MTtofind ^ 2 + MLtofind ^ 2) ^ 0.5)

            End If

            ' lever_arm is overwritten by every findnathroughstrainforUMC call, so it has to be
            ' saved here before the YY call.
            lever_arm_XX = lever_arm

            ' Calculation for YY
            If MT >= 0 Then
                ii = findnathroughstrainforUMC(90)
                IMT = ((MTtofind ^ 2 + MLtofind ^ 2) ^ 0.5)
            Else
                ii = findnathroughstrainforUMC(-90)
                IMT = ((MTtofind ^ 2 + MLtofind ^ 2) ^ 0.5)
            End If

            lever_arm_YY = lever_arm

            ' Giving each capacity the sign of its applied moment makes ML / ILL and MT / IMT
            ' non-negative later. A negative base raised to a fractional exponent would give NaN.
            ' When MT is 0, IMT stays positive from the 90 branch.
            If ML <> 0 Then
                ILL = Sign(ML) * ILL
            End If
            If MT <> 0 Then
                IMT = Sign(MT) * IMT
            End If
            '-----------------------------*****Calculation of mymux, mymuy ends**********--------------------------------------------

            UMC2resultP(SNo_Global) = ITT
            UMC2resultMLU(SNo_Global) = ILL
            UMC2resultMTU(SNo_Global) = IMT

            ' The ppuan table is used here as a lookup from the ratio P / ITT to the exponent.
            ' Element 0 of the strain array carries the row count for Interpolate.
            an_value = Interpolate(ULS_strain_in_compreinfs, ULS_stress_in_compreinfs, (PUMC(SNo_Global) / ITT))
            UMC2resultan(SNo_Global) = an_value

            ' output_printing_status is always True, so printing depends only on Outputyesno.
            If Outputyesno = "Yes" And output_printing_status Then

                With oXl.Sheets(sheet2)
                    ' Rows 0 to 14 of the case column hold, in order: the case number, the three
                    ' inputs, FinalILL, FinalITT, both lever arms, the three capacities, P / ITT,
                    ' the exponent, the utilisation and the verdict.
                    .Cells(output_Startrow, output_Startcolumn + R).Value = SNo_Global
                    .Cells(output_Startrow + 1, output_Startcolumn + R).Value = PUMC(SNo_Global)
                    .Cells(output_Startrow + 2, output_Startcolumn + R).Value = MLUMC(SNo_Global)
                    .Cells(output_Startrow + 3, output_Startcolumn + R).Value = MTUMC(SNo_Global)
                    .Cells(output_Startrow + 4, output_Startcolumn + R).Value = FinalILL
                    .Cells(output_Startrow + 5, output_Startcolumn + R).Value = FinalITT
                    .Cells(output_Startrow + 6, output_Startcolumn + R).Value = lever_arm_XX
                    .Cells(output_Startrow + 7, output_Startcolumn + R).Value = lever_arm_YY
                    .Cells(output_Startrow + 8, output_Startcolumn + R).Value = ITT
                    .Cells(output_Startrow + 9, output_Startcolumn + R).Value = ILL
                    .Cells(output_Startrow + 10, output_Startcolumn + R).Value = IMT
                    .Cells(output_Startrow + 11, output_Startcolumn + R).Value = P / ITT
                    .Cells(output_Startrow + 12, output_Startcolumn + R).Value = an_value

                    Dim tempddd As Double

                    ' For example, ML / ILL = 0.6 and MT / IMT = 0.5 with an exponent of 1.5 give
                    ' 0.465 + 0.354 = 0.818.
                    tempddd = ((MLUMC(SNo_Global) / ILL) ^ an_value + (MTUMC(SNo_Global) / IMT) ^ an_value)
                    .Cells(output_Startrow + 13, output_Startcolumn + R).Value = tempddd

                    ' A sum of exactly 1 passes. A pass is written in black (ColorIndex 1) and a
                    ' failure in bold red (ColorIndex 3).
                    If tempddd <= 1 Then
                        .Cells(output_Startrow + 14, output_Startcolumn + R).Value = "<=1, OK"
                        .Cells(output_Startrow + 14, output_Startcolumn + R).Font.ColorIndex = 1
                        .Cells(output_Startrow + 14, output_Startcolumn + R).Font.Bold = False
                    Else
                        .Cells(output_Startrow + 14, output_Startcolumn + R).Value = "NOT OK"
                        .Cells(output_Startrow + 14, output_Startcolumn + R).Font.ColorIndex = 3
                        .Cells(output_Startrow + 14, output_Startcolumn + R).Font.Bold = True
                    End If
                End With
            End If

        Next 'Loop for r

        Exit Sub
    End Sub


End Class
