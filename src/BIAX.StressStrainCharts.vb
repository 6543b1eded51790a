' Draws the material stress-strain charts into PictureBox1 and turns mouse gestures on that box
' into zoom and pan settings. Each chart method copies count-prefixed strain and stress arrays
' into a local table and sizes the axes from the data plus 20 percent. It then draws the curve,
' ticks, labels and title into an off-screen bitmap and swaps that bitmap in as the box's image.
' The mouse handlers share m_PanStartPoint, selection, m_Drawing, focus_point, old_focus_point,
' crop_width, crop_height and overall_magnifier: a press records the start, a move updates the
' rubber band, and a release or wheel turn becomes a new focus and magnification before
' refreshBIAX runs. A right double-click and Button2 both restore the unzoomed state through
' reset_scrolling.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Drawing.Graphics
Imports System.Drawing.Color
Imports System.Math

Partial Public Class BIAX
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Plots the concrete curve in strainconc and stressconc as a polyline on axes that start at
    ''' zero. In both arrays element 0 holds the point count and elements 1 to count hold the
    ''' points. Everything is drawn into a new bitmap the size of PictureBox1, which becomes the
    ''' box's image at the end, so the chart stays through repaints. At least one point is needed,
    ''' because the last strain is read at index nc-1.
    ''' </summary>
    Public Sub stress_strain_curve_concrete_display()

        ' / ________________ Initial setups_______________________\
        If g IsNot Nothing Then g.Dispose()
        g = PictureBox1.CreateGraphics()
        Dim iplotmin, iplotmax, iplotymin, j, k As Integer
        Dim ichosen As String
        Dim ymin As Single = 1000000000
        Dim ymax As Single = -1000000000
        Dim bitmp = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Dim g2 = Graphics.FromImage(bitmp)
        Dim brush As SolidBrush
        brush = New SolidBrush(backgroundcolor)
        g2.FillRectangle(brush, 0, 0, PictureBox1.Width, PictureBox1.Height)
        Dim istep(4) As Integer
        Dim xscale As Double
        Dim yscale As Double

        ' Hpic and Bpic are form fields updated here because the axis title positions below are
        ' computed from them.
        Hpic = PictureBox1.Height
        Bpic = PictureBox1.Width

        Dim stressenv(,) As Double
        ichosen = curve_select
        ' The stress array is read at the same indices as the strain array, so both must hold at
        ' least nc+1 elements. Column 2 of stressenv takes the strain (x) and column 1 the stress
        ' (y); column 0 is not written.
        Dim nc As Integer = strainconc(0)
        ReDim stressenv(nc, 2)
        For i = 0 To nc - 1
            stressenv(i, 2) = strainconc(i + 1)
            stressenv(i, 1) = stressconc(i + 1)
            ymax = Math.Max(ymax, stressenv(i, 1))
        Next

        ' The x axis runs to the last strain of the curve and the y axis to its highest stress,
        ' which a curve falling past its peak holds before its last point.
        Dim xmax As Single = stressenv(nc - 1, 2)
        ymin = 0

        ' Despite its name, iplotmin is the right end of the x axis: the last strain plus 20
        ' percent, truncated to an integer. iplotmax is the top of the y axis, the peak stress
        ' plus 20 percent truncated the same way, since ymin is 0. A last strain of 3.5 and a peak
        ' of 30 give axes ending at 4 and 36.
        iplotmin = Truncate(xmax * 1.2 / 1) * 1
        iplotmax = Truncate((ymax + (ymax - ymin) * 0.2) / 1) * 1
        iplotymin = 0

        Dim x As Integer
        Dim xlab As Integer
        Dim y As Integer
        Dim ylab As Integer
        Dim ii As Integer
        ' / ________________ Drawing the box_______________________\
        ' has a border to avoid weird edge artefacts
        Dim bounding_box_point1 As New Point
        ' The left and top edges of the plot area sit at 15 and 5 percent of the box, but never
        ' more than 100 pixels in. The bottom and right edges sit at 90 percent, but never less
        ' than 100 pixels from the far side. For an 800 by 600 box the area spans x 100 to 720 and
        ' y 30 to 540.
        bounding_box_point1.X = Math.Min(Bpic * 0.15, 100)
        bounding_box_point1.Y = Math.Min(Hpic * 0.05, 100)
        Dim bounding_box_point2 As New Point
        bounding_box_point2.X = bounding_box_point1.X
        bounding_box_point2.Y = Math.Max(Hpic * 0.9, Hpic - 100)
        g2.DrawLine(pen1, bounding_box_point1, bounding_box_point2)

        ' zero_point_X_Y is the origin at the lower left corner, and every tick and curve point is
        ' measured from it.
        Dim zero_point_X_Y As New Point
        zero_point_X_Y.X = bounding_box_point1.X
        zero_point_X_Y.Y = bounding_box_point2.Y

        Dim bounding_box_point4 As New Point
        bounding_box_point4.X = Math.Max(Bpic * 0.9, Bpic - 100)
        bounding_box_point4.Y = zero_point_X_Y.Y
        g2.DrawLine(pen1, zero_point_X_Y, bounding_box_point4)

        ' Each pass joins point k to point k+1, so nc points give nc-1 segments. Strain maps
        ' linearly from 0..iplotmin onto the area's width and stress from 0..iplotmax onto its
        ' height, subtracted because screen y grows downward. In the 800 by 600 example with
        ' iplotmin 4, a strain of 2 lands at x = 100 + 620/4*2 = 410. The Double results are
        ' rounded when stored into the integer Point fields.
        For k = 0 To nc - 2
            Dim coord_start As New Point
            coord_start.X = bounding_box_point1.X + ((bounding_box_point4.X - bounding_box_point1.X) / iplotmin * stressenv(k, 2))
            coord_start.Y = zero_point_X_Y.Y - ((bounding_box_point2.Y - bounding_box_point1.Y) / (Math.Abs(iplotymin) + Math.Abs(iplotmax)) * stressenv(k, 1))

            Dim coord_end As New Point
            coord_end.X = bounding_box_point1.X + ((bounding_box_point4.X - bounding_box_point1.X) / iplotmin * stressenv(k + 1, 2))
            coord_end.Y = zero_point_X_Y.Y - ((bounding_box_point2.Y - bounding_box_point1.Y) / (Math.Abs(iplotymin) + Math.Abs(iplotmax)) * stressenv(k + 1, 1))

            g2.DrawLine(pencross, coord_start, coord_end)
        Next

        ' / ________________ x axis________________\

        drawFormat.Alignment = StringAlignment.Center
        ' drawFormat is a shared field, so each block sets its alignment before drawing. Centered,
        ' top-aligned text hangs each x label just below its tick. The origin "0" is drawn without
        ' the format.
        drawFormat.LineAlignment = StringAlignment.Near
        g2.DrawString("0", fontstring, Brushes.Black, CType(zero_point_X_Y, PointF))
        ' Tick spacing is floor(iplotmin / 7) + 1, with up to six ticks drawn below the axis end.
        ' For iplotmin 4 the step is 1, so the ticks run to 3.
        x = Truncate(iplotmin / 7 / 1) * 1 + 1
        Dim coord_div_point As New Point
        Dim coord_txt_point As New Point
        ' The tick at the right end and its iplotmin label are drawn first, so the axis end is
        ' labeled even when no intermediate tick fits.
        coord_div_point.X = bounding_box_point4.X
        coord_div_point.Y = zero_point_X_Y.Y
        coord_txt_point.X = coord_div_point.X
        coord_txt_point.Y = zero_point_X_Y.Y + 10
        g2.DrawLine(pen1, coord_div_point, coord_txt_point)
        g2.DrawString(iplotmin, fontstring, Brushes.Black, CType(coord_txt_point, PointF), drawFormat)


        ' Automated loop to display the x values and the division lines
        For ii = 1 To 6
            ' Ticks stop at the first multiple that reaches iplotmin, so no tick lands on the end
            ' label. For iplotmin 24 the step is 4, and labels 4 to 20 appear before the sixth
            ' multiple, 24, ends the loop.
            xlab = x * ii
            If xlab >= iplotmin Then Exit For
            coord_div_point.X = bounding_box_point1.X + ((bounding_box_point4.X - bounding_box_point1.X) / iplotmin * xlab)
            coord_div_point.Y = zero_point_X_Y.Y
            coord_txt_point.X = coord_div_point.X
            coord_txt_point.Y = zero_point_X_Y.Y + 10
            g2.DrawLine(pen1, coord_div_point, coord_txt_point)

            g2.DrawString(xlab, fontstring, Brushes.Black, CType(coord_txt_point, PointF), drawFormat)
        Next ii

        ' The axis line is redrawn from the last tick back to the origin.
        g2.DrawLine(pen1, coord_div_point, zero_point_X_Y)

        ' / ________________ y axis________________\

        drawFormat.Alignment = StringAlignment.Far
        ' Right-aligned, vertically centered text makes each y label end at the left tip of its
        ' tick.
        drawFormat.LineAlignment = StringAlignment.Center
        ' The step is floor(iplotmax / 12) + 1 with up to eleven ticks below the axis top. For
        ' iplotmax 36 the step is 4 and the labels reach 32.
        y = Truncate(iplotmax / 12 / 1) * 1 + 1

        ' Ticks use the scale (top - bottom) / iplotmax, the same one the curve uses, because
        ' iplotymin is 0 and so |iplotymin| + |iplotmax| equals iplotmax. With iplotmax 36 on the
        ' 30-to-540 area, the label 32 sits at 540 - 510/36*32, which rounds to 87.
        For ii = 1 To 11
            ylab = y * ii
            If ylab >= iplotmax Then Exit For
            coord_div_point.X = zero_point_X_Y.X
            coord_div_point.Y = zero_point_X_Y.Y + ((bounding_box_point1.Y - zero_point_X_Y.Y) / iplotmax * ylab)
            coord_txt_point.X = coord_div_point.X - 10
            coord_txt_point.Y = coord_div_point.Y

            g2.DrawLine(pen1, coord_div_point, coord_txt_point)
            g2.DrawString(ylab, fontstring, Brushes.Black, CType(coord_txt_point, PointF), drawFormat)
        Next ii


        ' The top of the y axis gets its own tick labeled iplotmax, matching the end tick on the x
        ' axis.
        coord_div_point.X = bounding_box_point1.X
        coord_div_point.Y = bounding_box_point1.Y
        coord_txt_point.X = bounding_box_point1.X - 10
        coord_txt_point.Y = bounding_box_point1.Y

        g2.DrawLine(pen1, coord_div_point, coord_txt_point)
        g2.DrawString(iplotmax, fontstring, Brushes.Black, CType(coord_txt_point, PointF), drawFormat)

        For ii = -1 * y To iplotymin Step -1 * y
            coord_div_point.X = zero_point_X_Y.X
            coord_div_point.Y = zero_point_X_Y.Y + ((bounding_box_point1.Y - zero_point_X_Y.Y) / iplotmax * ii)
            coord_txt_point.X = coord_div_point.X - 10
            coord_txt_point.Y = coord_div_point.Y

            g2.DrawLine(pen1, coord_div_point, coord_txt_point)
            g2.DrawString(ii, fontstring, Brushes.Black, CType(coord_txt_point, PointF), drawFormat)
        Next ii

        ' A last tick at the origin carries the iplotymin label, 0, on the y axis side.
        coord_div_point.X = bounding_box_point2.X
        coord_div_point.Y = bounding_box_point2.Y
        coord_txt_point.X = bounding_box_point2.X - 10
        coord_txt_point.Y = bounding_box_point2.Y

        g2.DrawLine(pen1, coord_div_point, coord_txt_point)

        g2.DrawString(iplotymin, fontstring, Brushes.Black, CType(coord_txt_point, PointF), drawFormat)

        '###################################################################################################
        ' /________________Vertical labels_______________\
        Dim xa_start As Integer
        ' xa_start is the left edge of the plot area, used to keep the rotated stress title clear
        ' of the y labels.
        xa_start = bounding_box_point1.X

        ' After RotateTransform(-90), a world point (X, Y) shows on screen at (Y, -X). So X =
        ' -Hpic/2 centers the text vertically, and Y becomes its screen x: 60 pixels left of the
        ' axis, but never less than 40.
        g2.RotateTransform(-90)
        coord_txt_point.Y = Math.Max(40, xa_start - 60)
        coord_txt_point.X = -1 * Hpic / 2
        drawFormat.Alignment = StringAlignment.Center
        g2.DrawString("Stress (in MPa)", fontstringmain, Brushes.Black, CType(coord_txt_point, PointF), drawFormat)

        ' /________________Horizontal labels_______________\


        drawFormat.Alignment = StringAlignment.Far
        ' RotateTransform(90) cancels the earlier rotation, so the remaining text is placed in
        ' plain screen coordinates. Far alignment makes the strain label end at the horizontal
        ' center of the box. Its y is 40 below the axis, but at least 10 above the bottom edge.
        g2.RotateTransform(90)
        coord_txt_point.X = Bpic / 2
        coord_txt_point.Y = Math.Min(zero_point_X_Y.Y + 40, Hpic - 10)
        g2.DrawString("Strain x 10ˉ³", fontstringmain, Brushes.Black, CType(coord_txt_point, PointF), drawFormat)


        ' /________________Title_______________\

        bounding_box_point1.X = bounding_box_point4.X
        bounding_box_point1.Y = bounding_box_point1.Y
        ' bounding_box_point1 has just moved to the right edge of the plot area. With Far and
        ' Center still in drawFormat, the title ends at that corner and is centered on the top
        ' line.
        g2.DrawString("Concrete Stress Strain Curve", fontstringmain, Brushes.Black, CType(bounding_box_point1, PointF), drawFormat)


        ' The new bitmap is assigned before the old image is disposed, so the box never holds a
        ' disposed image. The brush and g2 belong to this call and are released last.
        Dim oldimage As Image = PictureBox1.Image
        PictureBox1.Image = bitmp
        If oldimage IsNot Nothing Then oldimage.Dispose()
        brush.Dispose()
        g2.Dispose()
    End Sub
    ''' <summary>
    ''' Plots the steel tension and compression curves on one shared pair of axes, with the same
    ''' layout and drawing steps as the concrete chart. Both sets come from count-prefixed arrays.
    ''' </summary>
    Public Sub stress_strain_curve_steel_display()

        ' / ________________ Initial setups_______________________\
        If g IsNot Nothing Then g.Dispose()
        g = PictureBox1.CreateGraphics()
        Dim ichosen, iplotmin, iplotmax, iplotymin, j, k As Integer
        Dim ymin As Single = 1000000000
        Dim ymax As Single = -1000000000
        Dim bitmp = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Dim g2 = Graphics.FromImage(bitmp)
        Dim brush As SolidBrush
        brush = New SolidBrush(backgroundcolor)
        g2.FillRectangle(brush, 0, 0, PictureBox1.Width, PictureBox1.Height)
        Dim istep(4) As Integer
        Dim xscale As Double
        Dim yscale As Double

        Hpic = PictureBox1.Height
        Bpic = PictureBox1.Width

        Dim stressenv_tens(,), stressenv_comp(,) As Double
        ' The count is read only from straintensteel(0), so the compression arrays must hold at
        ' least as many points as the tension arrays.
        Dim nc As Integer = straintensteel(0)
        ReDim stressenv_tens(nc, 2)
        ReDim stressenv_comp(nc, 2)
        For i = 0 To nc - 1
            stressenv_tens(i, 2) = straintensteel(i + 1)
            stressenv_tens(i, 1) = stresstensteel(i + 1)
        Next
        For i = 0 To nc - 1
            stressenv_comp(i, 2) = straincompsteel(i + 1)
            stressenv_comp(i, 1) = stresscompsteel(i + 1)
        Next

        ' Here the axis extents come from the last points only: the larger final strain and the
        ' larger final stress of the two curves. The y axis therefore fits the final stresses, not
        ' the peaks.
        Dim xmax As Single = Math.Max(stressenv_tens(nc - 1, 2), stressenv_comp(nc - 1, 2))
        ymax = Math.Max(stressenv_tens(nc - 1, 1), stressenv_comp(nc - 1, 1))
        ymin = 0

        iplotmin = Truncate(xmax * 1.2 / 1) * 1
        iplotmax = Truncate((ymax + (ymax - ymin) * 0.2) / 1) * 1
        iplotymin = 0

        Dim x As Integer
        Dim xlab As Integer
        Dim y As Integer
        Dim ylab As Integer
        Dim ii As Integer
        ' / ________________ Drawing the box_______________________\
        ' has a border to avoid weird edge artefacts
        Dim bounding_box_point1 As New Point
        bounding_box_point1.X = Math.Min(Bpic * 0.15, 100)
        bounding_box_point1.Y = Math.Min(Hpic * 0.05, 100)
        Dim bounding_box_point2 As New Point
        bounding_box_point2.X = bounding_box_point1.X
        bounding_box_point2.Y = Math.Max(Hpic * 0.9, Hpic - 100)
        g2.DrawLine(pen1, bounding_box_point1, bounding_box_point2)

        Dim zero_point_X_Y As New Point
        zero_point_X_Y.X = bounding_box_point1.X
        zero_point_X_Y.Y = bounding_box_point2.Y

        Dim bounding_box_point4 As New Point
        bounding_box_point4.X = Math.Max(Bpic * 0.9, Bpic - 100)
        bounding_box_point4.Y = zero_point_X_Y.Y
        g2.DrawLine(pen1, zero_point_X_Y, bounding_box_point4)

        ' Each pass draws a compression segment with pencross_comp and then the tension segment
        ' with the same index with pencross, reusing coord_start and coord_end. Both curves use
        ' the same scales.
        For k = 0 To nc - 2
            Dim coord_start As New Point
            coord_start.X = bounding_box_point1.X + ((bounding_box_point4.X - bounding_box_point1.X) / iplotmin * stressenv_comp(k, 2))
            coord_start.Y = zero_point_X_Y.Y - ((bounding_box_point2.Y - bounding_box_point1.Y) / (Math.Abs(iplotymin) + Math.Abs(iplotmax)) * stressenv_comp(k, 1))

            Dim coord_end As New Point
            coord_end.X = bounding_box_point1.X + ((bounding_box_point4.X - bounding_box_point1.X) / iplotmin * stressenv_comp(k + 1, 2))
            coord_end.Y = zero_point_X_Y.Y - ((bounding_box_point2.Y - bounding_box_point1.Y) / (Math.Abs(iplotymin) + Math.Abs(iplotmax)) * stressenv_comp(k + 1, 1))

            g2.DrawLine(pencross_comp, coord_start, coord_end)

            coord_start.X = bounding_box_point1.X + ((bounding_box_point4.X - bounding_box_point1.X) / iplotmin * stressenv_tens(k, 2))
            coord_start.Y = zero_point_X_Y.Y - ((bounding_box_point2.Y - bounding_box_point1.Y) / (Math.Abs(iplotymin) + Math.Abs(iplotmax)) * stressenv_tens(k, 1))

            coord_end.X = bounding_box_point1.X + ((bounding_box_point4.X - bounding_box_point1.X) / iplotmin * stressenv_tens(k + 1, 2))
            coord_end.Y = zero_point_X_Y.Y - ((bounding_box_point2.Y - bounding_box_point1.Y) / (Math.Abs(iplotymin) + Math.Abs(iplotmax)) * stressenv_tens(k + 1, 1))

            g2.DrawLine(pencross, coord_start, coord_end)
        Next

        ' / ________________ x axis________________\

        drawFormat.Alignment = StringAlignment.Center
        drawFormat.LineAlignment = StringAlignment.Near
        g2.DrawString("0", fontstring, Brushes.Black, CType(zero_point_X_Y, PointF))
        ' Tick steps and stopping rules match the concrete chart: floor(iplotmin/7)+1 along x with
        ' up to six ticks, and floor(iplotmax/12)+1 along y with up to eleven.
        x = Truncate(iplotmin / 7 / 1) * 1 + 1
        Dim coord_div_point As New Point
        Dim coord_txt_point As New Point
        coord_div_point.X = bounding_box_point4.X
        coord_div_point.Y = zero_point_X_Y.Y
        coord_txt_point.X = coord_div_point.X
        coord_txt_point.Y = zero_point_X_Y.Y + 10
        g2.DrawLine(pen1, coord_div_point, coord_txt_point)
        g2.DrawString(iplotmin, fontstring, Brushes.Black, CType(coord_txt_point, PointF), drawFormat)


        ' Automated loop to display the x values and the division lines
        For ii = 1 To 6
            xlab = x * ii
            If xlab >= iplotmin Then Exit For
            coord_div_point.X = bounding_box_point1.X + ((bounding_box_point4.X - bounding_box_point1.X) / iplotmin * xlab)
            coord_div_point.Y = zero_point_X_Y.Y
            coord_txt_point.X = coord_div_point.X
            coord_txt_point.Y = zero_point_X_Y.Y + 10
            g2.DrawLine(pen1, coord_div_point, coord_txt_point)

            g2.DrawString(xlab, fontstring, Brushes.Black, CType(coord_txt_point, PointF), drawFormat)
        Next ii

        g2.DrawLine(pen1, coord_div_point, zero_point_X_Y)

        ' / ________________ y axis________________\

        drawFormat.Alignment = StringAlignment.Far
        drawFormat.LineAlignment = StringAlignment.Center
        y = Truncate(iplotmax / 12 / 1) * 1 + 1

        For ii = 1 To 11
            ylab = y * ii
            If ylab >= iplotmax Then Exit For
            coord_div_point.X = zero_point_X_Y.X
            coord_div_point.Y = zero_point_X_Y.Y + ((bounding_box_point1.Y - zero_point_X_Y.Y) / iplotmax * ylab)
            coord_txt_point.X = coord_div_point.X - 10
            coord_txt_point.Y = coord_div_point.Y

            g2.DrawLine(pen1, coord_div_point, coord_txt_point)
            g2.DrawString(ylab, fontstring, Brushes.Black, CType(coord_txt_point, PointF), drawFormat)
        Next ii


        coord_div_point.X = bounding_box_point1.X
        coord_div_point.Y = bounding_box_point1.Y
        coord_txt_point.X = bounding_box_point1.X - 10
        coord_txt_point.Y = bounding_box_point1.Y

        g2.DrawLine(pen1, coord_div_point, coord_txt_point)
        g2.DrawString(iplotmax, fontstring, Brushes.Black, CType(coord_txt_point, PointF), drawFormat)

        For ii = -1 * y To iplotymin Step -1 * y
            coord_div_point.X = zero_point_X_Y.X
            coord_div_point.Y = zero_point_X_Y.Y + ((bounding_box_point1.Y - zero_point_X_Y.Y) / iplotmax * ii)
            coord_txt_point.X = coord_div_point.X - 10
            coord_txt_point.Y = coord_div_point.Y

            g2.DrawLine(pen1, coord_div_point, coord_txt_point)
            g2.DrawString(ii, fontstring, Brushes.Black, CType(coord_txt_point, PointF), drawFormat)
        Next ii

        coord_div_point.X = bounding_box_point2.X
        coord_div_point.Y = bounding_box_point2.Y
        coord_txt_point.X = bounding_box_point2.X - 10
        coord_txt_point.Y = bounding_box_point2.Y

        g2.DrawLine(pen1, coord_div_point, coord_txt_point)

        g2.DrawString(iplotymin, fontstring, Brushes.Black, CType(coord_txt_point, PointF), drawFormat)

        '###################################################################################################
        ' /________________Vertical labels_______________\
        Dim xa_start As Integer
        xa_start = bounding_box_point1.X

        ' The same rotation as in the concrete chart draws the stress title reading upward along
        ' the left side.
        g2.RotateTransform(-90)
        coord_txt_point.Y = Math.Max(40, xa_start - 60)
        coord_txt_point.X = -1 * Hpic / 2
        drawFormat.Alignment = StringAlignment.Center
        g2.DrawString("Stress (in MPa)", fontstringmain, Brushes.Black, CType(coord_txt_point, PointF), drawFormat)

        ' /________________Horizontal labels_______________\


        drawFormat.Alignment = StringAlignment.Far
        g2.RotateTransform(90)
        coord_txt_point.X = Bpic / 2
        coord_txt_point.Y = Math.Min(zero_point_X_Y.Y + 40, Hpic - 10)
        g2.DrawString("Strain x 10ˉ³", fontstringmain, Brushes.Black, CType(coord_txt_point, PointF), drawFormat)


        ' /________________Title_______________\

        bounding_box_point1.X = bounding_box_point4.X
        bounding_box_point1.Y = bounding_box_point1.Y
        g2.DrawString("Reinf. Steel Stress Strain Curve", fontstringmain, Brushes.Black, CType(bounding_box_point1, PointF), drawFormat)


        Dim oldimage As Image = PictureBox1.Image
        PictureBox1.Image = bitmp
        If oldimage IsNot Nothing Then oldimage.Dispose()
        brush.Dispose()
        g2.Dispose()
    End Sub

    ''' <summary>
    ''' A right double-click drops all zoom and pan state and redraws the initial view.
    ''' </summary>
    Private Sub PictureBox1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseDoubleClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            reset_scrolling()
            refreshBIAX()
        End If
    End Sub

    ''' <summary>
    ''' A left or middle press starts a drag: it stores the press point, clears the rubber band and
    ''' sets m_Drawing so MouseMove starts tracking. The middle button, which pans on release, also
    ''' shows the four-way cursor. Nothing happens while prevent_scrolling is set.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseDown
        If Not prevent_scrolling Then
            If e.Button = Windows.Forms.MouseButtons.Left Then
                scrolling = True
                initial_display = False
                Me.m_PanStartPoint = e.Location
                Me.selection = New Rectangle
                PictureBox1.Invalidate()
                Me.m_Drawing = True
            End If

            If e.Button = Windows.Forms.MouseButtons.Middle Then
                scrolling = True
                initial_display = False
                PictureBox1.Cursor = Cursors.SizeAll
                Me.m_PanStartPoint = e.Location
                Me.selection = New Rectangle
                PictureBox1.Invalidate()
                Me.m_Drawing = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Taking focus on entry lets the picture box receive MouseWheel events, which Windows Forms
    ''' sends to the focused control. Leaving hands focus back to Button2.
    ''' </summary>
    Private Sub PictureBox1_MouseEnter(sender As Object, e As EventArgs) Handles PictureBox1.MouseEnter
        PictureBox1.Focus()
        If Not prevent_scrolling Then
            PictureBox1.Cursor = Cursors.Cross
        End If
    End Sub

    Private Sub PictureBox1_MouseLeave(sender As Object, e As EventArgs) Handles PictureBox1.MouseLeave
        Button2.Focus()
    End Sub

    ''' <summary>
    ''' While the left button is held after a press, the rubber band follows the cursor.
    ''' square_click keeps it as a rectangle in selection, and line_click as a two-point line in
    ''' points. Invalidate then makes the box repaint.
    ''' </summary>
    Private Sub PictureBox1_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseMove
        If Not prevent_scrolling Then
            If e.Button = Windows.Forms.MouseButtons.Left Then
                scrolling = True
                initial_display = False
                If Me.m_Drawing Then
                    If square_click Then
                        Me.selection = Me.RectangleFromPoints(Me.m_PanStartPoint, e.Location)
                    ElseIf line_click Then
                        points = Me.LineFromPoints(Me.m_PanStartPoint, e.Location)
                    End If
                    PictureBox1.Invalidate()
                End If
            End If

        End If
    End Sub
    ''' <summary>
    ''' Returns the drag as a two-point line whose first point takes the smaller x and smaller y of
    ''' both ends, while the second stays the raw end point. For p1 (50, 80) and p2 (30, 100) it
    ''' returns (30, 80) and (30, 100). It also draws that line in white straight onto the control
    ''' surface.
    ''' </summary>
    Private Function LineFromPoints(ByVal p1 As Point, ByVal p2 As Point) As Point()
        Dim points(1) As Point
        Dim x, y As Integer
        Dim g As Graphics = PictureBox1.CreateGraphics()

        If p1.X <= p2.X Then
            x = p1.X
        Else
            x = p2.X
        End If

        If p1.Y <= p2.Y Then
            y = p1.Y
        Else
            y = p2.Y
        End If

        p1 = New Point(x, y)
        points(0) = p1
        points(1) = p2
        g.DrawLine(New Pen(Color.White), p1, p2)
        Return points
    End Function


    ''' <summary>
    ''' Builds a rectangle with a non-negative size from two corners in any order, so dragging up or
    ''' left works too. For (50, 80) and (30, 100) it returns x 30, y 80, width 20 and height 20.
    ''' </summary>
    Private Function RectangleFromPoints(ByVal p1 As Point, ByVal p2 As Point) As Rectangle
        Dim x, y As Integer
        If p1.X <= p2.X Then
            x = p1.X
        Else
            x = p2.X
        End If
        If p1.Y <= p2.Y Then
            y = p1.Y
        Else
            y = p2.Y
        End If
        Return New Rectangle(x, y, Math.Abs(p1.X - p2.X), Math.Abs(p1.Y - p2.Y))
    End Function
    ''' <summary>
    ''' Releasing the left button zooms to the dragged box, and releasing the middle button pans by
    ''' the drag distance. Both update focus_point and overall_magnifier, then call refreshBIAX.
    ''' </summary>
    Private Sub PictureBox1_MouseUp(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseUp
        If Not prevent_scrolling Then
            If e.Button = Windows.Forms.MouseButtons.Left Then
                scrolling = True
                initial_display = False
                Me.m_PanEndPoint = e.Location
                Me.m_Drawing = False
                Me.selection = New Rectangle
                crop_width = Math.Abs(m_PanEndPoint.X - m_PanStartPoint.X)
                crop_height = Math.Abs(m_PanEndPoint.Y - m_PanStartPoint.Y)

                ' old_focus_point is the current focus scaled by old_modifier+1. The new focus is
                ' the drag midpoint at that scale, shifted by how far the old focus sat from the
                ' box center. With old_modifier 0 this is midpoint + focus - width/2: in an 800
                ' wide box, a focus of 400 and a midpoint of 500 give 500.
                old_focus_point.X = focus_point.X * (old_modifier + 1)
                old_focus_point.Y = focus_point.Y * (old_modifier + 1)
                focus_point.X = (m_PanStartPoint.X + m_PanEndPoint.X) * 0.5
                focus_point.Y = (m_PanStartPoint.Y + m_PanEndPoint.Y) * 0.5

                focus_point.X = focus_point.X * (old_modifier + 1) + (old_focus_point.X - PictureBox1.Width * (old_modifier + 1) * 0.5)
                focus_point.Y = focus_point.Y * (old_modifier + 1) + (old_focus_point.Y - PictureBox1.Height * (old_modifier + 1) * 0.5)

                ' The magnifier plus one is scaled by the crop fraction on the side where the box
                ' covers more of the picture. From magnifier 0, a 400 by 180 box in an 800 by 600
                ' picture gives fractions 0.5 and 0.3, so the new magnifier is 0.5 - 1 = -0.5. A
                ' click with no drag gives 0 on both sides, so the magnifier becomes -1.
                If crop_width / PictureBox1.Width < crop_height / PictureBox1.Height Then
                    overall_magnifier = (overall_magnifier + 1) * crop_height / PictureBox1.Height - 1
                Else
                    overall_magnifier = (overall_magnifier + 1) * crop_width / PictureBox1.Width - 1
                End If
                refreshBIAX()
            End If

            If e.Button = Windows.Forms.MouseButtons.Middle Then
                scrolling = True
                initial_display = False
                Me.m_PanEndPoint = e.Location
                Me.m_Drawing = False
                Me.selection = New Rectangle
                PictureBox1.Invalidate()

                ' reset to original
                overall_magnifier = overall_magnifier
                ' A pan keeps the scale: the magnifier goes back to old_modifier and the crop
                ' covers the whole picture.
                overall_magnifier = old_modifier
                crop_width = PictureBox1.Width
                crop_height = PictureBox1.Height
                old_focus_point.X = focus_point.X * (old_modifier + 1)
                old_focus_point.Y = focus_point.Y * (old_modifier + 1)
                ' The focus moves against the drag, scaled by old_modifier+1. A drag of 50 pixels
                ' to the right with old_modifier 0 moves the focus 50 pixels left.
                focus_point.X = old_focus_point.X - (m_PanEndPoint.X - m_PanStartPoint.X) * (old_modifier + 1)
                focus_point.Y = old_focus_point.Y - (m_PanEndPoint.Y - m_PanStartPoint.Y) * (old_modifier + 1)
                refreshBIAX()
                ' The cross cursor replaces the four-way cursor set on the press.
                PictureBox1.Cursor = Cursors.Cross
                Me.m_PanEndPoint = e.Location
                Me.m_Drawing = False
                Me.selection = New Rectangle
            End If
        End If
    End Sub

    Private Sub PictureBox1_MouseWheel(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseWheel
        If Not prevent_scrolling Then
            Dim wheelamount As Integer
            ' One wheel notch has a Delta of 120, so a notch with three scroll lines gives 3 and a
            ' reverse notch gives -3. The quotient is rounded when stored as an integer, and a
            ' result of 0 is ignored.
            wheelamount = e.Delta * SystemInformation.MouseWheelScrollLines / 120
            If wheelamount = 0 Then Exit Sub

            scrolling = True
            initial_display = False
            Me.m_PanEndPoint = e.Location
            Me.m_Drawing = False
            Me.selection = New Rectangle
            PictureBox1.Invalidate()

            ' Each unit lowers the magnifier by 0.01 and shrinks the crop to (1 - wheelamount/100)
            ' of the picture. Three units forward cut the view to 97 percent.
            overall_magnifier = overall_magnifier - wheelamount / 100

            crop_width = (1 - wheelamount / 100) * PictureBox1.Width
            crop_height = (1 - wheelamount / 100) * PictureBox1.Height

            old_focus_point.X = focus_point.X * (old_modifier + 1)
            old_focus_point.Y = focus_point.Y * (old_modifier + 1)
            ' The crop window starts at cursor * wheelamount/100, so the cursor keeps its relative
            ' place, and the focus is the window's middle. For an 800 wide box, a cursor at x 600
            ' and a wheelamount of 3, the window is 776 wide starting at 18, so the focus is 388 +
            ' 18 = 406. The same shift by the old focus as in the box zoom follows.
            focus_point.X = 0.5 * crop_width + m_PanEndPoint.X * (1 - (1 - wheelamount / 100))
            focus_point.Y = 0.5 * crop_height + m_PanEndPoint.Y * (1 - (1 - wheelamount / 100))
            focus_point.X = focus_point.X * (old_modifier + 1) + (old_focus_point.X - PictureBox1.Width * (old_modifier + 1) * 0.5)
            focus_point.Y = focus_point.Y * (old_modifier + 1) + (old_focus_point.Y - PictureBox1.Height * (old_modifier + 1) * 0.5)
            refreshBIAX()
        End If
    End Sub

    ''' <summary>
    ''' Restores the unzoomed view: a magnifier and old_modifier of 0 give a scale factor of one,
    ''' and the focus and old_focus_point both sit at the box center. The flags mark the view as the
    ''' initial, unscrolled one again.
    ''' </summary>
    Public Sub reset_scrolling()
        overall_magnifier = 0
        old_modifier = 0
        crop_X = 0
        crop_Y = 0
        focus_point.X = 0.5 * PictureBox1.Width
        focus_point.Y = 0.5 * PictureBox1.Height
        old_focus_point = focus_point
        initial_display = True
        scrolling = False
    End Sub

    ''' <summary>
    ''' Button2 gives the same reset and redraw as a right double-click.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.reset_scrolling()
        refreshBIAX()
    End Sub

End Class
