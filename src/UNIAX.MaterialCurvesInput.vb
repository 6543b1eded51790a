' Reads the concrete, reinforcing-steel and prestressing-steel stress–strain curve choices from
' named ranges on an Excel worksheet, and turns each one into a table of strain/stress points held
' in class-level arrays. Each choice either builds its points from formulas, using class-level
' material values (Fck, Gmconc, Fy, Gmsteel, Es, Fy_PT, Gm_PT, Es_PT) plus a few sheet inputs, or
' copies a table the user typed onto the sheet. Every array keeps its point count in element 0 and
' its points from element 1 upward, and the last strain of each curve is stored in maxstrainconc,
' maxstrainsteel or maxstrain_PT. A failed read or a bad input shows a message, sets EndAnalysis
' to "Exit" and leaves the method before the later curves are read. The stress_strain_curve_read
' flag makes later calls skip all of this once the three curves have been built.
Option Strict Off
Option Explicit On

Imports System.Math

Partial Public Class UNIAX

    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' The curves are built in a fixed order: concrete first, then reinforcement, then prestress.
    ''' An early exit therefore leaves the earlier arrays filled and the later ones as they were
    ''' before the call.
    ''' </summary>
    Sub input_UMC_stress_strain_curves()

        ' Declared as Object, so every Range, Cells and Value access below is late-bound. Late
        ' binding only compiles because of Option Strict Off.
        Dim sheet As Object

        ' Only runs while the flag is False. The flag is set at the very end, so any early Exit
        ' Sub leaves it False and the next call reads everything again.
        If stress_strain_curve_read = False Then

            Dim row, col, sum, startrow As Integer
            Dim ConcCurveSel, PTCurveSel, ReinfCurveSel As String
            Dim ConcUltStrain, ConcCharStrain, ConcExponent, ConcLatStress As Double

            ' oXl and sheet1 are class-level; every named range read below is looked up on this
            ' one sheet.
            sheet = oXl.Sheets(sheet1)

            ' The text of this cell must match one of the Case labels exactly. Any other text,
            ' including an empty cell, falls to Case Else and stops the analysis.
            ConcCurveSel = sheet.Range("SDPBi_ConcreteCurve").Value

            Select Case ConcCurveSel

                Case "IRC112:Recto-Parabolic"

                    ' Value comes back as Object and is converted to Double implicitly. Text that
                    ' cannot be converted throws here and is caught below, while an empty cell
                    ' converts to 0 and passes on to the range checks.
                    Try
                        ConcUltStrain = sheet.Range("SDPBi_CCUltStrain").Value
                        ConcCharStrain = sheet.Range("SDPBi_CCCharStrain").Value
                        ConcExponent = sheet.Range("SDPBi_CCExponent").Value
                    Catch ex As Exception
                        MsgBox("Following error occured while reading inputs of Concrete Stress Strain Curve." & vbLf & ex.Message & "Please Check.", MsgBoxStyle.Critical, My.Settings.App_Name)
                        EndAnalysis = "Exit"

                        Exit Sub

                    End Try

                    ' The checks do not exit one by one. Each check only sets EndAnalysis, so the
                    ' user sees every failing message in one run before the single exit check
                    ' further down.
                    If ConcUltStrain < 0 Then

                        MsgBox("Please provide Positive Value for Ultimate/Limiting Strain(Ɛcu) of Concrete Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)

                        EndAnalysis = "Exit"

                    End If
                    If ConcCharStrain < 0 Then

                        MsgBox("Please provide Positive Value for Strain at Characteristic Strength(Ɛc) of Concrete Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)

                        EndAnalysis = "Exit"

                    End If
                    ' The ultimate strain must not be below the strain at characteristic strength,
                    ' because the last point (ConcUltStrain) is appended after the point at
                    ' ConcCharStrain. Equal values pass.
                    If ConcUltStrain < ConcCharStrain Then

                        MsgBox("Please provide value greater than Strain at Characteristic Strength(Ɛc) for Ultimate/Limiting Strain(Ɛcu) of Concrete Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)

                        EndAnalysis = "Exit"

                    End If
                    If ConcExponent < 0 Then

                        MsgBox("Please provide Positive Value for Exponent(ɳ) of Concrete Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)

                        EndAnalysis = "Exit"

                    End If

                    ' This exits if any check above failed. It also exits if EndAnalysis already
                    ' held "Exit" when the method was entered.
                    If EndAnalysis = "Exit" Then Exit Sub

                    Dim strainfactor, stressfactor As Double
                    Dim noofconcpoints As Integer


                    ' This is the plateau stress of the curve: Fck scaled by 0.67 and divided by
                    ' Gmconc. For example, Fck 40 and Gmconc 1.5 give 17.87.
                    stressfactor = 0.67 / Gmconc * Fck
                    ' 21 points give 20 equal strain steps from 0 up to ConcCharStrain. One more
                    ' point is appended after the loop, so the arrays must hold at least index 22.
                    noofconcpoints = 21

                    For col = 1 To noofconcpoints

                        ' strainfactor runs from 1 down to 0. For example, col 1 gives 20/20 = 1
                        ' and a strain of 0, col 11 gives 10/20 = 0.5 and half of ConcCharStrain,
                        ' and col 21 gives 0 and exactly ConcCharStrain.
                        strainfactor = (noofconcpoints - col) / (noofconcpoints - 1)
                        strainconc(col) = (1 - strainfactor) * ConcCharStrain

                        ' Only col 21 reaches this branch, where the strain equals ConcCharStrain.
                        ' It sets the stress straight to the plateau value instead of evaluating
                        ' the power term.
                        If strainconc(col) >= ConcCharStrain Then

                            stressconc(col) = stressfactor

                        Else

                            ' This is the power curve. For example, at half of ConcCharStrain with
                            ' ConcExponent 2 the stress is stressfactor·(1 − 0.5²) =
                            ' 0.75·stressfactor. An exponent of 0 would make every point below the
                            ' peak 0.
                            stressconc(col) = stressfactor * (1 - (1 - strainconc(col) / ConcCharStrain) ^ ConcExponent)

                        End If

                    Next
                    ' A 22nd point is appended at the ultimate strain with the same plateau
                    ' stress, so the curve stays flat from ConcCharStrain out to ConcUltStrain.
                    noofconcpoints += 1
                    strainconc(noofconcpoints) = ConcUltStrain
                    stressconc(noofconcpoints) = stressfactor

                    ' The end of the curve is its largest strain.
                    maxstrainconc = strainconc(noofconcpoints)

                    ' Element 0 of both arrays holds the point count (22 here), not a strain or
                    ' stress value.
                    strainconc(0) = noofconcpoints
                    stressconc(0) = noofconcpoints

                ' Builds the same 21+1 point shape as the recto-parabolic case, but the strength,
                ' peak strain and ultimate strain are raised by the lateral stress read below.
                Case "IRC112:Confined"

                    Try
                        ConcUltStrain = sheet.Range("SDPBi_CCUltStrain").Value
                        ConcCharStrain = sheet.Range("SDPBi_CCCharStrain").Value
                        ConcExponent = sheet.Range("SDPBi_CCExponent").Value
                        ConcLatStress = sheet.Range("SDPBi_CCLateralStress").Value
                    Catch ex As Exception
                        MsgBox("Following error occured while reading inputs of Concrete Stress Strain Curve." & vbLf & ex.Message & "Please Check.", MsgBoxStyle.Critical, My.Settings.App_Name)
                        EndAnalysis = "Exit"

                        Exit Sub

                    End Try

                    If ConcCharStrain < 0 Then

                        MsgBox("Please provide Positive Value for Strain at Characteristic Strength(Ɛc) of Concrete Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)

                        EndAnalysis = "Exit"

                    End If
                    If ConcUltStrain < 0 Then

                        MsgBox("Please provide Positive Value for Ultimate/Limiting Strain(Ɛcu) of Concrete Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)

                        EndAnalysis = "Exit"

                    End If
                    If ConcUltStrain < ConcCharStrain Then

                        MsgBox("Please provide value greater than Strain at Characteristic Strength(Ɛc) for Ultimate/Limiting Strain(Ɛcu) of Concrete Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)

                        EndAnalysis = "Exit"

                    End If
                    If ConcExponent < 0 Then

                        MsgBox("Please provide Positive Value for Exponent(ɳ) of Concrete Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)

                        EndAnalysis = "Exit"

                    End If
                    ' A lateral stress of 0 passes this check and gives the same strength, peak
                    ' and ultimate values as the recto-parabolic case.
                    If ConcLatStress < 0 Then
                        MsgBox("Please provide Positive Value for Effective Lateral Compressive Stress (σ2) of Concrete Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)

                        EndAnalysis = "Exit"

                    End If
                    If EndAnalysis = "Exit" Then Exit Sub


                    Dim strainfactor, stressfactor, effectiveconcstrength, effectiveconcpeakstrain, effectiveconcultstrain As Double
                    Dim noofconcpoints As Integer


                    ' The two branches meet at the boundary. At ConcLatStress = 0.05·Fck both give
                    ' 1.25·Fck. For example, with Fck 40 a lateral stress of 1 gives 40·(1 +
                    ' 0.125) = 45, and a lateral stress of 4 gives 40·(1.125 + 0.25) = 55.
                    If ConcLatStress <= 0.05 * Fck Then
                        effectiveconcstrength = Fck * (1 + 5 * ConcLatStress / Fck)
                    Else
                        effectiveconcstrength = Fck * (1.125 + 2.5 * ConcLatStress / Fck)
                    End If

                    ' The peak strain grows with the square of the strength ratio. For example,
                    ' 45/40 = 1.125 squared is 1.2656, so a ConcCharStrain of 2 becomes about
                    ' 2.53.
                    effectiveconcpeakstrain = ConcCharStrain * (effectiveconcstrength / Fck) ^ 2
                    ' The ×1000 keeps the added term in the same units as the strain inputs. For
                    ' example, a lateral stress of 1 with Fck 40 adds 0.2·1/40·1000 = 5 to
                    ' ConcUltStrain.
                    effectiveconcultstrain = ConcUltStrain + 0.2 * ConcLatStress / Fck * 1000


                    ' The plateau is based on the raised strength, not on Fck.
                    stressfactor = 0.67 / Gmconc * effectiveconcstrength
                    noofconcpoints = 21

                    For col = 1 To noofconcpoints

                        strainfactor = (noofconcpoints - col) / (noofconcpoints - 1)
                        ' Same 20-step grid as above, but spread up to the raised peak strain, so
                        ' col 21 lands exactly on effectiveconcpeakstrain.
                        strainconc(col) = (1 - strainfactor) * effectiveconcpeakstrain

                        If strainconc(col) >= effectiveconcpeakstrain Then

                            stressconc(col) = stressfactor

                        Else

                            stressconc(col) = stressfactor * (1 - (1 - strainconc(col) / effectiveconcpeakstrain) ^ ConcExponent)

                        End If

                    Next
                    noofconcpoints += 1
                    ' The appended last point uses the raised ultimate strain, which also becomes
                    ' maxstrainconc.
                    strainconc(noofconcpoints) = effectiveconcultstrain
                    stressconc(noofconcpoints) = stressfactor

                    maxstrainconc = strainconc(noofconcpoints)

                    strainconc(0) = noofconcpoints
                    stressconc(0) = noofconcpoints


                ' A three-point curve: a straight line from the origin to the peak at
                ' ConcCharStrain, then flat to ConcUltStrain. ConcExponent is not read for this
                ' choice.
                Case "IRC112:Bilinear"

                    Try
                        ConcUltStrain = sheet.Range("SDPBi_CCUltStrain").Value
                        ConcCharStrain = sheet.Range("SDPBi_CCCharStrain").Value
                    Catch ex As Exception
                        MsgBox("Following error occured while reading inputs of Concrete Stress Strain Curve." & vbLf & ex.Message & "Please Check.", MsgBoxStyle.Critical, My.Settings.App_Name)
                        EndAnalysis = "Exit"

                        Exit Sub

                    End Try

                    If ConcCharStrain < 0 Then

                        MsgBox("Please provide Positive Value for Strain at Characteristic Strength(Ɛc) of Concrete Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)

                        EndAnalysis = "Exit"

                    End If
                    If ConcUltStrain < 0 Then

                        MsgBox("Please provide Positive Value for Ultimate/Limiting Strain(Ɛcu) of Concrete Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)

                        EndAnalysis = "Exit"

                    End If
                    If ConcUltStrain < ConcCharStrain Then

                        MsgBox("Please provide value greater than Strain at Characteristic Strength(Ɛc) for Ultimate/Limiting Strain(Ɛcu) of Concrete Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)

                        EndAnalysis = "Exit"

                    End If

                    If EndAnalysis = "Exit" Then Exit Sub

                    Dim concpeakstress As Double

                    ' The same plateau value as the other curves, 0.67·Fck/Gmconc.
                    concpeakstress = 0.67 / Gmconc * Fck

                    ' Points are written directly to indices 1–3. Any values left above index 3
                    ' from an earlier build are not cleared, so the count in element 0 is what
                    ' limits them.
                    strainconc(1) = 0
                    stressconc(1) = 0

                    strainconc(2) = ConcCharStrain
                    stressconc(2) = concpeakstress

                    strainconc(3) = ConcUltStrain
                    stressconc(3) = concpeakstress

                    maxstrainconc = ConcUltStrain

                    ' The count is 3 for this fixed-size curve.
                    strainconc(0) = 3
                    stressconc(0) = 3

                ' Only ConcUltStrain is read here. The peak strain and the curve shape come from
                ' Fck and Gmconc alone, so ConcCharStrain and ConcExponent on the sheet are
                ' ignored.
                Case "IRS:Parabolic"

                    Try
                        ConcUltStrain = sheet.Range("SDPBi_CCUltStrain").Value
                    Catch ex As Exception
                        MsgBox("Following error occured while reading inputs of Concrete Stress Strain Curve." & vbLf & ex.Message & "Please Check.", MsgBoxStyle.Critical, My.Settings.App_Name)

                        EndAnalysis = "Exit"

                        Exit Sub

                    End Try

                    If ConcUltStrain < 0 Then

                        MsgBox("Please provide Positive Value for Ultimate/Limiting Strain(Ɛcu) of Concrete Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)

                        EndAnalysis = "Exit"

                    End If

                    If EndAnalysis = "Exit" Then Exit Sub

                    Dim strainfactor, stressfactor As Double
                    Dim noofconcpoints As Integer

                    stressfactor = 0.67 / Gmconc * Fck
                    noofconcpoints = 21

                    For col = 1 To noofconcpoints

                        strainfactor = (noofconcpoints - col) / (noofconcpoints - 1)
                        ' The grid runs up to a peak strain of 0.244·√(Fck/Gmconc). For example,
                        ' Fck/Gmconc = 25 gives √25 = 5 and a peak strain of 1.22.
                        strainconc(col) = (1 - strainfactor) * 0.244 * ((Fck / Gmconc) ^ 0.5)

                        If strainconc(col) >= 0.244 * ((Fck / Gmconc) ^ 0.5) Then

                            stressconc(col) = stressfactor

                        Else

                            ' This is a parabola in strain that meets the plateau at the peak.
                            ' With Fck/Gmconc = 25 at a strain of 1.22: 5.5·5·1.22 −
                            ' 11.2873·1.4884 ≈ 33.55 − 16.80 = 16.75, which equals stressfactor
                            ' 0.67·25.
                            stressconc(col) = 5.5 * ((Fck / Gmconc) ^ 0.5) * strainconc(col) - 11.28731343283582 * strainconc(col) ^ 2

                        End If

                    Next
                    noofconcpoints += 1
                    ' As in the other parabolic curves, a flat last point is appended at
                    ' ConcUltStrain. No check here makes ConcUltStrain exceed the computed peak
                    ' strain.
                    strainconc(noofconcpoints) = ConcUltStrain
                    stressconc(noofconcpoints) = stressfactor

                    maxstrainconc = strainconc(noofconcpoints)

                    strainconc(0) = noofconcpoints
                    stressconc(0) = noofconcpoints

                ' Builds exactly the same points as the IRS parabolic case above, reading only
                ' ConcUltStrain.
                Case "BS5400:Parabolic"

                    Try
                        ConcUltStrain = sheet.Range("SDPBi_CCUltStrain").Value
                    Catch ex As Exception
                        MsgBox("Following error occured while reading inputs of Concrete Stress Strain Curve." & vbLf & ex.Message & "Please Check.", MsgBoxStyle.Critical, My.Settings.App_Name)

                        EndAnalysis = "Exit"

                        Exit Sub
                    End Try
                    If ConcUltStrain < 0 Then

                        MsgBox("Please provide Positive Value for Ultimate/Limiting Strain(Ɛcu) of Concrete Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)

                        EndAnalysis = "Exit"

                    End If

                    If EndAnalysis = "Exit" Then Exit Sub

                    Dim strainfactor, stressfactor As Double
                    Dim noofconcpoints As Integer

                    stressfactor = 0.67 / Gmconc * Fck
                    noofconcpoints = 21

                    For col = 1 To noofconcpoints

                        strainfactor = (noofconcpoints - col) / (noofconcpoints - 1)
                        strainconc(col) = (1 - strainfactor) * 0.244 * ((Fck / Gmconc) ^ 0.5)

                        If strainconc(col) >= 0.244 * ((Fck / Gmconc) ^ 0.5) Then

                            stressconc(col) = stressfactor

                        Else

                            stressconc(col) = 5.5 * ((Fck / Gmconc) ^ 0.5) * strainconc(col) - 11.28731343283582 * strainconc(col) ^ 2

                        End If

                    Next
                    noofconcpoints += 1
                    strainconc(noofconcpoints) = ConcUltStrain
                    stressconc(noofconcpoints) = stressfactor

                    maxstrainconc = strainconc(noofconcpoints)

                    strainconc(0) = noofconcpoints
                    stressconc(0) = noofconcpoints

                ' Copies a user table from the sheet with no validation. Points are taken in sheet
                ' order until the marker column holds 0.
                Case "Custom"

                    ' row is set one above the named range, so the first pass (sum = 1) reads the
                    ' range's own row.
                    row = sheet.Range("SDPBi_UMCConcStrStr").Row - 1
                    col = sheet.Range("SDPBi_UMCConcStrStr").Column

                    sum = 1
                    ' The column left of the named range acts as a stop marker. A 0 there, or an
                    ' empty cell, which converts to 0, ends the table.
                    startrow = sheet.Cells((row + sum), (col - 1)).Value
                    Do Until startrow = 0

                        ' For concrete, the strain is read from one column right of the named
                        ' range and the stress from two columns right.
                        strainconc(sum) = sheet.Cells((row + sum), (col + 1)).Value
                        stressconc(sum) = sheet.Cells((row + sum), (col + 2)).Value
                        sum = sum + 1
                        startrow = sheet.Cells((row + sum), (col - 1)).Value

                    Loop
                    ' The last row read is taken as the largest strain, so the table is expected
                    ' to be entered in increasing strain order.
                    maxstrainconc = strainconc(sum - 1)

                    ' sum ends one past the last row read, so sum − 1 is the number of points. An
                    ' empty table stores a count of 0.
                    strainconc(0) = sum - 1
                    stressconc(0) = sum - 1

                ' Exits before any steel curve is read, so the steel and prestress arrays keep
                ' whatever they held before.
                Case Else

                    MsgBox("Please select a valid input for Stress Strain Curve in ""Concrete Curve Selection""", MsgBoxStyle.Critical, My.Settings.App_Name)

                    EndAnalysis = "Exit"

                    Exit Sub
            End Select

            ' The steel curves fill four arrays: compression and tension strain and stress. Every
            ' choice except BS5400:Fig2 and Custom writes identical compression and tension
            ' values.
            ReinfCurveSel = sheet.Range("SDPBi_SteelCurve").Value

            Select Case ReinfCurveSel

                ' Three points: the origin, yield at Fy/Gmsteel, and a design point on the rising
                ' line from yield toward the ultimate strain.
                Case "IRC112:Idealised Bilinear"

                    Dim ReinfUltStrain As Double
                    Dim ReinfStrainRatio, ReinfStressRatio As Double

                    Try
                        ReinfUltStrain = sheet.Range("SDPBi_SCUltStrain").Value
                        ReinfStrainRatio = sheet.Range("SDPBi_SCStrainRatio").Value
                        ReinfStressRatio = sheet.Range("SDPBi_SCRatio_ft").Value
                    Catch ex As Exception
                        MsgBox("Following error occured while reading inputs of Reinforcement Steel Stress Strain Curve." & vbLf & ex.Message & "Please Check.", MsgBoxStyle.Critical, My.Settings.App_Name)
                        EndAnalysis = "Exit"

                        Exit Sub

                    End Try
                    If ReinfUltStrain < 0 Then

                        MsgBox("Please provide Positive Value for ""Ulimate/Limiting Strain (Ɛuk)"" of Reinforcement Steel Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)

                        EndAnalysis = "Exit"

                    End If
                    ' The ratio scales the ultimate strain down to the design strain, so it must
                    ' lie between 0 and 1. A ratio of 0 passes here and gives a design strain of
                    ' 0.
                    If ReinfStrainRatio > 1 Or ReinfStrainRatio < 0 Then
                        MsgBox("Please provide Value between 0 and 1 for ""Ratio of Ɛuk & Design Strain (Ɛud)"" of Reinforcement Steel Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)
                        EndAnalysis = "Exit"

                    End If
                    ' The stress ratio may not be below 1, so the hardening line from yield never
                    ' slopes downward.
                    If ReinfStressRatio < 1 Then
                        MsgBox("Please provide Value greater than 1 for ""Ratio of ft/fyk"" of Reinforcement Steel Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)
                        EndAnalysis = "Exit"

                    End If

                    If EndAnalysis = "Exit" Then Exit Sub

                    Dim ReinfDesignStrain, ReinfFyStress, ReinfFtStress, ReinfStrain As Double

                    ' For example, an ultimate strain of 50 with a ratio of 0.9 gives a design
                    ' strain of 45.
                    ReinfDesignStrain = ReinfStrainRatio * ReinfUltStrain
                    ReinfFtStress = ReinfStressRatio * Fy

                    col = 1
                    straincompsteel(col) = 0
                    stresscompsteel(col) = 0
                    ' Tension uses the same strain at every point. Only the stress arrays could
                    ' differ.
                    straintensteel(col) = straincompsteel(col)
                    stresstensteel(col) = 0

                    col = 2
                    ' The yield strain comes from Fy/Gmsteel/Es, scaled by 1000 into the units of
                    ' the strain inputs. For example, Fy 500, Gmsteel 1.15 and Es 200000 give
                    ' 434.78/200000·1000 = 2.174.
                    ReinfStrain = Fy / Gmsteel / Es * 1000
                    straincompsteel(col) = ReinfStrain
                    stresscompsteel(col) = Fy / Gmsteel
                    straintensteel(col) = straincompsteel(col)
                    stresstensteel(col) = Fy / Gmsteel

                    col = 3
                    straincompsteel(col) = ReinfDesignStrain
                    ' Linear interpolation between (yield strain, Fy/Gmsteel) and (ReinfUltStrain,
                    ' ReinfFtStress/Gmsteel). For example, Fy 500, ratio 1.08, ultimate 50, design
                    ' 45: 434.78 + (469.57 − 434.78)/(50 − 2.174)·(45 − 2.174) ≈ 465.9.
                    stresscompsteel(col) = (ReinfFtStress / Gmsteel - Fy / Gmsteel) / (ReinfUltStrain - ReinfStrain) * (ReinfDesignStrain - ReinfStrain) + Fy / Gmsteel
                    straintensteel(col) = straincompsteel(col)
                    stresstensteel(col) = stresscompsteel(col)

                    ' The design strain, not the ultimate strain, ends the steel curve.
                    maxstrainsteel = ReinfDesignStrain

                    col = 0
                    ' The count is 3 for compression and tension alike.
                    straincompsteel(col) = 3
                    stresscompsteel(col) = 3
                    straintensteel(col) = straincompsteel(col)
                    stresstensteel(col) = 3


                ' Same three-point layout as the idealised case, but SDPBi_SCRatio_ft is not read.
                Case "IRC112:Simplified Bilinear"

                    Dim ReinfUltStrain As Double
                    Dim ReinfStrainRatio, ReinfStressRatio As Double
                    Try
                        ReinfUltStrain = sheet.Range("SDPBi_SCUltStrain").Value
                        ReinfStrainRatio = sheet.Range("SDPBi_SCStrainRatio").Value

                    Catch ex As Exception
                        MsgBox("Following error occured while reading inputs of Reinforcement Steel Stress Strain Curve." & vbLf & ex.Message & "Please Check.", MsgBoxStyle.Critical, My.Settings.App_Name)

                        EndAnalysis = "Exit"

                        Exit Sub

                    End Try

                    If ReinfUltStrain < 0 Then

                        MsgBox("Please provide Positive Value for ""Ulimate/Limiting Strain (Ɛuk)"" of Reinforcement Steel Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)

                        EndAnalysis = "Exit"

                    End If
                    If ReinfStrainRatio > 1 Or ReinfStrainRatio < 0 Then
                        MsgBox("Please provide Value between 0 and 1 for ""Ratio of Ɛuk & Design Strain (Ɛud)"" of Reinforcement Steel Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)

                        EndAnalysis = "Exit"

                    End If
                    If EndAnalysis = "Exit" Then Exit Sub

                    Dim ReinfDesignStrain, ReinfFyStress, ReinfFtStress, ReinfStrain As Double

                    ' Forcing the ratio to 1 makes ReinfFtStress equal Fy, so the interpolated
                    ' third point below keeps the yield stress and the curve is flat after yield.
                    ReinfStressRatio = 1

                    ReinfDesignStrain = ReinfStrainRatio * ReinfUltStrain
                    ReinfFtStress = ReinfStressRatio * Fy

                    col = 1
                    straincompsteel(col) = 0
                    stresscompsteel(col) = 0
                    straintensteel(col) = straincompsteel(col)
                    stresstensteel(col) = 0

                    col = 2
                    ReinfStrain = Fy / Gmsteel / Es * 1000
                    straincompsteel(col) = ReinfStrain
                    stresscompsteel(col) = Fy / Gmsteel
                    straintensteel(col) = straincompsteel(col)
                    stresstensteel(col) = Fy / Gmsteel

                    col = 3
                    straincompsteel(col) = ReinfDesignStrain
                    ' With ReinfFtStress = Fy, the slope term is 0 and this reduces to Fy/Gmsteel
                    ' at the design strain.
                    stresscompsteel(col) = (ReinfFtStress / Gmsteel - Fy / Gmsteel) / (ReinfUltStrain - ReinfStrain) * (ReinfDesignStrain - ReinfStrain) + Fy / Gmsteel
                    straintensteel(col) = straincompsteel(col)
                    stresstensteel(col) = stresscompsteel(col)

                    maxstrainsteel = ReinfDesignStrain


                    col = 0
                    straincompsteel(col) = 3
                    stresscompsteel(col) = 3
                    straintensteel(col) = straincompsteel(col)
                    stresstensteel(col) = 3

                ' Only the ultimate strain is read. Both ratios are fixed at 1, so the curve is
                ' elastic up to yield and then flat to ReinfUltStrain.
                Case "IRS:Fig4A"

                    Dim ReinfDesignStrain, ReinfUltStrain, ReinfFtStress, ReinfFyStress, ReinfStrain As Double
                    Dim ReinfStrainRatio, ReinfStressRatio As Double

                    Try
                        ReinfUltStrain = sheet.Range("SDPBi_SCUltStrain").Value

                    Catch ex As Exception
                        MsgBox("Following error occured while reading inputs of Reinforcement Steel Stress Strain Curve." & vbLf & ex.Message & "Please Check.", MsgBoxStyle.Critical, My.Settings.App_Name)

                        EndAnalysis = "Exit"

                        Exit Sub

                    End Try
                    If ReinfUltStrain < 0 Then

                        MsgBox("Please provide Positive Value for ""Ulimate/Limiting Strain (Ɛuk)"" of Reinforcement Steel Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)

                        EndAnalysis = "Exit"

                        ' Unlike the other choices, this check leaves at once instead of
                        ' collecting further messages.
                        Exit Sub

                    End If
                    ' With both ratios at 1, the design strain equals ReinfUltStrain and the third
                    ' stress equals Fy/Gmsteel.
                    ReinfStrainRatio = 1
                    ReinfStressRatio = 1


                    ReinfDesignStrain = ReinfStrainRatio * ReinfUltStrain
                    ReinfFtStress = ReinfStressRatio * Fy

                    col = 1
                    straincompsteel(col) = 0
                    stresscompsteel(col) = 0
                    straintensteel(col) = straincompsteel(col)
                    stresstensteel(col) = 0

                    col = 2
                    ReinfStrain = Fy / Gmsteel / Es * 1000
                    straincompsteel(col) = ReinfStrain
                    stresscompsteel(col) = Fy / Gmsteel
                    straintensteel(col) = straincompsteel(col)
                    stresstensteel(col) = Fy / Gmsteel

                    col = 3
                    straincompsteel(col) = ReinfDesignStrain
                    stresscompsteel(col) = (ReinfFtStress / Gmsteel - Fy / Gmsteel) / (ReinfUltStrain - ReinfStrain) * (ReinfDesignStrain - ReinfStrain) + Fy / Gmsteel
                    straintensteel(col) = straincompsteel(col)
                    stresstensteel(col) = stresscompsteel(col)

                    maxstrainsteel = ReinfDesignStrain

                    ' col is still 3 from the last point, so the count stored is 3.
                    straincompsteel(0) = col
                    stresscompsteel(0) = col
                    straintensteel(0) = col
                    stresstensteel(0) = col


                ' An eight-point curve that bends gradually from 0.8·Fy/Gmsteel up to Fy/Gmsteel
                ' and then stays flat to the ultimate strain.
                Case "IRS:Fig4B"

                    Dim ReinfDesignStrain, ReinfUltStrain, ReinfFtStress, ReinfFyStress, ReinfStrain As Double
                    Dim ReinfStrainRatio, ReinfStressRatio, ReinfMaxStrain As Double

                    Try
                        ReinfUltStrain = sheet.Range("SDPBi_SCUltStrain").Value

                    Catch ex As Exception
                        MsgBox("Following error occured while reading inputs of Reinforcement Steel Stress Strain Curve." & vbLf & ex.Message & "Please Check.", MsgBoxStyle.Critical, My.Settings.App_Name)

                        EndAnalysis = "Exit"

                        Exit Sub

                    End Try

                    ' The ultimate strain must reach the strain of the seventh point. Otherwise
                    ' the last point would sit left of the one before it. For example, Fy 500,
                    ' Gmsteel 1.15 and Es 200000 give (0.002 + 0.002174)·1000 = 4.174.
                    ReinfMaxStrain = (0.002 + Fy / Gmsteel / Es) * 1000

                    If ReinfUltStrain < ReinfMaxStrain Then

                        MsgBox("Please provide ""Ulimate/Limiting Strain (Ɛuk)"" of Reinforcement Steel Stress Strain Curve greater than: " & Round(ReinfMaxStrain, 3) & " x 10ˉ³", MsgBoxStyle.Critical, My.Settings.App_Name)

                        EndAnalysis = "Exit"

                        Exit Sub

                    End If

                    ReinfStrainRatio = 1
                    ReinfDesignStrain = ReinfStrainRatio * ReinfUltStrain

                    col = 1
                    straincompsteel(col) = 0
                    stresscompsteel(col) = 0
                    straintensteel(col) = straincompsteel(col)
                    stresstensteel(col) = 0

                    col += 1
                    ' With Fy 500, Gmsteel 1.15 and Es 200000, the points run 1.739 at 347.8,
                    ' 1.948 at 369.6, 2.257 at 391.3, 2.765 at 413.0, 3.120 at 423.9 and 4.174 at
                    ' 434.8.
                    ReinfStrain = (0.8 * Fy) / Gmsteel / Es * 1000
                    straincompsteel(col) = ReinfStrain
                    stresscompsteel(col) = 0.8 * Fy / Gmsteel
                    straintensteel(col) = straincompsteel(col)
                    stresstensteel(col) = stresscompsteel(col)

                    col += 1
                    ' The fixed offset is an absolute strain added before the ×1000, so 0.0001
                    ' shifts the point by 0.1 in the stored units.
                    ReinfStrain = (0.0001 + 0.85 * Fy / Gmsteel / Es) * 1000
                    straincompsteel(col) = ReinfStrain
                    stresscompsteel(col) = 0.85 * Fy / Gmsteel
                    straintensteel(col) = straincompsteel(col)
                    stresstensteel(col) = stresscompsteel(col)

                    col += 1
                    ReinfStrain = (0.0003 + 0.9 * Fy / Gmsteel / Es) * 1000
                    straincompsteel(col) = ReinfStrain
                    stresscompsteel(col) = (0.9 * Fy) / Gmsteel
                    straintensteel(col) = straincompsteel(col)
                    stresstensteel(col) = stresscompsteel(col)

                    col += 1
                    ReinfStrain = (0.0007 + 0.95 * Fy / Gmsteel / Es) * 1000
                    straincompsteel(col) = ReinfStrain
                    stresscompsteel(col) = (0.95 * Fy) / Gmsteel
                    straintensteel(col) = straincompsteel(col)
                    stresstensteel(col) = stresscompsteel(col)

                    col += 1
                    ReinfStrain = (0.001 + 0.975 * Fy / Gmsteel / Es) * 1000
                    straincompsteel(col) = ReinfStrain
                    stresscompsteel(col) = (0.975 * Fy) / Gmsteel
                    straintensteel(col) = straincompsteel(col)
                    stresstensteel(col) = stresscompsteel(col)

                    col += 1
                    ReinfStrain = (0.002 + Fy / Gmsteel / Es) * 1000
                    straincompsteel(col) = ReinfStrain
                    stresscompsteel(col) = Fy / Gmsteel
                    straintensteel(col) = straincompsteel(col)
                    stresstensteel(col) = stresscompsteel(col)

                    col += 1
                    ' The last point repeats the yield stress out to ReinfUltStrain. If the two
                    ' strains are equal, the final segment has zero length.
                    straincompsteel(col) = ReinfDesignStrain
                    stresscompsteel(col) = Fy / Gmsteel
                    straintensteel(col) = straincompsteel(col)
                    stresstensteel(col) = stresscompsteel(col)
                    maxstrainsteel = ReinfDesignStrain

                    ' col has reached 8, which becomes the point count.
                    straincompsteel(0) = col
                    stresscompsteel(0) = col
                    straintensteel(0) = col
                    stresstensteel(0) = col


                ' Compression and tension differ in this curve. Compression is capped at
                ' Fy/(Gmsteel + Fy/2000) from a strain of 2 onward, while tension rises to
                ' Fy/Gmsteel at the fourth point.
                Case "BS5400:Fig2"

                    Dim ReinfDesignStrain, ReinfUltStrain, ReinfFtStress, ReinfFyStress, ReinfStrain As Double
                    Dim ReinfStrainRatio, ReinfStressRatio, ReinfMaxStrain As Double

                    Try
                        ReinfUltStrain = sheet.Range("SDPBi_SCUltStrain").Value

                    Catch ex As Exception
                        MsgBox("Following error occured while reading inputs of Reinforcement Steel Stress Strain Curve." & vbLf & ex.Message & "Please Check.", MsgBoxStyle.Critical, My.Settings.App_Name)

                        EndAnalysis = "Exit"

                        Exit Sub

                    End Try

                    ReinfMaxStrain = (0.002 + Fy / Gmsteel / Es) * 1000

                    If ReinfUltStrain < ReinfMaxStrain Then

                        MsgBox("Please provide ""Ulimate/Limiting Strain (Ɛuk)"" of Reinforcement Steel Stress Strain Curve greater than: " & Round(ReinfMaxStrain, 3) & " x 10ˉ³", MsgBoxStyle.Critical, My.Settings.App_Name)

                        EndAnalysis = "Exit"

                        Exit Sub


                    End If

                    ReinfStrainRatio = 1
                    ReinfDesignStrain = ReinfStrainRatio * ReinfUltStrain

                    col = 1
                    straincompsteel(col) = 0
                    stresscompsteel(col) = 0
                    straintensteel(col) = straincompsteel(col)
                    stresstensteel(col) = 0

                    col += 1
                    ReinfStrain = (0.8 * Fy) / Gmsteel / Es * 1000
                    straincompsteel(col) = ReinfStrain
                    stresscompsteel(col) = 0.8 * Fy / Gmsteel
                    straintensteel(col) = straincompsteel(col)
                    stresstensteel(col) = stresscompsteel(col)

                    col += 1
                    ' A fixed strain of 2 in the stored units, independent of Fy and Es.
                    ReinfStrain = 2
                    straincompsteel(col) = ReinfStrain
                    ' For example, Fy 460 and Gmsteel 1.15 give 460/(1.15 + 0.23) ≈ 333.3. Tension
                    ' at this point uses the same value.
                    stresscompsteel(col) = Fy / (Gmsteel + Fy / 2000)
                    straintensteel(col) = straincompsteel(col)
                    stresstensteel(col) = stresscompsteel(col)

                    col += 1
                    ReinfStrain = (0.002 + Fy / Gmsteel / Es) * 1000
                    straincompsteel(col) = ReinfStrain
                    stresscompsteel(col) = Fy / (Gmsteel + Fy / 2000)
                    straintensteel(col) = straincompsteel(col)
                    ' From this point on the tension stress is Fy/Gmsteel (400 in the example)
                    ' while compression stays at about 333.3, so only the tension curve steps up
                    ' here.
                    stresstensteel(col) = Fy / Gmsteel

                    col += 1
                    straincompsteel(col) = ReinfDesignStrain
                    stresscompsteel(col) = Fy / (Gmsteel + Fy / 2000)
                    straintensteel(col) = straincompsteel(col)
                    stresstensteel(col) = Fy / Gmsteel
                    maxstrainsteel = ReinfDesignStrain

                    ' col has reached 5, which becomes the point count.
                    straincompsteel(0) = col
                    stresscompsteel(0) = col
                    straintensteel(0) = col
                    stresstensteel(0) = col

                ' Reads a user table with no validation, using the same stop-marker column as the
                ' concrete table.
                Case "Custom"

                    row = sheet.Range("SDPBi_UMCReinfStrStr").Row - 1
                    col = sheet.Range("SDPBi_UMCReinfStrStr").Column

                    sum = 1
                    startrow = sheet.Cells((row + sum), (col - 1)).Value

                    Do Until startrow = 0

                        ' For steel, the strain is in the named range's own column, the
                        ' compression stress one column right and the tension stress two columns
                        ' right. Both directions share the one strain column.
                        straincompsteel(sum) = sheet.Cells((row + sum), col).Value
                        stresscompsteel(sum) = sheet.Cells((row + sum), (col + 1)).Value

                        straintensteel(sum) = straincompsteel(sum)
                        stresstensteel(sum) = sheet.Cells((row + sum), (col + 2)).Value

                        sum = sum + 1
                        startrow = sheet.Cells((row + sum), (col - 1)).Value
                    Loop

                    ' The last row is taken as the largest strain, so rows are expected in
                    ' increasing strain order.
                    maxstrainsteel = straintensteel(sum - 1)

                    straincompsteel(0) = sum - 1
                    stresscompsteel(0) = sum - 1
                    straintensteel(0) = sum - 1
                    stresstensteel(0) = sum - 1

                ' Exits before the prestress curve is read, so strain_PT and stress_PT keep their
                ' previous contents.
                Case Else

                    MsgBox("Please select a valid input for Stress Strain Curve in ""Reinf. Steel Curve Selection""", MsgBoxStyle.Critical, My.Settings.App_Name)

                    EndAnalysis = "Exit"

                    Exit Sub
            End Select


            ' The prestress curves fill strain_PT and stress_PT, with the count in element 0 as
            ' for the other materials.
            PTCurveSel = sheet.Range("SDPBi_PTCurve").Value

            Select Case PTCurveSel
                ' Three points: the origin, a point at PStressRatio·Fy_PT/Gm_PT on the elastic
                ' line, and a design point on the line from there toward Fy_PT/Gm_PT at the
                ' ultimate strain.
                Case "IRC112:Idealised Bilinear"

                    Dim PUltStrain, PStrainRatio, PStressRatio As Double
                    Dim PDStrain, PDStress, PFtStress, PFyStress, PStrain As Double

                    Try
                        PUltStrain = sheet.Range("SDPBi_PTUltStrain").Value
                        PStrainRatio = sheet.Range("SDPBi_PTStrainRatio").Value
                        PStressRatio = sheet.Range("SDPBi_PTRatio_fpk").Value
                    Catch ex As Exception
                        MsgBox("Following error occured while reading inputs of Prestress Steel Stress Strain Curve." & vbLf & ex.Message & "Please Check.", MsgBoxStyle.Critical, My.Settings.App_Name)
                        EndAnalysis = "Exit"

                        Exit Sub
                    End Try

                    If PUltStrain < 0 Then

                        MsgBox("Please provide Positive Value for ""Ulimate/Limiting Strain (Ɛuk)"" of Prestress Steel Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)

                        EndAnalysis = "Exit"

                    End If
                    If PStrainRatio > 1 Or PStrainRatio < 0 Then
                        MsgBox("Please provide Value between 0 and 1 for ""Ratio of Ɛuk & Design Strain (Ɛud)"" of Prestress Steel Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)
                        EndAnalysis = "Exit"

                    End If
                    ' Here the stress ratio must lie between 0 and 1, the opposite of the
                    ' reinforcement check. The kink therefore sits at or below Fy_PT, and the line
                    ' rises toward Fy_PT.
                    If PStressRatio > 1 Or PStressRatio < 0 Then
                        MsgBox("Please provide Value between 0 and 1 for ""Ratio of fp0.1k/fpk"" of Prestress Steel Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)
                        EndAnalysis = "Exit"

                    End If
                    If EndAnalysis = "Exit" Then Exit Sub

                    ' The design strain is the ultimate strain scaled by the ratio, as for
                    ' reinforcement.
                    PDStrain = PStrainRatio * PUltStrain
                    PFtStress = PStressRatio * Fy_PT

                    col = 1
                    strain_PT(col) = 0
                    stress_PT(col) = 0

                    col = 2
                    ' For example, Fy_PT 1860, ratio 0.9, Gm_PT 1.15 and Es_PT 195000 give a
                    ' stress of 1455.65 and a strain of 1455.65/195000·1000 ≈ 7.465.
                    PStrain = PFtStress / Gm_PT / Es_PT * 1000
                    strain_PT(col) = PStrain
                    stress_PT(col) = PFtStress / Gm_PT

                    col = 3
                    strain_PT(col) = PDStrain
                    ' Continuing the example with an ultimate strain of 35 and a strain ratio of
                    ' 0.9: 1455.65 + (1617.39 − 1455.65)/(35 − 7.465)·(31.5 − 7.465) ≈ 1596.8.
                    stress_PT(col) = (Fy_PT / Gm_PT - PFtStress / Gm_PT) / (PUltStrain - PStrain) * (PDStrain - PStrain) + PFtStress / Gm_PT
                    maxstrain_PT = PDStrain

                    col = 0
                    strain_PT(col) = 3
                    stress_PT(col) = 3

                ' SDPBi_PTStrainRatio is not read. The strain ratio is forced to 1 below, so the
                ' curve runs out to the full ultimate strain.
                Case "IRC112:Simplified Bilinear"

                    Dim PUltStrain, PStrainRatio, PStressRatio As Double
                    Dim PDStrain, PDStress, PFtStress, PFyStress, PStrain As Double

                    Try
                        PUltStrain = sheet.Range("SDPBi_PTUltStrain").Value
                        PStressRatio = sheet.Range("SDPBi_PTRatio_fpk").Value
                    Catch ex As Exception
                        MsgBox("Following error occured while reading inputs of Prestress Steel Stress Strain Curve." & vbLf & ex.Message & "Please Check.", MsgBoxStyle.Critical, My.Settings.App_Name)
                        EndAnalysis = "Exit"

                        Exit Sub

                    End Try

                    If PUltStrain < 0 Then

                        MsgBox("Please provide Positive Value for ""Ulimate/Limiting Strain (Ɛuk)"" of Prestress Steel Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)

                        EndAnalysis = "Exit"

                    End If
                    If PStressRatio > 1 Or PStressRatio < 0 Then

                        MsgBox("Please provide Value between 0 and 1 for ""Ratio of fp0.1k/fpk"" of Prestress Steel Stress Strain Curve.", MsgBoxStyle.Critical, My.Settings.App_Name)

                        EndAnalysis = "Exit"

                    End If

                    If EndAnalysis = "Exit" Then Exit Sub

                    ' With a ratio of 1, the design strain equals PUltStrain.
                    PStrainRatio = 1

                    PDStrain = PStrainRatio * PUltStrain
                    PFtStress = PStressRatio * Fy_PT

                    col = 1

                    strain_PT(col) = 0
                    stress_PT(col) = 0

                    col = 2

                    PStrain = PFtStress / Gm_PT / Es_PT * 1000
                    strain_PT(col) = PStrain
                    stress_PT(col) = PFtStress / Gm_PT

                    col = 3

                    strain_PT(col) = PDStrain
                    ' The third point keeps the kink stress, so the curve is flat after the
                    ' elastic line rather than rising toward Fy_PT/Gm_PT.
                    stress_PT(col) = PFtStress / Gm_PT
                    maxstrain_PT = PDStrain

                    col = 0

                    strain_PT(col) = 3
                    stress_PT(col) = 3

                ' Reads nothing from the sheet and does not divide by Gm_PT. The stresses are
                ' fixed fractions of Fy_PT, and the curve ends at its sixth point with no flat
                ' tail.
                Case "IRC112:Fig6.3"

                    col = 1
                    strain_PT(col) = 0
                    stress_PT(col) = 0

                    col += 1
                    Dim PStrain As Double
                    ' For example, Fy_PT 1860 and Es_PT 195000 give 1488 at a strain of 7.631. The
                    ' later offsets (0.0005, 0.001, 0.002, 0.005) are absolute strains added
                    ' before the ×1000.
                    PStrain = 0.8 * Fy_PT / Es_PT * 1000
                    strain_PT(col) = PStrain
                    stress_PT(col) = 0.8 * Fy_PT

                    col += 1
                    PStrain = (0.0005 + 0.84 * Fy_PT / Es_PT) * 1000
                    strain_PT(col) = PStrain
                    stress_PT(col) = 0.84 * Fy_PT

                    col += 1
                    PStrain = (0.001 + 0.87 * Fy_PT / Es_PT) * 1000
                    strain_PT(col) = PStrain
                    stress_PT(col) = 0.87 * Fy_PT

                    col += 1
                    PStrain = (0.002 + 0.9 * Fy_PT / Es_PT) * 1000
                    strain_PT(col) = PStrain
                    stress_PT(col) = 0.9 * Fy_PT

                    col += 1
                    PStrain = (0.005 + 0.95 * Fy_PT / Es_PT) * 1000
                    strain_PT(col) = PStrain
                    stress_PT(col) = 0.95 * Fy_PT
                    ' The last computed point sets the maximum strain. With the example values
                    ' this is 5 + 1767/195000·1000 ≈ 14.06.
                    maxstrain_PT = PStrain

                    ' col has reached 6, which becomes the point count.
                    strain_PT(0) = col
                    stress_PT(0) = col

                ' Builds exactly the same six points as IRC112:Fig6.3.
                Case "IRS:Fig2A"

                    col = 1
                    strain_PT(col) = 0
                    stress_PT(col) = 0

                    col += 1
                    Dim PStrain As Double
                    PStrain = 0.8 * Fy_PT / Es_PT * 1000
                    strain_PT(col) = PStrain
                    stress_PT(col) = 0.8 * Fy_PT

                    col += 1
                    PStrain = (0.0005 + 0.84 * Fy_PT / Es_PT) * 1000
                    strain_PT(col) = PStrain
                    stress_PT(col) = 0.84 * Fy_PT

                    col += 1
                    PStrain = (0.001 + 0.87 * Fy_PT / Es_PT) * 1000
                    strain_PT(col) = PStrain
                    stress_PT(col) = 0.87 * Fy_PT

                    col += 1
                    PStrain = (0.002 + 0.9 * Fy_PT / Es_PT) * 1000
                    strain_PT(col) = PStrain
                    stress_PT(col) = 0.9 * Fy_PT

                    col += 1
                    PStrain = (0.005 + 0.95 * Fy_PT / Es_PT) * 1000
                    strain_PT(col) = PStrain
                    stress_PT(col) = 0.95 * Fy_PT
                    maxstrain_PT = PStrain

                    strain_PT(0) = col
                    stress_PT(0) = col

                ' Same six-point layout, but with the stress fractions 0.7, 0.77, 0.81, 0.85 and
                ' 0.95 of Fy_PT. For example, Fy_PT 1860 puts the second point at 1302 and a
                ' strain of 6.677.
                Case "IRS:Fig2B"

                    col = 1
                    strain_PT(col) = 0
                    stress_PT(col) = 0

                    col += 1
                    Dim PStrain As Double
                    PStrain = 0.7 * Fy_PT / Es_PT * 1000
                    strain_PT(col) = PStrain
                    stress_PT(col) = 0.7 * Fy_PT

                    col += 1
                    PStrain = (0.0005 + 0.77 * Fy_PT / Es_PT) * 1000
                    strain_PT(col) = PStrain
                    stress_PT(col) = 0.77 * Fy_PT

                    col += 1
                    PStrain = (0.001 + 0.81 * Fy_PT / Es_PT) * 1000
                    strain_PT(col) = PStrain
                    stress_PT(col) = 0.81 * Fy_PT

                    col += 1
                    PStrain = (0.002 + 0.85 * Fy_PT / Es_PT) * 1000
                    strain_PT(col) = PStrain
                    stress_PT(col) = 0.85 * Fy_PT

                    col += 1
                    PStrain = (0.005 + 0.95 * Fy_PT / Es_PT) * 1000
                    strain_PT(col) = PStrain
                    stress_PT(col) = 0.95 * Fy_PT
                    maxstrain_PT = PStrain

                    strain_PT(0) = col
                    stress_PT(0) = col


                ' A four-point curve: elastic up to 0.8·Fy_PT/Gm_PT, then a straight line to
                ' Fy_PT/Gm_PT, then flat to the ultimate strain.
                Case "BS5400:Fig3"

                    Dim PUltStrain, PBStrain As Double

                    Try
                        PUltStrain = sheet.Range("SDPBi_PTUltStrain").Value
                    Catch ex As Exception
                        MsgBox("Following error occured while reading inputs of Prestress Steel Stress Strain Curve." & vbLf & ex.Message & "Please Check.", MsgBoxStyle.Critical, My.Settings.App_Name)

                        EndAnalysis = "Exit"

                        Exit Sub
                    End Try

                    ' The ultimate strain must reach the strain of the third point so the flat
                    ' tail does not run backward. For example, Fy_PT 1860, Gm_PT 1.15 and Es_PT
                    ' 195000 give (0.005 + 0.008294)·1000 ≈ 13.29.
                    PBStrain = (0.005 + Fy_PT / Gm_PT / Es_PT) * 1000

                    If PUltStrain < PBStrain Then

                        MsgBox("Please provide ""Ulimate/Limiting Strain (Ɛuk)"" of Prestress Steel Stress Strain Curve greater than: " & Round(PBStrain, 3) & " x 10ˉ³", MsgBoxStyle.Critical, My.Settings.App_Name)

                        EndAnalysis = "Exit"

                        Exit Sub

                    End If

                    col = 1
                    strain_PT(col) = 0
                    stress_PT(col) = 0

                    col += 1
                    ' PBStrain is reused as a working value for each point after its use in the
                    ' check above.
                    PBStrain = 0.8 * Fy_PT / Gm_PT / Es_PT * 1000
                    strain_PT(col) = PBStrain
                    stress_PT(col) = 0.8 * Fy_PT / Gm_PT

                    col += 1
                    PBStrain = (0.005 + Fy_PT / Gm_PT / Es_PT) * 1000
                    strain_PT(col) = PBStrain
                    stress_PT(col) = Fy_PT / Gm_PT

                    col += 1
                    ' The flat tail ends at the user's ultimate strain, which also becomes
                    ' maxstrain_PT.
                    strain_PT(col) = PUltStrain
                    stress_PT(col) = Fy_PT / Gm_PT
                    maxstrain_PT = PUltStrain

                    ' col has reached 4, which becomes the point count.
                    strain_PT(0) = col
                    stress_PT(0) = col

                ' Builds exactly the same four points, with the same lower limit on the ultimate
                ' strain, as BS5400:Fig3.
                Case "IRS:Fig2"

                    Dim PUltStrain, PBStrain As Double

                    Try
                        PUltStrain = sheet.Range("SDPBi_PTUltStrain").Value
                    Catch ex As Exception
                        MsgBox("Following error occured while reading inputs of Prestress Steel Stress Strain Curve." & vbLf & ex.Message & "Please Check.", MsgBoxStyle.Critical, My.Settings.App_Name)

                        EndAnalysis = "Exit"

                        Exit Sub
                    End Try

                    PBStrain = (0.005 + Fy_PT / Gm_PT / Es_PT) * 1000

                    If PUltStrain < PBStrain Then

                        MsgBox("Please provide ""Ulimate/Limiting Strain (Ɛuk)"" of Prestress Steel Stress Strain Curve greater than: " & Round(PBStrain, 3) & " x 10ˉ³", MsgBoxStyle.Critical, My.Settings.App_Name)

                        EndAnalysis = "Exit"

                        Exit Sub

                    End If

                    col = 1
                    strain_PT(col) = 0
                    stress_PT(col) = 0

                    col += 1
                    PBStrain = 0.8 * Fy_PT / Gm_PT / Es_PT * 1000
                    strain_PT(col) = PBStrain
                    stress_PT(col) = 0.8 * Fy_PT / Gm_PT

                    col += 1
                    PBStrain = (0.005 + Fy_PT / Gm_PT / Es_PT) * 1000
                    strain_PT(col) = PBStrain
                    stress_PT(col) = Fy_PT / Gm_PT

                    col += 1
                    strain_PT(col) = PUltStrain
                    stress_PT(col) = Fy_PT / Gm_PT
                    maxstrain_PT = PUltStrain

                    strain_PT(0) = col
                    stress_PT(0) = col

                ' Reads a user table with no validation, using the same stop-marker column as the
                ' other custom tables.
                Case "Custom"

                    row = sheet.Range("SDPBi_UMCPrestress").Row - 1
                    col = sheet.Range("SDPBi_UMCPrestress").Column

                    sum = 1
                    startrow = sheet.Cells((row + sum), (col - 1)).Value
                    Do Until startrow = 0

                        ' For prestress, the strain is in the named range's own column and the
                        ' stress one column right.
                        strain_PT(sum) = sheet.Cells((row + sum), col).Value
                        stress_PT(sum) = sheet.Cells((row + sum), (col + 1)).Value

                        sum = sum + 1
                        startrow = sheet.Cells((row + sum), (col - 1)).Value
                    Loop
                    ' The last row is taken as the largest strain, so rows are expected in
                    ' increasing strain order.
                    maxstrain_PT = strain_PT(sum - 1)

                    strain_PT(0) = sum - 1
                    stress_PT(0) = sum - 1

                ' Leaves with stress_strain_curve_read still False, so the next call rebuilds all
                ' three curves.
                Case Else

                    MsgBox("Please select a valid input for Stress Strain Curve in ""Prestress Steel Curve Selection""", MsgBoxStyle.Critical, My.Settings.App_Name)
                    EndAnalysis = "Exit"

                    Exit Sub


            End Select
            ' Reached only when all three curves were built, so later calls reuse the arrays
            ' without touching the sheet.
            stress_strain_curve_read = True
            ' Drops the late-bound reference to the worksheet now that every value has been copied
            ' into the arrays.
            sheet = Nothing
        End If
    End Sub
End Class
