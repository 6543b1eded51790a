Imports System.Reflection
Imports Struct_Assist

''' <summary>
''' Biaxial analysis on copies of Samples/Biaxial.xlsx (rectangle 300 x 500, 3T16 bottom, 2T12
''' top), run past its licence check as startanalysis runs it.
''' </summary>
Public Class BiaxTests

    ''' <summary>
    ''' Named INPUT cells that switch each check on or off. OnlySection sets all of them to "No", so
    ''' a test that needs one check turns that one back on after calling it.
    ''' </summary>
    Private Shared ReadOnly Checks As String() = {"SDPBi_stresscheck", "SDPBi_crackcheck", "SDPBi_crackcheckIRC", "SDPBi_UMCcheck", "SDPBi_UMC2check", "SDPBi_NMChart", "SDPBi_Mxxmyy"}

    ''' <summary>Opens a copy, lets edit change INPUT, runs designstart; returns OUTPUT.</summary>
    Private Shared Function Run(edit As Action(Of Object)) As Object
        ' INPUT and the returned OUTPUT are late-bound Excel sheets, so every member call on them
        ' is resolved at run time. Edits go to the copy returned by CopyOfSample.
        Dim start = Workbooks.OpenInStart(Workbooks.CopyOfSample("Biaxial.xlsx"))
        ' edit runs before designstart so the analysis reads the changed input. An empty lambda
        ' runs the sample as saved.
        edit(start.oXl.Sheets("INPUT"))
        ' Message boxes raised by the analysis are taken by Dialogs, whose Shown list other tests
        ' read.
        Using New Dialogs()
            Struct_Assist.My.MyProject.Forms.BIAX.designstart()
        End Using
        Return start.oXl.Sheets("OUTPUT")
    End Function

    ''' <summary>Every check off but the section properties.</summary>
    Private Shared Sub OnlySection(s As Object)
        For Each flag In Checks
            ' Each flag gets the text "No". The second test shows that only an exact "Yes" turns a
            ' check on.
            s.Range(flag).Value = "No"
        Next
    End Sub

    ''' <summary>Writes rows of values from the cell r onward.</summary>
    Private Shared Sub Fill(r As Object, ParamArray rows As Integer()())
        ' Rows go down and values go across. Fill(r, {1, 0, 0}, {2, 300, 0}) writes 1, 0, 0 into r
        ' and the two cells to its right, then 2, 300, 0 on the row below.
        For i = 0 To rows.Length - 1
            For c = 0 To rows(i).Length - 1
                r.Offset(i, c).Value = rows(i)(c)
            Next
        Next
    End Sub

    Private Shared Function Cell(o As Object, name As String, Optional r As Integer = 0, Optional c As Integer = 0) As Object
        ' Offset counts rows first and then columns from the named cell, so Cell(o,
        ' "SDPBi_Outstart", 11, 1) reads 11 rows down and one column right. An empty cell gives
        ' Nothing, which Assert.Null checks.
        Return o.Range(name).Offset(r, c).Value
    End Function

    <Fact>
    Public Sub Biaxial_analysis_writes_every_check_to_OUTPUT()
        ' With INPUT left as saved, every check runs as the template sets it.
        Dim o = Run(Sub(s)
                    End Sub)
        ' Section: 0.3 x 0.5 m, bars 3 x 201.1 + 2 x 113.1 mm², core 0.21 x 0.41 m; about x,
        ' bh³/12 = 0.003125 plus the shift to the transformed centroid (m = 200000/27386).
        Assert.Equal(0.15, Cell(o, "SDPBI_XArea"), 6)
        ' Bar areas come from π·d²/4: 3 × 201.06 + 2 × 113.10 = 829.38 mm².
        Assert.Equal(829.38, Cell(o, "SDPBI_ReinfArea"), 2)
        Assert.Equal(5.0, Cell(o, "SDPBI_BarNos"))
        ' 0.21 × 0.41 = 0.0861 m², against the gross 0.3 × 0.5 = 0.15 m² checked above.
        Assert.Equal(0.0861, Cell(o, "SDPBI_Core_XArea"), 6)
        Assert.Equal(0.0031263, Cell(o, "SDPBI_Ixx_woReinf"), 7)
        Assert.Equal(0.0033176, Cell(o, "SDPBI_Ixx_withReinf"), 7)
        Assert.Equal(0.0011591, Cell(o, "SDPBI_Iyy_withReinf"), 7)
        ' Stress case 1 (300 kN, 60 and 20 kNm), solved by hand on a cracked section: NA 0.2656 m
        ' at 44.2°, concrete 14.04 MPa, tension steel 84.9 MPa.
        Assert.Equal(0.2656, Cell(o, "SDPBi_Outstart", 4), 3)
        ' The angle is checked in a band around the 44.2° found by hand.
        Assert.InRange(CDbl(Cell(o, "SDPBi_Outstart", 5)), 44.0, 44.4)
        Assert.InRange(CDbl(Cell(o, "SDPBi_Outstart", 8)), 13.95, 14.1)
        ' Tension steel stress comes out negative, so the hand value of 84.9 MPa is checked as
        ' about -84.9.
        Assert.InRange(CDbl(Cell(o, "SDPBi_Outstart", 10)), -85.3, -84.5)
        Assert.Equal("OK", Cell(o, "SDPBi_Outstart", 11))
        ' Column 1 is the second stress case: the same sample gives it NOT OK while case 1 passes.
        Assert.Equal("NOT OK", Cell(o, "SDPBi_Outstart", 11, 1))
        ' The other checks: crack widths, capacities and charts for both cases.
        Assert.InRange(CDbl(Cell(o, "SDPBi_Crackoutput", 25)), 0.1, 0.2)
        Assert.Equal("No Cracking", Cell(o, "SDPBi_Crackoutput", 27, 1))
        Assert.InRange(CDbl(Cell(o, "SDPBi_IRCCrackoutput", 25)), 0.1, 0.3)
        Assert.Equal("OK", Cell(o, "SDPBi_IRCCrackoutput", 27, 1))
        ' With the sample's own loads, the M/Mu verdict of the first case fails.
        Assert.Equal("NOT OK", Cell(o, "SDPBi_UMCOutput", 13))
        Assert.Equal(2330.6, Cell(o, "SDPBi_UMC2Output", 8), 1)
        Assert.InRange(CDbl(Cell(o, "SDPBi_PMchartout", 0, 2)), -400.0, -300.0)
        Assert.InRange(CDbl(Cell(o, "SDPBi_MLMTChartout", 6, 3)), 60.0, 100.0)
        ' STATUS sits on the INPUT sheet, reached here through TheProgram.Start. DONE marks the
        ' run as finished.
        Assert.Equal("DONE", TheProgram.Start.oXl.Sheets("INPUT").Range("STATUS").Value)
    End Sub

    <Fact>
    Public Sub A_check_not_set_exactly_to_Yes_writes_nothing_and_old_results_are_cleared()
        Dim o = Run(Sub(s)
                        OnlySection(s)
                        ' Lowercase "yes" must count as off, so the stress output stays empty
                        ' although the flag holds text.
                        s.Range("SDPBi_stresscheck").Value = "yes"
                        ' Stale values are planted in OUTPUT before the run, so the Null checks
                        ' below prove designstart clears the result areas and does not merely skip
                        ' them.
                        s.Parent.Sheets("OUTPUT").Range("SDPBi_Outstart").Value = 99
                        s.Parent.Sheets("OUTPUT").Range("SDPBi_UMCOutput").Offset(13, 1).Value = "OK"
                    End Sub)
        Assert.Null(Cell(o, "SDPBi_Outstart"))
        Assert.Null(Cell(o, "SDPBi_UMCOutput", 13, 1))
        ' Section properties are still written with every check off.
        Assert.Equal(0.15, Cell(o, "SDPBI_XArea"), 6)
        ' The run must leave INPUT's section height as given, 500 mm.
        Assert.Equal(500.0, o.Parent.Sheets("INPUT").Range("SDPBi_Rectheight").Value)
    End Sub

    <Fact>
    Public Sub Open_only_reads_and_shows_the_section_and_writes_no_result()
        Dim start = TheProgram.Start
        ' open_only is a field of the shared Start. The Finally block resets it so later tests do
        ' not run with it set.
        start.open_only = True
        Try
            Dim o = Run(Sub(s)
                        End Sub)
            ' With open_only set, neither section properties nor check results reach OUTPUT.
            Assert.Null(Cell(o, "SDPBI_XArea"))
            Assert.Null(Cell(o, "SDPBi_UMCOutput"))
            Dim b = Struct_Assist.My.MyProject.Forms.BIAX
            b.Show()
            ' biaxgraphical draws into PictureBox1. With no checks written, only the section view
            ' (RadioButton9) is offered.
            b.biaxgraphical()
            Assert.NotNull(b.PictureBox1.Image)
            Assert.True(b.RadioButton9.Visible)
            Assert.False(b.RadioButton2.Visible Or b.RadioButton4.Visible)
            b.Close()
        Finally
            start.open_only = False
        End Try
    End Sub

    <Fact>
    Public Sub A_second_run_with_the_viewer_open_shows_the_new_section_and_options()
        ' The first run uses the sample unchanged, which offers the stress view.
        Run(Sub(s)
            End Sub)
        Dim b = Struct_Assist.My.MyProject.Forms.BIAX
        b.Show()
        b.biaxgraphical()
        Assert.True(b.RadioButton2.Visible)
        Dim first = Pixels(b)
        Dim input = TheProgram.Start.oXl.Sheets("INPUT")
        input.Range("SDPBi_stresscheck").Value = "No"
        ' A 900 mm section must change the drawing, and turning the stress check off must hide its
        ' view. Both show that the viewer takes the new run, not the first.
        input.Range("SDPBi_Rectheight").Value = 900
        Using New Dialogs()
            ' designstart is called on the open form itself, as a second run with the viewer still
            ' shown.
            b.designstart()
        End Using
        b.biaxgraphical()
        Assert.False(b.RadioButton2.Visible)
        Assert.NotEqual(first, Pixels(b))
        b.Close()
    End Sub

    <Fact>
    Public Sub Stress_cases_listed_out_of_order_are_all_checked()
        ' The sample's two stress cases numbered 2, 1: case 2 (300 kN, 60 and 20 kNm) comes
        ' first and must not be dropped because the last row read is case 1.
        Dim o = Run(Sub(s)
                        OnlySection(s)
                        s.Range("SDPBi_stresscheck").Value = "Yes"
                        ' The number cells of the two stress rows are set to 2 and then 1.
                        s.Range("SDPBi_SLSStressstart").Value = 2
                        s.Range("SDPBi_SLSStressstart").Offset(1, 0).Value = 1
                    End Sub)
        ' Output columns follow the case numbers: column 0 holds case 1 and column 1 holds case 2.
        Assert.Equal(1.0, Cell(o, "SDPBi_Outstart"))
        Assert.Equal(2.0, Cell(o, "SDPBi_Outstart", 0, 1))
        ' Case 2 now carries the loads case 1 had in the first test, so its neutral axis of 0.2656
        ' m appears in column 1.
        Assert.Equal(0.2656, Cell(o, "SDPBi_Outstart", 4, 1), 3)
        Assert.Equal("OK", Cell(o, "SDPBi_Outstart", 11, 1))
    End Sub

    <Fact>
    Public Sub M_Mu_verdict_follows_the_ratio_divided_by_the_resistance_factor()
        ' Both cases lie at about 0.91 and 0.73 of the capacity; the given factors 0.8 and 0.9
        ' make the first 1.14 (NOT OK) and leave the second 0.81.
        Dim o = Run(Sub(s)
                        OnlySection(s)
                        s.Range("SDPBi_UMCcheck").Value = "Yes"
                        ' Row 0 of the table gives case 1 moments 100 and 50 with factor 0.8. Row
                        ' 1 gives case 2 the values 500, 80, 40 and factor 0.9.
                        s.Range("SDPBi_UMCCheckstart").Offset(0, 2).Value = 100
                        s.Range("SDPBi_UMCCheckstart").Offset(0, 3).Value = 50
                        s.Range("SDPBi_UMCCheckstart").Offset(0, 4).Value = 0.8
                        s.Range("SDPBi_UMCCheckstart").Offset(1, 1).Value = 500
                        s.Range("SDPBi_UMCCheckstart").Offset(1, 2).Value = 80
                        s.Range("SDPBi_UMCCheckstart").Offset(1, 3).Value = 40
                        s.Range("SDPBi_UMCCheckstart").Offset(1, 4).Value = 0.9
                    End Sub)
        ' 0.91 / 0.8 ≈ 1.14 lies above 1, hence NOT OK. The second case, 0.73 / 0.9 ≈ 0.81, stays
        ' below 1.
        Assert.InRange(CDbl(Cell(o, "SDPBi_UMCOutput", 12)), 1.05, 1.25)
        Assert.Equal("NOT OK", Cell(o, "SDPBi_UMCOutput", 13))
        Assert.InRange(CDbl(Cell(o, "SDPBi_UMCOutput", 12, 1)), 0.7, 0.95)
        Assert.Equal("<=1, OK", Cell(o, "SDPBi_UMCOutput", 13, 1))
    End Sub

    <Fact>
    Public Sub Custom_circle_and_DXF_sections_give_their_properties()
        ' The sample rectangle as points given anticlockwise: the same properties.
        Dim o = Run(Sub(s)
                        OnlySection(s)
                        s.Range("SDPBi_sectiontype").Value = "Custom"
                        s.Range("SDPBi_Reinftype").Value = "Custom"
                        ' Each row is number, x and y in mm. The fifth point repeats (0, 0) to
                        ' close the rectangle.
                        Fill(s.Range("SDPbi_Sectioncoord").Offset(1, 0), {1, 0, 0}, {2, 300, 0}, {3, 300, 500}, {4, 0, 500}, {5, 0, 0})
                        ' Each bar row starts with a count and a diameter, followed by two points.
                        ' The DXF case below places the same bars at x 58, 150 and 242 and expects
                        ' the same properties.
                        Fill(s.Range("SDPBi_Reinfcoord").Offset(1, 0), {3, 16, 58, 58, 242, 58}, {2, 12, 56, 444, 244, 444})
                    End Sub)
        Assert.Equal(0.15, Cell(o, "SDPBI_XArea"), 6)
        Assert.Equal(0.0033176, Cell(o, "SDPBI_Ixx_withReinf"), 7)

        ' Circle 600 (45 chords of 8°) with 8 bars of 20 mm on a 240 mm radius from 45°.
        o = Run(Sub(s)
                    OnlySection(s)
                    s.Range("SDPBi_sectiontype").Value = "Circle"
                    s.Range("SDPBi_Reinftype").Value = "Circle"
                    ' For a 600 mm diameter, the 45 chords of 8° give 0.5 × 45 × 0.3² × sin 8° ≈
                    ' 0.281826 m², a little under the true circle.
                    s.Range("SDPBI_Circledim").Value = 600
                    s.Range("SDPBi_Circlereinf1").Value = 20
                    s.Range("SDPBi_Circlereinf3").Value = 8
                End Sub)
        Assert.Equal(0.281826, Cell(o, "SDPBI_XArea"), 6)
        ' 8 × π × 10² = 2513.27 mm².
        Assert.Equal(2513.27, Cell(o, "SDPBI_ReinfArea"), 2)
        Assert.InRange(CDbl(Cell(o, "SDPBI_Ixx_woReinf")), 0.0063, 0.00637)
        ' 240 × cos 45° = 169.71 mm, a coordinate of the first bar at 45°.
        Assert.Equal(169.71, Cell(o, "SDPBI_ReinfDetails", 1, 1), 2)
        Assert.Equal(-130.29, Cell(o, "SDPBI_ReinfDetails", 2, 1), 2)

        ' The sample rectangle and bars drawn in a DXF beside the workbook (mm, origin at a corner).
        o = Run(Sub(s)
                    OnlySection(s)
                    ' Group codes come in pairs: 90 gives 4 vertices, 70 = 1 closes the polyline,
                    ' and each 10/20 pair is a corner in mm.
                    Dim dxf = {"0", "SECTION", "2", "ENTITIES", "0", "LWPOLYLINE", "5", "A1", "100", "AcDbEntity", "8", "0", "100", "AcDbPolyline", "90", "4", "70", "1", "43", "0.0",
                        "10", "0", "20", "0", "10", "300", "20", "0", "10", "300", "20", "500", "10", "0", "20", "500"}.ToList()
                    For Each bar In {"58 58 8", "150 58 8", "242 58 8", "56 444 6", "244 444 6"}
                        Dim v = bar.Split(" "c)
                        ' Each bar is a CIRCLE with its centre in 10/20 and its radius in 40, so
                        ' radius 8 is a 16 mm bar and radius 6 a 12 mm bar.
                        dxf.AddRange({"0", "CIRCLE", "5", "B1", "100", "AcDbEntity", "8", "0", "100", "AcDbCircle", "10", v(0), "20", v(1), "30", "0", "40", v(2)})
                    Next
                    dxf.AddRange({"0", "ENDSEC", "0", "EOF"})
                    ' The file goes into the workbook's folder, because SDPBi_importdxf names it
                    ' without a folder under the Relative DXF section type.
                    File.WriteAllText(Path.Combine(s.Parent.Path, "section.dxf"), String.Join(vbLf, dxf) & vbLf)
                    s.Range("SDPBi_sectiontype").Value = "Relative DXF"
                    s.Range("SDPBi_Reinftype").Value = "Import DXF"
                    s.Range("SDPBi_importdxf").Value = "section.dxf"
                End Sub)
        ' The imported outline and bars must give the sample rectangle's values.
        Assert.Equal(0.15, Cell(o, "SDPBI_XArea"), 6)
        Assert.Equal(5.0, Cell(o, "SDPBI_BarNos"))
        Assert.Equal(0.0033176, Cell(o, "SDPBI_Ixx_withReinf"), 7)
    End Sub

    <Fact>
    Public Sub Viewer_draws_every_view_zooms_pans_redraws_and_saves_a_snapshot()
        Run(Sub(s)
            End Sub)
        Dim b = Struct_Assist.My.MyProject.Forms.BIAX
        Using New Dialogs()
            b.Show()
            b.biaxgraphical()
            Dim section = Pixels(b)
            Dim mouse = Sub(handler As String, button As MouseButtons, x As Integer, y As Integer, delta As Integer)
                            ' The picture box's mouse handlers are private, so they are called
                            ' through reflection with a built MouseEventArgs carrying button,
                            ' position and wheel delta.
                            GetType(BIAX).GetMethod("PictureBox1_" & handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(b, {b.PictureBox1, New MouseEventArgs(button, 1, x, y, delta)})
                        End Sub
            ' A left drag from (300, 200) to (400, 300) must change the picture. Refresh runs a
            ' paint between the move and the release.
            mouse("MouseDown", MouseButtons.Left, 300, 200, 0)
            mouse("MouseMove", MouseButtons.Left, 400, 300, 0)
            b.PictureBox1.Refresh()
            mouse("MouseUp", MouseButtons.Left, 400, 300, 0)
            Dim zoomed = Pixels(b)
            Assert.NotEqual(section, zoomed)
            ' A middle-button drag moves the view by (-50, -20) pixels and must change the picture
            ' again.
            mouse("MouseDown", MouseButtons.Middle, 300, 300, 0)
            mouse("MouseUp", MouseButtons.Middle, 250, 280, 0)
            Assert.NotEqual(zoomed, Pixels(b))
            mouse("MouseWheel", MouseButtons.None, 300, 300, 360)
            ' Button2 must undo zoom, pan and wheel, bringing back the first picture's fingerprint
            ' exactly.
            b.Button2.PerformClick()
            Assert.Equal(section, Pixels(b))

            ' Each view and each case draws a picture of its own.
            Dim seen As New HashSet(Of String)
            For Each view In {b.RadioButton9, b.RadioButton2, b.RadioButton3, b.rdbCrackIRC, b.RadioButton5, b.RadioButton6, b.RadioButton8, b.RadioButton7}
                If view Is b.RadioButton5 Then b.RadioButton4.Checked = True
                view.Checked = True
                For c = 0 To b.cmbSelectcase.Items.Count - 1
                    b.cmbSelectcase.SelectedIndex = c
                    ' seen.Add returns False on a repeated fingerprint. The message names the view
                    ' and case index that repeated one.
                    Assert.True(seen.Add(Pixels(b)), view.Text & " " & c)
                Next
            Next
            ' The eight views with their case lists give 16 distinct pictures in all.
            Assert.Equal(16, seen.Count)

            b.Button10.PerformClick()
            ' Button10 saves the picture as a bitmap beside the workbook, named from the workbook,
            ' the INPUT sheet and the number 1.
            Assert.True(File.Exists(Path.Combine(Path.GetDirectoryName(TheProgram.Start.excelfile), "Biaxial.xlsx-INPUT-1.bmp")))
            b.Close()
        End Using
    End Sub

    <Fact>
    Public Sub A_concrete_curve_falling_past_its_peak_is_drawn_inside_the_chart()
        Run(Sub(s)
                OnlySection(s)
                s.Range("SDPBi_UMCcheck").Value = "Yes"
                ' Custom makes the capacity check use the stress-strain rows below instead of a
                ' built-in curve.
                s.Range("SDPBi_ConcreteCurve").Value = "Custom"
                ' No. | (range) | strain | stress: up to 30 MPa at 2, down to 20 MPa at 4.
                Fill(s.Range("SDPBi_UMCConcStrStr").Offset(0, -1), {1, 0, 0, 0}, {2, 0, 1, 20}, {3, 0, 2, 30}, {4, 0, 4, 20})
            End Sub)
        Dim b = Struct_Assist.My.MyProject.Forms.BIAX
        Using New Dialogs()
            b.Show()
            b.biaxgraphical()
            b.RadioButton9.Checked = True
            ' Choosing Concrete in the section view draws the concrete curve.
            b.cmbSelectcase.SelectedItem = "Concrete"
            ' The chart's box starts 5% down the picture; the curve (red) stays below its top.
            Dim shot = CType(b.PictureBox1.Image, Drawing.Bitmap)
            ' The top 5% of rows, less a row of margin, lie above the chart's box. A pure red
            ' pixel there would mean the curve, falling from 30 to 20 MPa, was scaled past the
            ' box.
            For y = 0 To CInt(shot.Height * 0.05) - 2
                For x = 0 To shot.Width - 1
                    Assert.NotEqual(Drawing.Color.Red.ToArgb(), shot.GetPixel(x, y).ToArgb())
                Next
            Next
            b.Close()
        End Using
    End Sub

    ''' <summary>A fingerprint of the picture: every 5th pixel.</summary>
    Private Shared Function Pixels(b As BIAX) As String
        ' Every fifth pixel in both directions is read, column by column, as ARGB hex.
        Dim bmp = CType(b.PictureBox1.Image, Drawing.Bitmap)
        Dim sb As New Text.StringBuilder
        For x = 0 To bmp.Width - 1 Step 5
            For y = 0 To bmp.Height - 1 Step 5
                sb.Append(bmp.GetPixel(x, y).ToArgb().ToString("x"))
            Next
        Next
        ' String.GetHashCode can differ between processes, so fingerprints are only compared
        ' within one test run.
        Return sb.ToString().GetHashCode().ToString()
    End Function

End Class
