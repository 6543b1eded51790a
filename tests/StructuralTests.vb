''' <summary>
''' Structural analysis (StrAnalysis) and its Graphic viewer, run on copies of
''' Samples/Structural.xlsx: a 4 m cantilever along X, fixed at joint 1, EIy 2000, loads in -Z.
''' </summary>
Public Class StructuralTests

    Private ReadOnly Property Analysis As Struct_Assist.StrAnalysis
        Get
            Return Struct_Assist.My.MyProject.Forms.StrAnalysis
        End Get
    End Property

    ''' <summary>Opens a copy of the template in Start, lets change edit its INPUT sheet, then runs
    ''' the analysis as startanalysis does once the licence check passes.</summary>
    Private Function Run(Optional change As Action(Of Object) = Nothing) As Struct_Assist.Start
        Dim start = Workbooks.OpenInStart(Workbooks.CopyOfSample("Structural.xlsx"))
        If change IsNot Nothing Then change(start.oXl.Sheets("INPUT"))
        Analysis.Structuralanalysisvbnet()
        Return start
    End Function

    ''' <summary>Without shear areas the shear-deformation path gives the same figures.</summary>
    <Theory>
    <InlineData("No")>
    <InlineData("Yes")>
    Public Sub Template_gives_the_checked_cantilever_figures(shear As String)
        Using New Dialogs()
            Dim start = Run(Sub(input) input.Range("SDPShdefcheck").Value = shear)
            Dim disp = start.oXl.Sheets("OUTPUT").Range("SDPDISP")
            Dim reac = start.oXl.Sheets("OUTPUT").Range("SDPReaction")
            Assert.Equal("2/1-P", disp.Offset(2, 0).Value)
            Assert.Equal(-0.106667, disp.Offset(2, 4).Value, 6)        ' PL³/3EI
            Assert.Equal(-0.08, disp.Offset(4, 4).Value, 6)            ' wL⁴/8EI
            Assert.Equal(-0.004, disp.Offset(6, 4).Value, 6)           ' self weight 25 x 0.01
            Assert.Equal("2/1001-1.5 P + UDL", disp.Offset(9, 0).Value)
            Assert.Equal(-0.24, disp.Offset(9, 4).Value, 6)
            Assert.Equal("1/1-P", reac.Offset(1, 0).Value)
            Assert.Equal(10, reac.Offset(1, 4).Value, 6)
            Assert.Equal(-40, reac.Offset(1, 6).Value, 6)
            Assert.Equal("DONE", start.oXl.Sheets("INPUT").Range("STATUS").Value)
        End Using
    End Sub

    ''' <summary>Sheet numbers need not run 1, 2, ...: joint 7 and member 5 keep their numbers in the
    ''' output; a "#" row and a member on a missing joint are left out, the latter reported.</summary>
    <Fact>
    Public Sub Sheet_numbers_map_to_the_model_and_back()
        Using New Dialogs()
            Dim start = Run(Sub(input)
                                input.Range("SDPJoint").Offset(2, 0).Value = 7
                                input.Range("SDPJoint").Offset(3, -1).Value = "#"
                                input.Range("SDPJoint").Offset(3, 0).Value = 8
                                input.Range("SDPMember").Offset(1, 0).Value = 5
                                input.Range("SDPMember").Offset(1, 2).Value = 7
                                input.Range("SDPMember").Offset(2, 0).Value = 6
                                input.Range("SDPMember").Offset(2, 1).Value = 7
                                input.Range("SDPMember").Offset(2, 2).Value = 8
                                input.Range("SDPMember").Offset(2, 3).Value = "Fixed-Fixed"
                                input.Range("SDPGrouping").Offset(1, 3).Value = 7
                                input.Range("SDPGrouping").Offset(2, 3).Value = 5
                                input.Range("SDPGrouping").Offset(4, 4).Value = 8
                            End Sub)
            Assert.Equal("7/1-P", start.oXl.Sheets("OUTPUT").Range("SDPDISP").Offset(2, 0).Value)
            Assert.Equal(-0.106667, start.oXl.Sheets("OUTPUT").Range("SDPDISP").Offset(2, 4).Value, 6)
            Assert.Equal("5/1-P/7", start.oXl.Sheets("OUTPUT").Range("SDPFORCES").Offset(2, 0).Value)
            Assert.Contains("Member No. 6 do not Exist", start.txbStatus.Text)
        End Using
    End Sub

    ''' <summary>A shear area Az adds PL/(G Az) = 1.04E-4 to the tip deflection under P.</summary>
    <Fact>
    Public Sub Shear_deformation_adds_the_shear_deflection()
        Using New Dialogs()
            Run(Sub(input)
                    input.Range("SDPShdefcheck").Value = "Yes"
                    input.Range("SDPSection").Offset(1, 3).Value = 0.005
                End Sub)
            Assert.Equal(-0.106771, Analysis.displacements(2, 3, 1), 6)
        End Using
    End Sub

    ''' <summary>UDL w3 -5 on the outer quarter only (L1 0.75, L2 1), which ends where the last
    ''' of the four parts ends: reaction 5 and moment 5 x 3.5, tip deflection
    ''' w/(6EI) x integral of x^2(3L - x) over 3..4 = 0.0434375.</summary>
    <Fact>
    Public Sub Partial_UDL_ending_at_a_part_end_is_applied()
        Using New Dialogs()
            Run(Sub(input) input.Range("SDPELEMLOAD").Offset(1, 6).Value = 0.75)
            Assert.Equal(5, Analysis.reaction(1, 3, 2), 6)
            Assert.Equal(-17.5, Analysis.reaction(1, 5, 2), 6)
            Assert.Equal(-0.0434375, Analysis.displacements(2, 3, 2), 6)
        End Using
    End Sub

    ''' <summary>A point moment of 10 at L1 = 1/12, a third of the first part, where that part's
    ''' start share n1 is 0: reaction -10 and tip deflection M·a(L - a/2)/EI.</summary>
    <Fact>
    Public Sub Point_moment_at_a_third_of_a_part_gives_finite_results()
        Using New Dialogs()
            Run(Sub(input)
                    Dim row = input.Range("SDPELEMLOAD").Offset(1, 0)
                    row.Offset(0, 4).Value = "Point Load"
                    row.Offset(0, 6).Value = 1 / 12
                    row.Offset(0, 10).Value = 0
                    row.Offset(0, 12).Value = 10
                End Sub)
            Assert.Equal(-10, Analysis.reaction(1, 5, 2), 6)
            Assert.Equal(-0.00638889, Analysis.displacements(2, 3, 2), 6)
        End Using
    End Sub

    ''' <summary>A prop under joint 2 settling 10 mm: the tip moves with it and the fixed end takes
    ''' 3EIδ/L³ and 3EIδ/L².</summary>
    <Fact>
    Public Sub Settlement_of_a_prop_moves_the_joint_and_loads_the_member()
        Using New Dialogs()
            Run(Sub(input)
                    input.Range("SDPSupport").Offset(2, 0).Value = 2
                    input.Range("SDPSupport").Offset(2, 3).Value = "Fixed"
                    input.Range("SDPLoadcasenames").Offset(4, 0).Value = 4
                    input.Range("SDPLoadcasenames").Offset(4, 1).Value = "Settlement"
                    input.Range("SDPSettlementload").Offset(1, 0).Value = 4
                    input.Range("SDPSettlementload").Offset(1, 2).Value = 2
                    input.Range("SDPSettlementload").Offset(1, 5).Value = -0.01
                End Sub)
            Assert.Equal(-0.01, Analysis.displacements(2, 3, 4), 6)
            Assert.Equal(0.9375, Analysis.reaction(1, 3, 4), 6)
            Assert.Equal(-3.75, Analysis.reaction(1, 5, 4), 6)
            Assert.Equal(-0.9375, Analysis.reaction(2, 3, 4), 6)
        End Using
    End Sub

    ''' <summary>Envelope of 1.5 P and UDL: each Max/Min row holds the whole set of the governing
    ''' factored case.</summary>
    <Fact>
    Public Sub Envelope_keeps_the_governing_cases_concurrent_set()
        Using New Dialogs()
            Dim start = Run(Sub(input) input.Range("SDPCombination").Offset(2, 4).Value = 1.5)
            Dim reac = start.oXl.Sheets("OUTPUT").Range("SDPReaction")
            Assert.Equal("Max Fz", reac.Offset(6, 1).Value)
            Assert.Equal(20, reac.Offset(6, 4).Value, 6)
            Assert.Equal(-40, reac.Offset(6, 6).Value, 6)
            Assert.Equal("Min Fz", reac.Offset(7, 1).Value)
            Assert.Equal(15, reac.Offset(7, 4).Value, 6)
            Assert.Equal(-60, reac.Offset(7, 6).Value, 6)
            Dim disp = start.oXl.Sheets("OUTPUT").Range("SDPDISP")
            Assert.Equal(-0.08, disp.Offset(13, 4).Value, 6)
            Assert.Equal(-0.16, disp.Offset(14, 4).Value, 6)
        End Using
    End Sub

    ''' <summary>P hung 1 m beyond the tip on a rigid link: the tip takes P and a moment P x 1.</summary>
    <Fact>
    Public Sub Rigid_link_carries_the_load_and_its_moment()
        Using New Dialogs()
            Run(Sub(input)
                    input.Range("SDPJoint").Offset(3, 0).Value = 3
                    input.Range("SDPJoint").Offset(3, 1).Value = 5
                    input.Range("SDPLink").Offset(1, 0).Value = 1
                    input.Range("SDPLink").Offset(1, 1).Value = 2
                    input.Range("SDPLink").Offset(1, 2).Value = 3
                    input.Range("SDPGrouping").Offset(1, 3).Value = 3
                End Sub)
            Assert.Equal(-0.146667, Analysis.displacements(2, 3, 1), 6)
            Assert.Equal(-0.206667, Analysis.displacements(3, 3, 1), 6)
            Assert.Equal(-50, Analysis.reaction(1, 5, 1), 6)
        End Using
    End Sub

    ''' <summary>The viewer as graphicshow shows it once the licence check passes, on the template
    ''' with its envelope renumbered 1005: every view draws, and the snapshot lands on OUTPUT.</summary>
    <Fact>
    Public Sub Viewer_draws_every_view_and_pastes_a_snapshot()
        Using New Dialogs()
            Dim start = Run(Sub(input)
                                input.Range("SDPCombination").Offset(2, 0).Value = 1005
                                input.Range("SDPOutputDef").Offset(4, 1).Value = Nothing
                            End Sub)
            Dim g = Struct_Assist.My.MyProject.Forms.Graphic
            g.Show()
            g.Button12.PerformClick()
            g.Scrollx.Value = 60
            g.scrollZoom.Value = 3
            g.Hsizescrollbar.Value = 20
            g.chbNodeno.Checked = True
            g.chbElemno.Checked = True
            g.chbPointnode.Checked = True
            g.ColorDialog1.Color = Drawing.Color.Yellow
            g.Button2.PerformClick()
            Assert.Equal(Drawing.Color.Yellow.ToArgb(), CType(g.PictureBox1.Image, Drawing.Bitmap).GetPixel(0, 0).ToArgb())

            g.chbForceDiagram.Checked = True
            g.rdbResMyDyz.Checked = True
            g.chbDiaglabel.Checked = True
            Assert.Equal({"1 -(LC)- P", "2 -(LC)- UDL", "3 -(LC)- Self weight", "1001 -(CB)- 1.5 P + UDL", "1005 -(CB)- Envelope P, UDL"},
                         g.cmbSelectcase.Items.Cast(Of String)())
            For Each item In g.cmbSelectcase.Items.Cast(Of String)().ToList()
                g.cmbSelectcase.SelectedItem = item
                If item.Contains("(CB)") Then
                    For Each opt In {"Max", "Min", "Both"}
                        g.cmbMaxminoption.SelectedItem = opt
                    Next
                End If
            Next
            ' The envelope's Both draws its Min outline besides the Max one.
            Dim blue = Function() As Integer
                           Dim bmp As Drawing.Bitmap = g.PictureBox1.Image
                           Dim n As Integer = 0
                           For x = 0 To bmp.Width - 1
                               For y = 0 To bmp.Height - 1
                                   If bmp.GetPixel(x, y).ToArgb() = Drawing.Color.Blue.ToArgb() Then n += 1
                               Next
                           Next
                           Return n
                       End Function
            Dim both = blue()
            g.cmbMaxminoption.SelectedItem = "Max"
            Assert.InRange(blue(), 1, both - 1)
            g.chbDisp.Checked = True
            g.rdbDxyz.Checked = True
            For Each item In g.cmbSelectcase.Items.Cast(Of String)().ToList()
                g.cmbSelectcase.SelectedItem = item
            Next
            g.Button1.PerformClick()
            g.Close()
            start.oWB.Save()
            Using book As New ClosedXML.Excel.XLWorkbook(start.excelfile)
                Assert.Equal(1, book.Worksheet("OUTPUT").Pictures.Count)
            End Using
        End Using
    End Sub

End Class
