' Runs a serviceability stress check over load cases held in an Excel workbook, reached through
' the shared oXl object. stresscheckstart reads each case's axial force and two moments from
' sheet1, each split into C and T parts. It stores them in class-level case arrays sized by the
' largest case number, then calls stresscheckstartstep2 with each case number in turn. When
' Outputyesno is "Yes", each case is written to sheet2 straight after its call.
' stresscheckresultout writes every case from the stored arrays, so stresscheckstart must have run
' first. Both mark a case OK or NOT OK against PSconc, PScompsteel and PStensteel.
Partial Public Class BIAX
    Inherits System.Windows.Forms.Form

#Region "Members"


#End Region
    Sub stresscheckstart()
        Dim xc As Integer
        Dim yc As Integer
        Dim numberrowc As Integer
        Dim valuec As Double
        Dim row As Integer
        Dim maxrow As Integer
        ' Staging arrays are indexed by case number, not by read order, so cases may sit in any
        ' order on the sheet: a repeated number overwrites the earlier row, and a skipped number
        ' stays zero. Valid indexes run 0 to 1000.
        Dim PC(1000) As Double
        Dim PT(1000) As Double
        Dim MLC(1000) As Double
        Dim MTC(1000) As Double
        Dim MLT(1000) As Double
        Dim MTT(1000) As Double
        With oXl.Sheets(sheet1)
            row = 0
            ' The anchor cell holds the first case number, and the six load values sit in the next
            ' six columns of the same row, C parts before T parts.
            xc = .Range("SDPBi_SLSStressstart").Row
            yc = .Range("SDPBi_SLSStressstart").Column
            numberrowc = 0
            valuec = .Cells(xc + numberrowc, yc).Value
            ' Reading stops at the first row whose case-number cell reads as zero, which an empty
            ' cell converts to, so the list must be unbroken below the anchor.
            While valuec <> 0
                row = CInt(valuec)
                If row > maxrow Then maxrow = row
                PC(row) = .Cells(xc + numberrowc, yc + 1).Value
                MLC(row) = .Cells(xc + numberrowc, yc + 2).Value
                MTC(row) = .Cells(xc + numberrowc, yc + 3).Value
                PT(row) = .Cells(xc + numberrowc, yc + 4).Value
                MLT(row) = .Cells(xc + numberrowc, yc + 5).Value
                MTT(row) = .Cells(xc + numberrowc, yc + 6).Value
                ' Only the C-part axial force and longitudinal moment are lifted from zero to
                ' 0.0001; the T parts and both transverse moments may stay zero.
                If PC(row) = 0 Then PC(row) = 0.0001
                If MLC(row) = 0 Then MLC(row) = 0.0001

                numberrowc = numberrowc + 1
                valuec = .Cells(xc + numberrowc, yc).Value
            End While

        End With
        ' This takes the largest case number read. The maxcasenos
        ' array must already have an element 1.
        maxcasenos(1) = maxrow
        ' maxrow starts at 0, so with no rows read every array has only element 0 and the case
        ' loop does not run. Cases use index 1 upward, and the second dimension is 1 for the C
        ' part and 2 for the T part.
        ReDim Pcase(maxcasenos(1), 2)
        ReDim MLcase(maxcasenos(1), 2)
        ReDim MTcase(maxcasenos(1), 2)
        ReDim Resulttheta(maxcasenos(1))
        ReDim NAresult(maxcasenos(1))
        ReDim Maxstrainresult(maxcasenos(1))
        ReDim ResultSigmaC(maxcasenos(1))
        ReDim ResultSigmaSC(maxcasenos(1))
        ReDim ResultSigmaST(maxcasenos(1))

        For row = 1 To maxcasenos(1)
            Pcase(row, 1) = PC(row)
            MLcase(row, 1) = MLC(row)
            MTcase(row, 1) = MTC(row)

            Pcase(row, 2) = PT(row)
            MLcase(row, 2) = MLT(row)
            MTcase(row, 2) = MTT(row)

            Start.txbStatus.AppendText(Environment.NewLine & "   -->> Analyzing Case No " & row)
            ' The output below reads the result arrays at this index and the FinalILL and FinalITT
            ' fields, so it must follow this call.
            valuec = stresscheckstartstep2(row)
            If Outputyesno = "Yes" Then
                numberrowc = row
                With oXl.Sheets(sheet2)

                    xc = .Range("SDPBi_Outstart").Row
                    yc = .Range("SDPBi_Outstart").Column
                    ' Shifting one column left puts case n in column anchor+n-1: with the anchor
                    ' in column 5, case 3 goes to column 7.
                    yc = yc - 1
                    .Cells(xc + 0, yc + numberrowc).Value = numberrowc
                    .Cells(xc + 1, yc + numberrowc).Value = Pcase(numberrowc, 1) + Pcase(numberrowc, 2)
                    .Cells(xc + 2, yc + numberrowc).Value = MLcase(numberrowc, 1) + MLcase(numberrowc, 2)
                    .Cells(xc + 3, yc + numberrowc).Value = MTcase(numberrowc, 1) + MTcase(numberrowc, 2)
                    ' A neutral-axis value below -1000 is shown as a dash; any other value is
                    ' written as its absolute value.
                    If (NAresult(numberrowc)) < -1000 Then
                        .Cells(xc + 4, yc + numberrowc).Value = "-"
                    Else
                        .Cells(xc + 4, yc + numberrowc).Value = Math.Abs(NAresult(numberrowc))
                    End If
                    .Cells(xc + 5, yc + numberrowc).Value = Resulttheta(numberrowc)

                    ' FinalILL and FinalITT are single values, not per-case arrays, so each column
                    ' gets what the step-2 call for that case left.
                    .Cells(xc + 6, yc + numberrowc).Value = FinalILL
                    .Cells(xc + 7, yc + numberrowc).Value = FinalITT
                    .Cells(xc + 8, yc + numberrowc).Value = ResultSigmaC(numberrowc)
                    .Cells(xc + 9, yc + numberrowc).Value = ResultSigmaSC(numberrowc)
                    .Cells(xc + 10, yc + numberrowc).Value = ResultSigmaST(numberrowc)

                    ' Tensile steel stress is negated before comparing: with a limit of 250, a
                    ' stored -200 passes and -260 fails. All three tests are strict, so a stress
                    ' equal to its limit gives NOT OK.
                    If (ResultSigmaC(numberrowc) < PSconc And ResultSigmaSC(numberrowc) < PScompsteel And -1 * ResultSigmaST(numberrowc) < PStensteel) Then
                        .Cells(xc + 11, yc + numberrowc).Value = "OK"
                        .Cells(xc + 11, yc + numberrowc).Font.ColorIndex = 1
                        .Cells(xc + 11, yc + numberrowc).Font.Bold = False
                    Else
                        .Cells(xc + 11, yc + numberrowc).Value = "NOT OK"
                        .Cells(xc + 11, yc + numberrowc).Font.ColorIndex = 3
                        .Cells(xc + 11, yc + numberrowc).Font.Bold = True
                    End If

                    ' The three limits go in the three rows above the table, two columns right of
                    ' the anchor, and are rewritten for every case.
                    .Cells(xc - 4, yc + 3).Value = PSconc
                    .Cells(xc - 3, yc + 3).Value = PScompsteel
                    .Cells(xc - 2, yc + 3).Value = PStensteel

                End With

            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes the table without the FinalILL and FinalITT rows, so the stress rows and verdict sit
    ''' two rows higher than in stresscheckstart's output.
    ''' </summary>
    Sub stresscheckresultout()
        Dim casenos As Integer

        Dim xc As Integer
        Dim yc As Integer

        With oXl.Sheets(sheet2)

            xc = .Range("SDPBi_Outstart").Row
            yc = .Range("SDPBi_Outstart").Column
            yc = yc - 1
            For casenos = 1 To maxcasenos(1)
                .Cells(xc + 0, yc + casenos).Value = casenos
                .Cells(xc + 1, yc + casenos).Value = Pcase(casenos, 1) + Pcase(casenos, 2)
                .Cells(xc + 2, yc + casenos).Value = MLcase(casenos, 1) + MLcase(casenos, 2)
                .Cells(xc + 3, yc + casenos).Value = MTcase(casenos, 1) + MTcase(casenos, 2)
                If (NAresult(casenos)) < -1000 Then
                    .Cells(xc + 4, yc + casenos).Value = "-"
                Else
                    .Cells(xc + 4, yc + casenos).Value = Math.Abs(NAresult(casenos))
                End If

                .Cells(xc + 5, yc + casenos).Value = Resulttheta(casenos)

                .Cells(xc + 6, yc + casenos).Value = ResultSigmaC(casenos)
                .Cells(xc + 7, yc + casenos).Value = ResultSigmaSC(casenos)
                .Cells(xc + 8, yc + casenos).Value = ResultSigmaST(casenos)

                If (ResultSigmaC(casenos) < PSconc And ResultSigmaSC(casenos) < PScompsteel And -1 * ResultSigmaST(casenos) < PStensteel) Then
                    .Cells(xc + 9, yc + casenos).Value = "OK"
                    .Cells(xc + 9, yc + casenos).Font.ColorIndex = 1
                    .Cells(xc + 9, yc + casenos).Font.Bold = False
                Else
                    .Cells(xc + 9, yc + casenos).Value = "NOT OK"
                    .Cells(xc + 9, yc + casenos).Font.ColorIndex = 3
                    .Cells(xc + 9, yc + casenos).Font.Bold = True

                End If
            Next
            .Cells(xc - 4, yc + 3).Value = PSconc
            .Cells(xc - 3, yc + 3).Value = PScompsteel
            .Cells(xc - 2, yc + 3).Value = PStensteel
        End With
    End Sub

End Class
