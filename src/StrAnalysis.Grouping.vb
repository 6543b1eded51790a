' Reads a grouping table from worksheet Sheet1, starting on the row below the named range
' "SDPGrouping", and fills the class's group arrays from it. Each row holds a group number, a
' name, a kind ("Node", "Member" or "Link") and then pairs of start and end indexes. Each index k
' in a range is looked up in exnode, exelement or linkid, and the ID found is added to the group's
' row of groupnode, groupelem or grouplink. Those lookup arrays are read here, not filled, so zero
' entries add nothing.
Imports Microsoft.Office.Interop

Partial Public Class StrAnalysis
    Inherits System.Windows.Forms.Form

    '////////////////////////////////////////////////////////////////////////////////////////////////
    Sub grouping()
        Dim irow As Integer = oXl.Sheets(Sheet1).Range("SDPGrouping").Row
        Dim icol As Integer = oXl.Sheets(Sheet1).Range("SDPGrouping").Column
        Dim icnt As Integer
        Dim i, j, check As Integer
        Dim ist As String
        Dim ibk As Integer

        icnt = 1
        ' The first column holds the group number, and the loop stops at the first row where that
        ' cell is blank or zero, because a blank cell converts to 0.
        ibk = oXl.Sheets(Sheet1).Cells(irow + icnt, icol).Value
        Do While ibk <> 0

            ' The group number is used directly as the first index of groupname and of the group
            ' arrays.
            groupname(ibk) = oXl.Sheets(Sheet1).Cells(irow + icnt, icol + 1).Value
            ist = oXl.Sheets(Sheet1).Cells(irow + icnt, icol + 2).Value

            ' Any kind text other than the three listed stores only the row's name.
            Select Case ist
                Case "Node"

                    ' i picks the current pair, whose start is at column icol+2+i and whose end is
                    ' in the next column; j is the next free slot, because slot 0 holds the count.
                    i = 1
                    j = 1
                    Dim st As Integer
                    Dim en As Integer
                    st = oXl.Sheets(Sheet1).Cells(irow + icnt, icol + 2 + i).Value
                    en = oXl.Sheets(Sheet1).Cells(irow + icnt, icol + 2 + i + 1).Value
                    ' A blank end cell means a single index: for example, a start of 7 with a
                    ' blank end gives k = 7 only.
                    If en = 0 Then
                        en = st
                    End If
                    Do Until st = 0
                        For k As Integer = st To en
                            check = 0
                            ' New IDs are checked only against the entries already counted in slot
                            ' 0, and zero IDs are skipped.
                            For m As Integer = 1 To groupnode(ibk, 0)
                                If exnode(k) = groupnode(ibk, m) Then check = 1
                            Next
                            If check = 0 And exnode(k) <> 0 Then
                                groupnode(ibk, j) = exnode(k)
                                j = j + 1
                            End If
                        Next
                        ' The count is written after each pair, so the duplicate check for the
                        ' next pair sees these entries.
                        groupnode(ibk, 0) = j - 1
                        ' Each step moves two columns, to icol+5/icol+6 and so on, and the loop
                        ' ends at the first blank start cell.
                        i = i + 2
                        st = oXl.Sheets(Sheet1).Cells(irow + icnt, icol + 2 + i).Value
                        en = oXl.Sheets(Sheet1).Cells(irow + icnt, icol + 2 + i + 1).Value
                        If en = 0 Then
                            en = st
                        End If
                    Loop

                ' Members use the same pair scan as nodes, looking up exelement and filling
                ' groupelem.
                Case "Member"

                    i = 1
                    j = 1
                    Dim st As Integer
                    Dim en As Integer
                    st = oXl.Sheets(Sheet1).Cells(irow + icnt, icol + 2 + i).Value
                    en = oXl.Sheets(Sheet1).Cells(irow + icnt, icol + 2 + i + 1).Value
                    If en = 0 Then
                        en = st
                    End If
                    Do Until st = 0
                        For k As Integer = st To en
                            check = 0
                            For m As Integer = 1 To groupelem(ibk, 0)
                                If exelement(k) = groupelem(ibk, m) Then check = 1
                            Next
                            If check = 0 And exelement(k) <> 0 Then
                                groupelem(ibk, j) = exelement(k)
                                j = j + 1
                            End If
                        Next
                        groupelem(ibk, 0) = j - 1
                        i = i + 2
                        st = oXl.Sheets(Sheet1).Cells(irow + icnt, icol + 2 + i).Value
                        en = oXl.Sheets(Sheet1).Cells(irow + icnt, icol + 2 + i + 1).Value
                        If en = 0 Then
                            en = st
                        End If
                    Loop

                ' Links use the same pair scan, looking up linkid and filling grouplink.
                Case "Link"

                    i = 1
                    j = 1
                    Dim st As Integer
                    Dim en As Integer
                    st = oXl.Sheets(Sheet1).Cells(irow + icnt, icol + 2 + i).Value
                    en = oXl.Sheets(Sheet1).Cells(irow + icnt, icol + 2 + i + 1).Value
                    If en = 0 Then
                        en = st
                    End If
                    Do Until st = 0
                        For k As Integer = st To en
                            check = 0
                            For m As Integer = 1 To grouplink(ibk, 0)
                                If linkid(k) = grouplink(ibk, m) Then check = 1
                            Next
                            If check = 0 And linkid(k) <> 0 Then
                                grouplink(ibk, j) = linkid(k)
                                j = j + 1
                            End If
                        Next
                        grouplink(ibk, 0) = j - 1
                        i = i + 2
                        st = oXl.Sheets(Sheet1).Cells(irow + icnt, icol + 2 + i).Value
                        en = oXl.Sheets(Sheet1).Cells(irow + icnt, icol + 2 + i + 1).Value
                        If en = 0 Then
                            en = st
                        End If
                    Loop

            End Select

            icnt = icnt + 1
            ibk = oXl.Sheets(Sheet1).Cells(irow + icnt, icol).Value
        Loop


    End Sub

End Class
