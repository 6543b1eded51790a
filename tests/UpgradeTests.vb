Imports ClosedXML.Excel

''' <summary>
''' Older input files: startanalysis reads the version after the label in Analysistype and runs the
''' module's upgrade steps (the Start.Upgrade* files and Start.ReportGeneration) before the licence
''' check. Each old file is a copy of the Samples template with what the steps create taken out and
''' the old version set.
''' </summary>
Public Class UpgradeTests

    Private Const Upgraded = "StructAssist: Input file successfully upgraded To Current Version."

    ''' <summary>A copy of the template as the given version: change takes out what the steps create.</summary>
    Private Shared Function OldFile(sample As String, version As String, Optional change As Action(Of XLWorkbook) = Nothing) As String
        Dim file = Workbooks.CopyOfSample(sample)
        Using book As New XLWorkbook(file)
            If change IsNot Nothing Then change(book)
            Dim cell = book.Worksheet("INPUT").DefinedNames.Single(Function(n) n.Name = "Analysistype").Ranges.First().FirstCell()
            cell.Value = cell.GetString().Replace("v5.3", "v" & version)
            book.Save()
        End Using
        Return file
    End Function

    Private Shared Function RowOf(sheet As IXLWorksheet, name As String) As Integer
        Return sheet.DefinedNames.Single(Function(n) n.Name = name).Ranges.First().RangeAddress.FirstAddress.RowNumber
    End Function

    ''' <summary>Deletes the rows first to last below the named cell, and the names on them.</summary>
    Private Shared Sub Cut(sheet As IXLWorksheet, name As String, first As Integer, last As Integer)
        Dim r = RowOf(sheet, name)
        For Each gone In sheet.DefinedNames.Where(Function(n) RowOf(sheet, n.Name) >= r + first AndAlso RowOf(sheet, n.Name) <= r + last).ToList()
            sheet.DefinedNames.Delete(gone.Name)
        Next
        sheet.Rows(r + first, r + last).Delete()
    End Sub

    ''' <summary>Opens the file in Start as the program does and runs startanalysis; returns the
    ''' dialogs shown and Start's INPUT sheet.</summary>
    Private Shared Function Upgrade(file As String) As (Shown As List(Of String), Input As Object)
        Dim start = Workbooks.OpenInStart(file)
        start.input_sheet = Nothing
        Using d As New Dialogs()
            start.startanalysis()
            Return (d.Shown, start.oXl.Sheets("INPUT"))
        End Using
    End Function

    ' Biaxial.xlsx less what the steps create. OUTPUT: cracked M.O.I. and lever arm rows (3.2), core
    ' area, rxx, ryy (3.3), the IRC-112 block (1.4), area, reinforcement area, bars (1.6). INPUT:
    ' radial reinforcement (3.2), IRC-112 inputs and loads (1.4, 1.5), the IRC-112 toggle (1.4); the
    ' reinforcement type row stays blank, as 3.2 writes into the row above the diameter ratio.
    Private Shared Sub Biax13(book As XLWorkbook)
        Dim o = book.Worksheet("OUTPUT"), i = book.Worksheet("INPUT")
        Cut(o, "SDPBi_UMC2Output", 4, 7)
        Cut(o, "SDPBi_UMCOutput", 6, 8)
        Cut(o, "SDPBi_IRCCrackoutput", -1, 28)
        Cut(o, "SDPBi_Outstart", 6, 7)
        Cut(o, "SDPBI_rxx_Reinf", 0, 1)
        Cut(o, "SDPBI_XArea", 0, 3)
        Cut(i, "SDPBi_IRCcrackwidth", -1, 9)
        Cut(i, "SDPBi_RadialReinfcoord", -1, 6)
        i.Row(RowOf(i, "SDPBi_Reinftype")).Clear(XLClearOptions.Contents)
        i.DefinedNames.Delete("SDPBi_Reinftype")
        Cut(i, "SDPBi_crackcheckIRC", 0, 0)
    End Sub

    <Fact>
    Public Sub Biaxial_1_3_is_upgraded_to_5_3_and_its_IRC_112_check_analyses_as_the_template()
        Dim run = Upgrade(OldFile("Biaxial.xlsx", "1.3", AddressOf Biax13))
        Assert.Equal({Upgraded}, run.Shown)
        Dim input = run.Input, output = TheProgram.Start.oXl.Sheets("OUTPUT")
        Assert.Equal("BIAXIAL ANALYSIS v5.3", input.Range("Analysistype").Value)
        ' The IRC-112 rows of Samples/Section Check.xlsx, named 27 rows apart.
        Assert.Equal("Case", output.Range("SDPBi_IRCCrackoutput").Offset(0, -3).Value)
        Assert.Equal("Result", output.Range("SDPBi_IRCCrackend").Offset(0, -3).Value)
        Assert.Equal("Section Details", output.Range("SDPBI_XArea").Offset(-1, -4).Value)
        Assert.Equal("Cracked M.O.I. Iyy (m⁴)", output.Range("SDPBi_UMC2Output").Offset(5, -4).Value)
        Assert.Equal("No", input.Range("SDPBi_crackcheckIRC").Value)
        ' The template's IRC-112 inputs and loads, entered where the steps put them; charts off.
        For Each entry In {("SDPBi_crackcheckIRC", "Yes"), ("SDPBi_IRCcrackwidth", 0.3), ("SDPBi_IRCCover", 50), ("SDPBi_IRCmcracktype", "Short Term"),
                           ("SDPBi_IRCfcteff", 2.9), ("SDPBi_IRCLoadDur", 0.5), ("SDPBi_IRCk1", 0.8), ("SDPBi_NMChart", "No"), ("SDPBi_Mxxmyy", "No")}
            input.Range(entry.Item1).Value = entry.Item2
        Next
        Dim loads = {{1, 200, 80, 10}, {2, 400, 60, 40}}
        For Each r In {0, 1}
            For Each c In {0, 1, 2, 3}
                input.Range("SDPBi_IRCCrackstart").Offset(r, c).Value = loads(r, c)
            Next
        Next
        Struct_Assist.My.MyProject.Forms.BIAX = Nothing
        Using New Dialogs()
            Struct_Assist.My.MyProject.Forms.BIAX.designstart()
        End Using
        ' As the template gives.
        Assert.Equal(0.0861, output.Range("SDPBI_Core_XArea").Value, 6)
        Assert.Equal(0.19129, output.Range("SDPBI_rxx_Reinf").Value, 5)
        Assert.Equal(0.1707, output.Range("SDPBi_IRCCrackoutput").Offset(25, 0).Value, 4)
        Assert.Equal(0.085, output.Range("SDPBi_IRCCrackoutput").Offset(25, 1).Value, 3)
        Assert.Equal(2330.6, output.Range("SDPBi_UMC2Output").Offset(8, 0).Value, 1)
    End Sub

    ' Uniaxial.xlsx less the rows the steps insert: OUTPUT 7 properties (1.8) and the lever arm
    ' (2.2), INPUT the custom section no. of the cases (2.2).
    Private Shared Sub Uniax16(book As XLWorkbook)
        Cut(book.Worksheet("OUTPUT"), "SDPBi_UMCOutput", 12, 12)
        Cut(book.Worksheet("OUTPUT"), "SDPBi_UMCOutput", 2, 8)
        Cut(book.Worksheet("INPUT"), "SDPBi_UMCCheckstart", 3, 3)
    End Sub

    <Fact>
    Public Sub Uniaxial_1_6_is_upgraded_to_5_3_and_analyses_as_the_template()
        Dim run = Upgrade(OldFile("Uniaxial.xlsx", "1.6", AddressOf Uniax16))
        Assert.Equal({Upgraded}, run.Shown)
        Dim output = TheProgram.Start.oXl.Sheets("OUTPUT")
        Assert.Equal("UNIAXIAL ANALYSIS v5.3", run.Input.Range("Analysistype").Value)
        Assert.Equal("Cross-Sectional Area (m²)", output.Range("A6").Value)
        Assert.Equal("Total Area of Strands (mm²)", output.Range("A12").Value)
        Assert.Equal("Lever Arm,z (m)", output.Range("A16").Value)
        Assert.Equal("Custom Section No (Varying)", run.Input.Range("SDPBi_UMCCheckstart").Offset(3, 0).Value)
        Assert.Equal("Section-1", run.Input.Range("SDPbi_Sectioncoord").Offset(-1, 0).Text)
        Struct_Assist.My.MyProject.Forms.UNIAX = Nothing
        Using New Dialogs()
            Struct_Assist.My.MyProject.Forms.UNIAX.designstart()
        End Using
        Dim mrd = output.Range("SDPBi_UMCOutput").Offset(13, 0)
        Assert.Equal(217.6, CDbl(mrd.Value), 1)
        Assert.Equal(-219.4, CDbl(mrd.Offset(0, 1).Value), 1)
        Assert.Equal(410.0, CDbl(mrd.Offset(0, 2).Value), 0)
    End Sub

    <Fact>
    Public Sub Report_3_4_gets_the_heading_list_on_its_type_column_and_reports_as_the_template()
        Dim file = OldFile("Report.xlsx", "3.4")
        Dim run = Upgrade(file)
        Assert.Equal({Upgraded}, run.Shown)
        Dim start = TheProgram.Start
        Using New Dialogs()
            start.report_generation_program()
        End Using
        Assert.Equal(3, start.wDoc.Paragraphs.Where(Function(p) p.Style.StartsWith("Heading")).Count())
        Assert.Equal(2, start.wDoc.InlineShapes.Count)
        start.closefile()
        Using book As New XLWorkbook(file)
            Dim sheet = book.Worksheet("INPUT")
            Assert.Equal("REPORT GENERATION v5.3", sheet.Cell("C3").GetString())
            ' Rows 10 to 14 of the list, each with its type kept.
            Assert.Equal("C10:C14", sheet.DataValidations.Single().Ranges.Single().RangeAddress.ToStringRelative())
            Assert.Equal("Data Toggle", sheet.Cell("C12").GetString())
        End Using
    End Sub

    ''' <summary>Modules whose upgrade only stamps the current version.</summary>
    <Theory>
    <InlineData("Base Pressure.xlsx")>
    <InlineData("Structural.xlsx")>
    <InlineData("Profile.xlsx")>
    <InlineData("Report.xlsx")>
    <InlineData("Tendon Data.xlsx")>
    Public Sub Version_4_0_of_a_single_step_module_is_stamped_5_3(sample As String)
        Dim run = Upgrade(OldFile(sample, "4.0"))
        Assert.Equal({Upgraded}, run.Shown)
        Assert.EndsWith(" v5.3", run.Input.Range("Analysistype").Value)
    End Sub

End Class
