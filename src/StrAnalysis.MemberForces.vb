' Turns solved nodal results into local end forces for each member and link, reads load case names
' from the Excel sheet, and builds the per-load-case summary arrays of end forces, nodal
' displacements and support reactions. forcegeneration multiplies each member's initial stiffness
' by its rotation blocks and by the nodal vector FEF to fill force and forcelink.
' summarygeneration reads those arrays, rotates support-end forces back into global axes to get
' reactions, and then calls combinations. loadcasenaming sets maximumloadcasenos, which sizes the
' summary arrays, so it must run before summarygeneration. The routines take no parameters and
' work only on class-level arrays.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports System.Math
Imports Microsoft.Office.Interop
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports System.Drawing
Imports Newtonsoft.Json
Partial Public Class StrAnalysis
    Inherits System.Windows.Forms.Form
#Region "Variables for All Modules"

#End Region
#Region "Module Force generation"
    ''' <summary>
    ''' For every element and load case, computes the six start-end forces from stiffness, derives
    ''' the six far-end forces by equilibrium, then adds FEFElem to all twelve.
    ''' </summary>
    Sub forcegeneration()
        Dim maxelement As Integer
        Dim element_no As Integer
        Dim loadcase As Integer
        Dim m, r As Integer

        maxelement = maxelementno
        element_no = 1
        While element_no <= maxelement
            node1 = element(element_no, 1)
            node2 = element(element_no, 2)
            loadcase = Maxloadcase
            m = 1
            While m <= loadcase
                ' Declaring a inside the loop creates a new zeroed 12x12 array for each load case,
                ' so the sums below start from zero. a is Kinitial times a block-diagonal
                ' transform, and each 3x3 block uses the matching three rows of tfinal (1–3, 4–6,
                ' 7–9, 10–12) with columns 1–3.
                Dim a(12, 12) As Double
                'F[Kinitial{T{FEF}]
                For r = 1 To 12
                    For c = 1 To 3
                        For nn = 1 To 3
                            a(r, c) = a(r, c) + Kinitial(element_no, r, nn) * tfinal(element_no, nn, c)
                        Next
                    Next
                    For c = 4 To 6
                        For nn = 4 To 6
                            ' For c = 5 this gives a(r,5) = Kinitial(r,4)*tfinal(4,2) +
                            ' Kinitial(r,5)*tfinal(5,2) + Kinitial(r,6)*tfinal(6,2).
                            a(r, c) = a(r, c) + Kinitial(element_no, r, nn) * tfinal(element_no, nn, c - 3)
                        Next
                    Next
                    For c = 7 To 9
                        For nn = 7 To 9
                            a(r, c) = a(r, c) + Kinitial(element_no, r, nn) * tfinal(element_no, nn, c - 6)
                        Next
                    Next
                    For c = 10 To 12
                        For nn = 10 To 12
                            a(r, c) = a(r, c) + Kinitial(element_no, r, nn) * tfinal(element_no, nn, c - 9)
                        Next
                    Next
                Next
                ' Only components 1–6 come from stiffness. FEF holds six entries per node, so node
                ' 3, component 2 is entry 6*(3-1)+2 = 14.
                For c = 1 To 6
                    For nn = 1 To 6
                        ' force is added to rather than assigned, so its entries must be zero
                        ' before this routine runs.
                        force(element_no, c, m) = force(element_no, c, m) + a(c, nn) * FEF(6 * (node1 - 1) + nn, m)
                    Next
                    For nn = 7 To 12
                        force(element_no, c, m) = force(element_no, c, m) + a(c, nn) * FEF(6 * (node2 - 1) + nn - 6, m)
                    Next
                Next
                ' Far-end forces are the start-end forces reversed. The far-end moments also carry
                ' length times shear.
                force(element_no, 7, m) = -force(element_no, 1, m)
                force(element_no, 8, m) = -force(element_no, 2, m)
                force(element_no, 9, m) = -force(element_no, 3, m)
                force(element_no, 10, m) = -force(element_no, 4, m)
                force(element_no, 11, m) = -force(element_no, 5, m) - l(element_no) * force(element_no, 3, m)
                ' With force(2) = 10, force(6) = 5 and l = 3, this gives force(12) = -5 + 3*10 =
                ' 25.
                force(element_no, 12, m) = -force(element_no, 6, m) + l(element_no) * force(element_no, 2, m)

                ' FEFElem is added after the equilibrium step, so it changes both ends on its own
                ' terms and is not mirrored.
                For r = 1 To 12
                    force(element_no, r, m) = force(element_no, r, m) + FEFElem(element_no, r, m)
                Next
                m = m + 1
            End While
            element_no = element_no + 1
        End While

        'link force calculation
        ReDim forcelink(nooflink, 12, Maxloadcase)

        Dim dx, dx2, dy, dy2, dz, dz2 As Double
        Dim lbl As Double
        element_no = 1
        ' forcelink was just cleared by ReDim, so the accumulation below starts at zero.
        While element_no <= nooflink

            node1 = linknode(element_no, 1)
            node2 = linknode(element_no, 2)
            dx = node(linknode(element_no, 1), 1)
            dx2 = node(linknode(element_no, 2), 1)
            dy = node(linknode(element_no, 1), 2)
            dy2 = node(linknode(element_no, 2), 2)
            dz = node(linknode(element_no, 1), 3)
            dz2 = node(linknode(element_no, 2), 3)
            lbl = ((dx2 - dx) ^ 2 + (dy2 - dy) ^ 2 + (dz2 - dz) ^ 2) ^ 0.5

            loadcase = Maxloadcase
            m = 1
            While m <= loadcase

                ' Same as for elements, using klinkinitial and tlinkfinal.
                Dim a(12, 12) As Double
                'F[Kinitial{T{FEF}]
                For r = 1 To 12
                    For c = 1 To 3
                        For nn = 1 To 3
                            a(r, c) = a(r, c) + klinkinitial(element_no, r, nn) * tlinkfinal(element_no, nn, c)
                        Next
                    Next
                    For c = 4 To 6
                        For nn = 4 To 6
                            a(r, c) = a(r, c) + klinkinitial(element_no, r, nn) * tlinkfinal(element_no, nn, c - 3)
                        Next
                    Next
                    For c = 7 To 9
                        For nn = 7 To 9
                            a(r, c) = a(r, c) + klinkinitial(element_no, r, nn) * tlinkfinal(element_no, nn, c - 6)
                        Next
                    Next
                    For c = 10 To 12
                        For nn = 10 To 12
                            a(r, c) = a(r, c) + klinkinitial(element_no, r, nn) * tlinkfinal(element_no, nn, c - 9)
                        Next
                    Next
                Next
                ' Unlike elements, links get all twelve components straight from stiffness times
                ' FEF, with no equilibrium step and no FEFElem term.
                For c = 1 To 12
                    For nn = 1 To 6
                        forcelink(element_no, c, m) = forcelink(element_no, c, m) + a(c, nn) * FEF(6 * (node1 - 1) + nn, m)
                    Next
                    For nn = 7 To 12
                        forcelink(element_no, c, m) = forcelink(element_no, c, m) + a(c, nn) * FEF(6 * (node2 - 1) + nn - 6, m)
                    Next
                Next
                m = m + 1
            End While
            element_no = element_no + 1
        End While
        'link force calculation ends


    End Sub
#End Region
#Region "Load cases naming"
    ''' <summary>
    ''' Reads case numbers and names downward from the row below the SDPLoadcasenames range. The
    ''' number comes from the range's column and the name from the next column. maximumloadcasenos
    ''' ends as the largest case number read.
    ''' </summary>
    Sub loadcasenaming()
        Dim rowcount As Integer
        Dim count As Integer
        Dim casenameno As Integer

        rowcount = oXl.Sheets(Sheet1).Range("SDPLoadcasenames").Row
        casenameno = oXl.Sheets(Sheet1).Range("SDPLoadcasenames").Column
        count = 1
        maximumloadcasenos = 0
        ' Under Option Strict Off an empty cell converts to 0, so the first blank row ends the
        ' loop.
        Dim caseno As Integer = oXl.Sheets(Sheet1).Cells(rowcount + count, casenameno).Value
        Do While caseno <> 0
            casenames(caseno) = oXl.Sheets(Sheet1).Cells(rowcount + count, casenameno + 1).Value
            count = count + 1
            ' Case numbers may be out of order or have gaps. For rows 1 "Dead", then 3 "Live",
            ' then blank, casenames(1) and casenames(3) are set and the maximum is 3.
            maximumloadcasenos = Max(caseno, maximumloadcasenos)
            caseno = oXl.Sheets(Sheet1).Cells(rowcount + count, casenameno).Value
        Loop

        redim5()
    End Sub
#End Region
#Region "Module final summarygeneration"
    ''' <summary>
    ''' Copies end forces per load case, extracts displacements, adds up support reactions from
    ''' members and links, and then calls combinations.
    ''' </summary>
    Sub summarygeneration()

        ' These sizes use maximumloadcasenos, but the loops below go to Maxloadcase, so
        ' loadcasenaming must run first and give a maximum of at least Maxloadcase.
        ReDim finalforce(maxelementno, 2, 6, maximumloadcasenos)
        ReDim reaction(maxnodeno, 6, maximumloadcasenos)
        ReDim finalforcelink(nooflink, 2, 6, maximumloadcasenos)
        ReDim displacements(maxnodeno, 6, maximumloadcasenos)

        Dim element_no As Integer
        Dim loadcase As Integer
        Dim node_no As Integer
        loadcase = Maxloadcase
        For m = 1 To loadcase
            For element_no = 1 To maxelementno
                For nn = 1 To 6
                    finalforce(element_no, 1, nn, m) = force(element_no, nn, m)
                    ' End 2 is stored with its sign reversed.
                    finalforce(element_no, 2, nn, m) = -force(element_no, nn + 6, m)
                Next
            Next

            For node_no = 1 To maxnode1
                ' Entries where exnode is zero are skipped. A nonzero value names the node whose
                ' six FEF entries are copied.
                If exnode(node_no) <> 0 Then
                    For nn = 1 To 6
                        displacements(exnode(node_no), nn, m) = FEF(6 * (exnode(node_no) - 1) + nn, m)
                    Next
                End If
            Next

            Dim count2 As Integer
            count2 = 1
            ' supportnode is read until a zero entry, so a zero must follow the last support.
            ' Reactions are stored by position in this list, not by node number.
            While supportnode(count2) <> 0
                For element_no = 1 To maxelementno
                    If renode(element(element_no, 1)) = supportnode(count2) Then

                        For nn = 1 To 3
                            For nnn = 1 To 3
                                ' This multiplies by the transpose of the rotation block. For
                                ' example, the global x reaction gains tfinal(1,1)*F1 +
                                ' tfinal(2,1)*F2 + tfinal(3,1)*F3.
                                reaction(count2, nnn, m) = reaction(count2, nnn, m) + tfinal(element_no, nn, nnn) * force(element_no, nn, m)
                            Next
                        Next
                        For nn = 4 To 6
                            For nnn = 4 To 6
                                reaction(count2, nnn, m) = reaction(count2, nnn, m) + tfinal(element_no, nn, nnn - 3) * force(element_no, nn, m)
                            Next
                        Next

                    End If
                    ' A member with both ends on the same support adds both contributions.
                    If renode(element(element_no, 2)) = supportnode(count2) Then
                        For nn = 1 To 3
                            For nnn = 1 To 3
                                reaction(count2, nnn, m) = reaction(count2, nnn, m) + tfinal(element_no, nn + 6, nnn) * force(element_no, nn + 6, m)
                            Next
                        Next
                        For nn = 4 To 6
                            For nnn = 4 To 6
                                reaction(count2, nnn, m) = reaction(count2, nnn, m) + tfinal(element_no, nn + 6, nnn - 3) * force(element_no, nn + 6, m)
                            Next
                        Next

                    End If
                Next
                For nn = 1 To 6
                    ' The supportforce for the support's node, looked up through exnode, is
                    ' subtracted once, after all element ends have been added.
                    reaction(count2, nn, m) = reaction(count2, nn, m) - supportforce(exnode(supportnode(count2)), nn, m)
                Next
                ' Link ends at the support are rotated and added the same way, using tlinkfinal
                ' and forcelink.
                For element_no = 1 To nooflink
                    If renode(linknode(element_no, 1)) = supportnode(count2) Then

                        For nn = 1 To 3
                            For nnn = 1 To 3
                                reaction(count2, nnn, m) = reaction(count2, nnn, m) + tlinkfinal(element_no, nn, nnn) * forcelink(element_no, nn, m)
                            Next
                        Next
                        For nn = 4 To 6
                            For nnn = 4 To 6
                                reaction(count2, nnn, m) = reaction(count2, nnn, m) + tlinkfinal(element_no, nn, nnn - 3) * forcelink(element_no, nn, m)
                            Next
                        Next

                    End If
                    If renode(linknode(element_no, 2)) = supportnode(count2) Then
                        For nn = 1 To 3
                            For nnn = 1 To 3
                                reaction(count2, nnn, m) = reaction(count2, nnn, m) + tlinkfinal(element_no, nn + 6, nnn) * forcelink(element_no, nn + 6, m)
                            Next
                        Next
                        For nn = 4 To 6
                            For nnn = 4 To 6
                                reaction(count2, nnn, m) = reaction(count2, nnn, m) + tlinkfinal(element_no, nn + 6, nnn - 3) * forcelink(element_no, nn + 6, m)
                            Next
                        Next

                    End If
                Next
                count2 = count2 + 1
            End While

            For element_no = 1 To nooflink
                For nn = 1 To 6
                    finalforcelink(element_no, 1, nn, m) = forcelink(element_no, nn, m)
                    finalforcelink(element_no, 2, nn, m) = -forcelink(element_no, nn + 6, m)
                Next
            Next
        Next
        ' combinations runs only after every load case has been filled in.
        Call combinations()

    End Sub

#End Region

End Class
