' Takes an open Excel workbook, finds its input sheet, reads which analysis it asks for, brings
' older files up to the program's version, and starts the matching analysis. startanalysis first
' settles input_sheet and output_sheet, either by scanning sheet names or by asking the user. It
' then reads the analysis type and version from the named range "Analysistype". A file from a
' newer version is rejected and closed. Otherwise the licence check runs and sets verify, and the
' analysis routine runs only when verify is "Fine".
Imports System.Data.OleDb
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports Binding = Microsoft.Office.Interop.Excel.Binding
Imports Hasp
Imports Newtonsoft.Json
Imports REX = System.Text.RegularExpressions

Partial Public Class Start
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Built from Major and Minor joined by a dot and parsed with Val, so version 5.3 gives the
    ''' Double 5.3. Version numbers read from the workbook are compared against this value.
    ''' </summary>
    Private current_version As Double = Val(My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor)
    ''' <summary>
    ''' Text of the "Analysistype" named range on the input sheet: an analysis name prefix followed
    ''' by a version number.
    ''' </summary>
    Private analysisoption As String
    ''' <summary>
    ''' Set True before any upgrade runs. Upgrade routines may clear it; a False value makes
    ''' startanalysis leave straight after the upgrade, with no success message, no licence check
    ''' and no analysis.
    ''' </summary>
    Private upgrade As Boolean

    Public Sub startanalysis()
        Dim endofanalysisstring As Integer
        Dim versionread As Double
        Dim option_unrecognized As Boolean
        Dim sheetname As String
        Dim temp_input_sheet As String
        Dim ss As Integer
        Me.Cursor = Cursors.WaitCursor
        ' The scan runs only when no input sheet is set yet. In VB a String compared with Nothing
        ' is also equal when empty, so "" triggers the scan as well.
        If input_sheet = Nothing Then
            Dim ws As Integer
            ss = oXl.Worksheets.Count
            ' Starts at 1, so after the loop 1 means no INPUT sheet was found and 2 means exactly
            ' one was found.
            Dim count_input As Integer = 1
            For ws = 1 To ss
                sheetname = oXl.Worksheets(ws).name
                ' The length guard keeps Substring(0, 5) from throwing on names shorter than five
                ' characters. The prefix test is case-sensitive, and temp_input_sheet ends up
                ' holding the last match.
                If Len(sheetname) >= 5 Then
                    If sheetname.Substring(0, 5) = "INPUT" Then
                        temp_input_sheet = sheetname
                        count_input += 1
                    End If
                End If


            Next
            ' No sheet name starts with "INPUT": the file is reported as invalid and closed
            ' without saving.
            If count_input = 1 Then
                txbStatus.AppendText(System.Environment.NewLine + "-->> Error Occured...")
                txbStatus.AppendText(System.Environment.NewLine + "XXXXXXX Excel File Selected Is Not a Valid Input File")
                statusStart.Text = "Error Occured... Excel File Selected Is Not a Valid Input File "
                BringToFront()
                Me.Select()
                closefilewithoutsave()
                Me.Cursor = Cursors.Default
                input_sheet = Nothing
                Exit Sub
            ElseIf count_input - 1 = 1 Then
                input_sheet = temp_input_sheet
                If Len(input_sheet) > 5 Then
                    ' The output sheet keeps the input sheet's suffix: "INPUT_A" gives "OUTPUT_A",
                    ' while a bare "INPUT" gives "OUTPUT".
                    output_sheet = "OUTPUT" + input_sheet.Substring(5, Len(input_sheet) - 5)
                Else
                    output_sheet = "OUTPUT"
                End If
            Else
                ' Several INPUT sheets exist, so the user picks one from a dialog.
                Dim sheetsel = New Select_INPUT_Sheet
                If sheetsel.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    input_sheet = sheetsel.ComboBox1.SelectedItem.ToString
                    sheetsel = Nothing
                    ' With an empty pick only a message is shown; output_sheet is left unchanged
                    ' and execution carries on to the range read below.
                    If input_sheet = "" Then
                        MsgBox("Please Select an INPUT Sheet To work On.", microsoft.VisualBasic.MsgBoxStyle.Critical, My.Settings.App_Name)
                    ElseIf Len(input_sheet) > 5 Then
                        output_sheet = "OUTPUT" + input_sheet.Substring(5, Len(input_sheet) - 5)
                    Else
                        output_sheet = "OUTPUT"
                    End If
                Else
                    ' Cancelling the dialog closes the workbook, quits Excel and ends the whole
                    ' application with End.
                    oXl.ActiveWorkbook.Close()
                    oXl.Quit()
                    End
                End If
            End If
        End If
        Try
            ' Any failure here, such as a missing sheet or a missing "Analysistype" range, is
            ' treated as an invalid input file.
            analysisoption = oXl.Sheets(input_sheet).Range("Analysistype").value

        Catch
            txbStatus.AppendText(System.Environment.NewLine + "-->> Error Occured...")
            txbStatus.AppendText(System.Environment.NewLine + "XXXXXXX Excel File Selected Is Not a Valid Input File")
            statusStart.Text = "Error Occured... Excel File Selected Is Not a Valid Input File "
            BringToFront()
            Me.Select()
            closefilewithoutsave()
            Me.Cursor = Cursors.Default
            input_sheet = Nothing
            Exit Sub
        End Try


        BringToFront()
        Me.Select()
        ' Cleared by whichever analysis block matches. Each block is a separate If, but no prefix
        ' is the start of another, so at most one block matches.
        option_unrecognized = True
        upgrade = True 'global variable
        Dim i = Len(analysisoption)

        ' The version starts two characters after the prefix: with "BIAXIAL ANALYSIS" (16
        ' characters) the Substring begins at index 18. That text is converted implicitly to
        ' Double.
        If analysisoption.StartsWith("BIAXIAL ANALYSIS") = True Then
            endofanalysisstring = Len("BIAXIAL ANALYSIS") + 2
            versionread = analysisoption.Substring(endofanalysisstring)
            ' versionread is local and none of these calls can change it, and the tests below do
            ' not overlap, so at most one upgrade routine runs per file. A version that matches no
            ' test runs none, and the success message still follows.
            If versionread < current_version Then
                If versionread = 1.3 Then
                    biax_upgrade_to_1_4()
                End If
                If versionread = 1.4 Then biax_upgrade_to_1_5()
                If versionread = 1.5 Then biax_upgrade_to_1_6()
                ' 1.6 and 1.7 both go to the same 1.8 upgrade.
                If versionread = 1.6 Then biax_upgrade_to_1_8()
                If versionread = 1.7 Then biax_upgrade_to_1_8()
                If versionread = 1.8 Then biax_upgrade_to_1_9()
                If versionread = 1.9 Then biax_upgrade_to_2_0()
                ' Any version from 2 to 2.9, for example 2.5, goes straight to the 3.1 upgrade.
                If versionread >= 2 And versionread <= 2.9 Then biax_upgrade_to_3_1()
                If versionread = 3.1 Then biax_upgrade_to_3_2()
                If versionread = 3.2 Then biax_upgrade_to_3_3()
                If versionread = 3.3 Then biax_upgrade_to_3_4()
                ' Covers 3.4 and up, excluding 5.3.
                If versionread >= 3.4 And versionread < 5.3 Then biax_upgrade_to_5_3()
                If upgrade = False Then Exit Sub

                MsgBox("Input file successfully upgraded To Current Version.", microsoft.VisualBasic.MsgBoxStyle.Information)
            ElseIf versionread > current_version Then
                txbStatus.AppendText(System.Environment.NewLine + "-->> Error Occured...")
                txbStatus.AppendText(System.Environment.NewLine + "XXXXXXX Input file selected Is Of Later version And Not compatible With current version.")
                statusStart.Text = "Error Occured... Please upgrade your software."
                BringToFront()
                Me.Select()
                input_sheet = Nothing
                closefilewithoutsave()
                Me.Cursor = Cursors.Default
                Exit Sub

            End If
            ' Reached when the file's version equals current_version or after an upgrade. The
            ' licence check is expected to set verify, which alone decides whether the analysis
            ' starts.
            license_biax_check()
            If verify = "Fine" Then BIAX.designstart()
            ' Cleared even when the licence check fails, so a valid option with no licence does
            ' not also report "Analysis Option selected Is Not Valid".
            option_unrecognized = False
        End If

        If analysisoption.StartsWith("BASE PRESSURE") = True Then
            endofanalysisstring = Len("BASE PRESSURE") + 2
            versionread = analysisoption.Substring(endofanalysisstring)
            If versionread < current_version Then
                ' Any older version goes through the one upgrade routine; no per-version choice is
                ' made here.
                base_upgrade()
                If upgrade = False Then Exit Sub

                MsgBox("Input file successfully upgraded To Current Version.", MsgBoxStyle.Information)
            ElseIf versionread > current_version Then
                txbStatus.AppendText(System.Environment.NewLine + "-->> Error Occured...")
                txbStatus.AppendText(System.Environment.NewLine + "XXXXXXX Input file selected Is Of Later version And Not compatible With current version.")
                statusStart.Text = "Error Occured... Please upgrade your software."
                BringToFront()
                Me.Select()
                input_sheet = Nothing
                closefilewithoutsave()
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            ' Same gate as for biaxial: the design starts only when verify is "Fine".
            license_base_pressure_check()
            If verify = "Fine" Then Base_Pressure.Designstart()
            option_unrecognized = False
        End If

        If analysisoption.StartsWith("UNIAXIAL ANALYSIS") = True Then
            endofanalysisstring = Len("UNIAXIAL ANALYSIS") + 2
            versionread = analysisoption.Substring(endofanalysisstring)
            If versionread < current_version Then

                ' Files older than 1.6 match none of these tests, so no uniaxial upgrade routine
                ' runs for them.
                If versionread = 1.6 Then uniax_upgrade_to_1_8()
                If versionread = 1.7 Then uniax_upgrade_to_1_8()
                If versionread = 1.8 Then uniax_upgrade_to_1_9()
                If versionread = 1.9 Then uniax_upgrade_to_2_0()
                ' Versions 2, 2.1 and 2.2 all go to the 2.2 upgrade.
                If versionread = 2 Then uniax_upgrade_to_2_2()
                If versionread = 2.1 Or versionread = 2.2 Then uniax_upgrade_to_2_2()
                ' The range runs from 2.3 to 3.4 inclusive; the next test starts at 3.5, up to but
                ' excluding 5.3.
                If versionread >= 2.3 And versionread <= 3.4 Then uniax_upgrade_to_3_5()
                If versionread >= 3.5 And versionread < 5.3 Then uniax_upgrade_to_5_3()

                If upgrade = False Then Exit Sub

                MsgBox("Input file successfully upgraded To Current Version.", MsgBoxStyle.Information)
            ElseIf versionread > current_version Then
                txbStatus.AppendText(System.Environment.NewLine + "-->> Error Occured...")
                txbStatus.AppendText(System.Environment.NewLine + "XXXXXXX Input file selected Is Of Later version And Not compatible With current version.")
                statusStart.Text = "Error Occured... Please upgrade your software."
                BringToFront()
                Me.Select()
                input_sheet = Nothing
                closefilewithoutsave()
                Me.Cursor = Cursors.Default
                Exit Sub
            End If

            license_uniax_check()
            If verify = "Fine" Then UNIAX.designstart()
            option_unrecognized = False
        End If

        If analysisoption.StartsWith("STRUCTURAL ANALYSIS") = True Then
            endofanalysisstring = Len("STRUCTURAL ANALYSIS") + 2
            versionread = analysisoption.Substring(endofanalysisstring)
            If versionread < current_version Then
                ' Any older version goes through the one upgrade routine.
                structural_upgrade()
                If upgrade = False Then Exit Sub

                MsgBox("Input file successfully upgraded To Current Version.", MsgBoxStyle.Information)
            ElseIf versionread > current_version Then
                txbStatus.AppendText(System.Environment.NewLine + "-->> Error Occured...")
                txbStatus.AppendText(System.Environment.NewLine + "XXXXXXX Input file selected Is Of Later version And Not compatible With current version.")
                statusStart.Text = "Error Occured... Please upgrade your software."
                BringToFront()
                Me.Select()
                input_sheet = Nothing
                closefilewithoutsave()
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            license_str_check()
            If verify = "Fine" Then StrAnalysis.Structuralanalysisvbnet()
            option_unrecognized = False
        End If

        ' Unlike the other prefixes this one is mixed case, and StartsWith compares
        ' case-sensitively, so the cell text must match exactly.
        If analysisoption.StartsWith("Profile Interpolation") = True Then
            endofanalysisstring = Len("Profile Interpolation") + 2
            versionread = analysisoption.Substring(endofanalysisstring)
            If versionread < current_version Then
                profile_upgrade()
                If upgrade = False Then Exit Sub

                MsgBox("Input file successfully upgraded To Current Version.", MsgBoxStyle.Information)
            ElseIf versionread > current_version Then
                txbStatus.AppendText(System.Environment.NewLine + "-->> Error Occured...")
                txbStatus.AppendText(System.Environment.NewLine + "XXXXXXX Input file selected Is Of Later version And Not compatible With current version.")
                statusStart.Text = "Error Occured... Please upgrade your software."
                BringToFront()
                Me.Select()
                input_sheet = Nothing
                closefilewithoutsave()
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            license_profile_check()
            If verify = "Fine" Then vertical_profile()
            option_unrecognized = False
        End If

        If analysisoption.StartsWith("REPORT GENERATION") = True Then
            endofanalysisstring = Len("REPORT GENERATION") + 2
            versionread = analysisoption.Substring(endofanalysisstring)
            If versionread < current_version Then
                ' Files below 3.5 take a separate upgrade routine; 3.5 and later share
                ' report_gen_upgrade.
                If versionread < 3.5 Then
                    report_gen_upgrade_3_5()
                Else
                    report_gen_upgrade()
                End If
                If upgrade = False Then Exit Sub
                MsgBox("Input file successfully upgraded To Current Version.", MsgBoxStyle.Information)
            ElseIf versionread > current_version Then
                txbStatus.AppendText(System.Environment.NewLine + "-->> Error Occured...")
                txbStatus.AppendText(System.Environment.NewLine + "XXXXXXX Input file selected Is Of Later version And Not compatible With current version.")
                statusStart.Text = "Error Occured... Please upgrade your software."
                BringToFront()
                Me.Select()
                input_sheet = Nothing
                closefilewithoutsave()
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            license_report_gen_check()
            If verify = "Fine" Then report_generation_program()
            option_unrecognized = False
        End If

        If analysisoption.StartsWith("TENDON DATA GENERATION") = True Then
            endofanalysisstring = Len("TENDON DATA GENERATION") + 2
            versionread = analysisoption.Substring(endofanalysisstring)
            If versionread < current_version Then
                ' Any older version goes through the one upgrade routine.
                tendon_data_gen_upgrade()
                If upgrade = False Then Exit Sub

                MsgBox("Input file successfully upgraded To Current Version.", MsgBoxStyle.Information)
            ElseIf versionread > current_version Then
                txbStatus.AppendText(System.Environment.NewLine + "-->> Error Occured...")
                txbStatus.AppendText(System.Environment.NewLine + "XXXXXXX Input file selected Is Of Later version And Not compatible With current version.")
                statusStart.Text = "Error Occured... Please upgrade your software."
                BringToFront()
                Me.Select()
                input_sheet = Nothing
                closefilewithoutsave()
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            license_tendon_data_gen_check()
            If verify = "Fine" Then tendon_data_generation_program()
            option_unrecognized = False
        End If

        ' No known prefix matched. input_sheet is cleared so that the next call scans the workbook
        ' again.
        If option_unrecognized = True Then
            txbStatus.AppendText(System.Environment.NewLine + "-->> Error Occured...")
            txbStatus.AppendText(System.Environment.NewLine + "XXXXXXX Analysis Option selected Is Not Valid")
            statusStart.Text = "Error Occured... Analysis Option selected Is Not Valid "
            BringToFront()
            Me.Select()
            input_sheet = Nothing 'used in writing output sheet 
            closefilewithoutsave()
        End If
        ' Reached only on paths that did not leave early; the upgrade-abort exits skip this reset
        ' and leave the wait cursor showing.
        Me.Cursor = Cursors.Default
    End Sub

End Class
