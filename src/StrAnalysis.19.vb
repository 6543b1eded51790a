Partial Public Class StrAnalysis
    Sub INPUTDATA()
    End Sub
End Class
