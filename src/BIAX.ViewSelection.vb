' Computes crack-width values for stored crack points and switches the results picture between
' views, drawing the selected result for one load case. A view radio button fills cmbSelectcase
' with case numbers "1" to maxcasenos(k), where k is fixed per view. Picking an entry calls
' refreshBIAX, which reads the entry into casenotoshow (or into curve_select for non-numeric text)
' and calls the display routine for whichever view is checked. maxcasenos is shared state: index 1
' stress, 2 crack, 3 UMC ratios and P/M check points, 4 P/M chart, 5 Mxx-Myy, 6 IRC crack. The P/M
' chart is drawn off screen, adds load-case points read from the Excel sheet, and then replaces
' the picture box image.
Imports System.Math

Partial Public Class BIAX
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Finds the largest crack value over all crack points and records that point's inputs in the
    ''' final* fields. crackcoord(0, 0) holds the point count, and points use indices 1 to that
    ''' count.
    ''' </summary>
    Public Sub crackfinalcalculations()
        ' ReDim without Preserve zero-fills both arrays, so points skipped below keep a value of
        ' 0.
        ReDim crackvalue1(Math.Round(crackcoord(0, 0)))
        ReDim crackvalue2(Math.Round(crackcoord(0, 0)))
        ' These are reset so that a run where no point qualifies leaves every final* value at
        ' zero.
        finalacr = 0 : finalstrain1 = 0 : finalde = 0 : finaladash = 0 : finalstrains = 0 : finaldeltainitial = 0 : finaldeltae = 0 : finalstrainm = 0 : finalcrack24 = 0
        Dim strain2, stress2, deltainitial, deltae, strainm, omega As Double
        Dim countcrack As Integer
        Dim stressstrainvalue, temp As Double
        ' This is evaluated once at the crack centroid and shared by every point in the loop.
        stressstrainvalue = stressstrain(crackcentroidx, crackcentroidy)
        ' cov is the smaller of cc and cnom and feeds omega below.
        cov = Min(cc, cnom)
        ' temp is the running maximum. Starting it at 0 means only a positive crackvalue1 can be
        ' recorded.
        temp = 0
        For countcrack = 1 To crackcoord(0, 0)
            ' Only the point's |y| coordinate, crackcoord(n, 2), varies per point. All other
            ' factors are section-wide.
            strain2 = (3.8 * crackbt * cracktotaldepth * (Math.Abs(crackcoord(countcrack, 2)) - crackdc) * (1 - MqLL / MgDl))
            stress2 = cracktensionsteel * (cracktotaldepth - crackdc) / 1000000
            deltae = 0
            ' Only points with strain at or below zero are evaluated. Others keep 0 in both arrays
            ' and cannot become the maximum.
            If crackstrain(countcrack) <= 0 Then
                deltae = strain2 / (1000000000.0) / (Math.Abs(stressstrainvalue) * stress2)
                ' deltainitial keeps the value before clamping, for reporting in
                ' finaldeltainitial.
                deltainitial = deltae
                ' The clamp stops a negative deduction from making strainm larger than
                ' |crackstrain|.
                If deltae < 0 Then
                    deltae = 0
                End If
                strainm = (Math.Abs(crackstrain(countcrack)) - deltae)
                ' Example: acr 50, cov 40, depth 500, dc 100 gives omega = 1 + 2 × 10 / 400 =
                ' 1.05.
                omega = 1 + 2 * ((acr(countcrack) - cov) / (cracktotaldepth - crackdc))
                ' With strainm 0.001 and acr 50, crackvalue2 = 3 × 0.001 × 50 × 1000 = 150, and
                ' crackvalue1 = 150 / 1.05 ≈ 142.86.
                crackvalue1(countcrack) = (3 * strainm * acr(countcrack)) / omega * 1000
                crackvalue2(countcrack) = (3 * strainm * acr(countcrack)) * 1000
                ' The strict comparison keeps the first point when two points tie.
                If crackvalue1(countcrack) > temp Then
                    temp = crackvalue1(countcrack)
                    finalacr = acr(countcrack)
                    finalstrain1 = Math.Abs(crackstrain(countcrack))
                    finalde = Math.Abs(crackcentroidy)
                    finaladash = Math.Abs(crackcoord(countcrack, 2))
                    finalstrains = Math.Abs(stressstrainvalue)
                    finaldeltainitial = deltainitial
                    finaldeltae = deltae
                    finalstrainm = strainm
                    finalcrack24 = crackvalue1(countcrack)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Selecting the section view hides every other view option, draws the section, then re-shows
    ''' only the options whose result flags are "Yes".
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        prevent_scrolling = True
        PictureBox1.Cursor = Cursors.Default
        ' When this button is unchecked because another one takes over, nothing happens here.
        If RadioButton1.Checked = True Then
            gbSelectcase.Visible = False
            gbUMCoptions.Visible = False
            RadioButton2.Visible = False
            RadioButton3.Visible = False
            RadioButton4.Visible = False
            RadioButton5.Visible = False
            RadioButton6.Visible = False
            RadioButton7.Visible = False
            RadioButton8.Visible = False
            RadioButton9.Visible = False
            rdbCrackIRC.Visible = False
            ' These are unchecked before refreshBIAX so their view branches there are skipped and
            ' only the section is drawn.
            rdbCrackIRC.Checked = False
            RadioButton2.Checked = False
            RadioButton3.Checked = False
            RadioButton4.Checked = False
            RadioButton5.Checked = False
            RadioButton6.Checked = False
            RadioButton7.Checked = False
            RadioButton8.Checked = False
            refreshBIAX()
            If stresscheckyesno = "Yes" Then
                RadioButton2.Visible = True
            End If
            If crackcheckyesno = "Yes" Then
                RadioButton3.Visible = True
            End If
            If crackcheckIRCyesno = "Yes" Then
                rdbCrackIRC.Visible = True
            End If
            ' When open_only is True, only RadioButton9 is offered, without the ratio views 4 and
            ' 5.
            If UMCyesno = "Yes" And Start.open_only = False Then
                RadioButton4.Visible = True
                RadioButton5.Visible = True
                RadioButton9.Visible = True
            End If
            If UMCyesno = "Yes" And Start.open_only = True Then
                RadioButton9.Visible = True
            End If
            ' Several flags can be "Yes" at once. Visibility is only ever set True here, so the
            ' options add up.
            If UMC2yesno = "Yes" Then
                RadioButton4.Visible = True
                RadioButton6.Visible = True
                RadioButton9.Visible = True
            End If
            If MxxMyyyesno = "Yes" Then
                RadioButton4.Visible = True
                RadioButton7.Visible = True
                RadioButton9.Visible = True
            End If
            If NMchartyesno = "Yes" Then
                RadioButton4.Visible = True
                RadioButton8.Visible = True
                RadioButton9.Visible = True
            End If

        End If
    End Sub

    ''' <summary>
    ''' This is the stress-check view. It clears the other views and lists cases 1 to maxcasenos(1).
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        prevent_scrolling = True
        PictureBox1.Cursor = Cursors.Default
        Dim casevalue As Integer
        Dim usablecases As New ArrayList
        If RadioButton2.Checked = True Then
            RadioButton1.Checked = False
            RadioButton3.Checked = False
            RadioButton4.Checked = False
            RadioButton5.Checked = False
            RadioButton6.Checked = False
            RadioButton7.Checked = False
            RadioButton8.Checked = False
            rdbCrackIRC.Checked = False
            ' If maxcasenos(1) is below 1, the loop adds nothing and the combo ends up empty.
            ' Entries are strings that refreshBIAX reads with Val.
            For casevalue = 1 To maxcasenos(1)
                usablecases.Add(casevalue.ToString)
            Next
            cmbSelectcase.Items.Clear()
            cmbSelectcase.Items.AddRange(usablecases.ToArray)
            gbSelectcase.Visible = True
            gbUMCoptions.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' This is the crack-check view. It works like the stress view, but its cases come from
    ''' maxcasenos(2).
    ''' </summary>
    Private Sub RadioButton3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton3.CheckedChanged
        prevent_scrolling = True
        PictureBox1.Cursor = Cursors.Default
        Dim casevalue As Integer
        If RadioButton3.Checked = True Then
            RadioButton1.Checked = False
            RadioButton2.Checked = False
            RadioButton4.Checked = False
            RadioButton5.Checked = False
            RadioButton6.Checked = False
            RadioButton7.Checked = False
            RadioButton8.Checked = False
            rdbCrackIRC.Checked = False
            Dim usablecases As New ArrayList
            For casevalue = 1 To maxcasenos(2)
                usablecases.Add(casevalue.ToString)
            Next
            cmbSelectcase.Items.Clear()
            cmbSelectcase.Items.AddRange(usablecases.ToArray)
            gbSelectcase.Visible = True
            gbUMCoptions.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' This only opens the UMC sub-option group. No case list is filled and nothing is drawn until
    ''' one of buttons 5 to 8 is chosen.
    ''' </summary>
    Private Sub RadioButton4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton4.CheckedChanged
        prevent_scrolling = True
        PictureBox1.Cursor = Cursors.Default
        If RadioButton4.Checked = True Then
            RadioButton1.Checked = False
            RadioButton2.Checked = False
            RadioButton3.Checked = False
            RadioButton5.Checked = False
            RadioButton6.Checked = False
            RadioButton7.Checked = False
            RadioButton8.Checked = False
            rdbCrackIRC.Checked = False
            gbSelectcase.Visible = False
            gbUMCoptions.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Buttons 5 and 6 neither uncheck other views nor hide gbUMCoptions. They rely on RadioButton4
    ''' having done that. Their cases come from maxcasenos(3), which count_no_cases rewrites from
    ''' the sheet.
    ''' </summary>
    Private Sub RadioButton5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton5.CheckedChanged
        prevent_scrolling = True
        PictureBox1.Cursor = Cursors.Default
        If RadioButton5.Checked = True Then
            Dim usablecases As New ArrayList
            Dim casevalue As Integer
            For casevalue = 1 To maxcasenos(3)
                usablecases.Add(casevalue.ToString)
            Next
            cmbSelectcase.Items.Clear()
            cmbSelectcase.Items.AddRange(usablecases.ToArray)
            gbSelectcase.Visible = True
        End If
    End Sub

    Private Sub RadioButton6_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton6.CheckedChanged
        prevent_scrolling = True
        PictureBox1.Cursor = Cursors.Default
        If RadioButton6.Checked = True Then
            Dim usablecases As New ArrayList
            Dim casevalue As Integer
            For casevalue = 1 To maxcasenos(3)
                usablecases.Add(casevalue.ToString)
            Next
            cmbSelectcase.Items.Clear()
            cmbSelectcase.Items.AddRange(usablecases.ToArray)
            gbSelectcase.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' The case list uses maxcasenos(4), while the check-point list built in refreshBIAX uses
    ''' maxcasenos(3).
    ''' </summary>
    Private Sub RadioButton8_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton8.CheckedChanged
        prevent_scrolling = True
        PictureBox1.Cursor = Cursors.Default
        If RadioButton8.Checked = True Then
            Dim usablecases As New ArrayList
            Dim casevalue As Integer
            For casevalue = 1 To maxcasenos(4)
                usablecases.Add(casevalue.ToString)
            Next
            cmbSelectcase.Items.Clear()
            cmbSelectcase.Items.AddRange(usablecases.ToArray)
            gbSelectcase.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Unlike the other handlers, this one also acts when unchecked: it hides and clears
    ''' chbDisplay.
    ''' </summary>
    Private Sub RadioButton7_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton7.CheckedChanged
        prevent_scrolling = True
        PictureBox1.Cursor = Cursors.Default
        If RadioButton7.Checked = True Then
            Dim usablecases As New ArrayList
            Dim casevalue As Integer
            For casevalue = 1 To maxcasenos(5)
                usablecases.Add(casevalue.ToString)
            Next
            cmbSelectcase.Items.Clear()
            cmbSelectcase.Items.AddRange(usablecases.ToArray)
            gbSelectcase.Visible = True
            chbDisplay.Visible = True
            chbDisplay.Checked = True
        Else
            chbDisplay.Visible = False
            chbDisplay.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' The check-point list is cleared first because refreshBIAX only rebuilds it when nothing is
    ''' checked. Each newly picked case therefore starts with a fresh list.
    ''' </summary>
    Private Sub cmbStresscheck_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSelectcase.SelectedIndexChanged
        clbDisplay_PMChartPoints.Items.Clear()
        clbDisplay_PMChartPoints.Visible = False
        reset_scrolling()
        refreshBIAX()
    End Sub

    ''' <summary>
    ''' This is the single redraw entry point. It runs the display routine for each checked view,
    ''' provided casenotoshow does not exceed that view's maxcasenos entry.
    ''' </summary>
    Public Sub refreshBIAX()
        Me.Cursor = Cursors.WaitCursor
        ' Val returns 0 for text such as "Concrete". That text goes to curve_select, and
        ' casenotoshow keeps its previous value.
        If Val(cmbSelectcase.Text) <> 0 Then
            casenotoshow = Val(cmbSelectcase.Text)
        Else
            curve_select = cmbSelectcase.Text
        End If
        If RadioButton1.Checked = True Then
            sectionshow()
        End If
        If RadioButton9.Checked = True Then
            If curve_select = "Concrete" Then
                stress_strain_curve_concrete_display()
            ElseIf curve_select = "Reinf. Steel" Then
                stress_strain_curve_steel_display()
            End If
        End If
        If RadioButton2.Checked = True Then
            ' Only the upper bound is checked here. Case 0 passes for every view except Mxx-Myy.
            If casenotoshow <= maxcasenos(1) Then
                stresscheckforcaseno_display()
            End If
        End If
        If RadioButton3.Checked = True Then
            If casenotoshow <= maxcasenos(2) Then
                crackcheckforcaseno_display()
            End If
        End If
        If rdbCrackIRC.Checked = True Then
            If casenotoshow <= maxcasenos(6) Then
                IRC_crackcheckforcaseno_display()
            End If
        End If

        If RadioButton5.Checked = True Then
            If casenotoshow <= maxcasenos(3) Then
                MMUratiocheck_display()
            End If
        End If
        If RadioButton6.Checked = True Then
            If casenotoshow <= maxcasenos(3) Then
                MMUratiolessthan1check_display()
            End If
        End If
        If RadioButton8.Checked = True Then
            ' This refreshes maxcasenos(3) from the sheet before the check-point list is sized
            ' from it.
            count_no_cases()
            If casenotoshow <= maxcasenos(4) Then
                ' Only angles 0 and 90 have a moment column (Col+2 or Col+3) that pmchartdisplay
                ' reads for check points.
                If NMtheta(casenotoshow) = 0 Or NMtheta(casenotoshow) = 90 Then
                    clbDisplay_PMChartPoints.Visible = True
                    chbPMSelectall.Visible = True
                    ' The user's ticks are kept across redraws. The list is rebuilt with 1 to
                    ' maxcasenos(3) only when nothing is checked.
                    If clbDisplay_PMChartPoints.CheckedItems.Count = 0 Then
                        clbDisplay_PMChartPoints.Items.Clear()
                        For i As Integer = 1 To maxcasenos(3)
                            clbDisplay_PMChartPoints.Items.Add(i)
                        Next
                    End If
                Else
                    clbDisplay_PMChartPoints.Visible = False
                    clbDisplay_PMChartPoints.Items.Clear()
                End If
                pmchartdisplay()
            End If
        Else
            ' Leaving the P/M view empties and hides its point list, so stale ticks cannot carry
            ' over.
            clbDisplay_PMChartPoints.Items.Clear()
            clbDisplay_PMChartPoints.Visible = False
            chbPMSelectall.Visible = False
        End If
        If RadioButton7.Checked = True Then
            If casenotoshow <= maxcasenos(5) Then
                ' Case 0 is skipped so the Mxx-Myy chart is never drawn for it.
                If casenotoshow <> 0 Then
                    mxxmyychartdisplay()
                End If
            End If
        Else
            chbDisplay.Checked = False
            chbDisplay.Visible = False
        End If

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Sets maxcasenos(3) to the number of consecutive rows, starting at the named cell
    ''' SDPBi_UMCCheckstart, whose value in that column reads as non-zero.
    ''' </summary>
    Public Sub count_no_cases()
        Dim ct, condition, Row, Col As Integer
        Row = oXl.Sheets(sheet1).Range("SDPBi_UMCCheckstart").Row
        Col = oXl.Sheets(sheet1).Range("SDPBi_UMCCheckstart").column
        ct = 0
        condition = oXl.Sheets(sheet1).Cells(Row + ct, Col).Value
        ' Example: cells 3, 1, 5 followed by a blank cell, which converts to 0, give ct = 3. If
        ' the start cell itself reads 0, the count is 0.
        Do While condition <> 0

            ct = ct + 1
            condition = oXl.Sheets(sheet1).Cells(Row + ct, Col).Value


        Loop
        maxcasenos(3) = ct
    End Sub

    ''' <summary>
    ''' Draws the P/M interaction curve for casenotoshow onto a bitmap, then plots the checked load
    ''' cases as labelled dots and adds the axes, ticks and title.
    ''' </summary>
    Public Sub pmchartdisplay()
        ' The previous screen Graphics is disposed before it is replaced.
        If g IsNot Nothing Then g.Dispose()
        g = PictureBox1.CreateGraphics()
        ' All drawing goes to this bitmap, which becomes PictureBox1.Image at the end.
        Dim bm As New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Dim gr As Graphics
        gr = Graphics.FromImage(bm)
        Dim j, a As Integer
        Using bgBrush As New SolidBrush(backgroundcolor)
            gr.FillRectangle(bgBrush, 0, 0, PictureBox1.Width, PictureBox1.Height)
        End Using
        Dim pcross As Point
        Dim pcrossold As Point
        Dim xaxistopold As Point
        Dim xaxistop As Point
        Dim crosscoor, NMcoor As Point
        Dim XPM(,) As Double
        Dim Pmin, Mmin, Mmax As Single
        Dim MVRatioX, MVRatioY, MVRatioXmin As Integer
        Dim Checkcapacity() As Integer
        Dim Pmcheckpoints() As Integer
        Dim Pcheckpoints(), Mcheckpoints() As Double
        Dim PMColor As System.Drawing.SolidBrush
        ' These are large sentinels, replaced by the loop and the end-point reads below.
        Pmin = -1000000000
        Mmin = -1000000000
        Mmax = 1000000000
        Hpic = PictureBox1.Height
        Bpic = PictureBox1.Width

        SNo_Global = casenotoshow
        a = SNo_Global
        ReDim XPM(NMpoints(a), 2)
        ' Row j holds point j+1. Column 1 is P from PNMultresult and column 2 is M from
        ' MNMultresult.
        For j = 0 To NMpoints(a) - 1 Step 1
            XPM(j, 1) = PNMultresult(a, j + 1)
            XPM(j, 2) = MNMultresult(a, j + 1)
            ' Despite its name, Pmin ends up holding the largest moment.
            Pmin = Math.Max(XPM(j, 2), Pmin)
        Next
        ' Despite their names, Mmin and Mmax take P at the last and first curve points.
        Mmin = PNMultresult(a, NMpoints(a))
        Mmax = PNMultresult(a, 1)

        ' This sets the moment-axis end. Example: a largest M of 2400 gives 2520, which truncates
        ' to 2000, plus 1000 gives 3000.
        MVRatioY = Truncate(Pmin * 1.05 / 1000) * 1000 + 1000
        ' This sets the top of the P axis. Example: last P 8000 and first P -2000 give 8000 + 500,
        ' which truncates to 8000, plus 1000 gives 9000.
        MVRatioX = Truncate((Mmin + (Mmin - Mmax) * 0.05) / 1000) * 1000 + 1000
        ' This sets the bottom of the P axis. With a first P of -2000: 2000 + 500 truncates to
        ' 2000, so the result is -3000.
        MVRatioXmin = -1 * Truncate((-Mmax + (Mmin - Mmax) * 0.05) / 1000) * 1000 - 1000

        'Display Square x axis up Operations 
        pcross.X = Min(Bpic * 0.15, 100)
        ' pcross is the top of the vertical P axis and pcrossold its bottom, both kept within 100
        ' pixels of the edges.
        pcross.Y = Min(Hpic * 0.05, 100)
        pcrossold.X = pcross.X
        pcrossold.Y = Max(Hpic * 0.95, Hpic - 100)
        gr.DrawLine(pen1, pcross, pcrossold)
        xaxistopold.X = pcross.X
        ' The M axis splits the vertical axis in proportion to |MVRatioXmin|. Example: top 30,
        ' bottom 570, range -3000 to 9000 gives y = 570 - 540 × 3000 / 12000 = 435.
        xaxistopold.Y = pcrossold.Y - (pcrossold.Y - pcross.Y) / (Abs(MVRatioXmin) + Abs(MVRatioX)) * Abs(MVRatioXmin)
        xaxistop.X = Max(Bpic * 0.9, Bpic - 100)
        xaxistop.Y = xaxistopold.Y
        gr.DrawLine(pen1, xaxistopold, xaxistop)
        ' Each pair of neighbouring points becomes one segment. X scales M by axis width /
        ' MVRatioY, and Y scales P by pixels per unit of the full P range.
        For j = 0 To NMpoints(a) - 2
            crosscoor.X = pcross.X + ((xaxistop.X - pcross.X) / MVRatioY) * XPM(j, 2)
            crosscoor.Y = xaxistopold.Y - ((pcrossold.Y - pcross.Y) / (Abs(MVRatioXmin) + Abs(MVRatioX))) * XPM(j, 1)
            NMcoor.X = pcross.X + ((xaxistop.X - pcross.X) / MVRatioY) * XPM(j + 1, 2)
            NMcoor.Y = xaxistopold.Y - ((pcrossold.Y - pcross.Y) / (Abs(MVRatioXmin) + Abs(MVRatioX))) * XPM(j + 1, 1)
            gr.DrawLine(pencross, crosscoor, NMcoor)
        Next
        'Start Plot of Checkcapacity load
        Dim Ncheckcapacity As Integer
        Ncheckcapacity = clbDisplay_PMChartPoints.CheckedItems.Count
        If Ncheckcapacity > 0 Then
            ReDim Checkcapacity(4)
            Dim Row, Col As Integer
            Row = oXl.Sheets(sheet1).Range("SDPBi_UMCCheckstart").Row
            Col = oXl.Sheets(sheet1).Range("SDPBi_UMCCheckstart").column
            Ncheckcapacity = clbDisplay_PMChartPoints.CheckedItems.Count
            If Ncheckcapacity > 0 Then
                ReDim Pmcheckpoints(Ncheckcapacity + 1)
                For i As Integer = 0 To Ncheckcapacity - 1 Step 1
                    ' Items are the integers 1 to maxcasenos(3) added by refreshBIAX. Each one is
                    ' used as a row offset into the sheet.
                    Pmcheckpoints(i + 1) = clbDisplay_PMChartPoints.CheckedItems(i)
                Next
                Pmcheckpoints(0) = Ncheckcapacity
            Else
                Pmcheckpoints(0) = 0
            End If
            ReDim Pcheckpoints(Pmcheckpoints(0) + 1)
            ReDim Mcheckpoints(Pmcheckpoints(0) + 1)
            For j = 0 To Pmcheckpoints(0) - 1
                ' Case n is read from row Row + n - 1, so case 1 is the start cell's own row. P
                ' comes from the next column.
                Pcheckpoints(j + 1) = oXl.Sheets(sheet1).Cells(Row + Pmcheckpoints(j + 1) - 1, Col + 1).Value
                ' This Scheme works only when one moment plane is selected
                If NMtheta(SNo_Global) = 0 Then
                    Mcheckpoints(j + 1) = oXl.Sheets(sheet1).Cells(Row + Pmcheckpoints(j + 1) - 1, Col + 2).Value
                ElseIf NMtheta(SNo_Global) = 90 Then
                    Mcheckpoints(j + 1) = oXl.Sheets(sheet1).Cells(Row + Pmcheckpoints(j + 1) - 1, Col + 3).Value
                End If
            Next
            For j = 0 To Pmcheckpoints(0) - 1 Step 1
                ' Only points with a non-negative moment are plotted and labelled.
                If Mcheckpoints(j + 1) >= 0 Then
                    crosscoor.X = pcross.X + ((xaxistop.X - pcross.X) / MVRatioY) * Mcheckpoints(j + 1)
                    crosscoor.Y = xaxistopold.Y - ((pcrossold.Y - pcross.Y) / (Abs(MVRatioXmin) + Abs(MVRatioX))) * Pcheckpoints(j + 1)
                    ' The 2×2 ellipse is offset by 1 pixel so that it is centred on the point.
                    Checkcapacity(1) = (crosscoor.X - 1)
                    Checkcapacity(2) = (crosscoor.Y - 1)
                    Checkcapacity(3) = 2
                    Checkcapacity(4) = 2
                    gr.DrawEllipse(pencross, Checkcapacity(1), Checkcapacity(2), Checkcapacity(3), Checkcapacity(4))
                    PMColor = Brushes.Blue
                    drawFormat.Alignment = StringAlignment.Near
                    drawFormat.LineAlignment = StringAlignment.Center
                    gr.DrawString("Case " & Pmcheckpoints(j + 1), fontnode, PMColor, crosscoor, drawFormat)
                End If
            Next
        End If
        'Variables used for plotting x axis
        drawFormat.Alignment = StringAlignment.Center
        drawFormat.LineAlignment = StringAlignment.Near
        Dim depth As Integer
        ' The tick step is a seventh of MVRatioY rounded up to a hundred; with 3000 that is 500,
        ' giving ticks from 500 to 2500 below the axis end.
        depth = Truncate(MVRatioY / 7 / 100) * 100 + 100
        ' The bound (MVRatioY - 1) \ depth stops a tick from landing on the axis end, which gets
        ' its own label below. At most six ticks are drawn.
        For j = 1 To Math.Min(6, (MVRatioY - 1) \ depth) Step 1
            a = depth * j
            crosscoor.X = pcross.X + ((xaxistop.X - pcross.X) / MVRatioY) * a
            crosscoor.Y = xaxistopold.Y
            NMcoor.X = crosscoor.X
            NMcoor.Y = xaxistopold.Y + 10
            gr.DrawLine(pen1, crosscoor, NMcoor)
            gr.DrawString(a, fontstring, Brushes.Black, NMcoor, drawFormat)
        Next
        crosscoor.X = xaxistopold.X
        crosscoor.Y = xaxistopold.Y + 10
        gr.DrawString("0", fontstring, Brushes.Black, crosscoor, drawFormat)
        crosscoor.X = xaxistop.X
        crosscoor.Y = xaxistopold.Y
        NMcoor.X = crosscoor.X
        NMcoor.Y = xaxistopold.Y + 10
        gr.DrawLine(pen1, crosscoor, NMcoor)
        gr.DrawString(MVRatioY, fontstring, Brushes.Black, NMcoor, drawFormat)
        'Draw y axis
        drawFormat.Alignment = StringAlignment.Far
        drawFormat.LineAlignment = StringAlignment.Center
        ' Example: MVRatioX 9000 gives 9000 / 12 / 500 = 1.5, which truncates to 1, so the step is
        ' 500 × 1 + 500 = 1000. The loop then draws ticks 1000 to 8000.
        depth = Truncate(MVRatioX / 12 / 500) * 500 + 500
        For j = 1 To Math.Min(11, (MVRatioX - 1) \ depth) Step 1
            a = depth * j
            crosscoor.X = xaxistopold.X
            ' Because the M axis was placed proportionally, (pcross.Y - xaxistopold.Y) / MVRatioX
            ' equals the curve's pixels-per-unit. Ticks therefore line up with plotted P values.
            crosscoor.Y = xaxistopold.Y + ((pcross.Y - xaxistopold.Y) / (MVRatioX)) * a
            NMcoor.X = crosscoor.X - 10
            NMcoor.Y = crosscoor.Y
            gr.DrawLine(pen1, crosscoor, NMcoor)
            gr.DrawString(a, fontstring, Brushes.Black, NMcoor, drawFormat)
        Next
        crosscoor.X = xaxistopold.X
        crosscoor.Y = xaxistopold.Y
        NMcoor.X = crosscoor.X - 10
        NMcoor.Y = crosscoor.Y
        gr.DrawLine(pen1, crosscoor, NMcoor)
        gr.DrawString("0", fontstring, Brushes.Black, NMcoor, drawFormat)

        crosscoor.X = pcross.X
        crosscoor.Y = pcross.Y
        NMcoor.X = pcross.X - 10
        NMcoor.Y = pcross.Y
        gr.DrawLine(pen1, crosscoor, NMcoor)
        gr.DrawString(MVRatioX, fontstring, Brushes.Black, NMcoor, drawFormat)

        ' Negative ticks step down from -depth and include MVRatioXmin when it is a multiple of
        ' depth. They use the same scale below the axis.
        For j = -1 * depth To MVRatioXmin Step -1 * depth
            crosscoor.X = xaxistopold.X
            crosscoor.Y = xaxistopold.Y + ((pcross.Y - xaxistopold.Y) / (MVRatioX)) * j
            NMcoor.X = crosscoor.X - 10
            NMcoor.Y = crosscoor.Y
            gr.DrawLine(pen1, crosscoor, NMcoor)
            gr.DrawString(j, fontstring, Brushes.Black, NMcoor, drawFormat)
        Next
        crosscoor.X = pcrossold.X
        crosscoor.Y = pcrossold.Y
        NMcoor.X = pcrossold.X - 10
        NMcoor.Y = pcrossold.Y
        gr.DrawLine(pen1, crosscoor, NMcoor)
        gr.DrawString(MVRatioXmin, fontstring, Brushes.Black, NMcoor, drawFormat)

        NMcoor.X = Max(40, pcross.X - 60)
        NMcoor.Y = Hpic / 2
        gr.DrawString("P", fontstringmain, Brushes.Black, NMcoor, drawFormat)
        NMcoor.X = Bpic / 2
        NMcoor.Y = Min(xaxistopold.Y + 40, Hpic - 10)
        gr.DrawString("M", fontstringmain, Brushes.Black, NMcoor, drawFormat)
        ' The title block is anchored at the right end of the M axis. drawFormat is still set to
        ' Far alignment, so the text is right-aligned against that point.
        pcross.X = Max(Bpic * 0.9, Bpic - 100)
        pcross.Y = pcross.Y
        gr.DrawString("P/M Chart", fontstringmain, Brushes.Black, pcross, drawFormat)
        pcross.Y = pcross.Y + 20
        gr.DrawString("Case No : " & casenotoshow, fontstringmain, Brushes.Black, pcross, drawFormat)
        pcross.Y = pcross.Y + 20
        gr.DrawString("Moment Angle : " & NMtheta(casenotoshow) & "°", fontstringmain, Brushes.Black, pcross, drawFormat)
        gr.Dispose()
        ' The old image is disposed only after PictureBox1 has been switched to the new bitmap.
        Dim oldImage As Image = PictureBox1.Image
        PictureBox1.Image = bm
        If oldImage IsNot Nothing Then oldImage.Dispose()
    End Sub
End Class
