' Turns the curve choices and parameters on an Excel worksheet into tabulated stress-strain points
' for concrete and for reinforcing steel, which the rest of the class reads from shared arrays.
' input_UMC_stress_strain_curves first picks a concrete curve by the text in the named range
' SDPBi_ConcreteCurve and fills strainconc and stressconc. It then picks a steel curve from
' SDPBi_SteelCurve and fills separate compression and tension tables. In every table element 0
' stores the point count, elements 1 onward store the points in order, and maxstrainconc and
' maxstrainsteel record the last usable strain. The stress_strain_curve_read flag makes the work
' happen once, and it is set only after both tables are built.
Imports Newtonsoft.Json
Partial Public Class BIAX
    Inherits System.Windows.Forms.Form


#Region "User defined functions - Checks, invokes, reads, inputs, writes"

#Region "Reads various user inputs like units, stress-strain curves etc"


    ''' <summary>
    ''' Expects Fck, Gmconc, Fy, Gmsteel and Es to be set already, since the built-in curves use
    ''' them directly. Also expects EndAnalysis not to hold "Exit" on entry, because the validation
    ''' steps test that shared value rather than a local one. On any bad input it shows a message
    ''' box, sets EndAnalysis to "Exit" and returns with the flag still False, so a later call
    ''' starts over and re-reads the sheet.
    ''' </summary>
    Sub input_UMC_stress_strain_curves()

        ' Once both tables are built this guard skips all sheet access; to pick up edited sheet
        ' values the flag has to be reset to False first.
        If stress_strain_curve_read = False Then

            ' Held as Object, so every Range, Cells, Row and Column call below is late-bound on
            ' the worksheet object.
            Dim readrange As Object
            ' Fraction of the way from the peak-strain end back to zero for the point being
            ' generated in the loops below.
            Dim no As Double

            ' Every named range and cell read below comes from this one sheet.
            readrange = oXl.Sheets(sheet1)


            'Unconfined Concrete stress-strain curve
            Dim curvetype As String
            Dim conc_start_row, conc_start_col As Integer
            Dim press As Double
            Dim Eunconconc, Eunconcz, Funconcexp As Double
            Dim counttemp As Integer

            'Reinforcement Steel Stress Strain Curve for Unconfined Concrete
            Dim esfy As Double, esfuratio As Double, approxyield, approxfy As Double
            Dim Eunconfinedul As Double
            Dim eunconfineddesign As Double
            Dim counttemp1 As Integer
            ' Integer marker read from the column left of each custom table; the custom loops stop
            ' at the first marker that converts to 0.
            Dim Fukconc As Integer

            'Reinforcement Steel Stress Strain Curve Data
            Dim curvetypesteel As String
            Dim startrow_reinfsteel As Integer, startcol_comp_reinfsteel As Integer


            'Confined Concrete stress-strain curve
            Dim sigma2 As Double, Fcc As Double, Ecc As Double, Ecu As Double


            'Unconfined Concrete Curve Code

            curvetype = readrange.Range("SDPBi_ConcreteCurve").Value 'Curve type selection
            ' Curve names are compared as exact strings, so selection text that differs in case or
            ' spacing falls through to the invalid-selection message at the end of this chain.
            If curvetype = "IRC112:Recto-Parabolic" Then 'Recto-parabolic
                ' Reading a cell whose value cannot convert to Double throws here; the catch
                ' reports the message and returns before any point of this branch is written.
                Try
                    Eunconconc = readrange.Range("SDPBi_CCUltStrain").Value
                    Eunconcz = readrange.Range("SDPBi_CCCharStrain").Value
                    Funconcexp = readrange.Range("SDPBi_CCExponent").Value
                Catch ex As Exception
                    MsgBox("Following error occured while reading inputs of Concrete Stress Strain Curve." & vbLf & ex.Message & "Please Check.", MsgBoxStyle.Critical, My.Settings.App_Name)
                    EndAnalysis = "Exit"
                    Exit Sub
                End Try
                ' Only negative values are rejected, and zero passes. Each failing check shows its
                ' own message before the combined exit below, so the user sees every bad value at
                ' once.
                If Eunconconc < 0 Then
                    MsgBox("Please provide Positive Value for Ultimate/Limiting Strain(Ɛcu) of Concrete Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)
                    EndAnalysis = "Exit"
                End If
                If Eunconcz < 0 Then
                    MsgBox("Please provide Positive Value for Strain at Characteristic Strength(Ɛc) of Concrete Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)
                    EndAnalysis = "Exit"
                End If
                If Funconcexp < 0 Then
                    MsgBox("Please provide Positive Value for Exponent(ɳ) of Concrete Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)
                    EndAnalysis = "Exit"
                End If
                ' Returns after all checks have shown their messages; the arrays are not touched
                ' on this path.
                If EndAnalysis = "Exit" Then
                    Exit Sub
                End If
                ' Design plateau stress. With Fck 30 and Gmconc 1.5 it is 0.67 / 1.5 * 30 = 13.4.
                press = 0.67 / Gmconc * Fck
                ' Reused here as the number of generated points on the rising branch, not as a
                ' yield value; 21 points give 20 equal strain steps.
                approxyield = 21
                For counttemp = 1 To approxyield
                    ' no falls from 1 to 0 as counttemp runs 1 to 21. Counttemp 1 gives 20/20 = 1
                    ' and strain 0, counttemp 11 gives 0.5 and half of Eunconcz, and counttemp 21
                    ' gives 0 and exactly Eunconcz.
                    no = Int(approxyield - counttemp) / (approxyield - 1)
                    strainconc(counttemp) = (1 - no) * Eunconcz
                    ' Only the last generated point reaches Eunconcz, so it takes press exactly.
                    ' The others follow press * (1 - (1 - e/Eunconcz)^n); with n = 2 the midpoint
                    ' gives press * (1 - 0.25) = 0.75 * press.
                    If strainconc(counttemp) >= Eunconcz Then
                        stressconc(counttemp) = press
                    Else
                        stressconc(counttemp) = press * (1 - (1 - strainconc(counttemp) / Eunconcz) ^ Funconcexp)
                    End If
                Next counttemp
                ' Point 22 extends the plateau at the same stress out to the ultimate strain,
                ' making the table 22 points long.
                approxyield = approxyield + 1
                strainconc(approxyield) = Eunconconc
                stressconc(approxyield) = press
                maxstrainconc = strainconc(approxyield)
                ' Element 0 of both arrays carries the point count (22), which tells readers how
                ' many entries are valid.
                strainconc(0) = approxyield
                stressconc(0) = approxyield

            ElseIf curvetype = "IRC112:Confined" Then
                Try
                    Eunconconc = readrange.Range("SDPBi_CCUltStrain").Value
                    Eunconcz = readrange.Range("SDPBi_CCCharStrain").Value
                    Funconcexp = readrange.Range("SDPBi_CCExponent").Value 'Exponent
                    sigma2 = readrange.Range("SDPBi_CCLateralStress").Value
                Catch ex As Exception
                    MsgBox("Following error occured while reading inputs of Concrete Stress Strain Curve." & vbLf & ex.Message & "Please Check.", MsgBoxStyle.Critical, My.Settings.App_Name)
                    EndAnalysis = "Exit"
                    Exit Sub
                End Try
                If Eunconconc < 0 Then
                    MsgBox("Please provide Positive Value for Ultimate/Limiting Strain(Ɛcu) of Concrete Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)
                    EndAnalysis = "Exit"
                End If
                If Eunconcz < 0 Then
                    MsgBox("Please provide Positive Value for Strain at Characteristic Strength(Ɛc) of Concrete Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)
                    EndAnalysis = "Exit"
                End If
                If Funconcexp < 0 Then
                    MsgBox("Please provide Positive Value for Exponent(ɳ) of Concrete Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)
                    EndAnalysis = "Exit"
                End If
                If sigma2 < 0 Then
                    MsgBox("Please provide Positive Value for Effective Lateral Compressive Stress (σ2) of Concrete Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)
                    EndAnalysis = "Exit"
                End If
                If EndAnalysis = "Exit" Then
                    Exit Sub
                End If
                ' Enhanced strength uses two linear rules that meet at sigma2 = 0.05 * Fck. With
                ' Fck 30, sigma2 1 gives 30 + 5 = 35 and sigma2 3 gives 1.125 * 30 + 2.5 * 3 =
                ' 41.25. At sigma2 1.5 both rules give 37.5.
                If sigma2 <= 0.05 * Fck Then
                    Fcc = Fck * (1 + 5 * sigma2 / Fck)
                Else
                    Fcc = Fck * (1.125 + 2.5 * sigma2 / Fck)
                End If
                ' Peak strain grows with the square of the strength ratio: Eunconcz 2 with Fcc 35
                ' over Fck 30 gives 2 * (35/30)^2 ≈ 2.72.
                Ecc = Eunconcz * (Fcc / Fck) ^ 2 'Strain at max. stress
                ' The factor 1000 puts the added term in units of 10⁻³. For example, sigma2 1 and
                ' Fck 30 add 0.2 / 30 * 1000 ≈ 6.67, so an input of 3.5 becomes about 10.17.
                Ecu = Eunconconc + 0.2 * (sigma2 / Fck) * 1000 'Ult. strain
                ' The plateau uses the confined strength Fcc, so it sits above the unconfined
                ' press whenever sigma2 is greater than 0.
                press = 0.67 / Gmconc * Fcc
                approxyield = 21
                ' Same 21-point generation as the recto-parabolic branch, but scaled to Ecc; the
                ' plateau point 22 then runs out to Ecu.
                For counttemp = 1 To approxyield
                    no = Int(approxyield - counttemp) / (approxyield - 1)
                    strainconc(counttemp) = (1 - no) * Ecc
                    If strainconc(counttemp) >= Ecc Then
                        stressconc(counttemp) = press
                    Else
                        stressconc(counttemp) = press * (1 - (1 - strainconc(counttemp) / Ecc) ^ Funconcexp)
                    End If
                Next counttemp
                approxyield = approxyield + 1
                strainconc(approxyield) = Ecu
                stressconc(approxyield) = press
                maxstrainconc = strainconc(approxyield)
                strainconc(0) = approxyield
                stressconc(0) = approxyield

            ElseIf curvetype = "IRC112:Bilinear" Then
                Try
                    Eunconconc = readrange.Range("SDPBi_CCUltStrain").Value
                    Eunconcz = readrange.Range("SDPBi_CCCharStrain").Value
                Catch ex As Exception
                    MsgBox("Following error occured while reading inputs of Concrete Stress Strain Curve." & vbLf & ex.Message & "Please Check.", MsgBoxStyle.Critical, My.Settings.App_Name)
                    EndAnalysis = "Exit"
                    Exit Sub
                End Try
                If Eunconconc < 0 Then
                    MsgBox("Please provide Positive Value for Ultimate/Limiting Strain(Ɛcu) of Concrete Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)
                    EndAnalysis = "Exit"
                End If
                If Eunconcz < 0 Then
                    MsgBox("Please provide Positive Value for Strain at Characteristic Strength(Ɛc) of Concrete Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)
                    EndAnalysis = "Exit"
                End If
                If EndAnalysis = "Exit" Then
                    Exit Sub
                End If
                ' Three points only: a straight line from the origin to press at Eunconcz, then
                ' flat to Eunconconc. No exponent is read for this curve.
                press = 0.67 / Gmconc * Fck
                strainconc(1) = 0
                stressconc(1) = 0
                strainconc(2) = Eunconcz
                stressconc(2) = press
                strainconc(3) = Eunconconc
                stressconc(3) = press
                maxstrainconc = Eunconconc
                ' The count is written as 3 to match the three points just stored.
                strainconc(0) = 3
                stressconc(0) = 3
            ElseIf curvetype = "IRS:Parabolic" Then
                Try
                    Eunconconc = readrange.Range("SDPBi_CCUltStrain").Value
                Catch ex As Exception
                    MsgBox("Following error occured while reading inputs of Concrete Stress Strain Curve." & vbLf & ex.Message & "Please Check.", MsgBoxStyle.Critical, My.Settings.App_Name)
                    EndAnalysis = "Exit"
                    Exit Sub
                End Try
                If Eunconconc < 0 Then
                    MsgBox("Please provide Positive Value for Ultimate/Limiting Strain(Ɛcu) of Concrete Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)
                    EndAnalysis = "Exit"
                End If
                If EndAnalysis = "Exit" Then
                    Exit Sub
                End If
                press = 0.67 / Gmconc * Fck
                approxyield = 21
                For counttemp = 1 To approxyield
                    no = Int(approxyield - counttemp) / (approxyield - 1)
                    ' Peak strain here comes from strength alone: 0.244 * sqrt(Fck / Gmconc). With
                    ' Fck 30 and Gmconc 1.5 this is 0.244 * 4.472 ≈ 1.091, and the ultimate strain
                    ' input only sets the last plateau point.
                    strainconc(counttemp) = (1 - no) * 0.244 * (Fck / Gmconc) ^ 0.5
                    If strainconc(counttemp) >= 0.244 * (Fck / Gmconc) ^ 0.5 Then
                        stressconc(counttemp) = press
                    Else
                        ' Quadratic rising branch. With the same numbers at the peak strain 1.091
                        ' it gives about 26.84 - 13.44 = 13.40, matching press = 13.4, so the
                        ' curve joins the plateau without a jump.
                        stressconc(counttemp) = 5.5 * (Fck / Gmconc) ^ 0.5 * strainconc(counttemp) - 11.28731343283582 * strainconc(counttemp) ^ 2
                    End If
                Next counttemp
                approxyield = approxyield + 1
                strainconc(approxyield) = Eunconconc
                stressconc(approxyield) = press
                maxstrainconc = strainconc(approxyield)
                strainconc(0) = approxyield
                stressconc(0) = approxyield
            ElseIf curvetype = "BS5400:Parabolic" Then
                Try
                    Eunconconc = readrange.Range("SDPBi_CCUltStrain").Value
                Catch ex As Exception
                    MsgBox("Following error occured while reading inputs of Concrete Stress Strain Curve." & vbLf & ex.Message & "Please Check.", MsgBoxStyle.Critical, My.Settings.App_Name)
                    EndAnalysis = "Exit"
                    Exit Sub
                End Try
                If Eunconconc < 0 Then
                    MsgBox("Please provide Positive Value for Ultimate/Limiting Strain(Ɛcu) of Concrete Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)
                    EndAnalysis = "Exit"
                End If
                If EndAnalysis = "Exit" Then
                    Exit Sub
                End If
                ' Same points as the IRS:Parabolic branch, so the two selections produce identical
                ' tables.
                press = 0.67 / Gmconc * Fck
                approxyield = 21
                For counttemp = 1 To approxyield
                    no = Int(approxyield - counttemp) / (approxyield - 1)
                    strainconc(counttemp) = (1 - no) * 0.244 * (Fck / Gmconc) ^ 0.5
                    If strainconc(counttemp) >= 0.244 * (Fck / Gmconc) ^ 0.5 Then
                        stressconc(counttemp) = press
                    Else
                        stressconc(counttemp) = 5.5 * (Fck / Gmconc) ^ 0.5 * strainconc(counttemp) - 11.28731343283582 * strainconc(counttemp) ^ 2
                    End If
                Next counttemp
                approxyield = approxyield + 1
                strainconc(approxyield) = Eunconconc
                stressconc(approxyield) = press
                maxstrainconc = strainconc(approxyield)
                strainconc(0) = approxyield
                stressconc(0) = approxyield
            ElseIf curvetype = "Custom" Then
                ' The row is taken one above the named cell so that counttemp = 1 lands on the
                ' named cell's own row.
                conc_start_row = readrange.Range("SDPBi_UMCConcStrStr").Row - 1
                conc_start_col = readrange.Range("SDPBi_UMCConcStrStr").Column
                counttemp = 1
                ' The marker sits one column left of the named cell. Strain is read one column
                ' right and stress two columns right, so the named cell's own column is not read
                ' in this table.
                Fukconc = readrange.Cells(conc_start_row + counttemp, conc_start_col - 1).Value
                ' Rows are read until a marker converts to 0; a blank marker cell does so and ends
                ' the table.
                While Not Fukconc = 0
                    strainconc(counttemp) = readrange.Cells(conc_start_row + counttemp, conc_start_col + 1).Value
                    stressconc(counttemp) = readrange.Cells(conc_start_row + counttemp, conc_start_col + 2).Value
                    counttemp = counttemp + 1
                    Fukconc = readrange.Cells(conc_start_row + counttemp, conc_start_col - 1).Value
                End While

                ' The limiting strain is taken from the last row read, not found by a search, so
                ' rows are expected in increasing strain. counttemp has gone one past that row,
                ' hence the - 1.
                maxstrainconc = strainconc(counttemp - 1)
                ' If the first marker is already 0, the stored count is 0.
                strainconc(0) = counttemp - 1
                stressconc(0) = counttemp - 1
            Else
                ' An unrecognised selection returns before the steel section, so neither table is
                ' marked as read.
                MsgBox("Please select a valid input for Stress Strain Curve in ""Concrete Curve Selection""", MsgBoxStyle.Critical, My.Settings.App_Name)
                EndAnalysis = "Exit"
                Exit Sub
            End If

            'Reinforcement Symmetrical Steel Stress Strain Code
            curvetypesteel = readrange.Range("SDPBi_SteelCurve").Value
            ' Each steel branch fills four arrays: strain and stress for compression and for
            ' tension. The built-in curves copy the compression strain into the tension strain
            ' array, so both tables share the same strain points.
            If curvetypesteel = "IRC112:Idealised Bilinear" Then
                Try
                    Eunconfinedul = readrange.Range("SDPBi_SCUltStrain").Value
                    esfuratio = readrange.Range("SDPBi_SCStrainRatio").Value
                    esfy = readrange.Range("SDPBi_SCRatio_ft").Value
                Catch ex As Exception
                    MsgBox("Following error occured while reading inputs of Reinforcement Steel Stress Strain Curve." & vbLf & ex.Message & "Please Check.", MsgBoxStyle.Critical, My.Settings.App_Name)
                    EndAnalysis = "Exit"
                    Exit Sub
                End Try
                If Eunconfinedul < 0 Then
                    MsgBox("Please provide Positive Value for ""Ulimate/Limiting Strain (Ɛuk)"" of Reinforcement Steel Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)
                    EndAnalysis = "Exit"
                End If
                ' The strain ratio must lie in 0..1 because it scales the ultimate strain down to
                ' the design strain. An ft/fyk ratio below 1 is rejected because it sets the
                ' stress the sloped branch heads toward.
                If esfuratio > 1 Or esfuratio < 0 Then
                    MsgBox("Please provide Value between 0 and 1 for ""Ratio of Ɛuk & Design Strain (Ɛud)"" of Reinforcement Steel Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)
                    EndAnalysis = "Exit"
                End If
                If esfy < 1 Then
                    MsgBox("Please provide Value greater than 1 for ""Ratio of ft/fyk"" of Reinforcement Steel Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)
                    EndAnalysis = "Exit"
                End If
                If EndAnalysis = "Exit" Then
                    Exit Sub
                End If
                ' Design strain: for example, ratio 0.9 on an ultimate strain of 25 gives 22.5.
                ' approxfy holds k * Fy, the stress the sloped branch would reach at the full
                ' ultimate strain.
                eunconfineddesign = esfuratio * Eunconfinedul
                approxfy = esfy * Fy
                counttemp1 = 1
                straincompsteel(counttemp1) = 0
                stresscompsteel(counttemp1) = 0
                straintensteel(counttemp1) = straincompsteel(counttemp1)
                stresstensteel(counttemp1) = 0
                counttemp1 = 2
                ' approxyield now holds the yield strain in 10⁻³ units: Fy 500, Gmsteel 1.15 and
                ' Es 200000 give 434.78 / 200000 * 1000 ≈ 2.174.
                approxyield = Fy / Gmsteel / Es * 1000
                straincompsteel(counttemp1) = approxyield
                stresscompsteel(counttemp1) = Fy / Gmsteel
                straintensteel(counttemp1) = straincompsteel(counttemp1)
                stresstensteel(counttemp1) = Fy / Gmsteel
                counttemp1 = 3
                straincompsteel(counttemp1) = eunconfineddesign
                ' The third point lies on the line from (yield strain, Fy/Gmsteel) to (ultimate
                ' strain, approxfy/Gmsteel), evaluated at the design strain. With the numbers
                ' above and k 1.08, the slope is (469.57 - 434.78) / (25 - 2.174) ≈ 1.524; times
                ' (22.5 - 2.174) that gives ≈ 30.97, plus 434.78 ≈ 465.8.
                stresscompsteel(counttemp1) = (approxfy / Gmsteel - Fy / Gmsteel) / (Eunconfinedul - approxyield) * (eunconfineddesign - approxyield) + (Fy / Gmsteel)
                straintensteel(counttemp1) = straincompsteel(counttemp1)
                stresstensteel(counttemp1) = stresscompsteel(counttemp1)
                ' The usable limit is the design strain, not the ultimate strain read from the
                ' sheet.
                maxstrainsteel = eunconfineddesign
                ' counttemp1 is set to 0 only to address the count element; the count itself is
                ' the literal 3.
                counttemp1 = 0
                straincompsteel(counttemp1) = 3
                stresscompsteel(counttemp1) = 3
                straintensteel(counttemp1) = straincompsteel(counttemp1)
                stresstensteel(counttemp1) = 3


            ElseIf curvetypesteel = "IRC112:Simplified Bilinear" Then
                Try
                    Eunconfinedul = readrange.Range("SDPBi_SCUltStrain").Value
                    esfuratio = readrange.Range("SDPBi_SCStrainRatio").Value
                Catch ex As Exception
                    MsgBox("Following error occured while reading inputs of Reinforcement Steel Stress Strain Curve." & vbLf & ex.Message & "Please Check.", MsgBoxStyle.Critical, My.Settings.App_Name)
                    EndAnalysis = "Exit"
                    Exit Sub
                End Try

                If Eunconfinedul < 0 Then
                    MsgBox("Please provide Positive Value for ""Ulimate/Limiting Strain (Ɛuk)"" of Reinforcement Steel Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)
                    EndAnalysis = "Exit"
                End If
                If esfuratio > 1 Or esfuratio < 0 Then
                    MsgBox("Please provide Value between 0 and 1 for ""Ratio of Ɛuk & Design Strain (Ɛud)"" of Reinforcement Steel Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)
                    EndAnalysis = "Exit"
                End If
                If EndAnalysis = "Exit" Then
                    Exit Sub
                End If
                ' Forcing esfy to 1 makes approxfy equal Fy, so the slope numerator for the third
                ' point is zero and that point's stress is Fy / Gmsteel, giving a flat top from
                ' yield to the design strain.
                esfy = 1
                eunconfineddesign = esfuratio * Eunconfinedul
                approxfy = esfy * Fy
                counttemp1 = 1
                straincompsteel(counttemp1) = 0
                stresscompsteel(counttemp1) = 0
                straintensteel(counttemp1) = straincompsteel(counttemp1)
                stresstensteel(counttemp1) = 0
                counttemp1 = 2
                approxyield = Fy / Gmsteel / Es * 1000
                straincompsteel(counttemp1) = approxyield
                stresscompsteel(counttemp1) = Fy / Gmsteel
                straintensteel(counttemp1) = straincompsteel(counttemp1)
                stresstensteel(counttemp1) = Fy / Gmsteel
                counttemp1 = 3
                straincompsteel(counttemp1) = eunconfineddesign
                stresscompsteel(counttemp1) = (approxfy / Gmsteel - Fy / Gmsteel) / (Eunconfinedul - approxyield) * (eunconfineddesign - approxyield) + (Fy / Gmsteel)
                straintensteel(counttemp1) = straincompsteel(counttemp1)
                stresstensteel(counttemp1) = stresscompsteel(counttemp1)
                maxstrainsteel = eunconfineddesign
                counttemp1 = 0
                straincompsteel(counttemp1) = 3
                stresscompsteel(counttemp1) = 3
                straintensteel(counttemp1) = straincompsteel(counttemp1)
                stresstensteel(counttemp1) = 3


            ElseIf curvetypesteel = "IRS:Fig4A" Then
                Try
                    Eunconfinedul = readrange.Range("SDPBi_SCUltStrain").Value
                Catch ex As Exception
                    MsgBox("Following error occured while reading inputs of Reinforcement Steel Stress Strain Curve." & vbLf & ex.Message & "Please Check.", MsgBoxStyle.Critical, My.Settings.App_Name)
                    EndAnalysis = "Exit"
                    Exit Sub
                End Try
                ' Unlike the other steel branches, this check returns straight away instead of
                ' collecting further messages.
                If Eunconfinedul < 0 Then
                    MsgBox("Please provide Positive Value for ""Ulimate/Limiting Strain (Ɛuk)"" of Reinforcement Steel Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)
                    EndAnalysis = "Exit"
                    Exit Sub
                End If
                ' Both ratios are fixed at 1, so the design strain equals the ultimate strain and,
                ' as in the simplified bilinear case, the third point stays flat at Fy / Gmsteel.
                esfuratio = 1
                esfy = 1
                eunconfineddesign = esfuratio * Eunconfinedul
                approxfy = esfy * Fy
                counttemp1 = 1
                straincompsteel(counttemp1) = 0
                stresscompsteel(counttemp1) = 0
                straintensteel(counttemp1) = straincompsteel(counttemp1)
                stresstensteel(counttemp1) = 0
                counttemp1 = 2
                approxyield = Fy / Gmsteel / Es * 1000
                straincompsteel(counttemp1) = approxyield
                stresscompsteel(counttemp1) = Fy / Gmsteel
                straintensteel(counttemp1) = straincompsteel(counttemp1)
                stresstensteel(counttemp1) = Fy / Gmsteel
                counttemp1 = 3
                straincompsteel(counttemp1) = eunconfineddesign
                stresscompsteel(counttemp1) = (approxfy / Gmsteel - Fy / Gmsteel) / (Eunconfinedul - approxyield) * (eunconfineddesign - approxyield) + (Fy / Gmsteel)
                straintensteel(counttemp1) = straincompsteel(counttemp1)
                stresstensteel(counttemp1) = stresscompsteel(counttemp1)
                maxstrainsteel = eunconfineddesign
                ' The count is written from counttemp1, which is 3 here, giving the same layout as
                ' the bilinear branches.
                straincompsteel(0) = counttemp1
                stresscompsteel(0) = counttemp1
                straintensteel(0) = counttemp1
                stresstensteel(0) = counttemp1

            ElseIf curvetypesteel = "IRS:Fig4B" Then
                Try
                    Eunconfinedul = readrange.Range("SDPBi_SCUltStrain").Value
                Catch ex As Exception
                    MsgBox("Following error occured while reading inputs of Reinforcement Steel Stress Strain Curve." & vbLf & ex.Message & "Please Check.", MsgBoxStyle.Critical, My.Settings.App_Name)
                    EndAnalysis = "Exit"
                    Exit Sub
                End Try
                ' approxfy is used as a strain here: the strain at full design stress, 2 beyond
                ' the elastic yield strain in 10⁻³ units (4.174 with Fy 500, Gmsteel 1.15, Es
                ' 200000). The ultimate strain must reach it, or the final point would come before
                ' the previous one in strain.
                approxfy = (0.002 + Fy / Gmsteel / Es) * 1000
                If Eunconfinedul < approxfy Then
                    MsgBox("Please provide ""Ulimate/Limiting Strain (Ɛuk)"" of Reinforcement Steel Stress Strain Curve greater than: " & Math.Round(approxfy, 3) & " x 10ˉ³", MsgBoxStyle.Critical, My.Settings.App_Name)
                    EndAnalysis = "Exit"
                    Exit Sub
                End If
                esfuratio = 1
                eunconfineddesign = esfuratio * Eunconfinedul
                counttemp1 = 1
                straincompsteel(counttemp1) = 0
                stresscompsteel(counttemp1) = 0
                straintensteel(counttemp1) = straincompsteel(counttemp1)
                stresstensteel(counttemp1) = 0
                counttemp1 = counttemp1 + 1
                ' Each point from here is a fraction of Fy/Gmsteel, with strain equal to the
                ' elastic part plus an offset of 0, 0.1, 0.3, 0.7, 1.0 or 2.0 (10⁻³ units). With
                ' the numbers above, the strains are about 1.739, 1.948, 2.257, 2.765, 3.120 and
                ' 4.174 for 0.8, 0.85, 0.9, 0.95, 0.975 and 1.0 times 434.78.
                approxfy = 0.8 * Fy / Gmsteel / Es * 1000
                straincompsteel(counttemp1) = approxfy
                stresscompsteel(counttemp1) = 0.8 * Fy / Gmsteel
                straintensteel(counttemp1) = straincompsteel(counttemp1)
                stresstensteel(counttemp1) = stresscompsteel(counttemp1)
                counttemp1 = counttemp1 + 1
                approxfy = (0.0001 + 0.85 * Fy / Gmsteel / Es) * 1000
                straincompsteel(counttemp1) = approxfy
                stresscompsteel(counttemp1) = 0.85 * Fy / Gmsteel
                straintensteel(counttemp1) = straincompsteel(counttemp1)
                stresstensteel(counttemp1) = stresscompsteel(counttemp1)
                counttemp1 = counttemp1 + 1
                approxfy = (0.0003 + 0.9 * Fy / Gmsteel / Es) * 1000
                straincompsteel(counttemp1) = approxfy
                stresscompsteel(counttemp1) = 0.9 * Fy / Gmsteel
                straintensteel(counttemp1) = straincompsteel(counttemp1)
                stresstensteel(counttemp1) = stresscompsteel(counttemp1)
                counttemp1 = counttemp1 + 1
                approxfy = (0.0007 + 0.95 * Fy / Gmsteel / Es) * 1000
                straincompsteel(counttemp1) = approxfy
                stresscompsteel(counttemp1) = 0.95 * Fy / Gmsteel
                straintensteel(counttemp1) = straincompsteel(counttemp1)
                stresstensteel(counttemp1) = stresscompsteel(counttemp1)
                counttemp1 = counttemp1 + 1
                approxfy = (0.001 + 0.975 * Fy / Gmsteel / Es) * 1000
                straincompsteel(counttemp1) = approxfy
                stresscompsteel(counttemp1) = 0.975 * Fy / Gmsteel
                straintensteel(counttemp1) = straincompsteel(counttemp1)
                stresstensteel(counttemp1) = stresscompsteel(counttemp1)
                counttemp1 = counttemp1 + 1
                approxfy = (0.002 + Fy / Gmsteel / Es) * 1000
                straincompsteel(counttemp1) = approxfy
                stresscompsteel(counttemp1) = Fy / Gmsteel
                straintensteel(counttemp1) = straincompsteel(counttemp1)
                stresstensteel(counttemp1) = stresscompsteel(counttemp1)
                counttemp1 = counttemp1 + 1
                ' The final point holds Fy / Gmsteel flat out to the ultimate strain.
                straincompsteel(counttemp1) = eunconfineddesign
                stresscompsteel(counttemp1) = Fy / Gmsteel
                straintensteel(counttemp1) = straincompsteel(counttemp1)
                stresstensteel(counttemp1) = stresscompsteel(counttemp1)
                maxstrainsteel = eunconfineddesign
                ' Eight points in total, so the count is 8.
                straincompsteel(0) = counttemp1
                stresscompsteel(0) = counttemp1
                straintensteel(0) = counttemp1
                stresstensteel(0) = counttemp1

            ElseIf curvetypesteel = "BS5400:Fig2" Then
                Try
                    Eunconfinedul = readrange.Range("SDPBi_SCUltStrain").Value
                Catch ex As Exception
                    MsgBox("Following error occured while reading inputs of Reinforcement Steel Stress Strain Curve." & vbLf & ex.Message & "Please Check.", MsgBoxStyle.Critical, My.Settings.App_Name)
                    EndAnalysis = "Exit"
                    Exit Sub
                End Try
                ' Same lower limit on the ultimate strain as the IRS:Fig4B branch, for the same
                ' ordering reason.
                approxfy = (0.002 + Fy / Gmsteel / Es) * 1000
                If Eunconfinedul < approxfy Then
                    MsgBox("Please provide ""Ulimate/Limiting Strain (Ɛuk)"" of Reinforcement Steel Stress Strain Curve greater than: " & Math.Round(approxfy, 3) & " x 10ˉ³", MsgBoxStyle.Critical, My.Settings.App_Name)
                    EndAnalysis = "Exit"
                    Exit Sub
                End If
                esfuratio = 1
                eunconfineddesign = esfuratio * Eunconfinedul
                counttemp1 = 1
                straincompsteel(counttemp1) = 0
                stresscompsteel(counttemp1) = 0
                straintensteel(counttemp1) = straincompsteel(counttemp1)
                stresstensteel(counttemp1) = 0
                counttemp1 = counttemp1 + 1
                approxfy = 0.8 * Fy / Gmsteel / Es * 1000
                straincompsteel(counttemp1) = approxfy
                stresscompsteel(counttemp1) = 0.8 * Fy / Gmsteel
                straintensteel(counttemp1) = straincompsteel(counttemp1)
                stresstensteel(counttemp1) = stresscompsteel(counttemp1)
                counttemp1 = counttemp1 + 1
                ' The compression knee sits at a fixed strain of 2 (10⁻³ units), independent of
                ' Fy.
                approxfy = 2
                straincompsteel(counttemp1) = approxfy
                ' Compression stress is capped at Fy / (Gmsteel + Fy / 2000): Fy 500 and Gmsteel
                ' 1.15 give 500 / 1.4 ≈ 357.1, below the tension value of 434.8 reached later.
                stresscompsteel(counttemp1) = Fy / (Gmsteel + Fy / 2000)
                straintensteel(counttemp1) = straincompsteel(counttemp1)
                stresstensteel(counttemp1) = stresscompsteel(counttemp1)
                counttemp1 = counttemp1 + 1
                approxfy = (0.002 + Fy / Gmsteel / Es) * 1000
                straincompsteel(counttemp1) = approxfy
                stresscompsteel(counttemp1) = Fy / (Gmsteel + Fy / 2000)
                straintensteel(counttemp1) = straincompsteel(counttemp1)
                ' From here the tension table departs from compression. Tension reaches Fy /
                ' Gmsteel at the strain 2 + yield strain (≈ 4.174 with the numbers above), while
                ' compression stays at its cap.
                stresstensteel(counttemp1) = Fy / Gmsteel
                counttemp1 = counttemp1 + 1
                straincompsteel(counttemp1) = eunconfineddesign
                stresscompsteel(counttemp1) = Fy / (Gmsteel + Fy / 2000)
                straintensteel(counttemp1) = straincompsteel(counttemp1)
                stresstensteel(counttemp1) = Fy / Gmsteel
                maxstrainsteel = eunconfineddesign
                ' Five points in total, so the count is 5.
                straincompsteel(0) = counttemp1
                stresscompsteel(0) = counttemp1
                straintensteel(0) = counttemp1
                stresstensteel(0) = counttemp1


            ElseIf curvetypesteel = "Custom" Then
                ' Same row rule as the custom concrete table: offset by one so counttemp1 = 1 is
                ' the named cell's row. The marker is again read from one column left.
                startrow_reinfsteel = readrange.Range("SDPBi_UMCReinfStrStr").Row - 1
                startcol_comp_reinfsteel = readrange.Range("SDPBi_UMCReinfStrStr").Column
                counttemp1 = 1
                Fukconc = readrange.Cells(startrow_reinfsteel + counttemp1, startcol_comp_reinfsteel - 1).Value
                While Not Fukconc = 0
                    ' Strain is read from the named cell's own column, compression stress from one
                    ' column right and tension stress from two columns right; tension strain
                    ' reuses the compression strain.
                    straincompsteel(counttemp1) = readrange.Cells(startrow_reinfsteel + counttemp1, startcol_comp_reinfsteel).Value
                    stresscompsteel(counttemp1) = readrange.Cells(startrow_reinfsteel + counttemp1, startcol_comp_reinfsteel + 1).Value
                    straintensteel(counttemp1) = straincompsteel(counttemp1)
                    stresstensteel(counttemp1) = readrange.Cells(startrow_reinfsteel + counttemp1, startcol_comp_reinfsteel + 2).Value
                    counttemp1 = counttemp1 + 1
                    Fukconc = readrange.Cells(startrow_reinfsteel + counttemp1, startcol_comp_reinfsteel - 1).Value
                End While
                ' The limit comes from the last row read, so rows are expected in increasing
                ' strain; a table whose first marker is 0 gets a count of 0.
                maxstrainsteel = straintensteel(counttemp1 - 1)
                straincompsteel(0) = counttemp1 - 1
                stresscompsteel(0) = counttemp1 - 1
                straintensteel(0) = counttemp1 - 1
                stresstensteel(0) = counttemp1 - 1
            Else
                ' An unrecognised steel selection returns with the concrete table already filled
                ' but the flag still False, so both tables are rebuilt on the next call.
                MsgBox("Please select a valid input for Stress Strain Curve in ""Reinf. Steel Curve Selection""", MsgBoxStyle.Critical, My.Settings.App_Name)
                EndAnalysis = "Exit"
                Exit Sub
            End If
            ' Set only here, after both tables are complete, so any early return above leaves the
            ' whole routine to run again next time.
            stress_strain_curve_read = True
            ' Drops this routine's reference to the worksheet object.
            readrange = Nothing
        End If
    End Sub

#End Region

#End Region


End Class
