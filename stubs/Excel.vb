' Stand-in for Microsoft Excel's interop assembly (Microsoft.Office.Interop.Excel), which needs
' Excel itself. Workbook storage is handed to ClosedXML, so real .xlsx/.xlsm files are opened,
' read, written and saved. Only the members that STRUCT Assist calls are here. There is no window:
' a workbook still open when the program ends is saved, as Excel would leave it open for the user.
Imports ClosedXML.Excel

Namespace Microsoft.Office.Interop.Excel

    Public Enum XlCalculation
        xlCalculationAutomatic = -4105
        xlCalculationManual = -4135
    End Enum
    Public Enum XlInsertShiftDirection
        xlShiftDown = -4121
        xlShiftToRight = -4161
    End Enum
    Public Enum XlBordersIndex
        xlEdgeLeft = 7
        xlEdgeTop = 8
        xlEdgeBottom = 9
        xlEdgeRight = 10
        xlInsideVertical = 11
        xlInsideHorizontal = 12
    End Enum
    Public Enum XlLineStyle
        xlContinuous = 1
        xlLineStyleNone = -4142
    End Enum
    Public Enum XlBorderWeight
        xlThin = 2
        xlMedium = -4138
    End Enum
    Public Enum XlUnderlineStyle
        xlUnderlineStyleNone = -4142
        xlUnderlineStyleSingle = 2
    End Enum
    Public Enum XlDVType
        xlValidateList = 3
    End Enum
    Public Enum XlDVAlertStyle
        xlValidAlertStop = 1
    End Enum
    Public Enum XlFormatConditionOperator
        xlBetween = 1
    End Enum
    Public Enum XlPictureAppearance
        xlScreen = 1
        xlPrinter = 2
    End Enum
    Public Enum XlCopyPictureFormat
        xlPicture = -4147
        xlBitmap = 2
    End Enum

    ''' <summary>What Range.CopyPicture puts on the clipboard: the range's sheet, address and values.</summary>
    Public Class RangePicture
        Public Property SheetName As String
        Public Property Address As String
        Public Property Values As Object(,)
    End Class

    Public Class Application
        Friend ReadOnly OpenBooks As New List(Of Workbook)
        Friend ClipSheet As IXLWorksheet
        Friend ClipRows, ClipColumns As Integer
        Friend ClipWholeRows As Boolean
        Friend Selection As Range
        ''' <summary>The picture last copied by Range.CopyPicture, read by the Word stand-in.</summary>
        Public Shared PictureClipboard As RangePicture

        Public Property Visible As Boolean
        ''' <summary>
        ''' Visible, ScreenUpdating, DisplayAlerts and Calculation are only stored here and nothing
        ''' in the stub reads them, whereas Excel uses them to change its window, redrawing, prompts
        ''' and recalculation.
        ''' </summary>
        Public Property ScreenUpdating As Boolean = True
        Public Property DisplayAlerts As Boolean = True
        Public Property Calculation As XlCalculation = XlCalculation.xlCalculationAutomatic
        Public Property CutCopyMode As Object
            Get
                Return ClipSheet IsNot Nothing
            End Get
            Set(value As Object)
                If Not CBool(value) Then ClipSheet = Nothing
            End Set
        End Property

        Public ReadOnly Property Workbooks As Workbooks
            Get
                Return New Workbooks(Me)
            End Get
        End Property
        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return OpenBooks.LastOrDefault(Function(b) b.IsActive)
            End Get
        End Property
        Public ReadOnly Property ActiveSheet As Worksheet
            Get
                Return ActiveWorkbook.ActiveSheet
            End Get
        End Property
        Public ReadOnly Property Sheets(Optional Index As Object = Nothing) As Object
            Get
                Return ActiveWorkbook.Sheets(Index)
            End Get
        End Property
        Public ReadOnly Property Worksheets(Optional Index As Object = Nothing) As Object
            Get
                Return ActiveWorkbook.Sheets(Index)
            End Get
        End Property
        Public Function Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
            Return ActiveSheet.Range(Cell1, Cell2)
        End Function
        Public ReadOnly Property WorksheetFunction As New WorksheetFunction
        ''' <summary>Closes every workbook without saving, as Excel does with its alerts off.</summary>
        Public Sub Quit()
            For Each b In OpenBooks.ToList()
                b.Close(False)
            Next
        End Sub
    End Class

    Public Class WorksheetFunction
        ''' <summary>
        ''' An argument outside -1 to 1 gives NaN from Math.Acos here, where Excel's
        ''' WorksheetFunction.Acos throws.
        ''' </summary>
        Public Function Acos(Arg1 As Double) As Double
            Return Math.Acos(Arg1)
        End Function
        Public Function IsEven(Arg1 As Double) As Boolean
            Return Math.Truncate(Arg1) Mod 2 = 0
        End Function
    End Class

    Public Class Workbooks
        Implements IEnumerable
        Private ReadOnly app As Application
        Friend Sub New(app As Application)
            Me.app = app
        End Sub
        Public Function Open(Filename As String, Optional UpdateLinks As Object = Nothing, Optional [ReadOnly] As Object = Nothing) As Workbook
            Dim book As New Workbook(app, IO.Path.GetFullPath(Filename), [ReadOnly] IsNot Nothing AndAlso CBool([ReadOnly]))
            app.OpenBooks.Add(book)
            book.Activate()
            Return book
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return app.OpenBooks.Count
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return app.OpenBooks.ToList().GetEnumerator()
        End Function
    End Class

    Public Class Workbook
        Private Shared ReadOnly StillOpen As New List(Of Workbook)
        Friend ReadOnly Book As XLWorkbook
        Friend IsActive As Boolean
        Friend ActiveSheet As Worksheet
        Private ReadOnly app As Application

        Shared Sub New()
            AddHandler AppDomain.CurrentDomain.ProcessExit,
                Sub()
                    For Each b In StillOpen.ToList()
                        If Not b.ReadOnly Then b.Save()
                    Next
                End Sub
        End Sub

        Friend Sub New(app As Application, file As String, isReadOnly As Boolean)
            Me.app = app
            FullName = file
            [ReadOnly] = isReadOnly
            Book = New XLWorkbook(file)
            ' The workbook always opens on its first worksheet, unlike Excel, which activates the
            ' sheet that was active when the file was saved.
            ActiveSheet = New Worksheet(Me, Book.Worksheets.First())
            SyncLock StillOpen
                StillOpen.Add(Me)
            End SyncLock
        End Sub

        Public ReadOnly Property FullName As String
        Public ReadOnly Property [ReadOnly] As Boolean
        Public ReadOnly Property Name As String
            Get
                Return IO.Path.GetFileName(FullName)
            End Get
        End Property
        Public ReadOnly Property Path As String
            Get
                Return IO.Path.GetDirectoryName(FullName)
            End Get
        End Property
        Public ReadOnly Property Parent As Application
            Get
                Return app
            End Get
        End Property
        Friend ReadOnly Property Application As Application
            Get
                Return app
            End Get
        End Property

        ''' <summary>A sheet by name or 1-based position; without an index, the collection.</summary>
        Public ReadOnly Property Sheets(Optional Index As Object = Nothing) As Object
            Get
                If Index Is Nothing Then Return New Sheets(Me)
                If TypeOf Index Is String Then Return New Worksheet(Me, Book.Worksheet(CStr(Index)))
                Return New Worksheet(Me, Book.Worksheet(CInt(Index)))
            End Get
        End Property
        Public ReadOnly Property Worksheets(Optional Index As Object = Nothing) As Object
            Get
                Return Sheets(Index)
            End Get
        End Property

        Public Sub Activate()
            For Each b In app.OpenBooks
                b.IsActive = False
            Next
            IsActive = True
            app.OpenBooks.Remove(Me)
            app.OpenBooks.Add(Me)
        End Sub
        Public Sub Save()
            Book.SaveAs(FullName)
        End Sub
        Public Sub Close(Optional SaveChanges As Object = Nothing)
            If SaveChanges IsNot Nothing AndAlso CBool(SaveChanges) Then Save()
            app.OpenBooks.Remove(Me)
            If app.OpenBooks.Count > 0 Then app.OpenBooks.Last().IsActive = True
            SyncLock StillOpen
                StillOpen.Remove(Me)
            End SyncLock
            Book.Dispose()
        End Sub
    End Class

    Public Class Sheets
        Implements IEnumerable
        Private ReadOnly book As Workbook
        Friend Sub New(book As Workbook)
            Me.book = book
        End Sub
        Default Public ReadOnly Property Item(Index As Object) As Worksheet
            Get
                Return book.Sheets(Index)
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return book.Book.Worksheets.Count
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return book.Book.Worksheets.Select(Function(s) New Worksheet(book, s)).ToList().GetEnumerator()
        End Function
    End Class

    Public Class Worksheet
        Friend ReadOnly Sheet As IXLWorksheet
        Friend ReadOnly Book As Workbook
        Friend Sub New(book As Workbook, sheet As IXLWorksheet)
            Me.Book = book
            Me.Sheet = sheet
        End Sub

        Public Property Name As String
            Get
                Return Sheet.Name
            End Get
            Set(value As String)
                Sheet.Name = value
            End Set
        End Property
        Public ReadOnly Property Parent As Workbook
            Get
                Return Book
            End Get
        End Property

        ''' <summary>A defined name (this sheet's first, then the workbook's), an A1 address, or the
        ''' rectangle between two cells (on the first cell's sheet, as Application.Range gives).</summary>
        Public Function Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
            If Cell2 IsNot Nothing Then
                Dim a As Range = If(TypeOf Cell1 Is Range, Cell1, Range(Cell1)), b As Range = If(TypeOf Cell2 Is Range, Cell2, Range(Cell2))
                Return New Range(a.Worksheet, Math.Min(a.Row, b.Row), Math.Min(a.Column, b.Column), Math.Max(a.LastRow, b.LastRow), Math.Max(a.LastColumn, b.LastColumn))
            End If
            Dim text As String = CStr(Cell1)
            Dim found As IXLDefinedName = Nothing
            If Sheet.DefinedNames.TryGetValue(text, found) OrElse Book.Book.DefinedNames.TryGetValue(text, found) Then
                Dim target As IXLRange = found.Ranges.First()
                Return New Range(New Worksheet(Book, target.Worksheet), target)
            End If
            Return New Range(Me, Sheet.Range(text))
        End Function
        Public Function Cells(Optional RowIndex As Object = Nothing, Optional ColumnIndex As Object = Nothing) As Range
            If RowIndex Is Nothing Then Return New Range(Me, 1, 1, XLHelper.MaxRowNumber, XLHelper.MaxColumnNumber)
            Return New Range(Me, CInt(RowIndex), CInt(ColumnIndex), CInt(RowIndex), CInt(ColumnIndex))
        End Function
        ''' <summary>Whole rows: a number or "first:last".</summary>
        Public Function Rows(Index As Object) As Range
            Dim parts = CStr(Index).Split(":"c)
            Return New Range(Me, CInt(parts(0)), 1, CInt(parts(parts.Length - 1)), XLHelper.MaxColumnNumber)
        End Function
        Public ReadOnly Property Names As New Names(Me)
        Public ReadOnly Property Shapes As New Shapes(Me)

        Public Sub Activate()
            Book.Activate()
            Book.ActiveSheet = Me
        End Sub
        Public Sub [Select]()
            Activate()
        End Sub
        ''' <summary>Pastes the copied cells at the current selection.</summary>
        Public Sub Paste()
            Dim app = Book.Application
            ' With nothing copied, or nothing selected, this returns silently, where Excel's
            ' Worksheet.Paste raises an error.
            If app.ClipSheet Is Nothing OrElse app.Selection Is Nothing Then Return
            app.ClipSheet.Range(1, 1, app.ClipRows, app.ClipColumns).CopyTo(Sheet.Cell(app.Selection.Row, app.Selection.Column))
        End Sub
    End Class

    Public Class Names
        Private ReadOnly owner As Worksheet
        Friend Sub New(owner As Worksheet)
            Me.owner = owner
        End Sub
        ''' <summary>Adds (or moves) a name of this sheet; RefersToR1C1 is "='sheet'!RnCm".</summary>
        Public Sub Add(Name As String, Optional RefersToR1C1 As String = Nothing)
            Dim m = Text.RegularExpressions.Regex.Match(RefersToR1C1, "^=?'?(.*?)'?!R(\d+)C(\d+)$")
            Dim target = owner.Book.Book.Worksheet(m.Groups(1).Value).Cell(CInt(m.Groups(2).Value), CInt(m.Groups(3).Value))
            If owner.Sheet.DefinedNames.Contains(Name) Then owner.Sheet.DefinedNames.Delete(Name)
            owner.Sheet.DefinedNames.Add(Name, target.AsRange())
        End Sub
    End Class

    Public Class Shapes
        Private ReadOnly owner As Worksheet
        Friend Sub New(owner As Worksheet)
            Me.owner = owner
        End Sub
        ''' <summary>
        ''' LinkToFile and SaveWithDocument are ignored, so the picture is always embedded.
        ''' ClosedXML takes the position and size in pixels, where Excel takes points.
        ''' </summary>
        Public Sub AddPicture(Filename As String, LinkToFile As Object, SaveWithDocument As Object, Left As Single, Top As Single, Width As Single, Height As Single)
            owner.Sheet.AddPicture(Filename).MoveTo(CInt(Left), CInt(Top)).WithSize(CInt(Width), CInt(Height))
        End Sub
    End Class

    Public Class Range
        Private ReadOnly ws As Worksheet
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer
        Friend ReadOnly LastRow, LastColumn As Integer

        Friend Sub New(ws As Worksheet, firstRow As Integer, firstColumn As Integer, lastRow As Integer, lastColumn As Integer)
            Me.ws = ws
            Row = firstRow
            Column = firstColumn
            Me.LastRow = lastRow
            Me.LastColumn = lastColumn
        End Sub
        Friend Sub New(ws As Worksheet, r As IXLRange)
            Me.New(ws, r.RangeAddress.FirstAddress.RowNumber, r.RangeAddress.FirstAddress.ColumnNumber,
                   r.RangeAddress.LastAddress.RowNumber, r.RangeAddress.LastAddress.ColumnNumber)
        End Sub

        Friend ReadOnly Property XLRange As IXLRange
            Get
                Return ws.Sheet.Range(Row, Column, LastRow, LastColumn)
            End Get
        End Property
        Private ReadOnly Property WholeRows As Boolean
            Get
                Return Column = 1 AndAlso LastColumn = XLHelper.MaxColumnNumber
            End Get
        End Property

        Private Shared Function Read(cell As IXLCell) As Object
            Dim v As XLCellValue = cell.Value
            Select Case v.Type
                ' Error cells and other kinds, such as time spans, fall to the last case and come
                ' back as text, where Excel gives an Integer error code or a Double.
                Case XLDataType.Blank : Return Nothing
                Case XLDataType.Number : Return v.GetNumber()
                Case XLDataType.Text : Return v.GetText()
                Case XLDataType.Boolean : Return v.GetBoolean()
                Case XLDataType.DateTime : Return v.GetDateTime()
                Case Else : Return v.ToString()
            End Select
        End Function
        Private Shared Sub Write(cell As IXLCell, value As Object)
            Dim number As Double
            If TypeOf value Is String AndAlso CStr(value).StartsWith("=") Then
                cell.FormulaA1 = CStr(value).Substring(1)
            ElseIf TypeOf value Is String AndAlso Double.TryParse(CStr(value), Globalization.NumberStyles.Float, Globalization.CultureInfo.CurrentCulture, number) Then
                ' As in Excel, text that reads as a number is stored as that number.
                cell.Value = number
            Else
                cell.Value = XLCellValue.FromObject(value)
            End If
        End Sub

        ''' <summary>One cell's value (Nothing when empty), or a 1-based array for several cells.</summary>
        Public Property Value As Object
            Get
                If Row = LastRow AndAlso Column = LastColumn Then Return Read(ws.Sheet.Cell(Row, Column))
                ' This array is 0-based in both dimensions, unlike the 1-based array Excel
                ' returns. The setter below also indexes a passed array from 0.
                Dim values(LastRow - Row, LastColumn - Column) As Object
                For r = Row To LastRow
                    For c = Column To LastColumn
                        values(r - Row, c - Column) = Read(ws.Sheet.Cell(r, c))
                    Next
                Next
                Return values
            End Get
            Set(value As Object)
                For r = Row To LastRow
                    For c = Column To LastColumn
                        Write(ws.Sheet.Cell(r, c), If(TypeOf value Is Array, CType(value, Array).GetValue(r - Row, c - Column), value))
                    Next
                Next
            End Set
        End Property
        Public ReadOnly Property Text As String
            Get
                ' Only the first cell is read, where Excel gives Null for a multi-cell range whose
                ' texts differ.
                Return ws.Sheet.Cell(Row, Column).GetFormattedString()
            End Get
        End Property
        Public Property NumberFormat As Object
            Get
                Return XLRange.Style.NumberFormat.Format
            End Get
            Set(value As Object)
                XLRange.Style.NumberFormat.Format = CStr(value)
            End Set
        End Property
        Public ReadOnly Property Worksheet As Worksheet
            Get
                Return ws
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return (LastRow - Row + 1) * (LastColumn - Column + 1)
            End Get
        End Property

        Public Function Offset(Optional RowOffset As Integer = 0, Optional ColumnOffset As Integer = 0) As Range
            Return New Range(ws, Row + RowOffset, Column + ColumnOffset, LastRow + RowOffset, LastColumn + ColumnOffset)
        End Function
        Public Function Cells(RowIndex As Integer, ColumnIndex As Integer) As Range
            Return New Range(ws, Row + RowIndex - 1, Column + ColumnIndex - 1, Row + RowIndex - 1, Column + ColumnIndex - 1)
        End Function
        Public ReadOnly Property EntireRow As Range
            Get
                Return New Range(ws, Row, 1, LastRow, XLHelper.MaxColumnNumber)
            End Get
        End Property

        Public Sub ClearContents()
            XLRange.Clear(XLClearOptions.Contents)
        End Sub
        Public Sub Clear()
            XLRange.Clear()
        End Sub
        Public Sub [Select]()
            ' Selecting activates the range's sheet first, where Excel fails on a range whose
            ' sheet isn't active.
            ws.Activate()
            ws.Book.Application.Selection = Me
        End Sub
        Public Sub Activate()
            [Select]()
        End Sub
        ''' <summary>Copies the cells to the stand-in's clipboard, for Worksheet.Paste and Insert.</summary>
        Public Sub Copy()
            Dim app = ws.Book.Application
            Dim lastUsed = If(ws.Sheet.LastColumnUsed(), Nothing)
            Dim columns = If(WholeRows, If(lastUsed Is Nothing, 1, lastUsed.ColumnNumber()), LastColumn - Column + 1)
            app.ClipSheet = New XLWorkbook().AddWorksheet("Clipboard")
            ws.Sheet.Range(Row, Column, LastRow, Column + columns - 1).CopyTo(app.ClipSheet.Cell(1, 1))
            app.ClipRows = LastRow - Row + 1
            app.ClipColumns = columns
            app.ClipWholeRows = WholeRows
        End Sub
        ''' <summary>Inserts cells here, shifting down; with whole rows copied, inserts those rows.</summary>
        Public Sub Insert(Optional Shift As Object = Nothing, Optional CopyOrigin As Object = Nothing)
            ' Shift and CopyOrigin are ignored. Cells always shift down, and copied cells are
            ' inserted only for whole rows, where Excel honours xlShiftToRight and inserts any
            ' copied cells.
            Dim app = ws.Book.Application
            If WholeRows AndAlso app.ClipSheet IsNot Nothing AndAlso app.ClipWholeRows Then
                ws.Sheet.Row(Row).InsertRowsAbove(app.ClipRows)
                app.ClipSheet.Range(1, 1, app.ClipRows, app.ClipColumns).CopyTo(ws.Sheet.Cell(Row, 1))
            ElseIf WholeRows Then
                ws.Sheet.Row(Row).InsertRowsAbove(LastRow - Row + 1)
            Else
                XLRange.InsertRowsAbove(LastRow - Row + 1)
            End If
        End Sub
        Public Sub Delete(Optional Shift As Object = Nothing)
            ' Shift is ignored and a partial range always shifts up, where Excel can also shift
            ' cells left.
            If WholeRows Then ws.Sheet.Rows(Row, LastRow).Delete() Else XLRange.Delete(XLShiftDeletedCells.ShiftCellsUp)
        End Sub

        Public ReadOnly Property Font As New Font(Me)
        Public Function Borders(Index As XlBordersIndex) As Border
            Return New Border(XLRange, Index)
        End Function
        Public ReadOnly Property Validation As New Validation(Me)
        Friend ReadOnly Property Style As IXLStyle
            Get
                Return XLRange.Style
            End Get
        End Property

        ''' <summary>Puts the range's sheet, address and values on the picture clipboard.</summary>
        Public Sub CopyPicture(Optional Appearance As XlPictureAppearance = XlPictureAppearance.xlScreen, Optional Format As XlCopyPictureFormat = XlCopyPictureFormat.xlPicture)
            Dim values = Value
            If Not TypeOf values Is Object(,) Then values = New Object(,) {{values}}
            Application.PictureClipboard = New RangePicture With {.SheetName = ws.Name, .Address = XLRange.RangeAddress.ToString(XLReferenceStyle.A1), .Values = values}
        End Sub
    End Class

    Public Class Font
        Private ReadOnly owner As Range
        Friend Sub New(owner As Range)
            Me.owner = owner
        End Sub
        Public Property Bold As Object
            Get
                Return owner.Style.Font.Bold
            End Get
            Set(value As Object)
                owner.Style.Font.Bold = CBool(value)
            End Set
        End Property
        Public Property Underline As Object
            Get
                Return If(owner.Style.Font.Underline = XLFontUnderlineValues.None, XlUnderlineStyle.xlUnderlineStyleNone, XlUnderlineStyle.xlUnderlineStyleSingle)
            End Get
            Set(value As Object)
                owner.Style.Font.Underline = If(CInt(value) = XlUnderlineStyle.xlUnderlineStyleSingle, XLFontUnderlineValues.Single, XLFontUnderlineValues.None)
            End Set
        End Property
        Public Property ColorIndex As Object
            Get
                Return owner.Style.Font.FontColor.Indexed
            End Get
            Set(value As Object)
                owner.Style.Font.FontColor = XLColor.FromIndex(CInt(value))
            End Set
        End Property
    End Class

    Public Class Border
        Private ReadOnly cells As IXLRange
        Private ReadOnly index As XlBordersIndex
        Friend Sub New(cells As IXLRange, index As XlBordersIndex)
            Me.cells = cells
            Me.index = index
        End Sub
        Private Sub Apply(style As XLBorderStyleValues)
            Dim b = cells.Style.Border
            Select Case index
                Case XlBordersIndex.xlEdgeLeft : b.LeftBorder = style
                Case XlBordersIndex.xlEdgeTop : b.TopBorder = style
                Case XlBordersIndex.xlEdgeBottom : b.BottomBorder = style
                Case XlBordersIndex.xlEdgeRight : b.RightBorder = style
                ' Both inside indexes set ClosedXML's InsideBorder, which draws the inner lines in
                ' both directions, where Excel sets vertical and horizontal inner lines
                ' separately.
                Case XlBordersIndex.xlInsideVertical : b.InsideBorder = style
                Case XlBordersIndex.xlInsideHorizontal : b.InsideBorder = style
            End Select
        End Sub
        Public WriteOnly Property LineStyle As Object
            Set(value As Object)
                ' Setting xlContinuous also resets the weight to thin, so LineStyle must be set
                ' before Weight to keep a medium edge. Excel keeps an edge's weight when its line
                ' style changes.
                Apply(If(CInt(value) = XlLineStyle.xlContinuous, XLBorderStyleValues.Thin, XLBorderStyleValues.None))
            End Set
        End Property
        Public WriteOnly Property Weight As Object
            Set(value As Object)
                Apply(If(CInt(value) = XlBorderWeight.xlMedium, XLBorderStyleValues.Medium, XLBorderStyleValues.Thin))
            End Set
        End Property
    End Class

    ''' <summary>A list validation: Add writes it to the cells, Delete removes it.</summary>
    Public Class Validation
        Private ReadOnly owner As Range
        Friend Sub New(owner As Range)
            Me.owner = owner
        End Sub
        ''' <summary>
        ''' These eight properties are only held on this object and are never written to the cells,
        ''' unlike Excel, where they set the validation's blank handling, dropdown, prompts and
        ''' alerts.
        ''' </summary>
        Public Property IgnoreBlank As Boolean
        Public Property InCellDropdown As Boolean
        Public Property InputTitle As String
        Public Property ErrorTitle As String
        Public Property InputMessage As String
        Public Property ErrorMessage As String
        Public Property ShowInput As Boolean
        Public Property ShowError As Boolean
        Public Sub Add(Type As XlDVType, Optional AlertStyle As Object = Nothing, Optional [Operator] As Object = Nothing, Optional Formula1 As Object = Nothing)
            ' AlertStyle and Operator are ignored, and Formula1 is quoted as a literal list, so a
            ' "=range" reference is not resolved as it is in Excel.
            owner.XLRange.CreateDataValidation().List("""" & CStr(Formula1) & """", True)
        End Sub
        Public Sub Delete()
            owner.XLRange.Clear(XLClearOptions.DataValidation)
        End Sub
    End Class

End Namespace
