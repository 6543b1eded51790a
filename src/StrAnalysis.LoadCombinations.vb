Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.VisualBasic.FileIO
Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Window
Imports System.Security.Cryptography
Imports System.Net.Http
Imports System.Numerics
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.VisualStyles.VisualStyleElement


Partial Public Class StrAnalysis
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Reads the combination table from the Excel sheet, then fills combforces, combdisplacements,
    ''' combreaction and combforcelink for every row, in that order. It reads finalforce,
    ''' displacements, reaction and finalforcelink by load case number, so those must already hold
    ''' analysis results. oXl must hold a running Excel instance with the sheet open. Each result
    ''' array has twelve slots per component. An Add row repeats one sum in all of them. An Envelope
    ''' row keeps, in each slot, one governing set of six concurrent values.
    ''' </summary>
    Public Sub combinations()
        ' While the table is read, comb_from counts rows. Later it is reused as the loop index
        ' over combination rows. rowc and colc locate the named header cell, and every other cell
        ' is addressed from it.
        Dim comb_from, comb_to, rowc, colc As Integer

        ' These arrays hold at most 1000 combination rows and 99 entries per row, because a zero
        ' slot must follow the last entry for the loops below to stop. combfactor holds the case
        ' or combination numbers and combnofactor their factors.
        Dim combfactor(1000, 100) As Integer
        ' Factors are held as Single, so a sheet value such as 1.35 is kept as the nearest Single
        ' value before it multiplies the results.
        Dim combnofactor(1000, 100) As Single
        ' Like combfactor, this is indexed by row position, so row r's method, entries and results
        ' all share index r.
        Dim combmethod(1000) As String
        ' While reading, loadfns counts column pairs and entryno counts kept entries. The two
        ' differ once an entry is dropped, which lets the kept entries close up with no zero gap.
        ' In the computation loops, loadfns is reused as the entry index.
        Dim loadcaseno, combcolno, loadfns As Integer
        Dim entryno As Integer
        ' maxcomp is the slot index, 1 to 12, of the result arrays. i walks members first, then
        ' nodes, then support positions, then links.
        Dim i, maxcomp As Integer

        ' Both reads resolve the named range on the sheet given by sheet1. Every cell of the table
        ' is addressed relative to this row and column, so moving the named cell moves the whole
        ' table with it.
        rowc = oXl.Sheets(sheet1).Range("SDPCombination").Row 'Starting row for loadcasesinfo
        colc = oXl.Sheets(sheet1).Range("SDPCombination").Column
        ' Row 1 of the table sits at rowc + 1. comb_from is also the array index for that row in
        ' combindexno, combname and the local arrays.
        comb_from = 1

        ' The table starts one row below the named cell. The first row is read here and each
        ' following row at the end of the loop.
        combindexno(comb_from) = oXl.Sheets(sheet1).Cells(rowc + comb_from, colc).Value
        combname(comb_from) = oXl.Sheets(sheet1).Cells(rowc + comb_from, colc + 1).Value

        ' Reading stops at the first row with index number 0 or an empty name. Rows below it are
        ' not read.
        Do Until combindexno(comb_from) = 0 Or combname(comb_from) = ""
            ' Both counters restart for each row. loadfns = 1 points at the first number column,
            ' colc + 3, and entryno = 1 points at the first slot of combfactor.
            loadfns = 1
            entryno = 1
            ' The method text sits in column colc + 2, between the name and the first number.
            combmethod(comb_from) = oXl.Sheets(sheet1).Cells(rowc + comb_from, colc + 2).Value
            ' Cell values come back as Object and are converted to Integer on assignment. A
            ' fractional number is rounded to even, so 2.5 becomes 2 and 3.5 becomes 4. Text that
            ' is not a number raises a conversion error.
            loadcaseno = oXl.Sheets(sheet1).Cells(rowc + comb_from, colc + 3 + 2 * (loadfns - 1)).Value
            ' References to combinations are resolved through this map from index number to row
            ' position. If an index number repeats, references point to the later row.
            combinvindex(combindexno(comb_from)) = comb_from

            ' A blank or zero number cell ends this row's entries.
            Do Until loadcaseno = 0

                ' The number goes to slot entryno, not to its column position. Any entry dropped
                ' just before is therefore overwritten by this one.
                combfactor(comb_from, entryno) = loadcaseno
                ' Entries run in pairs after the method column: number, then factor. Example:
                ' entry 2 reads its number from colc + 5 and its factor from colc + 6.
                combnofactor(comb_from, entryno) = oXl.Sheets(sheet1).Cells(rowc + comb_from, colc + 2 * (loadfns - 1) + 4).Value
                ' A number up to maximumloadcasenos is used directly as the last index of
                ' finalforce, displacements, reaction and finalforcelink. Numbers above it and
                ' up to 1000 have no results, so they are reported and dropped.
                If loadcaseno > maximumloadcasenos And loadcaseno < 1001 Then
                    ' Each bad entry shows its own modal message, and reading waits until it is
                    ' closed. Example: with maximumloadcasenos 5, an entry of 7 is reported here.
                    ' An entry of 1001 is not caught by this test and goes on to the next one.
                    MsgBox(" Load Case No " & loadcaseno & " used in Combination No " & combindexno(comb_from) & " does not exist.")
                    ' Zeroing both values marks the entry as dropped, so the check before the
                    ' counter moves can tell it from a kept entry.
                    combfactor(comb_from, entryno) = 0
                    combnofactor(comb_from, entryno) = 0.0
                End If

                ' Numbers above 1000 name other combinations by index number. Only an index larger
                ' than the previous row's is reported, so rows must be listed in ascending index
                ' order and may refer only to rows above them. Results are filled row by row, so a
                ' row further down would still hold zeros when read.
                If loadcaseno > 1000 And loadcaseno > combindexno(comb_from - 1) Then
                    ' For the first row, the comparison uses combindexno(0), which this method
                    ' never writes. Example: rows with index 1001 and 1002. In row 1002, an entry
                    ' of 1001 is kept. An entry of 1002 is reported, since a row cannot use
                    ' itself, and so is 1005.
                    MsgBox(" Combination No " & loadcaseno & " used in Combination No " & combindexno(comb_from) & " does not exist.")
                    combfactor(comb_from, entryno) = 0
                    combnofactor(comb_from, entryno) = 0.0
                End If
                ' Because the counter moves only for kept entries, the stored list has no zero
                ' until its end, and the computation loops rely on that. If the first entry is
                ' dropped, the next kept one becomes entry 1, so it is the one that seeds an
                ' envelope.
                If combfactor(comb_from, entryno) <> 0 Then entryno = entryno + 1
                ' loadfns moves on every pair, kept or not, so the next read is always two columns
                ' to the right of the last number.
                loadfns = loadfns + 1

                ' This read uses the updated loadfns. The factor beside it is read only on the
                ' next pass, after the zero test, so a factor next to a blank number cell is never
                ' read.
                loadcaseno = oXl.Sheets(sheet1).Cells(rowc + comb_from, colc + 3 + 2 * (loadfns - 1)).Value

            Loop

            ' The row counter moves on before the next index and name are read, so the Do Until
            ' test checks the new row. The same two columns are read as for row 1.
            comb_from = comb_from + 1

            combindexno(comb_from) = oXl.Sheets(sheet1).Cells(rowc + comb_from, colc).Value
            combname(comb_from) = oXl.Sheets(sheet1).Cells(rowc + comb_from, colc + 1).Value
        Loop

        ' The loop leaves comb_from on the row that ended the table, so the count is one less.
        maxnoofcomb = comb_from - 1

        ' ReDim without Preserve drops the results of any earlier run and zeros every cell, which
        ' the Add branches need because they accumulate. Layout: item, end (members and links
        ' only), component 1 to 6, slot 1 to 12, combination row.
        ReDim combforcelink(nooflink, 2, 6, 12, maxnoofcomb)
        ' Each result array is sized from the counts current at this call, maxnoofcomb included,
        ' so nooflink, maxnodeno and maxelementno must be set before this point. Index 0 of every
        ' dimension exists, but the loops below never fill it.
        ReDim combreaction(maxnodeno, 6, 12, maxnoofcomb)
        ReDim combdisplacements(maxnodeno, 6, 12, maxnoofcomb)
        ReDim combforces(maxelementno, 2, 6, 12, maxnoofcomb)

        ' Label index equals slot number: 1 to 6 Max and 7 to 12 Min, in component order axial,
        ' shear Y, shear Z, torsion, moment Y, moment Z.
        maxminname(1) = "Max Axial" : maxminname(2) = "Max Shear-Y" : maxminname(3) = "Max Shear-Z" : maxminname(4) = "Max Torsion" : maxminname(5) = "Max Moment-Y" : maxminname(6) = "Max Moment-Z"
        maxminname(7) = "Min Axial" : maxminname(8) = "Min Shear-Y" : maxminname(9) = "Min Shear-Z" : maxminname(10) = "Min Torsion" : maxminname(11) = "Min Moment-Y" : maxminname(12) = "Min Moment-Z"

        ' Same slot numbering for displacements: translations then rotations, Max then Min.
        maxmindisp(1) = "Max Dx" : maxmindisp(2) = "Max Dy" : maxmindisp(3) = "Max Dz" : maxmindisp(4) = "Max Rx" : maxmindisp(5) = "Max Ry" : maxmindisp(6) = "Max Rz"
        maxmindisp(7) = "Min Dx" : maxmindisp(8) = "Min Dy" : maxmindisp(9) = "Min Dz" : maxmindisp(10) = "Min Rx" : maxmindisp(11) = "Min Ry" : maxmindisp(12) = "Min Rz"

        ' Same slot numbering for reactions: forces then moments, Max then Min.
        maxminreac(1) = "Max Fx" : maxminreac(2) = "Max Fy" : maxminreac(3) = "Max Fz" : maxminreac(4) = "Max Mx" : maxminreac(5) = "Max My" : maxminreac(6) = "Max Mz"
        maxminreac(7) = "Min Fx" : maxminreac(8) = "Min Fy" : maxminreac(9) = "Min Fz" : maxminreac(10) = "Min Mx" : maxminreac(11) = "Min My" : maxminreac(12) = "Min Mz"


        ' Elements are the outer loop and combinations the inner loop, in row order. So for each
        ' element, a combination referenced by a row is already computed for that element.
        For i = 1 To maxelementno
            ' comb_from now runs over rows in table order, and its reading value is overwritten.
            ' With no rows, maxnoofcomb is 0, the last dimension of each array has only index 0,
            ' and these inner loops do nothing.
            For comb_from = 1 To maxnoofcomb
                ' Only "Add" and "Envelope" are acted on. A row with any other method keeps zeros
                ' in all its slots.
                If combmethod(comb_from) = "Add" Then
                    ' loadfns is reset for each row and now walks that row's kept entries, not
                    ' sheet columns.
                    loadfns = 1
                    Do While combfactor(comb_from, loadfns) <> 0
                        ' This split mirrors the reading step. By now, any kept number up to 1000
                        ' is also at most maximumloadcasenos, so it can index finalforce directly.
                        If combfactor(comb_from, loadfns) < 1001 Then
                            For loadcomp = 1 To 6
                                For maxcomp = 1 To 12
                                    ' An Add combination writes the same sum into all twelve
                                    ' slots, so a later combination reading any Max or Min slot of
                                    ' it gets the plain sum. The += relies on the zeros from
                                    ' ReDim; a case listed twice in a row is added twice.
                                    combforces(i, 1, loadcomp, maxcomp, comb_from) += combnofactor(comb_from, loadfns) * finalforce(i, 1, loadcomp, combfactor(comb_from, loadfns))
                                    ' Example: entries case 1 at factor 1.2 and case 2 at factor
                                    ' 1.6, with end-2 axial forces of 10 and 5, give 12 + 8 = 20
                                    ' in all twelve axial slots of end 2.
                                    combforces(i, 2, loadcomp, maxcomp, comb_from) += combnofactor(comb_from, loadfns) * finalforce(i, 2, loadcomp, combfactor(comb_from, loadfns))
                                Next
                            Next
                        Else
                            ' The referenced row comes from combinvindex, which holds the row
                            ' position recorded during reading, not the index number itself.
                            For loadcomp = 1 To 6
                                For maxcomp = 1 To 12
                                    ' A referenced combination is added slot by slot, so adding an
                                    ' envelope combines its Max sets with Max sets and its Min
                                    ' sets with Min sets. Example: factor 1.5 on a referenced
                                    ' slot-1 axial of 20 adds 30 to slot 1.
                                    combforces(i, 1, loadcomp, maxcomp, comb_from) += combnofactor(comb_from, loadfns) * combforces(i, 1, loadcomp, maxcomp, combinvindex(combfactor(comb_from, loadfns)))
                                    combforces(i, 2, loadcomp, maxcomp, comb_from) += combnofactor(comb_from, loadfns) * combforces(i, 2, loadcomp, maxcomp, combinvindex(combfactor(comb_from, loadfns)))


                                Next
                            Next
                        End If
                        ' The counter advances after either branch, so case and combination
                        ' entries are taken in sheet order. For Add, the order does not change the
                        ' sum.
                        loadfns += 1
                    Loop
                End If

                ' This is a separate If, not ElseIf. The two texts cannot both match, so at most
                ' one branch runs for each row.
                If combmethod(comb_from) = "Envelope" Then
                    loadfns = 1
                    Do While combfactor(comb_from, loadfns) <> 0
                        ' Numbers up to 1000 are load cases read from the analysis results.
                        ' Anything else is a combination, looked up through combinvindex.
                        If combfactor(comb_from, loadfns) < 1001 Then
                            ' The first entry of an envelope seeds all twelve slots with its
                            ' factored values, so later entries are compared against a real case
                            ' and not against the zeros left by ReDim.
                            If loadfns = 1 Then
                                For loadcomp = 1 To 6
                                    For maxcomp = 1 To 12
                                        combforces(i, 1, loadcomp, maxcomp, comb_from) = combnofactor(comb_from, loadfns) * finalforce(i, 1, loadcomp, combfactor(comb_from, loadfns))
                                        combforces(i, 2, loadcomp, maxcomp, comb_from) = combnofactor(comb_from, loadfns) * finalforce(i, 2, loadcomp, combfactor(comb_from, loadfns))
                                    Next
                                Next
                            Else
                                ' Each component is handled in turn. Iteration loadcomp touches
                                ' only slots loadcomp and loadcomp + 6, so a set written for one
                                ' component is not disturbed by the other components' comparisons
                                ' for the same entry.
                                For loadcomp = 1 To 6
                                    ' Slots 1 to 6 are the Max slot of each component and slots 7
                                    ' to 12 its Min slot. Only the slot belonging to this
                                    ' component is compared against this component's value.
                                    maxcomp = loadcomp
                                    ' valm and valmin are assigned before each use, so no value is
                                    ' carried between components or entries.
                                    Dim valm, valmin As Double

                                    ' The stored slot value is compared with the candidate, which
                                    ' is this case's factored value. Example: stored axial 15 and
                                    ' candidate 1.5 * 8 = 12 give valm 15, which equals the stored
                                    ' value, so slot 1 keeps its set.
                                    valm = Max(combforces(i, 1, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * finalforce(i, 1, loadcomp, combfactor(comb_from, loadfns)))
                                    valmin = Min(combforces(i, 1, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * finalforce(i, 1, loadcomp, combfactor(comb_from, loadfns)))
                                    ' Equal values leave the slot unchanged, so on a tie the
                                    ' earlier case keeps it. When the values differ and the larger
                                    ' one is not the stored value, the new case governs.
                                    If valm <> valmin Then
                                        If valm <> combforces(i, 1, loadcomp, maxcomp, comb_from) Then
                                            ' The whole set of six components is taken from the
                                            ' governing case, not only the compared one, so each
                                            ' slot holds concurrent values from a single case.
                                            ' Example: slot 3 (Max Shear-Z) holds Vz 10 and the
                                            ' new factored case gives Vz 12, so slot 3 becomes all
                                            ' six values of the new case.
                                            For maxc = 1 To 6
                                                combforces(i, 1, maxc, maxcomp, comb_from) = combnofactor(comb_from, loadfns) * finalforce(i, 1, maxc, combfactor(comb_from, loadfns))
                                            Next
                                        End If
                                    End If
                                    ' End 2 is compared on its own, so the two ends of a member
                                    ' may be governed by different cases.
                                    valm = Max(combforces(i, 2, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * finalforce(i, 2, loadcomp, combfactor(comb_from, loadfns)))
                                    valmin = Min(combforces(i, 2, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * finalforce(i, 2, loadcomp, combfactor(comb_from, loadfns)))
                                    If valm <> valmin Then
                                        If valm <> combforces(i, 2, loadcomp, maxcomp, comb_from) Then
                                            For maxc = 1 To 6
                                                combforces(i, 2, maxc, maxcomp, comb_from) = combnofactor(comb_from, loadfns) * finalforce(i, 2, maxc, combfactor(comb_from, loadfns))
                                            Next
                                        End If
                                    End If
                                    ' maxcomp now points at the Min slot of this component.
                                    maxcomp = loadcomp + 6
                                    ' The same stored-against-candidate pair is formed for the Min
                                    ' slot. Example: seed axial 15 in every slot, then a candidate
                                    ' of 12. Slot 1 keeps 15, but here valmin is 12, which is not
                                    ' the stored value, so slot 7 takes the candidate set.
                                    valm = Max(combforces(i, 1, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * finalforce(i, 1, loadcomp, combfactor(comb_from, loadfns)))
                                    valmin = Min(combforces(i, 1, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * finalforce(i, 1, loadcomp, combfactor(comb_from, loadfns)))
                                    If valm <> valmin Then
                                        ' A Min slot is replaced only when the new value is
                                        ' smaller than the stored one; a tie keeps the stored set.
                                        ' Example: stored axial -2, new factored axial -5, so slot
                                        ' 7 takes the new case's six values.
                                        If valmin <> combforces(i, 1, loadcomp, maxcomp, comb_from) Then
                                            For maxc = 1 To 6
                                                combforces(i, 1, maxc, maxcomp, comb_from) = combnofactor(comb_from, loadfns) * finalforce(i, 1, maxc, combfactor(comb_from, loadfns))
                                            Next
                                        End If
                                    End If
                                    ' End 2's Min slot is tested on its own, like its Max slot, so
                                    ' each end can take its minimum from a different case.
                                    valm = Max(combforces(i, 2, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * finalforce(i, 2, loadcomp, combfactor(comb_from, loadfns)))
                                    valmin = Min(combforces(i, 2, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * finalforce(i, 2, loadcomp, combfactor(comb_from, loadfns)))
                                    If valm <> valmin Then
                                        If valmin <> combforces(i, 2, loadcomp, maxcomp, comb_from) Then
                                            For maxc = 1 To 6
                                                combforces(i, 2, maxc, maxcomp, comb_from) = combnofactor(comb_from, loadfns) * finalforce(i, 2, maxc, combfactor(comb_from, loadfns))
                                            Next
                                        End If
                                    End If
                                Next
                            End If
                        Else
                            If loadfns = 1 Then
                                For loadcomp = 1 To 6
                                    For maxcomp = 1 To 12
                                        ' A combination given as the first entry copies all twelve
                                        ' of its slots, scaled by the factor.
                                        combforces(i, 1, loadcomp, maxcomp, comb_from) = combnofactor(comb_from, loadfns) * combforces(i, 1, loadcomp, maxcomp, combinvindex(combfactor(comb_from, loadfns)))
                                        combforces(i, 2, loadcomp, maxcomp, comb_from) = combnofactor(comb_from, loadfns) * combforces(i, 2, loadcomp, maxcomp, combinvindex(combfactor(comb_from, loadfns)))
                                    Next
                                Next
                            Else
                                ' From the second entry on, a referenced combination is compared
                                ' component by component, with the same Max and Min rules as a
                                ' load case.
                                For loadcomp = 1 To 6
                                    maxcomp = loadcomp
                                    Dim valm, valmin As Double

                                    ' The candidate is the referenced combination's value in the
                                    ' same slot, so a nested envelope passes on its own governing
                                    ' sets. For a referenced Add combination every slot holds the
                                    ' same sum.
                                    valm = Max(combforces(i, 1, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * combforces(i, 1, loadcomp, maxcomp, combinvindex(combfactor(comb_from, loadfns))))
                                    ' The factor is applied before the comparison. Example: factor
                                    ' -1 on a referenced Max-slot value of 5 offers -5 to the Max
                                    ' slot, which then wins only if the stored value is lower.
                                    valmin = Min(combforces(i, 1, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * combforces(i, 1, loadcomp, maxcomp, combinvindex(combfactor(comb_from, loadfns))))
                                    If valm <> valmin Then
                                        ' When the referenced combination governs, the six values
                                        ' are copied from the same slot of that row. The slot
                                        ' therefore still holds one concurrent set: the referenced
                                        ' row's own set for that slot.
                                        If valm <> combforces(i, 1, loadcomp, maxcomp, comb_from) Then
                                            For maxc = 1 To 6
                                                combforces(i, 1, maxc, maxcomp, comb_from) = combnofactor(comb_from, loadfns) * combforces(i, 1, maxc, maxcomp, combinvindex(combfactor(comb_from, loadfns)))
                                            Next
                                        End If
                                    End If
                                    valm = Max(combforces(i, 2, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * combforces(i, 2, loadcomp, maxcomp, combinvindex(combfactor(comb_from, loadfns))))
                                    valmin = Min(combforces(i, 2, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * combforces(i, 2, loadcomp, maxcomp, combinvindex(combfactor(comb_from, loadfns))))
                                    If valm <> valmin Then
                                        If valm <> combforces(i, 2, loadcomp, maxcomp, comb_from) Then
                                            For maxc = 1 To 6
                                                combforces(i, 2, maxc, maxcomp, comb_from) = combnofactor(comb_from, loadfns) * combforces(i, 2, maxc, maxcomp, combinvindex(combfactor(comb_from, loadfns)))
                                            Next
                                        End If
                                    End If
                                    ' Min-slot comparisons read the referenced row's Min slot for
                                    ' the same component, so minima are compared only with minima.
                                    maxcomp = loadcomp + 6
                                    valm = Max(combforces(i, 1, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * combforces(i, 1, loadcomp, maxcomp, combinvindex(combfactor(comb_from, loadfns))))
                                    valmin = Min(combforces(i, 1, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * combforces(i, 1, loadcomp, maxcomp, combinvindex(combfactor(comb_from, loadfns))))
                                    If valm <> valmin Then
                                        If valmin <> combforces(i, 1, loadcomp, maxcomp, comb_from) Then
                                            For maxc = 1 To 6
                                                combforces(i, 1, maxc, maxcomp, comb_from) = combnofactor(comb_from, loadfns) * combforces(i, 1, maxc, maxcomp, combinvindex(combfactor(comb_from, loadfns)))
                                            Next
                                        End If
                                    End If
                                    valm = Max(combforces(i, 2, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * combforces(i, 2, loadcomp, maxcomp, combinvindex(combfactor(comb_from, loadfns))))
                                    valmin = Min(combforces(i, 2, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * combforces(i, 2, loadcomp, maxcomp, combinvindex(combfactor(comb_from, loadfns))))
                                    If valm <> valmin Then
                                        If valmin <> combforces(i, 2, loadcomp, maxcomp, comb_from) Then
                                            For maxc = 1 To 6
                                                combforces(i, 2, maxc, maxcomp, comb_from) = combnofactor(comb_from, loadfns) * combforces(i, 2, maxc, maxcomp, combinvindex(combfactor(comb_from, loadfns)))
                                            Next
                                        End If
                                    End If
                                Next
                            End If
                        End If
                        loadfns += 1
                    Loop
                End If
            Next comb_from
        Next i
        ' Displacements have no end dimension; otherwise they follow the same rules as member
        ' forces.
        For i = 1 To maxnodeno
            For comb_from = 1 To maxnoofcomb
                If combmethod(comb_from) = "Add" Then
                    loadfns = 1
                    ' Entries are walked up to the first zero factor, as for members. The stored
                    ' list has no gaps, so every kept entry is reached.
                    Do While combfactor(comb_from, loadfns) <> 0
                        If combfactor(comb_from, loadfns) < 1001 Then
                            For loadcomp = 1 To 6
                                For maxcomp = 1 To 12
                                    ' displacements is indexed by node number, so node i here is
                                    ' the node with that number, and combdisplacements keeps the
                                    ' same numbering.
                                    combdisplacements(i, loadcomp, maxcomp, comb_from) += combnofactor(comb_from, loadfns) * displacements(i, loadcomp, combfactor(comb_from, loadfns))
                                Next
                            Next
                        Else
                            For loadcomp = 1 To 6
                                For maxcomp = 1 To 12
                                    ' Referenced rows are already complete for node i, because
                                    ' each node's combination loop runs in row order.
                                    combdisplacements(i, loadcomp, maxcomp, comb_from) += combnofactor(comb_from, loadfns) * combdisplacements(i, loadcomp, maxcomp, combinvindex(combfactor(comb_from, loadfns)))
                                Next
                            Next
                        End If
                        loadfns += 1
                    Loop
                End If

                If combmethod(comb_from) = "Envelope" Then
                    loadfns = 1
                    Do While combfactor(comb_from, loadfns) <> 0
                        If combfactor(comb_from, loadfns) < 1001 Then
                            If loadfns = 1 Then
                                For loadcomp = 1 To 6
                                    For maxcomp = 1 To 12
                                        ' An envelope seeds every slot with all six components of
                                        ' its first entry, translations and rotations alike.
                                        combdisplacements(i, loadcomp, maxcomp, comb_from) = combnofactor(comb_from, loadfns) * displacements(i, loadcomp, combfactor(comb_from, loadfns))
                                    Next
                                Next
                            Else
                                For loadcomp = 1 To 6
                                    ' Slot loadcomp is the Max slot and loadcomp + 6 the Min slot.
                                    ' For a node, the set copied on a win is the node's six
                                    ' displacements under the governing case.
                                    maxcomp = loadcomp
                                    Dim valm, valmin As Double

                                    valm = Max(combdisplacements(i, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * displacements(i, loadcomp, combfactor(comb_from, loadfns)))
                                    valmin = Min(combdisplacements(i, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * displacements(i, loadcomp, combfactor(comb_from, loadfns)))
                                    If valm <> valmin Then
                                        ' Example: stored Dy -3 and candidate -4 leave the Max Dy
                                        ' slot at -3. If the Min Dy slot also holds -3, it then
                                        ' takes the candidate's six values.
                                        If valm <> combdisplacements(i, loadcomp, maxcomp, comb_from) Then
                                            For maxc = 1 To 6
                                                combdisplacements(i, maxc, maxcomp, comb_from) = combnofactor(comb_from, loadfns) * displacements(i, maxc, combfactor(comb_from, loadfns))
                                            Next
                                        End If
                                    End If
                                    maxcomp = loadcomp + 6
                                    valm = Max(combdisplacements(i, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * displacements(i, loadcomp, combfactor(comb_from, loadfns)))
                                    valmin = Min(combdisplacements(i, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * displacements(i, loadcomp, combfactor(comb_from, loadfns)))
                                    If valm <> valmin Then
                                        If valmin <> combdisplacements(i, loadcomp, maxcomp, comb_from) Then
                                            For maxc = 1 To 6
                                                combdisplacements(i, maxc, maxcomp, comb_from) = combnofactor(comb_from, loadfns) * displacements(i, maxc, combfactor(comb_from, loadfns))
                                            Next
                                        End If
                                    End If
                                Next
                            End If
                        Else
                            If loadfns = 1 Then
                                For loadcomp = 1 To 6
                                    For maxcomp = 1 To 12
                                        combdisplacements(i, loadcomp, maxcomp, comb_from) = combnofactor(comb_from, loadfns) * combdisplacements(i, loadcomp, maxcomp, combinvindex(combfactor(comb_from, loadfns)))
                                    Next
                                Next
                            Else
                                For loadcomp = 1 To 6
                                    maxcomp = loadcomp
                                    Dim valm, valmin As Double

                                    ' A nested displacement envelope offers its own governing
                                    ' value in the same slot, scaled by this entry's factor.
                                    valm = Max(combdisplacements(i, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * combdisplacements(i, loadcomp, maxcomp, combinvindex(combfactor(comb_from, loadfns))))
                                    valmin = Min(combdisplacements(i, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * combdisplacements(i, loadcomp, maxcomp, combinvindex(combfactor(comb_from, loadfns))))
                                    If valm <> valmin Then
                                        If valm <> combdisplacements(i, loadcomp, maxcomp, comb_from) Then
                                            For maxc = 1 To 6
                                                combdisplacements(i, maxc, maxcomp, comb_from) = combnofactor(comb_from, loadfns) * combdisplacements(i, maxc, maxcomp, combinvindex(combfactor(comb_from, loadfns)))
                                            Next
                                        End If
                                    End If
                                    maxcomp = loadcomp + 6
                                    valm = Max(combdisplacements(i, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * combdisplacements(i, loadcomp, maxcomp, combinvindex(combfactor(comb_from, loadfns))))
                                    valmin = Min(combdisplacements(i, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * combdisplacements(i, loadcomp, maxcomp, combinvindex(combfactor(comb_from, loadfns))))
                                    If valm <> valmin Then
                                        If valmin <> combdisplacements(i, loadcomp, maxcomp, comb_from) Then
                                            For maxc = 1 To 6
                                                combdisplacements(i, maxc, maxcomp, comb_from) = combnofactor(comb_from, loadfns) * combdisplacements(i, maxc, maxcomp, combinvindex(combfactor(comb_from, loadfns)))
                                            Next
                                        End If
                                    End If
                                Next
                            End If
                        End If
                        loadfns += 1
                    Loop
                End If
            Next comb_from
        Next i
        ' i is reset because the support loop is a Do loop counted by hand.
        i = 1
        ' Supports are walked up to the first zero in supportnode. Reactions are indexed by
        ' position in that list, not by node number, so the list must not outgrow maxnodeno, which
        ' sizes combreaction.
        Do Until supportnode(i) = 0
            ' Every combination row is computed for support position i before i moves on, so
            ' referenced rows are complete for this support.
            For comb_from = 1 To maxnoofcomb
                If combmethod(comb_from) = "Add" Then
                    loadfns = 1
                    Do While combfactor(comb_from, loadfns) <> 0
                        If combfactor(comb_from, loadfns) < 1001 Then
                            For loadcomp = 1 To 6
                                For maxcomp = 1 To 12
                                    ' reaction is read with the support position as its first
                                    ' index, matching combreaction, not with the node number.
                                    combreaction(i, loadcomp, maxcomp, comb_from) += combnofactor(comb_from, loadfns) * reaction(i, loadcomp, combfactor(comb_from, loadfns))
                                Next
                            Next
                        Else
                            For loadcomp = 1 To 6
                                For maxcomp = 1 To 12
                                    combreaction(i, loadcomp, maxcomp, comb_from) += combnofactor(comb_from, loadfns) * combreaction(i, loadcomp, maxcomp, combinvindex(combfactor(comb_from, loadfns)))
                                Next
                            Next
                        End If
                        loadfns += 1
                    Loop
                End If

                If combmethod(comb_from) = "Envelope" Then
                    loadfns = 1
                    Do While combfactor(comb_from, loadfns) <> 0
                        If combfactor(comb_from, loadfns) < 1001 Then
                            If loadfns = 1 Then
                                For loadcomp = 1 To 6
                                    For maxcomp = 1 To 12
                                        ' A reaction envelope starts from its first entry's six
                                        ' factored reactions in all twelve slots.
                                        combreaction(i, loadcomp, maxcomp, comb_from) = combnofactor(comb_from, loadfns) * reaction(i, loadcomp, combfactor(comb_from, loadfns))
                                    Next
                                Next
                            Else
                                For loadcomp = 1 To 6
                                    maxcomp = loadcomp
                                    Dim valm, valmin As Double

                                    valm = Max(combreaction(i, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * reaction(i, loadcomp, combfactor(comb_from, loadfns)))
                                    valmin = Min(combreaction(i, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * reaction(i, loadcomp, combfactor(comb_from, loadfns)))
                                    If valm <> valmin Then
                                        ' Example: stored Fz 40 and candidate 1.4 * 30 = 42 give
                                        ' valm 42, which is not the stored value, so the Max Fz
                                        ' slot takes all six reactions of the candidate.
                                        If valm <> combreaction(i, loadcomp, maxcomp, comb_from) Then
                                            For maxc = 1 To 6
                                                combreaction(i, maxc, maxcomp, comb_from) = combnofactor(comb_from, loadfns) * reaction(i, maxc, combfactor(comb_from, loadfns))
                                            Next
                                        End If
                                    End If
                                    maxcomp = loadcomp + 6
                                    valm = Max(combreaction(i, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * reaction(i, loadcomp, combfactor(comb_from, loadfns)))
                                    valmin = Min(combreaction(i, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * reaction(i, loadcomp, combfactor(comb_from, loadfns)))
                                    If valm <> valmin Then
                                        If valmin <> combreaction(i, loadcomp, maxcomp, comb_from) Then
                                            For maxc = 1 To 6
                                                combreaction(i, maxc, maxcomp, comb_from) = combnofactor(comb_from, loadfns) * reaction(i, maxc, combfactor(comb_from, loadfns))
                                            Next
                                        End If
                                    End If
                                Next
                            End If
                        Else
                            If loadfns = 1 Then
                                For loadcomp = 1 To 6
                                    For maxcomp = 1 To 12
                                        combreaction(i, loadcomp, maxcomp, comb_from) = combnofactor(comb_from, loadfns) * combreaction(i, loadcomp, maxcomp, combinvindex(combfactor(comb_from, loadfns)))
                                    Next
                                Next
                            Else
                                For loadcomp = 1 To 6
                                    maxcomp = loadcomp
                                    Dim valm, valmin As Double

                                    ' A referenced reaction combination is compared in the same
                                    ' slot at the same support position, so nested envelopes pass
                                    ' on their own governing sets.
                                    valm = Max(combreaction(i, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * combreaction(i, loadcomp, maxcomp, combinvindex(combfactor(comb_from, loadfns))))
                                    valmin = Min(combreaction(i, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * combreaction(i, loadcomp, maxcomp, combinvindex(combfactor(comb_from, loadfns))))
                                    If valm <> valmin Then
                                        If valm <> combreaction(i, loadcomp, maxcomp, comb_from) Then
                                            For maxc = 1 To 6
                                                combreaction(i, maxc, maxcomp, comb_from) = combnofactor(comb_from, loadfns) * combreaction(i, maxc, maxcomp, combinvindex(combfactor(comb_from, loadfns)))
                                            Next
                                        End If
                                    End If
                                    maxcomp = loadcomp + 6
                                    valm = Max(combreaction(i, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * combreaction(i, loadcomp, maxcomp, combinvindex(combfactor(comb_from, loadfns))))
                                    valmin = Min(combreaction(i, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * combreaction(i, loadcomp, maxcomp, combinvindex(combfactor(comb_from, loadfns))))
                                    If valm <> valmin Then
                                        If valmin <> combreaction(i, loadcomp, maxcomp, comb_from) Then
                                            For maxc = 1 To 6
                                                combreaction(i, maxc, maxcomp, comb_from) = combnofactor(comb_from, loadfns) * combreaction(i, maxc, maxcomp, combinvindex(combfactor(comb_from, loadfns)))
                                            Next
                                        End If
                                    End If
                                Next
                            End If
                        End If
                        loadfns += 1
                    Loop
                End If
            Next comb_from
            ' Without this step, the Do loop would test the same support again and never end.
            i += 1
        Loop

        ' Links follow the member force rules, with two ends each.
        For i = 1 To nooflink
            For comb_from = 1 To maxnoofcomb
                If combmethod(comb_from) = "Add" Then
                    loadfns = 1
                    Do While combfactor(comb_from, loadfns) <> 0
                        If combfactor(comb_from, loadfns) < 1001 Then
                            For loadcomp = 1 To 6
                                For maxcomp = 1 To 12
                                    ' finalforcelink holds both ends of each link by load case,
                                    ' read the same way finalforce is read for members.
                                    combforcelink(i, 1, loadcomp, maxcomp, comb_from) += combnofactor(comb_from, loadfns) * finalforcelink(i, 1, loadcomp, combfactor(comb_from, loadfns))
                                    combforcelink(i, 2, loadcomp, maxcomp, comb_from) += combnofactor(comb_from, loadfns) * finalforcelink(i, 2, loadcomp, combfactor(comb_from, loadfns))
                                Next
                            Next
                        Else
                            For loadcomp = 1 To 6
                                For maxcomp = 1 To 12
                                    ' A referenced combination adds its link results slot by slot,
                                    ' so an enveloped row adds its Max sets to Max sets and its
                                    ' Min sets to Min sets.
                                    combforcelink(i, 1, loadcomp, maxcomp, comb_from) += combnofactor(comb_from, loadfns) * combforcelink(i, 1, loadcomp, maxcomp, combinvindex(combfactor(comb_from, loadfns)))
                                    combforcelink(i, 2, loadcomp, maxcomp, comb_from) += combnofactor(comb_from, loadfns) * combforcelink(i, 2, loadcomp, maxcomp, combinvindex(combfactor(comb_from, loadfns)))
                                Next
                            Next
                        End If
                        loadfns += 1
                    Loop
                End If

                If combmethod(comb_from) = "Envelope" Then
                    loadfns = 1
                    Do While combfactor(comb_from, loadfns) <> 0
                        If combfactor(comb_from, loadfns) < 1001 Then
                            If loadfns = 1 Then
                                For loadcomp = 1 To 6
                                    For maxcomp = 1 To 12
                                        ' A link envelope seeds both ends and all twelve slots
                                        ' from its first entry, so later entries are compared with
                                        ' real values.
                                        combforcelink(i, 1, loadcomp, maxcomp, comb_from) = combnofactor(comb_from, loadfns) * finalforcelink(i, 1, loadcomp, combfactor(comb_from, loadfns))
                                        combforcelink(i, 2, loadcomp, maxcomp, comb_from) = combnofactor(comb_from, loadfns) * finalforcelink(i, 2, loadcomp, combfactor(comb_from, loadfns))
                                    Next
                                Next
                            Else
                                For loadcomp = 1 To 6
                                    maxcomp = loadcomp
                                    Dim valm, valmin As Double

                                    ' For each link end, the Max slot of a component changes only
                                    ' when the new factored value is strictly larger than the
                                    ' stored one.
                                    valm = Max(combforcelink(i, 1, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * finalforcelink(i, 1, loadcomp, combfactor(comb_from, loadfns)))
                                    valmin = Min(combforcelink(i, 1, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * finalforcelink(i, 1, loadcomp, combfactor(comb_from, loadfns)))
                                    If valm <> valmin Then
                                        If valm <> combforcelink(i, 1, loadcomp, maxcomp, comb_from) Then
                                            For maxc = 1 To 6
                                                ' The whole six-value set at this link end is
                                                ' replaced, so the slot stays concurrent for a
                                                ' single case.
                                                combforcelink(i, 1, maxc, maxcomp, comb_from) = combnofactor(comb_from, loadfns) * finalforcelink(i, 1, maxc, combfactor(comb_from, loadfns))
                                            Next
                                        End If
                                    End If
                                    valm = Max(combforcelink(i, 2, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * finalforcelink(i, 2, loadcomp, combfactor(comb_from, loadfns)))
                                    valmin = Min(combforcelink(i, 2, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * finalforcelink(i, 2, loadcomp, combfactor(comb_from, loadfns)))
                                    If valm <> valmin Then
                                        If valm <> combforcelink(i, 2, loadcomp, maxcomp, comb_from) Then
                                            For maxc = 1 To 6
                                                combforcelink(i, 2, maxc, maxcomp, comb_from) = combnofactor(comb_from, loadfns) * finalforcelink(i, 2, maxc, combfactor(comb_from, loadfns))
                                            Next
                                        End If
                                    End If
                                    maxcomp = loadcomp + 6
                                    ' The Min slot of a link end changes only when the new
                                    ' factored value is strictly smaller than the stored one.
                                    valm = Max(combforcelink(i, 1, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * finalforcelink(i, 1, loadcomp, combfactor(comb_from, loadfns)))
                                    valmin = Min(combforcelink(i, 1, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * finalforcelink(i, 1, loadcomp, combfactor(comb_from, loadfns)))
                                    If valm <> valmin Then
                                        If valmin <> combforcelink(i, 1, loadcomp, maxcomp, comb_from) Then
                                            For maxc = 1 To 6
                                                combforcelink(i, 1, maxc, maxcomp, comb_from) = combnofactor(comb_from, loadfns) * finalforcelink(i, 1, maxc, combfactor(comb_from, loadfns))
                                            Next
                                        End If
                                    End If
                                    valm = Max(combforcelink(i, 2, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * finalforcelink(i, 2, loadcomp, combfactor(comb_from, loadfns)))
                                    valmin = Min(combforcelink(i, 2, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * finalforcelink(i, 2, loadcomp, combfactor(comb_from, loadfns)))
                                    If valm <> valmin Then
                                        If valmin <> combforcelink(i, 2, loadcomp, maxcomp, comb_from) Then
                                            For maxc = 1 To 6
                                                combforcelink(i, 2, maxc, maxcomp, comb_from) = combnofactor(comb_from, loadfns) * finalforcelink(i, 2, maxc, combfactor(comb_from, loadfns))
                                            Next
                                        End If
                                    End If
                                Next
                            End If
                        Else
                            If loadfns = 1 Then
                                For loadcomp = 1 To 6
                                    For maxcomp = 1 To 12
                                        ' A combination named first in a link envelope copies its
                                        ' twelve slots at both ends, scaled by the factor.
                                        combforcelink(i, 1, loadcomp, maxcomp, comb_from) = combnofactor(comb_from, loadfns) * combforcelink(i, 1, loadcomp, maxcomp, combinvindex(combfactor(comb_from, loadfns)))
                                        combforcelink(i, 2, loadcomp, maxcomp, comb_from) = combnofactor(comb_from, loadfns) * combforcelink(i, 2, loadcomp, maxcomp, combinvindex(combfactor(comb_from, loadfns)))
                                    Next
                                Next
                            Else
                                For loadcomp = 1 To 6
                                    maxcomp = loadcomp
                                    Dim valm, valmin As Double

                                    ' A link value from a referenced combination is compared in
                                    ' the same slot. For a referenced Add row, every slot holds
                                    ' the same sum.
                                    valm = Max(combforcelink(i, 1, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * combforcelink(i, 1, loadcomp, maxcomp, combinvindex(combfactor(comb_from, loadfns))))
                                    valmin = Min(combforcelink(i, 1, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * combforcelink(i, 1, loadcomp, maxcomp, combinvindex(combfactor(comb_from, loadfns))))
                                    If valm <> valmin Then
                                        If valm <> combforcelink(i, 1, loadcomp, maxcomp, comb_from) Then
                                            For maxc = 1 To 6
                                                combforcelink(i, 1, maxc, maxcomp, comb_from) = combnofactor(comb_from, loadfns) * combforcelink(i, 1, maxc, maxcomp, combinvindex(combfactor(comb_from, loadfns)))
                                            Next
                                        End If
                                    End If
                                    valm = Max(combforcelink(i, 2, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * combforcelink(i, 2, loadcomp, maxcomp, combinvindex(combfactor(comb_from, loadfns))))
                                    valmin = Min(combforcelink(i, 2, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * combforcelink(i, 2, loadcomp, maxcomp, combinvindex(combfactor(comb_from, loadfns))))
                                    If valm <> valmin Then
                                        If valm <> combforcelink(i, 2, loadcomp, maxcomp, comb_from) Then
                                            For maxc = 1 To 6
                                                combforcelink(i, 2, maxc, maxcomp, comb_from) = combnofactor(comb_from, loadfns) * combforcelink(i, 2, maxc, maxcomp, combinvindex(combfactor(comb_from, loadfns)))
                                            Next
                                        End If
                                    End If
                                    maxcomp = loadcomp + 6
                                    ' The link Min slot reads the referenced row's Min slot, so a
                                    ' nested envelope's minima stay with minima.
                                    valm = Max(combforcelink(i, 1, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * combforcelink(i, 1, loadcomp, maxcomp, combinvindex(combfactor(comb_from, loadfns))))
                                    valmin = Min(combforcelink(i, 1, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * combforcelink(i, 1, loadcomp, maxcomp, combinvindex(combfactor(comb_from, loadfns))))
                                    If valm <> valmin Then
                                        If valmin <> combforcelink(i, 1, loadcomp, maxcomp, comb_from) Then
                                            For maxc = 1 To 6
                                                combforcelink(i, 1, maxc, maxcomp, comb_from) = combnofactor(comb_from, loadfns) * combforcelink(i, 1, maxc, maxcomp, combinvindex(combfactor(comb_from, loadfns)))
                                            Next
                                        End If
                                    End If
                                    valm = Max(combforcelink(i, 2, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * combforcelink(i, 2, loadcomp, maxcomp, combinvindex(combfactor(comb_from, loadfns))))
                                    valmin = Min(combforcelink(i, 2, loadcomp, maxcomp, comb_from), combnofactor(comb_from, loadfns) * combforcelink(i, 2, loadcomp, maxcomp, combinvindex(combfactor(comb_from, loadfns))))
                                    If valm <> valmin Then
                                        If valmin <> combforcelink(i, 2, loadcomp, maxcomp, comb_from) Then
                                            For maxc = 1 To 6
                                                combforcelink(i, 2, maxc, maxcomp, comb_from) = combnofactor(comb_from, loadfns) * combforcelink(i, 2, maxc, maxcomp, combinvindex(combfactor(comb_from, loadfns)))
                                            Next
                                        End If
                                    End If
                                Next
                            End If
                        End If
                        ' The counter moves to the next kept entry of this row, and the loop stops
                        ' at the zero after the last one.
                        loadfns += 1
                    Loop
                End If
            Next comb_from
        Next i
    End Sub

End Class
