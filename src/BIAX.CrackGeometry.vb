' Builds a rotated and cut copy of a cross-section outline and its bars, then derives crack-check
' quantities from it, passing every result through class fields. rotateforcrack turns coord and
' reinfcoord by rotationtheta, moves the highest rotated point to the origin, and keeps the part
' above a cut level as nextcoord. inscribesection offsets that outline inward by cc - cnom into
' inscoord. crackpoints samples inscoord below NA into crackcoord, with strains and bar distances.
' section_rfmt_prop and tofindbt give the strain-weighted bar centroid, equivalent diameter and
' width at that centroid, which IRC_crackfinalcalculations combines with bar strains, spacing and
' surface distances from perpendicular_dist_diff into crack widths. rotateforcrack must run first,
' and section_rfmt_prop before tofindbt and IRC_crackfinalcalculations.
Partial Public Class BIAX
    Inherits Form

    ''' <summary>
    ''' Produces nextcoord, nextreinfcoord and cracktotaldepth. In coord, row 0 column 0 holds the
    ''' point count, and rows 1..N hold a tag in column 0 and y, z in columns 1 and 2.
    ''' </summary>
    Public Sub rotateforcrack()
        Dim temp As Double
        Dim y(5000), z(5000) As Double
        ' yloc, zloc and the temp_next arrays are indexed by point number and hold 501 entries, so
        ' the outline must have at most 500 points.
        Dim yloc(500), zloc(500) As Double
        Dim ref_y, ref_z As Double
        Dim i, j, n, pivot As Integer
        Dim theta, temptheta As Double
        Dim x, x1, x2, z_1, z_2, z_3 As Double
        Dim temp_nextx(500), temp_nextz(500) As Double
        Dim min_y, max_y, min_z As Double
        Dim start_z, end_z, ynext, step_z As Double
        ' There are 50 spare rows because the cut can add interpolated points, up to two for a
        ' single vertex.
        nextcoord = New Double(coord(0, 0) + 50, 2) {}
        nextreinfcoord = New Double(reinfcoord(0, 0), 3) {}
        Dim min_nextz As Double

        ' min_z, max_y and min_y start at 0, so the origin always falls inside the measured
        ' extents.
        For n = 1 To coord(0, 0)
            min_z = Math.Min(coord(n, 2), min_z)
            max_y = Math.Max(coord(n, 1), max_y)
            min_y = Math.Min(coord(n, 1), min_y)
        Next
        max_y = max_y - min_y


        start_z = 0
        ' The cut level ynext is half of end_z. For example, a y span of 0.4 and min_z of -0.3
        ' give a diagonal of 0.5, so end_z = -5.5 and ynext = -2.75.
        end_z = -Math.Pow(Math.Pow(max_y, 2) + Math.Pow(min_z, 2), 0.5) - 5

        'identify points at which depth is lying and find coordinates of points on structure

        ynext = start_z + (end_z - start_z) / 2

        '        find new origin of coordinates
        temptheta = (rotationtheta * phi / 180)
        ' Each point is turned into radius and polar angle, and the angle is increased by
        ' temptheta, which rotates the whole outline about the origin.
        For n = 1 To coord(0, 0)
            temp_nextx(n) = coord(n, 0)
            y(n) = coord(n, 1)
            z(n) = coord(n, 2)

            ' A point on the z = 0 axis gets its angle set directly instead of through Atan2.
            If z(n) = 0 And y(n) >= 0 Then
                theta = 0
            ElseIf z(n) = 0 And y(n) < 0 Then
                theta = (phi)
            Else
                theta = Math.Atan2(z(n), y(n))
            End If

            ' The tag is copied into temp_nextz because temp_nextx is rewritten during the
            ' reordering below, while temp_nextz is read as the unchanged source.
            temp_nextz(n) = temp_nextx(n)
            yloc(n) = Math.Pow(Math.Pow(y(n), 2) + Math.Pow(z(n), 2), 0.5) * Math.Cos(theta + temptheta)
            zloc(n) = Math.Pow(Math.Pow(y(n), 2) + Math.Pow(z(n), 2), 0.5) * Math.Sin(theta + temptheta)
        Next


        'y, z, yloc, zloc, temp_nextx, temp_nextz store data for coordinates
        ref_y = 0
        ref_z = 0

        Dim Max_Shift_z As Double
        Max_Shift_z = 0
        ' This picks the point with the highest rotated z. On ties the last one wins. If no zloc
        ' reaches 0, pivot stays at its default of 0, and the shift below uses yloc(0) = zloc(0) =
        ' 0, so nothing moves.
        For i = 1 To coord(0, 0)
            Max_Shift_z = Math.Max(zloc(i), Max_Shift_z)
            If Max_Shift_z = zloc(i) Then
                pivot = i
            End If
        Next

        ref_y = yloc(pivot)
        ref_z = zloc(pivot)

        ' The pivot is shifted to the origin. pivot is then reset to the last point that lands
        ' exactly on (0,0).
        For i = 1 To coord(0, 0)
            yloc(i) = yloc(i) - ref_y
            zloc(i) = zloc(i) - ref_z
            If yloc(i) = 0 And zloc(i) = 0 Then
                pivot = i
            End If
        Next

        ' A pivot on the last row restarts the order at row 1.
        If pivot = coord(0, 0) Then
            pivot = 1
        End If


        ' The two loops rotate the order so the pivot becomes row 1. For N = 5 and pivot = 3, the
        ' first loop maps 3,4,5 to 1,2,3 and the second maps 1,2,3 to 3,4,5. Row 3 is written by
        ' both loops and keeps point 1.
        For i = pivot To coord(0, 0)
            temp_nextx(i - pivot + 1) = temp_nextz(i)
            y(i - pivot + 1) = yloc(i)
            z(i - pivot + 1) = zloc(i)
        Next

        For i = 1 To pivot
            temp_nextx(coord(0, 0) + i - pivot) = temp_nextz(i)
            y(coord(0, 0) + i - pivot) = yloc(i)
            z(coord(0, 0) + i - pivot) = zloc(i)
        Next


        ' min_nextz starts at 0, so cracktotaldepth is the depth of the lowest shifted point below
        ' the pivot level.
        For i = 1 To coord(0, 0)
            min_nextz = Math.Min(z(i), min_nextz)
        Next
        cracktotaldepth = Math.Abs(min_nextz)

        'identify points at which depth and rotated section lies and calculate coordinates of rotatted points on structure
        pivot = 1
        n = 1
        ' Points at or above ynext are kept. Below the cut, each vertex is checked against both
        ' neighbours to find where the outline crosses ynext. z(0) and z(N+1) are never written,
        ' so they read as 0, which is the pivot's level.
        For i = 1 To coord(0, 0)


            'identify nodes at which coordinates need to be computed
            If ynext <= z(i) Then

                nextcoord(n, 0) = temp_nextx(i)
                nextcoord(n, 1) = y(i)
                nextcoord(n, 2) = z(i)
                n = n + 1

            End If

            'calculate new coordinate for node 1 & allow for change of direction of couter
            If ynext >= z(i) And ynext > z(i + 1) And ynext < z(i - 1) Then

                ' The previous vertex is above the cut and the next is below, so the crossing lies
                ' on the edge from i-1 to i.
                x = y(i)
                x1 = y(i - 1)
                z_1 = z(i)
                z_2 = z(i - 1)
                ' An interpolated point takes tag 101 if either end of its edge has it. Otherwise
                ' column 0 stays 0. inscribesection later drops rows tagged 101.
                If temp_nextx(i) = 101 Or temp_nextx(i - 1) = 101 Then

                    nextcoord(n, 0) = 101

                End If
                ' The crossing y is found by linear interpolation. For example, x = 0, x1 = 0.2,
                ' z_1 = -0.4, z_2 = 0 and ynext = -0.1 give 0.2 * 0.3 / 0.4 = 0.15.
                nextcoord(n, 1) = x + (x1 - x) * (ynext - z_1) / (z_2 - z_1)
                nextcoord(n, 2) = ynext
                n = n + 1

            End If

            If ynext >= z(i) And ynext < z(i + 1) And ynext > z(i - 1) Then

                ' The previous vertex is below the cut and the next is above, so the crossing lies
                ' on the edge from i to i+1.
                x = y(i)
                x1 = y(i + 1)
                z_1 = z(i)
                z_2 = z(i + 1)
                If temp_nextx(i) = 101 Or temp_nextx(i + 1) = 101 Then

                    nextcoord(n, 0) = 101

                End If
                nextcoord(n, 1) = x + (x1 - x) * (ynext - z_1) / (z_2 - z_1)
                nextcoord(n, 2) = ynext
                n = n + 1

            End If


            If ynext >= z(i) And ynext < z(i + 1) And ynext < z(i - 1) Then

                ' Both neighbours are above the cut, so this vertex adds two crossings, one on
                ' each adjacent edge, written to rows n and n+1.
                x = y(i)
                x1 = y(i + 1)
                z_1 = z(i)
                z_2 = z(i + 1)
                x2 = y(i - 1)
                z_3 = z(i - 1)
                If temp_nextx(i) = 101 Or temp_nextx(i - 1) = 101 Then

                    nextcoord(n, 0) = 101

                End If
                If temp_nextx(i) = 101 Or temp_nextx(i + 1) = 101 Then

                    nextcoord(n + 1, 0) = 101

                End If
                nextcoord(n, 1) = x + (x2 - x) * (ynext - z_1) / (z_3 - z_1)
                nextcoord(n + 1, 1) = x + (x1 - x) * (ynext - z_1) / (z_2 - z_1)
                nextcoord(n, 2) = ynext
                nextcoord(n + 1, 2) = ynext

                n = n + 2
            End If

            If z(i) < ynext And z(i + 1) < ynext And z(i - 1) < ynext Then

                ' All three points are below the cut, so the last kept row is repeated.
                ' inscribesection later removes these consecutive duplicates.
                nextcoord(n, 0) = nextcoord(n - 1, 0)
                nextcoord(n, 2) = nextcoord(n - 1, 2)
                nextcoord(n, 1) = nextcoord(n - 1, 1)
                n = n + 1
            End If
        Next
        nextcoord(0, 0) = n - 1

        'rotatten reinforcement
        For i = 1 To reinfcoord(0, 0)
            ' Bars get the same rotation and shift as the outline. They are not reordered and not
            ' cut, and column 1 is copied unchanged.
            nextreinfcoord(i, 1) = reinfcoord(i, 1)
            y(i) = reinfcoord(i, 2)
            z(i) = reinfcoord(i, 3)
            If z(i) = 0 And y(i) >= 0 Then
                theta = 0
            ElseIf z(i) = 0 And y(i) < 0 Then
                theta = (phi)
            Else
                theta = Math.Atan2(z(i), y(i))
            End If
            nextreinfcoord(i, 2) = Math.Pow(Math.Pow(y(i), 2) + Math.Pow(z(i), 2), 0.5) * Math.Cos(theta + temptheta) - ref_y
            nextreinfcoord(i, 3) = Math.Pow(Math.Pow(y(i), 2) + Math.Pow(z(i), 2), 0.5) * Math.Sin(theta + temptheta) - ref_z
        Next


        nextreinfcoord(0, 0) = reinfcoord(0, 0)

    End Sub

    ''' <summary>
    ''' Fills inscoord with the outline from nextcoord, offset inward by NA_l = cc - cnom. Each edge
    ''' is moved sideways toward its nearest bar, and neighbouring moved edges are intersected to
    ''' get the new vertices.
    ''' </summary>
    Public Sub inscribesection()

        Dim ynext(500), znext(500), z(5000) As Double
        Dim x, y, y_loc, z_loc, theta As Double
        Dim i, j As Integer
        Dim Denomin(5000) As Double
        Dim NA_l, Param_m, Temp_z1, Temp_z2 As Double
        Dim n, m As Integer

        Dim d(5000), y2(5000), temp_nextx(5000), prev_m, prev_z As Double
        Dim nextcoord2(5000, 2) As Double


        ' When NA_l is zero or negative, the outline is copied without any offset.
        NA_l = cc - cnom

        inscoord = New Double(coord(0, 0) + 50, 2) {}


        m = 1


        ' Rows tagged 101 are dropped here, so they take no part in the offset outline.
        For n = 1 To nextcoord(0, 0)

            If nextcoord(n, 0) <> 101 Then
                nextcoord2(m, 0) = nextcoord(n, 0)
                nextcoord2(m, 1) = nextcoord(n, 1)
                nextcoord2(m, 2) = nextcoord(n, 2)
                m = m + 1
            End If
        Next

        nextcoord2(0, 0) = m - 1

        If NA_l > 0 Then

            m = 1
            y2(m) = nextcoord2(m, 1)
            z(m) = nextcoord2(m, 2)


            ' Consecutive identical points are removed so that no edge has zero length. The kept
            ' count is stored in y2(0).
            For n = 1 To nextcoord2(0, 0) - 1

                If nextcoord2(n, 1) = nextcoord2(n + 1, 1) And nextcoord2(n, 2) = nextcoord2(n + 1, 2) Then

                Else
                    y2(m + 1) = nextcoord2(n + 1, 1)
                    z(m + 1) = nextcoord2(n + 1, 2)
                    m = m + 1

                End If
            Next

            y2(0) = m

            For n = 1 To y2(0) - 1
                If temp_nextx(n) = 101 Then
                    Exit For
                End If
                If y2(n + 1) <> y2(n) Then

                    ' The edge midpoint is found; prev_z holds its y value and prev_m its z value.
                    prev_z = y2(n + 1) / 2 + y2(n) / 2
                    prev_m = z(n + 1) / 2 + z(n) / 2


                    Dim temp_leastdist As Double = 0
                    Dim temp_location As Integer

                    ' This finds the bar nearest the midpoint. temp_leastdist starts at 0, and the
                    ' ElseIf branch seeds it with the first distance found.
                    For j = 1 To nextreinfcoord(0, 0)

                        Dim temp_dist As Double

                        temp_dist = Math.Pow(Math.Pow(nextreinfcoord(j, 2) - prev_z, 2) + Math.Pow(nextreinfcoord(j, 3) - prev_m, 2), 0.5)

                        If temp_dist < temp_leastdist Then
                            temp_location = j
                            temp_leastdist = temp_dist
                        ElseIf temp_leastdist = 0 Then
                            temp_leastdist = temp_dist
                            temp_location = j
                        End If
                    Next

                    x = nextreinfcoord(temp_location, 2)
                    y = nextreinfcoord(temp_location, 3)

                    ' The edge is written as z = d*y + Temp_z. Shifting the intercept by sqrt(1 +
                    ' d^2) * NA_l gives parallel lines at perpendicular distance NA_l. For
                    ' example, d = 1 and NA_l = 0.05 shift the intercept by 0.0707.
                    d(n) = (z(n + 1) - z(n)) / (y2(n + 1) - y2(n))
                    Dim Temp_z As Double = z(n) - d(n) * y2(n)
                    Temp_z1 = (Temp_z + (Math.Pow(1 + Math.Pow(d(n), 2), 0.5) * NA_l))
                    Temp_z2 = (Temp_z - (Math.Pow(1 + Math.Pow(d(n), 2), 0.5) * NA_l))

                    Dim temp_perpdist1, temp_perpdist2 As Double

                    temp_perpdist1 = (Math.Abs((y - ((d(n)) * x) - (Temp_z1))) / (Math.Pow(1 + Math.Pow(d(n), 2), 0.5)))
                    temp_perpdist2 = (Math.Abs((y - ((d(n)) * x) - (Temp_z2))) / (Math.Pow(1 + Math.Pow(d(n), 2), 0.5)))

                    ' Of the two candidate lines, the one closer to the nearest bar is kept, so
                    ' the offset moves toward the bars. Denomin stores its intercept.
                    If temp_perpdist1 > temp_perpdist2 Then

                        Denomin(n) = Temp_z2
                    Else

                        Denomin(n) = Temp_z1

                    End If


                Else

                    prev_z = y2(n + 1) / 2 + y2(n) / 2
                    prev_m = z(n + 1) / 2 + z(n) / 2

                    Dim temp_leastdist As Double = 0
                    Dim temp_location As Integer

                    For j = 1 To nextreinfcoord(0, 0)

                        Dim temp_dist As Double

                        temp_dist = Math.Pow(Math.Pow(nextreinfcoord(j, 2) - prev_z, 2) + Math.Pow(nextreinfcoord(j, 3) - prev_m, 2), 0.5)

                        If temp_dist < temp_leastdist Then
                            temp_location = j
                            temp_leastdist = temp_dist

                        ElseIf temp_leastdist = 0 Then
                            temp_leastdist = temp_dist
                            temp_location = j
                        End If
                    Next

                    x = nextreinfcoord(temp_location, 2)
                    y = nextreinfcoord(temp_location, 3)

                    ' For a vertical edge, the candidates are y2(n) +/- NA_l. Denomin then holds a
                    ' y position rather than an intercept, and d(n) = 1E37 marks the edge as
                    ' vertical.
                    Dim Temp_z As Double = (y2(n))

                    Temp_z1 = Temp_z + NA_l
                    Temp_z2 = Temp_z - NA_l

                    Dim temp_perpdist1, temp_perpdist2 As Double

                    temp_perpdist1 = (Math.Abs(x - Temp_z1))

                    temp_perpdist2 = (Math.Abs(x - Temp_z2))

                    If temp_perpdist1 > temp_perpdist2 Then

                        Denomin(n) = Temp_z2
                    Else

                        Denomin(n) = Temp_z1

                    End If

                    d(n) = 1.0E+37
                End If

            Next
            ' After the loop, n is one past the last edge. Copying edge 1 into that slot lets the
            ' last edge be intersected with the first.
            d(n) = d(1)
            Denomin(n) = Denomin(1)

            m = n - 1
            ' Vertex n is the intersection of offset edges n and n+1. Any d of at least 1E30 is
            ' treated as vertical, and its Denomin is then the y position.
            For n = 1 To m
                If d(n) >= 1.0E+30 Then ' vertical line
                    ynext(n) = Denomin(n)
                    znext(n) = d(n + 1) * ynext(n) + Denomin(n + 1)

                End If

                If d(n + 1) >= 1.0E+30 Then ' vertical line
                    ynext(n) = Denomin(n + 1)
                    znext(n) = d(n) * ynext(n) + Denomin(n)

                End If

                If d(n) < 1.0E+30 And d(n + 1) < 1.0E+30 Then
                    ' calculate intersecting points
                    ynext(n) = -1 * (Denomin(n + 1) - Denomin(n)) / (d(n + 1) - d(n))
                    znext(n) = (d(n)) * ynext(n) + Denomin(n)
                    ' For a very steep edge n, z is taken from edge n+1 instead.
                    If Math.Abs(d(n)) > 1.0E+11 Then
                        znext(n) = (d(n + 1)) * ynext(n) + Denomin(n + 1)
                    End If
                End If

                inscoord(n, 1) = ynext(n)
                inscoord(n, 2) = znext(n)
            Next
            ' The first vertex is repeated at row m+1 to close the polygon, so inscoord(0,0)
            ' counts that repeat.
            ynext(m) = ynext(1)
            znext(m) = znext(1)

            inscoord(n, 1) = ynext(m)
            inscoord(n, 2) = znext(m)
            inscoord(0, 0) = n
        Else
            ' Without an offset, the filtered outline becomes inscoord directly.
            For n = 1 To nextcoord2(0, 0)
                inscoord(n, 1) = nextcoord2(n, 1)
                inscoord(n, 2) = nextcoord2(n, 2)
            Next
            inscoord(0, 0) = nextcoord2(0, 0)
        End If

    End Sub

    ''' <summary>
    ''' Samples inscoord edges in steps of about d_inc, keeps only samples at or below NA as
    ''' crackcoord, and stores each sample's strain and its distance to the nearest bar surface.
    ''' </summary>
    Public Sub crackpoints()
        Dim n, i, j, l, min_l As Integer
        Dim cracky, crackz, y, z As Double
        Dim temp(10000, 2) As Double
        Dim d_inc As Double


        d_inc = 5 / 1000

        j = 1 ' counter for loop while selecting intersection lying points

        For i = 1 To inscoord(0, 0)

            ' Only edges with at least one end below NA are sampled.
            If inscoord(i, 2) < NA Or inscoord(i + 1, 2) < NA Then

                ' Each edge gets at least 3 samples. Samples run from the start vertex up to, but
                ' not including, the end vertex.
                min_l = Math.Max(Math.Round(Math.Pow(Math.Pow(inscoord(i + 1, 1) - inscoord(i, 1), 2) + Math.Pow(inscoord(i + 1, 2) - inscoord(i, 2), 2), 0.5) / d_inc), 3)

                For l = 1 To min_l
                    temp(j + l - 1, 2) = ((inscoord(i + 1, 2) - inscoord(i, 2)) * (l - 1) / (min_l)) + inscoord(i, 2)


                    ' A sample above NA lowers j, so the next sample is written into the same
                    ' slot. For example, starting at j = 1 with samples kept, rejected, kept, they
                    ' land in slots 1, 2 and 2, leaving two kept points.
                    If temp(j + l - 1, 2) > NA Then
                        j = j - 1
                    Else
                        temp(j + l - 1, 1) = ((inscoord(i + 1, 1) - inscoord(i, 1)) * (l - 1) / (min_l)) + inscoord(i, 1)
                    End If
                Next l
                ' After the inner loop, l is min_l + 1, so j moves past every kept sample.
                j = j + l - 1
            End If
        Next i
        temp(0, 0) = j - 1

        ReDim acr(temp(0, 0))
        ReDim crackcoord(temp(0, 0), 2)
        ReDim crackstrain(temp(0, 0))
        crackcoord(0, 0) = temp(0, 0)

        For i = 1 To crackcoord(0, 0)

            crackcoord(i, 1) = temp(i, 1)
            crackcoord(i, 2) = temp(i, 2)
            crackstrain(i) = stressstrain(crackcoord(i, 1), crackcoord(i, 2))
            Dim dist As Double = 1000
            For j = 1 To nextreinfcoord(0, 0)
                y = nextreinfcoord(j, 2)
                z = nextreinfcoord(j, 3)
                ' This is the distance from the sample to the bar centre minus column 1 divided by
                ' 2000. dist starts at 1000 as an upper cap.
                d_inc = Math.Abs(Math.Pow(Math.Pow(y - crackcoord(i, 1), 2) + Math.Pow(z - crackcoord(i, 2), 2), 0.5) - nextreinfcoord(j, 1) / (1000 * 2))

                dist = Math.Min(d_inc, dist)
            Next
            acr(i) = dist

        Next
    End Sub

    ''' <summary>
    ''' Sums over bars at or below NA to give the strain-weighted bar centroid, the total weighted
    ''' bar area, the equivalent diameter and crackdc.
    ''' </summary>
    Public Sub section_rfmt_prop()

        Dim z, y_bar, z_bar, a, as1, y, stress, strain, sect_inertia, Asy_sq, sect_stren, Asy_sq_sigma_eys, sect_strain As Double
        Dim n As Integer

        Asy_sq = 0
        sect_stren = 0
        strain = 0
        sect_inertia = 0
        Asy_sq_sigma_eys = 0
        For n = 1 To nextreinfcoord(0, 0)

            as1 = nextreinfcoord(n, 1)
            y = nextreinfcoord(n, 2)
            z = nextreinfcoord(n, 3)

            If z <= NA Then
                ' equiv_dia = sum(c^2) / sum(c), where c is column 1. For example, values 16 and
                ' 20 give (256 + 400) / 36 = 18.2.
                Asy_sq = Asy_sq + as1 ^ 2
                sect_inertia = sect_inertia + as1

                strain = stressstrain(y, z)

                ' Each bar's weight is 0.25 * phi * c^2. The centroid sums below multiply it by
                ' the bar's strain.
                sect_strain = 0.25 * phi * as1 ^ 2

                Asy_sq_sigma_eys = Asy_sq_sigma_eys + (sect_strain * y * strain)
                stress = stress + (sect_strain * z * strain)
                sect_stren = sect_stren + (sect_strain * strain)
                a = a + sect_strain
            End If
        Next n
        ' With no strained bar, the centroid falls back to (0,0).
        If sect_stren <> 0 Then
            y_bar = Asy_sq_sigma_eys / sect_stren
            z_bar = stress / sect_stren
        Else
            y_bar = 0
            z_bar = 0
        End If
        ' With no bar at or below NA, this is 0/0, which for Double gives NaN rather than an
        ' exception.
        equiv_dia = Asy_sq / sect_inertia
        crackcentroidx = y_bar
        crackcentroidy = z_bar
        cracktensionsteel = a
        crackdc = Math.Abs(NA)

    End Sub

    ''' <summary>
    ''' Sets crackbt to the width of the cut outline nextcoord along the level crackcentroidy, so
    ''' section_rfmt_prop must run first.
    ''' </summary>
    Public Sub tofindbt()
        Dim n, cracky, crackz As Double
        Dim i As Integer
        Dim x, x1, z_1, z_2 As Double
        Dim crackzloc(500) As Double

        Dim length As Integer

        length = 0

        crackz = crackcentroidy

        For i = 1 To nextcoord(0, 0) - 1


            'intersection of y with perpendicular line and neutral axis

            If crackz <= nextcoord(i, 2) And crackz > nextcoord(i + 1, 2) Then

                ' An edge falling through the level (start at or above it, end below it) gives an
                ' interpolated crossing.
                x = nextcoord(i, 1)
                x1 = nextcoord(i + 1, 1)
                z_1 = nextcoord(i, 2)
                z_2 = nextcoord(i + 1, 2)
                crackzloc(length) = x + (x1 - x) * (crackz - z_1) / (z_2 - z_1)
                length = length + 1
            End If

            If crackz > nextcoord(i, 2) And crackz <= nextcoord(i + 1, 2) Then

                ' An edge rising through the level (start below it, end at or above it) gives an
                ' interpolated crossing.
                x = nextcoord(i, 1)
                x1 = nextcoord(i + 1, 1)
                z_1 = nextcoord(i, 2)
                z_2 = nextcoord(i + 1, 2)
                crackzloc(length) = x + (x1 - x) * (crackz - z_1) / (z_2 - z_1)
                length = length + 1
            End If
            If crackz < nextcoord(i, 2) And crackz = nextcoord(i + 1, 2) Then

                ' A falling edge that ends exactly on the level adds its end point.
                x1 = nextcoord(i + 1, 1)
                crackzloc(length) = x1
                length = length + 1
            End If
            If crackz = nextcoord(i, 2) And crackz < nextcoord(i + 1, 2) Then

                ' A rising edge that starts exactly on the level adds its start point.
                x = nextcoord(i, 1)
                crackzloc(length) = x
                length = length + 1
            End If
        Next

        Dim length_loc As Integer

        length_loc = length
        ' The array is trimmed to the crossings found and sorted with BubbleSrt, so crossings can
        ' be paired in order.
        ReDim Preserve crackzloc(length_loc - 1)
        BubbleSrt(crackzloc, True)

        Dim temp_bt As Double

        temp_bt = 0
        ' Sorted crossings are paired as entries and exits, and the pair gaps are summed. For
        ' example, crossings 0.1, 0.5, 0.7 and 0.9 give 0.4 + 0.2 = 0.6. The pairing needs an even
        ' number of crossings.
        For i = 0 To length_loc - 1 Step 2

            temp_bt = temp_bt + Math.Abs(crackzloc(i) - crackzloc(i + 1))

        Next

        crackbt = Math.Abs(temp_bt)

    End Sub

    ''' <summary>
    ''' Sets crackbt to the full span between the outermost points that lie exactly on
    ''' crackcentroidy, without subtracting gaps between them.
    ''' </summary>
    Public Sub tofindbt_old()
        Dim i, n As Integer
        Dim crackz, x, x1, z_1, z_2 As Double

        Dim crackzloc(500), y_loc(500) As Double
        Dim min_y_locnext, max_y_locnext As Double
        Dim length As Integer

        min_y_locnext = 1.0E+15 'big value
        max_y_locnext = -1.0E+13

        crackz = crackcentroidy


        length = 1
        For i = 1 To nextcoord(0, 0)


            ' Vertices at or above the level are stored with their own z, and crossings are stored
            ' with z = crackz. Only entries whose z equals crackz exactly count toward the span.
            If crackz <= nextcoord(i, 2) Then
                crackzloc(length) = nextcoord(i, 1)
                y_loc(length) = nextcoord(i, 2)
                length = length + 1
            End If
            'intersection of y with perpendicular line and neutral axis

            If crackz <= nextcoord(i, 2) And crackz > nextcoord(i + 1, 2) Then

                x = nextcoord(i, 1)
                x1 = nextcoord(i + 1, 1)
                z_1 = nextcoord(i, 2)
                z_2 = nextcoord(i + 1, 2)
                crackzloc(length) = x + (x1 - x) * (crackz - z_1) / (z_2 - z_1)
                y_loc(length) = crackz
                length = length + 1
            End If


            If crackz >= nextcoord(i, 2) And crackz < nextcoord(i + 1, 2) Then

                x = nextcoord(i, 1)
                x1 = nextcoord(i + 1, 1)
                z_1 = nextcoord(i, 2)
                z_2 = nextcoord(i + 1, 2)
                crackzloc(length) = x + (x1 - x) * (crackz - z_1) / (z_2 - z_1)
                y_loc(length) = crackz
                length = length + 1
            End If
        Next


        crackzloc(length) = crackzloc(1)
        y_loc(length) = y_loc(1)

        ' Entry 0 holds the count, which includes the closing copy of entry 1.
        crackzloc(0) = length

        For i = 1 To crackzloc(0)
            If y_loc(i) = crackz Then
                min_y_locnext = Math.Min(min_y_locnext, crackzloc(i))
                max_y_locnext = Math.Max(max_y_locnext, crackzloc(i))

            End If
        Next
        crackbt = Math.Abs(min_y_locnext - max_y_locnext)

    End Sub

    ''' <summary>
    ''' For slot SNo_loc, finds the bar with the largest crack width (crack spacing times strain
    ''' difference) and stores its values in the IRC_CrackResult arrays. It returns 1 normally, or
    ''' Nothing when the user stops the analysis.
    ''' </summary>
    Public Function IRC_crackfinalcalculations(ByVal SNo_loc As Integer)
        Dim i, j As Integer
        Dim x, y, Z, a2, bar_revstrain, bar_revstress, Trans_sigma As Double
        Dim yreinf, zreinf, areinf, dia_loc, leastdistance, temp_crackwidth As Double
        Dim maxspacing As Double = 0
        Dim maxwk As Double

        areinf = IRC_CrackResult_Reinfarea(SNo_loc)

        ' IRC_temp_iterate is called before any bar strain is read.
        IRC_temp_iterate()
        Trans_sigma = 0

        For i = 1 To nextreinfcoord(0, 0)
            maxspacing = Math.Max(maxspacing, nextreinfcoord(i, 1))
        Next

        ' Bars are checked only if their surface distance from the outline is at most 20 more than
        ' (cc + diastirrup) * 1000.
        min_per_dist = 20 + (cc + diastirrup) * 1000
        For i = 1 To nextreinfcoord(0, 0)
            yreinf = nextreinfcoord(i, 1)
            x = nextreinfcoord(i, 2)
            y = nextreinfcoord(i, 3)
            leastdistance = 10000000  ' some big number

            Dim temp_dist_c As Double

            ' Passing the same bar twice makes per_dist1 that bar's least surface distance to the
            ' outline. The returned ratio is overwritten.
            temp_dist_c = perpendicular_dist_diff(x, y, yreinf, x, y, yreinf)
            temp_dist_c = per_dist1

            ' The clear-cover question is asked only while clearcover_error_thrown is False.
            ' Answering Yes sets EndAnalysis and leaves at once.
            If temp_dist_c < (cc + diastirrup) * 1000 - 2 And clearcover_error_thrown = False Then
                clearcover_error_thrown = True

                If MsgBox("Clear cover is less than the minimum required distance between reinforcement and concrete surface." & vbCrLf & "Do you want to exit the analysis?", MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "Error in Clear Cover") = MsgBoxResult.Yes Then
                    EndAnalysis = "Exit"
                    Return Nothing
                End If
            End If

            If y <= NA And min_per_dist >= temp_dist_c Then
                bar_revstrain = stressstrain(x, y)
                ' Only a negative strain gives a stress, taken as -Es * strain. Other bars get
                ' stress 0.
                If bar_revstrain < 0 Then
                    bar_revstress = -1 * (Es * bar_revstrain)
                Else
                    bar_revstress = 0
                End If

                Dim temp2 = (0.6 * bar_revstress / Es)
                ' The strain difference is (stress - IRC_kt * fcteff_IRC / areinf * (1 + m *
                ' areinf)) / Es. It is floored at 0 and then raised to at least 0.6 * stress / Es.
                Dim Temp3 = (bar_revstress - IRC_kt * (fcteff_IRC / areinf) * (1 + m * areinf)) / Es

                If Temp3 < 0 Then
                    Temp3 = 0
                End If
                Temp3 = Math.Max(temp2, Temp3)

                Dim temp_dist As Double = 0

                ' This searches for the nearest other bar, with distances multiplied by 1000.
                For j = 1 To nextreinfcoord(0, 0)
                    Z = nextreinfcoord(j, 1)
                    a2 = nextreinfcoord(j, 2)
                    zreinf = nextreinfcoord(j, 3)
                    temp_dist = 1000 * (Math.Pow(Math.Pow(a2 - x, 2) + Math.Pow(zreinf - y, 2), 0.5))

                    If leastdistance > temp_dist Then
                        ' Bars closer than half the sum of both column-1 values plus 5 are
                        ' skipped, which also excludes the bar itself at distance 0.
                        If temp_dist > yreinf * 0.5 + Z * 0.5 + 5 Then
                            ' Only bars whose surface distance differs by less than 5% count as
                            ' neighbours.
                            If perpendicular_dist_diff(x, y, yreinf, a2, zreinf, Z) < 0.05 Then
                                leastdistance = Math.Min(temp_dist, leastdistance)
                            End If
                        End If
                    End If
                Next
                ' Within the spacing limit, the crack spacing is 3.4 * cover + 0.425 * k1_IRC * k2
                ' * equiv_dia / areinf. Beyond it, the spacing is 1.3 * (h - x) * 1000.
                If leastdistance <= IRC_CrackResult_spacinglimit(SNo_loc) Then
                    temp_crackwidth = 3.4 * IRC_CrackResult_cover(SNo_loc) + 0.425 * k1_IRC * IRC_CrackResult_k2(SNo_loc) * equiv_dia / areinf
                Else
                    ' leastdistance keeps its 1E7 start when no neighbour qualifies, and such bars
                    ' get zero width.
                    If leastdistance > 10000 Then 'coz some distances are 9500 something
                        temp_crackwidth = 0
                    Else
                        temp_crackwidth = 1.3 * (IRC_CrackResult_h(SNo_loc) - IRC_CrackResult_x(SNo_loc)) * 1000
                    End If
                End If
                ' The crack width is spacing times strain difference. For example, a spacing of
                ' 200 and a strain difference of 0.001 give 0.2.
                Trans_sigma = temp_crackwidth * Temp3

                maxwk = Math.Max(maxwk, Trans_sigma)

                ' Results are stored when this bar equals the running maximum, including ties.
                ' Because maxwk starts at 0, an early zero width is also stored.
                If maxwk = Trans_sigma Then

                    IRC_CrackResult_barstrain(SNo_loc) = -1 * bar_revstrain
                    IRC_CrackResult_barstress(SNo_loc) = -1 * (Es * bar_revstrain)
                    IRC_CrackResult_straindiff(SNo_loc) = (bar_revstress - IRC_kt * (fcteff_IRC / areinf) * (1 + m * areinf)) / Es
                    IRC_CrackResult_min_straindiff(SNo_loc) = temp2
                    IRC_CrackResult_actualspacing(SNo_loc) = leastdistance
                    IRC_CrackResult_crackspacing(SNo_loc) = temp_crackwidth
                    IRC_CrackResult_crackwidth(SNo_loc) = Trans_sigma

                End If
            End If

        Next
        Return 1
    End Function

    ''' <summary>
    ''' For two bar centres, finds each one's least distance from its surface to the outline in
    ''' temp_nextcoord, measured perpendicular to an edge whose foot lies strictly inside that edge.
    ''' It returns the difference of the two distances relative to the first, and keeps both
    ''' distances in per_dist1 and per_dist2.
    ''' </summary>
    Public Function perpendicular_dist_diff(ByVal X_1, ByVal Y_1, ByVal dia1, ByVal X_2, ByVal Y_2, ByVal dia2)
        Dim i As Integer

        Dim temp1 As Double = 1000000
        Dim temp2 As Double = 1000000

        For i = 1 To temp_nextcoord(0, 0) - 1
            Dim temp_zi, temp_zi1, temp_yi, temp_yi1, temp_ycross1, temp_ycross2, temp_grad, temp_gradperp, temp_yint, temp_ycrossperp1, temp_ycrossperp2, distafter, temp_dist1, temp_dist2 As Double

            temp_zi = temp_nextcoord(i, 1)
            temp_yi = temp_nextcoord(i, 2)

            temp_zi1 = temp_nextcoord(i + 1, 1)
            temp_yi1 = temp_nextcoord(i + 1, 2)

            distafter = Math.Pow(Math.Pow(temp_zi1 - temp_zi, 2) + Math.Pow(temp_yi1 - temp_yi, 2), 0.5)

            ' A vertical edge gets slope 1E37 and a horizontal edge gets a perpendicular slope of
            ' 1E37, which avoids dividing by zero.
            If temp_zi1 = temp_zi Then
                temp_grad = 1.0E+37
            Else
                temp_grad = (temp_yi1 - temp_yi) / (temp_zi1 - temp_zi)
            End If

            If temp_grad = 0 Then
                temp_gradperp = 1.0E+37
            Else
                temp_gradperp = -1 / temp_grad
            End If

            temp_yint = temp_yi - (temp_zi * temp_grad)

            Dim temp_Y_1, temp_Y_2 As Double

            temp_Y_1 = Y_1 - X_1 * temp_gradperp
            temp_Y_2 = Y_2 - X_2 * temp_gradperp

            ' The foot of each perpendicular is where the edge line meets the perpendicular line
            ' through the point.
            temp_ycross1 = ((temp_Y_1) - temp_yint) / (temp_grad - temp_gradperp)
            temp_ycross2 = ((temp_Y_2) - temp_yint) / (temp_grad - temp_gradperp)

            temp_ycrossperp1 = temp_grad * temp_ycross1 + temp_yint
            temp_ycrossperp2 = temp_grad * temp_ycross2 + temp_yint

            temp_dist1 = Math.Pow(Math.Pow(temp_ycross1 - temp_zi, 2) + Math.Pow(temp_ycrossperp1 - temp_yi, 2), 0.5)


            temp_dist2 = Math.Pow(Math.Pow(temp_ycross1 - temp_zi1, 2) + Math.Pow(temp_ycrossperp1 - temp_yi1, 2), 0.5)

            ' The foot lies inside the edge when its distances to both ends add up to the edge
            ' length (rounded to 6 places) and each is shorter than the edge.
            If Math.Round(distafter, 6) = Math.Round((temp_dist1 + temp_dist2), 6) And temp_dist1 < distafter And temp_dist2 < distafter Then

                temp_dist1 = (((temp_ycross1 - X_1) ^ 2 + (temp_ycrossperp1 - Y_1) ^ 2) ^ 0.5)
                ' The distance is scaled by 1000, and half of dia1 is subtracted, so it is
                ' measured from the bar surface.
                temp1 = Math.Min(temp1, 1000 * temp_dist1 - dia1 * 0.5)

            End If


            temp_dist1 = (Math.Pow(Math.Pow(temp_ycross2 - temp_zi, 2) + Math.Pow(temp_ycrossperp2 - temp_yi, 2), 0.5))
            temp_dist2 = (Math.Pow(Math.Pow(temp_ycross2 - temp_zi1, 2) + Math.Pow(temp_ycrossperp2 - temp_yi1, 2), 0.5))

            If Math.Round(distafter, 6) = Math.Round((temp_dist1 + temp_dist2), 6) And temp_dist1 < distafter And temp_dist2 < distafter Then

                temp_dist2 = ((temp_ycross2 - X_2) ^ 2 + (temp_ycrossperp2 - Y_2) ^ 2) ^ 0.5

                temp2 = Math.Min(temp2, 1000 * temp_dist2 - dia2 * 0.5)

            End If

        Next

        ' If no edge has a foot inside it, both distances stay at 1000000 and the ratio is 0.
        perpendicular_dist_diff = Math.Abs(temp2 - temp1) / Math.Abs(temp1)

        per_dist1 = temp1
        per_dist2 = temp2
    End Function
End Class
