Imports System.Windows.Forms

Public Class DrawAllKindsOf

    Shared Sub Main()
        ' Blocks until the Start window, the program's main window, closes; then the program exits.
        Application.Run(Start)
    End Sub

End Class
