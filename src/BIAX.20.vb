Partial Public Class BIAX
    Sub sectionshow()
    End Sub
    Sub stresscheckforcaseno_display()
    End Sub
    Sub crackcheckforcaseno_display()
    End Sub
    Sub IRC_crackcheckforcaseno_display()
    End Sub
    Sub MMUratiocheck_display()
    End Sub
    Sub MMUratiolessthan1check_display()
    End Sub
End Class
