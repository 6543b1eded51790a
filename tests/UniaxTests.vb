Imports System.Drawing
Imports System.Reflection

''' <summary>
''' Checks the uniaxial section design (UNIAX) against hand-checked moment capacities and drives its
''' graphical viewer, each test on a fresh copy of Samples/Uniaxial.xlsx. Analyse sets named INPUT
''' cells and runs designstart while dialogs are closed automatically. It then reads each case's MRd
''' and verdict, column by column, from OUTPUT. The constructor resets the UNIAX default instance so
''' no form state carries over between tests. Viewer tests work the form through its controls and,
''' through Raise, its protected mouse and paint handlers, then inspect the bitmaps it produces.
''' </summary>
Public Class UniaxTests

    ''' <summary>
    ''' Runs UNIAX on a copy of the template as startanalysis does, after setting the given INPUT
    ''' cells, and returns per case (MRd, verdict) from OUTPUT and the status text.
    ''' </summary>
    Private Shared Function Analyse(ParamArray inputs() As String) As (Results As List(Of (MRd As Double, Verdict As String)), Status As String)
        ' The copy sits alone in a random temp folder, so files the form writes beside it, such as
        ' the .bmp snapshot, are the only others there.
        Dim start = Workbooks.OpenInStart(Workbooks.CopyOfSample("Uniaxial.xlsx"))
        ' inputs is read as name and value pairs: each even index names an INPUT range and the
        ' next entry holds its value.
        For i = 0 To inputs.Length - 1 Step 2
            start.oXl.Sheets("INPUT").Range(inputs(i)).Value = inputs(i + 1)
        Next
        ' Dialogs closes any message box designstart shows, so the run never blocks and its
        ' outcome is read from the status text.
        Using New Dialogs()
            Struct_Assist.My.MyProject.Forms.UNIAX.designstart()
        End Using
        Dim results As New List(Of (Double, String))
        Dim output = start.oXl.Sheets("OUTPUT").Range("SDPBi_UMCOutput")
        Dim c = 0
        ' Columns are read left to right until the first one whose top cell is empty, so the count
        ' equals the number of adjacent case columns; offset 13 holds MRd and offset 15 the
        ' verdict.
        While output.Offset(0, c).Value IsNot Nothing
            results.Add((CDbl(output.Offset(13, c).Value), CStr(output.Offset(15, c).Value)))
            c += 1
        End While
        Return (results, start.txbStatus.Text)
    End Function

    ''' <summary>
    ''' xUnit creates a new class instance for each test, so this runs before every test; assigning
    ''' Nothing to a My.Forms default instance disposes it, and the next access builds a new form.
    ''' </summary>
    Public Sub New()
        ' Each test starts from a fresh UNIAX default instance.
        Struct_Assist.My.MyProject.Forms.UNIAX = Nothing
    End Sub

    <Theory>
    <InlineData("Rectangle")>
    <InlineData("Custom")>
    Public Sub Template_gives_the_checked_capacities_and_the_tendon_raises_MRd(sectiontype As String)
        ' Both section types are held to the same figures, so the Custom route must reproduce the
        ' Rectangle results.
        Dim run = Analyse("SDPBi_sectiontype", sectiontype)
        Assert.Contains("Analysis Successfully Completed", run.Status)
        Assert.Equal(3, run.Results.Count)
        Assert.Equal(217.6, run.Results(0).MRd, 1)
        Assert.Equal("NOT OK", run.Results(0).Verdict)
        Assert.Equal(-219.4, run.Results(1).MRd, 1)
        Assert.Equal("<=1, OK", run.Results(1).Verdict)
        ' Case 3 is case 1 with a tendon of 280 mm² at d 500 (prestrain 5.72‰): by hand, NA 0.168
        ' m, tendon 1728 MPa, MRd 410.
        Assert.Equal(410.0, run.Results(2).MRd, 0)
        Assert.Equal("<=1, OK", run.Results(2).Verdict)
    End Sub

    <Fact>
    Public Sub Without_prestressing_the_cases_are_still_analysed_and_tendons_ignored()
        Dim run = Analyse("SDPBi_PTUse", "No")
        Assert.Equal(3, run.Results.Count)
        Assert.Equal(217.6, run.Results(0).MRd, 1)
        Assert.Equal(-219.4, run.Results(1).MRd, 1)
        ' With tendons ignored, case 3 is the same as case 1, so its MRd matches case 1's and its
        ' verdict stays NOT OK.
        Assert.Equal(run.Results(0).MRd, run.Results(2).MRd, 6)
        Assert.Equal("NOT OK", run.Results(2).Verdict)
    End Sub

    <Fact>
    Public Sub A_concrete_curve_falling_past_its_peak_is_drawn_inside_the_chart()
        Dim s = Workbooks.OpenInStart(Workbooks.CopyOfSample("Uniaxial.xlsx")).oXl.Sheets("INPUT")
        s.Range("SDPBi_ConcreteCurve").Value = "Custom"
        ' No. | (range) | strain | stress: up to 30 MPa at 2, down to 20 MPa at 4.
        Dim r = s.Range("SDPBi_UMCConcStrStr")
        ' Each triple is point number, strain and stress, written on row p(0)-1: the number one
        ' column left of the range, and strain and stress one and two columns right.
        For Each p In {({1, 0, 0}), ({2, 1, 20}), ({3, 2, 30}), ({4, 4, 20})}
            r.Offset(p(0) - 1, -1).Value = p(0)
            r.Offset(p(0) - 1, 1).Value = p(1)
            r.Offset(p(0) - 1, 2).Value = p(2)
        Next
        Dim uniax = Struct_Assist.My.MyProject.Forms.UNIAX
        Using New Dialogs()
            uniax.designstart()
            uniax.Show()
            uniax.uniaxgraphical()
            uniax.RadioButton9.Checked = True
            uniax.cmbSelectcase.SelectedItem = "Concrete"
            ' The chart's box starts 5% down the picture; the curve (red) stays below its top.
            Dim shot = CType(uniax.PictureBox1.Image, Bitmap)
            ' Rows from 0 up to 5% of the height less two lie above the chart's box, with one row
            ' to spare, so no red curve pixel may appear there.
            For y = 0 To CInt(shot.Height * 0.05) - 2
                For x = 0 To shot.Width - 1
                    Assert.NotEqual(Color.Red.ToArgb(), shot.GetPixel(x, y).ToArgb())
                Next
            Next
        End Using
    End Sub

    Private Shared Sub Raise(control As Control, name As String, args As EventArgs)
        ' Invokes Control's protected On... method by name through reflection, so the form's
        ' handlers run as if Windows had delivered the mouse or paint message.
        GetType(Control).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {args})
    End Sub

    <Fact>
    Public Sub Viewer_draws_every_view_zooms_pans_and_saves_a_snapshot()
        Analyse()
        Dim uniax = Struct_Assist.My.MyProject.Forms.UNIAX
        ' Image does not override Equals, so Distinct at the end compares references and proves
        ' that every step produced a new bitmap.
        Dim views As New List(Of Image)
        Dim box = uniax.PictureBox1
        Using New Dialogs()
            ' What designstart does once the licence check passes.
            uniax.Show()
            uniax.uniaxgraphical()
            views.Add(box.Image)
            uniax.chbShowTendonNo.Checked = True
            uniax.chbShowReinf.Checked = False
            views.Add(box.Image)
            uniax.RadioButton4.Checked = True
            For Each item In {0, 1, 2}
                uniax.cmbSelectcase.SelectedIndex = item
                views.Add(box.Image)
            Next
            ' Zoom box, wheel, pan with the middle button, redraw.
            Raise(box, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 400, 150, 0))
            Raise(box, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 800, 450, 0))
            ' Painting into an offscreen bitmap while the left button is still down captures the
            ' zoom band, whose corner at the press point must be black.
            Using band As New Bitmap(box.Width, box.Height), g = Graphics.FromImage(band)
                Raise(box, "OnPaint", New PaintEventArgs(g, box.ClientRectangle))
                Assert.Equal(Color.Black.ToArgb(), band.GetPixel(400, 150).ToArgb())
            End Using
            Raise(box, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 800, 450, 0))
            views.Add(box.Image)
            Raise(box, "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, 600, 300, 120))
            views.Add(box.Image)
            ' A middle-button press and a release 50 px right and 20 px down pan the view.
            Raise(box, "OnMouseDown", New MouseEventArgs(MouseButtons.Middle, 1, 600, 300, 0))
            Raise(box, "OnMouseUp", New MouseEventArgs(MouseButtons.Middle, 1, 650, 320, 0))
            views.Add(box.Image)
            uniax.Button2.PerformClick()
            views.Add(box.Image)
            ' Two zoom boxes about the middle keep the section in the middle (to the few pixels the
            ' handlers' whole-pixel focus loses).
            uniax.RadioButton1.Checked = True
            For Each k In {1, 2}
                ' Each box runs from one eighth to seven eighths of the picture and is centred on
                ' its middle, so zooming should leave the section centred.
                Raise(box, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, box.Width \ 8, box.Height \ 8, 0))
                Raise(box, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, box.Width * 7 \ 8, box.Height * 7 \ 8, 0))
            Next
            Dim shot As New Bitmap(box.Image)
            ' Non-white pixels on the middle row mark the drawn section; the midpoint of the
            ' leftmost and rightmost must lie within 10 px of the centre, e.g. 380 and 420 on an
            ' 800 px box give 400.
            Dim drawn = Enumerable.Range(0, box.Width).Where(Function(x) shot.GetPixel(x, box.Height \ 2).ToArgb() <> Color.White.ToArgb())
            Assert.InRange((drawn.Min() + drawn.Max()) / 2, box.Width / 2 - 10, box.Width / 2 + 10)
            uniax.RadioButton9.Checked = True
            For Each item In {0, 1, 2}
                uniax.cmbSelectcase.SelectedIndex = item
                views.Add(box.Image)
            Next
            ' Button10 saves the snapshot as a .bmp beside the workbook, which the final Single
            ' assertion finds.
            uniax.Button10.PerformClick()
        End Using
        Assert.Equal(views.Count, views.Distinct().Count())
        Assert.DoesNotContain(Nothing, views)
        Dim folder = Path.GetDirectoryName(TheProgram.Start.excelfile)
        Assert.Single(Directory.GetFiles(folder, "*.bmp"))
    End Sub

End Class
