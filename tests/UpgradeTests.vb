Imports ClosedXML.Excel

''' <summary>
''' Older input files: startanalysis reads the version after the label in Analysistype and runs the
''' module's upgrade steps (Start.5 to Start.12) before the licence check. Each old file is a copy of
''' the Samples template with what the steps create taken out and the old version set.
''' </summary>
Public Class UpgradeTests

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

    ''' <summary>Opens the file in Start and runs startanalysis; returns the dialogs shown.</summary>
    Private Shared Function Upgrade(file As String) As List(Of String)
        Dim start = Workbooks.OpenInStart(file)
        Using d As New Dialogs()
            start.startanalysis()
            Return d.Shown
        End Using
    End Function

    Private Shared Function Cell(sheet As String, address As String) As Object
        Return TheProgram.Start.oXl.Sheets(sheet).Range(address).Value
    End Function

    ' Uniaxial.xlsx less the rows the steps insert: OUTPUT 6 to 12 (1.8 step) and 16 (lever arm,
    ' 2.2 step), INPUT 65 (custom section no., 2.2 step).
    Private Shared Sub Uniax16(book As XLWorkbook)
        book.Worksheet("OUTPUT").Row(16).Delete()
        book.Worksheet("OUTPUT").Rows(6, 12).Delete()
        book.Worksheet("INPUT").Row(65).Delete()
    End Sub

    <Fact>
    Public Sub Uniaxial_1_6_is_upgraded_to_5_3_and_analyses_as_the_template()
        Dim shown = Upgrade(OldFile("Uniaxial.xlsx", "1.6", AddressOf Uniax16))
        Assert.Contains(shown, Function(s) s.Contains("Input file successfully upgraded"))
        Assert.Equal("UNIAXIAL ANALYSIS v5.3", Cell("INPUT", "Analysistype"))
        Assert.Equal("Cross-Sectional Area (m²)", Cell("OUTPUT", "A6"))
        Assert.Equal("Total Area of Strands (mm²)", Cell("OUTPUT", "A12"))
        Assert.Equal("Lever Arm,z (m)", Cell("OUTPUT", "A16"))
        Assert.Equal("Custom Section No (Varying)", TheProgram.Start.oXl.Sheets("INPUT").Range("SDPBi_UMCCheckstart").Offset(3, 0).Value)
        Struct_Assist.My.MyProject.Forms.UNIAX = Nothing
        Using New Dialogs()
            Struct_Assist.My.MyProject.Forms.UNIAX.designstart()
        End Using
        Dim output = TheProgram.Start.oXl.Sheets("OUTPUT").Range("SDPBi_UMCOutput")
        Assert.Equal(217.6, CDbl(output.Offset(13, 0).Value), 1)
        Assert.Equal(-219.4, CDbl(output.Offset(13, 1).Value), 1)
        Assert.Equal(410.0, CDbl(output.Offset(13, 2).Value), 0)
    End Sub

End Class
