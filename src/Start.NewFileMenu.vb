' Reports how long each analysis module's maintenance period has left, builds the "new file" menu
' from the modules that are licensed, and opens the matching template workbook in Excel.
' license_summary and Button4_Click both call license_time_left with the same seven module ids,
' and both treat a zero result as "skip this module". Button4_Click attaches ClickHandler to every
' menu item it creates and passes the module through the item's Name. ClickHandler finds a
' template under the Samples folder, opens it through the shared oXl and oWB fields, and checks
' the Analysistype value on its single INPUT sheet before showing Excel. A failed check writes an
' error to txbStatus, calls closefilewithoutsave and clears input_sheet.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports System.Security
Imports System.ComponentModel
Imports System.Dynamic
Imports System.Net.Http
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports System.IO
Imports System.Math
Imports System.Net.Mail
Imports Newtonsoft.Json.Linq

Partial Public Class Start
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles seven modules, one after another, with the same steps: convert the license timestamp
    ''' to a date, count the days from now, then pick a message. More than 15 days gives a plain
    ''' notice, 1 to 15 days a warning, and 0 or fewer the expired text. A zero timestamp writes
    ''' nothing for that module. The header replaces the box's old text and every later message is
    ''' appended to it.
    ''' </summary>
    Public Sub license_summary()
        Dim tstamp_lic As Integer
        Dim lic_life As Date
        Dim daysdiff As Long
        ' Captured once, so all seven day counts are measured from the same moment.
        Dim fulldate As Date = Date.Now

        txbStatus.Text = "--------------->> License Summary <<---------------"
        statusStart.Text = "Ready"

        tstamp_lic = license_time_left(fid_biax)

        If tstamp_lic <> 0 Then
            lic_life = FromUnix(tstamp_lic, True)
            ' Example: an expiry 20 days ahead gives 20, which is over 15, so the plain notice is
            ' shown; 10 days ahead gives the warning.
            daysdiff = DateDiff(DateInterval.Day, fulldate, lic_life)

            ' A result of exactly 0 falls through to the expired message, not the warning.
            If daysdiff > 0 Then

                If daysdiff > 15 Then
                    txbStatus.AppendText(Environment.NewLine & "-->>Your maintenance period of " & Chr(34) & "Biaxial Analysis" & Chr(34) & " expires in " & daysdiff & " day(s).")
                Else
                    txbStatus.AppendText(Environment.NewLine & "-->>Your maintenance period of " & Chr(34) & "Biaxial Analysis" & Chr(34) & " is about to expire in " & daysdiff & " day(s). Please contact your Vendor.")
                End If
            Else
                txbStatus.AppendText(Environment.NewLine & "-->>Your maintenance period of " & Chr(34) & "Biaxial Analysis" & Chr(34) & " has expired. Please contact your Vendor.")
            End If
        End If

        ' Same block as above; only the module id and the quoted display name change.
        tstamp_lic = license_time_left(fid_basepr)

        If tstamp_lic <> 0 Then
            lic_life = FromUnix(tstamp_lic, True)
            daysdiff = DateDiff(DateInterval.Day, fulldate, lic_life)

            If daysdiff > 0 Then

                If daysdiff > 15 Then
                    txbStatus.AppendText(Environment.NewLine & "-->>Your maintenance period of " & Chr(34) & "Base Pressure Analysis" & Chr(34) & " expires in " & daysdiff & " day(s).")
                Else
                    txbStatus.AppendText(Environment.NewLine & "-->>Your maintenance period of " & Chr(34) & "Base Pressure Analysis" & Chr(34) & " is about to expire in " & daysdiff & " day(s). Please contact your Vendor.")
                End If
            Else
                txbStatus.AppendText(Environment.NewLine & "-->>Your maintenance period of " & Chr(34) & "Base Pressure Analysis" & Chr(34) & " has expired. Please contact your Vendor.")
            End If
        End If

        tstamp_lic = license_time_left(fid_uniax)

        If tstamp_lic <> 0 Then
            lic_life = FromUnix(tstamp_lic, True)
            daysdiff = DateDiff(DateInterval.Day, fulldate, lic_life)

            If daysdiff > 0 Then

                If daysdiff > 15 Then
                    txbStatus.AppendText(Environment.NewLine & "-->>Your maintenance period of " & Chr(34) & "Uniaxial Analysis" & Chr(34) & " expires in " & daysdiff & " day(s).")
                Else
                    txbStatus.AppendText(Environment.NewLine & "-->>Your maintenance period of " & Chr(34) & "Uniaxial Analysis" & Chr(34) & " is about to expire in " & daysdiff & " day(s). Please contact your Vendor.")
                End If
            Else
                txbStatus.AppendText(Environment.NewLine & "-->>Your maintenance period of " & Chr(34) & "Uniaxial Analysis" & Chr(34) & " has expired. Please contact your Vendor.")
            End If
        End If

        tstamp_lic = license_time_left(fid_str)

        If tstamp_lic <> 0 Then
            lic_life = FromUnix(tstamp_lic, True)
            daysdiff = DateDiff(DateInterval.Day, fulldate, lic_life)

            If daysdiff > 0 Then

                If daysdiff > 15 Then
                    txbStatus.AppendText(Environment.NewLine & "-->>Your maintenance period of " & Chr(34) & "Structural Analysis" & Chr(34) & " expires in " & daysdiff & " day(s).")
                Else
                    txbStatus.AppendText(Environment.NewLine & "-->>Your maintenance period of " & Chr(34) & "Structural Analysis" & Chr(34) & " is about to expire in " & daysdiff & " day(s). Please contact your Vendor.")
                End If
            Else
                txbStatus.AppendText(Environment.NewLine & "-->>Your maintenance period of " & Chr(34) & "Structural Analysis" & Chr(34) & " has expired. Please contact your Vendor.")
            End If
        End If

        tstamp_lic = license_time_left(fid_profile)

        If tstamp_lic <> 0 Then
            lic_life = FromUnix(tstamp_lic, True)
            daysdiff = DateDiff(DateInterval.Day, fulldate, lic_life)

            If daysdiff > 0 Then

                If daysdiff > 15 Then
                    txbStatus.AppendText(Environment.NewLine & "-->>Your maintenance period of " & Chr(34) & "Profile Interpolation" & Chr(34) & " expires in " & daysdiff & " day(s).")
                Else
                    txbStatus.AppendText(Environment.NewLine & "-->>Your maintenance period of " & Chr(34) & "Profile Interpolation" & Chr(34) & " is about to expire in " & daysdiff & " day(s). Please contact your Vendor.")
                End If
            Else
                txbStatus.AppendText(Environment.NewLine & "-->>Your maintenance period of " & Chr(34) & "Profile Interpolation" & Chr(34) & " has expired. Please contact your Vendor.")
            End If
        End If

        tstamp_lic = license_time_left(fid_reportgen)

        If tstamp_lic <> 0 Then
            lic_life = FromUnix(tstamp_lic, True)
            daysdiff = DateDiff(DateInterval.Day, fulldate, lic_life)

            If daysdiff > 0 Then

                If daysdiff > 15 Then
                    txbStatus.AppendText(Environment.NewLine & "-->>Your maintenance period of " & Chr(34) & "Report Generation" & Chr(34) & " expires in " & daysdiff & " day(s).")
                Else
                    txbStatus.AppendText(Environment.NewLine & "-->>Your maintenance period of " & Chr(34) & "Report Generation" & Chr(34) & " is about to expire in " & daysdiff & " day(s). Please contact your Vendor.")
                End If
            Else
                txbStatus.AppendText(Environment.NewLine & "-->>Your maintenance period of " & Chr(34) & "Report Generation" & Chr(34) & " has expired. Please contact your Vendor.")
            End If
        End If

        tstamp_lic = license_time_left(fid_tendon_data_gen)

        If tstamp_lic <> 0 Then
            lic_life = FromUnix(tstamp_lic, True)
            daysdiff = DateDiff(DateInterval.Day, fulldate, lic_life)

            If daysdiff > 0 Then

                If daysdiff > 15 Then
                    txbStatus.AppendText(Environment.NewLine & "-->>Your maintenance period of " & Chr(34) & "Tendon Data Generation" & Chr(34) & " expires in " & daysdiff & " day(s).")
                Else
                    txbStatus.AppendText(Environment.NewLine & "-->>Your maintenance period of " & Chr(34) & "Tendon Data Generation" & Chr(34) & " is about to expire in " & daysdiff & " day(s). Please contact your Vendor.")
                End If
            Else
                txbStatus.AppendText(Environment.NewLine & "-->>Your maintenance period of " & Chr(34) & "Tendon Data Generation" & Chr(34) & " has expired. Please contact your Vendor.")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Delegates the whole update to Program_Controls.UPDATE_Program.
    ''' </summary>
    Private Sub UpdateToolStrip_Click(sender As Object, e As EventArgs) Handles UpdateToolStrip.Click
        Program_Controls.UPDATE_Program()
    End Sub

    ''' <summary>
    ''' Collects the names of licensed modules into valid_opt and rebuilds the menu items from them,
    ''' then pops up ContextMenuStrip1 beside Button1.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Dim count_valid As Integer
        Dim count_invalid As Integer
        Dim valid_opt() As String

        ' Indices 0 to 10: slot 0 holds the count and slots 1 to 7 hold at most seven module
        ' names.
        ReDim valid_opt(10)

        ' count_valid is always the next free slot, which is why it starts at 1 and not 0.
        count_valid = 1

        If license_time_left(fid_biax) <> 0 Then
            valid_opt(count_valid) = "BIAXIAL ANALYSIS"
            count_valid = count_valid + 1

        End If

        If license_time_left(fid_basepr) <> 0 Then
            valid_opt(count_valid) = "BASE PRESSURE"
            count_valid = count_valid + 1
        End If

        If license_time_left(fid_uniax) <> 0 Then
            valid_opt(count_valid) = "UNIAXIAL ANALYSIS"
            count_valid = count_valid + 1
        End If

        If license_time_left(fid_str) <> 0 Then
            valid_opt(count_valid) = "STRUCTURAL ANALYSIS"
            count_valid = count_valid + 1
        End If

        If license_time_left(fid_profile) <> 0 Then
            valid_opt(count_valid) = "PROFILE INTERPOLATION"
            count_valid = count_valid + 1
        End If

        If license_time_left(fid_reportgen) <> 0 Then
            valid_opt(count_valid) = "REPORT GENERATION"
            count_valid = count_valid + 1
        End If

        If license_time_left(fid_tendon_data_gen) <> 0 Then
            valid_opt(count_valid) = "TENDON DATA GENERATION"
            count_valid = count_valid + 1
        End If

        ' Example: three licensed modules leave count_valid at 4, so 3 is stored in slot 0 as text
        ' and converted back in the comparisons below.
        valid_opt(0) = count_valid - 1

        ' Clearing first keeps repeated clicks from piling up duplicate items.
        menu_new_file.DropDownItems.Clear()

        ' Both branches add the same items. With zero licensed modules the Else loop runs 1 To 0,
        ' so nothing is added and the menu is left empty.
        If (valid_opt(0) = 1) Then

            Dim ANALYSIS = New ToolStripMenuItem
            ANALYSIS.Name = valid_opt(1)
            ANALYSIS.Text = valid_opt(1)

            menu_new_file.DropDownItems.Add(ANALYSIS)
            ' ClickHandler reads the item's Name, so Name must match one of its Case labels
            ' exactly.
            AddHandler ANALYSIS.Click, AddressOf ClickHandler
        Else

            For count_invalid = 1 To valid_opt(0)

                Dim ANALYSIS = New ToolStripMenuItem
                ANALYSIS.Name = valid_opt(count_invalid)
                ANALYSIS.Text = valid_opt(count_invalid)
                menu_new_file.DropDownItems.Add(ANALYSIS)
                AddHandler ANALYSIS.Click, AddressOf ClickHandler
            Next
        End If

        ' The popup position is Button1's own Location, offset by -10 and +10, measured relative
        ' to Button1.
        ContextMenuStrip1.Show(Button1, Button1.Location.X - 10, Button1.Location.Y + 10)

    End Sub

    ''' <summary>
    ''' Opens the template for the clicked module. The steps are: find the file, open it in a new
    ''' Excel instance, validate its INPUT sheet, then either show Excel or close the file and
    ''' report an error.
    ''' </summary>
    Sub ClickHandler(ByVal sender As Object, ByVal e As EventArgs)
        Dim sItem As String = DirectCast(sender, System.Windows.Forms.ToolStripMenuItem).Name
        Dim searchstring As String
        Dim foundfile As String
        Dim pathstring As String
        Dim oldfilestring As String
        Dim open_ok As Boolean

        ' An item with an empty Name stops here before any file work is done.
        If sItem = "" Then
            MsgBox("Please select the type of analysis you wish to work on.", MsgBoxStyle.Critical, My.Settings.App_Name)
            Exit Sub
        End If

        ' CodeBase is a file URI, so it is converted back to a local path through Uri.LocalPath.
        ' The Samples folder is looked for in the parent of the running assembly's folder.
        pathstring = Path.GetDirectoryName(Path.GetDirectoryName(New Uri(System.Reflection.Assembly.GetExecutingAssembly().CodeBase).LocalPath))

        pathstring = pathstring + "\Samples" + "\"

        ' Every name that Button4_Click creates has a case here. The .xl* ending lets any Excel
        ' extension match.
        Select Case sItem

            Case "BIAXIAL ANALYSIS"
                searchstring = pathstring + "Biaxial*.xl*"
            Case "BASE PRESSURE"
                searchstring = pathstring + "Base Pressure*.xl*"
            Case "UNIAXIAL ANALYSIS"
                searchstring = pathstring + "Uniaxial*.xl*"
            Case "STRUCTURAL ANALYSIS"
                searchstring = pathstring + "Structural*.xl*"
            Case "PROFILE INTERPOLATION", "Profile Interpolation"
                searchstring = pathstring + "Profile*.xl*"
            Case "REPORT GENERATION"
                searchstring = pathstring + "Report*.xl*"
            Case "TENDON DATA GENERATION"
                searchstring = pathstring + "Tendon Data*.xl*"
        End Select


        ' Dir returns only the first matching file name, without its folder, or an empty string
        ' when nothing matches; that is why the folder is prepended afterwards.
        foundfile = Dir(searchstring, FileAttribute.Normal)
        If foundfile = "" Then
            MsgBox("Unable to find the Template file under " & Chr(34) & "SAMPLES" & Chr(34) & " folder. Please Recheck.", MsgBoxStyle.Critical, My.Settings.App_Name)
            Exit Sub
        End If
        foundfile = pathstring + foundfile


        ' Each click starts a new Excel instance held in the shared oXl, so the opened template is
        ' the only workbook that Worksheets sees below.
        oXl = New Excel.Application

        oWB = oXl.Workbooks.Open(foundfile, ReadOnly:=False)
        Dim i As Integer
        Dim inputcount As Integer
        Dim str_oldinput As String
        ' inputcount starts at 1, so it ends at 1 plus the number of sheets whose name begins with
        ' "INPUT". Exactly one such sheet gives 2. oldfilestring keeps the last matching name.
        inputcount = 1
        For i = 1 To oXl.Worksheets.Count
            str_oldinput = oXl.Worksheets(i).name
            ' The length test keeps Substring(0, 5) from throwing on sheet names shorter than five
            ' characters.
            If Len(str_oldinput) >= 5 Then
                If str_oldinput.Substring(0, 5) = "INPUT" Then
                    oldfilestring = str_oldinput
                    inputcount = inputcount + 1
                End If
            End If
        Next

        ' Here True marks the template as rejected; it stays False only if every check passes.
        open_ok = False

        ' No INPUT sheet (count 1) or more than one (count above 2) rejects the file, because the
        ' input sheet would be missing or ambiguous.
        If inputcount = 1 Or inputcount > 2 Then
            open_ok = True
        Else

            input_sheet = oldfilestring

            Try

                ' Reads the workbook's Analysistype range into the shared analysisoption. Any
                ' exception, such as the range being missing, rejects the file.
                analysisoption = oXl.Sheets(input_sheet).Range("Analysistype").Value
            Catch
                open_ok = True
            End Try

        End If

        If open_ok = False Then
            ' The stored type has to begin with the menu name, in any case. For example,
            ' "Profile Interpolation v5.3" matches the "PROFILE INTERPOLATION" item.
            If analysisoption.StartsWith(sItem, StringComparison.OrdinalIgnoreCase) = False Then
                open_ok = True
            End If
        End If


        ' On rejection the form is brought forward, the workbook is closed without saving, and
        ' input_sheet is reset. This means no later code sees the rejected sheet name.
        If open_ok = True Then

            txbStatus.Text = "-->> Error Occured..."
            txbStatus.AppendText(Environment.NewLine & "XXXXXXX A Valid Template File is not found in " & Chr(34) & "SAMPLES" & Chr(34) & " folder. Please Recheck.")
            statusStart.Text = "Error Occured... Valid Template File not found "
            Me.BringToFront()
            Me.Select()
            Call closefilewithoutsave()
            Me.Cursor = Cursors.Default
            input_sheet = Nothing
            Exit Sub
        End If

        ' Excel is shown only for an accepted template. The INPUT sheet is then activated with
        ' cell A1 selected.
        oXl.Visible = True

        oXl.Sheets(input_sheet).select
        oXl.Sheets(input_sheet).Cells(1, 1).select

        Select Case sItem

            Case "BIAXIAL ANALYSIS"

                searchstring = pathstring + "Biaxial*.xl*"

            Case "BASE PRESSURE"

                searchstring = pathstring + "Base Pressure*.xl*"

            Case "UNIAXIAL ANALYSIS"


                searchstring = pathstring + "Uniaxial*.xl*"

            Case "STRUCTURAL ANALYSIS"


                searchstring = pathstring + "Structural*.xl*"


            Case "PROFILE INTERPOLATION", "Profile Interpolation"

                searchstring = pathstring + "Profile*.xl*"

            Case "REPORT GENERATION"

                searchstring = pathstring + "Report*.xl*"

            Case "TENDON DATA GENERATION"

                searchstring = pathstring + "Tendon Data*.xl*"

        End Select


        foundfile = Dir(searchstring, FileAttribute.Normal)

    End Sub

    ''' <summary>
    ''' Sets both shared flags before calling click_select_with_analyze, so they are already in
    ''' place when it runs.
    ''' </summary>
    Private Sub ToolStripMenuItem3_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem3.Click
        open_only = False
        close_program = True
        click_select_with_analyze()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' Shows the Biax_Input form through its default instance.
        Biax_Input.Show()
    End Sub


End Class
