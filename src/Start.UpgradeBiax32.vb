' Upgrades an existing Excel workbook's input and output sheets in place by inserting rows, adding
' named cells, writing headings and copying formatting so the sheets take a newer layout, then
' hands over to the next upgrade step. All work goes through the shared Excel objects oXl and oWB
' and the sheet names held in input_sheet and output_sheet, which must already point at an open
' workbook. Every position is found from existing named ranges instead of fixed addresses, so
' those names must exist or the lookups fail. The input sheet is changed first, then the output
' sheet, and the last step calls biax_upgrade_to_3_3.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports System.Math
Imports Microsoft.Office.Interop.Excel
Imports System.IO
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Partial Public Class Start
    Inherits System.Windows.Forms.Form
#Region "Code"
#Region "Version upgrades"

    ''' <summary>
    ''' Inserts rows on every call without checking the current layout, so it expects a workbook
    ''' that has not yet been through this step; a second run would add the rows and headings again.
    ''' </summary>
    Sub biax_upgrade_to_3_2()

        txbStatus.AppendText(Environment.NewLine & "-->> Upgrading your INPUT file to current version...")
        statusStart.Text = "Upgrading... "
        Dim activesheet As String
        Dim st As Integer
        activesheet = input_sheet
        st = 0
        ' The sheet is activated because the later Select calls only work on the active sheet, and
        ' each paste lands on whatever cell was just selected.
        oXl.Sheets(activesheet).activate
        Dim pass_radiobutton_row As Integer
        Dim pass_radiobutton_col As Integer
        Dim count As Integer
        ' Despite their names, str holds a row number and count holds a column number, both taken
        ' from SDPBi_Reinfcoord.
        Dim str As Integer
        With oXl.Sheets(activesheet)
            pass_radiobutton_row = .Range("SDPBi_ODRatio").row
            pass_radiobutton_col = .Range("SDPBi_ODRatio").column
            .Rows(pass_radiobutton_row - 1).Select
            ' Inserting at the named cell's own row pushes SDPBi_ODRatio down by one, so its row
            ' is read again below; for example, if it sat at row 20 it moves to row 21 and the new
            ' blank row 20 takes the heading.
            oXl.Sheets(activesheet).Rows(pass_radiobutton_row).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)

            pass_radiobutton_row = .Range("SDPBi_ODRatio").row
            pass_radiobutton_col = .Range("SDPBi_ODRatio").column
            ' Column 2 holds the section labels, and the label goes on the new blank row just
            ' above SDPBi_ODRatio.
            .Cells(pass_radiobutton_row - 1, 2).Value = "Type of Reinforcement Input"
            .Cells(pass_radiobutton_row - 1, 2).Font.Underline = Excel.XlUnderlineStyle.xlUnderlineStyleSingle
            .Cells(pass_radiobutton_row - 1, 2).Font.Bold = True
            .Cells(pass_radiobutton_row - 1, pass_radiobutton_col).Select
            ' Adds a one-cell name in R1C1 form, such as ='Input'!R20C4 for row 20 and column 4;
            ' the sheet name is quoted so names with spaces still resolve.
            oWB.Worksheets(activesheet).Names.Add(Name:="SDPBi_Reinftype", RefersToR1C1:="='" & activesheet & "'!R" & pass_radiobutton_row - 1 & "C" & pass_radiobutton_col)
            ' The existing section-type cell is pasted onto the new cell so it takes that cell's
            ' formatting, and the next step copies its value across as well.
            .Range("SDPBi_sectiontype").copy
            .Cells(pass_radiobutton_row - 1, pass_radiobutton_col).Select
            .paste
            .range("SDPBi_Reinftype").value = .Range("SDPBi_sectiontype").Value

            '----------NOW CHANGING FOR Reinf COORDINATES---------------
            pass_radiobutton_row = .Range("SDPBi_Diastirrup").row
            ' The new radial block is placed directly below the stirrup-diameter row, so its
            ' position is read before any rows are inserted.
            pass_radiobutton_col = .Range("SDPBi_Diastirrup").column

            st = 0
            .Rows(pass_radiobutton_row).Select
            ' Each insert at the same row pushes the earlier blank rows down, so the nine inserts
            ' leave nine empty rows; with SDPBi_Diastirrup at row 40 these are rows 41 to 49.
            oXl.Sheets(activesheet).Rows(pass_radiobutton_row + 1).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
            oXl.Sheets(activesheet).Rows(pass_radiobutton_row + 1).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
            oXl.Sheets(activesheet).Rows(pass_radiobutton_row + 1).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
            oXl.Sheets(activesheet).Rows(pass_radiobutton_row + 1).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
            oXl.Sheets(activesheet).Rows(pass_radiobutton_row + 1).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
            oXl.Sheets(activesheet).Rows(pass_radiobutton_row + 1).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
            oXl.Sheets(activesheet).Rows(pass_radiobutton_row + 1).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
            oXl.Sheets(activesheet).Rows(pass_radiobutton_row + 1).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
            oXl.Sheets(activesheet).Rows(pass_radiobutton_row + 1).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)

            ' SDPBi_Reinfcoord is read after the inserts so its row and column reflect any shift,
            ' and its header row serves as the source of the linear table's formatting.
            str = .Range("SDPBi_Reinfcoord").row
            count = .Range("SDPBi_Reinfcoord").column
            ' Relabels the existing heading two rows above the linear coordinate header, in the
            ' same column 2 used for section labels.
            .Cells(str - 2, 2).Value = "Linear Reinforcement Arrangement (Rectangle & Custom)"
            ' Offsets from the stirrup row lay out the block; with row 40 the heading goes to row
            ' 42 and the table header to row 44, inside the nine inserted rows.
            .Cells(pass_radiobutton_row + 2, 2).Value = "Radial Reinforcement Arrangement (Custom)"
            .Cells(pass_radiobutton_row + 2, 2).Font.Underline = Excel.XlUnderlineStyle.xlUnderlineStyleSingle
            .Cells(pass_radiobutton_row + 2, 2).Font.Bold = True
            .Cells(pass_radiobutton_row + 4, count).Select
            ' Names the top-left header cell of the new radial table so later code can find it by
            ' name rather than by row.
            oWB.Worksheets(activesheet).Names.Add(Name:="SDPBi_RadialReinfcoord", RefersToR1C1:="='" & activesheet & "'!R" & pass_radiobutton_row + 4 & "C" & count)

            pass_radiobutton_row = .Range("SDPBi_RadialReinfcoord").row
            pass_radiobutton_col = .Range("SDPBi_RadialReinfcoord").column
            st = 0
            ' Copies the linear table's header cells one by one into the radial header row, so the
            ' new headers take the same formatting before their text is replaced.
            .Cells(str, count).copy
            .Cells(pass_radiobutton_row, pass_radiobutton_col).Select
            .paste
            st = st + 1
            .Cells(str, count + st).copy
            .Cells(pass_radiobutton_row, pass_radiobutton_col + st).Select
            .paste
            st = st + 1
            .Cells(str, count + st).copy
            .Cells(pass_radiobutton_row, pass_radiobutton_col + st).Select
            .paste
            st = st + 1
            .Cells(str, count + st).copy
            .Cells(pass_radiobutton_row, pass_radiobutton_col + st).Select
            .paste
            st = st + 1
            .Cells(str, count + st).copy
            .Cells(pass_radiobutton_row, pass_radiobutton_col + st).Select
            .paste

            ' Here st is still 4, so the fifth linear header cell is pasted a second time, into
            ' radial column +5; column +6 gets only the text written below.
            .Cells(str, count + st).copy
            .Cells(pass_radiobutton_row, pass_radiobutton_col + st + 1).Select
            .paste
            ' The seven headings overwrite the pasted text, filling radial columns +0 to +6 in
            ' order.
            st = 0
            .Cells(pass_radiobutton_row, pass_radiobutton_col + st).Value = "No of Bars"
            st = st + 1
            .Cells(pass_radiobutton_row, pass_radiobutton_col + st).Value = "Bar Dia (mm)"
            st = st + 1
            .Cells(pass_radiobutton_row, pass_radiobutton_col + st).Value = "θ b/w Bars(°)"
            st = st + 1
            .Cells(pass_radiobutton_row, pass_radiobutton_col + st).Value = "Start X (mm)"
            st = st + 1
            .Cells(pass_radiobutton_row, pass_radiobutton_col + st).Value = "Start Y (mm)"
            st = st + 1
            .Cells(pass_radiobutton_row, pass_radiobutton_col + st).Value = "Center X (mm)"
            st = st + 1
            .Cells(pass_radiobutton_row, pass_radiobutton_col + st).Value = "Center Y (mm)"

            ' Borders cover a 7 by 7 block, the header row plus six rows below it; with the header
            ' at row 44 that is rows 44 to 50, reaching the last of the inserted rows.
            .range(.Cells(pass_radiobutton_row, pass_radiobutton_col), .Cells(pass_radiobutton_row + 6, pass_radiobutton_col + 6)).borders(Excel.XlBordersIndex.xlEdgeLeft).linestyle = Excel.XlLineStyle.xlContinuous
            .range(.Cells(pass_radiobutton_row, pass_radiobutton_col), .Cells(pass_radiobutton_row + 6, pass_radiobutton_col + 6)).borders(Excel.XlBordersIndex.xlEdgeLeft).weight = Excel.XlBorderWeight.xlThin

            .range(.Cells(pass_radiobutton_row, pass_radiobutton_col), .Cells(pass_radiobutton_row + 6, pass_radiobutton_col + 6)).borders(Excel.XlBordersIndex.xlEdgeRight).linestyle = Excel.XlLineStyle.xlContinuous
            .range(.Cells(pass_radiobutton_row, pass_radiobutton_col), .Cells(pass_radiobutton_row + 6, pass_radiobutton_col + 6)).borders(Excel.XlBordersIndex.xlEdgeRight).weight = Excel.XlBorderWeight.xlThin

            .range(.Cells(pass_radiobutton_row, pass_radiobutton_col), .Cells(pass_radiobutton_row + 6, pass_radiobutton_col + 6)).borders(Excel.XlBordersIndex.xlEdgeBottom).linestyle = Excel.XlLineStyle.xlContinuous
            .range(.Cells(pass_radiobutton_row, pass_radiobutton_col), .Cells(pass_radiobutton_row + 6, pass_radiobutton_col + 6)).borders(Excel.XlBordersIndex.xlEdgeBottom).weight = Excel.XlBorderWeight.xlThin

            .range(.Cells(pass_radiobutton_row, pass_radiobutton_col), .Cells(pass_radiobutton_row + 6, pass_radiobutton_col + 6)).borders(Excel.XlBordersIndex.xlEdgeTop).linestyle = Excel.XlLineStyle.xlContinuous
            .range(.Cells(pass_radiobutton_row, pass_radiobutton_col), .Cells(pass_radiobutton_row + 6, pass_radiobutton_col + 6)).borders(Excel.XlBordersIndex.xlEdgeTop).weight = Excel.XlBorderWeight.xlThin

            .range(.Cells(pass_radiobutton_row, pass_radiobutton_col), .Cells(pass_radiobutton_row + 6, pass_radiobutton_col + 6)).borders(Excel.XlBordersIndex.xlInsideVertical).linestyle = Excel.XlLineStyle.xlContinuous
            .range(.Cells(pass_radiobutton_row, pass_radiobutton_col), .Cells(pass_radiobutton_row + 6, pass_radiobutton_col + 6)).borders(Excel.XlBordersIndex.xlInsideVertical).weight = Excel.XlBorderWeight.xlThin

            .range(.Cells(pass_radiobutton_row, pass_radiobutton_col), .Cells(pass_radiobutton_row + 6, pass_radiobutton_col + 6)).borders(Excel.XlBordersIndex.xlInsideHorizontal).linestyle = Excel.XlLineStyle.xlContinuous
            .range(.Cells(pass_radiobutton_row, pass_radiobutton_col), .Cells(pass_radiobutton_row + 6, pass_radiobutton_col + 6)).borders(Excel.XlBordersIndex.xlInsideHorizontal).weight = Excel.XlBorderWeight.xlThin
        End With
        '-------------------------UPTO END INPUT CHANGES-----------------------------------------
        '---------------------------ABV is sec modeler----------------------------------
        '---------------------------BLW is output page----------------------------------

        activesheet = output_sheet
        st = 0
        ' Activated for the same reason as the input sheet, since Select and paste act on the
        ' active sheet.
        oXl.Sheets(activesheet).activate
        With oXl.Sheets(activesheet)

            '-------------UMC1 Start-----------------
            pass_radiobutton_row = .Range("SDPBi_Outstart").row
            pass_radiobutton_col = .Range("SDPBi_Outstart").column
            .Rows(pass_radiobutton_row).Select
            ' Two rows are inserted six rows below SDPBi_Outstart and filled from the row just
            ' above them; with Outstart at row 10, new rows 16 and 17 are copied from row 15.
            oXl.Sheets(activesheet).Rows(pass_radiobutton_row + 6).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
            oXl.Sheets(activesheet).Rows(pass_radiobutton_row + 6).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
            ' Copying the whole row carries its formatting and any formulas into the new row, and
            ' only the column 1 label is replaced afterward.
            .rows(pass_radiobutton_row + 5).copy
            .Cells(pass_radiobutton_row + 6, 1).Select
            .paste
            .rows(pass_radiobutton_row + 5).copy
            .Cells(pass_radiobutton_row + 7, 1).Select
            .paste
            .Cells(pass_radiobutton_row + 6, 1).Value = "Cracked M.O.I. Ixx (m⁴)"
            .Cells(pass_radiobutton_row + 7, 1).Value = "Cracked M.O.I. Iyy (m⁴)"

            '-------------UMC2 End-----------------
            pass_radiobutton_row = .Range("SDPBi_UMCOutput").row
            pass_radiobutton_col = .Range("SDPBi_UMCOutput").column

            .Rows(pass_radiobutton_row).Select
            ' Three rows are added at +6 and each is filled from row +5, giving rows for both
            ' cracked moments of inertia and the lever arm.
            oXl.Sheets(activesheet).Rows(pass_radiobutton_row + 6).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
            oXl.Sheets(activesheet).Rows(pass_radiobutton_row + 6).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
            oXl.Sheets(activesheet).Rows(pass_radiobutton_row + 6).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)

            .rows(pass_radiobutton_row + 5).copy
            .Cells(pass_radiobutton_row + 6, 1).Select
            .paste
            .rows(pass_radiobutton_row + 5).copy
            .Cells(pass_radiobutton_row + 7, 1).Select
            .paste
            .rows(pass_radiobutton_row + 5).copy
            .Cells(pass_radiobutton_row + 8, 1).Select
            .paste
            .Cells(pass_radiobutton_row + 6, 1).Value = "Cracked M.O.I. Ixx (m⁴)"
            .Cells(pass_radiobutton_row + 7, 1).Value = "Cracked M.O.I. Iyy (m⁴)"
            .Cells(pass_radiobutton_row + 8, 1).Value = "Lever Arm (m)"

            '-----UMC3 ----
            pass_radiobutton_row = .Range("SDPBi_UMC2Output").row
            pass_radiobutton_col = .Range("SDPBi_UMC2Output").column
            .Rows(pass_radiobutton_row).Select
            ' For the second output block the offsets are smaller; four rows go in at +4 and are
            ' filled from row +3, so with SDPBi_UMC2Output at row 60 the new rows are 64 to 67,
            ' copied from row 63.
            oXl.Sheets(activesheet).Rows(pass_radiobutton_row + 4).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
            oXl.Sheets(activesheet).Rows(pass_radiobutton_row + 4).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
            oXl.Sheets(activesheet).Rows(pass_radiobutton_row + 4).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
            oXl.Sheets(activesheet).Rows(pass_radiobutton_row + 4).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)

            .rows(pass_radiobutton_row + 3).copy
            .Cells(pass_radiobutton_row + 4, 1).Select
            .paste
            .rows(pass_radiobutton_row + 3).copy
            .Cells(pass_radiobutton_row + 5, 1).Select
            .paste
            .rows(pass_radiobutton_row + 3).copy
            .Cells(pass_radiobutton_row + 6, 1).Select
            .paste
            .rows(pass_radiobutton_row + 3).copy
            .Cells(pass_radiobutton_row + 7, 1).Select
            .paste

            .Cells(pass_radiobutton_row + 4, 1).Value = "Cracked M.O.I. Ixx (m⁴)"
            .Cells(pass_radiobutton_row + 5, 1).Value = "Cracked M.O.I. Iyy (m⁴)"
            ' This block gives separate lever arms about the XX and YY axes, where the block above
            ' gives one.
            .Cells(pass_radiobutton_row + 6, 1).Value = "Lever Arm - abt XX (m)"
            .Cells(pass_radiobutton_row + 7, 1).Value = "Lever Arm - abt YY (m)"

        End With

        ' Chains straight into the next version's upgrade, so finishing this step always runs the
        ' 3.3 changes on the same open workbook as well.
        biax_upgrade_to_3_3()

    End Sub

#End Region

#End Region
End Class
