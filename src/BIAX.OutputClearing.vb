' Empties the result areas of the output sheet picked out of oXl by sheet2, before fresh results
' are written. Fixed blocks are cleared by their workbook names. Variable-width blocks are found
' from a start name's row and column and an end name's row, then cleared across 1001 columns.
' Every name used here must exist on that sheet.
Imports System.CodeDom
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.Drawing.Imaging
Imports System.Drawing.Text
Imports System.Drawing.Color
Imports System.Activator
Imports System.Runtime.CompilerServices

Partial Public Class BIAX
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only contents are removed, so cell formatting, borders and range names stay in place for the
    ''' next run.
    ''' </summary>
    Sub clear_output_sheet()
        Dim k, m, n As Int32

        With oXl.Sheets(sheet2)
            .Range("SDPBI_XArea").ClearContents()
            .Range("SDPBI_ReinfArea").ClearContents()
            .Range("SDPBI_BarNos").ClearContents()
            .Range("SDPBI_Core_XArea").ClearContents()  'Concrete xsec area without reinf area deducted.


            .Range("SDPBI_Ixx_woReinf").ClearContents()
            .Range("SDPBI_Iyy_woReinf").ClearContents()
            .Range("SDPBI_Ixx_withReinf").ClearContents()
            .Range("SDPBI_Iyy_withReinf").ClearContents()
            .Range("SDPBI_rxx_Reinf").ClearContents()
            .Range("SDPBI_ryy_Reinf").ClearContents()
            k = .Range("SDPBI_SectionCoord").row
            ' This clears two rows from column 3 through column 1003; for an anchor on row 10 that
            ' is C10:ALO11.
            oXl.Range(.Cells(k, 3), .Cells(k + 1, 1003)).ClearContents()
            k = .Range("SDPBI_ReinfDetails").row
            ' Reinforcement details take three rows, k to k+2, over the same column span.
            oXl.Range(.Cells(k, 3), .Cells(k + 2, 1003)).ClearContents()
            k = .Range("SDPBi_Outstart").Row
            m = .Range("SDPBi_Outstart").Column
            ' Three cells in column m+3, on the rows four to two above the start anchor, are
            ' emptied on their own.
            .Range(.Cells(k - 4, m + 3), .Cells(k - 2, m + 3)).ClearContents()
            n = .Range("SDPBi_OutEnd").Row
            ' Each result block spans from its start row to its end name's row, and across 1001
            ' columns from the start column.
            oXl.Range(.Cells(k, m), .Cells(n, m + 1000)).ClearContents()
            n = .Range("SDPBi_CrackEnd").Row
            k = .Range("SDPBi_Crackoutput").Row
            m = .Range("SDPBi_Crackoutput").Column
            oXl.Range(.Cells(k, m), .Cells(n, m + 1000)).ClearContents()
            n = .Range("SDPBi_IRCCrackend").Row
            k = .Range("SDPBi_IRCCrackoutput").Row
            m = .Range("SDPBi_IRCCrackoutput").Column
            oXl.Range(.Cells(k, m), .Cells(n, m + 1000)).ClearContents()
            k = .Range("SDPBi_UMCOutput").Row
            m = .Range("SDPBi_UMCOutput").Column
            n = .Range("SDPBi_UMCEnd").Row
            oXl.Range(.Cells(k, m), .Cells(n, m + 1000)).ClearContents()
            k = .Range("SDPBi_UMC2Output").Row
            m = .Range("SDPBi_UMC2Output").Column
            n = .Range("SDPBi_UMC2End").Row
            oXl.Range(.Cells(k, m), .Cells(n, m + 1000)).ClearContents()
            k = .Range("SDPBi_PMchartout").Row
            m = .Range("SDPBi_PMchartout").Column
            n = .Range("SDPBi_PMchartEnd").Row
            oXl.Range(.Cells(k - 2, m), .Cells(k - 2, m + 1000)).ClearContents()  'deletes row regres as its text
            oXl.Range(.Cells(k, m), .Cells(n, m + 1000)).ClearContents()
            k = .Range("SDPBi_MLMTChartout").Row
            m = .Range("SDPBi_MLMTChartout").Column
            n = .Range("SDPBi_MLMTChartEnd").Row
            ' Two heading rows are cleared here, three and two above the anchor, where the PM
            ' chart block clears only one.
            oXl.Range(.Cells(k - 3, m), .Cells(k - 2, m + 1000)).ClearContents()  'deletes row regres as its text
            oXl.Range(.Cells(k, m), .Cells(n, m + 1000)).ClearContents()
        End With

    End Sub

End Class
