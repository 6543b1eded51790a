' Reads a base section and load cases from the input workbook, finds each case's compressed
' contact zone and the pressure at every vertex, writes them to the output sheet and shows the
' section. Sectioninput builds coord, a closed clockwise outline with its top vertex at the
' origin. Each case then runs findnathroughstrain, which bisects the neutral-axis depth in
' Stressthroughstrain and turns the section until the resisting moment points like the applied
' one, and then STRESSRESULTS. Nearly all state sits in shared fields (P, ML, MT, NA,
' rotationtheta, coord, nextcoord), so the call order matters. Mouse handlers keep zoom and pan
' values for redraws.
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Math

Partial Public Class Base_Pressure

    ''' <summary>
    ''' The Excel instance taken from Start.oXl in Designstart; every workbook read and write in
    ''' this class goes through it, with calculation left manual until the run ends.
    ''' </summary>
    Public oXl As Excel.Application

    Dim g As Graphics
    Dim pen1 As New Pen(Color.Black, 1)
    Dim pencrack As New Pen(Color.Blue, 1)
    Dim penNA As New Pen(Color.Red, 1)
    Dim pencross As New Pen(Color.Red, 2)
    Dim pencross_comp As New Pen(Color.Blue, 2)
    Dim pennode As New Pen(Color.DarkBlue, 1)
    Dim penoutline As New Pen(Color.Black, 1)
    Dim fontstring As New Font("Calibri", 12, FontStyle.Italic)
    Dim fontnode As New Font("Arial", 10)
    Dim fontstringmain As New Font("Calibri", 14, FontStyle.Italic)
    Dim drawFormat As New StringFormat
    ''' <summary>
    ''' resizing is set to "Yes" when a form resize starts and to "Done" when it ends.
    ''' </summary>
    Dim MMuresult, resizing As String
    Dim tempNA As Double
    Dim sectareafordisp, reinfareafordisp As Double
    Dim no_of_loadcases As Integer = 1000
    Dim rotation_freeze As Boolean
    Dim bmp_temp
    Dim temp_height, temp_width, temp_crop_X, temp_crop_Y As Double
    ''' <summary>
    ''' Zoom state: the focus-point maths uses overall_magnifier + 1 as the scale, so 0 is the
    ''' unzoomed view set by reset_scrolling, and a zoom box smaller than the picture drives it
    ''' below 0.
    ''' </summary>
    Dim overall_magnifier As Single = 1
    Dim scrolling As Boolean = False
    Dim initial_display As Boolean = False
    ''' <summary>
    ''' Set by both radio-button handlers; while True the picture-box mouse handlers ignore pan, box
    ''' zoom and wheel input.
    ''' </summary>
    Dim prevent_scrolling As Boolean = False

    Private backgroundcolor As Color

    Dim Hpic, Bpic As Integer
    Dim magnifier As Single
    Dim casenotoshow As Integer
    Dim ODRatio As Integer
    ''' <summary>
    ''' The working outline: coord(0, 0) holds the vertex count, columns 1 and 2 hold x and y (sheet
    ''' values divided by 1000) and column 0 holds a vertex id. After Sectioninput the first and
    ''' last rows are both the top vertex at (0, 0).
    ''' </summary>
    Dim coord(,) As Double
    ''' <summary>
    ''' The part of the outline on or above the trial neutral axis, in the rotated and shifted
    ''' frame, with its count in (0, 0). rotate, iterate and rotateforcrack size it coord(0, 0) + 50
    ''' because a vertex below the axis with both neighbours above adds two points.
    ''' </summary>
    Dim nextcoord(,) As Double
    ''' <summary>
    ''' Raw outer and void outlines as read. Sectioncheckforinput appends the void points to
    ''' inicoord with id 101, and iterate and rotateforcrack carry that id onto axis crossings next
    ''' to a void edge.
    ''' </summary>
    Dim inicoord(,), void_inicoord(,) As Double
    Dim voidexists As Boolean
    Dim temp_nextcoord(,) As Double
    Dim Concrete_area As Double
    Dim Concrete_area_out() As Double
    Dim Fck As Double
    Dim Ec As Double
    Dim Gmconc As Double
    Dim Fy As Double
    Dim Es As Double
    Dim Gmsteel As Double
    Dim PSconc As Double
    Dim PStensteel As Double
    Dim PScompsteel As Double
    Dim Ec_default As Double
    Dim sectiontype As String
    Dim rotationtheta As Double
    Dim thetainitial As Double
    Dim FinalILL, FinalITT, FinalILT, Finalcgx, Finalcgy, Finalarea As Double
    Dim ILL, ITT, ILT, CGX, CGY, Sectionarea As Double
    ''' <summary>
    ''' phi holds Math.PI (set in Designstart) and is used for every degree-radian conversion; eT
    ''' and eL are the load point moved into the rotated frame by rotate and iterate.
    ''' </summary>
    Dim eT1, eL1, eT, eL, eTd, eLd, phi, Concrete_cgx, Concrete_cgy As Double

    'Taper Bridge
    Dim B, H, b1, H1, haunch, d2, UMCCGX, UMCCGX2 As Double
    Dim UMCCGY, UMCILT, UMCILL, UMCITT As Double

    Dim ANALYSISTYPE As String
    ''' <summary>
    ''' Only element 1 is used: the number of load cases read by Base_pressure_checkstart.
    ''' </summary>
    Dim maxcasenos(6) As Integer

    Dim Outputyesno As String
    ''' <summary>
    ''' Strain at the top vertex of the rotated section (y = 0) for the current case; Stressstrain
    ''' scales it linearly down to zero at NA.
    ''' </summary>
    Dim maxstrainforstress As Double
    ''' <summary>
    ''' Row of ResultSigmaC that STRESSRESULTS fills; Base_stresscheckstartstep2 sets it for each
    ''' case.
    ''' </summary>
    Dim SNo_Global As Integer
    Dim m, mdash As Double
    Dim mstresstype, mdashstresstype As String
    Dim mstress, mdashstress As Double
    ''' <summary>
    ''' Case loads indexed by case number; only column 1 of Pcase, MLcase and MTcase is written or
    ''' read here.
    ''' </summary>
    Dim Pcase(,), MLcase(,), MTcase(,), SigmaC, SigmaSC As Double
    Dim SigmaST As Double
    ''' <summary>
    ''' Per-case results indexed by case number. ResultSigmaC is (case, vertex number) and holds
    ''' zero where a vertex is out of contact.
    ''' </summary>
    Dim Resulttheta(), NAresult(), Maxstrainresult(), ResultSigmaC(,) As Double
    ''' <summary>
    ''' Loads of the case being solved, and NA, the trial or final neutral-axis level in the rotated
    ''' frame: negative below the top vertex, with -10000 marking full contact.
    ''' </summary>
    Dim P, ML, MT, NA, theta, initialET As Double
    Dim initialEL, temp As Double
    Dim sheet1, sheet2 As String
    Dim base_pressure_checkyesno As String
    ''' <summary>
    ''' MLtofind and MTtofind are the moments the trial stress block produces, resolved back to the
    ''' L and T directions; laterthetaforUMC reads their angle.
    ''' </summary>
    Dim Ptofind, Mtofind, MLtofind, MTtofind As Double
    Dim maxstrainsteel, maxstrainconc_temp As Double
    ''' <summary>
    ''' Holds "Run" while the inputs are valid; Sectioninput and Sectioncheckforinput set "Exit" to
    ''' stop every later step.
    ''' </summary>
    Dim EndAnalysis As String
    Dim verify As String
    Dim selection As New Rectangle
    Dim m_Drawing As Boolean = False
    Dim m_PanStartPoint As Point
    Dim m_PanEndPoint As New Point
    ''' <summary>
    ''' The drag mode starts as a box zoom: square_click is True and line_click False.
    ''' </summary>
    Dim square_click As Boolean = True
    Dim line_click As Boolean = False
    Dim points(1) As Point
    Dim crop_X, crop_Y, crop_width, crop_height As Double
    Dim focus_point As Point
    Dim old_focus_point As Point
    ''' <summary>
    ''' Magnifier of the previous view, used as old_modifier + 1 when focus points are moved between
    ''' bitmaps; reset_scrolling sets it to 0.
    ''' </summary>
    Dim old_modifier As Double

    Public Sub New()
        InitializeComponent()
        ' PictureBox1_Paint is attached by hand here rather than through a Handles clause.
        AddHandler PictureBox1.Paint, AddressOf PictureBox1_Paint
    End Sub

    ''' <summary>
    ''' Runs one analysis from start to finish: sets Excel to manual calculation, clears the output
    ''' sheet and reads the section, then either only displays it (Start.open_only) or solves every
    ''' load case and writes the results. Each finishing path restores automatic calculation and
    ''' stamps STATUS. Once EndAnalysis is no longer "Run", the later steps are skipped and an error
    ''' line is written to the status box.
    ''' </summary>
    Sub Designstart()

        oXl = Start.oXl
        ' Manual calculation keeps Excel from recalculating after every cell the case loop writes;
        ' each exit path below sets it back to automatic.
        oXl.Calculation = Excel.XlCalculation.xlCalculationManual

        Start.statusStart.Text = "Analyzing..."
        Start.txbStatus.Text = "--------------->> Starting Up Base Pressure Analysis <<---------------"
        Start.txbStatus.AppendText(Environment.NewLine & "NOTE: Do not Click on MS-Excel, Until the Program is working!!!!!")
        Start.txbStatus.AppendText(Environment.NewLine & "Start Time -->> " & TimeOfDay)
        '--------------------------------------------------------------

        ReDim coord(500, 2)
        ' Every later step tests this flag, and Sectioninput may change it to "Exit".
        EndAnalysis = "Run"
        phi = Math.PI
        sheet1 = Start.input_sheet
        sheet2 = Start.output_sheet
        oXl.Sheets(sheet1).Range("STATUS").Value = "ANALYSING"
        '--------------------------------------------------------------
        'Setting this P, ML, MT to confirm it is not changing in the analysis
        P = 1000
        ML = 1000
        MT = 1000
        ' Clear_output_sheet writes to sheet2, so it has to come after the sheet names are set
        ' above.
        Clear_output_sheet()
        base_pressure_checkyesno = "Yes"
        Outputyesno = "Yes"
        rotation_freeze = False
        ' In open-only mode no cases are solved and nothing is written, so only the section view
        ' is offered.
        If Start.open_only = True Then
            base_pressure_checkyesno = "No"
            Outputyesno = "No"
        End If
        ' mstress and mdashstress are copied into m and mdash again before each case.
        mstress = 10
        mdashstress = 10

        'Set for interpolation of moment area delta function
        m = mstress
        mdash = mdashstress
        ' Ec turns strain into pressure in Stressthroughstrain and STRESSRESULTS; Ec_default keeps
        ' this starting value.
        Ec = 20000
        Ec_default = Ec

        If EndAnalysis = "Run" Then
            Start.txbStatus.AppendText(Environment.NewLine & "-->> Reading Section Details")
            ' Sectioninput fills coord and may set EndAnalysis to "Exit" on bad section data.
            Sectioninput()
        End If
        If Start.open_only = True Then
            If EndAnalysis = "Run" Then
                Start.txbStatus.AppendText(Environment.NewLine & "-->> File Read Successfully")
                Start.txbStatus.AppendText(Environment.NewLine & "Completion Time -->> " & TimeOfDay)
                Start.statusStart.Text = "Completed..."
                oXl.Visible = True
                oXl.Calculation = Excel.XlCalculation.xlCalculationAutomatic
                oXl.Sheets(sheet1).Range("STATUS").Value = "DONE"
                Dim d As String = Date.Now
                ' Offset(2, 0) is the cell two rows below STATUS.
                oXl.Sheets(sheet1).Range("STATUS").Offset(2, 0).Value = "Last Analyzed : " & d
                '_____________________________________________________________

                License_base_pressure_check()
                If verify = "Fine" Then
                    Me.Show()
                    Show_graphical()
                End If
            Else
                Start.txbStatus.AppendText(Environment.NewLine & "-->> Error Occured.. Terminating..")
                Start.statusStart.Text = "Error Occured... Terminated..."
            End If
            If EndAnalysis <> "Run" Then
                oXl.Calculation = Excel.XlCalculation.xlCalculationAutomatic
                Exit Sub
            End If
            '___________________________________________________________________________________
        Else
            If EndAnalysis = "Run" Then
                If base_pressure_checkyesno = "Yes" Then
                    m = mstress
                    mdash = mdashstress
                    Start.txbStatus.AppendText(Environment.NewLine & "-->> Performing Base Pressure Check")
                    Base_pressure_checkstart()
                End If
            End If
            '______________________________________________________________

            Dim close_program As Boolean
            ' The program closes instead of showing the form if Start asks for it or if the input
            ' sheet's SDPBi_End cell reads "Yes".
            If Start.close_program = True Then
                close_program = True
            Else
                close_program = False
            End If
            If oXl.Sheets(sheet1).Range("SDPBi_End").Value = "Yes" Then
                close_program = True
            End If
            If EndAnalysis = "Run" Then
                Start.txbStatus.AppendText(Environment.NewLine & "-->> Analysis Successfully Completed")
                Start.txbStatus.AppendText(Environment.NewLine & "Completion Time -->> " & TimeOfDay)
                Start.statusStart.Text = "Completed..."
                If close_program = False Then
                    oXl.Visible = True
                    oXl.Calculation = Excel.XlCalculation.xlCalculationAutomatic
                    oXl.Sheets(sheet1).Range("STATUS").Value = "DONE"
                    Dim d As String = Date.Now
                    oXl.Sheets(sheet1).Range("STATUS").Offset(2, 0).Value = "Last Analyzed : " & d
                    '_____________________________________________________________

                    License_base_pressure_check()
                    If verify = "Fine" Then
                        Me.Show()
                        Show_graphical()
                    End If
                Else
                    oXl.Calculation = Excel.XlCalculation.xlCalculationAutomatic
                    Start.txbStatus.AppendText(Environment.NewLine & "-->> Closing the Program.")
                    oXl.Sheets(sheet1).Range("STATUS").Value = "DONE"
                    Dim d As String = Date.Now
                    oXl.Sheets(sheet1).Range("STATUS").Offset(2, 0).Value = "Last Analyzed : " & d
                    oXl.Visible = True
                    oXl.Calculation = Excel.XlCalculation.xlCalculationAutomatic
                    ' Start.Close ends the program from here, so the results form is never shown
                    ' on this path.
                    Start.Close()
                End If
            Else
                Start.txbStatus.AppendText(Environment.NewLine & "-->> Error Occured.. Terminating..")
                Start.statusStart.Text = "Error Occured... Terminated..."
            End If
            If EndAnalysis <> "Run" Then
                oXl.Calculation = Excel.XlCalculation.xlCalculationAutomatic
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Logs in to the HASP licence feature for this module (feature id from Start.fid_basepr) and
    ''' sets verify to "Fine" on success. Otherwise it shows a message chosen by the returned
    ''' status, where 7 and 31 have their own text and any other status prints its name, and sets
    ''' verify to "Error".
    ''' </summary>
    Sub License_base_pressure_check()

        Dim hasp As New Aladdin.HASP.Hasp(Aladdin.HASP.HaspFeature.FromFeature(Start.fid_basepr))
        Dim VendorCode As String = "<HASP_VENDOR_CODE>"
        Dim haspStatus = hasp.Login(VendorCode)
        If haspStatus = Aladdin.HASP.HaspStatus.StatusOk Then
            verify = "Fine"
        Else
            If haspStatus = 7 Then
                MsgBox("Sentinel protection key no longer available. Aborting..", 16, "Licensing Error: " & haspStatus)
            ElseIf haspStatus = 31 Then
                MsgBox("This feature is not available in your subscription." & vbCrLf & "Please contact your System administartor.", 16, "Licensing Error: " & haspStatus)
            Else
                MsgBox(haspStatus.ToString & " Aborting..", 16, "Licensing Error: " & haspStatus)
            End If
            verify = "Error"
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Setting RadioButton1.Checked raises RadioButton1_CheckedChanged when the value changes, and
    ''' that handler draws the section.
    ''' </summary>
    Sub Show_graphical()
        initial_display = True
        RadioButton1.Checked = True
    End Sub
    ''' <summary>
    ''' Reads every load case from the input sheet, solves them one by one through
    ''' Base_stresscheckstartstep2, and then writes all results with Base_stresscheckresultout. The
    ''' table starts at SDPBi_SLSStressstart and is read downward until a row whose first cell is 0
    ''' or empty; each row holds case number, P, ML and MT.
    ''' </summary>
    Sub Base_pressure_checkstart()

        '----- PICK UPTIMESTEP AND CASENO OF ITERATIONS FROM PROGRAM CYCLE----------------------------------

        Dim expression As Double
        Dim Check As Double
        Dim p2step, p2row, p2column As Integer
        Dim SNo, maxsno As Integer
        ' Indexed by case number, so case numbers must lie in 1..1000; a repeated number keeps the
        ' loads of its last row.
        Dim Pini(1000), MLini(1000), MTini(1000) As Double

        With oXl.Sheets(sheet1)
            p2row = .Range("SDPBi_SLSStressstart").Row
            p2column = .Range("SDPBi_SLSStressstart").Column
        End With

        p2step = 0
        With oXl.Sheets(sheet1)
            expression = .Cells(p2row + p2step, p2column).Value
            ' An empty cell reads as 0, so the first blank row ends the table.
            Do Until expression = 0
                SNo = expression
                If SNo > maxsno Then maxsno = SNo
                Pini(SNo) = .Cells(p2row + p2step, p2column + 1).value
                MLini(SNo) = .Cells(p2row + p2step, p2column + 2).value
                MTini(SNo) = .Cells(p2row + p2step, p2column + 3).value
                ' A zero P becomes 0.0001 so the eccentricities MT / P and ML / P in
                ' initial_section_property stay finite; a zero ML becomes 0.0001 so ML² + MT² in
                ' Stressthroughstrain is never zero.
                If Pini(SNo) = 0 Then
                    Pini(SNo) = 0.0001
                End If
                If MLini(SNo) = 0 Then
                    MLini(SNo) = 0.0001
                End If
                p2step = p2step + 1
                expression = .Cells(p2row + p2step, p2column).Value
            Loop

        End With

        ' The largest number read becomes the case count. A number in 1..n that was not listed
        ' runs with zero loads.
        SNo = maxsno
        maxcasenos(1) = SNo
        ReDim Pcase(SNo, 2)
        ReDim MLcase(SNo, 2)
        ReDim MTcase(SNo, 2)
        ReDim Resulttheta(SNo)
        ReDim NAresult(SNo)
        ReDim Maxstrainresult(SNo)
        ReDim Concrete_area_out(SNo)
        ' One column per vertex number of coord; STRESSRESULTS stores each vertex's pressure under
        ' its number.
        ReDim ResultSigmaC(SNo, coord(0, 0))
        For SLScasecheck_No = 1 To maxcasenos(1)

            Pcase(SLScasecheck_No, 1) = Pini(SLScasecheck_No)
            MLcase(SLScasecheck_No, 1) = MLini(SLScasecheck_No)
            MTcase(SLScasecheck_No, 1) = MTini(SLScasecheck_No)

            Start.txbStatus.AppendText(Environment.NewLine & "   -->> Analyzing Case No " & SLScasecheck_No)
            ' Each case overwrites the shared fields P, ML, MT, NA and nextcoord, so only the
            ' per-case arrays keep its results.
            Check = Base_stresscheckstartstep2(SLScasecheck_No)
        Next

        '____________________________________________________________________________________________
        '-------------MAIN EXCEL SHEET OUTPUT INFO----------------------------------------------------------------

        If Outputyesno = "Yes" Then
            Base_stresscheckresultout()
        End If

        '_____________________________________________________________________________________________

    End Sub 'Finished Base_pressure_checkstart
    ''' <summary>
    ''' Solves one case: copies its loads into P, ML and MT, runs findnathroughstrain to fix the
    ''' neutral axis and rotation, and takes the contact area that the last section cut left in
    ''' Concrete_area. It then computes vertex pressures with STRESSRESULTS and stores NA, angle and
    ''' top strain under the case number. Always returns 1.
    ''' </summary>
    Function Base_stresscheckstartstep2(ByVal SNo_loc)

        SNo_Global = SNo_loc
        m = mstress
        mdash = mdashstress 'Set for interpolation of moment area delta function

        Dim Pcheck, MLcheck, MTcheck As Double

        Pcheck = Pcase(SNo_loc, 1)
        MLcheck = MLcase(SNo_loc, 1)
        MTcheck = MTcase(SNo_loc, 1)

        '----------Stress Check Start----------------------------------------------------------

        P = Pcheck
        ML = MLcheck
        MT = MTcheck

        ' findnathroughstrain must run first, because STRESSRESULTS reads the NA, rotationtheta
        ' and maxstrainforstress it leaves.
        findnathroughstrain()
        Concrete_area_out(SNo_loc) = Concrete_area
        STRESSRESULTS()
        NAresult(SNo_loc) = NA
        Resulttheta(SNo_loc) = rotationtheta
        Maxstrainresult(SNo_loc) = maxstrainforstress

        Return 1

    End Function
    ''' <summary>
    ''' Writes the section vertices and, for each case, a row of loads, neutral-axis depth, angle,
    ''' contact area and the pressure at each vertex. The last row of coord repeats the first, so
    ''' only coord(0, 0) - 1 vertices are written.
    ''' </summary>
    Sub Base_stresscheckresultout()


        Dim p2row, p2column As Integer
        Dim xSteph2 As Integer
        Dim SNo_out As Integer
        initial_section_property()


        With oXl.Sheets(sheet2)
            p2row = .Range("SDPBI_SectionCoord").row
            For xSteph2 = 1 To coord(0, 0) - 1
                .Cells(p2row - 1, xSteph2 + 2).Value = xSteph2

                ' Coordinates go out multiplied by 1000, undoing the division in Sectioninput;
                ' they are measured from the top vertex, not from the input origin.
                .Cells(p2row + 0, xSteph2 + 2).Value = coord(xSteph2, 1) * 1000
                .Cells(p2row + 1, xSteph2 + 2).Value = coord(xSteph2, 2) * 1000
            Next

            p2row = .Range("SDPBi_Outstart").Row
            p2column = .Range("SDPBi_Outstart").Column

            For xSteph2 = 1 To coord(0, 0) - 1
                .Cells(p2row - 1, p2column + 6 + xSteph2).Value = xSteph2
            Next
            ' Header cells from coord(0, 0) up to 500 are blanked, removing vertex numbers left by
            ' a larger section from an earlier run.
            For xSteph2 = coord(0, 0) To 500
                .Cells(p2row - 1, p2column + 6 + xSteph2).Value = ""
            Next

            For SNo_out = 1 To maxcasenos(1)

                .Cells(p2row + SNo_out - 1, p2column + 0).Value = SNo_out
                .Cells(p2row + SNo_out - 1, p2column + 1).Value = Pcase(SNo_out, 1)
                .Cells(p2row + SNo_out - 1, p2column + 2).Value = MLcase(SNo_out, 1)
                .Cells(p2row + SNo_out - 1, p2column + 3).Value = MTcase(SNo_out, 1)
                ' An NA below -1000 is the full-contact marker -10000 from Stressthroughstrain and
                ' is shown as "-"; otherwise the depth below the top vertex is written as a
                ' positive number.
                If NAresult(SNo_out) < -1000 Then
                    .Cells(p2row + SNo_out - 1, p2column + 4).Value = "-"
                Else
                    .Cells(p2row + SNo_out - 1, p2column + 4).Value = Math.Abs(NAresult(SNo_out))
                End If
                .Cells(p2row + SNo_out - 1, p2column + 5).Value = Resulttheta(SNo_out)
                .Cells(p2row + SNo_out - 1, p2column + 6).Value = Concrete_area_out(SNo_out)
                .Cells(p2row + SNo_out - 1, p2column + 6).Font.ColorIndex = 1
                .Cells(p2row + SNo_out - 1, p2column + 6).Font.Bold = False

                For xSteph2 = 1 To coord(0, 0) - 1


                    .Cells(p2row + SNo_out - 1, p2column + 6 + xSteph2).Value = ResultSigmaC(SNo_out, xSteph2)

                Next
            Next
        End With
    End Sub 'Finished Base_stresscheckresultout
    ''' <summary>
    ''' Computes the contact pressure at every vertex for the current case. rotateforcrack lays the
    ''' whole section into nextcoord in the final rotated frame, each point keeping its vertex
    ''' number in column 0. Each point's strain from Stressstrain times Ec is stored, or zero below
    ''' the neutral axis. Example: Ec 20000, top strain 0.0001, NA -2 and a point at y -0.5 give
    ''' strain 0.000075 and pressure 1.5.
    ''' </summary>
    Sub STRESSRESULTS()

        Dim xStep As Integer
        xStep = 1
        Dim Xu As Double
        Dim temp_no As Integer

        'Determine coordinates of the section
        rotateforcrack()
        For xStep = 1 To nextcoord(0, 0) - 1
            Xu = Stressstrain(nextcoord(xStep, 1), nextcoord(xStep, 2))
            temp_no = nextcoord(xStep, 0)
            ' Below the axis the strain is negative, and the base takes no tension, so the
            ' pressure there is 0.
            If Xu > 0 Then
                SigmaC = Ec * Xu
            Else
                SigmaC = 0
            End If
            ' Indexed by the vertex number from column 0, not by position in nextcoord, so each
            ' result lines up with the vertex order written to the sheet.
            ResultSigmaC(SNo_Global, temp_no) = SigmaC

        Next
    End Sub 'Finished STRESSRESULTS
    ''' <summary>
    ''' Blanks the output block, which is 1001 rows by 501 columns from SDPBi_Outstart, and the
    ''' three rows around SDPBI_SectionCoord (header, x, y) from column 3 to 1003, so nothing from
    ''' an earlier run is left.
    ''' </summary>
    Sub Clear_output_sheet()

        Dim p1row, p1column As Integer


        With oXl.Sheets(sheet2)
            p1row = .Range("SDPBi_Outstart").Row
            p1column = .Range("SDPBi_Outstart").Column

        End With
        oXl.Range(oXl.Sheets(sheet2).Cells(p1row, p1column), oXl.Sheets(sheet2).Cells(p1row + 1000, p1column + 500)).ClearContents()

        p1row = oXl.Sheets(sheet2).Range("SDPBI_SectionCoord").row

        oXl.Range(oXl.Sheets(sheet2).Cells(p1row - 1, 3), oXl.Sheets(sheet2).Cells(p1row + 1, 1003)).ClearContents()
    End Sub 'Finished Clear_output_sheet
    ''' <summary>
    ''' Checks and orders the outline read into inicoord. It sums (x2 - x1)(y1 + y2) / 2 over the
    ''' edges, which is positive for a clockwise loop. The outer loop is reversed if the sum is
    ''' negative and a void loop if it is positive, so the void's area subtracts. Void points are
    ''' then appended after the outer ones with id 101, plus a closing point repeating the outer
    ''' start. A zero outer sum stops the run.
    ''' </summary>
    Sub Sectioncheckforinput()
        Dim posXu2, posXu3, expression As Integer
        Dim x1, y1, Laminersum As Double
        Dim xarray(), yarray() As Double
        If voidexists = True Then
            Dim xarray_void(void_inicoord(0, 0)), yarray_void(void_inicoord(0, 0)) As Double
            Laminersum = 0
            For posXu2 = 1 To void_inicoord(0, 0)
                xarray_void(posXu2) = void_inicoord(posXu2, 1)
                yarray_void(posXu2) = void_inicoord(posXu2, 2)
            Next

            For expression = 1 To void_inicoord(0, 0) - 1
                x1 = xarray_void(expression + 1) - xarray_void(expression)
                y1 = yarray_void(expression + 1) + yarray_void(expression)
                Laminersum = Laminersum + x1 * y1 / 2
            Next

            If Laminersum > 0 Then
                For posXu3 = 1 To void_inicoord(0, 0)
                    ' The saved copies are read back to front to reverse the loop; the copies are
                    ' needed because inicoord is overwritten in place.
                    void_inicoord(posXu3, 1) = xarray_void(void_inicoord(0, 0) - posXu3 + 1)
                    void_inicoord(posXu3, 2) = yarray_void(void_inicoord(0, 0) - posXu3 + 1)
                Next
            End If

            ReDim xarray(inicoord(0, 0))
            ReDim yarray(inicoord(0, 0))
            For posXu2 = 1 To inicoord(0, 0)
                xarray(posXu2) = inicoord(posXu2, 1)
                yarray(posXu2) = inicoord(posXu2, 2)
            Next
            expression = 0
            Laminersum = 0
            For expression = 1 To inicoord(0, 0) - 1
                ' Example: for the clockwise square (1, 1), (1, -1), (-1, -1), (-1, 1), (1, 1) the
                ' terms are 0, 2, 0, 2, giving 4, the square's area.
                x1 = xarray(expression + 1) - xarray(expression)
                y1 = yarray(expression + 1) + yarray(expression)
                Laminersum = Laminersum + x1 * y1 / 2
            Next

            If Laminersum < 0 Then
                For posXu3 = 1 To inicoord(0, 0)
                    inicoord(posXu3, 1) = xarray(inicoord(0, 0) - posXu3 + 1)
                    inicoord(posXu3, 2) = yarray(inicoord(0, 0) - posXu3 + 1)
                Next
            End If
            For posXu3 = 1 To void_inicoord(0, 0)
                ' Void points go after the outer ones with id 101. When both lists end on their
                ' own first point, the jump out to the void and the jump back to the outer start
                ' run along the same line in opposite directions, so their area terms cancel.
                inicoord(posXu3 + inicoord(0, 0), 0) = 101
                inicoord(posXu3 + inicoord(0, 0), 1) = void_inicoord(posXu3, 1)
                inicoord(posXu3 + inicoord(0, 0), 2) = void_inicoord(posXu3, 2)
            Next
            ' The extra 1 is the closing point written next, equal to the first outer point.
            inicoord(0, 0) = inicoord(0, 0) + void_inicoord(0, 0) + 1
            inicoord(inicoord(0, 0), 1) = inicoord(1, 1)
            inicoord(inicoord(0, 0), 2) = inicoord(1, 2)
        Else
            ReDim xarray(inicoord(0, 0))
            ReDim yarray(inicoord(0, 0))
            For posXu2 = 1 To inicoord(0, 0)
                xarray(posXu2) = inicoord(posXu2, 1)
                yarray(posXu2) = inicoord(posXu2, 2)
            Next
            expression = 0
            Laminersum = 0
            For expression = 1 To inicoord(0, 0) - 1
                x1 = xarray(expression + 1) - xarray(expression)
                y1 = yarray(expression + 1) + yarray(expression)
                Laminersum = Laminersum + x1 * y1 / 2
            Next

            If Laminersum < 0 Then
                For posXu3 = 1 To inicoord(0, 0)
                    inicoord(posXu3, 1) = xarray(inicoord(0, 0) - posXu3 + 1)
                    inicoord(posXu3, 2) = yarray(inicoord(0, 0) - posXu3 + 1)
                Next
            End If
        End If

        ' In the void branch this is the outer loop's sum; an outline with zero signed area, such
        ' as one with all points on one line, cannot be analysed.
        If Laminersum = 0 Then
            EndAnalysis = "Exit"
            Start.txbStatus.AppendText(Environment.NewLine & "-->> Error: Improper Section Coordinates")
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Builds coord from the chosen section type. Custom rows and imported drawings go through
    ''' Sectioncheckforinput, while Rectangle and Circle are generated already clockwise and closed.
    ''' The outline is then shifted so a top vertex (largest y, at x voidx) sits at (0, 0), and the
    ''' list is rotated to start and end on that vertex. Finally it is reversed if sec_area2 finds
    ''' it anticlockwise.
    ''' </summary>
    Sub Sectioninput() '--DATA FROM DATA FILE IS READ HERE

        sectiontype = oXl.Sheets(sheet1).Range("SDPBi_sectiontype").Value
        ReDim inicoord(500, 2)
        ReDim void_inicoord(500, 2)
        Dim i, j, posXu, posXu_xArr As Integer
        Dim voidx As Double
        Dim expression
        Dim firstcoord
        ' Scratch list used to rotate coord so that it starts at the top vertex.
        Dim coordinput(1000, 2)
        Dim maxXcoord As Double
        Dim no_of_coord, jf As Integer

        ODRatio = 1

        Select Case sectiontype

            Case "Custom"

                jf = oXl.Sheets(sheet1).Range("SDPbi_Sectioncoord").row
                posXu_xArr = oXl.Sheets(sheet1).Range("SDPbi_Sectioncoord").Column
                maxXcoord = 0
                firstcoord = 0
                i = 1
                ' Rows are read from the one below SDPbi_Sectioncoord until the first column is 0
                ' or empty; the next two columns hold x and y and are divided by 1000.
                expression = oXl.Sheets(sheet1).Cells(jf + i, posXu_xArr).value
                Do Until expression = 0
                    inicoord(i, 1) = oXl.Sheets(sheet1).Cells(jf + i, posXu_xArr + 1).value / 1000
                    inicoord(i, 2) = oXl.Sheets(sheet1).Cells(jf + i, posXu_xArr + 2).value / 1000
                    inicoord(i, 0) = i
                    If firstcoord = 0 Then
                        ' maxXcoord holds the largest y seen so far. voidx takes the x of the last
                        ' point that reaches it, so with a flat top the last such point becomes
                        ' the origin.
                        maxXcoord = inicoord(i, 2)
                        firstcoord = 1
                    End If
                    maxXcoord = Math.Max(inicoord(i, 2), maxXcoord)
                    If inicoord(i, 2) = maxXcoord Then
                        voidx = inicoord(i, 1)
                    End If
                    i = i + 1
                    expression = oXl.Sheets(sheet1).Cells(jf + i, posXu_xArr).value
                Loop

                inicoord(0, 0) = i - 1

                Call Sectioncheckforinput()

                If EndAnalysis = "Exit" Then Exit Sub

            Case "Import DXF"

                Dim str_dxfimport As String

                Start.txbStatus.AppendText(Environment.NewLine & "-->> Importing Section File...")
                str_dxfimport = oXl.Sheets(sheet1).Range("SDPBi_importdxf").Value
                Dim temparr(1, 1) As Double


                ' Helper.Import_a_dxf_New receives the file path, EndAnalysis, voidexists, both
                ' coordinate arrays, voidx and maxXcoord; the steps below use those variables as
                ' they come back.
                Helper.Import_a_dxf_New(str_dxfimport, "No Reinf", EndAnalysis, voidexists, void_inicoord, inicoord, temparr, voidx, maxXcoord)
                Call Sectioncheckforinput()

                If EndAnalysis = "Exit" Then Exit Sub


            Case "Rectangle"
                Dim rectheight, rectbreadth As Double


                rectheight = oXl.Sheets(sheet1).Range("SDPBi_Rectheight").Value / 1000
                rectbreadth = oXl.Sheets(sheet1).Range("SDPBi_RectBreadth").Value / 1000
                ' A zero or negative height or breadth stops the run before any points are made.
                If rectbreadth <= 0 Or rectheight <= 0 Then
                    MsgBox("Please enter valid values of Height & Breadth of Rectangular Section.", vbCritical, My.Settings.App_Name)
                    EndAnalysis = "Exit"
                    Exit Sub
                End If
                ' Five points start at the top-right corner and go down, left, up and back, a
                ' clockwise loop that ends on its start; the top-right corner becomes the origin
                ' below.
                posXu = 1
                inicoord(posXu, 1) = rectbreadth / 2
                inicoord(posXu, 2) = rectheight / 2

                posXu = posXu + 1
                inicoord(posXu, 1) = rectbreadth / 2
                inicoord(posXu, 2) = -rectheight / 2

                posXu = posXu + 1
                inicoord(posXu, 1) = -rectbreadth / 2
                inicoord(posXu, 2) = -rectheight / 2

                posXu = posXu + 1
                inicoord(posXu, 1) = -rectbreadth / 2
                inicoord(posXu, 2) = rectheight / 2

                posXu = posXu + 1
                inicoord(posXu, 1) = rectbreadth / 2
                inicoord(posXu, 2) = rectheight / 2
                inicoord(0, 0) = 5
                maxXcoord = rectheight / 2
                voidx = rectbreadth / 2

            Case "Circle"
                Dim circlediameter, angleincrement, radius As Double
                Dim nofdegrees As Double

                circlediameter = oXl.Sheets(sheet1).Range("SDPBI_Circledim").Value / 1000
                If circlediameter <= 0 Then
                    MsgBox("Please enter valid value of Diameter of Circular Section.", vbCritical, My.Settings.App_Name)
                    EndAnalysis = "Exit"
                    Exit Sub
                End If
                ' Makes 46 points 8° apart starting at the top (x = r sin, y = r cos) and running
                ' clockwise; 45 × 8 = 360 brings the last point back to the top.
                radius = 0.5 * circlediameter
                nofdegrees = 45
                angleincrement = 8 * phi / 180 '8 degrees in radians
                For posXu = 0 To nofdegrees
                    inicoord(posXu + 1, 1) = radius * Math.Sin(posXu * angleincrement)
                    inicoord(posXu + 1, 2) = radius * Math.Cos(posXu * angleincrement)
                Next
                ' After the loop posXu is 46, so point 46 is set exactly equal to point 1, closing
                ' the ring without sin/cos rounding error at 360°.
                inicoord(posXu, 1) = inicoord(1, 1)
                inicoord(posXu, 2) = inicoord(1, 2)
                inicoord(0, 0) = nofdegrees + 1
                maxXcoord = radius
                voidx = 0
        End Select

        no_of_coord = inicoord(0, 0)
        'Shifts the topmost point of the section to the origin

        For posXu = 1 To no_of_coord
            coord(posXu, 0) = inicoord(posXu, 0)
            coord(posXu, 1) = inicoord(posXu, 1) - voidx
            coord(posXu, 2) = inicoord(posXu, 2) - maxXcoord
            ' i ends as the last row that lands on the origin; for a closed list that starts on
            ' the top point this is the closing row.
            If coord(posXu, 1) = 0 And coord(posXu, 2) = 0 Then
                i = posXu
            End If
        Next
        ' Rotates the list to begin at row i: rows i..n go first, then rows 1..i. The slot both
        ' loops write receives row 1, which equals row n in a closed list.
        For posXu = i To no_of_coord
            coordinput(posXu - i, 0) = coord(posXu, 0)
            coordinput(posXu - i, 1) = coord(posXu, 1)
            coordinput(posXu - i, 2) = coord(posXu, 2)
        Next


        For posXu = 1 To i
            coordinput(no_of_coord + posXu - i - 1, 0) = coord(posXu, 0)
            coordinput(no_of_coord + posXu - i - 1, 1) = coord(posXu, 1)
            coordinput(no_of_coord + posXu - i - 1, 2) = coord(posXu, 2)
        Next
        ' Row 1 becomes the origin itself and rows 2..n follow from coordinput, so the list starts
        ' and ends on the top vertex. For a rectangle i is 5 and the order is unchanged.
        coord(1, 1) = 0
        coord(1, 2) = 0
        For posXu = 1 To no_of_coord
            coord(posXu + 1, 0) = coordinput(posXu, 0)
            coord(posXu + 1, 1) = coordinput(posXu, 1)
            coord(posXu + 1, 2) = coordinput(posXu, 2)
        Next
        coord(0, 0) = no_of_coord

        'Check for clockwise
        If sec_area2() < 0 Then
            ' Reversing keeps the start and end on the origin, because both are the top vertex.
            For posXu = 1 To no_of_coord
                inicoord(no_of_coord - posXu + 1, 0) = coord(posXu, 0)
                inicoord(no_of_coord - posXu + 1, 1) = coord(posXu, 1)
                inicoord(no_of_coord - posXu + 1, 2) = coord(posXu, 2)
            Next
            For posXu = 1 To no_of_coord
                coord(posXu, 0) = inicoord(posXu, 0)
                coord(posXu, 1) = inicoord(posXu, 1)
                coord(posXu, 2) = inicoord(posXu, 2)
            Next
        End If

    End Sub 'Finished Sectioninput

    ''' <summary>
    ''' Direction of the trial's resisting moment in degrees, Atan2(MTtofind, MLtofind). Like
    ''' initialtheta, it measures the (ML, MT) vector from the ML direction, so ML = MT gives 45 in
    ''' both. When both moments are zero it returns the target angle, so the correction in
    ''' findnathroughstrain sees no difference.
    ''' </summary>
    Function laterthetaforUMC()

        Dim NewP, NewML As Double
        NewP = MLtofind
        NewML = MTtofind
        If NewP = 0 And NewML = 0 Then
            laterthetaforUMC = initialtheta()
        Else
            laterthetaforUMC = 180 / phi * Math.Atan2(NewML, NewP)
        End If
    End Function
    ''' <summary>
    ''' Finds the neutral axis and rotation for the current case. It takes the target angle of the
    ''' applied moment from initialtheta and runs Stressthroughstrain, a bisection on depth at that
    ''' angle. It then keeps adding the remaining angle error to rotationtheta and re-solving,
    ''' halving the step whenever the new correction is not smaller than the last. It stops when the
    ''' step falls below 0.05°, or gives up with a message after 10 halvings.
    ''' </summary>
    Sub findnathroughstrain()

        'Finding out the total height (zeq)---------------
        Dim ynmin As Double
        Dim ynmax As Double
        Dim ynmintemp As Double
        Dim ynnew As Double
        Dim Dx As Double
        Dim i As Integer
        ynmin = 0
        ynmax = 0
        ynmintemp = 0
        For i = 1 To coord(0, 0)
            ynmin = Math.Min(coord(i, 2), ynmin)
            ynmax = Math.Max(coord(i, 1), ynmax)
            ynmintemp = Math.Min(coord(i, 1), ynmintemp)
        Next i
        ynmax = ynmax - ynmintemp
        Dx = 0
        ' STEP 1 : INITIALISE Xnmax  take as -(sqroot(A)+sqroot(D) )-----------
        ynnew = -1 * (ynmax ^ 2 + ynmin ^ 2) ^ 0.5 - 5
        '  STEP 2: initialise for next neutral axis position
        NA = Dx + (ynnew - Dx) / 2
        ' initial_section_property must run first: it sets initialET and initialEL from P, ML and
        ' MT, which rotate and iterate turn into eT and eL.
        initial_section_property()
        thetainitial = initialtheta()
        rotationtheta = thetainitial
        ' With the rotation frozen, the angle is snapped to 0 or 180 and the angle loop below is
        ' skipped, so only the depth is solved.
        If rotation_freeze = True Then
            If thetainitial > 90 And thetainitial < 270 Then
                rotationtheta = 180
            Else
                rotationtheta = 0
            End If
        End If

        rotate()
        Stressthroughstrain()
        '------------------ANALYSIS FOR DETERMINATION OF NA-----------
        'If rotation is NOT frozen
        If rotation_freeze = False Then
            Dim Temp_pos As Integer
            Dim prev_theta_change, parti_thet_change As Double
            prev_theta_change = 0
            ' Target angle minus the angle the trial produced. laterthetaforUMC returns -180..180
            ' and initialtheta returns -90..270, so the difference is taken within -180..180.
            parti_thet_change = Math.IEEERemainder(thetainitial - laterthetaforUMC(), 360)
            ' Example: target 30° and a first trial resultant at 20° give a 10° step. If the next
            ' error is 3° it is smaller than 10° and is applied. If it were 12°, Temp_pos rises
            ' and 12 / 2 = 6 is tried against 10 on the next pass. Temp_pos never falls, so steps
            ' only get finer.
            Do Until Math.Abs(parti_thet_change / System.Math.Pow(2, Temp_pos)) < 0.05
                If Math.Abs(prev_theta_change) > Math.Abs(parti_thet_change / System.Math.Pow(2, Temp_pos)) Or _
                prev_theta_change = 0 Then
                    rotationtheta = rotationtheta + parti_thet_change / System.Math.Pow(2, Temp_pos)
                    prev_theta_change = parti_thet_change / System.Math.Pow(2, Temp_pos)

                    Stressthroughstrain()
                    parti_thet_change = Math.IEEERemainder(thetainitial - laterthetaforUMC(), 360)
                Else : Temp_pos = Temp_pos + 1
                End If
                ' After 10 halvings the step is at most 1/1024 of the error. The case keeps the
                ' last NA and angle, and the message names SNo_Global.
                If Temp_pos >= 10 Then
                    MsgBox("Not Able to Converge for Case No " & SNo_Global, MsgBoxStyle.Information, My.Settings.App_Name)
                    Exit Sub
                End If
            Loop
        End If 'Finished Not entering

    End Sub 'Finished Findnathroughstrain
    ''' <summary>
    ''' Bisects the neutral-axis depth NA at the current rotationtheta. For each trial depth iterate
    ''' cuts out the compressed part above NA and splits it into horizontal slices; each slice's
    ''' force uses a stress falling linearly from Ec at the top vertex to 0 at NA. The field is
    ''' scaled by Xu so its moment has the applied magnitude √(ML² + MT²). NA then moves up if the
    ''' scaled force exceeds P and down if it falls short, until they agree within 0.5.
    ''' </summary>
    Sub Stressthroughstrain()

        Dim maxstrainconc As Double ' Defines max strain for concrete (shall be negative)
        Dim maxstrainsteel As Double ' Defines max strain for steel(shall be positive)
        Dim aynmin As Double
        Dim aynmax As Double
        Dim aynmintemp As Double
        Dim axnmintemp As Double
        Dim aynlimit As Double
        Dim aynnew As Double
        Dim ayn As Double
        Dim bb As Double
        Dim i As Integer
        Dim Indices As Integer
        Dim inixu, incxcu_x, incxcu_y, intvari, ConcreteCG_ip, ConcreteCGx_ip As Double
        Dim xu1, xu2, xu_beam, xu As Double
        Dim sigmacSC, selectedstrain_ratio_sign, slice_lever As Double
        Dim areacheck As Double
        Dim Tension_positive_mdb, Tension_positive_mdt, Compression_positive_mdt, Tension_positive_meb, Tension_positive_met, Compression_positive_met As Double
        Dim eTL, eLL As Double
        Dim XcMuxx, XcMuxy, XcMuyx, XcMuyy As Double

        'Finding out the total height (zeq)---------------

        aynmin = 0
        aynmax = 0
        aynmintemp = 0
        axnmintemp = 0
        For i = 1 To coord(0, 0)
            aynmin = Math.Min(coord(i, 2), aynmin)
            aynmax = Math.Max(coord(i, 1), aynmax)
            aynmintemp = Math.Min(coord(i, 1), aynmintemp)
        Next i
        aynmax = aynmax - aynmintemp
        aynlimit = aynmin
        ayn = 0
        ' STEP 1 : INITIALISE Xnmax  take as -(sqroot(A)+sqroot(D) )-----------
        aynnew = -1 * (aynmax ^ 2 + aynmin ^ 2) ^ 0.5 - 5
        ' This level, √(width² + depth²) + 5 below the top, lies below every vertex, since no two
        ' vertices are further apart than the bounding-box diagonal. rotate therefore keeps the
        ' whole section, and its properties give the full-section centroid used as the lever
        ' origin.
        NA = aynnew
        rotate()

        ConcreteCG_ip = Finalcgy
        ConcreteCGx_ip = Finalcgx
        UMCCGX2 = Finalcgx
        UMCCGY = Finalcgy
        UMCILT = FinalILT
        UMCILL = FinalILL
        UMCITT = FinalITT

        Ptofind = 0

        ' aynlimit becomes the lowest point of the rotated section; slices starting more than 0.5
        ' below it are skipped.
        aynmin = 1000000000000.0#
        For Indices = 1 To nextcoord(0, 0)
            aynmin = Math.Min(nextcoord(Indices, 2), aynmin)
        Next
        aynlimit = aynmin

        Indices = 0
        'Defining increment for Xn
        incxcu_x = Ec
        incxcu_y = 5
        intvari = 1
        aynnew = aynnew - 1000
        ' STEP 2: initialise for next neutral axis position

        Do Until incxcu_y <= 0.5

            ' The first trial uses the deep lower bound, giving a nearly uniform stress block;
            ' later trials take the midpoint of the bracket.
            If intvari = 1 Then
                NA = aynnew
                intvari = 0
            Else
                NA = ayn + (aynnew - ayn) / 2
            End If

            ' iterate cuts the section at NA into nextcoord, which sliceareaforstresscheck reads
            ' for each slice.
            iterate()
            Indices = 0

            'iteration starts from here
            Tension_positive_meb = 0
            Tension_positive_mdb = 0
            Tension_positive_mdt = 0
            Compression_positive_met = 0
            Tension_positive_met = 0
            Compression_positive_mdt = 0
            XcMuxx = 0
            XcMuyy = 0
            XcMuyx = 0

            ' Slice thickness is one thirtieth of the smaller of the axis depth and the section
            ' depth, so at least 30 slices reach down to NA. Example: NA -3 and section depth 1.5
            ' give 0.05.
            bb = Math.Min(Math.Abs(NA / 30), Math.Abs(aynlimit / 30))


            inixu = -1 * bb
            areacheck = 0

            ' Slices run downward from the top; each covers inixu to inixu + bb, so the first runs
            ' from -bb to 0.
            Do Until inixu < NA
                Dim p, q As Double
                If inixu >= aynlimit - 0.5 Then
                    xu1 = sliceareaforstresscheck(bb, inixu)
                Else
                    xu1 = 0
                End If
                p = inixu

                q = inixu + bb
                ' Normalised strain (NA - y) / NA is 1 at y = 0 and 0 at NA. xu2 is taken at the
                ' slice's lower edge and xu_beam at its upper edge, and their mean times Ec times
                ' the slice area is the slice force.
                xu2 = Math.Abs(1 / NA * (NA - p))
                xu_beam = Math.Abs(1 / NA * (NA - q))
                eTL = incxcu_x * xu2
                eLL = incxcu_x * xu_beam
                areacheck = xu1 * 1000000 * (eTL + eLL) / 2

                ' Lever arm about the full-section centroid, positive when the slice centre lies
                ' above it.
                slice_lever = -1 * (ConcreteCG_ip - (inixu + bb / 2))
                Tension_positive_meb = Tension_positive_meb + areacheck
                inixu = inixu - bb
                Compression_positive_met = Compression_positive_met + areacheck * slice_lever
                ' UMCCGX was just set by sliceareaforstresscheck to the middle of this slice's
                ' chord, so XcMuxy is the sideways lever from the slice to the full-section
                ' centroid.
                XcMuxy = ConcreteCGx_ip - UMCCGX
                XcMuyx = XcMuyx + areacheck * XcMuxy

            Loop

            'strain based analysis
            Ptofind = (Tension_positive_mdb + Tension_positive_meb - Tension_positive_mdt) / 1000
            ' sigmacSC collects the moment from vertical levers and selectedstrain_ratio_sign the
            ' moment from sideways levers, both about the full-section centroid.
            sigmacSC = (Tension_positive_met + Compression_positive_met - Compression_positive_mdt) / 1000
            selectedstrain_ratio_sign = (XcMuxx + XcMuyx - XcMuyy) / 1000

            ' Xu scales the trial stress field so its moment magnitude equals √(ML² + MT²).
            ' Example: applied moments 300 and 400 (magnitude 500) with trial moments 100 and 0
            ' give Xu = 5, and the trial force is multiplied by 5 as well.
            Xu = (System.Math.Pow((System.Math.Pow(ML, 2) + System.Math.Pow(MT, 2)) / (System.Math.Pow(sigmacSC, 2) + System.Math.Pow(selectedstrain_ratio_sign, 2)), 0.5))
            Ptofind = Ptofind * Xu
            sigmacSC = sigmacSC * Xu
            selectedstrain_ratio_sign = selectedstrain_ratio_sign * Xu
            ' A scaled force above P means NA is too deep, so the deep bound moves up to NA; a
            ' force below P moves the shallow bound down to NA.
            If Ptofind > P Then
                aynnew = NA
            End If
            If Ptofind < P Then
                ayn = NA
            End If
            ' When the bracket collapses to 10 decimals the search ends, even if the force has not
            ' matched P.
            If Math.Round(ayn, 10) = Math.Round(aynnew, 10) Then
                ' A tiny scale factor is treated as full contact: the top strain is P spread over
                ' the section area and divided by Ec, no moment is reported, and NA = -10000 marks
                ' the case for Stressstrain and the output.
                If Xu < 0.000001 Then
                    Xu = P * 1000 / Finalarea / 1000000 / incxcu_x
                    maxstrainforstress = Xu
                    MLtofind = 0
                    MTtofind = 0
                    NA = -10000
                    Exit Sub
                Else
                    ' The two moments found in the rotated frame are turned back by rotationtheta
                    ' into the L and T directions.
                    MLtofind = sigmacSC * Math.Cos(rotationtheta * (phi / 180)) + selectedstrain_ratio_sign * Math.Sin(rotationtheta * (phi / 180))
                    MTtofind = sigmacSC * Math.Sin(rotationtheta * (phi / 180)) - selectedstrain_ratio_sign * Math.Cos(rotationtheta * (phi / 180))

                    maxstrainforstress = Xu
                    Exit Sub
                End If
            End If
            incxcu_y = System.Math.Abs(Ptofind - P)
        Loop
        ' Reached once the force error is 0.5 or less; the moments get the same back-rotation as
        ' above.
        MLtofind = sigmacSC * Math.Cos(rotationtheta * (phi / 180)) + selectedstrain_ratio_sign * Math.Sin(rotationtheta * (phi / 180))
        MTtofind = sigmacSC * Math.Sin(rotationtheta * (phi / 180)) - selectedstrain_ratio_sign * Math.Cos(rotationtheta * (phi / 180))
        maxstrainforstress = Xu

    End Sub

    ''' <summary>
    ''' Rotates coord by rotationtheta, shifts it so the highest rotated vertex sits at (0, 0), and
    ''' reorders the loop to start and end there. It keeps in nextcoord only the part on or above
    ''' the line y = NA, adding points where edges cross it. It then computes that part's properties
    ''' and moves the load point (initialET, initialEL) into the same frame as eT and eL. Unlike
    ''' iterate, it does not fill nextcoord column 0.
    ''' </summary>
    Sub rotate()

        Dim iStep As Integer
        Dim flag As Integer
        Dim ANX(1000), ANY(1000), ANUR(500), ANVR(500) As Double
        ReDim nextcoord(coord(0, 0) + 50, 2)
        Dim RTHETA As Double = rotationtheta
        Dim CAXIS As Double = NA
        Dim XC_mini, XC_maxi As Double
        Dim UNIRG As Double
        Dim AAR As Double

        'CHANGES THE COORDINATES TO a'L'x'T' SYSTEM

        UNIRG = RTHETA * phi / 180

        For iStep = 1 To coord(0, 0)
            ANX(iStep) = coord(iStep, 1)
            ANY(iStep) = coord(iStep, 2)
            If ANY(iStep) = 0 And ANX(iStep) >= 0 Then
                AAR = 0
            ElseIf ANY(iStep) = 0 And ANX(iStep) < 0 Then
                AAR = phi
            Else
                AAR = System.Math.Atan2(ANY(iStep), ANX(iStep))
            End If
            ' Each point is turned anticlockwise by rotationtheta through its polar form: its
            ' radius times the cos and sin of its angle plus the turn.
            ANUR(iStep) = System.Math.Pow(System.Math.Pow(ANX(iStep), 2) + System.Math.Pow(ANY(iStep), 2), 0.5) * System.Math.Cos(AAR + UNIRG)
            ANVR(iStep) = System.Math.Pow(System.Math.Pow(ANX(iStep), 2) + System.Math.Pow(ANY(iStep), 2), 0.5) * System.Math.Sin(AAR + UNIRG)
        Next iStep
        '  Program to find extreme RIGHT and LEFT points
        XC_mini = 0
        XC_maxi = 0
        For iStep = 1 To coord(0, 0)
            ' The highest rotated vertex becomes the new origin, with the last vertex reaching the
            ' maximum winning. XC_mini ends as that vertex's x, and XC_maxi as its y.
            XC_maxi = System.Math.Max(ANVR(iStep), XC_maxi)

            If XC_maxi = ANVR(iStep) Then
                flag = iStep
            End If
        Next
        XC_mini = ANUR(flag)
        XC_maxi = ANVR(flag)

        '----shifting the pts with originshifting----
        For iStep = 1 To coord(0, 0)
            ANUR(iStep) = ANUR(iStep) - XC_mini
            ANVR(iStep) = ANVR(iStep) - XC_maxi
            If ANUR(iStep) = 0 And ANVR(iStep) = 0 Then
                flag = iStep
            End If
        Next
        ' If the origin match is the closing row, the list already starts there, so flag becomes 1
        ' and the order is kept.
        If flag = coord(0, 0) Then flag = 1
        ' Reorders the list to start and end at the origin; the overlapping slot gets row 1, equal
        ' to row n in a closed loop. Because both ends sit at y = 0, above any negative NA, the
        ' zero neighbours ANY(0) and ANY(n + 1) read at the ends trigger no crossing.
        For iStep = flag To coord(0, 0)
            ANX(iStep - flag + 1) = ANUR(iStep)
            ANY(iStep - flag + 1) = ANVR(iStep)
        Next

        For iStep = 1 To flag
            ANX(coord(0, 0) + iStep - flag) = ANUR(iStep)
            ANY(coord(0, 0) + iStep - flag) = ANVR(iStep)
        Next

        'Determine intersecting points------------------------FOR dephasing----------------------------------------------------

        Dim T As Integer = 1
        ' For each vertex: keep it if it lies on or above the axis. If it lies below, add the
        ' crossing on each edge to a neighbour above the axis. If it and both neighbours lie
        ' below, repeat the last kept point, a zero-length edge that adds no area.
        For iStep = 1 To coord(0, 0)
            If CAXIS <= ANY(iStep) Then
                nextcoord(T, 1) = ANX(iStep)
                nextcoord(T, 2) = ANY(iStep)
                T = T + 1
            End If
            ' Previous vertex above, next below: the boundary leaves the kept part along the edge
            ' from the previous vertex.
            If CAXIS >= ANY(iStep) And CAXIS > (ANY(iStep + 1)) And CAXIS < (ANY(iStep - 1)) Then


                ' Linear interpolation along the edge, x = x_i + (x_prev - x_i)(NA - y_i) /
                ' (y_prev - y_i). Example: the edge (0, -2) to (1, 0) with NA -1 gives x 0.5.
                nextcoord(T, 1) = ANX(iStep) + (ANX(iStep - 1) - ANX(iStep)) * (CAXIS - ANY(iStep)) / ((ANY(iStep - 1)) - ANY(iStep))
                nextcoord(T, 2) = CAXIS
                T = T + 1
            End If
            ' Previous vertex below, next above: the boundary comes back up along the edge to the
            ' next vertex.
            If CAXIS >= ANY(iStep) And CAXIS < (ANY(iStep + 1)) And CAXIS > (ANY(iStep - 1)) Then
                nextcoord(T, 1) = ANX(iStep) + (ANX(iStep + 1) - ANX(iStep)) * (CAXIS - ANY(iStep)) / ((ANY(iStep + 1)) - ANY(iStep))


                nextcoord(T, 2) = CAXIS
                T = T + 1
            End If
            ' Both neighbours above: the vertex dips below the axis alone, so two crossings
            ' replace it, first on the edge from the previous vertex, then on the edge to the
            ' next.
            If CAXIS >= ANY(iStep) And CAXIS < ANY(iStep + 1) And CAXIS < (ANY(iStep - 1)) Then
                nextcoord(T, 1) = ANX(iStep) + (ANX(iStep - 1) - ANX(iStep)) * (CAXIS - ANY(iStep)) / (ANY(iStep - 1) - ANY(iStep))

                nextcoord(T + 1, 1) = ANX(iStep) + (ANX(iStep + 1) - ANX(iStep)) * (CAXIS - ANY(iStep)) / (ANY(iStep + 1) - ANY(iStep))
                nextcoord(T, 2) = CAXIS
                nextcoord(T + 1, 2) = CAXIS
                T = T + 2
            End If
            If ANY(iStep) < CAXIS And ANY(iStep + 1) < CAXIS And ANY(iStep - 1) < CAXIS Then

                nextcoord(T, 2) = nextcoord(T - 1, 2)
                nextcoord(T, 1) = nextcoord(T - 1, 1)
                T = T + 1
            End If
        Next iStep

        nextcoord(0, 0) = T - 1
        final_section_property()
        'Determine coordinates of the section

        ANX(0) = initialET
        ANY(0) = initialEL
        If ANY(0) = 0 And ANX(0) >= 0 Then
            AAR = 0
        ElseIf ANY(0) = 0 And ANX(0) < 0 Then
            AAR = phi
        Else
            AAR = System.Math.Atan2(ANY(0), ANX(0))
        End If
        eT = System.Math.Pow(System.Math.Pow(ANX(0), 2) + System.Math.Pow(ANY(0), 2), 0.5) * System.Math.Cos(AAR + UNIRG) - XC_mini
        eL = System.Math.Pow(System.Math.Pow(ANX(0), 2) + System.Math.Pow(ANY(0), 2), 0.5) * System.Math.Sin(AAR + UNIRG) - XC_maxi

    End Sub

    ''' <summary>
    ''' Makes the same cut as rotate, but also carries each vertex's id from coord column 0 into
    ''' nextcoord column 0. Stressthroughstrain calls it for every trial depth.
    ''' </summary>
    Sub iterate()

        Dim POSXU, NEWNUM As Integer
        Dim ANX(1000), ANY(1000), ANUR(500), ANVR(500) As Double
        Dim RTHETA, CAXIS, XC_mini, XC_maxi, UNIRG, AAR As Double
        Dim ANID(500), ANIDR(500) As Double

        inicoord(POSXU, 0) = coord(POSXU, 0)
        ReDim nextcoord(coord(0, 0) + 50, 2)
        RTHETA = rotationtheta
        CAXIS = NA

        'CHANGES THE COORDINATES TO a'L'x'T' SYSTEM

        UNIRG = RTHETA * phi / 180
        For POSXU = 1 To coord(0, 0)
            ANID(POSXU) = coord(POSXU, 0)
            ANX(POSXU) = coord(POSXU, 1)
            ANY(POSXU) = coord(POSXU, 2)
            If ANY(POSXU) = 0 And ANX(POSXU) >= 0 Then
                AAR = 0
            ElseIf ANY(POSXU) = 0 And ANX(POSXU) < 0 Then
                AAR = phi
            Else
                AAR = System.Math.Atan2(ANY(POSXU), ANX(POSXU))
            End If
            ANIDR(POSXU) = ANID(POSXU)
            ANUR(POSXU) = System.Math.Pow(System.Math.Pow(ANX(POSXU), 2) + System.Math.Pow(ANY(POSXU), 2), 0.5) * System.Math.Cos(AAR + UNIRG)
            ANVR(POSXU) = System.Math.Pow(System.Math.Pow(ANX(POSXU), 2) + System.Math.Pow(ANY(POSXU), 2), 0.5) * System.Math.Sin(AAR + UNIRG)
        Next

        ' -------------------------------------------------------------------------------
        ' shifting the axis to origin
        '--------------------------------------------------
        '  Program to find extreme RIGHT and LEFT points
        Dim flag As Integer
        XC_mini = 0
        XC_maxi = 0
        For POSXU = 1 To coord(0, 0)
            XC_maxi = System.Math.Max(ANVR(POSXU), XC_maxi)
            If XC_maxi = ANVR(POSXU) Then
                flag = POSXU
            End If
        Next
        XC_mini = ANUR(flag)
        XC_maxi = ANVR(flag)
        '----shifting the pts with originshifting----
        For POSXU = 1 To coord(0, 0)
            ANUR(POSXU) = ANUR(POSXU) - XC_mini
            ANVR(POSXU) = ANVR(POSXU) - XC_maxi
            If ANUR(POSXU) = 0 And ANVR(POSXU) = 0 Then
                flag = POSXU
            End If
        Next
        If flag = coord(0, 0) Then flag = 1
        For POSXU = flag To coord(0, 0)
            ANID(POSXU - flag + 1) = ANIDR(POSXU)
            ANX(POSXU - flag + 1) = ANUR(POSXU)
            ANY(POSXU - flag + 1) = ANVR(POSXU)
        Next

        For POSXU = 1 To flag
            ANID(coord(0, 0) + POSXU - flag) = ANIDR(POSXU)
            ANX(coord(0, 0) + POSXU - flag) = ANUR(POSXU)
            ANY(coord(0, 0) + POSXU - flag) = ANVR(POSXU)
        Next

        'Determine intersecting points------------------------FOR dephasing----------------------------------------------------


        NEWNUM = 1
        For POSXU = 1 To coord(0, 0)
            If CAXIS <= ANY(POSXU) Then
                nextcoord(NEWNUM, 0) = ANID(POSXU)
                nextcoord(NEWNUM, 1) = ANX(POSXU)
                nextcoord(NEWNUM, 2) = ANY(POSXU)
                NEWNUM = NEWNUM + 1
            End If
            If CAXIS >= ANY(POSXU) And CAXIS > (ANY(POSXU + 1)) And CAXIS < (ANY(POSXU - 1)) Then
                ' A crossing on an edge that touches a void vertex is tagged 101, like the void
                ' points themselves.
                If ANID(POSXU) = 101 Or ANID(POSXU - 1) = 101 Then
                    nextcoord(NEWNUM, 0) = 101
                End If
                nextcoord(NEWNUM, 1) = ANX(POSXU) + (ANX(POSXU - 1) - ANX(POSXU)) * (CAXIS - ANY(POSXU)) / ((ANY(POSXU - 1)) - ANY(POSXU))
                nextcoord(NEWNUM, 2) = CAXIS
                NEWNUM = NEWNUM + 1
            End If
            If CAXIS >= ANY(POSXU) And CAXIS < (ANY(POSXU + 1)) And CAXIS > (ANY(POSXU - 1)) Then
                If ANID(POSXU) = 101 Or ANID(POSXU + 1) = 101 Then
                    nextcoord(NEWNUM, 0) = 101
                End If
                nextcoord(NEWNUM, 1) = ANX(POSXU) + (ANX(POSXU + 1) - ANX(POSXU)) * (CAXIS - ANY(POSXU)) / ((ANY(POSXU + 1)) - ANY(POSXU))
                nextcoord(NEWNUM, 2) = CAXIS
                NEWNUM = NEWNUM + 1
            End If
            If CAXIS >= ANY(POSXU) And CAXIS < ANY(POSXU + 1) And CAXIS < (ANY(POSXU - 1)) Then
                If ANID(POSXU) = 101 Or ANID(POSXU - 1) = 101 Then
                    nextcoord(NEWNUM, 0) = 101
                End If
                If ANID(POSXU) = 101 Or ANID(POSXU + 1) = 101 Then
                    nextcoord(NEWNUM + 1, 0) = 101
                End If
                nextcoord(NEWNUM, 1) = ANX(POSXU) + (ANX(POSXU - 1) - ANX(POSXU)) * (CAXIS - ANY(POSXU)) / (ANY(POSXU - 1) - ANY(POSXU))
                nextcoord(NEWNUM + 1, 1) = ANX(POSXU) + (ANX(POSXU + 1) - ANX(POSXU)) * (CAXIS - ANY(POSXU)) / (ANY(POSXU + 1) - ANY(POSXU))
                nextcoord(NEWNUM, 2) = CAXIS
                nextcoord(NEWNUM + 1, 2) = CAXIS
                NEWNUM = NEWNUM + 2
            End If
            ' A repeated point also repeats its id, so the tag follows the last kept point.
            If ANY(POSXU) < CAXIS And ANY(POSXU + 1) < CAXIS And ANY(POSXU - 1) < CAXIS Then
                nextcoord(NEWNUM, 0) = nextcoord(NEWNUM - 1, 0)
                nextcoord(NEWNUM, 2) = nextcoord(NEWNUM - 1, 2)
                nextcoord(NEWNUM, 1) = nextcoord(NEWNUM - 1, 1)
                NEWNUM = NEWNUM + 1
            End If
        Next
        nextcoord(0, 0) = NEWNUM - 1
        final_section_property()
        ANX(0) = initialET
        ANY(0) = initialEL
        If ANY(0) = 0 And ANX(0) >= 0 Then
            AAR = 0
        ElseIf ANY(0) = 0 And ANX(0) < 0 Then
            AAR = phi
        Else
            AAR = System.Math.Atan2(ANY(0), ANX(0))
        End If
        eT = System.Math.Pow(System.Math.Pow(ANX(0), 2) + System.Math.Pow(ANY(0), 2), 0.5) * System.Math.Cos(AAR + UNIRG) - XC_mini
        eL = System.Math.Pow(System.Math.Pow(ANX(0), 2) + System.Math.Pow(ANY(0), 2), 0.5) * System.Math.Sin(AAR + UNIRG) - XC_maxi
    End Sub

    ''' <summary>
    ''' Area, centroid and second moments of the polygon in nextcoord, from edge integrals (Green's
    ''' theorem). SUMAREA = Σ dx (y1 + y2) / 2 is positive for a clockwise loop. SUMIYY and the
    ''' negated SUMIXX are the first moments that give centroid y and x. SUMDY, SUMDX and SUMIXY are
    ''' moments about the origin, moved to the centroid by the parallel-axis rule. FinalILL comes
    ''' from y, FinalITT from x, and Concrete_area and Finalarea both hold the area.
    ''' </summary>
    Sub final_section_property()
        'Calculates the section property---------------------
        'Determine G.of original section
        Dim POSXU As Integer
        Dim SUMY, SUMX, SUML, SUMDX, SUMDY, SUMAREA, temp3 As Double
        ' ------------------------------------
        Dim xarray(nextcoord(0, 0)), yarray(nextcoord(0, 0)) As Double
        Dim expression As Integer

        For expression = 1 To nextcoord(0, 0)
            xarray(expression) = nextcoord(expression, 1)
            yarray(expression) = nextcoord(expression, 2)
        Next

        Dim SUMIXX As Double
        Dim SUMIYY As Double
        Dim SUMIXY As Double
        POSXU = 0
        SUMAREA = 0
        SUMIXX = 0
        SUMIYY = 0
        SUMDX = 0
        SUMDY = 0
        SUMIXY = 0

        Dim a1 As Double
        Dim a2 As Double
        Dim a3 As Double
        Dim y1 As Double
        Dim y2 As Double
        Dim Slopex As Double
        Dim X As Double
        Dim Ixx1 As Double
        Dim Iyy1 As Double
        Dim Ixy1 As Double
        Dim H1, H2 As Double
        ' POSXU starts at 0, where xarray(0) and yarray(0) are 0; row 1 is the top vertex that
        ' rotate or iterate placed at the origin, so this first edge has zero length.
        For POSXU = 0 To nextcoord(0, 0) - 1
            a1 = xarray(POSXU + 1) - xarray(POSXU)
            a2 = yarray(POSXU + 1) - yarray(POSXU)
            a3 = yarray(POSXU + 1) + yarray(POSXU)
            y1 = xarray(POSXU + 1) + xarray(POSXU)
            y2 = xarray(POSXU + 1) * yarray(POSXU) - yarray(POSXU + 1) * xarray(POSXU)
            SUMAREA = SUMAREA + a1 * a3 / 2
            ' A vertical edge gets Slopex 0, so its product-of-inertia term drops out instead of
            ' dividing by zero.
            If xarray(POSXU + 1) = xarray(POSXU) Then
                Slopex = 0
            Else
                Slopex = 1 / a1
            End If
            ' SUMIYY adds the exact ∫ y²/2 dx along the edge and SUMIXX adds ∫ x²/2 dy; SUMIXX is
            ' negated after the loop to match the clockwise sign of the area.
            SUMIYY = SUMIYY + a1 / 2 * (System.Math.Pow(yarray(POSXU), 2) + a2 * (yarray(POSXU) + a2 / 3))
            SUMIXX = SUMIXX + a2 / 2 * (System.Math.Pow(xarray(POSXU), 2) + a1 * (xarray(POSXU) + a1 / 3))
            ' SUMDY adds the exact ∫ y³/3 dx along a straight edge, the second moment about the x
            ' axis through the origin; SUMDX does the same with x and dy.
            SUMDY = SUMDY + a1 * ((System.Math.Pow(yarray(POSXU), 3) / 3) + (System.Math.Pow(a2, 3) / 36) + (a2 / 2) * (System.Math.Pow(yarray(POSXU) + (a2 / 3), 2)))
            SUMDX = SUMDX + a2 * ((System.Math.Pow(xarray(POSXU), 3) / 3) + (System.Math.Pow(a1, 3) / 36) + (a1 / 2) * (System.Math.Pow(xarray(POSXU) + (a1 / 3), 2)))
            SUMIXY = SUMIXY + (System.Math.Pow(a2, 2) * y1 * (System.Math.Pow(xarray(POSXU + 1), 2) + System.Math.Pow(xarray(POSXU), 2)) / 8 + a2 * y2 * (System.Math.Pow(xarray(POSXU + 1), 2) + xarray(POSXU + 1) * xarray(POSXU) + System.Math.Pow(xarray(POSXU), 2)) / 3 + System.Math.Pow(y2, 2) * y1 / 4) * Slopex
        Next
        SUMIXX = -1 * SUMIXX
        SUMDX = -1 * SUMDX
        SUMX = SUMIXX / SUMAREA
        SUML = SUMIYY / SUMAREA
        SUMDY = SUMDY - SUMAREA * System.Math.Pow(SUML, 2)
        SUMDX = SUMDX - SUMAREA * System.Math.Pow(SUMX, 2)
        SUMIXY = SUMIXY - SUMAREA * SUMX * SUML
        '---------------------------For ILL-----------------------------------
        H1 = SUMAREA
        H2 = SUMIYY
        temp3 = SUMIXX

        SUMY = H2 / H1
        X = temp3 / H1

        SUMDY = SUMDY + SUMAREA * System.Math.Pow(SUMY - SUML, 2)
        SUMDX = SUMDX + SUMAREA * System.Math.Pow(X - SUMX, 2)
        SUMIXY = SUMIXY + SUMAREA * (SUMY - SUML) * (X - SUMX)
        '---------------------------------------Finding X'L'Y'----------------------------------------
        Iyy1 = SUMDY
        Ixx1 = SUMDX
        Ixy1 = SUMIXY
        Concrete_cgx = SUMX
        Concrete_cgy = SUML
        Concrete_area = SUMAREA
        Finalarea = H1
        Finalcgx = X
        Finalcgy = SUMY
        FinalILL = Iyy1
        FinalITT = Ixx1
        FinalILT = Ixy1
    End Sub 'AVAILABLE FOR GENERAL POLYGON TO ANALYSE AND GET PROPERTIES
    ''' <summary>
    ''' Uses the same integrals as final_section_property, but over coord, the whole unrotated
    ''' outline from row 1. It fills Sectionarea, CGX, CGY, ILL, ITT, ILT and sectareafordisp, and
    ''' sets the load point initialET = CGX + MT / P and initialEL = CGY + ML / P. Example: CGX 0.5,
    ''' MT 100 and P 1000 give initialET 0.6.
    ''' </summary>
    Sub initial_section_property()
        'Calculates the section property---------------------
        'Determine G.of original section
        Dim POSXU As Integer
        Dim SUMY, SUMX, SUML, SUMDX, SUMDY, SUMAREA, temp3 As Double
        ' ------------------------------------
        Dim xarray(coord(0, 0)), yarray(coord(0, 0)) As Double
        Dim expression As Integer

        For expression = 1 To coord(0, 0)
            xarray(expression) = coord(expression, 1)
            yarray(expression) = coord(expression, 2)
        Next

        Dim SUMIXX As Double
        Dim SUMIYY As Double
        Dim SUMIXY As Double
        POSXU = 0
        SUMAREA = 0
        SUMIXX = 0
        SUMIYY = 0
        SUMDX = 0
        SUMDY = 0
        SUMIXY = 0

        Dim a1 As Double
        Dim a2 As Double
        Dim a3 As Double
        Dim y1 As Double
        Dim y2 As Double
        Dim Slopex As Double
        Dim X As Double
        Dim Ixx1 As Double
        Dim Iyy1 As Double
        Dim Ixy1 As Double
        Dim H1, H2 As Double
        For POSXU = 1 To coord(0, 0) - 1
            a1 = xarray(POSXU + 1) - xarray(POSXU)
            a2 = yarray(POSXU + 1) - yarray(POSXU)
            a3 = yarray(POSXU + 1) + yarray(POSXU)
            y1 = xarray(POSXU + 1) + xarray(POSXU)
            y2 = xarray(POSXU + 1) * yarray(POSXU) - yarray(POSXU + 1) * xarray(POSXU)
            SUMAREA = SUMAREA + a1 * a3 / 2
            If xarray(POSXU + 1) = xarray(POSXU) Then
                Slopex = 0
            Else
                Slopex = 1 / a1
            End If
            SUMIYY = SUMIYY + a1 / 2 * (System.Math.Pow(yarray(POSXU), 2) + a2 * (yarray(POSXU) + a2 / 3))
            SUMIXX = SUMIXX + a2 / 2 * (System.Math.Pow(xarray(POSXU), 2) + a1 * (xarray(POSXU) + a1 / 3))
            SUMDY = SUMDY + a1 * ((System.Math.Pow(yarray(POSXU), 3) / 3) + (System.Math.Pow(a2, 3) / 36) + (a2 / 2) * (System.Math.Pow(yarray(POSXU) + (a2 / 3), 2)))
            SUMDX = SUMDX + a2 * ((System.Math.Pow(xarray(POSXU), 3) / 3) + (System.Math.Pow(a1, 3) / 36) + (a1 / 2) * (System.Math.Pow(xarray(POSXU) + (a1 / 3), 2)))
            SUMIXY = SUMIXY + (System.Math.Pow(a2, 2) * y1 * (System.Math.Pow(xarray(POSXU + 1), 2) + System.Math.Pow(xarray(POSXU), 2)) / 8 + a2 * y2 * (System.Math.Pow(xarray(POSXU + 1), 2) + xarray(POSXU + 1) * xarray(POSXU) + System.Math.Pow(xarray(POSXU), 2)) / 3 + System.Math.Pow(y2, 2) * y1 / 4) * Slopex
        Next
        SUMIXX = -1 * SUMIXX
        SUMDX = -1 * SUMDX
        sectareafordisp = SUMAREA
        SUMX = SUMIXX / SUMAREA
        SUML = SUMIYY / SUMAREA
        SUMDY = SUMDY - SUMAREA * System.Math.Pow(SUML, 2)
        SUMDX = SUMDX - SUMAREA * System.Math.Pow(SUMX, 2)
        SUMIXY = SUMIXY - SUMAREA * SUMX * SUML
        '---------------------------For ILL-----------------------------------
        H1 = SUMAREA
        H2 = SUMIYY
        temp3 = SUMIXX

        SUMY = H2 / H1
        X = temp3 / H1

        SUMDY = SUMDY + SUMAREA * System.Math.Pow(SUMY - SUML, 2)
        SUMDX = SUMDX + SUMAREA * System.Math.Pow(X - SUMX, 2)
        SUMIXY = SUMIXY + SUMAREA * (SUMY - SUML) * (X - SUMX)
        '---------------------------------------Finding X'L'Y'----------------------------------------
        Iyy1 = SUMDY
        Ixx1 = SUMDX
        Ixy1 = SUMIXY
        Sectionarea = H1
        CGX = X
        CGY = SUMY
        ILL = Iyy1
        ITT = Ixx1
        ILT = Ixy1
        initialET = CGX + MT / P
        initialEL = CGY + ML / P
    End Sub 'AVAILABLE FOR GENERAL POLYGON TO ANALYSE AND GET PROPERTIES

    ''' <summary>
    ''' Strain at height y in the rotated frame, depending only on y: maxstrainforstress at the top
    ''' (y = 0), falling linearly to 0 at NA and negative below it. With NA below -1000, the
    ''' full-contact marker, the strain is the same everywhere.
    ''' </summary>
    Function Stressstrain(ByVal x, ByVal y)
        If NA < -1000 Then


            Stressstrain = maxstrainforstress

        Else
            Stressstrain = maxstrainforstress * (NA - y) / NA
        End If
    End Function
    ''' <summary>
    ''' Angle in degrees, 90 - Atan2, of the line from the compressed part's centroid (Finalcgx,
    ''' Finalcgy) to the load point (eT, eL) in the rotated frame.
    ''' </summary>
    Function thetadifference()
        Dim X, Y As Double
        X = eT - Finalcgx
        Y = eL - Finalcgy
        thetadifference = 90 - 180 / phi * System.Math.Atan2(Y, X)

    End Function
    ''' <summary>
    ''' Target angle of the applied moment, 90° - Atan2(ML, MT), in the range -90..270. Examples: ML
    ''' alone gives 0°, MT alone 90°, ML = MT 45°, and a negative ML alone 180°.
    ''' </summary>
    Function initialtheta()
        Dim X, Y As Double
        X = MT
        Y = ML
        initialtheta = 90 - 180 / phi * System.Math.Atan2(Y, X)
    End Function
    ''' <summary>
    ''' Like thetadifference, but the eccentricities are first weighted by FinalILL, FinalITT and
    ''' FinalILT of the compressed part before the angle is taken.
    ''' </summary>
    Function latertheta()
        Dim X, Y As Double
        X = (eT - Finalcgx) * FinalILL - (eL - Finalcgy) * FinalILT
        Y = (eL - Finalcgy) * FinalITT - (eT - Finalcgx) * FinalILT
        latertheta = 90 - 180 / phi * System.Math.Atan2(Y, X)
    End Function
    ''' <summary>
    ''' Area of a circle of diameter d, π d² / 4; d 0.5 gives about 0.196.
    ''' </summary>
    Function circlearea(ByVal d)
        circlearea = (phi * d ^ 2) / 4
    End Function
    ''' <summary>
    ''' Piecewise-linear lookup where xArray(0) holds the point count and points 1..count have
    ''' ascending x. The first segment that gives a non-zero value wins. An x within 1e-10 of a
    ''' segment end returns that end's y, an x beyond the last point returns 0, and x = 0 returns 0.
    ''' Example: x 0, 1, 2 with y 0, 10, 20 and x = 1.5 gives 15.
    ''' </summary>
    Function StressstrainInterpolate(ByVal xArray, ByVal yArray, ByVal x)

        Dim Between, k As Integer
        Dim x1, x2, y1, y2 As Double
        Dim Interpolate As Double
        Interpolate = 0
        If x = 0 Then
            Interpolate = 0
        Else
            k = 0
            Between = xArray(0)
            For k = 1 To Between - 1
                If Interpolate = 0 Then
                    x1 = xArray(k)
                    y1 = yArray(k)
                    x2 = xArray(k + 1)
                    y2 = yArray(k + 1)

                    If x >= x1 And x <= x2 Then
                        Interpolate = y1 + (y2 - y1) * (x - x1) / (x2 - x1)
                    End If
                    If x > (x2 - (0.0000000001)) And x < (x2 + (0.0000000001)) Then
                        Interpolate = y2
                    End If
                    If x > (x2 + (0.0000000001)) Then
                        Interpolate = 0
                    End If
                End If
            Next k
        End If

        StressstrainInterpolate = Interpolate
    End Function
    ''' <summary>
    ''' Width of the compressed part at a slice's mid-height, times the slice thickness. Each edge
    ''' of nextcoord crossing the line y = Xu + slice / 2 gives one x, and the sorted values are
    ''' taken in pairs, so a void inside the slice drops out. Example: crossings -1, -0.2, 0.2, 1
    ''' with slice 0.1 give (0.8 + 0.8) × 0.1 = 0.16. It also sets UMCCGX to the midpoint of the
    ''' outermost crossings, which Stressthroughstrain reads next.
    ''' </summary>
    Function sliceareaforstresscheck(ByVal slice, ByVal Xu)


        Dim sliceareaforstresscheckresult As Double
        Dim arrayPts(500) As Double
        Dim slice_mid_pt As Double
        Dim A11, A21, D1, D2 As Double
        slice_mid_pt = Xu + (slice / 2)
        Dim k As Integer
        k = 0
        For xStep = 1 To nextcoord(0, 0) - 1
            A11 = nextcoord(xStep, 2)
            A21 = nextcoord(xStep + 1, 2)
            If slice_mid_pt < A11 And slice_mid_pt > A21 Then
                D1 = nextcoord(xStep, 1)
                D2 = nextcoord(xStep + 1, 1)
                arrayPts(k) = D1 + (D2 - D1) * ((slice_mid_pt - A11) / (A21 - A11))
                k = k + 1
            End If
            If slice_mid_pt > A11 And slice_mid_pt < A21 Then
                D1 = nextcoord(xStep, 1)
                D2 = nextcoord(xStep + 1, 1)
                arrayPts(k) = D1 + (D2 - D1) * ((slice_mid_pt - A11) / (A21 - A11))
                k = k + 1
            End If
            ' A vertex exactly on the line is counted once for each edge that runs from it to a
            ' point above the line; edges running below it or along it add nothing here.
            If slice_mid_pt < A11 And slice_mid_pt = A21 Then
                D2 = nextcoord(xStep + 1, 1)
                arrayPts(k) = D2
                k = k + 1
            End If
            If slice_mid_pt = A11 And slice_mid_pt < A21 Then
                D1 = nextcoord(xStep, 1)
                arrayPts(k) = D1
                k = k + 1
            End If
        Next
        ' With no crossings this leaves an empty array, the pair loop does nothing and the width
        ' is 0.
        ReDim Preserve arrayPts(k - 1)
        'Sort the intersection points
        BubbleSrt(arrayPts, True)
        '-----------------------------------
        Dim totaldvalue As Double
        totaldvalue = 0
        For xStep = 0 To k - 1 Step 2
            totaldvalue = totaldvalue + Math.Abs(arrayPts(xStep) - arrayPts(xStep + 1))

        Next

        If k > 0 Then
            UMCCGX = (arrayPts(0) + arrayPts(k - 1)) / 2
        End If

        sliceareaforstresscheckresult = Math.Abs(totaldvalue) * Math.Abs(slice)
        sliceareaforstresscheck = sliceareaforstresscheckresult
    End Function
    ''' <summary>
    ''' Sorts temp_arr in place (it is ByRef) by swapping each element with any later one that is
    ''' out of order, ascending or descending, and returns the same array.
    ''' </summary>
    Function BubbleSrt(ByRef temp_arr As Array, ByVal Ascending As Boolean)

        Dim l_Cntr1, l_Cntr2 As Long
        Dim l_TempVal

        If Ascending = True Then
            For l_Cntr1 = LBound(temp_arr) To UBound(temp_arr)
                For l_Cntr2 = l_Cntr1 + 1 To UBound(temp_arr)
                    If temp_arr(l_Cntr1) > temp_arr(l_Cntr2) Then
                        l_TempVal = temp_arr(l_Cntr2)
                        temp_arr(l_Cntr2) = temp_arr(l_Cntr1)
                        temp_arr(l_Cntr1) = l_TempVal
                    End If
                Next
            Next
        Else
            For l_Cntr1 = LBound(temp_arr) To UBound(temp_arr)
                For l_Cntr2 = l_Cntr1 + 1 To UBound(temp_arr)
                    If temp_arr(l_Cntr1) < temp_arr(l_Cntr2) Then
                        l_TempVal = temp_arr(l_Cntr2)
                        temp_arr(l_Cntr2) = temp_arr(l_Cntr1)
                        temp_arr(l_Cntr1) = l_TempVal
                    End If
                Next
            Next
        End If
        BubbleSrt = temp_arr

    End Function

    ''' <summary>
    ''' Signed area of a polyline in arrays whose element 0 holds the point count, Σ (x2 - x1)(y1 +
    ''' y2) / 2, positive for a clockwise closed loop. Example: (1, 1), (1, -1), (-1, -1), (-1, 1),
    ''' (1, 1) gives 4.
    ''' </summary>
    Function sec_area(ByVal x, ByVal y)
        Dim X2, Y2 As Double
        Dim J As Integer
        Dim AISC As Double
        AISC = 0
        For J = 1 To x(0) - 1
            X2 = x(J + 1) - x(J)
            Y2 = y(J + 1) + y(J)
            AISC = AISC + X2 * Y2 / 2
        Next
        sec_area = AISC
    End Function


    ''' <summary>
    ''' The same signed area over coord rows 1..coord(0, 0); Sectioninput reverses the outline when
    ''' the result is negative.
    ''' </summary>
    Function sec_area2()
        Dim X2, Y2 As Double
        Dim J As Integer
        Dim AISC As Double
        AISC = 0
        For J = 1 To coord(0, 0) - 1
            X2 = coord(J + 1, 1) - coord(J, 1)
            Y2 = coord(J + 1, 2) + coord(J, 2)
            AISC = AISC + X2 * Y2 / 2
        Next
        sec_area2 = AISC
    End Function
    ''' <summary>
    ''' Linear interpolation over points 1..count, with count held in xArray(0). Every segment is
    ''' checked and the last one containing x wins; an x outside all segments, or equal to 0,
    ''' returns 0.
    ''' </summary>
    Function Interpolate(ByVal xArray, ByVal yArray, ByVal x)
        'Sets out to interpolate the function between a certain range
        'does so by searching along the list of x
        Dim Between As Integer
        Dim k As Integer
        Dim x1, x2, y1, y2 As Double
        Dim Interpolate_result As Double
        Interpolate_result = 0
        If x = 0 Then
            Interpolate_result = 0
        Else
            Between = xArray(0)
            For k = 1 To Between
                x1 = xArray(k)
                y1 = yArray(k)
                x2 = xArray(k + 1)
                y2 = yArray(k + 1)

                If x >= x1 And x <= x2 Then
                    Interpolate_result = y1 + (y2 - y1) * (x - x1) / (x2 - x1)
                End If
            Next k
        End If
        Interpolate = Interpolate_result
    End Function

    ''' <summary>
    ''' Returns the area (choice 0), centroid x (choice 1) or centroid y (choice 2) of the polygon
    ''' in x1 and y1, whose element 0 holds the point count; any other choice returns 0. It uses the
    ''' same edge integrals as final_section_property.
    ''' </summary>
    Function concrete_cg(ByVal x1, ByVal y1, ByVal choice)
        Dim cgint As Integer
        Dim area As Double
        area = 0
        Dim CGX As Double
        CGX = 0
        Dim CGY As Double
        CGY = 0
        Dim delta_x, delta_y, halfx1y1 As Double
        Dim ConcreteCG_ip, XcSUMY, XcSUMx As Double
        For cgint = 1 To CInt(x1(0)) - 1
            delta_x = x1(cgint + 1) - x1(cgint)
            delta_y = y1(cgint + 1) - y1(cgint)
            halfx1y1 = y1(cgint + 1) + y1(cgint)

            area = area + delta_x * halfx1y1 / 2
            CGY = CGY + (delta_x / 2) * (y1(cgint) ^ 2 + delta_y * (y1(cgint) + (delta_y / 3)))
            CGX = CGX + (delta_y / 2) * (x1(cgint) ^ 2 + delta_x * (x1(cgint) + (delta_x / 3)))

        Next
        CGX = -1 * CGX
        XcSUMy = area
        XcSUMx = CGY
        ConcreteCG_ip = CGX
        Dim x, y, ConcreteCG_op As Double
        y = XcSUMx / XcSUMy
        x = ConcreteCG_ip / XcSUMy
        If choice = 1 Then
            ConcreteCG_op = x
        End If
        If choice = 2 Then
            ConcreteCG_op = y
        End If
        If choice = 0 Then
            ConcreteCG_op = area
        End If
        concrete_cg = ConcreteCG_op
    End Function
    ''' <summary>
    ''' Same as concrete_cg, but over coord, the whole outline in its unrotated frame.
    ''' </summary>
    Function concrete_cg_for_show(ByVal choice)
        Dim cgint As Integer
        Dim area As Double
        area = 0
        Dim CGX As Double
        CGX = 0
        Dim CGY As Double
        CGY = 0
        Dim delta_x, delta_y, halfx1y1 As Double
        Dim ConcreteCG_ip, XcSUMY, XcSUMx As Double
        For cgint = 1 To coord(0, 0) - 1
            delta_x = coord(cgint + 1, 1) - coord(cgint, 1)
            delta_y = coord(cgint + 1, 2) - coord(cgint, 2)
            halfx1y1 = coord(cgint + 1, 2) + coord(cgint, 2)

            area = area + delta_x * halfx1y1 / 2

            CGY = CGY + (delta_x / 2) * (System.Math.Pow(coord(cgint, 2), 2) + delta_y * (coord(cgint, 2) + (delta_y / 3)))
            CGX = CGX + (delta_y / 2) * (System.Math.Pow(coord(cgint, 1), 2) + delta_x * (coord(cgint, 1) + (delta_x / 3)))


        Next
        CGX = -1 * CGX
        XcSUMy = area
        XcSUMx = CGY
        ConcreteCG_ip = CGX
        Dim x, y, ConcreteCG_op As Double
        y = XcSUMx / XcSUMy
        x = ConcreteCG_ip / XcSUMy
        If choice = 1 Then
            ConcreteCG_op = x
        End If
        If choice = 2 Then
            ConcreteCG_op = y
        End If
        If choice = 0 Then
            ConcreteCG_op = area
        End If
        concrete_cg_for_show = ConcreteCG_op
    End Function
    ''' <summary>
    ''' Lays the whole section into nextcoord in the final rotated frame with vertex numbers, for
    ''' STRESSRESULTS. It first renumbers coord column 0 as 1..n, replacing any 101 void marks, then
    ''' turns and shifts as rotate does. It cuts at the local ILL, which hides the field of that
    ''' name and lies below every vertex, so every vertex is kept in loop order from the top vertex.
    ''' </summary>
    Sub rotateforcrack()

        Dim POSXU As Integer
        Dim ANX(1000), ANY(1000), ANUR(500), ANVR(500) As Double
        Dim ANID(500), ANIDR(500) As Double
        ReDim nextcoord(coord(0, 0) + 50, 2)
        Dim XC_mini, XC_maxi As Double
        Dim UNIRG, AAR, ILL As Double
        Dim ynmin, ynmax, ynmintemp As Double
        Dim flag As Integer

        For POSXU = 1 To coord(0, 0)
            coord(POSXU, 0) = POSXU

            ynmin = Math.Min(coord(POSXU, 2), ynmin)
            ynmax = Math.Max(coord(POSXU, 1), ynmax)
            ynmintemp = Math.Min(coord(POSXU, 1), ynmintemp)

        Next

        ynmax = ynmax - ynmintemp
        ' No vertex can lie further below the top vertex than the bounding-box diagonal √(width² +
        ' depth²), so this level, 105 beyond it, cuts nothing.
        ILL = -1 * (ynmax ^ 2 + ynmin ^ 2) ^ 0.5 - 5 - 100
        'Determine coordinates of the section

        'CHANGES THE COORDINATES TO a'L'x'T' SYSTEM

        UNIRG = rotationtheta * phi / 180


        For POSXU = 1 To coord(0, 0)
            ANID(POSXU) = coord(POSXU, 0)
            ANX(POSXU) = coord(POSXU, 1)
            ANY(POSXU) = coord(POSXU, 2)
            If ANY(POSXU) = 0 And ANX(POSXU) >= 0 Then
                AAR = 0
            ElseIf ANY(POSXU) = 0 And ANX(POSXU) < 0 Then
                AAR = phi
            Else
                AAR = System.Math.Atan2(ANY(POSXU), ANX(POSXU))
            End If
            ANIDR(POSXU) = ANID(POSXU)
            ANUR(POSXU) = System.Math.Pow(System.Math.Pow(ANX(POSXU), 2) + System.Math.Pow(ANY(POSXU), 2), 0.5) * System.Math.Cos(AAR + UNIRG)
            ANVR(POSXU) = System.Math.Pow(System.Math.Pow(ANX(POSXU), 2) + System.Math.Pow(ANY(POSXU), 2), 0.5) * System.Math.Sin(AAR + UNIRG)
        Next

        ' -------------------------------------------------------------------------------
        ' shifting the axis to origin
        '--------------------------------------------------
        '  Program to find extreme RIGHT and LEFT points
        XC_mini = 0
        XC_maxi = 0
        For POSXU = 1 To coord(0, 0)
            XC_maxi = System.Math.Max(ANVR(POSXU), XC_maxi)
            If XC_maxi = ANVR(POSXU) Then
                flag = POSXU
            End If
        Next
        XC_mini = ANUR(flag)
        XC_maxi = ANVR(flag)
        '----shifting the pts with originshifting----
        For POSXU = 1 To coord(0, 0)
            ANUR(POSXU) = ANUR(POSXU) - XC_mini
            ANVR(POSXU) = ANVR(POSXU) - XC_maxi
            If ANUR(POSXU) = 0 And ANVR(POSXU) = 0 Then
                flag = POSXU
            End If
        Next
        If flag = coord(0, 0) Then flag = 1
        For POSXU = flag To coord(0, 0)
            ANID(POSXU - flag + 1) = ANIDR(POSXU)
            ANX(POSXU - flag + 1) = ANUR(POSXU)
            ANY(POSXU - flag + 1) = ANVR(POSXU)
        Next

        For POSXU = 1 To flag
            ANID(coord(0, 0) + POSXU - flag) = ANIDR(POSXU)
            ANX(coord(0, 0) + POSXU - flag) = ANUR(POSXU)
            ANY(coord(0, 0) + POSXU - flag) = ANVR(POSXU)
        Next
        '-----------------------------------------------
        'Determine intersecting points------------------------FOR dephasing----------------------------------------------------

        flag = 1

        For POSXU = 1 To coord(0, 0)
            If ILL <= ANY(POSXU) Then
                nextcoord(flag, 0) = ANID(POSXU)
                nextcoord(flag, 1) = ANX(POSXU)
                nextcoord(flag, 2) = ANY(POSXU)
                flag = flag + 1
            End If
            If ILL >= ANY(POSXU) And ILL > (ANY(POSXU + 1)) And ILL < (ANY(POSXU - 1)) Then
                If ANID(POSXU) = 101 Or ANID(POSXU - 1) = 101 Then
                    nextcoord(flag, 0) = 101
                End If
                nextcoord(flag, 1) = ANX(POSXU) + (ANX(POSXU - 1) - ANX(POSXU)) * (ILL - ANY(POSXU)) / ((ANY(POSXU - 1)) - ANY(POSXU))
                nextcoord(flag, 2) = ILL
                flag = flag + 1
            End If
            If ILL >= ANY(POSXU) And ILL < (ANY(POSXU + 1)) And ILL > (ANY(POSXU - 1)) Then
                If ANID(POSXU) = 101 Or ANID(POSXU + 1) = 101 Then
                    nextcoord(flag, 0) = 101
                End If
                nextcoord(flag, 1) = ANX(POSXU) + (ANX(POSXU + 1) - ANX(POSXU)) * (ILL - ANY(POSXU)) / ((ANY(POSXU + 1)) - ANY(POSXU))
                nextcoord(flag, 2) = ILL
                flag = flag + 1
            End If
            If ILL >= ANY(POSXU) And ILL < ANY(POSXU + 1) And ILL < (ANY(POSXU - 1)) Then
                If ANID(POSXU) = 101 Or ANID(POSXU - 1) = 101 Then
                    nextcoord(flag, 0) = 101
                End If
                If ANID(POSXU) = 101 Or ANID(POSXU + 1) = 101 Then
                    nextcoord(flag + 1, 0) = 101
                End If
                nextcoord(flag, 1) = ANX(POSXU) + (ANX(POSXU - 1) - ANX(POSXU)) * (ILL - ANY(POSXU)) / (ANY(POSXU - 1) - ANY(POSXU))
                nextcoord(flag + 1, 1) = ANX(POSXU) + (ANX(POSXU + 1) - ANX(POSXU)) * (ILL - ANY(POSXU)) / (ANY(POSXU + 1) - ANY(POSXU))
                nextcoord(flag, 2) = ILL
                nextcoord(flag + 1, 2) = ILL
                flag = flag + 2
            End If
            If ANY(POSXU) < ILL And ANY(POSXU + 1) < ILL And ANY(POSXU - 1) < ILL Then
                nextcoord(flag, 0) = nextcoord(flag - 1, 0)
                nextcoord(flag, 2) = nextcoord(flag - 1, 2)
                nextcoord(flag, 1) = nextcoord(flag - 1, 1)
                flag = flag + 1
            End If
        Next

        nextcoord(0, 0) = flag - 1
    End Sub


    ''' <summary>
    ''' Section view: turns off mouse pan and zoom, hides the case selector and redraws.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        prevent_scrolling = True
        PictureBox1.Cursor = Cursors.Default
        If RadioButton1.Checked = True Then

            gbSelectcase.Visible = False

            ' The check view is hidden and unchecked before redrawing, so refreshBase_Pressure draws only
            ' the section. It is offered again only if the check ran.
            RadioButton2.Visible = False
            RadioButton2.Checked = False
            refreshBase_Pressure()
            If base_pressure_checkyesno = "Yes" Then
                RadioButton2.Visible = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Check view: fills the case list with 1..maxcasenos(1) and shows it. Nothing is drawn until a
    ''' case is picked, which raises cmbStresscheck_SelectedIndexChanged.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        prevent_scrolling = True
        PictureBox1.Cursor = Cursors.Default
        Dim ListofCases As New ArrayList
        If RadioButton2.Checked = True Then

            ' Unchecking RadioButton1 does not redraw, because its handler acts only when it
            ' becomes checked.
            RadioButton1.Checked = False
            For i As Integer = 1 To maxcasenos(1)
                ListofCases.Add(i.ToString)
            Next
            cmbSelectcase.Items.Clear()
            cmbSelectcase.Items.AddRange(ListofCases.ToArray)
            gbSelectcase.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Each newly picked case starts from the unzoomed view.
    ''' </summary>
    Private Sub cmbStresscheck_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSelectcase.SelectedIndexChanged
        reset_scrolling()
        refreshBase_Pressure()
    End Sub
    ''' <summary>
    ''' Redraws the current view: Sectionshow for the section view, or
    ''' Base_pressure_checkforcaseno_display for the chosen case. Val reads an empty selector as 0,
    ''' and a number above the case count draws nothing.
    ''' </summary>
    Sub refreshBase_Pressure()
        Cursor = Cursors.WaitCursor
        casenotoshow = Val(cmbSelectcase.Text)
        If RadioButton1.Checked = True Then
            Call Sectionshow()
        End If
        If RadioButton2.Checked = True Then
            If casenotoshow <= maxcasenos(1) Then
                Call Base_pressure_checkforcaseno_display()
            End If
        End If
        Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Saves the picture as a bitmap in the workbook's folder under the first free name
    ''' workbook-sheet-N.bmp. Then, as the check boxes say, it inserts the picture into the output
    ''' sheet and copies it to the clipboard, and deletes the file if the folder option is off. The
    ''' file is written even when only Excel or the clipboard is wanted, because AddPicture reads it
    ''' from that path. The choices are stored in My.Settings.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click


        Dim bmp As Object = Nothing
        Dim strPath As String

        Dim bounds As Rectangle
        bounds.Height = PictureBox1.Height
        bounds.Width = PictureBox1.Width
        Dim count As Integer = 1
        bmp = PictureBox1.Image

        Dim fileName As String = oXl.ActiveWorkbook.Name
        Dim sheetName As String = Start.input_sheet
        strPath = IO.Path.Combine(oXl.ActiveWorkbook.Path, fileName & "-" & sheetName & "-" & count & ".bmp")
        ' Dir returns an empty string when no file matches, so the loop stops at the first unused
        ' number; with -1 and -2 present, -3 is used.
        Do While Dir(strPath) <> ""
            count = count + 1
            strPath = IO.Path.Combine(oXl.ActiveWorkbook.Path, fileName & "-" & sheetName & "-" & count & ".bmp")
        Loop
        bmp.Save(strPath, System.Drawing.Imaging.ImageFormat.Bmp)
        If chbSaveExcel.Checked = True Then
            ' The picture is placed 100 points from the sheet's top left at the picture box's
            ' size.
            oXl.Sheets(sheet2).Shapes.AddPicture(strPath, False, True, 100, 100, bounds.Width, bounds.Height)
            My.Settings.Biax_SaveExcel = True
        Else
            My.Settings.Biax_SaveExcel = False
        End If
        If chbSaveClipboard.Checked = True Then
            Clipboard.SetImage(PictureBox1.Image)
            My.Settings.Biax_saveclipboard = True
        Else
            My.Settings.Biax_saveclipboard = False
        End If
        If chbSaveFolder.Checked = False Then
            System.IO.File.Delete(strPath)
            My.Settings.Biax_savefolder = False
        Else
            My.Settings.Biax_savefolder = True
        End If
        My.Settings.Save()

    End Sub
    ''' <summary>
    ''' Restores the three save options from My.Settings and sets the view to unzoomed.
    ''' </summary>
    Private Sub Base_Pressure_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        backgroundcolor = Color.White
        chbSaveExcel.Checked = My.Settings.Biax_SaveExcel
        chbSaveClipboard.Checked = My.Settings.Biax_saveclipboard
        chbSaveFolder.Checked = My.Settings.Biax_savefolder
        reset_scrolling()
    End Sub
    ''' <summary>
    ''' Remembers the picture and its size so ResizeEnd can tell whether a redraw is needed.
    ''' </summary>
    Private Sub Base_Pressure_ResizeBegin(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.ResizeBegin
        bmp_temp = PictureBox1.Image
        temp_height = PictureBox1.Height
        temp_width = PictureBox1.Width
        resizing = "Yes"
    End Sub
    Private Sub Base_Pressure_ResizeEnd(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.ResizeEnd
        resizing = "Done"
        ' Moving the form without resizing ends at the same size and skips the redraw.
        If temp_height <> PictureBox1.Height Or temp_width <> PictureBox1.Width Then
            refreshBase_Pressure()
        End If

    End Sub
    Private Sub PictureBox1_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDoubleClick
        'Reset to original size and location
        If e.Button <> Windows.Forms.MouseButtons.Right Then
            Exit Sub
        End If
        reset_scrolling()
        refreshBase_Pressure()
    End Sub
    ''' <summary>
    ''' The left button starts a zoom box and the middle button starts a pan; both store the press
    ''' point in m_PanStartPoint and clear the old selection.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown

        If prevent_scrolling = True Then
            Exit Sub
        End If
        If e.Button = Windows.Forms.MouseButtons.Left Then
            scrolling = True
            initial_display = False
            m_PanStartPoint = e.Location
            selection = New Rectangle()
            PictureBox1.Invalidate()
            m_Drawing = True
        End If
        If e.Button = Windows.Forms.MouseButtons.Middle Then
            scrolling = True
            initial_display = False
            PictureBox1.Cursor = Cursors.SizeAll
            m_PanStartPoint = e.Location
            selection = New Rectangle()
            PictureBox1.Invalidate()
            m_Drawing = True
        End If
    End Sub
    Private Sub PictureBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseEnter

        ' Focus lets the picture box receive MouseWheel events; it is given even when pan and zoom
        ' are off.
        PictureBox1.Focus()
        If prevent_scrolling = True Then
            Exit Sub
        End If
        PictureBox1.Cursor = Cursors.Cross
    End Sub
    Private Sub PictureBox1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseLeave
        ' Moving focus away stops the wheel from zooming once the pointer leaves the picture.
        Button2.Focus()
    End Sub
    ''' <summary>
    ''' While the left button is held, stretches the zoom box (or line) from the press point to the
    ''' pointer and asks for a repaint.
    ''' </summary>
    Private Sub PictureBox1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        If prevent_scrolling = True Then
            Exit Sub
        End If
        If e.Button = Windows.Forms.MouseButtons.Left Then

            scrolling = True
            initial_display = False
            If m_Drawing Then
                'Update the drawing based upon the mouse location
                If square_click = True Then
                    selection = RectangleFromPoints(m_PanStartPoint, e.Location)
                ElseIf line_click = True Then
                    points = LineFromPoints(m_PanStartPoint, e.Location)
                End If

                ' Tell the PictureBox to update
                PictureBox1.Invalidate()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the two points with the first moved to the smaller x and smaller y of the pair, and
    ''' draws a white line between them directly onto the picture box.
    ''' </summary>
    Private Function LineFromPoints(ByVal p1 As System.Drawing.Point, ByVal p2 As System.Drawing.Point) As Point()
        Dim points_out(1) As Point
        Dim new_x, new_y As Integer
        Dim gr As Graphics
        gr = PictureBox1.CreateGraphics
        If p1.X <= p2.X Then
            new_x = p1.X
        Else
            new_x = p2.X
        End If
        If p1.Y <= p2.Y Then
            new_y = p1.Y
        Else
            new_y = p2.Y
        End If
        p1 = New Point(new_x, new_y)
        points_out(0) = p1
        points_out(1) = p2
        gr.DrawLine(New Pen(Color.White), p1, p2)
        LineFromPoints = points_out
    End Function
    ''' <summary>
    ''' Builds a normalised rectangle from two corners in any order; (50, 80) and (20, 30) give X
    ''' 20, Y 30, width 30 and height 50.
    ''' </summary>
    Private Function RectangleFromPoints(ByVal p1 As System.Drawing.Point, ByVal p2 As System.Drawing.Point) As Rectangle
        Dim new_x, new_y As Integer
        If p1.X <= p2.X Then
            new_x = p1.X
        Else
            new_x = p2.X
        End If
        If p1.Y <= p2.Y Then
            new_y = p1.Y
        Else
            new_y = p2.Y
        End If
        RectangleFromPoints = New Rectangle(new_x, new_y, Math.Abs(p1.X - p2.X), Math.Abs(p1.Y - p2.Y))
    End Function
    ''' <summary>
    ''' A left release zooms to the dragged box and a middle release pans by the drag. Focus
    ''' positions are kept in bitmap pixels scaled by old_modifier + 1.
    ''' </summary>
    Private Sub PictureBox1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        If prevent_scrolling = True Then
            Exit Sub
        End If
        If e.Button = Windows.Forms.MouseButtons.Left Then

            scrolling = True
            initial_display = False
            m_PanEndPoint = e.Location
            m_Drawing = False
            selection = New Rectangle()

            'Calculate the dimensions of the new overall magnifier

            crop_width = Math.Abs(m_PanEndPoint.X - m_PanStartPoint.X)
            crop_height = Math.Abs(m_PanEndPoint.Y - m_PanStartPoint.Y)

            old_focus_point.X = focus_point.X * (old_modifier + 1)
            old_focus_point.Y = focus_point.Y * (old_modifier + 1)

            'Reset the new focus point of the centre of the cropped picture
            focus_point.X = (m_PanStartPoint.X + m_PanEndPoint.X) * 0.5
            focus_point.Y = (m_PanStartPoint.Y + m_PanEndPoint.Y) * 0.5

            'Shift the new focus point according to the old bitmap
            focus_point.X = focus_point.X * (old_modifier + 1) + (old_focus_point.X - PictureBox1.Width * (old_modifier + 1) * 0.5)
            focus_point.Y = focus_point.Y * (old_modifier + 1) + (old_focus_point.Y - PictureBox1.Height * (old_modifier + 1) * 0.5)

            '_______________________________________________________________
            'Alter the magnifier
            If crop_width / PictureBox1.Width < crop_height / PictureBox1.Height Then
                overall_magnifier = (overall_magnifier + 1) * crop_height / PictureBox1.Height - 1
            Else
                overall_magnifier = (overall_magnifier + 1) * crop_width / PictureBox1.Width - 1
            End If


            refreshBase_Pressure()
        End If

        If e.Button = Windows.Forms.MouseButtons.Middle Then
            'Recalibrate the zoom
            scrolling = True
            initial_display = False
            m_PanEndPoint = e.Location
            m_Drawing = False
            selection = New Rectangle()
            PictureBox1.Invalidate()

            ' The magnifier goes back to old_modifier, so a pan changes only the focus point.
            overall_magnifier = overall_magnifier
            overall_magnifier = old_modifier
            crop_width = PictureBox1.Width
            crop_height = PictureBox1.Height

            old_focus_point.X = focus_point.X * (old_modifier + 1)
            old_focus_point.Y = focus_point.Y * (old_modifier + 1)

            ' The focus moves against the drag, scaled by old_modifier + 1; a 40-pixel drag to the
            ' right with old_modifier 0 lowers focus_point.X by 40.
            focus_point.X = old_focus_point.X - ((m_PanEndPoint.X - m_PanStartPoint.X) * (old_modifier + 1))
            focus_point.Y = old_focus_point.Y - ((m_PanEndPoint.Y - m_PanStartPoint.Y) * (old_modifier + 1))

            refreshBase_Pressure()

            '_______________________________________________________________

            PictureBox1.Cursor = Cursors.Cross
            m_PanEndPoint = e.Location
            m_Drawing = False
            selection = New Rectangle
        End If


    End Sub
    Private Sub PictureBox1_MouseWheel(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseWheel

        If prevent_scrolling = True Then
            Exit Sub
        End If
        ' e.Delta is 120 per wheel notch, so one notch with three scroll lines gives 3, or -3 when
        ' the wheel is turned back.
        Dim numberOfTextLinesToMove As Integer = e.Delta * SystemInformation.MouseWheelScrollLines / 120
        If numberOfTextLinesToMove <> 0 Then

            scrolling = True
            initial_display = False
            'Handle the change in the magnifier
            m_PanEndPoint = e.Location
            m_Drawing = False
            selection = New Rectangle
            PictureBox1.Invalidate()
            ' Each line changes the magnifier by 0.01; three lines forward lower it by 0.03 and
            ' make the visible crop 97% of the picture.
            overall_magnifier = overall_magnifier - numberOfTextLinesToMove / 100
            crop_width = (1 - (numberOfTextLinesToMove / 100)) * PictureBox1.Width
            crop_height = (1 - (numberOfTextLinesToMove / 100)) * PictureBox1.Height
            old_focus_point.X = focus_point.X * (old_modifier + 1)
            old_focus_point.Y = focus_point.Y * (old_modifier + 1)


            'Reset the new focus point of the centre of the cropped picture
            focus_point.X = (crop_width * 0.5) + m_PanEndPoint.X * (1 - (1 - (numberOfTextLinesToMove / 100)))
            focus_point.Y = (crop_height * 0.5) + m_PanEndPoint.Y * (1 - (1 - (numberOfTextLinesToMove / 100)))

            'Shift the new focus point according to the old bitmap
            focus_point.X = focus_point.X * (old_modifier + 1) + (old_focus_point.X - PictureBox1.Width * (old_modifier + 1) * 0.5)
            focus_point.Y = focus_point.Y * (old_modifier + 1) + (old_focus_point.Y - PictureBox1.Height * (old_modifier + 1) * 0.5)

            refreshBase_Pressure()

        End If
    End Sub
    ''' <summary>
    ''' Unzoomed state: magnifier and old_modifier at 0, focus at the picture centre, and
    ''' initial_display True.
    ''' </summary>
    Sub reset_scrolling()

        overall_magnifier = 0
        old_modifier = 0
        crop_X = 0
        crop_Y = 0
        focus_point.X = PictureBox1.Width * 0.5
        focus_point.Y = PictureBox1.Height * 0.5
        old_focus_point = focus_point
        initial_display = True
        scrolling = False

    End Sub
    ''' <summary>
    ''' Reset button: returns to the unzoomed view and redraws.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        reset_scrolling()
        refreshBase_Pressure()
    End Sub

End Class
