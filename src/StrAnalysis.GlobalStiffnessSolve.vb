' Builds and solves the global load–displacement system for a frame model kept in shared form
' fields. FEFNodalloadmatrix and Settlementanalysismatrix read load rows from named ranges in the
' Excel sheet. The first adds nodal loads into FEF, the second adds settlement-induced element end
' forces into FEFElem, and both raise Maxloadcase. Stiffnessmatrix then assembles element, link
' and spring stiffness into one matrix, solves it against every load case in FEF, adds the imposed
' settlements to the result and finally calls desettlementmatrix. Because Stiffnessmatrix reads
' FEF, Maxloadcase, settlementcase and settlecaseindex, both reading methods must run before it.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Newtonsoft.Json

Partial Public Class StrAnalysis
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads each row under the SDPNodalload range until the case column reads 0, skipping rows
    ''' marked "#" in the column to its left. Counted from the case column, offset +2 holds the node
    ''' group and offsets +4 to +9 hold the six load components, which go into loadvalue(1..6).
    ''' </summary>
    Public Sub FEFNodalloadmatrix()
        'Developed on 28 Nov 2003
        Dim linecount As Integer, coloumn As Integer, coloumncount As Integer
        Dim loadvalue(6) As Double, groupno As Integer, casevalue As Integer
        Dim ii As Integer, groupnodeno As Integer, i As Integer, j As Integer
        linecount = oXl.Sheets(Sheet1).Range("SDPNodalload").Row
        coloumncount = oXl.Sheets(Sheet1).Range("SDPNodalload").Column
        ii = 1
        Do While oXl.Sheets(Sheet1).Cells(linecount + ii, coloumncount).Value <> 0
            If oXl.Sheets(Sheet1).Cells(linecount + ii, coloumncount - 1).Value <> "#" Then
                casevalue = oXl.Sheets(Sheet1).Cells(linecount + ii, coloumncount).Value
                Maxloadcase = Math.Max(Maxloadcase, casevalue)
                groupno = oXl.Sheets(Sheet1).Cells(linecount + ii, coloumncount + 2).Value
                ' A missing group only logs a warning; the row then does nothing more, because the
                ' node loop below runs from 1 to 0.
                If groupnode(groupno, 0) = 0 Then
                    Start.txbStatus.AppendText(Environment.NewLine & "Nodes in Group No. " & groupno & " does not Exist which is used in row no " & linecount + ii & ".....Re-Check.....")
                End If
                coloumn = 4
                loadvalue(coloumn - 3) = oXl.Sheets(Sheet1).Cells(linecount + ii, coloumncount + coloumn).Value
                coloumn = coloumn + 1
                loadvalue(coloumn - 3) = oXl.Sheets(Sheet1).Cells(linecount + ii, coloumncount + coloumn).Value
                coloumn = coloumn + 1
                loadvalue(coloumn - 3) = oXl.Sheets(Sheet1).Cells(linecount + ii, coloumncount + coloumn).Value
                coloumn = coloumn + 1
                loadvalue(coloumn - 3) = oXl.Sheets(Sheet1).Cells(linecount + ii, coloumncount + coloumn).Value
                coloumn = coloumn + 1
                loadvalue(coloumn - 3) = oXl.Sheets(Sheet1).Cells(linecount + ii, coloumncount + coloumn).Value
                coloumn = coloumn + 1
                loadvalue(coloumn - 3) = oXl.Sheets(Sheet1).Cells(linecount + ii, coloumncount + coloumn).Value
                ' Loads are stored negated in FEF at DOF 6*(node-1)+component, so node 3,
                ' component 2 lands in row 14; Stiffnessmatrix flips the sign back before solving.
                ' Repeated rows for the same node and case add up.
                For groupnodeno = 1 To groupnode(groupno, 0)
                    i = groupnode(groupno, groupnodeno)
                    If i <> 0 Then
                        For coloumn = 1 To 6
                            FEF(6 * (i - 1) + coloumn, casevalue) = FEF(6 * (i - 1) + coloumn, casevalue) - loadvalue(coloumn)
                            'Also support Generated Force
                            j = 1
                            ' supportnode must end with a 0 entry or this scan runs past its end.
                            ' Each matching entry adds the load to supportforce once, so a support
                            ' node listed twice gets it twice.
                            Do While supportnode(j) <> 0
                                If supportnode(j) = renode(i) Then
                                    supportforce(i, coloumn, casevalue) = supportforce(i, coloumn, casevalue) + loadvalue(coloumn)
                                End If
                                j = j + 1
                            Loop
                        Next
                    End If
                Next
                'End of table column
            End If
            ii = ii + 1
        Loop

    End Sub

    ''' <summary>
    ''' Reads settlement rows under SDPSettlementload with the same 0-terminator and "#" skip rules
    ''' as the nodal load table. The node in column +2 is mapped through exnode, and columns +3 to
    ''' +8 give three translations and three rotations, with the rotations multiplied by Phi / 180.
    ''' Each value is kept in settlementcase so Stiffnessmatrix can add it to the solved
    ''' displacements.
    ''' </summary>
    Public Sub Settlementanalysismatrix()
        'Developed on 1 Jan 2021
        Dim linecount As Integer, coloumn As Integer, coloumncount As Integer
        Dim loadvalue(6) As Double, exnodeno As Integer, casevalue As Integer, settlecaseno As Integer
        Dim pp As Integer
        linecount = oXl.Sheets(Sheet1).Range("SDPSettlementload").Row
        coloumncount = oXl.Sheets(Sheet1).Range("SDPSettlementload").Column
        pp = 1
        Dim iee As Integer
        iee = 0
        Do While oXl.Sheets(Sheet1).Cells(linecount + pp, coloumncount).Value <> 0
            If Not oXl.Sheets(Sheet1).Cells(linecount + pp, coloumncount - 1).Value = "#" Then
                casevalue = oXl.Sheets(Sheet1).Cells(linecount + pp, coloumncount).Value
                Maxloadcase = Math.Max(Maxloadcase, casevalue)
                exnodeno = exnode(oXl.Sheets(Sheet1).Cells(linecount + pp, coloumncount + 2).Value)
                coloumn = 3
                loadvalue(coloumn - 2) = oXl.Sheets(Sheet1).Cells(linecount + pp, coloumncount + coloumn).Value : settlementcase(exnodeno, casevalue, coloumn - 2) = loadvalue(coloumn - 2)
                coloumn = coloumn + 1
                loadvalue(coloumn - 2) = oXl.Sheets(Sheet1).Cells(linecount + pp, coloumncount + coloumn).Value : settlementcase(exnodeno, casevalue, coloumn - 2) = loadvalue(coloumn - 2)
                coloumn = coloumn + 1
                loadvalue(coloumn - 2) = oXl.Sheets(Sheet1).Cells(linecount + pp, coloumncount + coloumn).Value : settlementcase(exnodeno, casevalue, coloumn - 2) = loadvalue(coloumn - 2)
                coloumn = coloumn + 1
                loadvalue(coloumn - 2) = oXl.Sheets(Sheet1).Cells(linecount + pp, coloumncount + coloumn).Value * Phi / 180 : settlementcase(exnodeno, casevalue, coloumn - 2) = loadvalue(coloumn - 2)
                coloumn = coloumn + 1
                loadvalue(coloumn - 2) = oXl.Sheets(Sheet1).Cells(linecount + pp, coloumncount + coloumn).Value * Phi / 180 : settlementcase(exnodeno, casevalue, coloumn - 2) = loadvalue(coloumn - 2)
                coloumn = coloumn + 1
                loadvalue(coloumn - 2) = oXl.Sheets(Sheet1).Cells(linecount + pp, coloumncount + coloumn).Value * Phi / 180 : settlementcase(exnodeno, casevalue, coloumn - 2) = loadvalue(coloumn - 2)
                ' iee counts accepted rows, so settlecaseindex(casevalue) becomes nonzero for any
                ' case that has a settlement; later code only tests it for nonzero. Two rows with
                ' the same case leave the later count.
                iee = iee + 1
                settlecaseno = exnodeno
                settlecaseindex(casevalue) = iee
                Dim totalelement As Integer
                Dim si As Integer, sj As Integer
                Dim element1(12) As Double
                totalelement = maxelementno
                ' Only elements with the settled node at one end get forces. Component r of each
                ' 3-vector, translations first and then rotations, combines entries r, r+3 and r+6
                ' of T(i). The results fill slots 1–6 for a start node or 7–12 for an end node,
                ' and the other six slots are set to zero.
                For i = 1 To totalelement
                    si = element(i, 1)
                    sj = element(i, 2)
                    If settlecaseno = si Or settlecaseno = sj Then
                        If settlecaseno = si Then
                            element1(1) = T(i, 1) * loadvalue(1) + T(i, 4) * loadvalue(2) + T(i, 7) * loadvalue(3)
                            element1(2) = T(i, 2) * loadvalue(1) + T(i, 5) * loadvalue(2) + T(i, 8) * loadvalue(3)
                            element1(3) = T(i, 3) * loadvalue(1) + T(i, 6) * loadvalue(2) + T(i, 9) * loadvalue(3)
                            element1(4) = T(i, 1) * loadvalue(4) + T(i, 4) * loadvalue(5) + T(i, 7) * loadvalue(6)
                            element1(5) = T(i, 2) * loadvalue(4) + T(i, 5) * loadvalue(5) + T(i, 8) * loadvalue(6)
                            element1(6) = T(i, 3) * loadvalue(4) + T(i, 6) * loadvalue(5) + T(i, 9) * loadvalue(6)
                            element1(7) = 0
                            element1(8) = 0
                            element1(9) = 0
                            element1(10) = 0
                            element1(11) = 0
                            element1(12) = 0
                        ElseIf settlecaseno = sj Then
                            element1(1) = 0
                            element1(2) = 0
                            element1(3) = 0
                            element1(4) = 0
                            element1(5) = 0
                            element1(6) = 0
                            element1(7) = T(i, 1) * loadvalue(1) + T(i, 4) * loadvalue(2) + T(i, 7) * loadvalue(3)
                            element1(8) = T(i, 2) * loadvalue(1) + T(i, 5) * loadvalue(2) + T(i, 8) * loadvalue(3)
                            element1(9) = T(i, 3) * loadvalue(1) + T(i, 6) * loadvalue(2) + T(i, 9) * loadvalue(3)
                            element1(10) = T(i, 1) * loadvalue(4) + T(i, 4) * loadvalue(5) + T(i, 7) * loadvalue(6)
                            element1(11) = T(i, 2) * loadvalue(4) + T(i, 5) * loadvalue(5) + T(i, 8) * loadvalue(6)
                            element1(12) = T(i, 3) * loadvalue(4) + T(i, 6) * loadvalue(5) + T(i, 9) * loadvalue(6)
                        End If
                        'Transform local fef to global fef
                        For l As Integer = 1 To 12
                            ' Multiplying Kinitial by the 12-slot displacement vector gives
                            ' element end forces. They are added into FEFElem, so several settled
                            ' nodes on one element accumulate.
                            For m = 1 To 12
                                FEFElem(i, l, casevalue) = FEFElem(i, l, casevalue) + Kinitial(i, l, m) * element1(m)
                            Next
                            ' desettleElem records the running FEFElem value, including anything
                            ' already in it, so desettlementmatrix can take it back out.
                            desettleElem(i, l, casevalue) = FEFElem(i, l, casevalue)
                        Next
                    End If
                Next
                'End of table column
            End If
            pp = pp + 1
        Loop
    End Sub
    ''' <summary>
    ''' For every case flagged in settlecaseindex, subtracts desettleElem from FEFElem over all
    ''' elements and all 12 end slots. An entry unchanged since Settlementanalysismatrix recorded it
    ''' ends at zero. Stiffnessmatrix calls this once at its end, and a second call would subtract
    ''' the snapshot again.
    ''' </summary>
    Public Sub desettlementmatrix()
        'Developed on 1st Jan 21
        Dim totalcases As Integer, totalelement As Integer
        totalcases = Maxloadcase
        For i = 1 To totalcases
            If settlecaseindex(i) Then
                totalelement = maxelementno
                For ii = 1 To totalelement
                    Dim t1 As Integer = ii
                    For jj = 1 To 12
                        Dim tt2 As Integer = jj
                        FEFElem(t1, tt2, i) = FEFElem(t1, tt2, i) - desettleElem(t1, tt2, i)
                    Next
                Next
            End If

        Next
    End Sub
    ''' <summary>
    ''' Assembles the global stiffness and solves it for every load case at once, leaving the
    ''' solution in FEF. klocal lives only for this call and is indexed from 1 to 6*maxnodeno.
    ''' </summary>
    Public Sub Stiffnessmatrix()
        'Developed on 24 Nov 2003
        Dim totaldofs As Integer, totalcases As Integer, totalelement As Integer
        Dim klocal(6 * maxnodeno, 6 * maxnodeno) As Double
        Dim invert As Double
        totalelement = maxelementno
        For n = 1 To totalelement
            ' Elements whose start node is 0 are skipped. The 12x12 k(n) is split into four 6x6
            ' blocks placed at the two node blocks; for nodes 2 and 5 these are rows 7–12 and
            ' 25–30, and nodes shared by elements sum their contributions.
            If element(n, 1) Then
                node1 = element(n, 1)
                node2 = element(n, 2)
                For i = 1 To 6
                    Dim tt1 As Integer = i
                    For j = 1 To 6
                        Dim t1 As Integer = j
                        klocal(6 * (node1 - 1) + tt1, 6 * (node1 - 1) + t1) = klocal(6 * (node1 - 1) + tt1, 6 * (node1 - 1) + t1) + k(n, tt1, t1)
                        klocal(6 * (node1 - 1) + tt1, 6 * (node2 - 1) + t1) = klocal(6 * (node1 - 1) + tt1, 6 * (node2 - 1) + t1) + k(n, tt1, t1 + 6)
                        klocal(6 * (node2 - 1) + tt1, 6 * (node1 - 1) + t1) = klocal(6 * (node2 - 1) + tt1, 6 * (node1 - 1) + t1) + k(n, tt1 + 6, t1)
                        klocal(6 * (node2 - 1) + tt1, 6 * (node2 - 1) + t1) = klocal(6 * (node2 - 1) + tt1, 6 * (node2 - 1) + t1) + k(n, tt1 + 6, t1 + 6)
                    Next
                Next
            End If
        Next
        'add linking element stiffness
        totalelement = nooflink
        For n = 1 To totalelement
            ' Link elements use the same block placement, taking their stiffness from klink.
            If linknode(n, 1) Then
                node1 = linknode(n, 1)
                node2 = linknode(n, 2)
                For i = 1 To 6
                    Dim tt1 As Integer = i
                    For j = 1 To 6
                        Dim t1 As Integer = j
                        klocal(6 * (node1 - 1) + tt1, 6 * (node1 - 1) + t1) = klocal(6 * (node1 - 1) + tt1, 6 * (node1 - 1) + t1) + klink(n, tt1, t1)
                        klocal(6 * (node1 - 1) + tt1, 6 * (node2 - 1) + t1) = klocal(6 * (node1 - 1) + tt1, 6 * (node2 - 1) + t1) + klink(n, tt1, t1 + 6)
                        klocal(6 * (node2 - 1) + tt1, 6 * (node1 - 1) + t1) = klocal(6 * (node2 - 1) + tt1, 6 * (node1 - 1) + t1) + klink(n, tt1 + 6, t1)
                        klocal(6 * (node2 - 1) + tt1, 6 * (node2 - 1) + t1) = klocal(6 * (node2 - 1) + tt1, 6 * (node2 - 1) + t1) + klink(n, tt1 + 6, t1 + 6)
                    Next
                Next
            End If
        Next
        totaldofs = 6 * maxnodenos
        ' Springs add only to the diagonal, one value per DOF.
        For i = 1 To totaldofs
            Dim t1 As Integer = i
            klocal(t1, t1) = klocal(t1, t1) + springvalue(t1)
        Next
        totaldofs = 6 * maxnodeno
        ' FEF holds loads with the sign reversed by FEFNodalloadmatrix, so negating it gives the
        ' right-hand side.
        For i = 1 To totaldofs
            Dim t1 As Integer = i
            totalcases = Maxloadcase
            For j = 1 To totalcases
                FEF(t1, j) = -1 * FEF(t1, j)
            Next
        Next
        'solve matrix by partitioning technique
        For i = 1 To totaldofs
            Dim t1 As Integer = i
            invert = klocal(t1, t1)
            If invert <> 0 Then
                totalcases = Maxloadcase
                For j = 1 To totalcases
                    FEF(t1, j) = FEF(t1, j) / invert
                Next
                For j = 1 To totaldofs
                    klocal(t1, j) = klocal(t1, j) / invert
                Next
                For j = 1 To totaldofs
                    invert = klocal(j, t1)
                    ' Rows already holding zero in the pivot column are left untouched.
                    If j <> t1 And invert <> 0 Then
                        totalcases = Maxloadcase
                        For j1 = 1 To totalcases
                            FEF(j, j1) = FEF(j, j1) - invert * FEF(t1, j1)
                        Next
                        For k1 = t1 To totaldofs
                            klocal(j, k1) = klocal(j, k1) - invert * klocal(t1, k1)
                        Next
                    End If
                Next
            End If
        Next
        Start.txbStatus.AppendText(Environment.NewLine & "-->> Solved Simultaneous Equations -- " & TimeOfDay)
        totalcases = Maxloadcase
        ' For each flagged settlement case, each node's imposed settlement is added to its solved
        ' displacement, DOF by DOF.
        For i = 1 To totalcases
            If settlecaseindex(i) Then
                For ii = 1 To maxnodenos
                    For j = 1 To 6
                        FEF(6 * (ii - 1) + j, i) = FEF(6 * (ii - 1) + j, i) + settlementcase(ii, i, j)
                    Next
                Next
            End If
        Next
        desettlementmatrix() 'for Fem
    End Sub

End Class
