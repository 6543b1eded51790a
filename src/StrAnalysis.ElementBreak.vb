' Subdivides frame elements of the model into shorter collinear parts and rewrites the shared node
' and element tables in place. elementbreak builds the refined model in local copies of each
' table. The first part of element i keeps index i, further parts are appended after the original
' element count, and new interior nodes are appended after the original node count. It then raises
' maxelementno and maxnodeno, calls redim3, and copies the local tables back over node, element
' and the per-element property arrays. breakedelempart records, for each original element, its
' part count and the index of each part.
Partial Public Class StrAnalysis
    Inherits Form

#Region "Breaking element"
    Sub elementbreak()
        ' Scratch element tables hold maxbreak times the original element count, and the node
        ' table holds maxbreak+2 times the original node count, both indexed from 1.
        Dim maxeleadd = maxbreak * maxelementno
        Dim i, d, j, k, nparts As Integer
        Dim nodestart_x, nodeend_x, nodestart_y, nodeend_y, nodestart_z, nodeend_z As Double
        Dim node2((maxbreak + 2) * maxnodeno, 3) As Double
        Dim element2(maxeleadd, 2) As Integer
        Dim E2(maxeleadd), G2(maxeleadd), Iz2(maxeleadd), Ix2(maxeleadd), Iy2(maxeleadd), v2(maxeleadd), den2(maxeleadd),
            l2(maxeleadd) As Double
        Dim A2(maxeleadd, 2) As Double, Ay2(maxeleadd), Az2(maxeleadd) As Double
        Dim membertype2(maxeleadd) As String
        Dim beta2(maxeleadd) As Double
        ' j counts parts appended after maxelementno and k counts interior nodes appended after
        ' maxnodeno. Both accumulate across all elements, so each element's new entries follow the
        ' previous element's.
        j = 0
        k = 0
        ' Original nodes are copied first so their indices and coordinates stay valid in the
        ' refined table.
        For i = 1 To maxnodeno
            node2(i, 1) = node(i, 1)
            node2(i, 2) = node(i, 2)
            node2(i, 3) = node(i, 3)
        Next
        For i = 1 To maxelementno
            ' With checkgraph set to Yes, a nonzero noofparts(i) gives that element's part count
            ' and zero falls back to breakno; otherwise every element is halved.
            If checkgraph = "Yes" Then
                If noofparts(i) <> Nothing Then
                    nparts = noofparts(i)
                Else
                    nparts = breakno
                End If
            Else
                nparts = 2
            End If
            ' Elements whose two ends use different section numbers take breaknotap parts,
            ' overriding the choice above.
            If sectionno(i, 2) <> sectionno(i, 1) Then
                nparts = breaknotap
            End If
            ' Only elements with two or more parts are rebuilt here.
            If nparts > 1 Then

                nodestart_x = node(element(i, 1), 1)
                nodeend_x = node(element(i, 2), 1)
                nodestart_y = node(element(i, 1), 2)
                nodeend_y = node(element(i, 2), 2)
                nodestart_z = node(element(i, 1), 3)
                nodeend_z = node(element(i, 2), 3)
                ' Column 0 holds the part count; columns 1 to nparts receive the element index of
                ' each part below.
                breakedelempart(i, 0) = nparts

                For d = 1 To nparts
                    k = k + 1
                    j = j + 1
                    ' The first part keeps index i and runs from the original start node to the
                    ' first new node at fraction 1/nparts. Incrementing and then undoing j and k
                    ' lets it use the next free node number without consuming an element slot; the
                    ' next part increments k again and lands on that same node.
                    If d = 1 Then
                        element2(i, 1) = element(i, 1)
                        element2(i, 2) = maxnodeno + k
                        ' A pinned start is kept on the first part only; its inner end is always
                        ' fixed, so Pinned-Pinned becomes Pinned-Fixed.
                        If membertype(i) = "Pinned-Fixed" Then
                            membertype2(i) = "Pinned-Fixed"
                        ElseIf membertype(i) = "Pinned-Pinned" Then
                            membertype2(i) = "Pinned-Fixed"
                        Else
                            membertype2(i) = "Fixed-Fixed"
                        End If
                        ' Material column 1 feeds density, column 2 Young's modulus and column 3
                        ' Poisson's ratio; later parts copy these values from index i.
                        den2(i) = material(i, 1)

                        ' Each part gets the straight-line distance between the original end nodes
                        ' divided by nparts.
                        l2(i) = ((nodeend_x - nodestart_x) ^ 2 + (nodeend_y - nodestart_y) ^ 2 + (nodeend_z -
                                                                                                               nodestart_z) ^ 2) ^ 0.5 / nparts
                        E2(i) = material(i, 2)
                        v2(i) = material(i, 3)
                        ' Shear modulus follows the isotropic relation G = E / (2(1 + v)); for E =
                        ' 200 and v = 0.25 this gives 80.
                        G2(i) = E2(i) / (2 * (1 + v2(i)))
                        beta2(i) = beta(i)
                        Dim sect1 = section(sectionno(i, 1), 1), sect2 = section(sectionno(i, 2), 1), ii = i, dd = d
                        ' Area is interpolated linearly between the start and end sections at
                        ' fractions (d-1)/nparts and d/nparts, keeping both part-end values plus
                        ' their mean in column 0. For areas 10 and 20 with nparts 2, part 1 gets
                        ' 10, 15 and 12.5.
                        A2(ii, 1) = ((sect2 - sect1) * (dd - 1)) / nparts + sect1
                        A2(ii, 2) = ((sect2 - sect1) * (dd)) / nparts + sect1
                        A2(ii, 0) = (A2(ii, 1) + A2(ii, 2)) / 2
                        ' The remaining section columns are interpolated the same way, but only
                        ' the part's mean value is kept.
                        sect1 = section(sectionno(i, 1), 2) : sect2 = section(sectionno(i, 2), 2)
                        Dim sect11 As Double = ((sect2 - sect1) * (dd - 1)) / nparts + sect1
                        Dim sect22 As Double = ((sect2 - sect1) * (dd)) / nparts + sect1
                        Ay2(ii) = (sect11 + sect22) / 2
                        sect1 = section(sectionno(i, 1), 3) : sect2 = section(sectionno(i, 2), 3)
                        sect11 = ((sect2 - sect1) * (dd - 1)) / nparts + sect1
                        sect22 = ((sect2 - sect1) * (dd)) / nparts + sect1
                        Az2(ii) = (sect11 + sect22) / 2
                        sect1 = section(sectionno(i, 1), 4) : sect2 = section(sectionno(i, 2), 4)
                        sect11 = ((sect2 - sect1) * (dd - 1)) / nparts + sect1
                        sect22 = ((sect2 - sect1) * (dd)) / nparts + sect1
                        Ix2(ii) = (sect11 + sect22) / 2
                        sect1 = section(sectionno(i, 1), 5) : sect2 = section(sectionno(i, 2), 5)
                        sect11 = ((sect2 - sect1) * (dd - 1)) / nparts + sect1
                        sect22 = ((sect2 - sect1) * (dd)) / nparts + sect1
                        Iy2(ii) = (sect11 + sect22) / 2
                        sect1 = section(sectionno(i, 1), 6) : sect2 = section(sectionno(i, 2), 6)
                        sect11 = ((sect2 - sect1) * (dd - 1)) / nparts + sect1
                        sect22 = ((sect2 - sect1) * (dd)) / nparts + sect1
                        Iz2(ii) = (sect11 + sect22) / 2

                        node2(element(i, 1), 1) = node(element(i, 1), 1)
                        node2(element(i, 1), 2) = node(element(i, 1), 2)
                        node2(element(i, 1), 3) = node(element(i, 1), 3)
                        ' The new node sits at fraction d/nparts along the original element,
                        ' measured from its start node.
                        node2(maxnodeno + k, 1) = ((nodeend_x - nodestart_x) * (d)) / nparts + nodestart_x
                        node2(maxnodeno + k, 2) = ((nodeend_y - nodestart_y) * (d)) / nparts + nodestart_y
                        node2(maxnodeno + k, 3) = ((nodeend_z - nodestart_z) * (d)) / nparts + nodestart_z

                        breakedelempart(i, d) = i
                        j = j - 1
                        k = k - 1
                    ElseIf d = nparts Then
                        element2(maxelementno + j, 1) = maxnodeno + k
                        element2(maxelementno + j, 2) = element(i, 2)
                        If membertype(i) = "Fixed-Pinned" Then
                            membertype2(maxelementno + j) = "Fixed-Pinned"
                        ElseIf membertype(i) = "Pinned-Pinned" Then
                            membertype2(maxelementno + j) = "Fixed-Pinned"
                        Else
                            membertype2(maxelementno + j) = "Fixed-Fixed"
                        End If

                        l2(maxelementno + j) = ((nodeend_x - nodestart_x) ^ 2 + (nodeend_y - nodestart_y) ^ 2 + (nodeend_z -
                        nodestart_z) ^ 2) ^ 0.5 / nparts
                        den2(maxelementno + j) = den2(i)
                        E2(maxelementno + j) = E2(i)
                        v2(maxelementno + j) = v2(i)
                        G2(maxelementno + j) = G2(i)
                        beta2(maxelementno + j) = beta(i)
                        Dim sect1 = section(sectionno(i, 1), 1), sect2 = section(sectionno(i, 2), 1), ii = maxelementno + j, dd = d
                        A2(ii, 1) = ((sect2 - sect1) * (dd - 1)) / nparts + sect1
                        A2(ii, 2) = ((sect2 - sect1) * (dd)) / nparts + sect1
                        A2(ii, 0) = (A2(ii, 1) + A2(ii, 2)) / 2
                        sect1 = section(sectionno(i, 1), 2) : sect2 = section(sectionno(i, 2), 2)
                        Dim sect11 As Double = ((sect2 - sect1) * (dd - 1)) / nparts + sect1
                        Dim sect22 As Double = ((sect2 - sect1) * (dd)) / nparts + sect1
                        Ay2(ii) = (sect11 + sect22) / 2
                        sect1 = section(sectionno(i, 1), 3) : sect2 = section(sectionno(i, 2), 3)
                        sect11 = ((sect2 - sect1) * (dd - 1)) / nparts + sect1
                        sect22 = ((sect2 - sect1) * (dd)) / nparts + sect1
                        Az2(ii) = (sect11 + sect22) / 2
                        sect1 = section(sectionno(i, 1), 4) : sect2 = section(sectionno(i, 2), 4)
                        sect11 = ((sect2 - sect1) * (dd - 1)) / nparts + sect1
                        sect22 = ((sect2 - sect1) * (dd)) / nparts + sect1
                        Ix2(ii) = (sect11 + sect22) / 2
                        sect1 = section(sectionno(i, 1), 5) : sect2 = section(sectionno(i, 2), 5)
                        sect11 = ((sect2 - sect1) * (dd - 1)) / nparts + sect1
                        sect22 = ((sect2 - sect1) * (dd)) / nparts + sect1
                        Iy2(ii) = (sect11 + sect22) / 2
                        sect1 = section(sectionno(i, 1), 6) : sect2 = section(sectionno(i, 2), 6)
                        sect11 = ((sect2 - sect1) * (dd - 1)) / nparts + sect1
                        sect22 = ((sect2 - sect1) * (dd)) / nparts + sect1
                        Iz2(ii) = (sect11 + sect22) / 2
                        ' This writes the node at fraction (d-1)/nparts, which the previous part
                        ' already placed at the same position.
                        node2(maxnodeno + k, 1) = ((nodeend_x - nodestart_x) * (d - 1)) / nparts + nodestart_x
                        node2(maxnodeno + k, 2) = ((nodeend_y - nodestart_y) * (d - 1)) / nparts + nodestart_y
                        node2(maxnodeno + k, 3) = ((nodeend_z - nodestart_z) * (d - 1)) / nparts + nodestart_z
                        node2(element(i, 2), 1) = node(element(i, 2), 1)
                        node2(element(i, 2), 2) = node(element(i, 2), 2)
                        node2(element(i, 2), 3) = node(element(i, 2), 3)
                        ' Parts after the first are numbered maxelementno + j, past every original
                        ' element index.
                        breakedelempart(i, d) = maxelementno + j
                    Else
                        ' Middle parts join two consecutive new nodes and are always Fixed-Fixed.
                        ' For nparts 3 on the first broken element: part 1 ends at node
                        ' maxnodeno+1, part 2 runs from maxnodeno+1 to maxnodeno+2, and part 3
                        ' runs from maxnodeno+2 to the original end node, leaving j and k at 2.
                        element2(maxelementno + j, 1) = maxnodeno + k
                        element2(maxelementno + j, 2) = maxnodeno + k + 1

                        l2(maxelementno + j) = ((nodeend_x - nodestart_x) ^ 2 + (nodeend_y - nodestart_y) ^ 2 + (nodeend_z -
                               nodestart_z) ^ 2) ^ 0.5 / nparts
                        den2(maxelementno + j) = den2(i)
                        E2(maxelementno + j) = E2(i)
                        v2(maxelementno + j) = v2(i)
                        G2(maxelementno + j) = G2(i)
                        beta2(maxelementno + j) = beta(i)
                        Dim sect1 = section(sectionno(i, 1), 1), sect2 = section(sectionno(i, 2), 1), ii = maxelementno + j, dd = d
                        A2(ii, 1) = ((sect2 - sect1) * (dd - 1)) / nparts + sect1
                        A2(ii, 2) = ((sect2 - sect1) * (dd)) / nparts + sect1
                        A2(ii, 0) = (A2(ii, 1) + A2(ii, 2)) / 2
                        sect1 = section(sectionno(i, 1), 2) : sect2 = section(sectionno(i, 2), 2)
                        Dim sect11 As Double = ((sect2 - sect1) * (dd - 1)) / nparts + sect1
                        Dim sect22 As Double = ((sect2 - sect1) * (dd)) / nparts + sect1
                        Ay2(ii) = (sect11 + sect22) / 2
                        sect1 = section(sectionno(i, 1), 3) : sect2 = section(sectionno(i, 2), 3)
                        sect11 = ((sect2 - sect1) * (dd - 1)) / nparts + sect1
                        sect22 = ((sect2 - sect1) * (dd)) / nparts + sect1
                        Az2(ii) = (sect11 + sect22) / 2
                        sect1 = section(sectionno(i, 1), 4) : sect2 = section(sectionno(i, 2), 4)
                        sect11 = ((sect2 - sect1) * (dd - 1)) / nparts + sect1
                        sect22 = ((sect2 - sect1) * (dd)) / nparts + sect1
                        Ix2(ii) = (sect11 + sect22) / 2
                        sect1 = section(sectionno(i, 1), 5) : sect2 = section(sectionno(i, 2), 5)
                        sect11 = ((sect2 - sect1) * (dd - 1)) / nparts + sect1
                        sect22 = ((sect2 - sect1) * (dd)) / nparts + sect1
                        Iy2(ii) = (sect11 + sect22) / 2
                        sect1 = section(sectionno(i, 1), 6) : sect2 = section(sectionno(i, 2), 6)
                        sect11 = ((sect2 - sect1) * (dd - 1)) / nparts + sect1
                        sect22 = ((sect2 - sect1) * (dd)) / nparts + sect1
                        Iz2(ii) = (sect11 + sect22) / 2
                        membertype2(maxelementno + j) = "Fixed-Fixed"
                        ' Both end nodes of a middle part are written; the start repeats the
                        ' previous part's position and the end is reused as the start of the
                        ' following part.
                        node2(maxnodeno + k, 1) = ((nodeend_x - nodestart_x) * (d - 1)) / nparts + nodestart_x
                        node2(maxnodeno + k, 2) = ((nodeend_y - nodestart_y) * (d - 1)) / nparts + nodestart_y
                        node2(maxnodeno + k, 3) = ((nodeend_z - nodestart_z) * (d - 1)) / nparts + nodestart_z
                        node2(maxnodeno + k + 1, 1) = ((nodeend_x - nodestart_x) * (d)) / nparts + nodestart_x
                        node2(maxnodeno + k + 1, 2) = ((nodeend_y - nodestart_y) * (d)) / nparts + nodestart_y
                        node2(maxnodeno + k + 1, 3) = ((nodeend_z - nodestart_z) * (d)) / nparts + nodestart_z
                        breakedelempart(i, d) = maxelementno + j
                    End If
                Next
            End If

        Next

        ' Each broken element added nparts-1 elements and nparts-1 nodes, which j and k now hold
        ' in total.
        maxelementno = maxelementno + j
        maxnodeno = maxnodeno + k
        ' redim3 runs after the counts grow and before the copy-back loops, which index the shared
        ' arrays up to the new counts.
        redim3()

        ' Every element property array is replaced index by index from the local tables, covering
        ' original indices and appended parts alike.
        For i = 1 To maxelementno
            element(i, 1) = element2(i, 1)
            element(i, 2) = element2(i, 2)
            membertype(i) = membertype2(i)
            beta(i) = beta2(i)
            A(i, 0) = A2(i, 0)
            A(i, 1) = A2(i, 1)
            A(i, 2) = A2(i, 2)
            E(i) = E2(i)
            G(i) = G2(i)
            Iz(i) = Iz2(i)
            Ix(i) = Ix2(i)
            Iy(i) = Iy2(i)
            v(i) = v2(i)
            den(i) = den2(i)
            Ay(i) = Ay2(i)
            Az(i) = Az2(i)
            l(i) = l2(i)
        Next
        ' Node coordinates are replaced the same way, with the interior nodes following the
        ' original ones.
        For i = 1 To maxnodeno
            node(i, 1) = node2(i, 1)
            node(i, 2) = node2(i, 2)
            node(i, 3) = node2(i, 3)
        Next
    End Sub

#End Region

End Class
