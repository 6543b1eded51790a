' Computes and reports section geometry and checks biaxial moment capacity for a load case.
' core_inscribe_section offsets each outer edge inward by the cover plus half the stirrup diameter
' to build the core polygon in inscoord. It then calls core_section_property to turn that polygon
' into Core_sectarea, which output_section_details writes to Excel named ranges along with the
' other section results. The two moment checks read per-load-case arrays indexed by serial number,
' set the shared MMuresult string, and also record that number in SNo_Global.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports System.Threading
Imports Aladdin.HASP

Partial Public Class BIAX
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes to an Excel cell, retrying only on the two listed COM HResult codes and rethrowing
    ''' any other error. At most 40 retries are made with 250 ms sleeps, so waiting lasts about 10
    ''' seconds before a plain Exception is raised.
    ''' </summary>
    Private Sub SafeSetCellValue(rng As Excel.Range, value As Object)
        Dim retryCount As Integer = 40 ' Set maximum number of attempts
        Do
            Try
                rng.Value = value
                Exit Do
            Catch ex As System.Runtime.InteropServices.COMException
                If ex.HResult = -2146777998 OrElse ex.HResult = -2147418111 Then
                    ' Give Excel some time to respond
                    Windows.Forms.Application.DoEvents() ' Keeps UI responsive while waiting
                    Thread.Sleep(250) ' Wait for 250 milliseconds
                    retryCount -= 1   ' Decrement retry count
                Else
                    Throw  ' If it's a different exception, let it propagate
                End If
            End Try
        Loop While retryCount > 0  ' Continue until retry limit is reached

        ' Reaching zero means every attempt failed; a successful write leaves the loop through
        ' Exit Do with a positive count.
        If retryCount = 0 Then
            Throw New Exception("Excel did not respond after multiple retries.")
        End If
    End Sub

    Sub core_inscribe_section()
        Dim x(500), y(500), findx1, findy1, x_ins(500), y_ins(500), c1(500), m1(500), c11, c12 As Double
        Dim i, j, k As Integer
        Dim cor(500, 2), dist(500) As Double
        Dim output(500) As Double

        ' Rotation is reset to zero before rotate() so the core is built from the unrotated
        ' section held in nextcoord.
        rotationtheta = 0
        NA = -1000
        Call rotate()
        ' Inward offset distance; for example, cc = 0.04 and diastirrup = 0.01 give 0.045.
        Dim coverfordisp_temp = cc + (diastirrup * 0.5)

        ReDim inscoord(coord(0, 0) + 50, 2)

        ' Rows whose code column is 101 are dropped, and cor(0, 0) keeps the count of vertices
        ' that remain.
        j = 1
        For i = 1 To nextcoord(0, 0)
            If nextcoord(i, 0) <> 101 Then
                cor(j, 0) = nextcoord(i, 0)
                cor(j, 1) = nextcoord(i, 1)
                cor(j, 2) = nextcoord(i, 2)
                j = j + 1
            End If
        Next
        cor(0, 0) = j - 1

        If coverfordisp_temp > 0 Then                                        ''CODE of inscribing normally

            ' Consecutive repeated vertices are collapsed so that no edge has zero length, which
            ' would make the slope undefined. x(0) holds the resulting vertex count.
            j = 1
            x(j) = cor(1, 1)
            y(j) = cor(1, 2)
            For i = 1 To cor(0, 0) - 1
                If cor(i, 1) <> cor(i + 1, 1) Or cor(i, 2) <> cor(i + 1, 2) Then
                    x(j + 1) = cor(i + 1, 1)
                    y(j + 1) = cor(i + 1, 2)
                    j = j + 1
                End If
            Next
            x(0) = j
            For i = 1 To x(0) - 1
                If output(i) = 101 Then
                    Exit For
                End If
                If x(i + 1) <> x(i) Then

                    findx1 = (x(i + 1) / 2) + (x(i) / 2)
                    findy1 = (y(i + 1) / 2) + (y(i) / 2)

                    Dim nearestdisplacement As Double = 0
                    Dim crossx As Double

                    ' Nearest bar to the edge midpoint; the first bar seeds the search because the
                    ' running distance starts at 0. Its position marks which side of the edge lies
                    ' inside the section.
                    For k = 1 To nextreinfcoord(0, 0)
                        Dim dist1 As Double
                        dist1 = ((nextreinfcoord(k, 2) - findx1) ^ 2 + (nextreinfcoord(k, 3) - findy1) ^ 2) ^ 0.5
                        If dist1 < nearestdisplacement Then
                            crossx = k
                            nearestdisplacement = dist1
                        ElseIf nearestdisplacement = 0 Then
                            crossx = k
                            nearestdisplacement = dist1
                        End If
                    Next k
                    findx1 = nextreinfcoord(crossx, 2)
                    findy1 = nextreinfcoord(crossx, 3)

                    m1(i) = (y(i + 1) - y(i)) / (x(i + 1) - x(i))
                    Dim c As Double = y(i) - m1(i) * x(i)

                    ' Two lines parallel to the edge, shifted by d·√(1+m²) in intercept, lie at
                    ' perpendicular distance d on either side. The one closer to the bar is kept,
                    ' which makes it the inward line. For the edge (0,0)–(1,0) with d = 0.045 and
                    ' a bar at (0.5, 0.1), d1 = 0.055 and d2 = 0.145, so c11 = 0.045 is chosen.
                    c11 = c + ((1 + m1(i) ^ 2) ^ 0.5) * coverfordisp_temp
                    c12 = c - ((1 + m1(i) ^ 2) ^ 0.5) * coverfordisp_temp
                    Dim d1, d2 As Double
                    d1 = Math.Abs((findy1 - m1(i) * findx1 - c11) / (1 + m1(i) ^ 2) ^ 0.5)
                    d2 = Math.Abs((findy1 - m1(i) * findx1 - c12) / (1 + m1(i) ^ 2) ^ 0.5)
                    If d1 > d2 Then
                        c1(i) = c12
                    Else
                        c1(i) = c11
                    End If
                Else

                    findx1 = (x(i + 1) / 2) + (x(i) / 2)
                    findy1 = (y(i + 1) / 2) + (y(i) / 2)

                    Dim nearestdisplacement As Double = 0
                    Dim crossx As Double

                    For k = 1 To nextreinfcoord(0, 0)
                        Dim dist1 As Double
                        dist1 = ((nextreinfcoord(k, 2) - findx1) ^ 2 + (nextreinfcoord(k, 3) - findy1) ^ 2) ^ 0.5
                        If dist1 < nearestdisplacement Then
                            crossx = k
                            nearestdisplacement = dist1
                        ElseIf nearestdisplacement = 0 Then
                            crossx = k
                            nearestdisplacement = dist1
                        End If
                    Next k
                    findx1 = nextreinfcoord(crossx, 2)
                    findy1 = nextreinfcoord(crossx, 3)

                    ' A vertical edge is stored as x = c1 with the slope set to 1e37 as a marker.
                    ' Every later test treats slopes at or above 1e30 as vertical.
                    Dim c As Double = x(i)
                    c11 = c + coverfordisp_temp
                    c12 = c - coverfordisp_temp
                    Dim d1, d2 As Double
                    d1 = Math.Abs(findx1 - c11)
                    d2 = Math.Abs(findx1 - c12)
                    If d1 > d2 Then
                        c1(i) = c12
                    Else
                        c1(i) = c11
                    End If

                    m1(i) = 1.0E+37
                End If
            Next

            ' After the loop, i equals x(0), so this copies edge 1 into the slot after the last
            ' edge. That lets the final corner pair the last edge with the first.
            m1(i) = m1(1)
            c1(i) = c1(1)

            j = i - 1

            ' Corner i is where offset edge i meets offset edge i+1. A vertical line fixes x, and
            ' the other line supplies y.
            For i = 1 To j
                If m1(i) >= 1.0E+30 Then
                    x_ins(i) = c1(i)
                    y_ins(i) = m1(i + 1) * x_ins(i) + c1(i + 1)
                End If
                If m1(i + 1) >= 1.0E+30 Then
                    x_ins(i) = c1(i + 1)
                    y_ins(i) = m1(i) * x_ins(i) + c1(i)
                End If
                If m1(i) < 1.0E+30 And m1(i + 1) < 1.0E+30 Then
                    x_ins(i) = -1 * (c1(i + 1) - c1(i)) / (m1(i + 1) - m1(i))
                    y_ins(i) = m1(i) * x_ins(i) + c1(i)
                    ' For very steep but non-marked slopes, y is taken from the neighbouring line
                    ' to avoid multiplying by a huge slope.
                    If Math.Abs(m1(i)) > 100000000000.0 Then
                        y_ins(i) = m1(i + 1) * x_ins(i) + c1(i + 1)
                    End If
                End If
                inscoord(i, 1) = x_ins(i)
                inscoord(i, 2) = y_ins(i)
            Next

            ' The first corner is repeated after the last, so inscoord forms a closed ring of x(0)
            ' points.
            x_ins(i - 1) = x_ins(1)
            y_ins(i - 1) = y_ins(1)

            inscoord(i, 1) = x_ins(i - 1)
            inscoord(i, 2) = y_ins(i - 1)
            inscoord(0, 0) = i

        Else
            ' With no positive offset, the core is the outer section itself.
            For i = 1 To cor(0, 0)
                inscoord(i, 1) = cor(i, 1)
                inscoord(i, 2) = cor(i, 2)
            Next
            inscoord(0, 0) = cor(0, 0)
        End If
        Call core_section_property()
    End Sub


    Sub core_section_property()

        Dim x_core(inscoord(0, 0)) As Double
        Dim y_core(inscoord(0, 0)) As Double
        Dim i As Integer
        For i = 1 To inscoord(0, 0)
            x_core(i) = inscoord(i, 1)
            y_core(i) = inscoord(i, 2)
        Next
        Dim Area, A As Double
        Dim x, y As Double
        Area = 0
        ' Trapezoid (shoelace) sum over the closed ring; the sign follows the traversal direction.
        ' The ring (0,0),(1,0),(1,1),(0,1),(0,0) gives −1. The per-edge x and y terms are not
        ' accumulated, and only the area is stored.
        For i = 1 To inscoord(0, 0) - 1
            A = (x_core(i + 1) - x_core(i)) * (y_core(i + 1) + y_core(i)) / 2
            Area = Area + A
            x = (((x_core(i + 1) ^ 2 + x_core(i) ^ 2 + x_core(i + 1) * x_core(i)) * (y_core(i + 1) + y_core(i))) / 6)

            y = (((y_core(i + 1) ^ 2 + y_core(i) ^ 2 + y_core(i + 1) * y_core(i)) * (x_core(i + 1) + x_core(i))) / 6)

        Next
        Core_sectarea = Area
    End Sub


    Sub output_section_details()
        ' The gross section properties must be prepared first, and the core area is recomputed on
        ' every call.
        initial_section_property()

        Call core_inscribe_section()
        With oXl.Sheets(sheet2)

            '********************************** Displaying area *************************************************************
            .Range("SDPBI_XArea").value = sectareafordisp

            .Range("SDPBI_ReinfArea").value = reinfareafordisp * 1000000

            .Range("SDPBI_BarNos").value = reinfcoord(0, 0)


            .Range("SDPBI_Core_XArea").value = Core_sectarea
            .Range("SDPBI_Ixx_woReinf").value = MOI_Ixx_Conc_For_Output
            .Range("SDPBI_Iyy_woReinf").value = MOI_Iyy_Conc_For_Output

            .Range("SDPBI_Ixx_withReinf").value = MOI_Ixx_Gross_For_Output
            .Range("SDPBI_Iyy_withReinf").value = MOI_Iyy_Gross_For_Output

            ' Steel second moment is the gross-minus-concrete difference divided by (m - 1), and r
            ' = √(I / As). With no bars, or m = 1, there is no steel inertia and the radii stay 0.
            Dim rxx, ryy As Double
            If reinfareafordisp <> 0 And m <> 1 Then
                rxx = Math.Sqrt((MOI_Ixx_Gross_For_Output - MOI_Ixx_Conc_For_Output) / (m - 1) * 1000000 / reinfareafordisp)
                ryy = Math.Sqrt((MOI_Iyy_Gross_For_Output - MOI_Iyy_Conc_For_Output) / (m - 1) * 1000000 / reinfareafordisp)
            End If

            ' The division happens outside the If, so zero radii remain zero.
            rxx = (rxx / 1000)
            ryy = (ryy / 1000)


            .Range("SDPBI_rxx_Reinf").value = rxx
            .Range("SDPBI_ryy_Reinf").value = ryy


            '********************************** Displaying coordinates *******************************************************

            Dim row_value As Integer = CType(.Range("SDPBI_SectionCoord").row, Integer)


            Dim i As Integer
            ' Each outer vertex fills one column, starting at column 3, with x on the named row
            ' and y on the row below. Both are scaled by 1000.
            For i = 1 To coord(0, 0)
                .Cells(row_value + 0, i + 2).Value = coord(i, 1) * 1000
                .Cells(row_value + 1, i + 2).Value = coord(i, 2) * 1000
            Next

            row_value = CType(.Range("SDPBI_ReinfDetails").row, Integer)


            ' Each bar fills three rows: column 1 unscaled, then its two coordinates scaled by
            ' 1000.
            For i = 1 To reinfcoord(0, 0)
                .Cells(row_value + 0, i + 2).Value = reinfcoord(i, 1)
                .Cells(row_value + 1, i + 2).Value = reinfcoord(i, 2) * 1000
                .Cells(row_value + 2, i + 2).Value = reinfcoord(i, 3) * 1000
            Next



        End With

    End Sub


    ''' <summary>
    ''' Logs in to the HASP feature for this module and reports the result through the shared verify
    ''' string rather than a return value. A failure shows a status-specific message, and callers
    ''' must check verify for "Fine".
    ''' </summary>
    Public Sub license_biax_check()
        Dim Feature As New HaspFeature
        Feature = HaspFeature.FromFeature(Start.fid_biax)

        Dim VendorCode As String
        VendorCode = "YOUR_VENDOR_CODE"

        Dim RC As HaspStatus = New Hasp(Feature).Login(VendorCode)

        If RC <> HaspStatus.StatusOk Then
            If RC = HaspStatus.HaspNotFound Then ' User intentionally removed the Sentinel protection key
                MsgBox("Sentinel protection key no longer available. Aborting..", MsgBoxStyle.Critical, "Licensing Error: " & RC)
            ElseIf RC = HaspStatus.FeatureNotFound Then  ' Feature is not included in the protection key
                MsgBox("This feature is not available in your subscription." & vbCrLf & "Please contact your System administartor.", MsgBoxStyle.Critical, "Licensing Error: " & RC)
            Else
                MsgBox(RC.ToString & " Aborting..", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Licensing Error: " & RC)
            End If
            verify = "Error"
            Exit Sub
        Else
            verify = "Fine"
        End If

    End Sub


    Sub biaxgraphical()

        initial_display = True
        ' Unchecked first, so that CheckedChanged redraws even when the viewer is still open.
        Me.RadioButton1.Checked = False
        Me.RadioButton1.Checked = True

    End Sub


    ''' <summary>
    ''' Loads the moments for load case SNo_loc, finds the capacity at the initial angle, and
    ''' compares the resultant demand with the factored resultant capacity. It always returns 1, and
    ''' the verdict is left in MMuresult.
    ''' </summary>
    Function MMUcheckstartstep2(ByVal SNo_loc As Integer)
        SNo_Global = SNo_loc
        m = Es / Ec_default
        mdash = m
        P = PUMC(SNo_loc)
        MT = MTUMC(SNo_loc)
        ML = MLUMC(SNo_loc)
        thetainitial = initialtheta()
        rotationtheta = thetainitial
        ' With rotation frozen, angles strictly between 90 and 270 snap to 180 and all others snap
        ' to 0. For example, 120 gives 180, and both 90 and 300 give 0.
        If rotation_freeze = True Then
            If thetainitial > 90 And thetainitial < 270 Then
                UMCforTHETAandLOAD(180)
            Else
                UMCforTHETAandLOAD(0)
            End If

        Else
            findnathroughstrainforUMC(thetainitial)
        End If

        Dim resist As Double
        ' Neutral-axis value left by the capacity routine just called.
        Dim temp1 As Double = NA
        If Resistfactoryesno = "Yes" Then
            ' The factor is computed only while the cached entry for this load case is zero, and
            ' later calls reuse it.
            If resistancefactorMMuratio(SNo_loc) = 0 Then
                ' Bar extremes start from 0, so the range always includes the origin.
                Dim x_pmax, y_pmax, x_pmin, y_pmin As Double
                For i As Integer = 1 To nextreinfcoord(0, 0)
                    x_pmax = Math.Max(nextreinfcoord(i, 2), x_pmax)
                    x_pmin = Math.Min(nextreinfcoord(i, 2), x_pmin)
                    y_pmax = Math.Max(nextreinfcoord(i, 3), y_pmax)
                    y_pmin = Math.Min(nextreinfcoord(i, 3), y_pmin)
                Next

                NA = temp1
                ' The strain at the extreme bar level is scaled linearly from the concrete strain.
                ' A value of 3.5, NA = 0.2 and y_pmin = −0.1 gives 0.0035 × 0.3/0.2 = 0.00525.
                Dim straintof As Double = maxstrainconc_temp * 1 / 1000 * (((temp1 - y_pmin) / temp1))

                resistancefactorMMuratio(SNo_loc) = Interpolateforresistfactor(straintof)
            End If
            resist = resistancefactorMMuratio(SNo_loc)
        Else
            resist = 1
        End If

        If (MT ^ 2 + ML ^ 2) ^ 0.5 / (resist * ((MTtofind ^ 2 + MLtofind ^ 2) ^ 0.5)) <= 1 Then
            MMuresult = "OK"
        Else
            MMuresult = "NOT OK"
        End If

        Return 1
    End Function


    ''' <summary>
    ''' Power-law interaction check (ML/MLu)^an + (MT/MTu)^an ≤ 1, returning the left side either
    ''' way. For example, both ratios at 0.6 with an = 1.5 give 0.465 + 0.465 = 0.93, which is "OK".
    ''' </summary>
    Function MMURatiolessthan1checkstartstep2(ByVal SNo_loc As Integer)
        SNo_Global = SNo_loc
        Dim lhs As Object
        lhs = (MLUMC(SNo_loc) / UMC2resultMLU(SNo_loc)) ^ (UMC2resultan(SNo_loc)) + (MTUMC(SNo_loc) / UMC2resultMTU(SNo_loc)) ^ (UMC2resultan(SNo_loc))
        If lhs <= 1 Then
            MMuresult = "OK"
            Return lhs
        Else
            MMuresult = "NOT OK"
            Return lhs
        End If
    End Function

End Class
