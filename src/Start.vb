Imports System.IO
Imports System.ComponentModel

Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports Microsoft.Office.Interop
Imports System.Text
Imports System.Management
Imports System.Environment

Partial Public Class Start
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Path of the workbook that gets opened. It is set from the file dialog or the command line.
    ''' When a .txt file is chosen, extract_excelfilename is called before the workbook is opened.
    ''' </summary>
    Public excelfile As String      'Holds the string value of the file selected to analyze
    ''' <summary>
    ''' Reset to Nothing at the start of every selection, so a sheet chosen for an earlier file is
    ''' not carried into the next analysis.
    ''' </summary>
    Public input_sheet As String    'holds the string value of the sheet selected for analyzing for Uniaxial Master data
    ''' <summary>
    ''' Each selection creates a new Excel instance here and opens the workbook into oWB for
    ''' writing. On any exception, closefilewithoutsave is called.
    ''' </summary>
    Public oXl As Excel.Application
    Public oWB As Excel.Workbook
    Dim License_period As String    'holds the license period from SafeNet Key
    Dim company_name As String    'holds the company name from SafeNet Key
    ''' <summary>
    ''' Filled only in the periodic key-reading block of safenet_licensecheck, from the key's
    ''' real-time clock.
    ''' </summary>
    Dim key_time As DateTime         'holds the SafeNet date time 
    Dim key_id As String            'holds the SafeNet id no
    ''' <summary>
    ''' Feature number used by license_uniax_check. It must hold the intended feature before that
    ''' method is called.
    ''' </summary>
    Public fid_uniax As Integer        'holds the feature no of uniax for security check
    ''' <summary>
    ''' Holds either "Fine" or "Error". Callers compare it by exact string, and both license methods
    ''' overwrite it on every call.
    ''' </summary>
    Dim verify As String            'For verification of any error in checking
    ''' <summary>
    ''' Read right after extract_excelfilename returns. When it is True, the selection is abandoned
    ''' before any Excel instance is started.
    ''' </summary>
    Dim error_occured As Boolean    'Error Occurred Yes/No

    ''' <summary>
    ''' Read after check_if_file_readonly. When it is True, no Excel instance is created and no
    ''' message is written here.
    ''' </summary>
    Dim file_locally_opened As Boolean 'checks if the file opens locally
    ''' <summary>
    ''' Set True only by ToolStripMenuItem2. The other two click entry points set it False before
    ''' calling click_select_with_analyze.
    ''' </summary>
    Public open_only As Boolean    'For checking the Open file only button clicking
    ''' <summary>
    ''' Every click entry point resets it to False before a new selection starts.
    ''' </summary>
    Public close_program As Boolean

    Friend WithEvents txbFilename As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txbStatus As System.Windows.Forms.TextBox
    Friend WithEvents statusStart As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblPeriod As System.Windows.Forms.Label
    Friend WithEvents UpdateToolStrip As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents menu_select_analyse As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menu_new_file As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button3 As System.Windows.Forms.Button

    ''' <summary>
    ''' Runs the license check first and returns before showing the dialog unless verify is "Fine".
    ''' A picked file then goes through the .txt redirect and the read-only check. It is opened in a
    ''' new Excel instance and passed to startanalysis. Any exception along the way closes the
    ''' workbook without saving and is reported in txbStatus and the status bar.
    ''' </summary>
    Public Sub click_select_with_analyze()
        input_sheet = Nothing 'Initializing sheet Nothing
        safenet_licensecheck()
        If verify <> "Fine" Then
            Exit Sub
        End If
        With OpenFileDialog1 'Fileselect menu for selecting excel file
            ' FilterIndex 1 selects the *.xl* pattern, which matches .xls, .xlsx and .xlsm
            ' together. The Notepad entry lets .txt files be picked for the redirect step below.
            .Filter = "All Excel Files(*.xl*)|*.xl*|Notepad File(*.txt)|*.txt|Excel(Macro-Enabled)(*.xlsm)|*.xlsm|Excel(*.xlsx)|*.xlsx|Excel(97-2003)(*.xls)|*.xls|All Files (*.*)|*.*"
            .Title = "Select File"
            .FilterIndex = 1
        End With
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then 'executes open file dialog if Vendor file is found
            Try
                excelfile = OpenFileDialog1.FileName


                Dim fileExtension As String
                Dim fi As New FileInfo(excelfile)
                ' FileInfo.Extension includes the dot, so "C:\data\list.txt" gives ".txt". The
                ' comparison is case-sensitive, so ".TXT" is not routed to extract_excelfilename.
                fileExtension = fi.Extension

                If fileExtension = ".txt" Then
                    extract_excelfilename()

                    If error_occured Then
                        Exit Sub
                    End If
                End If

                ' A True result ends the selection here. Whatever message is shown comes from
                ' check_if_file_readonly itself.
                If check_if_file_readonly() = True Then
                    Exit Sub
                End If

                If Not file_locally_opened Then
                    oXl = New Excel.Application
                    ' The omitted second argument leaves UpdateLinks at its default. The third
                    ' argument, False, is ReadOnly, so the workbook opens writable.
                    oWB = oXl.Workbooks.Open(excelfile, , False)
                    txbFilename.Text = excelfile
                    startanalysis()
                End If
            Catch ex As Exception
                ' Runs for any failure in the Try block, whether it happened in Open, in
                ' startanalysis or in the earlier steps.
                closefilewithoutsave()
                txbStatus.AppendText(NewLine & "-->> Error Occured...")
                txbStatus.AppendText(NewLine & "XXXXXXX " & ex.Message)
                statusStart.Text = "Error Occured... " & ex.Message
                Exit Sub
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Full analyse path: open_only is False, so the same selection routine as the context menu is
    ''' used.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        open_only = False
        close_program = False
        click_select_with_analyze()

    End Sub

    Private Sub ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem1.Click
        open_only = False
        close_program = False
        click_select_with_analyze()
    End Sub

    ''' <summary>
    ''' Same selection routine, with open_only set True for the open-only path.
    ''' </summary>
    Private Sub ToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem2.Click
        open_only = True
        close_program = False
        click_select_with_analyze()
    End Sub

    ''' <summary>
    ''' Reads the process command line rather than the dragged data. So each time something is
    ''' dragged over the form, it acts on the path the program was started with. It repeats the
    ''' license, redirect, read-only and open steps of click_select_with_analyze, but without its
    ''' exception handler.
    ''' </summary>
    Private Sub Start_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        input_sheet = Nothing 'Initializing sheet Nothing
        Dim arguments() As String
        arguments = System.Environment.GetCommandLineArgs

        ' arguments(0) is the executable path, so more than one element means at least one path
        ' was passed.
        If arguments.Length > 1 Then 'programme is called from the context menu of Excel file (clicked openwith)
            ' The extension tests are case-sensitive, and Or evaluates all four GetExtension
            ' calls.
            If Path.GetExtension(arguments(1)) = ".xlsm" Or
                Path.GetExtension(arguments(1)) = ".xls" Or
                Path.GetExtension(arguments(1)) = ".xlsx" Or
                Path.GetExtension(arguments(1)) = ".txt" Then

                excelfile = arguments(1)


                safenet_licensecheck()

                lblPeriod.Visible = False
                ' The form is shown before verify is tested, so messages written by the license
                ' check stay visible when it fails.
                Show()
                If verify <> "Fine" Then
                    Exit Sub
                End If

                Dim fileExtension As String
                Dim fi As New FileInfo(excelfile)
                fileExtension = fi.Extension

                If fileExtension = ".txt" Then
                    extract_excelfilename()

                    If error_occured Then
                        Exit Sub
                    End If
                End If

                If check_if_file_readonly() = True Then
                    Exit Sub
                End If

                If file_locally_opened Then
                    Exit Sub
                End If

                oXl = New Excel.Application
                oWB = oXl.Workbooks.Open(excelfile, , False)
                txbFilename.Text = excelfile
                startanalysis()
            Else
                safenet_licensecheck()

                lblPeriod.Visible = False
                Show()

                If verify <> "Fine" Then
                    Exit Sub
                End If

                ' Reached when argument 1 has none of the four extensions, for example a path with
                ' spaces split into "C:\My" and "Files\a.xlsx". Blanking element 0 drops the
                ' executable. Join, whose default delimiter is a space, then gives " C:\My
                ' Files\a.xlsx", and LTrim removes the leading space.
                arguments(0) = ""
                excelfile = Microsoft.VisualBasic.Join(arguments)
                excelfile = LTrim(excelfile)

                Dim fileExtension As String
                Dim fi As New FileInfo(excelfile)
                fileExtension = fi.Extension

                If fileExtension = ".txt" Then
                    extract_excelfilename()

                    If error_occured Then
                        Exit Sub
                    End If
                End If

                If check_if_file_readonly() = True Then
                    Exit Sub
                End If

                If file_locally_opened Then
                    Exit Sub
                End If

                oXl = New Excel.Application
                oWB = oXl.Workbooks.Open(excelfile, , False)
                txbFilename.Text = excelfile
                startanalysis()
            End If
        End If
    End Sub


    ''' <summary>
    ''' First tests connectivity through IsOnline and stops if it fails. Otherwise it logs in to the
    ''' key's default feature and sets verify. On the periodic runs it reads the license period and
    ''' company name from the key's read-only file, the key clock and the key id, then calls
    ''' sendmail. license_summary runs last, only while verify is still "Fine".
    ''' </summary>
    Public Sub safenet_licensecheck()

        Dim i As Integer   'counter

        Dim license_upto As Date

        lblPeriod.Text = "License Valid Upto " & license_upto

        Dim cl_date As Date = Today()
        ' The result of IsOnline is kept as a String and converted back with CBool at the test
        ' below.
        Dim key_valid As String = IsOnline()
        Dim testing As Boolean = False
        testing = True

        If testing Then
            key_valid = True
        End If
        lblPeriod.Visible = False

        ' On failure, Button1, Button4 and txbFilename are hidden so no file can be selected, and
        ' the key login is skipped.
        If Not CBool(key_valid) Then
            verify = "Error"
            Button1.Visible = False
            Button4.Visible = False
            txbFilename.Visible = False
            Label1.Text = "Internet Connection not Found."
            txbStatus.AppendText(NewLine & "-->> Internet Connection is required to run this Software.")
            statusStart.Text = "Internet Connection not Found."
            Exit Sub
        Else
            verify = "Fine"
        End If

        ' Logs in to the default feature, which opens a session with the key for this vendor code.
        ' The specific feature in fid_uniax is checked separately by license_uniax_check.
        Dim feature As Aladdin.HASP.HaspFeature = Aladdin.HASP.HaspFeature.Default
        Dim vendorCode As String = "<HASP_VENDOR_CODE>"

        Dim hasp As Aladdin.HASP.Hasp = New Aladdin.HASP.Hasp(feature)
        Dim loginStatus As Aladdin.HASP.HaspStatus = hasp.Login(vendorCode)

        ' Only HaspNotFound shows a message box. Other statuses are appended to txbStatus by name.
        ' Concatenating the enum with & puts its numeric value in the status bar.
        If loginStatus <> Aladdin.HASP.HaspStatus.StatusOk Then
            Dim msg As [String] = ""
            Button1.Visible = False
            Button4.Visible = False
            txbFilename.Visible = False
            Label1.Text = "Licensing Error:"
            If loginStatus = Aladdin.HASP.HaspStatus.HaspNotFound Then
                msg = "License key not available. Please contact your Vendor."
                MsgBox(msg, MsgBoxStyle.Critical, My.Settings.App_Name)
                txbStatus.AppendText(NewLine & "License key not available.")
                statusStart.Text = "Licensing Error: " & loginStatus
            Else
                txbStatus.AppendText(loginStatus.ToString())
                statusStart.Text = "Licensing Error: " & loginStatus
            End If
            verify = "Error"
        Else
            verify = "Fine"
        End If

        ' The key-file block runs only after a successful login and when testing is not set.
        If verify = "Fine" And Not testing Then


            ' Count is raised only by license_uniax_check after a successful feature login. With
            ' Count at 200 the block runs, and at 201 it is skipped until Count reaches 300.
            If (My.Settings.Count Mod 100 = 0) Then
                Dim msg As String
                '##Exercise: Reading a File from the Key
                'Read the License Period String from Sentinel key into string
                License_period = ""
                company_name = ""

                ' The read-only key file holds the period in bytes 0 to 9 and the company name in
                ' the 50 bytes that follow.
                Dim LenLic As Integer = 10
                Dim CompanyLen As Integer = 50
                Dim FilePos As Integer = 0
                Dim fileId As Aladdin.HASP.HaspFileId
                fileId = Aladdin.HASP.HaspFileId.ReadOnly
                ' VB array bounds are upper indexes, so LenLic - 1 gives exactly 10 elements.
                Dim License_Period_Byte(LenLic - 1) As Byte
                Dim companyname(CompanyLen - 1) As Byte
                Dim file As Aladdin.HASP.HaspFile = hasp.GetFile(fileId)
                Dim j As Integer

                If Not file.IsLoggedIn() Then
                    msg = "Error reading Sentinel protection key. Please contact your Vendor."
                    MsgBox(msg, MsgBoxStyle.Critical, My.Settings.App_Name)
                    Exit Sub
                End If

                file.FilePos = FilePos

                loginStatus = file.Read(License_Period_Byte, 0, License_Period_Byte.Length)
                If loginStatus <> Aladdin.HASP.HaspStatus.StatusOk Then
                    msg = "Error reading Sentinel protection key. Please contact your Vendor."
                    MsgBox(msg, MsgBoxStyle.Critical, My.Settings.App_Name)
                    Exit Sub
                End If

                ' The loop stops at the second-to-last index so that i + 1 stays in bounds. A byte
                ' is dropped only when both it and the next byte are zero, which strips trailing
                ' zero padding. The final byte, index 9, is never appended.
                For i = 0 To License_Period_Byte.Length - 2
                    If License_Period_Byte(i) <> 0 Or License_Period_Byte(i + 1) <> 0 Then
                        'Here charcters are converted from ASCII values to Characters
                        License_period &= Chr(License_Period_Byte(i))
                    End If
                Next

                'Read the Company Name String from Sentinel key into string

                FilePos = LenLic
                ' A fresh file handle is placed at offset 10, directly after the period bytes,
                ' because FilePos now equals LenLic.
                file = hasp.GetFile(Aladdin.HASP.HaspFileId.ReadOnly)
                If Not file.IsLoggedIn() Then
                    msg = "Error reading Sentinel protection key. Please contact your Vendor."
                    MsgBox(msg, MsgBoxStyle.Critical, My.Settings.App_Name)
                    Exit Sub
                End If
                file.FilePos = FilePos

                loginStatus = file.Read(companyname, 0, companyname.Length)
                If loginStatus <> Aladdin.HASP.HaspStatus.StatusOk Then
                    msg = "Error reading Sentinel protection key. Please contact your Vendor."
                    MsgBox(msg, MsgBoxStyle.Critical, My.Settings.App_Name)
                    Exit Sub
                End If

                ' Same filtering as for the period, but with a three-byte window. A byte is
                ' dropped only when it and the next two bytes are all zero, and indexes 48 and 49
                ' are never appended.
                For j = 0 To companyname.Length - 3
                    If companyname(j) <> 0 Or companyname(j + 1) <> 0 Or companyname(j + 2) <> 0 Then
                        'Here charcters are converted from ASCII values to Characters
                        company_name &= Chr(companyname(j))
                    End If
                Next

                '##Exercise: Using Secure Time from the Key
                'Find out the time maintained in the Sentinel key
                Dim datenow As Date = DateTime.Now
                ' datenow is passed by reference and replaced with the key's clock, so the local
                ' time only serves as its starting value.
                loginStatus = hasp.GetRtc(datenow)
                key_time = datenow

                '##Exercise: Reading the Sentinel key ID
                Dim sKeyId As String
                ' Passed as the scope argument of GetInfo below, while selectedInfo is the format
                ' argument that lists the fields to return.
                Dim haspformat As String = "<?xml version=""1.0"" encoding=""UTF-8"" ?>" +
                 "<haspscope/>"


                ' Define the xml format for the requested information.
                Dim selectedInfo As String = "<?xml version=""1.0"" encoding=""UTF-8"" ?>" +
                 "<haspformat root=""hasp_info"">" +
                 "    <hasp>" +
                 "        <element name=""id"" />" +
                 "         <element name=""type"" />" +
                 "         <element name=""configuration"" />" +
                 "         <element name=""clone_protected"" />" +
                 "         <element name=""disabled"" />" +
                 "         <element name=""version"" />" +
                 "         <element name=""hw_version"" />" +
                 "         <element name=""updatecounter"" />" +
                 "         <element name=""production_date"" />" +
                 "         <element name=""detachable"" />" +
                 "         <element name=""attached"" />" +
                 "         <element name=""recipient"" />" +
                 "         <element name=""rehost"" />" +
                 "         <element name=""key_model"" />" +
                 "         <element name=""key_type"" />" +
                 "         <element name=""form_factor"" />" +
                 "         <element name=""response_time"" />" +
                 "         <element name=""hw_platform"" />" +
                 "         <element name=""driverless"" />" +
                 "         <element name=""hasp_enabled"" />" +
                 "         <element name=""fingerprint_change"" />" +
                 "        <element name=""vclock_enabled"" />" +
                 "    </hasp>" +
                 "</haspformat>"

                ' Retrieve information about the attached keys.
                Dim keyInfo As String = Nothing
                ' GetInfo is a shared call outside the login session, so the vendor code is passed
                ' again. keyInfo receives the XML built from the requested fields.
                loginStatus = Aladdin.HASP.Hasp.GetInfo(haspformat, selectedInfo, vendorCode, keyInfo)
                If loginStatus <> Aladdin.HASP.HaspStatus.StatusOk Then
                    msg = "Error reading Sentinel protection key. Please contact your Vendor."
                    MsgBox(msg, MsgBoxStyle.Critical, My.Settings.App_Name)
                Else

                    ' Parse the result string and return the requested information.
                    Dim sReader As New StringReader(keyInfo)
                    Dim xmlDoc As New Xml.XmlDocument
                    xmlDoc.Load(sReader)

                    'Parsing is done here

                    Dim xmlReader As New Xml.XmlNodeReader(xmlDoc)
                    ' Walks every node of the returned XML. Each "id" element overwrites key_id,
                    ' so if several keys are reported, the last one read is kept.
                    While xmlReader.Read()
                        Select Case xmlReader.NodeType
                            Case Xml.XmlNodeType.Element

                                If xmlReader.Name = "id" Then
                                    ' ReadString returns the text content of the current element,
                                    ' which here is the key id.
                                    sKeyId = xmlReader.ReadString()
                                    key_id = sKeyId
                                End If

                        End Select
                    End While
                End If

                'Sending mail about the licensing summary
                sendmail()

            End If
        End If
        ' The early Exit Sub statements in the key-reading block return before this point, so a
        ' read failure also skips license_summary.
        If verify = "Fine" Then
            license_summary()
        End If
    End Sub

    ''' <summary>
    ''' Logs in to the feature numbered fid_uniax and sets verify and Label1 from the result. Unlike
    ''' safenet_licensecheck, a failure here only reports the status and does not hide any controls.
    ''' Each success increments the saved run count that drives the every-hundredth-run key read.
    ''' </summary>
    Public Sub license_uniax_check()
        Dim feature As Aladdin.HASP.HaspFeature = Aladdin.HASP.HaspFeature.FromFeature(fid_uniax) 'uniaxial is used for security key check

        Dim vendorCode As String = "<HASP_VENDOR_CODE>"
        Dim hasp As Aladdin.HASP.Hasp = New Aladdin.HASP.Hasp(feature)
        Dim loginStatus As Aladdin.HASP.HaspStatus = hasp.Login(vendorCode)

        ' HaspNotFound gets a specific message, and other statuses are appended by name. In both
        ' cases the status bar shows the numeric status.
        If loginStatus <> Aladdin.HASP.HaspStatus.StatusOk Then

            Label1.Text = "Licensing Error:"
            If (loginStatus = Aladdin.HASP.HaspStatus.HaspNotFound) Then
                txbStatus.AppendText("Sentinel protection key no longer available.")
                statusStart.Text = "Licensing Error: " & loginStatus
            Else
                txbStatus.AppendText(loginStatus.ToString())
                statusStart.Text = "Licensing Error: " & loginStatus
            End If

            verify = "Error"
        Else
            verify = "Fine"
            Label1.Text = "Analysis Status"
        End If

        ' increment the program run count
        If verify = "Fine" Then
            ' Save writes the counter to the user settings, so it persists across runs. Only
            ' successful feature logins are counted.
            My.Settings.Count = My.Settings.Count + 1
            My.Settings.Save()
        End If
    End Sub

End Class
