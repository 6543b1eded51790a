Partial Public Class UNIAX
    Sub sectionshow()
        Dim bitmap As Object = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Dim graph As Graphics = Graphics.FromImage(bitmap)
        Dim i As Integer
        Dim backbrush As Object = New SolidBrush(backgroundcolor)
        graph.FillRectangle(backbrush, 0, 0, PictureBox1.Width, PictureBox1.Height)

        ' The first view after uniaxgraphical is the whole section.
        If initial_display = True Then Reset_scrolling()
        section_select()
        fit_section(coord, 0.8)

        ' Rows tagged 101 in column 0 are the void; the two edges joining it to the outline are
        ' not drawn.
        For i = 1 To coord(0, 0) - 1
            If (coord(i, 0) = 101) = (coord(i + 1, 0) = 101) Then
                graph.DrawLine(penoutline, section_point(coord(i, 1), coord(i, 2)), section_point(coord(i + 1, 1), coord(i + 1, 2)))
            End If
        Next

        ' Bar diameters are in mm, coordinates in metres.
        If show_reinf = True Then
            For i = 1 To reinfcoord(0, 0)
                draw_circle(graph, pennode, reinfcoord(i, 2), reinfcoord(i, 3), reinfcoord(i, 1) / 1000)
            Next
        End If

        ' A tendon is drawn as the circle of its area (m²).
        If Show_tendon = True Then
            For i = 1 To varying_PTcoord(casenotoshow, 0, 0)
                draw_circle(graph, penduct, varying_PTcoord(casenotoshow, 3, i), varying_PTcoord(casenotoshow, 4, i), (4 * varying_PTcoord(casenotoshow, 1, i) / phi) ^ 0.5)
                If show_tendonno = True Then
                    graph.DrawString(i, fontnode, Brushes.Red, section_point(varying_PTcoord(casenotoshow, 3, i), varying_PTcoord(casenotoshow, 4, i)))
                End If
            Next
        End If

        graph.DrawString("Cross-Section - Case " & casenotoshow, fontstringmain, Brushes.Black, 10, 10)

        graph.Dispose()
        Dim oldimage As Image = PictureBox1.Image
        PictureBox1.Image = bitmap
        If oldimage IsNot Nothing Then oldimage.Dispose()
        old_modifier = overall_magnifier
        prevent_scrolling = False
    End Sub

    Sub MMUratiocheck_display()
        Dim bitmap As Object = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Dim graph As Graphics = Graphics.FromImage(bitmap)
        Dim i As Integer
        Dim backbrush As Object = New SolidBrush(backgroundcolor)
        graph.FillRectangle(backbrush, 0, 0, PictureBox1.Width, PictureBox1.Height)

        ' Per-case results are not kept, so the case is analysed again. nextcoord then holds the
        ' compression zone above NA, in the section turned by rotationtheta.
        Dim storelo As Integer = MMUcheckstartstep2(casenotoshow)
        Dim zone(,) As Double = nextcoord
        ' With NA far below the section, iterate leaves the whole turned outline in nextcoord.
        tempNA = NA
        NA = -1000000.0
        iterate()
        NA = tempNA

        ' The section sits right of centre, leaving the left for the text.
        fit_section(nextcoord, 0.5)
        fit(1) = fit(1) - Bpic * 0.1 / fit(0)

        If zone(0, 0) > 2 Then
            Dim zonepoints(zone(0, 0) - 1) As PointF
            For i = 1 To zone(0, 0)
                zonepoints(i - 1) = section_point(zone(i, 1), zone(i, 2))
            Next
            graph.FillPolygon(Brushes.LightGray, zonepoints)
        End If

        For i = 1 To nextcoord(0, 0) - 1
            If (nextcoord(i, 0) = 101) = (nextcoord(i + 1, 0) = 101) Then
                graph.DrawLine(penoutline, section_point(nextcoord(i, 1), nextcoord(i, 2)), section_point(nextcoord(i + 1, 1), nextcoord(i + 1, 2)))
            End If
        Next

        Dim xmin As Double = 1000000000.0
        Dim xmax As Double = -1000000000.0
        For i = 1 To nextcoord(0, 0)
            xmin = Math.Min(nextcoord(i, 1), xmin)
            xmax = Math.Max(nextcoord(i, 1), xmax)
        Next
        graph.DrawLine(penNA, section_point(xmin - (xmax - xmin) * 0.1, tempNA), section_point(xmax + (xmax - xmin) * 0.1, tempNA))
        graph.DrawString("N.A.", fontnode, Brushes.Red, section_point(xmax + (xmax - xmin) * 0.1, tempNA))

        ' Bars above NA are in compression.
        If show_reinf = True Then
            For i = 1 To nextreinfcoord(0, 0)
                If nextreinfcoord(i, 3) > tempNA Then
                    draw_circle(graph, pencross_comp, nextreinfcoord(i, 2), nextreinfcoord(i, 3), nextreinfcoord(i, 1) / 1000)
                Else
                    draw_circle(graph, pencross, nextreinfcoord(i, 2), nextreinfcoord(i, 3), nextreinfcoord(i, 1) / 1000)
                End If
            Next
        End If

        If Show_tendon = True Then
            For i = 1 To nextPTcoord(0, 0)
                draw_circle(graph, penduct, nextPTcoord(i, 3), nextPTcoord(i, 4), (4 * nextPTcoord(i, 1) / phi) ^ 0.5)
                If show_tendonno = True Then
                    graph.DrawString(i, fontnode, Brushes.Red, section_point(nextPTcoord(i, 3), nextPTcoord(i, 4)))
                End If
            Next
        End If

        ' MT and MTtofind are 0, so this is the ratio written to the output sheet.
        Dim ratio As Double = (MT ^ 2 + ML ^ 2) ^ 0.5 / (MTtofind ^ 2 + MLtofind ^ 2) ^ 0.5
        Dim lines() As String = {"Ultimate Moment Capacity Check - Case " & casenotoshow, ML_Describe(casenotoshow), _
            "P = " & P & " kN", "ML = " & ML & " kNm", "MRd = " & Format(MLtofind, "0.0") & " kNm", _
            "Neutral Axis Depth = " & Format(Math.Abs(tempNA), "0.0000") & " m", "Lever Arm = " & Format(lever_arm, "0.000") & " m", _
            "M/MRd = " & Format(ratio, "0.000")}
        For i = 0 To lines.Length - 1
            graph.DrawString(lines(i), fontstring, Brushes.Black, 10, 10 + i * 24)
        Next
        If MMuresult = "OK" Then
            graph.DrawString(MMuresult, fontstringmain, Brushes.Green, 10, 10 + lines.Length * 24)
        Else
            graph.DrawString(MMuresult, fontstringmain, Brushes.Red, 10, 10 + lines.Length * 24)
        End If

        graph.Dispose()
        Dim oldimage As Image = PictureBox1.Image
        PictureBox1.Image = bitmap
        If oldimage IsNot Nothing Then oldimage.Dispose()
        old_modifier = overall_magnifier
        prevent_scrolling = False
    End Sub

    ''' <summary>
    ''' Pixels per metre, and the section point put at the middle of the picture, from fit_section.
    ''' </summary>
    Dim fit(2) As Double

    ''' <summary>
    ''' Sets the fit so that points 1 to pts(0, 0) span the given share of the picture width, or
    ''' 80% of its height if that is less, then the zoom state as BIAX keeps it.
    ''' </summary>
    Sub fit_section(ByVal pts(,) As Double, ByVal share As Double)
        Dim i As Integer
        Dim xmin, ymin As Double
        Dim xmax, ymax As Double
        xmin = 1000000000.0 : ymin = 1000000000.0
        xmax = -1000000000.0 : ymax = -1000000000.0
        For i = 1 To pts(0, 0)
            xmin = Math.Min(pts(i, 1), xmin)
            xmax = Math.Max(pts(i, 1), xmax)
            ymin = Math.Min(pts(i, 2), ymin)
            ymax = Math.Max(pts(i, 2), ymax)
        Next
        Hpic = PictureBox1.Height
        Bpic = PictureBox1.Width
        fit(0) = Math.Min(Bpic * share / (xmax - xmin), Hpic * 0.8 / (ymax - ymin))
        fit(1) = (xmin + xmax) / 2
        fit(2) = (ymin + ymax) / 2

        ' A click without a box leaves the zoom as it was. After a mouse handler (scrolling)
        ' focus_point is the middle of the view in unzoomed pixels: the crop is taken from it and
        ' it is handed back divided by the zoom, as the handlers read it.
        If overall_magnifier <= -1 Then overall_magnifier = old_modifier
        If scrolling Then
            crop_X = focus_point.X - Bpic * 0.5 * (overall_magnifier + 1)
            crop_Y = focus_point.Y - Hpic * 0.5 * (overall_magnifier + 1)
            focus_point.X = focus_point.X / (overall_magnifier + 1)
            focus_point.Y = focus_point.Y / (overall_magnifier + 1)
            scrolling = False
        End If
        magnifier = 1 / (overall_magnifier + 1)
    End Sub

    ''' <summary>
    ''' Section metres (y up) to picture pixels: the fitted view, then the zoom,
    ''' screen = (base - crop) * magnifier.
    ''' </summary>
    Function section_point(ByVal x As Double, ByVal y As Double) As PointF
        Return New PointF((Bpic * 0.5 + (x - fit(1)) * fit(0) - crop_X) * magnifier, _
                          (Hpic * 0.5 - (y - fit(2)) * fit(0) - crop_Y) * magnifier)
    End Function

    ''' <summary>
    ''' A circle of diameter dia (metres) at x, y, at least 4 pixels across.
    ''' </summary>
    Sub draw_circle(ByVal graph As Graphics, ByVal pen As Pen, ByVal x As Double, ByVal y As Double, ByVal dia As Double)
        Dim d As Single = Math.Max(dia * fit(0) * magnifier, 4)
        Dim centre As PointF = section_point(x, y)
        graph.DrawEllipse(pen, centre.X - d / 2, centre.Y - d / 2, d, d)
    End Sub

    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        ' The rubber band of a zoom drag, over the image while the button is held.
        If m_Drawing = True Then
            Dim dashed As New Pen(Color.Black, 1.0F)
            dashed.DashStyle = Drawing2D.DashStyle.Dash
            e.Graphics.DrawRectangle(dashed, selection)
            dashed.Dispose()
        End If
    End Sub
End Class
