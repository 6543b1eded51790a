' Computes ultimate moment pairs for a set of axial-load cases read from a worksheet and writes
' them to a second sheet as chart data. Cases are counted and loaded into shared 1-based arrays,
' then stress-strain and optional resistance-factor tables are loaded. Each case then sweeps its
' requested number of angles, calling UMCforTHETAandLOAD and scaling MLtofind and MTtofind by a
' resistance factor. Output happens only when enabled and the output range has room.
Imports System.Drawing.Drawing2D
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class BIAX
    Inherits Form

    Public Sub MxxMyyforAxialloadstart()
        Dim xs, counter, ypoint, rowmain, columnmain As Integer

        Dim k As Object
        Dim maxypoint As Integer
        Dim temp0, resistfactor, slidingscalevalues As Double
        Dim resistancefactorinput() As Object

        Dim chartsavailable As Boolean

        rowmain = oXl.Sheets(sheet1).Range("SDPBi_MxMyChartstart").Row
        columnmain = oXl.Sheets(sheet1).Range("SDPBi_MxMyChartstart").Column

        counter = 0
        k = oXl.Sheets(sheet1).Cells(rowmain + counter, columnmain).Value
        ' Counts consecutive cases down the start column until a cell reads zero; the count
        ' becomes maxcasenos(5).
        Do While k <> 0
            counter = counter + 1
            k = oXl.Sheets(sheet1).Cells(rowmain + counter, columnmain).Value
        Loop

        maxypoint = 0

        maxcasenos(5) = counter
        ' Arrays are sized count+1 so that cases are stored at indexes 1 to count and index 0 is
        ' unused.
        ReDim MxMyAxialload(maxcasenos(5)), MxxMyypoint(maxcasenos(5))
        ReDim resistancefactorMLMTchart(maxcasenos(5))
        ReDim resistancefactorinput(maxcasenos(5))
        For counter = 0 To maxcasenos(5) - 1
            MxMyAxialload(counter + 1) = oXl.Sheets(sheet1).Cells(rowmain + counter, columnmain + 1).Value
            MxxMyypoint(counter + 1) = oXl.Sheets(sheet1).Cells(rowmain + counter, columnmain + 3).Value

            maxypoint = Math.Max(maxypoint, MxxMyypoint(counter + 1))

            If Resistfactoryesno = "Yes" Then
                resistancefactorinput(counter + 1) = oXl.Sheets(sheet1).Cells(rowmain + counter, columnmain + 4).Value
                ' A blank or non-numeric factor is stored as 0, and 0 later selects the
                ' interpolated factor instead of a fixed one.
                If IsNumeric(resistancefactorinput(counter + 1)) Then
                    resistancefactorMLMTchart(counter + 1) = resistancefactorinput(counter + 1)
                Else
                    resistancefactorMLMTchart(counter + 1) = 0
                End If
            End If
        Next counter


        chartsavailable = True

        If Outputyesno = "Yes" Then

            rowmain = oXl.Sheets(sheet2).Range("SDPBi_MLMTChartout").Row

            ' A short output range only turns off writing; all cases are still computed.
            If oXl.Sheets(sheet2).Range("SDPBi_MLMTChartEnd").Row - rowmain + 1 < maxypoint Then
                MsgBox("Please ensure enough rows are available for Output of ML/MT Chart Results.", MsgBoxStyle.Critical, My.Settings.App_Name)
                chartsavailable = False
            End If

        End If

        input_UMC_stress_strain_curves()
        If Resistfactoryesno = "Yes" Then
            input_resistancefactorchart()
        End If


        ReDim MxMyultresult(maxcasenos(5), maxypoint, 2)

        For xs = 1 To maxcasenos(5)

            ' P is shared state set before any angle of this case is analysed.
            P = MxMyAxialload(xs)

            Start.txbStatus.AppendText(Environment.NewLine & "   -->> Analyzing Case No " & xs)

            For ypoint = 1 To MxxMyypoint(xs)


                ' The angle is spread evenly from 0 to 90 degrees, so 4 points give 0, 30, 60 and
                ' 90. The loop body is empty, so this only evaluates UMCforTHETAandLOAD once
                ' before MLtofind and MTtofind are read.
                For counter = 1 To UMCforTHETAandLOAD(90 * (ypoint - 1) / (MxxMyypoint(xs) - 1))
                Next counter

                temp0 = NA

                If Resistfactoryesno = "Yes" Then

                    If resistancefactorMLMTchart(xs) = 0 Then

                        Dim k1 As Integer
                        Dim ylinemax, zlinemax, ylinemin, zlinemin As Double
                        ' Scans the reinforcement coordinates, whose count is kept in
                        ' nextreinfcoord(0,0), for their extents; only zlinemin is used below.
                        For k1 = 1 To nextreinfcoord(0, 0)
                            ylinemax = Math.Max(nextreinfcoord(k1, 2), ylinemax)
                            ylinemin = Math.Min(nextreinfcoord(k1, 2), ylinemin)
                            zlinemax = Math.Max(nextreinfcoord(k1, 3), zlinemax)
                            zlinemin = Math.Min(nextreinfcoord(k1, 3), zlinemin)
                        Next k1

                        ' For example, maxstrainconc_temp = 3, temp0 = 200 and zlinemin = -100
                        ' give 0.003 * 300 / 200 = 0.0045.
                        slidingscalevalues = (maxstrainconc_temp / 1000.0#) * ((temp0 - zlinemin) / temp0)

                        resistfactor = Interpolateforresistfactor(slidingscalevalues)
                    Else
                        resistfactor = resistancefactorMLMTchart(xs)
                    End If
                Else
                    resistfactor = 1
                End If
                ' Both moments share one factor, which is 1 when resistance factors are off.
                MxMyultresult(xs, ypoint, 1) = MLtofind * resistfactor
                MxMyultresult(xs, ypoint, 2) = MTtofind * resistfactor
            Next ypoint
        Next xs

        With oXl.Sheets(sheet2)
            If Outputyesno = "Yes" And chartsavailable = True Then
                rowmain = .Range("SDPBi_MLMTChartout").Row
                columnmain = .Range("SDPBi_MLMTChartout").Column

                For xs = 1 To maxcasenos(5)

                    ' Each case takes two columns, moment ML then MT, so case 3 starts at
                    ' columnmain+4. Its number and axial load sit three and two rows above the
                    ' data.
                    .Cells(rowmain - 3, columnmain + 2 * (xs - 1)).Value = xs
                    .Cells(rowmain - 2, columnmain + 2 * (xs - 1)).Value = MxMyAxialload(xs)
                    For ypoint = 1 To MxxMyypoint(xs)
                        .Cells(rowmain + ypoint - 1, columnmain + 2 * (xs - 1)).Value = MxMyultresult(xs, ypoint, 1)
                        .Cells(rowmain + ypoint - 1, columnmain + 2 * (xs - 1) + 1).Value = MxMyultresult(xs, ypoint, 2)
                    Next ypoint
                Next xs

            End If
        End With


    End Sub

End Class
