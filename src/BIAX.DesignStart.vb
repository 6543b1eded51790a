' Runs one biaxial section analysis against an open Excel workbook. It switches Excel to manual
' calculation, reads yes/no option flags from named ranges on the input sheet, then reads
' material, curve and section data and runs each enabled check in turn. Every step is guarded by
' the shared EndAnalysis field still holding "Run". The checks share the modular-ratio fields m
' and mdash and the ANALYSISTYPE label, so each check sets them just before it is called.
' GetSafeRange and SafeGetOffset wrap Excel range calls that can fail while Excel is busy and
' retry them.
Imports System.IO
Imports System
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Windows.Forms.MouseEventArgs
Imports System.Runtime.InteropServices

Partial Public Class BIAX
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Assumes Start already holds the open Excel application, the input and output sheet names and
    ''' the open_only and close_program switches.
    ''' </summary>
    Sub designstart()

        oXl = Start.oXl                    'application object of Opened file
        ' Manual calculation stops Excel recalculating on each cell write during the run. Each
        ' normal exit path below sets it back to automatic.
        oXl.Calculation = XlCalculation.xlCalculationManual

        Start.statusStart.Text = "Analyzing..."
        Start.txbStatus.Text = "--------------->> Starting Up Biaxial Analysis <<---------------"
        Start.txbStatus.AppendText(Environment.NewLine & "NOTE: Do not Click on MS-Excel, Until the Program is working!!!!!")
        Start.txbStatus.AppendText(Environment.NewLine & "Start Time -->> " & TimeOfDay)

        ReDim coord(500, 2)                                                                            'reinforcement coordinates
        ReDim reinfcoord(5000, 3)
        ' Every later step compares against "Run". Any other value left by an earlier step skips
        ' all remaining steps and ends in the error branch.
        EndAnalysis = "Run"
        stress_strain_curve_read = False
        phi = Math.PI
        sheet1 = Start.input_sheet                                                                 'sheet name from which input is read
        sheet2 = Start.output_sheet                                                                'sheet in which output is written


        With oXl.Sheets(sheet1)
            .Range("STATUS").Value = "ANALYSING"
        End With

        P = 1000
        ML = 1000
        MT = 1000

        clear_output_sheet()

        stresscheckyesno = oXl.Sheets(sheet1).Range("SDPBi_stresscheck").Value
        crackcheckyesno = oXl.Sheets(sheet1).Range("SDPBi_crackcheck").Value
        crackcheckIRCyesno = oXl.Sheets(sheet1).Range("SDPBi_crackcheckIRC").Value
        UMCyesno = oXl.Sheets(sheet1).Range("SDPBi_UMCcheck").Value
        UMC2yesno = oXl.Sheets(sheet1).Range("SDPBi_UMC2check").Value
        MxxMyyyesno = oXl.Sheets(sheet1).Range("SDPBi_Mxxmyy").Value
        Outputyesno = oXl.Sheets(sheet1).Range("SDPBi_Outputgen").Value
        NMchartyesno = oXl.Sheets(sheet1).Range("SDPBi_NMChart").Value
        Resistfactoryesno = oXl.Sheets(sheet1).Range("SDPBi_resistfacyesno").Value
        Dim analysistype_value As Object = oXl.Sheets(sheet1).Range("Analysistype").Value

        ' The comparison is exact, so a blank cell or any text other than "Yes" leaves
        ' rotation_freeze False.
        If (oXl.Sheets(sheet1).Range("SDPBi_NARot").Value = "Yes") Then
            rotation_freeze = True
        Else
            rotation_freeze = False
        End If

        ' In open-only mode the sheet's flags are overridden. UMC is forced on only so that the
        ' stress-strain curves are read at the next step; the run exits before any check executes.
        If Start.open_only = True Then
            UMCyesno = "Yes"
            stresscheckyesno = "No"
            crackcheckyesno = "No"
            crackcheckIRCyesno = "No"
            UMC2yesno = "No"
            MxxMyyyesno = "No"
            Outputyesno = "No"
            NMchartyesno = "No"
            Resistfactoryesno = "No"
        End If

        If EndAnalysis = "Run" Then
            Start.txbStatus.AppendText(Environment.NewLine & "-->> Reading Material Properties & Codal Provisions")
            propertiesinput()
        End If

        ' Curves are read only when at least one of the four ultimate-type analyses is enabled.
        ' The stress and crack checks do not trigger the read.
        If (EndAnalysis = "Run" AndAlso (UMCyesno = "Yes" Or UMC2yesno = "Yes" Or NMchartyesno = "Yes" Or MxxMyyyesno = "Yes")) Then
            input_UMC_stress_strain_curves()
        End If

        ' Ec is captured after properties and curves are read but before the section is read.
        ' Later ultimate checks build m from this value, e.g. Es = 200000 and Ec = 25000 give m =
        ' mdash = 8.
        Ec_default = Ec

        If EndAnalysis = "Run" Then
            Start.txbStatus.AppendText(Environment.NewLine & "-->> Reading Section & Reinforcement Details")
            sectioninput()
        End If

        If EndAnalysis = "Run" Then
            If Outputyesno = "Yes" Then
                m = Es / Ec_default
                mdash = Es / Ec_default
                output_section_details()
            End If
        End If

        ' Open-only mode stops here, before any check, and shows the form only when verify is
        ' "Fine" after the license call.
        If Start.open_only = True Then
            If EndAnalysis = "Run" Then
                Start.txbStatus.AppendText(Environment.NewLine & "-->> File Read Successfully")
                Start.txbStatus.AppendText(Environment.NewLine & "Completion Time -->> " & TimeOfDay)
                Start.statusStart.Text = "Completed..."
                oXl.Visible = True
                oXl.Calculation = XlCalculation.xlCalculationAutomatic
                oXl.Sheets(sheet1).Range("STATUS").Value = "DONE"

                ' Assigning DateTime.Now to a String converts it using the current culture's date
                ' and time format.
                Dim Time_string As String = DateTime.Now
                oXl.Sheets(sheet1).Range("STATUS").Offset(2, 0).Value = "Last Analyzed : " & Time_string
                license_biax_check()

                If verify = "Fine" Then
                    Me.Show()
                    biaxgraphical()
                End If

            Else
                Start.txbStatus.AppendText(Environment.NewLine & "-->> Error Occured.. Terminating..")
                Start.statusStart.Text = "Error Occured... Terminated..."
            End If
            ' On the failure branch, calculation is restored here because the success branch above
            ' does it itself.
            If EndAnalysis <> "Run" Then oXl.Calculation = XlCalculation.xlCalculationAutomatic
            Exit Sub
        End If

        ' The checks run in a fixed order: stress, both crack-width checks, then the four ultimate
        ' analyses. Each one overwrites m, mdash and ANALYSISTYPE first, because the values left
        ' by the previous check would otherwise carry over.
        If EndAnalysis = "Run" Then
            If stresscheckyesno = "Yes" Then
                ANALYSISTYPE = "Stress Check"
                m = mstress
                mdash = mdashstress
                Start.txbStatus.AppendText(Environment.NewLine & "-->> Performing Stress Check")
                stresscheckstart()
            End If
        End If

        If EndAnalysis = "Run" Then
            If crackcheckyesno = "Yes" Then
                ANALYSISTYPE = "Crack Width Check"
                m = mcrack
                mdash = mdashcrack
                Start.txbStatus.AppendText(Environment.NewLine & "-->> Performing Crack Width Check as per IRS/BS-5400")
                crackwidthcheckstart()
            End If
        End If

        If EndAnalysis = "Run" Then
            If crackcheckIRCyesno = "Yes" Then
                ANALYSISTYPE = "Crack Width Check"
                m = mcrack_IRC
                mdash = mdashcrack_IRC
                Start.txbStatus.AppendText(Environment.NewLine & "-->> Performing Crack Width Check as per IRC-112")
                IRC_crackwidthcheckstart()
            End If
        End If

        If EndAnalysis = "Run" Then
            If UMCyesno = "Yes" Then
                ' The ultimate analyses all reset to the short-term ratio Es/Ec_default,
                ' discarding the stress or crack ratios set above.
                m = Es / Ec_default
                mdash = m
                ANALYSISTYPE = "UMC"
                Start.txbStatus.AppendText(Environment.NewLine & "-->> Performing Ultimate Moment Capacity Check")
                UMCcalculationstart()
            End If
        End If

        If EndAnalysis = "Run" Then
            If UMC2yesno = "Yes" Then
                m = Es / Ec_default
                mdash = m
                ANALYSISTYPE = "UMC"
                Start.txbStatus.AppendText(Environment.NewLine & "-->> Performing Ultimate Moment Capacity Check")
                UMC2calculationstart()
            End If
        End If

        If EndAnalysis = "Run" Then
            If NMchartyesno = "Yes" Then
                m = Es / Ec_default
                mdash = m
                ANALYSISTYPE = "UMC"
                Start.txbStatus.AppendText(Environment.NewLine & "-->> Preparing P/M Charts")
                NMChartstart()
            End If
        End If

        If EndAnalysis = "Run" Then
            If MxxMyyyesno = "Yes" Then
                m = Es / Ec_default
                mdash = m
                ANALYSISTYPE = "UMC"
                Start.txbStatus.AppendText(Environment.NewLine & "-->> Preparing ML/MT Charts")
                MxxMyyforAxialloadstart()
            End If
        End If

        ' The program closes if either Start.close_program is set or the sheet's SDPBi_End cell is
        ' exactly "Yes". Either one is enough.
        Dim ec_P As Boolean
        If Start.close_program = True Then
            ec_P = True
        Else
            ec_P = False
        End If

        If oXl.Sheets(sheet1).Range("SDPBi_End").Value = "Yes" Then ec_P = True

        ' Safe access to sheet1's "STATUS" range
        Dim statusRange As Excel.Range = GetSafeRange(oXl.Sheets(sheet1), "STATUS")

        If EndAnalysis = "Run" Then
            Start.txbStatus.AppendText(Environment.NewLine & "-->> Analysis Successfully Completed")
            Start.txbStatus.AppendText(Environment.NewLine & "Completion Time -->> " & TimeOfDay)
            Start.statusStart.Text = "Completed..."
            ' This branch keeps the program open: Excel is made visible, STATUS is marked DONE,
            ' and the graphical view opens only when verify is "Fine".
            If ec_P = False Then
                oXl.Visible = True
                oXl.Calculation = XlCalculation.xlCalculationAutomatic
                statusRange.Value = "DONE"

                ' Updating "Last Analyzed" info
                Dim Time_string As String = DateTime.Now
                statusRange.Offset(2, 0).Value = "Last Analyzed : " & Time_string

                license_biax_check()
                If verify = "Fine" Then
                    Me.Show()
                    biaxgraphical()
                End If
            Else : Start.txbStatus.AppendText(Environment.NewLine & "-->> Closing the Program.")
                SafeSetCellValue(statusRange, "DONE")

                ' Updating "Last Analyzed" info with safe offset
                Dim Time_string As String = DateTime.Now
                System.Windows.Forms.Application.DoEvents()

                Dim targetCell As Excel.Range = SafeGetOffset(statusRange, 2, 0)
                SafeSetCellValue(targetCell, "Last Analyzed : " & Time_string)
                System.Windows.Forms.Application.DoEvents()
                oXl.Calculation = XlCalculation.xlCalculationAutomatic
                System.Windows.Forms.Application.DoEvents()
                ' Safe to exit
                System.Threading.Thread.Sleep(250)  ' small pause
                ' The exit is queued on a background task with a further 300 ms delay, so
                ' designstart returns before the application shuts down.
                Task.Run(Sub()
                             Threading.Thread.Sleep(300)
                             System.Windows.Forms.Application.Exit()
                         End Sub)
            End If

        Else
            Start.txbStatus.AppendText(Environment.NewLine & "-->> Error Occured.. Terminating..")
            Start.statusStart.Text = "Error Occured... Terminated..."
        End If
        ' This restores calculation when a step failed, since neither success branch runs in that
        ' case.
        If EndAnalysis <> "Run" Then oXl.Calculation = XlCalculation.xlCalculationAutomatic

    End Sub

    ''' <summary>
    ''' Tries up to 20 times, 250 ms apart (about 5 seconds in all), but only for one specific
    ''' HResult. Any other COM error is rethrown at once.
    ''' </summary>
    Private Function GetSafeRange(ByVal ws As Excel.Worksheet, ByVal name As String) As Excel.Range
        Dim retries As Integer = 20
        While retries > 0
            Try
                Return ws.Range(name)
            Catch ex As COMException
                If ex.HResult = -2147352565 Then
                    Threading.Thread.Sleep(250)
                    retries -= 1
                Else
                    Throw
                End If
            End Try
        End While
        ' Reached only after all retries failed with the retryable HResult.
        Throw New Exception("Range '" & name & "' not found after retries.")
    End Function

    ''' <summary>
    ''' Tries up to 40 times, 250 ms apart (about 10 seconds), for three specific HResults. It pumps
    ''' Windows messages before each wait so the UI and any pending COM calls can proceed.
    ''' </summary>
    Private Function SafeGetOffset(ByVal rng As Excel.Range, ByVal rowOffset As Integer, ByVal colOffset As Integer) As Excel.Range
        Dim retries As Integer = 40
        While retries > 0
            Try
                Return rng.Offset(rowOffset, colOffset)
            Catch ex As COMException
                Select Case ex.HResult
                    Case -2146777998, -2147418111, -2147352565
                        System.Windows.Forms.Application.DoEvents()
                        Threading.Thread.Sleep(250)
                        retries -= 1
                    ' Any other COM error propagates immediately without using up the retries.
                    Case Else
                        Throw
                End Select
            End Try
        End While
        ' Reached only when every attempt failed with one of the three retryable codes.
        Throw New Exception("Excel did not respond when trying to get Offset range.")
    End Function

End Class
