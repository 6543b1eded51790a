Partial Public Class Base_Pressure
    ''' <summary>
    ''' Draws the rubber-band box of a zoom drag over the picture while the left button is held.
    ''' New wires it with AddHandler, so it has no Handles clause (one would make it run twice).
    ''' </summary>
    Sub PictureBox1_Paint(sender As Object, e As PaintEventArgs)
        If m_Drawing = True And square_click = True Then
            Dim penselect As New Pen(Color.Gray, 1)
            penselect.DashStyle = Drawing2D.DashStyle.Dash
            e.Graphics.DrawRectangle(penselect, selection)
        End If
    End Sub
    ''' <summary>
    ''' Cross-section view: the outline from coord (metres, y up, top vertex at the origin as on
    ''' the OUTPUT sheet) with its vertex numbers, the centroid and the area. Unzoomed the section
    ''' spans half the picture; the zoom then draws (pixel - crop) * magnifier.
    ''' </summary>
    Sub Sectionshow()
        Dim bm As New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Dim gr As Graphics = Graphics.FromImage(bm)
        gr.FillRectangle(New SolidBrush(backgroundcolor), 0, 0, PictureBox1.Width, PictureBox1.Height)
        Dim i As Integer
        Dim toscreen = section_to_screen()

        ' One polygon through every point: with a void, its bridge edge is drawn too, and the
        ' alternate fill leaves the void empty.
        Dim pts(coord(0, 0) - 1) As PointF
        For i = 1 To coord(0, 0)
            pts(i - 1) = toscreen(coord(i, 1), coord(i, 2))
        Next
        gr.FillPolygon(Brushes.LightGray, pts)
        gr.DrawPolygon(penoutline, pts)
        drawFormat.Alignment = StringAlignment.Near
        drawFormat.LineAlignment = StringAlignment.Far
        For i = 1 To coord(0, 0) - 1
            gr.DrawEllipse(pennode, pts(i - 1).X - 2, pts(i - 1).Y - 2, 4, 4)
            gr.DrawString(i, fontnode, Brushes.DarkBlue, pts(i - 1), drawFormat)
        Next

        Dim area, cgx, cgy As Double
        area = concrete_cg_for_show(0)
        cgx = concrete_cg_for_show(1)
        cgy = concrete_cg_for_show(2)
        Dim cg As PointF = toscreen(cgx, cgy)
        gr.DrawLine(pencross, cg.X - 6, cg.Y, cg.X + 6, cg.Y)
        gr.DrawLine(pencross, cg.X, cg.Y - 6, cg.X, cg.Y + 6)

        drawFormat.LineAlignment = StringAlignment.Near
        gr.DrawString("Cross-Section", fontstringmain, Brushes.Black, 10, 10, drawFormat)
        gr.DrawString("Area : " & Format(area, "0.000") & " m²", fontstring, Brushes.Black, 10, 40, drawFormat)
        gr.DrawString("Centroid : (" & Format(cgx * 1000, "0") & ", " & Format(cgy * 1000, "0") & ") mm", fontstring, Brushes.Black, 10, 60, drawFormat)
        gr.Dispose()
        Dim oldimage As Image = PictureBox1.Image
        PictureBox1.Image = bm
        If oldimage IsNot Nothing Then oldimage.Dispose()
        old_modifier = overall_magnifier
        prevent_scrolling = False
    End Sub
    ''' <summary>
    ''' Base pressure view of case casenotoshow: the outline, the neutral axis and the pressure at
    ''' each vertex, with the loads and results. In the case's rotated frame the height of (x, y)
    ''' is x·sinθ + y·cosθ and NA is measured down from the highest vertex, so the axis is the line
    ''' of height max + NA. NA below -1000 is uniform pressure: no axis.
    ''' </summary>
    Sub Base_pressure_checkforcaseno_display()
        Dim bm As New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Dim gr As Graphics = Graphics.FromImage(bm)
        gr.FillRectangle(New SolidBrush(backgroundcolor), 0, 0, PictureBox1.Width, PictureBox1.Height)
        Dim c As Integer = casenotoshow
        Dim i As Integer
        Dim toscreen = section_to_screen()

        Dim pts(coord(0, 0) - 1) As PointF
        For i = 1 To coord(0, 0)
            pts(i - 1) = toscreen(coord(i, 1), coord(i, 2))
        Next
        gr.FillPolygon(Brushes.LightGray, pts)
        gr.DrawPolygon(penoutline, pts)

        Dim th As Double = Resulttheta(c) * phi / 180
        Dim hmax, umin, umax, v As Double
        hmax = -1.0E+20 : umin = 1.0E+20 : umax = -1.0E+20
        For i = 1 To coord(0, 0)
            hmax = Math.Max(coord(i, 1) * Math.Sin(th) + coord(i, 2) * Math.Cos(th), hmax)
            umin = Math.Min(coord(i, 1) * Math.Cos(th) - coord(i, 2) * Math.Sin(th), umin)
            umax = Math.Max(coord(i, 1) * Math.Cos(th) - coord(i, 2) * Math.Sin(th), umax)
        Next
        drawFormat.Alignment = StringAlignment.Near
        drawFormat.LineAlignment = StringAlignment.Far
        If NAresult(c) >= -1000 Then
            ' The axis runs a fifth of the section's width past it at both ends; (u, v) goes back
            ' to (x, y) by the inverse rotation.
            v = hmax + NAresult(c)
            Dim du As Double = (umax - umin) * 0.2
            umin = umin - du
            umax = umax + du
            Dim na1 As PointF = toscreen(umin * Math.Cos(th) + v * Math.Sin(th), -umin * Math.Sin(th) + v * Math.Cos(th))
            Dim na2 As PointF = toscreen(umax * Math.Cos(th) + v * Math.Sin(th), -umax * Math.Sin(th) + v * Math.Cos(th))
            gr.DrawLine(penNA, na1, na2)
            gr.DrawString("N.A.", fontnode, Brushes.Red, na2, drawFormat)
        End If

        Dim maxpressure As Double = 0
        For i = 1 To coord(0, 0) - 1
            maxpressure = Math.Max(ResultSigmaC(c, i), maxpressure)
            gr.DrawEllipse(pennode, pts(i - 1).X - 2, pts(i - 1).Y - 2, 4, 4)
            gr.DrawString(i & " : " & Format(ResultSigmaC(c, i), "0.000"), fontnode, Brushes.DarkBlue, pts(i - 1), drawFormat)
        Next

        Dim naText As String = "-"
        If NAresult(c) >= -1000 Then naText = Format(Math.Abs(NAresult(c)), "0.000") & " m"
        drawFormat.LineAlignment = StringAlignment.Near
        gr.DrawString("Base Pressure : Case No " & c, fontstringmain, Brushes.Black, 10, 10, drawFormat)
        gr.DrawString("P : " & Pcase(c, 1) & " kN,  ML : " & MLcase(c, 1) & " kNm,  MT : " & MTcase(c, 1) & " kNm", fontstring, Brushes.Black, 10, 40, drawFormat)
        gr.DrawString("NA : " & naText & ",  Theta : " & Format(Resulttheta(c), "0.00") & "°,  Contact Area : " & Format(Concrete_area_out(c), "0.000") & " m²", fontstring, Brushes.Black, 10, 60, drawFormat)
        gr.DrawString("Max Pressure : " & Format(maxpressure, "0.000") & " N/mm²  (at each vertex, No : pressure)", fontstring, Brushes.Black, 10, 80, drawFormat)
        gr.Dispose()
        Dim oldimage As Image = PictureBox1.Image
        PictureBox1.Image = bm
        If oldimage IsNot Nothing Then oldimage.Dispose()
        old_modifier = overall_magnifier
        prevent_scrolling = False
    End Sub
    ''' <summary>
    ''' Zoom state of a view, as BIAX keeps it. A click without a box leaves the zoom as it was.
    ''' After a mouse handler (scrolling) focus_point is the middle of the view in unzoomed pixels:
    ''' the crop is taken from it and it is handed back divided by the zoom, as the handlers read it.
    ''' </summary>
    ''' <summary>
    ''' Picture pixels of a point of coord (metres): unzoomed the section spans half the picture,
    ''' about its middle; the zoom state then applies.
    ''' </summary>
    Function section_to_screen() As Func(Of Double, Double, PointF)
        Hpic = PictureBox1.Height
        Bpic = PictureBox1.Width
        Dim xmin, xmax, ymin, ymax As Double
        xmin = coord(1, 1) : xmax = coord(1, 1) : ymin = coord(1, 2) : ymax = coord(1, 2)
        For i As Integer = 1 To coord(0, 0)
            xmin = Math.Min(coord(i, 1), xmin)
            xmax = Math.Max(coord(i, 1), xmax)
            ymin = Math.Min(coord(i, 2), ymin)
            ymax = Math.Max(coord(i, 2), ymax)
        Next
        ' Pixels per metre unzoomed.
        Dim fit As Double = Math.Min(Bpic * 0.5 / (xmax - xmin), Hpic * 0.5 / (ymax - ymin))
        zoom_state()
        Return Function(x As Double, y As Double) New PointF(
            (Bpic * 0.5 + (x - (xmin + xmax) / 2) * fit - crop_X) * magnifier,
            (Hpic * 0.5 - (y - (ymin + ymax) / 2) * fit - crop_Y) * magnifier)
    End Function
    Sub zoom_state()
        If overall_magnifier <= -1 Then overall_magnifier = old_modifier
        If scrolling = True Then
            crop_X = focus_point.X - Bpic * 0.5 * (overall_magnifier + 1)
            crop_Y = focus_point.Y - Hpic * 0.5 * (overall_magnifier + 1)
            focus_point.X = focus_point.X / (overall_magnifier + 1)
            focus_point.Y = focus_point.Y / (overall_magnifier + 1)
            scrolling = False
        End If
        magnifier = 1 / (overall_magnifier + 1)
    End Sub
End Class
