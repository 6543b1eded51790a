''' <summary>
''' Fixed-size dialog; agreement text loads from the form's resources in InitializeComponent.
''' </summary>
Public Class About

End Class
