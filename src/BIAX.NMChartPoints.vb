' Builds axial-force/moment interaction (PM chart) points and checks service stresses for a
' section held in shared class state. NMChartstart reads the case table from the worksheet, sizes
' the shared arrays, calls NMChartplot once per case and writes each case's P and M pairs to the
' output sheet. NMChartplot sets the last point to the full compression capacity and the first to
' the full tension capacity. The points between get evenly spaced axial loads, and their moments
' come from a neutral-axis search. stresscheckstartstep2 adds two load cases, solves the section,
' and lets STRESSRESULTS turn strains into concrete and steel stresses that are compared with
' permitted limits. All methods pass data through class-level fields (P, ML, MT, NA, m, mdash, the
' coordinate arrays), so each call overwrites the previous results.
Imports Microsoft.Office.Interop

Partial Public Class BIAX
    Inherits Form

#Region "DECLARE VARIABLES"



#End Region
    ''' <summary>
    ''' Runs the stress check for row SNo_loc and writes the stresses into the per-row result
    ''' arrays. The verdict goes into the single field MMuresult, and the return value is 1 on every
    ''' path.
    ''' </summary>
    Public Function stresscheckstartstep2(SNo_loc) As Object

        SNo_Global = SNo_loc

        ' Starts from the fixed modular ratios; the Interpolated branch may replace both.
        m = mstress
        mdash = mdashstress

        Dim P1 As Double
        Dim ML1 As Double
        Dim MT1 As Double

        Dim P2 As Double
        Dim ML2 As Double
        Dim MT2 As Double

        P1 = Pcase(SNo_loc, 1)
        ML1 = MLcase(SNo_loc, 1)
        MT1 = MTcase(SNo_loc, 1)
        P2 = Pcase(SNo_loc, 2)
        ML2 = MLcase(SNo_loc, 2)
        MT2 = MTcase(SNo_loc, 2)

        If mstresstype = "Interpolated" Then
            Dim MM1 As Double
            Dim MM2 As Double
            Dim Ec_Interp As Double
            MM1 = Math.Pow((Math.Pow(MT1, 2) + Math.Pow(ML1, 2)), 0.5)
            MM2 = Math.Pow((Math.Pow(MT2, 2) + Math.Pow(ML2, 2)), 0.5)
            ' With r = MM2/MM1 this equals Ec_default*(r + 0.5)/(1 + r), so it is half of
            ' Ec_default when case 2 has no moment and approaches the full value as case 2
            ' dominates; r = 1 gives 0.75*Ec_default.
            Ec_Interp = Ec_default * (MM2 / MM1 / (1 + (MM2 / MM1))) + Ec_default / (2 * (1 + (MM2 / MM1)))
            m = Es / Ec_Interp
            ' In this branch the compression-steel ratio mdash is made equal to m.
            mdash = m
        End If

        ' The combined loads are left in the shared fields P, ML and MT for the neutral-axis
        ' search.
        P = P1 + P2
        ML = ML1 + ML2
        MT = MT1 + MT2

        findnathroughstrain()
        STRESSRESULTS()


        ' NA, rotationtheta and maxstrainforstress are not set in this method, so they hold
        ' whatever the two calls above leave.
        NAresult(SNo_loc) = NA
        Resulttheta(SNo_loc) = rotationtheta
        ResultSigmaC(SNo_loc) = SigmaC
        ResultSigmaSC(SNo_loc) = SigmaSC
        ResultSigmaST(SNo_loc) = SigmaST
        Maxstrainresult(SNo_loc) = maxstrainforstress

        ' The limits are strict, so a stress equal to its permitted value gives NOT OK. SigmaST is
        ' zero or negative, so it is negated before being compared with PStensteel.
        If ResultSigmaC(SNo_loc) < PSconc And ResultSigmaSC(SNo_loc) < PScompsteel And -1 * ResultSigmaST(SNo_loc) < PStensteel Then
            MMuresult = "OK"
        Else
            MMuresult = "NOT OK"
        End If

        Return 1

    End Function


    ''' <summary>
    ''' Gets concrete stress at the origin, compression-steel stress at the highest bar and
    ''' tension-steel stress at the lowest bar below zero. A strain of the opposite sign gives zero
    ''' stress instead.
    ''' </summary>
    Public Sub STRESSRESULTS()

        Dim sigmauconc As Double

        Dim xcomp As Double
        Dim ycomp As Double

        Dim xtens As Double
        Dim ytens As Double

        Dim i As Integer

        'Find Out Concrete Stress
        sigmauconc = stressstrain(0, 0)
        If sigmauconc <= 0 Then
            SigmaC = 0
        Else
            SigmaC = Ec * sigmauconc
        End If

        'Find Out Critical Compression Reinforcement
        ycomp = -1000000000.0
        ' ycomp starts very low so any bar can be the top one, but ytens starts at zero, so only
        ' bars below zero count as tension bars. If there are none, xtens and ytens stay zero and
        ' the origin is read.
        ytens = 0
        For i = 1 To nextreinfcoord(0, 0)
            ycomp = Math.Max(ycomp, nextreinfcoord(i, 3))
            ytens = Math.Min(ytens, nextreinfcoord(i, 3))
            ' Equality after the Max/Min update picks the bar that set the extreme; when bars
            ' share that y, the last one listed supplies x.
            If ycomp = nextreinfcoord(i, 3) Then xcomp = nextreinfcoord(i, 2)
            If ytens = nextreinfcoord(i, 3) Then xtens = nextreinfcoord(i, 2)
        Next

        'Find Out Compression Rebar Stress
        sigmauconc = stressstrain(xcomp, ycomp)
        If sigmauconc <= 0 Then
            SigmaSC = 0
        Else
            SigmaSC = Ec * mdash * sigmauconc
        End If


        'Find Out Tension Rebar Stress
        sigmauconc = stressstrain(xtens, ytens)
        If sigmauconc >= 0 Then
            SigmaST = 0
        Else
            ' SigmaST keeps the negative sign of the tensile strain.
            SigmaST = Ec * m * sigmauconc
        End If

    End Sub
    Public Sub NMChartstart()

        Dim i As Integer
        Dim j As Integer

        Dim SNo As Integer
        Dim NMtheta_loc As Integer
        Dim caseno As Integer
        Dim maxNMpoint As Integer

        SNo = oXl.Sheets(sheet1).Range("SDPBi_PMChartstart").Row
        NMtheta_loc = oXl.Sheets(sheet1).Range("SDPBi_PMChartstart").Column

        'Count the cases listed below the start cell
        caseno = oXl.Sheets(sheet1).Cells(SNo + i, NMtheta_loc).Value
        Do While caseno <> 0
            i = i + 1
            caseno = oXl.Sheets(sheet1).Cells(SNo + i, NMtheta_loc).Value
        Loop

        maxNMpoint = 0
        maxcasenos(4) = i
        ReDim NMtheta(i)
        ReDim NMpoints(i)
        ReDim resistancefactorPMchart(i)

        Dim resistfactorNM(i)

        For i = 0 To maxcasenos(4) - 1
            ' Case i+1 is row SNo+i: theta is one column right of the case number, the point count
            ' three columns right and the resistance factor four columns right.
            NMtheta(i + 1) = oXl.Sheets(sheet1).Cells(SNo + i, NMtheta_loc + 1).Value
            NMpoints(i + 1) = oXl.Sheets(sheet1).Cells(SNo + i, NMtheta_loc + 3).Value
            maxNMpoint = Math.Max(maxNMpoint, NMpoints(i + 1))

            If Resistfactoryesno = "Yes" Then


                resistfactorNM(i + 1) = oXl.Sheets(sheet1).Cells(SNo + i, NMtheta_loc + 4).Value
                If IsNumeric(resistfactorNM(i + 1)) Then
                    resistancefactorPMchart(i + 1) = resistfactorNM(i + 1)
                Else
                    ' A blank or non-numeric factor becomes 0, which NMChartplot takes as a
                    ' request to read the factor from the resistance factor chart.
                    resistancefactorPMchart(i + 1) = 0
                End If

            End If

        Next


        Dim okay_output As Boolean

        okay_output = True

        If Outputyesno = "Yes" Then

            Dim outstart As Integer
            Dim outend As Integer

            outstart = oXl.Sheets(sheet2).Range("SDPBi_PMchartout").Row
            outend = oXl.Sheets(sheet2).Range("SDPBi_PMchartEnd").Row

            ' Rows count inclusively: output at row 10 and end at row 59 give 50 rows. With too
            ' few rows the analysis still runs, but nothing is written.
            If outend - outstart + 1 < maxNMpoint Then
                MsgBox("Please ensure enough rows are available for Output of PM Chart Results.", MsgBoxStyle.Critical, My.Settings.App_Name)
                okay_output = False
            End If

        End If


        input_UMC_stress_strain_curves()



        If Resistfactoryesno = "Yes" Then input_resistancefactorchart()


        ' The arrays cover every case up to the largest point count; shorter cases leave their
        ' extra entries at zero.
        ReDim PNMultresult(maxcasenos(4), maxNMpoint)
        ReDim MNMultresult(maxcasenos(4), maxNMpoint)

        For i = 1 To maxcasenos(4)

            ' ReDim without Preserve gives NMChartplot fresh, zeroed arrays, so each case is
            ' copied out before the next one.
            ReDim PNMult(NMpoints(i))
            ReDim MNMult(NMpoints(i))

            Start.txbStatus.AppendText(Environment.NewLine & "   -->> Analyzing Case No " & i)

            NMChartplot(NMtheta(i), NMpoints(i), i)
            For j = 1 To NMpoints(i)
                PNMultresult(i, j) = PNMult(j)
                MNMultresult(i, j) = MNMult(j)
            Next

        Next


        With oXl.Sheets(sheet2)

            If Outputyesno = "Yes" And okay_output = True Then
                SNo = .Range("SDPBi_PMchartout").Row
                NMtheta_loc = .Range("SDPBi_PMchartout").Column
                For i = 1 To maxcasenos(4)

                    ' Each case takes two adjacent columns, P then M; case 3, for example, uses
                    ' offsets 4 and 5. Its number goes two rows above the first result row.
                    .Cells(SNo - 2, NMtheta_loc + 2 * (i - 1)).Value = i
                    For j = 1 To NMpoints(i)
                        .Cells(SNo + j - 1, NMtheta_loc + 2 * (i - 1)).Value = PNMultresult(i, j)
                        .Cells(SNo + j - 1, NMtheta_loc + 2 * (i - 1) + 1).Value = MNMultresult(i, j)
                    Next j

                Next
            End If

        End With

    End Sub

    ''' <summary>
    ''' Fills PNMult and MNMult with NMpoint points for angle theta. Point NMpoint is pure
    ''' compression, point 1 is pure tension, and the points between are spaced evenly in P.
    ''' </summary>
    Public Function NMChartplot(theta As Double, NMpoint As Integer, SNo_loc As Integer) As Object

        SNo_Global = SNo_loc

        Dim i As Integer

        Dim xmin As Double
        Dim xmax As Double
        Dim xleftline As Double

        Dim ymin As Double
        Dim ymax As Double

        Dim ystepconc As Double
        Dim ycoord As Double
        Dim strainmax As Double
        Dim ultimatestrain As Double

        xmin = 0
        xmax = 0
        xleftline = 0

        ymax = 0
        ymin = 0
        For i = 1 To coord(0, 0)
            xmin = Math.Min(coord(i, 2), xmin)
            xmax = Math.Max(coord(i, 1), xmax)
            ymin = Math.Min(coord(i, 1), ymin)
        Next
        xmax = xmax - ymin
        xleftline = xmin
        ' NA starts at minus the hypotenuse of xmax and xmin, less 3; e.g. xmax 4 and xmin -3 give
        ' -8.
        strainmax = -1 * (Math.Pow((Math.Pow(xmax, 2) + Math.Pow(xmin, 2)), 0.5)) - 3
        NA = strainmax


        rotationtheta = theta


        rotate()

        ymin = 0

        ' From here on the code reads the rotated coordinates nextcoord and nextreinfcoord, not
        ' coord.
        For i = 1 To nextcoord(0, 0)
            ymin = Math.Min(nextcoord(i, 2), ymin)
        Next

        ycoord = Concrete_cgy

        'Declare xc and yc distance sum
        Dim Pconc As Double
        Dim Psteelsum As Double
        Dim Pstsum As Double

        Dim MLconc As Double
        Dim Msteelsum As Double
        Dim Mstsum As Double

        Dim MLsum As Double

        Pconc = 0
        Psteelsum = 0
        Pstsum = 0

        MLconc = 0
        Msteelsum = 0
        Mstsum = 0

        ' The depth from zero to the lowest rotated y is cut into 100 slices. For example, ymin
        ' -500 gives steps of 5 with ymax at -5, -10 … -500, and each slice's lever arm is taken
        ' from Concrete_cgy to its midpoint.
        ystepconc = System.Math.Abs(ymin / 100)
        ymax = -1 * ystepconc
        ' One strain value, 2, is applied to every slice and bar, giving the uniform-compression
        ' state.
        ultimatestrain = 2
        Dim Pxstressconc As Double
        Dim PxstressSC As Double

        Dim ydistance As Double

        Do While ymax >= ymin
            Dim coordlength As Double

            'Calculate Concrete Stress
            coordlength = sliceareaforstresscheck(ystepconc, ymax)


            'Find Concrete Strain
            Dim ymaxconc As Double
            ymaxconc = ultimatestrain

            'Find Concrete Stress
            Dim Concretestressind As Double
            Concretestressind = StressstrainInterpolate(strainconc, stressconc, ymaxconc)

            ' Slice force is the slice size from sliceareaforstresscheck times 1,000,000 times the
            ' concrete stress at that strain.
            Pxstressconc = coordlength * 1000000.0 * Concretestressind

            'Find Distance from center of rotation to y2
            ydistance = -1 * (ycoord - (ymax + ystepconc / 2))

            '--------------------------------------------------------------------------------------
            'Calculate SumP and Sum M
            Pconc = Pconc + Pxstressconc
            ymax = ymax - ystepconc
            MLconc = 0 * MLconc + Pxstressconc * ydistance
        Loop


        'Calculate Sum of P and Sum of M for Steel
        For i = 1 To nextreinfcoord(0, 0)

            Dim coordarea As Double

            ' Bar area is phi/4 times the square of column 1 of nextreinfcoord.
            coordarea = phi / 4 * nextreinfcoord(i, 1) * nextreinfcoord(i, 1)
            Dim ymaxsteel As Double
            ymaxsteel = ultimatestrain

            'Find compression or tension
            Dim sigmasteel As Double
            Dim sigmaconc As Double

            If ymaxsteel = 0 Then
                sigmasteel = 0
                sigmaconc = 0
            Else
                'find the stress of reinforcement bar in concrete
                sigmasteel = StressstrainInterpolate(straincompsteel, stresscompsteel, ymaxsteel)

                'find the stress of concrete adjacent to reinforcement bar
                sigmaconc = StressstrainInterpolate(strainconc, stressconc, (ymaxsteel))
            End If

            'Calculate the stress
            'substract the stress of the area occupied by concrete
            PxstressSC = coordarea * Math.Abs((sigmasteel - sigmaconc))

            'substract the stress of the area occupied by concrete for distances
            ydistance = -1 * (ycoord - nextreinfcoord(i, 3))

            'Calculate SumP and Sum M
            Psteelsum = Psteelsum + PxstressSC

            Msteelsum = Msteelsum + PxstressSC * ydistance

        Next

        'Convert force from N to kN
        P = (Psteelsum + Pconc - Pstsum) / 1000


        'Convert force from N to kN
        MLsum = (Msteelsum + MLconc - Mstsum) / 1000


        PNMult(NMpoint) = P
        ' The moment at this point is stored as zero whatever MLsum is.
        MNMult(NMpoint) = System.Math.Round(MLsum, 6) * 0


        '----------------------------for strain to be 0.002-------------------------------
        Pconc = 0
        Psteelsum = 0
        Pstsum = 0

        MLconc = 0
        Msteelsum = 0
        Mstsum = 0

        For i = 1 To nextreinfcoord(0, 0)


            Dim coordarea As Double

            coordarea = phi / 4 * nextreinfcoord(i, 1) * nextreinfcoord(i, 1)

            Dim ymaxsteel As Double
            ' In the tension state every bar is at maxstrainsteel on the tension curve and the
            ' concrete carries nothing, so only Pstsum grows and P comes out negative.
            ymaxsteel = maxstrainsteel

            'Find compression or tension
            Dim sigmasteel As Double
            Dim sigmaconc As Double

            'find the stress corresponding to the steel strain
            sigmasteel = StressstrainInterpolate(straintensteel, stresstensteel, (ymaxsteel))

            'find the stress corresponding to the adjacent concrete strain
            sigmaconc = 0.0000

            'Calculate the stress
            'substract the stress of the area occupied by concrete
            PxstressSC = coordarea * Math.Abs((sigmasteel - sigmaconc))

            'substract the stress of the area occupied by concrete for distances
            ydistance = -1 * (ycoord - nextreinfcoord(i, 3))

            'Calculate SumP and Sum M
            Pstsum = Pstsum + PxstressSC

            Mstsum = Mstsum + PxstressSC * ydistance

        Next

        'Convert force from N to kN
        P = (Psteelsum + Pconc - Pstsum) / 1000

        'Convert force from N to kN
        MLsum = (Msteelsum + MLconc - Mstsum) / 1000

        PNMult(1) = P
        MNMult(1) = System.Math.Round(MLsum, 6) * 0

        Dim j As Integer


        Dim NAcount As Double
        Dim xtop As Double
        Dim ytop As Double
        Dim xbottom As Double
        Dim ybottom As Double

        ' Loads between the ends are spaced evenly: NMpoint 5 with point 1 at -200 and point 5 at
        ' 1800 gives 300, 800 and 1300. With NMpoint 2 the loop does not run.
        For j = 2 To NMpoint - 1

            'Find Midpoint of P
            P = (PNMult(NMpoint) - PNMult(1)) * (j - 1) / (NMpoint - 1) + PNMult(1)

            'find NA
            findnathroughstrainforUMC(theta)
            NAcount = NA

            Dim resistifactornow As Double

            'Find factored resistnance
            If Resistfactoryesno = "Yes" Then

                ' A per-case factor of 0 selects the chart. The extreme-bar values start at zero
                ' and are not reset per point, so ybottom is never above zero.
                If resistancefactorPMchart(SNo_loc) = 0 Then

                    For i = 1 To nextreinfcoord(0, 0)
                        xtop = Math.Max(nextreinfcoord(i, 2), xtop)
                        xbottom = Math.Min(nextreinfcoord(i, 2), xbottom)
                        ytop = Math.Max(nextreinfcoord(i, 3), ytop)
                        ybottom = Math.Min(nextreinfcoord(i, 3), ybottom)
                    Next

                    Dim strainSTchart As Double
                    ' Strain at the lowest bar by proportion from the neutral axis:
                    ' maxstrainconc_temp 3, NAcount 200 and ybottom -300 give 0.003*500/200 =
                    ' 0.0075.
                    strainSTchart = maxstrainconc_temp / 1000 * ((NAcount - ybottom) / NAcount)
                    resistifactornow = Interpolateforresistfactor(strainSTchart)

                Else

                    resistifactornow = resistancefactorPMchart(SNo_loc)

                End If


            Else
                resistifactornow = 1
            End If

            'Multiply Factor with Loads
            PNMult(j) = resistifactornow * P
            ' P and the resultant of MTtofind and MLtofind are scaled by the same factor, so the
            ' point moves along its ray from the origin.
            MNMult(j) = resistifactornow * Math.Pow((Math.Pow(MTtofind, 2) + Math.Pow(MLtofind, 2)), 0.5)

        Next

        'For the last point if moment =0
        If Resistfactoryesno = "Yes" Then

            If resistancefactorPMchart(SNo_loc) = 0 Then
                ' In chart mode, compression takes the factor in the chart's first row and tension
                ' takes the factor in its last row, whose index is kept at
                ' resistancefactorchart(0, 0).
                PNMult(NMpoint) = PNMult(NMpoint) * resistancefactorchart(1, 2)
                PNMult(1) = PNMult(1) * resistancefactorchart(resistancefactorchart(0, 0), 2)
            Else
                PNMult(NMpoint) = PNMult(NMpoint) * resistancefactorPMchart(SNo_loc)
                PNMult(1) = PNMult(1) * resistancefactorPMchart(SNo_loc)
            End If

        End If

        Return 1

    End Function


End Class
