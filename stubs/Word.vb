' Stand-in for Microsoft Word's interop assembly (Microsoft.Office.Interop.Word), for report
' generation: a document of typed paragraphs with their styles and the pictures pasted into it.
' SaveAs writes the document as plain text: each paragraph with its style, each picture as the
' Excel range it shows (sheet, address and values, tab-separated).
Namespace Microsoft.Office.Interop.Word

    Public Enum WdPasteDataType
        wdPasteEnhancedMetafile = 9
    End Enum
    Public Enum WdOLEPlacement
        wdInLine = 0
    End Enum

    Public Class Application
        Public Property Visible As Boolean
        Public ReadOnly Property Documents As New Documents
    End Class

    Public Class Documents
        Public Function Add() As Document
            Return New Document()
        End Function
    End Class

    ''' <summary>A paragraph: its style and text, or the range picture it holds.</summary>
    Public Class Paragraph
        Public Property Style As String
        Public Property Text As String = ""
        Public Property Picture As Excel.RangePicture
    End Class

    Public Class Document
        Public ReadOnly Paragraphs As New List(Of Paragraph) From {New Paragraph With {.Style = "Normal"}}
        Public ReadOnly Property ActiveWindow As New Window(Me)
        Public ReadOnly Property InlineShapes As New List(Of Excel.RangePicture)

        Public Sub SaveAs(FileName As String)
            Using w As New IO.StreamWriter(FileName)
                For Each p In Paragraphs
                    If p.Picture IsNot Nothing Then
                        w.WriteLine("[Picture " & p.Picture.SheetName & "!" & p.Picture.Address & "]")
                        For r = 0 To p.Picture.Values.GetUpperBound(0)
                            w.WriteLine(String.Join(vbTab, Enumerable.Range(0, p.Picture.Values.GetLength(1)).Select(Function(c) CStr(p.Picture.Values(r, c)))))
                        Next
                    ElseIf p.Text <> "" Then
                        w.WriteLine("[" & p.Style & "] " & p.Text)
                    End If
                Next
            End Using
        End Sub
    End Class

    Public Class Window
        Public ReadOnly Property Selection As Selection
        Friend Sub New(doc As Document)
            Selection = New Selection(doc)
        End Sub
    End Class

    ''' <summary>The insertion point, always at the end of the document.</summary>
    Public Class Selection
        Private ReadOnly doc As Document
        Friend Sub New(doc As Document)
            Me.doc = doc
        End Sub
        Private ReadOnly Property Current As Paragraph
            Get
                Return doc.Paragraphs.Last()
            End Get
        End Property
        Public Property Style As Object
            Get
                Return Current.Style
            End Get
            Set(value As Object)
                Current.Style = CStr(value)
            End Set
        End Property
        Public Sub TypeText(Text As String)
            Current.Text &= Text
        End Sub
        Public Sub TypeParagraph()
            doc.Paragraphs.Add(New Paragraph With {.Style = "Normal"})
        End Sub
        ''' <summary>Adds an inline shape holding the range picture on the clipboard.</summary>
        Public Sub PasteSpecial(Optional DataType As Object = Nothing, Optional Link As Object = Nothing, Optional Placement As Object = Nothing, Optional DisplayAsIcon As Object = Nothing)
            Dim picture = Excel.Application.PictureClipboard
            If picture Is Nothing Then Throw New InvalidOperationException("The clipboard is empty.")
            doc.InlineShapes.Add(picture)
            Current.Picture = picture
        End Sub
    End Class

End Namespace
