' Draws an interaction chart for one selected case into an off-screen bitmap, swaps it into
' PictureBox1, and handles the form events that save that image, persist the save options and
' switch the case-selection controls. The drawing method reads the case's point series from
' MxMyultresult and MxxMyypoint. It can also overlay check points read from an Excel worksheet
' through oXl, then draws axes, ticks and titles before replacing the previous picture. The resize
' handlers keep a snapshot of the current image in bmp_temp, and the drawing method does not
' dispose that snapshot when it replaces the picture. Option Strict Off lets calls on Object-typed
' values, such as the bitmap and the Excel sheets, bind late at run time.
Option Strict Off
Imports Microsoft.Office.Interop
Imports System.Drawing.Imaging


Partial Public Class BIAX
    Inherits System.Windows.Forms.Form


    'this procedure plots the points of ML and MT of the selected case
    Sub mxxmyychartdisplay()
        Dim pp(), pnt1, pnt2, pnt11, pnt22, ptspt3, ptspt4 As Point
        Dim i, j, n As Integer
        Dim mtmax, mtmin, u(,) As Double
        Dim starhor, starver As Boolean
        Dim x1, x2 As Single
        Dim y1, y2 As Single
        Dim clr As Color
        Dim sz As SizeF
        ' The shared g is released and recreated from the picture box on every call, so repeated
        ' redraws do not leave earlier Graphics objects undisposed.
        If g IsNot Nothing Then g.Dispose()
        g = PictureBox1.CreateGraphics
        Dim szdrawn As SizeF
        Dim bmp As Object = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Dim grp1 As Graphics
        grp1 = Graphics.FromImage(bmp)
        Dim backcolor As Object = New SolidBrush(backgroundcolor)
        ' writing text to picture

        grp1.FillRectangle(backcolor, 0, 0, PictureBox1.Width, PictureBox1.Height)

        Dim xscale As Double
        Dim yscale As Double
        Dim insoil As Boolean
        Dim wnt1, wnt2 As Double
        Dim points() As Integer
        Dim pnt5, pnt6, pnt10, pntx, pnty, ptop, pbot, pright, pleft, xstart, xfinish As Point
        Dim poi(,) As Double
        Dim ss As Integer
        Dim xmin, xmax, ymax, ymin As Single
        Dim xmin1, xmax1, ymax1, ymin1 As Integer
        ReDim points(4)
        xmin = -1000000000
        ymin = 1000000000
        Hpic = PictureBox1.Height
        Bpic = PictureBox1.Width
        SNo_Global = casenotoshow

        ss = SNo_Global
        ' poi and pp are sized to the point count. poi is filled from index 0 while MxMyultresult
        ' is read from index 1, so poi(i) holds result point i+1.
        ReDim poi(MxxMyypoint(ss), 2)
        ReDim pp(MxxMyypoint(ss))


        For i = 0 To MxxMyypoint(ss) - 1
            poi(i, 1) = MxMyultresult(ss, i + 1, 2) 'ML
            poi(i, 2) = MxMyultresult(ss, i + 1, 1) 'MT
        Next
        xmin = MxMyultresult(ss, 1, 1) 'max mt
        xmax = MxMyultresult(ss, MxxMyypoint(ss), 2) 'max ml
        ymin = 0
        ' Both axis maxima take the value plus 5 percent, round it down to a thousand and add a
        ' thousand. For example, xmin 2300 gives 2415, truncated to 2000, so xmin1 = 3000; xmax
        ' 4800 gives 5040, so xmax1 = 6000. xmin1 scales the horizontal axis and xmax1 the
        ' vertical one.
        xmin1 = CInt((Math.Truncate(xmin * 1.05 / 1000) * 1000) + 1000)
        xmax1 = CInt((Math.Truncate((xmax + ((xmax - ymin) * 0.05)) / 1000) * 1000) + 1000)
        ymin1 = 0
        'Draw grid background of x and y axes
        pnt1.X = Math.Min(Bpic * 0.15, 100)
        ' The plot frame keeps a margin of at most 100 pixels. For example, an 800-wide box gives
        ' left X = min(120, 100) = 100 and right X = max(720, 700) = 720, and the bottom is
        ' max(90% of height, height - 100).
        pnt1.Y = Math.Min(Hpic * 0.05, 100)
        pnt2.X = pnt1.X
        pnt2.Y = Math.Max(Hpic * 0.9, Hpic - 100)

        grp1.DrawLine(pen1, pnt1, pnt2)

        pnt5.X = pnt1.X
        pnt5.Y = pnt2.Y

        pnt6.X = Math.Max(Bpic * 0.9, Bpic - 100)
        pnt6.Y = pnt5.Y

        grp1.DrawLine(pen1, pnt5, pnt6)
        ' Joins consecutive result points with straight segments, so n points give n-1 segments.
        ' The horizontal position is the MT value scaled over xmin1 across the frame width, and
        ' the vertical position is the ML value scaled over xmax1 up from the bottom axis (ymin1
        ' is 0 here).
        For j = 0 To MxxMyypoint(ss) - 2
            pnt11.X = (pnt1.X) + ((pnt6.X - pnt1.X) / (xmin1) * (poi(j, 2)))
            pnt11.Y = pnt5.Y - ((pnt2.Y - pnt1.Y) / (Math.Abs(ymin1) + Math.Abs(xmax1)) * poi(j, 1))

            pnt22.X = (pnt1.X) + ((pnt6.X - pnt1.X) / (xmin1) * (poi(j + 1, 2)))
            pnt22.Y = pnt5.Y - ((pnt2.Y - pnt1.Y) / (Math.Abs(ymin1) + Math.Abs(xmax1)) * poi(j + 1, 1))


            grp1.DrawLine(pencross, pnt11, pnt22)

        Next



        If chbDisplay.Checked = True Then

            Dim ptspt1(), ptspt2 As Integer
            ReDim ptspt1(4)
            Dim Ppi, Pmi As Double

            Dim sourceROW, sourceCol As Integer
            ' The check points start at the named range SDPBi_UMCCheckstart on sheet1; its first
            ' column is used only to find where the block ends.
            sourceROW = oXl.Sheets(sheet1).Range("SDPBi_UMCCheckstart").Row
            sourceCol = oXl.Sheets(sheet1).Range("SDPBi_UMCCheckstart").column
            ' CHECK MXMY TOTAL POINTS
            i = 0
            ' Counts rows until the first column converts to 0. An empty cell also converts to 0,
            ' so the block ends at the first blank or zero entry, and the count is kept in
            ' maxcasenos(3).
            Do While CInt(oXl.Sheets(sheet1).Cells(sourceROW + i, sourceCol).Value) <> 0
                i = i + 1
            Loop
            maxcasenos(3) = i
            Dim pl(maxcasenos(3) + 1), pm(maxcasenos(3) + 1), pp1(maxcasenos(3) + 1) As Double
            Dim difMxMy(maxcasenos(3) + 1) As Integer
            ' EXTRACT MXMYULT
            Dim unityindex As Integer = 1
            ' Copies the next three columns into 1-based arrays. It records in difMxMy(1..) the
            ' row numbers whose first value equals the shown case's axial load and whose other two
            ' values are not negative, and difMxMy(0) then holds how many matched.
            For i = 0 To maxcasenos(3) - 1

                pl(i + 1) = (oXl.Sheets(sheet1).Cells(sourceROW + i, sourceCol + 1).Value)
                pm(i + 1) = (oXl.Sheets(sheet1).Cells(sourceROW + i, sourceCol + 2).Value)
                pp1(i + 1) = (oXl.Sheets(sheet1).Cells(sourceROW + i, sourceCol + 3).Value)
                If (pl(i + 1) = MxMyAxialload(SNo_Global)) And (pm(i + 1) >= 0) And (pp1(i + 1) >= 0) Then
                    difMxMy(unityindex) = i + 1
                    unityindex = unityindex + 1
                End If

            Next

            difMxMy(0) = unityindex - 1

            For j = 0 To difMxMy(0) - 1

                ' Each matching row uses the same mapping as the curve, with the second column
                ' placed horizontally and the third vertically. It is marked with a 2-by-2 pixel
                ' circle centred on the point and labelled with its row number within the block.
                pnt11.X = (pnt1.X) + ((pnt6.X - pnt1.X) / (xmin1) * (pm(difMxMy(j + 1))))
                pnt11.Y = pnt5.Y - ((pnt2.Y - pnt1.Y) / (Math.Abs(ymin1) + Math.Abs(xmax1)) * pp1(difMxMy(j + 1)))

                ptspt1(1) = pnt11.X - 1
                ptspt1(2) = pnt11.Y - 1
                ptspt1(3) = 2
                ptspt1(4) = 2


                grp1.DrawEllipse(pencross, ptspt1(1), ptspt1(2), ptspt1(3), ptspt1(4))
                Dim brush As SolidBrush = Brushes.Blue
                drawFormat.Alignment = StringAlignment.Near
                drawFormat.LineAlignment = StringAlignment.Center
                grp1.DrawString("Case " + CStr(difMxMy(j + 1)), fontnode, brush, pnt11, drawFormat)

            Next

        End If

        drawFormat.Alignment = StringAlignment.Center
        drawFormat.LineAlignment = StringAlignment.Near

        Dim scale As Integer
        ' Horizontal ticks step by a rounded seventh of xmin1. For xmin1 = 3000, 3000/7/100 =
        ' 4.28, truncated to 4, gives scale 500, and the loop draws min(6, 2999 \ 500 = 5) ticks
        ' at 500 to 2500, leaving the end label 3000 for the frame's right edge.
        scale = CInt((Math.Truncate(xmin1 / 7 / 100) * 100) + 100)
        For i = 1 To Math.Min(6, (xmin1 - 1) \ scale)
            Dim sclprto As Integer
            sclprto = scale * i
            pnt11.X = (pnt1.X) + ((pnt6.X - pnt1.X) / (xmin1) * sclprto)
            pnt11.Y = pnt5.Y
            pnt22.X = pnt11.X
            pnt22.Y = (pnt5.Y) + 10
            grp1.DrawLine(pen1, pnt11, pnt22)
            grp1.DrawString(sclprto, fontstring, Brushes.Black, pnt22, drawFormat)

        Next
        grp1.DrawString("0", fontstring, Brushes.Black, pnt5)
        pnt11.X = pnt6.X
        pnt11.Y = pnt5.Y
        pnt22.X = pnt11.X
        pnt22.Y = (pnt5.Y) + 10
        grp1.DrawLine(pen1, pnt11, pnt22)
        grp1.DrawString(xmin1, fontstring, Brushes.Black, pnt22, drawFormat)


        drawFormat.Alignment = StringAlignment.Far
        drawFormat.LineAlignment = StringAlignment.Center
        ' Vertical ticks step by a rounded twelfth of xmax1 in multiples of 500. xmax1 = 6000
        ' gives 6000/12/500 = 1, so scale is 1000 and ticks fall at 1000 to 5000, and the top tick
        ' is then labelled with xmax1 itself.
        scale = CInt((Math.Truncate(xmax1 / 12 / 500) * 500) + 500)
        For i = 1 To Math.Min(11, (xmax1 - 1) \ scale)
            Dim sclprto As Integer
            sclprto = scale * i
            pnt11.X = pnt5.X
            pnt11.Y = (pnt5.Y) + ((pnt1.Y - pnt5.Y) / (xmax1) * sclprto)
            pnt22.X = pnt11.X - 10
            pnt22.Y = pnt11.Y
            grp1.DrawLine(pen1, pnt11, pnt22)
            grp1.DrawString(sclprto, fontstring, Brushes.Black, pnt22, drawFormat)
        Next
        pnt11.X = pnt1.X
        pnt11.Y = pnt1.Y
        pnt22.X = pnt1.X - 10
        pnt22.Y = pnt1.Y
        grp1.DrawLine(pen1, pnt11, pnt22)
        grp1.DrawString(xmax1, fontstring, Brushes.Black, pnt22, drawFormat)

        ' MORE SCALES OF ymin1

        For i = -1 * scale To (ymin1) Step scale * -1
            pnt11.X = pnt5.X
            pnt11.Y = (pnt5.Y) + ((pnt1.Y - pnt5.Y) / (xmax1) * i)
            pnt22.X = pnt11.X - 10
            pnt22.Y = pnt11.Y
            grp1.DrawLine(pen1, pnt11, pnt22)
            grp1.DrawString(i, fontstring, Brushes.Black, pnt22, drawFormat)
        Next

        ' Marks the bottom of the vertical axis with ymin1, which is 0 here.
        pnt11.X = pnt2.X
        pnt11.Y = pnt2.Y
        pnt22.X = pnt2.X - 10
        pnt22.Y = pnt2.Y
        grp1.DrawLine(pen1, pnt11, pnt22)
        grp1.DrawString(ymin1, fontstring, Brushes.Black, pnt22, drawFormat)


        ' Axis titles go left of the vertical axis at mid-height and below the horizontal axis at
        ' mid-width, with the lower title clamped to stay 10 pixels inside the box.
        pnt22.X = Math.Max(40, pnt1.X - 60)
        pnt22.Y = CInt(Hpic / 2)
        grp1.DrawString("MT", fontstringmain, Brushes.Black, pnt22, drawFormat)

        pnt22.X = CInt(Bpic / 2)
        pnt22.Y = Math.Min(pnt5.Y + 40, Hpic - 10)
        grp1.DrawString("ML", fontstringmain, Brushes.Black, pnt22, drawFormat)


        ' pnt1 is reused as the anchor for the title block at the frame's right edge. drawFormat
        ' is still far-aligned from the vertical labels, so the three lines end at that edge, 20
        ' pixels apart.
        pnt1.X = pnt6.X
        pnt1.Y = pnt1.Y
        grp1.DrawString("ML/MT Chart", fontstringmain, Brushes.Black, pnt1, drawFormat)
        pnt1.Y = pnt1.Y + 20
        grp1.DrawString("Case No : " & casenotoshow, fontstringmain, Brushes.Black, pnt1, drawFormat)
        pnt1.Y = pnt1.Y + 20
        grp1.DrawString("Axial Load : " & (MxMyAxialload(casenotoshow)) & "kN", fontstringmain, Brushes.Black, pnt1, drawFormat)

        grp1.Dispose()
        ' After the swap, the previous image is disposed unless it is the snapshot held in
        ' bmp_temp by the resize handlers.
        Dim oldimage As Image = PictureBox1.Image
        PictureBox1.Image = bmp
        If oldimage IsNot Nothing AndAlso oldimage IsNot bmp_temp Then oldimage.Dispose()

    End Sub

    ''' <summary>
    ''' Saves the current picture as a BMP next to the active workbook. The name is built from the
    ''' workbook, the input sheet and the first counter from 1 upward for which Dir finds no
    ''' existing file, such as book-sheet-1.bmp and then book-sheet-2.bmp.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        Dim bmp As Object = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Dim filepath1 As String
        Dim rectangle As Rectangle
        Dim valu, w, h As Integer
        Dim bookname As String
        valu = 1
        rectangle.Height = PictureBox1.Height
        rectangle.Width = PictureBox1.Width

        bmp = PictureBox1.Image
        bookname = oXl.ActiveWorkbook.Name
        Dim inputsheet As String
        inputsheet = Start.input_sheet
        filepath1 = IO.Path.Combine(oXl.ActiveWorkbook.Path, bookname & "-" & inputsheet & "-" & valu & ".bmp")
        Do While Dir(filepath1) <> ""
            valu = valu + 1
            filepath1 = IO.Path.Combine(oXl.ActiveWorkbook.Path, bookname & "-" & inputsheet & "-" & valu & ".bmp")
        Loop
        bmp.Save(filepath1, ImageFormat.Bmp)

        If chbSaveExcel.Checked = True Then

            ' AddPicture embeds the file rather than linking it, placed at 100,100 with the
            ' picture box's size, so the BMP on disk is needed only until this call.
            oXl.Sheets(sheet2).Shapes.AddPicture(filepath1, False, True, 100, 100, rectangle.Width, rectangle.Height)
            My.Settings.Biax_SaveExcel = True
        Else
            My.Settings.Biax_SaveExcel = False
        End If

        If chbSaveClipboard.Checked = True Then
            Clipboard.SetImage(PictureBox1.Image)
            My.Settings.Biax_saveclipboard = True
        Else
            My.Settings.Biax_saveclipboard = False
        End If

        ' When folder saving is off, the file served only as a temporary source for the worksheet
        ' picture and is deleted. Each checkbox state is written to My.Settings and saved at the
        ' end, to be restored by BIAX_Load.
        If chbSaveFolder.Checked = False Then
            System.IO.File.Delete(filepath1)
            My.Settings.Biax_savefolder = False
        Else
            My.Settings.Biax_savefolder = True
        End If

        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Restores the three save options persisted by Button10_Click and sets the drawing background
    ''' to white before any chart is drawn.
    ''' </summary>
    Private Sub BIAX_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        backgroundcolor = Color.White
        chbSaveExcel.Checked = My.Settings.Biax_SaveExcel
        chbSaveClipboard.Checked = My.Settings.Biax_saveclipboard
        chbSaveFolder.Checked = My.Settings.Biax_savefolder
        reset_scrolling()
    End Sub

    ''' <summary>
    ''' Keeps the current image and picture box size at the start of a resize, so the end handler
    ''' can tell whether the size really changed.
    ''' </summary>
    Private Sub BIAX_ResizeBegin(sender As Object, e As EventArgs) Handles Me.ResizeBegin
        bmp_temp = PictureBox1.Image
        temp_height = PictureBox1.Height
        temp_width = PictureBox1.Width
        resizing = "Yes"
    End Sub

    Private Sub BIAX_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        resizing = "Done"
        ' Only a real size change triggers a redraw. Moving the window ends the resize with the
        ' same size and keeps the existing picture.
        If temp_height = PictureBox1.Height And temp_width = PictureBox1.Width Then
        Else
            Call refreshBIAX()
        End If
    End Sub

    Private Sub chbDisplay_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chbDisplay.CheckedChanged
        refreshBIAX()
    End Sub

    Private Sub clbDisplay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles clbDisplay_PMChartPoints.SelectedIndexChanged
        pmchartdisplay()
    End Sub

    ''' <summary>
    ''' The checked list is emptied whenever its visibility changes, in either direction.
    ''' </summary>
    Private Sub clbDisplay_PMChartPoints_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles clbDisplay_PMChartPoints.VisibleChanged
        clbDisplay_PMChartPoints.Items.Clear()
    End Sub

    ''' <summary>
    ''' Checks or unchecks every item in the list to match the select-all box, then redraws; with an
    ''' empty list only the redraw runs.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chbPMSelectall.CheckedChanged
        Dim i, j As Integer
        Dim cn As Integer
        cn = clbDisplay_PMChartPoints.Items.Count
        If chbPMSelectall.Checked = True Then
            For i = 1 To cn
                clbDisplay_PMChartPoints.SetItemChecked(i - 1, True)
            Next
        Else
            For i = 1 To cn
                clbDisplay_PMChartPoints.SetItemChecked(i - 1, False)
            Next
        End If
        refreshBIAX()
    End Sub

    ''' <summary>
    ''' Runs on both check and uncheck, and either way scrolling is blocked and the cursor reset.
    ''' Only checking clears the other options and fills the case list with the numbers 1 to
    ''' maxcasenos(6), which leaves it empty when that count is 0 or less.
    ''' </summary>
    Private Sub rdbCrackIRC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbCrackIRC.CheckedChanged
        prevent_scrolling = True
        PictureBox1.Cursor = System.Windows.Forms.Cursors.Default
        If rdbCrackIRC.Checked = True Then

            RadioButton1.Checked = False
            RadioButton2.Checked = False
            RadioButton3.Checked = False
            RadioButton4.Checked = False
            RadioButton5.Checked = False
            RadioButton6.Checked = False
            RadioButton7.Checked = False
            RadioButton8.Checked = False

            Dim crackitems As New ArrayList
            For i As Integer = 1 To maxcasenos(6)
                crackitems.Add(i.ToString)
            Next

            cmbSelectcase.Items.Clear()
            cmbSelectcase.Items.AddRange(crackitems.ToArray)
            gbSelectcase.Visible = True
            gbUMCoptions.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Checking switches the selector to the two curve types and renames its label and group.
    ''' Unchecking restores the case-number wording but leaves the list contents as they are.
    ''' </summary>
    Private Sub RadioButton9_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton9.CheckedChanged
        prevent_scrolling = True
        PictureBox1.Cursor = System.Windows.Forms.Cursors.Default
        Dim itm As New ArrayList
        If RadioButton9.Checked = True Then
            RadioButton2.Checked = False
            RadioButton1.Checked = False
            RadioButton3.Checked = False
            RadioButton4.Checked = False
            RadioButton5.Checked = False
            RadioButton6.Checked = False
            RadioButton7.Checked = False
            RadioButton8.Checked = False
            rdbCrackIRC.Checked = False
            itm.Add("Concrete")
            itm.Add("Reinf. Steel")
            cmbSelectcase.Items.Clear()
            cmbSelectcase.Items.AddRange(itm.ToArray)
            Label1.Text = "Curve Type"
            gbSelectcase.Text = "Select Curve"
            gbSelectcase.Visible = True
            gbUMCoptions.Visible = False
        Else
            Label1.Text = "Case No"
            gbSelectcase.Text = "Select Case"
        End If
    End Sub

    ''' <summary>
    ''' Holds the picture shown when a resize began; the drawing method never disposes the image
    ''' stored here when it replaces the picture.
    ''' </summary>
    Private bmp_temp As Object

End Class
