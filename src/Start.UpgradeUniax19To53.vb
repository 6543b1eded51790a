' Upgrades an older uniaxial-analysis INPUT workbook, opened through oXl, by running version steps
' in a chain, where each step calls the next. Entering at 1.9 therefore runs 2.0, 2.2, 3.5 and 5.3
' in that order. Steps 2.2 and 3.5 change the sheet layout and rebuild the section-type dropdown.
' Steps 2.2, 3.5 and 5.3 each write current_version into the Analysistype cell, set the shared
' upgrade flag and report progress in txbStatus and statusStart.
Option Explicit On
Imports System.Runtime.CompilerServices
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.FileIO
Imports System.Math

Partial Public Class Start
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Makes no layout change of its own and only hands on to the 2.2 step.
    ''' </summary>
    Sub uniax_upgrade_to_2_0()
        Call uniax_upgrade_to_2_2()
    End Sub

    Sub uniax_upgrade_to_1_9()
        ' No layout change of its own: goes on to the 2.0 step.
        Call uniax_upgrade_to_2_0()
    End Sub

    Sub uniax_upgrade_to_3_5()
        txbStatus.AppendText(Environment.NewLine & "-->> Upgrading your INPUT file to current version...")
        statusStart.Text = "Upgrading... "

        Dim row, col As Integer
        Dim sectiontype As String

        With oXl.Sheets(input_sheet)
            .activate

            ' The paste below overwrites the cell's value, so the chosen section type is kept here
            ' and written back afterwards.
            sectiontype = .Range("SDPBi_sectiontype").value
            ' Pasting the SDPBi_Rectheight cell onto the section-type cell gives it that cell's
            ' formatting before the validation list is added.
            .Range("SDPBi_Rectheight").copy
            .Range("SDPBi_sectiontype").select
            .paste
            row = .Range("SDPBi_sectiontype").row
            col = .Range("SDPBi_sectiontype").column
            With .Cells(row, col).Validation
                ' This list adds "Relative DXF" and "Relative Varying DXF" to the entries set by
                ' the 2.2 step, so it is the dropdown the workbook ends with.
                .Add(Type:=Excel.XlDVType.xlValidateList, AlertStyle:=Excel.XlDVAlertStyle.xlValidAlertStop, _
                    Operator:=Excel.XlFormatConditionOperator.xlBetween, Formula1:="Rectangle,Custom,Import DXF,Relative DXF,Varying DXF,Relative Varying DXF,Varying Custom")
                .IgnoreBlank = True
                .InCellDropdown = True
                .InputTitle = ""
                .ErrorTitle = ""
                .InputMessage = ""
                .ErrorMessage = "Please select an input from the list only."
                .ShowInput = True
                .ShowError = True
            End With
            .Range("SDPBi_sectiontype").value = sectiontype
        End With

        oXl.Sheets(input_sheet).Range("Analysistype").Value = "UNIAXIAL ANALYSIS v" & CType(current_version, String)
        upgrade = True
        txbStatus.AppendText(Environment.NewLine & "-->> Your INPUT file has been successfully upgraded to current version.")
        statusStart.Text = "Upgrade Completed... "

        ' Goes on to the final step, which stamps the version again.
        Call uniax_upgrade_to_5_3()
    End Sub

    ''' <summary>
    ''' Last link of the chain: it makes no layout change and calls nothing further.
    ''' </summary>
    Sub uniax_upgrade_to_5_3()
        oXl.Sheets(input_sheet).Range("Analysistype").Value = "UNIAXIAL ANALYSIS v" & CType(current_version, String)
        upgrade = True

        txbStatus.AppendText(Environment.NewLine & "-->> Your INPUT file has been successfully upgraded to current version.")
        statusStart.Text = "Upgrade Completed... "
    End Sub


    Sub uniax_upgrade_to_2_2()
        txbStatus.AppendText(Environment.NewLine & "-->> Upgrading your INPUT file to current version...")
        statusStart.Text = "Upgrading... "

        oXl.Sheets(input_sheet).Range("Analysistype").Value = "UNIAXIAL ANALYSIS v" & CType(current_version, String)

        Dim row, col As Integer
        With oXl.Sheets(input_sheet)
            .activate
            '=======================================================================
            'Update table for User-Defined Material Curve
            row = .Range("SDPBi_UMCCheckstart").row + 3
            .Rows(row).Select()
            .Rows(row).insert(shift:=Microsoft.Office.Interop.Excel.XlInsertShiftDirection.xlShiftDown)

            col = .Range("SDPBi_UMCCheckstart").column
            .Cells(row, col).Value = "Custom Section No (Varying)"

            '=======================================================================
            'Update table for XYZ coordinates
            row = .Range("SDPbi_Sectioncoord").row
            col = .Range("SDPbi_Sectioncoord").column
            .Rows(row).select()
            .Rows(row).insert(shift:=Microsoft.Office.Interop.Excel.XlInsertShiftDirection.xlShiftDown)
            .Range("SDPbi_Sectioncoord").copy
            .Cells(row, col).Select()
            .paste()
            ' With this format the value 1 displays as "Section-1".
            .Cells(row, col).NumberFormat = """Section-""0"
            .Cells(row, col).Value = "1"

            '=======================================================================
            Dim sectiontype As String
            ' The value is kept for the same reason as in the 3.5 step: the paste from
            ' SDPBi_CCUltStrain replaces it.
            sectiontype = (.range("SDPBi_sectiontype").value)

            row = .Range("SDPBi_sectiontype").row
            col = .Range("SDPBi_sectiontype").column
            .Range("SDPBi_CCUltStrain").copy
            .Cells(row, col).Select()
            .paste()

            With .Cells(row, col).Validation
                .Add(Type:=Excel.XlDVType.xlValidateList, AlertStyle:=Excel.XlDVAlertStyle.xlValidAlertStop, _
                    Operator:=Excel.XlFormatConditionOperator.xlBetween, Formula1:="Rectangle,Custom,Import DXF,Varying DXF,Varying Custom")
                .IgnoreBlank = True
                .InCellDropdown = True
                .InputTitle = ""
                .ErrorTitle = ""
                .InputMessage = ""
                .ErrorMessage = "Please select an input from the list only."
                .ShowInput = True
                .ShowError = True
            End With
            .range("SDPBi_sectiontype").value = sectiontype
            ' Ends copy mode so the copied range no longer stays marked on the sheet.
            oXl.CutCopyMode = False
        End With

        '======================================================================
        'Update table for output
        With oXl.Sheets(output_sheet)
            .activate

            ' Adds the lever-arm row twelve rows below SDPBi_UMCOutput. It copies the row above so
            ' the new row takes its formatting, then replaces the text in column 1 with the new
            ' label.
            row = .Range("SDPBi_UMCOutput").row + 12
            col = .Range("SDPBi_UMCOutput").column
            .Rows(row).Select()
            .Rows(row).insert(shift:=Microsoft.Office.Interop.Excel.XlInsertShiftDirection.xlShiftDown)
            .Rows(row - 1).copy()
            .Cells(row, 1).Select()
            .paste()
            .Cells(row, 1).Value = "Lever Arm,z (m)"
            oXl.CutCopyMode = False
        End With

        upgrade = True

        txbStatus.AppendText(Environment.NewLine & "-->> Your INPUT file has been successfully upgraded to current version.")
        statusStart.Text = "Upgrade Completed... "

        ' Runs the 3.5 step after this one, so its dropdown list replaces the one set here.
        Call uniax_upgrade_to_3_5()
    End Sub

End Class
