' Handles mouse zoom and pan of the drawing in PictureBox1, along with the display toggles that
' force a redraw. The handlers share form-level state (overall_magnifier, old_modifier,
' focus_point, old_focus_point, crop_width, crop_height, selection, m_Drawing). Changes to the
' view end in a call to refreshUNIAX, which draws from that state. A left-button drag zooms to the
' dragged box on release, a middle-button drag pans, the wheel zooms about the cursor, and a right
' double-click or Button2 returns to the full view through Reset_scrolling. While
' prevent_scrolling is True, all of these mouse gestures are ignored.
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Partial Public Class UNIAX
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Restores the three save-option checkboxes from user settings and sets backgroundcolor to
    ''' white before anything is drawn.
    ''' </summary>
    Private Sub UNIAX_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        backgroundcolor = Color.White
        chbSaveExcel.Checked = My.Settings.Uniax_SaveExcel
        chbSaveClipboard.Checked = My.Settings.uniax_saveclipboard
        chbSaveFolder.Checked = My.Settings.uniax_savefolder
    End Sub

    Private Sub UNIAX_ResizeBegin(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeBegin
        ' Records the image and picture box size when a resize starts, so ResizeEnd can tell
        ' whether the size actually changed.
        bmp_temp = PictureBox1.Image
        temp_height = PictureBox1.Height
        temp_width = PictureBox1.Width
        resizing = "Yes"
    End Sub

    Private Sub UNIAX_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        resizing = "Done"
        ' ResizeEnd also fires after the form is only moved, so the redraw happens only when the
        ' picture box size differs from the recorded one.
        If temp_height = PictureBox1.Height And temp_width = PictureBox1.Width Then
        Else
            refreshUNIAX()
        End If
    End Sub

    Private Sub cmbSelectcase_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSelectcase.MouseEnter
        ' Focus follows the pointer so wheel input goes to the control under it, and Button2 takes
        ' focus on leave so the combo stops receiving wheel events.
        cmbSelectcase.Focus()
    End Sub

    Private Sub cmbSelectcase_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSelectcase.MouseLeave
        Button2.Focus()
    End Sub
    Private Sub cmbSelectcase_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSelectcase.SelectedIndexChanged
        ' Resets before redrawing, so the new case or curve is shown at full view instead of the
        ' previous zoom.
        Reset_scrolling()
        refreshUNIAX()
    End Sub
    Private Sub chbShowTendon_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chbShowTendon.CheckedChanged

        ' The tendon-number checkbox is visible only while tendons are shown, and hiding it does
        ' not clear show_tendonno.
        If chbShowTendon.Checked = True Then
            Show_tendon = True
            chbShowTendonNo.Visible = True
        Else
            Show_tendon = False
            chbShowTendonNo.Visible = False
        End If

        refreshUNIAX()
    End Sub
    Private Sub chbShowTendonNo_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chbShowTendonNo.CheckedChanged
        If chbShowTendonNo.Checked = True Then
            show_tendonno = True
        Else
            show_tendonno = False
        End If
        refreshUNIAX()
    End Sub
    Private Sub chbShowReinf_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chbShowReinf.CheckedChanged
        If chbShowReinf.Checked = True Then
            show_reinf = True
        Else
            show_reinf = False
        End If
        refreshUNIAX()
    End Sub
    Private Sub RadioButton9_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton9.CheckedChanged
        ' Any change of this option, checked or unchecked, turns mouse zoom and pan off and drops
        ' the cross cursor.
        prevent_scrolling = True
        PictureBox1.Cursor = Cursors.Default

        Dim combo_items As New ArrayList
        If RadioButton9.Checked Then
            RadioButton1.Checked = False
            RadioButton4.Checked = False

            combo_items.Add("Concrete")
            combo_items.Add("Reinf. Steel")
            combo_items.Add("Prestress Steel")
            ' Replaces the combo items with the three curve types; picking one raises
            ' SelectedIndexChanged, which resets the view and redraws.
            cmbSelectcase.Items.Clear()
            cmbSelectcase.Items.AddRange(combo_items.ToArray)
            Label1.Text = "Curve Type"
            gbSelectcase.Text = "Select Curve"
            gbSelectcase.Visible = True

            chbShowTendon.Visible = False
            chbShowTendonNo.Visible = False
            chbShowReinf.Visible = False
        Else
            ' This branch only relabels the group and shows the checkboxes again, and the combo
            ' keeps whatever items it already holds.
            Label1.Text = "Case No"
            gbSelectcase.Text = "Select Case"
            chbShowTendon.Visible = True
            chbShowTendonNo.Visible = True
            chbShowReinf.Visible = True
        End If
    End Sub

    Private Sub PictureBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDoubleClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Reset_scrolling()
            refreshUNIAX()
        End If

    End Sub
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, _
       ByVal e As System.Windows.Forms.MouseEventArgs) _
       Handles PictureBox1.MouseDown
        ' Left and middle buttons start a drag the same way, and the middle button also shows the
        ' move cursor. MouseUp then chooses between zoom (left) and pan (middle).
        If prevent_scrolling = False Then
            ' Determine which mouse button was pressed.
            If e.Button = Windows.Forms.MouseButtons.Left Then
                ' Record that the mouse button is down.
                scrolling = True
                initial_display = False

                ' Record the starting point.
                m_PanStartPoint = e.Location
                ' Clearing the selection and invalidating erases any rectangle left from the
                ' previous drag.
                selection = New Rectangle(0, 0, 0, 0)
                PictureBox1.Invalidate()
                m_Drawing = True
            End If

            If e.Button = Windows.Forms.MouseButtons.Middle Then
                ' Record that the mouse button is down.
                scrolling = True
                initial_display = False
                PictureBox1.Cursor = Cursors.SizeAll
                ' Record the starting point.
                m_PanStartPoint = e.Location
                selection = New Rectangle(0, 0, 0, 0)
                PictureBox1.Invalidate()
                m_Drawing = True
            End If
        End If
    End Sub
    Private Sub PictureBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseEnter
        PictureBox1.Focus()

        If prevent_scrolling = False Then
            PictureBox1.Cursor = Cursors.Cross
        End If
    End Sub
    Private Sub PictureBox1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseLeave
        Button2.Focus()
    End Sub
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, _
         ByVal e As System.Windows.Forms.MouseEventArgs) _
         Handles PictureBox1.MouseMove
        If prevent_scrolling = False Then
            ' Only display dimensions if the left mouse
            ' button is pressed.
            If e.Button = Windows.Forms.MouseButtons.Left Then
                ' Record that the mouse button is down.
                scrolling = True
                initial_display = False
                ' m_Drawing is set only by a press inside the picture box, so a drag that starts
                ' outside draws nothing.
                If m_Drawing Then
                    ' square_click selects a rubber-band rectangle and line_click selects a line;
                    ' with neither set, only the repaint happens.
                    If square_click Then
                        selection = RectangleFromPoints(m_PanStartPoint, e.Location)
                    ElseIf line_click Then
                        points = LineFromPoints(m_PanStartPoint, e.Location)
                    End If
                    PictureBox1.Invalidate()
                End If
            End If
        End If
    End Sub

    'This function for draw a line with mouse. It is not integerated with the program.
    Private Function LineFromPoints(ByVal p1 As Point, ByVal p2 As Point) As Point()
        ' The first point becomes the top-left of the two points' bounding box and the second is
        ' kept as given, so (50,10),(10,60) gives (10,10),(10,60). The white line is drawn
        ' straight onto the control surface, so the next repaint removes it.
        Dim line_points(1) As Point
        Dim x As Integer
        Dim y As Integer
        Dim g As Graphics = Me.PictureBox1.CreateGraphics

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
        line_points(0) = p1
        line_points(1) = p2

        g.DrawLine(New Pen(Color.White), p1, p2)

        Return line_points
    End Function
    Private Function RectangleFromPoints(ByVal p1 As Point, ByVal p2 As Point) As Rectangle
        Dim x As Integer
        If p1.X <= p2.X Then
            x = p1.X
        Else
            x = p2.X
        End If

        Dim y As Integer
        If p1.Y <= p2.Y Then
            y = p1.Y
        Else
            y = p2.Y
        End If

        ' Returns a rectangle with positive size whatever the drag direction, e.g. (50,80),(10,20)
        ' gives X=10, Y=20, width 40, height 60.
        Return New Rectangle(x, y, Math.Abs(p1.X - p2.X), Math.Abs(p1.Y - p2.Y))
    End Function
    Private Sub PictureBox1_MouseUp(ByVal sender As Object, _
         ByVal e As System.Windows.Forms.MouseEventArgs) _
         Handles PictureBox1.MouseUp
        If prevent_scrolling = False Then
            ' Determine which mouse button was released.
            If e.Button = Windows.Forms.MouseButtons.Left Then

                scrolling = True
                initial_display = False

                ' Record the end point.
                m_PanEndPoint = e.Location
                m_Drawing = False
                selection = New Rectangle(0, 0, 0, 0)

                ' The size of the dragged box decides the new zoom factor below.
                crop_width = Math.Abs(m_PanEndPoint.X - m_PanStartPoint.X)
                crop_height = Math.Abs(m_PanEndPoint.Y - m_PanStartPoint.Y)

                ' With k = old_modifier + 1, the new focus works out to k times (old focus + drag
                ' centre offset from the box centre). For example, with k=1, an 800x600 box, focus
                ' (400,300) and a drag from (100,100) to (300,250), the focus becomes (200,175).
                old_focus_point.X = focus_point.X * (old_modifier + 1)
                old_focus_point.Y = focus_point.Y * (old_modifier + 1)
                focus_point.X = (m_PanStartPoint.X + m_PanEndPoint.X) * 0.5
                focus_point.Y = (m_PanStartPoint.Y + m_PanEndPoint.Y) * 0.5
                focus_point.X = focus_point.X * (old_modifier + 1) + (old_focus_point.X - PictureBox1.Width * (old_modifier + 1) * 0.5)
                focus_point.Y = focus_point.Y * (old_modifier + 1) + (old_focus_point.Y - PictureBox1.Height * (old_modifier + 1) * 0.5)

                ' Uses the larger of the width and height ratios so the whole dragged box fits in
                ' the new view. In the example both ratios are 0.25, so overall_magnifier goes
                ' from 0 to 1*0.25-1 = -0.75, which keeps a quarter of the span.
                If crop_width / PictureBox1.Width < crop_height / PictureBox1.Height Then
                    overall_magnifier = (overall_magnifier + 1) * crop_height / PictureBox1.Height - 1
                Else
                    overall_magnifier = (overall_magnifier + 1) * crop_width / PictureBox1.Width - 1
                End If

                refreshUNIAX()
            End If
            If e.Button = Windows.Forms.MouseButtons.Middle Then
                scrolling = True
                initial_display = False
                ' Record the end point.
                m_PanEndPoint = e.Location
                m_Drawing = False
                selection = New Rectangle(0, 0, 0, 0)
                PictureBox1.Invalidate()

                overall_magnifier = overall_magnifier

                ' Panning keeps the zoom: overall_magnifier takes old_modifier and the crop is the
                ' full picture box.
                overall_magnifier = old_modifier
                crop_width = PictureBox1.Width
                crop_height = PictureBox1.Height

                old_focus_point.X = focus_point.X * (old_modifier + 1)
                old_focus_point.Y = focus_point.Y * (old_modifier + 1)
                ' The focus moves opposite to the drag, so the content follows the pointer. With
                ' k=1, focus (400,300) and a drag from (500,300) to (550,320), the focus becomes
                ' (350,280).
                focus_point.X = old_focus_point.X - (m_PanEndPoint.X - m_PanStartPoint.X) * (old_modifier + 1)
                focus_point.Y = old_focus_point.Y - (m_PanEndPoint.Y - m_PanStartPoint.Y) * (old_modifier + 1)

                refreshUNIAX()
                PictureBox1.Cursor = Cursors.Cross

                ' Drag state is cleared again after the redraw so the next press starts fresh.
                m_PanEndPoint = e.Location
                m_Drawing = False
                selection = New Rectangle(0, 0, 0, 0)
            End If
        End If
    End Sub

    Private Sub PictureBox1_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseWheel
        If prevent_scrolling = False Then
            ' One notch (Delta 120) with three scroll lines gives 3; a reverse notch gives -3, and
            ' a result of 0 leaves the view unchanged.
            Dim numberOfTextLinesToMove As Integer = CInt((e.Delta * SystemInformation.MouseWheelScrollLines / 120))
            If numberOfTextLinesToMove <> 0 Then
                scrolling = True
                initial_display = False
                m_PanEndPoint = e.Location
                m_Drawing = False
                selection = New Rectangle(0, 0, 0, 0)
                PictureBox1.Invalidate()

                ' Each line zooms by 1% of scale, so 3 turns overall_magnifier 0 into -0.03 and
                ' keeps 97% of the width and height.
                overall_magnifier = overall_magnifier - numberOfTextLinesToMove / 100

                crop_width = (1 - numberOfTextLinesToMove / 100) * PictureBox1.Width
                crop_height = (1 - numberOfTextLinesToMove / 100) * PictureBox1.Height

                old_focus_point.X = focus_point.X * (old_modifier + 1)
                old_focus_point.Y = focus_point.Y * (old_modifier + 1)
                ' 1-(1-n/100) is just n/100, which keeps the point under the cursor in place. For
                ' W=800, n=3 and cursor X=400, the focus is 388+12=400, unchanged; for cursor X=0,
                ' it becomes 388, shifted 12 toward the cursor.
                focus_point.X = crop_width * 0.5 + m_PanEndPoint.X * (1 - (1 - numberOfTextLinesToMove / 100))
                focus_point.Y = crop_height * 0.5 + m_PanEndPoint.Y * (1 - (1 - numberOfTextLinesToMove / 100))
                focus_point.X = focus_point.X * (old_modifier + 1) + (old_focus_point.X - PictureBox1.Width * (old_modifier + 1) * 0.5)
                focus_point.Y = focus_point.Y * (old_modifier + 1) + (old_focus_point.Y - PictureBox1.Height * (old_modifier + 1) * 0.5)
                refreshUNIAX()
            End If
        End If

    End Sub
    ''' <summary>
    ''' The factor overall_magnifier + 1 is 1 here, which is the full view centred on the picture
    ''' box. Call this before refreshUNIAX so the redraw uses the reset state.
    ''' </summary>
    Public Sub Reset_scrolling()
        overall_magnifier = 0
        old_modifier = 0
        crop_X = 0
        crop_Y = 0
        focus_point.X = PictureBox1.Width * 0.5
        focus_point.Y = PictureBox1.Height * 0.5
        ' With old_focus_point equal to the centre, the offset term old_focus - size*k/2 is zero
        ' at k=1 on the next gesture; initial_display True and scrolling False mark the unzoomed
        ' state.
        old_focus_point = focus_point
        initial_display = True
        scrolling = False
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Button2 is also the focus target when the pointer leaves the picture box or combo;
        ' clicking it restores the full view.
        Reset_scrolling()
        refreshUNIAX()
    End Sub

End Class
