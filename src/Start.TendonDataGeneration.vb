' Turns a tendon list on the input sheet into keyword-style tendon profile and prestress records,
' written down column A of the output sheet through the Excel application object oXl. The routine
' runs in fixed stages. It reads settings from named ranges and confirms the referenced sheets
' exist. It then reads the tendon rows, the node coordinates and, optionally, per-tendon
' coordinate tables. Last, it writes the profile block followed by the prestress block. Profile x
' values come from lengths summed along the node chain, so node rows and tendon rows must agree on
' node ids; Excel calculation is set to manual on entry and back to automatic, with STATUS set to
' DONE and the form closed, on each of the three ways out.
Imports Microsoft.Office.Interop
Imports System.Math

Partial Public Class Start
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs as one pass with no return value; every result goes into cells, and problems are
    ''' reported through message boxes and txbStatus rather than exceptions. Index 0 of each
    ''' per-tendon array is left unused, so tendon row i maps to element i.
    ''' </summary>
    Sub tendon_data_generation_program()
        Dim tendon_table_sheet As String
        Dim use_table As String
        Dim jack_stress, origin_shift As Double
        Dim coordinate_sheet As String
        Dim load_case, tendon_mirror, tendon_mirror_prefix As String
        Dim x(10000), y(10000), z(10000) As Double
        Dim i As Integer
        Dim x_count As Integer
        Dim node_check As Boolean
        Dim ttt As String
        Dim ttx, tty, ttz As Double
        ' Holds the points of the one table chosen for the current tendon in columns 1 to 3, with
        ' its point count kept in D(0, 0); only that many rows belong to the current tendon.
        Dim D(1000, 3) As Double, Tcount As Integer
        Dim temp As Double
        Dim temp_load, begin_jack, end_jack As Double
        Dim col, m, n As Integer
        ' Manual calculation stops the workbook recalculating after each of the many single-cell
        ' writes below; every exit path sets it back to automatic.
        oXl.Calculation = Excel.XlCalculation.xlCalculationManual
        statusStart.Text = "Analyzing..."
        txbStatus.Text = "--------------->> Starting Up Tendon Data Generation <<---------------"
        txbStatus.AppendText(Environment.NewLine + "NOTE: Do not Click on MS-Excel, Until the Program is working!!!!!")
        txbStatus.AppendText(Environment.NewLine + "Start Time -->> " + TimeOfDay)
        Dim str_name As String = input_sheet
        ' The same STATUS cell is set to DONE, with a timestamp two rows below it, whenever the
        ' routine finishes or gives up.
        oXl.Sheets(str_name).Range("STATUS").Value = "ANALYSING"
        Dim s, t As Integer
        ' SDP_Start anchors the tendon table: tendon rows start one row below it, and its column
        ' is the one tested for the end of the list, with every other field read at a fixed offset
        ' from it.
        s = oXl.Sheets(str_name).Range("SDP_Start").row
        t = oXl.Sheets(str_name).Range("SDP_Start").Column
        txbStatus.AppendText(Environment.NewLine + "-->> Reading Input Data -- " + TimeOfDay)
        ' Every setting comes from a named range on the input sheet; use_table and tendon_mirror
        ' are later compared against the exact strings Yes and No.
        use_table = oXl.Sheets(str_name).Range("SDP_Use_Table_1").Value
        coordinate_sheet = oXl.Sheets(str_name).Range("SDP_Tendon_NodeData_Sheet").Value
        jack_stress = oXl.Sheets(str_name).Range("SDP_Tendon_Jacking_Stress").Value
        load_case = oXl.Sheets(str_name).Range("SDP_Tendon_LoadCase").Value
        origin_shift = oXl.Sheets(str_name).Range("SDP_Origin_Shift").Value
        tendon_mirror = oXl.Sheets(str_name).Range("SDP_Tendon_Mirror").Value
        tendon_mirror_prefix = oXl.Sheets(str_name).Range("SDP_Tendon_Mirror_Prefix").Value
        Dim time_now As String
        Dim count As Integer = oXl.Sheets.Count
        Dim shift As Boolean = False
        Dim sheet_exist As Boolean = False
        ' The Or keeps sheet_exist True once any sheet name matches, so after the loop it says
        ' whether the name appears anywhere in the workbook, not just on the last sheet.
        For i = 1 To count
            If (coordinate_sheet = oXl.Sheets(i).name Or sheet_exist = True) Then
                sheet_exist = True
            Else
                sheet_exist = False
            End If
        Next
        If sheet_exist = False Then
            MsgBox("Sheet Name for Node Coordinates provided is not Found. Please check.", vbCritical, My.Settings.App_Name)
            txbStatus.AppendText(Environment.NewLine + "-->> Sheet Name for Node Coordinates provided is not Found. Please check.")
            shift = True
        End If
        ' The tendon table sheet is only checked when tables are in use; both checks run before
        ' stopping, so each missing sheet gets its own message.
        If use_table = "Yes" Then
            tendon_table_sheet = oXl.Sheets(str_name).Range("SDP_Tendon_Table_Sheet").Value
            sheet_exist = False
            For i = 1 To count
                If (tendon_table_sheet = oXl.Sheets(i).name Or sheet_exist = True) Then
                    sheet_exist = True
                Else
                    sheet_exist = False
                End If
            Next

            If sheet_exist = False Then
                MsgBox("Sheet Name for Tendon Coordinates provided is not Found. Please check.", vbCritical, My.Settings.App_Name)
                txbStatus.AppendText(Environment.NewLine + "-->> Sheet Name for Tendon Coordinates provided is not Found. Please check.")
                shift = True
            End If
        End If

        ' Stops before any data is read or written, leaving the output sheet untouched, while
        ' calculation, STATUS and the timestamp are restored as on a normal finish.
        If shift = True Then
            txbStatus.AppendText(Environment.NewLine + "Completion Time -->> " + TimeOfDay)
            statusStart.Text = "Completed..."
            oXl.Visible = True
            oXl.Calculation = Excel.XlCalculation.xlCalculationAutomatic
            oXl.Sheets(str_name).Range("STATUS").Value = "DONE"
            time_now = Date.Now
            oXl.Sheets(str_name).Range("STATUS").Offset(2, 0).Value = "Last Analyzed : " + time_now
            Me.Close()
            Exit Sub
        End If

        ' Counts tendon rows by walking down the anchor column until a cell compares equal to
        ' zero, so a zero in that column ends the list; three filled rows below SDP_Start followed
        ' by a zero give x_count = 3.
        i = 0
        Do While oXl.Sheets(str_name).Cells(s + 1 + i, t).Value <> 0
            i = i + 1
        Loop
        x_count = i
        ' Arrays are sized x_count so that indexes 1 to x_count are available for the rows read
        ' below.
        Dim tendon_web_read(x_count), track_read(x_count), ref_read(x_count), tendon_name_read(x_count), tendon_group_read(x_count), fpt_read(x_count) As String
        Dim tendon_load_read(x_count) As Double
        Dim tendon_start_read(x_count), tendon_end_read(x_count), node_start_read(x_count), node_end_read(x_count) As Integer
        Dim tendon_z_read(x_count) As Double
        Dim tendon_jack_read(x_count) As String
        With oXl.Sheets(str_name)
            ' Each row is read at fixed offsets from t: the flag one column to the left, then the
            ' fields from track_read to tendon_jack_read, in declaration order, in columns t+1 to
            ' t+12; column t itself only serves for counting.
            For i = 1 To x_count
                tendon_web_read(i) = .Cells(s + i, t - 1).Value
                col = 1
                track_read(i) = .Cells(s + i, t + col).Value
                col = col + 1
                ref_read(i) = .Cells(s + i, t + col).Value
                col = col + 1
                tendon_name_read(i) = .Cells(s + i, t + col).Value
                col = col + 1
                tendon_group_read(i) = .Cells(s + i, t + col).Value
                col = col + 1
                fpt_read(i) = .Cells(s + i, t + col).Value
                col = col + 1
                tendon_load_read(i) = .Cells(s + i, t + col).Value
                col = col + 1
                tendon_start_read(i) = .Cells(s + i, t + col).Value
                col = col + 1
                tendon_end_read(i) = .Cells(s + i, t + col).Value
                col = col + 1
                node_start_read(i) = .Cells(s + i, t + col).Value
                col = col + 1
                node_end_read(i) = .Cells(s + i, t + col).Value
                col = col + 1
                tendon_z_read(i) = .Cells(s + i, t + col).Value
                col = col + 1
                tendon_jack_read(i) = .Cells(s + i, t + col).Value
            Next i
        End With

        'READING NODE DATA
        txbStatus.AppendText(Environment.NewLine + "-->> Reading Node Data -- " + TimeOfDay)
        ' Node rows are stored as id, x, y, z in columns 1 to 4 from index 1 upward, with the row
        ' count kept in node_xyz(0, 0).
        Dim node_xyz(10000, 4) As Double
        Dim node_check1 As Integer
        i = 1
        With oXl.Sheets(coordinate_sheet)
            ttt = .Cells(1, 1).Value
            ' A literal Node in A1 marks a header row, and every read is shifted down one row to
            ' skip it.
            If ttt = "Node" Then
                node_check1 = 1
            Else
                node_check1 = 0
            End If
            ttt = .Cells(i + node_check1, 1).Value
            ' Reading stops at the first row whose id cell compares equal to zero, or after 9999
            ' rows, so the array bound of 10000 is never passed.
            Do While ttt <> 0 And i < 10000
                col = 1
                node_xyz(i, col) = .Cells(i + node_check1, col).Value
                col = col + 1
                node_xyz(i, col) = .Cells(i + node_check1, col).Value
                col = col + 1
                node_xyz(i, col) = .Cells(i + node_check1, col).Value
                col = col + 1
                node_xyz(i, col) = .Cells(i + node_check1, col).Value
                i = i + 1
                ttt = .Cells(i + node_check1, 1).Value
            Loop
            ' i has moved one past the last row read, so three node rows leave i = 4 and a stored
            ' count of 3.
            node_xyz(0, 0) = i - 1
        End With

        '**************************************************************************************************************
        '--------------------------- To Generate Tendon Profile  ------------------------------------------------------
        '**************************************************************************************************************
        'READING TENDON TABLE DATA
        Dim JJ As Integer, LCase(1000) As String, L_DATA(1000, 1000, 3) As Double
        Dim k, Line_Add As Integer
        Dim head_text, row_text As String
        ' Tables sit side by side, three columns each: table k starts in column 1 + (k - 1) * 3,
        ' so tables in A, D and G are k = 1, 2, 3. Its name is in row 1 and its x, y, z points run
        ' from row 3 down. L_DATA(k, p, 1 to 3) holds point p of table k, and L_DATA(k, 0, 0)
        ' holds its point count.
        If use_table = "Yes" Then
            txbStatus.AppendText(Environment.NewLine + "-->> Reading Tendon Data from " + tendon_table_sheet + " -- " + TimeOfDay)
            With oXl.Sheets(tendon_table_sheet)
                k = 1
                head_text = .cells(1, 1 + (k - 1) * 3).value
                ' Scanning ends at the first header cell that reads as empty, so a gap between
                ' tables hides every table to its right.
                Do While head_text <> ""
                    LCase(k) = head_text
                    txbStatus.AppendText(Environment.NewLine + "-->> Reading Tendon Data for Tendon : " + LCase(k) + " -- " + TimeOfDay)
                    Line_Add = 1
                    row_text = .cells(2 + Line_Add, 1 + (k - 1) * 3).value
                    Do While row_text <> ""
                        ' Each coordinate is divided by 1000 as it is stored, so a cell value of
                        ' 2500 becomes 2.5 in the output.
                        L_DATA(k, Line_Add, 1) = .cells(2 + Line_Add, 1 + (k - 1) * 3).value / 1000
                        L_DATA(k, Line_Add, 2) = .cells(2 + Line_Add, 1 + (k - 1) * 3 + 1).value / 1000
                        L_DATA(k, Line_Add, 3) = .cells(2 + Line_Add, 1 + (k - 1) * 3 + 2).value / 1000
                        Line_Add = Line_Add + 1
                        row_text = .cells(2 + Line_Add, 1 + (k - 1) * 3).value
                    Loop
                    ' Line_Add has already moved one past the last point, so a table with 4 point
                    ' rows stores a count of 4.
                    L_DATA(k, 0, 0) = Line_Add - 1

                    k = k + 1
                    head_text = .cells(1, 1 + (k - 1) * 3).value
                Loop
                ' JJ is the number of tables read and bounds the name search done for each tendon
                ' below.
                JJ = k - 1
            End With
        End If
        '**************************************************************************************
        '-----------------------   Tendon Data Generation ---------------------------------
        '**************************************************************************************

        'GENERATING TENDON DATA IN OUTPUT SHEET
        oXl.Sheets(output_sheet).activate
        With oXl.Sheets(output_sheet)
            ' The whole output sheet is cleared first, so each run replaces earlier output instead
            ' of appending to it.
            .Cells.Clearcontents
            txbStatus.AppendText(Environment.NewLine + "-->> Starting Tendon Data Generation -- " + TimeOfDay)

            ' loop_add is the running row offset (row = 1 + loop_add), always incremented before a
            ' write. The + 3 after each block leaves three blank rows before the next one. The 14
            ' header lines fill rows 1 to 14, so the first tendon record lands on row 18.
            Dim loop_add As Integer = 0
            .Cells(1 + loop_add, 1).Value = "*TDN-PROFILE   ; Tendon Profile"
            loop_add = loop_add + 1
            .Cells(1 + loop_add, 1).Value = "; NAME=NAME, TDN-PROPERTY, ELEM_LIST, BEGIN, END, CURVE, INPUT  ; line 1"
            loop_add = loop_add + 1
            .Cells(1 + loop_add, 1).Value = ";      GROUP, LENGOPT, BLEN, ELEN, bTP, rNUM                    ; line 2"
            loop_add = loop_add + 1
            .Cells(1 + loop_add, 1).Value = ";      SHAPE, IP_X, IP_Y, IP_Z, AXIS, VX, VY                    ; line 3(Straight)"
            loop_add = loop_add + 1
            .Cells(1 + loop_add, 1).Value = ";      SHAPE, IP_X, IP_Y, IP_Z, RC_X, RC_Y, OFFSET, DIR         ; line 3(Curve)"
            loop_add = loop_add + 1
            .Cells(1 + loop_add, 1).Value = ";      SHAPE, INS_PT, REF_ELEM, AXIS                            ; line 3(Element)"
            loop_add = loop_add + 1
            .Cells(1 + loop_add, 1).Value = ";      XAR_ANGLE, bPROJECTION, GR_AXIX, GR_ANGLE                ; line 4(Straight/Curve)"
            loop_add = loop_add + 1
            .Cells(1 + loop_add, 1).Value = ";      XAR_ANGLE, bPROJECTION, OFFSET_Y, OFFSET_Z               ; line 4(Element)"
            loop_add = loop_add + 1
            .Cells(1 + loop_add, 1).Value = ";      X1, Y1, Z1, bFIX1, RY1, RZ1, RADIUS1                     ; from line 5(3D)"
            loop_add = loop_add + 1
            .Cells(1 + loop_add, 1).Value = ";      ..."
            loop_add = loop_add + 1
            .Cells(1 + loop_add, 1).Value = ";      Xn, Yn, Zn, bFIX1, RY1, RZ1, RADIUSn"
            loop_add = loop_add + 1
            .Cells(1 + loop_add, 1).Value = ";      Y=..."
            loop_add = loop_add + 1
            .Cells(1 + loop_add, 1).Value = ";      Z=X1, Z1, bFIX1, RZ1, RADIUS1, OPT1, ANGLE1, HGT1, R1"
            loop_add = loop_add + 1
            .Cells(1 + loop_add, 1).Value = ";      Z=..."
            loop_add = loop_add + 3

            For i = 1 To x_count

                ' Only rows flagged Y produce records; any other flag value skips the row in both
                ' the profile and the prestress block.
                If tendon_web_read(i) = "Y" Then
                    txbStatus.AppendText(Environment.NewLine & "-->> Generating Tendon Data for S.No. - " & i & " -- " & TimeOfDay)
                    ' Without tables, each tendon becomes a straight two-point profile from x = 0
                    ' to x = the node-chain length between its start and end nodes, at the
                    ' constant height tendon_z_read(i); any use_table value other than No takes
                    ' the table branch.
                    If use_table = "No" Then

                        'NODE CHECK CODE TO FETCH THE COORDINATES
                        Dim a As Integer
                        temp = 0
                        a = 1
                        ' Adds the straight distance from each node to the next, for every node
                        ' whose id is at least the start id, stopping on reaching the end id. With
                        ' ids 1 to 5 in order, start 2 and end 4, it sums segments 2 to 3 and 3 to
                        ' 4. This relies on node rows being in ascending id order with the end id
                        ' present.
                        Do While node_xyz(a, 1) < node_end_read(i)
                            If node_xyz(a, 1) >= node_start_read(i) Then
                                temp = temp + (((((node_xyz(a + 1, 2) - node_xyz(a, 2)) ^ 2) + ((node_xyz(a + 1, 3) - node_xyz(a, 3)) ^ 2) + ((node_xyz(a + 1, 4) - node_xyz(a, 4)) ^ 2)) ^ 0.5))
                            End If
                            a = a + 1
                        Loop
                        'WRITING DATA TO OUTPUT SHEET
                        loop_add = loop_add + 1
                        .Cells(1 + loop_add, 1).Value = " Name = " & track_read(i) & ", " & fpt_read(i) & "," & tendon_start_read(i) & "to" & tendon_end_read(i) & ", 0, 0, SPLINE, 3D"
                        loop_add = loop_add + 1
                        .Cells(1 + loop_add, 1).Value = "  " & tendon_name_read(i) & ", USER, 0, 0, Yes, " & tendon_load_read(i)
                        loop_add = loop_add + 1
                        .Cells(1 + loop_add, 1).Value = "  ELEMENT, End-I, " & tendon_start_read(i) & ", I-J"
                        loop_add = loop_add + 1
                        .Cells(1 + loop_add, 1).Value = "  0, YES, 0, 0"
                        loop_add = loop_add + 1
                        .Cells(1 + loop_add, 1).Value = "  0, 0, " & tendon_z_read(i) & ", NO, 0, 0, 0"
                        loop_add = loop_add + 1
                        ' The second point's x is the summed chain length, so the profile spans
                        ' exactly the chosen run of nodes.
                        .Cells(1 + loop_add, 1).Value = "  " & temp & ", 0, " & tendon_z_read(i) & ", NO, 0, 0, 0"
                        loop_add = loop_add + 3

                    Else
                        'LOOP FOR DATA FROM TENDON TABLE
                        node_check = False
                        ' The first table whose name equals ref_read(i) is copied into D;
                        ' node_check stops any later table with the same name from overwriting it.
                        For m = 1 To JJ
                            If ref_read(i) = LCase(m) And node_check = False Then
                                node_check = True
                                Tcount = L_DATA(m, 0, 0)
                                For n = 1 To Tcount
                                    D(n, 1) = L_DATA(m, n, 1)
                                    D(n, 2) = L_DATA(m, n, 2)
                                    D(n, 3) = L_DATA(m, n, 3)
                                Next
                                D(0, 0) = L_DATA(m, 0, 0)
                            End If
                        Next

                        ' A missing table only skips this tendon's profile; the run carries on,
                        ' and this tendon's prestress line is still written below.
                        If node_check = False Then
                            MsgBox("Tendon Not Found : " + ref_read(i) + ". Please check.", vbCritical, My.Settings.App_Name)
                            txbStatus.AppendText(Environment.NewLine + "-->> Tendon Not Found : " + ref_read(i) + ". Please check.")
                        Else
                            'NODE CHECK CODE TO FETCH THE COORDINATES
                            Dim a As Integer
                            temp = 0
                            a = 1
                            ' Here temp is the chain length from the first listed node up to the
                            ' start node, summing the segment after every node whose id is below
                            ' the start id. With ids 1, 2, 3 and start 3, it adds 1 to 2 and 2 to
                            ' 3, and table x values are then made relative to that point.
                            Do While node_xyz(a, 1) < node_start_read(i)
                                temp = temp + (((((node_xyz(a + 1, 2) - node_xyz(a, 2)) ^ 2) + ((node_xyz(a + 1, 3) - node_xyz(a, 3)) ^ 2) + ((node_xyz(a + 1, 4) - node_xyz(a, 4)) ^ 2)) ^ 0.5))
                                a = a + 1
                            Loop

                            ' With mirroring on, a load value of 2 is written as 1 on each of two
                            ' profiles, the original and a copy mirrored across y = 0; any other
                            ' load value is written as read.
                            If tendon_mirror = "Yes" Then
                                If tendon_load_read(i) = 2 Then
                                    temp_load = 1
                                Else
                                    temp_load = tendon_load_read(i)
                                End If
                            Else
                                temp_load = tendon_load_read(i)
                            End If

                            'WRITING DATA TO OUTPUT SHEET
                            Dim temp_name As Double = temp
                            loop_add = loop_add + 1
                            .Cells(1 + loop_add, 1).Value = " Name = " & track_read(i) & ", " & fpt_read(i) & "," & tendon_start_read(i) & "to" & tendon_end_read(i) & ", 0, 0, SPLINE, 3D"
                            loop_add = loop_add + 1
                            .Cells(1 + loop_add, 1).Value = "  " & tendon_name_read(i) & ", USER, 0, 0, Yes, " & temp_load
                            loop_add = loop_add + 1
                            .Cells(1 + loop_add, 1).Value = "  ELEMENT, End-I, " & tendon_start_read(i) & ", I-J"
                            loop_add = loop_add + 1
                            .Cells(1 + loop_add, 1).Value = "  0, YES, 0, 0"
                            ' Each table point becomes one profile line, with x shifted back by
                            ' the chain offset and by origin_shift; table x 12.5, offset 10 and
                            ' shift 0.5 give 2. y and z pass through rounded to 10 decimals.
                            For n = 1 To D(0, 0)
                                ttx = Round(D(n, 1), 10) - temp_name - origin_shift
                                tty = Round(D(n, 2), 10)
                                ttz = Round(D(n, 3), 10)
                                loop_add = loop_add + 1
                                .Cells(1 + loop_add, 1).Value = "  " & ttx & ", " & tty & ", " & ttz & ", NO, 0, 0, 0"
                            Next n


                            loop_add = loop_add + 3


                            'CODE FOR MIRRORING MIROR
                            If tendon_mirror = "Yes" And temp_load = 1 And tendon_load_read(i) = 2 Then
                                loop_add = loop_add + 1
                                .Cells(1 + loop_add, 1).Value = " Name = " & track_read(i) & tendon_mirror_prefix & ", " & fpt_read(i) & "," & tendon_start_read(i) & "to" & tendon_end_read(i) & ", 0, 0, SPLINE, 3D"
                                loop_add = loop_add + 1
                                .Cells(1 + loop_add, 1).Value = "  " & tendon_name_read(i) & ", USER, 0, 0, Yes, " & temp_load
                                loop_add = loop_add + 1
                                .Cells(1 + loop_add, 1).Value = "  ELEMENT, End-I, " & tendon_start_read(i) & ", I-J"
                                loop_add = loop_add + 1
                                .Cells(1 + loop_add, 1).Value = "  0, YES, 0, 0"
                                For n = 1 To D(0, 0)
                                    ttx = Round(D(n, 1), 10) - temp_name - origin_shift
                                    tty = Round(D(n, 2), 10) * -1
                                    ttz = Round(D(n, 3), 10)
                                    loop_add = loop_add + 1
                                    .Cells(1 + loop_add, 1).Value = "  " & ttx & ", " & tty & ", " & ttz & ", NO, 0, 0, 0"
                                Next n
                                loop_add = loop_add + 3
                            End If
                        End If
                    End If

                End If
            Next i

            loop_add = loop_add + 1
            ' The load case name is written once after all profiles, and the double increment
            ' leaves one blank row before the prestress header.
            .Cells(1 + loop_add, 1).Value = "*USE-STLD, " + load_case
            loop_add = loop_add + 1
            loop_add = loop_add + 1

            '**************************************************************************************************************
            '--------------------------------------- To Generate Tendon Pre-Stressing Load------------------------------------------------------
            '**************************************************************************************************************
            .Cells(1 + loop_add, 1).Value = "*TDN-PRESTRESS    ; Tendon Prestress Loads"
            loop_add = loop_add + 1
            .Cells(1 + loop_add, 1).Value = "; TDN-NAME, FORCE/STRESS, JACKING, BEGIN, END, iGROUTING, GROUP"
            For i = 1 To x_count
                If tendon_web_read(i) = "Y" Then
                    txbStatus.AppendText(Environment.NewLine & "-->> Generating Tendon Pre-Stress Load for S.No. - " & i & " -- " & TimeOfDay)
                    ' The jacking end decides which end gets jack_stress: Begin gives
                    ' (jack_stress, 0), End gives (0, jack_stress), and Both puts it on each end.
                    Select Case tendon_jack_read(i)
                        Case "Begin"
                            begin_jack = jack_stress
                            end_jack = 0
                        Case "End"
                            begin_jack = 0
                            end_jack = jack_stress
                        Case "Both"
                            begin_jack = jack_stress
                            end_jack = jack_stress
                        ' An unrecognised jacking end aborts the whole run; profile records and
                        ' earlier prestress lines stay on the output sheet, but nothing is written
                        ' for this or later tendons.
                        Case Else
                            MsgBox("Please Check the stressing end for Tendon No. " & i, vbCritical, My.Settings.App_Name)
                            txbStatus.AppendText(Environment.NewLine & "-->> Please Check the stressing end for Tendon No. " & i)
                            statusStart.Text = "Completed..."
                            oXl.Visible = True
                            oXl.Calculation = Excel.XlCalculation.xlCalculationAutomatic
                            oXl.Sheets(str_name).Range("STATUS").Value = "DONE"
                            time_now = Date.Now
                            oXl.Sheets(str_name).Range("STATUS").Offset(2, 0).Value = "Last Analyzed : " + time_now
                            Me.Close()
                            Exit Sub
                    End Select

                    ' temp_load is worked out again here only to decide whether a mirrored
                    ' prestress line is needed, since the prestress line itself carries no load
                    ' value.
                    If tendon_mirror = "Yes" Then
                        If tendon_load_read(i) = 2 Then
                            temp_load = 1
                        Else
                            temp_load = tendon_load_read(i)
                        End If
                    Else
                        temp_load = tendon_load_read(i)
                    End If

                    loop_add = loop_add + 1
                    .Cells(1 + loop_add, 1).Value = " " & track_read(i) & ", STRESS, " & tendon_jack_read(i) & ", " & begin_jack & ", " & end_jack & ", 1, " & tendon_group_read(i)

                    'CODE FOR MIRRORING MIROR
                    If tendon_mirror = "Yes" And temp_load = 1 And tendon_load_read(i) = 2 And use_table <> "No" Then
                        loop_add = loop_add + 1
                        .Cells(1 + loop_add, 1).Value = " " & track_read(i) & tendon_mirror_prefix & ", STRESS, " & tendon_jack_read(i) & ", " & begin_jack & ", " & end_jack & ", 1, " & tendon_group_read(i)
                    End If
                End If
            Next i

            ' Selects column A from row 1 to two rows past the last written row, leaving the
            ' generated text highlighted on the output sheet.
            oXl.Range(.Cells(1, 1), .Cells(loop_add + 2, 1)).Select()
        End With

        ' Normal finish: the same restore steps as the early exits, ending with the form closing.
        MsgBox("Tendon Data Generation Successfully Completed.", vbInformation)
        txbStatus.AppendText(Environment.NewLine + "-->> Tendon Data Generation Successfully Completed")
        txbStatus.AppendText(Environment.NewLine + "Completion Time -->> " + TimeOfDay)
        statusStart.Text = "Completed..."
        oXl.Visible = True
        oXl.Calculation = Excel.XlCalculation.xlCalculationAutomatic
        oXl.Sheets(str_name).Range("STATUS").Value = "DONE"
        time_now = Date.Now
        oXl.Sheets(str_name).Range("STATUS").Offset(2, 0).Value = "Last Analyzed : " + time_now
        Me.Close()
    End Sub

End Class
