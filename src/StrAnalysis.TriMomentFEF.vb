Imports System.Math
Partial Public Class StrAnalysis
    Inherits Form

    ''' <summary>
    ''' Adds the fixed-end actions of one triangular moment patch on member j to FEFElem(j, 1..12,
    ''' loadcase). Slots 1-6 belong to node 1 and slots 7-12 to node 2, with forces first and
    ''' moments last in each. Only "Local" and "Global" fill FF; any other direction leaves it zero.
    ''' The function always returns 1.
    ''' </summary>
    Public Function FEFTrimom(loadcase, w1, w2, w3, w4, w5, w6, Loadelement, direction, L1, L2)
        '-------------------------------------------------------------------------------------------------------------------------------------------------------
        'Triangular Moment Load in Global Direciton
        '-------------------------------------------------------------------------------------------------------------------------------------------------------

        '-------------------------------------------------------------------------------------------------------------------------------------------------------
        'FEFTrimom(loadcase,w1,w2,w3,w4,w5,w6,Loadelement,direction,L1,L2)
        'Carries out calculation for  Reactions and Stresses at each node of members due to triangular moment loading on the member
        'loadcase=Is the load case under which the loads are specified
        'w4,w5,w6=moment load intensities along the three axes (w1,w2,w3 are not used)
        'Loadelement = Member number of the member on which the distributed load act
        'direction=GLOBAL OR LOCAL as it can be in either of the two
        'L1=Location from node1 of member from where the patch load start
        'L2=Location from node1 of member from where the patch load ends
        'Values are written in the array FEFELEM
        '--------------------------------------------------------------------------------------------------------------------------------------------------------


        Dim k As Integer
        Dim i1, i2, i, j, mx As Integer
        ' FG and FF are fresh on each call and start at zero; index 0 is unused.
        Dim FG(12), FF(12) As Double
        Dim f1, f2 As Double

        Dim U(3) As Double
        Dim w As Double
        Dim m, n As Double
        Dim Value1, value2 As Double
        Dim value3, value4, value5 As Double
        Dim d1, d2 As Double

        U(1) = CDbl(w4)
        U(2) = CDbl(w5)
        U(3) = CDbl(w6)

        ' CInt rounds a fractional member number. j indexes l, T, tfinalinv, membertype and
        ' FEFElem, so it must lie within their bounds.
        j = CInt(Loadelement)

        'Basic Patch Load Calculations Starts

        'Value of Shear Force and Bending Moment at L1 and L2 according to the load
        'Distribution for the three stretches 

        w = 6 / (L2 - L1) / l(j) ^ 3 * ((l(j) / 3 * (L2 ^ 3 - L1 ^ 3) - (L2 ^ 4 - L1 ^ 4) / 4 - l(j) * L1 * (L2 ^ 2 - L1 ^ 2) / 2) + L1 * (L2 ^ 3 - L1 ^ 3) / 3)


        '***********************************************************************************************************
        'Equations for first and second derivative of Fixed end Moment of Triangular Patch Load in Local Direction
        '***********************************************************************************************************


        m = ((L2 ^ 4 - L1 ^ 4) * (-3) / 4 + (L2 ^ 3 - L1 ^ 3) * (4 * l(j) / 3 + L1) - (l(j) ^ 2 + 4 * l(j) * L1) * (L2 ^ 2 - L1 ^ 2) / 2 + l(j) ^ 2 * L1 * (L2 - L1)) / (l(j) ^ 2 * (L2 - L1))
        ' For a full-span load (L1 = 0, L2 = l), w above works out to 0.5, m to l/12 and this n to
        ' -l/12. L2 equal to L1 makes every denominator zero, and Double division then gives
        ' Infinity or NaN rather than an error.
        n = ((L2 ^ 4 - L1 ^ 4) * (-3) / 4 + (L2 ^ 3 - L1 ^ 3) * (2 * l(j) / 3 + L1) - l(j) * L1 * (L2 ^ 2 - L1 ^ 2)) / (l(j) ^ 2 * (L2 - L1))




        Select Case direction
            Case "Local"
                k = 1
                i = 4
                f1 = 0
                f2 = 0

                FF(i) = FF(i) + f1
                FF(i + 6) = FF(i + 6) + f2

                ' This is the same pattern with t = (1, 0, 0). U(1) gives no shear, and U(2) and
                ' U(3) give equal and opposite shears of w·U at the two ends.
                k = 2
                i = 3
                f1 = (-1 * (U(k) * w))
                f2 = (U(k) * w)

                FF(i) = FF(i) + f1
                FF(i + 6) = FF(i + 6) + f2

                k = 3
                i = 2
                f1 = (U(k) * w)
                f2 = (-1 * U(k) * w)

                FF(i) = FF(i) + f1
                FF(i + 6) = FF(i + 6) + f2

            Case "Global"
                'If loaded in global axis system then converting into local axis
                k = 1
                ' FG(1..3) works out to w·(U × t) with t = (T(j,1), T(j,4), T(j,7)), and FG(7..9)
                ' is its negative, so the two end shears always balance.
                i = 2
                f1 = (-1 * U(k) * w * T(j, 7))
                f2 = (-1 * f1)


                FG(i) = FG(i) + f1
                FG(i + 6) = FG(i + 6) + f2

                i = 3
                f1 = (U(k) * w * T(j, 4))
                f2 = (-1 * f1)

                FG(i) = FG(i) + f1
                FG(i + 6) = FG(i + 6) + f2

                k = 2
                i = 1
                f1 = (U(k) * w * T(j, 7))
                f2 = (-1 * f1)

                FG(i) = FG(i) + f1
                FG(i + 6) = FG(i + 6) + f2

                i = 3
                f1 = (-1 * U(k) * w * T(j, 1))
                f2 = (-1 * f1)

                FG(i) = FG(i) + f1
                FG(i + 6) = FG(i + 6) + f2

                k = 3
                i = 1
                f1 = (-1 * U(k) * w * T(j, 4))
                f2 = (-1 * f1)

                FG(i) = FG(i) + f1
                FG(i + 6) = FG(i + 6) + f2

                i = 2
                f1 = (U(k) * w * T(j, 1))
                f2 = (-1 * f1)

                FG(i) = FG(i) + f1
                FG(i + 6) = FG(i + 6) + f2
        End Select


        ' With m = 0, each moment slot gets mx·U·l/2 at both ends. mx is fixed at -1 and d1 and d2
        ' at 1, so the other branch is U·m and U·n unscaled.
        mx = -1                 'This value is controlling the palce where moments are to be calculated
        'mx=1 is left end
        'mx=-1 is right end

        d1 = 1
        d2 = 1
        Select Case direction


            Case "Local"


                'Calculations for the stretch1 
                k = 1
                i = 4
                ' In the local case only U(1) gets the m = 0 fallback. U(2) and U(3) give U·m = 0,
                ' and those slots are cleared after the conversion anyway.
                If (m = 0) Then
                    f1 = mx * (U(k) * l(j) / 2)
                    f2 = mx * (U(k) * l(j) / 2)
                Else
                    f1 = d1 * (U(k) * m)
                    f2 = d2 * (U(k) * n)
                End If
                FF(i) = FF(i) + f1
                FF(i + 6) = FF(i + 6) + f2



                'calculations for stretch 2
                k = 2
                i = 5
                f1 = d1 * (U(k) * m)
                f2 = d2 * (U(k) * n)
                FF(i) = FF(i) + f1
                FF(i + 6) = FF(i + 6) + f2

                'calculations for stretch 3
                k = 3
                i = 6
                f1 = d1 * (U(k) * m)
                f2 = d2 * (U(k) * n)
                FF(i) = FF(i) + f1
                FF(i + 6) = FF(i + 6) + f2

            Case "Global"


                'Calculations for the stretch1 
                k = 1
                i = 4
                If (m = 0) Then
                    f1 = mx * (U(k) * l(j) / 2)
                    f2 = mx * (U(k) * l(j) / 2)

                Else
                    f1 = d1 * (U(k) * m)
                    f2 = d2 * (U(k) * n)
                End If

                FG(i) = FG(i) + f1
                FG(i + 6) = FG(i + 6) + f2



                'calculations for stretch 2
                k = 2
                i = 5
                If (m = 0) Then
                    f1 = mx * (U(k) * l(j) / 2)
                    f2 = mx * (U(k) * l(j) / 2)

                Else
                    f1 = d1 * (U(k) * m)
                    f2 = d2 * (U(k) * n)
                End If

                FG(i) = FG(i) + f1
                FG(i + 6) = FG(i + 6) + f2

                'calculations for stretch 3
                k = 3
                i = 6
                If (m = 0) Then
                    f1 = mx * (U(k) * l(j) / 2)
                    f2 = mx * (U(k) * l(j) / 2)
                Else
                    f1 = d1 * (U(k) * m)
                    f2 = d2 * (U(k) * n)
                End If
                FG(i) = FG(i) + f1
                FG(i + 6) = FG(i + 6) + f2

        End Select



        'This Global F vector calculated is then coverted to local for the gLobal load case
        If direction = "Global" Then
            ' Each block takes its first tfinalinv index from the FG slot (1 to 12) and its second
            ' from the local component (1 to 3). So tfinalinv(j, ·, ·) must hold rows 1-12 and
            ' columns 1-3. For a Global load FF is still zero here.
            For i1 = 1 To 3
                For i2 = 1 To 3
                    FF(i2) = FF(i2) + tfinalinv(j, i1, i2) * FG(i1)
                Next i2
            Next i1

            For i1 = 4 To 6
                For i2 = 4 To 6
                    FF(i2) = FF(i2) + tfinalinv(j, i1, i2 - 3) * FG(i1)
                Next i2
            Next i1

            For i1 = 7 To 9
                For i2 = 7 To 9
                    FF(i2) = FF(i2) + tfinalinv(j, i1, i2 - 6) * FG(i1)
                Next i2
            Next i1


            For i1 = 10 To 12
                For i2 = 10 To 12
                    FF(i2) = FF(i2) + tfinalinv(j, i1, i2 - 9) * FG(i1)
                Next i2
            Next i1
        End If


        ' This runs after the conversion, so it also overrides the transformed values in slots 5,
        ' 6, 11 and 12.
        If (m = 0) Then
            FF(5) = 0
            FF(6) = 0
            FF(11) = 0
            FF(12) = 0
        End If

        'Basic patch load calculations ends

        'Correction for End reactions in Member Load(FEF) for different member conditions
        'Member condition is given by user

        'Four conditions are there as explained below
        'pin at start node and fixed at end node
        'fixed at start node and pin at end node
        'fixed at both the nodes
        'pin at both the connecting nodes (not represented in Plane grid as moment in x plane is always there)

        'SEE LECTURE NOTES OF DEVDAS MENON ON PRINCIPALS OF INDETERMINATE STRUCTURES for the formualtions implemnted

        value1 = ((l(j) + L1) / 2 * (L2 ^ 2 - L1 ^ 2) - (L2 ^ 3 - L1 ^ 3) / 3 - L1 * l(j) * (L2 - L1)) / l(j) / (L2 - L1)          'ioy-eoy formula for triangular moment 
        value2 = ((((L2 ^ 3 - L1 ^ 3) / 3) - (L1 / 2 * (L2 ^ 2 - L1 ^ 2))) / (l(j) * (L2 - L1)))           'ixy-exy formula for triangular moment

        ' These replace the m and n factors in the torsion slots with value1 and value2. For a
        ' local full-span load, FF(4) becomes -U(1)·l/6 and FF(10) becomes -U(1)·l/3. The
        ' end-condition blocks below divide by value1 and value2 again, so they must run after
        ' this.
        If m <> 0 Then
            FF(4) = (-1 * (FF(4) / m)) * value1
        End If
        If n <> 0 Then
            FF(10) = (-1 * (FF(10) / n)) * value2
        End If

        ' Only these three exact strings change FF. Any other member type, including fixed at both
        ' ends, keeps the fixed-end values.
        If membertype(j) = "Pinned-Pinned" Then        'If pinned at both ends
            For i1 = 1 To 12
                If (i1 = 4 Or i1 = 5 Or i1 = 6 Or i1 = 10 Or i1 = 11 Or i1 = 12) Then       'Assign Zero value to end reactions
                    FF(i1) = 0
                End If


            Next i1
        End If


        ' Scaling by value3/w swaps the fixed-end shear factor for the propped one. For a
        ' full-span load value3 = 3/8 against w = 0.5, value4 = -l/8 and value5 = l/2. Slots 1 and
        ' 7 are left as they are.
        If membertype(j) = "Pinned-Fixed" Then         'If Pinned at start node and fixed at end node   
            'Cofficents are taken from Devdas menon pg 371
            value3 = ((L2 ^ 2 - L1 ^ 2) * l(j) ^ 2 / 2 - L1 * l(j) ^ 2 * (L2 - L1) - (L2 ^ 4 - L1 ^ 4) / 4 + L1 * (L2 ^ 3 - L1 ^ 3) / 3) * 3 / 2 / l(j) ^ 3 / (L2 - L1)
            value4 = ((L2 ^ 2 - L1 ^ 2) * l(j) ^ 2 / 2 - L1 * l(j) ^ 2 * (L2 - L1) - (L2 ^ 4 - L1 ^ 4) * 3 / 4 + L1 * (L2 ^ 3 - L1 ^ 3)) / 2 / (L2 - L1) / l(j) ^ 2
            value5 = ((L2 ^ 2 - L1 ^ 2) / 2 - L1 * (L2 - L1)) / (L2 - L1)

            For i1 = 1 To 12
                If (i1 = 2 Or i1 = 3) Then                      'This is applicable only to main vectors in local axis
                    FF(i1) = FF(i1) * value3 / w
                End If
                If (i1 = 4 Or i1 = 5 Or i1 = 6) Then
                    FF(i1) = 0
                End If

                If (i1 = 8 Or i1 = 9) Then                      'This is applicable only to main vectors in local axis
                    FF(i1) = FF(i1) * value3 / w
                End If
                If (i1 = 11 Or i1 = 12) Then
                    ' Skipping zero entries keeps them zero even when n is zero.
                    If FF(i1) <> 0 Then FF(i1) = FF(i1) * value4 / n
                End If
                If (i1 = 10) Then
                    ' FF(10) already holds a multiple of value2, so dividing it out leaves value5.
                    ' For a local full-span load -U(1)·l/3 becomes -U(1)·l/2.
                    FF(i1) = (FF(i1) / value2) * value5
                End If
            Next i1


        End If

        ' This mirrors the pinned-fixed case. A full span gives value3 = 5/8, value4 = l/8 and
        ' value5 = l/2, and the moments at node 2 are cleared instead.
        If membertype(j) = "Fixed-Pinned" Then                 'Fixed at start node and pinned at end node

            'Cofficents are taken from Devdas menon pg 371

            value3 = ((L2 ^ 3 - L1 ^ 3) * L1 / 3 - L1 * l(j) * (L2 ^ 2 - L1 ^ 2) - (L2 ^ 4 - L1 ^ 4) / 4 + l(j) * (L2 ^ 3 - L1 ^ 3) * 2 / 3) * 3 / 2 / l(j) ^ 3 / (L2 - L1)
            value4 = ((L2 ^ 3 - L1 ^ 3) * L1 + 2 * L1 * l(j) ^ 2 * (L2 - L1) - (l(j) ^ 2 + 3 * L1 * l(j)) * (L2 ^ 2 - L1 ^ 2) - (L2 ^ 4 - L1 ^ 4) * 3 / 4 + l(j) * (L2 ^ 3 - L1 ^ 3) * 2) / 2 / l(j) ^ 2 / (L2 - L1)
            value5 = ((L2 ^ 2 - L1 ^ 2) / 2 - L1 * (L2 - L1)) / (L2 - L1)


            For i1 = 1 To 12
                If (i1 = 2 Or i1 = 3) Then                      'This is applicable only to main vectors in local axis
                    FF(i1) = FF(i1) * value3 / w

                End If

                If (i1 = 4) Then                                 'This is applicable only to main vectors in local axis
                    FF(i1) = (FF(i1) / value1) * value5

                End If
                If (i1 = 5 Or i1 = 6) Then
                    If FF(i1) <> 0 Then FF(i1) = FF(i1) * value4 / m
                End If

                If (i1 = 10 Or i1 = 11 Or i1 = 12) Then
                    FF(i1) = 0
                End If


                If (i1 = 8 Or i1 = 9) Then                      'This is applicable only to main vectors in local axis
                    FF(i1) = FF(i1) * value3 / w
                End If

            Next i1

        End If

        ' This adds rather than assigns, so loads on the same member and load case sum. FEFElem
        ' must be zeroed before a new analysis.
        For i1 = 1 To 12

            FEFElem(j, i1, loadcase) = FEFElem(j, i1, loadcase) + FF(i1)
        Next i1


        FEFTrimom = 1
    End Function

End Class
