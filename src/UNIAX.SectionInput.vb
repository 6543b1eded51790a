' Reads the cross-section from the Excel sheet behind oXl and builds the outline, reinforcement
' and prestressing coordinates in a frame whose origin is a reference corner of the section.
' sectioninput picks one of several section types from a sheet cell, with a relative DXF path
' folded into the plain DXF import. It fills the shared inicoord and inireinfcoord arrays, or
' per-case varying_ copies, from a DXF file, custom cell tables or rectangle dimensions. It then
' translates and reorders them into coord, reinfcoord, varying_coord and varying_PTcoord. Every
' point or bar array keeps its count in element (0, 0), and EndAnalysis = "Exit" makes the method
' return at once when checked.
Imports System.IO
Imports Microsoft.Office.Interop.Excel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Drawing.Printing
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Drawing.Imaging
Partial Public Class UNIAX
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' maxcasenos(1) must already hold the number of cases, since both varying branches and the
    ''' final prestressing shift size their loops and arrays by it; all results go to shared fields
    ''' rather than a return value.
    ''' </summary>
    Sub sectioninput()
        Dim temp_a As Object
        Dim xcoordinate, ycoordinate As Double
        ' Per-case reference point for the varying types, taken from maxx_forTransfer /
        ' maxy_forTransfer after each import; case j uses index j and index 0 is unused.
        Dim maxx_forTransfer_all(), maxy_forTransfer_all() As Double
        Dim i, j, k As Integer
        Dim n, nn As Integer
        Dim r, m As Integer
        sectiontype = oXl.Sheets(sheet1).Range("SDPBi_sectiontype").Value
        ' Fresh buffers for up to 500 outline points and 1000 bars; the count sits in row 0,
        ' column 0 and points start at row 1.
        ReDim inicoord(500, 2), void_inicoord(500, 2)
        ReDim inireinfcoord(1000, 3)
        ' Scratch buffer used to rotate the outline so that it starts at the reference corner.
        Dim temp_b(500, 2)
        Use_PTyesno = oXl.Sheets(sheet1).Range("SDPBi_PTUse").Value
        Use_Reinfyesno = oXl.Sheets(sheet1).Range("SDPBi_ReinfUse").Value

        If Use_PTyesno = "Yes" Then
            Start.txbStatus.AppendText(Environment.NewLine & "-->> Reading Prestressing Details")
            Jacking_Stress = oXl.Sheets(sheet1).Range("SDPBi_JackStress").Value
        End If
        ' Prestressing input is read for every section type whatever the PT flag says, and its
        ' stop signal is checked before any geometry is read.
        Prestress_input()
        If EndAnalysis = "Exit" Then Exit Sub
        Dim filer As String = oXl.Sheets(sheet1).Range("SDPBi_importdxf").Value
        ' A relative DXF path is joined to the workbook folder and then handled exactly like an
        ' absolute import; filer is emptied for other types so the Import DXF case falls back to
        ' the sheet cell.
        If sectiontype = "Relative DXF" Then
            filer = oXl.ActiveWorkbook.Path & "\" & filer
            sectiontype = "Import DXF"
        Else
            filer = ""
        End If
        Select Case sectiontype
            Case "Varying DXF"
                ReDim varying_inicoord(maxcasenos(1), 500, 2)
                ReDim varying_inireinfcoord(maxcasenos(1), 1000, 3)
                ReDim maxx_forTransfer_all(maxcasenos(1))
                ReDim maxy_forTransfer_all(maxcasenos(1))

                ' Each case names its DXF file in DXF_UMC, and the inner loop looks for an earlier
                ' case with the same file. With no match the For loop leaves r = j (e.g. j = 1
                ' gives r = 1, s = 0), so s <> r means import. A match jumps out with s = r, so
                ' the earlier case's data are copied instead of re-reading the file.
                For j = 1 To maxcasenos(1)
                    Dim temp As String = DXF_UMC(j)
                    Dim s As Integer = 0
                    For r = 1 To j - 1
                        If DXF_UMC(r) = temp Then
                            s = r
                            GoTo found
                        End If
                    Next
found:
                    If s <> r Then
                        ' Buffers are zeroed before each import so every case starts from empty
                        ' arrays.
                        ReDim inicoord(500, 2), void_inicoord(500, 2)
                        ReDim inireinfcoord(1000, 3)
                        Call Helper.Import_a_dxf_New(temp, "Import DXF", EndAnalysis, voidexists, void_inicoord, inicoord, inireinfcoord, maxx_forTransfer, maxy_forTransfer)
                        Call sectioncheckforinput()
                        If EndAnalysis = "Exit" Then Exit Sub
                        ' Copying starts at m = 0 so the count in row 0 travels with the points.
                        For m = 0 To inicoord(0, 0)
                            varying_inicoord(j, m, 0) = inicoord(m, 0)
                            varying_inicoord(j, m, 1) = inicoord(m, 1)
                            varying_inicoord(j, m, 2) = inicoord(m, 2)
                        Next
                        For m = 0 To inireinfcoord(0, 0)
                            varying_inireinfcoord(j, m, 0) = inireinfcoord(m, 0)
                            varying_inireinfcoord(j, m, 1) = inireinfcoord(m, 1)
                            varying_inireinfcoord(j, m, 2) = inireinfcoord(m, 2)
                            varying_inireinfcoord(j, m, 3) = inireinfcoord(m, 3)
                        Next
                        maxx_forTransfer_all(j) = maxx_forTransfer
                        maxy_forTransfer_all(j) = maxy_forTransfer
                    Else
                        ' Reuse path: case j gets an exact copy of case s, including its counts
                        ' and reference point.
                        For m = 0 To varying_inicoord(s, 0, 0)
                            varying_inicoord(j, m, 0) = varying_inicoord(s, m, 0)
                            varying_inicoord(j, m, 1) = varying_inicoord(s, m, 1)
                            varying_inicoord(j, m, 2) = varying_inicoord(s, m, 2)
                        Next
                        For m = 0 To varying_inireinfcoord(s, 0, 0)
                            varying_inireinfcoord(j, m, 0) = varying_inireinfcoord(s, m, 0)
                            varying_inireinfcoord(j, m, 1) = varying_inireinfcoord(s, m, 1)
                            varying_inireinfcoord(j, m, 2) = varying_inireinfcoord(s, m, 2)
                            varying_inireinfcoord(j, m, 3) = varying_inireinfcoord(s, m, 3)
                        Next
                        maxx_forTransfer_all(j) = maxx_forTransfer_all(s)
                        maxy_forTransfer_all(j) = maxy_forTransfer_all(s)
                    End If
                Next

            Case "Import DXF"
                Start.txbStatus.AppendText(Environment.NewLine & "-->> Importing Section File...")
                Dim tstr As String
                ' filer is non-empty only when the type was Relative DXF.
                If filer = "" Then
                    tstr = oXl.Sheets(sheet1).Range("SDPBi_importdxf").Value
                Else
                    tstr = filer
                End If

                'void_inicoord will be automatically filled inside Import_a_dxf.
                Call Helper.Import_a_dxf_New(tstr, "Import DXF", EndAnalysis, voidexists, void_inicoord, inicoord, inireinfcoord, maxx_forTransfer, maxy_forTransfer)
                ' The input check runs before the stop test, so its verdict and the import's are
                ' both caught by the test below.
                Call sectioncheckforinput()

                ' The reference point left by the import becomes the translation offset applied
                ' after the Select.
                xcoordinate = maxx_forTransfer
                ycoordinate = maxy_forTransfer
                If EndAnalysis = "Exit" Then Exit Sub
            Case "Varying Custom"
                ' Same dedup-and-copy scheme as Varying DXF, keyed by the integer in
                ' Vary_Custom_UMC; what is copied is whatever inicoord, inireinfcoord and
                ' maxx/maxy_forTransfer hold after import_custom_section returns.
                ReDim varying_inicoord(maxcasenos(1), 500, 2)
                ReDim varying_inireinfcoord(maxcasenos(1), 1000, 3)
                ReDim maxx_forTransfer_all(maxcasenos(1))
                ReDim maxy_forTransfer_all(maxcasenos(1))
                Dim ttmep As Integer
                For j = 1 To maxcasenos(1)
                    Dim temp As Integer = Vary_Custom_UMC(j)
                    Dim s As Integer = 0
                    For r = 1 To j - 1
                        If Vary_Custom_UMC(r) = temp Then
                            s = r
                            GoTo found2
                        End If
                    Next
found2:
                    If s <> r Then
                        ReDim inicoord(500, 2), void_inicoord(500, 2)
                        ReDim inireinfcoord(1000, 3)
                        ttmep = import_custom_section(temp)
                        If EndAnalysis = "Exit" Then Exit Sub
                        For m = 0 To inicoord(0, 0)
                            varying_inicoord(j, m, 0) = inicoord(m, 0)
                            varying_inicoord(j, m, 1) = inicoord(m, 1)
                            varying_inicoord(j, m, 2) = inicoord(m, 2)
                        Next
                        For m = 0 To inireinfcoord(0, 0)
                            varying_inireinfcoord(j, m, 0) = inireinfcoord(m, 0)
                            varying_inireinfcoord(j, m, 1) = inireinfcoord(m, 1)
                            varying_inireinfcoord(j, m, 2) = inireinfcoord(m, 2)
                            varying_inireinfcoord(j, m, 3) = inireinfcoord(m, 3)
                        Next
                        maxx_forTransfer_all(j) = maxx_forTransfer
                        maxy_forTransfer_all(j) = maxy_forTransfer
                    Else
                        For m = 0 To varying_inicoord(s, 0, 0)
                            varying_inicoord(j, m, 0) = varying_inicoord(s, m, 0)
                            varying_inicoord(j, m, 1) = varying_inicoord(s, m, 1)
                            varying_inicoord(j, m, 2) = varying_inicoord(s, m, 2)
                        Next
                        For m = 0 To varying_inireinfcoord(s, 0, 0)
                            varying_inireinfcoord(j, m, 0) = varying_inireinfcoord(s, m, 0)
                            varying_inireinfcoord(j, m, 1) = varying_inireinfcoord(s, m, 1)
                            varying_inireinfcoord(j, m, 2) = varying_inireinfcoord(s, m, 2)
                            varying_inireinfcoord(j, m, 3) = varying_inireinfcoord(s, m, 3)
                        Next
                        maxx_forTransfer_all(j) = maxx_forTransfer_all(s)
                        maxy_forTransfer_all(j) = maxy_forTransfer_all(s)
                    End If
                Next

            Case "Custom"


                ' Outline table below the named cell: the first column marks a row as used, the
                ' next two give x and y, divided by 1000 on reading, and reading stops at the
                ' first row whose first column is zero.
                n = oXl.Sheets(sheet1).Range("SDPbi_Sectioncoord").Row
                nn = oXl.Sheets(sheet1).Range("SDPbi_Sectioncoord").Column
                i = 1
                ycoordinate = 0
                temp_a = 0
                k = 1
                While oXl.Sheets(sheet1).Cells(n + k, nn).Value <> 0
                    inicoord(k, 1) = (oXl.Sheets(sheet1).Cells(n + k, nn + 1).Value / 1000)
                    inicoord(k, 2) = (oXl.Sheets(sheet1).Cells(n + k, nn + 2).Value / 1000)
                    inicoord(k, 0) = k
                    ' temp_a flags the first point so ycoordinate starts from a real value rather
                    ' than 0, which matters for a section lying wholly below y = 0.
                    If temp_a = 0 Then
                        ycoordinate = inicoord(k, 2)
                        temp_a = 1
                    End If
                    ' Reference point is the highest y and the x of the last point read at that
                    ' height. Example: points (0, 0.5), (0.3, 0.5), (0.3, 0) give ycoordinate 0.5
                    ' and xcoordinate 0.3, since ties go to the later point.
                    ycoordinate = Math.Max(inicoord(k, 2), ycoordinate)
                    If inicoord(k, 2) = ycoordinate Then
                        xcoordinate = inicoord(k, 1)
                    End If
                    k = k + 1
                End While
                ' k ends one past the last point read, so the count is k - 1.
                inicoord(0, 0) = k - 1
                'reading reinforcement------------------------------------------------------------------------------

                If Use_Reinfyesno = "Yes" Then
                    Start.txbStatus.AppendText(Environment.NewLine & "-->> Reading Reinforcement Details")
                    i = 1
                    ' Reinforcement table: each row gives a bar count, a value stored with every
                    ' bar of that row, and end points (x0, y0) and (x1, y1), divided by 1000. Rows
                    ' are read until both the count and the second column are zero.
                    n = oXl.Sheets(sheet1).Range("SDPBi_Reinfcoord").Row
                    nn = oXl.Sheets(sheet1).Range("SDPBi_Reinfcoord").Column
                    Dim temp As Integer = oXl.Sheets(sheet1).Cells(n + i, nn).Value
                    Dim temp2 As Double = oXl.Sheets(sheet1).Cells(n + i, nn + 1).Value
                    Dim nbars As Integer = 0
                    ' A row with count 0 but a non-zero second column adds no bars yet does not
                    ' stop the reading.
                    While temp <> 0 Or temp2 <> 0
                        temp2 = oXl.Sheets(sheet1).Cells(n + i, nn + 1).Value
                        Dim x0, y0, x1, y1 As Double
                        x0 = (oXl.Sheets(sheet1).Cells(n + i, nn + 2).Value / 1000)
                        y0 = (oXl.Sheets(sheet1).Cells(n + i, nn + 3).Value / 1000)
                        x1 = (oXl.Sheets(sheet1).Cells(n + i, nn + 4).Value / 1000)
                        y1 = (oXl.Sheets(sheet1).Cells(n + i, nn + 5).Value / 1000)
                        If temp = 1 Then
                            j = 1
                            inireinfcoord(nbars + j, 1) = temp2
                            inireinfcoord(nbars + j, 2) = x0
                            inireinfcoord(nbars + j, 3) = y0
                        Else
                            ' Bars are spaced evenly from start to end inclusive; e.g. count 3
                            ' with x0 = 0 and x1 = 0.2 gives x = 0, 0.1, 0.2. A single bar is
                            ' handled separately because temp - 1 would be zero here.
                            For j = 1 To temp
                                inireinfcoord(nbars + j, 1) = temp2
                                inireinfcoord(nbars + j, 2) = x0 + ((x1 - x0) / (temp - 1)) * (j - 1)
                                inireinfcoord(nbars + j, 3) = y0 + ((y1 - y0) / (temp - 1)) * (j - 1)
                            Next
                        End If
                        ' nbars is the running offset, so each row's bars follow those of the rows
                        ' before it.
                        nbars = nbars + temp
                        i = i + 1
                        temp = oXl.Sheets(sheet1).Cells(n + i, nn).Value
                        temp2 = oXl.Sheets(sheet1).Cells(n + i, nn + 1).Value
                    End While
                    inireinfcoord(0, 0) = nbars
                End If
                Call sectioncheckforinput()
                If EndAnalysis = "Exit" Then Exit Sub
            Case "Rectangle"
                Dim ht, bwidth As Double
                ' bwidth is read from SDPBi_Rectheight and ht from SDPBi_RectBreadth; ht becomes
                ' the column 1 (x) extent and bwidth the column 2 (y) extent.
                bwidth = oXl.Sheets(sheet1).Range("SDPBi_Rectheight").Value / 1000
                ht = oXl.Sheets(sheet1).Range("SDPBi_RectBreadth").Value / 1000
                If ht <= 0 Or bwidth <= 0 Then
                    MsgBox("Please enter valid values of Height & Breadth of Rectangular Section.")
                    EndAnalysis = "Exit"
                    Exit Sub
                End If
                i = 1

                ' Five points trace the rectangle and repeat the first to close it: (h/2, b/2),
                ' (h/2, -b/2), (-h/2, -b/2), (-h/2, b/2), (h/2, b/2). For example, ht 0.6 and
                ' bwidth 0.4 start at (0.3, 0.2).
                inicoord(i, 1) = ht * 0.5
                inicoord(i, 2) = bwidth * 0.5
                i = i + 1
                inicoord(i, 1) = ht * 0.5
                inicoord(i, 2) = -bwidth * 0.5
                i = i + 1
                inicoord(i, 1) = -ht * 0.5
                inicoord(i, 2) = -bwidth * 0.5
                i = i + 1
                inicoord(i, 1) = -ht * 0.5
                inicoord(i, 2) = bwidth * 0.5
                i = i + 1
                inicoord(i, 1) = ht * 0.5
                inicoord(i, 2) = bwidth * 0.5
                inicoord(0, 0) = 5
                ' The reference point is the first corner, so after translation both the first and
                ' last points sit at the origin.
                ycoordinate = bwidth * 0.5
                xcoordinate = ht * 0.5
                'reading reinforcement
                If Use_Reinfyesno = "Yes" Then
                    ' Reinforcement is read from the same table layout as for Custom sections.
                    Start.txbStatus.AppendText(Environment.NewLine & "-->> Reading Reinforcement Details")
                    i = 1
                    n = oXl.Sheets(sheet1).Range("SDPBi_Reinfcoord").Row
                    nn = oXl.Sheets(sheet1).Range("SDPBi_Reinfcoord").Column
                    Dim temp As Integer = oXl.Sheets(sheet1).Cells(n + i, nn).Value
                    Dim temp2 As Double = oXl.Sheets(sheet1).Cells(n + i, nn + 1).Value
                    Dim nbars As Integer = 0
                    While temp <> 0 Or temp2 <> 0
                        temp2 = oXl.Sheets(sheet1).Cells(n + i, nn + 1).Value
                        Dim x0, y0, x1, y1 As Double
                        x0 = (oXl.Sheets(sheet1).Cells(n + i, nn + 2).Value / 1000)
                        y0 = (oXl.Sheets(sheet1).Cells(n + i, nn + 3).Value / 1000)
                        x1 = (oXl.Sheets(sheet1).Cells(n + i, nn + 4).Value / 1000)
                        y1 = (oXl.Sheets(sheet1).Cells(n + i, nn + 5).Value / 1000)
                        If temp = 1 Then
                            j = 1
                            inireinfcoord(nbars + j, 1) = temp2
                            inireinfcoord(nbars + j, 2) = x0
                            inireinfcoord(nbars + j, 3) = y0
                        Else
                            For j = 1 To temp
                                inireinfcoord(nbars + j, 1) = temp2
                                inireinfcoord(nbars + j, 2) = x0 + ((x1 - x0) / (temp - 1)) * (j - 1)
                                inireinfcoord(nbars + j, 3) = y0 + ((y1 - y0) / (temp - 1)) * (j - 1)
                            Next
                        End If
                        nbars = nbars + temp
                        i = i + 1
                        temp = oXl.Sheets(sheet1).Cells(n + i, nn).Value
                        temp2 = oXl.Sheets(sheet1).Cells(n + i, nn + 1).Value
                    End While
                    inireinfcoord(0, 0) = nbars
                End If
        End Select

        '--------------Secondly translate the origin to c.g., and rotating it to make the depth horizontal so that maxx_for transfer &maxy forTransfer are x and y coord of top-left corner-----------------------

        If sectiontype = "Varying DXF" Or sectiontype = "Varying Custom" Then
            ' Each case is translated by its own reference point and reordered independently of
            ' the others.
            ReDim varying_coord(maxcasenos(1), 500, 2)
            ReDim varying_reinfcoord(maxcasenos(1), 1000, 3)
            For casen = 1 To maxcasenos(1)
                n = varying_inicoord(casen, 0, 0)
                For i = 1 To n
                    varying_coord(casen, i, 0) = varying_inicoord(casen, i, 0)
                    varying_coord(casen, i, 1) = varying_inicoord(casen, i, 1) - maxx_forTransfer_all(casen)
                    varying_coord(casen, i, 2) = varying_inicoord(casen, i, 2) - maxy_forTransfer_all(casen)
                    ' k records the vertex that lands exactly on the origin, which needs the
                    ' reference point to be one of the outline's own vertices. When the closing
                    ' point repeats the first, the last match wins.
                    If varying_coord(casen, i, 1) = 0 And varying_coord(casen, i, 2) = 0 Then k = i
                Next
                ' Rotates the outline to start at vertex k. With closed P1..P5 (P5 = P1) and k =
                ' 3, the first loop writes P3, P4, P5 to temp_b(0..2) and the second writes P1,
                ' P2, P3 to temp_b(2..4), P1 replacing the identical P5. Rows 2..5 then get
                ' temp_b(1..4), giving P3, P4, P1, P2, P3. With k = n, as for the rectangle, the
                ' order is unchanged.
                For i = k To n
                    temp_b(i - k, 0) = varying_coord(casen, i, 0)
                    temp_b(i - k, 1) = varying_coord(casen, i, 1)
                    temp_b(i - k, 2) = varying_coord(casen, i, 2)
                Next
                For i = 1 To k
                    temp_b(n + i - k - 1, 0) = varying_coord(casen, i, 0)
                    temp_b(n + i - k - 1, 1) = varying_coord(casen, i, 1)
                    temp_b(n + i - k - 1, 2) = varying_coord(casen, i, 2)
                Next
                ' Row 1 is set to the origin directly because temp_b(0), the vertex k, is not
                ' copied by the loop below.
                varying_coord(casen, 1, 1) = 0
                varying_coord(casen, 1, 2) = 0
                For i = 1 To n
                    varying_coord(casen, i + 1, 0) = temp_b(i, 0)
                    varying_coord(casen, i + 1, 1) = temp_b(i, 1)
                    varying_coord(casen, i + 1, 2) = temp_b(i, 2)
                Next
                ' Only rows 1 to n count as the outline.
                varying_coord(casen, 0, 0) = n

                ' Bars get the same shift; column 1 of each bar is copied unchanged.
                For i = 1 To varying_inireinfcoord(casen, 0, 0)
                    varying_reinfcoord(casen, i, 1) = varying_inireinfcoord(casen, i, 1)
                    varying_reinfcoord(casen, i, 2) = varying_inireinfcoord(casen, i, 2) - maxx_forTransfer_all(casen)
                    varying_reinfcoord(casen, i, 3) = varying_inireinfcoord(casen, i, 3) - maxy_forTransfer_all(casen)
                Next
                varying_reinfcoord(casen, 0, 0) = varying_inireinfcoord(casen, 0, 0)

                ' Prestressing arrays put the case first and the tendon point last; rows 1 and 2
                ' are copied and rows 3 and 4 shifted as x and y.
                k = casen
                For i = 1 To varying_iniPTcoord(k, 0, 0)
                    varying_PTcoord(k, 1, i) = varying_iniPTcoord(k, 1, i)
                    varying_PTcoord(k, 2, i) = varying_iniPTcoord(k, 2, i)
                    varying_PTcoord(k, 3, i) = varying_iniPTcoord(k, 3, i) - maxx_forTransfer_all(casen)
                    varying_PTcoord(k, 4, i) = varying_iniPTcoord(k, 4, i) - maxy_forTransfer_all(casen)
                Next
                varying_PTcoord(k, 0, 0) = varying_iniPTcoord(k, 0, 0)
                ' A negative sec_area2 result triggers reversal, with inicoord as the scratch
                ' buffer, so afterwards it no longer holds the imported outline. Reversing a
                ' closed outline that starts at the origin keeps both ends at the origin.
                If CDbl(sec_area2()) < 0 Then
                    For i = 1 To n                                              'changing direction of nodes if not clockwise
                        inicoord(n - i + 1, 0) = varying_coord(casen, i, 0)
                        inicoord(n - i + 1, 1) = varying_coord(casen, i, 1)
                        inicoord(n - i + 1, 2) = varying_coord(casen, i, 2)
                    Next
                    For i = 1 To n
                        varying_coord(casen, i, 0) = inicoord(i, 0)
                        varying_coord(casen, i, 1) = inicoord(i, 1)
                        varying_coord(casen, i, 2) = inicoord(i, 2)
                    Next
                End If
            Next
        Else

            ' Single-section path: shift by the reference point found for Import DXF, Custom or
            ' Rectangle, then rotate exactly as in the varying branch.
            n = inicoord(0, 0)
            For i = 1 To n
                coord(i, 0) = inicoord(i, 0)
                coord(i, 1) = inicoord(i, 1) - xcoordinate
                coord(i, 2) = inicoord(i, 2) - ycoordinate
                If coord(i, 1) = 0 And coord(i, 2) = 0 Then k = i
            Next
            For i = k To n
                temp_b(i - k, 0) = coord(i, 0)
                temp_b(i - k, 1) = coord(i, 1)
                temp_b(i - k, 2) = coord(i, 2)
            Next
            For i = 1 To k
                temp_b(n + i - k - 1, 0) = coord(i, 0)
                temp_b(n + i - k - 1, 1) = coord(i, 1)
                temp_b(n + i - k - 1, 2) = coord(i, 2)
            Next
            coord(1, 1) = 0
            coord(1, 2) = 0
            For i = 1 To n
                coord(i + 1, 0) = temp_b(i, 0)
                coord(i + 1, 1) = temp_b(i, 1)
                coord(i + 1, 2) = temp_b(i, 2)
            Next
            coord(0, 0) = n
            For i = 1 To inireinfcoord(0, 0)
                reinfcoord(i, 1) = inireinfcoord(i, 1)
                reinfcoord(i, 2) = inireinfcoord(i, 2) - xcoordinate
                reinfcoord(i, 3) = inireinfcoord(i, 3) - ycoordinate
            Next
            reinfcoord(0, 0) = inireinfcoord(0, 0)
            ' Every case's tendon coordinates are shifted by the one reference point, since all
            ' cases share this section.
            For k = 1 To maxcasenos(1)
                For i = 1 To varying_iniPTcoord(k, 0, 0)
                    varying_PTcoord(k, 1, i) = varying_iniPTcoord(k, 1, i)
                    varying_PTcoord(k, 2, i) = varying_iniPTcoord(k, 2, i)
                    varying_PTcoord(k, 3, i) = varying_iniPTcoord(k, 3, i) - xcoordinate
                    varying_PTcoord(k, 4, i) = varying_iniPTcoord(k, 4, i) - ycoordinate
                Next
                varying_PTcoord(k, 0, 0) = varying_iniPTcoord(k, 0, 0)
            Next
            ' The orientation check runs only after coord has been translated and rotated, and
            ' reversal again uses inicoord as scratch.
            If CDbl(sec_area2()) < 0 Then
                For i = 1 To n                                              'changing direction of nodes if not clockwise
                    inicoord(n - i + 1, 0) = coord(i, 0)
                    inicoord(n - i + 1, 1) = coord(i, 1)
                    inicoord(n - i + 1, 2) = coord(i, 2)
                Next
                For i = 1 To n
                    coord(i, 0) = inicoord(i, 0)
                    coord(i, 1) = inicoord(i, 1)
                    coord(i, 2) = inicoord(i, 2)
                Next
            End If
        End If


    End Sub
End Class
