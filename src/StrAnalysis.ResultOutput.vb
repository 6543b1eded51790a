' Copies selected analysis results from the in-memory result arrays onto the Sheet2 worksheet,
' following a definition table on Sheet1 that is anchored at the SDPOutputDef named range. Output
' reads that table row by row and checks each row's range of load case or combination numbers. It
' then dispatches on the result kind to one of four writers: displacements, member forces, elastic
' link forces or reactions, each anchored at its own named range on Sheet2. The groups, name
' tables and result arrays are only read here, so they must already hold results before Output
' runs. Four separate row counters let each result block grow downward across all table rows of
' the same kind.
Partial Public Class StrAnalysis
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once over the whole definition table. Any check that fails shows a message and leaves
    ''' the Sub at once, so the table rows after it are not processed.
    ''' </summary>
    Sub Output()
        Dim a, j, t, b, d, k, m, s, ab3, ab4, p, q, l, y, x As Integer
        Dim t1, t2 As String
        Dim value1 As String
        Dim flag As Integer
        Dim conseq As Integer
        Dim supcom As Integer
        Dim smul As Integer
        Dim smin As Integer
        Dim comp As Integer
        ' Holds the last load case or combination number already reported as unstable. It starts
        ' at the Integer default of 0.
        Dim instablecase As Integer

        ' a, l, flag and m are the next free row offsets for the reaction, link, displacement and
        ' member-force blocks. They start at 1, so the first entry lands one row below each
        ' anchor. They are never reset between table rows, so two rows of the same kind stack
        ' their output.
        a = 1
        l = 1
        flag = 1
        m = 1
        ' y and x locate the table's anchor cell, and data rows begin at y + 1. The columns read
        ' below sit at fixed offsets from x: x-1 is the skip marker, x+1 the result kind, x+2 and
        ' x+3 the range ends, x+4 the component, x+5 the type and x+6 the group number.
        y = oXl.Sheets(Sheet1).Range("SDPOutputDef").Row
        x = oXl.Sheets(Sheet1).Range("SDPOutputDef").Column

        ' Old results are wiped first so that shorter output leaves no stale rows; rows 1 and 2
        ' and columns beyond AL are kept. Because clearing happens before any check, an early exit
        ' leaves Sheet2 holding only what was written up to that point.
        oXl.Sheets(Sheet2).Range("A3:AL50000").ClearContents()

        k = 1

        value1 = oXl.Sheets(Sheet1).Cells(y + k, x + 1).Value

        ' Scanning stops at the first row whose result-kind cell is empty, so a blank row ends the
        ' table even if filled rows follow it.
        Do While (value1 <> "")
            ' A "#" in the column left of the anchor skips the row. The Else branch still advances
            ' k, so the loop moves on.
            If (CStr(oXl.Sheets(Sheet1).Cells(y + k, x - 1).Value) <> "#") Then
                smul = oXl.Sheets(Sheet1).Cells(y + k, x + 2).Value
                smin = oXl.Sheets(Sheet1).Cells(y + k, x + 3).Value
                ' A blank or zero upper limit means a single number: smul=5 and smin=0 become the
                ' range 5 to 5.
                If (smin = 0) Then smin = smul
                ' Numbers up to 1000 are load cases and numbers above 1000 are combinations. This
                ' check rejects reversed ranges and load case ranges that end past
                ' maximumloadcasenos; with maximumloadcasenos=20, smul=3 and smin=25 are rejected.
                If (smin < smul) Or (smin > maximumloadcasenos And smul < 1001) Then
                    MsgBox("Provided Loadcase Limit is incorrect in row no. " & y + k)
                    Exit Sub
                End If
                ' A combination range must end at or below combindexno(maxnoofcomb), the highest
                ' combination number held.
                If (smin > combindexno(maxnoofcomb) And smin > 1000 And smul > 1000) Then
                    MsgBox("Provided Loadcase Limit is incorrect in row no. " & y + k)
                    Exit Sub
                End If
                ' Rejects a range that starts among load cases and ends among combinations, such
                ' as 990 to 1005, so each row reads from only one family of arrays.
                If (smin > 1000 And smul < 1001) Then
                    MsgBox("Provided Loadcase Limit is incorrect. Either provide Combination No limits or Loadcase No limits in row no. " & y + k)
                    Exit Sub
                End If

                ' Only combination results are stored per component and type, so only those rows
                ' need the component and type cells. Load case rows get a placeholder that matches
                ' no Select Case entry and leaves comp at 0, which no load case branch reads.
                If (smin > 1000) Then
                    t1 = oXl.Sheets(Sheet1).Cells(y + k, x + 4).Value
                    t2 = oXl.Sheets(Sheet1).Cells(y + k, x + 5).Value
                    If (t1 = "" Or t2 = "") Then
                        MsgBox("Please provide Component and its type in row no. " & y + k)
                        Exit Sub
                    End If
                Else
                    t1 = "Hi"
                    t2 = "Hi"
                End If
                ' supcom is the group number that indexes groupnode, groupelem or grouplink. Entry
                ' 0 of each group holds its member count, and entries 1 onward hold the members.
                supcom = oXl.Sheets(Sheet1).Cells(y + k, x + 6).Value
                comp = 0

10:
                ' comp picks the component slot of the combination result arrays. It is 1 to 6 for
                ' the six directions and is raised by 6 below for Min, so comp runs 1 to 12 and
                ' comp+6 is the Min partner of comp. Unmatched text leaves comp at 0.
                Select Case t1
                    Case "Dx/Fx/Axial"
                        comp = 1
                    Case "Dy/Fy/Shear-Y"
                        comp = 2
                    Case "Dz/Fz/Shear-Z"
                        comp = 3
                    Case "Rx/Mx/Torsion"
                        comp = 4
                    Case "Ry/My/Moment-Y"
                        comp = 5
                    Case "Rz/Mz/Moment-Z"
                        comp = 6
                End Select

11:
                ' Any type other than Min, including Both, keeps the first-half index; Both later
                ' also writes the comp+6 row. For example, Dy/Fy/Shear-Y with Min gives comp=8.
                If (t2 = "Min") Then comp = comp + 6

                ' A result kind that matches none of the cases writes nothing, and the row is
                ' simply passed over.
                Select Case value1

                    Case "Displacement"
                        b = oXl.Sheets(Sheet2).Range("SDPDISP").Row
                        d = oXl.Sheets(Sheet2).Range("SDPDISP").Column
                        ' An empty group stops the whole run rather than skipping the row. The
                        ' message is also appended to the status box on Start.
                        If (groupnode(supcom, 0) = 0) Then
                            MsgBox("Nodes in Group No. " & supcom & " does not Exist which is used in row no " & y + k & ".....Re-Check.....")
                            Start.txbStatus.AppendText(Environment.NewLine & "Nodes in Group No. " & supcom & " does not Exist which is used in row no " & y + k & ".....Re-Check.....")
                            Exit Sub
                        End If

                        If (smin < 1001) Then
                            ' Rows are written load case by load case, each listing every node of
                            ' the group. flag rises once per node, so each row holds one node and
                            ' one case.
                            For p = smul To smin
                                For q = 1 To groupnode(supcom, 0)
                                    j = groupnode(supcom, q)
                                    ' Column d gets the node/number-name label. Column d+1 stays
                                    ' empty for load cases, and columns d+2 to d+7 receive the six
                                    ' components.
                                    oXl.Sheets(Sheet2).Cells(b + flag, d).Value = renode(j) & "/" & p & "-" & loadcasenames(p)

                                    For t = 1 To 6
                                        oXl.Sheets(Sheet2).Cells(b + flag, d + t + 1).Value = displacements(j, t, p)
                                        ' A magnitude above 1000 is treated as a sign of
                                        ' instability. instablecase keeps the last reported
                                        ' number, so the message appears once while p stays the
                                        ' same rather than once for each node and component.
                                        If (Math.Abs(displacements(j, t, p)) > 1000 And instablecase <> p) Then
                                            MsgBox("Structure is instable for Loadcase No." & p)
                                            instablecase = p
                                        End If
                                    Next
                                    flag = flag + 1
                                Next

                            Next
                        Else
                            For p = smul To smin
                                ' combinvindex turns the user-facing combination number into the
                                ' storage index used by combname and the combination result
                                ' arrays.
                                conseq = combinvindex(p)
                                For q = 1 To groupnode(supcom, 0)
                                    j = groupnode(supcom, q)
                                    oXl.Sheets(Sheet2).Cells(b + flag, d).Value = renode(j) & "/" & p & "-" & combname(conseq)
                                    ' Column d+1 names the extreme this row shows, taken from
                                    ' maxmindisp(comp).
                                    oXl.Sheets(Sheet2).Cells(b + flag, d + 1).Value = maxmindisp(comp)
                                    For t = 1 To 6
                                        oXl.Sheets(Sheet2).Cells(b + flag, d + t + 1).Value = combdisplacements(j, t, comp, conseq)
                                        If (Math.Abs(combdisplacements(j, t, comp, conseq)) > 1000 And instablecase <> p) Then
                                            MsgBox("Structure is instable for Loadcase No." & p)
                                            instablecase = p
                                        End If
                                    Next
                                    flag = flag + 1
                                    ' With Both, a second row for the same node holds the comp+6
                                    ' partner, so each node takes two consecutive rows.
                                    If (t2 = "Both") Then
                                        oXl.Sheets(Sheet2).Cells(b + flag, d).Value = renode(j) & "/" & p & "-" & combname(conseq)
                                        oXl.Sheets(Sheet2).Cells(b + flag, d + 1).Value = maxmindisp(comp + 6)
                                        For t = 1 To 6
                                            oXl.Sheets(Sheet2).Cells(b + flag, d + t + 1).Value = combdisplacements(j, t, comp + 6, conseq)
                                            If (Math.Abs(combdisplacements(j, t, comp + 6, conseq)) > 1000 And instablecase <> p) Then
                                                MsgBox("Structure is instable for Loadcase No." & p)
                                                instablecase = p
                                            End If
                                        Next
                                        flag = flag + 1
                                    End If
                                Next

                            Next
                        End If
                    Case "Member Forces"
                        b = oXl.Sheets(Sheet2).Range("SDPFORCES").Row
                        d = oXl.Sheets(Sheet2).Range("SDPFORCES").Column
                        If (groupelem(supcom, 0) = 0) Then
                            MsgBox("Member Group does not Exist which is used in row no " & y + k & ".....Re-Check.....")
                            Start.txbStatus.AppendText(Environment.NewLine & "Members in Group No. " & supcom & " does not Exist which is used in row no " & y + k & ".....Re-Check.....")
                            Exit Sub
                        End If

                        If (smin < 1001) Then
                            For p = smul To smin
                                For q = 1 To groupelem(supcom, 0)
                                    j = groupelem(supcom, q)
                                    ' breakedelempart lists the parts a member was split into,
                                    ' with entry 0 as the count. ab3 is the first part and ab4 the
                                    ' last, so the two rows report end 1 of the first part and end
                                    ' 2 of the last part. For a member with 3 parts, ab4 =
                                    ' breakedelempart(j, 3).
                                    ab3 = breakedelempart(j, 1)
                                    ab4 = breakedelempart(j, breakedelempart(j, 0))
                                    ' Each member takes a pair of rows, the first at b+2(m-1)+1
                                    ' and the second just below it. With m=1 the pair is rows b+1
                                    ' and b+2; with m=2 it is rows b+3 and b+4. Each label ends
                                    ' with that end's node, found through element and renode.
                                    oXl.Sheets(Sheet2).Cells(b + 2 * (m - 1) + 1, d).Value = reelement(j) & "/" & p & "-" & loadcasenames(p) & "/" & renode(element(ab3, 1))
                                    oXl.Sheets(Sheet2).Cells(b + 2 * (m - 1) + 1 + 1, d).Value = reelement(j) & "/" & p & "-" & loadcasenames(p) & "/" & renode(element(ab4, 2))

                                    For t = 1 To 6
                                        oXl.Sheets(Sheet2).Cells(b + 2 * (m - 1) + 1 + 0, d + t + 1).Value = finalforce(ab3, 1, t, p)

                                        oXl.Sheets(Sheet2).Cells(b + 2 * (m - 1) + 1 + 1, d + t + 1).Value = finalforce(ab4, 2, t, p)
                                    Next
                                    m = m + 1
                                Next
                            Next
                        Else
                            For p = smul To smin
                                conseq = combinvindex(p)
                                For q = 1 To groupelem(supcom, 0)
                                    j = groupelem(supcom, q)
                                    ab3 = breakedelempart(j, 1)
                                    ab4 = breakedelempart(j, breakedelempart(j, 0))
                                    oXl.Sheets(Sheet2).Cells(b + 2 * (m - 1) + 1, d).Value = reelement(j) & "/" & p & "-" & combname(conseq) & "/" & renode(element(ab3, 1))
                                    oXl.Sheets(Sheet2).Cells(b + 2 * (m - 1) + 1 + 1, d).Value = reelement(j) & "/" & p & "-" & combname(conseq) & "/" & renode(element(ab4, 2))
                                    ' Both rows of the pair carry the same extreme name, taken
                                    ' from maxminname(comp).
                                    oXl.Sheets(Sheet2).Cells(b + 2 * (m - 1) + 1 + 0, d + 1).Value = maxminname(comp)
                                    oXl.Sheets(Sheet2).Cells(b + 2 * (m - 1) + 1 + 1, d + 1).Value = maxminname(comp)
                                    For t = 1 To 6
                                        oXl.Sheets(Sheet2).Cells(b + 2 * (m - 1) + 1 + 0, d + 1 + t).Value = combforces(ab3, 1, t, comp, conseq)
                                        oXl.Sheets(Sheet2).Cells(b + 2 * (m - 1) + 1 + 1, d + 1 + t).Value = combforces(ab4, 2, t, comp, conseq)
                                    Next

                                    m = m + 1
                                    ' Both writes a second pair after m has been advanced, so the
                                    ' comp+6 pair sits directly under the first pair.
                                    If (t2 = "Both") Then
                                        oXl.Sheets(Sheet2).Cells(b + 2 * (m - 1) + 1, d).Value = reelement(j) & "/" & p & "-" & combname(conseq) & "/" & renode(element(ab3, 1))
                                        oXl.Sheets(Sheet2).Cells(b + 2 * (m - 1) + 1 + 1, d).Value = reelement(j) & "/" & p & "-" & combname(conseq) & "/" & renode(element(ab4, 2))
                                        oXl.Sheets(Sheet2).Cells(b + 2 * (m - 1) + 1 + 0, d + 1).Value = maxminname(comp + 6)
                                        oXl.Sheets(Sheet2).Cells(b + 2 * (m - 1) + 1 + 1, d + 1).Value = maxminname(comp + 6)
                                        For t = 1 To 6
                                            oXl.Sheets(Sheet2).Cells(b + 2 * (m - 1) + 1 + 0, d + 1 + t).Value = combforces(ab3, 1, t, comp + 6, conseq)
                                            oXl.Sheets(Sheet2).Cells(b + 2 * (m - 1) + 1 + 1, d + 1 + t).Value = combforces(ab4, 2, t, comp + 6, conseq)
                                        Next

                                        m = m + 1
                                    End If
                                Next
                            Next
                        End If
                    Case "Elastic Link Forces"
                        b = oXl.Sheets(Sheet2).Range("SDPLinkForces").Row
                        d = oXl.Sheets(Sheet2).Range("SDPLinkForces").Column
                        If (grouplink(supcom, 0) = 0) Then
                            MsgBox("Links Group does not Exist which is used in row no " & y + k & ".....Re-Check.....")
                            Start.txbStatus.AppendText(Environment.NewLine & "Links Group No. " & supcom & " does not Exist which is used in row no " & y + k & ".....Re-Check.....")
                            Exit Sub
                        End If
                        If (smin < 1001) Then
                            For p = smul To smin
                                For q = 1 To grouplink(supcom, 0)
                                    j = grouplink(supcom, q)
                                    ab3 = j
                                    ' Only links whose type is Elastic are written. Other links in
                                    ' the group are passed over without taking a row, so l counts
                                    ' written links only.
                                    If (linktype(j) = "Elastic") Then
                                        ' Unlike the other labels, the link label starts with
                                        ' linknode(j, 0) as stored, without renode. The two rows
                                        ' end with the renumbered nodes at link ends 1 and 2.
                                        oXl.Sheets(Sheet2).Cells(b + 2 * (l - 1) + 1, d).Value = linknode(j, 0) & "/" & p & "-" & loadcasenames(p) & "/" & renode(linknode(ab3, 1))
                                        oXl.Sheets(Sheet2).Cells(b + 2 * (l - 1) + 1 + 1, d).Value = linknode(j, 0) & "/" & p & "-" & loadcasenames(p) & "/" & renode(linknode(ab3, 2))
                                        For t = 1 To 6
                                            oXl.Sheets(Sheet2).Cells(b + 2 * (l - 1) + 1 + 0, d + t + 1).Value = finalforcelink(ab3, 1, t, p)
                                            oXl.Sheets(Sheet2).Cells(b + 2 * (l - 1) + 1 + 1, d + t + 1).Value = finalforcelink(ab3, 2, t, p)
                                        Next
                                        l = l + 1
                                    End If
                                Next
                            Next
                        Else
                            For p = smul To smin
                                conseq = combinvindex(p)
                                For q = 1 To grouplink(supcom, 0)
                                    j = grouplink(supcom, q)
                                    ab3 = j
                                    If (linktype(j) = "Elastic") Then
                                        oXl.Sheets(Sheet2).Cells(b + 2 * (l - 1) + 1, d).Value = linknode(j, 0) & "/" & p & "-" & combname(conseq) & "/" & renode(linknode(ab3, 1))
                                        oXl.Sheets(Sheet2).Cells(b + 2 * (l - 1) + 1 + 1, d).Value = linknode(j, 0) & "/" & p & "-" & combname(conseq) & "/" & renode(linknode(ab3, 2))
                                        oXl.Sheets(Sheet2).Cells(b + 2 * (l - 1) + 1 + 0, d + 1).Value = maxminname(comp)
                                        oXl.Sheets(Sheet2).Cells(b + 2 * (l - 1) + 1 + 1, d + 1).Value = maxminname(comp)
                                        For t = 1 To 6
                                            oXl.Sheets(Sheet2).Cells(b + 2 * (l - 1) + 1 + 0, d + 1 + t).Value = combforcelink(ab3, 1, t, comp, conseq)
                                            oXl.Sheets(Sheet2).Cells(b + 2 * (l - 1) + 1 + 1, d + 1 + t).Value = combforcelink(ab3, 2, t, comp, conseq)
                                        Next
                                        l = l + 1
                                    End If
                                    ' The Both pair is written after l has advanced, so it lands
                                    ' directly under the first pair for the same link.
                                    If (t2 = "Both") Then
                                        If (linktype(j) = "Elastic") Then
                                            oXl.Sheets(Sheet2).Cells(b + 2 * (l - 1) + 1, d).Value = linknode(j, 0) & "/" & p & "-" & combname(conseq) & "/" & renode(linknode(ab3, 1))
                                            oXl.Sheets(Sheet2).Cells(b + 2 * (l - 1) + 1 + 1, d).Value = linknode(j, 0) & "/" & p & "-" & combname(conseq) & "/" & renode(linknode(ab3, 2))
                                            oXl.Sheets(Sheet2).Cells(b + 2 * (l - 1) + 1 + 0, d + 1).Value = maxminname(comp + 6)
                                            oXl.Sheets(Sheet2).Cells(b + 2 * (l - 1) + 1 + 1, d + 1).Value = maxminname(comp + 6)
                                            For t = 1 To 6
                                                oXl.Sheets(Sheet2).Cells(b + 2 * (l - 1) + 1 + 0, d + 1 + t).Value = combforcelink(ab3, 1, t, comp + 6, conseq)
                                                oXl.Sheets(Sheet2).Cells(b + 2 * (l - 1) + 1 + 1, d + 1 + t).Value = combforcelink(ab3, 2, t, comp + 6, conseq)
                                            Next
                                            l = l + 1
                                        End If
                                    End If
                                Next
                            Next
                        End If

                    Case "Reaction"
                        b = oXl.Sheets(Sheet2).Range("SDPReaction").Row
                        d = oXl.Sheets(Sheet2).Range("SDPReaction").Column
                        If (groupnode(supcom, 0) = 0) Then
                            MsgBox("Nodes in Group No. " & supcom & " does not Exist which is used in row no " & y + k & ".....Re-Check.....")
                            Start.txbStatus.AppendText(Environment.NewLine & "Nodes in Group No. " & supcom & " does not Exist which is used in row no " & y + k & ".....Re-Check.....")
                            Exit Sub
                        End If
                        If (smin < 1001) Then
                            For p = smul To smin
                                For q = 1 To groupnode(supcom, 0)
                                    j = groupnode(supcom, q)
                                    ' Reactions exist only at supports, so each group node is
                                    ' compared against every entry of supportnode, mapped through
                                    ' exnode. Results are indexed by support position s, not by
                                    ' node number.
                                    s = 1
                                    ' supportnode must end with a 0 entry, since that is the only
                                    ' thing that stops this scan.
                                    Do While (supportnode(s) <> 0)
                                        If (j = exnode(supportnode(s))) Then
                                            oXl.Sheets(Sheet2).Cells(b + a, d).Value = renode(j) & "/" & p & "-" & loadcasenames(p)

                                            For t = 1 To 6
                                                oXl.Sheets(Sheet2).Cells(b + a, d + t + 1).Value = reaction(s, t, p)
                                            Next
                                            ' A group node that matches no support writes nothing
                                            ' and takes no row.
                                            a = a + 1
                                        End If
                                        s = s + 1
                                    Loop
                                Next
                            Next
                        Else

                            For p = smul To smin
                                conseq = combinvindex(p)
                                For q = 1 To groupnode(supcom, 0)
                                    j = groupnode(supcom, q)

                                    s = 1
                                    Do While (supportnode(s) <> 0)
                                        If (j = exnode(supportnode(s))) Then
                                            oXl.Sheets(Sheet2).Cells(b + a, d).Value = renode(j) & "/" & p & "-" & combname(conseq)
                                            oXl.Sheets(Sheet2).Cells(b + a, d + 1).Value = maxminreac(comp)
                                            For t = 1 To 6
                                                oXl.Sheets(Sheet2).Cells(b + a, d + t + 1).Value = combreaction(s, t, comp, conseq)
                                            Next
                                            a = a + 1
                                        End If
                                        ' With Both, the comp+6 row follows the first row for the
                                        ' same support, before s advances.
                                        If (t2 = "Both") Then
                                            If (j = exnode(supportnode(s))) Then
                                                oXl.Sheets(Sheet2).Cells(b + a, d).Value = renode(j) & "/" & p & "-" & combname(conseq)
                                                oXl.Sheets(Sheet2).Cells(b + a, d + 1).Value = maxminreac(comp + 6)
                                                For t = 1 To 6
                                                    oXl.Sheets(Sheet2).Cells(b + a, d + t + 1).Value = combreaction(s, t, comp + 6, conseq)
                                                Next
                                                a = a + 1
                                            End If
                                        End If
                                        s = s + 1
                                    Loop
                                Next
                            Next
                        End If
                End Select

                ' k advances in both branches, so each table row is read once and the next
                ' result-kind cell is fetched for the loop test.
                k = k + 1
                value1 = oXl.Sheets(Sheet1).Cells(y + k, x + 1).Value
            Else
                k = k + 1
                value1 = oXl.Sheets(Sheet1).Cells(y + k, x + 1).Value
            End If
        Loop

    End Sub

End Class
