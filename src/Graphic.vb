''' <summary>
''' Renders a structural model held in the StrAnalysis module as a rotatable, zoomable 2D projection
''' on PictureBox1, optionally with member force diagrams or a scaled displaced shape for a chosen
''' load case or combination. Nearly every control event ends in freshdraw, which copies control
''' values into the shared fields. It then runs modelling or displacementnodecalculations to project
''' the nodes into pointx and pointy and size the view, and then drawmodel or
''' drawmodelfordisplacements to paint into an off-screen bitmap. The projection state (rotation
''' coefficients, bounds, pan shifts, magnifier) lives in fields, so it must be rebuilt in that
''' order before any drawing. pastesnapshottoexcel saves the last painted bitmap to disk and hands
''' the box size to StrAnalysis.copytoexcel.
''' </summary>
Public Class Graphic
    Dim g As Graphics
    Public picpath As String
    ''' <summary>
    ''' Pen for member lines; freshdraw copies elementcolor into it before every draw, so a colour
    ''' button only has to store the colour and redraw.
    ''' </summary>
    Dim pen1 As New Pen(Color.Black, 1)
    ''' <summary>
    ''' Its colour is fixed at blue here; resultcolor is not copied into it.
    ''' </summary>
    Dim penforce As New Pen(Color.Blue, 1) ' pen for forces
    Dim penaxisx As New Pen(Color.Red, 3)
    ''' <summary>
    ''' Outlines the 4-pixel node circles; its colour is copied from nodecolor on every freshdraw.
    ''' </summary>
    Dim pennode As New Pen(Color.Black, 3)
    Dim penoutline As New Pen(Color.Black, 1)

    Dim fontstring As New Font("Arial", 20)
    Dim fontnode As New Font("Arial", 10)
    Dim fontelem As New Font("Arial", 10)


    ''' <summary>
    ''' Shared by every label. Both draw routines set it to left-aligned and vertically centred, so
    ''' text starts at its anchor point and straddles it vertically.
    ''' </summary>
    Dim drawFormat As New StringFormat

    ''' <summary>
    ''' elemdisp, nodedisp, axisdisp and pointdisp are switches set to 1 or 0 by their check boxes;
    ''' the draw routines test for exactly 1.
    ''' </summary>
    Dim elemdisp As Integer
    Dim nodedisp As Integer
    Dim axisdisp As Integer
    Dim pointdisp As Integer
    ''' <summary>
    ''' drawmodel maps Fx, Fy, Fz, Mx, My and Mz to forcetype 1 to 6; any other value leaves
    ''' forcetype as it was.
    ''' </summary>
    Dim forcediagdisp As String 'forcediagdisp is a string which will contain the name of force listed in the second stage of the results tab
    ''' <summary>
    ''' When it is 1, drawmodel adds force diagrams. The force and displacement check boxes keep
    ''' only one mode on at a time.
    ''' </summary>
    Dim forcediagyesno As Integer
    Dim displacementdiagyesno As Integer
    ''' <summary>
    ''' One of Dx, Dy, Dz, Dxy, Dyz, Dxz or Dxyz: the displacement components added to the nodes and
    ''' labelled. It is empty after displacement mode is switched on and until a radio button is
    ''' chosen.
    ''' </summary>
    Dim displacementdiagdisp As String
    ''' <summary>
    ''' Holds "Yes" or "No", copied from chbDiaglabel at the start of each freshdraw.
    ''' </summary>
    Dim labeldisp As String
    ''' <summary>
    ''' Values above 1000 are treated everywhere in this class as combination numbers, and lower
    ''' values as load case numbers. The value is parsed from the leading number of cmbSelectcase's
    ''' text and stays 0 until a case is parsed.
    ''' </summary>
    Dim loadcasetodisp As Integer 'load case number selected for result diagrams
    Dim forcetype As Integer
    ''' <summary>
    ''' User scale read from txbScale. Its sign picks the side on which diagrams are drawn and its
    ''' size sets their height; zero makes the scale factor 0, so diagrams collapse onto the members
    ''' and labels are skipped.
    ''' </summary>
    Dim outscale As Double

    ''' <summary>
    ''' Node coordinates plus scaled displacements, indexed (node, axis 1 to 3) like
    ''' StrAnalysis.node. displacementnodecalculations fills it and trycoordfordisp projects it.
    ''' </summary>
    Dim displacednodes(,) As Double
    '***************rotational variables
    Dim modeltheta1 As Double
    Dim modeltheta2 As Double
    Dim modeltheta3 As Double
    ''' <summary>
    ''' Output of trycoord and trycoordfordisp: the projected x and y of the last node processed,
    ''' read straight after each call.
    ''' </summary>
    Dim midx As Double
    Dim midy As Double
    ''' <summary>
    ''' Rotation angles in radians about x, y and z, kept in elements 1 to 3; element 0 is not used.
    ''' </summary>
    Public theta(3) As Double
    Dim phi As Double
    ''' <summary>
    ''' Picture box height and width in pixels. They are refreshed before projection because
    ''' modelling and displacementnodecalculations read them for the fit factor.
    ''' </summary>
    Dim h As Integer
    Dim b As Integer
    ''' <summary>
    ''' Per-axis bounds of the unprojected coordinates. min is subtracted from every node before
    ''' projection, so each projected point starts from the model's lowest corner.
    ''' </summary>
    Dim max(3) As Double, min(3) As Double, diff(3) As Double
    ''' <summary>
    ''' The first two rows of the rotation matrix: rx1, ry1 and rz1 turn model x, y and z into
    ''' projected x, and rx2, ry2 and rz2 into projected y. With all angles zero they are 1, 0, 0
    ''' and 0, 1, 0, so z is dropped and the view looks along z.
    ''' </summary>
    Dim rx1, rx2, ry1, ry2, rz1, rz2 As Double
    ''' <summary>
    ''' Projected node coordinates, indexed by node number, before shift and magnification. Node
    ''' numbers above 50000 do not fit.
    ''' </summary>
    Dim pointx(50000), pointy(50000) As Double
    ''' <summary>
    ''' Pixels per projected unit: initialmagnifier times the zoom factor.
    ''' </summary>
    Dim magnifier As Double
    Dim initialmagnifier As Double
    Dim costheta(3), sintheta(3) As Double
    ''' <summary>
    ''' Bounds of the projected points. Their spans centre the drawing and set initialmagnifier.
    ''' </summary>
    Dim maxpx As Double, maxpy As Double, minpx As Double, minpy As Double
    ''' <summary>
    ''' Pan offsets in projected units, added before magnification. They also bring the smallest
    ''' projected x and y to 0, which the drawing's centring on half the span takes for granted.
    ''' </summary>
    Dim shiftx As Double, shifty As Double
    ''' <summary>
    ''' Copies of h and b taken at each freshdraw; pastesnapshottoexcel passes them to
    ''' StrAnalysis.copytoexcel.
    ''' </summary>
    Public pich As Integer
    Public picb As Integer
    ''' <summary>
    ''' Refers to the bitmap most recently saved by pastesnapshottoexcel.
    ''' </summary>
    Public graphicout As Bitmap
    Private backgroundcolor As Color
    Private elementcolor As Color
    Private nodecolor As Color
    Private resultcolor As Color
    ''' <summary>
    ''' Brushes created on the first freshdraw; the text colour buttons change their Color in place
    ''' instead of replacing them.
    ''' </summary>
    Private elemtextcolor As SolidBrush
    Private nodetextcolor As SolidBrush
    Private resulttextcolor As SolidBrush

    ''' <summary>
    ''' 0 until the first freshdraw sets the default colours and brushes, then 1, so later redraws
    ''' keep the user's choices.
    ''' </summary>
    Dim start As Integer
    ''' <summary>
    ''' Max, Min or Both, taken from cmbMaxminoption only when a combination is selected.
    ''' </summary>
    Dim combdispoption As String
    ''' <summary>
    ''' Paints the undeformed model and any force diagram into a new bitmap the size of PictureBox1,
    ''' then swaps it in. It needs pointx and pointy, the projected bounds, shiftx, shifty and
    ''' magnifier to be current, which freshdraw ensures by calling modelling first. Each screen
    ''' point is (projected value minus half the span, plus shift) times magnifier, plus half the
    ''' box size. y is negated, so larger model y appears higher on screen.
    ''' </summary>
    Sub drawmodel()

        g = PictureBox1.CreateGraphics()

        Dim backBmp As Bitmap = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Dim buff As Graphics = Graphics.FromImage(backBmp)
        Dim i, j As Integer
        ' Fill the whole bitmap first, because a new Bitmap starts out transparent.
        buff.FillRectangle(New SolidBrush(backgroundcolor), 0, 0, PictureBox1.Width, PictureBox1.Height)

        drawFormat.Alignment = StringAlignment.Near
        drawFormat.LineAlignment = StringAlignment.Center
        Dim forceend(4, 2) As Double
        Dim momvector(4) As Integer
        Dim enddisplacement(3) As Double
        Dim foranddis(3) As Double
        Dim force(3) As Double
        Dim nodedispstring As String
        Dim elemdispstring As String
        Dim pointend1, pointend2, pointend3, pointend4 As New Point
        Dim midpoint, axisend As New Point
        h = PictureBox1.Height
        b = PictureBox1.Width
        ''''**************************************************************************************
        ''drawing points to illustrated specific node
        For i = 1 To StrAnalysis.maxnodenos
            ' Example: minpx 0, maxpx 20, shiftx 0, magnifier 10 and b 400 map px 0 to (0 - 10) *
            ' 10 + 200 = 100 and px 20 to 300, so the model sits in the middle of the box. Point
            ' rounds each double result to a whole pixel.
            pointend1.X = (pointx(i) - (maxpx - minpx) / 2 + shiftx) * magnifier + b / 2
            ' Example: maxpy - minpy = 10, shifty 0, magnifier 10 and h 300 map py 10 to (-10 + 5)
            ' * 10 + 150 = 100 and py 0 to 200, above and below the centre.
            pointend1.Y = (-pointy(i) + (maxpy - minpy) / 2 + shifty) * magnifier + h / 2
            If nodedisp = 1 Then
                ' The label shows the value stored in renode for index i, not i itself.
                nodedispstring = CStr(StrAnalysis.renode(i))
                buff.DrawString(nodedispstring, fontnode, nodetextcolor, pointend1, drawFormat)
            End If
            If pointdisp = 1 Then
                ' A 4 by 4 pixel circle centred on the node, so its corner is 2 pixels up and to
                ' the left.
                momvector(1) = pointend1.X - 2
                momvector(2) = pointend1.Y - 2
                momvector(3) = 4
                momvector(4) = 4
                buff.DrawEllipse(pennode, momvector(1), momvector(2), momvector(3), momvector(4))
            End If
        Next

        'drawing line for element
        For i = 1 To StrAnalysis.maxelement1
            ' exelement maps displayed member i to a row of breakedelempart. Column 0 of that row
            ' holds the number of parts, and columns 1 onwards hold the part element numbers.
            ' Entries of zero are skipped.
            If StrAnalysis.exelement(i) <> 0 Then
                Dim ii, e, elem As Integer
                ' The member is drawn as one straight line from the start node of its first part
                ' to the end node of its last part. Example: parts 7, 8 and 9 give a line from
                ' element(7, 1) to element(9, 2), and the split nodes between them are not
                ' visited.
                ii = StrAnalysis.breakedelempart(StrAnalysis.exelement(i), 1)
                e = StrAnalysis.breakedelempart(StrAnalysis.exelement(i), StrAnalysis.breakedelempart(StrAnalysis.exelement(i), 0))
                pointend1.X = (pointx(StrAnalysis.element(ii, 1)) - (maxpx - minpx) / 2 + shiftx) * magnifier + b / 2
                pointend1.Y = (-pointy(StrAnalysis.element(ii, 1)) + (maxpy - minpy) / 2 + shifty) * magnifier + h / 2
                pointend2.X = (pointx(StrAnalysis.element(e, 2)) - (maxpx - minpx) / 2 + shiftx) * magnifier + b / 2
                pointend2.Y = (-pointy(StrAnalysis.element(e, 2)) + (maxpy - minpy) / 2 + shifty) * magnifier + h / 2

                buff.DrawLine(pen1, pointend1, pointend2)

                If elemdisp = 1 Then
                    ' The label uses the displayed member index i and is placed at the midpoint of
                    ' the drawn line.
                    elemdispstring = CStr(i)
                    midpoint.X = (pointend1.X + pointend2.X) / 2
                    midpoint.Y = (pointend1.Y + pointend2.Y) / 2
                    buff.DrawString(elemdispstring, fontelem, elemtextcolor, midpoint, drawFormat)
                End If

                If axisdisp = 1 Then
                    Dim nodei, nodej As Integer
                    nodei = StrAnalysis.element(ii, 1)
                    nodej = StrAnalysis.element(e, 2)
                    midpoint.X = (pointend1.X + pointend2.X) / 2
                    midpoint.Y = (pointend1.Y + pointend2.Y) / 2
                    Dim Nix As Double
                    Dim niy As Double
                    Dim niz As Double
                    Dim njx As Double
                    Dim njy As Double
                    Dim njz As Double
                    Dim length As Double
                    Nix = StrAnalysis.node(nodei, 1)
                    njx = StrAnalysis.node(nodej, 1)
                    niy = StrAnalysis.node(nodei, 2)
                    njy = StrAnalysis.node(nodej, 2)
                    niz = StrAnalysis.node(nodei, 3)
                    njz = StrAnalysis.node(nodej, 3)
                    ' Length of the whole member in model units, measured between its two end
                    ' nodes.
                    length = ((njx - Nix) ^ 2 + (njy - niy) ^ 2 + (njz - niz) ^ 2) ^ 0.5

                    For j = 1 To 3
                        ' A point one model unit beyond the member's midpoint, along its axis from
                        ' node i towards node j. Example: length 4 gives the factor (2 + 1) / 4 =
                        ' 0.75, so the point lies 3 units from node i.
                        enddisplacement(j) = (((StrAnalysis.node(nodej, j) - StrAnalysis.node(nodei, j)) * ((length / 2) + 1)) / length) + (StrAnalysis.node(nodei, j))
                    Next

                    Dim axisx, axisy As Double
                    ' Project that point with the rotation coefficients, then apply the pan shift
                    ' and magnification to get the end of the red axis line drawn from the
                    ' midpoint.
                    axisx = enddisplacement(1) * rx1 + enddisplacement(2) * ry1 + enddisplacement(3) * rz1
                    axisy = enddisplacement(1) * rx2 + enddisplacement(2) * ry2 + enddisplacement(3) * rz2

                    axisend.X = (axisx + shiftx) * magnifier + b / 2
                    axisend.Y = (-axisy + shifty) * magnifier + h / 2
                    buff.DrawLine(penaxisx, midpoint, axisend)


                End If
            End If
        Next

        '''**********************Force Diagram Drawing********************************************************
        If forcediagyesno = 1 Then
            ' Map the chosen name to the component index that finalforce and combforces take: 1 to
            ' 3 for forces, 4 to 6 for moments.
            Select Case forcediagdisp
                Case "Fx"
                    forcetype = 1
                Case "Fy"
                    forcetype = 2
                Case "Fz"
                    forcetype = 3
                Case "Mx"
                    forcetype = 4
                Case "My"
                    forcetype = 5
                Case "Mz"
                    forcetype = 6
            End Select

            Dim minmaxoffset As Integer
            ' Max and Both read combforces at slot forcetype, and Min reads slot forcetype + 6.
            ' Both later adds a second pass at + 6. Any other text, including an empty one, leaves
            ' minmaxoffset at 0.
            Select Case combdispoption
                Case "Max"
                    minmaxoffset = 0
                Case "Both"
                    minmaxoffset = 0
                Case "Min"
                    minmaxoffset = 6
            End Select

            Dim force1, force2, maxforce, minforce As Double
            ' Start the extremes far beyond any expected force so that the first value read
            ' replaces them.
            maxforce = -1.0E+17
            minforce = 1.0E+17
            Dim moveformaxmin, CB_Index As Integer
            ' Combinations are numbered from 1001; combinvindex turns that number into the
            ' position combforces uses.
            If loadcasetodisp >= 1001 Then
                CB_Index = StrAnalysis.combinvindex(loadcasetodisp) 'when a combination is selected in result tab, this function geive its index number in all combination array
            End If
            ' First pass: find the largest and smallest end values over every part of every
            ' member, so that a single scale fits the whole diagram.
            For i = 1 To StrAnalysis.maxelement1
                If StrAnalysis.exelement(i) <> 0 Then
                    Dim tempbreaked, e, p, r, elem, element1, element2 As Integer
                    tempbreaked = StrAnalysis.breakedelempart(StrAnalysis.exelement(i), 0)
                    For p = 1 To tempbreaked
                        element1 = StrAnalysis.breakedelempart(StrAnalysis.exelement(i), p)
                        element2 = element1
                        If loadcasetodisp < 1001 Then
                            force1 = StrAnalysis.finalforce(element1, 1, forcetype, loadcasetodisp)
                            force2 = StrAnalysis.finalforce(element2, 2, forcetype, loadcasetodisp)
                        Else
                            force1 = StrAnalysis.combforces(element1, 1, forcetype, (forcetype + minmaxoffset), CB_Index)
                            force2 = StrAnalysis.combforces(element2, 2, forcetype, (forcetype + minmaxoffset), CB_Index)
                        End If
                        maxforce = Math.Max(force1, maxforce)
                        maxforce = Math.Max(force2, maxforce)
                        minforce = Math.Min(force1, minforce)
                        minforce = Math.Min(force2, minforce)
                    Next
                    ' With Both selected on a combination, the second result set joins the
                    ' extremes, so the one scale covers both curves.
                    If combdispoption = "Both" And loadcasetodisp > 1000 Then
                        Dim temp As Integer
                        temp = StrAnalysis.breakedelempart(StrAnalysis.exelement(i), 0)
                        For p = 1 To temp
                            element1 = StrAnalysis.breakedelempart(StrAnalysis.exelement(i), p)
                            element2 = element1
                            force1 = StrAnalysis.combforces(element1, 1, forcetype, (forcetype + 6), CB_Index)
                            force2 = StrAnalysis.combforces(element2, 2, forcetype, (forcetype + 6), CB_Index)
                            maxforce = Math.Max(force1, maxforce)
                            maxforce = Math.Max(force2, maxforce)
                            minforce = Math.Min(force1, minforce)
                            minforce = Math.Min(force2, minforce)
                        Next
                    End If
                End If
            Next
            Dim scale As Double
            ' Scale so that the extreme with the largest magnitude is drawn outscale units from
            ' the member before the final factor. A zero extreme is left out of the comparison,
            ' because dividing by it would give infinity.
            If maxforce = 0 And minforce = 0 Then
                scale = 0
            ElseIf maxforce = 0 Then
                scale = Math.Abs(outscale / minforce)
            ElseIf minforce = 0 Then
                scale = Math.Abs(outscale / maxforce)
            Else
                scale = Math.Min(Math.Abs(outscale / maxforce), Math.Abs(outscale / minforce))
            End If
            If outscale = 0 Then
                scale = 0
            Else
                ' Apply the sign of outscale and a factor of 15. Example: maxforce 50, minforce
                ' -20 and outscale 2 give min(0.04, 0.1) = 0.04, then 0.04 * 15 = 0.6, so 50 is
                ' drawn 30 pixels off the member. A negative outscale flips the diagram to the
                ' other side.
                scale = outscale / Math.Abs(outscale) * scale * 10 * 1.5
            End If


            ' Second pass: draw each part's diagram as three lines, from its start node out to the
            ' offset start value, across to the offset end value, and back to its end node.
            For i = 1 To StrAnalysis.maxelement1
                If StrAnalysis.exelement(i) <> 0 Then
                    Dim tempbreaked, e, p, r, elem, element1, element2 As Integer
                    tempbreaked = StrAnalysis.breakedelempart(StrAnalysis.exelement(i), 0)
                    For p = 1 To tempbreaked
                        element1 = StrAnalysis.breakedelempart(StrAnalysis.exelement(i), p)
                        element2 = element1
                        If loadcasetodisp < 1001 Then
                            force1 = StrAnalysis.finalforce(element1, 1, forcetype, loadcasetodisp) * scale
                            force2 = StrAnalysis.finalforce(element2, 2, forcetype, loadcasetodisp) * scale
                        Else
                            force1 = StrAnalysis.combforces(element1, 1, forcetype, (forcetype + minmaxoffset), CB_Index) * scale
                            force2 = StrAnalysis.combforces(element2, 2, forcetype, (forcetype + minmaxoffset), CB_Index) * scale
                        End If
                        forceend(1, 1) = (pointx(StrAnalysis.element(element1, 1)) - (maxpx - minpx) / 2 + shiftx) * magnifier + b / 2
                        forceend(1, 2) = (-pointy(StrAnalysis.element(element1, 1)) + (maxpy - minpy) / 2 + shifty) * magnifier + h / 2
                        forceend(2, 1) = (pointx(StrAnalysis.element(element2, 2)) - (maxpx - minpx) / 2 + shiftx) * magnifier + b / 2
                        forceend(2, 2) = (-pointy(StrAnalysis.element(element2, 2)) + (maxpy - minpy) / 2 + shifty) * magnifier + h / 2

                        pointend1.X = forceend(1, 1)
                        pointend1.Y = forceend(1, 2)
                        pointend2.X = forceend(2, 1)
                        pointend2.Y = forceend(2, 2)
                        ' A part that is vertical on screen takes its offset along x. A horizontal
                        ' part takes it along y, subtracted because screen y grows downwards.
                        If forceend(2, 1) = forceend(1, 1) Then
                            pointend3.X = forceend(1, 1) + force1
                            pointend3.Y = forceend(1, 2)
                            pointend4.X = forceend(2, 1) + force2
                            pointend4.Y = forceend(2, 2)

                        ElseIf forceend(2, 2) = forceend(1, 2) Then
                            pointend3.X = forceend(1, 1)
                            pointend3.Y = forceend(1, 2) - force1
                            pointend4.X = forceend(2, 1)
                            pointend4.Y = forceend(2, 2) - force2
                        Else
                            Dim slope As Double
                            ' Other parts take the offset along (1, -1/slope), where slope is
                            ' measured in screen pixels. This direction is perpendicular to the
                            ' part's direction (1, slope), and both components are multiplied by
                            ' force * sqrt(1 + 1/slope^2). Example: slope 1 and a scaled force of
                            ' 10 give an offset of (14.1, -14.1).
                            slope = (forceend(2, 2) - forceend(1, 2)) / (forceend(2, 1) - forceend(1, 1))
                            pointend3.X = forceend(1, 1) + (force1 * Math.Sqrt(1 + 1 / slope ^ 2))
                            pointend3.Y = forceend(1, 2) - (force1 / slope) * Math.Sqrt(1 + 1 / slope ^ 2)
                            pointend4.X = forceend(2, 1) + (force2 * Math.Sqrt(1 + 1 / slope ^ 2))
                            pointend4.Y = forceend(2, 2) - (force2 / slope) * Math.Sqrt(1 + 1 / slope ^ 2)

                        End If
                        buff.DrawLine(penforce, pointend1, pointend3)
                        buff.DrawLine(penforce, pointend3, pointend4)
                        buff.DrawLine(penforce, pointend4, pointend2)
                        ' Dividing the scale back out shows the real value to one decimal. Labels
                        ' appear only at the start of the first part and the end of the last part,
                        ' and a scale of 0 skips them so nothing is divided by zero.
                        If labeldisp = "Yes" And p = 1 And scale <> 0 Then
                            buff.DrawString(CStr(Math.Round(force1 / scale, 1)), fontelem, resulttextcolor, pointend3, drawFormat)
                        End If
                        If labeldisp = "Yes" And p = StrAnalysis.breakedelempart(StrAnalysis.exelement(i), 0) And scale <> 0 Then
                            buff.DrawString(CStr(Math.Round(force2 / scale, 1)), fontelem, resulttextcolor, pointend4, drawFormat)
                        End If
                    Next
                    ' With Both selected on a combination, draw the second result set again with
                    ' the same scale, so both curves overlap on each member.
                    If loadcasetodisp >= 1001 And combdispoption = "Both" Then
                        Dim temp As Integer
                        temp = StrAnalysis.breakedelempart(StrAnalysis.exelement(i), 0)
                        For p = 1 To temp
                            element1 = StrAnalysis.breakedelempart(StrAnalysis.exelement(i), p)
                            element2 = element1
                            force1 = StrAnalysis.combforces(element1, 1, forcetype, (forcetype + 6), CB_Index) * scale
                            force2 = StrAnalysis.combforces(element2, 2, forcetype, (forcetype + 6), CB_Index) * scale

                            forceend(1, 1) = (pointx(StrAnalysis.element(element1, 1)) - (maxpx - minpx) / 2 + shiftx) * magnifier + b / 2
                            forceend(1, 2) = (-pointy(StrAnalysis.element(element1, 1)) + (maxpy - minpy) / 2 + shifty) * magnifier + h / 2
                            forceend(2, 1) = (pointx(StrAnalysis.element(element2, 2)) - (maxpx - minpx) / 2 + shiftx) * magnifier + b / 2
                            forceend(2, 2) = (-pointy(StrAnalysis.element(element2, 2)) + (maxpy - minpy) / 2 + shifty) * magnifier + h / 2

                            pointend1.X = forceend(1, 1)
                            pointend1.Y = forceend(1, 2)
                            pointend2.X = forceend(2, 1)
                            pointend2.Y = forceend(2, 2)
                            If forceend(2, 1) = forceend(1, 1) Then
                                pointend3.X = forceend(1, 1) + force1
                                pointend3.Y = forceend(1, 2)
                                pointend4.X = forceend(2, 1) + force2
                                pointend4.Y = forceend(2, 2)

                            ElseIf forceend(2, 2) = forceend(1, 2) Then
                                pointend3.X = forceend(1, 1)
                                pointend3.Y = forceend(1, 2) - force1
                                pointend4.X = forceend(2, 1)
                                pointend4.Y = forceend(2, 2) - force2
                            Else
                                Dim slope As Double
                                slope = (forceend(2, 2) - forceend(1, 2)) / (forceend(2, 1) - forceend(1, 1))
                                pointend3.X = forceend(1, 1) + (force1 * Math.Sqrt(1 + 1 / slope ^ 2))
                                pointend3.Y = forceend(1, 2) - (force1 / slope) * Math.Sqrt(1 + 1 / slope ^ 2)
                                pointend4.X = forceend(2, 1) + (force2 * Math.Sqrt(1 + 1 / slope ^ 2))
                                pointend4.Y = forceend(2, 2) - (force2 / slope) * Math.Sqrt(1 + 1 / slope ^ 2)

                            End If
                            buff.DrawLine(penforce, pointend1, pointend3)
                            buff.DrawLine(penforce, pointend3, pointend4)
                            buff.DrawLine(penforce, pointend4, pointend2)
                            If labeldisp = "Yes" And p = 1 And scale <> 0 Then
                                buff.DrawString(CStr(Math.Round(force1 / scale, 1)), fontelem, resulttextcolor, pointend3, drawFormat)
                            End If
                            If labeldisp = "Yes" And p = StrAnalysis.breakedelempart(StrAnalysis.exelement(i), 0) And scale <> 0 Then
                                buff.DrawString(CStr(Math.Round(force2 / scale, 1)), fontelem, resulttextcolor, pointend4, drawFormat)
                            End If
                        Next
                    End If

                End If
            Next
        End If

        ' Dispose the buffer's Graphics, show the new bitmap, and only then dispose the previous
        ' image, so the box never holds a disposed image.
        buff.Dispose()
        Dim oldimage As Image = PictureBox1.Image
        PictureBox1.Image = backBmp
        If oldimage IsNot Nothing Then oldimage.Dispose()

    End Sub

    ''' <summary>
    ''' Builds displacednodes from the node coordinates plus the chosen displacement components
    ''' scaled to the view. It then projects them into pointx and pointy with the current angles and
    ''' sets the projected bounds and initialmagnifier for drawmodelfordisplacements. Only load
    ''' cases (numbers up to 1000) move the nodes; a combination shows the undeformed coordinates.
    ''' </summary>
    Sub displacementnodecalculations()

        ''**************************************************************************************
        max(1) = -1.0E+09
        min(1) = 1.0E+09
        max(2) = -1.0E+09
        min(2) = 1.0E+09
        max(3) = -1.0E+09
        min(3) = 1.0E+09
        maxpx = -1.0E+09
        minpx = 1.0E+09
        maxpy = -1.0E+09
        minpy = 1.0E+09
        Dim i, j As Integer
        Dim dispx, dispy, dispz, absdisp, maxdisp, mindisp, scale As Double


        ' Find the largest displacement magnitude over the selected components. maxdisp and
        ' mindisp start at 0 and absdisp is never negative, so mindisp stays 0 and maxdisp ends as
        ' the largest magnitude.
        If loadcasetodisp < 1001 Then
            Select Case displacementdiagdisp
                Case "Dx"
                    For i = 1 To StrAnalysis.maxnodeno
                        dispx = StrAnalysis.displacements(i, 1, loadcasetodisp)
                        dispy = StrAnalysis.displacements(i, 2, loadcasetodisp) * 0
                        dispz = StrAnalysis.displacements(i, 3, loadcasetodisp) * 0
                        ' Components that are not selected were multiplied by 0, so this is the
                        ' length of the chosen components only. Example: Dxy with 0.03 and 0.04
                        ' gives 0.05.
                        absdisp = (dispx ^ 2 + dispy ^ 2 + dispz ^ 2) ^ 0.5
                        maxdisp = Math.Max(absdisp, maxdisp)
                        mindisp = Math.Min(absdisp, mindisp)
                    Next
                Case "Dy"
                    For i = 1 To StrAnalysis.maxnodeno
                        dispx = StrAnalysis.displacements(i, 1, loadcasetodisp) * 0
                        dispy = StrAnalysis.displacements(i, 2, loadcasetodisp)
                        dispz = StrAnalysis.displacements(i, 3, loadcasetodisp) * 0
                        absdisp = (dispx ^ 2 + dispy ^ 2 + dispz ^ 2) ^ 0.5
                        maxdisp = Math.Max(absdisp, maxdisp)
                        mindisp = Math.Min(absdisp, mindisp)
                    Next
                Case "Dz"
                    For i = 1 To StrAnalysis.maxnodeno
                        dispx = StrAnalysis.displacements(i, 1, loadcasetodisp) * 0
                        dispy = StrAnalysis.displacements(i, 2, loadcasetodisp) * 0
                        dispz = StrAnalysis.displacements(i, 3, loadcasetodisp)
                        absdisp = (dispx ^ 2 + dispy ^ 2 + dispz ^ 2) ^ 0.5
                        maxdisp = Math.Max(absdisp, maxdisp)
                        mindisp = Math.Min(absdisp, mindisp)
                    Next
                Case "Dxy"
                    For i = 1 To StrAnalysis.maxnodeno
                        dispx = StrAnalysis.displacements(i, 1, loadcasetodisp)
                        dispy = StrAnalysis.displacements(i, 2, loadcasetodisp)
                        dispz = StrAnalysis.displacements(i, 3, loadcasetodisp) * 0
                        absdisp = (dispx ^ 2 + dispy ^ 2 + dispz ^ 2) ^ 0.5
                        maxdisp = Math.Max(absdisp, maxdisp)
                        mindisp = Math.Min(absdisp, mindisp)
                    Next
                Case "Dyz"
                    For i = 1 To StrAnalysis.maxnodeno
                        dispx = StrAnalysis.displacements(i, 1, loadcasetodisp) * 0
                        dispy = StrAnalysis.displacements(i, 2, loadcasetodisp)
                        dispz = StrAnalysis.displacements(i, 3, loadcasetodisp)
                        absdisp = (dispx ^ 2 + dispy ^ 2 + dispz ^ 2) ^ 0.5
                        maxdisp = Math.Max(absdisp, maxdisp)
                        mindisp = Math.Min(absdisp, mindisp)
                    Next
                Case "Dxz"
                    For i = 1 To StrAnalysis.maxnodeno
                        dispx = StrAnalysis.displacements(i, 1, loadcasetodisp)
                        dispy = StrAnalysis.displacements(i, 2, loadcasetodisp) * 0
                        dispz = StrAnalysis.displacements(i, 3, loadcasetodisp)
                        absdisp = (dispx ^ 2 + dispy ^ 2 + dispz ^ 2) ^ 0.5
                        maxdisp = Math.Max(absdisp, maxdisp)
                        mindisp = Math.Min(absdisp, mindisp)
                    Next
                Case "Dxyz"
                    For i = 1 To StrAnalysis.maxnodeno
                        dispx = StrAnalysis.displacements(i, 1, loadcasetodisp)
                        dispy = StrAnalysis.displacements(i, 2, loadcasetodisp)
                        dispz = StrAnalysis.displacements(i, 3, loadcasetodisp)
                        absdisp = (dispx ^ 2 + dispy ^ 2 + dispz ^ 2) ^ 0.5
                        maxdisp = Math.Max(absdisp, maxdisp)
                        mindisp = Math.Min(absdisp, mindisp)
                    Next
            End Select
        End If

        ' Because mindisp is 0, a nonzero maxdisp takes the third branch, scale = |outscale /
        ' maxdisp|. All-zero displacements give a scale of 0.
        If maxdisp = 0 And mindisp = 0 Then
            scale = 0
        ElseIf maxdisp = 0 Then
            scale = Math.Abs(outscale / mindisp)
        ElseIf mindisp = 0 Then
            scale = Math.Abs(outscale / maxdisp)
        Else
            scale = Math.Min(Math.Abs(outscale / maxdisp), Math.Abs(outscale / mindisp))
        End If
        If outscale = 0 Then
            scale = 0
        Else
            ' Sign of outscale times a factor of 5. Example: maxdisp 0.02 and outscale 1 give 50 *
            ' 5 = 250, so the largest displacement moves its node 5 model units.
            scale = outscale / Math.Abs(outscale) * scale * 5
        End If
        ' Size the array to the node count. Entries the Select below does not fill stay 0.
        ReDim displacednodes(StrAnalysis.maxnodeno, 3)
        ' displacements() holds load cases only, so a combination's nodes keep their places.
        If loadcasetodisp > 1000 Then displacednodes = StrAnalysis.node.Clone()
        ' The empty selector used for combinations matches no case, so they keep the cloned
        ' coordinates. A load case with no component chosen also matches nothing, so its nodes
        ' stay at the zeros from the ReDim.
        Select Case If(loadcasetodisp > 1000, "", displacementdiagdisp)
            ' Each case adds the scaled displacement on the chosen axes and copies the coordinate
            ' unchanged on the other axes.
            Case "Dx"
                For i = 1 To StrAnalysis.maxnodeno
                    j = 1
                    dispx = StrAnalysis.displacements(i, j, loadcasetodisp)
                    displacednodes(i, j) = StrAnalysis.node(i, j) + (dispx * scale)
                    j = 2
                    dispy = 0
                    displacednodes(i, j) = StrAnalysis.node(i, j) + (dispy * scale)
                    j = 3
                    dispz = 0
                    displacednodes(i, j) = StrAnalysis.node(i, j) + (dispz * scale)
                Next
            Case "Dy"
                For i = 1 To StrAnalysis.maxnodeno
                    j = 1
                    dispx = 0
                    displacednodes(i, j) = StrAnalysis.node(i, j) + (dispx * scale)
                    j = 2
                    dispy = StrAnalysis.displacements(i, j, loadcasetodisp)
                    displacednodes(i, j) = StrAnalysis.node(i, j) + (dispy * scale)
                    j = 3
                    dispz = 0
                    displacednodes(i, j) = StrAnalysis.node(i, j) + (dispz * scale)
                Next
            Case "Dz"
                For i = 1 To StrAnalysis.maxnodeno
                    j = 1
                    dispx = 0
                    displacednodes(i, j) = StrAnalysis.node(i, j) + (dispx * scale)
                    j = 2
                    dispy = 0
                    displacednodes(i, j) = StrAnalysis.node(i, j) + (dispy * scale)
                    j = 3
                    dispz = StrAnalysis.displacements(i, j, loadcasetodisp)
                    displacednodes(i, j) = StrAnalysis.node(i, j) + (dispz * scale)
                Next
            Case "Dxy"
                For i = 1 To StrAnalysis.maxnodeno
                    j = 1
                    dispx = StrAnalysis.displacements(i, j, loadcasetodisp)
                    displacednodes(i, j) = StrAnalysis.node(i, j) + (dispx * scale)
                    j = 2
                    dispy = StrAnalysis.displacements(i, j, loadcasetodisp)
                    displacednodes(i, j) = StrAnalysis.node(i, j) + (dispy * scale)
                    j = 3
                    dispz = 0
                    displacednodes(i, j) = StrAnalysis.node(i, j) + (dispz * scale)
                Next
            Case "Dyz"
                For i = 1 To StrAnalysis.maxnodeno
                    j = 1
                    dispx = 0
                    displacednodes(i, j) = StrAnalysis.node(i, j) + (dispx * scale)
                    j = 2
                    dispy = StrAnalysis.displacements(i, j, loadcasetodisp)
                    displacednodes(i, j) = StrAnalysis.node(i, j) + (dispy * scale)
                    j = 3
                    dispz = StrAnalysis.displacements(i, j, loadcasetodisp)
                    displacednodes(i, j) = StrAnalysis.node(i, j) + (dispz * scale)
                Next
            Case "Dxz"
                For i = 1 To StrAnalysis.maxnodeno
                    j = 1
                    dispx = StrAnalysis.displacements(i, j, loadcasetodisp)
                    displacednodes(i, j) = StrAnalysis.node(i, j) + (dispx * scale)
                    j = 2
                    dispy = 0
                    displacednodes(i, j) = StrAnalysis.node(i, j) + (dispy * scale)
                    j = 3
                    dispz = StrAnalysis.displacements(i, j, loadcasetodisp)
                    displacednodes(i, j) = StrAnalysis.node(i, j) + (dispz * scale)
                Next
            Case "Dxyz"
                For i = 1 To StrAnalysis.maxnodeno
                    j = 1
                    dispx = StrAnalysis.displacements(i, j, loadcasetodisp)
                    displacednodes(i, j) = StrAnalysis.node(i, j) + (dispx * scale)
                    j = 2
                    dispy = StrAnalysis.displacements(i, j, loadcasetodisp)
                    displacednodes(i, j) = StrAnalysis.node(i, j) + (dispy * scale)
                    j = 3
                    dispz = StrAnalysis.displacements(i, j, loadcasetodisp)
                    displacednodes(i, j) = StrAnalysis.node(i, j) + (dispz * scale)
                Next
        End Select

        ' Bounds of the displaced shape, which trycoordfordisp subtracts before projection.
        For i = 1 To StrAnalysis.maxnodeno
            For j = 1 To 3
                max(j) = Math.Max(displacednodes(i, j), max(j))
                min(j) = Math.Min(displacednodes(i, j), min(j))

            Next

        Next

        ' The coefficients are recomputed on every pass, but the sines and cosines of all three
        ' angles are current only after the pass for j = 3. Read them only after the loop.
        For j = 1 To 3
            costheta(j) = Math.Cos(theta(j))
            sintheta(j) = Math.Sin(theta(j))
            diff(j) = max(j) - min(j)
            rx1 = costheta(2) * costheta(3)
            rx2 = costheta(3) * sintheta(2) * sintheta(1) + sintheta(3) * costheta(1)
            ry1 = -sintheta(3) * costheta(2)
            ry2 = -sintheta(3) * sintheta(2) * sintheta(1) + costheta(3) * costheta(1)
            rz1 = sintheta(2)
            rz2 = -costheta(2) * sintheta(1)

        Next

        ' Project every displaced node and track the projected bounds used for centring and
        ' sizing.
        For i = 1 To StrAnalysis.maxnodeno
            trycoordfordisp(i) ' this function calculated the coordinate of point to be draw
            pointx(i) = midx
            pointy(i) = midy
            maxpx = Math.Max(midx, maxpx)
            maxpy = Math.Max(midy, maxpy)
            minpx = Math.Min(midx, minpx)
            minpy = Math.Min(midy, minpy)
        Next
        ' Fit factor: the smaller of box width over projected x span and box height over projected
        ' y span, divided by 1.25 so the limiting direction fills 80% of the box. Example: b 500,
        ' h 400 and spans 20 and 10 give min(25, 40) / 1.25 = 20. A zero span gives an infinite
        ' ratio, so the other direction decides.
        initialmagnifier = Math.Min((Math.Abs(b / (maxpx - minpx))), (Math.Abs(h / (maxpy - minpy))))
        initialmagnifier = initialmagnifier / 1.25
    End Sub


    ''' <summary>
    ''' Paints the shape projected by displacementnodecalculations: node marks and numbers at the
    ''' displaced positions, and members as straight lines between their displaced end nodes. When
    ''' labels are on and a load case is selected, it also writes each node's displacement
    ''' magnitude. It relies on the same shared projection state and screen formula as drawmodel.
    ''' </summary>
    Sub drawmodelfordisplacements()

        g = PictureBox1.CreateGraphics()
        Dim backBmp As Bitmap = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Dim buff As Graphics = Graphics.FromImage(backBmp)
        Dim i, j As Integer

        buff.FillRectangle(New SolidBrush(backgroundcolor), 0, 0, PictureBox1.Width, PictureBox1.Height)

        drawFormat.Alignment = StringAlignment.Near
        drawFormat.LineAlignment = StringAlignment.Center
        Dim forceend(4, 2) As Double
        Dim momvector(4) As Integer
        Dim enddisplacement(3) As Double
        Dim foranddis(3) As Double
        Dim force(3) As Double
        Dim nodedispstring As String
        Dim elemdispstring As String
        Dim pointend1, pointend2, pointend3 As New Point
        h = PictureBox1.Height
        b = PictureBox1.Width
        ''''**************************************************************************************
        ''drawing points to illustrated specific node
        For i = 1 To StrAnalysis.maxnodenos
            pointend1.X = (pointx(i) - (maxpx - minpx) / 2 + shiftx) * magnifier + b / 2
            pointend1.Y = (-pointy(i) + (maxpy - minpy) / 2 + shifty) * magnifier + h / 2
            If nodedisp = 1 Then
                nodedispstring = CStr(StrAnalysis.renode(i))
                buff.DrawString(nodedispstring, fontnode, nodetextcolor, pointend1, drawFormat)
            End If
            If pointdisp = 1 Then
                momvector(1) = pointend1.X - 2
                momvector(2) = pointend1.Y - 2
                momvector(3) = 4
                momvector(4) = 4
                buff.DrawEllipse(pennode, momvector(1), momvector(2), momvector(3), momvector(4))
            End If
        Next

        'drawing line for element
        For i = 1 To StrAnalysis.maxelement1
            If StrAnalysis.exelement(i) <> 0 Then
                Dim ii, e, elem As Integer
                ii = StrAnalysis.breakedelempart(StrAnalysis.exelement(i), 1)
                e = StrAnalysis.breakedelempart(StrAnalysis.exelement(i), StrAnalysis.breakedelempart(StrAnalysis.exelement(i), 0))
                pointend1.X = (pointx(StrAnalysis.element(ii, 1)) - (maxpx - minpx) / 2 + shiftx) * magnifier + b / 2
                pointend1.Y = (-pointy(StrAnalysis.element(ii, 1)) + (maxpy - minpy) / 2 + shifty) * magnifier + h / 2
                pointend2.X = (pointx(StrAnalysis.element(e, 2)) - (maxpx - minpx) / 2 + shiftx) * magnifier + b / 2
                pointend2.Y = (-pointy(StrAnalysis.element(e, 2)) + (maxpy - minpy) / 2 + shifty) * magnifier + h / 2

                buff.DrawLine(pen1, pointend1, pointend2)
                If elemdisp = 1 Then
                    elemdispstring = CStr(i)
                    pointend3.X = (pointend1.X + pointend2.X) / 2
                    pointend3.Y = (pointend1.Y + pointend2.Y) / 2
                    buff.DrawString(elemdispstring, fontelem, elemtextcolor, pointend3, drawFormat)
                End If
            End If
        Next
        ' ************** displacements and rotation value pointing *************************

        If labeldisp = "Yes" And loadcasetodisp < 1001 Then
            Dim dispx, dispy, dispz, absdisp As Double
            Select Case displacementdiagdisp
                Case "Dx"
                    For i = 1 To StrAnalysis.maxnodenos
                        dispx = StrAnalysis.displacements(i, 1, loadcasetodisp)
                        dispy = StrAnalysis.displacements(i, 2, loadcasetodisp) * 0
                        dispz = StrAnalysis.displacements(i, 3, loadcasetodisp) * 0
                        absdisp = (dispx ^ 2 + dispy ^ 2 + dispz ^ 2) ^ 0.5
                        pointend1.X = (pointx(i) - (maxpx - minpx) / 2 + shiftx) * magnifier + b / 2
                        pointend1.Y = (-pointy(i) + (maxpy - minpy) / 2 + shifty) * magnifier + h / 2
                        buff.DrawString(CStr(Math.Round(absdisp, 4)), fontelem, resulttextcolor, pointend1, drawFormat)
                    Next
                Case "Dy"
                    For i = 1 To StrAnalysis.maxnodenos
                        dispx = StrAnalysis.displacements(i, 1, loadcasetodisp) * 0
                        dispy = StrAnalysis.displacements(i, 2, loadcasetodisp)
                        dispz = StrAnalysis.displacements(i, 3, loadcasetodisp) * 0
                        absdisp = (dispx ^ 2 + dispy ^ 2 + dispz ^ 2) ^ 0.5
                        pointend1.X = (pointx(i) - (maxpx - minpx) / 2 + shiftx) * magnifier + b / 2
                        pointend1.Y = (-pointy(i) + (maxpy - minpy) / 2 + shifty) * magnifier + h / 2
                        buff.DrawString(CStr(Math.Round(absdisp, 4)), fontelem, resulttextcolor, pointend1, drawFormat)
                    Next
                Case "Dz"
                    For i = 1 To StrAnalysis.maxnodenos
                        dispx = StrAnalysis.displacements(i, 1, loadcasetodisp) * 0
                        dispy = StrAnalysis.displacements(i, 2, loadcasetodisp) * 0
                        dispz = StrAnalysis.displacements(i, 3, loadcasetodisp)
                        absdisp = (dispx ^ 2 + dispy ^ 2 + dispz ^ 2) ^ 0.5
                        pointend1.X = (pointx(i) - (maxpx - minpx) / 2 + shiftx) * magnifier + b / 2
                        pointend1.Y = (-pointy(i) + (maxpy - minpy) / 2 + shifty) * magnifier + h / 2
                        buff.DrawString(CStr(Math.Round(absdisp, 4)), fontelem, resulttextcolor, pointend1, drawFormat)
                    Next
                Case "Dxy"
                    For i = 1 To StrAnalysis.maxnodenos
                        dispx = StrAnalysis.displacements(i, 1, loadcasetodisp)
                        dispy = StrAnalysis.displacements(i, 2, loadcasetodisp)
                        dispz = StrAnalysis.displacements(i, 3, loadcasetodisp) * 0
                        absdisp = (dispx ^ 2 + dispy ^ 2 + dispz ^ 2) ^ 0.5
                        pointend1.X = (pointx(i) - (maxpx - minpx) / 2 + shiftx) * magnifier + b / 2
                        pointend1.Y = (-pointy(i) + (maxpy - minpy) / 2 + shifty) * magnifier + h / 2
                        buff.DrawString(CStr(Math.Round(absdisp, 4)), fontelem, resulttextcolor, pointend1, drawFormat)
                    Next
                Case "Dyz"
                    For i = 1 To StrAnalysis.maxnodenos
                        dispx = StrAnalysis.displacements(i, 1, loadcasetodisp) * 0
                        dispy = StrAnalysis.displacements(i, 2, loadcasetodisp)
                        dispz = StrAnalysis.displacements(i, 3, loadcasetodisp)
                        absdisp = (dispx ^ 2 + dispy ^ 2 + dispz ^ 2) ^ 0.5
                        pointend1.X = (pointx(i) - (maxpx - minpx) / 2 + shiftx) * magnifier + b / 2
                        pointend1.Y = (-pointy(i) + (maxpy - minpy) / 2 + shifty) * magnifier + h / 2
                        buff.DrawString(CStr(Math.Round(absdisp, 4)), fontelem, resulttextcolor, pointend1, drawFormat)
                    Next
                Case "Dxz"
                    For i = 1 To StrAnalysis.maxnodenos
                        dispx = StrAnalysis.displacements(i, 1, loadcasetodisp)
                        dispy = StrAnalysis.displacements(i, 2, loadcasetodisp) * 0
                        dispz = StrAnalysis.displacements(i, 3, loadcasetodisp)
                        absdisp = (dispx ^ 2 + dispy ^ 2 + dispz ^ 2) ^ 0.5
                        pointend1.X = (pointx(i) - (maxpx - minpx) / 2 + shiftx) * magnifier + b / 2
                        pointend1.Y = (-pointy(i) + (maxpy - minpy) / 2 + shifty) * magnifier + h / 2
                        buff.DrawString(CStr(Math.Round(absdisp, 4)), fontelem, resulttextcolor, pointend1, drawFormat)
                    Next
                Case "Dxyz"
                    For i = 1 To StrAnalysis.maxnodenos
                        dispx = StrAnalysis.displacements(i, 1, loadcasetodisp)
                        dispy = StrAnalysis.displacements(i, 2, loadcasetodisp)
                        dispz = StrAnalysis.displacements(i, 3, loadcasetodisp)
                        absdisp = (dispx ^ 2 + dispy ^ 2 + dispz ^ 2) ^ 0.5
                        pointend1.X = (pointx(i) - (maxpx - minpx) / 2 + shiftx) * magnifier + b / 2
                        pointend1.Y = (-pointy(i) + (maxpy - minpy) / 2 + shifty) * magnifier + h / 2
                        buff.DrawString(CStr(Math.Round(absdisp, 4)), fontelem, resulttextcolor, pointend1, drawFormat)
                    Next
            End Select
        End If

        ' Same buffer swap as in drawmodel: the old image is disposed only after the new one is
        ' shown.
        buff.Dispose()
        Dim oldimage As Image = PictureBox1.Image
        PictureBox1.Image = backBmp
        If oldimage IsNot Nothing Then oldimage.Dispose()
    End Sub
    Private Sub Button12_Click(sender As System.Object, e As System.EventArgs) Handles Button12.Click
        isometricview()
    End Sub

    ''' <summary>
    ''' Resets zoom and pan to 0 and the angles to 30, 30 and 0 degrees, and writes the angles into
    ''' the text boxes so they agree with theta. Each control change can raise its own handler and
    ''' redraw with partly updated values; the closing freshdraw paints with every value set.
    ''' </summary>
    Sub isometricview()
        scrollZoom.Value = 0
        txbZoom.Text = CStr(scrollZoom.Value)
        Hsizescrollbar.Value = 0
        VsizeScrollBar.Value = 0
        theta(1) = (30 / 180) * Math.PI
        theta(2) = (30 / 180) * Math.PI
        theta(3) = (0 / 180) * Math.PI
        txbAnglex.Text = CStr(30)
        txbAngleY.Text = CStr(30)
        txbAngleZ.Text = CStr(0)
        freshdraw()
    End Sub
    ''' <summary>
    ''' Projects the undeformed nodes from StrAnalysis.node into pointx and pointy with the current
    ''' angles, and sets the projected bounds and initialmagnifier for drawmodel. It reads b and h,
    ''' so freshdraw must set them first. The steps match displacementnodecalculations without the
    ''' displacement part.
    ''' </summary>
    Sub modelling()
        ''**************************************************************************************

        max(1) = -1.0E+09
        min(1) = 1.0E+09
        max(2) = -1.0E+09
        min(2) = 1.0E+09
        max(3) = -1.0E+09
        min(3) = 1.0E+09
        maxpx = -1.0E+09
        minpx = 1.0E+09
        maxpy = -1.0E+09
        minpy = 1.0E+09
        Dim i, j As Integer

        ' Per-axis bounds; trycoord subtracts min from every node, so projection starts from the
        ' model's lowest corner.
        For i = 1 To StrAnalysis.maxnodeno
            For j = 1 To 3
                max(j) = Math.Max(StrAnalysis.node(i, j), max(j))
                min(j) = Math.Min(StrAnalysis.node(i, j), min(j))
            Next
        Next
        ' Example: theta of 30, 30 and 0 degrees gives rx1 0.866, ry1 0, rz1 0.5, rx2 0.25, ry2
        ' 0.866 and rz2 -0.433, read after the last pass.
        For j = 1 To 3
            costheta(j) = Math.Cos(theta(j))
            sintheta(j) = Math.Sin(theta(j))
            diff(j) = max(j) - min(j)
            rx1 = costheta(2) * costheta(3)
            rx2 = costheta(3) * sintheta(2) * sintheta(1) + sintheta(3) * costheta(1)
            ry1 = -sintheta(3) * costheta(2)
            ry2 = -sintheta(3) * sintheta(2) * sintheta(1) + costheta(3) * costheta(1)
            rz1 = sintheta(2)
            rz2 = -costheta(2) * sintheta(1)

        Next

        For i = 1 To StrAnalysis.maxnodeno
            trycoord(i) ' this function calculated the coordinate of point to be draw
            pointx(i) = midx
            pointy(i) = midy
            maxpx = Math.Max(midx, maxpx)
            maxpy = Math.Max(midy, maxpy)
            minpx = Math.Min(midx, minpx)
            minpy = Math.Min(midy, minpy)
        Next
        ' Same fit rule as the displaced view: the limiting direction fills 80% of the box.
        initialmagnifier = Math.Min((Math.Abs(b / (maxpx - minpx))), (Math.Abs(h / (maxpy - minpy))))
        initialmagnifier = initialmagnifier / 1.25


    End Sub
    ''' <summary>
    ''' Projects one node by subtracting the per-axis minimum and applying the two rotation rows,
    ''' leaving the result in midx and midy. var is Single, so coordinates are rounded to single
    ''' precision first. The return value is always 1, and modelling ignores it. Example: with all
    ''' angles zero and min at 0, node (3, 4, 5) gives midx 3 and midy 4.
    ''' </summary>
    Function trycoord(ByVal nodeid) ' this function is to calculate the coordinates of each point acc to orientation angle and calculated for each node
        Dim var(3) As Single
        For i As Integer = 1 To 3
            var(i) = StrAnalysis.node(nodeid, i) - min(i)
        Next


        midx = var(1) * rx1 + var(2) * ry1 + var(3) * rz1
        midy = var(1) * rx2 + var(2) * ry2 + var(3) * rz2
        trycoord = 1
    End Function

    ''' <summary>
    ''' Same projection as trycoord, applied to displacednodes with the bounds of the displaced
    ''' shape.
    ''' </summary>
    Function trycoordfordisp(ByVal nodeid) ' this function is to calculate the coordinates of each point acc to orientation angle and calculated for each node
        Dim var(3) As Single
        For i As Integer = 1 To 3
            var(i) = displacednodes(nodeid, i) - min(i)
        Next


        midx = var(1) * rx1 + var(2) * ry1 + var(3) * rz1
        midy = var(1) * rx2 + var(2) * ry2 + var(3) * rz2
        trycoordfordisp = 1
    End Function

    ''' <summary>
    ''' Copies the scroll value into its text box, then reloads all three angles from the boxes and
    ''' converts degrees to radians, so theta always matches what the boxes show. Val reads
    ''' non-numeric text as 0.
    ''' </summary>
    Private Sub Scrollx_ValueChanged(sender As System.Object, e As System.EventArgs) Handles Scrollx.ValueChanged
        txbAnglex.Text = CStr(Scrollx.Value)
        theta(1) = Val(txbAnglex.Text) * Math.PI / 180
        theta(2) = Val(txbAngleY.Text) * Math.PI / 180
        theta(3) = Val(txbAngleZ.Text) * Math.PI / 180


        freshdraw()
    End Sub

    ''' <summary>
    ''' Same steps as the x handler, driven by the y scroll bar.
    ''' </summary>
    Private Sub ScrollY_ValueChanged(sender As System.Object, e As System.EventArgs) Handles ScrollY.ValueChanged

        txbAngleY.Text = CStr(ScrollY.Value)
        theta(1) = Val(txbAnglex.Text) * Math.PI / 180
        theta(2) = Val(txbAngleY.Text) * Math.PI / 180
        theta(3) = Val(txbAngleZ.Text) * Math.PI / 180

        freshdraw()
    End Sub

    ''' <summary>
    ''' Same steps as the x handler, driven by the z scroll bar.
    ''' </summary>
    Private Sub ScrollZ_ValueChanged(sender As System.Object, e As System.EventArgs) Handles ScrollZ.ValueChanged
        txbAngleZ.Text = CStr(ScrollZ.Value)
        theta(1) = Val(txbAnglex.Text) * Math.PI / 180
        theta(2) = Val(txbAngleY.Text) * Math.PI / 180
        theta(3) = Val(txbAngleZ.Text) * Math.PI / 180

        freshdraw()
    End Sub

    ''' <summary>
    ''' A typed angle from 0 to 360 moves the scroll bar, whose ValueChanged reloads theta and
    ''' redraws; values outside that range are ignored. When the scroll bar itself set the text,
    ''' writing the same value back raises no further ValueChanged, so the pair does not loop.
    ''' </summary>
    Private Sub txbAnglex_TextChanged(sender As System.Object, e As System.EventArgs) Handles txbAnglex.TextChanged
        If Val(txbAnglex.Text) < 361 And Val(txbAnglex.Text) >= 0 Then
            Scrollx.Value = Val(txbAnglex.Text)
            Scrollx.Update()
        End If

    End Sub

    Private Sub txbAngleY_TextChanged(sender As System.Object, e As System.EventArgs) Handles txbAngleY.TextChanged
        If Val(txbAngleY.Text) < 361 And Val(txbAngleY.Text) >= 0 Then
            ScrollY.Value = Val(txbAngleY.Text)
            ScrollY.Update()
        End If


    End Sub
    Private Sub txbAngleZ_TextChanged(sender As System.Object, e As System.EventArgs) Handles txbAngleZ.TextChanged
        If Val(txbAngleZ.Text) < 361 And Val(txbAngleZ.Text) >= 0 Then
            ScrollZ.Value = Val(txbAngleZ.Text)
            ScrollZ.Update()
        End If


    End Sub
    ''' <summary>
    ''' On every activation, when neither diagram is on, hide the result controls and reset the
    ''' scale text to 1, which through txbScale_TextChanged also moves scrollScale. Then redraw.
    ''' </summary>
    Private Sub Graphic_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        If chbForceDiagram.Checked = False And chbDisp.Checked = False Then
            chbDiaglabel.Visible = False
            rdbResFxDx.Visible = False
            rdbResFyDy.Visible = False
            rdbResFzDz.Visible = False
            rdbResMxDxy.Visible = False
            rdbResMyDyz.Visible = False
            rdbResMzDxz.Visible = False
            rdbDxyz.Visible = False
            gbScale.Visible = False
            txbScale.Text = CStr(1)
            gbCaseno.Visible = False
            gbMaxminoption.Visible = False
        End If
        freshdraw()
    End Sub
    ' All Events Call Freshdraw
    Private Sub Graphic_ResizeEnd(sender As Object, e As System.EventArgs) Handles Me.ResizeEnd
        freshdraw()
    End Sub

    Private Sub Hsizescrollbar_ValueChanged(sender As System.Object, e As System.EventArgs) Handles Hsizescrollbar.ValueChanged
        freshdraw()
    End Sub

    Private Sub VsizeScrollBar_ValueChanged(sender As System.Object, e As System.EventArgs) Handles VsizeScrollBar.ValueChanged
        freshdraw()

    End Sub

    ''' <summary>
    ''' Saves the image currently shown in PictureBox1 as Snapshot-N.bmp in StrAnalysis.path, using
    ''' the first N from 1 that Dir does not find. It then calls StrAnalysis.copytoexcel with the
    ''' box width and height recorded at the last freshdraw. PictureBox1.Image is Nothing until a
    ''' draw has run.
    ''' </summary>
    Sub pastesnapshottoexcel()
        Dim backBmp As Bitmap = Nothing
        Dim rect As Rectangle
        rect.Height = PictureBox1.Height
        rect.Width = PictureBox1.Width

        Dim i As Integer
        i = 1
        backBmp = PictureBox1.Image
        graphicout = backBmp
        picpath = IO.Path.Combine(StrAnalysis.path, "Snapshot-" & CStr(i) & ".bmp")

        ' Dir returns an empty string when no file matches, so the loop stops at the first free
        ' name. Example: if Snapshot-1 and Snapshot-2 exist, the file becomes Snapshot-3.
        While Dir(picpath) <> ""
            i = i + 1
            picpath = IO.Path.Combine(StrAnalysis.path, "Snapshot-" & CStr(i) & ".bmp")
        End While
        backBmp.Save(picpath, Imaging.ImageFormat.Bmp)
        StrAnalysis.copytoexcel(picb, pich)
    End Sub

    ''' <summary>
    ''' Single redraw entry point: copies control values into the shared fields, then projects and
    ''' draws either the plain model with optional force diagrams or the displaced shape. Order
    ''' matters. h and b come before projection because the fit factor reads them, projection comes
    ''' before the shifts because they use the projected bounds, and shifts and magnifier come
    ''' before drawing.
    ''' </summary>
    Sub freshdraw()
        ' Each pan step moves the view by 1% of the projected span. With span 20, minpx 0 and
        ' Hsizescrollbar at 10: Posx = -10 and shiftx = -2.
        Dim Posx As Integer = -1 * Hsizescrollbar.Value
        Dim Posy As Integer = -1 * VsizeScrollBar.Value
        Dim zoomval As Single
        zoomval = Me.scrollZoom.Value
        txbZoom.Text = CStr(scrollZoom.Value)


        If chbDiaglabel.Checked = True Then
            labeldisp = "Yes"
        Else
            labeldisp = "No"
        End If
        ' The scale box follows the scroll bar, and outscale is read back from the box below.
        txbScale.Text = CStr(scrollScale.Value)
        Dim j As String
        Dim z As String
        j = " -("
        ' Case items look like "1002 -(CB)- name", and the text before " -(" is the number: InStr
        ' gives 5 and Left takes 4 characters, "1002". Text without the marker leaves
        ' loadcasetodisp unchanged.
        z = InStr(cmbSelectcase.Text, j)
        If z Then
            loadcasetodisp = Strings.Left(cmbSelectcase.Text, z - 1)
        End If
        ' Combination results also need the Max, Min or Both choice.
        If loadcasetodisp > 1000 Then
            combdispoption = cmbMaxminoption.Text
        End If

        outscale = Val(txbScale.Text)


        '***************************
        zoomval = 1.1 ^ zoomval


        If start = 0 Then
            backgroundcolor = Color.White
            elementcolor = Color.Black
            nodecolor = Color.Brown
            resultcolor = Color.Blue
            elemtextcolor = New SolidBrush(Color.Black)
            nodetextcolor = New SolidBrush(Color.Brown)
            resulttextcolor = New SolidBrush(Color.Blue)
            start = 1
        End If
        ' Pens pick up colour changes here on every redraw.
        pen1.Color = elementcolor
        pennode.Color = nodecolor
        h = PictureBox1.Height
        b = PictureBox1.Width
        pich = h
        picb = b
        ' Displacement mode replaces the undeformed projection; force diagrams are always drawn
        ' over the undeformed model.
        If chbDisp.Checked = False Then
            modelling()
            shiftx = (maxpx - minpx) / 100 * Posx - minpx
            ' minpy is added rather than subtracted because y is negated in the drawing formula.
            shifty = (maxpy - minpy) / 100 * Posy + minpy
            magnifier = initialmagnifier * zoomval
            drawmodel()
            Exit Sub
        Else
            displacementnodecalculations()
            shiftx = (maxpx - minpx) / 100 * Posx - minpx
            shifty = (maxpy - minpy) / 100 * Posy + minpy
            magnifier = initialmagnifier * zoomval
            drawmodelfordisplacements()
        End If


    End Sub

    ''' <summary>
    ''' Whatever ColorDialog1.Color holds when the dialog closes is applied, including after a
    ''' cancel, when it keeps the colour from its last use.
    ''' </summary>
    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles Button4.Click
        ColorDialog1.ShowDialog()
        elementcolor = ColorDialog1.Color
        txbElemcol.Text = elementcolor.Name
        freshdraw()
    End Sub

    ''' <summary>
    ''' The background colour fills the whole buffer at the start of each draw.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        ColorDialog1.ShowDialog()
        backgroundcolor = ColorDialog1.Color
        txbBackcolor.Text = backgroundcolor.Name
        freshdraw()
    End Sub

    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        ColorDialog1.ShowDialog()
        nodecolor = ColorDialog1.Color
        txbNodcol.Text = nodecolor.Name
        freshdraw()
    End Sub

    Private Sub scrollZoom_ValueChanged(sender As System.Object, e As System.EventArgs) Handles scrollZoom.ValueChanged
        freshdraw()
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        pastesnapshottoexcel()
    End Sub

    Private Sub txbZoom_TextChanged(sender As System.Object, e As System.EventArgs) Handles txbZoom.TextChanged

        If Val(txbZoom.Text) < 101 And Val(txbZoom.Text) >= -101 Then
            scrollZoom.Value = Val(txbZoom.Text)
            scrollZoom.Update()
        End If
    End Sub

    ''' <summary>
    ''' Changes the existing brush in place; the brush exists only after the first freshdraw.
    ''' </summary>
    Private Sub Button6_Click(sender As System.Object, e As System.EventArgs) Handles Button6.Click
        ColorDialog1.ShowDialog()
        nodetextcolor.Color = ColorDialog1.Color
        txbNodetextcol.Text = ColorDialog1.Color.Name
        freshdraw()
    End Sub

    ''' <summary>
    ''' Each display check box sets its 1 or 0 flag and redraws.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chbNodeno.CheckedChanged
        If chbNodeno.Checked = True Then
            nodedisp = 1
        End If
        If chbNodeno.Checked = False Then
            nodedisp = 0
        End If
        freshdraw()
    End Sub

    Private Sub CheckBox2_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chbElemno.CheckedChanged
        If chbElemno.Checked = True Then
            elemdisp = 1
        End If
        If chbElemno.Checked = False Then
            elemdisp = 0
        End If
        freshdraw()
    End Sub

    Private Sub chkAxis_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkAxis.CheckedChanged
        If chkAxis.Checked = True Then
            axisdisp = 1
        End If
        If chkAxis.Checked = False Then
            axisdisp = 0
        End If
        freshdraw()

    End Sub

    Private Sub chbPointnode_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chbPointnode.CheckedChanged
        If chbPointnode.Checked = True Then
            pointdisp = 1
        End If
        If chbPointnode.Checked = False Then
            pointdisp = 0
        End If
        freshdraw()
    End Sub

    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs) Handles Button5.Click
        ColorDialog1.ShowDialog()
        elemtextcolor.Color = ColorDialog1.Color
        txbElemtextcol.Text = ColorDialog1.Color.Name
        freshdraw()
    End Sub

    ''' <summary>
    ''' Switching force diagrams on turns displacement mode off, relabels the six shared radio
    ''' buttons as force components, hides the Dxyz option and refills the case list. The case and
    ''' scale groups stay hidden until a component is chosen. Unchecking chbDisp here raises its
    ''' handler, whose all-off branch does not run because this box is already checked.
    ''' </summary>
    Private Sub chbForceDiagram_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chbForceDiagram.CheckedChanged
        If chbForceDiagram.Checked = True Then

            forcediagyesno = 1
            chbDisp.Checked = False
            displacementdiagyesno = 0
            forcediagdisp = ""

            chbDiaglabel.Visible = False
            rdbResFxDx.Text = "Fx - Axial"
            rdbResFyDy.Text = "Fy - Shear Y"
            rdbResFzDz.Text = "Fz - Shear Z"
            rdbResMxDxy.Text = "Mx - Torsion"
            rdbResMyDyz.Text = "My - Moment Y"
            rdbResMzDxz.Text = "Mz - Moment Z"

            rdbResFxDx.Visible = True
            rdbResFyDy.Visible = True
            rdbResFzDz.Visible = True
            rdbResMxDxy.Visible = True
            rdbResMyDyz.Visible = True
            rdbResMzDxz.Visible = True
            rdbDxyz.Visible = False

            gbScale.Visible = False
            gbCaseno.Visible = False
            Dim ArrList1 As New ArrayList
            Dim i As Integer
            ' Load cases are listed from 1 and combinations by their own numbers. Every parser treats
            ' numbers above 1000 as combinations, so load case numbers must stay below 1001.
            For i = 1 To StrAnalysis.maximumloadcasenos
                ArrList1.Add(i.ToString + " -(LC)- " + StrAnalysis.loadcasenames(i))
            Next
            If StrAnalysis.maxnoofcomb <> 0 Then
                For i = 1 To StrAnalysis.maxnoofcomb
                    ' Combinations are listed by their combindexno numbers, so the parsed number
                    ' goes straight to combinvindex in drawmodel.
                    ArrList1.Add(StrAnalysis.combindexno(i).ToString + " -(CB)- " + StrAnalysis.combname(i))
                Next
            End If
            ' Clearing the list does not reset loadcasetodisp; it keeps the last parsed number
            ' until a new item is parsed.
            cmbSelectcase.Items.Clear()
            cmbSelectcase.Items.AddRange(ArrList1.ToArray())
        End If

        ' With both modes off, hide every result control.
        If chbForceDiagram.Checked = False And chbDisp.Checked = False Then
            forcediagyesno = 0
            displacementdiagyesno = 0
            chbDiaglabel.Visible = False
            rdbResFxDx.Visible = False
            rdbResFyDy.Visible = False
            rdbResFzDz.Visible = False
            rdbResMxDxy.Visible = False
            rdbResMyDyz.Visible = False
            rdbResMzDxz.Visible = False
            rdbDxyz.Visible = False

            gbScale.Visible = False
            gbCaseno.Visible = False
        End If



    End Sub

    ''' <summary>
    ''' Numbers above 1000 are combinations, which need the Max and Min choice. Showing or hiding
    ''' that group raises gbMaxminoption_VisibleChanged, which refills its list.
    ''' </summary>
    Private Sub cmbSelectcase_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbSelectcase.SelectedIndexChanged
        Dim j As String
        Dim z As String
        j = " -("
        z = InStr(cmbSelectcase.Text, j)
        If z Then
            loadcasetodisp = Strings.Left(cmbSelectcase.Text, z - 1)
        End If
        If loadcasetodisp >= 1001 Then
            gbMaxminoption.Visible = True
        Else
            gbMaxminoption.Visible = False
        End If

        freshdraw()


    End Sub

    ''' <summary>
    ''' CheckedChanged also fires when a button is cleared, so only the newly checked button does
    ''' any work. The same button means Fx in force mode and Dx in displacement mode. The redraw
    ''' waits until a case has been parsed, while loadcasetodisp is still 0.
    ''' </summary>
    Private Sub rdbResFx_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rdbResFxDx.CheckedChanged

        If rdbResFxDx.Checked = True Then

            If chbForceDiagram.Checked = True Then
                forcediagdisp = "Fx"
            ElseIf chbDisp.Checked = True Then
                displacementdiagdisp = "Dx"
            End If

            gbCaseno.Visible = True
            gbScale.Visible = True
            chbDiaglabel.Visible = True


            Dim j As String
            Dim z As String
            j = " -("
            z = InStr(cmbSelectcase.Text, j)
            If z Then
                loadcasetodisp = Strings.Left(cmbSelectcase.Text, z - 1)
            End If
            If loadcasetodisp <> 0 Then
                freshdraw()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Fy in force mode, Dy in displacement mode; otherwise the same steps as the Fx handler.
    ''' </summary>
    Private Sub rdbResFy_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rdbResFyDy.CheckedChanged

        If rdbResFyDy.Checked = True Then

            If chbForceDiagram.Checked = True Then
                forcediagdisp = "Fy"
            ElseIf chbDisp.Checked = True Then
                displacementdiagdisp = "Dy"
            End If


            gbCaseno.Visible = True
            gbScale.Visible = True
            chbDiaglabel.Visible = True
            Dim j As String
            Dim z As String
            j = " -("
            z = InStr(cmbSelectcase.Text, j)
            If z Then
                loadcasetodisp = Strings.Left(cmbSelectcase.Text, z - 1)
            End If
            If loadcasetodisp <> 0 Then
                freshdraw()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Fz in force mode, Dz in displacement mode; otherwise the same steps as the Fx handler.
    ''' </summary>
    Private Sub rdbResFz_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rdbResFzDz.CheckedChanged

        If rdbResFzDz.Checked = True Then

            If chbForceDiagram.Checked = True Then
                forcediagdisp = "Fz"
            ElseIf chbDisp.Checked = True Then
                displacementdiagdisp = "Dz"
            End If

            gbCaseno.Visible = True
            gbScale.Visible = True
            chbDiaglabel.Visible = True
            Dim j As String
            Dim z As String
            j = " -("
            z = InStr(cmbSelectcase.Text, j)
            If z Then
                loadcasetodisp = Strings.Left(cmbSelectcase.Text, z - 1)
            End If
            If loadcasetodisp <> 0 Then
                freshdraw()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mx pairs with Dxy because the radio buttons are shared: a moment in force mode is a
    ''' two-component displacement in the other mode.
    ''' </summary>
    Private Sub rdbResMx_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rdbResMxDxy.CheckedChanged

        If rdbResMxDxy.Checked = True Then

            If chbForceDiagram.Checked = True Then
                forcediagdisp = "Mx"
            ElseIf chbDisp.Checked = True Then
                displacementdiagdisp = "Dxy"
            End If

            gbCaseno.Visible = True
            gbScale.Visible = True
            chbDiaglabel.Visible = True
            Dim j As String
            Dim z As String
            j = " -("
            z = InStr(cmbSelectcase.Text, j)
            If z Then
                loadcasetodisp = Strings.Left(cmbSelectcase.Text, z - 1)
            End If
            If loadcasetodisp <> 0 Then
                freshdraw()
            End If
        End If

    End Sub

    ''' <summary>
    ''' My in force mode, Dyz in displacement mode; otherwise the same steps as the Fx handler.
    ''' </summary>
    Private Sub rdbResMy_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rdbResMyDyz.CheckedChanged

        If rdbResMyDyz.Checked = True Then

            If chbForceDiagram.Checked = True Then
                forcediagdisp = "My"
            ElseIf chbDisp.Checked = True Then
                displacementdiagdisp = "Dyz"
            End If
            gbCaseno.Visible = True
            gbScale.Visible = True
            chbDiaglabel.Visible = True
            Dim j As String
            Dim z As String
            j = " -("
            z = InStr(cmbSelectcase.Text, j)
            If z Then
                loadcasetodisp = Strings.Left(cmbSelectcase.Text, z - 1)
            End If
            If loadcasetodisp <> 0 Then
                freshdraw()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Mz in force mode, Dxz in displacement mode; otherwise the same steps as the Fx handler.
    ''' </summary>
    Private Sub rdbResMz_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rdbResMzDxz.CheckedChanged

        If rdbResMzDxz.Checked = True Then

            If chbForceDiagram.Checked = True Then
                forcediagdisp = "Mz"
            ElseIf chbDisp.Checked = True Then
                displacementdiagdisp = "Dxz"
            End If

            gbCaseno.Visible = True
            gbScale.Visible = True
            chbDiaglabel.Visible = True
            Dim j As String
            Dim z As String
            j = " -("
            z = InStr(cmbSelectcase.Text, j)
            If z Then
                loadcasetodisp = Strings.Left(cmbSelectcase.Text, z - 1)
            End If
            If loadcasetodisp <> 0 Then
                freshdraw()
            End If
        End If

    End Sub

    Private Sub scrollScale_ValueChanged(sender As System.Object, e As System.EventArgs) Handles scrollScale.ValueChanged
        freshdraw()
    End Sub

    ''' <summary>
    ''' A typed value from -101 to 100 is copied to the scroll bar, whose ValueChanged redraws;
    ''' freshdraw then rewrites this text from the scroll value.
    ''' </summary>
    Private Sub txbScale_TextChanged(sender As System.Object, e As System.EventArgs) Handles txbScale.TextChanged
        If Val(txbScale.Text) < 101 And Val(txbScale.Text) >= -101 Then
            scrollScale.Value = Val(txbScale.Text)
            scrollScale.Update()
        End If
    End Sub

    Private Sub cmbMaxminoption_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbMaxminoption.SelectedIndexChanged
        freshdraw()
    End Sub

    ''' <summary>
    ''' Mirror of the force diagram handler: turns force mode off, relabels the radio buttons as
    ''' displacement components, shows Dxyz and refills the case list. Unchecking chbForceDiagram
    ''' here raises its handler, whose all-off branch is skipped because this box is checked.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged_1(sender As System.Object, e As System.EventArgs) Handles chbDisp.CheckedChanged
        If chbDisp.Checked = True Then
            chbForceDiagram.Checked = False
            displacementdiagyesno = 1
            forcediagyesno = 0
            displacementdiagdisp = ""


            chbDiaglabel.Visible = False
            rdbResFxDx.Text = "Dx"
            rdbResFyDy.Text = "Dy"
            rdbResFzDz.Text = "Dz"
            rdbResMxDxy.Text = "Dxy"
            rdbResMyDyz.Text = "Dyz"
            rdbResMzDxz.Text = "Dxz"
            rdbDxyz.Text = "Dxyz"
            rdbResFxDx.Visible = True
            rdbResFyDy.Visible = True
            rdbResFzDz.Visible = True
            rdbResMxDxy.Visible = True
            rdbResMyDyz.Visible = True
            rdbResMzDxz.Visible = True
            rdbDxyz.Visible = True
            gbScale.Visible = False
            gbCaseno.Visible = False

            Dim ArrList1 As New ArrayList
            Dim i As Integer
            For i = 1 To StrAnalysis.maximumloadcasenos
                ArrList1.Add(i.ToString + " -(LC)- " + StrAnalysis.loadcasenames(i))
            Next
            If StrAnalysis.maxnoofcomb <> 0 Then
                For i = 1 To StrAnalysis.maxnoofcomb
                    ArrList1.Add(StrAnalysis.combindexno(i).ToString + " -(CB)- " + StrAnalysis.combname(i))
                Next
            End If
            cmbSelectcase.Items.Clear()
            cmbSelectcase.Items.AddRange(ArrList1.ToArray())
        End If

        If chbForceDiagram.Checked = False And chbDisp.Checked = False Then
            forcediagyesno = 0
            displacementdiagyesno = 0
            chbDiaglabel.Visible = False
            rdbResFxDx.Visible = False
            rdbResFyDy.Visible = False
            rdbResFzDz.Visible = False
            rdbResMxDxy.Visible = False
            rdbResMyDyz.Visible = False
            rdbResMzDxz.Visible = False
            rdbDxyz.Visible = False


            gbScale.Visible = False
            gbCaseno.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Fires both when the group is shown and when it is hidden. Displacement mode offers Max and
    ''' Min, while force mode adds Both, which draws two curves per member. Until an item is picked,
    ''' the text is empty and drawmodel treats it like Max.
    ''' </summary>
    Private Sub gbMaxminoption_VisibleChanged(sender As Object, e As System.EventArgs) Handles gbMaxminoption.VisibleChanged

        If chbDisp.Checked = True Then
            Dim ArrList2 As New ArrayList
            ArrList2.Add("Max")
            ArrList2.Add("Min")
            cmbMaxminoption.Items.Clear()
            cmbMaxminoption.Items.AddRange(ArrList2.ToArray())
        End If

        If chbForceDiagram.Checked = True Then
            Dim ArrList2 As New ArrayList
            ArrList2.Add("Max")
            ArrList2.Add("Min")
            ArrList2.Add("Both")
            cmbMaxminoption.Items.Clear()
            cmbMaxminoption.Items.AddRange(ArrList2.ToArray())
        End If

    End Sub

    Private Sub chbDiaglabel_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chbDiaglabel.CheckedChanged
        freshdraw()
    End Sub

    ''' <summary>
    ''' Changes the result label brush in place; force and displacement labels both use it.
    ''' </summary>
    Private Sub Button7_Click(sender As System.Object, e As System.EventArgs) Handles Button7.Click
        ColorDialog1.ShowDialog()
        resulttextcolor.Color = ColorDialog1.Color
        txbRestextcol.Text = ColorDialog1.Color.Name
        freshdraw()
    End Sub

    Private Sub Button8_Click(sender As System.Object, e As System.EventArgs) Handles Button8.Click
        ColorDialog1.ShowDialog()
        resultcolor = ColorDialog1.Color
        txbResultcol.Text = ColorDialog1.Color.Name
        freshdraw()
    End Sub

    ''' <summary>
    ''' Visible only in displacement mode, where it selects all three components; in force mode it
    ''' clears forcediagdisp.
    ''' </summary>
    Private Sub rdbDxyz_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rdbDxyz.CheckedChanged

        If rdbDxyz.Checked = True Then

            If chbForceDiagram.Checked = True Then
                forcediagdisp = ""
            ElseIf chbDisp.Checked = True Then
                displacementdiagdisp = "Dxyz"
            End If

            gbCaseno.Visible = True
            gbScale.Visible = True
            chbDiaglabel.Visible = True


            Dim j As String
            Dim z As String
            j = " -("
            z = InStr(cmbSelectcase.Text, j)
            If z Then
                loadcasetodisp = Strings.Left(cmbSelectcase.Text, z - 1)
            End If
            If loadcasetodisp <> 0 Then
                freshdraw()
            End If
        End If

    End Sub

End Class
