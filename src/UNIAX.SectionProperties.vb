' Computes section properties for a polygonal concrete outline with round bars, and drives the
' form's section display. initial_section_property works on the unrotated outline in coord and
' reinfcoord. It stores area, centroid and second moments, plus the load point
' initialET/initialEL. iterate rotates the outline, bars and tendons by rotationtheta and shifts
' them so the highest vertex sits at the origin. It keeps only the outline at or above NA, calls
' final_section_property on that result, then moves initialET/initialEL the same way into eT/eL.
' The radio-button handlers and refreshUNIAX pick the display routine from the checked button and
' the case combo box.
Imports System.Math

Partial Public Class UNIAX
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each point is rotated in polar form: its radius and Atan2 angle are found, theta2 is added,
    ''' and the point is rebuilt with Cos and Sin. The outline is then shifted so its highest
    ''' rotated vertex is at (0,0), reordered to start and end there, and clipped against y = NAy.
    ''' Bars and tendons get the same rotation and shift but are neither reordered nor clipped.
    ''' </summary>
    Public Sub iterate()
        Dim c, casnoo As Integer
        Dim x(1000), y(1000), X_mod(500), Y_mod(500) As Double
        Dim NAy, theta2, theta4, iterant3, iterant4, x1, x2, y1, y2, z1, z2 As Double
        Dim auxx_mod(500), auxy_mod(500) As Double

        ' c is still 0 here, so only the vertex count held in coord(0, 0) is copied.
        inicoord(c, 0) = coord(c, 0)

        ' The fifty spare rows leave room for the crossing points the clip below adds.
        ReDim nextcoord(coord(0, 0) + 50, 2)
        ReDim nextreinfcoord(reinfcoord(0, 0), 3)

        Dim theta As Double = rotationtheta
        NAy = NA
        theta2 = theta * phi / 180

        For c = 1 To coord(0, 0)
            auxx_mod(c) = coord(c, 0)
            x(c) = coord(c, 1)
            y(c) = coord(c, 2)
            If y(c) = 0 And x(c) >= 0 Then
                theta4 = 0
            ElseIf y(c) = 0 And x(c) < 0 Then
                theta4 = phi
            Else
                theta4 = Atan2(y(c), x(c))
            End If

            ' auxy_mod keeps the vertex flags in the original order, because auxx_mod is
            ' overwritten when the list is reordered below.
            auxy_mod(c) = auxx_mod(c)
            X_mod(c) = (x(c) ^ 2 + y(c) ^ 2) ^ 0.5 * Cos(theta4 + theta2)
            Y_mod(c) = (x(c) ^ 2 + y(c) ^ 2) ^ 0.5 * Sin(theta4 + theta2)
        Next
        iterant3 = 0
        iterant4 = 0
        For c = 1 To coord(0, 0)
            ' Picks the highest rotated vertex; on a tie the later index wins, since Max equals
            ' Y_mod again. The running maximum starts at 0, so if every rotated y is below 0,
            ' casnoo stays 0 and the shift uses X_mod(0) and Y_mod(0), which are 0.
            iterant4 = Max(Y_mod(c), iterant4)
            If iterant4 = Y_mod(c) Then
                casnoo = c
            End If
        Next
        iterant3 = X_mod(casnoo)
        iterant4 = Y_mod(casnoo)

        ' After the shift the chosen vertex is at (0,0), and casnoo is reset to the last index
        ' that lands exactly there.
        For c = 1 To coord(0, 0)
            X_mod(c) = X_mod(c) - iterant3
            Y_mod(c) = Y_mod(c) - iterant4
            If X_mod(c) = 0 And Y_mod(c) = 0 Then
                casnoo = c
            End If
        Next

        ' With casnoo = 1 the reorder below keeps the order, except that entry n is overwritten by
        ' entry 1.
        If casnoo = coord(0, 0) Then casnoo = 1


        ' Rotates the list to start at entry casnoo. With n = 5 and casnoo = 3, this loop moves
        ' entries 3,4,5 to 1,2,3, and the next loop moves 1,2,3 to 3,4,5. Position 3 is written
        ' twice and ends with entry 1, giving 3,4,1,2,3, which starts and ends on the top vertex.
        For c = casnoo To coord(0, 0)

            auxx_mod(c - casnoo + 1) = auxy_mod(c)
            x(c - casnoo + 1) = X_mod(c)
            y(c - casnoo + 1) = Y_mod(c)

        Next

        For c = 1 To casnoo

            auxx_mod(coord(0, 0) + c - casnoo) = auxy_mod(c)
            x(coord(0, 0) + c - casnoo) = X_mod(c)
            y(coord(0, 0) + c - casnoo) = Y_mod(c)

        Next

        casnoo = 1

        ' Clips the outline to y >= NAy. Vertices on or above the line are copied, and the
        ' branches below add interpolated points where an edge crosses it, judged from neighbours
        ' c-1 and c+1. At c = 1 and c = n those neighbours are the unset entries 0 and n+1, whose
        ' y of 0 matches the top vertex at (0,0) that begins and ends the list.
        For c = 1 To coord(0, 0)
            If NAy <= y(c) Then
                nextcoord(casnoo, 0) = auxx_mod(c)
                nextcoord(casnoo, 1) = x(c)
                nextcoord(casnoo, 2) = y(c)
                casnoo = casnoo + 1
            End If
            ' Vertex at or below the line, next below, previous above: the edge from c-1 down to c
            ' crosses NAy, and x is linearly interpolated. Example: (x1, y1) = (2, -4), (x2, y2) =
            ' (0, 0) and NAy = -1 give x = 2 + (0 - 2) * 3 / 4 = 0.5.
            If NAy >= y(c) And NAy > y(c + 1) And NAy < y(c - 1) Then
                x1 = x(c)
                x2 = x(c - 1)
                y1 = y(c)
                y2 = y(c - 1)
                ' A crossing point is flagged 101 when either end of the crossed edge is;
                ' otherwise it keeps the 0 left by ReDim.
                If auxx_mod(c) = 101 Or auxx_mod(c - 1) = 101 Then
                    nextcoord(casnoo, 0) = 101
                End If
                nextcoord(casnoo, 1) = x1 + (x2 - x1) * (NAy - y1) / (y2 - y1)
                nextcoord(casnoo, 2) = NAy
                casnoo = casnoo + 1
            End If
            ' Previous below, next above: the crossing lies on the edge from c to c+1.
            If NAy >= y(c) And NAy < y(c + 1) And NAy > y(c - 1) Then
                x1 = x(c)
                x2 = x(c + 1)
                y1 = y(c)
                y2 = y(c + 1)
                If auxx_mod(c) = 101 Or auxx_mod(c + 1) = 101 Then
                    nextcoord(casnoo, 0) = 101
                End If
                nextcoord(casnoo, 1) = x1 + (x2 - x1) * (NAy - y1) / (y2 - y1)
                nextcoord(casnoo, 2) = NAy
                casnoo = casnoo + 1
            End If
            ' Both neighbours are above a vertex at or below the line, so two crossings are added.
            ' The one toward c-1 comes first and the one toward c+1 second, keeping the outline
            ' order.
            If NAy >= y(c) And NAy < y(c + 1) And NAy < y(c - 1) Then
                x1 = x(c)
                x2 = x(c + 1)
                y1 = y(c)
                y2 = y(c + 1)
                z1 = x(c - 1)
                z2 = y(c - 1)
                If auxx_mod(c) = 101 Or auxx_mod(c - 1) = 101 Then
                    nextcoord(casnoo, 0) = 101
                End If

                If auxx_mod(c) = 101 Or auxx_mod(c + 1) = 101 Then
                    nextcoord(casnoo + 1, 0) = 101
                End If

                nextcoord(casnoo, 1) = x1 + (z1 - x1) * (NAy - y1) / (z2 - y1)
                nextcoord(casnoo + 1, 1) = x1 + (x2 - x1) * (NAy - y1) / (y2 - y1)
                nextcoord(casnoo, 2) = NAy
                nextcoord(casnoo + 1, 2) = NAy
                casnoo = casnoo + 2
            End If
            ' A vertex whose neighbours are both below repeats the last output point. The
            ' zero-length edge this makes adds nothing to any sum in final_section_property, since
            ' A, B and e are all 0 for it.
            If y(c) < NAy And y(c + 1) < NAy And y(c - 1) < NAy Then
                nextcoord(casnoo, 0) = nextcoord(casnoo - 1, 0)
                nextcoord(casnoo, 2) = nextcoord(casnoo - 1, 2)
                nextcoord(casnoo, 1) = nextcoord(casnoo - 1, 1)
                casnoo = casnoo + 1
            End If
        Next
        ' Row 0, column 0 holds the point count, the same convention as coord and reinfcoord.
        nextcoord(0, 0) = casnoo - 1

        ' Bars get the same rotation and the same shift by iterant3 and iterant4, so they keep
        ' their place relative to the clipped outline.
        For c = 1 To reinfcoord(0, 0)
            nextreinfcoord(c, 1) = reinfcoord(c, 1)
            x(c) = reinfcoord(c, 2)
            y(c) = reinfcoord(c, 3)

            If y(c) = 0 And x(c) >= 0 Then
                theta4 = 0
            ElseIf y(c) = 0 And x(c) < 0 Then
                theta4 = phi
            Else
                theta4 = Atan2(y(c), x(c))
            End If

            nextreinfcoord(c, 2) = (x(c) ^ 2 + y(c) ^ 2) ^ 0.5 * Cos(theta4 + theta2) - iterant3
            nextreinfcoord(c, 3) = (x(c) ^ 2 + y(c) ^ 2) ^ 0.5 * Sin(theta4 + theta2) - iterant4
        Next

        nextreinfcoord(0, 0) = reinfcoord(0, 0)

        ' A case number of 0 becomes 1 before it indexes varying_PTcoord.
        If casenotoshow = 0 Then casenotoshow = 1
        casnoo = casenotoshow
        ReDim nextPTcoord(varying_PTcoord(casnoo, 0, 0), 4)

        ' Tendon rows for the chosen case are rotated and shifted like the bars; columns 1 and 2
        ' are copied unchanged.
        For c = 1 To varying_PTcoord(casnoo, 0, 0)
            nextPTcoord(c, 1) = varying_PTcoord(casnoo, 1, c)
            nextPTcoord(c, 2) = varying_PTcoord(casnoo, 2, c)
            x(c) = varying_PTcoord(casnoo, 3, c)
            y(c) = varying_PTcoord(casnoo, 4, c)

            If y(c) = 0 And x(c) >= 0 Then
                theta4 = 0
            ElseIf y(c) = 0 And x(c) < 0 Then
                theta4 = phi
            Else
                theta4 = Atan2(y(c), x(c))
            End If

            nextPTcoord(c, 3) = (x(c) ^ 2 + y(c) ^ 2) ^ 0.5 * Cos(theta4 + theta2) - iterant3
            nextPTcoord(c, 4) = (x(c) ^ 2 + y(c) ^ 2) ^ 0.5 * Sin(theta4 + theta2) - iterant4
        Next
        nextPTcoord(0, 0) = varying_PTcoord(casnoo, 0, 0)

        ' final_section_property reads nextcoord and nextreinfcoord, so it must run after both are
        ' built; it does not read nextPTcoord.
        final_section_property()

        ' The point initialET, initialEL from initial_section_property goes through the same
        ' rotation and shift, giving eT and eL in the frame of the clipped section.
        x(0) = initialET
        y(0) = initialEL
        If y(0) = 0 And x(0) >= 0 Then
            theta4 = 0
        ElseIf y(0) = 0 And x(0) < 0 Then
            theta4 = phi
        Else
            theta4 = Atan2(y(0), x(0))
        End If

        eT = (x(0) ^ 2 + y(0) ^ 2) ^ 0.5 * Cos(theta4 + theta2) - iterant3
        eL = (x(0) ^ 2 + y(0) ^ 2) ^ 0.5 * Sin(theta4 + theta2) - iterant4
    End Sub
    ''' <summary>
    ''' Computes area, centroid and second moments of the clipped outline plus bars, in the rotated
    ''' and shifted frame. Concrete integrals come from exact sums over polygon edges. Bars are
    ''' weighted by m below NA and by mdash - 1 at or above it. Both parts are then moved to the
    ''' combined centroid with the parallel-axis rule.
    ''' </summary>
    Public Sub final_section_property()
        Dim x(nextcoord(0, 0)), y(nextcoord(0, 0)) As Double
        Dim reinfx(nextreinfcoord(0, 0)) As Double
        Dim reinfy(nextreinfcoord(0, 0)) As Double
        Dim reinfdiamint(nextreinfcoord(0, 0)) As Double
        Dim I As Integer
        Dim A, B As Double
        Dim e As Double
        Dim H, K, pxy As Double
        Dim S_o_A As Double
        Dim Fx_o_A, Fy_o_A, Ax_yE, Ay_xE, _
        Axx, Ayy, Axy, InA, Ina2, Ina1, Inaxy, Fxx, Fyy, Fxy As Double
        Dim x1, x2, y1, qsa, B_o_A, y_xE, x_yE, Concx, Concy, A_yx, A_xy, y_a, x_a As Double

        For I = 1 To nextcoord(0, 0)
            x(I) = nextcoord(I, 1)
            y(I) = nextcoord(I, 2)
        Next
        For I = 1 To nextreinfcoord(0, 0)
            reinfdiamint(I) = nextreinfcoord(I, 1)
            reinfx(I) = nextreinfcoord(I, 2)
            reinfy(I) = nextreinfcoord(I, 3)
        Next

        'Section Property calculation

        I = 0
        S_o_A = 0
        Fy_o_A = 0
        Fx_o_A = 0
        Ayy = 0
        Axx = 0
        Axy = 0

        ' Starts at I = 0, and x(0), y(0) are never filled and stay 0, so the first edge starts at
        ' the origin. Totals are signed by traversal direction: for the square
        ' (0,0),(0,1),(1,1),(1,0),(0,0), S_o_A = 0 + 1*2/2 + 0 + (-1)*0/2 = 1.
        For I = 0 To nextcoord(0, 0) - 1

            A = x(I + 1) - x(I)
            B = y(I + 1) - y(I)
            K = y(I + 1) + y(I)
            H = x(I + 1) + x(I)
            pxy = (x(I + 1) * y(I)) - (y(I + 1) * x(I))

            S_o_A = S_o_A + A * K / 2
            ' Vertical edges get e = 0 and add nothing to Axy, matching dx = 0 along them and
            ' avoiding a division by A = 0.
            If x(I + 1) = x(I) Then
                e = 0
            Else
                e = 1 / A
            End If
            ' Fx_o_A sums the integral of y^2/2 along x, the first moment about the x-axis. Fy_o_A
            ' sums x^2/2 along y, which has the opposite sign, hence the negation after the loop.
            Fx_o_A = Fx_o_A + A / 2 * (y(I) ^ 2 + B * (y(I) + B / 3))
            Fy_o_A = Fy_o_A + B / 2 * (x(I) ^ 2 + A * (x(I) + A / 3))
            ' Axx and Ayy are second moments about the axes through the origin. Taking y(I) = 0
            ' gives A*B^3/12 for one edge, the exact integral of y^3/3 along it. Ayy needs the
            ' same sign flip as Fy_o_A.
            Axx = Axx + A * (y(I) ^ 3 / 3 + B ^ 3 / 36 + B / 2 * (y(I) + B / 3) ^ 2)
            Ayy = Ayy + B * (x(I) ^ 3 / 3 + A ^ 3 / 36 + A / 2 * (x(I) + A / 3) ^ 2)
            Axy = Axy + (B ^ 2 * H * (x(I + 1) ^ 2 + x(I) ^ 2) / 8 + _
            B * pxy * (x(I + 1) ^ 2 + x(I + 1) * x(I) + x(I) ^ 2) / 3 + pxy ^ 2 * H / 4) * e
        Next
        Fy_o_A = -1 * Fy_o_A
        Ayy = -1 * Ayy

        '*******  Reinf. Bar section properties  ********

        B_o_A = 0
        Ina1 = 0
        Ina2 = 0
        Inaxy = 0
        Ax_yE = 0
        Ay_xE = 0

        ' Each bar diameter is divided by 1000 before the bar area qsa and its own-axis term
        ' phi*d^4/64 are formed.
        For I = 1 To nextreinfcoord(0, 0)

            x1 = reinfx(I)
            y1 = reinfy(I)
            x2 = reinfdiamint(I) / 1000
            qsa = 0.25 * phi * x2 ^ 2

            ' Bars below NA lie outside the kept concrete, so they count at the full weight m.
            ' Bars at or above it lie inside the concrete polygon, whose area already covers them,
            ' so they count at mdash - 1. A bar exactly on NA counts as above.
            If y1 < NA Then
                Ax_yE = Ax_yE + (m) * qsa * y1
                Ay_xE = Ay_xE + (m) * qsa * x1
                B_o_A = B_o_A + (m) * qsa
                Ina1 = Ina1 + m * phi * x2 ^ 4 / 64 + _
                (m) * qsa * y1 ^ 2
                Ina2 = Ina2 + m * phi * x2 ^ 4 / 64 + _
                (m) * qsa * x1 ^ 2
                Inaxy = Inaxy + (m) * qsa * x1 * y1
            End If

            If y1 >= NA Then

                Ax_yE = Ax_yE + (mdash - 1) * qsa * y1
                Ay_xE = Ay_xE + (mdash - 1) * qsa * x1
                B_o_A = B_o_A + (mdash - 1) * qsa
                Ina1 = Ina1 + (mdash - 1) * phi * x2 ^ 4 / 64 + _
                (mdash - 1) * qsa * y1 ^ 2
                Ina2 = Ina2 + (mdash - 1) * phi * x2 ^ 4 / 64 + _
                (mdash - 1) * qsa * x1 ^ 2
                Inaxy = Inaxy + (mdash - 1) * qsa * x1 * y1
            End If
        Next

        ' With no bars, or all weights zero, B_o_A is 0 and y_xE and x_yE stay 0, so the bar terms
        ' add nothing to the totals.
        If B_o_A <> 0 Then
            y_xE = Ax_yE / B_o_A
            x_yE = Ay_xE / B_o_A
        End If
        Concx = Fy_o_A / S_o_A
        Concy = Fx_o_A / S_o_A

        '*******  Section properties of gross section about gross section CG    ********
        firstMOI_fordisp = S_o_A * Abs(NA - Concy)
        Axx = Axx - S_o_A * Concy ^ 2
        Ayy = Ayy - S_o_A * Concx ^ 2
        Axy = Axy - S_o_A * Concx * Concy

        Ina1 = Ina1 - B_o_A * y_xE ^ 2
        Ina2 = Ina2 - B_o_A * x_yE ^ 2
        Inaxy = Inaxy - B_o_A * y_xE * x_yE

        '******  Total Section properties about transformed section centroid ******

        InA = B_o_A + S_o_A
        A_yx = Ax_yE + Fx_o_A
        A_xy = Ay_xE + Fy_o_A
        y_a = A_yx / InA
        x_a = A_xy / InA

        Axx = Axx + S_o_A * (y_a - Concy) ^ 2
        Ayy = Ayy + S_o_A * (x_a - Concx) ^ 2
        Axy = Axy + S_o_A * (y_a - Concy) * (x_a - Concx)

        Ina1 = Ina1 + B_o_A * (y_a - y_xE) ^ 2
        Ina2 = Ina2 + B_o_A * (x_a - x_yE) ^ 2
        Inaxy = Inaxy + B_o_A * (x_a - x_yE) * (y_a - y_xE)

        Fxx = Ina1 + Axx
        Fyy = Ina2 + Ayy
        Fxy = Inaxy + Axy

        Concrete_cgx = Concx
        Concrete_cgy = Concy

        Finalarea = InA
        Finalcgx = x_a
        Finalcgy = y_a
        ' Fxx and Fyy are moments about horizontal and vertical axes through the combined
        ' centroid; Fxy is the product term.
        FinalILL = Fxx
        FinalITT = Fyy
        FinalILT = Fxy

    End Sub

    ''' <summary>
    ''' Uses the same edge-sum and parallel-axis method as final_section_property, on the unrotated,
    ''' unclipped coord and reinfcoord. Every bar is weighted m - 1 because the full outline covers
    ''' all bars. The display fields for concrete area, bar area, fibre distances and the
    ''' concrete-only second moment are filled as well.
    ''' </summary>
    Public Sub initial_section_property()
        Dim x(coord(0, 0)), y(coord(0, 0)) As Double
        Dim reinfx(reinfcoord(0, 0)) As Double
        Dim reinfy(reinfcoord(0, 0)) As Double
        Dim reinfdiamint(reinfcoord(0, 0)) As Double
        Dim I As Integer
        Dim A, B As Double
        Dim e As Double
        Dim H, K, pxy As Double
        Dim S_o_A As Double
        Dim Fx_o_A, Fy_o_A, Ax_yE, Ay_xE, _
        Axx, Ayy, Axy, InA, Ina2, Ina1, Inaxy, Fxx, Fyy, Fxy As Double
        Dim j As Integer
        Dim x1, x2, y1 As Double
        Dim qsa, B_o_A As Double
        Dim extremetopfiber, extremebotfiber As Double
        Dim y_xE, x_yE, Concx, Concy, A_yx, A_xy, y_a, x_a As Double

        For I = 1 To coord(0, 0)
            x(I) = coord(I, 1)
            y(I) = coord(I, 2)
        Next
        For I = 1 To reinfcoord(0, 0)
            reinfdiamint(I) = reinfcoord(I, 1)
            reinfx(I) = reinfcoord(I, 2)
            reinfy(I) = reinfcoord(I, 3)
        Next

        'Section Property calculation

        I = 0
        S_o_A = 0
        Fy_o_A = 0
        Fx_o_A = 0
        Ayy = 0
        Axx = 0
        Axy = 0

        ' This loop starts at I = 1, so edges run only between stored vertices 1 to n, with no
        ' edge from the origin.
        For I = 1 To coord(0, 0) - 1

            A = x(I + 1) - x(I)
            B = y(I + 1) - y(I)
            K = y(I + 1) + y(I)
            H = x(I + 1) + x(I)
            pxy = (x(I + 1) * y(I)) - (y(I + 1) * x(I))

            S_o_A = S_o_A + A * K / 2
            If x(I + 1) = x(I) Then
                e = 0
            Else
                e = 1 / A
            End If
            Fx_o_A = Fx_o_A + A / 2 * (y(I) ^ 2 + B * (y(I) + B / 3))
            Fy_o_A = Fy_o_A + B / 2 * (x(I) ^ 2 + A * (x(I) + A / 3))
            Axx = Axx + A * (y(I) ^ 3 / 3 + B ^ 3 / 36 + B / 2 * (y(I) + B / 3) ^ 2)
            Ayy = Ayy + B * (x(I) ^ 3 / 3 + A ^ 3 / 36 + A / 2 * (x(I) + A / 3) ^ 2)
            Axy = Axy + (B ^ 2 * H * (x(I + 1) ^ 2 + x(I) ^ 2) / 8 + _
            B * pxy * (x(I + 1) ^ 2 + x(I + 1) * x(I) + x(I) ^ 2) / 3 + pxy ^ 2 * H / 4) * e
        Next

        ' The starting bounds of -1e9 and 1e9 let the first vertex replace both; the extremes are
        ' raw y values from coord.
        extremetopfiber = -1 * 1000000000.0
        extremebotfiber = 1000000000.0
        For j = 1 To coord(0, 0)
            extremetopfiber = Math.Max(coord(j, 2), extremetopfiber)
            extremebotfiber = Math.Min(coord(j, 2), extremebotfiber)
        Next

        Fy_o_A = -1 * Fy_o_A
        Ayy = -1 * Ayy
        sectareafordisp = S_o_A

        '*******  Reinf. Bar section properties  ********

        B_o_A = 0
        Ina1 = 0
        Ina2 = 0
        Inaxy = 0
        Ax_yE = 0
        Ay_xE = 0

        reinfareafordisp = 0
        For I = 1 To reinfcoord(0, 0)

            x1 = reinfx(I)
            y1 = reinfy(I)
            x2 = reinfdiamint(I) / 1000
            qsa = 0.25 * phi * x2 ^ 2

            reinfareafordisp += qsa

            Ax_yE = Ax_yE + (m - 1) * qsa * y1
            Ay_xE = Ay_xE + (m - 1) * qsa * x1
            B_o_A = B_o_A + (m - 1) * qsa
            Ina1 = Ina1 + (m - 1) * phi * x2 ^ 4 / 64 + _
            (m - 1) * qsa * y1 ^ 2
            Ina2 = Ina2 + (m - 1) * phi * x2 ^ 4 / 64 + _
            (m - 1) * qsa * x1 ^ 2
            Inaxy = Inaxy + (m - 1) * qsa * x1 * y1
        Next

        If B_o_A <> 0 Then
            y_xE = Ax_yE / B_o_A
            x_yE = Ay_xE / B_o_A
        End If
        Concx = Fy_o_A / S_o_A
        Concy = Fx_o_A / S_o_A

        '*******  Section properties of gross section about gross section CG    ********

        Axx = Axx - S_o_A * Concy ^ 2
        Ayy = Ayy - S_o_A * Concx ^ 2
        Axy = Axy - S_o_A * Concx * Concy

        ' Distances from the concrete centroid to the highest and lowest vertices.
        cgtop_fordisp = Abs(extremetopfiber - Concy)
        cgbot_fordisp = Abs(extremebotfiber - Concy)

        ' Taken before the bars are added, so it is the concrete-only moment about the concrete
        ' centroid.
        secondMOI_fordisp = Axx

        Ina1 = Ina1 - B_o_A * y_xE ^ 2
        Ina2 = Ina2 - B_o_A * x_yE ^ 2
        Inaxy = Inaxy - B_o_A * y_xE * x_yE

        '******  Total Section properties about transformed section centroid ******

        InA = B_o_A + S_o_A
        A_yx = Ax_yE + Fx_o_A
        A_xy = Ay_xE + Fy_o_A
        y_a = A_yx / InA
        x_a = A_xy / InA

        Axx = Axx + S_o_A * (y_a - Concy) ^ 2
        Ayy = Ayy + S_o_A * (x_a - Concx) ^ 2
        Axy = Axy + S_o_A * (y_a - Concy) * (x_a - Concx)

        Ina1 = Ina1 + B_o_A * (y_a - y_xE) ^ 2
        Ina2 = Ina2 + B_o_A * (x_a - x_yE) ^ 2
        Inaxy = Inaxy + B_o_A * (x_a - x_yE) * (y_a - y_xE)

        Fxx = Ina1 + Axx
        Fyy = Ina2 + Ayy
        Fxy = Inaxy + Axy

        Sectionarea = InA
        CGX = x_a
        CGY = y_a
        ILL = Fxx
        ITT = Fyy
        ILT = Fxy

        ' The load point is the combined centroid plus the eccentricities MT / P and ML / P;
        ' iterate later moves this point into eT and eL.
        initialET = CGX + MT / P
        initialEL = CGY + ML / P

    End Sub

    Public Sub uniaxgraphical()
        initial_display = True


        ' Set to "1" so that refreshUNIAX starts on case 1.
        cmbSelectcase.Text = 1
        gbSelectcase.Visible = True

        If show_reinf = True Then
            chbShowReinf.Checked = True
        Else
            chbShowReinf.Checked = False
        End If
        If Show_tendon = True Then
            chbShowTendon.Checked = True
            chbShowTendonNo.Visible = True
        Else
            chbShowTendon.Checked = False
            chbShowTendonNo.Visible = False
        End If
        If show_tendonno = True Then
            chbShowTendonNo.Checked = True
        Else
            chbShowTendonNo.Checked = False
        End If

        ' CheckedChanged fires only on a change, so if RadioButton1 is already checked, this line
        ' triggers no refresh.
        RadioButton1.Checked = True

    End Sub

    ''' <summary>
    ''' Fires on both checking and unchecking, but only the checked state refreshes. RadioButton4
    ''' and RadioButton9 are hidden during the refresh and shown again only when UMCyesno is Yes.
    ''' The case list is rebuilt as 1 to maxcasenos(1) after refreshUNIAX has read the combo text.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        prevent_scrolling = True
        PictureBox1.Cursor = System.Windows.Forms.Cursors.Default
        If RadioButton1.Checked = True Then

            RadioButton4.Visible = False
            RadioButton9.Visible = False

            refreshUNIAX()

            If UMCyesno = "Yes" Then
                RadioButton4.Visible = True
                RadioButton9.Visible = True
            End If

            Dim x As New ArrayList
            Dim i As Integer

            For i = 1 To maxcasenos(1)
                x.Add(i.ToString)
            Next
            cmbSelectcase.Items.Clear()
            cmbSelectcase.Items.AddRange(x.ToArray)
            gbSelectcase.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Only rebuilds the case list; the display is redrawn later by refreshUNIAX, which this
    ''' handler does not call.
    ''' </summary>
    Private Sub RadioButton4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton4.CheckedChanged
        prevent_scrolling = True
        PictureBox1.Cursor = System.Windows.Forms.Cursors.Default
        If RadioButton4.Checked = True Then
            RadioButton1.Checked = False
            Dim x As New ArrayList
            Dim i As Integer
            For i = 1 To maxcasenos(1)
                x.Add(i.ToString)
            Next
            cmbSelectcase.Items.Clear()
            cmbSelectcase.Items.AddRange(x.ToArray)
            gbSelectcase.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' A non-zero numeric combo text is taken as a case number. Any other text, such as a curve
    ''' name, gives Val 0 and is stored in curve_select instead. Each checked radio button then runs
    ''' its display routine, and the case-based routines run only while casenotoshow is within
    ''' maxcasenos(1).
    ''' </summary>
    Sub refreshUNIAX()

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        If Val(cmbSelectcase.Text) <> 0 Then
            casenotoshow = Val(cmbSelectcase.Text)
        Else
            curve_select = cmbSelectcase.Text
        End If

        If RadioButton1.Checked = True Then
            If casenotoshow <= maxcasenos(1) Then
                sectionshow()
            End If
        End If

        If RadioButton9.Checked = True Then
            If curve_select = "Concrete" Then
                stress_strain_curve_concrete_display()
            ElseIf curve_select = "Reinf. Steel" Then
                stress_strain_curve_steel_display()
            ElseIf curve_select = "Prestress Steel" Then
                stress_strain_curve_prestress_display()
            End If
        End If

        If RadioButton4.Checked = True Then
            If casenotoshow <= maxcasenos(1) Then
                MMUratiocheck_display()
            End If
        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub


#Region "Designer Generated Code"


#End Region

End Class
