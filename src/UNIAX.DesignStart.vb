' Runs one uniaxial section analysis against an Excel workbook shared through the Start form.
' designstart switches Excel to manual calculation, clears the output area, then reads properties,
' optional UMC curves and section geometry before the optional UMC calculation. Each stage runs
' only while the shared EndAnalysis flag is still "Run", so a stage that changes it skips every
' later stage and leads to the error ending. On success the workbook is stamped DONE, and then
' either the program closes or a licence check decides whether this form and its graphics are
' shown. concrete_cg_for_show reads the coord outline that designstart re-dimensions.
Imports Microsoft.Office.Interop
Imports Aladdin.HASP

Partial Public Class UNIAX
    Inherits System.Windows.Forms.Form


    Public Sub designstart()

        ' Setting Screen Updating to False --> To overcome slow performance.

        oXl = Start.oXl

        ' Manual calculation keeps Excel from recalculating while many cells are read and written;
        ' each of the three endings sets it back to automatic.
        oXl.Calculation = Excel.XlCalculation.xlCalculationManual

        Start.statusStart.Text = "Analyzing..."

        Start.txbStatus.Text = "--------------->> Starting Up Uniaxial Analysis <<---------------"
        Start.txbStatus.AppendText(Environment.NewLine & "NOTE: Do not Click on MS-Excel, Until the Program is working!!!!!")
        Start.txbStatus.AppendText(Environment.NewLine & "Start Time -->> " & TimeOfDay)

        ' ReDim without Preserve discards any outline and reinforcement left from an earlier run;
        ' row 0 of coord holds the point count read by concrete_cg_for_show.
        ReDim coord(500, 2)
        ReDim reinfcoord(1000, 3)

        ' Every later stage checks this flag, so it must be reset here before any input is read.
        EndAnalysis = "Run"

        phi = Math.PI

        ' sheet2 must be set before clear_output_sheet runs just below, since that routine
        ' addresses it.
        sheet1 = Start.input_sheet    ' Defing the input sheet
        sheet2 = Start.output_sheet   ' Defining the output sheet

        With oXl

            .Sheets(sheet1).Range("STATUS").Value = "ANALYSING"

            'defining preset parameters

            ML = 1000

            'clear the output sheet

            clear_output_sheet()

            ' Only the exact text "Yes" in these cells enables the UMC stages.
            UMCyesno = .Sheets(sheet1).Range("SDPBi_UMCcheck").Value
            Outputyesno = .Sheets(sheet1).Range("SDPBi_Outputgen").Value

            Dim analysistypeinput As Object = .Sheets(sheet1).Range("Analysistype").Value

            '''''''''''MATERIALS INPUTS, COVERS, PHI, PRINTOUT DATA, FAILURE CRITERIA, STRAIN.LIMITS, K.lIMITS, K4.lIMITS'''''''''''''
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            If EndAnalysis = "Run" Then

                Start.txbStatus.AppendText(Environment.NewLine & "-->> Reading Material Properties")
                Start.txbStatus.AppendText(Environment.NewLine & "-->> Reading Codal Provisions")

                propertiesinput()

            End If


            '''''''''''INPUT UMC STRESS STRAIN CURVE'''''''''''''
            '''''''''''''''''''''''''''''''''''''''''''''''''''''

            If EndAnalysis = "Run" And UMCyesno = "Yes" Then
                input_UMC_stress_strain_curves()
            End If

            ' Captured after both input stages, so it holds whatever Ec they leave, and it runs
            ' even when EndAnalysis has already stopped the run.
            Ec_default = Ec

            '''''''''''SECTION COORDINATES and REINFORCEMENT COORDINATES''''''''
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

            If EndAnalysis = "Run" Then
                Start.txbStatus.AppendText(Environment.NewLine & "-->> Reading Section & Reinforcement Details")

                sectioninput()
            End If

            '''''''''''''''''''''''' ULTIMATE MOMENT CAPACITY (UMC) CALCULATE 
            '''''''''''''''''''''''''''''''''''
            
            If EndAnalysis = "Run" And UMCyesno = "Yes" Then

                ' m and mdash both get Es divided by the value captured above.
                m = Es / Ec_default
                mdash = m

                ANALYSISTYPE = "UMC"   ' SETTING THE ANALYSIS TYPE

                Start.txbStatus.AppendText(Environment.NewLine & "-->> Performing Ultimate Moment Capacity Check")

                UMCcalculationstart()

            End If

            '''''''''''''''''''''''''''''''''''''''
            '   FINISHING PART ...
            '''''''''''''' '''''''''''''' ''''''''''''''
            ''''

            Dim timestamp As String

            Dim closeprogram As Boolean

            ' Closing is chosen if either the Start form requests it or the input sheet's
            ' SDPBi_End cell says "Yes".
            If Start.close_program = True Then
                closeprogram = True
            Else
                closeprogram = False
            End If

            If .Sheets(sheet1).Range("SDPBi_End").Value = "Yes" Then
                closeprogram = True
            End If

            If EndAnalysis = "Run" Then
                Start.txbStatus.AppendText(Environment.NewLine & "-->> Analysis Successfully Completed")

                Start.txbStatus.AppendText(Environment.NewLine & "Completion Time -->> " & TimeOfDay)

                Start.statusStart.Text = "Completed..."

                If closeprogram = False Then

                    ' Excel is made visible again only on the successful path.
                    oXl.Visible = True

                    oXl.Calculation = Excel.XlCalculation.xlCalculationAutomatic

                    .Sheets(sheet1).Range("STATUS").Value = "DONE"
                    ' Assigning Date.Now to a String formats it with the current culture settings.
                    timestamp = Date.Now
                    ' The timestamp goes two rows below the STATUS cell, in the same column.
                    .Sheets(sheet1).Range("STATUS").Offset(2, 0).Value = "Last Analyzed : " & timestamp

                    ' This sets verify, which decides whether the results form and graphics are
                    ' shown.
                    license_uniax_check()

                    If verify = "Fine" Then
                        Me.Show()
                        uniaxgraphical()
                    End If
                Else
                    oXl.Calculation = Excel.XlCalculation.xlCalculationAutomatic
                    Start.txbStatus.AppendText(Environment.NewLine & "-->> Closing the Program.")
                    .Sheets(sheet1).Range("STATUS").Value = "DONE"
                    timestamp = Date.Now
                    .Sheets(sheet1).Range("STATUS").Offset(2, 0).Value = "Last Analyzed : " & timestamp
                    oXl.Visible = True
                    oXl.Calculation = Excel.XlCalculation.xlCalculationAutomatic
                    ' Closing Start ends without showing this form or running the licence check.
                    Start.Close()
                End If
            Else
                Start.txbStatus.AppendText(Environment.NewLine & "-->> Error Occured.. Terminating..")
                Start.statusStart.Text = "Error Occured... Terminated..."
            End If

            ' Restores calculation on the error path, which none of the branches above reaches.
            If EndAnalysis <> "Run" Then
                oXl.Calculation = Excel.XlCalculation.xlCalculationAutomatic
            End If

        End With

    End Sub

    ''' <summary>
    ''' Logs in to the Sentinel feature named by Start.fid_uniax; only a StatusOk login falls
    ''' through to set verify to "Fine", while the not-found, feature-missing and any other status
    ''' each show a message and set "Error".
    ''' </summary>
    Public Sub license_uniax_check()

        Dim fid_u As New Aladdin.HASP.HaspFeature()

        fid_u = HaspFeature.FromFeature(Start.fid_uniax)

        Dim str As String

        str = "YOUR_SENTINEL_VENDOR_CODE"

        Dim status00 As Aladdin.HASP.HaspStatus

        status00 = New Hasp(fid_u).Login(str)

        If status00 = HaspStatus.StatusOk Then

        ElseIf status00 = HaspStatus.HaspNotFound Then

            MsgBox("Sentinel protection key no longer available. Aborting..", MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton1, "Licensing Error: " & status00)

            verify = "Error"
            Exit Sub

        ElseIf status00 = HaspStatus.FeatureNotFound Then

            MsgBox("This feature is not available in your subscription." & vbCrLf & "Please contact your System administartor.", MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton1, "Licensing Error: " & status00)

            verify = "Error"

            Exit Sub

        Else

            MsgBox(status00.ToString & " Aborting..", MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton1, "Licensing Error: " & status00)


            verify = "Error"
            Exit Sub

        End If

        verify = "Fine"

    End Sub

    ''' <summary>
    ''' Returns the outline's area for choice 0, the x centroid for 1, the y centroid for 2, and 0
    ''' for any other choice.
    ''' </summary>
    Function concrete_cg_for_show(ByVal choice) As Object

        Dim areaconcrete As Double ' area of concrete originally
        Dim i As Integer  ' counter variable
        Dim ystaticconcrete As Double    ' concrete static moment abt y axis
        Dim xstaticconcrete As Double    ' concrete static moment about x axis
        Dim cg_result As Double

        areaconcrete = 0
        ystaticconcrete = 0
        xstaticconcrete = 0

        ' Each pass takes the edge from point i to i+1, so n points give n-1 edges and the last
        ' point is not joined back to the first; a closed outline must repeat its first point.
        ' With fewer than two points the area stays 0 and the Double divisions below give NaN.
        For i = 1 To CInt(coord(0, 0)) - 1

            Dim Dwidth As Double
            Dim Ddepth As Double
            Dim av_depth As Double

            Dwidth = coord(i + 1, 1) - coord(i, 1)
            Ddepth = coord(i + 1, 2) - coord(i, 2)

            av_depth = coord(i + 1, 2) + coord(i, 2)

            Dim broadwidth As Double
            Dim narrowwidth As Double


            ' Act as though the curved section is broken into 2 triangles.
            broadwidth = coord(i + 1, 1)  ' width at the broad chord of curved section
            narrowwidth = coord(i, 1) ' width at the narrow chord of the curved section

            '     Broad
            '     -----
            '         \
            '          \
            '           \   - Narrow
            '            \
            '             \
            '              \
            '               \ - Broad
            '                -----
            '                  Narrow

            areaconcrete = areaconcrete + Dwidth * av_depth / 2   ' Area of Concrete for Steel/Concrete analysis
            ' Trace for the outline (0,0),(2,0),(2,3),(0,3),(0,0): area sums to -6, this moment to
            ' -9 and the x moment to 6. The sign follows point order, and this counter-clockwise
            ' order gives a negative area.
            ystaticconcrete = ystaticconcrete + Dwidth / 2 * (coord(i, 2) ^ 2 + Ddepth * (coord(i, 2) + Ddepth / 3))
            xstaticconcrete = xstaticconcrete + Ddepth / 2 * (coord(i, 1) ^ 2 + Dwidth * (coord(i, 1) + Dwidth / 3))

        Next i

        ' The negation matches the x moment's sign to the area's; in the trace above 6 becomes -6,
        ' so cgx = -6/-6 = 1 and cgy = -9/-6 = 1.5, the rectangle's centre.
        xstaticconcrete = -1 * xstaticconcrete

        Dim Area_concrete As Double
        Area_concrete = areaconcrete

        Dim cgy_concrete As Double
        Dim cgx_concrete As Double

        cgy_concrete = ystaticconcrete / Area_concrete
        cgx_concrete = xstaticconcrete / Area_concrete

        If choice = 1 Then
            cg_result = cgx_concrete
        End If

        If choice = 2 Then
            cg_result = cgy_concrete
        End If


        If choice = 0 Then
            cg_result = Area_concrete
        End If

        concrete_cg_for_show = cg_result

    End Function     ' Function End concrete_cg

    Sub clear_output_sheet()

        Dim row As Integer
        Dim column As Integer
        Dim row2 As Integer

        With oXl.Sheets(sheet2)

            ' The named range SDPBi_UMCOutput fixes the top-left cell, and SDPBi_UMCEnd fixes only
            ' the last row.
            row = .Range("SDPBi_UMCOutput").Row
            column = .Range("SDPBi_UMCOutput").Column

            row2 = .Range("SDPBi_UMCEnd").Row

            ' Clears 1001 columns starting at the output column, removing values but not
            ' formatting.
            oXl.Range(.Cells(row, column), .Cells(row2, column + 1000)).ClearContents()


        End With

    End Sub

End Class
