' Computes fixed-end forces for moment loads on one element and adds them into FEFElem for a load
' case: FEFUniMom handles a moment spread over a stretch from L1 to L2, and FEFPointMom handles a
' moment at one point. Both build a 12-entry end vector: shears go in entries 2, 3, 8 and 9, and
' moments in entries 4–6 (start end) and 10–12 (far end). "Global" loads go first into FeF and are
' then rotated block by block into FeF1 through tfinalinv. Both then adjust for full-span loads
' and torsion, and rescale or zero entries by membertype. Parameters are late-bound Objects,
' because Option Strict is Off.
Option Strict Off
Option Explicit On

Partial Public Class StrAnalysis
    Inherits System.Windows.Forms.Form
#Region "Dimensions"
#End Region
    ''' <summary>
    ''' The result is summed into FEFElem(element, 1..12, loadcase), and the function always returns
    ''' 1. A direction other than "Local" or "Global" leaves FeF1 at zero, so the call adds nothing.
    ''' </summary>
    Public Function FEFUniMom(ByVal loadcase, ByVal p1, ByVal p2, ByVal p3, ByVal p4, ByVal p5, ByVal p6, ByVal UDLelement, _
                           ByVal direction, ByVal L1, ByVal L2)

        'UDLelement=Element To Which Load Applied; l1&l2=Width Of UDL; L=Total Length Of Element
        Dim i, j, k As Integer, Fc#, Ffc#
        Dim FeF#(12), FeF1#(12), qfq#(3)
        i = CInt(UDLelement)
        ' Only p4–p6 are read here, as moment intensities about axes 1–3 in the frame that
        ' direction names.
        qfq(1) = p4
        qfq(2) = p5
        qfq(3) = p6
        'Fixed Fixed Moments
        Dim m1 As Double = 6 / (l(i) ^ 3) * (l(i) / 2 * (L2 ^ 2 - L1 ^ 2) - ((L2 ^ 3 - L1 ^ 3) / 3))
        'START R E L E A S E S
        'Pinned Pinned Moments
        Dim m2 As Double = (2 * l(i) * (L2 ^ 2 - L1 ^ 2) - l(i) ^ 2 * (L2 - L1) - (L2 ^ 3 - L1 ^ 3)) / l(i) ^ 2
        'Fixed Pinned Moments
        Dim m3 As Double = (l(i) * (L2 ^ 2 - L1 ^ 2) - (L2 ^ 3 - L1 ^ 3)) / l(i) ^ 2
        ' Worked values: a full span (L1=0, L2=l) gives m1=1 and m2=m3=0. For l=4, L1=0, L2=2, the
        ' formulas give m1=0.5, m2=−0.5 and m3=0.5.
        Dim Vf As Double, v1 As Double
        ' Shear pass: each moment component q makes shears of ±q·m1, with opposite signs at the
        ' two ends. In "Local", the torsion component (j=1) adds nothing to the shears.
        Select Case direction
            Case "Local"
                j = 1
                k = 4
                Fc = 0
                Ffc = 0
                FeF1(k) = FeF1(k) + Fc
                FeF1(k + 6) = FeF1(k + 6) + Ffc
                j = 2
                k = 3
                Fc = -qfq(j) * m1
                Ffc = +qfq(j) * m1
                FeF1(k) = FeF1(k) + Fc
                FeF1(k + 6) = FeF1(k + 6) + Ffc
                j = 3
                k = 2
                Fc = qfq(j) * m1
                Ffc = -qfq(j) * m1
                FeF1(k) = FeF1(k) + Fc
                FeF1(k + 6) = FeF1(k + 6) + Ffc
            Case "Global"
                ' Across the six steps, FeF(1..3) becomes m1 times the cross product of (q1,q2,q3)
                ' with (T(i,1),T(i,4),T(i,7)), and FeF(7..9) becomes its negative.
                j = 1
                k = 2
                Fc = -1 * qfq(j) * m1 * T(i, 7)
                Ffc = -1 * Fc
                FeF(k) = FeF(k) + Fc
                FeF(k + 6) = FeF(k + 6) + Ffc
                k = 3
                Fc = qfq(j) * m1 * T(i, 4)
                Ffc = -1 * Fc
                FeF(k) = FeF(k) + Fc
                FeF(k + 6) = FeF(k + 6) + Ffc
                j = 2
                k = 1
                Fc = qfq(j) * m1 * T(i, 7)
                Ffc = -1 * Fc
                FeF(k) = FeF(k) + Fc
                FeF(k + 6) = FeF(k + 6) + Ffc
                k = 3
                Fc = -1 * qfq(j) * m1 * T(i, 1)
                Ffc = -1 * Fc
                FeF(k) = FeF(k) + Fc
                FeF(k + 6) = FeF(k + 6) + Ffc
                j = 3
                k = 1
                Fc = -1 * qfq(j) * m1 * T(i, 4)
                Ffc = -1 * Fc
                FeF(k) = FeF(k) + Fc
                FeF(k + 6) = FeF(k + 6) + Ffc
                k = 2
                Fc = qfq(j) * m1 * T(i, 1)
                Ffc = -1 * Fc
                FeF(k) = FeF(k) + Fc
                FeF(k + 6) = FeF(k + 6) + Ffc
        End Select
        Dim m As Integer = -1
        Dim m11 As Integer = 1
        ' Moment pass: end moments are q·m2 at the start and q·m3 at the far end. On a full span,
        ' "Local" bending gets no special case because m2=m3=0 already gives zero, while "Global"
        ' splits every component as −q·l/2.
        Select Case direction
            Case "Local"
                j = 1
                k = 4
                ' m2 = 0 together with m3 = 0 marks a full-span load. Torsion then splits evenly,
                ' −q·l/2 at each end, instead of using the m2/m3 shares.
                If m2 = 0 And m3 = 0 Then
                    Fc = (m * (qfq(j) * l(i))) / 2
                    Ffc = (m * (qfq(j) * l(i))) / 2
                Else
                    Fc = m11 * qfq(j) * m2
                    Ffc = m11 * qfq(j) * m3
                End If

                FeF1(k) = FeF1(k) + Fc
                FeF1(k + 6) = FeF1(k + 6) + Ffc
                j = 2
                k = 5
                Fc = m11 * qfq(j) * m2
                Ffc = m11 * qfq(j) * m3
                FeF1(k) = FeF1(k) + Fc
                FeF1(k + 6) = FeF1(k + 6) + Ffc
                j = 3
                k = 6
                Fc = m11 * qfq(j) * m2
                Ffc = m11 * qfq(j) * m3
                FeF1(k) = FeF1(k) + Fc
                FeF1(k + 6) = FeF1(k + 6) + Ffc
            Case "Global"
                j = 1
                k = 4
                If m2 = 0 And m3 = 0 Then
                    Fc = (m * (qfq(j) * l(i))) / 2
                    Ffc = (m * (qfq(j) * l(i))) / 2
                Else
                    Fc = m11 * qfq(j) * m2
                    Ffc = m11 * qfq(j) * m3
                End If
                FeF(k) = FeF(k) + Fc
                FeF(k + 6) = FeF(k + 6) + Ffc
                j = 2
                k = 5
                If m2 = 0 And m3 = 0 Then
                    Fc = (m * (qfq(j) * l(i))) / 2
                    Ffc = (m * (qfq(j) * l(i))) / 2
                Else
                    Fc = m11 * qfq(j) * m2
                    Ffc = m11 * qfq(j) * m3
                End If
                FeF(k) = FeF(k) + Fc
                FeF(k + 6) = FeF(k + 6) + Ffc
                j = 3
                k = 6
                If m2 = 0 And m3 = 0 Then
                    Fc = (m * (qfq(j) * l(i))) / 2
                    Ffc = (m * (qfq(j) * l(i))) / 2
                Else
                    Fc = m11 * qfq(j) * m2
                    Ffc = m11 * qfq(j) * m3
                End If
                FeF(k) = FeF(k) + Fc
                FeF(k + 6) = FeF(k + 6) + Ffc

        End Select
        ' Each 3-entry block of FeF is rotated separately. tfinalinv's second index is the 1..12
        ' row, and its third is the 1..3 column inside the block. In "Local" FeF is all zeros, so
        ' this step is skipped.
        If direction = "Global" Then
            For j = 1 To 3
                For k = 1 To 3
                    FeF1(k) = FeF1(k) + tfinalinv(i, j, k) * FeF(j)
                Next
            Next
            For j = 4 To 6
                For k = 4 To 6
                    FeF1(k) = FeF1(k) + tfinalinv(i, j, k - 3) * FeF(j)
                Next
            Next
            For j = 7 To 9
                For k = 7 To 9
                    FeF1(k) = FeF1(k) + tfinalinv(i, j, k - 6) * FeF(j)
                Next
            Next
            For j = 10 To 12
                For k = 10 To 12
                    FeF1(k) = FeF1(k) + tfinalinv(i, j, k - 9) * FeF(j)
                Next
            Next
        End If
        'START RELEASES
        If m2 = 0 And m3 = 0 Then
            ' On a full span only torsion (4 and 10) survives; the bending end moments cancel to
            ' zero.
            FeF1(5) = 0
            FeF1(6) = 0
            FeF1(11) = 0
            FeF1(12) = 0
        End If
        'Considering End Rotations At Both Ends
        Vf = (l(i) * L2 - L2 ^ 2 / 2 - (l(i) * L1 - L1 ^ 2 / 2)) / l(i)
        ' Vf and v1 are the shares of the loaded length taken by the start and far ends by the
        ' lever rule, and Vf+v1 = L2−L1. Example: l=4, L1=0, L2=2 gives Vf=1.5 and v1=0.5.
        v1 = (L2 ^ 2 / 2 - L1 ^ 2 / 2) / l(i)
        ' Every term in FeF1(4) carries the factor m2 (and in FeF1(10) the factor m3), so dividing
        ' by it recovers the torque, giving −q·Vf. On a full span neither branch runs, and FeF1(4)
        ' keeps −q·l/2, which equals −q·Vf.
        If m2 <> 0 Then
            FeF1(4) = -FeF1(4) / m2 * Vf
        ElseIf m3 <> 0 Then
            FeF1(4) = -FeF1(10) / m3 * Vf
        End If
        ' The m2 branch reads FeF1(4) after it was rescaled above, giving −q·v1; this needs the
        ' FeF1(4) step to run first.
        If m3 <> 0 Then
            FeF1(10) = -FeF1(10) / m3 * v1
        ElseIf m2 <> 0 Then
            FeF1(10) = FeF1(4) / Vf * v1
        End If
        ' Pinned-Pinned drops all six end moments, including torsion.
        If membertype(i) = "Pinned-Pinned" Then
            For j = 1 To 12
                If j = 4 Or j = 5 Or j = 6 Or j = 10 Or j = 11 Or j = 12 Then
                    FeF1(j) = 0
                End If
            Next
        End If
        Dim Ab1 As Double
        If membertype(i) = "Pinned-Fixed" Then
            ' Ab1 takes the place of m1 in the shears. On a full span Ab1=1=m1, so the shears are
            ' unchanged.
            Ab1 = 1.5 / l(i) * (L2 - L1 - (L2 ^ 3 - L1 ^ 3) / 3 / l(i) ^ 2)
            Dim Ab11 As Double = 0.5 * (L2 - L1 - (L2 ^ 3 - L1 ^ 3) / l(i) ^ 2)
            For j = 1 To 12
                If j = 2 Or j = 3 Then
                    FeF1(j) = FeF1(j) * Ab1 / m1
                End If
                If j = 4 Or j = 5 Or j = 6 Then
                    FeF1(j) = 0
                End If
                If j = 8 Or j = 9 Then
                    FeF1(j) = FeF1(j) * Ab1 / m1
                End If
                If j = 11 Or j = 12 Then
                    ' The nonzero test avoids dividing by m3 when it is zero, as on a full span
                    ' where entries 11 and 12 were already cleared.
                    If FeF1(j) <> 0 Then FeF1(j) = FeF1(j) * Ab11 / m3
                End If
                If j = 10 Then
                    ' All the torque moves to the far end: −q·v1 becomes −q·(L2−L1).
                    FeF1(j) = FeF1(j) / v1 * (L2 - L1)
                End If
            Next
        End If
        If membertype(i) = "Fixed-Pinned" Then
            ' On a full span this Ab1 is also 1, and Ab11 is 0.
            Ab1 = 1.5 / l(i) ^ 3 * (l(i) * (L2 ^ 2 - L1 ^ 2) - (L2 ^ 3 - L1 ^ 3) / 3)
            Dim Ab11 As Double = 0.5 / l(i) ^ 2 * (3 * l(i) * (L2 ^ 2 - L1 ^ 2) - (L2 ^ 3 - L1 ^ 3) - 2 * l(i) ^ 2 * (L2 - L1))
            For j = 1 To 12
                If j = 2 Or j = 3 Then
                    FeF1(j) = FeF1(j) * Ab1 / m1
                End If
                If j = 4 Then
                    ' All the torque moves to the start end: −q·Vf becomes −q·(L2−L1).
                    FeF1(j) = FeF1(j) / Vf * (L2 - L1)
                End If
                If j = 5 Or j = 6 Then
                    If FeF1(j) <> 0 Then FeF1(j) = FeF1(j) * Ab11 / m2
                End If
                If j = 10 Or j = 11 Or j = 12 Then
                    FeF1(j) = 0
                End If
                If j = 8 Or j = 9 Then
                    FeF1(j) = FeF1(j) * Ab1 / m1
                End If
            Next
        End If
        ' Values are added, not assigned, so several loads on the same element and load case build
        ' up.
        For j = 1 To 12
            FEFElem(i, j, loadcase) = FEFElem(i, j, loadcase) + FeF1(j)
        Next
        Return 1
    End Function
    ''' <summary>
    ''' Point-moment version: p4–p6 are the moment components at distance Pointdist (a) from the
    ''' start node. The result is accumulated into FEFElem, and the function returns 1.
    ''' </summary>
    Public Function FEFPointMom(ByVal loadcase, ByVal p1, ByVal p2, ByVal p3, ByVal p4, ByVal p5, ByVal p6, ByVal Pointelement, _
                                   ByVal Pointdist, ByVal direction)

        'Pointelement=Element To Which Load Applied
        'Pointdist=Dist. of point From Left Node
        Dim i As Integer, j As Integer, k As Integer, m As Integer, Fc As Double, Ffc As Double
        Dim FeF(12) As Double, FeF1(12) As Double
        Dim pointqfq(6, 1) As Double
        ' All six p values are stored, but only rows 4–6 are read below.
        pointqfq(1, 1) = p1
        pointqfq(2, 1) = p2
        pointqfq(3, 1) = p3
        pointqfq(4, 1) = p4
        pointqfq(5, 1) = p5
        pointqfq(6, 1) = p6
        i = CInt(Pointelement)
        Dim m1 As Double = 6 * ((l(i) - Pointdist) * Pointdist) / (l(i) ^ 3)
        Dim n1 As Double = (l(i) - Pointdist) / l(i) * (2 - 3 * (l(i) - Pointdist) / l(i))
        Dim n2 As Double = Pointdist / l(i) * (2 - 3 * Pointdist / l(i))
        ' m1 is 6a(l−a)/l³, and n1 and n2 are the start and end moment shares. At a=l/2, m1=1.5/l
        ' and n1=n2=0.25. n1 is 0 at a=l/3, and n2 is 0 at a=2l/3. The j=1, Fc and Ffc lines here
        ' have no effect.
        If direction = "Local" Then
            j = 1
            Fc = 0
            Ffc = 0
            m = 5
            j = 3
            Fc = -1 * (pointqfq(m, 1) * m1)
            Ffc = -1 * Fc
            FeF1(j) = FeF1(j) + Fc
            FeF1(j + 6) = FeF1(j + 6) + Ffc
            j = 2
            m = 6
            Fc = pointqfq(m, 1) * m1
            Ffc = -1 * Fc
            FeF1(j) = FeF1(j) + Fc
            FeF1(j + 6) = FeF1(j + 6) + Ffc
        ElseIf direction = "Global" Then
            ' This is the same cross product with (T(i,1),T(i,4),T(i,7)) as in FEFUniMom, scaled
            ' by m1.
            m = 4
            j = 2
            Fc = -1 * (pointqfq(m, 1) * m1) * T(i, 7)
            Ffc = -1 * Fc
            FeF(j) = FeF(j) + Fc
            FeF(j + 6) = FeF(j + 6) + Ffc
            j = 3
            Fc = pointqfq(m, 1) * m1 * T(i, 4)
            Ffc = -1 * Fc
            FeF(j) = FeF(j) + Fc
            FeF(j + 6) = FeF(j + 6) + Ffc
            m = 5
            j = 1
            Fc = pointqfq(m, 1) * m1 * T(i, 7)
            Ffc = -1 * Fc
            FeF(j) = FeF(j) + Fc
            FeF(j + 6) = FeF(j + 6) + Ffc
            j = 3
            Fc = -1 * (pointqfq(m, 1) * m1) * T(i, 1)
            Ffc = -1 * Fc
            FeF(j) = FeF(j) + Fc
            FeF(j + 6) = FeF(j + 6) + Ffc
            m = 6
            j = 1
            Fc = -1 * (pointqfq(m, 1) * m1) * T(i, 4)
            Ffc = -1 * Fc
            FeF(j) = FeF(j) + Fc
            FeF(j + 6) = FeF(j + 6) + Ffc
            j = 2
            Fc = pointqfq(m, 1) * m1 * T(i, 1)
            Ffc = -1 * Fc
            FeF(j) = FeF(j) + Fc
            FeF(j + 6) = FeF(j + 6) + Ffc

        End If
        ' Torsion (entry 4) also gets n1 and n2 here; it is replaced further down.
        If direction = "Local" Then
            m = 4
            j = 4
            Fc = pointqfq(m, 1) * n1
            Ffc = pointqfq(m, 1) * n2
            FeF1(j) = FeF1(j) + Fc
            FeF1(j + 6) = FeF1(j + 6) + Ffc
            m = 5
            j = 5
            Fc = pointqfq(m, 1) * n1
            Ffc = pointqfq(m, 1) * n2
            FeF1(j) = FeF1(j) + Fc
            FeF1(j + 6) = FeF1(j + 6) + Ffc
            m = 6
            j = 6
            Fc = pointqfq(m, 1) * n1
            Ffc = pointqfq(m, 1) * n2
            FeF1(j) = FeF1(j) + Fc
            FeF1(j + 6) = FeF1(j + 6) + Ffc
        ElseIf direction = "Global" Then
            m = 4
            j = 4
            Fc = pointqfq(m, 1) * n1
            Ffc = pointqfq(m, 1) * n2
            FeF(j) = FeF(j) + Fc
            FeF(j + 6) = FeF(j + 6) + Ffc
            m = 5
            j = 5
            Fc = pointqfq(m, 1) * n1
            Ffc = pointqfq(m, 1) * n2
            FeF(j) = FeF(j) + Fc
            FeF(j + 6) = FeF(j + 6) + Ffc
            m = 6
            j = 6
            Fc = pointqfq(m, 1) * n1
            Ffc = pointqfq(m, 1) * n2
            FeF(j) = FeF(j) + Fc
            FeF(j + 6) = FeF(j + 6) + Ffc
        End If
        If direction = "Global" Then
            For j = 1 To 3
                For k = 1 To 3
                    FeF1(k) = FeF1(k) + tfinalinv(i, j, k) * FeF(j)
                Next
            Next
            For j = 4 To 6
                For k = 4 To 6
                    FeF1(k) = FeF1(k) + tfinalinv(i, j, k - 3) * FeF(j)
                Next
            Next
            For j = 7 To 9
                For k = 7 To 9
                    FeF1(k) = FeF1(k) + tfinalinv(i, j, k - 6) * FeF(j)
                Next
            Next
            For j = 10 To 12
                For k = 10 To 12
                    FeF1(k) = FeF1(k) + tfinalinv(i, j, k - 9) * FeF(j)
                Next
            Next

        End If
        ' Axial end forces are cleared after the rotation, so a point moment never produces them.
        FeF1(1) = 0 : FeF1(7) = 0
        ' Torsion is split by the lever rule, giving −M·(l−a)/l at the start. When a=l the start
        ' share is 0, and this case is tested first. When n1=0, the torque is recovered from the
        ' end entry instead.
        If Pointdist = l(i) Then
            FeF1(4) = 0
        ElseIf n1 = 0 Then
            FeF1(4) = -FeF1(10) / n2 * (l(i) - Pointdist) / l(i)
        Else
            FeF1(4) = -FeF1(4) / n1 * (l(i) - Pointdist) / l(i)
        End If
        ' The far-end torque is −M·a/l. The n2=0 branch reads the already-updated FeF1(4).
        ' Example: a=0 gives start −M and end 0.
        If Pointdist = 0 Then
            FeF1(10) = 0
        ElseIf n2 = 0 Then
            FeF1(10) = FeF1(4) / (l(i) - Pointdist) * Pointdist
        Else
            FeF1(10) = -FeF1(10) / n2 * (Pointdist / l(i))
        End If
        If membertype(i) = "Pinned-Pinned" Then
            For j = 1 To 12
                If j = 4 Or j = 5 Or j = 6 Or j = 10 Or j = 11 Or j = 12 Then
                    FeF1(j) = 0
                End If
            Next
        End If
        ' cf1 is a for Pinned-Fixed and is reset to l−a before Fixed-Pinned. In the single-line If
        ' below, both colon-separated assignments run only when n2=0. They read FeF1(5) and
        ' FeF1(6) before the loop zeroes them.
        Dim cf1 As Double = Pointdist
        If membertype(i) = "Pinned-Fixed" Then
            ' At a = 2l/3, n2 is 0: the end moments are taken from the start ones (M·n1).
            If n2 = 0 Then FeF1(11) = FeF1(5) / n1 * (1 - 3 * (cf1 / l(i)) ^ 2) / 2 : FeF1(12) = FeF1(6) / n1 * (1 - 3 * (cf1 / l(i)) ^ 2) / 2
            For j = 1 To 12
                If j = 2 Or j = 3 Or j = 8 Or j = 9 Then
                    ' Multiplying by 1/m1 and then by 1.5(l²−a²)/l³ replaces the fixed-fixed shear
                    ' factor with the one for this end type.
                    FeF1(j) = FeF1(j) * ((l(i) ^ 3 / 6) / Pointdist / (l(i) - Pointdist)) * (1.5 / l(i)) * (1 - (cf1 / l(i)) ^ 2)
                End If
                If j = 4 Or j = 5 Or j = 6 Then
                    FeF1(j) = 0
                End If
                If (j = 11 Or j = 12) And n2 <> 0 Then
                    ' Dividing by n2 and applying the new factor gives an end moment of
                    ' M(1−3a²/l²)/2. Example: a=l/2 gives M/8.
                    FeF1(j) = FeF1(j) * (l(i) / cf1 / (2 - 3 * cf1 / l(i))) * (1 - 3 * (cf1 / l(i)) ^ 2) / 2

                End If
                If j = 10 Then
                    ' The far-end torque −M·a/l becomes −M: all the torque goes to that end.
                    FeF1(j) = FeF1(j) / Pointdist * l(i)

                End If

            Next
        End If
        cf1 = l(i) - Pointdist
        If membertype(i) = "Fixed-Pinned" Then
            For j = 1 To 12
                If j = 2 Or j = 3 Or j = 8 Or j = 9 Then
                    ' Same shear rescale as above, with b=l−a in place of a.
                    FeF1(j) = FeF1(j) * ((l(i) ^ 3 / 6) / Pointdist / (l(i) - Pointdist)) * (1.5 / l(i)) * (1 - (cf1 / l(i)) ^ 2)
                End If
                If j = 5 Or j = 6 Then
                    ' At a = l/3, n1 is 0: the start moments are taken from the end ones (M·n2).
                    If n1 = 0 Then
                        ' FeF1(11) and FeF1(12) are read here while still set, because entries 5
                        ' and 6 come before 11 and 12 in this loop.
                        FeF1(j) = FeF1(j + 6) / n2 * (1 - 3 * (cf1 / l(i)) ^ 2) / 2
                    Else
                        ' The start moment becomes M(1−3b²/l²)/2, with b=l−a.
                        FeF1(j) = FeF1(j) * (l(i) / cf1 / (2 - 3 * cf1 / l(i))) * (1 - 3 * (cf1 / l(i)) ^ 2) / 2
                    End If
                End If
                If j = 4 Then
                    ' The start torque −M·b/l becomes −M.
                    FeF1(j) = FeF1(j) / cf1 * l(i)
                End If
                If j = 10 Or j = 11 Or j = 12 Then
                    FeF1(j) = 0

                End If

            Next
        End If
        ' These are summed into FEFElem the same way as in FEFUniMom.
        For j = 1 To 12
            FEFElem(i, j, loadcase) = FEFElem(i, j, loadcase) + FeF1(j)
        Next
        Return 1
    End Function
End Class
