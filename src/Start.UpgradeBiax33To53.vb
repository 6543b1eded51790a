' Upgrades an older biaxial workbook layout in place through a chain of calls: biax_upgrade_to_3_3
' adds labelled result rows and cell names to the output sheet, then calls biax_upgrade_to_3_4.
' That method rebuilds the dropdown validation on two input cells, stamps the version text, sets
' the upgrade flag, reports to txbStatus and statusStart, and then calls biax_upgrade_to_5_3.
' Every step works through the shared oXl and oWB objects and the output_sheet and input_sheet
' names, so those must already point at the open workbook.
Imports System.IO
Imports System.Math

Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports NewtonsoftJson = Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Net.Http
Imports System.Media

Partial Public Class Start
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Entry point of the chain: calling it runs every later upgrade step, so a workbook already at
    ''' a later layout would get duplicate rows.
    ''' </summary>
    Public Sub biax_upgrade_to_3_3()
        txbStatus.AppendText(Environment.NewLine & "-->> Upgrading your INPUT file to current version...")

        statusStart.Text = "Upgrading... "
        Dim counter As Integer = 0

        '0. select worksheet
        oXl.Sheets(output_sheet).activate
        Dim ri, ci As Integer
        ' Only the row is used for placement; new rows go directly under the named bar-number
        ' cell.
        ri = oXl.Sheets(output_sheet).Range("SDPBI_BarNos").row
        ci = oXl.Sheets(output_sheet).Range("SDPBI_BarNos").column
        oXl.Sheets(output_sheet).Rows(ri).Select()
        ' A blank row is opened below first, so that pasting the copied row fills it with the
        ' source row's formats and formulas without overwriting existing data.
        oXl.Sheets(output_sheet).Rows(ri + 1).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
        oXl.Sheets(output_sheet).rows(ri).copy()
        oXl.Sheets(output_sheet).Cells(ri + 1, 1).Select()
        oXl.Sheets(output_sheet).paste()
        counter += 1
        ' Overwrites the copied label in column B; counter is 1 here, so with SDPBI_BarNos on row
        ' 20 the new row is 21.
        oXl.Sheets(output_sheet).Cells(ri + counter, 2).Value = "X-Section Area of Concrete Core ="
        oXl.Sheets(output_sheet).Cells(ri + counter, 5).Select()
        ' Names column E of the new row, giving a reference such as R21C5 for row 21, so later
        ' code can find the core area by name.
        oWB.Worksheets(output_sheet).Names.Add(Name:="SDPBI_Core_XArea", RefersToR1C1:="='" & output_sheet & "'!R" & ri + counter & "C5")
        oXl.Sheets(output_sheet).Cells(ri + counter, 6).Value = "m²"

        ' Re-read after the insertion above, because that insertion may have shifted this named
        ' cell down.
        ri = oXl.Sheets(output_sheet).Range("SDPBI_Iyy_withReinf").row
        ci = oXl.Sheets(output_sheet).Range("SDPBI_Iyy_withReinf").column
        oXl.Sheets(output_sheet).Rows(ri).Select()
        oXl.Sheets(output_sheet).Rows(ri + 1).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
        ' Both inserts go at ri + 1, so two blank rows open under the source row, for example rows
        ' 41 and 42 under row 40.
        oXl.Sheets(output_sheet).Rows(ri + 1).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
        oXl.Sheets(output_sheet).rows(ri).copy()
        oXl.Sheets(output_sheet).Cells(ri + 1, 1).Select()
        oXl.Sheets(output_sheet).paste()
        oXl.Sheets(output_sheet).rows(ri).copy()
        oXl.Sheets(output_sheet).Cells(ri + 2, 1).Select()
        oXl.Sheets(output_sheet).paste()

        ' Reset so the two new rows are numbered from the Iyy row rather than continuing from the
        ' earlier counter value.
        counter = 0
        counter += 1
        oXl.Sheets(output_sheet).Cells(ri + counter, 2).Value = "Radii of Gyration rxx (Reinf. Only) ="
        oXl.Sheets(output_sheet).Cells(ri + counter, 5).Select()
        oWB.Worksheets(output_sheet).Names.Add(Name:="SDPBI_rxx_Reinf", RefersToR1C1:="='" & output_sheet & "'!R" & ri + counter & "C5")
        oXl.Sheets(output_sheet).Cells(ri + counter, 6).Value = "m"

        counter += 1
        oXl.Sheets(output_sheet).Cells(ri + counter, 2).Value = "Radii of Gyration ryy (Reinf. Only) ="
        oXl.Sheets(output_sheet).Cells(ri + counter, 5).Select()
        oWB.Worksheets(output_sheet).Names.Add(Name:="SDPBI_ryy_Reinf", RefersToR1C1:="='" & output_sheet & "'!R" & ri + counter & "C5")
        oXl.Sheets(output_sheet).Cells(ri + counter, 6).Value = "m"

        biax_upgrade_to_3_4()
    End Sub

    Public Sub biax_upgrade_to_3_4()
        txbStatus.AppendText(Environment.NewLine & "-->> Upgrading your INPUT file to current version...")

        statusStart.Text = "Upgrading... "

        oXl.Sheets(input_sheet).activate

        '* core type
        '************************************************************************************
        'editting data validation
        Dim pgset, Prow, Pcol As Integer
        With oXl.Sheets(input_sheet)
            Dim materialEntry As String = .Range("SDPBi_sectiontype").value

            ' Copies the Rectheight cell so the section-type cell takes on its formatting before
            ' the list validation is set.
            .Range("SDPBi_Rectheight").copy
            .Range("SDPBi_sectiontype").select()
            .paste()
            Prow = .Range("SDPBi_sectiontype").row
            Pcol = .Range("SDPBi_sectiontype").column

            ' Sets a stop-style list so only the five listed section types can be entered.
            With .Cells(Prow, Pcol).Validation
                'REF: https://docs.microsoft.com/en-us/office/vba/api/excel.xlformatconditionoperator
                .Add(Type:=Excel.XlDVType.xlValidateList, AlertStyle:=Excel.XlDVAlertStyle.xlValidAlertStop, Operator:=Excel.XlFormatConditionOperator.xlBetween, _
                     Formula1:="Rectangle,Circle,Custom,Import DXF,Relative DXF")

                .IgnoreBlank = True
                .InCellDropdown = True
                .InputTitle = ""
                .ErrorTitle = ""
                .InputMessage = ""
                .ErrorMessage = "Please select an input from the list only."
                .ShowInput = True
                .ShowError = True

            End With

            ' Restores the value saved before the paste, keeping the user's choice.
            .Range("SDPBi_sectiontype").value = materialEntry
        End With

        '* reinforcement type
        '************************************************************************************
        'editting data validation
        With oXl.Sheets(input_sheet)
            ' Same save, paste, validate and restore sequence as the section-type cell above.
            Dim reinftype As String = .Range("SDPBi_Reinftype").value

            .Range("SDPBi_Rectheight").copy
            .Range("SDPBi_Reinftype").select()
            .paste()
            Prow = .Range("SDPBi_Reinftype").row
            Pcol = .Range("SDPBi_Reinftype").column

            With .Cells(Prow, Pcol).Validation
                'REF: https://docs.microsoft.com/en-us/office/vba/api/excel.xlformatconditionoperator
                .Add(Type:=Excel.XlDVType.xlValidateList, AlertStyle:=Excel.XlDVAlertStyle.xlValidAlertStop, Operator:=Excel.XlFormatConditionOperator.xlBetween, _
                     Formula1:="Rectangle,Circle,Custom,Import DXF,Relative DXF")

                .IgnoreBlank = True
                .InCellDropdown = True
                .InputTitle = ""
                .ErrorTitle = ""
                .InputMessage = ""
                .ErrorMessage = "Please select an input from the list only."
                .ShowInput = True
                .ShowError = True

            End With

            .Range("SDPBi_Reinftype").value = reinftype
        End With

        ' Records the current version in the workbook so it is reported at that version.
        oXl.Sheets(input_sheet).Range("Analysistype").Value = "BIAXIAL ANALYSIS v" & current_version
        upgrade = True
        txbStatus.AppendText(Environment.NewLine & "-->> Your INPUT file has been successfully upgraded to current version.")
        statusStart.Text = "Upgrade Completed... "

        ' Continues the chain to the final step.
        biax_upgrade_to_5_3()

    End Sub
    ''' <summary>
    ''' Repeats the version stamp and the flag, so they are also set when this step is called
    ''' directly.
    ''' </summary>
    Public Sub biax_upgrade_to_5_3()
        oXl.Sheets(input_sheet).Range("Analysistype").Value = "BIAXIAL ANALYSIS v" & current_version
        upgrade = True
    End Sub

End Class
