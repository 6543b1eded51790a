Imports Microsoft.Office.Interop

Partial Public Class StrAnalysis
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the structure from Sheet1: joints (SDPJoint), materials (SDPMaterial), sections
    ''' (SDPSection), members (SDPMember) and supports (SDPSupport), then the links and the groups.
    ''' Each table starts one row below its named cell and stops at the first blank or zero number;
    ''' a "#" in the column left of the number skips the row. Joints and members are numbered 1, 2,
    ''' ... in sheet order: exnode and exelement map a sheet number to that index, renode and
    ''' reelement map it back.
    ''' </summary>
    Sub INPUTDATA()
        Dim irow As Integer, icol As Integer, icnt As Integer, ibk As Integer
        Dim st As Integer, en As Integer, d As Integer
        ' Material rows are kept by their own number here and copied to each member below.
        Dim matl(100, 3) As Double
        Dim matno(10000) As Integer
        Dim mtype As String
        Dim sv As Object

        '---Joints: number | X | Y | Z
        irow = oXl.Sheets(Sheet1).Range("SDPJoint").Row
        icol = oXl.Sheets(Sheet1).Range("SDPJoint").Column
        icnt = 1
        ibk = oXl.Sheets(Sheet1).Cells(irow + icnt, icol).Value
        Do While ibk <> 0
            If oXl.Sheets(Sheet1).Cells(irow + icnt, icol - 1).Value <> "#" Then
                maxnodeno = maxnodeno + 1
                exnode(ibk) = maxnodeno
                renode(maxnodeno) = ibk
                node(maxnodeno, 1) = oXl.Sheets(Sheet1).Cells(irow + icnt, icol + 1).Value
                node(maxnodeno, 2) = oXl.Sheets(Sheet1).Cells(irow + icnt, icol + 2).Value
                node(maxnodeno, 3) = oXl.Sheets(Sheet1).Cells(irow + icnt, icol + 3).Value
                maxnode1 = Math.Max(maxnode1, ibk)
            End If
            icnt = icnt + 1
            ibk = oXl.Sheets(Sheet1).Cells(irow + icnt, icol).Value
        Loop
        ' maxnodeno grows when elementbreak adds the interior nodes; maxnodenos keeps the count of
        ' the sheet's joints.
        maxnodenos = maxnodeno

        '---Materials: number | unit weight | E | Poisson's ratio
        irow = oXl.Sheets(Sheet1).Range("SDPMaterial").Row
        icol = oXl.Sheets(Sheet1).Range("SDPMaterial").Column
        icnt = 1
        ibk = oXl.Sheets(Sheet1).Cells(irow + icnt, icol).Value
        Do While ibk <> 0
            If oXl.Sheets(Sheet1).Cells(irow + icnt, icol - 1).Value <> "#" Then
                matl(ibk, 1) = oXl.Sheets(Sheet1).Cells(irow + icnt, icol + 1).Value
                matl(ibk, 2) = oXl.Sheets(Sheet1).Cells(irow + icnt, icol + 2).Value
                matl(ibk, 3) = oXl.Sheets(Sheet1).Cells(irow + icnt, icol + 3).Value
            End If
            icnt = icnt + 1
            ibk = oXl.Sheets(Sheet1).Cells(irow + icnt, icol).Value
        Loop

        '---Sections: number | A | Ay | Az | Ix | Iy | Iz
        irow = oXl.Sheets(Sheet1).Range("SDPSection").Row
        icol = oXl.Sheets(Sheet1).Range("SDPSection").Column
        icnt = 1
        ibk = oXl.Sheets(Sheet1).Cells(irow + icnt, icol).Value
        Do While ibk <> 0
            If oXl.Sheets(Sheet1).Cells(irow + icnt, icol - 1).Value <> "#" Then
                For d = 1 To 6
                    section(ibk, d) = oXl.Sheets(Sheet1).Cells(irow + icnt, icol + d).Value
                Next
            End If
            icnt = icnt + 1
            ibk = oXl.Sheets(Sheet1).Cells(irow + icnt, icol).Value
        Loop

        '---Members: number | start joint | end joint | type | beta (deg) | material | start section |
        '   end section | parts
        ReDim noofparts(10000)
        maxbreak = breakno
        irow = oXl.Sheets(Sheet1).Range("SDPMember").Row
        icol = oXl.Sheets(Sheet1).Range("SDPMember").Column
        icnt = 1
        ibk = oXl.Sheets(Sheet1).Cells(irow + icnt, icol).Value
        Do While ibk <> 0
            If oXl.Sheets(Sheet1).Cells(irow + icnt, icol - 1).Value <> "#" Then
                st = oXl.Sheets(Sheet1).Cells(irow + icnt, icol + 1).Value
                en = oXl.Sheets(Sheet1).Cells(irow + icnt, icol + 2).Value
                mtype = oXl.Sheets(Sheet1).Cells(irow + icnt, icol + 3).Value
                ' A member on a joint that is not in the joint table, or of a type the stiffness
                ' routines do not know, is reported and left out.
                If exnode(st) = 0 Or exnode(en) = 0 Then
                    Start.txbStatus.AppendText(Environment.NewLine & "Joints of Member No. " & ibk & " do not Exist which is used in row no " & (irow + icnt) & ".....Re-Check.....")
                ElseIf mtype <> "Fixed-Fixed" And mtype <> "Pinned-Fixed" And mtype <> "Fixed-Pinned" And mtype <> "Pinned-Pinned" Then
                    Start.txbStatus.AppendText(Environment.NewLine & "Member type of Member No. " & ibk & " is not known which is used in row no " & (irow + icnt) & ".....Re-Check.....")
                Else
                    maxelementno = maxelementno + 1
                    exelement(ibk) = maxelementno
                    reelement(maxelementno) = ibk
                    element(maxelementno, 1) = exnode(st)
                    element(maxelementno, 2) = exnode(en)
                    membertype(maxelementno) = mtype
                    ' Degrees on the sheet, radians in beta.
                    beta(maxelementno) = (oXl.Sheets(Sheet1).Cells(irow + icnt, icol + 4).Value * Phi) / 180
                    matno(maxelementno) = oXl.Sheets(Sheet1).Cells(irow + icnt, icol + 5).Value
                    sectionno(maxelementno, 1) = oXl.Sheets(Sheet1).Cells(irow + icnt, icol + 6).Value
                    sectionno(maxelementno, 2) = oXl.Sheets(Sheet1).Cells(irow + icnt, icol + 7).Value
                    ' A blank end section means a prismatic member; a different one makes it
                    ' tapered, and elementbreak then splits it into breaknotap parts.
                    If sectionno(maxelementno, 2) = 0 Then sectionno(maxelementno, 2) = sectionno(maxelementno, 1)
                    noofparts(maxelementno) = oXl.Sheets(Sheet1).Cells(irow + icnt, icol + 8).Value
                    If noofparts(maxelementno) = 0 Then noofparts(maxelementno) = breakno
                    ' breakedelempart holds 24 parts and the 0 that ends them.
                    If noofparts(maxelementno) < 2 Or noofparts(maxelementno) > 24 Then
                        Start.txbStatus.AppendText(Environment.NewLine & "No. of parts of Member No. " & ibk & " must be 2 to 24 in row no " & (irow + icnt) & ", " & breakno & " used.....Re-Check.....")
                        noofparts(maxelementno) = breakno
                    End If
                    maxbreak = Math.Max(maxbreak, noofparts(maxelementno))
                    If sectionno(maxelementno, 2) <> sectionno(maxelementno, 1) Then maxbreak = Math.Max(maxbreak, breaknotap)
                    maxelement1 = Math.Max(maxelement1, ibk)
                End If
            End If
            icnt = icnt + 1
            ibk = oXl.Sheets(Sheet1).Cells(irow + icnt, icol).Value
        Loop
        maxelemnos = maxelementno

        ' elementbreak reads the material of member i from material(i, 1..3).
        ReDim material(maxelementno, 5)
        For d = 1 To maxelementno
            material(d, 1) = matl(matno(d), 1)
            material(d, 2) = matl(matno(d), 2)
            material(d, 3) = matl(matno(d), 3)
        Next

        '---Supports: joint | six directions, each "Fixed", a spring stiffness or blank (free)
        ' A support is a spring on the joint's degree of freedom; "Fixed" takes a stiffness large
        ' enough to hold it.
        redim6()
        irow = oXl.Sheets(Sheet1).Range("SDPSupport").Row
        icol = oXl.Sheets(Sheet1).Range("SDPSupport").Column
        icnt = 1
        ibk = oXl.Sheets(Sheet1).Cells(irow + icnt, icol).Value
        Do While ibk <> 0
            If oXl.Sheets(Sheet1).Cells(irow + icnt, icol - 1).Value <> "#" Then
                If exnode(ibk) = 0 Then
                    Start.txbStatus.AppendText(Environment.NewLine & "Support Joint No. " & ibk & " does not Exist which is used in row no " & (irow + icnt) & ".....Re-Check.....")
                Else
                    noofsupport = noofsupport + 1
                    ' supportnode keeps the sheet's joint number; it is compared with renode.
                    supportnode(noofsupport) = ibk
                    For d = 1 To 6
                        sv = oXl.Sheets(Sheet1).Cells(irow + icnt, icol + d).Value
                        If CStr(sv) = "Fixed" Then
                            springvalue(6 * (exnode(ibk) - 1) + d) = 1.0E+20
                        Else
                            springvalue(6 * (exnode(ibk) - 1) + d) = sv
                        End If
                    Next
                End If
            End If
            icnt = icnt + 1
            ibk = oXl.Sheets(Sheet1).Cells(irow + icnt, icol).Value
        Loop
        ' Every reader of supportnode stops at its first 0.
        supportnode(noofsupport + 1) = 0

        ' Links need the joints; the groups need the joints, the members and the links.
        inputlinkdata()
        grouping()
    End Sub
End Class
