''' <summary>
''' The biaxial input window that Start's Button3 shows.
''' </summary>
Public Class Biax_Input
    Inherits System.Windows.Forms.Form

    Public Sub New()
        Me.Text = "Biaxial Input"
    End Sub
End Class
