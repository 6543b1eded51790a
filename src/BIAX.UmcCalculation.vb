' Checks every load case listed on one worksheet and writes one result column per case to another
' worksheet. It loads the stress-strain curves first, then counts the cases and reads each case's
' P, ML, MT and optional resistance factor into 1-based arrays. For each case it sets the shared
' P, MT, ML and SNo_Global and runs a theta routine. It then writes NA, rotationtheta, FinalILL,
' FinalITT, lever_arm and the resultant moments, followed by a demand-to-capacity ratio and an OK
' flag.
Partial Public Class BIAX
    Inherits System.Windows.Forms.Form

    Sub UMCcalculationstart()
        Call input_UMC_stress_strain_curves()

        'Input for UMC values
        Dim row_count, col_count As Integer
        ' The named output range is the anchor: case n goes in column col_count + n, in rows
        ' row_count to row_count + 13.
        row_count = oXl.Sheets(sheet2).Range("SDPBi_UMCOutput").Row
        col_count = oXl.Sheets(sheet2).Range("SDPBi_UMCOutput").Column

        Dim i, j As Integer
        Dim c As Integer
        Dim writecheck As Integer

        With oXl.Sheets(sheet1)
            i = .Range("SDPBi_UMCCheckstart").Row
            j = .Range("SDPBi_UMCCheckstart").Column

            ' Counts consecutive non-zero cells going down from the check start cell. The first
            ' cell that reads as zero ends the list, so a leading zero means no cases are
            ' processed.
            c = 0
            writecheck = .Cells(i + c, j).Value
            Do While writecheck <> 0
                c = c + 1
                writecheck = .Cells(i + c, j).Value
            Loop
        End With

        maxcasenos(3) = c

        'Dimension the load components based on Number of Cases
        ReDim PUMC(maxcasenos(3))
        ' ReDim clears earlier values. Cases are stored at indexes 1 to c, and index 0 is never
        ' used.
        ReDim MLUMC(maxcasenos(3))
        ReDim MTUMC(maxcasenos(3))
        ReDim resistancefactorMMuratio(maxcasenos(3))
        Dim resistancechartfactor(maxcasenos(3)) As Object

        'Read Data From UMC Stress-Strain Curves
        With oXl.Sheets(sheet1)
            For c = 0 To maxcasenos(3) - 1
                ' Case c on sheet row i + c fills array index c + 1 from columns j + 1 (P), j + 2
                ' (ML) and j + 3 (MT).
                PUMC(c + 1) = .Cells(i + c, j + 1).Value
                MLUMC(c + 1) = .Cells(i + c, j + 2).Value
                MTUMC(c + 1) = .Cells(i + c, j + 3).Value
                'If loads are 0 then Make them equal to a small no. Reason: extrapolation will not work if it is 0
                If PUMC(c + 1) = 0 Then
                    PUMC(c + 1) = 0.0001
                End If
                If MLUMC(c + 1) = 0 Then
                    MLUMC(c + 1) = 0.0001
                End If

                'Read Resistance Capacities in case optional P-M  being calculated
                If Resistfactoryesno = "Yes" Then
                    resistancechartfactor(c + 1) = .Cells(i + c, j + 4).Value
                    ' A non-numeric entry becomes 0, and a 0 later means the factor is derived
                    ' from strain instead of being taken from the sheet.
                    If IsNumeric(resistancechartfactor(c + 1)) Then
                        resistancefactorMMuratio(c + 1) = resistancechartfactor(c + 1)
                    Else
                        resistancefactorMMuratio(c + 1) = 0
                    End If
                End If
            Next c
        End With

        If Resistfactoryesno = "Yes" Then
            Call input_resistancefactorchart() 'Needs this to be set before the next line
        End If

        Dim n As Integer
        'Output for UMC values
        If Outputyesno = "Yes" Then
            For n = 0 To maxcasenos(3) - 1
                SNo_Global = n + 1
                P = PUMC(SNo_Global)
                MT = MTUMC(SNo_Global)
                ML = MLUMC(SNo_Global)

                Start.txbStatus.AppendText(Environment.NewLine & "   -->> Analyzing Case No " & SNo_Global)

                ' With rotation frozen, an initial theta of 120 runs at 180 and one of 300 runs at
                ' 0. Otherwise the routine searches from thetainitial. Either way, i is
                ' overwritten by the return value.
                thetainitial = initialtheta()
                rotationtheta = thetainitial
                If rotation_freeze = True Then
                    'run only the rotation theta being only thetainitial value or thetainitial+180
                    If thetainitial > 90 And thetainitial < 270 Then
                        i = UMCforTHETAandLOAD(180)
                    Else
                        i = UMCforTHETAandLOAD(0)
                    End If
                Else
                    'search for theta to find the critical orientation
                    i = findnathroughstrainforUMC(thetainitial)
                End If

                With oXl.Sheets(sheet2)
                    .Cells(row_count, col_count + n).Value = SNo_Global
                    .Cells(row_count + 1, col_count + n).Value = PUMC(SNo_Global)
                    .Cells(row_count + 2, col_count + n).Value = MLUMC(SNo_Global)
                    .Cells(row_count + 3, col_count + n).Value = MTUMC(SNo_Global)
                    .Cells(row_count + 4, col_count + n).Value = Math.Abs(NA)
                    .Cells(row_count + 5, col_count + n).Value = rotationtheta
                    .Cells(row_count + 6, col_count + n).Value = FinalILL
                    .Cells(row_count + 7, col_count + n).Value = FinalITT
                    .Cells(row_count + 8, col_count + n).Value = lever_arm
                    ' Row 9 holds the applied resultant moment and row 10 the resultant of
                    ' MTtofind and MLtofind. For example, MT = 3 and ML = 4 give 5.
                    .Cells(row_count + 9, col_count + n).Value = (MT ^ 2 + ML ^ 2) ^ 0.5
                    .Cells(row_count + 10, col_count + n).Value = (MTtofind ^ 2 + MLtofind ^ 2) ^ 0.5
                End With

                Dim PMMuratio As Double
                Dim resistancefactor As Double
                Dim NA_UMC As Double

                ' NA is kept as NA_UMC so that the strain calculation below uses this case's
                ' neutral axis value.
                NA_UMC = NA
                Dim p1, p2, p3, p4 As Double
                Dim MLstrain, MTstrain, Pstrain As Double
                ' This is applied resultant over found resultant. For example, 5 over 10 gives
                ' 0.5.
                PMMuratio = ((MT ^ 2 + ML ^ 2) ^ 0.5) / ((MTtofind ^ 2 + MLtofind ^ 2) ^ 0.5)
                If Resistfactoryesno = "Yes" Then
                    If resistancefactorMMuratio(SNo_Global) = 0 Then
                        Dim rebar_count As Integer
                        ' Index (0, 0) holds the bar count, and rows 1 to count give coordinates
                        ' in columns 2 and 3. Only p4, the smallest column-3 value, feeds the
                        ' strain.
                        rebar_count = nextreinfcoord(0, 0)
                        For i = 1 To rebar_count
                            p1 = Math.Max(nextreinfcoord(i, 2), p1)
                            p3 = Math.Min(nextreinfcoord(i, 2), p3)
                            p2 = Math.Max(nextreinfcoord(i, 3), p2)
                            p4 = Math.Min(nextreinfcoord(i, 3), p4)
                        Next i

                        'p1, p2 = max values, p3, p4 = min values
                        NA = NA_UMC
                        ' For example, maxstrainconc_temp = 3, NA_UMC = 200 and p4 = -50 give
                        ' 0.003 × 250 / 200 = 0.00375. The interpolated factor is then stored back
                        ' into this case's slot.
                        Pstrain = (maxstrainconc_temp / 1000) * ((NA_UMC - p4) / NA_UMC)
                        resistancefactorMMuratio(SNo_Global) = Interpolateforresistfactor(Pstrain)
                    End If
                    resistancefactor = resistancefactorMMuratio(SNo_Global)
                    oXl.Sheets(sheet2).Cells(row_count + 11, col_count + n).Value = resistancefactor
                Else
                    ' A factor of 1 leaves the ratio unchanged, and the sheet shows "NA" in place
                    ' of a factor.
                    resistancefactor = 1
                    oXl.Sheets(sheet2).Cells(row_count + 11, col_count + n).Value = "NA"
                End If

                With oXl.Sheets(sheet2)
                    .Cells(row_count + 12, col_count + n).Value = PMMuratio / resistancefactor

                    ' A ratio at or below 1 is marked OK in black normal text; anything above 1 is
                    ' marked NOT OK in bold with colour index 3.
                    If PMMuratio / resistancefactor <= 1 Then
                        .Cells(row_count + 13, col_count + n).Value = "<=1, OK"
                        .Cells(row_count + 13, col_count + n).Font.ColorIndex = 1
                        .Cells(row_count + 13, col_count + n).Font.Bold = False
                    Else
                        .Cells(row_count + 13, col_count + n).Value = "NOT OK"
                        .Cells(row_count + 13, col_count + n).Font.ColorIndex = 3
                        .Cells(row_count + 13, col_count + n).Font.Bold = True
                    End If
                End With
            Next n
        End If  'end of output

    End Sub
End Class
