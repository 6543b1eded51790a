Public Class BasePressureTests

    ''' <summary>Opens a copy of the template in Start, lets edit change its INPUT sheet, runs the
    ''' job as startanalysis does once its licence check passes, and returns OUTPUT!SDPBi_Outstart.</summary>
    Private Shared Function Run(Optional edit As Action(Of Object) = Nothing) As Object
        Dim start = Workbooks.OpenInStart(Workbooks.CopyOfSample("Base Pressure.xlsx"))
        If edit IsNot Nothing Then edit(start.oXl.Sheets("INPUT"))
        Struct_Assist.My.MyProject.Forms.Base_Pressure.Designstart()
        Return start.oXl.Sheets("OUTPUT").Range("SDPBi_Outstart")
    End Function

    ''' <summary>The pressures of one case row, vertex 1 on, until the vertex header ends.</summary>
    Private Shared Function Pressures(o As Object, row As Integer) As List(Of Double)
        Dim list As New List(Of Double)
        While CStr(o.Offset(-1, 7 + list.Count).Value) <> ""
            list.Add(o.Offset(row, 7 + list.Count).Value)
        End While
        Return list
    End Function

    Private Shared Sub Near(expected As Double(), actual As IEnumerable(Of Double))
        Assert.Equal(expected.Length, actual.Count)
        For k = 0 To expected.Length - 1
            Assert.InRange(actual(k), expected(k) - 0.005, expected(k) + 0.005)
        Next
    End Sub

    <Fact>
    Public Sub Template_gives_the_checked_pressures()
        Using d As New Dialogs()
            Dim o = Run()
            ' Case 1 is axial only: uniform P / A, no neutral axis.
            Assert.Equal("-", o.Offset(0, 4).Value)
            Assert.Equal(2.0, o.Offset(0, 6).Value, 6)
            Near({0.5, 0.5, 0.5, 0.5}, Pressures(o, 0))
            Assert.InRange(CDbl(o.Offset(1, 4).Value), 2.655, 2.675)
            Assert.Equal(90.0, o.Offset(1, 5).Value, 2)
            Near({0.8, 0.8, 0.2, 0.2}, Pressures(o, 1))
            Assert.InRange(CDbl(o.Offset(2, 4).Value), 1.328, 1.338)
            Assert.Equal(0.0, o.Offset(2, 5).Value, 2)
            Near({0.8, 0.2, 0.2, 0.8}, Pressures(o, 2))
            ' Every case converged: the licence refusal is the only message.
            Assert.All(d.Shown, Sub(s) Assert.StartsWith("Licensing Error", s))
        End Using
    End Sub

    <Fact>
    Public Sub Both_moments_negative_converge_to_the_mirror_of_both_positive()
        Using d As New Dialogs()
            Dim o = Run(Sub(input)
                            Dim c = input.Range("SDPBi_SLSStressstart")
                            c.Offset(1, 2).Value = 100.0 : c.Offset(1, 3).Value = 200.0
                            c.Offset(2, 2).Value = -100.0 : c.Offset(2, 3).Value = -200.0
                        End Sub)
            ' No "Not Able to Converge": the licence refusal is the only message.
            Assert.All(d.Shown, Sub(s) Assert.StartsWith("Licensing Error", s))
            ' Reversing both moments turns the result by 180 degrees: opposite corners swap.
            Dim plus = Pressures(o, 1)
            Near({plus(2), plus(3), plus(0), plus(1)}, Pressures(o, 2))
            Assert.Equal(CDbl(o.Offset(1, 5).Value) + 180, CDbl(o.Offset(2, 5).Value), 1)
        End Using
    End Sub

    <Fact>
    Public Sub Custom_outline_equal_to_the_rectangle_gives_the_same_results()
        Using New Dialogs()
            Dim o = Run(Sub(input) input.Range("SDPBi_sectiontype").Value = "Custom")
            Dim xy = o.Worksheet.Range("SDPBI_SectionCoord")
            ' Top right first and at the origin, clockwise, as the Rectangle lists it.
            Dim expected = {{0, 0}, {0, -1000}, {-2000, -1000}, {-2000, 0}}
            For k = 0 To 3
                Assert.Equal(CDbl(expected(k, 0)), xy.Offset(0, k).Value, 6)
                Assert.Equal(CDbl(expected(k, 1)), xy.Offset(1, k).Value, 6)
            Next
            Near({0.8, 0.8, 0.2, 0.2}, Pressures(o, 1))
            Near({0.8, 0.2, 0.2, 0.8}, Pressures(o, 2))
        End Using
    End Sub

    <Fact>
    Public Sub Dxf_outline_with_a_void_subtracts_the_opening()
        Using New Dialogs()
            ' 2000 x 1000 outline with a 500 x 500 opening at its centre on layer VOID.
            Dim pline = Function(layer As String, pts As Integer(,))
                            Dim s = "0|LWPOLYLINE|5|A1|100|AcDbEntity|8|" & layer & "|100|AcDbPolyline|90|4|70|1|43|0.0"
                            For k = 0 To 3
                                s &= "|10|" & pts(k, 0) & "|20|" & pts(k, 1)
                            Next
                            Return s
                        End Function
            Dim dxf = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".dxf")
            File.WriteAllText(dxf, String.Join(vbLf, ("0|SECTION|2|ENTITIES|" &
                pline("0", {{0, 0}, {2000, 0}, {2000, 1000}, {0, 1000}}) & "|" &
                pline("VOID", {{750, 250}, {1250, 250}, {1250, 750}, {750, 750}}) & "|0|ENDSEC|0|EOF").Split("|"c)))
            Dim o = Run(Sub(input)
                            input.Range("SDPBi_sectiontype").Value = "Import DXF"
                            input.Range("SDPBi_importdxf").Value = dxf
                        End Sub)
            ' A = 2 - 0.25 = 1.75 m²: 1000 kN gives 0.571 at every vertex, the void's included.
            Assert.Equal(1.75, o.Offset(0, 6).Value, 6)
            Dim uniform = Pressures(o, 0)
            Near(Enumerable.Repeat(0.5714, uniform.Count).ToArray(), uniform)
            ' ML 100: I = 2/12 - 0.5^4/12 = 0.16146 m^4, P/A ± M·0.5/I = 0.881 and 0.262. The
            ' opening's edges lie on slice mid-heights (depth/30), which the slice sums resolve to
            ' within 0.01. Vertices: outline 4 + its closing point + opening 5.
            Dim bending = Pressures(o, 2)
            Assert.Equal(10, bending.Count)
            Assert.InRange(bending.Max(), 0.871, 0.891)
            Assert.InRange(bending.Min(), 0.252, 0.272)
        End Using
    End Sub

    Private Shared Sub Mouse(box As Control, what As String, button As MouseButtons, x As Integer, y As Integer, Optional delta As Integer = 0)
        GetType(Control).GetMethod("On" & what, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(box, {New MouseEventArgs(button, 1, x, y, delta)})
    End Sub

    Private Shared Function RedPixels(image As Drawing.Image) As Integer
        Dim bmp As New Drawing.Bitmap(image)
        Dim n = 0
        For x = 0 To bmp.Width - 1
            For y = 0 To bmp.Height - 1
                If bmp.GetPixel(x, y).ToArgb() = Drawing.Color.Red.ToArgb() Then n += 1
            Next
        Next
        Return n
    End Function

    <Fact>
    Public Sub Viewer_draws_every_view_zoom_and_snapshot()
        Using New Dialogs()
            Run()
            Dim bp = Struct_Assist.My.MyProject.Forms.Base_Pressure
            bp.Show()
            bp.Show_graphical()
            Dim box = bp.PictureBox1
            Assert.NotNull(box.Image)
            ' Zoom box: the rubber band is painted while the left button is held.
            Mouse(box, "MouseDown", MouseButtons.Left, 200, 100)
            Mouse(box, "MouseMove", MouseButtons.Left, 400, 250)
            Dim shot As New Drawing.Bitmap(box.Width, box.Height)
            box.DrawToBitmap(shot, New Drawing.Rectangle(0, 0, box.Width, box.Height))
            Assert.Contains(Enumerable.Range(200, 200), Function(x) shot.GetPixel(x, 100).ToArgb() = Drawing.Color.Gray.ToArgb())
            Dim before = box.Image
            Mouse(box, "MouseUp", MouseButtons.Left, 400, 250)
            Assert.NotSame(before, box.Image)
            Mouse(box, "MouseWheel", MouseButtons.None, 300, 200, -120)
            Mouse(box, "MouseDown", MouseButtons.Middle, 300, 200)
            Mouse(box, "MouseUp", MouseButtons.Middle, 350, 220)
            bp.Button2.PerformClick()
            ' Two zoom boxes about the middle keep the section in the middle (to the few pixels the
            ' handlers' whole-pixel focus loses).
            For Each k In {1, 2}
                Mouse(box, "MouseDown", MouseButtons.Left, box.Width \ 8, box.Height \ 8)
                Mouse(box, "MouseUp", MouseButtons.Left, box.Width * 7 \ 8, box.Height * 7 \ 8)
            Next
            Dim zoomed As New Drawing.Bitmap(box.Image)
            Dim drawn = Enumerable.Range(0, box.Width).Where(Function(x) zoomed.GetPixel(x, box.Height \ 2).ToArgb() <> Drawing.Color.White.ToArgb())
            Assert.InRange((drawn.Min() + drawn.Max()) / 2, box.Width / 2 - 10, box.Width / 2 + 10)
            ' Each case: the neutral axis (red) only where the pressure is not uniform.
            bp.RadioButton2.Checked = True
            Dim red As New List(Of Integer)
            For c = 0 To 2
                bp.cmbSelectcase.SelectedIndex = c
                red.Add(RedPixels(box.Image))
            Next
            Assert.Equal(0, red(0))
            Assert.True(red(1) > 100 And red(2) > 100)
            ' Save Snapshot into the workbook's folder and onto OUTPUT.
            bp.chbSaveFolder.Checked = True
            bp.chbSaveExcel.Checked = True
            bp.chbSaveClipboard.Checked = False
            bp.Button10.PerformClick()
            Dim folder = Path.GetDirectoryName(TheProgram.Start.excelfile)
            Assert.True(File.Exists(Path.Combine(folder, "Base Pressure.xlsx-INPUT-1.bmp")))
            bp.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Close_path_writes_the_results_and_closes_start()
        Using d As New Dialogs()
            TheProgram.Start.Show()
            Dim start = TheProgram.Start
            Dim o = Run(Sub(input) input.Range("SDPBi_End").Value = "Yes")
            Assert.True(start.IsDisposed)
            ' No licence check of its own, so no window.
            Assert.DoesNotContain(d.Shown, Function(s) s.StartsWith("Licensing Error"))
            Assert.Equal("DONE", start.oXl.Sheets("INPUT").Range("STATUS").Value)
            Near({0.8, 0.2, 0.2, 0.8}, Pressures(o, 2))
        End Using
    End Sub
End Class
