' Reads a DXF file's ENTITIES section line by line and turns lightweight polylines and,
' optionally, circles into coordinate tables supplied by the caller. Each polyline is filed by its
' layer: layer VOID goes to void_inicoord and any other layer to inicoord. Straight vertices are
' copied, and bulged segments are expanded into points along the arc. Circles become rows of
' diameter and centre in inireinfcoord. Row 0, column 0 of each table receives its point count,
' and the highest vertex found is reported back through the ByRef maxima.
Imports System.IO
Imports Microsoft.VisualBasic.FileIO


Public Class Helper
    Public soft_name As String
    Sub New()
        soft_name = My.Settings.App_Name
    End Sub
    ''' <summary>
    ''' Returns 0 and sets EndAnalysis to "Exit" when the path is not a .dxf file or does not exist,
    ''' and returns 1 after a full scan. The three tables are filled from row 1 without resizing, so
    ''' the caller has to allocate enough rows for every vertex and generated arc point. Columns 1
    ''' and 2 hold x and y, and circle rows also use column 3. Values are taken from the DXF text
    ''' format's alternating group-code and value lines.
    ''' </summary>
    Public Shared Function Import_a_dxf_New(ByVal dxf_path As String, ByVal reinforcement_type As String, ByRef EndAnalysis As String, ByRef voidexists As Boolean, ByRef void_inicoord(,) As Double, ByRef inicoord(,) As Double, ByRef inireinfcoord(,) As Double, ByRef maxx_forTransfer As Double, ByRef maxy_forTransfer As Double)

        Dim mathpi As Double = Math.PI
        ' Progress and input errors are appended to the status box on Start rather than thrown.
        Start.txbStatus.AppendText(Environment.NewLine & "-->> Importing ' " & dxf_path & " ' ")
        ' ToUpper makes the extension check case-insensitive, so "part.dxf" passes as well as
        ' "PART.DXF".
        If Not Path.GetExtension(dxf_path).ToUpper = ".DXF" Then
            EndAnalysis = "Exit"
            Start.txbStatus.AppendText(Environment.NewLine & "-->> Error: Please provide a DXF File only to import.")

            Return 0

        End If
        If Not File.Exists(dxf_path) = True Then
            EndAnalysis = "Exit"
            Start.txbStatus.AppendText(Environment.NewLine & "-->> Error: DXF File does not exist. Please Check.")

            Return 0
        End If

        ' The whole file is held in memory, and every position below is an index into this array,
        ' counted as EntitiesStartAtRow plus the running offset ii_RowCount.
        Dim DXFRows As String() = File.ReadAllLines(dxf_path)
        ' Write cursors start at 1 because row 0 of each table is kept for the final counts.
        Dim void_r As Integer = 1
        Dim shape_r As Integer = 1
        Dim reinff_r As Integer = 1

        Dim ii_RowCount As Integer = 0
        ''flag to indicate til which row the header and table info in the file is (howmany rows to skip) ENTITIES start not required these many times but it is ok
        Dim EntitiesStartAtRow As Integer
        ' Only the first line reading ENTITIES counts; if none exists, the offset stays 0 and
        ' scanning starts at the top of the file.
        For i As Integer = 0 To DXFRows.Length - 1
            If DXFRows(i).Trim = "ENTITIES" Then
                EntitiesStartAtRow = i
                Exit For
            End If
        Next
        ' Scanning starts on the ENTITIES line itself and moves forward until a line reads ENDSEC;
        ' without an ENDSEC after that point, the reads run past the last row and throw.
        Dim searched_data As String = DXFRows(EntitiesStartAtRow + ii_RowCount).Trim
        ' Shared by void and shape vertices, so maxY is seeded by whichever polyline vertex comes
        ' first rather than by the initial 0, which matters when every y is negative.
        Dim new_row As Integer = 0
        Dim pline_Layer As String
        Dim guess_Layer_at As Integer
        Dim arc1K As Double
        Dim arc2K As Double
        Dim arc_code As Double

        Dim iniX As Double
        Dim iniY As Double
        Dim maxY As Double = 0
        Dim maxX As Double
        Dim an_arc_id As String
        Dim arccheck As Integer
        Dim arcpointcounter As Integer
        Dim index_arc_end_code As Integer
        voidexists = False
        While Not searched_data = "ENDSEC"

            ' AcDbPolyline marks a lightweight polyline; its layer, group code 8, sits earlier in
            ' the entity, after the AcDbEntity marker.
            If searched_data = "AcDbPolyline" Then
                pline_Layer = ""
                guess_Layer_at = -1
                DXFRows(EntitiesStartAtRow + ii_RowCount + guess_Layer_at).Trim()
                ' Looks back at most 49 lines for AcDbEntity and keeps its negative offset in
                ' arccheck, so the forward scan below starts from that marker.
                While guess_Layer_at > -50
                    If DXFRows(EntitiesStartAtRow + ii_RowCount + guess_Layer_at).Trim() = "AcDbEntity" Then
                        arccheck = guess_Layer_at
                        Exit While
                    End If
                    guess_Layer_at -= 1
                End While
                guess_Layer_at = arccheck
                ' Walks toward the polyline marker and takes the line after the first "8" as the
                ' layer name; if no 8 line is met, the layer stays empty and the polyline is
                ' treated as a shape.
                While guess_Layer_at <= 0
                    If DXFRows(EntitiesStartAtRow + ii_RowCount + guess_Layer_at).Trim() = "8" Then
                        pline_Layer = DXFRows(EntitiesStartAtRow + ii_RowCount + guess_Layer_at + 1).Trim()
                        Exit While
                    End If
                    guess_Layer_at += 1
                End While
                ' vbTextCompare ignores case, so "void" or "Void" also send the polyline to the
                ' void table.
                If StrComp(pline_Layer, "VOID", vbTextCompare) = 0 Then
                    voidexists = True
                    index_arc_end_code = 0
                    ' Remembers where this polyline's first point lands, so a bulge on its last
                    ' vertex can close the arc back to that point.
                    Dim void_first As Integer = void_r
                    ' Moves two lines past the marker. From here, gcode is the current line and
                    ' valcode the line two below, both held as Object, so comparing them with
                    ' numbers converts the text at run time.
                    ii_RowCount += 2
                    Dim gcode As Object = DXFRows(EntitiesStartAtRow + ii_RowCount).Trim()
                    Dim valcode As Object = DXFRows(EntitiesStartAtRow + ii_RowCount + 2).Trim()
                    ' Until the first vertex is found, the loop steps one line at a time, hunting
                    ' for a 10 line with a 20 line two below it. After that it steps in code/value
                    ' pairs and stops at the next group code 0, which begins the following entity.
                    Do While (Not gcode = 0) Or index_arc_end_code = 0
                        If (gcode = 10 And valcode = 20) Then
                            index_arc_end_code = 1
                            ' Coordinates are scaled by 1/1000, so an x of 2500 is stored as 2.5.
                            void_inicoord(void_r, 1) = DXFRows(EntitiesStartAtRow + ii_RowCount + 1).Trim() / 1000
                            void_inicoord(void_r, 2) = DXFRows(EntitiesStartAtRow + ii_RowCount + 3).Trim() / 1000
                            If new_row = 0 Then
                                maxY = void_inicoord(void_r, 2)
                                new_row = 1
                            End If
                            ' maxY keeps the largest y seen so far, and maxX takes the x of the
                            ' latest vertex whose y equals it, so on a tie the later vertex wins;
                            ' generated arc points update neither.
                            maxY = Math.Max(void_inicoord(void_r, 2), maxY)
                            If void_inicoord(void_r, 2) = maxY Then
                                maxX = void_inicoord(void_r, 1)
                            End If
                            void_r += 1
                        ElseIf gcode = 42 AndAlso index_arc_end_code = 1 AndAlso CDbl(DXFRows(EntitiesStartAtRow + ii_RowCount + 1).Trim()) <> 0 Then
                            arc_code = DXFRows(EntitiesStartAtRow + ii_RowCount + 1).Trim()
                            an_arc_id = ""
                            ' The bulge sign gives the direction: negative turns clockwise and
                            ' positive counter-clockwise; only the magnitude is used from here on.
                            If arc_code < 0 Then
                                an_arc_id = "CLOCKWISE"
                            Else
                                an_arc_id = "COUNTER-CLOCKWISE"
                            End If
                            arc_code = Math.Abs(arc_code)
                            'x1 and y1 ARE ORIGIN OF ARC
                            arc1K = void_inicoord(void_r - 1, 1)
                            arc2K = void_inicoord(void_r - 1, 2)
                            'next entity
                            If DXFRows(EntitiesStartAtRow + ii_RowCount + 2).Trim() = 10 Then
                                iniX = DXFRows(EntitiesStartAtRow + ii_RowCount + 3).Trim() / 1000
                                iniY = DXFRows(EntitiesStartAtRow + ii_RowCount + 5).Trim() / 1000
                            Else
                                iniX = void_inicoord(void_first, 1)
                                iniY = void_inicoord(void_first, 2)
                            End If

                            'by trigonometry
                            Dim pq As Double 'given chord
                            ' pq is the chord length between the arc's start point and end point.
                            pq = ((arc1K - iniX) ^ 2 + (arc2K - iniY) ^ 2) ^ 0.5
                            Dim dist_op As Double
                            ' The sagitta (arc height over the chord mid-point) is half the chord
                            ' times the bulge magnitude.
                            dist_op = pq * 0.5 * arc_code
                            Dim theta As Double
                            ' The included angle is four times the arctangent of the bulge; for
                            ' example, a chord from (0,0) to (2,0) with bulge 1 gives pq 2,
                            ' dist_op 1 and theta π, a semicircle.
                            theta = 4 * Math.Atan(arc_code)
                            Dim R As Double
                            ' Radius from half chord over sin(theta/2); the semicircle example
                            ' gives R = 1 / sin(π/2) = 1.
                            R = pq * 0.5 / Math.Sin(theta / 2)
                            Dim midx As Double    'end points of  line which is perpendicular to chord joining arc end
                            Dim midy As Double
                            Dim midx2 As Double
                            Dim midy2 As Double
                            Dim mid_Axis As Double
                            Dim mid_Ayis As Double
                            mid_Axis = (arc1K + iniX) / 2
                            mid_Ayis = (arc2K + iniY) / 2
                            ' The two possible centres lie on the chord's perpendicular bisector,
                            ' one on each side, at distance √(R² − (pq/2)²) along the unit normal
                            ' (arc2K − iniY, iniX − arc1K)/pq. In the semicircle example that
                            ' distance is 0, and both candidates meet at (1,0).
                            midx = mid_Axis + (Math.Sqrt(R ^ 2 - (pq / 2) ^ 2) * (arc2K - iniY)) / pq
                            midy = mid_Ayis + (Math.Sqrt(R ^ 2 - (pq / 2) ^ 2) * (iniX - arc1K)) / pq
                            midx2 = mid_Axis - (Math.Sqrt(R ^ 2 - (pq / 2) ^ 2) * (arc2K - iniY)) / pq
                            midy2 = mid_Ayis - (Math.Sqrt(R ^ 2 - (pq / 2) ^ 2) * (iniX - arc1K)) / pq
                            'using midx, midy=arc ki end
                            'midx2,midy2 apne last point ke kareeb hoga

                            Dim pqend As Double
                            ' Direction from the end point to the first candidate centre; compared
                            ' below with the direction from the end point to the start point.
                            pqend = Math.Atan2(midy - iniY, midx - iniX)
                            Dim pqstart As Double
                            pqstart = Math.Atan2(arc2K - iniY, arc1K - iniX)
                            Dim vb6_strtorAngle2 As Double
                            vb6_strtorAngle2 = Math.Atan2(midy2 - iniY, midx2 - iniX)

                            Dim thetaa As Double
                            Dim thetamax As Double
                            ' In the isosceles triangle formed by the chord and two radii, the
                            ' base angle at the end point has magnitude π/2 − theta/2, which is
                            ' thetamax; thetaa measures that angle for the first candidate, and
                            ' its sign shows which side of the chord it lies on.
                            thetaa = pqend - pqstart
                            thetamax = (mathpi / 2) - (theta / 2)
                            ' Atan2 differences can be off by a whole multiple of π, so
                            ' asin(sin()) folds thetaa into −π/2..π/2 before the magnitudes are
                            ' compared again at 8 decimals.
                            If Not Math.Round(Math.Abs(thetaa), 8) = Math.Round(Math.Abs(thetamax), 8) Then
                                thetaa = Math.Asin(Math.Sin(thetaa))
                            End If
                            ' A remaining mismatch only shows a message box; the import continues
                            ' with the values already computed.
                            If Not Math.Round(Math.Abs(thetaa), 8) = Math.Round(Math.Abs(thetamax), 8) Then
                                MsgBox("DXF cannot be imported due to Technical Error." & vbNewLine & "Please report the problem.", vbCritical, My.Settings.App_Name)
                            End If
                            Dim arccenx As Double
                            Dim arcceny As Double
                            ' A sagitta below R means the arc is smaller than a semicircle (theta
                            ' < π). The centre is picked from the two candidates by direction and
                            ' the sign of thetaa, with the choice swapped for larger arcs.
                            If dist_op < (R) Then
                                If (StrComp(an_arc_id, "CLOCKWISE") = 0) Or (thetaa > 0) Then
                                    arccenx = midx2
                                    arcceny = midy2
                                Else
                                    arccenx = midx
                                    arcceny = midy
                                End If
                            Else
                                If (StrComp(an_arc_id, "CLOCKWISE") = 0) Or (thetaa > 0) Then
                                    arccenx = midx
                                    arcceny = midy
                                Else
                                    arccenx = midx2
                                    arcceny = midy2
                                End If
                            End If
                            Dim deltathetaa As Double
                            ' The step angle is the smallest of 5°, a fifth of theta, and 0.1/R
                            ' (arc length 0.1 per step). Assigning theta/step to an Integer rounds
                            ' it, and dividing theta by count + 1 spaces that many interior points
                            ' evenly. For example, theta π/2 with R 1 gives a 5° step, count 18
                            ' and a final step of π/38, about 0.0827.
                            deltathetaa = Math.Min(Math.Min((5 * mathpi / 180), theta / 5), 0.1 / R)
                            arcpointcounter = theta / deltathetaa
                            deltathetaa = theta / (arcpointcounter + 1)
                            ' A negative step walks the points clockwise around the centre.
                            If StrComp(an_arc_id, "CLOCKWISE") = 0 Then
                                deltathetaa = -deltathetaa
                            End If
                            Dim newrotga As Double
                            ' Points start from the start vertex's angle about the chosen centre.
                            ' The first generated point follows that vertex, and the last lies one
                            ' step short of the end point, which the next 10/20 pair or the
                            ' closing step supplies.
                            newrotga = Math.Atan2(arc2K - arcceny, arc1K - arccenx)
                            For ininin = 1 To arcpointcounter
                                void_inicoord(void_r, 1) = arccenx + R * Math.Cos((ininin * deltathetaa) + newrotga)
                                void_inicoord(void_r, 2) = arcceny + R * Math.Sin((ininin * deltathetaa) + newrotga)
                                void_r += 1
                            Next

                        End If
                        ' After the first vertex, the cursor moves in code/value pairs; before it,
                        ' the cursor moves one line at a time so the hunt can line up with a 10
                        ' code.
                        If index_arc_end_code = 1 Then
                            ii_RowCount += 2
                            gcode = DXFRows(EntitiesStartAtRow + ii_RowCount).Trim()
                            valcode = DXFRows(EntitiesStartAtRow + ii_RowCount + 2).Trim()
                        Else
                            ii_RowCount += 1
                            gcode = DXFRows(EntitiesStartAtRow + ii_RowCount).Trim()
                            valcode = DXFRows(EntitiesStartAtRow + ii_RowCount + 2).Trim()
                        End If
                    Loop
                Else

                    ' Non-void polylines get the same walk and arc expansion, writing to inicoord
                    ' through shape_r and closing a final bulge back to shape_first.
                    index_arc_end_code = 0
                    Dim shape_first As Integer = shape_r
                    ii_RowCount += 2
                    Dim gcode As Object = DXFRows(EntitiesStartAtRow + ii_RowCount).Trim()
                    Dim valcode As Object = DXFRows(EntitiesStartAtRow + ii_RowCount + 2).Trim()
                    Do While (Not gcode = 0) Or index_arc_end_code = 0
                        If (gcode = 10 And valcode = 20) Then
                            index_arc_end_code = 1
                            inicoord(shape_r, 1) = DXFRows(EntitiesStartAtRow + ii_RowCount + 1).Trim() / 1000
                            inicoord(shape_r, 2) = DXFRows(EntitiesStartAtRow + ii_RowCount + 3).Trim() / 1000
                            If new_row = 0 Then
                                maxY = inicoord(shape_r, 2)
                                new_row = 1
                            End If
                            maxY = Math.Max(inicoord(shape_r, 2), maxY)
                            If inicoord(shape_r, 2) = maxY Then
                                maxX = inicoord(shape_r, 1)
                            End If
                            shape_r += 1

                        ElseIf gcode = 42 AndAlso index_arc_end_code = 1 AndAlso CDbl(DXFRows(EntitiesStartAtRow + ii_RowCount + 1).Trim()) <> 0 Then
                            arc_code = DXFRows(EntitiesStartAtRow + ii_RowCount + 1).Trim()
                            an_arc_id = ""
                            If arc_code < 0 Then
                                an_arc_id = "CLOCKWISE"
                            Else
                                an_arc_id = "COUNTER-CLOCKWISE"
                            End If
                            arc_code = Math.Abs(arc_code)
                            'x1 and y1 ARE ORIGIN OF ARC
                            arc1K = inicoord(shape_r - 1, 1)
                            arc2K = inicoord(shape_r - 1, 2)
                            'next entity
                            If DXFRows(EntitiesStartAtRow + ii_RowCount + 2).Trim() = 10 Then
                                iniX = DXFRows(EntitiesStartAtRow + ii_RowCount + 3).Trim() / 1000
                                iniY = DXFRows(EntitiesStartAtRow + ii_RowCount + 5).Trim() / 1000
                            Else
                                iniX = inicoord(shape_first, 1)
                                iniY = inicoord(shape_first, 2)
                            End If

                            'by trigonometry
                            Dim pq As Double 'given chord
                            pq = ((arc1K - iniX) ^ 2 + (arc2K - iniY) ^ 2) ^ 0.5
                            Dim dist_op As Double
                            dist_op = pq * 0.5 * arc_code
                            Dim theta As Double
                            theta = 4 * Math.Atan(arc_code)
                            Dim R As Double
                            R = pq * 0.5 / Math.Sin(theta / 2)
                            Dim midx As Double    'end points of  line which is perpendicular to chord joining arc end
                            Dim midy As Double
                            Dim midx2 As Double
                            Dim midy2 As Double
                            Dim mid_Axis As Double
                            Dim mid_Ayis As Double
                            mid_Axis = (arc1K + iniX) / 2
                            mid_Ayis = (arc2K + iniY) / 2
                            midx = mid_Axis + (Math.Sqrt(R ^ 2 - (pq / 2) ^ 2) * (arc2K - iniY)) / pq
                            midy = mid_Ayis + (Math.Sqrt(R ^ 2 - (pq / 2) ^ 2) * (iniX - arc1K)) / pq
                            midx2 = mid_Axis - (Math.Sqrt(R ^ 2 - (pq / 2) ^ 2) * (arc2K - iniY)) / pq
                            midy2 = mid_Ayis - (Math.Sqrt(R ^ 2 - (pq / 2) ^ 2) * (iniX - arc1K)) / pq
                            'using midx, midy=arc ki end
                            'midx2,midy2 apne last point ke kareeb hoga

                            Dim pqend As Double
                            pqend = Math.Atan2(midy - iniY, midx - iniX)
                            Dim pqstart As Double
                            pqstart = Math.Atan2(arc2K - iniY, arc1K - iniX)
                            Dim vb6_strtorAngle2 As Double
                            vb6_strtorAngle2 = Math.Atan2(midy2 - iniY, midx2 - iniX)

                            Dim thetaa As Double
                            Dim thetamax As Double
                            thetaa = pqend - pqstart
                            thetamax = (mathpi / 2) - (theta / 2)

                            If Not Math.Round(Math.Abs(thetaa), 8) = Math.Round(Math.Abs(thetamax), 8) Then
                                thetaa = Math.Asin(Math.Sin(thetaa))
                            End If
                            If Not Math.Round(Math.Abs(thetaa), 8) = Math.Round(Math.Abs(thetamax), 8) Then
                                MsgBox("DXF cannot be imported due to Technical Error." & vbNewLine & "Please report the problem.", vbCritical, My.Settings.App_Name)
                            End If
                            Dim arccenx As Double
                            Dim arcceny As Double
                            If dist_op < (R) Then
                                If StrComp(an_arc_id, "CLOCKWISE") = 0 Or thetaa > 0 Then
                                    arccenx = midx2
                                    arcceny = midy2
                                Else
                                    arccenx = midx
                                    arcceny = midy
                                End If
                            Else
                                If (StrComp(an_arc_id, "CLOCKWISE") = 0) Or (thetaa > 0) Then
                                    arccenx = midx
                                    arcceny = midy
                                Else
                                    arccenx = midx2
                                    arcceny = midy2
                                End If
                            End If
                            Dim deltathetaa As Double
                            deltathetaa = Math.Min(Math.Min((5 * mathpi / 180), theta / 5), 0.1 / R)
                            arcpointcounter = theta / deltathetaa
                            deltathetaa = theta / (arcpointcounter + 1)
                            If StrComp(an_arc_id, "CLOCKWISE") = 0 Then
                                deltathetaa = -deltathetaa
                            End If
                            Dim newrotga As Double
                            newrotga = Math.Atan2(arc2K - arcceny, arc1K - arccenx)
                            For ininin = 1 To arcpointcounter
                                inicoord(shape_r, 1) = arccenx + R * Math.Cos((ininin * deltathetaa) + newrotga)
                                inicoord(shape_r, 2) = arcceny + R * Math.Sin((ininin * deltathetaa) + newrotga)
                                shape_r += 1
                            Next


                        End If
                        If index_arc_end_code = 1 Then
                            ii_RowCount += 2
                            gcode = DXFRows(EntitiesStartAtRow + ii_RowCount).Trim()
                            valcode = DXFRows(EntitiesStartAtRow + ii_RowCount + 2).Trim()
                        Else
                            ii_RowCount += 1
                            gcode = DXFRows(EntitiesStartAtRow + ii_RowCount).Trim()
                            valcode = DXFRows(EntitiesStartAtRow + ii_RowCount + 2).Trim()
                        End If
                    Loop
                End If
            End If
            ' Circles are read only for these two reinforcement types. After the AcDbCircle
            ' marker, x is taken at +2, y at +4 and radius at +8. Column 1 stores radius times 2
            ' (the diameter) without the 1/1000 scaling applied to x and y; a radius of 8 stores
            ' 16.
            If reinforcement_type = "Import DXF" Or reinforcement_type = "Relative DXF" Then
                If searched_data = "AcDbCircle" Then
                    inireinfcoord(reinff_r, 2) = DXFRows(EntitiesStartAtRow + ii_RowCount + 2).Trim() / 1000
                    inireinfcoord(reinff_r, 3) = DXFRows(EntitiesStartAtRow + ii_RowCount + 4).Trim() / 1000
                    inireinfcoord(reinff_r, 1) = DXFRows(EntitiesStartAtRow + ii_RowCount + 8).Trim() * 2
                    reinff_r += 1
                    ' Jumps to the radius value so the shared advance below moves past this
                    ' circle's fixed fields.
                    ii_RowCount += 8
                End If
            End If

            ' Every pass advances one line, so after a polyline, whose walk stops on its group
            ' code 0, the next line checked is the following entity's type name.
            ii_RowCount += 1
            searched_data = DXFRows(EntitiesStartAtRow + ii_RowCount).Trim()

        End While

        ' Each table's count goes in row 0, column 0, one less than its write cursor.
        inireinfcoord(0, 0) = reinff_r - 1
        inicoord(0, 0) = shape_r - 1
        void_inicoord(0, 0) = void_r - 1
        ' If the last shape point differs from the first, the first point is copied after it and
        ' the count grows by one; for example, 4 corners give a count of 5, with row 5 equal to
        ' row 1.
        If Not inicoord(inicoord(0, 0), 1) = inicoord(1, 1) Or Not inicoord(inicoord(0, 0), 2) = inicoord(1, 2) Then
            inicoord(0, 0) = shape_r
            inicoord(inicoord(0, 0), 1) = inicoord(1, 1)
            inicoord(inicoord(0, 0), 2) = inicoord(1, 2)

        End If
        ' The same closing step is applied to the void table.
        If Not void_inicoord(void_inicoord(0, 0), 1) = void_inicoord(1, 1) Or Not void_inicoord(void_inicoord(0, 0), 2) = void_inicoord(1, 2) Then
            void_inicoord(0, 0) = void_r
            void_inicoord(void_inicoord(0, 0), 1) = void_inicoord(1, 1)
            void_inicoord(void_inicoord(0, 0), 2) = void_inicoord(1, 2)

        End If
        ' Both reported values come from polyline vertices only; circles and generated arc points
        ' do not affect them.
        maxx_forTransfer = maxX
        maxy_forTransfer = maxY
        Return 1

    End Function
End Class
