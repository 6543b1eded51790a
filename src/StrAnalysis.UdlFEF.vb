' Computes the fixed-end forces and moments on one element for a constant-intensity load lying
' between positions L1 and L2, and adds them into the FEFElem table for one load case. The three
' load components are weighted by integrals of cubic shape functions over the loaded stretch,
' which gives end results for a member fixed at both ends. Loads given in global axes are resolved
' through T and tfinalinv for the element before they reach fef. The entry in membertype then
' rescales or clears the results, and FEFElem is added to rather than overwritten, so several
' loads on the same element and case combine.
Partial Public Class StrAnalysis
    Inherits System.Windows.Forms.Form

    'Function to evaluate the Fixed-End Forces (fefs) for moment due to axial load
    ''' <summary>
    '''Function to evalute the fixed end results (in fef_elem) in the MM-direction due to UDL including on a partial length or as a point load (used to include effects of P-delta and for moving load algorithms) 
    ''' </summary>
    ''' <remarks></remarks>
    Function FEFUDL(loadcase, ByVal p1, p2, p3, p4, p5, p6, UDLelement, direction, L1, L2)
        ' x holds the three load intensities, indexed 1 to 3 to match the first three end slots at
        ' each end.
        Dim x(3) As Double
        x(1) = p1
        x(2) = p2
        x(3) = p3
        Dim z As Integer
        z = UDLelement
        ' With s = x / l(z), INT_P and INT_PA integrate the cubic weights 1 - 3s² + 2s³ and 3s² -
        ' 2s³ over [L1, L2], giving each end's share of the load.
        Dim INT_P As Double = ((((l(z) ^ 3) * (L2)) + (((L2) ^ 4) / 2) - (l(z) * ((L2) ^ 3))) - (((l(z) ^ 3) * L1) + (((L1) ^ 4) / 2) - ((l(z) * (L1) ^ 3)))) / (l(z) ^ 3)
        Dim INT_PA As Double = (((l(z) * (L2) ^ 3) - ((L2) ^ 4) / 2) - ((l(z) * (L1) ^ 3) - ((L1) ^ 4) / 2)) / (l(z) ^ 3)
        ' INT_PA1 and INT_PA2 integrate x(1 - s)² and x·s(1 - s) for the end moments. For L1 = 0
        ' and L2 = l(z) = L, INT_P = INT_PA = L/2 and INT_PA1 = INT_PA2 = L²/12, the familiar wL/2
        ' and wL²/12.
        Dim INT_PA1 As Double = (((l(z) ^ 2) * (L2) ^ 2 / 2 + ((L2) ^ 4) / 4 - 2 / 3 * l(z) * (L2) ^ 3) - ((l(z) ^ 2) * (L1) ^ 2 / 2 + ((L1) ^ 4) / 4 - 2 / 3 * l(z) * (L1) ^ 3)) / (l(z) ^ 2)
        Dim INT_PA2 As Double = ((((l(z) * (L2) ^ 3) / 3) - ((L2) ^ 4) / 4) - (((l(z) * (L1) ^ 3) / 3) - ((L1) ^ 4) / 4)) / (l(z) ^ 2)
        Dim d, e As Double
        Dim i, j, k As Integer
        Dim FEF_g(12), fef(12) As Double

        ' Each load component gives a force in the same slot at both ends, negated so the
        ' reactions oppose the load.
        For i = 1 To 3
            d = -1.0 * (x(i) * INT_P)
            e = -1.0 * (x(i) * INT_PA)
            Select Case direction
                Case "Local"
                    fef(i) = fef(i) + d
                    fef(i + 6) = fef(i + 6) + e
                Case "Global"
                    FEF_g(i) = FEF_g(i) + d
                    FEF_g(i + 6) = FEF_g(i + 6) + e
            End Select
        Next

        ''''''Transverse
        Select Case direction
            ' In local axes only components 2 and 3 produce moments, about slots 6 and 5, and the
            ' second end always takes the opposite sign from the first.
            Case "Local"
                i = 6
                k = 2
                d = -1.0 * (x(k) * INT_PA1)
                e = x(k) * INT_PA2
                fef(i) = fef(i) + d
                fef(i + 6) = fef(i + 6) + e

                i = 5
                k = 3
                d = x(k) * INT_PA1
                e = -1.0 * x(k) * INT_PA2
                fef(i) = fef(i) + d
                fef(i + 6) = fef(i + 6) + e
            ' Each global component produces moments about the two other axes, scaled by T(z, 1),
            ' T(z, 4) or T(z, 7), so component k never adds to slot 3 + k.
            Case "Global"
                k = 1
                i = 5
                d = -1.0 * x(k) * INT_PA1 * T(z, 7)
                e = x(k) * INT_PA2 * T(z, 7)
                FEF_g(i) = FEF_g(i) + d
                FEF_g(i + 6) = FEF_g(i + 6) + e

                i = 6
                d = x(k) * INT_PA1 * T(z, 4)
                e = -1.0 * x(k) * INT_PA2 * T(z, 4)
                FEF_g(i) = FEF_g(i) + d
                FEF_g(i + 6) = FEF_g(i + 6) + e

                k = 2
                i = 4
                d = x(k) * INT_PA1 * T(z, 7)
                e = -1.0 * x(k) * INT_PA2 * T(z, 7)
                FEF_g(i) = FEF_g(i) + d
                FEF_g(i + 6) = FEF_g(i + 6) + e

                i = 6
                d = -1.0 * x(k) * INT_PA1 * T(z, 1)
                e = x(k) * INT_PA2 * T(z, 1)
                FEF_g(i) = FEF_g(i) + d
                FEF_g(i + 6) = FEF_g(i + 6) + e

                k = 3
                i = 4
                d = -1.0 * x(k) * INT_PA1 * T(z, 4)
                e = x(k) * INT_PA2 * T(z, 4)
                FEF_g(i) = FEF_g(i) + d
                FEF_g(i + 6) = FEF_g(i + 6) + e

                i = 5
                d = x(k) * INT_PA1 * T(z, 1)
                e = -1.0 * x(k) * INT_PA2 * T(z, 1)
                FEF_g(i) = FEF_g(i) + d
                FEF_g(i + 6) = FEF_g(i + 6) + e
        End Select

        ''''''''''Transformation in global coordinates
        If direction = "Global" Then
            ' Each block of three slots in FEF_g is multiplied through tfinalinv for this element
            ' and added into the same block of fef.
            For i = 1 To 3
                For j = 1 To 3
                    fef(j) = fef(j) + tfinalinv(z, i, j) * FEF_g(i)
                Next
            Next i

            For i = 4 To 6
                For j = 4 To 6
                    fef(j) = fef(j) + tfinalinv(z, i, j - 3) * FEF_g(i)
                Next
            Next i

            For i = 7 To 9
                For j = 7 To 9
                    fef(j) = fef(j) + tfinalinv(z, i, j - 6) * FEF_g(i)
                Next
            Next i

            For i = 10 To 12
                For j = 10 To 12
                    fef(j) = fef(j) + tfinalinv(z, i, j - 9) * FEF_g(i)
                Next
            Next i
        End If
        ''''''''''''''''''Fixed end action due to transverse load
        Dim Uavg As Double = (((l(z) * L2) - ((L2 ^ 2) / 2)) - ((l(z) * L1) - ((L1 ^ 2) / 2))) / l(z)
        Dim Uavg_al As Double = ((L2 ^ 2) / 2 - (L1 ^ 2) / 2) / l(z)

        ' Slots 1 and 7 swap their cubic weight for the linear weights 1 - s and s in Uavg and
        ' Uavg_al; the check skips a zero weight, as when L1 = L2, to avoid dividing by zero. Over
        ' the full length all are L/2, so nothing changes.
        If INT_P <> 0 Then fef(1) = (fef(1) / INT_P) * Uavg
        If INT_PA <> 0 Then fef(7) = (fef(7) / INT_PA) * Uavg_al

        ''' EFM member end actions: 

        If membertype(z) = "Pinned-Pinned" Then
            For j = 1 To 12
                If j = 4 Or j = 5 Or j = 6 Or j = 10 Or j = 11 Or j = 12 Then fef(j) = 0.0
            Next
        End If


        ' Each slot is scaled by a propped-cantilever integral over the one used above. Full
        ' length: com1 = 3L/8 and com2 = 5L/8 against L/2, and com8 = L²/8 against L²/12, giving
        ' 3wL/8, 5wL/8 and wL²/8.
        If membertype(z) = "Pinned-Fixed" Then
            Dim com1 As Double = (((L2 ^ 4 - L1 ^ 4) / 4 - 1.5 * (l(z) ^ 2) * (L2 ^ 2 - L1 ^ 2) + 2 * (l(z) ^ 3) * (L2 - L1)) / 2) / (l(z) ^ 3)
            Dim com2 As Double = ((3 * (l(z) ^ 2) * (L2 ^ 2 - L1 ^ 2) / 2 - (L2 ^ 4 - L1 ^ 4) / 4) / 2) / (l(z) ^ 3)
            Dim com8 As Double = (((l(z) ^ 2) * (L2 ^ 2 - L1 ^ 2) / 2 - (L2 ^ 4 - L1 ^ 4) / 4) / 2) / (l(z) ^ 2)

            For j = 1 To 12
                If j = 2 Or j = 3 Then fef(j) = fef(j) * com1 / INT_P
                If j = 4 Or j = 5 Or j = 6 Then fef(j) = 0
                If j = 8 Or j = 9 Then fef(j) = fef(j) * com2 / INT_PA
                If j = 10 Or j = 11 Or j = 12 Then fef(j) = fef(j) * com8 / INT_PA2
            Next
        End If

        ' Mirror case: slots 10 to 12 are cleared, and over the full length com1 = 5L/8, com2 =
        ' 3L/8 and com8 = L²/8.
        If membertype(z) = "Fixed-Pinned" Then
            Dim com1 As Double = ((L2 ^ 4 - L1 ^ 4) / 4 - l(z) * (L2 ^ 3 - L1 ^ 3) + 2 * (l(z) ^ 3) * (L2 - L1)) / 2 / (l(z) ^ 3)
            Dim com2 As Double = ((l(z) * (L2 ^ 3 - L1 ^ 3) - (L2 ^ 4 - L1 ^ 4) / 4) / 2) / (l(z) ^ 3)  'Fixed End Force due to Axial Loading
            Dim com8 As Double = (((l(z) ^ 2) * (L2 ^ 2 - L1 ^ 2) + (L2 ^ 4 - L1 ^ 4) / 4 - l(z) * (L2 ^ 3 - L1 ^ 3)) / 2) / (l(z) ^ 2)
            For j = 1 To 12
                'FEM moment end actions
                If j = 2 Or j = 3 Then fef(j) = fef(j) * com1 / INT_P
                If j = 4 Or j = 5 Or j = 6 Then fef(j) = fef(j) * com8 / INT_PA1
                If j = 10 Or j = 11 Or j = 12 Then fef(j) = 0
                If j = 8 Or j = 9 Then fef(j) = fef(j) * com2 / INT_PA
            Next
        End If

        ' Adds rather than assigns, so results from earlier calls for the same element and case
        ' are summed.
        For j = 1 To 12
            FEFElem(z, j, loadcase) = FEFElem(z, j, loadcase) + fef(j)
        Next


        ' The return value is always 1; the results are stored in FEFElem.
        FEFUDL = 1

    End Function

End Class
