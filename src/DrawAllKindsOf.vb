Imports System.Windows.Forms

Public Class DrawAllKindsOf

    Shared Sub Main()
        ' Blocks until the StrAnalysis window closes, then the program exits.
        Application.Run(New StrAnalysis())
    End Sub

End Class
