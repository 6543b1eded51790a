' Reads material properties, the outer section polygon, optional voids and reinforcement bars from
' named ranges on the workbook sheet into shared form fields, then fixes the polygon winding
' before analysis. import_custom_section fills inicoord and inireinfcoord and then calls
' sectioncheckforinput, so the points must be loaded before that check runs. Each coordinate array
' keeps its point count in element (0, 0). Input problems set EndAnalysis to "Exit" to stop later
' steps.
Partial Public Class UNIAX
    Inherits System.Windows.Forms.Form

    Sub propertiesinput()

        ' Every value comes from a named range on sheet1, so moving cells in the workbook does not
        ' break these reads as long as the names still exist.
        With oXl.Sheets(sheet1)
            Fck = .Range("SDPBi_fck").Value
            Ec = .Range("SDPBi_Ec").Value
            Gmconc = .Range("SDPBi_gmconc").Value

            Fy = .Range("SDPBi_Fy").Value
            Es = .Range("SDPBi_Es").Value
            Gmsteel = .Range("SDPBi_gmsteel").Value

            Fy_PT = .Range("SDPBi_fp").Value
            Es_PT = .Range("SDPBi_Ep").Value
            Gm_PT = .Range("SDPBi_gmPrestress").Value

            ' Blank cells read as zero, so this catches both missing and zero values. The partial
            ' factors are not checked here; Gm_PT gets no default below.
            If Fck = 0 Or Ec = 0 Or Fy = 0 Or Es = 0 Or Fy_PT = 0 Or Es_PT = 0 Then
                MsgBox("Please enter all the Material Properties")
                EndAnalysis = "Exit"
                Exit Sub
            End If

            ' A zero or blank factor falls back to 1.5 for concrete and 1.15 for steel.
            If Gmconc = 0 Then
                Gmconc = 1.5
            End If

            If Gmsteel = 0 Then
                Gmsteel = 1.15
            End If

        End With

    End Sub

    ''' <summary>
    ''' Works out a signed trapezoid sum over consecutive points and reverses any polygon whose sign
    ''' is wrong, so the outer boundary and each void wind in opposite directions.
    ''' </summary>
    Sub sectioncheckforinput()
        Dim i As Integer, a() As Double, b() As Double, area1 As Double

        Dim x() As Double, y() As Double, h As Double, k As Double

        If voidexists = True Then

            ReDim a(void_inicoord(0, 0))
            ReDim b(void_inicoord(0, 0))
            area1 = 0
            For i = 1 To void_inicoord(0, 0)
                a(i) = void_inicoord(i, 1)
                b(i) = void_inicoord(i, 2)
            Next i
            ' The sum adds (x2 - x1) * (y2 + y1) / 2 for each pair of points and has no
            ' wrap-around term from the last point back to the first. A void with a positive sum
            ' is reversed to make it non-positive.
            For i = 1 To void_inicoord(0, 0) - 1
                h = a(i + 1) - a(i)
                k = b(i + 1) + b(i)
                area1 = area1 + h * k / 2
            Next i
            If area1 > 0 Then
                For i = 1 To void_inicoord(0, 0)
                    void_inicoord(i, 1) = a(void_inicoord(0, 0) - i + 1)
                    void_inicoord(i, 2) = b(void_inicoord(0, 0) - i + 1)
                Next i
            End If

            ReDim x(inicoord(0, 0))
            ReDim y(inicoord(0, 0))
            For i = 1 To inicoord(0, 0)
                x(i) = inicoord(i, 1)
                y(i) = inicoord(i, 2)
            Next i
            i = 0
            area1 = 0
            For i = 1 To inicoord(0, 0) - 1
                h = x(i + 1) - x(i)
                k = y(i + 1) + y(i)
                area1 = area1 + h * k / 2
            Next i
            ' The outer boundary is reversed when its sum is negative. For example, the points
            ' (0,0), (1,0), (1,1), (0,1) give 0 + 0 - 1 = -1, so the order becomes (0,1), (1,1),
            ' (1,0), (0,0).
            If area1 < 0 Then
                For i = 1 To inicoord(0, 0)
                    inicoord(i, 1) = x(inicoord(0, 0) - i + 1)
                    inicoord(i, 2) = y(inicoord(0, 0) - i + 1)
                Next i
            End If

            ' Void points are appended after the outer points, and column 0 is set to 101 to mark
            ' each one as a void vertex.
            For i = 1 To void_inicoord(0, 0)
                inicoord(i + inicoord(0, 0), 0) = 101
                inicoord(i + inicoord(0, 0), 1) = void_inicoord(i, 1)
                inicoord(i + inicoord(0, 0), 2) = void_inicoord(i, 2)

            Next
            ' The count grows by the number of void points plus one, and that extra last slot
            ' repeats the first outer point.
            inicoord(0, 0) = inicoord(0, 0) + void_inicoord(0, 0) + 1
            inicoord(inicoord(0, 0), 1) = inicoord(1, 1)
            inicoord(inicoord(0, 0), 2) = inicoord(1, 2)
        Else

            ReDim x(inicoord(0, 0))
            ReDim y(inicoord(0, 0))
            For i = 1 To inicoord(0, 0)
                x(i) = inicoord(i, 1)
                y(i) = inicoord(i, 2)
            Next i
            i = 0
            area1 = 0
            For i = 1 To inicoord(0, 0) - 1
                h = x(i + 1) - x(i)
                k = y(i + 1) + y(i)
                area1 = area1 + h * k / 2
            Next i
            If area1 < 0 Then
                For i = 1 To inicoord(0, 0)
                    inicoord(i, 1) = x(inicoord(0, 0) - i + 1)
                    inicoord(i, 2) = y(inicoord(0, 0) - i + 1)
                Next i
            End If
        End If
        ' In the void case, area1 now holds the outer boundary's sum. A zero sum means the
        ' coordinates enclose no area, so the analysis is stopped.
        If area1 = 0 Then
            EndAnalysis = "Exit"
            Start.txbStatus.AppendText(Environment.NewLine & "-->> Error: Improper Section Coordinates")
        End If

    End Sub

    Function import_custom_section(ByVal no As Integer) As Object

        Start.txbStatus.AppendText(Environment.NewLine & "-->> Reading Section No " & no)

        'Read the given section properties
        Dim startrow As Integer, startcolumn As Integer
        Dim j As Object

        startrow = oXl.Sheets(sheet1).Range("SDPbi_Sectioncoord").Row
        startcolumn = oXl.Sheets(sheet1).Range("SDPbi_Sectioncoord").Column
        ' Each section takes three columns side by side, so section 2 begins three columns to the
        ' right of section 1.
        startcolumn = startcolumn + (no - 1) * 3

        Dim rowoffset As Integer = 1, j1 As Double, j2 As Double, y1, z1 As Double
        Dim y As Object, i As Integer

        j2 = 0
        y = 0
        i = 1

        j = oXl.Sheets(sheet1).Cells(startrow + i, startcolumn).Value
        ' Reading stops at the first row whose first column is zero or blank. The two coordinates
        ' are scaled by 1/1000.
        Do While j <> 0
            inicoord(i, 1) = oXl.Sheets(sheet1).Cells(startrow + i, startcolumn + 1).Value / 1000
            inicoord(i, 2) = oXl.Sheets(sheet1).Cells(startrow + i, startcolumn + 2).Value / 1000
            inicoord(i, 0) = i
            If y = 0 Then
                j2 = inicoord(i, 2)
                y = 1
            End If

            ' j2 keeps the running maximum of the second coordinate. j1 takes the first coordinate
            ' of the latest point that equals that maximum, so on a tie the later point wins.
            j2 = Math.Max(inicoord(i, 2), j2)

            If inicoord(i, 2) = j2 Then
                j1 = inicoord(i, 1)
            End If

            i = i + 1
            j = oXl.Sheets(sheet1).Cells(startrow + i, startcolumn).Value
        Loop

        inicoord(0, 0) = i - 1

        'Read Reinforcing Coordinates
        If Use_Reinfyesno = "Yes" Then

            Start.txbStatus.AppendText(Environment.NewLine & "-->> Reading Reinforcement Details")

            rowoffset = 1
            startrow = oXl.Sheets(sheet1).Range("SDPBi_Reinfcoord").Row
            startcolumn = oXl.Sheets(sheet1).Range("SDPBi_Reinfcoord").Column

            Dim incr As Integer, tempa As Integer, temp As Double, incr1 As Integer
            incr = oXl.Sheets(sheet1).Cells(startrow + rowoffset, startcolumn).Value
            temp = oXl.Sheets(sheet1).Cells(startrow + rowoffset, startcolumn + 1).Value

            incr1 = 0

            ' Each row gives a bar count, a value stored in column 1, and start and end
            ' coordinates. A row with a count of zero but a non-zero second cell adds no bars but
            ' keeps the loop going.
            Do While incr <> 0 Or temp <> 0

                temp = oXl.Sheets(sheet1).Cells(startrow + rowoffset, startcolumn + 1).Value
                Dim j3 As Double, j4 As Double, j5 As Double, j6 As Double
                Dim barno As Integer
                j3 = oXl.Sheets(sheet1).Cells(startrow + rowoffset, startcolumn + 2).Value / 1000
                j4 = oXl.Sheets(sheet1).Cells(startrow + rowoffset, startcolumn + 3).Value / 1000
                j5 = oXl.Sheets(sheet1).Cells(startrow + rowoffset, startcolumn + 4).Value / 1000
                j6 = oXl.Sheets(sheet1).Cells(startrow + rowoffset, startcolumn + 5).Value / 1000
                If incr = 1 Then
                    barno = 1
                    inireinfcoord(incr1 + barno, 1) = temp
                    inireinfcoord(incr1 + barno, 2) = j3
                    inireinfcoord(incr1 + barno, 3) = j4
                Else
                    For barno = 1 To incr
                        inireinfcoord(incr1 + barno, 1) = temp
                        ' Bars are spaced evenly from the start point to the end point. For
                        ' example, 3 bars from (0, 0) to (0.2, 0) sit at 0, 0.1 and 0.2.
                        inireinfcoord(incr1 + barno, 2) = j3 + (j5 - j3) / (incr - 1) * (barno - 1)
                        inireinfcoord(incr1 + barno, 3) = j4 + (j6 - j4) / (incr - 1) * (barno - 1)
                    Next
                End If
                ' incr1 is the running total of bars, so each row's bars are placed straight after
                ' the previous row's bars.
                incr1 = incr1 + incr
                rowoffset = rowoffset + 1
                incr = oXl.Sheets(sheet1).Cells(startrow + rowoffset, startcolumn).Value
                temp = oXl.Sheets(sheet1).Cells(startrow + rowoffset, startcolumn + 1).Value
            Loop

            inireinfcoord(0, 0) = incr1
        End If

        maxx_forTransfer = j1
        maxy_forTransfer = j2

        ' The winding check runs last because it needs inicoord to be filled already, and it also
        ' appends any voids.
        sectioncheckforinput()

        Return 0

    End Function

End Class
