' Finds the Excel workbook the form should analyze, then either attaches to a copy already open in
' a running Excel or opens it in a new Excel instance, and calls startanalysis. The path comes
' from the command line, or from a text file that names it. Start_Load drives the flow:
' extract_excelfilename rewrites excelfile and sets the sheet and run flags, then
' check_if_file_readonly decides whether to abort, reuse an open workbook or let Start_Load open
' one. Form-level fields such as excelfile, error_occured, file_locally_opened, oXl and oWB carry
' results between these steps, so they must run in that order. Workbook paths that Excel reports
' as OneDrive web addresses are mapped to local sync-folder paths, so they can be compared with
' local file names.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports Microsoft.Win32

Partial Public Class Start
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Filled by extract_excelfilename from the sheet name in the text file: the "INPUT" prefix is
    ''' swapped for "OUTPUT" and any suffix is kept.
    ''' </summary>
    Public output_sheet As String
    Private current_version_string As String = Program_Controls.current_version_string

    ''' <summary>
    ''' Shows the form before any file work, so status messages are visible while the workbook is
    ''' opened. All command-line handling is skipped unless verify equals "Fine" after the license
    ''' check.
    ''' </summary>
    Private Sub Start_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Program_Controls.update_Program_occasionally()

        ' Clears any sheet name from an earlier run, so input_sheet is set only when a text file
        ' supplies a name starting with "INPUT".
        input_sheet = Nothing

        lblVersion.Visible = True
        lblVersion.Text = "Version " + current_version_string

        safenet_licensecheck()

        lblPeriod.Visible = False
        Show()

        If verify = "Fine" Then
            Dim argument() As String
            argument = Environment.GetCommandLineArgs()
            ' Element 0 is the executable path, so only a second element means a file was passed.
            If argument.Length > 1 Then
                If Path.GetExtension(argument(1)) = ".xlsm" Or Path.GetExtension(argument(1)) = ".xls" Or Path.GetExtension(argument(1)) = ".xlsx" Then
                    excelfile = argument(1)
                    Dim FileObj_2 As New FileInfo(excelfile)
                    If FileObj_2.Extension = ".txt" Then
                        extract_excelfilename()
                        If error_occured Then
                            Exit Sub
                        End If
                    End If
                    ' Both the read-only check and a workbook that check_if_file_readonly already
                    ' attached to stop a second Excel instance from being opened here.
                    If Not check_if_file_readonly() = True Then
                        If Not file_locally_opened Then
                            oXl = New Excel.Application
                            oWB = oXl.Workbooks.Open(excelfile, , False)
                            txbFilename.Text = excelfile
                            startanalysis()
                        End If
                    End If
                Else
                    ' An unquoted path with spaces arrives split across several arguments.
                    ' Blanking the executable entry and joining the rest with spaces rebuilds it.
                    ' LTrim then removes the leading space left by the empty first element, so "a"
                    ' and "b.txt" become "a b.txt".
                    argument(0) = ""
                    excelfile = Join(argument, " ")
                    excelfile = LTrim(excelfile)
                    Dim FileObj_2 As New FileInfo(excelfile)
                    If FileObj_2.Extension = ".txt" Then
                        extract_excelfilename()
                        If error_occured Then
                            Exit Sub
                        End If
                    End If
                    If Not check_if_file_readonly() = True Then
                        If Not file_locally_opened Then
                            oXl = New Excel.Application
                            oWB = oXl.Workbooks.Open(excelfile, , False)
                            txbFilename.Text = excelfile
                            startanalysis()
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reads a text file whose lines are, in order, the workbook path, the input sheet name, "True"
    ''' or not for open_only, and "True" or not for close_program. On success excelfile is replaced
    ''' by the workbook path. Every failure sets error_occured, which Start_Load checks before going
    ''' on.
    ''' </summary>
    Sub extract_excelfilename()

        Dim filename_notepad As String
        Dim line As String
        Dim input_sheet_name As String
        Dim sec_line As String
        Dim thir_line As String

        filename_notepad = excelfile

        ' Reset first, so a failure left over from an earlier call does not block this one.
        error_occured = False

        If File.Exists(filename_notepad) Then

            Try
                Using sr As StreamReader = New StreamReader(filename_notepad)
                'Read the first line of text
                line = sr.ReadLine()

                input_sheet_name = sr.ReadLine
                sec_line = sr.ReadLine
                thir_line = sr.ReadLine
                ' Only the exact text "True" turns a flag on. A missing line reads as Nothing and
                ' turns it off.
                If sec_line = "True" Then
                    open_only = True
                Else
                    open_only = False
                End If

                If thir_line = "True" Then
                    close_program = True
                Else
                    close_program = False
                End If

                ' The path's extension must start with ".xl". An extension shorter than three
                ' characters makes Substring throw, which the Catch below reports as an unreadable
                ' file.
                Dim FileObj_2 As New FileInfo(line)
                'check if Extension of file is ".xls", "xlsx" etc.

                If FileObj_2.Extension.Substring(0, 3) = ".xl" Then
                Else
                    txbStatus.AppendText(Environment.NewLine + "-->> Error Occured... Wrong Notepad File selected.")
                    txbStatus.AppendText(Environment.NewLine + "XXXXXXX Notepad File selected does not contain the path of Excel Input File.")
                    txbStatus.AppendText(Environment.NewLine + "-->> Aborting...")
                    statusStart.Text = "Error Occured... Wrong Notepad File selected."
                    error_occured = True
                    ' Exit Try leaves the Using block, so the reader is still disposed.
                    Exit Try
                End If

                ' Dir returns an empty string when no file matches the path.
                If Dir(line, vbNormal) = "" Then
                    txbStatus.AppendText(Environment.NewLine + "-->> Error Occured... Input Excel File not found.")
                    txbStatus.AppendText(Environment.NewLine + "XXXXXXX Notepad File selected does not contain the correct path of Excel Input File.")
                    txbStatus.AppendText(Environment.NewLine + "-->> Aborting...")
                    statusStart.Text = "Error Occured... Input Excel File not found."
                    error_occured = True
                    Exit Try
                End If
                End Using

            Catch ex As Exception
                txbStatus.AppendText(Environment.NewLine + "-->> Error Occured... Notepad File could not be read.")
                txbStatus.AppendText(Environment.NewLine + "XXXXXXX " + ex.Message)
                txbStatus.AppendText(Environment.NewLine + "-->> Aborting...")
                statusStart.Text = "Error Occured... " + ex.Message
                error_occured = True
            End Try
        Else

            txbStatus.AppendText(Environment.NewLine + "-->> Error Occured... Notepad File Does Not Exist.")
            txbStatus.AppendText(Environment.NewLine + "-->> Aborting...")
            statusStart.Text = "Error Occured... Notepad File Does Not Exist."
            error_occured = True
        End If

        ' line is used only when no error was flagged. On any error path it may never have been
        ' read.
        If error_occured = False Then

            excelfile = line

            ' A sheet name not starting with "INPUT" leaves input_sheet and output_sheet
            ' unchanged. For example, "INPUT_B" gives output "OUTPUT_B", and plain "INPUT" gives
            ' "OUTPUT".
            If Len(input_sheet_name) >= 5 Then
                If input_sheet_name.Substring(0, 5) = "INPUT" Then

                    input_sheet = input_sheet_name
                    If Len(input_sheet) > 5 Then ' test whether suffix is added to INPUT
                        output_sheet = "OUTPUT" + input_sheet_name.Substring(5, Len(input_sheet_name) - 5)
                    Else
                        output_sheet = "OUTPUT"
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Turns a OneDrive web address, as Excel reports it in FullName, into a local file path. Any
    ''' other path is returned unchanged. On failure it shows a message box and returns an empty
    ''' string, which then fails the caller's name comparison.
    ''' </summary>
    Public Function GetLocalPath(ByVal filePath As String) As String
        ' Initialisieren der Variablen, um sie später zu verwenden
        Dim personalPath As String = ""
        Dim businessPath As String = ""
        Dim modifiedPath As String = ""

        Try
            ' Schritt 1: Überprüfen, ob es sich um einen OneDrive-Pfad handelt
            If Not filePath.Contains("d.docs.live.net") Then
                Return filePath  ' Wenn es kein OneDrive-Pfad ist, gebe den Originalpfad zurück
            End If

            ' Schritt 2: Einlesen der Pfade aus der Registry
            Dim tempPersonalPath As Object = Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\OneDrive", "UserFolder", Nothing)
            If tempPersonalPath IsNot Nothing Then
                personalPath = tempPersonalPath.ToString()
            End If

            Dim tempBusinessPath As Object = Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\OneDrive", "OneDriveBusinessPath", Nothing)
            If tempBusinessPath IsNot Nothing Then
                businessPath = tempBusinessPath.ToString()
            End If

            ' Schritt 3: Überprüfen, ob beide Pfade gefunden wurden
            If String.IsNullOrEmpty(personalPath) AndAlso String.IsNullOrEmpty(businessPath) Then
                ' An empty result never equals a real file name, so the workbook is simply not
                ' matched.
                MsgBox("OneDrive local folder not found.", vbExclamation, "Error")
                Return ""
            End If

            ' Schritt 4: Bestimme, welcher Pfad priorisiert wird (persönlich oder geschäftlich)
            Dim oneDriveRoot As String = If(Not String.IsNullOrEmpty(personalPath), personalPath, businessPath)

            ' Schritt 5: Filtere die persönliche ID aus dem URL und ersetze diese
            Dim parts() As String = filePath.Split("/"c)
            If parts.Length > 3 Then
                Dim id As String = parts(3)  ' Standortspezifische ID aus dem Pfad holen
                modifiedPath = filePath.Replace("https://d.docs.live.net/" & id, oneDriveRoot)
            End If

            ' Konvertiere die Schrägstriche in Backslashes für Windows-Pfadformatierung
            modifiedPath = modifiedPath.Replace("/", "\")

            ' Schritt 6: Hier prüfen wir mit der CorrectOneDrivePath-Funktion, ob es sich um einen gemappten Laufwerkspfad handelt
            modifiedPath = CorrectOneDrivePath(modifiedPath, oneDriveRoot)

            ' Rückgabe des konvertierten Pfads
            Return modifiedPath

        Catch ex As Exception
            MsgBox("Error: " & ex.Message, vbCritical, "Error")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' The web path can contain folder levels that the local sync folder lacks. This tries ever
    ''' longer tails of the path under the root and returns the first one that exists. For root R
    ''' and R\A\B\c.xlsx, it tries R\c.xlsx, then R\B\c.xlsx, then R\A\B\c.xlsx.
    ''' </summary>
    Public Function CorrectOneDrivePath(ByVal originalPath As String, ByVal oneDriveRoot As String) As String
        Dim FSO As Object
        FSO = CreateObject("Scripting.FileSystemObject")

        ' The root is matched without regard to case. A path outside the root is returned as is.
        If InStr(1, originalPath, oneDriveRoot, vbTextCompare) = 0 Then Return originalPath
        Dim pathArray As Object
        ' Skips the root plus its trailing backslash, leaving only the parts below it.
        pathArray = Split(Mid(originalPath, Len(oneDriveRoot) + 2), "\")

        Dim s As String
        For lastPiece As Integer = UBound(pathArray) To 0 Step -1
            s = oneDriveRoot
            For i As Integer = lastPiece To UBound(pathArray)
                s = s & "\" & pathArray(i)
            Next
            If Dir(s) <> "" Then
                Return s
            End If

        Next

        ' Used when no candidate exists on disk, so callers always get a path back.
        Return originalPath
    End Function

    ''' <summary>
    ''' Writes the message to the status box and restores the cursor. The caller still has to return
    ''' or abort.
    ''' </summary>
    Public Sub ShowError(ByVal message As String)
        txbStatus.AppendText(Environment.NewLine + "-->> Error Occured...")
        txbStatus.AppendText(Environment.NewLine + message)
        statusStart.Text = "Error Occurred... Aborting..."
        Me.BringToFront()
        Me.Select()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Any read failure counts as locked, not only a sharing lock: a missing file or denied access
    ''' also returns True.
    ''' </summary>
    Public Function FileLocked(ByVal pathToFile As String) As Boolean
        Dim locked As Boolean = False
        Try
            ' Reads the whole file just to test access. The content is discarded.
            Dim test As String = File.ReadAllText(pathToFile)
            locked = False
        Catch
            locked = True
        End Try
        Return locked
    End Function

    ''' <summary>
    ''' True when the path starts with the local personal or business OneDrive folder, compared
    ''' without regard to case. Any exception, including from the registry reads, gives False.
    ''' </summary>
    Public Function IsOneDrivePath(filePath As String) As Boolean
        Try
            ' Initialisiere den persönlichen und geschäftlichen Pfad
            Dim personalPath As String = ""
            Dim businessPath As String = ""

            ' Lese die Pfade aus der Registry
            personalPath = Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\OneDrive", "UserFolder", "").ToString()
            businessPath = Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\OneDrive", "OneDriveBusinessPath", "").ToString()

            ' Überprüfe, ob beide Pfade gefunden wurden
            If String.IsNullOrEmpty(personalPath) AndAlso String.IsNullOrEmpty(businessPath) Then
                Return False ' Wenn keine Pfade gefunden wurden, ist es kein OneDrive-Pfad
            End If

            ' Prüfen, ob der Dateipfad mit dem persönlichen oder geschäftlichen OneDrive-Pfad übereinstimmt
            If (Not String.IsNullOrEmpty(personalPath) AndAlso filePath.StartsWith(personalPath, StringComparison.OrdinalIgnoreCase)) Or (Not String.IsNullOrEmpty(businessPath) AndAlso filePath.StartsWith(businessPath, StringComparison.OrdinalIgnoreCase)) Then
                ' Or evaluates both sides, but each side checks for an empty folder first, so an
                ' empty folder never matches every path.
                Return True ' Es handelt sich um einen OneDrive-Pfad
            End If

            Return False ' Es handelt sich nicht um einen OneDrive-Pfad
        Catch ex As Exception
            ' Fehlerbehandlung, falls ein Fehler bei der Registry-Anfrage auftritt
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when the run must abort because the file is read-only or cannot be
    ''' checked. False also covers the case where an open copy was found and the analysis has
    ''' already started.
    ''' </summary>
    Public Function check_if_file_readonly()

        Try
            Dim FileObj_2 As New FileInfo(excelfile)
            ' Reset here, so Start_Load only skips opening the file when this call found it open.
            file_locally_opened = False

            If FileObj_2.IsReadOnly Then
                ShowError("XXXXXXX Excel File Selected is Read-Only. Aborting...")
                Return True
            End If

            ' A file that cannot be read is taken to be open elsewhere, most likely in Excel, so
            ' the code looks for that running instance.
            If FileLocked(excelfile) Then
                Dim oXl As Excel.Application = Nothing
                Dim wb As Excel.Workbook = Nothing
                Dim filename As String = excelfile
                Dim oneDrive As Boolean = IsOneDrivePath(filename)

                Try
                    ' Outside OneDrive, GetObject binds to the workbook by its file name, and its
                    ' Parent is the owning Excel. For OneDrive files the active Excel instance is
                    ' used instead, since its workbooks report web addresses.
                    If Not oneDrive Then
                        wb = GetObject(filename)
                        oXl = wb.Parent
                    Else
                        oXl = Marshal.GetActiveObject("Excel.Application")
                    End If

                    If oXl IsNot Nothing Then
                        For Each wb In oXl.Workbooks
                            ' FullName goes through GetLocalPath, so web addresses from synced
                            ' files can be compared with the local path, ignoring case.
                            If String.Compare(GetLocalPath(wb.FullName), filename, True) = 0 Then
                                If Not wb.ReadOnly Then
                                    ' The found instance and workbook are stored in the form's
                                    ' fields, and the analysis then runs on the already open copy.
                                    Me.oXl = oXl
                                    Me.oWB = wb
                                    txbFilename.Text = excelfile
                                    file_locally_opened = True
                                    startanalysis()
                                    Return False
                                Else
                                    ShowError("XXXXXXX Excel File Selected is Read-Only. Aborting...")
                                    Return True
                                End If
                            End If
                        Next
                    End If
                Catch ex As Exception
                    MsgBox("Error: " & ex.Message)
                    If wb IsNot Nothing Then Marshal.ReleaseComObject(wb)
                    wb = Nothing
                    ' The Excel object is released only if it was not handed to the form. Once
                    ' Me.oXl is set, releasing it would detach the instance the analysis uses.
                    If oXl IsNot Nothing AndAlso Me.oXl Is Nothing Then Marshal.ReleaseComObject(oXl)
                    oXl = Nothing
                Finally
                    ' Freigabe der COM-Objekte
                    If wb IsNot Nothing Then Marshal.ReleaseComObject(wb)
                    If oXl IsNot Nothing AndAlso Me.oXl Is Nothing Then Marshal.ReleaseComObject(oXl)
                End Try
            End If
        Catch ex As Exception
            MsgBox("Error: " & ex.Message, MsgBoxStyle.Critical, "File Error")
            Return True
        End Try
        ' Also reached when the file is locked but no open Excel copy matched. Start_Load then
        ' opens the file in a new Excel instance.
        Return False
    End Function

End Class
