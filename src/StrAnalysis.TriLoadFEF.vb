' Works out the end forces and moments caused by a linearly varying load spread from L1 to L2
' along one element, and adds them to that element's running totals for a load case. Four
' coefficients from l(element), L1 and L2 are scaled by the load components into a 12-entry
' vector. Entries 1–6 belong to one end and 7–12 to the other. Global loads are first gathered in
' FEF and then passed through tfinalinv. End releases read from membertype rescale or zero entries
' before the sum goes into the shared FEFElem array.
Imports System.Math
Imports System.Drawing.Printing
Partial Public Class StrAnalysis
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Always returns 1. Only w1..w3 are read. direction must be exactly "Local" or "Global"; any
    ''' other text adds zeros to FEFElem. L2 must differ from L1, because every coefficient divides
    ''' by L2 - L1.
    ''' </summary>
    Function FEFTriload(ByVal loadcase, ByVal w1, ByVal w2, ByVal w3, ByVal w4, ByVal w5, ByVal w6, ByVal Loadelement, ByVal direction, ByVal L1, ByVal L2)
        ' Index 0 is never used. FEF holds the global contributions before transformation, and
        ' FEFgs holds the local vector that is finally stored.
        Dim FEF(12), FEFgs(12) As Double
        Dim FF, FFgs As Double
        Dim M1, MJ, RJ, RJg As Double
        Dim i, j, k As Integer
        Dim W(3) As Double
        W(1) = w1
        W(2) = w2
        W(3) = w3

        Dim element As Integer

        element = Loadelement

        ' Example with l(element)=6, L1=0, L2=6: M1=1.2, MJ=1.8, RJ=0.9 and RJg=2.1. So
        ' RJ+RJg=3.0, which is the force split between the two ends.
        M1 = ((l(element) ^ 2 + 2 * l(element) * L1) / 3 * (L2 ^ 3 - L1 ^ 3) + (L2 ^ 5 - L1 ^ 5) / 5 - (2 * l(element) + L1) / 4 * (L2 ^ 4 - L1 ^ 4) - l(element) ^ 2 * L1 / 2 * (L2 ^ 2 - L1 ^ 2)) / (L2 - L1) / l(element) ^ 2
        MJ = ((l(element) + L1) / 4 * (L2 ^ 4 - L1 ^ 4) - L1 * l(element) / 3 * (L2 ^ 3 - L1 ^ 3) - (L2 ^ 5 - L1 ^ 5) / 5) / (L2 - L1) / l(element) ^ 2
        RJ = ((L2 ^ 5 - L1 ^ 5) * 2 / 5 + (l(element) - 2 * L1 - 4 * l(element)) / 4 * (L2 ^ 4 - L1 ^ 4) + l(element) * L1 * (L2 ^ 3 - L1 ^ 3) + l(element) ^ 3 / 2 * (L2 ^ 2 - L1 ^ 2) - l(element) ^ 3 * L1 * (L2 - L1)) / (L2 - L1) / l(element) ^ 3
        RJg = ((L2 ^ 4 - L1 ^ 4) * (3 * l(element) + 2 * L1) / 4 - 0.4 * (L2 ^ 5 - L1 ^ 5) - l(element) * L1 * (L2 ^ 3 - L1 ^ 3)) / (L2 - L1) / l(element) ^ 3

        'for calculation at j
        j = 1
        ' Each of the three components is applied at entry j of the first end and entry j+6 of the
        ' second, with both signs negative.
        Do Until j > 3
            FF = -W(j) * RJ
            FFgs = -W(j) * RJg

            Select Case direction
                Case "Local"
                    FEFgs(j) = FEFgs(j) + FF
                    FEFgs(j + 6) = FEFgs(j + 6) + FFgs
                Case "Global"
                    FEF(j) = FEF(j) + FF
                    FEF(j + 6) = FEF(j + 6) + FFgs
            End Select
            j = j + 1
        Loop

        ' In the local case, moments arise only from components 2 and 3, which land in the
        ' rotational entries 6/12 and 5/11 with opposite signs. Component 1 gives no moment.
        Select Case direction
            Case "Local"
                j = 6
                k = 2
                FF = -W(k) * M1
                FFgs = +W(k) * MJ

                FEFgs(j) = FEFgs(j) + FF
                FEFgs(j + 6) = FEFgs(j + 6) + FFgs

                j = 5
                k = 3
                FF = +W(k) * M1
                FFgs = -W(k) * MJ

                FEFgs(j) = FEFgs(j) + FF
                FEFgs(j + 6) = FEFgs(j + 6) + FFgs
            Case "Global"
                ' In the global case, each component feeds two moment entries, weighted by
                ' T(element,1), T(element,4) or T(element,7). The sign pattern matches a cross
                ' product.
                k = 1
                j = 5
                FF = -W(k) * M1 * T(element, 7)
                FFgs = +W(k) * MJ * T(element, 7)
                FEF(j) = FEF(j) + FF
                FEF(j + 6) = FEF(j + 6) + FFgs

                j = 6
                FF = +W(k) * M1 * T(element, 4)
                FFgs = -W(k) * MJ * T(element, 4)
                FEF(j) = FEF(j) + FF
                FEF(j + 6) = FEF(j + 6) + FFgs

                k = 2
                j = 4
                FF = +W(k) * M1 * T(element, 7)
                FFgs = -W(k) * MJ * T(element, 7)
                FEF(j) = FEF(j) + FF
                FEF(j + 6) = FEF(j + 6) + FFgs

                j = 6
                FF = -W(k) * M1 * T(element, 1)
                FFgs = +W(k) * MJ * T(element, 1)
                FEF(j) = FEF(j) + FF
                FEF(j + 6) = FEF(j + 6) + FFgs

                k = 3
                j = 4
                FF = -W(k) * M1 * T(element, 4)
                FFgs = +W(k) * MJ * T(element, 4)
                FEF(j) = FEF(j) + FF
                FEF(j + 6) = FEF(j + 6) + FFgs

                j = 5
                FF = +W(k) * M1 * T(element, 1)
                FFgs = -W(k) * MJ * T(element, 1)
                FEF(j) = FEF(j) + FF
                FEF(j + 6) = FEF(j + 6) + FFgs
        End Select

        ' Each three-entry block of FEF is multiplied by the same 3x3 tfinalinv(element,·,·). The
        ' index is (row j, column i − offset), so FEFgs(i) = Σ tfinalinv(j,i)·FEF(j), which is the
        ' transpose product.
        If direction = "Global" Then
            j = 1
            Do Until j > 3
                i = 1
                Do Until i > 3
                    FEFgs(i) = FEFgs(i) + tfinalinv(element, j, i) * FEF(j)
                    i = i + 1
                Loop
                j = j + 1
            Loop

            j = 4
            Do Until j > 6
                i = 4
                Do Until i > 6
                    FEFgs(i) = FEFgs(i) + tfinalinv(element, j, i - 3) * FEF(j)
                    i = i + 1
                Loop
                j = j + 1
            Loop

            j = 7
            Do Until j > 9
                i = 7
                Do Until i > 9
                    FEFgs(i) = FEFgs(i) + tfinalinv(element, j, i - 6) * FEF(j)
                    i = i + 1
                Loop
                j = j + 1
            Loop

            j = 10
            Do Until j > 12
                i = 10
                Do Until i > 12
                    FEFgs(i) = FEFgs(i) + tfinalinv(element, j, i - 9) * FEF(j)
                    i = i + 1
                Loop
                j = j + 1
            Loop
        End If

        'fix end moments
        Dim mj0, mi0 As Double

        ' These give the share of the first component at each end. With the example above, mj0=1
        ' and mi0=2, in place of RJ=0.9 and RJg=2.1.
        mj0 = ((l(element) + L1) / 2 * (L2 ^ 2 - L1 ^ 2) - (L2 ^ 3 - L1 ^ 3) / 3 - L1 * l(element) * (L2 - L1)) / l(element) / (L2 - L1)
        mi0 = ((L2 ^ 3 - L1 ^ 3) / 3 - L1 / 2 * (L2 ^ 2 - L1 ^ 2)) / (l(element) * (L2 - L1))

        ' Dividing out RJ and multiplying by mj0 swaps the coefficient in entry 1. The guard
        ' leaves entry 1 unchanged when RJ is 0. Entry 7 works the same way with RJg and mi0.
        If RJ <> 0 Then
            FEFgs(1) = FEFgs(1) / RJ * mj0
        End If
        If RJg <> 0 Then
            FEFgs(7) = FEFgs(7) / RJg * mi0
        End If

        ' With both ends pinned, all six rotational entries are cleared and the force entries keep
        ' their fixed-fixed values.
        If membertype(element) = ("Pinned-Pinned") Then
            For j = 1 To 12
                If j = 4 Or j = 5 Or j = 6 _
                    Or j = 10 Or j = 11 Or j = 12 Then
                    FEFgs(j) = 0
                End If
            Next
        End If

        ' Each surviving entry has its fixed-fixed coefficient (RJ, RJg, MJ) divided out and
        ' replaced by the released one (mpj0, mi3, mj2). The rotations of the first end are
        ' zeroed.
        If membertype(element) = ("Pinned-Fixed") Then
            Dim mpj0, mj2, mi3 As Double
            mpj0 = ((L2 ^ 5 - L1 ^ 5) / 5 - L1 * (L2 ^ 4 - L1 ^ 4) / 4 - l(element) ^ 2 * (L2 ^ 3 - L1 ^ 3) + (2 * l(element) + 3 * L1) * l(element) ^ 2 * (L2 ^ 2 - L1 ^ 2) / 2 - 2 * l(element) ^ 3 * L1 * (L2 - L1)) / (2 * (L2 - L1) * l(element) ^ 3)
            mi3 = (l(element) ^ 2 * (L2 ^ 3 - L1 ^ 3) - (L2 ^ 5 - L1 ^ 5) / 5 - 3 * l(element) ^ 2 * L1 * (L2 ^ 2 - L1 ^ 2) / 2 + L1 * (L2 ^ 4 - L1 ^ 4) / 4) / (2 * (L2 - L1) * l(element) ^ 3)
            mj2 = (l(element) ^ 2 * (L2 ^ 3 - L1 ^ 3) / 3 - (L2 ^ 5 - L1 ^ 5) / 5 - l(element) ^ 2 * L1 * (L2 ^ 2 - L1 ^ 2) / 2 + L1 * (L2 ^ 4 - L1 ^ 4) / 4) / (2 * (L2 - L1) * l(element) ^ 2)
            For j = 1 To 12
                If j = 2 Or j = 3 Then FEFgs(j) = FEFgs(j) * mpj0 / RJ
                If (j = 4 Or j = 5 Or j = 6) Then FEFgs(j) = 0
                If j = 8 Or j = 9 Then
                    FEFgs(j) = FEFgs(j) * mi3 / RJg
                End If
                If j = 10 Or j = 11 Or j = 12 Then FEFgs(j) = FEFgs(j) * mj2 / MJ
            Next
        End If


        ' This mirrors the case above. Entries 4–6 now take mj2/M1 and the second end's rotations
        ' are zeroed. Entries 1 and 7 keep the adjustment made earlier.
        If membertype(element) = ("Fixed-Pinned") Then
            Dim mpj0, mj2, mi3 As Double
            mpj0 = ((L2 ^ 5 - L1 ^ 5) / 5 - (L1 + 3 * l(element)) * (L2 ^ 4 - L1 ^ 4) / 4 + l(element) ^ 3 * (L2 ^ 2 - L1 ^ 2) + l(element) * L1 * (L2 ^ 3 - L1 ^ 3) - 2 * l(element) ^ 3 * L1 * (L2 - L1)) / (2 * (L2 - L1) * l(element) ^ 3)
            mi3 = ((L1 + 3 * l(element)) * (L2 ^ 4 - L1 ^ 4) / 4 - (L2 ^ 5 - L1 ^ 5) / 5 - l(element) * L1 * (L2 ^ 3 - L1 ^ 3)) / (2 * (L2 - L1) * l(element) ^ 3)
            mj2 = ((2 * l(element) ^ 2 + 3 * l(element) * L1) * (L2 ^ 3 - L1 ^ 3) / 3 + (L2 ^ 5 - L1 ^ 5) / 5 - (3 * l(element) + L1) * (L2 ^ 4 - L1 ^ 4) / 4 - L1 * l(element) ^ 2 * (L2 ^ 2 - L1 ^ 2)) / (2 * (L2 - L1) * l(element) ^ 2)
            For j = 1 To 12
                If j = 2 Or j = 3 Then FEFgs(j) = FEFgs(j) * mpj0 / RJ
                If (j = 4 Or j = 5 Or j = 6) Then FEFgs(j) = FEFgs(j) * mj2 / M1
                If j = 10 Or j = 11 Or j = 12 Then FEFgs(j) = 0
                If j = 8 Or j = 9 Then FEFgs(j) = FEFgs(j) * mi3 / RJg
            Next
        End If

        ' Adding into FEFElem, rather than assigning, lets several loads on the same element and
        ' load case build up. Calling this twice for one load counts it twice.
        For j = 1 To 12
            FEFElem(element, j, loadcase) = FEFElem(element, j, loadcase) + FEFgs(j)
        Next
        Return 1
    End Function
End Class
