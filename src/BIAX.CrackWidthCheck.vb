Imports System
Imports System.Math
Imports Microsoft.VisualBasic
Imports System.Net.Sockets
Imports Microsoft.Office.Interop
Imports System.Windows.Forms
Partial Public Class BIAX
    Inherits System.Windows.Forms.Form
    'following variables were added for IRC_crackwidthcheckstart
    Sub crackwidthcheckstart()
        Dim rowno, columnno, Runningcolumn, SNo_cracklocal, maxsno As Integer
        Dim Prelocal, MLlocal, MTlocal, MgDllocal, MqLLlocal As Double
        'Step 1 :"Read the input and place it in the global variables"
        Dim Pcrack1(1000), Pcrack2(1000), MLcrack1(1000), MLcrack2(1000), MTcrack1(1000), MTcrack2(1000) As Double

        ' The named range SDPBi_Crackstart must exist on sheet1. Its columns are serial, P1, ML1,
        ' MT1, P2, ML2, MT2.
        rowno = oXl.Sheets(sheet1).Range("SDPBi_Crackstart").Row
        columnno = oXl.Sheets(sheet1).Range("SDPBi_Crackstart").Column
        Runningcolumn = 0
        Prelocal = oXl.Sheets(sheet1).Cells(rowno + Runningcolumn, columnno).Value
        ' Rows are read until the serial-number cell is 0 or blank. Each serial is used directly
        ' as the array index, so serials must lie between 1 and 1000.
        While (Prelocal <> 0)
            SNo_cracklocal = Prelocal
            If SNo_cracklocal > maxsno Then maxsno = SNo_cracklocal
            Pcrack1(SNo_cracklocal) = oXl.Sheets(sheet1).Cells(rowno + Runningcolumn, columnno + 1).Value
            MLcrack1(SNo_cracklocal) = oXl.Sheets(sheet1).Cells(rowno + Runningcolumn, columnno + 2).Value
            MTcrack1(SNo_cracklocal) = oXl.Sheets(sheet1).Cells(rowno + Runningcolumn, columnno + 3).Value
            Pcrack2(SNo_cracklocal) = oXl.Sheets(sheet1).Cells(rowno + Runningcolumn, columnno + 4).Value
            MLcrack2(SNo_cracklocal) = oXl.Sheets(sheet1).Cells(rowno + Runningcolumn, columnno + 5).Value
            MTcrack2(SNo_cracklocal) = oXl.Sheets(sheet1).Cells(rowno + Runningcolumn, columnno + 6).Value
            If Pcrack1(SNo_cracklocal) = 0 Then Pcrack1(SNo_cracklocal) = 0.0001
            ' Besides nudging the load case off zero, this keeps MgDl at 0.0001 or more, so the
            ' ratio MqLL/MgDl in the interpolated modulus never divides by zero. Only the first
            ' set is nudged; the second set can stay exactly zero.
            If MLcrack1(SNo_cracklocal) = 0 Then MLcrack1(SNo_cracklocal) = 0.0001
            Runningcolumn = Runningcolumn + 1
            Prelocal = oXl.Sheets(sheet1).Cells(rowno + Runningcolumn, columnno).Value
        End While
        ' The case count is the largest serial read. A skipped serial is still analysed, with
        ' zero loads. An empty block leaves the count at 0 and runs no cases.
        maxcasenos(2) = maxsno
        ReDim Pcrack(maxcasenos(2), 2)
        ReDim MLcrack(maxcasenos(2), 2)
        ReDim MTcrack(maxcasenos(2), 2)

        ReDim CrackResultAcr(maxcasenos(2))
        ReDim CrackResultdc(maxcasenos(2))
        ReDim CrackResultdepth(maxcasenos(2))
        ReDim CrackResultstrain1(maxcasenos(2))
        ReDim CrackResultde(maxcasenos(2))
        ReDim CrackResultbt(maxcasenos(2))
        ReDim CrackResultadash(maxcasenos(2))
        ReDim CrackResultMgDL(maxcasenos(2))
        ReDim CrackResultMqLL(maxcasenos(2))
        ReDim CrackResultstrains(maxcasenos(2))
        ReDim CrackResulttensionsteel(maxcasenos(2))
        ReDim CrackResultdeltainitial(maxcasenos(2))
        ReDim CrackResultdeltae(maxcasenos(2))
        ReDim CrackResultstrainm(maxcasenos(2))
        ReDim CrackResultcrack24(maxcasenos(2))
        ReDim CrackResulttheta(maxcasenos(2))
        ReDim CrackResultNA(maxcasenos(2))

        For SNo_cracklocal = 1 To maxcasenos(2)
            'Step 2 : "Read the load elevation and the Bending moment from the section tab and assign it to the SDPBi tab."
            Pcrack(SNo_cracklocal, 1) = Pcrack1(SNo_cracklocal)
            MLcrack(SNo_cracklocal, 1) = MLcrack1(SNo_cracklocal)
            MTcrack(SNo_cracklocal, 1) = MTcrack1(SNo_cracklocal)
            Pcrack(SNo_cracklocal, 2) = Pcrack2(SNo_cracklocal)
            MLcrack(SNo_cracklocal, 2) = MLcrack2(SNo_cracklocal)
            MTcrack(SNo_cracklocal, 2) = MTcrack2(SNo_cracklocal)
            Start.txbStatus.AppendText(Environment.NewLine & "   -->> Analyzing Case No " & SNo_cracklocal)

            ' The return value is always 1 and carries no status.
            Prelocal = crackwidthcheckstep2(SNo_cracklocal)
        Next

        ' The results are written only when Outputyesno is exactly "Yes".
        If Outputyesno = "Yes" Then crackwidthcheckresultout()

    End Sub
    Sub IRC_crackwidthcheckstart()
        'Conerts the values of sdpbi sheet to sdpbi sheet_IRC showing second limit state values of steel stress permissible value
        Dim rowno, columnno, Runningcolumn, SNo_cracklocal, maxsno As Integer
        Dim Prelocal, MLlocal, MTlocal, MgDllocal, MqLLlocal As Double
        'Step 1 :"Read the input and place it in the global variables"
        Dim Pcrack1(1000), MLcrack1(1000), MTcrack1(1000) As Double      'Pcrack1 = DL+LL, MLcrack1=DL+LL, MTcrack1 = DL+LL
        clearcover_error_thrown = False
        ' The IRC block holds only serial, P, ML and MT, the combined DL+LL values, in one set.
        rowno = oXl.Sheets(sheet1).Range("SDPBi_IRCCrackstart").Row
        columnno = oXl.Sheets(sheet1).Range("SDPBi_IRCCrackstart").Column
        Runningcolumn = 0
        Prelocal = oXl.Sheets(sheet1).Cells(rowno + Runningcolumn, columnno).Value
        While (Prelocal <> 0)
            SNo_cracklocal = Prelocal
            If SNo_cracklocal > maxsno Then maxsno = SNo_cracklocal
            Pcrack1(SNo_cracklocal) = oXl.Sheets(sheet1).Cells(rowno + Runningcolumn, columnno + 1).Value
            MLcrack1(SNo_cracklocal) = oXl.Sheets(sheet1).Cells(rowno + Runningcolumn, columnno + 2).Value
            MTcrack1(SNo_cracklocal) = oXl.Sheets(sheet1).Cells(rowno + Runningcolumn, columnno + 3).Value
            If Pcrack1(SNo_cracklocal) = 0 Then Pcrack1(SNo_cracklocal) = 0.0001
            If MLcrack1(SNo_cracklocal) = 0 Then MLcrack1(SNo_cracklocal) = 0.0001
            Runningcolumn = Runningcolumn + 1
            Prelocal = oXl.Sheets(sheet1).Cells(rowno + Runningcolumn, columnno).Value
        End While
        maxcasenos(6) = maxsno
        ReDim Pcrack_IRC(maxcasenos(6))
        ReDim MLcrack_IRC(maxcasenos(6))
        ReDim MTcrack_IRC(maxcasenos(6))

        ReDim IRC_CrackResult_h(maxcasenos(6))
        ReDim IRC_CrackResult_d(maxcasenos(6))
        ReDim IRC_CrackResult_x(maxcasenos(6))
        ReDim IRC_CrackResult_hceff(maxcasenos(6))
        ReDim IRC_CrackResult_As(maxcasenos(6))
        ReDim IRC_CrackResult_Aceff(maxcasenos(6))
        ReDim IRC_CrackResult_Reinfarea(maxcasenos(6))
        ReDim IRC_CrackResult_barstrain(maxcasenos(6))
        ReDim IRC_CrackResult_barstress(maxcasenos(6))
        ReDim IRC_CrackResult_kt(maxcasenos(6))
        ReDim IRC_CrackResult_fcteff(maxcasenos(6))
        ReDim IRC_CrackResult_Modratio(maxcasenos(6))
        ReDim IRC_CrackResult_straindiff(maxcasenos(6))
        ReDim IRC_CrackResult_min_straindiff(maxcasenos(6))
        ReDim IRC_CrackResult_cover(maxcasenos(6))
        ReDim IRC_CrackResult_eq_diaofbar(maxcasenos(6))
        ReDim IRC_CrackResult_spacinglimit(maxcasenos(6))
        ReDim IRC_CrackResult_actualspacing(maxcasenos(6))
        ReDim IRC_CrackResult_k1(maxcasenos(6))
        ReDim IRC_CrackResult_k2(maxcasenos(6))
        ReDim IRC_CrackResult_crackspacing(maxcasenos(6))
        ReDim IRC_CrackResult_crackwidth(maxcasenos(6))

        For SNo_cracklocal = 1 To maxcasenos(6)
            'Step 2 : "Read the load elevation and the Bending moment from the section tab and assign it to the SDPBi tab."
            Pcrack_IRC(SNo_cracklocal) = Pcrack1(SNo_cracklocal)
            MLcrack_IRC(SNo_cracklocal) = MLcrack1(SNo_cracklocal)
            MTcrack_IRC(SNo_cracklocal) = MTcrack1(SNo_cracklocal)
            Start.txbStatus.AppendText(Environment.NewLine & "   -->> Analyzing Case No " & SNo_cracklocal)

            Prelocal = IRC_crackwidthcheckstep2(SNo_cracklocal)
        Next

        If Outputyesno = "Yes" Then IRC_crackwidthcheckresultout()
    End Sub

    Function IRC_crackwidthcheckstep2(ByVal SNo_loc)

        ' This is set first so anything reading SNo_Global during the case sees the current case
        ' number.
        SNo_Global = SNo_loc

        'Picking up some of the values for analysis. for ultimate values = m,mdash. Md,PLcrack,MLcrack,MTcrack From sdpbi_IRC sheet for each case.
        m = mcrack_IRC
        mdash = mdashcrack_IRC
        P = Pcrack_IRC(SNo_loc)
        ML = MLcrack_IRC(SNo_loc)
        MT = MTcrack_IRC(SNo_loc)
        'Step 3 : "Compute the Neutral Axis Orientation Angle"
        findnathroughstrain()
        'Step 4 : "Instantaneous Rotate the Section to place the Neutral axis Vertical or Horizontal."
        'Also, Inscribe the section and find the other parameters of the compression zone.
        Dim alpha1 As Double = rotationtheta * phi / 180
        ' The order matters: rotate, then section properties, then read NA.
        rotateforcrack()
        section_rfmt_prop()
        ' This must be captured after section_rfmt_prop and before NA is overwritten below, or the
        ' restore step returns the wrong axis.
        Dim actual_NA = NA

        'Pick up the data for the maximum number of cases here.
        IRC_CrackResult_h(SNo_loc) = cracktotaldepth
        IRC_CrackResult_d(SNo_loc) = Math.Abs(crackcentroidy)
        IRC_CrackResult_x(SNo_loc) = crackdc
        ' A compression depth beyond the section depth leaves no tension zone, so hceff is 0, and
        ' Aceff and the reinforcement ratio fall to 0 with it.
        If IRC_CrackResult_x(SNo_loc) > IRC_CrackResult_h(SNo_loc) Then
            IRC_CrackResult_hceff(SNo_loc) = 0
        Else
            ' hceff is the least of 2.5(h-d), (h-x)/3 and h/2. Example: h = 1.0, d = 0.95, x = 0.4
            ' gives min(0.125, 0.2, 0.5) = 0.125.
            IRC_CrackResult_hceff(SNo_loc) = Min(2.5 * (cracktotaldepth - IRC_CrackResult_d(SNo_loc)), (cracktotaldepth - crackdc) / 3)
            '1.Irc_hceff = (h-crackd)/3
            '2.Irc_hceff = h/2
            '3.Irc_hceff= 2.5(h-d)
            IRC_CrackResult_hceff(SNo_loc) = Min(IRC_CrackResult_hceff(SNo_loc), cracktotaldepth / 2)
        End If

        'reverses the sign after action of effective height of concreate in the tension zone mtd  at the change of ne.
        NA = IRC_CrackResult_hceff(SNo_loc) - cracktotaldepth

        rotate()  'bending orientation before the area calculating, obtaining the bending oreientation for effective tension zone area.
        Dim temparea As Double = sec_area2()
        'write the value of Effective area of concrete in tension (Aceff) in the excel output file, which is obtained from gammamn check
        IRC_CrackResult_Aceff(SNo_loc) = (temparea - Concrete_area) * 1000000
        'write the value of Area of reinforcement (As) obtained from gammamn check
        IRC_CrackResult_As(SNo_loc) = cracktensionsteel
        ' Guards the ratio when hceff is 0 and the tension area is empty.
        If IRC_CrackResult_Aceff(SNo_loc) = 0 Then IRC_CrackResult_Reinfarea(SNo_loc) = 0 Else IRC_CrackResult_Reinfarea(SNo_loc) = IRC_CrackResult_As(SNo_loc) / IRC_CrackResult_Aceff(SNo_loc)

        NA = actual_NA  'this is the final step of the algorithm..Set back the Neutral axis.
        ' A second rotate with the restored NA puts the section state back for the steps that
        ' follow.
        rotate()

        'write the value of Jt (IRC_kt) in the excel output file, which is obtained from gammamn check
        IRC_CrackResult_kt(SNo_loc) = IRC_kt
        '1. kt = 0.4
        '2. kt = 0.6

        'kt is the Co eff whose value depends upon load duration . fct.eff is to remain in Ksm/cm2 or tonne/m2
        'write the value of Effective tensile strength of concrete (fct.eff) in the excel output file, which is obtained from gammamn check, in ksm/cm2
        '2014 Effective tensile strength of concrete (fct.eff) in the excel output file, which is obtained from gammamn check, should not be multiplied by 10000
        IRC_CrackResult_fcteff(SNo_loc) = fcteff_IRC
        IRC_CrackResult_Modratio(SNo_loc) = m

        '2014 if minimum c<=cover, then vlaue of c is written in cover. There should be no sum of both together
        'sum of cover( c ) and dia. of stirrup(transerve rein. to reduce the width of crack)
        If ((cc + diastirrup) * 1000) <= cover_IRC Then
            IRC_CrackResult_cover(SNo_loc) = (cc + diastirrup) * 1000
        Else
            IRC_CrackResult_cover(SNo_loc) = cover_IRC
        End If

        IRC_CrackResult_eq_diaofbar(SNo_loc) = equiv_dia

        ' Spacing limit = 5*(bar diameter/2 + cover). Example: diameter 20 and cover 50 give 300.
        IRC_CrackResult_spacinglimit(SNo_loc) = 5 * (equiv_dia / 2 + IRC_CrackResult_cover(SNo_loc))

        'write the value of K1 in the excel output file, which is obtained from k1 surface/entire face of section/Concrete area used irc clause 6.3.1.
        '2014 changed from whole section to tension zone area, which is circular/rectangle partly
        '1. For high bound consider A = circle, which encloses the area of rectangle/circle Partly , which lies in the tension area.
        '2. For lower bound consider A = area of rectangle/circle given.
        IRC_CrackResult_k1(SNo_loc) = k1_IRC

        'write the value of K2 in the excel output file, which is obtained from gammamn check irc clause no. 6.3.6.
        '2014 find mid value between max and min straindiff
        IRC_CrackResult_k2(SNo_loc) = strain_dist_coefficient()

        ' This runs last, after every per-case value above has been stored.
        IRC_crackfinalcalculations(SNo_loc)

        Return 1
    End Function

    Function strain_dist_coefficient()
        Dim strain1_IRC_upper_bound As Double
        Dim strain2_IRC_upper_bound As Double
        Dim strain2_IRC_lower_bound As Double
        Dim strain1_IRC_lower_bound As Double
        Dim strain_average As Double
        Dim strain_dist_coeffi As Double

        'for upper bound     
        strain1_IRC_upper_bound = stressstrain(0, -1 * cracktotaldepth)
        ' Strains are read at the fibre y = -h and at y = 0. The strain at y = 0 is clamped to 0
        ' or below, and both strains are negated, so the coefficient is 0.5 +
        ' strain2/(2*strain1). Example: negated strains 0.001 and 0.0004 give 0.7; strain2 = 0
        ' gives 0.5. The strain at -h must not be zero.
        strain2_IRC_upper_bound = stressstrain(0, 0)
        If strain2_IRC_upper_bound > 0 Then strain2_IRC_upper_bound = 0
        strain1_IRC_upper_bound = strain1_IRC_upper_bound * -1
        strain2_IRC_upper_bound = strain2_IRC_upper_bound * -1

        strain_average = (strain1_IRC_upper_bound + strain2_IRC_upper_bound) / 2
        strain_dist_coeffi = strain_average / strain1_IRC_upper_bound
        Return (strain_dist_coeffi)

    End Function

    Function crackwidthcheckstep2(ByVal SNo_loc)

        SNo_Global = SNo_loc

        'Picking up some of the values for analysis. for ultimate values = m,mdash. Md,PLcrack,MLcrack,MTcrack From sdpbi sheet for each case.
        'Depending upon the types of the Moment (ultimate/service) need to be used.
        m = mcrack
        mdash = mdashcrack
        Dim P1 = Pcrack(SNo_loc, 1)
        Dim ML1 = MLcrack(SNo_loc, 1)
        Dim MT1 = MTcrack(SNo_loc, 1)
        Dim actualEc As Double
        Dim P2 = Pcrack(SNo_loc, 2)
        Dim ML2 = MLcrack(SNo_loc, 2)
        Dim MT2 = MTcrack(SNo_loc, 2)
        Dim t1 As Double
        Dim t2 As Double

        ' Only in interpolated mode are m and mdash replaced by a modulus weighted on the two
        ' moment resultants; otherwise the stored mcrack values stand.
        If mcracktype = "Interpolated" Then
            MgDl = (MT1 ^ 2 + ML1 ^ 2) ^ 0.5
            MqLL = (MT2 ^ 2 + ML2 ^ 2) ^ 0.5

            ' With r = MqLL/MgDl this is Ec_default*(r + 0.5)/(1 + r), so the permanent moment
            ' counts at half modulus and the live moment at full. Example: r = 1 gives
            ' 0.75*Ec_default, r = 0 gives 0.5*Ec_default, and a very large r approaches
            ' Ec_default.
            actualEc = Ec_default * ((MqLL / MgDl) / (1 + MqLL / MgDl)) + Ec_default / (2 * (1 + MqLL / MgDl))

            m = Es / actualEc
            mdash = m
        End If

        ' The neutral axis is found under the combined load, while MgDl and MqLL are later
        ' recomputed per set along that axis.
        P = P1 + P2
        ML = ML1 + ML2
        MT = MT1 + MT2

        'Step 3 : "Compute the Neutral Axis Orientation Angle"
        findnathroughstrain()

        'Step 4 : "Instantaneous Rotate the Section to place the Neutral axis Vertical or Horizontal."
        'Here we are picking up the moments again from sdpbi sheet as we have rotated it.
        Dim alpha1 As Double = rotationtheta * phi / 180
        ' Each set's resultant moment is projected onto the direction alpha1, which must be in the
        ' same angular units Atan2 returns. Example: ML = 3 and MT = 4 give a resultant of 5; it
        ' counts fully when aligned with alpha1, as 0 at 90 degrees off, and as a negative value
        ' beyond that.
        t1 = Math.Atan2(MT1, ML1)
        t2 = Math.Cos(alpha1 - t1)
        MgDl = (MT1 ^ 2 + ML1 ^ 2) ^ 0.5 * t2
        t1 = Math.Atan2(MT2, ML2)
        t2 = Math.Cos(alpha1 - t1)
        MqLL = (MT2 ^ 2 + ML2 ^ 2) ^ 0.5 * t2

        ' Steps 5 to 9 each work on the state left by the previous step, so their order must be
        ' kept.
        rotateforcrack()
        'step 5
        inscribesection()

        'step 6
        crackpoints()

        'Step 7
        'Find the area and section properties of the section under study.
        section_rfmt_prop()

        'Step 8 : Find the effective area in tension.
        tofindbt()

        'Step 9 : Find the parameters for calculating the crack width
        rotate()

        ' This runs only after the final rotate, and its results are copied out below.
        crackfinalcalculations()

        'Write the final values of all the outputs with respect to the load case number under question into the global variables.
        'We shall use these values to print in the output excel file.
        CrackResulttheta(SNo_loc) = rotationtheta
        CrackResultNA(SNo_loc) = NA
        CrackResultAcr(SNo_loc) = finalacr
        CrackResultdc(SNo_loc) = crackdc
        CrackResultdepth(SNo_loc) = cracktotaldepth
        CrackResultstrain1(SNo_loc) = finalstrain1
        CrackResultde(SNo_loc) = finalde
        CrackResultbt(SNo_loc) = crackbt
        CrackResultadash(SNo_loc) = finaladash
        CrackResultMgDL(SNo_loc) = MgDl
        CrackResultMqLL(SNo_loc) = MqLL
        CrackResultstrains(SNo_loc) = finalstrains
        CrackResulttensionsteel(SNo_loc) = cracktensionsteel
        CrackResultdeltainitial(SNo_loc) = finaldeltainitial
        CrackResultdeltae(SNo_loc) = finaldeltae
        CrackResultstrainm(SNo_loc) = finalstrainm
        CrackResultcrack24(SNo_loc) = finalcrack24


        Return 1
    End Function

End Class
