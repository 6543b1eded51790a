' Drives Excel and Word through COM from a Windows Forms form: it stamps the input sheet's
' analysis type with the current version, interpolates a table of points into an output column,
' and builds a Word report from a list of headings and range pictures. Each routine reads rows
' downward from a named anchor cell on the sheet named by input_sheet and stops at the first zero
' or blank marker in the anchor column. The two run routines set the STATUS cell to ANALYSING on
' entry, then to DONE with a timestamp two rows below it at the end, and report progress through
' txbStatus and statusStart. The report routine keeps its Word document in wDoc and passes it to
' PasteRangeAsPicture for each picture row.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.IO
Imports Microsoft.Office.Interop.Word

Partial Public Class Start
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set by report_generation_program to the document it creates; the document is saved and left
    ''' open in a visible Word window rather than closed.
    ''' </summary>
    Public wDoc As Word.Document

#Region "WORKBOOK UPGRADE"
    ''' <summary>
    ''' Like the other one-line upgrade routines here, this only overwrites the Analysistype cell
    ''' with a label followed by current_version and sets the upgrade flag; no other cell changes.
    ''' </summary>
    Sub base_upgrade()
        oXl.Sheets(input_sheet).Range("Analysistype").Value = "BASE PRESSURE v" & current_version
        upgrade = True
    End Sub

    Sub structural_upgrade()
        oXl.Sheets(input_sheet).Range("Analysistype").Value = "STRUCTURAL ANALYSIS v" & current_version
        upgrade = True
    End Sub

    Sub report_gen_upgrade()
        oXl.Sheets(input_sheet).Range("Analysistype").Value = "REPORT GENERATION v" & current_version
        upgrade = True
    End Sub
    ''' <summary>
    ''' Rebuilds the list validation on every report row and then restamps the version the same way
    ''' report_gen_upgrade does.
    ''' </summary>
    Sub report_gen_upgrade_3_5()
        txbStatus.AppendText(Environment.NewLine & "-->> Upgrading your INPUT file to current version...")
        statusStart.Text = "Upgrading... "

        Dim invar As String = input_sheet
        Dim incount As Integer = 0
        ' Rows are read from one below the anchor, matching report_generation_program: with the
        ' anchor in row 5, the first entry is row 6, and its type cell is one column to the right.
        Dim inrow As Integer = oXl.Sheets(invar).Range("SDP_ReportStar" & "t").row
        Dim incol As Integer = oXl.Sheets(invar).Range("SDP_ReportStar" & "t").Column

        oXl.Sheets(invar).activate()
        With oXl.Sheets(invar)
            Do While .Cells(inrow + 1 + incount, incol).Value <> 0

                ' The current type is captured here and written back after the validation is
                ' rebuilt, so each row ends the step with the same value it started with.
                Dim inval As String = .Cells(inrow + 1 + incount, incol + 1).value 'Read a value

                With .Cells(inrow + 1 + incount, incol + 1).Validation 'revert of it to the drop downs to be safe !
                    .delete
                    ' The list holds exactly the row types that report_generation_program handles:
                    ' the Heading names become Word styles, and Data Toggle triggers a picture
                    ' paste.
                    .Add(Type:=Microsoft.Office.Interop.Excel.XlDVType.xlValidateList, AlertStyle:=Microsoft.Office.Interop.Excel.XlDVAlertStyle.xlValidAlertStop, Operator:=Microsoft.Office.Interop.Excel.XlFormatConditionOperator.xlBetween, Formula1:="Heading 1,Heading 2,Heading 3,Heading 4,Heading 5,Heading 6,Heading 7,Heading 8,Heading 9,Data Toggle")
                    .IgnoreBlank = True
                    .InCellDropdown = True
                    .InputTitle = ""
                    .ErrorTitle = ""
                    .InputMessage = ""
                    .ErrorMessage = "Please select an input from the list only."
                    .ShowInput = True
                    .ShowError = True
                End With

                .Cells(inrow + 1 + incount, incol + 1).value = inval 'writing back the value
                incount = incount + 1
            Loop
        End With

        oXl.Sheets(input_sheet).Range("Analysistype").Value = "REPORT GENERATION v" & current_version
        upgrade = True

        txbStatus.AppendText(Environment.NewLine & "-->> Your INPUT file has been successfully upgraded to current version.")
        statusStart.Text = "Upgrade Completed... "

    End Sub
    Sub tendon_data_gen_upgrade()
        oXl.Sheets(input_sheet).Range("Analysistype").Value = "TENDON DATA GENERATION v" & current_version
        upgrade = True
    End Sub
    Sub profile_upgrade()
        oXl.Sheets(input_sheet).Range("Analysistype").Value = "Profile Interpolation v" & current_version
        upgrade = True
    End Sub
#End Region

#Region "SUB MODULES STARTUP"

    Sub vertical_profile()
        Dim Action_Type As String
        ' Each array holds indices 0 to 10000, so at most 10001 input points fit.
        Dim xaxis(10000), yaxis(10000), qaxis(10000) As Double
        ' Manual calculation stops Excel from recalculating after every cell written in the loops
        ' below; automatic mode is restored once the results are in.
        oXl.Calculation = XlCalculation.xlCalculationManual
        statusStart.Text = "Analyzing..."

        txbStatus.Text = "--------------->> Starting Up Profile Interpolation <<---------------"
        txbStatus.AppendText(Environment.NewLine & "NOTE: Do not Click on MS-Excel, Until the Program is working!!!!!")
        txbStatus.AppendText(Environment.NewLine & "Start Time -->> " & TimeOfDay)

        Action_Type = input_sheet
        oXl.Sheets(Action_Type).Range("STATUS").Value = "ANALYSING"

        Dim row_index As Integer = oXl.Sheets(Action_Type).Range("N" & "EInput").row
        Dim col_index As Integer = oXl.Sheets(Action_Type).Range("N" & "EInput").Column
        Dim row_indexo As Integer = oXl.Sheets(Action_Type).Range("N" & "EOutput").row
        Dim col_indexo As Integer = oXl.Sheets(Action_Type).Range("N" & "EOutput").Column

        ' Clears 10001 cells of the result column first, so results from a longer earlier run do
        ' not remain below the new ones.
        oXl.Range(oXl.Sheets(Action_Type).Cells(row_indexo, col_indexo + 2), oXl.Sheets(Action_Type).Cells(row_indexo + 10000, col_indexo + 2)).ClearContents()

        Dim count As Integer
        count = 0
        Do While oXl.Sheets(Action_Type).Cells(row_index + count, col_index).Value <> 0
            xaxis(count) = oXl.Sheets(Action_Type).Cells(row_index + count, col_index + 1).Value
            ' Only the first point is changed: an x of exactly 0 at index 0 becomes 0.0000001,
            ' while zeros at later indices stay as read.
            If count = 0 And xaxis(count) = 0 Then
                xaxis(count) = 0.0000001
            End If
            yaxis(count) = oXl.Sheets(Action_Type).Cells(row_index + count, col_index + 2).Value
            qaxis(count) = oXl.Sheets(Action_Type).Cells(row_index + count, col_index + 3).Value
            count = count + 1
        Loop

        count = 0
        ' For each output row, the query x is read one column right of the marker, and Interpolate
        ' receives the full arrays, including their unfilled zero tail beyond count.
        Do While oXl.Sheets(Action_Type).Cells(row_indexo + count, col_indexo).Value <> 0
            Dim val As Double = oXl.Sheets(Action_Type).Cells(row_indexo + count, col_indexo + 1).Value
            oXl.Sheets(Action_Type).Cells(row_indexo + count, col_indexo + 2).Value = Interpolate(xaxis, yaxis, val, qaxis)
            count = count + 1
        Loop

        txbStatus.AppendText(Environment.NewLine & "-->> Analysis Successfully Completed")
        txbStatus.AppendText(Environment.NewLine & "Completion Time -->> " & TimeOfDay)
        statusStart.Text = "Completed..."
        oXl.Visible = True
        oXl.Calculation = XlCalculation.xlCalculationAutomatic
        oXl.Sheets(Action_Type).Range("STATUS").Value = "DONE"

        ' Assigning Date.Now to a String formats it with the current culture's date and time
        ' pattern.
        Dim timenow As String = Date.Now()
        oXl.Sheets(Action_Type).Range("STATUS").Offset(2, 0).Value = "Last Analyzed : " & timenow

    End Sub

    ''' <summary>
    ''' Builds a Word document from the rows below SDP_ReportStart: col+0 a marker (0 or blank
    ''' ends the list), col+1 "Heading 1".."Heading 9" or "Data Toggle", col+2 the heading text or
    ''' the sheet name, col+3 the range address pasted as a picture. The document is saved next to
    ''' the workbook.
    ''' </summary>
    Sub report_generation_program()
        Dim Action_Type As String = input_sheet
        statusStart.Text = "Analyzing..."

        txbStatus.Text = "--------------->> Starting Up Report Generation <<---------------"
        txbStatus.AppendText(Environment.NewLine & "NOTE: Do not Click on MS-Excel or MS-Word, Until the Program is working!!!!!")
        txbStatus.AppendText(Environment.NewLine & "Start Time -->> " & TimeOfDay)
        oXl.Sheets(Action_Type).Range("STATUS").Value = "ANALYSING"

        Dim row_index As Integer = oXl.Sheets(Action_Type).Range("SDP_ReportStart").row
        Dim col_index As Integer = oXl.Sheets(Action_Type).Range("SDP_ReportStart").Column
        ' Each run starts a new, hidden Word instance; it is shown only after the document has
        ' been saved.
        Dim wApp As New Word.Application
        wDoc = wApp.Documents.Add()

        Dim count As Integer = 1
        With oXl.Sheets(Action_Type)
            ' Starts at count = 1, so the anchor row itself is treated as a header and is never
            ' read as an entry.
            Do While .Cells(row_index + count, col_index).Value <> 0
                Dim row_type As String = .Cells(row_index + count, col_index + 1).Value
                Dim row_text As String = .Cells(row_index + count, col_index + 2).Value
                If row_type = "Data Toggle" Then
                    PasteRangeAsPicture(oXl, wDoc, row_text, .Cells(row_index + count, col_index + 3).Value)
                Else
                    ' The style is applied to the selection before typing, so the text takes that
                    ' style; row_type must therefore match a style name in the document, such as
                    ' "Heading 2".
                    wDoc.ActiveWindow.Selection.Style = row_type
                    wDoc.ActiveWindow.Selection.TypeText(row_text)
                End If
                ' Every entry, whether text or picture, ends with a paragraph break, so the next
                ' entry starts on its own line.
                wDoc.ActiveWindow.Selection.TypeParagraph()
                count = count + 1
            Loop
        End With

        ' ChangeExtension with Nothing strips the extension, so calc.xlsm with input sheet Input
        ' is saved as calc-Input.docx in the same folder.
        wDoc.SaveAs(Path.ChangeExtension(oWB.FullName, Nothing) & "-" & Action_Type & ".docx")
        wApp.Visible = True

        txbStatus.AppendText(Environment.NewLine & "-->> Report Successfully Generated")
        txbStatus.AppendText(Environment.NewLine & "Completion Time -->> " & TimeOfDay)
        statusStart.Text = "Completed..."
        oXl.Visible = True
        oXl.Sheets(Action_Type).Range("STATUS").Value = "DONE"
        Dim timenow As String = Date.Now()
        oXl.Sheets(Action_Type).Range("STATUS").Offset(2, 0).Value = "Last Analyzed : " & timenow
    End Sub
#End Region

#Region "Common Functions"
    ''' <summary>
    ''' The oXl and wDoc parameters shadow the class members of the same names, so this function
    ''' uses only the objects passed in.
    ''' </summary>
    Private Function PasteRangeAsPicture(ByVal oXl As Microsoft.Office.Interop.Excel.Application,
                                         ByVal wDoc As Microsoft.Office.Interop.Word.Document,
                                         ByVal wsName As String,
                                         ByVal addr As String,
                                         Optional ByVal maxTries As Integer = 5) As Boolean
        'Copies the specified Excel range as a Picture (xlPrinter/xlPicture)
        'and pastes it as Enhanced Metafile into the active Word document.
        'Returns True when a new InlineShape is added (i.e., the paste succeeded).

        Dim xlWS As Microsoft.Office.Interop.Excel.Worksheet = Nothing
        Dim xlRng As Microsoft.Office.Interop.Excel.Range = Nothing
        Dim fail As Boolean = False
        Try
            'Acquire ONLY the target worksheet
            xlWS = CType(oXl.Worksheets(wsName), Microsoft.Office.Interop.Excel.Worksheet)
            xlRng = xlWS.Range(addr)

            ' The inline shape count before pasting is the baseline for detecting success.
            Dim startCount As Integer = wDoc.InlineShapes.Count

            Dim t As Integer
            For t = 1 To maxTries
                ' After copying, DoEvents and the pause give the clipboard time to settle before
                ' Word reads it; a full attempt waits about 230 ms, so five attempts wait about
                ' 1.15 s on top of the COM calls.
                xlRng.CopyPicture(XlPictureAppearance.xlPrinter, XlCopyPictureFormat.xlPicture)
                System.Windows.Forms.Application.DoEvents()
                Thread.Sleep(150)

                wDoc.ActiveWindow.Selection.PasteSpecial(
                    DataType:=Word.WdPasteDataType.wdPasteEnhancedMetafile,
                            Link:=False, Placement:=Word.WdOLEPlacement.wdInLine, DisplayAsIcon:=False)

                System.Windows.Forms.Application.DoEvents()
                Thread.Sleep(80)

                ' Success is judged by the count growing rather than by the paste call itself,
                ' e.g. going from 3 to 4 shapes ends the retries; the flag named fail then holds
                ' True.
                If wDoc.InlineShapes.Count > startCount Then
                    fail = True
                    Exit For
                End If
            Next
        Catch ex As Exception
            'Swallow exception; fail remains False
        Finally
            'Clean up Excel state
            oXl.CutCopyMode = False

            ' Final release of the range and sheet wrappers drops the COM references this function
            ' took, so they do not keep Excel objects alive after it returns.
            If xlRng IsNot Nothing AndAlso Marshal.IsComObject(xlRng) Then
                Marshal.FinalReleaseComObject(xlRng)
            End If

            If xlWS IsNot Nothing AndAlso Marshal.IsComObject(xlWS) Then
                Marshal.FinalReleaseComObject(xlWS)
            End If
        End Try

        ' A warning is shown only when every attempt failed or an exception was caught; the report
        ' then continues with the next row.
        If Not fail Then
            MsgBox(String.Format("Unable to paste Excel range {0}:{1} after retries.", wsName, addr) & vbCrLf & "Proceeding to next item.", MsgBoxStyle.Exclamation, "Paste Warning")
        End If

        Return fail
    End Function
#End Region

End Class
