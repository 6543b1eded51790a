''' <summary>
''' Draws fixed sample shapes on PictureBox1 with one shared black 3-pixel pen. Each button handler
''' disposes the Graphics held in g, takes a new one from the picture box and makes one draw call
''' with hard-coded coordinates. try1 first refreshes the box, then draws a unit cube as a wireframe
''' by projecting its eight corners and joining them along twelve edges. The shapes go straight onto
''' the control's surface rather than through Paint, so any repaint of the box erases them.
''' </summary>
Public Class Form1
    ''' <summary>
    ''' Holds the Graphics from the latest draw. Every handler disposes it before replacing it, so
    ''' only one is alive at a time.
    ''' </summary>
    Dim g As Graphics
    Dim pen1 As New System.Drawing.Pen(System.Drawing.Color.Black, 3) '创建画笔
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles dotbtn.Click
        '在画布上添加画点
        If g IsNot Nothing Then g.Dispose()
        g = Me.PictureBox1.CreateGraphics()
        ' A one-pixel diagonal from (10,20) to (11,21), drawn with the 3-pixel pen, shows as a
        ' small dot.
        Dim a1, a2 As Point : a1.X = 10 : a1.Y = 20 : a2.X = 11 : a2.Y = 21
        g.DrawLine(pen1, a1, a2)    '画点用画线的方式
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        '画线
        If g IsNot Nothing Then g.Dispose()
        g = Me.PictureBox1.CreateGraphics()
        g.DrawLine(pen1, 20, 20, 160, 160)
    End Sub


    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        '画椭圆
        If g IsNot Nothing Then g.Dispose()
        g = Me.PictureBox1.CreateGraphics()
        g.DrawEllipse(pen1, 50, 50, 4, 4)   '矩形的内切椭圆，(50,50)是矩形左上角顶点，4,4是矩形长宽
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        '画弧线
        If g IsNot Nothing Then g.Dispose()
        g = Me.PictureBox1.CreateGraphics()
        g.DrawArc(pen1, 90, 50, 100, 150, 150, 160)   '弧线，矩形的内切椭圆的部分弧线，(90,50)是矩形左上顶点，100，150是矩形长宽，150是起始角度，160是扫描角度
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        '画扇形
        If g IsNot Nothing Then g.Dispose()
        g = Me.PictureBox1.CreateGraphics()
        g.DrawPie(pen1, 50, 50, 150, 150, 0, 170)   '饼，矩形的内切椭圆的部分弧，(50,50)是矩形左上顶点，150，150是矩形长宽，0是起始角度,170是扫描角度
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        '画矩形
        If g IsNot Nothing Then g.Dispose()
        g = Me.PictureBox1.CreateGraphics()
        g.DrawRectangle(pen1, 30, 30, 50, 60)
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        '任意三角形
        Dim pt(3) As Point '存放三角形的顶点坐标
        pt(0).X = 0 : pt(0).Y = 0 'x,y分别是三角形的一个顶点坐标
        pt(1).X = 40 : pt(1).Y = 120
        pt(2).X = 110 : pt(2).Y = 70
        If g IsNot Nothing Then g.Dispose()
        g = Me.PictureBox1.CreateGraphics()
        g.DrawPolygon(pen1, pt)  '画多边形，关键是多边形的顶点集合，运行上面语句后，依次连接pt中的点
        '把后面的连接，仍然是第一个，达到了闭合，所以加了最后一段3-1
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        '多边形
        Dim pt(5) As Point '存放多边形的顶点坐标
        pt(0).X = 0 : pt(0).Y = 0 'x,y分别是多边形的一个顶点坐标
        pt(1).X = 40 : pt(1).Y = 120
        pt(2).X = 110 : pt(2).Y = 70
        pt(3).X = 30 : pt(3).Y = 30
        pt(4).X = 170 : pt(4).Y = 10
        If g IsNot Nothing Then g.Dispose()
        g = Me.PictureBox1.CreateGraphics()
        g.DrawPolygon(pen1, pt)
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        '贝塞尔曲线
        If g IsNot Nothing Then g.Dispose()
        g = Me.PictureBox1.CreateGraphics()
        g.DrawBezier(pen1, 10, 20, 140, 150, 100, 30, 150, 200)   '(10,20)表示起点，(140,150),(100,30)分别表示控制点，(150,200)表述结束点
    End Sub

    Sub try1()
        ' Refresh clears earlier drawings before the cube is drawn with a new Graphics.
        Me.PictureBox1.Refresh()
        If g IsNot Nothing Then g.Dispose()
        g = Me.PictureBox1.CreateGraphics()

        Dim ii As Integer, jj As Integer
        Dim xi As Single, xj As Single
        Dim yi As Integer
        Dim i1 As Point, j1 As Point
        Dim area As Single
        ' Rows 1 to 8 hold the cube's corners as x, y and z in columns 1 to 3, each value 0 or 1.
        ' Row 0 and column 0 are not used.
        Dim a(8, 3) As Single
        ' Pixel length of one cube edge before projection.
        area = 60
        Dim k As Double, h As Double, s As Double
        ii = 1
        yi = 600

        ii = 1
        jj = 1
        a(ii, jj) = 0
        jj = jj + 1
        a(ii, jj) = 0
        jj = jj + 1
        a(ii, jj) = 0

        ii = ii + 1
        jj = 1
        a(ii, jj) = 1
        jj = jj + 1
        a(ii, jj) = 0
        jj = jj + 1
        a(ii, jj) = 0

        ii = ii + 1
        jj = 1
        a(ii, jj) = 1
        jj = jj + 1
        a(ii, jj) = 0
        jj = jj + 1
        a(ii, jj) = 1

        ii = ii + 1
        jj = 1
        a(ii, jj) = 0
        jj = jj + 1
        a(ii, jj) = 0
        jj = jj + 1
        a(ii, jj) = 1

        ii = ii + 1
        jj = 1
        a(ii, jj) = 0
        jj = jj + 1
        a(ii, jj) = 1
        jj = jj + 1
        a(ii, jj) = 1

        ii = ii + 1
        jj = 1
        a(ii, jj) = 1
        jj = jj + 1
        a(ii, jj) = 1
        jj = jj + 1
        a(ii, jj) = 1

        ii = ii + 1
        jj = 1
        a(ii, jj) = 1
        jj = jj + 1
        a(ii, jj) = 1
        jj = jj + 1
        a(ii, jj) = 0

        ii = ii + 1
        jj = 1
        a(ii, jj) = 0
        jj = jj + 1
        a(ii, jj) = 1
        jj = jj + 1
        a(ii, jj) = 0

        k = 0 * Math.PI / 180
        h = 0 * Math.PI / 180
        ' At -30 degrees the sine is -0.5 and the cosine is about 0.866.
        s = -30 * Math.PI / 180

        ' Rows 1 to 12 list the edges as pairs of corner rows in a. Unfilled rows stay 0, which
        ' ends the loop below.
        Dim b(100, 2) As Integer
        ii = 1
        b(ii, 1) = 1 : b(ii, 2) = 2
        ii = ii + 1
        b(ii, 1) = 1 : b(ii, 2) = 8
        ii = ii + 1
        b(ii, 1) = 1 : b(ii, 2) = 4
        ii = ii + 1
        b(ii, 1) = 4 : b(ii, 2) = 3
        ii = ii + 1
        b(ii, 1) = 4 : b(ii, 2) = 5
        ii = ii + 1
        b(ii, 1) = 3 : b(ii, 2) = 2
        ii = ii + 1
        b(ii, 1) = 3 : b(ii, 2) = 6
        ii = ii + 1
        b(ii, 1) = 2 : b(ii, 2) = 7
        ii = ii + 1
        b(ii, 1) = 7 : b(ii, 2) = 8
        ii = ii + 1
        b(ii, 1) = 6 : b(ii, 2) = 5
        ii = ii + 1
        b(ii, 1) = 8 : b(ii, 2) = 5
        ii = ii + 1
        b(ii, 1) = 7 : b(ii, 2) = 6

        ii = 1
        ' The loop stops at row 13, the first row whose start corner is zero.
        Do While b(ii, 1) <> 0
            xi = Math.Sin(k) * a(b(ii, 1), 1)
            xi = Math.Sin(h) * a(b(ii, 1), 2)
            ' Each assignment replaces the one before it, so xi ends as sin(s) times the corner's
            ' z. The same holds for xj and for the cosine lines below.
            xi = Math.Sin(s) * a(b(ii, 1), 3)
            xj = Math.Sin(k) * a(b(ii, 2), 1)
            xj = Math.Sin(h) * a(b(ii, 2), 2)
            xj = Math.Sin(s) * a(b(ii, 2), 3)
            ' x moves by -sin(s)*z and y by -cos(s)*z. Depth therefore shifts a corner right and,
            ' on screen, down.
            Dim x1 As Single = a(b(ii, 1), 1) - xi
            Dim x2 As Single = a(b(ii, 2), 1) - xj
            xi = Math.Cos(k) * a(b(ii, 1), 1)
            xi = Math.Cos(h) * a(b(ii, 1), 2)
            xi = Math.Cos(s) * a(b(ii, 1), 3)
            xj = Math.Cos(k) * a(b(ii, 2), 1)
            xj = Math.Cos(h) * a(b(ii, 2), 2)
            xj = Math.Cos(s) * a(b(ii, 2), 3)
            Dim y1 As Single = a(b(ii, 1), 2) - xi
            Dim y2 As Single = a(b(ii, 2), 2) - xj
            ' For example, corner 3 at (1,0,1) gives x1 = 1.5 and y1 of about -0.866, so X = 290
            ' and Y = 600 + 52 - 200, rounded to 452. Corner 1 lands at (200,400).
            i1.X = 200 + x1 * area  '如果希望图形偏上，就加个正的数字，反之，则减
            ' Screen y grows downward, so y1 is subtracted. yi minus 200 puts the cube's y = 0
            ' baseline at pixel row 400.
            i1.Y = yi - y1 * area - 200
            j1.X = 200 + x2 * area
            j1.Y = yi - y2 * area - 200
            g.DrawLine(pen1, i1, j1)
            ii = ii + 1
        Loop
    End Sub
End Class
