Imports System.Reflection
Imports ClosedXML.Excel

''' <summary>
''' Start's own jobs. Where the licence check stops a job (no key here), the test goes on with
''' what the program calls once the check passes.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub Program_start_shows_version_5_3()
        Using New Dialogs()
            ' The tests use this shared Start throughout.
            Dim start = TheProgram.Start
            start.Show()
            Assert.Equal("Version 5.3.0", start.lblVersion.Text)
            start.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Job_file_opens_its_workbook_which_is_analysed()
        Using New Dialogs()
            Dim book = NewBook("Profile Interpolation v5.3", "INPUT_A")
            Dim job = Path.ChangeExtension(book, ".txt")
            ' The job file's lines give the workbook path, the INPUT sheet, then open_only and
            ' close_program.
            File.WriteAllLines(job, {book, "INPUT_A", "True", "False"})
            ' What click_select_with_analyze and Start_Load do past the licence check.
            Dim start = TheProgram.Start
            start.excelfile = job
            ' extract_excelfilename reads the job file and sets excelfile to the workbook it
            ' names, which the next lines open.
            start.extract_excelfilename()
            Assert.False(start.check_if_file_readonly())
            start.oXl = New Microsoft.Office.Interop.Excel.Application
            start.oWB = start.oXl.Workbooks.Open(start.excelfile, , False)
            ' Without a key, startanalysis stops with licensing error 7, so the module it would
            ' call next is run directly.
            start.startanalysis()
            Assert.Equal("Licensing Error: 7", start.statusStart.Text)
            start.vertical_profile()
            ' The OUTPUT sheet takes the INPUT sheet's suffix: INPUT_A gives OUTPUT_A.
            Assert.Equal({"INPUT_A", "OUTPUT_A"}, {start.input_sheet, start.output_sheet})
            Assert.Equal({True, False}, {start.open_only, start.close_program})
            Dim sheet = start.oXl.Sheets("INPUT_A")
            ' I8 and I9 hold levels for the queries x = 50 and 150 that NewBook writes from G8:
            ' 100 + 0.02 × 50 and 102 - 0.01 × 50.
            Assert.Equal(101.0, CDbl(sheet.Range("I8").Value), 6)
            Assert.Equal(101.5, CDbl(sheet.Range("I9").Value), 6)
            Assert.Equal("DONE", sheet.Range("STATUS").Value)
            start.closefilewithoutsave()
        End Using
    End Sub

    <Fact>
    Public Sub Select_menu_items_set_their_mode_and_stop_at_the_licence_check()
        Using d As New Dialogs()
            Dim start = Started()
            For Each item In {start.ToolStripMenuItem1, start.ToolStripMenuItem2, start.ToolStripMenuItem3}
                d.Shown.Clear()
                item.PerformClick()
                ' Item 1 sets neither flag, item 2 sets only open_only and item 3 only
                ' close_program, so each click also clears the flag the previous item set.
                Assert.Equal({item Is start.ToolStripMenuItem2, item Is start.ToolStripMenuItem3}, {start.open_only, start.close_program})
                ' Only the licence message: the file dialog never opens.
                Assert.Equal({"STRUCT Assist: License key not available. Please contact your Vendor."}, d.Shown)
            Next
            start.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Several_INPUT_sheets_are_chosen_in_Select_INPUT_Sheet()
        Dim offered As String() = Nothing
        ' Select_INPUT_Sheet is modal. A timer firing every 50 ms on the UI thread answers it from
        ' within the dialog's message loop.
        Using choose As New Timer With {.Interval = 50, .Enabled = True}
            AddHandler choose.Tick,
                Sub()
                    For Each dialog In Application.OpenForms.OfType(Of Select_INPUT_Sheet)().ToList()
                        offered = dialog.ComboBox1.Items.Cast(Of String)().ToArray()
                        ' Index 1 picks the second sheet offered, INPUT_B.
                        dialog.ComboBox1.SelectedIndex = 1
                        dialog.OK_Button.PerformClick()
                    Next
                End Sub
            Dim start = Analyse(NewBook("Profile Interpolation v5.3", "INPUT", "INPUT_B"))
            Assert.Equal({"INPUT", "INPUT_B"}, offered)
            Assert.Equal({"INPUT_B", "OUTPUT_B"}, {start.input_sheet, start.output_sheet})
            start.closefilewithoutsave()
        End Using
    End Sub

    <Fact>
    Public Sub Startanalysis_reports_an_unusable_workbook_closes_it_and_stops()
        Dim invalid = "Excel File Selected Is Not a Valid Input File"
        Dim cases As New List(Of (File As String, Message As String)) From {
            (NewBook("Profile Interpolation v5.3", "Data"), invalid), (NewBook(Nothing, "INPUT"), invalid),
            (NewBook("PROFILE v5.3", "INPUT"), "Analysis Option selected Is Not Valid")}
        ' A later version stops before the licence check and the module.
        For Each label In {"BIAXIAL ANALYSIS", "BASE PRESSURE", "UNIAXIAL ANALYSIS", "STRUCTURAL ANALYSIS", "Profile Interpolation", "REPORT GENERATION", "TENDON DATA GENERATION"}
            ' Every module label marked v5.4 must be refused with the upgrade message.
            cases.Add((NewBook(label & " v5.4", "INPUT"), "Please upgrade your software."))
        Next
        For Each c In cases
            Dim start = Analyse(c.File)
            Assert.Equal("Error Occured... " & c.Message, start.statusStart.Text.TrimEnd())
            ' After each of these errors, Excel, the workbook and the chosen sheet are all
            ' Nothing. And evaluates all three tests.
            Assert.True(start.oXl Is Nothing And start.oWB Is Nothing And start.input_sheet Is Nothing)
            ' The cursor must be back to the default after the error.
            Assert.Equal(Cursors.Default, start.Cursor)
        Next
    End Sub

    <Fact>
    Public Sub Job_file_errors_are_reported_and_abort()
        ' Only the folder of a fresh workbook is used, and the job files are placed beside it.
        Dim folder = Path.GetDirectoryName(NewBook(Nothing, "INPUT"))
        Dim start = TheProgram.Start
        ' Line 1 of the job file (none: no job file).
        For Each c In {(CStr(Nothing), "Notepad File Does Not Exist."), ("job.docx", "Wrong Notepad File selected."),
                       ("missing.xlsx", "Input Excel File not found."), ("job", "Notepad File could not be read.")}
            ' A random name keeps the cases from sharing a job file. In the first case the file is
            ' never written.
            Dim job = Path.Combine(folder, Path.GetRandomFileName() & ".txt")
            If c.Item1 IsNot Nothing Then File.WriteAllText(job, Path.Combine(folder, c.Item1))
            start.txbStatus.Clear()
            start.excelfile = job
            start.extract_excelfilename()
            ' txbStatus is cleared before each case, so only this case's message is searched.
            Assert.Contains("-->> Error Occured... " & c.Item2, start.txbStatus.Text)
            ' After each error, excelfile still holds the job path, not a workbook path.
            Assert.Equal(job, start.excelfile)
        Next
    End Sub

    <Fact>
    Public Sub New_file_lists_no_module_without_a_key_and_opens_the_Samples_template()
        Using d As New Dialogs()
            Dim start = Started()
            d.Shown.Clear()
            ' Button4_Click is private, so it is invoked by reflection. It opens
            ' ContextMenuStrip1, which the next line closes.
            GetType(Start).GetMethod("Button4_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(start, {start.Button4, EventArgs.Empty})
            start.ContextMenuStrip1.Close()
            Assert.Empty(start.menu_new_file.DropDownItems)
            ' With no key, the New menu lists no module.
            Assert.Equal(7, d.Shown.Count) ' "Error reading Sentinel protection key..."
            ' As the menu item of a licensed module would.
            start.ClickHandler(New ToolStripMenuItem With {.Name = "PROFILE INTERPOLATION"}, EventArgs.Empty)
            Try
                ' The template opens from the Samples folder under Workbooks.Root, with INPUT
                ' chosen and Excel visible.
                Assert.Equal(Path.Combine(Workbooks.Root, "Samples"), Path.GetDirectoryName(start.oWB.FullName))
                Assert.Equal("INPUT", start.input_sheet)
                Assert.True(start.oXl.Visible)
            Finally
                ' Finally closes the workbook and the window even when an assertion fails.
                start.closefilewithoutsave()
                start.Close()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Licence_summary_lists_no_module_without_a_key()
        Using d As New Dialogs()
            Dim start = Started()
            d.Shown.Clear()
            start.LicenseToolStripMenu.PerformClick()
            ' Without a key, the summary holds only its heading line.
            Assert.Equal("--------------->> License Summary <<---------------", start.txbStatus.Text)
            Assert.Equal("Ready", start.statusStart.Text)
            Assert.Equal(7, d.Shown.Count)
            start.Close()
        End Using
    End Sub

    <Fact>
    Public Sub About_shows_the_version()
        Using d As New Dialogs()
            Dim start = Started()
            start.AboutToolStripMenuItem.PerformClick()
            Assert.Contains("About STRUCT Assist - Version 5.3.0: ", d.Shown)
            start.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Check_for_updates_says_up_to_date_or_offers_a_newer_version()
        Using d As New Dialogs()
            Dim start = Started()
            For Each version In {"5.3.0", "5.3.1"}
                d.Shown.Clear()
                Online(version)
                ' 5.3.0 matches the running version and gets the up-to-date message. 5.3.1 is
                ' newer and gets the offer.
                start.UpdateToolStrip.PerformClick()
                ' The offer is answered No: nothing more.
                Assert.Equal({If(version = "5.3.0", "STRUCT Assist: STRUCT Assist's Current Version is: 5.3.0 and is up-to-date.",
                                 "STRUCT Assist: A New version 5.3.1 of STRUCT Assist is available. " & vbCrLf & "Do you want to update your Program?")}, d.Shown)
            Next
            start.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Update_check_at_start_runs_on_the_first_run_and_after_ten_days()
        Using d As New Dialogs()
            Online("5.3.1")
            Try
                ' Nothing is a first run with no check recorded. A check 10 days ago gives no
                ' message and 11 days ago gives one, so the check runs only after more than ten
                ' days.
                For Each lastCheck In {Nothing, Today.AddDays(-10), Today.AddDays(-11)}
                    d.Shown.Clear()
                    Struct_Assist.My.MySettings.Default.Updatecheck = lastCheck
                    Program_Controls.update_Program_occasionally()
                    Assert.Equal(If(lastCheck = Today.AddDays(-10), 0, 1), d.Shown.Count)
                Next
            Finally
                ' Updatecheck is set to today afterwards so later starts find the check already
                ' done.
                Struct_Assist.My.MySettings.Default.Updatecheck = Today
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Close_saves_and_closes_the_workbook_then_the_window()
        Using New Dialogs()
            Dim book = NewBook("Profile Interpolation v5.3", "INPUT")
            Dim start = Started()
            ' OpenInStart opens the book into the shared Start. In NewBook's layout, STATUS is
            ' cell C3.
            Workbooks.OpenInStart(book).oXl.Sheets("INPUT").Range("STATUS").Value = "edited"
            start.Button2.PerformClick()
            ' Button2 must dispose the window and clear oWB.
            Assert.True(start.IsDisposed And start.oWB Is Nothing)
            Using saved As New XLWorkbook(book)
                ' Reading the file with ClosedXML shows the edit reached the disk, not only the
                ' workbook open in Excel.
                Assert.Equal("edited", saved.Worksheet("INPUT").Cell("C3").GetString())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub Biaxial_input_button_opens_Biax_Input()
        Using New Dialogs()
            Dim start = Started()
            start.Button3.PerformClick()
            Assert.True(Struct_Assist.My.MyProject.Forms.Biax_Input.Visible)
            Struct_Assist.My.MyProject.Forms.Biax_Input.Close()
            start.Close()
        End Using
    End Sub

    ''' <summary>Start's default instance, shown (inside a Dialogs block).</summary>
    Private Shared Function Started() As Start
        TheProgram.Start.Show()
        Return TheProgram.Start
    End Function

    ''' <summary>Opens the workbook into Start with no INPUT sheet chosen and runs startanalysis.</summary>
    Private Shared Function Analyse(file As String) As Start
        Dim start = Workbooks.OpenInStart(file)
        ' With input_sheet cleared, startanalysis chooses the INPUT sheet itself and asks through
        ' Select_INPUT_Sheet when there are several.
        start.input_sheet = Nothing
        start.startanalysis()
        Return start
    End Function

    ''' <summary>A workbook in a new temporary folder; its INPUT* sheets hold Analysistype = type
    ''' (none if Nothing), STATUS, a profile from NEInput and queries x = 50, 150 from NEOutput.</summary>
    Private Shared Function NewBook(type As String, ParamArray sheets As String()) As String
        ' Each book gets its own random folder, so files written beside it do not collide between
        ' tests.
        Dim file = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "job.xlsx")
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        Using wb As New XLWorkbook()
            For Each name In sheets
                Dim ws = wb.Worksheets.Add(name)
                ' Sheets whose names do not start with INPUT stay blank without names, and so does
                ' every sheet when type is Nothing.
                If type Is Nothing OrElse Not name.StartsWith("INPUT") Then Continue For
                ws.Cell("C2").Value = type
                For Each n In {("Analysistype", "C2"), ("STATUS", "C3"), ("NEInput", "B8"), ("NEOutput", "G8")}
                    ' Names are scoped to the worksheet, so each INPUT sheet carries its own
                    ' Analysistype, STATUS and table anchors.
                    ws.DefinedNames.Add(n.Item1, ws.Range(n.Item2))
                Next
                ' Each profile row is number, x, level and a radius of 0, giving the points (0,
                ' 100), (100, 102) and (200, 101).
                ws.Cell("B8").InsertData({New Double() {1, 0, 100, 0}, New Double() {2, 100, 102, 0}, New Double() {3, 200, 101, 0}})
                ' Query rows are number and x, for x = 50 and 150.
                ws.Cell("G8").InsertData({New Double() {1, 50}, New Double() {2, 150}})
            Next
            wb.SaveAs(file)
        End Using
        Return file
    End Function

    ''' <summary>
    ''' One temporary file holds the version list the update server offers. Online rewrites it
    ''' before each check.
    ''' </summary>
    Private Shared ReadOnly AppsJson As String = Path.GetTempFileName()
    Private Shared Server As Threading.Thread

    ''' <summary>The update server's stand-in at TheProgram.UpdateUrl, offering this version.</summary>
    Private Shared Sub Online(version As String)
        File.WriteAllText(AppsJson, "[{""Id"":""sa"",""Name"":""STRUCT Assist"",""Version"":""" & version & """}]")
        ' The server thread is started once per test process, and later calls only rewrite the
        ' file.
        If Server IsNot Nothing Then Return
        ' As a background thread, the server does not keep the test process alive once the tests
        ' end.
        Server = New Threading.Thread(Sub() UpdateServer.Serve(TheProgram.UpdateUrl, AppsJson)) With {.IsBackground = True}
        Server.Start()
        Do ' until it listens
            Try
                ' A WebException means the server is not listening yet. The download is retried
                ' every 50 ms until it succeeds.
                Call New Net.WebClient().DownloadString(TheProgram.UpdateUrl)
                Exit Do
            Catch ex As Net.WebException
                Threading.Thread.Sleep(50)
            End Try
        Loop
    End Sub

End Class
