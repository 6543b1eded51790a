''' <summary>
''' Profile Interpolation (Start.vertical_profile) and Tendon Data Generation
''' (Start.tendon_data_generation_program), each run past its licence check on a copy of its
''' Samples template.
''' </summary>
Public Class ProfileTendonTests

    ' Profile.xlsx: points (0, 100), (100, 102, R 2000), (200, 101); queries at G11:H13, levels in I.
    Private Shared Function RunProfile(Optional change As Action(Of Object) = Nothing) As Object
        ' Each call opens a fresh copy of Profile.xlsx, so tests share no results.
        Dim start = Workbooks.OpenInStart(Workbooks.CopyOfSample("Profile.xlsx"))
        start.vertical_profile()
        Dim sheet = start.oXl.Sheets("INPUT")
        If change IsNot Nothing Then
            change(sheet)
            ' The second run works on the same sheet. Any level the first run wrote and the second
            ' leaves alone stays visible to the assertions.
            start.vertical_profile()
        End If
        Return sheet
    End Function

    <Fact>
    Public Sub Profile_template_gives_grade_and_vertical_curve_levels()
        Dim sheet = RunProfile()
        ' 100 + 0.02 × 50 = 101.0.
        Assert.Equal(101.0, CDbl(sheet.Range("I11").Value), 6)        ' +2 % grade at 50
        ' The grades +2 % and -1 % differ by 0.03. With R 2000 the curve is about 60 m long and
        ' lies about 60 × 0.03 / 8 = 0.225 below the intersection level of 102, giving 101.775.
        Assert.Equal(101.775021, CDbl(sheet.Range("I12").Value), 6)   ' on the R 2000 crest, at the intersection point
        ' 102 - 0.01 × 50 = 101.5.
        Assert.Equal(101.5, CDbl(sheet.Range("I13").Value), 6)        ' -1 % grade at 150
        Assert.Equal("DONE", sheet.Range("STATUS").Value)
    End Sub

    <Fact>
    Public Sub Query_outside_the_data_gives_0_and_a_shorter_second_run_leaves_no_stale_level()
        Dim sheet = RunProfile(Sub(s)
                                   ' x = 250 lies beyond the last point at 200.
                                   s.Range("H11").Value = 250
                                   ' A 0 in the number column ends the query list after its first
                                   ' row.
                                   s.Range("G12").Value = 0
                               End Sub)
        Assert.Equal(0.0, sheet.Range("I11").Value)
        ' Rows 12 and 13 held levels from the first run and must now be empty.
        Assert.Null(sheet.Range("I12").Value)
        Assert.Null(sheet.Range("I13").Value)
    End Sub

    ' Tendon Data.xlsx: T1 (table P1, 2 tendons, mirrored as T1_M) from node 1, T2 (table P2) from
    ' node 2 at X 5 m; OUTPUT column A receives the text.
    Private Shared Function RunTendons(Optional change As Action(Of Object) = Nothing) As List(Of String)
        Dim start = Workbooks.OpenInStart(Workbooks.CopyOfSample("Tendon Data.xlsx"))
        If change IsNot Nothing Then change(start.oXl.Sheets("INPUT"))
        start.tendon_data_generation_program()
        Dim output = start.oXl.Sheets("OUTPUT")
        ' Cells A1 to A60 become items 0 to 59, so lines(17) is A18. The tests treat empty cells
        ' as Nothing.
        Return Enumerable.Range(1, 60).Select(Function(r) CStr(output.Range("A" & r).Value)).ToList()
    End Function

    <Fact>
    Public Sub Tendon_template_writes_profiles_mirrored_copy_and_prestress()
        Using d As New Dialogs()
            Dim lines = RunTendons()
            Assert.Equal("*TDN-PROFILE   ; Tendon Profile", lines(0))
            Assert.Equal({" Name = T1, TDN-19,1to4, 0, 0, SPLINE, 3D", "  WEB, USER, 0, 0, Yes, 1", "  ELEMENT, End-I, 1, I-J", "  0, YES, 0, 0",
                          "  0, 1.5, 1.2, NO, 0, 0, 0", "  10, 1.5, 0.3, NO, 0, 0, 0", "  20, 1.5, 1.2, NO, 0, 0, 0"}, lines.GetRange(17, 7))
            Assert.Equal(" Name = T1_M, TDN-19,1to4, 0, 0, SPLINE, 3D", lines(27))
            ' The mirrored copy repeats T1's points with the sign of the second value flipped.
            Assert.Equal({"  0, -1.5, 1.2, NO, 0, 0, 0", "  10, -1.5, 0.3, NO, 0, 0, 0", "  20, -1.5, 1.2, NO, 0, 0, 0"}, lines.GetRange(31, 3))
            Assert.Equal({" Name = T2, TDN-19,2to4, 0, 0, SPLINE, 3D", "  WEB, USER, 0, 0, Yes, 1"}, lines.GetRange(37, 2))
            Assert.Equal({"  0, 0, 1, NO, 0, 0, 0", "  7.5, 0, 0.4, NO, 0, 0, 0", "  15, 0, 1, NO, 0, 0, 0"}, lines.GetRange(41, 3))
            Assert.Equal("*USE-STLD, PRESTRESS", lines(47))
            Assert.Equal({"*TDN-PRESTRESS    ; Tendon Prestress Loads", "; TDN-NAME, FORCE/STRESS, JACKING, BEGIN, END, iGROUTING, GROUP",
                          " T1, STRESS, Both, 1395000, 1395000, 1, PS", " T1_M, STRESS, Both, 1395000, 1395000, 1, PS",
                          " T2, STRESS, Begin, 1395000, 0, 1, PS", Nothing}, lines.GetRange(49, 6))
            Assert.Contains(d.Shown, Function(s) s.EndsWith("Tendon Data Generation Successfully Completed."))
        End Using
    End Sub

    <Fact>
    Public Sub Without_mirroring_a_pair_is_one_tendon_of_2_and_no_prefixed_copy()
        Using d As New Dialogs()
            ' With mirroring off, the pair stays one tendon whose count is 2.
            Dim lines = RunTendons(Sub(s) s.Range("SDP_Tendon_Mirror").Value = "No")
            Assert.Equal("  WEB, USER, 0, 0, Yes, 2", lines(18))
            Assert.DoesNotContain(lines, Function(l) l IsNot Nothing AndAlso l.Contains("T1_M"))
        End Using
    End Sub

    <Fact>
    Public Sub Without_tables_a_mirrored_pair_gets_no_prestress_line_for_a_copy_never_written()
        Using New Dialogs()
            ' Even with table use off, T1's prestress line is still written, but none for T1_M.
            Dim lines = RunTendons(Sub(s) s.Range("SDP_Use_Table_1").Value = "No")
            Assert.DoesNotContain(lines, Function(l) l IsNot Nothing AndAlso l.Contains("T1_M"))
            Assert.Contains(" T1, STRESS, Both, 1395000, 1395000, 1, PS", lines)
        End Using
    End Sub

    <Fact>
    Public Sub A_tendon_whose_table_is_missing_is_reported_and_gets_no_profile()
        Using d As New Dialogs()
            ' E19 holds T2's table name, and P9 matches no table.
            Dim lines = RunTendons(Sub(s) s.Range("E19").Value = "P9")
            Assert.Contains(d.Shown, Function(s) s.EndsWith("Tendon Not Found : P9. Please check."))
            Assert.DoesNotContain(lines, Function(l) l IsNot Nothing AndAlso l.StartsWith(" Name = T2"))
            ' Only T2's profile is dropped: its prestress line is still written.
            Assert.Contains(" T2, STRESS, Begin, 1395000, 0, 1, PS", lines)
        End Using
    End Sub

End Class
