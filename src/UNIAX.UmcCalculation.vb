' Reads uniaxial moment-curvature load cases and their tendons from the input sheet, analyses each
' case, and writes section properties and a capacity ratio to the output sheet. Prestress_input
' fills the per-case arrays and maxcasenos(1), which UMCcalculationstart then loops over. For each
' case, MMUcheckstartstep2 selects the section, sets P and ML and runs the strain search through
' findnathroughstrainforUMC, and calculate_areas then recomputes display properties. State passes
' through shared fields such as SNo_Global, casenotoshow, NA and rotationtheta. Input errors stop
' the routine with EndAnalysis set to "Exit".
Partial Public Class UNIAX
    Inherits System.Windows.Forms.Form

    ' This part is for Uniaxial Moment Curvature method

    Sub Prestress_input()
        'SDPBi_UMCOutput,SDPBi_UMCCheckstart are the ranges in input file
        Dim i, j, k, ncurve, Tnoi, iniPTcurve As Integer
        Dim storelo As String
        Dim folderpath As String
        Dim rowoffset, tendonrow As Integer

        ' The named cell is the header corner: cases occupy the columns to its right, and each
        ' case's data runs down its column.
        j = oXl.Sheets(sheet1).Range("SDPBi_UMCCheckstart").Row
        k = oXl.Sheets(sheet1).Range("SDPBi_UMCCheckstart").Column
        ncurve = 1
        storelo = oXl.Sheets(sheet1).Cells(j, k + ncurve).Value
        ' The loop stops at the first header cell equal to 0. For example, with columns k+1 to k+3
        ' filled and k+4 zero, ncurve reaches 4.
        While storelo <> 0 'for finding no of cases
            ncurve = ncurve + 1
            storelo = oXl.Sheets(sheet1).Cells(j, k + ncurve).Value
        End While
        ' That example leaves 3 cases. The case arrays are then used from index 1.
        ncurve = ncurve - 1
        maxcasenos(1) = ncurve
        ReDim ML_Describe(ncurve), MLUMC(ncurve), PUMC(ncurve), DXF_UMC(ncurve), Vary_Custom_UMC(ncurve)
        ' The indices are case, then field 0 to 4, then tendon slot up to 100. Field 0 of slot 0
        ' holds the tendon count.
        ReDim varying_iniPTcoord(maxcasenos(1), 4, 100)
        ReDim varying_PTcoord(maxcasenos(1), 4, 100)

        ' The workbook folder is prefixed to each file name, and sectiontype is rewritten so later
        ' code treats these as plain "Varying DXF" paths.
        If sectiontype = "Relative Varying DXF" Then
            folderpath = oXl.ActiveWorkbook.Path & "\"
            sectiontype = "Varying DXF"
        Else
            folderpath = ""
        End If
        rowoffset = 6

        'ncurve represents the number of loading cases 
        For i = 0 To maxcasenos(1) - 1
            ' Per case column, row j+1 holds the description, j+2 the DXF file, j+3 the custom
            ' section number, j+4 P and j+5 ML.
            ML_Describe(i + 1) = oXl.Sheets(sheet1).Cells(j + 1, k + i + 1).Value
            DXF_UMC(i + 1) = folderpath & oXl.Sheets(sheet1).Cells(j + 2, k + i + 1).Value
            If sectiontype = "Varying Custom" Then
                Dim cnumber As String = oXl.Sheets(sheet1).Cells(j + 3, k + i + 1).Value
                Dim cvalue As Integer
                If Integer.TryParse(cnumber, cvalue) Then
                    ' Only whole section numbers are accepted, so a value such as 2.5 or 1,200
                    ' shows the message below.
                    Vary_Custom_UMC(i + 1) = cvalue
                Else
                    MsgBox("Please enter only integer value i.e. Section No in Varying Custom Section Option.", MsgBoxStyle.Critical, My.Settings.App_Name)
                    EndAnalysis = "Exit"
                    Exit Sub
                End If
            End If
            PUMC(i + 1) = oXl.Sheets(sheet1).Cells(j + 4, k + i + 1).Value
            MLUMC(i + 1) = oXl.Sheets(sheet1).Cells(j + 5, k + i + 1).Value
            iniPTcurve = 0
            tendonrow = 1
            ' Tnoi is the next free tendon slot, and tendonrow is the sheet block being read. They
            ' differ once a tendon is skipped.
            Tnoi = 1
            ' Each tendon takes a 5-row block starting 6 rows below the header row. Row 0 in
            ' column k is the label, and an empty label ends the list. Rows 1 to 4 are area, loss
            ' fraction and two coordinates. Tendons are read only when SDPBi_PTUse is "Yes".
            storelo = oXl.Sheets(sheet1).Cells(j + (tendonrow - 1) * 5 + rowoffset + iniPTcurve, k).Value
            While storelo <> "" And Use_PTyesno = "Yes"
                iniPTcurve = 1
                ' The area is divided by 1,000,000. A zero area skips the rest of the block and
                ' leaves Tnoi unchanged, so the next tendon reuses that slot.
                varying_iniPTcoord(i + 1, iniPTcurve, Tnoi) = oXl.Sheets(sheet1).Cells(j + (tendonrow - 1) * 5 + rowoffset + iniPTcurve, k + i + 1).Value / 1000000
                If varying_iniPTcoord(i + 1, iniPTcurve, Tnoi) <> 0 Then
                    iniPTcurve = 2
                    varying_iniPTcoord(i + 1, iniPTcurve, Tnoi) = oXl.Sheets(sheet1).Cells(j + (tendonrow - 1) * 5 + rowoffset + iniPTcurve, k + i + 1).Value
                    ' The loss must be entered as a fraction: 5% is 0.05, and a value of 5 stops
                    ' the input, leaving later cases unread.
                    If varying_iniPTcoord(i + 1, iniPTcurve, Tnoi) > 1 Or varying_iniPTcoord(i + 1, iniPTcurve, Tnoi) < 0.01 Then ' FOR LOOSELY SEALED GIVE 1- loss
                        MsgBox("% Losses of Tendon No - " & Tnoi & " seems to be incorrect. Please Check. It must be in the range of " & Chr(34) & "0.01 to 1" & Chr(34) & " or " & Chr(34) & "1 % to 100 %" & Chr(34) & ".", MsgBoxStyle.Critical, My.Settings.App_Name)
                        EndAnalysis = "Exit"
                        Exit Sub
                    End If
                    iniPTcurve = 3
                    ' Both coordinates are divided by 1000, which is a different scale from the
                    ' area.
                    varying_iniPTcoord(i + 1, iniPTcurve, Tnoi) = oXl.Sheets(sheet1).Cells(j + (tendonrow - 1) * 5 + rowoffset + iniPTcurve, k + i + 1).Value / 1000 'tendon coordinate in top
                    iniPTcurve = 4
                    varying_iniPTcoord(i + 1, iniPTcurve, Tnoi) = oXl.Sheets(sheet1).Cells(j + (tendonrow - 1) * 5 + rowoffset + iniPTcurve, k + i + 1).Value / 1000 'tendon coordinate in top

                    Tnoi = Tnoi + 1
                End If

                iniPTcurve = 0
                tendonrow = tendonrow + 1
                storelo = oXl.Sheets(sheet1).Cells(j + (tendonrow - 1) * 5 + rowoffset + iniPTcurve, k).Value
            End While
            ' For example, three blocks whose second area is zero give a count of 2, stored in
            ' slots 1 and 2.
            varying_iniPTcoord(i + 1, 0, 0) = Tnoi - 1
        Next i

    End Sub


    Sub UMCcalculationstart()
        Dim j, k As Integer
        Dim SNo_loc As Integer
        Dim storelo As Integer
        Dim lol1 As Integer

        ' Stress-strain curves are loaded once, before any case is analysed.
        input_UMC_stress_strain_curves()
        j = oXl.Sheets(sheet2).Range("SDPBi_UMCOutput").Row
        k = oXl.Sheets(sheet2).Range("SDPBi_UMCOutput").Column

        If Outputyesno = "Yes" Then
            ' The output column is k+SNo_loc, so case 1 lands in column k itself. Input used
            ' k+i+1.
            For SNo_loc = 0 To maxcasenos(1) - 1
                SNo_Global = SNo_loc + 1
                casenotoshow = SNo_Global
                Start.txbStatus.AppendText(Environment.NewLine & "   -->> Analyzing Case No " & SNo_Global)
                ' The analysis runs first, so NA, lever_arm and MLtofind hold this case's results
                ' when they are written below.
                storelo = MMUcheckstartstep2(casenotoshow)

                lol1 = 0
                oXl.Sheets(sheet2).Cells(j + lol1, k + SNo_loc).Value = SNo_Global
                lol1 = lol1 + 1
                oXl.Sheets(sheet2).Cells(j + lol1, k + SNo_loc).Value = ML_Describe(SNo_Global)
                ' This call temporarily changes NA but restores it, so the neutral axis written
                ' later still comes from the analysis.
                calculate_areas()

                lol1 = lol1 + 1
                oXl.Sheets(sheet2).Cells(j + lol1, k + SNo_loc).Value = sectareafordisp
                lol1 = lol1 + 1
                oXl.Sheets(sheet2).Cells(j + lol1, k + SNo_loc).Value = cgtop_fordisp
                lol1 = lol1 + 1
                oXl.Sheets(sheet2).Cells(j + lol1, k + SNo_loc).Value = cgbot_fordisp
                lol1 = lol1 + 1
                oXl.Sheets(sheet2).Cells(j + lol1, k + SNo_loc).Value = firstMOI_fordisp
                lol1 = lol1 + 1
                oXl.Sheets(sheet2).Cells(j + lol1, k + SNo_loc).Value = secondMOI_fordisp
                lol1 = lol1 + 1
                ' Areas are multiplied by 1,000,000, undoing the input scaling.
                oXl.Sheets(sheet2).Cells(j + lol1, k + SNo_loc).Value = reinfareafordisp * 1000000
                lol1 = lol1 + 1
                oXl.Sheets(sheet2).Cells(j + lol1, k + SNo_loc).Value = total_tendon_area * 1000000
                lol1 = lol1 + 1
                oXl.Sheets(sheet2).Cells(j + lol1, k + SNo_loc).Value = PUMC(SNo_Global)
                lol1 = lol1 + 1
                oXl.Sheets(sheet2).Cells(j + lol1, k + SNo_loc).Value = MLUMC(SNo_Global)
                lol1 = lol1 + 1
                oXl.Sheets(sheet2).Cells(j + lol1, k + SNo_loc).Value = Math.Abs(NA)
                lol1 = lol1 + 1
                oXl.Sheets(sheet2).Cells(j + lol1, k + SNo_loc).Value = lever_arm
                lol1 = lol1 + 1
                oXl.Sheets(sheet2).Cells(j + lol1, k + SNo_loc).Value = MLtofind

                MTtofind = 0
                ' With MT and MTtofind both zero, this is |ML| / |MLtofind|. For example, ML =
                ' -300 and MLtofind = 400 give 0.75, which is OK. A zero MLtofind gives Infinity
                ' or NaN, and either one reports NOT OK.
                Dim tempvalue As Double = (MT ^ 2 + ML ^ 2) ^ 0.5 / (MTtofind ^ 2 + MLtofind ^ 2) ^ 0.5
                lol1 = lol1 + 1
                oXl.Sheets(sheet2).Cells(j + lol1, k + SNo_loc).Value = tempvalue
                If tempvalue <= 1 Then
                    lol1 = lol1 + 1
                    oXl.Sheets(sheet2).Cells(j + lol1, k + SNo_loc).Value = "<=1, OK"
                    ' In Excel's default palette, ColorIndex 1 is black and 3 is red.
                    oXl.Sheets(sheet2).Cells(j + lol1, k + SNo_loc).Font.ColorIndex = 1
                    oXl.Sheets(sheet2).Cells(j + lol1, k + SNo_loc).Font.Bold = False
                Else
                    lol1 = lol1 + 1
                    oXl.Sheets(sheet2).Cells(j + lol1, k + SNo_loc).Value = "NOT OK"
                    oXl.Sheets(sheet2).Cells(j + lol1, k + SNo_loc).Font.ColorIndex = 3
                    oXl.Sheets(sheet2).Cells(j + lol1, k + SNo_loc).Font.Bold = True
                End If
            Next SNo_loc

        End If

    End Sub

    Sub calculate_areas()
        Dim k As Integer

        casenotoshow = SNo_Global
        section_select()
        initial_section_property()
        ' The neutral axis is set to the top centroid for the unrotated rotate() call, then put
        ' back. rotationtheta is left at 0.
        Dim t As Double = NA
        NA = -1 * cgtop_fordisp
        rotationtheta = 0
        rotate()
        NA = t


        k = casenotoshow
        Dim kla1 As Integer
        total_tendon_area = 0
        ' The slot count at (case,0,0) bounds the sum of the field-1 areas, which are in the
        ' divided scale.
        For kla1 = 1 To varying_PTcoord(k, 0, 0)
            total_tendon_area = total_tendon_area + varying_PTcoord(k, 1, kla1)
        Next kla1

    End Sub

    Function MMUcheckstartstep2(ByVal SNo_loc As Integer)
        SNo_Global = SNo_loc
        casenotoshow = SNo_Global
        section_select()

        ' m is Es over Ec_default, and mdash starts equal to it.
        m = Es / Ec_default
        mdash = m
        P = PUMC(SNo_loc)
        MT = 0
        ML = MLUMC(SNo_loc)
        ' A negative ML analyses the section turned by 180, and a zero or positive ML analyses it
        ' at 0.
        If ML < 0 Then
            thetainitial = 180
        Else
            thetainitial = 0
        End If
        rotationtheta = thetainitial
        Dim namei As Object = findnathroughstrainforUMC(thetainitial)

        Dim FOS As Double = 1
        MTtofind = 0
        ' This is the same ratio test that UMCcalculationstart writes, with a factor of 1.
        If ((MT ^ 2 + ML ^ 2) ^ 0.5) / (FOS * (MTtofind ^ 2 + MLtofind ^ 2) ^ 0.5) <= 1 Then
            MMuresult = "OK"
        Else
            MMuresult = "NOT OK"
        End If
        ' The return value is always 1. Results are passed back through the shared fields.
        MMUcheckstartstep2 = 1
    End Function

    Function initialtheta()
        Dim momentT As Double = MT * 0
        Dim momentL As Double = ML
        ' MT is multiplied by zero, so Atan2 gets (ML, 0). That is π/2 for positive ML, −π/2 for
        ' negative ML and 0 for zero, so only ML's sign matters.
        initialtheta = 90 - 180 / phi * Math.Atan2(momentL, momentT)
    End Function

    Function laterthetaforUMC()
        Dim momentL As Double = MLtofind
        Dim momentT As Double = MTtofind * 0
        ' A zero MLtofind falls back to initialtheta. Otherwise Atan2(0, MLtofind) is 0 when
        ' MLtofind is positive and π when it is negative, before scaling.
        If momentL = 0 And momentT = 0 Then
            laterthetaforUMC = initialtheta()
        Else
            laterthetaforUMC = 180 / phi * Math.Atan2(momentT, momentL)
        End If
    End Function

    Function findnathroughstrainforUMC(ByVal theta As Double)
        rotationtheta = theta
        ' The section is solved at the given angle, and rotationtheta is set first so the shared
        ' angle matches.
        Dim loadresult As Integer = UMCforTHETAandLOAD(rotationtheta)
        Dim thetadiff As Double = theta - laterthetaforUMC()
        findnathroughstrainforUMC = 1
    End Function
End Class
