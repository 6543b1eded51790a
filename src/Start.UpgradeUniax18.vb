' Inserts seven labelled result rows into the output worksheet, below the row that follows the
' named range SDPBi_UMCOutput, and then calls the next upgrade step. It relies on the shared Excel
' object oXl and the sheet name in output_sheet. It edits the workbook in place, so running it
' twice adds the rows twice.
Imports System.Net.Mail
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Management
Imports Newtonsoft
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Start
    Inherits System.Windows.Forms.Form

    Public Sub uniax_upgrade_to_1_8()
        statusStart.Text = "Upgrading... "

        Dim z As String = output_sheet
        ' The sheet is activated first because the Select calls below fail on a sheet that is not
        ' active.
        oXl.Sheets(z).activate()

        Dim r As Integer
        With oXl.Sheets(z)
            ' The first row of the named range anchors every insertion. Row r+1 acts as the
            ' template and never moves, because each insert happens at r+2.
            r = .Range("SDPBi_UMCOutput").row
            Dim c As Integer = .Range("SDPBi_UMCOutput").column

            '--- Insert new entries (rows) ---

            .Rows(r + 2).Select()
            oXl.Sheets(z).Rows(r + 2).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
            ' Copies columns A and B of row r+1, so the new row takes that row's formatting and
            ' its column B content; only column A is relabelled afterwards.
            .Range(.Cells(r + 1, 1), .Cells(r + 1, 2)).copy()
            .Cells(r + 2, 1).Select()
            .paste()

            .Cells(r + 2, 1).Value = "Total Area of Strands (mm²)"

            .Rows(r + 2).Select()
            oXl.Sheets(z).Rows(r + 2).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
            .Range(.Cells(r + 1, 1), .Cells(r + 1, 2)).copy()
            .Cells(r + 2, 1).Select()
            .paste()

            .Cells(r + 2, 1).Value = "Total Area of Reinforcement (mm²)"

            .Rows(r + 2).Select()
            oXl.Sheets(z).Rows(r + 2).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
            .Range(.Cells(r + 1, 1), .Cells(r + 1, 2)).copy()
            .Cells(r + 2, 1).Select()
            .paste()

            .Cells(r + 2, 1).Value = "Second MOI about C.G. (m⁴)"

            .Rows(r + 2).Select()
            oXl.Sheets(z).Rows(r + 2).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
            .Range(.Cells(r + 1, 1), .Cells(r + 1, 2)).copy()
            .Cells(r + 2, 1).Select()
            .paste()

            .Cells(r + 2, 1).Value = "First MOI above C.G. about C.G. (m³)"

            .Rows(r + 2).Select()
            oXl.Sheets(z).Rows(r + 2).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
            .Range(.Cells(r + 1, 1), .Cells(r + 1, 2)).copy()
            .Cells(r + 2, 1).Select()
            .paste()

            .Cells(r + 2, 1).Value = "C.G. from Bottom (m)"

            .Rows(r + 2).Select()
            oXl.Sheets(z).Rows(r + 2).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
            .Range(.Cells(r + 1, 1), .Cells(r + 1, 2)).copy()
            .Cells(r + 2, 1).Select()
            .paste()

            .Cells(r + 2, 1).Value = "C.G. from Top (m)"

            .Rows(r + 2).Select()
            oXl.Sheets(z).Rows(r + 2).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
            .Range(.Cells(r + 1, 1), .Cells(r + 1, 2)).copy()
            .Cells(r + 2, 1).Select()
            .paste()

            ' Each row is inserted at r+2, so later rows push earlier ones down. This label
            ' therefore ends up first, and "Total Area of Strands" ends up last.
            .Cells(r + 2, 1).Value = "Cross-Sectional Area (m²)"
        End With

        'go to next upgrade
        uniax_upgrade_to_1_9()
    End Sub

End Class
