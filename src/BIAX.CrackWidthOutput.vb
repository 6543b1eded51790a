' Writes the crack-width check results into the worksheet, one column per load case. The columns
' start at the cell named SDPBi_Crackoutput. Each column holds the case number, then 26 values in
' a fixed row order, then a verdict that compares the case's crack result with the limit crack. It
' reads the sheet through oXl, so the workbook must be open and the result arrays filled before it
' runs.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core

Partial Public Class BIAX
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Case p goes in column colmw+p-1, so with the anchor in column 3, case 4 lands in column 6.
    ''' </summary>
    Sub crackwidthcheckresultout()
        Dim rowtitle As Integer
        Dim colmw As Integer
        Dim co As Integer
        Dim csheet As Object
        ' csheet is late-bound, which Option Strict Off allows, so Range and Cells are resolved at
        ' run time.
        csheet = oXl.Sheets(sheet2)
        rowtitle = csheet.Range("SDPBi_Crackoutput").Row
        colmw = csheet.Range("SDPBi_Crackoutput").Column
        ' If maxcasenos(2) is zero or less, nothing is written.
        For p = 1 To maxcasenos(2)
            csheet.Cells(rowtitle, colmw + p - 1).Value = p
            co = 1
            ' The second index of Pcrack, MLcrack and MTcrack selects a set: rows 1 to 3 hold set
            ' 1 and rows 4 to 6 hold set 2.
            csheet.Cells(rowtitle + co, colmw + p - 1).Value = Pcrack(p, 1)
            co = co + 1
            csheet.Cells(rowtitle + co, colmw + p - 1).Value = MLcrack(p, 1)
            co = co + 1
            csheet.Cells(rowtitle + co, colmw + p - 1).Value = MTcrack(p, 1)
            co = co + 1
            csheet.Cells(rowtitle + co, colmw + p - 1).Value = Pcrack(p, 2)
            co = co + 1
            csheet.Cells(rowtitle + co, colmw + p - 1).Value = MLcrack(p, 2)
            co = co + 1
            csheet.Cells(rowtitle + co, colmw + p - 1).Value = MTcrack(p, 2)
            co = co + 1
            ' These values are multiplied by 1000 before writing, so 0.04 appears as 40.
            csheet.Cells(rowtitle + co, colmw + p - 1).Value = CrackResultAcr(p) * 1000.0#
            co = co + 1
            ' cnom, diastirrup, cc and cov do not depend on p, so every column repeats them.
            csheet.Cells(rowtitle + co, colmw + p - 1).Value = cnom * 1000.0#
            co = co + 1
            csheet.Cells(rowtitle + co, colmw + p - 1).Value = diastirrup * 1000.0#
            co = co + 1
            ' For example, cc 0.03 and diastirrup 0.01 give 40.
            csheet.Cells(rowtitle + co, colmw + p - 1).Value = (cc + diastirrup) * 1000.0#
            co = co + 1
            csheet.Cells(rowtitle + co, colmw + p - 1).Value = cov * 1000.0#
            co = co + 1
            ' The CrackResult values from here down are written without scaling.
            csheet.Cells(rowtitle + co, colmw + p - 1).Value = CrackResultdc(p)
            co = co + 1
            csheet.Cells(rowtitle + co, colmw + p - 1).Value = CrackResultdepth(p)
            co = co + 1
            csheet.Cells(rowtitle + co, colmw + p - 1).Value = CrackResultstrain1(p)
            co = co + 1
            csheet.Cells(rowtitle + co, colmw + p - 1).Value = CrackResultde(p)
            co = co + 1
            csheet.Cells(rowtitle + co, colmw + p - 1).Value = CrackResultbt(p)
            co = co + 1
            csheet.Cells(rowtitle + co, colmw + p - 1).Value = CrackResultadash(p)
            co = co + 1
            csheet.Cells(rowtitle + co, colmw + p - 1).Value = CrackResultMgDL(p)
            co = co + 1
            csheet.Cells(rowtitle + co, colmw + p - 1).Value = CrackResultMqLL(p)
            co = co + 1
            csheet.Cells(rowtitle + co, colmw + p - 1).Value = CrackResultstrains(p)
            co = co + 1
            csheet.Cells(rowtitle + co, colmw + p - 1).Value = CrackResulttensionsteel(p)
            co = co + 1
            csheet.Cells(rowtitle + co, colmw + p - 1).Value = CrackResultdeltainitial(p)
            co = co + 1
            csheet.Cells(rowtitle + co, colmw + p - 1).Value = CrackResultdeltae(p)
            co = co + 1
            csheet.Cells(rowtitle + co, colmw + p - 1).Value = CrackResultstrainm(p)
            co = co + 1
            csheet.Cells(rowtitle + co, colmw + p - 1).Value = CrackResultcrack24(p)
            co = co + 1
            csheet.Cells(rowtitle + co, colmw + p - 1).Value = crack
            co = co + 1
            ' The verdict goes in row rowtitle+27. The test is strict, so a result equal to crack
            ' gives NOT OK in red bold.
            If CrackResultcrack24(p) < crack Then
                csheet.Cells(rowtitle + co, colmw + p - 1).Value = "OK"
                csheet.Cells(rowtitle + co, colmw + p - 1).Font.ColorIndex = 1
                csheet.Cells(rowtitle + co, colmw + p - 1).Font.Bold = False
            Else
                csheet.Cells(rowtitle + co, colmw + p - 1).Value = "NOT OK"
                csheet.Cells(rowtitle + co, colmw + p - 1).Font.ColorIndex = 3
                csheet.Cells(rowtitle + co, colmw + p - 1).Font.Bold = True
            End If
            ' This runs after the verdict and overwrites it, so a zero result always shows No
            ' Cracking in plain black.
            If CrackResultcrack24(p) = 0.0# Then
                csheet.Cells(rowtitle + co, colmw + p - 1).Value = "No Cracking"
                csheet.Cells(rowtitle + co, colmw + p - 1).Font.ColorIndex = 1
                csheet.Cells(rowtitle + co, colmw + p - 1).Font.Bold = False
            End If
        Next
        csheet = Nothing
    End Sub
End Class
