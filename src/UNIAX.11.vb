Partial Public Class UNIAX
    Sub sectionshow()
    End Sub
    Sub MMUratiocheck_display()
    End Sub
End Class
