' Upgrades an open input workbook in place by adding a second crack width check beside the
' existing one. It drives Excel through the shared oXl and oWB objects: it inserts and labels rows
' on the input sheet and creates a workbook name for each new cell, then copies a prebuilt output
' block from a sample workbook stored beside the program. Rows are found through workbook names
' rather than fixed numbers, and a row is read again where earlier inserts may have moved it. The
' steps must run in this order, because each offset depends on rows added before it, and the
' method ends by calling the next upgrade step. If the sample workbook or its OUTPUT sheet cannot
' be found, it reports the problem, clears the upgrade flag and returns, and the input-sheet
' changes already made stay in place.
Imports System.IO
Imports Microsoft.Office.Interop

Partial Public Class Start
    Inherits Form

    Public Sub biax_upgrade_to_1_4()


        'Purpose is to upgrade the file to the current version

        txbStatus.AppendText(vbNewLine & "-->> Upgrading your INPUT file To current version...")
        statusStart.Text = "Upgrading... "
        ' r holds the current anchor row, c the input column of the existing check, x the
        ' insertion row of the input block, and l the row of the existing output label; d is a row
        ' offset from the anchor and is later reused as a loop counter.
        Dim l%, x%, c%, sheet$
        Dim r%, d%

        'upgrade the code from here

        'insert the new values after Row 'SDPBi_crackcheck'
        sheet = input_sheet

        d = 0
        ' The Select and Paste calls below only work on the active sheet, so the input sheet is
        ' activated first.
        oXl.Sheets(sheet).activate()

        With oXl.Sheets(sheet)

            r = .Range("SDPBi_crackcheck").row
            c = .Range("SDPBi_crackcheck").column

            ' Select only moves the selection; the insert on the next line addresses the row
            ' directly.
            .Rows(r + 1).Select()

            oXl.Sheets(sheet).Rows(r + 1).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)

            ' The original row is relabelled as the older code variant before it is copied, and
            ' its copy then receives the new label.
            .Cells(r, 2).Value = "Crack Width Check (As per IRS/BS-5400)"

            ' Copying columns 2 to c of the existing row carries its label, formatting and input
            ' cell into the new row; the worksheet Paste call writes to the current selection, so
            ' the target cell is selected first.
            .Range(.Cells(r, 2), .Cells(r, c)).copy()
            .Cells(r + 1, 2).Select()
            .paste()

            .Cells(r + 1, 2).Value = "Crack Width Check (As per IRC-112)"

            ' The name points at column c of the new row. For example, with the original check at
            ' row 40 and column 5, it refers to R41C5 on the input sheet. The sheet name is quoted
            ' so that names with spaces still resolve.
            oWB.Worksheets(sheet).Names.Add(Name:="SDPBi_crackcheckIRC", RefersToR1C1:="='" & input_sheet & "'!R" & r + 1 & "C" & c)
            .Range("SDPBi_crackcheckIRC").value = "No"

            ' The anchor moves to SDPBi_mcompcrack, and its row is read after the insert above so
            ' that any shift is already included.
            r = .Range("SDPBi_mcompcrack").row
            .Rows(r + 2).Select()

            oXl.Sheets(sheet).Rows(r + 2).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
            oXl.Sheets(sheet).Rows(r + 2).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
            oXl.Sheets(sheet).Rows(r + 2).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)

            ' Only three blank rows exist at this point (r+2 to r+4), so each later field inserts
            ' its own row first. With SDPBi_mcompcrack at row 60, the block fills rows 62 to 70:
            ' heading 62, permissible width 63, fct,eff 64, kt 65, k1 66, blank 67, modular ratio
            ' 68, creep 69, blank 70.
            d = 2
            .Cells(r + d, 2).Value = "Crack Width Check (as per IRC-112)"
            .Cells(r + d, 2).Select()
            .Cells(r + d, 2).Font.Bold = True
            .Cells(r + d, 2).Font.Underline = Excel.XlUnderlineStyle.xlUnderlineStyleSingle
            d = d + 1
            .Cells(r + d, 2).Value = "Permissible Crack Width"
            Call .Cells(r + d, 5).Select()
            ' Each input cell in column 5 gets a workbook name and a thin four-sided border;
            ' column 6 holds its unit where there is one.
            oWB.Worksheets(sheet).Names.Add(Name:="SDPBi_IRCcrackwidth", RefersToR1C1:="='" & input_sheet & "'!R" & r + d & "C5")
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeLeft).linestyle = Excel.XlLineStyle.xlContinuous
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeLeft).weight = Excel.XlBorderWeight.xlThin
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeRight).linestyle = Excel.XlLineStyle.xlContinuous
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeRight).weight = Excel.XlBorderWeight.xlThin
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeBottom).linestyle = Excel.XlLineStyle.xlContinuous
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeBottom).weight = Excel.XlBorderWeight.xlThin
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeTop).linestyle = Excel.XlLineStyle.xlContinuous
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeTop).weight = Excel.XlBorderWeight.xlThin

            .Cells(r + d, 6).Value = "mm"

            d = d + 1
            .Cells(r + d, 2).Value = "Tensile Strength of Concrete (fct,eff)"
            .Cells(r + d, 5).Select()
            oWB.Worksheets(sheet).Names.Add(Name:="SDPBi_IRCfcteff", RefersToR1C1:="='" & input_sheet & "'!R" & r + d & "C5")

            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeLeft).linestyle = Excel.XlLineStyle.xlContinuous
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeLeft).weight = Excel.XlBorderWeight.xlThin
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeRight).linestyle = Excel.XlLineStyle.xlContinuous
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeRight).weight = Excel.XlBorderWeight.xlThin
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeBottom).linestyle = Excel.XlLineStyle.xlContinuous
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeBottom).weight = Excel.XlBorderWeight.xlThin
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeTop).linestyle = Excel.XlLineStyle.xlContinuous
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeTop).weight = Excel.XlBorderWeight.xlThin

            .Cells(r + d, 6).Value = "MPa"

            ' The blank row is inserted at r+d+1 before d is incremented, so it lands directly
            ' under the field just written and becomes the next field's row.
            .Rows(r + d + 1).Select()
            oXl.Sheets(sheet).Rows(r + d + 1).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)

            d = d + 1
            .Cells(r + d, 2).Value = "Load Duration Factor, kt"
            .Cells(r + d, 5).Select()
            oWB.Worksheets(sheet).Names.Add(Name:="SDPBi_IRCLoadDur", RefersToR1C1:="='" & input_sheet & "'!R" & r + d & "C5")

            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeLeft).linestyle = Excel.XlLineStyle.xlContinuous
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeLeft).weight = Excel.XlBorderWeight.xlThin
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeRight).linestyle = Excel.XlLineStyle.xlContinuous
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeRight).weight = Excel.XlBorderWeight.xlThin
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeBottom).linestyle = Excel.XlLineStyle.xlContinuous
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeBottom).weight = Excel.XlBorderWeight.xlThin
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeTop).linestyle = Excel.XlLineStyle.xlContinuous
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeTop).weight = Excel.XlBorderWeight.xlThin

            .Rows(r + d + 1).Select()
            oXl.Sheets(sheet).Rows(r + d + 1).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)

            d = d + 1
            .Cells(r + d, 2).Value = "Coefficient for Bond properties, k1"
            .Cells(r + d, 5).Select()
            oWB.Worksheets(sheet).Names.Add(Name:="SDPBi_IRCk1", RefersToR1C1:="='" & input_sheet & "'!R" & r + d & "C5")

            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeLeft).linestyle = Excel.XlLineStyle.xlContinuous
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeLeft).weight = Excel.XlBorderWeight.xlThin
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeRight).linestyle = Excel.XlLineStyle.xlContinuous
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeRight).weight = Excel.XlBorderWeight.xlThin
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeBottom).linestyle = Excel.XlLineStyle.xlContinuous
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeBottom).weight = Excel.XlBorderWeight.xlThin
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeTop).linestyle = Excel.XlLineStyle.xlContinuous
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeTop).weight = Excel.XlBorderWeight.xlThin

            .Rows(r + d + 1).Select()
            oXl.Sheets(sheet).Rows(r + d + 1).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)

            ' This pair of inserts leaves row r+7 empty as a spacer between the k1 field and the
            ' modular ratio field.
            d = d + 1
            .Rows(r + d + 1).Select()
            oXl.Sheets(sheet).Rows(r + d + 1).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)

            d = d + 1
            .Cells(r + d, 2).Value = "Modular ratio"
            .Cells(r + d, 5).Select()
            oWB.Worksheets(sheet).Names.Add(Name:="SDPBi_IRCmcracktype", RefersToR1C1:="='" & input_sheet & "'!R" & r + d & "C5")

            ' A list validation with a stop alert limits the cell to the two comma-separated
            ' choices and rejects any other typed value.
            With .Cells(r + d, 5).Validation 'this create the drop down list
                .Add(Type:=excel.XlDVType.xlValidateList, AlertStyle:=excel.XlDVAlertStyle.xlValidAlertStop, _
                     Operator:=excel.XLFormatConditionOperator.xlBetween, Formula1:="Long Term,Short Term")
                .IgnoreBlank = True
                .InCellDropdown = True
                .InputTitle = ""
                .ErrorTitle = ""
                .InputMessage = ""
                .ErrorMessage = "Please select an input from the list only."
                .ShowInput = True
                .ShowError = True
            End With
            ' The cell starts at Long Term, which is the case the creep coefficient field below
            ' applies to.
            .range("SDPBi_IRCmcracktype").value = "Long Term"

            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeLeft).linestyle = Excel.XlLineStyle.xlContinuous
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeLeft).weight = Excel.XlBorderWeight.xlThin
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeRight).linestyle = Excel.XlLineStyle.xlContinuous
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeRight).weight = Excel.XlBorderWeight.xlThin
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeBottom).linestyle = Excel.XlLineStyle.xlContinuous
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeBottom).weight = Excel.XlBorderWeight.xlThin
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeTop).linestyle = Excel.XlLineStyle.xlContinuous
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeTop).weight = Excel.XlBorderWeight.xlThin

            .Rows(r + d + 1).Select()
            oXl.Sheets(sheet).Rows(r + d + 1).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)

            d = d + 1
            .Cells(r + d, 2).Value = "Creep Coefficient (if Long Term)"
            .Cells(r + d, 5).Select()
            oWB.Worksheets(sheet).Names.Add(Name:="SDPBi_IRCCreepCrack", RefersToR1C1:="='" & input_sheet & "'!R" & r + d & "C5")

            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeLeft).linestyle = Excel.XlLineStyle.xlContinuous
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeLeft).weight = Excel.XlBorderWeight.xlThin
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeRight).linestyle = Excel.XlLineStyle.xlContinuous
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeRight).weight = Excel.XlBorderWeight.xlThin
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeBottom).linestyle = Excel.XlLineStyle.xlContinuous
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeBottom).weight = Excel.XlBorderWeight.xlThin
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeTop).linestyle = Excel.XlLineStyle.xlContinuous
            .Range(.Cells(r + d, 5), .Cells(r + d, 5)).borders(Excel.XlBordersIndex.xlEdgeTop).weight = Excel.XlBorderWeight.xlThin

            .Rows(r + d + 1).Select()
            ' This last insert leaves one blank row under the creep field, so the block ends at
            ' r+10.
            oXl.Sheets(sheet).Rows(r + d + 1).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)

            'insert the new rows before Row 'SDPBi_UMCCheckstart'

            r = .Range("SDPBi_UMCCheckstart").row

            ' The twelve blank rows go in seven rows above the UMC check start.
            x = r - 7
            d = 0
            .Rows(x + d).Select()

            oXl.Sheets(sheet).Rows(x + d).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
            oXl.Sheets(sheet).Rows(x + d).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
            oXl.Sheets(sheet).Rows(x + d).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
            oXl.Sheets(sheet).Rows(x + d).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
            oXl.Sheets(sheet).Rows(x + d).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
            oXl.Sheets(sheet).Rows(x + d).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
            oXl.Sheets(sheet).Rows(x + d).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
            oXl.Sheets(sheet).Rows(x + d).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
            oXl.Sheets(sheet).Rows(x + d).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
            oXl.Sheets(sheet).Rows(x + d).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
            oXl.Sheets(sheet).Rows(x + d).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
            oXl.Sheets(sheet).Rows(x + d).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)


            ' The 12 rows inserted above moved SDPBi_UMCCheckstart down, so its row is read again.
            ' For example, if the start was at row 100, rows go in at 93 and the start moves to
            ' 112. That gives x = 93, so the block is pasted at 95 and SDPBi_IRCCrackstart lands
            ' on 97.
            r = .Range("SDPBi_UMCCheckstart").row

            ' r has moved down by 12, so r - 19 gives the same insertion row as r - 7 did before.
            x = r - 19
            d = 0

            .Cells(x + d, 2).Value = "Crack Width Check (as per IRC-112)"
            .Cells(x + d, 2).Select()
            .Cells(x + d, 2).Font.Bold = True
            .Cells(x + d, 2).Font.Underline = Excel.XlUnderlineStyle.xlUnderlineStyleSingle

            ' The copied range holds eight rows and four columns, starting two rows above the UMC
            ' check start, and serves as a formatting template for the new block.
            .Range(.Cells(r - 2, 2), .Cells(r + 5, 5)).copy()
            .Cells(x + 2, 2).Select()
            .Paste()

            .Cells(x + 4, 2).Select()
            ' The copied block lines up so that the UMC start row (r - 2 + 2) maps to x + 4, and
            ' the new start name is placed there in column 2.
            oWB.Worksheets(sheet).Names.Add(Name:="SDPBi_IRCCrackstart", RefersToR1C1:="='" & input_sheet & "'!R" & x + 4 & "C2")
            ' ClearContents removes the copied values but keeps borders, formats and validation.
            ' The cleared rows x+4 to x+11 end at the last of the twelve inserted rows, so rows
            ' below the block are not affected.
            .Range(.Cells(x + 4, 2), .Cells(x + 4 + 7, 5)).ClearContents()

        End With

        oXl.Sheets(output_sheet).activate()

        With oXl.Sheets(output_sheet)

            ' dummy holds the samples folder path; row first holds the matched file name and later
            ' the sheet name found in the sample workbook.
            Dim dummy$, row$, r1%, r2%

            l = .Range("SDPBi_Crackoutput").row

            ' r is not read again after the two inserts below, so r - 2 keeps pointing at the
            ' first of those new blank rows, and the copied block is later inserted above them.
            r = .Range("SDPBi_UMCOutput").row
            .Cells(l, 1).Value = "Crack Width Check (as per IRS/BS-5400)"
            oXl.Sheets(output_sheet).Rows(r - 2).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
            oXl.Sheets(output_sheet).Rows(r - 2).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)

            'the following is to copy the existing file and use it as a reference point
            dummy = Path.GetDirectoryName(Path.GetDirectoryName(New Uri(System.Reflection.Assembly.GetExecutingAssembly.CodeBase).LocalPath)) & "\Samples\"
            ' Dir returns the first matching file name, or an empty string when nothing matches;
            ' .xl* accepts any Excel extension.
            row = Dir(dummy & "Section Check*.xl*")
            If row = "" Then
                ' On this path nothing on the output sheet has been copied in yet, and the method
                ' returns without calling the next upgrade step.
                MsgBox("Default files of the program has been corrupted. Please reinstall the program.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Settings.App_Name)
                upgrade = False
                Exit Sub
            End If
            Dim wb As Excel.Workbook

            dummy = dummy & row
            wb = oXl.Workbooks.Open(dummy, ReadOnly:=True)

            oXl.Visible = True

            'find the output sheet name
            row = Nothing
            ' The loop does not stop at a match, so the last sheet whose name starts with OUTPUT
            ' is used. The length check keeps Substring from throwing on names shorter than six
            ' characters. sheet is reused here because the input-sheet work is finished.
            For d = 1 To wb.Worksheets.Count
                sheet = wb.Worksheets(d).name
                If Len(sheet) >= 6 Then
                    If sheet.Substring(0, 6) = "OUTPUT" Then
                        row = sheet
                    End If
                End If
            Next
            ' row was set to Nothing before the loop, and in VB Nothing compares equal to an empty
            ' string, so this also catches the case where no sheet matched.
            If row = "" Then
                wb.Close(False)
                wb = Nothing
                MsgBox("Default files of the program has been corrupted. Please reinstall the program.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Settings.App_Name)
                upgrade = False
                Exit Sub
            End If

            ' The block boundaries come from names in the sample workbook, so the sample decides
            ' how many rows are copied.
            r1 = wb.Sheets(row).Range("SDPBi_IRCCrackoutput").row
            r2 = wb.Sheets(row).Range("SDPBi_IRCCrackend").row

            ' The sample workbook must stay open while these rows sit on the clipboard, because
            ' the insert below reads from them.
            wb.Sheets(row).Rows(r1 & ":" & r2).Copy()
            oWB.Sheets(output_sheet).Activate()


            .cells(r - 2, 1).Select()
            ' While Excel is in copy mode, Rows.Insert inserts the copied rows themselves instead
            ' of blank rows, and pushes the existing rows down.
            oWB.Sheets(output_sheet).Rows(r - 2).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)

            wb.Activate()
            ' Clearing CutCopyMode ends the copy state before the source workbook closes;
            ' Close(False) discards any changes to the sample.
            oXl.CutCopyMode = False
            wb.Close(False)
            wb = Nothing

            oWB.Worksheets(output_sheet).Names.Add(Name:="SDPBi_IRCCrackoutput", RefersToR1C1:="='" & output_sheet & "'!R" & r - 2 & "C5")
            ' The end name is placed a fixed 27 rows below the start in column 5, rather than
            ' calculated from r2 - r1, so it matches the pasted block only when the sample block
            ' spans 28 rows.
            oWB.Worksheets(output_sheet).Names.Add(Name:="SDPBi_IRCCrackend", RefersToR1C1:="='" & output_sheet & "'!R" & r - 2 + 27 & "C5")
        End With
        ' The next version's upgrade runs only after every step above has succeeded, so upgrades
        ' are applied one version at a time.
        biax_upgrade_to_1_5()

    End Sub

End Class
