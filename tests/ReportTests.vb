''' <summary>
''' Report Generation (Start.report_generation_program) run past its licence check on a copy of
''' Samples/Report.xlsx: rows below SDP_ReportStart (B9), marker in B, type in C, heading text or
''' sheet in D, range in E; two headings of level 2 under one of level 1, and ranges DATA!B2:C5
''' and DATA!E2:G5 pasted as pictures.
''' </summary>
Public Class ReportTests

    Private Shared Function RunReport(Optional change As Action(Of Object) = Nothing) As Struct_Assist.Start
        Dim start = Workbooks.OpenInStart(Workbooks.CopyOfSample("Report.xlsx"))
        If change IsNot Nothing Then change(start.oXl.Sheets("INPUT"))
        start.report_generation_program()
        Return start
    End Function

    Private Shared Function Headings(doc As Microsoft.Office.Interop.Word.Document) As String()
        Return doc.Paragraphs.Where(Function(p) p.Style.StartsWith("Heading")).Select(Function(p) p.Style & ": " & p.Text).ToArray()
    End Function

    Private Shared Function Pictures(doc As Microsoft.Office.Interop.Word.Document) As String()
        Return doc.InlineShapes.Select(Function(p) p.SheetName & "!" & p.Address).ToArray()
    End Function

    <Fact>
    Public Sub Report_template_gives_headings_in_order_and_a_picture_per_data_row()
        Using d As New Dialogs()
            Dim start = RunReport()
            Assert.Equal({"Heading 1: Design Report", "Heading 2: Section Properties", "Heading 2: Design Forces"}, Headings(start.wDoc))
            Assert.Equal({"DATA!B2:C5", "DATA!E2:G5"}, Pictures(start.wDoc))
            Assert.True(File.Exists(Path.ChangeExtension(start.oWB.FullName, Nothing) & "-INPUT.docx"))
            Assert.Empty(d.Shown)
        End Using
    End Sub

    <Fact>
    Public Sub The_first_0_marker_ends_the_list()
        Using d As New Dialogs()
            Dim doc = RunReport(Sub(s) s.Range("B12").Value = 0).wDoc
            Assert.Equal({"Heading 1: Design Report", "Heading 2: Section Properties"}, Headings(doc))
            Assert.Empty(doc.InlineShapes)
        End Using
    End Sub

    <Fact>
    Public Sub An_unknown_range_gives_the_paste_warning_and_the_run_goes_on()
        Using d As New Dialogs()
            Dim doc = RunReport(Sub(s) s.Range("E12").Value = "NoSuchRange").wDoc
            Assert.Equal({"Paste Warning: Unable to paste Excel range DATA:NoSuchRange after retries." & vbCrLf & "Proceeding to next item."}, d.Shown)
            Assert.Equal("Heading 2: Design Forces", Headings(doc).Last())
            Assert.Equal({"DATA!E2:G5"}, Pictures(doc))
        End Using
    End Sub

End Class
