' Computes end forces for every element and every load case, then for every link, by multiplying
' member stiffness with the FEF values at each end's six degrees of freedom. Elements typed
' Fixed-Fixed or Pinned-Pinned use per-element factors in Kfactor and a nine-entry rotation in T.
' Other elements use Kinitial combined with tfinal. Element results fill force(i, 1..6, j) for the
' first end, derive the second end by equilibrium and then add FEFElem. Links write to forcelink,
' which is rebuilt on each call.
Partial Public Class StrAnalysis
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Global DOF for node n and component d is 6*(n-1)+d; for example, node 3 component 5 is 6*2+5
    ''' = 17. Entries 1 to 6 of force are added onto, so whatever force holds on entry becomes part
    ''' of the result, and a second call adds again. The method reads element, node, linknode,
    ''' Kfactor, T, Kinitial, tfinal, klinkinitial, tlinkfinal, FEF, FEFElem and l, so these must be
    ''' filled first.
    ''' </summary>
    Sub forcegenerationwithoutsheardefor()
        Dim i, j, k, a, c, cs, ss As Integer
        Dim xi, xj, yi, yj, zi, zj, length As Double


        For i = 1 To maxelementno
            node1 = element(i, 1)
            node2 = element(i, 2)
            For j = 1 To Maxloadcase

                'calculate force and moment after 12 DOF
                If membertype(i) = "Fixed-Fixed" Or membertype(i) = "Pinned-Pinned" Then
                    ' The rotation is held as nine entries of T. Entries 1, 4 and 7 weight a
                    ' node's components 1, 2 and 3, and the same pattern holds for 2, 5, 8 and 3,
                    ' 6, 9. Each group of three lines therefore applies one rotation row to a
                    ' three-component vector.
                    k = 1
                    'jacket_Force_X
                    'x displacement to force

                    force(i, k, j) = force(i, k, j) + Kfactor(i, 1) * (T(i, 1) * FEF(6 * (node1 - 1) + 1, j))
                    force(i, k, j) = force(i, k, j) + Kfactor(i, 1) * (T(i, 4) * FEF(6 * (node1 - 1) + 2, j))
                    force(i, k, j) = force(i, k, j) + Kfactor(i, 1) * (T(i, 7) * FEF(6 * (node1 - 1) + 3, j))

                    force(i, k, j) = force(i, k, j) - Kfactor(i, 1) * (T(i, 1) * FEF(6 * (node2 - 1) + 1, j))
                    force(i, k, j) = force(i, k, j) - Kfactor(i, 1) * (T(i, 4) * FEF(6 * (node2 - 1) + 2, j))
                    force(i, k, j) = force(i, k, j) - Kfactor(i, 1) * (T(i, 7) * FEF(6 * (node2 - 1) + 3, j))
                    ' k becomes 2 and is not advanced before the Kfactor(i, 7) lines. Both the
                    ' second-component difference and the rotational sum of both ends therefore
                    ' land in force entry 2.
                    k = k + 1
                    'jacket_Force_Y
                    'y displacement to force
                    force(i, k, j) = force(i, k, j) + Kfactor(i, 2) * (T(i, 2) * FEF(6 * (node1 - 1) + 1, j))
                    force(i, k, j) = force(i, k, j) + Kfactor(i, 2) * (T(i, 5) * FEF(6 * (node1 - 1) + 2, j))
                    force(i, k, j) = force(i, k, j) + Kfactor(i, 2) * (T(i, 8) * FEF(6 * (node1 - 1) + 3, j))

                    force(i, k, j) = force(i, k, j) - Kfactor(i, 2) * (T(i, 2) * FEF(6 * (node2 - 1) + 1, j))
                    force(i, k, j) = force(i, k, j) - Kfactor(i, 2) * (T(i, 5) * FEF(6 * (node2 - 1) + 2, j))
                    force(i, k, j) = force(i, k, j) - Kfactor(i, 2) * (T(i, 8) * FEF(6 * (node2 - 1) + 3, j))


                    ''jacket_Force_Z
                    'z displacement to force
                    force(i, k, j) = force(i, k, j) + Kfactor(i, 7) * (T(i, 3) * FEF(6 * (node1 - 1) + 4, j))
                    force(i, k, j) = force(i, k, j) + Kfactor(i, 7) * (T(i, 6) * FEF(6 * (node1 - 1) + 5, j))
                    force(i, k, j) = force(i, k, j) + Kfactor(i, 7) * (T(i, 9) * FEF(6 * (node1 - 1) + 6, j))

                    ' Node2's rotational components are added here, not subtracted as the
                    ' translational differences are.
                    force(i, k, j) = force(i, k, j) + Kfactor(i, 7) * (T(i, 3) * FEF(6 * (node2 - 1) + 4, j))
                    force(i, k, j) = force(i, k, j) + Kfactor(i, 7) * (T(i, 6) * FEF(6 * (node2 - 1) + 5, j))
                    force(i, k, j) = force(i, k, j) + Kfactor(i, 7) * (T(i, 9) * FEF(6 * (node2 - 1) + 6, j))

                    'x moment
                    k = k + 1
                    ' Entry 3 takes the third rotated translational difference through Kfactor(i,
                    ' 3), plus the second rotated rotation of both ends through Kfactor(i, 8).
                    force(i, k, j) = force(i, k, j) + Kfactor(i, 3) * (T(i, 3) * FEF(6 * (node1 - 1) + 1, j))
                    force(i, k, j) = force(i, k, j) + Kfactor(i, 3) * (T(i, 6) * FEF(6 * (node1 - 1) + 2, j))
                    force(i, k, j) = force(i, k, j) + Kfactor(i, 3) * (T(i, 9) * FEF(6 * (node1 - 1) + 3, j))
                    force(i, k, j) = force(i, k, j) - Kfactor(i, 3) * (T(i, 3) * FEF(6 * (node2 - 1) + 1, j))
                    force(i, k, j) = force(i, k, j) - Kfactor(i, 3) * (T(i, 6) * FEF(6 * (node2 - 1) + 2, j))
                    force(i, k, j) = force(i, k, j) - Kfactor(i, 3) * (T(i, 9) * FEF(6 * (node2 - 1) + 3, j))

                    force(i, k, j) = force(i, k, j) + Kfactor(i, 8) * (T(i, 2) * FEF(6 * (node1 - 1) + 4, j))
                    force(i, k, j) = force(i, k, j) + Kfactor(i, 8) * (T(i, 5) * FEF(6 * (node1 - 1) + 5, j))
                    force(i, k, j) = force(i, k, j) + Kfactor(i, 8) * (T(i, 8) * FEF(6 * (node1 - 1) + 6, j))

                    force(i, k, j) = force(i, k, j) + Kfactor(i, 8) * (T(i, 2) * FEF(6 * (node2 - 1) + 4, j))
                    force(i, k, j) = force(i, k, j) + Kfactor(i, 8) * (T(i, 5) * FEF(6 * (node2 - 1) + 5, j))
                    force(i, k, j) = force(i, k, j) + Kfactor(i, 8) * (T(i, 8) * FEF(6 * (node2 - 1) + 6, j))


                    ''y moment
                    k = k + 1

                    'jacket_Moment_Y
                    'x displacement to moment
                    force(i, k, j) = force(i, k, j) + Kfactor(i, 4) * (T(i, 1) * FEF(6 * (node1 - 1) + 4, j))
                    ' Entry 4 uses only Kfactor(i, 4), applied to the end-to-end difference of the
                    ' first rotated rotational component.
                    force(i, k, j) = force(i, k, j) + Kfactor(i, 4) * (T(i, 4) * FEF(6 * (node1 - 1) + 5, j))
                    force(i, k, j) = force(i, k, j) + Kfactor(i, 4) * (T(i, 7) * FEF(6 * (node1 - 1) + 6, j))
                    force(i, k, j) = force(i, k, j) - Kfactor(i, 4) * (T(i, 1) * FEF(6 * (node2 - 1) + 4, j))
                    force(i, k, j) = force(i, k, j) - Kfactor(i, 4) * (T(i, 4) * FEF(6 * (node2 - 1) + 5, j))
                    force(i, k, j) = force(i, k, j) - Kfactor(i, 4) * (T(i, 7) * FEF(6 * (node2 - 1) + 6, j))
                    ' Entry 5 combines Kfactor(i, 8) on the third rotated translational difference
                    ' with Kfactor(i, 5) on node1's second rotated rotation plus half of node2's.
                    k = k + 1
                    'jacket_Moment_X
                    'z displacement to moment
                    force(i, k, j) = force(i, k, j) + Kfactor(i, 8) * (T(i, 3) * FEF(6 * (node1 - 1) + 1, j))
                    force(i, k, j) = force(i, k, j) + Kfactor(i, 8) * (T(i, 6) * FEF(6 * (node1 - 1) + 2, j))
                    force(i, k, j) = force(i, k, j) + Kfactor(i, 8) * (T(i, 9) * FEF(6 * (node1 - 1) + 3, j))
                    force(i, k, j) = force(i, k, j) - Kfactor(i, 8) * (T(i, 3) * FEF(6 * (node2 - 1) + 1, j))
                    force(i, k, j) = force(i, k, j) - Kfactor(i, 8) * (T(i, 6) * FEF(6 * (node2 - 1) + 2, j))
                    force(i, k, j) = force(i, k, j) - Kfactor(i, 8) * (T(i, 9) * FEF(6 * (node2 - 1) + 3, j))

                    'torsion
                    force(i, k, j) = force(i, k, j) + Kfactor(i, 5) * (T(i, 2) * FEF(6 * (node1 - 1) + 4, j))
                    force(i, k, j) = force(i, k, j) + Kfactor(i, 5) * (T(i, 5) * FEF(6 * (node1 - 1) + 5, j))
                    force(i, k, j) = force(i, k, j) + Kfactor(i, 5) * (T(i, 8) * FEF(6 * (node1 - 1) + 6, j))
                    ' Node2's terms are halved, so a rotated value r at both ends contributes
                    ' Kfactor(i, 5)*1.5*r.
                    force(i, k, j) = force(i, k, j) + Kfactor(i, 5) * (T(i, 2) * FEF(6 * (node2 - 1) + 4, j) / 2)
                    force(i, k, j) = force(i, k, j) + Kfactor(i, 5) * (T(i, 5) * FEF(6 * (node2 - 1) + 5, j) / 2)
                    force(i, k, j) = force(i, k, j) + Kfactor(i, 5) * (T(i, 8) * FEF(6 * (node2 - 1) + 6, j) / 2)

                    ''z moment
                    k = k + 1

                    'jacket_Moment_Z
                    'x displacement to moment
                    force(i, k, j) = force(i, k, j) + Kfactor(i, 7) * (T(i, 2) * FEF(6 * (node1 - 1) + 1, j))
                    ' Entry 6 pairs Kfactor(i, 7) on the second rotated translational difference
                    ' with Kfactor(i, 6) on node1's third rotated rotation plus half of node2's.
                    force(i, k, j) = force(i, k, j) + Kfactor(i, 7) * (T(i, 5) * FEF(6 * (node1 - 1) + 2, j))
                    force(i, k, j) = force(i, k, j) + Kfactor(i, 7) * (T(i, 8) * FEF(6 * (node1 - 1) + 3, j))
                    force(i, k, j) = force(i, k, j) - Kfactor(i, 7) * (T(i, 2) * FEF(6 * (node2 - 1) + 1, j))
                    force(i, k, j) = force(i, k, j) - Kfactor(i, 7) * (T(i, 5) * FEF(6 * (node2 - 1) + 2, j))
                    force(i, k, j) = force(i, k, j) - Kfactor(i, 7) * (T(i, 8) * FEF(6 * (node2 - 1) + 3, j))
                    'jacket_Moment_Y
                    'z displacement to moment
                    force(i, k, j) = force(i, k, j) + Kfactor(i, 6) * (T(i, 3) * FEF(6 * (node1 - 1) + 4, j))
                    force(i, k, j) = force(i, k, j) + Kfactor(i, 6) * (T(i, 6) * FEF(6 * (node1 - 1) + 5, j))
                    force(i, k, j) = force(i, k, j) + Kfactor(i, 6) * (T(i, 9) * FEF(6 * (node1 - 1) + 6, j))

                    force(i, k, j) = force(i, k, j) + Kfactor(i, 6) * (T(i, 3) * FEF(6 * (node2 - 1) + 4, j) / 2)
                    force(i, k, j) = force(i, k, j) + Kfactor(i, 6) * (T(i, 6) * FEF(6 * (node2 - 1) + 5, j) / 2)
                    force(i, k, j) = force(i, k, j) + Kfactor(i, 6) * (T(i, 9) * FEF(6 * (node2 - 1) + 6, j) / 2)

                    k = k + 1


                Else


                    ' Dim with bounds allocates a fresh zeroed 0..12 array each time it runs, so
                    ' sums never carry over between load cases or elements. Index 0 is unused.
                    Dim k1(12, 12) As Double
                    ' k1 is Kinitial(i) times a 12x12 block-diagonal transform. Each 3x3 diagonal
                    ' block reads tfinal rows a from that block and columns ss minus the block
                    ' offset, and terms outside the diagonal blocks stay zero. For example, k1(cs,
                    ' 5) sums Kinitial(i, cs, a)*tfinal(i, a, 2) for a = 4 to 6.
                    For cs = 1 To 12
                        For ss = 1 To 3
                            For a = 1 To 3
                                k1(cs, ss) = k1(cs, ss) + Kinitial(i, cs, a) * tfinal(i, a, ss)
                            Next
                        Next
                        For ss = 4 To 6
                            For a = 4 To 6
                                k1(cs, ss) = k1(cs, ss) + Kinitial(i, cs, a) * tfinal(i, a, ss - 3)
                            Next
                        Next
                        For ss = 7 To 9
                            For a = 7 To 9
                                k1(cs, ss) = k1(cs, ss) + Kinitial(i, cs, a) * tfinal(i, a, ss - 6)
                            Next
                        Next
                        For ss = 10 To 12
                            For a = 10 To 12
                                k1(cs, ss) = k1(cs, ss) + Kinitial(i, cs, a) * tfinal(i, a, ss - 9)
                            Next
                        Next
                    Next
                    ' Only end-1 rows 1 to 6 are computed here. Columns 1 to 6 read node1's six
                    ' FEF values, and columns 7 to 12 read node2's, shifted back by six.
                    For cs = 1 To 6
                        For c = 1 To 6
                            force(i, cs, j) = force(i, cs, j) + k1(cs, c) * FEF(6 * (node1 - 1) + c, j)

                        Next
                        For c = 7 To 12
                            force(i, cs, j) = force(i, cs, j) + k1(cs, c) * FEF(6 * (node2 - 1) + c - 6, j)

                        Next
                    Next
                End If

                ' End-2 entries 7 to 12 come from equilibrium with end 1. Each is the negative of
                ' the entry six below, and it overwrites whatever either branch left there.
                k = 7
                force(i, k, j) = -force(i, k - 6, j)
                k = k + 1
                force(i, k, j) = -force(i, k - 6, j)

                k = k + 1
                force(i, k, j) = -force(i, k - 6, j)
                k = k + 1
                force(i, k, j) = -force(i, k - 6, j)
                k = k + 1
                ' Moments 11 and 12 also balance the couple formed by shears 3 and 2 over l(i).
                ' For example, l = 2, force 5 = 1 and force 3 = 5 give force 11 = -1 - 10 = -11.
                force(i, k, j) = -force(i, k - 6, j) - (l(i) * force(i, 3, j))
                k = k + 1
                force(i, k, j) = -force(i, k - 6, j) + (l(i) * force(i, 2, j))

                ' FEFElem is added after equilibrium, so it does not feed into the derived end-2
                ' values.
                For k = 1 To 12
                    force(i, k, j) = force(i, k, j) + FEFElem(i, k, j)
                Next

            Next
        Next

        ' ReDim without Preserve zeroes forcelink, so link results start fresh on every call,
        ' unlike force.
        ReDim forcelink(nooflink, 12, Maxloadcase)
        For i = 1 To nooflink
            node1 = linknode(i, 1)
            node2 = linknode(i, 2)

            ' Coordinates 1 to 3 of both link nodes give the straight-line link length.
            xi = node(linknode(i, 1), 1)
            xj = node(linknode(i, 2), 1)
            yi = node(linknode(i, 1), 2)
            yj = node(linknode(i, 2), 2)
            zi = node(linknode(i, 1), 3)
            zj = node(linknode(i, 2), 3)

            length = ((xj - xi) ^ 2 + (yj - yi) ^ 2 + (zj - zi) ^ 2) ^ 0.5
            For j = 1 To Maxloadcase


                ' k1 is rebuilt fresh for each load case from klinkinitial and tlinkfinal, using
                ' the same block layout as for elements.
                Dim k1(12, 12) As Double

                For cs = 1 To 12
                    For ss = 1 To 3
                        For a = 1 To 3
                            k1(cs, ss) = k1(cs, ss) + klinkinitial(i, cs, a) * tlinkfinal(i, a, ss)
                        Next
                    Next
                    For ss = 4 To 6
                        For a = 4 To 6
                            k1(cs, ss) = k1(cs, ss) + klinkinitial(i, cs, a) * tlinkfinal(i, a, ss - 3)
                        Next
                    Next
                    For ss = 7 To 9
                        For a = 7 To 9
                            k1(cs, ss) = k1(cs, ss) + klinkinitial(i, cs, a) * tlinkfinal(i, a, ss - 6)
                        Next
                    Next
                    For ss = 10 To 12
                        For a = 10 To 12
                            k1(cs, ss) = k1(cs, ss) + klinkinitial(i, cs, a) * tlinkfinal(i, a, ss - 9)
                        Next
                    Next
                Next
                ' Links fill all twelve rows directly from stiffness times the two nodes' FEF
                ' values, with no equilibrium step and no FEFElem added.
                For cs = 1 To 12
                    For c = 1 To 6
                        forcelink(i, cs, j) = forcelink(i, cs, j) + k1(cs, c) * FEF(6 * (node1 - 1) + c, j)
                    Next
                    For c = 7 To 12
                        forcelink(i, cs, j) = forcelink(i, cs, j) + k1(cs, c) * FEF(6 * (node2 - 1) + c - 6, j)

                    Next
                Next

            Next

        Next
    End Sub


End Class
