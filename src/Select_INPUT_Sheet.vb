''' <summary>
''' Modal choice of the INPUT sheet when the open workbook holds several; the first is selected.
''' </summary>
Public Class Select_INPUT_Sheet
    Inherits System.Windows.Forms.Form

    Friend WithEvents ComboBox1 As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(12, 12), .Width = 260}
    ''' <summary>
    ''' Clicking either button closes the modal dialog with its DialogResult, which startanalysis
    ''' reads to take the selected name or to quit.
    ''' </summary>
    Friend WithEvents OK_Button As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(116, 44)}
    Friend WithEvents Cancel_Button As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(197, 44)}

    Public Sub New()
        Me.Text = "Select INPUT Sheet"
        Me.ClientSize = New Size(284, 80)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.Controls.AddRange({ComboBox1, OK_Button, Cancel_Button})
        Me.AcceptButton = OK_Button
        Me.CancelButton = Cancel_Button
        ' Uses the same case-sensitive five-character "INPUT" prefix test as startanalysis.
        For Each sheet In Start.oXl.Worksheets
            If Len(sheet.Name) >= 5 AndAlso sheet.Name.Substring(0, 5) = "INPUT" Then ComboBox1.Items.Add(sheet.Name)
        Next
        ' startanalysis opens this form only when two or more sheets match, so index 0 exists.
        ComboBox1.SelectedIndex = 0
    End Sub
End Class
