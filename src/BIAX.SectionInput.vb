' Turns worksheet inputs into the cross-section outline and the bar layout that the rest of the
' analysis reads from shared fields. sectioninput fills inicoord from a point list, an imported
' DXF, a rectangle or a circle, and fills inireinfcoord from straight rows, arcs or concentric
' rings of bars, keeping each array's entry count in element (0, 0). It then shifts both sets so
' the outline vertex at (spanstart, spanend) becomes the origin, and rotates the outline to start
' there. It copies the results into coord and reinfcoord and reverses the outline when sec_area2
' returns a negative value. Invalid input sets EndAnalysis to "Exit" and returns early, so callers
' must test that flag before using the arrays.
Imports System.IO

Partial Public Class BIAX
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every input is read through oXl.Sheets(sheet1) and named ranges, so the workbook must be
    ''' open with those ranges defined. Coordinates read from cells are divided by 1000 (250 becomes
    ''' 0.25), while bar diameters end up stored in sheet units.
    ''' </summary>
    Public Sub sectioninput()
	'--------------------------------
	'--------------------------------
	'Sub: sectioninput. Section input    
	'--------------------------------
	'--------------------------------
	Dim spanstart As Double
	Dim spanend As Double
	Dim cnt1 As Integer
	Dim cnt2 As Integer
	Dim no_data As Object
	Dim zero_chk As Integer
	Dim zero_row As Integer
	Dim jcnt As Integer
	Dim jcntmax As Integer
	Dim col_reqd As Integer
	Dim row_reqd As Integer
	Dim col As Integer
	Dim clearcover As Double
	Dim sectionradius As Double
	Dim bar_dia As Double
	Dim start_x As Double
	Dim start_y As Double
	Dim fin_x As Double
	Dim fin_y As Double


	'---------------------------------------------------------------------------------------
	'Reading inputs from sheet1 (Main Sheet) starts here
	sectiontype = oXl.Sheets(sheet1).Range("SDPBi_sectiontype").Value
	reinforcement_type = oXl.Sheets(sheet1).Range("SDPBi_Reinftype").Value

	'---------------------------------------------------------------------------------------------
	ReDim inicoord(500, 2)
	ReDim void_inicoord(500, 2)
	ReDim inireinfcoord(5000, 3)
	Dim Reinfcoordstore(5000, 2) As Object

	ODRatio = oXl.Sheets(sheet1).Range("SDPBi_ODRatio").Value
	' ODRatio is checked first because the stirrup and circular bar diameters read below are
	' scaled by it.
	If ODRatio < 1 Then
		Start.txbStatus.AppendText(Environment.NewLine & "-->> Error: ODRatio cannot be less than 1.")
		EndAnalysis = "Exit"
		Exit Sub
	End If

	'SECTION's Geometry Reading

	Dim section_file As String
	section_file = oXl.Sheets(sheet1).Range("SDPBi_importdxf").Value

	' a section dxf in the same folder will require a varible and no change in the worksheet
	'Copy to a variable so you can enter it in the worksheet
	If sectiontype = "Relative DXF" Then
		' A relative name is resolved against the workbook's folder and then handled exactly like
		' an absolute import. Every other type clears section_file, so the Import DXF branch
		' re-reads the cell.
		section_file = oXl.ActiveWorkbook.Path & "\" & section_file
		sectiontype = "Import DXF"
	Else
		section_file = ""
	End If

	Select Case sectiontype
		Case Is = "Custom"
			' col_reqd receives the row and row_reqd the column of the named cell. Points are read
			' from the rows beneath it until the first column holds 0.
			col_reqd = oXl.Sheets(sheet1).Range("SDPbi_Sectioncoord").Row
			row_reqd = oXl.Sheets(sheet1).Range("SDPbi_Sectioncoord").Column
			cnt1 = 1
			spanend = 0
			no_data = 0
			cnt2 = 1
			While (oXl.Sheets(sheet1).Cells(col_reqd + cnt2, row_reqd).Value <> 0)
				inicoord(cnt2, 1) = oXl.Sheets(sheet1).Cells(col_reqd + cnt2, row_reqd + 1).Value / 1000
				inicoord(cnt2, 2) = oXl.Sheets(sheet1).Cells(col_reqd + cnt2, row_reqd + 2).Value / 1000
				inicoord(cnt2, 0) = cnt2
				' Seeding spanend with the first y keeps the maximum correct when every y is
				' negative, which starting from 0 alone would not.
				If (no_data = 0) Then
					spanend = inicoord(cnt2, 2)
					no_data = 1
				End If
				spanend = Math.Max(inicoord(cnt2, 2), spanend)
				' spanstart follows the x of the latest vertex whose y equals the running maximum,
				' so ties go to the later vertex. Example: (0,0), (300,0), (300,500), (0,500)
				' gives spanend 0.5 with spanstart 0.3 at the third point, then 0 at the fourth.
				If (inicoord(cnt2, 2) = spanend) Then
					spanstart = inicoord(cnt2, 1)
				End If
				cnt2 = cnt2 + 1
			End While
			' cnt2 has gone one past the last point read, so cnt2 - 1 is the count.
			inicoord(0, 0) = cnt2 - 1

		Case Is = "Import DXF"
			Start.txbStatus.AppendText(Environment.NewLine & "-->> Importing Section File...")
			If section_file = "" Then
				section_file = oXl.Sheets(sheet1).Range("SDPBi_importdxf").Value
			End If
			' The outline, void and bar arrays, EndAnalysis and both span values are all handed to
			' the helper, so whatever it leaves in them is what the shifting below uses.
			Helper.Import_a_dxf_New(section_file, reinforcement_type, EndAnalysis, voidexists, void_inicoord, inicoord, inireinfcoord, spanstart, spanend)
		Case Is = "Rectangle"
			Dim sectionheight As Double
			Dim sectionbreadth As Double
			sectionheight = oXl.Sheets(sheet1).Range("SDPBi_Rectheight").Value / 1000
			sectionbreadth = oXl.Sheets(sheet1).Range("SDPBi_RectBreadth").Value / 1000
			If (sectionbreadth <= 0 Or sectionheight <= 0) Then
				MsgBox("Please enter valid values of Height & Breadth of Rectangular Section.", MsgBoxStyle.Critical, My.Settings.App_Name)
				EndAnalysis = "Exit"
				Exit Sub
			End If
			' The four corners are written starting at the top-right one, and that corner is
			' repeated as the fifth point to close the outline, hence a count of 5.
			jcnt = 1
			inicoord(jcnt, 1) = sectionbreadth * 0.5
			inicoord(jcnt, 2) = sectionheight * 0.5
			jcnt = jcnt + 1
			inicoord(jcnt, 1) = sectionbreadth * 0.5
			inicoord(jcnt, 2) = -sectionheight * 0.5
			jcnt = jcnt + 1
			inicoord(jcnt, 1) = -sectionbreadth * 0.5
			inicoord(jcnt, 2) = -sectionheight * 0.5
			jcnt = jcnt + 1
			inicoord(jcnt, 1) = -sectionbreadth * 0.5
			inicoord(jcnt, 2) = sectionheight * 0.5
			jcnt = jcnt + 1
			inicoord(jcnt, 1) = sectionbreadth * 0.5
			inicoord(jcnt, 2) = sectionheight * 0.5
			inicoord(0, 0) = 5
			' The top-right corner becomes the origin. For a breadth of 300 and a height of 500,
			' spanstart is 0.15 and spanend is 0.25.
			spanend = sectionheight * 0.5
			spanstart = sectionbreadth * 0.5

		Case Is = "Circle"
			Dim ODLargeCircle As Double
			ODLargeCircle = oXl.Sheets(sheet1).Range("SDPBI_Circledim").Value / 1000
			If (ODLargeCircle <= 0) Then
				MsgBox("Please enter valid value of Diameter of Circular Section.", MsgBoxStyle.Critical, My.Settings.App_Name)
				EndAnalysis = "Exit"
				Exit Sub
			End If
			Dim pie As Double
			Dim anglestepsize As Double
			sectionradius = 0.5 * ODLargeCircle
			pie = 45
			' Points j = 0 to 45 sit at angle j * anglestepsize, measured from the +y axis because
			' x uses Sin and y uses Cos, so point 1 is (0, radius).
			anglestepsize = 8 * phi / 180
			For jcnt = 0 To pie
				inicoord(jcnt + 1, 1) = sectionradius * Math.Sin(jcnt * anglestepsize)
				inicoord(jcnt + 1, 2) = sectionradius * Math.Cos(jcnt * anglestepsize)
			Next
			' On leaving the loop jcnt is 46, so the last point written is replaced by an exact
			' copy of point 1, closing the outline with 46 entries.
			inicoord(jcnt, 1) = inicoord(1, 1)
			inicoord(jcnt, 2) = inicoord(1, 2)
			inicoord(0, 0) = pie + 1
			' The top point (0, radius) is the vertex that will be moved to the origin.
			spanend = sectionradius
			spanstart = 0
			'----------------------------------------------------
			' Circle
			'----------------------------------------------------

	End Select

	Select Case reinforcement_type
		Case Is = "Custom"
			Start.txbStatus.AppendText(Environment.NewLine & "-->> Reading Reinforcement Details")
			cnt1 = 1
			col_reqd = oXl.Sheets(sheet1).Range("SDPBi_Reinfcoord").Row
			row_reqd = oXl.Sheets(sheet1).Range("SDPBi_Reinfcoord").Column
			' Each row holds bar count, bar diameter, start x, start y, finish x and finish y. The
			' loop ends at the first row whose count and diameter are both 0, and the diameter is
			' kept unscaled.
			zero_chk = oXl.Sheets(sheet1).Cells(col_reqd + cnt1, row_reqd).Value
			bar_dia = oXl.Sheets(sheet1).Cells(col_reqd + cnt1, row_reqd + 1).Value
			zero_row = 0
			While (zero_chk <> 0 Or bar_dia <> 0)
				bar_dia = oXl.Sheets(sheet1).Cells(col_reqd + cnt1, row_reqd + 1).Value
				start_x = oXl.Sheets(sheet1).Cells(col_reqd + cnt1, row_reqd + 2).Value / 1000
				start_y = oXl.Sheets(sheet1).Cells(col_reqd + cnt1, row_reqd + 3).Value / 1000
				fin_x = oXl.Sheets(sheet1).Cells(col_reqd + cnt1, row_reqd + 4).Value / 1000
				fin_y = oXl.Sheets(sheet1).Cells(col_reqd + cnt1, row_reqd + 5).Value / 1000
				' A single bar sits at the start point; the interpolation below would divide by
				' zero when the count is 1.
				If (zero_chk = 1) Then
					jcnt = 1
					inireinfcoord(zero_row + jcnt, 1) = bar_dia
					inireinfcoord(zero_row + jcnt, 2) = start_x
					inireinfcoord(zero_row + jcnt, 3) = start_y
					GoTo skip1
				End If
				jcntmax = zero_chk

				For jcnt = 1 To jcntmax
					inireinfcoord(zero_row + jcnt, 1) = bar_dia
					' Bars are spread evenly from start to finish, both ends included. For
					' example, 3 bars from (0, 0) to (0.2, 0) land at x = 0, 0.1 and 0.2.
					inireinfcoord(zero_row + jcnt, 2) = start_x + (fin_x - start_x) / (zero_chk - 1) * (jcnt - 1)
					inireinfcoord(zero_row + jcnt, 3) = start_y + (fin_y - start_y) / (zero_chk - 1) * (jcnt - 1)
				Next
skip1:
				' zero_row is the running total, so each row's bars follow the previous row's. A
				' count of 0 with a nonzero diameter adds nothing, and the loop carries on.
				zero_row = zero_row + zero_chk
				cnt1 = cnt1 + 1
				zero_chk = oXl.Sheets(sheet1).Cells(col_reqd + cnt1, row_reqd).Value
				bar_dia = oXl.Sheets(sheet1).Cells(col_reqd + cnt1, row_reqd + 1).Value
			End While
			inireinfcoord(0, 0) = zero_row + 0
			' radial reinforcement

			cnt1 = 1
			col_reqd = oXl.Sheets(sheet1).Range("SDPBi_RadialReinfcoord").Row
			row_reqd = oXl.Sheets(sheet1).Range("SDPBi_RadialReinfcoord").Column
			zero_chk = oXl.Sheets(sheet1).Cells(col_reqd + cnt1, row_reqd).Value
			bar_dia = oXl.Sheets(sheet1).Cells(col_reqd + cnt1, row_reqd + 1).Value
			Dim theta1 As Double
			Dim main_line1 As Double
			Dim main_line2 As Double
			Dim theta1_old As Double
			Dim radius1_old As Double
			Dim first_angle As Double
			Dim mid_pt_x As Double
			Dim mid_pt_y As Double
			' Each row holds count, diameter and angle step theta1, then main_line1, mid_pt_x,
			' mid_pt_y and main_line2, the last four divided by 1000.
			While (zero_chk <> 0 Or bar_dia <> 0)
				bar_dia = oXl.Sheets(sheet1).Cells(col_reqd + cnt1, row_reqd + 1).Value
				theta1 = oXl.Sheets(sheet1).Cells(col_reqd + cnt1, row_reqd + 2).Value

				main_line1 = oXl.Sheets(sheet1).Cells(col_reqd + cnt1, row_reqd + 3).Value / 1000
				mid_pt_x = oXl.Sheets(sheet1).Cells(col_reqd + cnt1, row_reqd + 4).Value / 1000
				mid_pt_y = oXl.Sheets(sheet1).Cells(col_reqd + cnt1, row_reqd + 5).Value / 1000
				main_line2 = oXl.Sheets(sheet1).Cells(col_reqd + cnt1, row_reqd + 6).Value / 1000

				' A single bar is placed at (main_line1, mid_pt_x), the same point the arc loop
				' gives its first bar.
				If (zero_chk = 1) Then
					jcnt = 1
					inireinfcoord(zero_row + jcnt, 1) = bar_dia
					inireinfcoord(zero_row + jcnt, 2) = main_line1
					inireinfcoord(zero_row + jcnt, 3) = mid_pt_x
					GoTo skip2
				End If
				' theta1 is negated, so successive bars step round by theta1 in the direction of
				' decreasing angle.
				theta1_old = -1 * theta1 * phi / 180
				' The arc is centred at (mid_pt_y, main_line2) and starts at (main_line1,
				' mid_pt_x). radius1_old is the distance between them, and first_angle makes bar 1
				' land on the start point. Example: start (0.1, 0) about centre (0, 0) gives
				' radius 0.1 and first_angle 0.
				radius1_old = ((mid_pt_y - main_line1) ^ 2 + (main_line2 - mid_pt_x) ^ 2) ^ 0.5
				first_angle = Math.Atan2(mid_pt_x - main_line2, main_line1 - mid_pt_y)
				jcntmax = zero_chk
				For jcnt = 1 To jcntmax
					inireinfcoord(zero_row + jcnt, 1) = bar_dia
					inireinfcoord(zero_row + jcnt, 2) = mid_pt_y + radius1_old * Math.Cos((jcnt - 1) * theta1_old + first_angle)
					inireinfcoord(zero_row + jcnt, 3) = main_line2 + radius1_old * Math.Sin((jcnt - 1) * theta1_old + first_angle)
				Next

skip2:
				zero_row = zero_row + zero_chk
				cnt1 = cnt1 + 1
				zero_chk = oXl.Sheets(sheet1).Cells(col_reqd + cnt1, row_reqd).Value
				bar_dia = oXl.Sheets(sheet1).Cells(col_reqd + cnt1, row_reqd + 1).Value
			End While
			' The count covers straight and radial bars together.
			inireinfcoord(0, 0) = zero_row + 0
		Case Is = "Rectangle"
			Start.txbStatus.AppendText(Environment.NewLine & "-->> Reading Reinforcement Details")
			clearcover = oXl.Sheets(sheet1).Range("SDPBi_Clearcover").Value / 1000
			' diastirrup is a shared field scaled by ODRatio. The rows below use the same layout
			' and interpolation as the straight rows of the Custom type.
			diastirrup = oXl.Sheets(sheet1).Range("SDPBi_Diastirrup").Value * ODRatio / 1000
			cnt1 = 1
			col_reqd = oXl.Sheets(sheet1).Range("SDPBi_Reinfcoord").Row
			row_reqd = oXl.Sheets(sheet1).Range("SDPBi_Reinfcoord").Column
			zero_chk = oXl.Sheets(sheet1).Cells(col_reqd + cnt1, row_reqd).Value
			bar_dia = oXl.Sheets(sheet1).Cells(col_reqd + cnt1, row_reqd + 1).Value
			zero_row = 0


			While (zero_chk <> 0 Or bar_dia <> 0)
				bar_dia = oXl.Sheets(sheet1).Cells(col_reqd + cnt1, row_reqd + 1).Value
				start_x = oXl.Sheets(sheet1).Cells(col_reqd + cnt1, row_reqd + 2).Value / 1000
				start_y = oXl.Sheets(sheet1).Cells(col_reqd + cnt1, row_reqd + 3).Value / 1000
				fin_x = oXl.Sheets(sheet1).Cells(col_reqd + cnt1, row_reqd + 4).Value / 1000
				fin_y = oXl.Sheets(sheet1).Cells(col_reqd + cnt1, row_reqd + 5).Value / 1000

				If (zero_chk = 1) Then
					jcnt = 1
					inireinfcoord(zero_row + jcnt, 1) = bar_dia
					inireinfcoord(zero_row + jcnt, 2) = start_x
					inireinfcoord(zero_row + jcnt, 3) = start_y
					GoTo skip3
				End If
				jcntmax = zero_chk
				For jcnt = 1 To jcntmax
					inireinfcoord(zero_row + jcnt, 1) = bar_dia
					inireinfcoord(zero_row + jcnt, 2) = start_x + (fin_x - start_x) / (zero_chk - 1) * (jcnt - 1)
					inireinfcoord(zero_row + jcnt, 3) = start_y + (fin_y - start_y) / (zero_chk - 1) * (jcnt - 1)
				Next

skip3:
				zero_row = zero_row + zero_chk
				cnt1 = cnt1 + 1
				zero_chk = oXl.Sheets(sheet1).Cells(col_reqd + cnt1, row_reqd).Value
				bar_dia = oXl.Sheets(sheet1).Cells(col_reqd + cnt1, row_reqd + 1).Value
			End While
			inireinfcoord(0, 0) = zero_row + 0

		Case Is = "Circle"
			' Ring radii come from the circle's diameter, so this type is refused for any other
			' section.
			If sectiontype <> "Circle" Then
				MsgBox("Reinforcement type ""Circle"" can be used only if Section is also Circular. Please Check.", MsgBoxStyle.Critical, My.Settings.App_Name)
				EndAnalysis = "Exit"
				Exit Sub
			End If
			Dim ODRange As Double
			Dim vertex_reinf1 As Double
			ODRange = oXl.Sheets(sheet1).Range("SDPBI_Circledim").Value / 1000
			sectionradius = 0.5 * ODRange
			spanend = sectionradius
			spanstart = 0

			' Bar diameters are multiplied by ODRatio and divided by 1000 for the radius
			' arithmetic. The stored diameter divides by ODRatio and multiplies by 1000 again,
			' giving back the sheet value.
			vertex_reinf1 = oXl.Sheets(sheet1).Range("SDPBi_Circlereinf1").Value * ODRatio / 1000
			Dim vertex_reinf2 As Double
			vertex_reinf2 = oXl.Sheets(sheet1).Range("SDPBi_Circlereinf2").Value * ODRatio / 1000
			clearcover = oXl.Sheets(sheet1).Range("SDPBi_Clearcover").Value / 1000
			Dim no_circlereinf As Double
			no_circlereinf = oXl.Sheets(sheet1).Range("SDPBi_Circlereinf3").Value
			diastirrup = oXl.Sheets(sheet1).Range("SDPBi_Diastirrup").Value * ODRatio / 1000

			If (vertex_reinf1 = 0 Or clearcover = 0 Or diastirrup = 0 Or no_circlereinf = 0) Then
				MsgBox("Please enter all the required values for Reinforcement Details for Circle", MsgBoxStyle.Critical, My.Settings.App_Name)
				EndAnalysis = "Exit"
				Exit Sub
			End If
			' A second size makes the bars alternate between the two sizes, which needs an even
			' count.
			If vertex_reinf2 <> 0 And oXl.WorksheetFunction.IsEven(no_circlereinf) = False Then
				MsgBox("Please enter even number of Reinforcement Bars for symmetry for Circle", MsgBoxStyle.Critical, My.Settings.App_Name)
				EndAnalysis = "Exit"
				Exit Sub
			End If


			Start.txbStatus.AppendText(Environment.NewLine & "-->> Reading Reinforcement Details")
			Dim c_rad_path As Double
			Dim c_points As Double
			Dim c_angle_pts As Double
			' c_rad_path is the radius inside cover and stirrup, and each bar's centre sits half
			' its diameter further in. Example: diameter 600, cover 40, stirrup 10 and ODRatio 1
			' give 0.25, so a 20 bar is centred at radius 0.24.
			c_rad_path = 0.5 * (ODRange - (clearcover + diastirrup) * 2)
			c_points = no_circlereinf
			' Bar jcnt sits at angle jcnt * c_angle_pts from the +y axis, so the first bar is one
			' step round from the top, not at it.
			c_angle_pts = 360 / c_points * phi / 180
			If (vertex_reinf2 = 0) Then
				For jcnt = 1 To c_points
					inireinfcoord(jcnt, 1) = vertex_reinf1 / ODRatio * 1000
					inireinfcoord(jcnt, 2) = (c_rad_path - vertex_reinf1 / 2) * Math.Sin(jcnt * c_angle_pts)
					inireinfcoord(jcnt, 3) = (c_rad_path - vertex_reinf1 / 2) * Math.Cos(jcnt * c_angle_pts)
				Next
			End If

			If (vertex_reinf2 = 0) Then GoTo trialcircle

			' jcnt is also advanced inside the body, so each pass writes an odd-indexed bar of the
			' first size and an even-indexed bar of the second. Eight bars give passes at 1, 3, 5
			' and 7.
			For jcnt = 1 To c_points
				inireinfcoord(jcnt, 1) = vertex_reinf1 / ODRatio * 1000
				inireinfcoord(jcnt, 2) = (c_rad_path - vertex_reinf1 / 2) * Math.Sin(jcnt * c_angle_pts)
				inireinfcoord(jcnt, 3) = (c_rad_path - vertex_reinf1 / 2) * Math.Cos(jcnt * c_angle_pts)
				jcnt = jcnt + 1
				inireinfcoord(jcnt, 1) = vertex_reinf2 / ODRatio * 1000
				inireinfcoord(jcnt, 2) = (c_rad_path - vertex_reinf2 / 2) * Math.Sin(jcnt * c_angle_pts)
				inireinfcoord(jcnt, 3) = (c_rad_path - vertex_reinf2 / 2) * Math.Cos(jcnt * c_angle_pts)
			Next

trialcircle:
			inireinfcoord(0, 0) = c_points

			'check if trial circle is present
			no_circlereinf = oXl.Sheets(sheet1).Range("SDPBi_Circlereinf3").Offset(0, 1).Value
			Dim vertex_reinf1_trial As Double
			Dim vertex_reinf2_trial As Double
			Dim circspacer1_trial As Double
			Dim circspacer1_old As Double
			If no_circlereinf <> 0 Then
				' This ring's path is pulled in by a spacer plus the larger bar size of the first
				' ring, measured from the stirrup face.
				vertex_reinf1_trial = Math.Max(vertex_reinf1, vertex_reinf2)
				vertex_reinf1 = oXl.Sheets(sheet1).Range("SDPBi_Circlereinf1").Offset(0, 1).Value * ODRatio / 1000
				vertex_reinf2 = oXl.Sheets(sheet1).Range("SDPBi_Circlereinf2").Offset(0, 1).Value * ODRatio / 1000
				circspacer1_trial = oXl.Sheets(sheet1).Range("SDPBi_CircleSpacer1").Value * ODRatio / 1000
				If (vertex_reinf1 = 0 Or clearcover = 0 Or diastirrup = 0 Or no_circlereinf = 0) Then
					MsgBox("Please enter all the required values for Reinforcement Details for Circle", MsgBoxStyle.Critical, My.Settings.App_Name)
					EndAnalysis = "Exit"
					Exit Sub
				End If
				If vertex_reinf2 <> 0 And oXl.WorksheetFunction.IsEven(no_circlereinf) = False Then
					MsgBox("Please enter even number of Reinforcement Bars for symmetry for Circle", MsgBoxStyle.Critical, My.Settings.App_Name)
					EndAnalysis = "Exit"
					Exit Sub
				End If
				c_rad_path = 0.5 * (ODRange - (clearcover + diastirrup + circspacer1_trial + vertex_reinf1_trial) * 2)
				c_points = no_circlereinf
				c_angle_pts = 360 / c_points * phi / 180
				If (vertex_reinf2 = 0) Then
					' Indices continue after the bars already stored. Because the angle still uses
					' the overall index jcnt, where this ring starts depends on how many bars
					' precede it.
					For jcnt = inireinfcoord(0, 0) + 1 To inireinfcoord(0, 0) + c_points
						inireinfcoord(jcnt, 1) = vertex_reinf1 * 1000 / ODRatio
						inireinfcoord(jcnt, 2) = (c_rad_path - vertex_reinf1 / 2) * Math.Sin(jcnt * c_angle_pts)
						inireinfcoord(jcnt, 3) = (c_rad_path - vertex_reinf1 / 2) * Math.Cos(jcnt * c_angle_pts)
					Next
				End If
				If (vertex_reinf2 = 0) Then GoTo spacer_circle
				For jcnt = inireinfcoord(0, 0) + 1 To inireinfcoord(0, 0) + c_points
					inireinfcoord(jcnt, 1) = vertex_reinf1 * 1000 / ODRatio
					inireinfcoord(jcnt, 2) = (c_rad_path - vertex_reinf1 / 2) * Math.Sin(jcnt * c_angle_pts)
					inireinfcoord(jcnt, 3) = (c_rad_path - vertex_reinf1 / 2) * Math.Cos(jcnt * c_angle_pts)
					jcnt = jcnt + 1
					inireinfcoord(jcnt, 1) = vertex_reinf2 * 1000 / ODRatio
					inireinfcoord(jcnt, 2) = (c_rad_path - vertex_reinf2 / 2) * Math.Sin(jcnt * c_angle_pts)
					inireinfcoord(jcnt, 3) = (c_rad_path - vertex_reinf2 / 2) * Math.Cos(jcnt * c_angle_pts)
				Next
spacer_circle:
				' The running count grows by this ring's bars, so the next ring appends after
				' them.
				inireinfcoord(0, 0) = inireinfcoord(0, 0) + c_points

			End If


			' A third ring, two columns to the right, is pulled in past both earlier spacers and
			' the larger bar size of each earlier ring. With no second ring, its spacer and size
			' stay 0 and vertex_reinf1 and vertex_reinf2 still hold the first ring's sizes, so
			' this ring is then placed like a second ring using the next spacer cell.
			no_circlereinf = oXl.Sheets(sheet1).Range("SDPBi_Circlereinf3").Offset(0, 2).Value
			If no_circlereinf <> 0 Then
				vertex_reinf2_trial = Math.Max(vertex_reinf1, vertex_reinf2)
				vertex_reinf1 = oXl.Sheets(sheet1).Range("SDPBi_Circlereinf1").Offset(0, 2).Value * ODRatio / 1000
				vertex_reinf2 = oXl.Sheets(sheet1).Range("SDPBi_Circlereinf2").Offset(0, 2).Value * ODRatio / 1000
				circspacer1_old = circspacer1_trial
				circspacer1_trial = oXl.Sheets(sheet1).Range("SDPBi_CircleSpacer1").Offset(0, 1).Value * ODRatio / 1000

				If (vertex_reinf1 = 0 Or clearcover = 0 Or diastirrup = 0 Or no_circlereinf = 0) Then
					MsgBox("Please enter all the required values for Reinforcement Details for Circle", MsgBoxStyle.Critical, My.Settings.App_Name)
					EndAnalysis = "Exit"
					Exit Sub
				End If
				If vertex_reinf2 <> 0 And oXl.WorksheetFunction.IsEven(no_circlereinf) = False Then
					MsgBox("Please enter even number of Reinforcement Bars for symmetry for Circle", MsgBoxStyle.Critical, My.Settings.App_Name)
					EndAnalysis = "Exit"
					Exit Sub
				End If
				c_rad_path = 0.5 * (ODRange - (clearcover + diastirrup + circspacer1_old + vertex_reinf1_trial + circspacer1_trial + vertex_reinf2_trial) * 2)
				c_points = no_circlereinf
				c_angle_pts = 360 / c_points * phi / 180
				If (vertex_reinf2 = 0) Then
					For jcnt = inireinfcoord(0, 0) + 1 To inireinfcoord(0, 0) + c_points
						inireinfcoord(jcnt, 1) = vertex_reinf1 * 1000 / ODRatio
						inireinfcoord(jcnt, 2) = (c_rad_path - vertex_reinf1 / 2) * Math.Sin(jcnt * c_angle_pts)
						inireinfcoord(jcnt, 3) = (c_rad_path - vertex_reinf1 / 2) * Math.Cos(jcnt * c_angle_pts)
					Next
				End If
				If (vertex_reinf2 = 0) Then GoTo spacer_circle2
				For jcnt = inireinfcoord(0, 0) + 1 To inireinfcoord(0, 0) + c_points
					inireinfcoord(jcnt, 1) = vertex_reinf1 * 1000 / ODRatio
					inireinfcoord(jcnt, 2) = (c_rad_path - vertex_reinf1 / 2) * Math.Sin(jcnt * c_angle_pts)
					inireinfcoord(jcnt, 3) = (c_rad_path - vertex_reinf1 / 2) * Math.Cos(jcnt * c_angle_pts)
					jcnt = jcnt + 1
					inireinfcoord(jcnt, 1) = vertex_reinf2 * 1000 / ODRatio
					inireinfcoord(jcnt, 2) = (c_rad_path - vertex_reinf2 / 2) * Math.Sin(jcnt * c_angle_pts)
					inireinfcoord(jcnt, 3) = (c_rad_path - vertex_reinf2 / 2) * Math.Cos(jcnt * c_angle_pts)
				Next
spacer_circle2:
				inireinfcoord(0, 0) = inireinfcoord(0, 0) + c_points
			End If
			'-----------------------------------------------------------------------
	End Select


	' Only point lists and DXF imports go through sectioncheckforinput; generated rectangles and
	' circles skip it. A failed check jumps past everything below, leaving coord and reinfcoord
	' untouched.
	If sectiontype = "Custom" Or sectiontype = "Import DXF" Or sectiontype = "Relative DXF" Then
		'Data Checks
		sectioncheckforinput()
		If EndAnalysis = "Exit" Then GoTo finish_here
	End If
	col = inicoord(0, 0)
	For cnt1 = 1 To col
		coord(cnt1, 0) = inicoord(cnt1, 0)
		' Shifting by (spanstart, spanend) moves the chosen vertex to (0, 0). cnt2 records the
		' last vertex that lands exactly there, which is point 5 for a rectangle and point 46 for
		' a circle.
		coord(cnt1, 1) = inicoord(cnt1, 1) - spanstart
		coord(cnt1, 2) = inicoord(cnt1, 2) - spanend
		If coord(cnt1, 1) = 0 And coord(cnt1, 2) = 0 Then cnt2 = cnt1
	Next

	' The outline is rotated to begin at that vertex. Entries cnt2..col go to the front of
	' Reinfcoordstore, then 1..cnt2 follow, the first of them overwriting the closing point, which
	' equals point 1.
	For cnt1 = cnt2 To col
		Reinfcoordstore(cnt1 - cnt2, 0) = coord(cnt1, 0)
		Reinfcoordstore(cnt1 - cnt2, 1) = coord(cnt1, 1)
		Reinfcoordstore(cnt1 - cnt2, 2) = coord(cnt1, 2)
	Next
	For cnt1 = 1 To cnt2
		Reinfcoordstore(col + cnt1 - cnt2 - 1, 0) = coord(cnt1, 0)
		Reinfcoordstore(col + cnt1 - cnt2 - 1, 1) = coord(cnt1, 1)
		Reinfcoordstore(col + cnt1 - cnt2 - 1, 2) = coord(cnt1, 2)
	Next
	' Trace for A, B, C, D, A with C at the origin (cnt2 = 3): the store holds C, D, A, B, C.
	' Copying it from index 1, with point 1 set to the origin, gives C, D, A, B, C, still closed
	' with 5 entries. When cnt2 equals col, the outline comes out as it was.
	coord(1, 1) = 0
	coord(1, 2) = 0
	For cnt1 = 1 To col
		coord(cnt1 + 1, 0) = Reinfcoordstore(cnt1, 0)
		coord(cnt1 + 1, 1) = Reinfcoordstore(cnt1, 1)
		coord(cnt1 + 1, 2) = Reinfcoordstore(cnt1, 2)
	Next
	coord(0, 0) = col

	'Working with REINFORCEMENT

	max_reinf_dia = 0
	' Bars get the same shift, so they keep their place relative to the outline. max_reinf_dia is
	' taken over the stored diameters, which are in sheet units.
	zero_chk = inireinfcoord(0, 0)
	For cnt1 = 1 To zero_chk
		reinfcoord(cnt1, 1) = inireinfcoord(cnt1, 1)
		reinfcoord(cnt1, 2) = inireinfcoord(cnt1, 2) - spanstart
		reinfcoord(cnt1, 3) = inireinfcoord(cnt1, 3) - spanend
		max_reinf_dia = Math.Max(max_reinf_dia, reinfcoord(cnt1, 1))
	Next
	reinfcoord(0, 0) = inireinfcoord(0, 0)

	Dim poly_area As Double

	' When sec_area2 returns a negative value, the vertex order is reversed through inicoord,
	' which afterwards holds the shifted, reversed outline instead of the raw input. A closed
	' outline that starts at the origin still starts there after reversal.
	poly_area = sec_area2()
	If (poly_area) < 0 Then
		For cnt1 = 1 To col
			inicoord(col - cnt1 + 1, 0) = coord(cnt1, 0)
			inicoord(col - cnt1 + 1, 1) = coord(cnt1, 1)
			inicoord(col - cnt1 + 1, 2) = coord(cnt1, 2)
		Next
		For cnt1 = 1 To col
			coord(cnt1, 0) = inicoord(cnt1, 0)
			coord(cnt1, 1) = inicoord(cnt1, 1)
			coord(cnt1, 2) = inicoord(cnt1, 2)
		Next
	End If

finish_here:
	End Sub

End Class
