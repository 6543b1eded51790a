' Reads element loads row by row from the worksheet block anchored at the named range SDPELEMLOAD
' and turns them into fixed-end forces. Each row's load is applied to every member of a group, and
' each member to every part it has been broken into, with the load clipped to the span of that
' part. Per-part work goes to the FEF* routines. Once all rows are read, transformLocaltoGlobal
' runs and FEFglobal is added into the nodal FEF array for each load case, followed by
' transformGlobaltoLocal.
Imports System.Math
Imports Excel = Microsoft.Office.Interop.Excel


Partial Public Class StrAnalysis
    Inherits Form

    Public Sub FEFElemloadmatrix()
        Dim Ldtype As String
        Dim wx1(6) As Double
        Dim wx1_(6), wx2_(6) As Double
        Dim i, j, n, lc, k As Integer
        Dim lx1, lx2 As Double
        Dim lxa, lxb As Double
        Dim wx(6) As Double
        Dim Directt As String
        ' Self-weight factors for the three global directions; they reuse the same columns as
        ' wx(1..3) on other load types.
        Dim wb(3) As Integer
        Dim m, ss, lph, lph2 As Integer
        Dim ax, b As Double

        Dim lx22 As Integer
        ' The anchor cell's row and column fix every offset below: load case at lx23, skip marker
        ' at lx23-1, group at lx23+2, type at lx23+4, direction at lx23+5, positions at lx23+6 and
        ' lx23+7, intensities from lx23+8.
        lx22 = oXl.Sheets(Sheet1).Range("SDPELEMLOAD").Row
        Dim lx23 As Integer
        lx23 = oXl.Sheets(Sheet1).Range("SDPELEMLOAD").Column


        i = 1
        lc = oXl.Sheets(Sheet3).Cells(lx22 + i, lx23).Value
        ' Reading stops at the first row whose load-case cell is 0 or blank, so the block must
        ' have no gaps.
        Do While lc <> 0

            ' Rows marked "#" are skipped, but i still advances past them at the bottom of the
            ' loop.
            If oXl.Sheets(Sheet3).Cells(lx22 + i, lx23 - 1).Value <> "#" Then
                n = oXl.Sheets(Sheet1).Cells(lx22 + i, lx23 + 2).Value
                ' groupelem(n, 0) holds the member count of group n. An empty group only gets a
                ' status message, and the For loop below then runs zero times.
                If groupelem(n, 0) = 0 Then
                    Start.txbStatus.AppendText(Environment.NewLine & "Members in Group No. " & n & " does not Exist which is used in row no " & (lx22 + i) & ".....Re-Check.....")
                End If
                ' Maxloadcase bounds the assembly loop at the end, so it must cover every case
                ' read.
                Maxloadcase = Max(Maxloadcase, lc)
                Ldtype = oXl.Sheets(Sheet3).Cells(lx22 + i, lx23 + 4).Value

                If Ldtype = "Self Weight" Then
                    wb(1) = oXl.Sheets(Sheet3).Cells(lx22 + i, lx23 - 1 + 9).Value
                    wb(2) = oXl.Sheets(Sheet3).Cells(lx22 + i, lx23 - 1 + 10).Value
                    wb(3) = oXl.Sheets(Sheet3).Cells(lx22 + i, lx23 - 1 + 11).Value
                Else
                    Directt = oXl.Sheets(Sheet3).Cells(lx22 + i, lx23 - 1 + 6).Value
                    ' lx1 and lx2 are start and end positions given as fractions of the whole,
                    ' unbroken member.
                    lx1 = oXl.Sheets(Sheet3).Cells(lx22 + i, lx23 - 1 + 7).Value
                    lx2 = oXl.Sheets(Sheet3).Cells(lx22 + i, lx23 - 1 + 8).Value
                    wx(1) = oXl.Sheets(Sheet3).Cells(lx22 + i, lx23 - 1 + 9).Value
                    wx(2) = oXl.Sheets(Sheet3).Cells(lx22 + i, lx23 - 1 + 10).Value
                    wx(3) = oXl.Sheets(Sheet3).Cells(lx22 + i, lx23 - 1 + 11).Value
                    wx(4) = oXl.Sheets(Sheet3).Cells(lx22 + i, lx23 - 1 + 12).Value
                    wx(5) = oXl.Sheets(Sheet3).Cells(lx22 + i, lx23 - 1 + 13).Value
                    wx(6) = oXl.Sheets(Sheet3).Cells(lx22 + i, lx23 - 1 + 14).Value
                    If Ldtype = "Varying Load" Then
                        wx1(1) = oXl.Sheets(Sheet3).Cells(lx22 + i, lx23 - 1 + 15).Value
                        wx1(2) = oXl.Sheets(Sheet3).Cells(lx22 + i, lx23 - 1 + 16).Value
                        wx1(3) = oXl.Sheets(Sheet3).Cells(lx22 + i, lx23 - 1 + 17).Value
                        wx1(4) = oXl.Sheets(Sheet3).Cells(lx22 + i, lx23 - 1 + 18).Value
                        wx1(5) = oXl.Sheets(Sheet3).Cells(lx22 + i, lx23 - 1 + 19).Value
                        wx1(6) = oXl.Sheets(Sheet3).Cells(lx22 + i, lx23 - 1 + 20).Value
                    End If
                End If

                ' groupelem(n, 1..count) holds the member numbers; breakedelempart(j, m) lists the
                ' parts of member j from m = 1 until a 0 entry.
                For ss = 1 To groupelem(n, 0)
                    j = groupelem(n, ss)
                    Dim la As Integer
                    m = 1
                    la = breakedelempart(j, m)
                    Do While la <> 0

                        Select Case Ldtype
                            Case "Self Weight"
                                lph = breakedelempart(j, m)
                                ' Intensity at each part end is factor × A(part, 1) or A(part, 2)
                                ' × den(part). It is applied as a varying load over the full part
                                ' length, 0 to l(part), in Global direction.
                                wx1_(1) = wb(1) * A(lph, 1) * den(lph)
                                wx1_(2) = wb(2) * A(lph, 1) * den(lph)
                                wx1_(3) = wb(3) * A(lph, 1) * den(lph)
                                wx2_(1) = wb(1) * A(lph, 2) * den(lph)
                                wx2_(2) = wb(2) * A(lph, 2) * den(lph)
                                wx2_(3) = wb(3) * A(lph, 2) * den(lph)
                                wx1_(4) = 0
                                wx1_(5) = 0
                                wx1_(6) = 0
                                wx2_(4) = 0
                                wx2_(5) = 0
                                wx2_(6) = 0
                                Directt = "Global"
                                ax = 0
                                b = l(lph)

                                FEFvaryload(lc, wx1_(1), wx1_(2), wx1_(3), wx1_(4), wx1_(5), wx1_(6), wx2_(1), wx2_(2), wx2_(3), wx2_(4), wx2_(5), wx2_(6), lph, Directt, ax, b)


                            Case "Point Load"
                                lph = breakedelempart(j, m)
                                ' breakedelempart(j, 0) is used as the part count, so lxa is the
                                ' distance along the whole member, and part m covers [(m-1)·l,
                                ' m·l). Example: 4 parts of l = 2.5 with lx1 = 0.5 give lxa = 5,
                                ' which lands in part 3 at local position 0.
                                lxa = lx1 * l(lph) * breakedelempart(j, 0)
                                ' Only the part that contains the point receives the load; the
                                ' local position passed on is lxa minus the start of that part.
                                If lxa < m * l(lph) And lxa >= (m - 1) * l(lph) Then
                                    lph = breakedelempart(j, m)
                                    ' Force components (1 to 3) and moment components (4 to 6) go
                                    ' to separate routines, each called only when its group is
                                    ' nonzero.
                                    If wx(1) <> 0 Or wx(2) <> 0 Or wx(3) <> 0 Then
                                        FEFPointload(lc, wx(1), wx(2), wx(3), wx(4), wx(5), wx(6), lph, lxa - (m - 1) * l(lph), Directt)
                                    End If
                                    If wx(4) <> 0 Or wx(5) <> 0 Or wx(6) <> 0 Then
                                        FEFPointMom(lc, wx(1), wx(2), wx(3), wx(4), wx(5), wx(6), lph, lxa - (m - 1) * l(lph), Directt)
                                    End If
                                End If

                            Case "Uniform Load"
                                lph = breakedelempart(j, m)
                                ' ax and b are reset for each part so that a part matching no
                                ' branch keeps b = 0 and is skipped.
                                ax = 0
                                b = 0
                                lxa = lx1 * l(lph) * breakedelempart(j, 0)
                                ' An end position of 0, or one not past the start, means the load
                                ' runs to the far end of the member.
                                If lx2 = 0 Or lx2 <= lx1 Then
                                    lxb = 1 * l(lph) * breakedelempart(j, 0)
                                Else
                                    lxb = lx2 * l(lph) * breakedelempart(j, 0)
                                End If

                                ' Clips [lxa, lxb] to this part. Example with 4 parts of 2.5, lxa
                                ' = 3, lxb = 7: part 1 gives b = 0, part 2 gives ax = 0.5, b =
                                ' 2.5, part 3 gives ax = 0, b = 2, and part 4 gives b = -0.5.
                                If lxa > m * l(lph) Then
                                    ax = 0
                                    b = 0
                                ElseIf (lxa < m * l(lph) And lxa >= (m - 1) * l(lph)) And lxb < m * l(lph) Then
                                    ax = lxa - (m - 1) * l(lph)
                                    b = lxb - (m - 1) * l(lph)
                                ElseIf (lxa < m * l(lph) And lxa >= (m - 1) * l(lph)) And lxb >= m * l(lph) Then
                                    ax = lxa - (m - 1) * l(lph)
                                    b = l(lph)
                                ElseIf (lxa < (m - 1) * l(lph)) And lxb >= m * l(lph) Then
                                    ax = 0
                                    b = l(lph)
                                ElseIf (lxa < (m - 1) * l(lph)) And lxb < m * l(lph) Then
                                    ax = 0
                                    b = lxb - (m - 1) * l(lph)
                                End If

                                ' The b > 0 test drops parts wholly before or after the loaded
                                ' stretch, such as part 4 in the example above.
                                If b > 0 Then
                                    If wx(1) <> 0 Or wx(2) <> 0 Or wx(3) <> 0 Then
                                        Call FEFUDL(lc, wx(1), wx(2), wx(3), wx(4), wx(5), wx(6), lph, Directt, ax, b)
                                    End If
                                    If wx(4) <> 0 Or wx(5) <> 0 Or wx(6) <> 0 Then
                                        Call FEFUniMom(lc, wx(1), wx(2), wx(3), wx(4), wx(5), wx(6), lph, Directt, ax, b)
                                    End If
                                End If

                            Case "Varying Load"
                                lph = breakedelempart(j, m)
                                ax = 0
                                b = 0
                                ' Same clipping as the uniform case. The end intensities of each
                                ' part are also interpolated linearly from wx at lxa to wx1 at
                                ' lxb.
                                lxa = lx1 * l(lph) * breakedelempart(j, 0)
                                If lx2 = 0 Or lx2 <= lx1 Then
                                    lxb = 1 * l(lph) * breakedelempart(j, 0)
                                Else
                                    lxb = lx2 * l(lph) * breakedelempart(j, 0)
                                End If
                                If lxa > m * l(lph) Then
                                    ax = 0
                                    b = 0
                                ElseIf (lxa < m * l(lph) And lxa >= (m - 1) * l(lph)) And lxb < m * l(lph) Then
                                    ax = lxa - (m - 1) * l(lph)
                                    b = lxb - (m - 1) * l(lph)
                                    ' The load lies wholly inside this part, so the given start
                                    ' and end intensities are used unchanged.
                                    For k = 1 To 6
                                        wx1_(k) = wx(k)
                                        wx2_(k) = wx1(k)
                                    Next k
                                ElseIf (lxa < m * l(lph) And lxa >= (m - 1) * l(lph)) And lxb >= m * l(lph) Then
                                    ax = lxa - (m - 1) * l(lph)
                                    b = l(lph)
                                    For k = 1 To 6
                                        wx1_(k) = wx(k)
                                        ' The slope per unit length is (wx1 - wx)/(lxb - lxa), and
                                        ' the end value is the start value plus slope × (b - ax).
                                        ' Example: lxa = 3, lxb = 7, wx = 0, wx1 = 8 give a slope
                                        ' of 2. Part 2 then runs from 0 at ax = 0.5 to 4 at b =
                                        ' 2.5.
                                        wx2_(k) = (wx1(k) - wx(k)) / (lxb - lxa) * (b - ax) + wx(k)
                                    Next k
                                ElseIf (lxa < (m - 1) * l(lph)) And lxb >= m * l(lph) Then
                                    ax = 0
                                    b = l(lph)
                                    For k = 1 To 6
                                        ' The intensity at this part's start, (m-1)·l, comes from
                                        ' the distance past lxa. In the example, part 3 starts at
                                        ' 2 × (5 - 3) = 4 and, with b = 2, ends at 8.
                                        wx1_(k) = (wx1(k) - wx(k)) / (lxb - lxa) * ((m - 1) * l(lph) - lxa) + wx(k)
                                        wx2_(k) = (wx1(k) - wx(k)) / (lxb - lxa) * (b - ax) + wx1_(k)
                                    Next k
                                ElseIf (lxa < (m - 1) * l(lph)) And lxb < m * l(lph) Then
                                    ax = 0
                                    b = lxb - (m - 1) * l(lph)
                                    For k = 1 To 6
                                        wx1_(k) = (wx1(k) - wx(k)) / (lxb - lxa) * ((m - 1) * l(lph) - lxa) + wx(k)
                                        wx2_(k) = (wx1(k) - wx(k)) / (lxb - lxa) * (b - ax) + wx1_(k)
                                    Next k
                                End If

                                ' As for point loads, force and moment components are sent
                                ' separately and only when nonzero at either end.
                                If b > 0 Then
                                    If wx1_(1) <> 0 Or wx1_(2) <> 0 Or wx1_(3) <> 0 Or wx2_(1) <> 0 Or wx2_(2) <> 0 Or wx2_(3) <> 0 Then
                                        Call FEFvaryload(lc, wx1_(1), wx1_(2), wx1_(3), wx1_(4), wx1_(5), wx1_(6), wx2_(1), wx2_(2), wx2_(3), wx2_(4), wx2_(5), wx2_(6), lph, Directt, ax, b)
                                    End If
                                    If wx1_(4) <> 0 Or wx1_(5) <> 0 Or wx1_(6) <> 0 Or wx2_(4) <> 0 Or wx2_(5) <> 0 Or wx2_(6) <> 0 Then
                                        Call FEFvarymom(lc, wx1_(1), wx1_(2), wx1_(3), wx1_(4), wx1_(5), wx1_(6), wx2_(1), wx2_(2), wx2_(3), wx2_(4), wx2_(5), wx2_(6), lph, Directt, ax, b)
                                    End If
                                End If
                        End Select


                        m = m + 1
                        la = breakedelempart(j, m)
                    Loop
                Next

            End If
            i = i + 1
            lc = oXl.Sheets(Sheet3).Cells(lx22 + i, lx23).Value
        Loop
        ' Runs after every row has been read and before the assembly loop that reads FEFglobal.
        transformLocaltoGlobal()

        ' FEF is only added to here, so it must start at zero. Each load-case column sums the
        ' contributions of all elements meeting at a node.
        For lc = 1 To Maxloadcase
            For i = 1 To maxelementno
                lph = element(i, 1)
                lph2 = element(i, 2)
                For ss = 1 To 6
                    ' Each node has six rows in FEF: node p uses rows 6(p-1)+1 to 6p, so node 3
                    ' fills rows 13 to 18. Entries 1 to 6 of FEFglobal go to the element's first
                    ' node (element(i, 1)), and entries 7 to 12 to its second (element(i, 2)).
                    FEF(6 * (lph - 1) + ss, lc) = FEF(6 * (lph - 1) + ss, lc) + FEFglobal(i, ss, lc)
                    FEF(6 * (lph2 - 1) + ss, lc) = FEF(6 * (lph2 - 1) + ss, lc) + FEFglobal(i, ss + 6, lc)
                Next ss
            Next i
        Next lc
        ' Called only after FEF is fully assembled for all load cases.
        transformGlobaltoLocal()
    End Sub

End Class
