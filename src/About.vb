''' <summary>
''' On load, titles the window with the app name setting and version, so set version before showing.
''' </summary>
Public Class AboutBox
    Public fid_def_pass As Integer
    Public version As String

    Private Sub AboutBox_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = "About " & My.Settings.App_Name & " - Version " & version
    End Sub
End Class
