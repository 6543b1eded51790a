Imports System.Drawing.Drawing2D

Partial Public Class BIAX
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The section as read, unrotated, with its vertices, bars and centroid. The properties are
    ''' worked out here with the short-term ratio, since open only runs no check before it.
    ''' </summary>
    Sub sectionshow()
        m = Es / Ec_default
        mdash = m
        initial_section_property()

        Dim bmp As New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Dim gr As Graphics = Graphics.FromImage(bmp)
        Dim fit() As Double = section_picture(gr, coord, reinfcoord, Nothing, 0)
        Dim pt As PointF
        For i As Integer = 1 To coord(0, 0)
            pt = section_point(coord(i, 1), coord(i, 2), fit)
            gr.DrawEllipse(pennode, pt.X - 3, pt.Y - 3, 6, 6)
        Next
        pt = section_point(CGX, CGY, fit)
        gr.DrawLine(pencross, pt.X - 8, pt.Y, pt.X + 8, pt.Y)
        gr.DrawLine(pencross, pt.X, pt.Y - 8, pt.X, pt.Y + 8)

        section_text(gr, New String() {"Cross-Section",
            "Area of Section = " & Format(sectareafordisp, "0.0000") & " m²",
            "Area of Reinforcement = " & Format(reinfareafordisp * 1000000, "0") & " mm²",
            "No. of Bars = " & reinfcoord(0, 0) & " (largest " & max_reinf_dia & " mm)",
            "Centroid (+) = " & Format(CGX * 1000, "0.0") & ", " & Format(CGY * 1000, "0.0") & " mm"})
        show_picture(bmp, gr)
    End Sub

    ''' <summary>
    ''' The section turned so that the neutral axis of the case lies level, with the compression
    ''' zone shaded, and the stresses against their limits.
    ''' </summary>
    Sub stresscheckforcaseno_display()
        stresscheckstartstep2(casenotoshow)
        ' The whole turned outline; nextcoord holds only the part above the neutral axis.
        IRC_temp_iterate()

        Dim bmp As New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Dim gr As Graphics = Graphics.FromImage(bmp)
        section_picture(gr, temp_nextcoord, nextreinfcoord, nextcoord, NA)

        section_text(gr, New String() {"Stress Check - Case No : " & casenotoshow,
            "P = " & Format(P, "0.0") & " kN, ML = " & Format(ML, "0.0") & " kNm, MT = " & Format(MT, "0.0") & " kNm",
            "Depth of Neutral Axis = " & If(NA < -1000, "- (all in compression)", Format(Math.Abs(NA) * 1000, "0.0") & " mm"),
            "Angle of Neutral Axis θ = " & Format(rotationtheta, "0.00") & "°",
            "Concrete Stress = " & Format(SigmaC, "0.00") & " MPa (limit " & PSconc & ")",
            "Compression Steel Stress = " & Format(SigmaSC, "0.00") & " MPa (limit " & PScompsteel & ")",
            "Tension Steel Stress = " & Format(-1 * SigmaST, "0.00") & " MPa (limit " & PStensteel & ")",
            "Result : " & MMuresult})
        show_picture(bmp, gr)
    End Sub

    ''' <summary>
    ''' The turned section with its inscribed outline, the neutral axis and the point of the
    ''' largest crack width; the width against the allowed one.
    ''' </summary>
    Sub crackcheckforcaseno_display()
        crackwidthcheckstep2(casenotoshow)
        IRC_temp_iterate()

        Dim bmp As New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Dim gr As Graphics = Graphics.FromImage(bmp)
        Dim fit() As Double = section_picture(gr, temp_nextcoord, nextreinfcoord, nextcoord, NA)
        gr.DrawLines(pencrack, section_points(inscoord, fit))
        ' The first crack point that gives the reported width.
        For i As Integer = 1 To crackcoord(0, 0)
            If finalcrack24 > 0 And crackvalue1(i) = finalcrack24 Then
                Dim pt As PointF = section_point(crackcoord(i, 1), crackcoord(i, 2), fit)
                gr.DrawEllipse(pencross, pt.X - 6, pt.Y - 6, 12, 12)
                Exit For
            End If
        Next

        Dim verdict As String = If(CrackResultcrack24(casenotoshow) < crack, "OK", "NOT OK")
        If CrackResultcrack24(casenotoshow) = 0 Then verdict = "No Cracking"
        section_text(gr, New String() {"Crack Width Check as per IRS/BS-5400 - Case No : " & casenotoshow,
            "P = " & Format(P, "0.0") & " kN, ML = " & Format(ML, "0.0") & " kNm, MT = " & Format(MT, "0.0") & " kNm",
            "Depth of Neutral Axis = " & Format(Math.Abs(NA) * 1000, "0.0") & " mm",
            "Angle of Neutral Axis θ = " & Format(rotationtheta, "0.00") & "°",
            "acr = " & Format(finalacr * 1000, "0.0") & " mm (○)",
            "Crack Width = " & Format(CrackResultcrack24(casenotoshow), "0.000") & " mm (Allowed " & crack & " mm)",
            "Result : " & verdict})
        show_picture(bmp, gr)
    End Sub

    ''' <summary>
    ''' The turned section with the effective tension band hc,eff, and the crack width and spacing
    ''' of the governing bar against their limits.
    ''' </summary>
    Sub IRC_crackcheckforcaseno_display()
        Dim c As Integer = casenotoshow
        IRC_crackwidthcheckstep2(c)

        Dim bmp As New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Dim gr As Graphics = Graphics.FromImage(bmp)
        Dim fit() As Double = section_picture(gr, temp_nextcoord, nextreinfcoord, nextcoord, NA)
        ' The band from the lowest fibre up to hc,eff, kept inside the outline.
        tempNA = IRC_CrackResult_hceff(c) - cracktotaldepth
        Dim band As New GraphicsPath
        band.AddPolygon(section_points(temp_nextcoord, fit))
        gr.SetClip(band)
        Dim top As PointF = section_point(0, tempNA, fit)
        Dim bottom As PointF = section_point(0, -cracktotaldepth, fit)
        gr.FillRectangle(New SolidBrush(Color.FromArgb(60, pencrack.Color)), 0, top.Y, Bpic, bottom.Y - top.Y)
        gr.ResetClip()

        Dim verdict As String = If(IRC_CrackResult_crackwidth(c) < crack_IRC, "OK", "NOT OK")
        If IRC_CrackResult_crackwidth(c) = 0 Then verdict = "No Cracking"
        section_text(gr, New String() {"Crack Width Check as per IRC-112 - Case No : " & c,
            "P = " & Format(P, "0.0") & " kN, ML = " & Format(ML, "0.0") & " kNm, MT = " & Format(MT, "0.0") & " kNm",
            "Depth of Neutral Axis x = " & Format(IRC_CrackResult_x(c) * 1000, "0.0") & " mm",
            "Angle of Neutral Axis θ = " & Format(rotationtheta, "0.00") & "°",
            "hc,eff = " & Format(IRC_CrackResult_hceff(c) * 1000, "0.0") & " mm (shaded)",
            "Steel Stress = " & Format(IRC_CrackResult_barstress(c), "0.0") & " MPa",
            "Bar Spacing = " & Format(IRC_CrackResult_actualspacing(c), "0.0") & " mm (limit " & Format(IRC_CrackResult_spacinglimit(c), "0.0") & " mm)",
            "Crack Spacing = " & Format(IRC_CrackResult_crackspacing(c), "0.0") & " mm",
            "Crack Width = " & Format(IRC_CrackResult_crackwidth(c), "0.000") & " mm (Allowed " & crack_IRC & " mm)",
            "Result : " & verdict})
        show_picture(bmp, gr)
    End Sub

    ''' <summary>
    ''' The turned section at the ultimate state of the case, with the compression zone, and the
    ''' moment against the capacity.
    ''' </summary>
    Sub MMUratiocheck_display()
        Dim c As Integer = casenotoshow
        MMUcheckstartstep2(c)
        IRC_temp_iterate()

        Dim bmp As New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Dim gr As Graphics = Graphics.FromImage(bmp)
        section_picture(gr, temp_nextcoord, nextreinfcoord, nextcoord, NA)

        Dim resist As Double = 1
        If Resistfactoryesno = "Yes" Then resist = resistancefactorMMuratio(c)
        Dim Mu As Double = (MTtofind ^ 2 + MLtofind ^ 2) ^ 0.5
        section_text(gr, New String() {"M/Mu Ratio - Case No : " & c,
            "P = " & Format(P, "0.0") & " kN, ML = " & Format(ML, "0.0") & " kNm, MT = " & Format(MT, "0.0") & " kNm",
            "MuL = " & Format(MLtofind, "0.0") & " kNm, MuT = " & Format(MTtofind, "0.0") & " kNm",
            "Depth of Neutral Axis = " & Format(Math.Abs(NA) * 1000, "0.0") & " mm",
            "Angle of Neutral Axis θ = " & Format(rotationtheta, "0.00") & "°",
            "M = " & Format((MT ^ 2 + ML ^ 2) ^ 0.5, "0.0") & " kNm, Mu = " & Format(Mu, "0.0") & " kNm",
            "Resistance Factor = " & Format(resist, "0.000"),
            "M/Mu = " & Format((MT ^ 2 + ML ^ 2) ^ 0.5 / (resist * Mu), "0.000"),
            "Result : " & MMuresult})
        show_picture(bmp, gr)
    End Sub

    ''' <summary>
    ''' The section as read, and the interaction sum of the case with its two terms.
    ''' </summary>
    Sub MMUratiolessthan1check_display()
        Dim c As Integer = casenotoshow
        Dim lhs As Double = MMURatiolessthan1checkstartstep2(c)

        Dim bmp As New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Dim gr As Graphics = Graphics.FromImage(bmp)
        section_picture(gr, coord, reinfcoord, Nothing, 0)

        section_text(gr, New String() {"(ML/MuL)^αn + (MT/MuT)^αn - Case No : " & c,
            "P = " & Format(PUMC(c), "0.0") & " kN, Puz = " & Format(UMC2resultP(c), "0.0") & " kN",
            "ML = " & Format(MLUMC(c), "0.0") & " kNm, MuL = " & Format(UMC2resultMLU(c), "0.0") & " kNm",
            "MT = " & Format(MTUMC(c), "0.0") & " kNm, MuT = " & Format(UMC2resultMTU(c), "0.0") & " kNm",
            "αn = " & Format(UMC2resultan(c), "0.000"),
            "(ML/MuL)^αn = " & Format((MLUMC(c) / UMC2resultMLU(c)) ^ UMC2resultan(c), "0.000") & ", (MT/MuT)^αn = " & Format((MTUMC(c) / UMC2resultMTU(c)) ^ UMC2resultan(c), "0.000"),
            "Sum = " & Format(lhs, "0.000"),
            "Result : " & MMuresult})
        show_picture(bmp, gr)
    End Sub

    ''' <summary>
    ''' Rubber band of the zoom box while the left button is held down.
    ''' </summary>
    Private Sub PictureBox1_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox1.Paint
        If m_Drawing And square_click Then
            e.Graphics.DrawRectangle(pen1, selection)
        End If
    End Sub

    ''' <summary>
    ''' Fills the picture and draws a section: the outline (rows 1 to n; x and y in metres in
    ''' columns 1 and 2; 101 in column 0 marks a void), the compression zone and the neutral axis
    ''' at yNA when a zone is given (no axis below -1000), and the bars (diameter in mm, x, y) in
    ''' blue above the axis and red below. The section fills the right part of the picture, the
    ''' text keeps the left. Returns the fit that section_point takes.
    ''' </summary>
    Private Function section_picture(ByVal gr As Graphics, ByVal outline(,) As Double, ByVal bars(,) As Double, ByVal zone(,) As Double, ByVal yNA As Double) As Double()
        Dim i As Integer
        Dim xmin, xmax, ymin, ymax As Double
        Hpic = PictureBox1.Height
        Bpic = PictureBox1.Width
        gr.FillRectangle(New SolidBrush(backgroundcolor), 0, 0, Bpic, Hpic)
        gr.SmoothingMode = SmoothingMode.AntiAlias

        xmin = outline(1, 1) : xmax = xmin : ymin = outline(1, 2) : ymax = ymin
        For i = 2 To outline(0, 0)
            xmin = Math.Min(xmin, outline(i, 1)) : xmax = Math.Max(xmax, outline(i, 1))
            ymin = Math.Min(ymin, outline(i, 2)) : ymax = Math.Max(ymax, outline(i, 2))
        Next
        ' Pixels per metre, and the point of the section put at the middle of its part.
        Dim fit(2) As Double
        fit(0) = Math.Min(Bpic * 0.45 / (xmax - xmin), Hpic * 0.7 / (ymax - ymin))
        fit(1) = (xmin + xmax) / 2
        fit(2) = (ymin + ymax) / 2

        ' Zoom state. A click without a box leaves the zoom as it was. After a mouse handler
        ' (scrolling) focus_point is the middle of the view in unzoomed pixels: the crop is taken
        ' from it and it is handed back divided by the zoom, as the handlers read it.
        If overall_magnifier <= -1 Then overall_magnifier = old_modifier
        If scrolling Then
            crop_X = focus_point.X - Bpic * 0.5 * (overall_magnifier + 1)
            crop_Y = focus_point.Y - Hpic * 0.5 * (overall_magnifier + 1)
            focus_point.X = focus_point.X / (overall_magnifier + 1)
            focus_point.Y = focus_point.Y / (overall_magnifier + 1)
            scrolling = False
        End If
        magnifier = 1 / (overall_magnifier + 1)

        gr.FillPolygon(Brushes.Gainsboro, section_points(outline, fit), FillMode.Alternate)
        If zone IsNot Nothing Then
            gr.FillPolygon(Brushes.LightSkyBlue, section_points(zone, fit), FillMode.Alternate)
        End If
        For i = 1 To outline(0, 0) - 1
            ' No edge from the outline to a void.
            If (outline(i, 0) = 101) = (outline(i + 1, 0) = 101) Then
                gr.DrawLine(penoutline, section_point(outline(i, 1), outline(i, 2), fit), section_point(outline(i + 1, 1), outline(i + 1, 2), fit))
            End If
        Next
        If zone IsNot Nothing And yNA >= -1000 Then
            gr.DrawLine(penNA, section_point(xmin - 0.1 * (xmax - xmin), yNA, fit), section_point(xmax + 0.1 * (xmax - xmin), yNA, fit))
        End If
        For i = 1 To bars(0, 0)
            Dim pt As PointF = section_point(bars(i, 2), bars(i, 3), fit)
            Dim r As Single = Math.Max(bars(i, 1) / 2000 * fit(0) * magnifier, 2)
            Dim brush As Brush = Brushes.Black
            If zone IsNot Nothing Then brush = If(bars(i, 3) > yNA, New SolidBrush(pencross_comp.Color), New SolidBrush(pencross.Color))
            gr.FillEllipse(brush, pt.X - r, pt.Y - r, 2 * r, 2 * r)
        Next

        old_modifier = overall_magnifier
        prevent_scrolling = False
        Return fit
    End Function

    ''' <summary>
    ''' Picture pixels of a section point in metres, with the fit of section_picture and the zoom.
    ''' </summary>
    Private Function section_point(ByVal x As Double, ByVal y As Double, ByVal fit() As Double) As PointF
        Return New PointF((Bpic * 0.65 + (x - fit(1)) * fit(0) - crop_X) * magnifier, (Hpic * 0.58 - (y - fit(2)) * fit(0) - crop_Y) * magnifier)
    End Function

    Private Function section_points(ByVal rows(,) As Double, ByVal fit() As Double) As PointF()
        Dim pts(rows(0, 0) - 1) As PointF
        For i As Integer = 1 To rows(0, 0)
            pts(i - 1) = section_point(rows(i, 1), rows(i, 2), fit)
        Next
        Return pts
    End Function

    ''' <summary>
    ''' Puts the drawn bitmap in the picture box, releasing its graphics and the picture it replaces.
    ''' </summary>
    Private Sub show_picture(ByVal bmp As Bitmap, ByVal gr As Graphics)
        gr.Dispose()
        Dim oldimage As Image = PictureBox1.Image
        PictureBox1.Image = bmp
        If oldimage IsNot Nothing Then oldimage.Dispose()
    End Sub

    ''' <summary>
    ''' The title and the lines of a view at the top left; a NOT OK line in red.
    ''' </summary>
    Private Sub section_text(ByVal gr As Graphics, ByVal lines() As String)
        Dim pt As New PointF(10, 10)
        drawFormat.Alignment = StringAlignment.Near
        drawFormat.LineAlignment = StringAlignment.Near
        For i As Integer = 0 To lines.Length - 1
            gr.DrawString(lines(i), If(i = 0, fontstringmain, fontstring), If(lines(i).Contains("NOT OK"), Brushes.Red, Brushes.Black), pt, drawFormat)
            pt.Y = pt.Y + If(i = 0, 30, 22)
        Next
    End Sub

End Class
