' Upgrades an open biaxial workbook step by step through Excel interop. Each step edits one sheet,
' then calls the next step, so one call to biax_upgrade_to_1_5 runs the whole chain. Rows are
' found through existing workbook names, and new names are added for the cells the upgrade
' creates.
Imports Microsoft.Office.Interop

Partial Public Class Start
    Inherits System.Windows.Forms.Form

    Public Sub biax_upgrade_to_1_5()


        'change status label
        statusStart.Text = "Upgrading... "

        Dim sheet As String = input_sheet
        Dim i As Integer = 0

        'activate data entry sheet
        oXl.Sheets(sheet).activate()

        'get ranges
        Dim LastRow As Integer = oXl.Sheets(sheet).Range("SDPBi_IRCcrackwidth").row
        Dim LastCol As Integer = oXl.Sheets(sheet).Range("SDPBi_IRCcrackwidth").column

        'insert new rows
        oXl.Sheets(sheet).Rows(LastRow + 1).Select
        ' Shifting down at LastRow + 1 puts a blank row directly under the crack-width row, so the
        ' new cover label and its name land there.
        oXl.Sheets(sheet).Rows(LastRow + 1).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
        i = 1

        'write data
        oXl.Sheets(sheet).Cells(LastRow + i, 2).Value = "Cover to Longitudinal Reinf."
        oXl.Sheets(sheet).Cells(LastRow + i, 5).Select
        ' The name is built in R1C1 form. For example, if the crack-width cell is on row 20, the
        ' name refers to ='sheet'!R21C5, the value cell of the new row.
        oWB.Worksheets(sheet).Names.Add(Name:="SDPBi_IRCCover", RefersToR1C1:="='" & input_sheet & "'" & "!R" & (LastRow + i) & "C5")
        oXl.Sheets(sheet).Cells(LastRow + i, 6).Value = "mm"

        'go to next upgrade
        biax_upgrade_to_1_6()
    End Sub

    Public Sub biax_upgrade_to_1_6()

        'change status label
        statusStart.Text = "Upgrading... "

        Dim sheet As String = output_sheet
        Dim i As Integer = 0

        'activate output sheet
        oXl.Sheets(sheet).activate()

        'get ranges
        Dim LastRow As Integer = oXl.Sheets(sheet).Range("SDPBi_Outstart").row - 6
        Dim LastCol As Integer = oXl.Sheets(sheet).Range("SDPBi_Outstart").column

        'insert new rows
        oXl.Sheets(sheet).Rows(LastRow).Select
        ' Two blank rows give room for the heading and the first value row.
        oXl.Sheets(sheet).Rows(LastRow + 1).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)
        oXl.Sheets(sheet).Rows(LastRow + 1).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)

        'write data
        i = i + 1
        oXl.Sheets(sheet).Cells(LastRow + i, 1).Value = "Section Details"
        oXl.Sheets(sheet).Cells(LastRow + i, 1).Font.Underline = Excel.XlUnderlineStyle.xlUnderlineStyleSingle

        i = i + 1
        oXl.Sheets(sheet).Cells(LastRow + i, 2).Value = "Cross-Sectional Area ="
        oXl.Sheets(sheet).Cells(LastRow + i, 5).Select
        oWB.Worksheets(sheet).Names.Add(Name:="SDPBI_XArea", RefersToR1C1:="='" & sheet & "'" & "!R" & (LastRow + i) & "C5")
        oXl.Sheets(sheet).Cells(LastRow + i, 6).Value = "m²"
        ' A blank row is inserted below each value row before i advances, so the next label always
        ' has an empty row. Continuing the example, the rows are 26, 27 and 28.
        oXl.Sheets(sheet).Rows(LastRow + i + 1).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)

        i = i + 1
        oXl.Sheets(sheet).Cells(LastRow + i, 2).Value = "Area of Reinforcement ="
        oXl.Sheets(sheet).Cells(LastRow + i, 5).Select
        oWB.Worksheets(sheet).Names.Add(Name:="SDPBI_ReinfArea", RefersToR1C1:="='" & sheet & "'" & "!R" & (LastRow + i) & "C5")
        oXl.Sheets(sheet).Cells(LastRow + i, 6).Value = "mm²"
        oXl.Sheets(sheet).Rows(LastRow + i + 1).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)

        i = i + 1
        oXl.Sheets(sheet).Cells(LastRow + i, 2).Value = "Number of Bars ="
        oXl.Sheets(sheet).Cells(LastRow + i, 5).Select
        oWB.Worksheets(sheet).Names.Add(Name:="SDPBI_BarNos", RefersToR1C1:="='" & sheet & "'" & "!R" & (LastRow + i) & "C5")
        oXl.Sheets(sheet).Rows(LastRow + i + 1).insert(shift:=Excel.XlInsertShiftDirection.xlShiftDown)

        'go to next upgrade
        biax_upgrade_to_1_8()
    End Sub

    ''' <summary>
    ''' This step makes no sheet changes and only passes on to the next upgrade.
    ''' </summary>
    Public Sub biax_upgrade_to_1_8()

        'change status label
        statusStart.Text = "Upgrading... "

        'go to next upgrade
        biax_upgrade_to_1_9()
    End Sub

End Class
