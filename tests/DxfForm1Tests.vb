Public Class DxfForm1Tests

    ' Samples/Section.dxf (mm): a 600 x 400 rectangle drawn clockwise whose right edge is a
    ' clockwise semicircle (bulge -1, r 200); an opening on layer VOID, 200 x 100 drawn
    ' anticlockwise, whose right end is an anticlockwise semicircle (bulge +1, r 50); seven bars
    ' of 16 mm. Flipping both bulge signs puts both semicircles inside their rectangles.

    ''' <summary>Trapezoid area of a closed list in metres (row 0 column 0 holds the count).</summary>
    Private Shared Function Area(c(,) As Double) As Double
        For i = 1 To CInt(c(0, 0)) - 1
            Area += (c(i + 1, 1) - c(i, 1)) * (c(i + 1, 2) + c(i, 2)) / 2
        Next
        Return Math.Abs(Area)
    End Function

    <Fact>
    Public Sub Import_reads_outline_opening_and_bars_with_semicircles_on_their_sides()
        Dim start = TheProgram.Start ' the import writes its status there
        Dim file = Workbooks.CopyOfSample("Section.dxf")
        Using d As New Dialogs()
            For Each flipped In {False, True}
                If flipped Then IO.File.WriteAllText(file, Text.RegularExpressions.Regex.Replace(IO.File.ReadAllText(file), "(?<=\n42\n)-?1\.0", Function(m) If(m.Value = "1.0", "-1.0", "1.0")))
                ' Sized as BIAX sizes them.
                Dim inicoord(500, 2), void_inicoord(500, 2), inireinfcoord(5000, 3) As Double
                Dim endAnalysis As String = "", voidexists As Boolean, spanstart, spanend As Double
                Assert.Equal(1, Helper.Import_a_dxf_New(file, "Import DXF", endAnalysis, voidexists, void_inicoord, inicoord, inireinfcoord, spanstart, spanend))
                Assert.True(voidexists)
                Dim outline = Enumerable.Range(1, CInt(inicoord(0, 0))).Select(Function(i) inicoord(i, 1))
                Dim opening = Enumerable.Range(1, CInt(void_inicoord(0, 0))).Select(Function(i) void_inicoord(i, 1))
                If flipped Then
                    ' 0.24 - π·0.2²/2 - (0.02 - π·0.05²/2)
                    Assert.Equal(0.161, Area(inicoord) - Area(void_inicoord), 3)
                    Assert.Equal(0.6, outline.Max(), 6)
                    Assert.Equal(0.4, outline.Where(Function(x) x > 0.3).Min(), 3)
                    Assert.Equal(0.3, opening.Where(Function(x) x > 0.2).Min(), 3)
                Else
                    ' 0.24 + π·0.2²/2 - (0.02 + π·0.05²/2)
                    Assert.Equal(0.279, Area(inicoord) - Area(void_inicoord), 3)
                    Assert.Equal(0.8, outline.Max(), 3)
                    Assert.Equal(0.4, opening.Max(), 3)
                End If
                ' Top vertex (last at the highest y) and the bars: diameter in mm, x and y in m.
                Assert.Equal({0.6, 0.4}, {spanstart, spanend})
                Assert.Equal(7.0, inireinfcoord(0, 0))
                Assert.Equal({16, 0.75, 0.2}, {inireinfcoord(7, 1), inireinfcoord(7, 2), inireinfcoord(7, 3)})
            Next
            Assert.Empty(d.Shown)
        End Using
    End Sub

    <Fact>
    Public Sub Outline_of_42_vertices_is_read_as_42_vertices_not_as_a_bulge()
        ' A closed regular 42-gon, radius 300 mm: the vertex count 42 (group 90) must not be taken
        ' for group code 42 (bulge).
        Dim dxf As New List(Of String) From {"0", "SECTION", "2", "ENTITIES", "0", "LWPOLYLINE", "5", "A1", "100", "AcDbEntity",
                                             "8", "0", "100", "AcDbPolyline", "90", "42", "70", "1", "43", "0.0"}
        For k = 0 To 41
            dxf.AddRange({"10", (300 * Math.Cos(2 * Math.PI * k / 42)).ToString("R", Globalization.CultureInfo.InvariantCulture),
                          "20", (300 * Math.Sin(2 * Math.PI * k / 42)).ToString("R", Globalization.CultureInfo.InvariantCulture)})
        Next
        dxf.AddRange({"0", "ENDSEC", "0", "EOF"})
        Dim file = Path.Combine(Path.GetDirectoryName(Workbooks.CopyOfSample("Section.dxf")), "Polygon42.dxf")
        IO.File.WriteAllLines(file, dxf)
        Dim start = TheProgram.Start ' the import writes its status there
        Using d As New Dialogs()
            Dim inicoord(500, 2), void_inicoord(500, 2), inireinfcoord(5000, 3) As Double
            Dim endAnalysis As String = "", voidexists As Boolean, spanstart, spanend As Double
            Assert.Equal(1, Helper.Import_a_dxf_New(file, "Import DXF", endAnalysis, voidexists, void_inicoord, inicoord, inireinfcoord, spanstart, spanend))
            Assert.Equal(43.0, inicoord(0, 0))                                       ' 42 vertices, closed
            Assert.Equal(21 * 0.09 * Math.Sin(2 * Math.PI / 42), Area(inicoord), 9) ' 0.28169 m²
            Assert.Empty(d.Shown)                                                     ' no "Technical Error"
        End Using
    End Sub

    <Fact>
    Public Sub Import_skips_bars_for_base_pressure_and_rejects_other_files()
        Dim file = Workbooks.CopyOfSample("Section.dxf")
        Dim inicoord(500, 2), void_inicoord(500, 2), temparr(1, 1) As Double
        Dim endAnalysis As String = "", voidexists As Boolean, voidx, maxXcoord As Double
        ' As Base_Pressure calls it: circles are not bars, so the 2 x 2 array is never filled.
        Helper.Import_a_dxf_New(file, "No Reinf", endAnalysis, voidexists, void_inicoord, inicoord, temparr, voidx, maxXcoord)
        Assert.Equal(0.0, temparr(0, 0))
        Assert.Equal("", endAnalysis)
        ' A missing file and another extension both stop the analysis, each with its own message.
        For Each other In {({Path.Combine(Path.GetDirectoryName(file), "None.DXF"), "DXF File does not exist. Please Check."}), ({Path.ChangeExtension(file, ".txt"), "Please provide a DXF File only to import."})}
            endAnalysis = ""
            Assert.Equal(0, Helper.Import_a_dxf_New(other(0), "No Reinf", endAnalysis, voidexists, void_inicoord, inicoord, temparr, voidx, maxXcoord))
            Assert.Equal("Exit", endAnalysis)
            Assert.EndsWith(other(1), TheProgram.Start.txbStatus.Text)
        Next
    End Sub

    <Fact>
    Public Sub Form1_opens_and_every_button_draws()
        Using New Dialogs()
            Dim drawing As New Form1()
            drawing.Show()
            Dim buttons = drawing.Controls.OfType(Of Button)().ToList()
            Dim clicked = 0
            For Each b In buttons
                AddHandler b.Click, Sub() clicked += 1
                b.PerformClick()
                Application.DoEvents()
            Next
            Assert.Equal(10, clicked)
            drawing.Close()
        End Using
    End Sub

End Class
