' Computes the fixed-end forces that one point load on one element adds for a load case, and
' accumulates them into the shared FEFElem table. Each force component is split between the two
' ends by shear and moment coefficients built from the load's distance along l. A global load is
' first assembled in FEFl and then rotated block by block through tfinalinv. The axial terms and
' the end releases named by membertype are adjusted before the sum is stored.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports VB = Microsoft.VisualBasic

Partial Public Class StrAnalysis
	Inherits System.Windows.Forms.Form

    Function FEFPointload(ByVal loadcase, ByVal p1, ByVal p2, ByVal p3, ByVal p4, ByVal p5, ByVal p6, ByVal Pointelement, ByVal Pointdist, ByVal direction) 'Fixed End Forces
        ' Both arrays start at zero on each call, so the accumulations below start from nothing;
        ' entries 1-6 belong to end i and 7-12 to end j.
        Dim Fef(12), FEFl(12) As Double
        Dim qij As Double, qji As Double
        Dim mij As Double, mji As Double, vij As Double, vji As Double
        Dim P(6, 1) As Double
        Dim i, j, count As Integer
        Dim x As Double
        P(1, 1) = p1
        P(2, 1) = p2
        P(3, 1) = p3
        P(4, 1) = p4
        P(5, 1) = p5
        P(6, 1) = p6
        count = Pointelement
        ' With a = Pointdist and L = l(count): for L=4 and a=1, mij=0.84375, mji=0.15625 (summing
        ' to 1), vij=0.5625 and vji=0.1875.
        mij = (((l(count) - Pointdist) ^ 2 / l(count) ^ 3) * (l(count) + (2 * Pointdist)))
        mji = ((Pointdist ^ 2 / l(count) ^ 3) * (l(count) + (2 * (l(count) - Pointdist))))
        vij = ((Pointdist * ((l(count) - Pointdist) ^ 2)) / l(count) ^ 2)
        vji = ((Pointdist ^ 2 * (l(count) - Pointdist)) / l(count) ^ 2)
        ' Calculation Of Fixed End Forces
        For i = 1 To 3
            ' Each force component gives opposing reactions at both ends, split by mij and mji; in
            ' global mode these go to FEFl and are rotated later.
            qij = ((-1) * (P(i, 1) * mij))
            qji = ((-1) * (P(i, 1) * mji))
            Select Case direction
                Case "Local"

                    Fef(i) = Fef(i) + qij
                    Fef(i + 6) = Fef(i + 6) + qji

                Case "Global"

                    FEFl(i) = FEFl(i) + qij
                    FEFl(i + 6) = FEFl(i + 6) + qji
            End Select
        Next i
        ' for  j-notation
        Select Case direction
            Case "Local"
                ' The second component gives moments in entries 6 and 12, and the third gives them
                ' in 5 and 11, with the sign pattern reversed.
                i = 6
                qij = (-1) * (P(2, 1) * vij)
                qji = (P(2, 1) * vji)
                Fef(i) = Fef(i) + qij
                Fef(i + 6) = Fef(i + 6) + qji

                ' for  k-notation
                i = 5
                qij = (P(3, 1) * vij)
                qji = (-1) * (P(3, 1) * vji)
                Fef(i) = Fef(i) + qij
                Fef(i + 6) = Fef(i + 6) + qji

            Case "Global"

                ' In global mode each force component feeds two moment entries, each scaled by
                ' entry 7, 4 or 1 of this element's row of T.
                i = 5
                qij = ((-1) * (P(1, 1) * vij)) * T(count, 7)
                qji = (P(1, 1) * vji * T(count, 7))
                FEFl(i) = FEFl(i) + qij
                FEFl(i + 6) = FEFl(i + 6) + qji
                i = 6
                qij = ((P(1, 1) * vij) * T(count, 4))
                qji = ((-1) * (P(1, 1) * vji) * T(count, 4))
                FEFl(i) = FEFl(i) + qij
                FEFl(i + 6) = FEFl(i + 6) + qji


                i = 4
                qij = ((P(2, 1)) * vij * T(count, 7))
                qji = ((-1) * (P(2, 1) * vji) * T(count, 7))
                FEFl(i) = FEFl(i) + qij
                FEFl(i + 6) = FEFl(i + 6) + qji
                i = 6
                qij = ((-1) * (P(2, 1) * vij) * T(count, 1))
                qji = (P(2, 1) * vji * T(count, 1))
                FEFl(i) = FEFl(i) + qij
                FEFl(i + 6) = FEFl(i + 6) + qji


                i = 4
                qij = ((-1) * (P(3, 1) * vij) * T(count, 4))
                qji = (P(3, 1) * vji * T(count, 4))
                FEFl(i) = FEFl(i) + qij
                FEFl(i + 6) = FEFl(i + 6) + qji
                i = 5
                qij = ((P(3, 1) * vij) * T(count, 1))
                qji = ((-1) * (P(3, 1) * vji) * T(count, 1))
                FEFl(i) = FEFl(i) + qij
                FEFl(i + 6) = FEFl(i + 6) + qji


        End Select
        ' Each 3-entry block of FEFl is multiplied by its own 3x3 slice of tfinalinv and added to
        ' the matching block of Fef.
        If direction = "Global" Then
            'for i-notation
            For i = 1 To 3
                For j = 1 To 3
                    Fef(j) = Fef(j) + tfinalinv(count, i, j) * FEFl(i)
                Next
            Next
            For i = 4 To 6
                For j = 4 To 6
                    Fef(j) = Fef(j) + tfinalinv(count, i, j - 3) * FEFl(i)
                Next
            Next
            For i = 7 To 9
                For j = 7 To 9
                    Fef(j) = Fef(j) + tfinalinv(count, i, j - 6) * FEFl(i)
                Next
            Next
            For i = 10 To 12
                For j = 10 To 12
                    Fef(j) = Fef(j) + tfinalinv(count, i, j - 9) * FEFl(i)
                Next
            Next
        End If
        'modifications for the axial forces at node i and j in case the axial force of the member is resultant of finite segments.
        If Pointdist = l(count) Then
            ' At a=L, mij is zero, so the division is bypassed and end i takes no axial share.
            Fef(1) = 0
        Else
            ' Dividing by mij undoes the first loop's coefficient and applies the linear share
            ' (L-a)/L; for a local axial force of 10 with L=4 and a=1, -8.4375 becomes -7.5.
            Fef(1) = (Fef(1) / mij * (l(count) - Pointdist)) / l(count)
        End If
        ' End j works the same way with mji and the share a/L; at a=0, mji is zero.
        If Pointdist = 0 Then
            Fef(7) = 0
        Else
            Fef(7) = ((Fef(7) / mji * Pointdist)) / l(count)
        End If
        'modifications for forces qij and qji at node i and j in case of supports pinned-fixed,fixed-pinned,pinned-pinned

        If membertype(count) = "Pinned-Pinned" Then
            ' With pins at both ends, the end moments in 4-6 and 10-12 are cleared while the
            ' forces are kept.
            For i = 1 To 12
                If i = 4 Or i = 5 Or i = 6 Or i = 10 Or i = 11 Or i = 12 Then
                    Fef(i) = 0
                End If
            Next
        End If


        x = Pointdist
        ' For x = a with L=4 and x=1, entries 2-3 are scaled by 0.75, 8-9 by 47/20=2.35 and 10-12
        ' by 2.5, and the moments at i are cleared.
        If membertype(count) = "Pinned-Fixed" Then
            For i = 1 To 12
                If i = 2 Or i = 3 Then Fef(i) = Fef(i) * (2 * l(count) + x) / 2 / (l(count) + 2 * x)

                If i = 4 Or i = 5 Or i = 6 Then Fef(i) = 0

                If i = 8 Or i = 9 Then
                    Fef(i) = Fef(i) * (3 * l(count) ^ 2 - x ^ 2) / 2 / x / (3 * l(count) - 2 * x)
                End If
                If i = 10 Or i = 11 Or i = 12 Then
                    Fef(i) = Fef(i) * (l(count) + x) / 2 / x
                End If
            Next
        End If
        ' Here x is measured from end j, so the same factors apply with the ends swapped and the
        ' moments at j cleared.
        x = (l(count) - Pointdist)
        If membertype(count) = "Fixed-Pinned" Then
            For i = 1 To 12
                If i = 2 Or i = 3 Then
                    Fef(i) = Fef(i) * (3 * l(count) ^ 2 - x ^ 2) / 2 / x / (3 * l(count) - 2 * x)
                End If
                If i = 4 Or i = 5 Or i = 6 Then
                    Fef(i) = Fef(i) * (l(count) + x) / 2 / x
                End If


                If i = 10 Or i = 11 Or i = 12 Then
                    Fef(i) = 0
                End If

                If i = 8 Or i = 9 Then
                    Fef(i) = Fef(i) * (2 * l(count) + x) / 2 / (l(count) + 2 * x)
                End If
            Next
        End If
        For i = 1 To 12
            ' Adding instead of assigning lets several loads on one element and load case sum
            ' together.
            FEFElem(count, i, loadcase) = FEFElem(count, i, loadcase) + Fef(i)
        Next
        ' Always returns 1; the forces reach callers through FEFElem.
        FEFPointload = 1
    End Function
End Class
