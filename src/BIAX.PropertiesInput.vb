' Reads the biaxial section's material, stress-limit and crack-width inputs from named ranges of
' an Excel sheet into shared fields, and prepares the section's polygon coordinates before
' analysis. Both routines report a failure the same way: they set EndAnalysis to "Exit" and
' return, so fields read after the failing check keep their earlier values. propertiesinput
' derives modular ratios from Es and Ec when the chosen type asks for it. sectioncheckforinput
' turns the outer boundary clockwise and any void anticlockwise, then appends the void points to
' inicoord and closes the ring.
#Region "Imports"

Imports Microsoft.Office.Interop
Imports System.Math, System.Convert
Imports VB = Microsoft.VisualBasic
Imports System.Delegate

#End Region

Partial Public Class BIAX
    Inherits System.Windows.Forms.Form


    'OBJECTS

    '------VARIABLES- Data from UI----------

    'Variables for IRC Crack Calculation

    '------------------------------------------------Input Data from Excel and MsgBox--------------------------------------------------------------------
    Sub propertiesinput()
        ' Every value comes from a workbook-level named range read through the sheet held in oXl,
        ' so renaming a range in the workbook breaks the read here.
        With oXl.Sheets(sheet1)
            'Materials
            Fck = .Range("SDPBi_fck").Value 'fck characteristic strength of concrete
            Ec = .Range("SDPBi_Ec").Value
            Gmconc = .Range("SDPBi_gmconc").Value
            Fy = .Range("SDPBi_Fy").Value   'Fe415, Fe500, Fe500D, Fe550, Fe 550D
            Es = .Range("SDPBi_Es").Value
            Gmsteel = .Range("SDPBi_gmsteel").Value
            'Substituting the missing values to be able to go ahead
            If Fck = 0 Or Ec = 0 Or Fy = 0 Or Es = 0 Then
                ' A zero here means the cell is empty or zero; the analysis stops before any
                ' derived quantity divides by Ec.
                MsgBox("Please enter all the Material Properties", Microsoft.VisualBasic.MsgBoxStyle.Critical, My.Settings.App_Name)
                EndAnalysis = "Exit"
                Exit Sub
            End If
            ' Partial safety factors fall back to 1.5 for concrete and 1.15 for steel only when
            ' the cell reads zero; any other value is kept as entered.
            If Gmconc = 0 Then Gmconc = 1.5
            If Gmsteel = 0 Then Gmsteel = 1.15

            If stresscheckyesno = "Yes" Then
                'Limiting stresses
                PSconc = .Range("SDPBi_stressconc").Value
                PStensteel = .Range("SDPBi_stressten").Value
                PScompsteel = .Range("SDPBi_stresscomp").Value
                mstresstype = .Range("SDPBi_mstresstype").Value
                ' "Interpolated" has no branch, so mstress and mdashstress keep whatever they held
                ' before. The check below excuses that type from the zero test.
                Select Case mstresstype
                    Case "Custom"
                        mstress = .Range("SDPBi_mstress").Value
                        mdashstress = .Range("SDPBi_mcompstress").Value
                    Case "Long Term"
                        ' Long-term ratio uses an effective modulus Ec/(1+creep). For example,
                        ' Es=200000, Ec=25000 and creep 1.6 give 25000/2.6 ≈ 9615 and m ≈ 20.8,
                        ' against 8 for short term.
                        mstress = Es / (Ec / (1 + .Range("SDPBi_CreepStress").Value))
                        mdashstress = mstress
                    Case "Short Term"
                        mstress = Es / Ec
                        mdashstress = mstress
                End Select
                ' VB's Or evaluates every operand. A zero limiting stress always stops the
                ' analysis, and a zero ratio stops it for every type except "Interpolated".
                If PSconc = 0 Or PStensteel = 0 Or PScompsteel = 0 Or _
                    (Not mstresstype = "Interpolated" And (mstress = 0 Or mdashstress = 0)) _
                    Then
                    MsgBox("Please enter all Codal Information required.", Microsoft.VisualBasic.MsgBoxStyle.Critical, My.Settings.App_Name)
                    EndAnalysis = "Exit"
                    Exit Sub
                End If
            Else
            End If

            If crackcheckyesno = "Yes" Or crackcheckIRCyesno = "Yes" Then

                If crackcheckyesno = "Yes" Then
                    'Crack Width
                    crack = .Range("SDPBi_crackwidth").Value    'In mm
                    ' Cover is stored in metres while the allowed crack width stays in
                    ' millimetres.
                    cnom = .Range("SDPBi_cnom").Value / 1000    'converting from mm to m
                    mcracktype = .Range("SDPBi_mcracktype").Value
                    Select Case mcracktype
                        Case "Custom"
                            mcrack = .Range("SDPBi_mcrack").Value
                            mdashcrack = .Range("SDPBi_mcompcrack").Value
                        Case "Long Term"
                            mcrack = Es / (Ec / (1 + .Range("SDPBi_CreepCrack").Value))
                            mdashcrack = mcrack
                        Case "Short Term"
                            mcrack = Es / Ec
                            mdashcrack = mcrack
                    End Select
                    If cnom = 0 Or crack = 0 Or (Not mcracktype = "Interpolated" And (mcrack = 0 Or mdashcrack = 0)) Then
                        MsgBox("Please enter all Codal Information required.", Microsoft.VisualBasic.MsgBoxStyle.Critical, My.Settings.App_Name)
                        EndAnalysis = "Exit"
                        Exit Sub
                    End If

                End If

                'IRC Crack Width Input
                If crackcheckIRCyesno = "Yes" Then
                    crack_IRC = .Range("SDPBi_IRCcrackwidth").Value  'In mm
                    cover_IRC = .Range("SDPBi_IRCCover").Value
                    ' Reset first, so a ratio from a previous run cannot satisfy the zero check
                    ' below.
                    mcrack_IRC = 0
                    mcracktype_IRC = .Range("SDPBi_IRCmcracktype").Value
                    fcteff_IRC = .Range("SDPBi_IRCfcteff").Value
                    IRC_kt = .Range("SDPBi_IRCLoadDur").Value
                    k1_IRC = .Range("SDPBi_IRCk1").Value
                    Select Case mcracktype_IRC
                        Case "Long Term"
                            mcrack_IRC = Es / (Ec / (1 + .Range("SDPBi_IRCCreepCrack").Value))
                            mdashcrack_IRC = mcrack_IRC
                        Case "Short Term"
                            mcrack_IRC = Es / Ec
                            mdashcrack_IRC = mcrack_IRC
                        ' Only "Long Term" and "Short Term" are accepted for the IRC check;
                        ' "Custom" or "Interpolated" stop the analysis here.
                        Case Else
                            MsgBox("Wrong type of Modular Ratio selected for Crack Width calculations as per IRC-112.", Microsoft.VisualBasic.MsgBoxStyle.Critical, My.Settings.App_Name)
                            EndAnalysis = "Exit"
                            Exit Sub
                    End Select
                    If k1_IRC = 0 Or IRC_kt = 0 Or fcteff_IRC = 0 Or crack_IRC = 0 Or mcrack_IRC = 0 Then
                        MsgBox("Please enter all Codal Information required.", Microsoft.VisualBasic.MsgBoxStyle.Critical, My.Settings.App_Name)
                        EndAnalysis = "Exit"
                        Exit Sub
                    End If
                End If

                ' This block runs for either crack check. The ratio scales the stirrup diameter
                ' below, so it must be at least 1.
                ODRatio = .Range("SDPBi_ODRatio").Value
                If ODRatio < 1 Then
                    MsgBox("Ratio of Outer Diameter to Inner Diameter cannot be less than 1. Please Check.", Microsoft.VisualBasic.MsgBoxStyle.Critical, My.Settings.App_Name)
                    EndAnalysis = "Exit"
                    Exit Sub
                End If
                cc = .Range("SDPBi_Clearcover").Value / 1000
                ' Stirrup diameter is entered in mm, multiplied by ODRatio and then converted to
                ' metres. For example, 10 mm with a ratio of 1.1 gives 0.011 m.
                diastirrup = .Range("SDPBi_Diastirrup").Value * ODRatio / 1000
                ' A missing stirrup diameter only raises a notice, and the analysis carries on
                ' with zero. A missing clear cover stops the analysis.
                If diastirrup = 0 Then MsgBox("Please Check. Diameter of Stirrup has not been entered. Still, Continuing...", Microsoft.VisualBasic.MsgBoxStyle.Information, My.Settings.App_Name)
                If cc = 0 Then
                    MsgBox("Please enter Clear Cover for Crack-Width Calculations.", Microsoft.VisualBasic.MsgBoxStyle.Critical, My.Settings.App_Name)
                    EndAnalysis = "Exit"
                    Exit Sub
                End If
            End If

        End With

    End Sub

    ''' <summary>
    ''' Row 0, column 0 of inicoord and void_inicoord holds the point count; rows 1..n hold x in
    ''' column 1 and y in column 2.
    ''' </summary>
    Sub sectioncheckforinput()

        'To Check the nature of the sectional input. If anti-clockwise then converting to clockwise
        Dim i As Integer
        Dim dx, dxavg, dyavg As Double
        If voidexists = True Then
            Dim xc(), yc() As Double
            ' The coordinates are copied first so the reversal below can rewrite the shared array
            ' in place without reading points it has already overwritten.
            ReDim xc(void_inicoord(0, 0)), yc(void_inicoord(0, 0))
            dx = 0
            For i = 1 To void_inicoord(0, 0)
                xc(i) = void_inicoord(i, 1)
                yc(i) = void_inicoord(i, 2)
            Next
            ' This sums (x[i+1]−x[i])(y[i+1]+y[i])/2 over consecutive points, which is a signed
            ' area. A positive sum means clockwise: the square (0,0),(0,1),(1,1),(1,0),(0,0) gives
            ' 2/2 = 1. A sign flip means anticlockwise.
            For i = 1 To void_inicoord(0, 0) - 1
                dxavg = xc(i + 1) - xc(i)
                dyavg = yc(i + 1) + yc(i)
                dx = dx + dxavg * dyavg / 2
            Next
            ' Voids are made anticlockwise, opposite to the outer boundary, by reversing them when
            ' the sum is positive.
            If dx > 0 Then
                For i = 1 To void_inicoord(0, 0)
                    void_inicoord(i, 1) = xc(void_inicoord(0, 0) - i + 1)
                    void_inicoord(i, 2) = yc(void_inicoord(0, 0) - i + 1)
                Next
            End If
            Dim xc2(), yc2() As Double
            ReDim xc2(inicoord(0, 0)), yc2(inicoord(0, 0))
            For i = 1 To inicoord(0, 0)
                xc2(i) = inicoord(i, 1)
                yc2(i) = inicoord(i, 2)
            Next
            i = 0
            dx = 0
            For i = 1 To inicoord(0, 0) - 1
                dxavg = xc2(i + 1) - xc2(i)
                dyavg = yc2(i + 1) + yc2(i)
                dx = dx + dxavg * dyavg / 2
            Next
            ' The outer boundary is reversed when anticlockwise, so it always ends up clockwise.
            If dx < 0 Then
                For i = 1 To inicoord(0, 0)
                    inicoord(i, 1) = xc2(inicoord(0, 0) - i + 1)
                    inicoord(i, 2) = yc2(inicoord(0, 0) - i + 1)
                Next
            End If
            ' Void points go after the n outer points at rows n+1..n+nv. Column 0 is set to 101 on
            ' each of these rows to flag them as void points.
            For i = 1 To void_inicoord(0, 0)
                inicoord(i + inicoord(0, 0), 0) = 101
                inicoord(i + inicoord(0, 0), 1) = void_inicoord(i, 1)
                inicoord(i + inicoord(0, 0), 2) = void_inicoord(i, 2)
            Next
            ' The count becomes n+nv+1. The extra last row repeats outer point 1, as set below.
            inicoord(0, 0) = inicoord(0, 0) + void_inicoord(0, 0) + 1

            inicoord(inicoord(0, 0), 1) = inicoord(1, 1)
            inicoord(inicoord(0, 0), 2) = inicoord(1, 2)
        Else
            Dim xc(), yc() As Double
            ReDim xc(inicoord(0, 0)), yc(inicoord(0, 0))
            For i = 1 To inicoord(0, 0)
                xc(i) = inicoord(i, 1)
                yc(i) = inicoord(i, 2)
            Next
            i = 0
            dx = 0
            For i = 1 To inicoord(0, 0) - 1
                dxavg = xc(i + 1) - xc(i)
                dyavg = yc(i + 1) + yc(i)
                dx = dx + dxavg * dyavg / 2
            Next
            If dx < 0 Then
                For i = 1 To inicoord(0, 0)
                    inicoord(i, 1) = xc(inicoord(0, 0) - i + 1)
                    inicoord(i, 2) = yc(inicoord(0, 0) - i + 1)
                Next
            End If
        End If
        ' In the void branch, dx holds the outer boundary's sum. A zero area, from collinear
        ' points or fewer than two points, is reported in the Start form's status box and ends the
        ' analysis.
        If dx = 0 Then
            EndAnalysis = "Exit"
            Start.txbStatus.AppendText(Environment.NewLine & "-->> Error: Improper Section Coordinates")
        End If
    End Sub

End Class
