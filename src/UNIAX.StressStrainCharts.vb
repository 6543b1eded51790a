' Draws uniaxial stress-strain charts for concrete, prestressing steel and reinforcing steel, and
' exports the chart shown in PictureBox1. Each display routine reads a point count from element 0
' of its strain array and the point pairs from elements 1 to that count. It pads the largest
' strain and stress by a margin to get whole-number axis limits. It then maps each point linearly
' into a plot box sized from the picture box and swaps the finished bitmap into PictureBox1. The
' routines share the form's pens, fonts, drawFormat, backgroundcolor, Hpic, Bpic and g fields. The
' button saves whatever image the last display routine left, so one of them must run first.
Imports System.Drawing.Imaging

Partial Public Class UNIAX
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Plots the concrete curve from strainconc and stressconc: element 0 of strainconc holds the
    ''' point count M, and elements 1 to M hold strains matching the stresses at the same index. M
    ''' must be at least 1, because the x limit reads the point at index M-1. With a single point,
    ''' no segment is drawn.
    ''' </summary>
    Public Sub stress_strain_curve_concrete_display()
        If g IsNot Nothing Then g.Dispose()
        g = PictureBox1.CreateGraphics()
        Dim bitmap As Object = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Dim graph As Graphics = Graphics.FromImage(bitmap)
        Dim i As Integer
        ' The whole bitmap is painted with the background colour before anything else, so the
        ' chart never sits on a transparent image.
        Dim backbrush As Object = New SolidBrush(backgroundcolor)
        graph.FillRectangle(backbrush, 0, 0, PictureBox1.Width, PictureBox1.Height)

        Dim points(4) As Integer

        Dim YMAX As Single = -1000000000
        Dim YMIN As Single = 1000000000

        ' Hpic and Bpic are form fields; below they place the axes, the rotated stress title and
        ' the strain title.
        Hpic = PictureBox1.Height
        Bpic = PictureBox1.Width

        Dim style As String
        style = curve_select
        Dim M As Integer = strainconc(0)
        Dim XYline(M, 2) As Double

        ' Copies points 1 to M into rows 0 to M-1, with stress in column 1 and strain in column 2,
        ' and tracks the peak stress for the y limit.
        For i = 0 To M - 1 Step 1
            XYline(i, 2) = strainconc(i + 1)
            XYline(i, 1) = stressconc(i + 1)
            YMAX = Math.Max(YMAX, XYline(i, 1))
        Next

        ' The x axis is sized from the last point, so each curve must end at its largest strain.
        ' The y axis is sized from the highest stress, which a falling curve holds before its end.
        Dim XMAX As Single = XYline(M - 1, 2)


        YMIN = 0
        ' Both limits add 20 percent and truncate to whole units, so a last strain of 3.5 gives
        ' MAXX 4 and a peak stress of 30 gives MAXY 36. MAXX and MAXY are divisors in the scales
        ' below, so the largest strain and the peak stress must each be at least 1/1.2 to keep
        ' them above zero.
        Dim MAXX As Integer = Math.Truncate(XMAX * (1 + 0.2) / 1) * 1
        Dim MAXY As Integer = Math.Truncate((YMAX + (YMAX - YMIN) * 0.2) / 1) * 1

        Dim FORY As Integer
        ' FORY is the lower y limit. It is held at zero, so the y scale spans 0 to MAXY.
        FORY = 0

        '/////////////////// DRAWS X AND Y AXIS //////////////////////////
        Dim PX As Point
        Dim PY As Point
        ' PX is the top of the y axis. The left margin is 15 percent of the width and the top
        ' margin 5 percent of the height, each capped at 100 pixels. PY, the origin, leaves at
        ' least 10 percent of the height below the axis, and PY1.X ends the x axis at least 10
        ' percent from the right edge. A 600 by 400 box gives a plot from (90, 20) down to (540,
        ' 360).
        PX.X = Math.Min(Bpic * 0.15, 100)
        PX.Y = Math.Min(Hpic * 0.05, 100)

        PY.X = PX.X
        PY.Y = Math.Max(Hpic * 0.9, Hpic - 100)
        graph.DrawLine(pen1, PX, PY)

        Dim PX1 As Point
        Dim PY1 As Point

        PX1.X = PX.X
        PX1.Y = PY.Y
        PY1.X = Math.Max(Bpic * 0.9, Bpic - 100)
        PY1.Y = PX1.Y
        graph.DrawLine(pen1, PX1, PY1)

        '/////////// DRAWS LINES ////////////////////////////////////////////////
        Dim point1 As Point
        Dim point2 As Point

        For i = 0 To M - 2 Step 1
            ' Strain maps linearly from 0 to MAXX along the x axis, and stress from 0 to MAXY up
            ' the y axis, with screen y growing downward. With the 600 by 400 box, MAXX 4 and MAXY
            ' 36, the point (2, 18) lands at x 90+450/4*2 = 315 and y 360-340/36*18 = 190.
            point2.X = PX.X + (PY1.X - PX.X) / MAXX * XYline(i, 2)
            point2.Y = PX1.Y - (PY.Y - PX.Y) / (Math.Abs(FORY) + Math.Abs(MAXY)) * XYline(i, 1)
            point1.X = PX.X + (PY1.X - PX.X) / MAXX * XYline(i + 1, 2)
            point1.Y = PX1.Y - (PY.Y - PX.Y) / (Math.Abs(FORY) + Math.Abs(MAXY)) * XYline(i + 1, 1)
            graph.DrawLine(pencross, point2, point1)
        Next
        'TITLING AND NUMBERING X AXIS

        drawFormat.Alignment = StringAlignment.Center
        drawFormat.LineAlignment = StringAlignment.Near

        ' The origin label is drawn without a format, so its top-left corner sits at the origin.
        graph.DrawString("0", fontstring, Brushes.Black, PX1)
        point2.X = PY1.X
        point2.Y = PX1.Y
        point1.X = point2.X
        point1.Y = PX1.Y + 10
        graph.DrawLine(pen1, point2, point1)

        ' The axis end gets a 10-pixel tick below the axis, labelled with MAXX.
        graph.DrawString(MAXX, fontstring, Brushes.Black, point1, drawFormat)

        Dim NUMBOFPOINTSX As Integer
        ' Up to six ticks are spaced at MAXX/7 truncated plus one. For example, MAXX 40 gives 6, so
        ' ticks fall at 6, 12 and so on up to 36, all left of the MAXX label.
        NUMBOFPOINTSX = Math.Truncate(MAXX / 7 / 1) * 1 + 1

        Dim FORPOINTx As Integer

        For i = 1 To 6 Step 1
            FORPOINTx = NUMBOFPOINTSX * i
            ' Stops before a tick would reach MAXX, so no tick overlaps the end label. With MAXX 4
            ' the spacing is 1, and ticks fall at 1, 2 and 3.
            If FORPOINTx >= MAXX Then Exit For
            point2.X = PX.X + (PY1.X - PX.X) / MAXX * FORPOINTx
            point2.Y = PX1.Y
            point1.X = point2.X
            point1.Y = PX1.Y + 10
            graph.DrawLine(pen1, point2, point1)
            graph.DrawString(FORPOINTx, fontstring, Brushes.Black, point1, drawFormat)
        Next
        ' Retraces the axis from the last tick back to the origin. If no tick was drawn, point2
        ' still holds the axis end, so the whole axis is retraced.
        graph.DrawLine(pen1, point2, PX1)


        'TITLING AND NUMBERING Y AXIS
        drawFormat.Alignment = StringAlignment.Far
        ' From here, y labels are right-aligned against the left end of each tick and centered on
        ' it vertically.
        drawFormat.LineAlignment = StringAlignment.Center

        Dim NUMBOFPOINTSY As Integer
        ' Up to eleven ticks are spaced at MAXY/12 truncated plus one. For example, MAXY 240 gives 21,
        ' so ticks fall at 21 to 231.
        NUMBOFPOINTSY = Math.Truncate(MAXY / 12 / 1) * 1 + 1

        Dim FORPOINTy As Integer

        For i = 1 To 11 Step 1
            FORPOINTy = NUMBOFPOINTSY * i
            ' Uses the same cut-off as the x ticks. With MAXY 36 the spacing is 4, giving ticks at
            ' 4 through 32, while 36 is left to the top label.
            If FORPOINTy >= MAXY Then Exit For
            point2.X = PX1.X
            ' PX.Y minus PX1.Y is the negative plot height, so a tick value sits at the same
            ' height as a curve point of that stress.
            point2.Y = PX1.Y + (PX.Y - PX1.Y) / MAXY * FORPOINTy
            point1.X = point2.X - 10
            point1.Y = point2.Y
            graph.DrawLine(pen1, point2, point1)
            graph.DrawString(FORPOINTy, fontstring, Brushes.Black, point1, drawFormat)
        Next


        point2.X = PX.X
        point2.Y = PX.Y
        point1.X = PX.X - 10
        point1.Y = PX.Y
        graph.DrawLine(pen1, point2, point1)
        ' The top of the y axis is where a stress of MAXY plots, so it is labelled MAXY.
        graph.DrawString(MAXY, fontstring, Brushes.Black, point1, drawFormat)


        For i = -1 * NUMBOFPOINTSY To FORY Step -1 * NUMBOFPOINTSY
            point2.X = PX1.X
            point2.Y = PX1.Y + (PX.Y - PX1.Y) / MAXY * i
            point1.X = point2.X - 10
            point1.Y = point2.Y
            graph.DrawLine(pen1, point2, point1)
            graph.DrawString(i, fontstring, Brushes.Black, point1, drawFormat)
        Next


        point2.X = PY.X
        point2.Y = PY.Y
        point1.X = PY.X - 10
        point1.Y = PY.Y
        graph.DrawLine(pen1, point2, point1)
        ' The origin also gets a y tick, labelled with the lower limit FORY.
        graph.DrawString(FORY, fontstring, Brushes.Black, point1, drawFormat)


        Dim tempnumber1 As Integer
        tempnumber1 = PX.X
        ' A -90 degree rotation maps a drawing point (x, y) to the screen point (y, -x). Drawing
        ' at (-Hpic/2, y) therefore puts the vertical stress title halfway down the box, at screen
        ' x equal to PX.X less 60 but at least 40.
        graph.RotateTransform(-90)
        point1.Y = Math.Max(40, tempnumber1 - 60)
        point1.X = -1 * Hpic / 2

        drawFormat.Alignment = StringAlignment.Center
        graph.DrawString("Stress (in MPa)", fontstringmain, Brushes.Black, point1, drawFormat)

        drawFormat.Alignment = StringAlignment.Far
        ' The rotation is undone before the horizontal labels, so they use plain coordinates
        ' again.
        graph.RotateTransform(90)

        point1.X = Bpic / 2
        ' The strain title is right-aligned to the middle of the box, centered 40 pixels under the
        ' axis and no lower than 10 pixels above the bottom edge.
        point1.Y = Math.Min(PX1.Y + 40, Hpic - 10)


        graph.DrawString("Strain x 10ˉ³", fontstringmain, Brushes.Black, point1, drawFormat)


        PX.X = PY1.X
        PX.Y = PX.Y
        ' The chart title is right-aligned to the end of the x axis and centered vertically on the
        ' top margin line.
        graph.DrawString("Concrete Stress Strain Curve", fontstringmain, Brushes.Black, PX, drawFormat)

        ' The new bitmap is assigned before the old image is disposed, so the picture box never
        ' holds a disposed image.
        Dim oldimage As Image = PictureBox1.Image
        PictureBox1.Image = bitmap
        If oldimage IsNot Nothing Then oldimage.Dispose()
        backbrush.Dispose()
        graph.Dispose()

    End Sub


    ''' <summary>
    ''' Plots the prestressing steel curve from strain_PT and stress_PT. They use the same
    ''' count-then-points layout as the concrete routine, and the chart gets the same axes, ticks
    ''' and labels.
    ''' </summary>
    Public Sub stress_strain_curve_prestress_display()
        If g IsNot Nothing Then g.Dispose()
        g = PictureBox1.CreateGraphics()
        Dim bitmap As Object = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Dim graph As Graphics = Graphics.FromImage(bitmap)
        Dim i As Integer
        Dim backbrush As Object = New SolidBrush(backgroundcolor)
        graph.FillRectangle(backbrush, 0, 0, PictureBox1.Width, PictureBox1.Height)

        Dim points(4) As Integer

        Dim YMAX As Single = -1000000000
        Dim YMIN As Single = 1000000000

        Hpic = PictureBox1.Height
        Bpic = PictureBox1.Width

        Dim M As Integer = strain_PT(0)
        Dim XYline(M, 2) As Double

        For i = 0 To M - 1 Step 1
            XYline(i, 2) = strain_PT(i + 1)
            XYline(i, 1) = stress_PT(i + 1)
        Next

        Dim XMAX As Single = XYline(M - 1, 2)
        ' Unlike the concrete chart, both limits come from the last point, so this curve must end
        ' at both its largest strain and its highest stress.
        YMAX = XYline(M - 1, 1)


        YMIN = 0
        Dim MAXX As Integer = Math.Truncate(XMAX * (1 + 0.15) / 1) * 1
        ' Margins are 15 percent on strain and 10 percent on stress. A last point of strain 10 and
        ' stress 1500 gives MAXX 11 and MAXY 1650.
        Dim MAXY As Integer = Math.Truncate((YMAX + (YMAX - YMIN) * 0.1) / 1) * 1

        Dim FORY As Integer
        FORY = 0

        '/////////////////// DRAWS X AND Y AXIS //////////////////////////
        Dim PX As Point
        Dim PY As Point
        PX.X = Math.Min(Bpic * 0.15, 100)
        PX.Y = Math.Min(Hpic * 0.05, 100)

        PY.X = PX.X
        PY.Y = Math.Max(Hpic * 0.9, Hpic - 100)
        graph.DrawLine(pen1, PX, PY)

        Dim PX1 As Point
        Dim PY1 As Point

        PX1.X = PX.X
        PX1.Y = PY.Y
        PY1.X = Math.Max(Bpic * 0.9, Bpic - 100)
        PY1.Y = PX1.Y
        graph.DrawLine(pen1, PX1, PY1)

        '/////////// DRAWS LINES ////////////////////////////////////////////////
        Dim point1 As Point
        Dim point2 As Point

        For i = 0 To M - 2 Step 1
            point2.X = PX.X + (PY1.X - PX.X) / MAXX * XYline(i, 2)
            point2.Y = PX1.Y - (PY.Y - PX.Y) / (Math.Abs(FORY) + Math.Abs(MAXY)) * XYline(i, 1)
            point1.X = PX.X + (PY1.X - PX.X) / MAXX * XYline(i + 1, 2)
            point1.Y = PX1.Y - (PY.Y - PX.Y) / (Math.Abs(FORY) + Math.Abs(MAXY)) * XYline(i + 1, 1)
            graph.DrawLine(pencross, point2, point1)
        Next
        'TITLING AND NUMBERING X AXIS

        drawFormat.Alignment = StringAlignment.Center
        drawFormat.LineAlignment = StringAlignment.Near

        graph.DrawString("0", fontstring, Brushes.Black, PX1)
        point2.X = PY1.X
        point2.Y = PX1.Y
        point1.X = point2.X
        point1.Y = PX1.Y + 10
        graph.DrawLine(pen1, point2, point1)

        graph.DrawString(MAXX, fontstring, Brushes.Black, point1, drawFormat)

        Dim NUMBOFPOINTSX As Integer
        NUMBOFPOINTSX = Math.Truncate(MAXX / 7 / 1) * 1 + 1

        Dim FORPOINTx As Integer

        For i = 1 To 6 Step 1
            FORPOINTx = NUMBOFPOINTSX * i
            ' With MAXX 11 the spacing is 2, so after five ticks the sixth, at 12, passes MAXX and
            ' ends the loop.
            If FORPOINTx >= MAXX Then Exit For
            point2.X = PX.X + (PY1.X - PX.X) / MAXX * FORPOINTx
            point2.Y = PX1.Y
            point1.X = point2.X
            point1.Y = PX1.Y + 10
            graph.DrawLine(pen1, point2, point1)
            graph.DrawString(FORPOINTx, fontstring, Brushes.Black, point1, drawFormat)
        Next
        graph.DrawLine(pen1, point2, PX1)


        'TITLING AND NUMBERING Y AXIS
        drawFormat.Alignment = StringAlignment.Far
        drawFormat.LineAlignment = StringAlignment.Center

        Dim NUMBOFPOINTSY As Integer
        NUMBOFPOINTSY = Math.Truncate(MAXY / 12 / 1) * 1 + 1

        Dim FORPOINTy As Integer

        For i = 1 To 11 Step 1
            FORPOINTy = NUMBOFPOINTSY * i
            ' With MAXY 1650 the spacing is 138, and all eleven ticks fit below the top label, the
            ' last at 1518.
            If FORPOINTy >= MAXY Then Exit For
            point2.X = PX1.X
            point2.Y = PX1.Y + (PX.Y - PX1.Y) / MAXY * FORPOINTy
            point1.X = point2.X - 10
            point1.Y = point2.Y
            graph.DrawLine(pen1, point2, point1)
            graph.DrawString(FORPOINTy, fontstring, Brushes.Black, point1, drawFormat)
        Next


        point2.X = PX.X
        point2.Y = PX.Y
        point1.X = PX.X - 10
        point1.Y = PX.Y
        graph.DrawLine(pen1, point2, point1)
        graph.DrawString(MAXY, fontstring, Brushes.Black, point1, drawFormat)


        For i = -1 * NUMBOFPOINTSY To FORY Step -1 * NUMBOFPOINTSY
            point2.X = PX1.X
            point2.Y = PX1.Y + (PX.Y - PX1.Y) / MAXY * i
            point1.X = point2.X - 10
            point1.Y = point2.Y
            graph.DrawLine(pen1, point2, point1)
            graph.DrawString(i, fontstring, Brushes.Black, point1, drawFormat)
        Next


        point2.X = PY.X
        point2.Y = PY.Y
        point1.X = PY.X - 10
        point1.Y = PY.Y
        graph.DrawLine(pen1, point2, point1)
        graph.DrawString(FORY, fontstring, Brushes.Black, point1, drawFormat)


        Dim tempnumber1 As Integer
        tempnumber1 = PX.X
        graph.RotateTransform(-90)
        point1.Y = Math.Max(40, tempnumber1 - 60)
        point1.X = -1 * Hpic / 2

        drawFormat.Alignment = StringAlignment.Center
        graph.DrawString("Stress (in MPa)", fontstringmain, Brushes.Black, point1, drawFormat)

        drawFormat.Alignment = StringAlignment.Far
        graph.RotateTransform(90)

        point1.X = Bpic / 2
        point1.Y = Math.Min(PX1.Y + 40, Hpic - 10)


        graph.DrawString("Strain x 10ˉ³", fontstringmain, Brushes.Black, point1, drawFormat)


        PX.X = PY1.X
        PX.Y = PX.Y
        ' The title text is the only part of the layout that differs from the other two charts.
        graph.DrawString("Prestress Steel Stress Strain Curve", fontstringmain, Brushes.Black, PX, drawFormat)

        Dim oldimage As Image = PictureBox1.Image
        ' As in the other charts, the old image is released only after the new bitmap replaces it.
        PictureBox1.Image = bitmap
        If oldimage IsNot Nothing Then oldimage.Dispose()
        backbrush.Dispose()
        graph.Dispose()

    End Sub

    ''' <summary>
    ''' Plots the tension and compression reinforcement curves on shared axes. The count at element
    ''' 0 of straintensteel sets M for both curves, so the compression arrays must hold at least M
    ''' points from index 1. Compression points beyond M are not drawn.
    ''' </summary>
    Public Sub stress_strain_curve_steel_display()
        If g IsNot Nothing Then g.Dispose()
        g = PictureBox1.CreateGraphics()
        Dim bitmap As Object = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Dim graph As Graphics = Graphics.FromImage(bitmap)
        Dim i As Integer
        Dim backbrush As Object = New SolidBrush(backgroundcolor)
        graph.FillRectangle(backbrush, 0, 0, PictureBox1.Width, PictureBox1.Height)

        Dim points(4) As Integer

        Dim YMAX As Single = -1000000000
        Dim YMIN As Single = 1000000000

        Hpic = PictureBox1.Height
        Bpic = PictureBox1.Width

        Dim M As Integer = straintensteel(0)
        Dim XYline(M, 2), XYline_comp(M, 2) As Double

        For i = 0 To M - 1 Step 1
            XYline(i, 2) = straintensteel(i + 1)
            XYline(i, 1) = stresstensteel(i + 1)
        Next

        For i = 0 To M - 1 Step 1
            XYline_comp(i, 2) = straincompsteel(i + 1)
            XYline_comp(i, 1) = stresscompsteel(i + 1)
        Next

        ' Both limits take the larger of the two last points, so each curve must end at its
        ' largest strain and stress.
        Dim XMAX As Single = Math.Max(XYline(M - 1, 2), XYline_comp(M - 1, 2))
        YMAX = Math.Max(XYline(M - 1, 1), XYline_comp(M - 1, 1))


        YMIN = 0
        Dim MAXX As Integer = Math.Truncate(XMAX * (1 + 0.2) / 1) * 1
        ' Strain gets a 20 percent margin and stress 15 percent. Last stresses of 450 and 400 give
        ' YMAX 450 and MAXY 517.
        Dim MAXY As Integer = Math.Truncate((YMAX + (YMAX - YMIN) * 0.15) / 1) * 1

        Dim FORY As Integer
        FORY = 0

        '/////////////////// DRAWS X AND Y AXIS //////////////////////////
        Dim PX As Point
        Dim PY As Point
        PX.X = Math.Min(Bpic * 0.15, 100)
        PX.Y = Math.Min(Hpic * 0.05, 100)

        PY.X = PX.X
        PY.Y = Math.Max(Hpic * 0.9, Hpic - 100)
        graph.DrawLine(pen1, PX, PY)

        Dim PX1 As Point
        Dim PY1 As Point

        PX1.X = PX.X
        PX1.Y = PY.Y
        PY1.X = Math.Max(Bpic * 0.9, Bpic - 100)
        PY1.Y = PX1.Y
        graph.DrawLine(pen1, PX1, PY1)

        '/////////// DRAWS LINES ////////////////////////////////////////////////
        Dim point1 As Point
        Dim point2 As Point

        ' Each step draws the compression segment with pencross_comp and then the tension segment
        ' with pencross. Where the two overlap within a step, the tension line ends up on top.
        For i = 0 To M - 2 Step 1
            point2.X = PX.X + (PY1.X - PX.X) / MAXX * XYline_comp(i, 2)
            point2.Y = PX1.Y - (PY.Y - PX.Y) / (Math.Abs(FORY) + Math.Abs(MAXY)) * XYline_comp(i, 1)
            point1.X = PX.X + (PY1.X - PX.X) / MAXX * XYline_comp(i + 1, 2)
            point1.Y = PX1.Y - (PY.Y - PX.Y) / (Math.Abs(FORY) + Math.Abs(MAXY)) * XYline_comp(i + 1, 1)
            graph.DrawLine(pencross_comp, point2, point1)
            point2.X = PX.X + (PY1.X - PX.X) / MAXX * XYline(i, 2)
            point2.Y = PX1.Y - (PY.Y - PX.Y) / (Math.Abs(FORY) + Math.Abs(MAXY)) * XYline(i, 1)
            point1.X = PX.X + (PY1.X - PX.X) / MAXX * XYline(i + 1, 2)
            point1.Y = PX1.Y - (PY.Y - PX.Y) / (Math.Abs(FORY) + Math.Abs(MAXY)) * XYline(i + 1, 1)
            graph.DrawLine(pencross, point2, point1)
        Next

        'TITLING AND NUMBERING X AXIS

        drawFormat.Alignment = StringAlignment.Center
        drawFormat.LineAlignment = StringAlignment.Near

        graph.DrawString("0", fontstring, Brushes.Black, PX1)
        point2.X = PY1.X
        point2.Y = PX1.Y
        point1.X = point2.X
        point1.Y = PX1.Y + 10
        graph.DrawLine(pen1, point2, point1)

        graph.DrawString(MAXX, fontstring, Brushes.Black, point1, drawFormat)

        Dim NUMBOFPOINTSX As Integer
        NUMBOFPOINTSX = Math.Truncate(MAXX / 7 / 1) * 1 + 1

        Dim FORPOINTx As Integer

        For i = 1 To 6 Step 1
            FORPOINTx = NUMBOFPOINTSX * i
            If FORPOINTx >= MAXX Then Exit For
            point2.X = PX.X + (PY1.X - PX.X) / MAXX * FORPOINTx
            point2.Y = PX1.Y
            point1.X = point2.X
            point1.Y = PX1.Y + 10
            graph.DrawLine(pen1, point2, point1)
            graph.DrawString(FORPOINTx, fontstring, Brushes.Black, point1, drawFormat)
        Next
        ' As in the other charts, this retraces the x axis from the last tick back to the origin.
        graph.DrawLine(pen1, point2, PX1)


        'TITLING AND NUMBERING Y AXIS
        drawFormat.Alignment = StringAlignment.Far
        drawFormat.LineAlignment = StringAlignment.Center

        Dim NUMBOFPOINTSY As Integer
        NUMBOFPOINTSY = Math.Truncate(MAXY / 12 / 1) * 1 + 1

        Dim FORPOINTy As Integer

        For i = 1 To 11 Step 1
            FORPOINTy = NUMBOFPOINTSY * i
            If FORPOINTy >= MAXY Then Exit For
            point2.X = PX1.X
            point2.Y = PX1.Y + (PX.Y - PX1.Y) / MAXY * FORPOINTy
            point1.X = point2.X - 10
            point1.Y = point2.Y
            graph.DrawLine(pen1, point2, point1)
            graph.DrawString(FORPOINTy, fontstring, Brushes.Black, point1, drawFormat)
        Next


        point2.X = PX.X
        point2.Y = PX.Y
        point1.X = PX.X - 10
        point1.Y = PX.Y
        graph.DrawLine(pen1, point2, point1)
        graph.DrawString(MAXY, fontstring, Brushes.Black, point1, drawFormat)


        For i = -1 * NUMBOFPOINTSY To FORY Step -1 * NUMBOFPOINTSY
            point2.X = PX1.X
            point2.Y = PX1.Y + (PX.Y - PX1.Y) / MAXY * i
            point1.X = point2.X - 10
            point1.Y = point2.Y
            graph.DrawLine(pen1, point2, point1)
            graph.DrawString(i, fontstring, Brushes.Black, point1, drawFormat)
        Next


        point2.X = PY.X
        point2.Y = PY.Y
        point1.X = PY.X - 10
        point1.Y = PY.Y
        graph.DrawLine(pen1, point2, point1)
        graph.DrawString(FORY, fontstring, Brushes.Black, point1, drawFormat)


        Dim tempnumber1 As Integer
        tempnumber1 = PX.X
        graph.RotateTransform(-90)
        point1.Y = Math.Max(40, tempnumber1 - 60)
        point1.X = -1 * Hpic / 2

        drawFormat.Alignment = StringAlignment.Center
        graph.DrawString("Stress (in MPa)", fontstringmain, Brushes.Black, point1, drawFormat)

        drawFormat.Alignment = StringAlignment.Far
        graph.RotateTransform(90)

        point1.X = Bpic / 2
        point1.Y = Math.Min(PX1.Y + 40, Hpic - 10)


        graph.DrawString("Strain x 10ˉ³", fontstringmain, Brushes.Black, point1, drawFormat)

        PX.X = PY1.X
        PX.Y = PX.Y
        ' The title is placed at the right end of the x axis on the top margin line.
        graph.DrawString("Reinf. Steel Stress Strain Curve", fontstringmain, Brushes.Black, PX, drawFormat)

        Dim oldimage As Image = PictureBox1.Image
        ' The new chart is installed before the previous image is disposed.
        PictureBox1.Image = bitmap
        If oldimage IsNot Nothing Then oldimage.Dispose()
        backbrush.Dispose()
        graph.Dispose()

    End Sub


    ''' <summary>
    ''' Saves the picture box image as a bitmap beside the active workbook. The three checkboxes
    ''' then decide whether it also goes onto a sheet and the clipboard, and whether the file is
    ''' kept, and each choice is stored in the settings. PictureBox1.Image must already hold a
    ''' chart, since it is saved directly.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click

        Dim bitmap As New Bitmap(PictureBox1.Width, PictureBox1.Height)
        If g IsNot Nothing Then g.Dispose()
        g = Graphics.FromImage(bitmap)
        Dim filename As String
        Dim y As Integer
        Dim rectangle As Rectangle = New Rectangle()

        y = 1
        ' rectangle only carries the picture box size, which is used when the picture is added to
        ' the sheet.
        rectangle.Height = PictureBox1.Height
        rectangle.Width = PictureBox1.Width
        g.Dispose()
        bitmap.Dispose()
        bitmap = PictureBox1.Image
        Dim book_name As String
        Dim sheet_calculations As String
        ' Path.Combine with a single argument returns the workbook name unchanged, extension
        ' included. A workbook Book.xlsx and sheet Input therefore give files such as
        ' Book.xlsx-Input-1.bmp.
        book_name = System.IO.Path.Combine(oXl.ActiveWorkbook.Name)
        sheet_calculations = Start.input_sheet
        filename = System.IO.Path.Combine(oXl.ActiveWorkbook.Path, book_name & "-" & sheet_calculations & "-" & y & ".bmp")
        ' Dir returns an empty string when no file matches, so y rises from 1 to the first number
        ' without an existing file, and earlier exports are kept.
        Do Until Dir(filename) = ""
            y = y + 1
            filename = System.IO.Path.Combine(oXl.ActiveWorkbook.Path, book_name & "-" & sheet_calculations & "-" & y & ".bmp")
        Loop

        bitmap.Save(filename, ImageFormat.Bmp)

        If chbSaveExcel.Checked = True Then
            ' The picture is embedded rather than linked, at 100, 100 on the sheet named by
            ' sheet2, with the picture box pixel size passed as its width and height.
            oXl.Sheets(sheet2).Shapes.AddPicture(filename, False, True, 100, 100, rectangle.Width, rectangle.Height)
            My.Settings.Uniax_SaveExcel = True
        Else
            My.Settings.Uniax_SaveExcel = False
        End If

        If chbSaveClipboard.Checked = True Then
            ' The clipboard receives the picture box image itself rather than the saved file.
            Clipboard.SetImage(PictureBox1.Image)
            My.Settings.uniax_saveclipboard = True
        Else
            My.Settings.uniax_saveclipboard = False
        End If


        If chbSaveFolder.Checked = False Then
            ' The file is deleted only after the sheet step has embedded it, so with the folder
            ' option off it exists just long enough for that import.
            IO.File.Delete(filename)
            My.Settings.uniax_savefolder = False
        Else
            My.Settings.uniax_savefolder = True
        End If
        ' Save writes the three stored checkbox choices to the user settings.
        My.Settings.Save()
    End Sub
End Class
